#Region "Enumerates"

''' <summary>
''' Type de mise en évidence
''' </summary>
Public Enum eMiseEnEvidence
  ''' <summary>Basculer du mode consultaion en modification</summary>
  BasculeModification = 1
  ''' <summary>Actualiser</summary>
  Actualiser = 2
  ''' <summary>Notification type Popup ou bien Message systray</summary>
  Notification = 3
  ''' <summary>
  ''' Values start at 1, so a default eMiseEnEvidence (0) matches no named member.
  ''' </summary>
  Import_Elements = 4
End Enum

''' <summary>
''' Type d'emploi type, jour type ou semaine type
''' </summary>
Public Enum eTypeEmploi
  ''' <summary>Jour Type</summary>
  Jour_Type
  ''' <summary>Semaine Type</summary>
  Semaine_Type
End Enum

#End Region
