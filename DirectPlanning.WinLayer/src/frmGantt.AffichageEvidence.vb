#If Not (INTE_GANTTNEW = 1) Then
Imports DirectPlanning.AppLayer

Partial Public Class frmGantt
Inherits frmMDIRoot


  #Region "GESTION VUE DETAIL"
#Region "CHANGER AFFICHAGE --> SUITE ACTION_CHANGER_AFFICHAGE sur frmganttFormEvents"

  ''' <summary>
  ''' Procedure qui configure l'affichage (objet gantt) en fonction du mode d'affichage choisit
  ''' </summary>
  ''' <param name="p_Key"></param>
  ''' <param name="p_FormulaireConfigurer"></param>
  ''' <param name="p_ConcerveEchelleTemps"></param>
  ''' <remarks></remarks>
  Public Sub Action_Changer_Affichage(ByVal p_Key As String, Optional ByVal p_FormulaireConfigurer As Boolean = False, Optional ByVal p_ConcerveEchelleTemps As Boolean = False, Optional ByVal p_blnReload As Boolean = True)

    Dim Node As NETRONIC.XGantt.VcNode
    Dim blnProgression As Boolean
    Dim IdCurrNode As Integer
    Dim Couleur As Color
    Dim ColSearch(4, 1) As String
    Dim p_date_scroll As Date
    Dim DateVisibleDebut As Date
    Dim DateVisibleFin As Date

    Dim blnPartialLoadDisable As Boolean = False
    Dim LigneAuJour As NETRONIC.XGantt.VcDateLine
    Dim DateDebut As Date
    Dim DateFin As Date
    Dim blnEchelleCondensee As Boolean
    Dim intEchelleTemps As Integer

    Dim col_identifiant_taches_affectees As New List(Of String)

    Dim IdxStore As Integer
    Dim TheVcNodeStore As NETRONIC.XGantt.VcNode

    ' *** INITIALISATIONS DES OPTIONS FORMULAIRE **************************************************
    blnProgression = False
    TheVcNodeStore = Nothing
    IdCurrNode = -1

    ' Read before Changer_Affichage replaces the status. Used again when p_ConcerveEchelleTemps is
    ' True, and to detect an unchanged scale.
    intEchelleTemps = _oFormStatus.Num_Echelle_Temps 'Échelle de temps avant le chargement
    blnEchelleCondensee = _oFormStatus.Echelle_Condensee

    ' Visible dates captured before any reset. They are reused to restore the scale range and the
    ' scroll position at the end.
    _obj_Gantt.GetCurrentViewDates(DateDebut, DateFin)

    'Recupération d'un Noeud présent dans l'écran de Planning
    'afin de permettre de placer l'ascenseur en coherence avec l'affichage précédent
    IdxStore = f_Donne_Position_Affichage(p_date_scroll, TheVcNodeStore)

    'Mode condensé: gestion pb des échelles condensées différentes entre affichages d'un même planning
    'tant qu'on a pas arrêté l'appel à VSPlan.py qui rejoue le calc pour obtenir les dates de début et de fin du planning avant d'être chargé
    _obj_Gantt.TimeScaleStart = Now
    ' Collapses the time range to one instant so the previous layout's range does not carry over.
    ' The real planning dates are set by Xgantt_Changer_Dates_Planning after Changer_Affichage.
    _obj_Gantt.TimeScaleEnd = Now

    ' Only the ID is kept because the ReloadNodes reset drops the node objects. The node is looked
    ' up again once the reload is done.
    If Not (TheVcNodeStore Is Nothing) Then
      IdCurrNode = TheVcNodeStore.ID
    End If

    'sauvegarde des taches sélectionnées avant rechargement
    If Not _NodeColMarked Is Nothing Then
      ' Selection is saved as IDs for the same reason. IDs missing from the new layout are
      ' silently skipped on restore.
      For Each Node In _NodeColMarked
        col_identifiant_taches_affectees.Add(Node.ID)
      Next
    End If
    'on reinitialise le mode de selection pour ne pas avoir de pb ensuite à toucher au noeud selectionné
    Action_SelectionnerTout(False)

    ' blnProgression records that this call did the freeze. Only then does it unfreeze and stop
    ' the progress window at the end.
    If Not _blnFormulaire_Geler Then
      Formulaire_Geler_Application(True)
      blnProgression = True
    End If

    ' When False, nodes and groups are rebuilt as well as the structure. When True, only the
    ' structure (view, scales, calendars, colours, patterns) is reset.
    If p_FormulaireConfigurer = False Then
      'la tache et le noeud courant ne sont plus gerer par si l affichage est conversée ou pas
      _NodeCurr = Nothing
      _oPlanning.Selectionner_Tache(Nothing)

      _obj_Gantt.GetCurrentViewDates(DateVisibleDebut, DateVisibleFin)
      'on sauvegarde les dates courantes dans les préférences utilisateur
      'fait suite aux corrections sur les boutons de déplacement d'une semaine
      _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.SCRUTATION, eSousChapitreSysRegistreUtilisateur.NONE, eCleSysRegistreUtilisateur_Preferences.DateZoneVisible, DateVisibleDebut)
      If blnProgression = True Then
        _oBag.Progression.Titre = _oLocal.GetText(My.Resources.ID_RES, "_#2130", "Actualisation du planning")
        _oBag.Progression.EtatText = _oLocal.GetText(My.Resources.ID_RES, "_#0914", "Etat")
        _oBag.Progression.AfficherBoutonAnnuler = False
        _oBag.Progression.Start()
        _oBag.Progression.ModifierProgression1(0, _oLocal.GetText(My.Resources.ID_RES, "_#2199", "Lecture du mode d'affichage"))
      End If

      _oBag.Progression.ModifierProgression1(0, _oLocal.GetText(My.Resources.ID_RES, "_#3234", "Suppression des objets graphiques (tâches) ..."))
      _obj_Gantt.Reset(NETRONIC.XGantt.VcResetAction.ReloadNodes) 'Suppression des objets graphiques type tâche
      _oBag.Progression.ModifierProgression1(0, _oLocal.GetText(My.Resources.ID_RES, "_#3235", "Suppression des objets graphiques (groupes)..."))
      _obj_Gantt.Reset(NETRONIC.XGantt.VcResetAction.ReloadGroups) 'Suppression des objets graphiques type groupe
      _oBag.Progression.ModifierProgression1(0, _oLocal.GetText(My.Resources.ID_RES, "_#2200", "Chargement de la configuration du planning..."))
      _obj_Gantt.Reset(NETRONIC.XGantt.VcResetAction.ReloadStructure) 'Effacement vue, echelle temps, calendriers, couleurs, motifs

      _obj_Gantt.RecalculateAllStructureCodes()
      _obj_Gantt.Load("")
      _obj_Gantt.PartialLoadThreshold = 100000000
    Else
      _obj_Gantt.Reset(NETRONIC.XGantt.VcResetAction.ReloadStructure) 'Effacement vue, echelle temps, calendriers, couleurs, motifs
      _obj_Gantt.Load("")
    End If

    _obj_Gantt.SuspendLayout()

    _obj_Gantt.SuspendUpdate(True)
    _obj_Gantt.Visible = False
    Xgantt_Update_EchelleTemps(_frmMain.rckAffichage_Temps_Condenser.Checked)

    _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#3231", "Chargement des jours types ..."))
    Chargement_Charger_JoursType()
    _oBag.Progression.ModifierProgression1(10, _oBag.Local.GetText(My.Resources.ID_RES, "_#3232", "Chargement des semaines types ..."))
    Chargement_Charger_SemainesType()
    _oBag.Progression.ModifierProgression1(20, _oBag.Local.GetText(My.Resources.ID_RES, "_#3233", "Chargement des calendriers ..."))
    Chargement_Charger_Calendriers()
    ' Must follow Chargement_Charger_Calendriers, because the ReloadStructure reset cleared the
    ' calendars. The result is Nothing if no calendar has that name.
    _CalendrierEchelle = _obj_Gantt.CalendarCollection.CalendarByName("BaseCalendar")

    _oBag.Progression.ModifierProgression1(75, _oLocal.GetText(My.Resources.ID_RES, "_#2200", "Chargement de la configuration du planning"))
    Chargement_Charger_Maps_Couleurs()
    Chargement_Charger_Maps_Motifs_Marqueurs()
    'Calcul du nombre d'unité par cran en fonction du type du planning
    Select Case _oPlanning.Type_Planning
      ' Third-of-time plannings always step one unit. Other types read the registry, and CShort
      ' throws OverflowException on a value outside the Short range.
      Case eTypePlanning.TiersDuTemps
        _obj_Gantt.TimeUnitsPerStep = CShort(1)
      Case Else
        _obj_Gantt.TimeUnitsPerStep = CShort(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AVANCEMENT_TACHES, eCleSysRegistre_Taches.UnitesParPas))
    End Select

    ' *** EFFECTUER LES TRAITEMENTS DEMANDES ******************************************************
    Dim intIDAffichageEnCours As Integer = Integer.Parse(p_Key)
    ' p_Key must hold integer text, otherwise Integer.Parse throws before anything here runs.
    If _oFormStatus.Changer_Affichage(intIDAffichageEnCours) = True Then
      frmMain.DefInstance.Action_Desactiver_Recherche_et_Liste_Taches()
    End If

    Xgantt_Changer_Dates_Planning(_oFormStatus.DateDebutPlanning, _oFormStatus.DateFinPlanning)
    'Fix Bug 47259
    'En cas de changement de vue on utilise le bouton V
    If intEchelleTemps = _oFormStatus.AffichageActif.Enregistrement.NUM_ECHELLE_TEMPS Then
      If intEchelleTemps < 5 Then
        Action_Changer_EchelleTemps(intEchelleTemps + 1, Nothing, Nothing)
      Else
        Action_Changer_EchelleTemps(intEchelleTemps - 1, Nothing, Nothing)
      End If
      Action_Changer_EchelleTemps(intEchelleTemps, Nothing, Nothing)
    End If

    ' The stored integer is a packed ARGB value. Its alpha is replaced by 230 when applied to the
    ' grid.
    Couleur = Color.FromArgb(_oFormStatus.AffichageActif.Enregistrement.COULEUR_ZONES_INACTIVITE)

    Dim intIdxTimeScale As Integer
    ' Applied to every time scale, but only to section 0 and calendar grid 0. The two branches
    ' differ only in the pattern.
    For intIdxTimeScale = 0 To _obj_Gantt.TimeScaleCollection.Count - 1
      If _oFormStatus.AffichageActif.Enregistrement.FLAG_COULEUR_ZONES_INACTIVITE_DEGRADEE Then
        'les dates d'inactivité sont fonction de la couleur definie en affichage
        _obj_Gantt.TimeScaleCollection.TimeScaleByIndex(Convert.ToInt16(intIdxTimeScale)).Section(0).CalendarGrid(0).Pattern = 62 'Degrader Horizontal
        _obj_Gantt.TimeScaleCollection.TimeScaleByIndex(Convert.ToInt16(intIdxTimeScale)).Section(0).CalendarGrid(0).PatternColor = Color.FromArgb(230, Couleur)
        _obj_Gantt.TimeScaleCollection.TimeScaleByIndex(Convert.ToInt16(intIdxTimeScale)).Section(0).CalendarGrid(0).BackgroundColor = Color.FromArgb(-421996328)
      Else
        _obj_Gantt.TimeScaleCollection.TimeScaleByIndex(Convert.ToInt16(intIdxTimeScale)).Section(0).CalendarGrid(0).Pattern = 5
        _obj_Gantt.TimeScaleCollection.TimeScaleByIndex(Convert.ToInt16(intIdxTimeScale)).Section(0).CalendarGrid(0).PatternColor = Color.FromArgb(230, Couleur)
        _obj_Gantt.TimeScaleCollection.TimeScaleByIndex(Convert.ToInt16(intIdxTimeScale)).Section(0).CalendarGrid(0).BackgroundColor = Color.FromArgb(-421996328)
      End If
    Next

    'Changement COULEUR de la Ligne Limite Ordonnancement
    'En mode réel, on affiche la date limite d'ordonnancement
    'cf tâche 9806 du tdb
    LigneAuJour = _obj_Gantt.DateLineCollection.DateLineByName("LigneLimiteOrdo")
    ' Both ordering limit lines are visible only when the planning type is not Reel.
    LigneAuJour.Visible = (Not (_oPlanning.Type_Planning = eTypePlanning.Reel))
    LigneAuJour.Date = _oPlanning.SysRegistre.Date_Debut_Ordonnancement
    'Changement COULEUR de la Ligne Limite Fin Ordonnancement
    LigneAuJour = _obj_Gantt.DateLineCollection.DateLineByName("LigneLimiteFinOrdo")
    LigneAuJour.Visible = (Not (_oPlanning.Type_Planning = eTypePlanning.Reel))
    LigneAuJour.Date = _oPlanning.SysRegistre.Date_Fin_Ordonnancement
    'on affiche toujours la ligne à aujourd'hui
    LigneAuJour = _obj_Gantt.DateLineCollection.DateLineByName("DateLine")
    LigneAuJour.Visible = True
    ' The today line takes the time of this reload and is not moved again here.
    LigneAuJour.Date = Now

    Chargement_Memoriser_Mode_Affichage()
    Xgantt_Configurer_Layers()
    _oBag.Progression.ModifierProgression1(75, _oLocal.GetText(My.Resources.ID_RES, "_#1886", "Configuration du planning"))
    Action_Afficher_Grille(_oFormStatus.AffichageActif.Enregistrement.FLAG_AFFICHE_GRILLE)
    _frmMain.Configuration_Menu_Affichage_Options(_oFormStatus)


    _oBag.Progression.ModifierProgression1(75, _oLocal.GetText(My.Resources.ID_RES, "_#2201", "Initialisation du planning"))
    If p_FormulaireConfigurer Then
      If claGlobalInfo.ModeTrace Then
        _oBag.Journal.AjouterChrono("frmGantt : Chargement des taches et liens dans Xgantt")
      End If

    End If
    'changement de vue, synchroniser les dates de debut et fin du planning
    'définies dans le gestionnaire des affichages avec les dates du XGANTT
    Xgantt_Changer_Dates_Planning(_oFormStatus.DateDebutPlanning, _oFormStatus.DateFinPlanning)


    'se placer sur la date de la zone visible pour eviter probleme d'initialisation dans
    'le calcul des dates du xgantt
    Action_Aller_UneDate(CDate(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.SCRUTATION, eSousChapitreSysRegistreUtilisateur.NONE, eCleSysRegistreUtilisateur_Preferences.DateZoneVisible)), 0)
    ' Tasks and links are loaded only after calendars, colour maps, layers and planning dates are
    ' in place, and after scrolling to the saved date.
    Chargement_Charger_Taches_et_Liens()

    If p_FormulaireConfigurer = True Then
      If claGlobalInfo.ModeTrace = True Then _oBag.Journal.AjouterChrono("frmGantt : Chargement des échelles de temps")
    Else
      _oBag.Progression.ModifierProgression1(95, _oLocal.GetText(My.Resources.ID_RES, "_#2202", "Agencement final du planning"))
      _oBag.Progression.ModifierProgression1(96, _oLocal.GetText(My.Resources.ID_RES, "_#2735", "Chargement des échelles de temps"))
    End If

    If p_FormulaireConfigurer Then
      Xgantt_Initialiser_EchelleTemps()
      ' Configure mode uses the current edge dates. A layout change uses the dates captured before
      ' the reset.
      Action_Changer_EchelleTemps(_oFormStatus.Num_Echelle_Temps, GetDateGauche, GetDateDroite)
      Action_Changer_ModePointeur(_oFormStatus.Mode_Interaction)
    Else
      'on restaure la selection
      Dim p_idtache As String
      For Each p_idtache In col_identifiant_taches_affectees
        Dim node_en_selection = _obj_Gantt.GetNodeByID(p_idtache)
        If Not node_en_selection Is Nothing Then
          node_en_selection.Marked = True
        End If
      Next

      ' SelectNodes(Marked) narrows the collection to the restored marked nodes, so Count below is
      ' the restored selection size.
      _NodeColMarked = _obj_Gantt.NodeCollection
      _NodeColMarked.SelectNodes(NETRONIC.XGantt.VcSelectionType.Marked)

      Action_Afficher_VueGlobale(_oFormStatus.AffichageVueGlobale)

      'Récupération de la sélection
      If _NodeColMarked.Count > 0 Then
        ' The first marked node becomes the current task. Highlighting is refreshed with the
        ' selection count and reapplied only if active.
        f_Selection_Premiere_Tache_Node()
        'Réafficher les tâches mises en évidence
        'de l'affichage qui vient d'être selectionné
        If Not (_frmMain.Evidence Is Nothing) Then
          'remettre les tâches en evidence avec le bon statut sélectionné
          _frmMain.Evidence.SelectionChange(_NodeColMarked.Count)
          If _frmMain.Evidence.Actif Then
            Action_Mettre_En_Evidence()
          End If
        End If
      End If

      ' Keeping the scale overrides the layout's scale number. The condensed flag is first set
      ' from the layout and then overwritten by the earlier state, so this order matters.
      If p_ConcerveEchelleTemps = True Then
        _oFormStatus.Num_Echelle_Temps = intEchelleTemps
      End If
      Action_Changer_EchelleTemps(_oFormStatus.Num_Echelle_Temps, DateDebut, DateFin)
      Action_Condenser_EchelleTemps(_oFormStatus.Echelle_Condensee)
      If p_ConcerveEchelleTemps = True Then
        Action_Condenser_EchelleTemps(blnEchelleCondensee)
      End If

      Formulaire_Active_Redimensionnement()
    End If

    _oBag.Progression.ModifierProgression1(96, _oLocal.GetText(My.Resources.ID_RES, "_#2124", "Finalisation du chargement."))
    _obj_Gantt.EndLoading()

    ' Skipped only for a resource projection with number 1. Only subgroups one level below each
    ' top group are flagged.
    If _oFormStatus.AffichageActif.ZoneProjection.TypeDonnee <> "RESSOURCE" OrElse _oFormStatus.AffichageActif.ZoneProjection.NumDonnee <> 1 Then
      'les groupes contuctuels sont optimisés pour écrire plus vite leurs noeuds
      ' les groupes améliorés sont toujours déjà opitmisés car cela facilite avec leur contenu en propre au delà des contraintes structurelles
      ' ils sont optimisés par defaut dans xgant, donc on traite pas ici
      For Each vc_group_classique As NETRONIC.XGantt.VcGroup In _obj_Gantt.GroupCollection
        For Each vc_group_classique_sub As NETRONIC.XGantt.VcGroup In vc_group_classique.SubGroups
          vc_group_classique_sub.NodesOptimized = True
        Next
      Next
    End If


    ' Shown again only after the whole rebuild, matching the hide done before loading.
    _obj_Gantt.Visible = True

    f_Localiser_Date_Lines_Xgantt()

    If blnProgression = True Then
      Formulaire_Geler_Application(False)
      _oBag.Progression.Stop()
    End If

    ' The node is Nothing if the stored ID is absent after the reload.
    If IdCurrNode <> -1 Then
      TheVcNodeStore = _obj_Gantt.GetNodeByID(IdCurrNode)
    End If
    f_Positionne_Affichage(IdxStore, DateDebut, TheVcNodeStore)


  End Sub


  ''' <summary>
  ''' Selectionne la premiere tache dans xgantt
  ''' </summary>
  ''' <param name="p_blnAfficherLien"></param>
  ''' <remarks></remarks>
  Private Sub f_Selection_Premiere_Tache_Node(Optional ByVal p_blnAfficherLien As Boolean = True)

    ' The collection is reassigned on each call. The chosen node is the first in collection order,
    ' not screen order.
    _NodeColMarked = _obj_Gantt.NodeCollection

    'Problème de refresh des tâches sur le Gantt après détection dépot
    _NodeColMarked.SelectNodes(NETRONIC.XGantt.VcSelectionType.Marked)

    'Récupération de la sélection
    If _NodeColMarked.Count > 0 Then
      _NodeCurr = _NodeColMarked.FirstNode
      _TacheCurr = _oPlanning.dsTache.TACHE.FindByID_TACHE(_NodeCurr.DataField(eColonneIdNode.Id_Tache))

      'lecture de la table tache_LIEN
      _oPlanning.Selectionner_Tache(_TacheCurr)
      If p_blnAfficherLien Then Liens_Afficher_Connexes_Tache(_NodeCurr)
    End If
  End Sub


  ''' <summary>
  ''' Selectionne la derniere tache dans xgantt
  ''' </summary>
  ''' <param name="p_blnAfficherLien"></param>
  ''' <remarks></remarks>
  Private Sub f_Selection_Derniere_Tache_Node(Optional ByVal p_blnAfficherLien As Boolean = True)

    Dim i As Integer = 0

    _NodeColMarked = _obj_Gantt.NodeCollection

    _NodeColMarked.SelectNodes(NETRONIC.XGantt.VcSelectionType.Marked)

    ' _NodeOrder must be set before this call. The last ID in it is taken as the last task.
    i = _NodeOrder.Count

    If i >= 1 Then

      ' Possible plantage plus tôt car _NodeColMarked n'est pas donné dans l'ordre de l'écran (ordre à revoir )
      _NodeCurr = _obj_Gantt.GetNodeByID(_NodeOrder(i - 1))

      ' _NodeCurr is already replaced when this exits, while _TacheCurr and the planning selection
      ' keep their old values.
      If Not Node_Valide(_NodeCurr) Then
        Exit Sub
      End If

      _TacheCurr = _oPlanning.dsTache.TACHE.FindByID_TACHE(_NodeCurr.DataField(eColonneIdNode.Id_Tache))

      'lecture de la table tache_LIEN
      _oPlanning.Selectionner_Tache(_TacheCurr)

      If p_blnAfficherLien Then Liens_Afficher_Connexes_Tache(_NodeCurr)

    End If

  End Sub


  ''' <summary>
  ''' 
  ''' </summary>
  ''' <param name="p_Mode_Interaction"></param>
  ''' <remarks></remarks>
  Public Sub Action_Changer_ModePointeur(ByVal p_Mode_Interaction As NETRONIC.XGantt.VcInteractionMode)

    _obj_Gantt.InteractionMode = p_Mode_Interaction
    ' Before the form is loaded, only the control mode changes. The saved status and the ribbon
    ' menu stay as they were.
    If _Formulaire_Charge = True Then
      _oFormStatus.Mode_Interaction = p_Mode_Interaction
      _frmMain.Configuration_Menu_ModePointeur(p_Mode_Interaction)
    End If

  End Sub
#End Region
#End Region


#Region "GESTION DES MISES EN EVIDENCE DES TACHES"
  ''' <summary>
  ''' Written into the colour and marker fields to grey a node out.
  ''' </summary>
  Private Sub f_Mise_En_Evidence_Noeud_Actif(ByRef p_Node As NETRONIC.XGantt.VcNode)
    Dim l_tache As dsTache1.TACHERow

    If p_Node Is Nothing Then
      Exit Sub
    End If

    l_tache = _oPlanning.dsTache.TACHE.FindByID_TACHE(CInt(p_Node.ID))

    If l_tache Is Nothing Then
      Exit Sub
    End If

    ' RAFRAICHIR AVEC LES DONNEES CLASSIQUES DE LA TACHE
    Node_SetLignesEtCouleurs(p_Node, l_tache)
    Node_SetMarqueurs(p_Node, l_tache)

    If Not (_frmMain.Evidence Is Nothing) Then
      ' MISE EN EVIDENCE TEMPORAIRE
      p_Node.DataField(eColonneIdNode.CouleurLayer0) = _frmMain.Evidence.Couleur_Courante
      p_Node.DataField(eColonneIdNode.CouleurLayer6) = _frmMain.Evidence.Couleur_Courante
    End If
    p_Node.Update()
  End Sub
  Private Sub f_Mise_En_Evidence_Noeud_Inactif(ByRef p_Node As NETRONIC.XGantt.VcNode)
    Dim i As Short
    Dim cstGanttAffichage As claGanttAffichage

    Dim tblFlagCouleur(4) As Boolean
    Dim tblNomCouleursLayers As String() = New String(4) {}
    Dim l_str_couleur As claStrDonnee

    If p_Node Is Nothing Then
      Exit Sub
    End If

    Try
      ' RAFRAICHIR AVEC LES DONNEES CLASSIQUES DE LA TACHE
      p_Node.DataField(eColonneIdNode.CouleurLayer0) = INACTIF
      p_Node.DataField(eColonneIdNode.CouleurLayer6) = INACTIF


      ' SI LA COULEUR PROPRE NE DOMINE PAS
      ' ON REINITIALISE LA COULEUR AUTOMATIQUE (pas de return long)
      cstGanttAffichage = _oFormStatus.AffichageActif
      tblFlagCouleur(0) = cstGanttAffichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_1
      tblNomCouleursLayers(0) = cstGanttAffichage.Enregistrement.ZONE_COULEUR_LAYER_1
      tblFlagCouleur(1) = cstGanttAffichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_2
      tblNomCouleursLayers(1) = cstGanttAffichage.Enregistrement.ZONE_COULEUR_LAYER_2
      tblFlagCouleur(2) = cstGanttAffichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_3
      tblNomCouleursLayers(2) = cstGanttAffichage.Enregistrement.ZONE_COULEUR_LAYER_3
      tblFlagCouleur(3) = cstGanttAffichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_4
      tblNomCouleursLayers(3) = cstGanttAffichage.Enregistrement.ZONE_COULEUR_LAYER_4
      tblFlagCouleur(4) = cstGanttAffichage.Enregistrement.FLAG_IMPOSE_COULEUR_LAYER_5
      tblNomCouleursLayers(4) = cstGanttAffichage.Enregistrement.ZONE_COULEUR_LAYER_5
      i = 0
      Do

        ' MASQUAGE CLASSIQUE ?
        If cstGanttAffichage.Enregistrement.NB_LIGNE_PAR_TACHE >= i + 1 AndAlso tblFlagCouleur(i) Then
          l_str_couleur = New claStrDonnee(tblNomCouleursLayers(i))

          If p_Node.DataField(11 + i).ToString.Trim.Length > 0 AndAlso _
            fa_Tache_GetCouleur(p_Node, l_str_couleur) <> -99999999.0 Then

            p_Node.DataField(17 + i) = INACTIF

          End If
        End If
        i = i + 1
      Loop Until i >= 5

      'Gestion inactivité
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur0)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur0) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur0) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur1)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur1) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur1) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur2)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur2) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur2) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur3)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur3) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur3) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur4)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur4) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur4) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur5)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur5) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur5) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur6)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur6) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur6) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur7)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur7) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur7) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur8)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur8) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur8) = INACTIF
      If Not String.IsNullOrEmpty(p_Node.DataField(eColonneIdNode.Marqueur9)) AndAlso p_Node.DataField(eColonneIdNode.Marqueur9) <> 0 Then p_Node.DataField(eColonneIdNode.Marqueur9) = INACTIF

      ' If an exception occurs earlier, the method ends without Update and fields already written
      ' keep their new values.
      p_Node.Update()

    Catch ex As Exception

    End Try
  End Sub


  ''' <summary>
  ''' Ensemble trié des objets j de mise en évidence pour une tâche
  ''' NOEUD, STYLE et POSITION
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Liste_Courante() As SortedSet(Of claItemEvidence)
    Get
      Return _lstMiseEnEvidenceCourante
    End Get
    Set(ByVal value As SortedSet(Of claItemEvidence))
      _lstMiseEnEvidenceCourante = value
    End Set
  End Property

  Public Sub Action_Mettre_En_Evidence()

    Dim blnProgression As Boolean = False

    ' Returns before freezing, so there is nothing to unfreeze.
    If _frmMain.Evidence Is Nothing Then Return

    If Not _blnFormulaire_Geler Then
      Formulaire_Geler_Application(True)
      blnProgression = True
    End If

    '-----------------------------------------------------
    ' CALCUL DE LA LISTE DES FLECHES A MODIFIER POUR
    ' NE RAFRAICHIR LA FLECHE QU'UNE FOIS
    ' SUPPRESSIONS ET AJOUTS CONCERNANT LES MEMES FLECHES --> REANIMATION
    Dim col_fleches_tamis As SortedSet(Of claItemEvidence)

    '-----------------------------------------------------
    ' RESTAURER LA MISE EN EVIDENCE PRECEDENTE
    If Not (Liste_Courante Is Nothing) AndAlso Liste_Courante.Count > 0 Then
      ' PAS DE FILTRE ACTUELLEMENT
      ' RESTAURER L'EVIDENCE COURANTE EN SUPPRIMANT LES ANCIENS CRITERES

      ' RECUPERER TOUS LES ITEMS INACTIFS
      ' EN PERDANT L'ORDRE
      col_fleches_tamis = New SortedSet(Of claItemEvidence)(New OrderItemEvidence)

      ' PERMET D'ELIMINER LES FLECHES COMMUNES AUX DEUX COLLECTIONS
      col_fleches_tamis.SymmetricExceptWith(_lstMiseEnEvidenceCourante)
      ' PERMET D'ELIMINER LES FLECHES DES NOUVELLES COLLECTIONS AFIN DIMINUER LAFFICHAGE
      col_fleches_tamis.ExceptWith(_frmMain.Evidence.Liste_Courante)
      ' REMISE EN ETAT INACTIF DES ITEMS DESACTIVES
      For Each item_evidence_inactif As claItemEvidence In col_fleches_tamis

        ' REMISE EN ETAT INACTIF

        Dim node_objet As NETRONIC.XGantt.VcNode
        ' Only tasks highlighted by the previous call and absent from the new list reach here.
        ' SymmetricExceptWith on the empty set copies the previous list, and ExceptWith then
        ' removes the new items. IDs whose node no longer exists are skipped.
        node_objet = _obj_Gantt.GetNodeByID(item_evidence_inactif.Id_Tache)
        If Not node_objet Is Nothing Then
          f_Mise_En_Evidence_Noeud_Inactif(node_objet)
        End If
      Next

      ' PERMET D'ELIMINER LES FLECHES COMMUNES AUX DEUX COLLECTIONS
      col_fleches_tamis = New SortedSet(Of claItemEvidence)(New OrderItemEvidence)
      ' PERMET D'ELIMINER LES FLECHES COMMUNES AUX DEUX COLLECTIONS
      col_fleches_tamis.SymmetricExceptWith(_frmMain.Evidence.Liste_Courante)

    Else
      ' SINON FILTRE ACTUELLEMENT
      ' EVIDENCE NULLE : LA MISE EN EVIDENCE SE BASE UNIQUEMENT SUR LES FILTRES
      ' donc aucun objet mis en évidence Etat Inactif --> aucune évidence ni élément
      ' ON INITIALISE LA COLLECTION DES ARCS AVEC LE TRI PECULIER
      col_fleches_tamis = New SortedSet(Of claItemEvidence)(New OrderItemEvidence)
      ' NOUVELLES MISES EN EVIDENCE

      ' ON SE SERT DES MISES EN EVIDENCE CONTENEUES DANS LE FILTRE
      If Not _frmMain.Evidence Is Nothing AndAlso Not _frmMain.Evidence.Liste_Courante Is Nothing Then

        ' PERMET D'ELIMINER LES FLECHES COMMUNES AUX DEUX COLLECTIONS
        col_fleches_tamis.SymmetricExceptWith(_frmMain.Evidence.Liste_Courante)

        ' Everything is greyed first when the new list has items, or when the key type is Filtre
        ' even with an empty list. The new items are then restored to active below.
        If col_fleches_tamis.Count > 0 OrElse _frmMain.Evidence.TypeCleCourante = eTypesCriteresRapides.Filtre Then

          If _frmMain.Evidence.Statut <> eStatutEvidence.Liste_Selective Then
            ' REMISE EN ETAT INACTIF DE TOUS LES NOEUDS
            ' SAUF CEUX EN EVIDENCE (qui seront remis en état actif dans le code situé juste après)
            _obj_Gantt.NodeCollection.SelectNodes(NETRONIC.XGantt.VcSelectionType.All)

            ' REMISE EN ETAT INACTIF DES ITEMS DESACTIVES
            Dim node_objet As NETRONIC.XGantt.VcNode
            ' SelectNodes(All) makes the loop visit every node, not only the marked ones left by
            ' an earlier SelectNodes(Marked).
            For Each node_objet In _obj_Gantt.NodeCollection

              f_Mise_En_Evidence_Noeud_Inactif(node_objet)
            Next

          End If

        End If
      End If
    End If

    '-----------------------------------------------------
    ' MISE EN EVIDENCE DES CHEMINS
    ' AINSI QUE LE TRAITEMENT SPECIFIQUE : CONDITIONNEMENT DU FONDU
    ' A LA PROPRIETE DE LA TACHE
    If Not (_frmMain.Evidence Is Nothing) AndAlso _frmMain.Evidence.Statut <> eStatutEvidence.Liste_Selective Then
      ' RECODAGE SPECIFIQUE

      '-----------------------------------------------------
      ' COMPLETER L'EVIDENCE (ET LES LIENS) SUR LES TACHES ACTIVES
      For Each item_evidence_actif_sup As claItemEvidence In col_fleches_tamis
        ' In the branch with a previous list, col_fleches_tamis was rebuilt as a full copy of the
        ' new list, so unchanged items are highlighted again. Liste_Selective skips both greying
        ' and highlighting.
        Dim node_objet As NETRONIC.XGantt.VcNode
        node_objet = _obj_Gantt.GetNodeByID(item_evidence_actif_sup.Id_Tache)
        If Not node_objet Is Nothing Then
          f_Mise_En_Evidence_Noeud_Actif(node_objet)
        End If
      Next
    End If

    '---------------------------------------------------------------------------------
    ' SYNCHRONISER CHEMINS ET NOEUDS SUPPRIMERS (rafraichissement pour effacer en vert le chemin)
    _lstMiseEnEvidenceCourante = New SortedSet(Of claItemEvidence)(New OrderItemEvidence)

    ' With status Liste_Selective the saved list stays empty, so the next call takes the branch
    ' with no previous list and greys every node again.
    If Not _frmMain.Evidence Is Nothing AndAlso Not _frmMain.Evidence.Liste_Courante Is Nothing Then
      If _frmMain.Evidence.Statut <> eStatutEvidence.Liste_Selective Then
        ' PERMET D'ELIMINER LES FLECHES COMMUNES AUX DEUX COLLECTIONS
        _lstMiseEnEvidenceCourante.SymmetricExceptWith(_frmMain.Evidence.Liste_Courante)
      End If
      ' Filtering runs after highlighting and uses the same list.
      If _frmMain.Evidence.Filter Then
        Action_Filtrer(_frmMain.Evidence.Filter, _frmMain.Evidence.Liste_Courante)
      End If

    End If

    '---------------------------------------------------------------------------------
    ' ATTENTE ET DEBLOCAGE
    If blnProgression Then

      ' Unfreezes only what this call froze. No progress window is started here.
      Formulaire_Geler_Application(False)
    End If

  End Sub


#End Region

End Class
#End If
