' Applies bulk actions to the tasks marked in the Gantt chart: switching the lock, switching the
' finished state (from marked nodes or from the evidence list), editing one marker on the current
' task, copying marked tasks into the planning's copy datasets, and pasting. The modifying actions
' share one pattern: open an automatic history group, load each task with a single reused
' claAppGestionTache, record a history element from the record before changing it, then validate
' and save. Each task saved this way gets a claModifTache in _oPlanning.ColModifTache. The group
' is then closed with Valider_Groupe, or dropped with Annuler_Groupe, and the main form's menus
' are refreshed. Every Charger is meant to be followed by Decharger, because the same task object
' is reused for the next ID.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports CalreVo.Kernel
Imports NETRONIC.XGantt
Imports DirectPlanning.AppLayer

Partial Public Class frmGantt
    Inherits frmMDIRoot

#Region "Declaration des variables"
    'Le Gantt

    'La tâche courante

    'Liste des tâches marquées


    'Flag de gestion de la coupe (copier spécial)

    'Flag de gestion de la sécurité sur les formulaires

#End Region


#Region "Actions liées au nodes"
    ''' <summary>
    ''' Procedure générique d'application d'un verrouillage ou dévérouillage d'une collection de nodes
    ''' </summary>
    ''' <param name="p_Verrouille"></param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Bascule_Verrou(ByVal p_Verrouille As Boolean)

        Dim objTache As claAppGestionTache
        Dim objNode As VcNode

        Dim blnFreeze As Boolean
        Dim objModif As claModifTache
        Dim objCol_Modif As New Collection
        Dim objHisto As claAppHistorique

        ' One task object serves every marked node: it is loaded with Charger and released with
        ' Decharger on each pass of the loop below.
        objTache = New claAppGestionTache(_oBag, _oPlanning)
        ' Returns before freezing the form or opening a history group, so with no marked nodes
        ' nothing has to be undone.
        If _NodeColMarked Is Nothing Then Exit Sub

        ' The form is frozen only if it is not frozen already. blnFreeze records that this call
        ' owns the freeze, so only this call unfreezes it at the end and a caller's freeze is left
        ' alone.
        If _blnFormulaire_Geler = False Then
            Formulaire_Geler_Application(True)
            blnFreeze = True
        End If

        _oBag.Progression.Titre = _oBag.Local.GetText( _
            My.Resources.ID_RES, _
            "_#2137", "Application des modifications")
        _oBag.Progression.Start()

        'Démarrage de la progression des Tache modifiées
        _oBag.Progression.ModifierProgression1(0, "Modification des tâches")

        ' The history group is opened before the loop. Each changed task adds one element to it,
        ' and the group is closed in both branches after the loop.
        With _oPlanning.Historique
            .Ajouter_Groupe(_oBag.Local.GetText( _
                My.Resources.ID_RES, _
                "_#2741", "Bascule du verrou d'une ou plusieurs tâche(s)"), _
                eTypeGroupeHistorique.AUTOMATIQUE, _
                eTypeActionGroupeHistorique.AUCUNE, _
                GetDateGauche, _
                GetListeTacheSelectionnee)
        End With

        ' DataField(0) of a node holds the task ID that Charger expects.
        For Each objNode In _NodeColMarked
            If objTache.Charger(objNode.DataField(0)) Then
                ' Tasks already in the requested lock state are skipped, so they add no history,
                ' no modification entry and no scheduling input.
                If objTache.Verrouiller <> p_Verrouille Then
                    ' The history element is initialised from the record before Verrouiller is
                    ' changed, so it holds the state before the modification.
                    objHisto = New claAppHistorique
                    objHisto.Initialiser(eTypeActionModification.MODIFICATION, _
                                         eTypeElementModification.TACHE_MODIFICATION, _
                                         objTache.Enregistrement)
                    objTache.Verrouiller = p_Verrouille
                    ' Reading Verrouiller back checks whether the setter took the value. If it did
                    ' not, the task is not saved and a warning with the task's identifier, label
                    ' and last message is shown.
                    If objTache.Verrouiller = p_Verrouille Then
                        If objTache.Valider Then
                            If objTache.Enregistrer Then
                                objModif = New claModifTache(objTache.Identifiant)
                                ' ModifEtat marks only a state change on this task for the later
                                ' refresh.
                                objModif.ModifEtat = True
                                _oPlanning.ColModifTache.Add(objModif)
                                ' objCol_Modif gathers the saved records. They are the input of
                                ' the scheduling pass and their count drives the menu choice
                                ' below.
                                objCol_Modif.Add(objTache.Enregistrement)
                                _oPlanning.Historique.Ajouter_Element(objHisto)
                            End If
                        End If
                    Else
                        MessageBox.Show(_oBag.Local.GetText( _
                            My.Resources.ID_RES, _
                            "_#3272", "Tâche : %1 %2%/%3", objTache.Identifiant, objTache.Libelle, objTache.Dernier_Message), _
                            "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
            ' Decharger runs for every node, whether the task loaded, changed or failed.
            objTache.Decharger()
        Next

        'Déterminer les modifications sur les autres tâches
        _oBag.Progression.ModifierProgression1(20, "Lissage du planning")
        ' Scheduling and menu refresh happen only when at least one task changed; otherwise the
        ' history group opened above is closed empty.
        If objCol_Modif.Count > 0 Then

            Try
                ' Reschedules from the changed records, with alert update and history. A
                ' claException is shown to the user and turns off planning aid and snapping, and
                ' the history group is still validated afterwards.
                _oPlanning.IndusTache_AutomatePlanificationCollection(objCol_Modif, _
                    ClaAppPlanning.ePlanif_MajAlertes.AVEC_MAJ_ALERTES, _
                    ClaAppPlanning.ePlanif_Historisation.AVEC, _
                    ClaAppPlanning.ePlanif_ActivationManuelle.SANS, _
                    ClaAppPlanning.ePlanif_VerifVerrouillees.SANS)
            Catch ex As claException

                ' The error caption comes from _oLocal, while the other texts here come from
                ' _oBag.Local.
                MessageBox.Show(ex.Message, _oLocal.GetText( _
                    My.Resources.ID_RES, _
                    "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            End Try

            'Validation de l'historique
            With _oPlanning.Historique
                .Valider_Groupe(GetDateGauche(), GetListeTacheSelectionnee)

            End With

            'Démarrage de la progression des Tache modifiées
            _oBag.Progression.ModifierProgression1(50, "Actualisation des tâches")

            'Mise a jours des taches
            _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

            ' Marks the current ordering as invalid after the lock change.
            _frmMain.Planning_rendreInvalideOrdonnancement()

            _frmMain.Configuration_Menu_Planification()

            ' Selects the ribbon layout from the number of saved tasks. For example, 3 saved tasks
            ' give the multiple-selection layout, and exactly 1 gives the single-task layout.
            If objCol_Modif.Count > 1 Then
                _frmMain.Menu_Ruban_Selection_Tache_Unique(False)
                _frmMain.Menu_Ruban_Selection_Tache_Multiple(True)
            Else
                _frmMain.Menu_Ruban_Selection_Tache_Unique(True)
            End If

            'Configuration des menus rapid et fichier      '15/10/07
            _frmMain.Configuration_Menu_Rapide()
            _frmMain.Configuration_Menu_Fichier()

        Else
            _oPlanning.Historique.Valider_Groupe(GetDateGauche(), GetListeTacheSelectionnee)
        End If
        ' Progress is stopped in both branches, before the form is unfrozen.
        _oBag.Progression.Stop()

        If blnFreeze Then Formulaire_Geler_Application(False)

    End Sub

    ''' <summary>
    ''' Procedure générique d'application du declocage de la conclusion d'une tache
    ''' </summary>
    ''' <param name="p_Termine"></param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Bascule_Termine(ByVal p_Termine As Boolean)
        Dim col_NumTaches As List(Of Integer)
        ' Declared as Object, so DataField is resolved through late binding, and the index is
        ' passed as CShort(0).
        Dim objNode As Object

        If _NodeColMarked Is Nothing Then Exit Sub

        Dim blnFreeze As Boolean
        If _blnFormulaire_Geler = False Then
            Formulaire_Geler_Application(True)
            blnFreeze = True
        End If

        ' Only task IDs are gathered here. The shared list routine does the loading, and it does
        ' not freeze the form itself, which is why the freeze wraps this call.
        col_NumTaches = New List(Of Integer)
        For Each objNode In _NodeColMarked
            col_NumTaches.Add(objNode.DataField(CShort(0)))
        Next

        Action_Nodes_Bascule_Termine_List(col_NumTaches, p_Termine)

        If blnFreeze Then Formulaire_Geler_Application(False)

    End Sub

    ''' <summary>
    ''' Marks as finished every task in the evidence module's current list, always with p_Termine
    ''' set to True.
    ''' </summary>
    Public Sub Action_Nodes_Bascule_Termine_Evidences()
        Dim blnFreeze As Boolean
        Dim col_NumTaches As New List(Of Integer)

        If _blnFormulaire_Geler = False Then
            Formulaire_Geler_Application(True)
            blnFreeze = True
        End If

        ' Id_Tache of each evidence item is the task ID passed to the shared routine.
        For Each objItemEvidence As claItemEvidence In _frmMain.Evidence.Liste_Courante
            col_NumTaches.Add(objItemEvidence.Id_Tache)
        Next

        Action_Nodes_Bascule_Termine_List(col_NumTaches, True)

        If blnFreeze Then Formulaire_Geler_Application(False)

    End Sub
    ''' <summary>
    ''' Procedure générique d'application du declocage de la conclusion d'une tache
    ''' </summary>
    ''' <param name="p_Termine"></param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Bascule_Termine_List(ByVal p_List As List(Of Integer), ByVal p_Termine As Boolean)
        Dim int_Pct_Avancement As Integer
        Dim objTache As claAppGestionTache
        Dim objHisto As claAppHistorique
        Dim objModif As claModifTache
        Dim blnModifier As Boolean = False
        Dim intNumTache As Integer

        ' The target progress is 100 when finishing and 0 when unfinishing. IIf returns Object,
        ' which is converted to Integer on assignment.
        int_Pct_Avancement = IIf(p_Termine, 100, 0)

        objTache = New claAppGestionTache(_oBag, _oPlanning)


        With _obj_Gantt.NodeCollection
            ' Selects every node of the Gantt before the tasks are processed.
            .SelectNodes(VcSelectionType.vcAll)

            'Le 21/03/2013 remplacement des codes
            With _oPlanning.Historique
                .Ajouter_Groupe(_oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#2742", "Bascule du mode terminer d'une ou plusieurs tâche(s)"), _
                    eTypeGroupeHistorique.AUTOMATIQUE, _
                    eTypeActionGroupeHistorique.AUCUNE, _
                    GetDateGauche, _
                    GetListeTacheSelectionnee)
            End With
            For Each intNumTache In p_List
                ' IDs that fail to load are skipped without a history element.
                If Not objTache.Charger(intNumTache) Then Continue For

                ' The history element is built from the record before the change. It is added to
                ' the group only if the task is actually saved.
                objHisto = New claAppHistorique
                objHisto.Initialiser(eTypeActionModification.MODIFICATION, _
                                eTypeElementModification.TACHE_MODIFICATION, _
                            objTache.Enregistrement)

                ' Compares the target percent with the current one. Finishing a task at 40 calls
                ' Terminer, unfinishing a task at 40 resets it to 0, and unfinishing a task
                ' already at 0 does nothing.
                If int_Pct_Avancement <> objTache.Etat_Avancement Then
                    If p_Termine Then
                        objTache.Terminer()
                    Else
                        objTache.Non_Terminer()
                        ' Unfinishing also sets progress to 0 explicitly. The Terminer path does
                        ' not set the percent here.
                        objTache.Etat_Avancement = CShort(int_Pct_Avancement)
                    End If

                    ' A failed Valider or Enregistrer skips the task: it goes neither to the
                    ' modification list nor to the history below.
                    If objTache.Valider Then
                        If Not objTache.Enregistrer Then
                            objTache.Decharger()
                            Continue For
                        End If
                    Else
                        objTache.Decharger()
                        Continue For
                    End If

                    objModif = New claModifTache(objTache.Identifiant)
                    ' ModifierTout flags every aspect of the task for refresh, unlike the lock
                    ' action, which flags only the state.
                    objModif.ModifierTout()
                    _oPlanning.ColModifTache.Add(objModif)
                    _oPlanning.Historique.Ajouter_Element(objHisto)
                    blnModifier = True
                End If
                objTache.Decharger()
            Next

            ' Menus are refreshed only if at least one task changed; otherwise the history group
            ' is closed empty.
            If blnModifier Then
                'Le 21/03/2013 remplacement des codes
                With _oPlanning.Historique
                    .Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee)
                End With

                'Mise a jours des taches
                _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
                ' Calls the Gantt planning aid refresh. This routine starts no scheduling pass of
                ' its own.
                _frmMain.MDI_Gantt_Aide_Planification()

                'Configuration des menus rapid et fichier      '15/10/07
                _frmMain.Configuration_Menu_Rapide()
                _frmMain.Configuration_Menu_Fichier()
                _frmMain.Configuration_Menu_Planification() '28/03/2012
            Else
                _oPlanning.Historique.Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Procédure générique de modification d'un état marqueur 
    ''' </summary>
    ''' <param name="p_NumMarqueur"></param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Modifier_Marqueur(ByVal p_NumMarqueur As Short)

        Dim objTache As claAppGestionTache
        Dim objTacheMarqueur As claAppGestionTacheMarqueur
        Dim objFrmDetailMarqueur As frmDetailMarqueur
        Dim enuModeSaisie As eModeSaisie
        Dim blnRepositionne As Boolean
        Dim objCol_Modif As New Microsoft.VisualBasic.Collection
        Dim objModifTache As claModifTache
        Dim objErreur As claException
        Dim objHisto As claAppHistorique
        Dim objTab_TACHERow As dsTache1.TACHERow

        blnRepositionne = False

        objTache = New claAppGestionTache(_oBag, _oPlanning)

        ' Works on the current task (_TacheCurr), not on the marked nodes. If loading fails, the
        ' last message is shown and no history group is opened.
        If Not objTache.Charger(_TacheCurr.ID_TACHE) Then
            MessageBox.Show(Me, _
                objTache.Dernier_Message, "DirectPlanning 2")
            Exit Sub
        End If

        ' A marker number with no management object ends the call after releasing the task, before
        ' any history is recorded.
        objTacheMarqueur = objTache.ColGestionMarqueurs.GetObjetGestionMarqueur(p_NumMarqueur)
        If objTacheMarqueur Is Nothing Then
            objTache.Decharger()
            Exit Sub
        End If

        'Le 21/03/2013 remplacement des codes
        With _oPlanning.Historique
            ' The group receives two elements up front: the task record, and the marker record as
            ' a creation when the marker is new or a modification otherwise.
            .Ajouter_Groupe(_oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#2204", "Modification d'un marqueur"), _
                    eTypeGroupeHistorique.AUTOMATIQUE, _
                    eTypeActionGroupeHistorique.AUCUNE, _
                    GetDateGauche, _
                    GetListeTacheSelectionnee)

            objHisto = New claAppHistorique
            objHisto.Initialiser(eTypeActionModification.MODIFICATION, _
                            eTypeElementModification.TACHE_MODIFICATION, _
                            objTache.Enregistrement)
            _oPlanning.Historique.Ajouter_Element(objHisto)

            objHisto = New claAppHistorique
            If objTacheMarqueur.EstNouveau Then
                objHisto.Initialiser(eTypeActionModification.CREATION, _
                                eTypeElementModification.TACHE_MARQUEUR_MODIFICATION, _
                                objTacheMarqueur.Enregistrement)

            Else
                objHisto.Initialiser(eTypeActionModification.MODIFICATION, _
                            eTypeElementModification.TACHE_MARQUEUR_MODIFICATION, _
                            objTacheMarqueur.Enregistrement)
            End If
            _oPlanning.Historique.Ajouter_Element(objHisto)

        End With

        ' A simple marker has no dialog and is toggled directly. In standard input mode, a user
        ' without restricted-modification access cannot toggle it, and the group is cancelled.
        If objTacheMarqueur.ConfigMarqueur.Enregistrement.TYPE_MARQUEUR = enuTypeMarqueur.MARQUEUR_SIMPLE Then
            'Ouverture en lecture seule pour Standard
            If _oPlanning.ModeSaisie = eModeSaisie.STANDARD And Not (_oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.Modification_Restreinte) Then
                _oPlanning.Historique.Annuler_Groupe()
                Exit Sub
            End If
            objTacheMarqueur.Basculer_Activation_Marqueur_Simple()
        Else
            'Ouverture en lecture seule pour Standard
            If _oPlanning.ModeSaisie = eModeSaisie.STANDARD And Not (_oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.Modification_Restreinte) Then
                If Not objTacheMarqueur.GetEtatMarqueur().Actif Then
                    _oPlanning.Historique.Annuler_Groupe()
                    Exit Sub
                Else
                    enuModeSaisie = eModeSaisie.STANDARD
                End If
            Else
                enuModeSaisie = eModeSaisie.Modification
            End If

            objFrmDetailMarqueur = New frmDetailMarqueur(_oBag, _oPlanning, Nothing)
            objFrmDetailMarqueur.Formulaire_Configurer(enuModeSaisie, objTache, p_NumMarqueur)
            ' Any dialog result other than OK releases the task and cancels the group.
            If objFrmDetailMarqueur.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                objTache.Decharger()
                _oPlanning.Historique.Annuler_Groupe()
                Exit Sub
            End If
        End If

        ' A validation failure cancels the whole group, including both history elements added
        ' above.
        If Not objTache.Valider() Then
            objTache.Decharger()
            _oPlanning.Historique.Annuler_Groupe()
        Else
            'Ajout de la tâche en cours de modification
            objCol_Modif.Add(_TacheCurr)

            If Not objTache.Enregistrer Then
                objTache.Decharger()
                _oPlanning.Historique.Annuler_Groupe()
                Exit Sub
            Else

                objModifTache = New claModifTache(_TacheCurr.ID_TACHE)
                objModifTache.ModifMarqueur = True
                objModifTache.ModifAlerte = True
                _oPlanning.ColModifTache.Add(objModifTache)

                objCol_Modif.Add(_TacheCurr)
                ' Tasks listed in tab_Taches_Portee are also flagged for marker and alert refresh
                ' and are added to the scheduling input.
                If objTache.ColGestionMarqueurs.tab_Taches_Portee IsNot Nothing Then
                    For Each objTab_TACHERow In objTache.ColGestionMarqueurs.tab_Taches_Portee
                        objModifTache = New claModifTache(objTab_TACHERow.ID_TACHE)
                        objModifTache.ModifMarqueur = True
                        objModifTache.ModifAlerte = True
                        _oPlanning.ColModifTache.Add(objModifTache)
                        objCol_Modif.Add(objTab_TACHERow)
                    Next
                End If

                ' The task is released before scheduling, and reloaded afterwards to read the
                ' dates that scheduling produced.
                objTache.Decharger()
                If objCol_Modif.Count > 0 Then
                    Try
                        _oPlanning.IndusTache_AutomatePlanificationCollection(objCol_Modif, _
                                        ClaAppPlanning.ePlanif_MajAlertes.AVEC_MAJ_ALERTES, _
                                        ClaAppPlanning.ePlanif_Historisation.AVEC, _
                                        ClaAppPlanning.ePlanif_ActivationManuelle.SANS, _
                                        ClaAppPlanning.ePlanif_VerifVerrouillees.SANS)
                    Catch ex As claException
                        objErreur = ex

                        MessageBox.Show(objErreur.Message, _oLocal.GetText( _
                            My.Resources.ID_RES, _
                            "_#0184", "Erreur"), _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' After a scheduling error, planning aid and snapping are turned off and
                        ' the planning menu is rebuilt, to reflect that.
                        _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                        _frmMain.Configuration_Menu_Planification()
                    End Try
                    ' Ordering is marked invalid whether or not scheduling raised an error.
                    _frmMain.Planning_rendreInvalideOrdonnancement()
                End If

                With _oPlanning.Historique
                    .Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee)
                End With

                'Mise a jours des taches
                _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

                ' Repositions the view when the transition start or realisation date of the
                ' reloaded task falls outside the visible window. For example, with the window
                ' ending on the 10th, a realisation date on the 12th triggers a reposition. The
                ' left-side check ignores a realisation date equal to #12/31/1899#.
                If objTache.Charger(_TacheCurr.ID_TACHE) Then
                    If objTache.Date_Debut_Transition > GetDateDroite() OrElse objTache.GetDateContrainte(eTypeContrainte.DATE_REA, -1) > GetDateDroite() Then
                        blnRepositionne = True
                    ElseIf objTache.Date_Debut_Transition < GetDateGauche() OrElse (Not objTache.GetDateContrainte(eTypeContrainte.DATE_REA, -1) = #12/31/1899# AndAlso objTache.GetDateContrainte(eTypeContrainte.DATE_REA, -1) < GetDateGauche()) Then
                        blnRepositionne = True
                    End If
                End If

                ' Decharger also runs when the reload failed.
                objTache.Decharger()

                If blnRepositionne Then Repositionne_Affichage()

                'Configuration des menus rapid et fichier      '15/10/07 
                _frmMain.Configuration_Menu_Rapide()
                _frmMain.Configuration_Menu_Fichier()
                _frmMain.Configuration_Menu_Planification() '28/03/2012
            End If
        End If
    End Sub


    Public Sub Action_Nodes_Copier()

        Dim objTacheRow As dsTache1.TACHERow
        Dim objTacheMarqueurRow As dsTacheMarqueur0.TACHE_MARQUEURRow
        Dim intNumTache As Integer
        Dim objLien As dsLien0.LIENRow
        Dim objLink As VcLink
        Dim objNode As VcNode
        Dim strErreur As String = ""

        Dim blnSelection As Boolean = False

        ' Empties the copy datasets and clears _blnCouperEnCours, so this copy replaces any
        ' earlier copy or pending cut.
        _oPlanning.ClearCopie()
        _blnCouperEnCours = False

        ' With no marked nodes, the copy stays empty and the paste menu is not reconfigured.
        If _NodeColMarked Is Nothing Then Exit Sub


        'Recopier les lignes
        For Each objNode In _NodeColMarked
            intNumTache = objNode.DataField(0)
            ' Each marked task row is imported into dsCopieTache, together with its
            ' technical-element child rows and its marker rows.
            objTacheRow = _oPlanning.dsTache.TACHE.FindByID_TACHE(intNumTache)
            _oPlanning.dsCopieTache.TACHE.ImportRow(objTacheRow)
            For Each objTache_EltTechniqueRow As dsTache1.TACHE_ELEMENT_TECHNIQUERow In objTacheRow.GetTACHE_ELEMENT_TECHNIQUERows
                _oPlanning.dsCopieTache.TACHE_ELEMENT_TECHNIQUE.ImportRow(objTache_EltTechniqueRow)
            Next
            ' On TACHE_MARQUEUR, FindByID_TACHE yields several rows, each of which is imported.
            For Each objTacheMarqueurRow In _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHE(intNumTache)
                _oPlanning.dsCopieTacheMarqueur.TACHE_MARQUEUR.ImportRow(objTacheMarqueurRow)
            Next
            ' Links are read from the Gantt nodes' outgoing links, not from dsLien directly.
            ' dsLien is used only to fetch each matching row by source, destination and type.
            If objNode.OutgoingLinks.Count > 0 Then
                For Each objLink In objNode.OutgoingLinks
                    ' Only links whose successor is also marked are copied, so the copy holds
                    ' only links inside the selection. The lookup uses the link's own type
                    ' (field 3).
                    If objLink.SuccessorNode.Marked Then
                        objLien = _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(intNumTache, objLink.SuccessorNode.DataField(0), objLink.DataField(3))
                        _oPlanning.dsCopieLien.LIEN.ImportRow(objLien)
                    End If
                Next
            End If

        Next

        ' Rebuilds the paste menu so that it reflects the new content of the copy datasets.
        _frmMain.Configuration_Menu_Coller()
    End Sub


    Public Sub Action_Nodes_Coller()
        ' Delegates to the overload with two empty strings and Date.MinValue.
        Action_Nodes_Coller("", "", Date.MinValue)
    End Sub

#End Region


End Class
