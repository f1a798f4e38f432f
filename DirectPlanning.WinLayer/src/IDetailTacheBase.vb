Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

''' <summary>
''' Contract for task detail controls. Charger, Sauvegarder and Localiser take their planning or
''' bag ByRef, so an implementation may replace the caller's reference. Change_Code_Ressource and
''' Change_Code_Activite pass their argument ByRef so that handlers can cancel a change and the
''' raiser sees the result. Change_Verrou and Change_Planifier report the new state of the lock or
''' planning flag.
''' </summary>
Public Interface IDetailTacheBase

#Region "Méthodes"

  ''' <summary>
  ''' Méthode permettant de recharger l'affichage du détail.
  ''' </summary>
  ''' <param name="eType">Type d'actualisation qui sera effectué</param>
  Sub Actualise_Affichage(ByVal eType As eTypeActualisation)

  ''' <summary>
  ''' Charge les données depuis la base dans l'objet tache
  ''' </summary>
  ''' <param name="p_oPlanning">Gestionnaire du planning</param>
  ''' <param name="p_oDetail">Objet contenant les informations à charger</param>
  ''' <returns>Boolean indiquant si le chargement s'est bien effectué</returns>
  Function Charger(ByRef p_oPlanning As ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean

  ''' <summary>
  ''' Renseigne l'objet bag pour nous permettre d'utiliser les ressources
  ''' </summary>
  ''' <param name="p_oBag">Bag principal contenant les informations nécessaires à l'application</param>
  Sub Localiser(ByRef p_oBag As claBag)

  ''' <summary>
  ''' Sauvegarde de l'objet dans la base de données
  ''' </summary>
  ''' <param name="p_oPlanning">Gestionnaire du planning</param>
  ''' <returns>Information sur le fait que la sauvegarde s'est bien passée</returns>
  Function Sauvegarder(ByRef p_oPlanning As ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean
  ''' <summary>
  ''' Remettre à zéro les entités
  ''' </summary>
  Sub Raz_Controle()

  ''' <summary>
  ''' Gerer la tache avec un verrou
  ''' </summary>
  ''' <param name="p_blnVerrou">boolean</param>
  Sub Verrouiller(ByVal p_blnVerrou As Boolean)

  ''' <summary>
  ''' Permet de forcer le réarrangement de l'affichage du controle actif
  ''' </summary>
  Sub Control_Agencer()

#End Region

#Region "Events"

  ''' <summary>
  ''' Génèré comme événement lors du changement du verrou 
  ''' </summary>
  ''' <param name="p_blnVerrou">Définie si le verrou est levé ou baissé </param>
  Event Change_Verrou(ByRef sender As Object, ByVal p_blnVerrou As Boolean)

  ''' <summary>
  ''' Génèré comme événement lors du changement du verrou planificateur 
  ''' </summary>
  ''' <param name="p_blnPlanifier">Définie si le verrou planificateur est levé ou baissé </param>
  Event Change_Planifier(ByRef sender As Object, ByVal p_blnPlanifier As Boolean)

  ''' <summary>
  ''' Génèré comme événement lors du changement de la ressource 
  ''' </summary>
  ''' <param name="e">Cancel, Qui dès fois il faut annulé le changement programmation</param>
  Event Change_Code_Ressource(ByRef sender As Object, ByRef e As VsCodeLibellePicker.eventCancelCodeLibelle)

  ''' <summary>
  ''' Génèré comme événement lors du changement de l'activité
  ''' </summary>
  ''' <param name="e">Cancel, Qui dès fois il faut annulé le changment comme par exemple mettre un nouveau code qui n'existe pas </param>
  Event Change_Code_Activite(ByRef sender As Object, ByRef e As VsCodeLibellePicker.eventCancelCodeLibelle)


  ''' <summary>
  ''' Génèré comme événement lors du click sur l'une des graduations
  ''' </summary>
  ''' <param name="e">information sur le marquer sélectionné</param>
  Event ClickMarqueur(ByVal sender As System.Object, ByVal e As EventClickMarqueurTache)

#End Region
End Interface
