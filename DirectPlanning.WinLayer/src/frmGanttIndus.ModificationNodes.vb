' Handles drag, move and resize of task nodes in the Gantt chart in two stages that share
' form-level state. The Modifying handler runs once for each node changed by one user action. It
' checks each node, records the intended result in _TabNodeModifier, and counts nodes against the
' marked selection to find the last one, where it may show a warning dialog and sets _blnPasse.
' The Modified handler, on the event flagged IsLast, applies every recorded entry to its task,
' saves it, runs automatic planning on the changed rows and refreshes the view. An invalid entry
' or a failed validation instead rolls the batch back through f_Annule_Modification and an undo of
' the history group, then resets the counters and unfreezes the form.
Option Strict Off
Option Explicit On

Imports DirectPlanning.AppLayer
Imports NETRONIC.XGantt
Imports CalreVo.Kernel
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports VSCtl10.Ctl

Partial Public Class frmGanttIndus
    Inherits frmGantt

#Region "Variables privées"

#Region "évènements NodeModifying/NodeModified"

    'Booléen pour savoir si un changement de ressource a eu lieu lors du déplacement sur une la classe 2.
    'Boolean pour noter qu'un redimensionnement s'est effectué
    'collection des rows modifiés dans l'évènement NodeModifying.
    'Tableau contenant les messages à afficher lors de la modification d'une tâche

    'Formulaire pour les avertissements propres à la gestion de tache.

    'Variable pour connaitre le code ressource d'origine lors du déplacement d'une tache

#End Region

#End Region

#Region "Evènement VcGantt"

#Region "NodeModifying / NodeModified"


    ''' <summary>
    ''' Runs once for each node in a single drag or resize. e.ReturnStatus set to vcRetStatFalse
    ''' refuses that node's change. Each call appends one sNodeModifier to _TabNodeModifier.
    ''' _NodeModifying_cptNode1 counts the calls of the current action so the last node can be
    ''' found.
    ''' </summary>
    Private Sub obj_gantt_VcNodeModifying(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcNodeModifyingEventArgs) Handles obj_gantt.VcNodeModifying

        ' These flags are set only when the new projection value asks to switch the task between
        ' planned and unplanned. Later they override the task's current planned state in the
        ' recorded entry.
        Dim blnChangementNonPlanif As Boolean = False
        Dim blnChangementPlanif As Boolean = False

        Dim oGesT As New claAppGestionTache(_oBag, _oPlanning)
        Dim sNodeMod As sNodeModifier
        Dim strCodeProj As String
        Dim strCodeRess As String
        Dim li_cptSelected As Integer
        Dim blnAppliqueParTous As Boolean
        Dim dresult As DialogResult
        Dim z_zone As claZoneDonnee
        Dim n1 As VcNode
        Dim n2 As VcNode
        'Gestion du comptage de noeuds
        'Bug node deplacer 2
        li_cptSelected = obj_gantt.NodeCollection.SelectNodes(VcSelectionType.vcMarked)
        'Si nous sommes en planification j'assigne des valeurs qui vont créer des erreurs pour la gestion des tâches.
        If Me._oPlanning.ModeSaisie = eModeSaisie.Planification Then
            ' In planning input mode every node change is refused. Both counters are reset so that
            ' the next action starts from zero.
            Me._NodeModifying_cptNode1 = 0
            Me._NodeModifying_cptNode2 = 0
            e.ReturnStatus = VcReturnStatus.vcRetStatFalse

            Exit Sub
        End If
        'Si c'est le premier noeud je gère l'interdiction.

        If (Me._NodeModifying_cptNode2 <> 0 Or li_cptSelected < _NodeModifying_cptNode1) Then
            ' A new action is detected in two cases: the Modified stage has already run (cptNode2
            ' non-zero), or fewer nodes are now marked than were counted. Example: three nodes
            ' were counted, then one node is dragged alone; 1 < 3, so the counters reset.
            Me._NodeModifying_cptNode1 = 0
            Me._NodeModifying_cptNode2 = 0
            Me._blnDeplacementInterdit = False
        End If
        ' Stays False until the last node of the action is processed. The Modified handler does
        ' nothing beyond field copying while it is False.
        _blnPasse = False
        'Si moins de 2 tâches sont modifiés par la même action
        If Me._NodeModifying_cptNode1 = 0 Then
            ' Per-action setup on the first node. The form is frozen only if it is not frozen
            ' already, and _blnUpdateModif remembers that this action did the freezing, so that
            ' only this action unfreezes it afterwards.
            Me._blnUpdateModif = False
            If Not _blnFormulaire_Geler Then
                Formulaire_Geler_Application(True)
                _blnUpdateModif = True
            End If
            ' Keeps the start date of the first marked node, read from its DataField(1), as the
            ' reference start of the modification.
            If _NodeColMarked.FirstNode IsNot Nothing Then _dteDebutModif = CDate(_NodeColMarked.FirstNode.DataField(1))
            Me._NodeModifying_Changement_Projection = False
            Me._NodeModifying_Resize_Effectue = False

            ' Clearing the message array means the warning dialog is shown only if a resource
            ' change during this action fills it again.
            Me._TabMessage = Nothing

            'Collection des  tâches modifiés avec renvoi de pointeur
            _NodeModifying_colRowTacheModifiees = New Collection

            ' The origin resource is recorded at most once per action. It decides whether later
            ' nodes of the same action may change resource.
            Me._strCodeRessourceOrigine = ""
            Me._blnDeplacementInterdit = False
            _TabNodeModifier.Clear()

        End If
        'verificationd e l'état "vérrouillé" de la tache
        If e.OldNode.DataField(25) = 1 Then
            ' DataField(25) equal to 1 marks a locked task. The change is refused and the counters
            ' are reset, so the remaining calls of this action are treated as a new action.
            MessageBox.Show(_oLocal.GetText(My.Resources.ID_RES, "_#0617", "Tâche verrouillée."), "DirectPlanning 2")
            e.ReturnStatus = VcReturnStatus.vcRetStatFalse
            Me._NodeModifying_cptNode1 = 0
            Me._NodeModifying_cptNode2 = 0
            Exit Sub
        End If

        'Recupération de la tâche
        If Not oGesT.Charger(e.OldNode.DataField(0)) Then
            ' The task id is taken from the old node's DataField(0). If it cannot be loaded, the
            ' change is refused in the same way as a locked task.
            MessageBox.Show(_oLocal.GetText(My.Resources.ID_RES, "_#2779", "Tâche inconnue."), "DirectPlanning 2")
            e.ReturnStatus = VcReturnStatus.vcRetStatFalse
            Me._NodeModifying_cptNode1 = 0
            Me._NodeModifying_cptNode2 = 0
            Exit Sub
        End If
        ' Only modification type 24 compares the projection value of the old node with that of the
        ' new node. Every other type keeps the task's resource.
        If e.ModificationType = CType(24, VcModificationTypes) Then
            'Recupération de la projection d'origine
            z_zone = _oFormStatus.AffichageActif.ZoneProjection
            ' Both codes are looked up through the active projection zone: strCodeProj from the
            ' old node's DataField(9) and strCodeRess from the new node's.
            strCodeProj = _oAppDonnee.GetCode_ByZone(z_zone, CStr(e.OldNode.DataField(9)))
            'Recupération de la projection ACTUELLE
            z_zone = _oFormStatus.AffichageActif.ZoneProjection
            strCodeRess = _oAppDonnee.GetCode_ByZone(z_zone, CStr(e.Node.DataField(9)))
            'On ne laisse pas changer l'état de la tache (planifié /non planifier) 
            If InStr(CStr(e.Node.DataField(9)), "*") > 0 And oGesT.Est_Planifier = True Then
                e.ReturnStatus = VcReturnStatus.vcRetStatOK
                blnChangementNonPlanif = True
            ElseIf InStr(CStr(e.Node.DataField(9)), "*") <= 0 And oGesT.Est_Planifier = False Then
                e.ReturnStatus = VcReturnStatus.vcRetStatOK
                blnChangementPlanif = True
            End If

            'Un changement de projection se produit sur un graph de ressourceON GERE LES Gros problème de gestion de tache
            If _oFormStatus.AffichageActif.ZoneProjection.TypeDonnee = "RESSOURCE" Then
                If strCodeRess <> "" Then

                    n1 = e.OldNode
                    n2 = e.Node
                    If Deplacement_Autoriser_Changement_Projection(n1, n2) Then
                        'test d'autorisation du changement de projection

                        If Me._strCodeRessourceOrigine Is Nothing OrElse Me._strCodeRessourceOrigine.Trim.Length = 0 Then
                            ' The first node that changes resource stores its old projection code
                            ' as the origin. A later node that also changes resource is refused
                            ' when its own resource differs from that origin. Example: tasks on A
                            ' and B are moved together onto C; A is stored, then B ≠ C and B ≠ A,
                            ' so B is refused.
                            If strCodeRess <> oGesT.Code_Ressource Then
                                'Pas même ressource et _codeRessourceOrigine vide =>ON ENREGISTRE LE PREMIER QUI BRR
                                Me._strCodeRessourceOrigine = strCodeProj
                            End If
                        Else
                            'Le test sur la ressource ressource
                            If strCodeRess <> oGesT.Code_Ressource Then
                                'ProjectionActuel=!oldnode.ressource et ProjectionActuel=!Ressource origine
                                If _strCodeRessourceOrigine <> oGesT.Code_Ressource Then
                                    'CasTordus=> je fais le moche
                                    e.ReturnStatus = VcReturnStatus.vcRetStatFalse
                                    ' Setting the forbidden flag makes this node's entry invalid
                                    ' and takes the cancel path at the end of this handler.
                                    Me._blnDeplacementInterdit = True
                                End If
                            End If
                        End If

                        'Recupere le message à afficher
                        If Not Me._blnDeplacementInterdit Then oGesT.Message_Change_Ressource(strCodeRess, Me._TabMessage) 'ByRef tabMessage
                    Else
                        ' Projection change not allowed between these two nodes.
                        e.ReturnStatus = VcReturnStatus.vcRetStatFalse
                        Me._blnDeplacementInterdit = True
                    End If
                Else
                    ' The new projection value gives no resource code.
                    e.ReturnStatus = VcReturnStatus.vcRetStatFalse
                    Me._blnDeplacementInterdit = True
                End If
            Else
                ' Projection changes are refused when the active projection is not a resource
                ' projection.
                e.ReturnStatus = VcReturnStatus.vcRetStatFalse
                Me._blnDeplacementInterdit = True
            End If
            ' Any attempt to change projection invalidates the current scheduling order.
            _frmMain.Planning_rendreInvalideOrdonnancement()
        Else
            ' Si le deplacement est interdit car ressource changé une fois.
            If Not Me._strCodeRessourceOrigine Is Nothing AndAlso Me._strCodeRessourceOrigine.Trim.Length > 0 Then
                ' For other modification types, once an origin resource has been recorded in this
                ' action, every further node is forbidden.
                _blnDeplacementInterdit = True
            End If
        End If

        If Me._NodeModifying_cptNode1 = 0 Then
            ' The resize check is made only on the first node. A start or end resize also
            ' invalidates the scheduling order.
            If e.ModificationType = VcModificationTypes.vcStartModified OrElse e.ModificationType = VcModificationTypes.vcEndModified Then
                Me._NodeModifying_Resize_Effectue = True

                _frmMain.Planning_rendreInvalideOrdonnancement()

            End If
        End If

        'Affecte Affectation des dates debut et fin de tache
        oGesT.Date_Debut_Tache = e.Node.DataField(2)

        'mettre Dans la colection tâche Modifiés renvoyer sur la tâche
        sNodeMod = New sNodeModifier
        ' Node id, task id and new start date (DataField(2)) are recorded. The Modified handler
        ' applies them by reloading the task from ID_TACHE.
        sNodeMod.ID_NODE = e.Node.DataField(0)
        sNodeMod.ID_TACHE = oGesT.Identifiant
        sNodeMod.DateFinale = e.Node.DataField(2)


        'Gestion de la date de fin pour le calage
        If e.ModificationType <> VcModificationTypes.vcMoved AndAlso Me._blnDeplacementInterdit = False Then

            ' The resource is taken from the new node's projection only for a modification that is
            ' not a plain move and only when nothing is forbidden. Otherwise the task keeps its
            ' current resource.
            z_zone = _oFormStatus.AffichageActif.ZoneProjection
            sNodeMod.CodeRessourceFinale = _oAppDonnee.GetCode_ByZone(z_zone, CStr(e.Node.DataField(9)))
        Else
            sNodeMod.CodeRessourceFinale = oGesT.Code_Ressource
        End If

        ' Outside InTemps planning, the end date (DataField(5)) and planned duration
        ' (DataField(3)) are also applied and recorded. InTemps uses the start date only.
        If Me._oPlanning.Type_Planning <> eTypePlanning.InTemps Then
            oGesT.Date_Fin_Tache = e.Node.DataField(5)
            sNodeMod.DateFinaleFin = e.Node.DataField(5)
            oGesT.Duree_Passage_Prevue = e.Node.DataField(3)
            sNodeMod.DureeFinale = e.Node.DataField(3)
        End If

        ' Valider checks the task with the new values. A valid entry takes its planned state from
        ' the switch flags, or else from the task. An invalid entry carries the task's last
        ' message for the error box in the Modified handler.
        If Me._blnDeplacementInterdit = False AndAlso oGesT.Valider Then
            'Gestion du changement de l'état planifié / non planifié
            If blnChangementNonPlanif = True Then
                sNodeMod.Planifier = False
            ElseIf blnChangementPlanif = True Then
                sNodeMod.Planifier = True
            Else
                sNodeMod.Planifier = oGesT.Est_Planifier()
            End If
            sNodeMod.Valide = True
        Else
            sNodeMod.Valide = False
            sNodeMod.strMessage = oGesT.Dernier_Message
        End If


        ' The task is only checked here and then released. Saving happens in the Modified handler
        ' from the recorded entry.
        oGesT.Decharger()

        'Ajout à la collection
        Me._TabNodeModifier.Add(sNodeMod)


        ' The node counts as the last one when the counter reaches the marked count, or when
        ' nothing is marked (a single unmarked node). Example: with three marked nodes, the third
        ' call opens the dialog.
        If Me._blnDeplacementInterdit = False Then

            Me._NodeModifying_cptNode1 = Me._NodeModifying_cptNode1 + 1
            If Me._NodeModifying_cptNode1 >= li_cptSelected Or li_cptSelected = 0 Then
                'déplacement d'un chtit groupe de taches 
                If _frmAvert Is Nothing Then _frmAvert = New frmAvertissementTache(_oBag, _oPlanning)
                ' The warning form is created once and reused. It is configured for several tasks
                ' when more than one node was counted.
                Me._frmAvert.Formulaire_Configurer(Me._NodeModifying_cptNode1 > 1, _TabMessage)
                blnAppliqueParTous = True
                If Not _TabMessage Is Nothing Then
                    For Each blnVar As Boolean In _TabMessage
                        If blnVar = True Then
                            blnAppliqueParTous = False
                            Exit For
                        End If
                    Next
                End If
                _blnPasse = True
                ' -1 means no task detail is opened after processing.
                _intTacheDeplacementModifier = -1
                If blnAppliqueParTous = False Then
                    ' Yes keeps every change. OK also stores the first entry's task id so its
                    ' detail opens at the end. Any other result marks the first entry invalid,
                    ' which makes the Modified handler cancel the whole batch.
                    dresult = _frmAvert.ShowDialog(Me)

                    If dresult = DialogResult.Yes Then
                    ElseIf dresult = DialogResult.OK Then
                        _intTacheDeplacementModifier = Me._TabNodeModifier(0).ID_TACHE
                    Else
                        sNodeMod = Me._TabNodeModifier.Item(0)
                        sNodeMod.Valide = False
                        Me._TabNodeModifier.Item(0) = sNodeMod
                        Me._blnDeplacementInterdit = True
                    End If

                End If
            End If
        Else
            ' On the forbidden path the first recorded entry is marked invalid with a cancellation
            ' message, and the error box is shown once, on the last node. The node change itself
            ' is accepted here; the rollback is done in the Modified handler when it finds the
            ' invalid entry.
            sNodeMod = Me._TabNodeModifier.Item(0)
            sNodeMod.Valide = False
            sNodeMod.strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#2780", "Modification annulée.")
            Me._TabNodeModifier.Item(0) = sNodeMod
            Me._NodeModifying_cptNode1 = Me._NodeModifying_cptNode1 + 1
            If Me._NodeModifying_cptNode1 >= li_cptSelected Or li_cptSelected = 0 Then
                _blnPasse = True
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2781", "Vous avez tenté de déplacer une tâche sur un emplacement non valide."), _
                                    "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            e.ReturnStatus = VcReturnStatus.vcRetStatOK
        End If

    End Sub

    'Evènement lancé après la modification d'une tâche
    Private Sub obj_gantt_VcNodeModifiedEx(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcNodeModifiedExEventArgs) Handles obj_gantt.VcNodeModifiedEx
        ' Runs after each node change. On the event flagged IsLast it applies, saves or rolls back
        ' every entry recorded by the Modifying handler.
        Dim blnCalCriticite As Boolean = False
        Dim dteDebutVisible As DateTime
        Dim dteFinVisible As DateTime
        Dim tacheModif As claModifTache
        Dim n As VcNode
        Dim n2 As VcNode = Nothing
        Dim oGesT As New claAppGestionTache(_oBag, _oPlanning)
        Dim li_indexTab As Integer
        Dim l_sizeSelection As Integer
        Dim li_nbPas As Integer
        Dim oHistorique As claAppHistorique
        Dim li_pasMinutes As Integer
        Dim fTacheGroupe As dsTache1.TACHERow = Nothing
        Dim li_pas As Integer
        Dim dtdateVar As Date

        Dim colTacheModifs As Collection

        'Bug node deplacer 2
        _obj_gantt.GetCurrentViewDates(dteDebutVisible, dteFinVisible)
        If Not Me._CalendrierEchelle Is Nothing Then
            l_sizeSelection = Me._CalendrierEchelle.CalcDuration(dteDebutVisible, dteFinVisible)
        End If

        ' The chart's own node with this id and the event node both get their DataField(1) set to
        ' the new start. DataField(28) to (31) of the event node get the same value. This runs for
        ' every node, even before the early exit.
        n = obj_gantt.GetNodeByID(e.Node.ID)
        If Not n Is Nothing Then
            n.DataField(1) = e.Node.DataField(2)
            n.DataField(2) = e.Node.DataField(2)
            n.Update()
        End If

        e.Node.DataField(1) = e.Node.DataField(2)
        e.Node.DataField(28) = e.Node.DataField(2)
        e.Node.DataField(29) = e.Node.DataField(2)
        e.Node.DataField(30) = e.Node.DataField(2)
        e.Node.DataField(31) = e.Node.DataField(2)

        ' Until the Modifying handler has seen the last node of the action, nothing more is done.
        If Me._blnPasse = False Then
            Exit Sub
        End If

        _frmMain.Action_Desactiver_Filtrage()
        ' A non-zero cptNode2 tells the next Modifying call that a new action has begun.
        Me._NodeModifying_cptNode2 = Me._NodeModifying_cptNode2 + 1


        Dim sNodeMod As sNodeModifier
        Dim blnHist1 As Boolean = True

        ' Only the final event of the batch applies changes, so that all nodes are handled
        ' together with one history group.
        If e.IsLast Then

            'Mettre dans la collection ici les tâches modifiés afin de modifier celle-ci dans le cas ou un sélection de 
            'Node est sélectionné

            _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2248", "Traitement en cours")
            _oBag.Progression.Start()
            'Geler l'application s'elle ne l'est pas
            If Not _blnFormulaire_Geler Then
                Formulaire_Geler_Application(True)
                _blnUpdateModif = True
            End If

            colTacheModifs = New Collection
            ' First pass: any invalid entry cancels the whole batch. The error box is skipped when
            ' the move was forbidden, because the Modifying handler has already reported it.
            For Each sNodeMod In _TabNodeModifier
                If sNodeMod.Valide = False Then
                    If Me._blnDeplacementInterdit = False Then
                        MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2787", "Erreur lors de la validation d'une tâche :%/%1%/Les modifications vont être annulées.", sNodeMod.strMessage), _
                                       "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    ' Rollback order: flag every recorded node's task as modified, undo the
                    ' history group if it validates, refresh the MDI and menus, reset the
                    ' counters, unfreeze if this action froze the form, then stop the progress
                    ' display.
                    f_Annule_Modification()
                    If _oPlanning.Historique.Valider_Groupe(Nothing, Nothing) Then
                        _oPlanning.Historique.Defaire(_oBag)
                    End If
                    _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
                    _frmMain.Configuration_Menu_Planification()
                    _frmMain.Configuration_Menu_Rapide()
                    Me._NodeModifying_cptNode1 = 0
                    Me._NodeModifying_cptNode2 = 0
                    If Me._blnUpdateModif Then
                        Formulaire_Geler_Application(False)

                    End If
                    Me._blnPasse = False
                    _oBag.Progression.Stop()
                    Exit Sub
                End If


            Next
            li_indexTab = 0

            Dim x As Integer = 0
            x = _TabNodeModifier.Count
            For Each sNodeMod In _TabNodeModifier
                ' Progress is (index / count) × 100 − 30. With 4 entries the third reports 2/4 ×
                ' 100 − 30 = 20.
                _oBag.Progression.ModifierProgression1(CInt((li_indexTab / x) * 100 - 30), _oBag.Local.GetText(My.Resources.ID_RES, "_#2249", "Traitement des tâches"))
                li_indexTab = li_indexTab + 1

                ' One history group is opened before the first task. Each task's record is then
                ' added to it as an element, so a rollback undoes the group as one.
                If blnHist1 Then

                    _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(My.Resources.ID_RES, "_#2784", "Déplacement d'une ou plusieurs tâche(s)"), eTypeGroupeHistorique.Action, _
                                              eTypeActionGroupeHistorique.Standard, GetDateGauche, GetListeTacheSelectionnee)
                    blnHist1 = False
                End If

                'Chargement de la tâche
                If Not oGesT.Charger(sNodeMod.ID_TACHE, False) Then
                    ' Every entry was loaded in the Modifying handler, so a task that cannot be
                    ' loaded here raises an exception instead of a message.
                    Throw New claException("Internal Error : Unknow task", "obj_gantt_VcNodeModifiedEx")
                End If

                ' For an unplanned task whose transition duration is not imposed, a positive
                ' transition is cleared. The start date read beforehand is assigned again after
                ' the transition is cleared.
                If oGesT.Est_Planifier = False AndAlso oGesT.Imposer_Duree_Transition = False AndAlso oGesT.Duree_Transition > 0 Then
                    dtdateVar = oGesT.Date_Debut_Tache
                    oGesT.Duree_Transition = 0
                    oGesT.Date_Debut_Tache = dtdateVar
                End If

                If fTacheGroupe Is Nothing Then
                    fTacheGroupe = oGesT.Enregistrement
                End If
                ' Each task row is collected for the automatic planning run after the loop.
                colTacheModifs.Add(oGesT.Enregistrement)

                oHistorique = New claAppHistorique
                oHistorique.Initialiser(eTypeActionModification.Modification, eTypeElementModification.Tache, oGesT.Enregistrement)

                _oPlanning.Historique.Ajouter_Element(oHistorique)

                'Gestion de la date de fin pour le calage Application des changements

                If Me._oPlanning.Type_Planning = eTypePlanning.InTemps Then
                    oGesT.Date_Debut_Tache = sNodeMod.DateFinale
                Else
                    ' The snap step in minutes comes from the registry, and a value of 0 falls
                    ' back to 30.
                    li_pasMinutes = CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Gantt, eCleSysRegistre_Taches.TimeSnapTache))
                    If li_pasMinutes = 0 Then li_pasMinutes = 30

                    ' Slots per hour: 30 gives 2 and 15 gives 4. A multiple of 60 gives 1. Any
                    ' other value above 60 leaves li_nbPas at 0, so the loop below does not run and
                    ' nothing is snapped.
                    If li_pasMinutes < 60 Then
                        li_nbPas = CInt(Fix(60 / li_pasMinutes))
                    Else
                        If li_pasMinutes Mod 60 = 0 Then
                            li_nbPas = 1
                        End If
                    End If

                    ' Snaps the start minute to the nearest multiple of li_pasMinutes within the hour. With
                    ' li_pasMinutes = 15, minute 36 becomes 30 and minute 37 becomes 45, because Fix(15 / 2)
                    ' = 7 is the rounding point. The end date gets the same minute value, not its
                    ' own rounded one. Minutes past the last full slot are left as they are (with
                    ' li_pasMinutes = 25, minute 55 stays 55).
                    For li_pas = 1 To li_nbPas
                        ' A minute already on a slot boundary leaves both dates unchanged.
                        If sNodeMod.DateFinale.Minute = (li_pas - 1) * li_pasMinutes Then
                            Exit For
                        End If

                        If sNodeMod.DateFinale.Minute = li_pas * li_pasMinutes Then
                            Exit For
                        End If

                        If sNodeMod.DateFinale.Minute > (li_pas - 1) * (li_pasMinutes) Then
                            If sNodeMod.DateFinale.Minute < (li_pas - 1) * (li_pasMinutes) + Fix(li_pasMinutes / 2) Then

                                sNodeMod.DateFinale = sNodeMod.DateFinale.AddMinutes(-sNodeMod.DateFinale.Minute)
                                sNodeMod.DateFinale = sNodeMod.DateFinale.AddMinutes((li_pas - 1) * li_pasMinutes)

                                sNodeMod.DateFinaleFin = sNodeMod.DateFinaleFin.AddMinutes(-sNodeMod.DateFinaleFin.Minute)
                                sNodeMod.DateFinaleFin = sNodeMod.DateFinaleFin.AddMinutes((li_pas - 1) * li_pasMinutes)

                                Exit For
                            End If
                        End If

                        If sNodeMod.DateFinale.Minute >= (li_pas - 1) * (li_pasMinutes) + Fix(li_pasMinutes / 2) Then
                            If sNodeMod.DateFinale.Minute < li_pas * li_pasMinutes Then

                                sNodeMod.DateFinale = sNodeMod.DateFinale.AddMinutes(-sNodeMod.DateFinale.Minute)
                                ' When li_pas * li_pasMinutes is 60, adding it after clearing the minutes moves
                                ' the date into the next hour.
                                sNodeMod.DateFinale = sNodeMod.DateFinale.AddMinutes(li_pas * li_pasMinutes)

                                sNodeMod.DateFinaleFin = sNodeMod.DateFinaleFin.AddMinutes(-sNodeMod.DateFinaleFin.Minute)
                                sNodeMod.DateFinaleFin = sNodeMod.DateFinaleFin.AddMinutes(li_pas * li_pasMinutes)
                                Exit For
                            End If
                        End If
                    Next
                    ' The snapped start is applied. Outside InTemps the duration is set again
                    ' further on.
                    oGesT.Date_Debut_Tache = sNodeMod.DateFinale
                End If

                ' The planned state is changed only when the recorded value differs from the
                ' task's current state.
                If sNodeMod.Planifier <> oGesT.Est_Planifier Then
                    If sNodeMod.Planifier = True Then
                        oGesT.Planifier()
                    Else
                        oGesT.Non_Planifier()
                    End If
                End If

                ' The recorded final resource is applied. The third argument is taken from the
                ' warning form's Resultats(6).
                oGesT.ChangeCodeRessource(sNodeMod.CodeRessourceFinale, False, _frmAvert.Resultats(6))

                If Me._oPlanning.Type_Planning <> eTypePlanning.InTemps Then
                    oGesT.Duree_Passage_Prevue = sNodeMod.DureeFinale
                End If

                'ValidationGestionTache=> propagation des contraintes est incluse
                _oPlanning.IndusTache_PropagerContraintes(oGesT.Enregistrement) 'appel rajouté

                'enregistrement de la tâche 
                If oGesT.Valider Then

                    ' After a successful save, a claModifTache flagged entirely modified is queued
                    ' in ColModifTache for refresh.
                    If oGesT.Enregistrer() Then
                        'validation et enregistrement ok
                        tacheModif = New claModifTache(oGesT.Identifiant)
                        tacheModif.ModifierTout()
                        _oPlanning.ColModifTache.Add(tacheModif)
                    End If
                Else
                    'annulation des modifs graphiques et sortie
                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2844", "Erreur lors de la validation d'une tâche (#%1 - %2)%/%3.%/Les modifications vont être annulées.", CStr(oGesT.Identifiant), oGesT.Libelle, oGesT.Dernier_Message), _
                                   "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    'sauvegarder tout de même la tâche et enregistrer celle-ci pour notifier ERP (elle n'est pas enregistrée
                    'dans lla BD mais signalée comme modifié) Pas trop le choix...
                    tacheModif = New claModifTache(oGesT.Identifiant)
                    ' Even on a validation failure the task is queued as modified. The batch is
                    ' then rolled back in the same order as in the first pass.
                    tacheModif.ModifierTout()
                    _oPlanning.ColModifTache.Add(tacheModif)

                    oGesT.Decharger()
                    f_Annule_Modification()
                    If _oPlanning.Historique.Valider_Groupe(Nothing, Nothing) Then
                        _oPlanning.Historique.Defaire(_oBag)
                    End If
                    _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
                    _frmMain.Configuration_Menu_Planification()
                    _frmMain.Configuration_Menu_Rapide()
                    Me._NodeModifying_cptNode1 = 0
                    Me._NodeModifying_cptNode2 = 0
                    If Me._blnUpdateModif Then
                        Formulaire_Geler_Application(False)

                    End If
                    Me._blnPasse = False
                    _oBag.Progression.Stop()
                    Exit Sub
                End If

                oGesT.Decharger()
            Next

            ' The list is emptied only after every entry has been applied, so the next action
            ' starts with no leftover entries.
            _TabNodeModifier.Clear()

            _oBag.Progression.ModifierProgression1(70, _oBag.Local.GetText(My.Resources.ID_RES, "_#2788", "Lissage des tâches"))
            Try
                ' Automatic planning runs once on all collected rows, with alert update and
                ' history. A claException is shown to the user and turns off planning aid and
                ' calage; other exceptions are not caught here.
                _oPlanning.IndusTache_AutomatePlanificationCollection(colTacheModifs, ClaAppPlanning.ePlanif_MajAlertes.Oui, ClaAppPlanning.ePlanif_Historisation.Oui, _
                                                                     ClaAppPlanning.ePlanif_ActivationManuelle.Non, ClaAppPlanning.ePlanif_VerifVerrouillees.Non)
            Catch ex1 As claException

                MessageBox.Show(ex1.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                _frmMain.Configuration_Menu_Planification()

            End Try
            _oBag.Progression.ModifierProgression1(90, _oBag.Local.GetText(My.Resources.ID_RES, "_#2170", "Actualisation des tâches"))

            _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

            'NODE TRIE
            n2 = Me._NodeColMarked.FirstNode
            ' The view is repositioned on the start date of the first marked node, if any.
            If Not n2 Is Nothing Then f_Positionne_Affichage(1, CDate(n2.DataField(2)), n2)
            ' The history group opened in the loop is closed with the current left date and
            ' selection.
            _oPlanning.Historique.Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee)
            _frmMain.Configuration_Menu_Planification()
            _frmMain.Configuration_Menu_Rapide()
            ' The counters are reset so that the next node action starts fresh, and the form is
            ' unfrozen only if this action froze it.
            Me._NodeModifying_cptNode1 = 0
            Me._NodeModifying_cptNode2 = 0
            If Me._blnUpdateModif Then
                Formulaire_Geler_Application(False)

            End If

            _oBag.Progression.Stop()

            'Resetaggfocus
            _obj_gantt.Focus()
            ' Opens the detail of the task chosen with the warning dialog's OK result.
            If _intTacheDeplacementModifier <> -1 Then
                Action_Nodes_Detail(Gantt.GetNodeByID(_intTacheDeplacementModifier))
            End If
        End If

    End Sub


    ''' <summary>
    ''' Queues a claModifTache for each recorded entry, using its node id, so that the tasks are
    ''' refreshed after a rollback. It leaves _TabNodeModifier unchanged.
    ''' </summary>
    Private Sub f_Annule_Modification()
        Dim tacheModif As claModifTache
        Dim sNodeMod As sNodeModifier
        For Each sNodeMod In _TabNodeModifier
            tacheModif = New claModifTache(CInt(sNodeMod.ID_NODE))
            tacheModif.ModifierTout()
            _oPlanning.ColModifTache.Add(tacheModif)
        Next
    End Sub
#End Region
#End Region

End Class
