''' <summary>
''' Holds a node's old task id and its proposed end state after a move. Valide and strMessage
''' carry the outcome of checking that move.
''' </summary>
Friend Structure sNodeModifier
  ''' <summary>
  ''' L'ID de NODE
  ''' </summary>
  Public ID_NODE As String
  ''' <summary>
  ''' Ancien id_tache
  ''' </summary>
  Public ID_TACHE As Int32

  ''' <summary>
  ''' La nouvelle date de Debut
  ''' </summary>
  Public DateFinale As Date
  ''' <summary>
  '''  La nouvelle ressouce
  ''' </summary>
  Public CodeRessourceFinale As String

  ''' <summary>
  ''' La date de fin final
  ''' </summary>
  Public DateFinaleFin As Date
  ''' <summary>
  ''' Duree final
  ''' </summary>
  Public DureeFinale As Int32
  ''' <summary>
  ''' Coisir L'état de validation de déplacement
  ''' </summary>
  Public Valide As Boolean

  ''' <summary>
  ''' Si la tache est planifier ou pas
  ''' </summary>
  Public Planifier As Boolean
  ''' <summary>
  ''' La liste des messages 
  ''' </summary>
  Public strMessage As String

End Structure
