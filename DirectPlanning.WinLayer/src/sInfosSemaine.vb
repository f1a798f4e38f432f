''' <summary>
''' Semaine type trouvée dans une sélection de cellules du calendrier : son code et son libellé.
''' </summary>
Public Structure sInfosSemaine
  ''' <summary>
  ''' Code de la semaine type
  ''' </summary>
  Public strCodeSemaine As String

  ''' <summary>
  ''' Libellé de la semaine type
  ''' </summary>
  Public strLibSemaine As String

End Structure
