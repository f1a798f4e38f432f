' Handles the XGantt chart events of the planning form for creating and deleting task nodes,
' creating and deleting links, and clicks on groups, the time scale and date lines. Node creation
' is a batch: VcNodeCreating runs once per node and shares the counters _NodeCreating_cptNodeTotal
' and _NodeCreating_cptNode1/2 and the list _tabTacheAjoutee with VcNodeCreated, which on the last
' node marks the new tasks, then validates or cancels the history group and resets that state.
' Each node is turned into a task by Action_Node_Ajouter, which fills a task detail form, saves
' it, records history and runs the planning automaton. Link creation works the same way:
' VcLinkCreating opens a history group and a link dialog, and VcLinkCreated propagates constraints
' and validates that group. The scheduling limit date lines are always re-read from the planning
' after a change.
Option Strict Off
Option Explicit On

Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports NETRONIC.XGantt

Partial Public Class frmGanttIndus
    Inherits frmGantt
    'Version Industrielle et Méthode
    'Utilisée pour l'affichage d'un diagramme de gantt



    Private Sub obj_gantt_VcNodeCreating(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcNodeCreatingEventArgs) Handles obj_gantt.VcNodeCreating
        Dim oZoneDonnee As claZoneDonnee
        Dim NewCodeZ As String
        Dim i_NewTacheGroupe As Short
        Dim i_NewTacheGroupeX As Integer
        Dim AffUtilisateur As Boolean = True
        Dim MonRessource As dsRessource0.RESSOURCERow
        Dim NewTacheNumero As Integer
        Dim i_Result As Integer
        Dim i_Indice As Integer
        Dim s1 As String = String.Empty
        Dim NewCodeRes As String
        i_NewTacheGroupe = 0
        NewCodeZ = String.Empty

        'Patch
        If _NodeCreating_cptNodeTotal = 0 Then
            ' A total of zero means this is the first node of a new batch: the added-task list and
            ' created counter are reset, and the batch size is taken from the number of marked
            ' nodes.
            _tabTacheAjoutee.Clear()
            _NodeCreating_cptNode2 = 0
            _NodeCreating_cptNodeTotal = _NodeColMarked.Count
        End If

        ' A history group is opened only if none is open, so every node of one batch shares a
        ' single undo group; VcNodeCreated later validates or cancels it.
        If Not _oPlanning.Historique.Groupe_En_Cours Then _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2150", "Ajout d'une tache"), eTypeGroupeHistorique.PasDId, eTypeActionGroupeHistorique.PasdId, Me.GetDateGauche, Me.GetListeTacheSelectionnee)

        ' With no resource rows loaded, creation is refused and the node's super group, and its
        ' parent group if any, are hidden.
        If _oPlanning.dsRessource.RESSOURCE.GetRowCount <= 0 Then
            e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
            e.Node.SuperGroup.Visible = False
            If e.Node.SuperGroup.SuperGroup IsNot Nothing Then
                e.Node.SuperGroup.SuperGroup.Visible = False
            End If

        ElseIf e.Node.SuperGroup.Name = "" Then
            ' A super group with an empty name is refused the same way.
            e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
            e.Node.SuperGroup.Visible = False
            If e.Node.SuperGroup.SuperGroup IsNot Nothing Then
                e.Node.SuperGroup.SuperGroup.Visible = False
            End If
        Else
            'niveau de projection
            i_NewTacheGroupe = e.Node.SuperGroup.GroupingLevel
            ' The resource code starts as the super group ID; in a single-node batch it is
            ' replaced by the node's DataField 9 below.
            NewCodeRes = e.Node.SuperGroup.ID

            ' Display mode of the main form; values of zero or below fall back to mode 1.
            i_NewTacheGroupeX = _frmMain.AffichageCourant

            'mode d'affichage courant
            If i_NewTacheGroupeX <= 0 Then i_NewTacheGroupeX = 1

            'on crée
Creer:
            Try
                Dim sCodRss As String = String.Empty
                ' A resource is preset only when exactly one node is created: the display mode's
                ' projection zone is resolved, and only if its data type is "RESSOURCE" and a
                ' resource row is found does sCodRss get a code; otherwise it stays empty and
                ' nothing is preset.
                If _NodeCreating_cptNodeTotal = 1 Then
                    NewCodeZ = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(i_NewTacheGroupeX).ZONE_PROJECTION
                    NewCodeRes = CType(e.Node.DataField(9), String)
                    'on verifie si c'est bien une ressource
                    oZoneDonnee = New claZoneDonnee(NewCodeZ)
                    _oAppDonnee.GetCode_ByZone(oZoneDonnee, NewCodeRes)
                    If oZoneDonnee.TypeDonnee = "RESSOURCE" Then
                        MonRessource = _oAppDonnee.GetRessource_ByZone(_oFormStatus.AffichageActif.ZoneProjection, NewCodeRes)
                        If MonRessource IsNot Nothing Then
                            'Ressource OK
                            sCodRss = MonRessource.COD_RESSOURCE
                        End If
                    End If
                End If

                ' -1 is the "no task" marker; Action_Node_Ajouter overwrites it through its ByRef
                ' argument with the new task's identifier.
                NewTacheNumero = -1
                'Sur la projection type Ressources, on code automatiquement dans la row la ligne de la ressource
                If Action_Node_Ajouter(e.Node, sCodRss, NewTacheNumero, Nothing) AndAlso NewTacheNumero <> -1 Then
                    ' Success needs both a True return and a real identifier, because
                    ' Action_Node_Ajouter can return True with -1 when the dialog was cancelled.
                    e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusSuccess
                Else
                    e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
                    ' Setting the total back to zero makes the next VcNodeCreating treat its node
                    ' as the start of a fresh batch and clear _tabTacheAjoutee.
                    _NodeCreating_cptNodeTotal = 0
                    _NodeCreating_cptNode2 = 0
                    _NodeCreating_cptNode1 = 0
                End If


                'There is a task add!
                If NewTacheNumero <> -1 Then
                    ' Stored so VcNodeCreated can mark the node of every task added in this batch.
                    _tabTacheAjoutee.Add(NewTacheNumero)
                    _NodeModifying_cptNode1 += 1

                End If

            Catch ex As Exception
                ' Any exception turns into a refused node and a message box; the batch counters
                ' are left as they are.
                e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0616", "Erreur création de tâche"))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates one task through frmDetailTache and returns its identifier in p_IntRetour (-1 when
    ''' none is loaded). With a node, the form is set up from the node; without one (calendar), the
    ''' start is p_Date or Now, rounded to the registry time unit. The dialog is shown only in
    ''' calendar use or interaction mode User2, otherwise the task is accepted as set up. Returns
    ''' False when setup, validation or the planning automaton fails, and True otherwise, including
    ''' after a cancelled dialog.
    ''' </summary>
    Public Function Action_Node_Ajouter(ByRef p_Node As VcNode, Optional ByVal p_CodeRessource As String = "", Optional ByRef p_IntRetour As Integer = -1, Optional ByVal p_Date As Date = Nothing) As Boolean
        Dim Form As New frmDetailTache(_oBag, _oPlanning)
        Dim i_Pas As Integer
        Dim i_NbPas As Integer
        Dim ra As Integer
        Dim Resultat As Boolean = False
        Dim NewHistorique As New claAppHistorique

        Dim Rep As DialogResult
        Dim i_UniteTemps As Integer
        Dim ClasseTacheModif As claModifTache
        Dim ex As CalreVo.Kernel.claException


        Dim objHist As claAppHistorique

        Form.Formulaire_Configurer(eModeSaisie.Creation, Nothing)
        Form.ClasseGestion.GestionAutomatiqueIndentifiant = False

        'Def. Datefin
        If Not (p_Node Is Nothing) Then
            'Gantt
            If Not Me.f_Configurer_NouvelleTache(p_Node, Form.ClasseGestion) Then
                ' Setup from the node failed: the entry is cancelled and the form released before
                ' returning False, leaving p_IntRetour as the caller passed it.
                Form.ClasseGestion.Annuler()
                Form.Dispose()
                Form = Nothing
                Resultat = False
                Return Resultat
            End If

            ' The resource is preset only in a single-node batch, the counter being shared with
            ' VcNodeCreating.
            If Not String.IsNullOrEmpty(p_CodeRessource) AndAlso _NodeCreating_cptNodeTotal = 1 Then
                Form.SetRessource(p_CodeRessource)
            End If

        Else
            'Calendrier
            If p_Date = Nothing Then p_Date = Now
            ' A p_Date left at its default is replaced by the current time.
            Form.ClasseGestion.Date_Debut_Tache = p_Date
            ' Rounding and the default passage duration apply to every planning type except
            ' BudgetTravail.
            If _oPlanning.Type_Planning <> eTypePlanning.BudgetTravail Then
                'on arrondit au plus proche multiple de l'unité de temps registre
                i_UniteTemps = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Planification, eSousChapitreSysRegistre_General.Charge, eCleSysRegistre_Taches.UnitéDeTemps)
                ' A unit of zero falls back to 30 minutes.
                If i_UniteTemps = 0 Then i_UniteTemps = 30
                ' i_NbPas is the number of unit steps per hour, truncated: 15 gives 4, 7 gives 8.
                ' A unit of 60 or more that is a multiple of 60 gives 1; any other unit of 60 or
                ' more leaves 0 steps and the date unrounded.
                If i_UniteTemps < 60 Then
                    i_NbPas = CInt(Fix(60 / i_UniteTemps))
                ElseIf i_UniteTemps Mod 60 = 0 Then
                    i_NbPas = 1
                End If

                ' Finds the step holding the minute and rounds to its nearer end, the halfway
                ' point rounding up. Unit 15, minute 22: step 2 spans 15 to 30 with half at
                ' 15+7=22, so 22 goes to 30; minute 20 goes to 15. Unit 30, minute 45 goes to 60,
                ' which rolls into the next hour. Seconds are kept, and with unit 7 minutes 57 to
                ' 59 match no step and stay as they are.
                For i_Pas = 1 To i_NbPas
                    If p_Date.Minute = (i_Pas - 1) * i_UniteTemps Then
                        Exit For
                    ElseIf p_Date.Minute = i_Pas * i_UniteTemps Then
                        Exit For
                    ElseIf p_Date.Minute > (i_Pas - 1) * i_UniteTemps AndAlso p_Date.Minute < (i_Pas - 1) * i_UniteTemps + Fix(i_UniteTemps / 2) Then
                        p_Date = p_Date.AddMinutes(-p_Date.Minute)
                        p_Date = p_Date.AddMinutes((i_Pas - 1) * i_UniteTemps)
                        Exit For
                    ElseIf p_Date.Minute >= (i_Pas - 1) * i_UniteTemps + Fix(i_UniteTemps / 2) AndAlso p_Date.Minute < i_Pas * i_UniteTemps Then
                        p_Date = p_Date.AddMinutes(-p_Date.Minute)
                        p_Date = p_Date.AddMinutes(i_Pas * i_UniteTemps)
                        Exit For
                    End If
                Next i_Pas

                ' The rounded date replaces the unrounded one set above.
                Form.ClasseGestion.Date_Debut_Tache = p_Date

                ' Default passage duration read from the same registry chapter as the time unit.
                Form.ClasseGestion.Duree_Passage_Prevue = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Planification, eSousChapitreSysRegistre_General.Charge, eCleSysRegistre_Taches.DurPassageParDefaut)
            End If

            If IsNothing(p_Node) And Not String.IsNullOrEmpty(p_CodeRessource) Then
                Form.SetRessource(p_CodeRessource)
            End If
            ' Passes the management class's current resource code back to SetRessource, after any
            ' preset from p_CodeRessource.
            Form.SetRessource(Form.ClasseGestion.Code_Ressource)
        End If

        Form.Formulaire_Actualiser()

        'Patch v1.6.12: ajout ajout de la condition sur le type 2 d'interaction mode:
        If IsNothing(p_Node) OrElse Me.obj_gantt.InteractionMode = VcInteractionMode.vcInteractionModeUser2 Then
            ' The dialog is shown only for calendar creation or interaction mode User2; in other
            ' modes the node-configured task is accepted without it.
            If Form.ShowDialog(_frmMain) = Windows.Forms.DialogResult.OK Then
                Resultat = True
            End If

            ' The task display is refreshed when the form asks for it, whether or not OK was
            ' pressed.
            If Form.Actualise_Affichage Then
                Me.Formulaire_Mettre_A_jour_Affichage_Tache()
            End If
        Else
            Resultat = True
        End If

        If Resultat Then

            ' The creation element is added to the open history group before the record is
            ' validated.
            NewHistorique.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Tache, Form.ClasseGestion.Enregistrement)
            _oPlanning.Historique.Ajouter_Element(NewHistorique)

            ' A record that fails validation is unloaded and the call returns False.
            If Form.ClasseGestion.Valider Then
                Form.ClasseGestion.Enregistrer()
            Else
                Form.ClasseGestion.Decharger()
                Form.Dispose()
                Form = Nothing
                Resultat = False
                Return Resultat
            End If

            ' Tache_Courante is read right after Nouvelle_Tache; the modification entry marks
            ' every field of that task as created and is queued in ColModifTache.
            _oPlanning.Nouvelle_Tache(Form.ClasseGestion)

            ClasseTacheModif = New claModifTache(_oPlanning.Tache_Courante.ID_TACHE)
            ClasseTacheModif.Action = eTypeActionModification.Creation
            ClasseTacheModif.ModifierTout()
            _oPlanning.ColModifTache.Add(ClasseTacheModif)
            Try
                ' Runs the automaton on the new record with alerts and history on. On an
                ' exception, planning aid and fitting are switched off, the planning menu is
                ' rebuilt and the call returns False.
                _oPlanning.IndusTache_AutomatePlanification(Form.ClasseGestion.Enregistrement, Form.ClasseGestion.Enregistrement.COD_RESSOURCE, claAppPlanning.ePlanif_MajAlertes.Oui, claAppPlanning.ePlanif_Historisation.Oui, claAppPlanning.ePlanif_ActivationManuelle.Non, claAppPlanning.ePlanif_VerifVerrouillees.Non)

            Catch ex
                MessageBox.Show(ex.Message, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Me._frmMain.Configuration_Menu_Planification()
                Form.ClasseGestion.Decharger()
                Form.Dispose()
                Form = Nothing
                Resultat = False
                Return Resultat
            End Try
        End If

        ' Runs on every path that reaches here, including a cancelled dialog, so a still-valid
        ' record is saved.
        If Form.ClasseGestion.Valider Then
            Form.ClasseGestion.Enregistrer()
        End If

        ' The identifier is returned only for a loaded record; VcNodeCreating treats -1 as
        ' failure.
        If Form.ClasseGestion.EstCharger Then
            p_IntRetour = Form.ClasseGestion.Identifiant
        Else
            p_IntRetour = -1
        End If

        Form.ClasseGestion.Decharger()
        Form.Dispose()
        Form = Nothing

        ' Menus refreshed before the final True.
        Me._frmMain.Configuration_Menu_Rapide()
        Me._frmMain.Configuration_Menu_Fichier()
        Resultat = True

        Return Resultat
    End Function

    ''' <summary>
    ''' Counts each created node; the last one of the batch closes it.
    ''' </summary>
    Private Sub obj_gantt_VcNodeCreated(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcNodeCreatedEventArgs) Handles obj_gantt.VcNodeCreated
        Dim i_IdTache As Integer
        _NodeCreating_cptNode2 += 1
        If e.IsLast Then
            _NodeCurr = Nothing
            _TacheCurr = Nothing
            Call _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
            ' Everything is deselected, then each node added in the batch is marked, leaving the
            ' new tasks as the selection.
            Me.Action_SelectionnerTout(False)


            For Each i_IdTache In _tabTacheAjoutee
                obj_gantt.GetNodeByID(i_IdTache).Marked = True
            Next i_IdTache

            'Patch: correction mantis #98 : 
            If _tabTacheAjoutee.Count > 0 Then
                Call Me.Repositionne_Affichage()
                _oPlanning.Historique.Valider_Groupe(Me.GetDateGauche, Me.GetListeTacheSelectionnee)
            Else
                _oPlanning.Historique.Annuler_Groupe()
            End If

            _frmMain.Configuration_Menu_Rapide()
            _frmMain.Configuration_Menu_Planification()

            ' Resetting all batch state makes the next VcNodeCreating start a new batch.
            _tabTacheAjoutee.Clear()
            _NodeCreating_cptNode2 = 0
            _NodeCreating_cptNode1 = 0
            _NodeCreating_cptNodeTotal = 0
        End If
    End Sub

    Private Sub obj_gantt_VcNodeDeleting(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcNodeDeletingEventArgs) Handles obj_gantt.VcNodeDeleting
        ' Deletion is refused in consultation mode; scheduling is invalidated either way, even
        ' when refused.
        If _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
            e.ReturnStatus = VcReturnStatus.vcReturnStatusFailure
        End If
        _frmMain.Planning_rendreInvalideOrdonnancement()
    End Sub

    Private Sub obj_Gantt_VcLinksLeftDoubleClicking(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcLinksClickingEventArgs) Handles obj_gantt.VcLinksLeftDoubleClicking
        ' Detail opens only when exactly one link is under the cursor.
        If e.LinkCollection.Count = 1 Then
            Call Action_Liens_Detail(e.LinkCollection.FirstLink)
        End If
    End Sub

    Private Sub obj_Gantt_VcLinksRightClicking(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcLinksClickingEventArgs) Handles obj_gantt.VcLinksRightClicking
        Dim sMessage As String
        Dim Point As Point
        e.ReturnStatus = VcReturnStatus.vcReturnStatusDefault

        If e.LinkCollection.Count = 1 Then
            ' In consultation mode the menu offers only link details and hides deletion; otherwise
            ' it offers modification.
            If _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
                sMessage = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2789", "Détails du lien") & "…"
                Me.pop_Lien_Modifier.Text = sMessage
                Me.pop_Lien_Supprimer.Visible = False
            Else
                pop_Lien_Modifier.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1126", "Modifier ce lien") & "…"
                Me.pop_Lien_Supprimer.Visible = True
            End If

            ' The clicked link is kept in _LinkCurr for the popup menu items.
            _LinkCurr = e.LinkCollection.FirstLink
            Point = New Point(e.X, e.Y)
            popr_Lien.Show(Me, Point)
        End If
    End Sub

    Private Sub obj_gantt_VcLinkCreating(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcLinkCreatingEventArgs) Handles obj_gantt.VcLinkCreating
        Dim LienCourantPredecesseur As VcLink = Nothing
        Dim LienCourantSuccesseur As VcLink = Nothing
        Dim sSource As String = String.Empty
        Dim sDestination As String = String.Empty
        Dim FormLien As frmDetailLien2
        Dim objtestlvk As VcLink
        Dim Historique_Lien As claAppHistorique

        ' Links may be drawn only in interaction mode User4; any other mode refuses them.
        If obj_gantt.InteractionMode <> VcInteractionMode.vcInteractionModeUser4 Then
            e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
            Exit Sub
        End If

        FormLien = New frmDetailLien2(_oBag, _oPlanning, Nothing)


        objtestlvk = e.Link

        'HISTO: création d'un groupe
        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2250", "Ajout d'un lien"), eTypeGroupeHistorique.PasDId, eTypeActionGroupeHistorique.PasdId, GetDateGauche, GetListeTacheSelectionnee)


        ' DataField 0 of each end node is the task identifier passed to the form. Every failure
        ' path cancels the history group opened above; on success it stays open until
        ' VcLinkCreated validates it.
        If FormLien.Formulaire_Configurer(eModeSaisie.Creation, CInt(objtestlvk.PredecessorNode.DataField(0)), CInt(objtestlvk.SuccessorNode.DataField(0)), 1) Then
            Historique_Lien = New claAppHistorique
            Historique_Lien.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Lien, FormLien.ClasseGestion.Enregistrement)

            If FormLien.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                _oPlanning.Historique.Ajouter_Element(Historique_Lien)
                If FormLien.ClasseGestion.Valider Then
                    FormLien.ClasseGestion.Enregistrer()
                Else
                    e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure

                    _oPlanning.Historique.Annuler_Groupe()
                End If
                ' The duration from the form is copied into the link's DataField 4 after OK, on
                ' the validated and non-validated paths alike.
                objtestlvk.DataField(4) = FormLien.ClasseGestion.Enregistrement.DUREE_LIEN
            Else
                e.ReturnStatus = VcReturnStatus.vcReturnStatusFailure
                _oPlanning.Historique.Annuler_Groupe()
            End If
        Else
            e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure

            _oPlanning.Historique.Annuler_Groupe()
        End If

        FormLien.Dispose()
    End Sub

    Private Sub obj_gantt_VcLinkCreated(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcLinkCreatedEventArgs) Handles obj_gantt.VcLinkCreated
        Dim EnrTache As dsTache1.TACHERow
        Dim objex As claException

        ' DataField 5 is set to 1 and pushed to the chart before the planning is updated.
        e.Link.DataField(5) = 1
        e.Link.Update()

        ' Constraints are propagated from the predecessor, then the successor task.
        _oPlanning.IndusTache_PropagerContraintes(e.Link.PredecessorNode.DataField(0))
        _oPlanning.IndusTache_PropagerContraintes(e.Link.SuccessorNode.DataField(0))

        'Patch v1.1.40: maj de l'historqiue lors de la réalisation d'un lien
        EnrTache = _oPlanning.dsTache.TACHE.FindByID_TACHE(CInt(e.Link.SuccessorNode.DataField(0)))
        ' The automaton runs on the successor task; on an exception, planning aid and fitting are
        ' switched off and the planning menu rebuilt, but the history group is still validated
        ' below.
        Try
            _oPlanning.IndusTache_AutomatePlanification(EnrTache, Nothing, claAppPlanning.ePlanif_MajAlertes.Oui, claAppPlanning.ePlanif_Historisation.Oui, claAppPlanning.ePlanif_ActivationManuelle.Non, claAppPlanning.ePlanif_VerifVerrouillees.Non)

        Catch objex
            MessageBox.Show(objex.Message, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            Me._frmMain.Configuration_Menu_Planification()
        End Try

        _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
        _frmMain.Planning_rendreInvalideOrdonnancement()

        ' Closes the history group opened in VcLinkCreating.
        _oPlanning.Historique.Valider_Groupe(Me.GetDateGauche, Me.GetListeTacheSelectionnee)
        _frmMain.Configuration_Menu_Rapide()
        ' The new link joins the list of visible links.
        Me._tabLinkVisibles.Add(e.Link)
    End Sub

    Private Sub obj_gantt_VcLinkDeleting(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcLinkDeletingEventArgs) Handles obj_gantt.VcLinkDeleting
        ' Interactive link deletion is always refused, yet scheduling is still invalidated.
        e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
        _frmMain.Planning_rendreInvalideOrdonnancement()
    End Sub

    Private Sub obj_gantt_VcLinkDeleted(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcLinkDeletedEventArgs) Handles obj_gantt.VcLinkDeleted
        _frmMain.Planning_rendreInvalideOrdonnancement()
    End Sub

    Private Sub obj_Gantt_VcDiagramLeftClicking(ByVal sender As Object, ByVal e As VcDiagramClickingEventArgs) Handles obj_gantt.VcDiagramLeftClicking
        'ne rien mettre là dedans, cette procedure existe juste pour fournir un descriptif dans la dll NETRONICXGantt...
    End Sub

    Private Sub obj_gantt_VcDiagramLeftDoubleClicking(ByVal sender As Object, ByVal e As VcDiagramClickingEventArgs) Handles obj_gantt.VcDiagramLeftDoubleClicking
    End Sub

    ''' <summary>
    ''' Left empty so the default status lets the chart fold and unfold the group; setting Failure
    ''' here would block that.
    ''' </summary>
    Private Sub obj_gantt_VcGroupLeftDoubleClicking(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcGroupClickingEventArgs) Handles obj_gantt.VcGroupLeftDoubleClicking
        'La gestion de l'affichage par défaut ( plier et déplier ) le fait automatiquement
        'mais dans le cas où e.returnStatus = vcReturnStatusDefault non faire rien
        'mais si e.returnStatus = vcReturnStatusFailure interdir le plier deplier
    End Sub

    Private Sub obj_Gantt_VcGroupRightClicking(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcGroupClickingEventArgs) Handles obj_gantt.VcGroupRightClicking
        Dim Point As Point
        e.ReturnStatus = VcReturnStatus.vcReturnStatusDefault

        ' Group level and name are kept for the projection popup; the super group name is kept
        ' only at level 1 and emptied otherwise.
        _GroupLevelCurr = e.Group.GroupingLevel
        _GroupNameCurr = e.Group.Name

        If _GroupLevelCurr = 1 Then
            _SuperGroupNameCurr = e.Group.SuperGroup.Name
        Else
            _SuperGroupNameCurr = ""
        End If

        ' The selection is cleared and rebuilt before the popup is configured.
        Action_SelectionnerTout(False)
        Xgantt_Nouvelle_Selection_Nodes()

        MenusPopup_Projection_Configurer()
        Point = New Point(e.X, e.Y)
        popr_Projection.Show(Me, Point)
    End Sub

    ''' <summary>
    ''' Shows the planning dates dialog and applies the new limits. BudgetTravail plannings return
    ''' True without a dialog; cancelling returns False.
    ''' </summary>
    Public Function Action_Afficher_Formulaire_Dates() As Boolean
        Dim Form As frmDialogDatesPlanning
        Dim MasqueFrm As Boolean = False

        If _oPlanning.Type_Planning = eTypePlanning.BudgetTravail Then
            Return True
        End If

        Form = New frmDialogDatesPlanning(_oBag, _oPlanning)
        Form.Formulaire_Configurer()

        If Form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then


            ' MasqueFrm records whether this call froze the application, so it unfreezes only what
            ' it froze and a caller that had already frozen it stays frozen.
            If Not _blnFormulaire_Geler Then
                Formulaire_Geler_Application(True)
                _oBag.Progression.Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2137", "Application des modifications")
                _oBag.Progression.Start()
                MasqueFrm = True
            End If

            _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2251", "Changement des dates du planning"))

            ' New limits and the day offset from the dialog are stored before the date lines are
            ' moved.
            _oPlanning.IndusTache_ChangeDates(Form.Date_DebutPlanification, Form.Date_FinPlanification)
            _oPlanning.SysRegistre.Delta_Jours_Ordonancement = Form.Nb_Jour_Diff

            ' Both limit lines are placed from the stored dates, True giving the start and False
            ' the end.
            obj_gantt.DateLineCollection.DateLineByName("LigneLimiteOrdo").Date = _oPlanning.IndusTache_GetDatesPlanification(True)
            obj_gantt.DateLineCollection.DateLineByName("LigneLimiteFinOrdo").Date = _oPlanning.IndusTache_GetDatesPlanification(False)

            _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2146", "Actualisation des tâches"))

            ' Tasks are refreshed under the same progress display.
            Me.Formulaire_Mettre_A_Jour_Taches_Modifiees()


            If MasqueFrm Then
                _oBag.Progression.Stop()
                Formulaire_Geler_Application(False)
            End If

            Form.Dispose()
            Return True
        Else
            Form.Dispose()
            Return False
        End If
    End Function

    Private Sub obj_Gantt_VcTimeScaleLeftDoubleClicking(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcTimeScaleClickingEventArgs) Handles obj_gantt.VcTimeScaleLeftDoubleClicking
        ' Opens the go-to-date action; Failure stops the chart's default double-click behaviour.
        _frmMain.Action_Aller_UneDate()
        e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
    End Sub


    Private Sub obj_Gantt_VcTimeScaleRightClicking(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcTimeScaleClickingEventArgs) Handles obj_gantt.VcTimeScaleRightClicking
        Dim d As Date
        Dim Point As Point
        ' The date under the click is taken, and the guide line is placed ten minutes after it and
        ' shown.
        d = obj_gantt.GetDate(e.X)
        obj_gantt.DateLineCollection.DateLineByName("LigneGuide").Date = d.AddMinutes(10)
        obj_gantt.DateLineCollection.DateLineByName("LigneGuide").Visible = True
        e.ReturnStatus = VcReturnStatus.vcReturnStatusDefault

        Me.MenusPopup_Echelle_Configurer()
        Point = New Point(e.X, e.Y)
        popr_Echelle.Show(Me, Point)
    End Sub

    Private Sub obj_gantt_VcTimeScaleSectionRescaling(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcTimeScaleSectionRescalingEventArgs) Handles obj_gantt.VcTimeScaleSectionRescaling
        Dim Echelle As Short

        Echelle = 0

        ' A new basic unit width of zero is refused; any other width is accepted.
        If e.NewBasicUnitWidth = 0 Then
            e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
        Else
            e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusSuccess
        End If
    End Sub

    Private Sub obj_gantt_VcDateLineModifying(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcDateLineModifyingEventArgs) Handles obj_gantt.VcDateLineModifying
        Dim DateDebutPlanif As Date
        Dim DateFinPlanif As Date
        Dim DatesOk As Boolean

        ' Without the ManipulationLigneOrdo role, moving any date line is refused; with it, only
        ' the two limit lines are processed and others move freely.
        If _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.ManipulationLigneOrdo) Then
            If e.DateLine.Name = "LigneLimiteOrdo" OrElse e.DateLine.Name = "LigneLimiteFinOrdo" Then
                DateDebutPlanif = obj_gantt.DateLineCollection.DateLineByName("LigneLimiteOrdo").Date
                DateFinPlanif = obj_gantt.DateLineCollection.DateLineByName("LigneLimiteFinOrdo").Date

                ' The second argument is True when the start line was dragged and False for the
                ' end line.
                DatesOk = _oPlanning.IndusTache_ChangeDates(e.DateLine.Date, (e.DateLine.Name = "LigneLimiteOrdo"))
                _frmMain.Planning_rendreInvalideOrdonnancement()

                ' Both lines are reset from the stored dates, so the display matches the planning
                ' even when the change was rejected.
                obj_gantt.DateLineCollection.DateLineByName("LigneLimiteOrdo").Date = _oPlanning.IndusTache_GetDatesPlanification(True)
                obj_gantt.DateLineCollection.DateLineByName("LigneLimiteFinOrdo").Date = _oPlanning.IndusTache_GetDatesPlanification(False)
                If DatesOk Then
                    _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
                    _frmMain.Configuration_Menu_Planification()
                Else
                    e.ReturnStatus = VcReturnStatus.vcReturnStatusFailure
                End If

                ' The chart scrolls to the date the line was dragged to.
                Call obj_gantt.ScrollToDate(e.DateLine.Date, VcHorizontalAlignment.vcHorizontalAlignDefault, 1)
            End If
        Else
            e.ReturnStatus = NETRONIC.XGantt.VcReturnStatus.vcReturnStatusFailure
        End If
    End Sub

    Private Sub obj_Gantt_VcDateLineRightClicking(ByVal sender As Object, ByVal EventArgs As NETRONIC.XGantt.VcDateLineClickingEventArgs) Handles obj_gantt.VcDateLineRightClicking
        ' Right-clicking hides any line whose name contains "LigneMarqueur", and the guide line;
        ' other lines stay visible.
        If InStr(1, EventArgs.DateLine.Name, "LigneMarqueur") Or (EventArgs.DateLine.Name = "LigneGuide") Then
            EventArgs.DateLine.Visible = False
        End If
    End Sub

End Class
