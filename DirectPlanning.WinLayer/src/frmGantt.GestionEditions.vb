' Handles two editing actions on the tasks marked in the Gantt chart: deleting or cutting them,
' and chaining them with links. Both actions work on the marked node collection and open a history
' group before changing anything, then validate it afterwards so the changes are grouped as one
' step. Deletion asks the user to confirm, removes each task's links in both directions before the
' task itself, and records the removals in the history and in the planning's change collections.
' It then reruns the scheduling automaton and refreshes the main form. Linking first checks that
' the marked tasks share the same DataField(9) value, then links them in DataField(2) order.
Imports System.Media
Imports NETRONIC.XGantt

Imports System.Threading.Thread
Imports CalreVo.Kernel
Imports CalreVo.Tools
Imports DirectPlanning.DPDatabase.VsKernelExt
Imports DirectPlanning.Windows.Forms
Imports DirectPlanning.AppLayer
Imports System.Management
Imports System.Data.SqlClient

Partial Public Class frmGantt
    Inherits frmMDIRoot


#Region "Supression de Task et Liens"

    ''' <summary>
    ''' Deletes the marked tasks, or cuts them when p_Couper is True; p_Couper only changes the
    ''' wording of the confirmation dialog, and the deletion steps below are the same either way.
    ''' Nothing is deleted if no node is marked or if the user answers No.
    ''' </summary>
    Public Sub Action_Nodes_Supprimer( _
                      ByVal p_Couper As Boolean)

        Dim _oSup As claAppGestionTache

        Dim oAppTache As claAppTache

        ' Records whether this call froze the form, so that only the call that froze it unfreezes
        ' it and stops the progress display at the end.
        Dim _blnGeler As Boolean

        Dim x As VcLink
        ' Set when a link of a marked task leads to or comes from an unmarked task; it selects the
        ' stronger warning dialog.
        Dim _blnAlert As Boolean = False

        oAppTache = New claAppTache(_oBag, _oPlanning)
        _blnGeler = False

        Dim _i As Integer = 0
        'Selectionné(e)s
        _blnCouperEnCours = True

        ' An empty or missing selection ends the call before any dialog is shown.
        If _NodeColMarked Is Nothing OrElse _NodeColMarked.Count = 0 Then Exit Sub
        Dim NbNode As Integer = _NodeColMarked.Count

        ' Each inner Exit For only leaves the link loop, so _blnAlert is tested afterwards to stop
        ' the outer scan as well; one link crossing the selection boundary is enough. Links whose
        ' two ends are both marked do not raise the alert.
        For Each cnode As VcNode In _NodeColMarked
            If cnode.OutgoingLinks.Count > 0 Then
                Dim oCollsortie As VcLinkCollection = cnode.OutgoingLinks
                For Each x In oCollsortie
                    If Not x.PredecessorNode.Marked OrElse Not x.SuccessorNode.Marked Then
                        _blnAlert = True
                        Exit For
                    End If
                Next
                If _blnAlert Then
                    Exit For
                End If
            End If
            If cnode.IncomingLinks.Count > 0 Then
                Dim oCollEntrante As VcLinkCollection = cnode.IncomingLinks
                For Each x In oCollEntrante
                    If Not x.PredecessorNode.Marked OrElse Not x.SuccessorNode.Marked Then
                        _blnAlert = True
                        Exit For
                    End If
                Next
                If _blnAlert Then
                    Exit For
                End If
            End If
        Next

        Dim cMsg As String
        Dim cTitle As String

        ' With a crossing link, the message starts with a warning line and then explains that the
        ' outside links will be removed. The singular or plural text is chosen by whether exactly
        ' one node is marked.
        If _blnAlert Then
            cMsg = _oLocal.GetText(My.Resources.ID_RES, "_#1082", "Attention !") & System.Environment.NewLine
            If p_Couper Then
                cTitle = _oLocal.GetText(My.Resources.ID_RES, "_#0568", "Couper")
                If _NodeColMarked.Count = 1 Then
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#0724", "La tâche à couper est liée à une ou plusieurs tâches non sélectionnées.") & System.Environment.NewLine
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#1083", "Cette action va supprimer les liens vers ces tâches.") & System.Environment.NewLine & System.Environment.NewLine
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#1084", "Confirmez vous le 'couper' sur cette tâche ?")
                Else
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#0567", "Les tâches à couper contiennent des liens vers des tâches extérieures à la sélection.") & System.Environment.NewLine
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#1083", "Cette action va supprimer les liens vers ces tâches.") & System.Environment.NewLine & System.Environment.NewLine
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#2747", "Confirmez vous le 'couper' de ces tâches ?")
                End If
            Else
                cTitle = _oLocal.GetText(My.Resources.ID_RES, "_#0570", "Suppression de tâches")
                If _NodeColMarked.Count = 1 Then
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#0726", "La tâche à supprimer est liée à une ou plusieurs tâches non sélectionnées.") & System.Environment.NewLine
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#1083", "Cette action va supprimer les liens vers ces tâches.") & System.Environment.NewLine & System.Environment.NewLine
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#1085", "Confirmez vous la suppression de cette tâche ?")
                Else
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#0569", "Les tâches à supprimer contiennent des liens vers des tâches extérieures à la sélection.") & System.Environment.NewLine
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#1083", "Cette action va supprimer les liens vers ces tâches.") & System.Environment.NewLine & System.Environment.NewLine
                    cMsg &= _oLocal.GetText(My.Resources.ID_RES, "_#2748", "Confirmez vous la suppression de ces tâches ?")
                End If
            End If
            Dim Rep As DialogResult
            Rep = MessageBox.Show(Me, cMsg, cTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            If Rep = DialogResult.No Then
                Exit Sub
            End If
            'Else la suppression des liens se fera automatiquement
        Else
            If p_Couper Then
                cTitle = _oLocal.GetText(My.Resources.ID_RES, "_#0564", "Couper")
                If _NodeColMarked.Count = 1 Then
                    cMsg = _oLocal.GetText(My.Resources.ID_RES, "_#0720", "Couper la tâche ?")
                Else
                    cMsg = _oLocal.GetText(My.Resources.ID_RES, "_#0563", "Couper les tâches sélectionnées ?")
                End If
            Else
                cTitle = _oLocal.GetText(My.Resources.ID_RES, "_#0566", "Suppression de tâches")
                If _NodeColMarked.Count = 1 Then
                    cMsg = _oLocal.GetText(My.Resources.ID_RES, "_#0722", "Confirmez vous la suppression de cette tâche ?")
                Else
                    cMsg = _oLocal.GetText(My.Resources.ID_RES, "_#0565", "Confirmez vous la suppression de ces tâches ?")
                End If
            End If
            Dim Rep As DialogResult
            Rep = MessageBox.Show(Me, cMsg, cTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Rep = DialogResult.No Then
                Exit Sub
            End If
        End If

        ' The form is frozen and progress started only when it is not already frozen, which leaves
        ' freezing and the progress display to a caller that has already frozen it.
        If _blnFormulaire_Geler = False Then
            Me.Formulaire_Geler_Application(True)
            _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2210", "Suppression d'une ou plusieurs tâche(s)")
            _oBag.Progression.Start()
            _blnGeler = True
        End If

        ' A single history group wraps every removal below. It takes the left date and the
        ' selected tasks as they are before deletion, and Valider_Groupe closes it after the
        ' automaton runs.
        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(My.Resources.ID_RES, "_#2210", "Suppression d'une ou plusieurs tâche(s)"), , , Me.GetDateGauche, Me.GetListeTacheSelectionnee)

        _oSup = New claAppGestionTache(_oBag, _oPlanning)

        For Each cnode As VcNode In _NodeColMarked
            ' Progress runs from 0 to 80 across the loop: with 5 marked nodes, the third one (_i =
            ' 2) shows 2 / 5 * 80 = 32. The later steps report 90.
            _oBag.Progression.ModifierProgression1(_i / NbNode * 80, _oBag.Local.GetText(My.Resources.ID_RES, "_#2211", "Suppression en cours"))
            Dim oHistoElement As New Classeshistorique.claAppHistorique

            ' DataField(0) holds the task identifier. A task that fails to load is skipped without
            ' its history or links being touched, though it is still unloaded and counted.
            If _oSup.Charger(cnode.DataField(0), False) Then
                oHistoElement.Initialiser(eTypeActionModification.Suppression, _
                                        eTypeElementModification.Tache, _
                                        _oSup.Enregistrement)
                _oPlanning.Historique.Ajouter_Element(oHistoElement)

                ' Links are removed from the in-memory LIEN table in both directions, outgoing by
                ' ID_TACHE_SOURCE and then incoming by ID_TACHE_DESTINATION. Each link is recorded
                ' as a history deletion and queued in ColModifLiens from its column values before
                ' its row is deleted.
                Dim reqLiens0() As dsLien0.LIENRow
                Dim element As dsLien0.LIENRow
                ' Suppression de liens déjà existants et presque créés
                reqLiens0 = _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCE(_oSup.Identifiant)
                For Each element In reqLiens0
                    oHistoElement = New Classeshistorique.claAppHistorique
                    oHistoElement.Initialiser(eTypeActionModification.Suppression, _
                                            eTypeElementModification.Lien, element)
                    _oPlanning.Historique.Ajouter_Element(oHistoElement)

                    'Liens à annuler en FO
                    _oPlanning.ColModifLiens.Add(New claModifLien(element.ID_TACHE_SOURCE, _
                                                                   element.ID_TACHE_DESTINATION, _
                                                                   element.TYPE_LIEN, _
                                                                   eTypeActionModification.Suppression))
                    element.Delete()

                Next

                reqLiens0 = _oPlanning.dsLien.LIEN.FindByID_TACHE_DESTINATION(_oSup.Identifiant)
                For Each element In reqLiens0
                    oHistoElement = New Classeshistorique.claAppHistorique
                    oHistoElement.Initialiser(eTypeActionModification.Suppression, _
                                            eTypeElementModification.Lien, element)
                    _oPlanning.Historique.Ajouter_Element(oHistoElement)

                    'Liens à annuler en FO
                    _oPlanning.ColModifLiens.Add(New claModifLien(element.ID_TACHE_SOURCE, _
                                                                   element.ID_TACHE_DESTINATION, _
                                                                   element.TYPE_LIEN, _
                                                                   eTypeActionModification.Suppression))
                    element.Delete()

                Next

                'supprimer la tache
                _oSup.Supprimer()
                'valider la modif
                If (_oSup.Valider = True) Then
                    ' Only a task that passes both validation and saving is queued in
                    ' ColModifTache, under the identifier read from DataField(0).
                    If _oSup.Enregistrer() Then

                        Dim _TacheSup As New claModifTache(CInt(cnode.DataField(0)))
                        _TacheSup.Action = eTypeActionModification.Suppression
                        'à annuler en FO
                        _oPlanning.ColModifTache.Add(_TacheSup)
                    End If
                End If

            End If

            ' Unloading happens for every marked node, whether it loaded or not, so the same
            ' claAppGestionTache can load the next task.
            _oSup.Decharger()
            _i += 1
        Next

        ' The current node and link references are cleared and all nodes unmarked before the
        ' automaton runs.
        _NodeCurr = Nothing
        _LinkCurr = Nothing

        Me.Action_SelectionnerTout(False)

        _oBag.Progression.ModifierProgression1(90, _oBag.Local.GetText(My.Resources.ID_RES, "_#2157", "Lissage du planning."))

        'déclenchement de l'automate pour les liens entre tâches

        Try
            ' If the scheduling automaton throws a claException, the error is shown, planning aid
            ' and alignment are switched off and the planning menu is reconfigured. The deletions
            ' are kept and the history group is still validated.
            _oPlanning.IndusTache_AutomatePlanification()
        Catch ex As claException
            System.Windows.Forms.MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            _frmMain.Configuration_Menu_Planification()
        End Try

        _oPlanning.Historique.Valider_Groupe(Me.GetDateGauche, Me.GetListeTacheSelectionnee)

        ' Highlighting and filtering are switched off: the evidence list is emptied when present
        ' and both status flags are reset.
        _frmMain.Action_Desactiver_Mise_En_Evidence_Filtrage(True)
        If Not _ListEvidences Is Nothing Then _ListEvidences.Clear()
        _oFormStatus.MiseEvidence = False
        _oFormStatus.Filtrer = False

        _oBag.Progression.ModifierProgression1(90, _oBag.Local.GetText(My.Resources.ID_RES, "_#2130", "Actualisation du planning."))

        ' The main form then refreshes the modified tasks, marks the ordering as needing
        ' recalculation and rebuilds its quick and file menus.
        _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
        _frmMain.Planning_rendreInvalideOrdonnancement()
        _frmMain.Configuration_Menu_Rapide()
        _frmMain.Configuration_Menu_Fichier()

        If _blnGeler Then
            Me.Formulaire_Geler_Application(False)
            _oBag.Progression.Stop()
        End If

    End Sub

#End Region


#Region "Lier des tâches"

    ''' <summary>
    ''' Chains the marked tasks with links of type 1, from each task to the next in DataField(2)
    ''' order, and records them as one history group. Example: tasks marked with DataField(2) values
    ''' B, A and C give the links A to B and B to C; with one marked task, no link is created.
    ''' </summary>
    Public Sub Action_Nodes_Lier()

        Dim x As VcLink

        Dim oAppGestionLien As claAppGestionLien

        ' Keys are tuples of DataField(2) and insertion position, and values are the nodes; the
        ' SortedList gives the order of the chain.
        Dim oListaddedlinks As New SortedList

        oAppGestionLien = New claAppGestionLien(_oBag, _oPlanning)

        ' Nothing is linked, and no history group is opened, when no task is marked or the marked
        ' tasks differ in DataField(9).
        If Not Me.f_Nodes_Lier_Possible Then Exit Sub

        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(My.Resources.ID_RES, "_#2943", "Liaison de tâches entre elles"), , , Me.GetDateGauche, Me.GetListeTacheSelectionnee)

        Dim _cntNode As VcNode
        For Each _cntNode In _NodeColMarked
            ' The SortedList orders the chain by DataField(2). Marked tasks with the same
            ' DataField(2) keep their marking order, as the key also holds the position.
            oListaddedlinks.Add(Tuple.Create(_cntNode.DataField(2), oListaddedlinks.Count), _cntNode)
        Next

        ' Pairs each node with the next one in the sorted list, so n marked tasks give at most n -
        ' 1 links.
        For i As Integer = 0 To oListaddedlinks.Count - 2
            Dim oNode As VcNode = oListaddedlinks.GetByIndex(i)
            Dim oNodeSuiv As VcNode = oListaddedlinks.GetByIndex(i + 1)

            If oNode.OutgoingLinks.Count > 0 Then
                Dim oCollSortante As VcLinkCollection = oNode.OutgoingLinks
                For Each x In oCollSortante
                    Dim j = CInt(x.SuccessorNode.ID)
                    If oNodeSuiv.ID = j Then
                    End If
                Next
            End If

            If oNode.IncomingLinks.Count > 0 Then
                Dim oCollEntrante As VcLinkCollection = oNode.IncomingLinks
                For Each x In oCollEntrante
                    Dim j = CInt(x.PredecessorNode.ID)
                    If oNodeSuiv.ID = j Then
                    End If

                Next
            End If

            Dim oHistoElement As New Classeshistorique.claAppHistorique

            ' The new link runs from the earlier task to the later one, both identified by
            ' DataField(0). If validation fails, the link is not saved and does not enter the
            ' history.
            If oAppGestionLien.Ajouter(CInt(oNode.DataField(0)), CInt(oNodeSuiv.DataField(0)), 1) Then
                If oAppGestionLien.Valider() = True Then
                    oAppGestionLien.Enregistrer()
                    oHistoElement.Initialiser(eTypeActionModification.Creation, _
                                               eTypeElementModification.Lien, _
                                               oAppGestionLien.Enregistrement)
                    ' Chargement_Ajouter_1_Lien draws the saved record in the chart. The link is
                    ' then looked up by its "source-destination" ID, flagged in DataField(5) and
                    ' kept in _tabLinkVisibles; if the chart link is not found, only this flagging
                    ' is skipped.
                    Me.Chargement_Ajouter_1_Lien(oAppGestionLien.Enregistrement)
                    _oPlanning.Historique.Ajouter_Element(oHistoElement)

                    Dim oLienTache As VcLink = _obj_Gantt.GetLinkByID(oAppGestionLien.Identifiant_Source & "-" & oAppGestionLien.Identifiant_Destination)

                    If Not oLienTache Is Nothing Then

                        oLienTache.DataField(5) = "1"
                        oLienTache.Update()
                        _tabLinkVisibles.Add(oLienTache)
                    End If

                End If
            End If

            ' The manager is unloaded after every pair, whether or not the link was added, so the
            ' same instance is reused for the next pair.
            oAppGestionLien.Decharger()
        Next

        _oPlanning.Historique.Valider_Groupe(Me.GetDateGauche, Me.GetListeTacheSelectionnee)
        _frmMain.Configuration_Menu_Rapide()
        _frmMain.Configuration_Menu_Fichier()

    End Sub

    ''' <summary>
    ''' Returns True when at least one task is marked and the marked tasks agree on DataField(9). It
    ''' also sets _blnCouperEnCours as a side effect.
    ''' </summary>
    Public Function f_Nodes_Lier_Possible() As Boolean

        Dim _blnFound As Boolean = False

        Dim Phase As String = String.Empty
        Dim _i As Integer = 0
        Dim _blnPasDeLieAutoriser As Boolean = True

        _blnCouperEnCours = True

        If _NodeColMarked Is Nothing OrElse _NodeColMarked.Count = 0 Then Return False

        Dim NbNode As Integer = _NodeColMarked.Count

        ' Phase takes the first non-empty DataField(9) value met; after that, any differing value,
        ' empty included, returns False. Example: the values "", "P1", "P2" pass the first two
        ' nodes and fail on the third, while "", "P1", "P1" return True.
        For Each cnode As VcNode In _NodeColMarked
            '==== controle obligatoire si lien entre elemnets
            If Phase <> String.Empty Then
                If cnode.DataField(9) <> Phase Then
                    Return False
                End If
            Else
                Phase = CStr(cnode.DataField(9))
            End If


        Next
        'ok toutes les taches selectionnées sont dans la meme phase
        Return True
    End Function

#End Region

End Class
