''' <summary>
''' Identifies one day to copy by its calendar code, week date and day number.
''' </summary>
Public Structure sCopieSemaine
  ''' <summary>
  ''' Code du calendrier concerné
  ''' </summary>
  Public strCodeCalendrier As String
  ''' <summary>
  ''' La date à copier
  ''' </summary>
  Public dteDateSemaine As Date

  ''' <summary>
  ''' Le numéro du jour copier
  ''' </summary>
  Public shtNumJour As Short

End Structure
