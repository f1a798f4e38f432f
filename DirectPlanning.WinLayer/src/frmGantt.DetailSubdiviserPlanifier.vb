Imports DirectPlanning.AppLayer
Imports NETRONIC.XGantt
Imports CalreVo.DataLayer
Imports CalreVo.Kernel
Imports CalreVo.Windows
Imports Alrirel.PlanningWinControl
Imports ResMe = DirectPlanning.WinLayer.My.Resources

Partial Public Class frmGantt ' Conversion du formulaire Gantt 1.1
    Inherits frmMDIRoot

#Region " VARIABLES "


#End Region

#Region "ACTION SUR LES TACHES"


    ''' <summary>
    ''' Affiche les détails d'une tâche.
    ''' </summary>
    ''' <param name="p_node">Noeud à afficher</param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Detail(Optional ByRef p_node As VcNode = Nothing)

        Dim success_globale As Boolean = False
        Dim l_ColMsg As New Collection

        Dim l_Replanification_globale As Boolean = False ' Variable indiquant si au moins une modification a impacté l'ordonnancement
        Dim l_Modification_Entite As Boolean = False ' Variable indiquant si au moins une modification a impacté les entités
        Dim appTache As claAppGestionTache
        Dim dateCalendrier As Date
        Dim l_AppHistorique As claAppHistorique
        Dim l_eModeSaisie As eModeSaisie

        Dim l_classeModif As claModifTache

        Dim lNode As VcNode
        Dim enr As dsTache1.TACHERow
        Dim enr_last As dsTache1.TACHERow
        Dim chaine As String
        Dim valeur As Object = Nothing

        enr_last = Nothing

        appTache = New claAppGestionTache(_oBag, _oPlanning)

        'Si la collection des colonnes marquées est nothing on arrete la fonction. 
        If _NodeColMarked Is Nothing Then Exit Sub

        ' The automatic-constraints mode is kept as is. Every other mode opens the dialog in
        ' manual MFE mode.
        If _oPlanning.ModeSaisie = eModeSaisie.eContraintes_Automatique Then
            l_eModeSaisie = eModeSaisie.eContraintes_Automatique
        Else
            l_eModeSaisie = eModeSaisie.eContraintes_Manuel_MFE
        End If

        ' The history group opened here is validated at 235 on every path through the method,
        ' even when no dialog was accepted.
        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(ResMe.ID_RES, "_#2736", "Modification d'une tâche"), eTypeGroupeHistorique.GRP_IHM, eTypeActionGroupeHistorique.GRP_ACT_SAISIE, GetDateGauche, GetListeTacheSelectionnee())

        ' When p_node is given, only the marked node with the same ID is processed. Otherwise
        ' every marked node gets its own modal dialog in turn.
        For Each lNode In _NodeColMarked

            'Si le paramètre p_node est renseigné et que le lnode
            If p_node IsNot Nothing AndAlso Not lNode.ID = p_node.ID Then Continue For

            l_AppHistorique = New claAppHistorique

            ' This is a field rather than a local so the dialog's event handlers can reach it.
            ' It is reset for every node, so a Modifiee event records the task currently being
            ' edited.
            _ElementDetail = New claAppHistorique

            ' Field 0 of a node holds the task ID used to load the task.
            Dim IdTacheScelectionne As Int32 = CInt(lNode.DataField(0))
            Dim detail As New frmDetailTache(_oBag, _oPlanning)

            If detail.Formulaire_Configurer(l_eModeSaisie, IdTacheScelectionne) Then

                l_AppHistorique.Initialiser(eTypeActionModification.MODIF, eTypeElementModification.ELEM_TAC, detail.ClasseGestion.Enregistrement)
                Me._ElementDetail.Initialiser(eTypeActionModification.MODIF, eTypeElementModification.ELEM_TAC, detail.ClasseGestion.Enregistrement)

                chaine = detail.ClasseGestion.Code_Ressource
                dateCalendrier = detail.ClasseGestion.Date_Debut_Transition()

                '____add frm modal
                AddHandler detail.Deplacement, AddressOf frm_DetailTache_Deplacement
                AddHandler detail.Deplacement_Tache_Modifiee, AddressOf frm_DetailTache_Modifiee

                If detail.ShowDialog(_frmMain) = Windows.Forms.DialogResult.OK Then

                    ' The history element was initialised before the dialog was shown, and it
                    ' is added only when the dialog returns OK.
                    _oPlanning.Historique.Ajouter_Element(l_AppHistorique)
                    success_globale = True
                    l_ColMsg.Add(detail.ClasseGestion.Enregistrement())

                    l_classeModif = New claModifTache(detail.ClasseGestion.Enregistrement.ID_TACHE)
                    l_classeModif.ModifierTout()
                    _oPlanning.ColModifTache.Add(l_classeModif)

                    '*******Si la tache modifiée posséde un Marqueur portée
                    If detail.ClasseGestion.ColGestionMarqueurs.tab_Taches_Portee IsNot Nothing Then
                        For Each enr In detail.ClasseGestion.ColGestionMarqueurs.tab_Taches_Portee
                            l_classeModif = New claModifTache(enr.ID_TACHE)
                            l_classeModif.ModifMarqueur = True
                            _oPlanning.ColModifTache.Add(l_classeModif)
                        Next
                    End If

                    'Sauvegarde les informations en base et met à jour la collection
                    If detail.ClasseGestion.Valider() = True Then
                        detail.ClasseGestion.Enregistrer()
                    End If

                    If chaine <> detail.ClasseGestion.Code_Ressource OrElse dateCalendrier <> detail.ClasseGestion.Date_Debut_Transition() Then
                        l_Replanification_globale = True
                    End If

                    ' The first accepted task passes its own record and resource code to the
                    ' replanning at 184. A second accepted task clears the record, and the
                    ' resource code is kept only if both tasks share it. For example, tasks on
                    ' R1 and R1 replan with no record and "R1"; tasks on R1 and R2 replan with
                    ' neither.
                    If enr_last Is Nothing Then
                        enr_last = detail.ClasseGestion.Enregistrement
                        valeur = detail.ClasseGestion.Code_Ressource
                    Else
                        enr_last = Nothing
                        If valeur <> detail.ClasseGestion.Code_Ressource Then valeur = Nothing
                    End If

                    Xgantt_AfficherDatesLimites(detail.ClasseGestion)

                Else
                    detail.ClasseGestion.Annuler()
                End If
            End If

            'S'il y a eu un changement sur les contraintes de début et/ou de fin au plus tard de la tâche (saisie directe),
            'appel de la méthode de propagation des contraintes (transitions, alertes, rectification des contraintes, et des dates,
            'soft contraintes et marqueurs) sur les tâches directement ou na liées
            If detail.ClasseGestion.Date_Debut_Au_Plus_Tot_Saisie_Modifiee OrElse detail.ClasseGestion.Date_Fin_Au_Plus_Tard_Saisie_Modifiee Then
                _oPlanning.IndusTache_PropagerContraintes(detail.ClasseGestion.Enregistrement)
            End If

            If detail.Modification_Entite Then l_Modification_Entite = True

            'Mise A jour de l'affichage des tâches, table des modifications, suppression de l'enregistrement, libération de la mémoire, ...
            If detail.Actualise_Affichage Then
                Formulaire_Mettre_A_jour_Affichage_Tache()
            End If

            ' The handlers attached at 96 and 97 are removed before disposal, so each dialog's
            ' AddHandler is paired with a RemoveHandler.
            detail.ClasseGestion.Decharger()

            '____sub frm modal 
            RemoveHandler detail.Deplacement, AddressOf frm_DetailTache_Deplacement
            RemoveHandler detail.Deplacement_Tache_Modifiee, AddressOf frm_DetailTache_Modifiee

            detail.Dispose() : detail = Nothing

        Next

        'Affichage du traitement en cours
        _oBag.Progression.Titre = _oBag.Local.GetText(ResMe.ID_RES, "_#2203", "Modification en cours …")
        ' The progress display starts only after the loop, so it is not shown while the modal
        ' dialogs are open.
        _oBag.Progression.Start() 'Ajout
        _oBag.Progression.ModifierProgression1(20, _oBag.Local.GetText(ResMe.ID_RES, "_#2123", "Actualisation des alertes"))

        'Actualisation des alertes sur tout le planning
        If _NodeColMarked.Count > 0 And success_globale = True Then

            _oPlanning.IndusTache_Actualise_Alertes()

        End If

        _oBag.Progression.ModifierProgression1(50, _oBag.Local.GetText(ResMe.ID_RES, "_#2169", "Lissage du planning"))

        If (success_globale = True) Then

            ' Only claException is caught. In that case the planning aid and calage are
            ' switched off and the planning menu is rebuilt, while other exceptions propagate.
            Try
                'Replanifier les tâches restantes.
                _oPlanning.IndusTache_AutomatePlanification(enr_last, valeur, ClaAppPlanning.ePlanif_MajAlertes.All, ClaAppPlanning.ePlanif_Historisation.HistoAll, ClaAppPlanning.ePlanif_ActivationManuelle.Actif, ClaAppPlanning.ePlanif_VerifVerrouillees.Verrouillees)

            Catch ex As claException
                MessageBox.Show(ex.Message, _oLocal.GetText(ResMe.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                _frmMain.Configuration_Menu_Planification()
            End Try

            'Met à jour l'affichage des données et invalide l'ordonnancement.
            _frmMain.Planning_rendreInvalideOrdonnancement()

            _oBag.Progression.ModifierProgression1(70, _oBag.Local.GetText(ResMe.ID_RES, "_#2170", "Actualisation des tâches"))

            'Mise à jours des tâches affichées et modifiées.
            _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

        End If

        'Actualisation des tâches dans les volets visibles au cours d'une recherche
        _frmMain.MDI_Actualise_Recherche()

        ' This check runs only when no resource or date change already forced a repositioning.
        ' It stops at the first task whose transition start or FE constraint lies outside the
        ' visible window, from GetDateGauche to GetDateDroite.
        If l_Replanification_globale = False Then
            'Vérifier si il y a un mouvement en dehors de la zone visible
            'Pour éviter de lancer la méthode sur toutes les tâches la variable l_Replanification_globale à false,
            'on décharge chaque tâche juste après avoir recupéré sa date de début
            For Each lNode In Me._NodeColMarked
                If Not p_node Is Nothing AndAlso Not lNode.ID = p_node.ID Then Continue For
                l_AppHistorique = New claAppHistorique
                Dim Tache As Int32 = CInt(lNode.DataField(0))
                If appTache.Charger(Tache) = True Then
                    If appTache.Date_Debut_Transition > GetDateDroite() OrElse appTache.GetDateContrainte(eTypeContrainte.FE) > GetDateDroite() Then
                        l_Replanification_globale = True
                    ElseIf appTache.Date_Debut_Transition < GetDateGauche() OrElse (appTache.GetDateContrainte(eTypeContrainte.FE) <> #12/31/1899# AndAlso appTache.GetDateContrainte(eTypeContrainte.FE) < GetDateGauche()) Then
                        l_Replanification_globale = True
                    End If
                End If
                appTache.Decharger()
                If l_Replanification_globale Then Exit For
            Next
        End If

        If l_Replanification_globale = True Then
            Repositionne_Affichage()
        End If

        _oBag.Progression.ModifierProgression1(80, _oBag.Local.GetText(ResMe.ID_RES, "_#2737", "Actualisation des entités"))
        If l_Modification_Entite Then
            _frmMain.MDI_Raffraichir_Donnees("ENTITE")
        End If

        _oBag.Progression.ModifierProgression1(90, _oBag.Local.GetText(ResMe.ID_RES, "_#2081", "Finalisation "))
        _oPlanning.Historique.Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee())

        ' Mise à jour des menus
        _frmMain.Configuration_Menu_Rapide()

        _oBag.Progression.Stop() 'Ajout

        Gantt.Focus()

    End Sub

    ''' <summary>
    ''' Gestion de l'évènement lorsque l'on déplace une tâche dans le formulaire "Détail tâche"
    ''' </summary>
    Private Sub frm_DetailTache_Deplacement(ByRef sender As Object, ByRef e As DeplacementEventArgs)
        ' If the form is frozen, it is unfrozen so the click and repositioning can redraw,
        ' then frozen again. The prior state is restored either way.
        Dim blSaveEtat As Boolean = False
        ' A task that is not on the chart skips the display update, but the history element is
        ' still reset.
        Dim NodeX As VcNode = _obj_Gantt.GetNodeByID(e._lngIdTache)
        If NodeX IsNot Nothing Then
            If _blnFormulaire_Geler Then
                Formulaire_Geler_Application(False)
                blSaveEtat = True
            End If
            Xgantt_Clic_Tache(NodeX)
            Repositionne_Affichage()
            Me.Refresh()
            If blSaveEtat Then Formulaire_Geler_Application(True)
        End If
        ' After a move, the pending history element is rebuilt from the dialog's current
        ' record. A later Deplacement_Tache_Modifiee event then records the state as it stood
        ' after this move.
        _ElementDetail = New claAppHistorique
        _ElementDetail.Initialiser(eTypeActionModification.MODIF, eTypeElementModification.ELEM_TAC, CType(sender, frmDetailTache).ClasseGestion.Enregistrement())
    End Sub
    ''' <summary>
    ''' Gestion de l'évènement survenant lorsque LA tâche a été modifiée dans le formulaire "Détail tâche"
    ''' </summary>
    Private Sub frm_DetailTache_Modifiee(ByRef sender As Object, ByRef e As DeplacementEventArgs)
        ' Same freeze handling as the move handler: unfreeze for the replan and redraw, then
        ' restore.
        Dim blSaveEtat As Boolean = False
        ' Adds the element prepared when the dialog was configured or after the last move,
        ' then marks the whole task as modified.
        _oPlanning.Historique.Ajouter_Element(_ElementDetail)
        Dim l_classeModif As New claModifTache(e._lngIdTache)
        l_classeModif.ModifierTout()
        _oPlanning.ColModifTache.Add(l_classeModif)
        If _blnFormulaire_Geler Then
            Formulaire_Geler_Application(False)
            blSaveEtat = True
        End If
        ' Replans from the task being edited in the dialog, using its current resource code.
        Try
            'Replanifier les tâches restantes.
            _oPlanning.IndusTache_AutomatePlanification(CType(sender, frmDetailTache).ClasseGestion.Enregistrement(), CType(sender, frmDetailTache).ClasseGestion.Code_Ressource, ClaAppPlanning.ePlanif_MajAlertes.All, ClaAppPlanning.ePlanif_Historisation.HistoAll, ClaAppPlanning.ePlanif_ActivationManuelle.Actif, ClaAppPlanning.ePlanif_VerifVerrouillees.Verrouillees)
        Catch ex As claException
            MessageBox.Show(ex.Message, _oLocal.GetText(ResMe.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()

            _frmMain.Configuration_Menu_Planification()

        End Try

        'Met à jours les tâches affichées et modifiées.
        Formulaire_Mettre_A_Jour_Taches_Modifiees()

        'Correction des problèmes liés au changement de la taille de la fenetre détail
        Repositionne_Affichage()
        Me.Refresh()

        If blSaveEtat Then Formulaire_Geler_Application(True)
    End Sub

    ''' <summary>
    ''' Subdivise une tâche en 2 ou sur deux ressources différentes.
    ''' </summary>
    ''' <param name="p_node">Noeud de la tâche à subdiviser.</param>
    ''' <remarks></remarks>
    Public Sub Action_Node_Subdiviser(Optional ByRef p_node As VcNode = Nothing)

        Dim l_IdNode As Integer = 0
        Dim l_ColClasse As Collection
        Dim l_LinkSuppr As VcLink
        Dim l_IdLinkSuppr As String
        Dim l_dlgSubdiviser As frmDialogSubdiviserTache

        l_ColClasse = New Collection

        'Initialisation de l'identifiant de la tâche à cindiviser en fonction du paramétrage du click droit
        If p_node IsNot Nothing Then
            ' An explicit node takes precedence over the current node. An ID of 0 means there
            ' is nothing to split, and the method leaves before opening a history group.
            l_IdNode = p_node.ID
        ElseIf Not _NodeCurr Is Nothing Then
            l_IdNode = _NodeCurr.ID
        End If

        If l_IdNode = 0 Then Exit Sub
        ' On OK this group is validated at 370; on Cancel, or when the task cannot be split, it
        ' is dropped.
        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(ResMe.ID_RES, "_#2738", "Subdivision d'une tâche"), eTypeGroupeHistorique.GRP_IHM, eTypeActionGroupeHistorique.GRP_ACT_SAISIE, GetDateGauche, GetListeTacheSelectionnee())

        'Affichage de l'interface
        l_dlgSubdiviser = New frmDialogSubdiviserTache(_oBag, _oPlanning)
        If Not l_dlgSubdiviser.Formulaire_Configurer(l_IdNode) Then
            MessageBox.Show(_oBag.Local.GetText(ResMe.ID_RES, "_#2739", "Cette tâche ne peut pas être subdivisée : %1", New String() {l_dlgSubdiviser.Message}), _
                             "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            l_dlgSubdiviser.Formulaire_Annulation()
            l_dlgSubdiviser.Dispose() : l_dlgSubdiviser = Nothing
            _oPlanning.Historique.Annuler_Groupe()
        Else
            If l_dlgSubdiviser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                ' Only the parts that exist, initial and/or final, are passed to the
                ' replanning.
                If l_dlgSubdiviser.ClasseInitiale IsNot Nothing Then l_ColClasse.Add(l_dlgSubdiviser.ClasseInitiale.Enregistrement())
                If l_dlgSubdiviser.ClasseFinale IsNot Nothing Then l_ColClasse.Add(l_dlgSubdiviser.ClasseFinale.Enregistrement())

                Liens_Masquer_Tout()

                ' Lien_Supprimer holds link IDs. IDs with no link on the chart are skipped.
                For Each l_IdLinkSuppr In l_dlgSubdiviser.Lien_Supprimer
                    l_LinkSuppr = _obj_Gantt.GetLinkByID(l_IdLinkSuppr)
                    If l_LinkSuppr IsNot Nothing Then _obj_Gantt.DeleteLinkRecord(l_LinkSuppr.AllData)
                Next

                'Libération de la mémoire
                If l_dlgSubdiviser.ClasseInitiale IsNot Nothing Then l_dlgSubdiviser.ClasseInitiale.Decharger()
                If l_dlgSubdiviser.ClasseFinale IsNot Nothing Then l_dlgSubdiviser.ClasseFinale.Decharger()

                'Affichage de la fenetre d'affichage
                _oBag.Progression.Titre = _oBag.Local.GetText(ResMe.ID_RES, "_#2137", "Application des modifications")
                _oBag.Progression.Start()
                _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(ResMe.ID_RES, "_#2169", "Lissage du planning"))

                Try
                    ' Unlike the other replanning calls in this form, this one passes
                    ' NonVerouille.
                    _oPlanning.IndusTache_AutomatePlanificationCollection(l_ColClasse, ClaAppPlanning.ePlanif_MajAlertes.All, ClaAppPlanning.ePlanif_Historisation.HistoAll, ClaAppPlanning.ePlanif_ActivationManuelle.Actif, ClaAppPlanning.ePlanif_VerifVerrouillees.NonVerouille)
                Catch ex As claException
                    MessageBox.Show(ex.Message, _oLocal.GetText(ResMe.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                    _frmMain.Configuration_Menu_Planification()
                End Try

                'Met à jour l'affichage des données et invalide l'ordonnancement.
                _frmMain.Planning_rendreInvalideOrdonnancement()

                _oBag.Progression.ModifierProgression1(50, _oBag.Local.GetText(ResMe.ID_RES, "_#2170", "Actualisation des tâches"))

                'Mise à jours des tâches affichées et modifiées.
                _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
                Liens_Afficher_Connexes_Tache(_NodeCurr)

                _oPlanning.Historique.Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee())

                ' Mise à jour des menus
                _frmMain.Configuration_Menu_Rapide()

                ' Mise à jour des menus
                _frmMain.Configuration_Menu_Fichier()

                _oBag.Progression.Stop()

                If l_dlgSubdiviser.ClasseInitiale IsNot Nothing Then l_dlgSubdiviser.ClasseInitiale.Decharger()
                If l_dlgSubdiviser.ClasseFinale IsNot Nothing Then l_dlgSubdiviser.ClasseFinale.Decharger()
            Else
                _oPlanning.Historique.Annuler_Groupe()
            End If

            l_dlgSubdiviser.Dispose()
            l_dlgSubdiviser = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Bascule du mode "à planifier" à "non planifié" pour toutes les tâches sélectionnées
    ''' </summary>
    ''' <param name="p_Aplanifier">Rester ou sortir de l'état planifié</param>
    ''' <param name="p_Actualise_Affichage">Lancer le planning ?</param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Bascule_APlanifier(ByVal p_Aplanifier As Boolean, Optional ByVal p_Actualise_Affichage As Boolean = True)

        'Si la collection des colonnes marquées est nothing on arrete la fonction. 
        If _NodeColMarked Is Nothing Then Exit Sub

        Dim l_Desactive_Formulaire As Boolean

        'Action de gel de l'application si l'application n'est pas déjà Geler
        If Not _blnFormulaire_Geler Then
            Formulaire_Geler_Application(True)
            l_Desactive_Formulaire = True
        End If

        _oBag.Progression.Titre = _oBag.Local.GetText(ResMe.ID_RES, "_#2137", "Application des modifications")
        _oBag.Progression.Start()
        _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(ResMe.ID_RES, "_#2168", "Modification des tâches"))

        Dim l_PasModifPlan As New List(Of Integer)

        For Each l_NodeIteration As VcNode In _NodeColMarked
            ' Only nodes whose field 26 differs from p_Aplanifier are passed on, by task ID
            ' (field 0). Nodes already in the requested state are left out.
            If p_Aplanifier <> l_NodeIteration.DataField(26) Then
                l_PasModifPlan.Add(l_NodeIteration.DataField(0))
            End If
        Next
        'Si la collection des marqueurs à planifier n'est pas à 0, désactiver l'état planifié de toutes les tâches marquées
        Action_Nodes_Bascule_APlanifier_List(p_Aplanifier, l_PasModifPlan, p_Actualise_Affichage)

        _oBag.Progression.Stop()

        If l_Desactive_Formulaire Then Formulaire_Geler_Application(False)

    End Sub

    ''' <summary>
    ''' Switches every task in the current evidence list. There is no filter on field 26 and no
    ''' progress display, and the display is always refreshed.
    ''' </summary>
    Public Sub Action_Nodes_Bascule_APlanifier_Evidences(ByVal p_Aplanifier As Boolean)
        Dim l_PasModifPlan As New List(Of Integer)
        Dim l_Desactive_Formulaire As Boolean
        ' Action de gel de l'application si l'application n'est pas déjà Geler
        If Not _blnFormulaire_Geler Then
            Formulaire_Geler_Application(True)
            l_Desactive_Formulaire = True
        End If
        For Each r_item As claItemEvidence In _frmMain.Evidence.Liste_Courante
            l_PasModifPlan.Add(r_item.Id_Tache)
        Next
        Action_Nodes_Bascule_APlanifier_List(p_Aplanifier, l_PasModifPlan, True)
        If l_Desactive_Formulaire Then Formulaire_Geler_Application(False)
    End Sub

    Public Sub Action_Nodes_Bascule_APlanifier_List(ByVal p_Aplanifier As Boolean, ByVal p_ListePlanif As List(Of Integer), Optional ByVal p_Actualise_Affichage As Boolean = True)
        ' A Nothing list leaves the method before any history group is opened.
        If p_ListePlanif Is Nothing Then Exit Sub
        Dim TachePortee As dsTache1.TACHERow = Nothing
        Dim l_ColRetour As New Collection
        Dim l_uneTache As New claAppTache(_oBag, _oPlanning)
        Dim l_VcgNodeCollection As VcNodeCollection
        l_VcgNodeCollection = _obj_Gantt.NodeCollection
        l_VcgNodeCollection.SelectNodes(VcSelectionType.vcAll)

        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(ResMe.ID_RES, "_#2740", "Bascule du mode planifier d'une ou plusieurs tâche(s)"), eTypeGroupeHistorique.GRP_IHM, eTypeActionGroupeHistorique.GRP_ACT_SAISIE, GetDateGauche, GetListeTacheSelectionnee())

        For Each l_IdTache As Integer In p_ListePlanif

            ' Each task gets its own management object, which is unloaded at 502 after every
            ' pass.
            Dim l_Appli_GestionTache As New claAppGestionTache(_oBag, _oPlanning)
            'Si la méthode de chargement échoue (tâche déjà chargée),
            'passer à la tâche à planifier suivante
            If Not l_Appli_GestionTache.Charger(l_IdTache) Then _
                Continue For

            TachePortee = l_Appli_GestionTache.Enregistrement
            Dim l_AppHistorique As New claAppHistorique
            l_AppHistorique.Initialiser(eTypeActionModification.MODIF, eTypeElementModification.ELEM_TAC, TachePortee)

            ' False leads to Planifier and True leads to Non_Planifier.
            If p_Aplanifier = False Then
                'Si la procédure de bascule du mode planifié échoue,
                'annuler les modifications apportées à la tâche,
                'décharger la tâche de la mémoire
                If Not l_Appli_GestionTache.Planifier() Then
                    l_Appli_GestionTache.Annuler()
                    l_Appli_GestionTache.Decharger()
                    Continue For
                End If
            Else
                'Si la procédure de bascule du mode non planifié échoue,
                'annuler les modifications apportées à la tâche,
                'décharger la tâche de la mémoire
                If Not l_Appli_GestionTache.Non_Planifier() Then
                    l_Appli_GestionTache.Annuler()
                    l_Appli_GestionTache.Decharger()
                    Continue For
                End If
            End If

            ' The calendar is updated from the record before validation, so Valider checks the
            ' updated record.
            l_uneTache.UpdateCalendrier(TachePortee)

            If l_Appli_GestionTache.Valider() Then

                l_Appli_GestionTache.Enregistrer()
                ' Only the projection is flagged as modified here, not the whole task as in
                ' the detail dialog.
                Dim l_classeModif As New claModifTache(TachePortee.ID_TACHE)
                l_classeModif.ModifProjection = True
                _oPlanning.ColModifTache.Add(l_classeModif)

                l_ColRetour.Add(TachePortee)

                ' A history element is added only for tasks that passed validation and were
                ' saved.
                _oPlanning.Historique.Ajouter_Element(l_AppHistorique)

            End If

            l_Appli_GestionTache.Decharger()

        Next

        'Si la collection des tâches modifiées n'est pas nulle et que la gestion de l'affichage est paramétrée,
        'afficher les modifications
        _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(ResMe.ID_RES, "_#2169", "Lissage du planning"))

        ' Replanning and menu refresh happen only when at least one task was saved and the
        ' display update was requested; the history group is validated in every case.
        If l_ColRetour.Count > 0 And p_Actualise_Affichage = True Then
            Try

                _oPlanning.IndusTache_AutomatePlanificationCollection(l_ColRetour, ClaAppPlanning.ePlanif_MajAlertes.All, _
                                                                      ClaAppPlanning.ePlanif_Historisation.HistoAll, ClaAppPlanning.ePlanif_ActivationManuelle.Actif, _
                                                                      ClaAppPlanning.ePlanif_VerifVerrouillees.Verrouillees)
            Catch ex As claException
                MessageBox.Show(ex.Message, _oLocal.GetText(ResMe.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                _frmMain.Configuration_Menu_Planification()
            End Try

            _oBag.Progression.ModifierProgression1(50, _oBag.Local.GetText(ResMe.ID_RES, "_#2170", "Actualisation des tâches"))

            'Mise à jours des tâches affichées et modifiées.
            _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

            _oPlanning.Historique.Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee())

            'Met à jour l'affichage des données et invalide l'ordonnancement.
            _frmMain.Planning_rendreInvalideOrdonnancement()

            ' Mise à jour des menus
            _frmMain.Configuration_Menu_Rapide()
            _frmMain.Configuration_Menu_Fichier()
            _frmMain.Configuration_Menu_Planification()

        Else
            _oPlanning.Historique.Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee())
        End If
    End Sub

#End Region

End Class
