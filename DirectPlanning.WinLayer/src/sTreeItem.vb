''' <summary>
''' Stucture utilisée ppour définir qu'on a comme données dans le Tag du Node trree
''' </summary>
Public Structure sTreeItem

  ''' <summary>
  ''' Type de l'information (1:Famille , 0:Ressource)
  ''' </summary>
  Public Type As Int32

  ''' <summary>
  ''' Code (Code de la famille, Code de la ressource)
  ''' </summary>
  Public Code As String

  ''' <summary>
  ''' Ordre d'affichage
  ''' </summary>
  Public Ordre As Int32
End Structure
