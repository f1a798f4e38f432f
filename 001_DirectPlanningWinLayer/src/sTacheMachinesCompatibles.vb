''' <summary>
''' Les deux structures suivantes sont pour la gestion des machines compatibles
''' </summary>
Public Structure sTacheMachinesCompatibles

  ''' <summary>
  ''' Famille=False, Ressource=True
  ''' </summary>
  Public Famille_Identique As Boolean

  ''' <summary>
  ''' Code Ressouce
  ''' </summary>
  Public Cod_Ressource As String

  ''' <summary>
  ''' Libellé Ressource
  ''' </summary>
  Public Lib_Ressource As String

  ''' <summary>
  ''' Position
  ''' </summary>
  Public Position As Boolean
End Structure
