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

  ''' <summary>
  ''' Écart de rang avec la machine d'origine de la tâche (négatif : avant, positif : après)
  ''' </summary>
  Public DistanceDeplacement As Integer

  ''' <summary>
  ''' Prédicat de FindAll : l'entrée désigne la même machine
  ''' </summary>
  Public Function Comparaison_deplacement_Machine(ByVal p_oMachine As sTacheMachinesCompatibles) As Boolean
    Return p_oMachine.Cod_Ressource = Cod_Ressource
  End Function
End Structure
