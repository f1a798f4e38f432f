' Dialog that copies one resource's calendar for one year onto other resources the user picks.
' After construction, Formulaire_Configurer must run: it loads the source resource and fills the
' left tree with a root node, one node per resource group, and each group's resources, leaving out
' the source itself. Buttons, double-clicks and drag-and-drop all go through
' f_Action_Ajouter_Ressource or f_Action_Retirer_Ressource. Those move nodes between the two trees
' with f_Ajout_Noeud, regrouping them under a group node matched by label. Copying first checks
' every target for an existing calendar in that year and asks for confirmation, then copies,
' validates and saves each target in turn. Both passes share the source resource held in
' _oclaAppRessource, which is unloaded and cleared when the dialog closes.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer.Outils

Public Class frmCopieCalendrier

#Region "Déclaration des variables"

    Private _oBag As claBag
    ''' <summary>
    ''' Planning whose type picks the root label and whose dsRessource groups and resources fill the
    ''' source tree.
    ''' </summary>
    Private _oPlanning As ClaAppPlanning

    ''' <summary>
    ''' Source resource loaded by Formulaire_Configurer; its Calendrier is copied onto each target.
    ''' Formulaire_Fermer unloads it and resets it to Nothing, which the copy routine reads as the
    ''' dialog having closed.
    ''' </summary>
    Private _oclaAppRessource As claAppGestionRessource
    ''' <summary>
    ''' Code of the resource being copied; it is left out of the source tree so it cannot be chosen
    ''' as its own target.
    ''' </summary>
    Private _strCodeSource As String
    ''' <summary>
    ''' Year looked up on each target during the check and passed to the copy.
    ''' </summary>
    Private _intAnnee As Integer

#End Region

#Region "La routine New"

    ''' <summary>
    ''' Only stores the context and sets localised captions; the trees stay empty until
    ''' Formulaire_Configurer is called.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        _oBag = p_oBag
        _oPlanning = p_oPlanning
        InitializeComponent()

        Formulaire_Localiser()
    End Sub

#End Region

#Region "Membres Public pour le Paramétrage"

    ''' <summary>
    ''' Must be called before the form is shown. It returns False, after telling the user, when the
    ''' code is empty, the resource cannot be loaded or it has no calendar; in those cases the trees
    ''' are not filled. On success both trees get a SortTreeItem sorter.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_strCodeSource As String, ByVal p_intAnnee As Integer) As Boolean
        ' Récupération du code de la ressource. Si c'est un calendrier associé à une ressource
        ' qui est passé elle n'est pas affichée dans l'arbre des ressources disponibles.
        _strCodeSource = p_strCodeSource

        ' Récupération de l'année concernée
        _intAnnee = p_intAnnee

        If String.IsNullOrEmpty(p_strCodeSource) Then
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#1497", _
                            "Vous ne pouvez pas copier ce calendrier car il n'est associé à aucune ressource."), _
                            "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' A fresh claAppGestionRessource is loaded by code; Charger returning False means the code
        ' was not found.
        _oclaAppRessource = New claAppGestionRessource(_oBag, _oPlanning)
        If Not _oclaAppRessource.Charger(p_strCodeSource) Then
            MessageBox.Show("Internal Error : Unable to find the resource.", "DirectPlanning 2")
            Return False
        End If
        If _oclaAppRessource.Calendrier Is Nothing Then
            MessageBox.Show("Internal Error : The calendar doesn't exist.", "DirectPlanning 2")
            Return False
        End If

        ' The source tree is filled after _strCodeSource is set, since the fill skips that code.
        f_Charger_Liste_Ressource()

        Me.trv_Source.TreeViewNodeSorter = New SortTreeItem
        Me.trv_Destination.TreeViewNodeSorter = New SortTreeItem

        Formulaire_Agencer()

        Return True
    End Function

#End Region

#Region "Les membres privés"

    Private Sub Formulaire_Localiser()
        Me.btn_Copier.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1048", "Copier")
        Me.btn_Fermer.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1498", "Sélection du ou des calendrier(s) cible(s)")
    End Sub

    ''' <summary>
    ''' Puts the dialog in its start state: no targets, Copier disabled until something is added,
    ''' and the whole source tree expanded.
    ''' </summary>
    Private Sub Formulaire_Agencer()
        Me.trv_Destination.Nodes.Clear()
        Me.btn_Copier.Enabled = False

        Me.trv_Source.ExpandAll()
    End Sub

    ''' <summary>
    ''' Every way out of the dialog goes through here, including the check pass when a target cannot
    ''' be loaded. The source is unloaded once and the field cleared, so a second call only runs
    ''' Close.
    ''' </summary>
    Private Sub Formulaire_Fermer()
        If _oclaAppRessource IsNot Nothing Then
            _oclaAppRessource.Decharger()
            _oclaAppRessource = Nothing
        End If

        Me.Close()
    End Sub

#End Region

#Region "Les évènements Formulaire"

    Private Sub btn_Copier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Copier.Click
        f_Action_Copie_Calendrier()
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Formulaire_Fermer()
    End Sub

#End Region

#Region "Déplacement/retrait de ressource"

    ''' <summary>
    ''' Clearing the selection afterwards means pressing a button again without a new selection
    ''' moves nothing, because f_Ajout_Noeud and f_Action_Ajouter_Ressource exit when no node is
    ''' selected.
    ''' </summary>
    Private Sub btn_Retirer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Retirer.Click
        f_Action_Retirer_Ressource()
        Me.trv_Destination.SelectedNode = Nothing
    End Sub
    Private Sub btn_ToutRetirer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ToutRetirer.Click
        f_Action_Retirer_Toutes_Ressources()
        Me.trv_Destination.SelectedNode = Nothing
    End Sub

    Private Sub btn_ToutAjouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ToutAjouter.Click
        f_Action_Ajouter_Toutes_Ressources()
        Me.trv_Source.SelectedNode = Nothing
    End Sub
    Private Sub btn_Ajouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Ajouter.Click
        f_Action_Ajouter_Ressource()
        Me.trv_Source.SelectedNode = Nothing
    End Sub

    ''' <summary>
    ''' Only nodes with no children react to a double-click, so double-clicking a group that holds
    ''' resources moves nothing.
    ''' </summary>
    Private Sub trv_Destination_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trv_Destination.DoubleClick
        If Me.trv_Destination.SelectedNode IsNot Nothing AndAlso Me.trv_Destination.SelectedNode.Nodes.Count = 0 Then
            f_Action_Retirer_Ressource()
            Me.trv_Destination.SelectedNode = Nothing
        End If
    End Sub
    Private Sub trv_Source_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trv_Source.DoubleClick
        If Me.trv_Source.SelectedNode IsNot Nothing AndAlso Me.trv_Source.SelectedNode.Nodes.Count = 0 Then
            f_Action_Ajouter_Ressource()
            Me.trv_Source.SelectedNode = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the source tree: one root node with Tag Nothing, which f_Action_Ajouter_Ressource
    ''' uses to recognise it. Under it comes one node per GROUPE_RESSOURCE row tagged as Groupe, and
    ''' under each group its RESSOURCE rows tagged as Ressource with code and order. A group whose
    ''' only resource is the source still appears, with no children.
    ''' </summary>
    Private Sub f_Charger_Liste_Ressource()

        Dim intSource As Integer

        ' Initialisation du treenode des machines
        Dim oTreeNode As TreeNode
        ' For human or workshop resources the %1 in the label is filled with the unit text read
        ' from SysRegistre; planning types other than machines get the text of entry _#0000 with
        ' an empty default.
        Select Case _oPlanning.Type_Planning
            Case eTypePlanning.MACHINE
                oTreeNode = New TreeNode(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1319", "Toutes les machines"))
            Case eTypePlanning.RESSOURCEHUMAINE, eTypePlanning.RESSOURCEATELIER
                oTreeNode = New TreeNode(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1499", "Toutes les %1", _
                    CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.DISPLAY_USER_INFO, _
                        eSousChapitreSysRegistre_General.RESSOURCE, _
                        eCleSysRegistre_Ressource.SIGLUNITE))))
            Case Else
                oTreeNode = New TreeNode(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0000", ""))
        End Select
        oTreeNode.Tag = Nothing
        ' Add returns the index of the root, used below to hang every group under it.
        intSource = trv_Source.Nodes.Add(oTreeNode)

        Dim oTreeNodeGroupe As TreeNode
        Dim oInfoItem As sTreeItem

        For Each oGroupeRessource As dsRessource0.GROUPE_RESSOURCERow In _oPlanning.dsRessource.GROUPE_RESSOURCE.Rows
            ' Chargement en sources
            oTreeNode = New TreeNode(oGroupeRessource.LIB_GROUPE_RESSOURCE)
            oInfoItem = New sTreeItem
            oInfoItem.Type = TYPE_ELEMENT.Groupe
            oInfoItem.Code = oGroupeRessource.COD_GROUPE_RESSOURCE
            oInfoItem.Ordre = oGroupeRessource.ORDRE
            oTreeNode.Tag = oInfoItem
            oTreeNodeGroupe = oTreeNode
            trv_Source.Nodes.Item(intSource).Nodes.Add(oTreeNode)

            ' Chargement des items
            For Each oRessource As dsRessource0.RESSOURCERow In oGroupeRessource.GetRESSOURCERows()
                ' La ressource est affichée si ce n'est : 
                ' - Pas la ressource que l'on désire dupliquer
                If oRessource.COD_RESSOURCE <> _strCodeSource Then
                    oTreeNode = New TreeNode(oRessource.LIB_RESSOURCE)
                    oInfoItem = New sTreeItem
                    oInfoItem.Type = TYPE_ELEMENT.Ressource
                    oInfoItem.Code = oRessource.COD_RESSOURCE
                    oInfoItem.Ordre = oRessource.ORDRE
                    oTreeNode.Tag = oInfoItem
                    oTreeNodeGroupe.Nodes.Add(oTreeNode)
                End If
            Next
        Next

        ' Développement des nodes
        oTreeNode.ExpandAll()
    End Sub

    ''' <summary>
    ''' Runs in two passes over the target tree, whose top level holds group nodes with resource
    ''' nodes under them. The first pass only reads: f_ControleNoeud adds one report line per target
    ''' that already has a calendar in _intAnnee. The second pass copies onto each resource node and
    ''' stops at the first one whose validation or save fails. Targets saved before that keep the
    ''' copy, and no completion message is shown.
    ''' </summary>
    Private Sub f_Action_Copie_Calendrier()
        Dim strRapport As String = String.Empty
        Dim oInfoItem As sTreeItem

        ' Lancement de la copie de calendrier
        For Each oTreeNodeCible As TreeNode In Me.trv_Destination.Nodes
            ' Contrôle du noeud
            f_ControleNoeud(oTreeNodeCible, strRapport)
            For Each oTreeNodeGroup As TreeNode In oTreeNodeCible.Nodes
                ' Contrôle du noeud
                f_ControleNoeud(oTreeNodeGroup, strRapport)
                For Each oTreeNodeItem As TreeNode In oTreeNodeGroup.Nodes
                    ' Contrôle du noeud
                    f_ControleNoeud(oTreeNodeItem, strRapport)
                Next
            Next
        Next

        ' The check pass closes the dialog and unloads the source when a target cannot be read.
        If _oclaAppRessource Is Nothing Then
            Exit Sub
        End If

        ' An empty report means no target has a calendar for the year, so the copy starts without
        ' asking. Answering No closes the dialog and nothing is copied.
        If strRapport.Trim.Length > 0 Then
            ' Le message de validation
            If MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#1500", _
                    "Il existe au moins un élément possédant déjà un calendrier pour l'année concernée.") _
                    & System.Environment.NewLine _
                    & strRapport & System.Environment.NewLine _
                    & _oBag.Local.GetText(My.Resources.ID_RES, "_#1501", _
                    "Désirez-vous remplacer les informations existantes ?"), _
                    "DirectPlanning 2", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then

                ' Fermeture de la boite de dialogue
                Me.Formulaire_Fermer()
                Exit Sub
            End If
        End If

        'Test si c'est OK pour modifié les calendriers
        ' Copie du calendrier
        For Each oTreeNodeCible As TreeNode In Me.trv_Destination.Nodes
            For Each oTreeNodeGroup As TreeNode In oTreeNodeCible.Nodes
                ' Group nodes fail the Ressource test and are not copied onto; only the resources
                ' beneath them are.
                oInfoItem = oTreeNodeGroup.Tag

                ' Si c'est un item, c'est-à-dire une ressource, modification du calendrier
                If oInfoItem.Type = TYPE_ELEMENT.Ressource AndAlso _
                    f_Modifie_Calendrier(oInfoItem.Code) = False Then

                    ' Erreur, on quitte
                    Exit Sub
                End If

                For Each oTreeNodeItem As TreeNode In oTreeNodeGroup.Nodes
                    oInfoItem = oTreeNodeItem.Tag

                    ' Si c'est un item, c'est-à-dire une ressource, modification du calendrier
                    If oInfoItem.Type = TYPE_ELEMENT.Ressource AndAlso _
                        f_Modifie_Calendrier(oInfoItem.Code) = False Then

                        ' Erreur, on quitte
                        Exit Sub
                    End If
                Next
            Next
        Next

        ' Reached only when every target went through f_Modifie_Calendrier without a failure.
        MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#1502", "Opération terminée"), _
            "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Checks one target node; nodes without an sTreeItem tag, such as a root, and group nodes are
    ''' skipped. For a resource it loads it and selects _intAnnee in its calendar. When
    ''' SetAnneeCourante returns True, it appends the localised line with name and year to
    ''' p_strRapport, so two such targets give two lines in the confirmation. If the resource cannot
    ''' be loaded or has no calendar, an error is shown and the whole dialog closes, clearing
    ''' _oclaAppRessource.
    ''' </summary>
    Private Sub f_ControleNoeud(ByRef p_node As TreeNode, ByRef p_strRapport As String)
        ' Initialisation de la ressource
        Dim oRessource As New claAppGestionRessource(_oBag, _oPlanning)

        If p_node.Tag Is Nothing Then
            ' Si le noeud n'est pas un item, on passe dans la sélection du prochain noeud
            Exit Sub
        End If

        If p_node.Tag.GetType Is GetType(sTreeItem) = False Then
            Exit Sub
        End If

        Dim oInfoItem As sTreeItem = p_node.Tag

        If oInfoItem.Type = TYPE_ELEMENT.Ressource Then
            ' Creation de l'objet de calendrier
            If oRessource.Charger(oInfoItem.Code) Then
                If oRessource.Calendrier Is Nothing Then
                    MessageBox.Show("Internal Error : the calendar doesn't exist", "DirectPlanning 2")
                    oRessource.Decharger()
                    Formulaire_Fermer()
                    Exit Sub
                End If

                ' Modification de l'année courante
                If oRessource.Calendrier.Annees.SetAnneeCourante(_intAnnee) Then
                    p_strRapport += _
                        _oBag.Local.GetText(My.Resources.ID_RES, "_#1503", "Un calendrier existe déjà pour %1 sur l'année %2%/", _
                            oRessource.Nom, _intAnnee)
                End If

                ' Each target is loaded here only for the check and unloaded at once;
                ' f_Modifie_Calendrier loads it again for the copy.
                oRessource.Decharger()
            Else
                MessageBox.Show("Internal Error : the object doesn't exist", "DirectPlanning 2")
                Formulaire_Fermer()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the target, copies the source calendar onto it for _intAnnee, then validates and saves
    ''' it, unloading it on each path that loaded it. Returns False only when validation or saving
    ''' fails, after showing Dernier_Message. A target that cannot be loaded, or a copy that returns
    ''' False, gives True so the loop carries on.
    ''' </summary>
    Private Function f_Modifie_Calendrier(ByVal p_strCodeRessource As String) As Boolean
        ' Initialisation de la ressource
        Dim oRessource As New claAppGestionRessource(_oBag, _oPlanning)

        If Not oRessource.Charger(p_strCodeRessource) Then
            Return True
        End If

        ' Si le copie du calendrier actuel sur l'année donnée s'est bien passée
        If oRessource.Copie_Calendrier(_oclaAppRessource.Calendrier, _intAnnee) Then
            ' Validation de la modification de la ressource
            Dim intOperation As Integer = -1
            If Not oRessource.Valider(intOperation) Then
                MessageBox.Show(oRessource.Dernier_Message, "DirectPlanning 2", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                oRessource.Decharger()
                Return False
            End If

            ' Enregistrement de la ressource
            If Not oRessource.Enregistrer() Then
                MessageBox.Show(oRessource.Dernier_Message, "DirectPlanning 2", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                oRessource.Decharger()
                Return False
            End If
        End If

        oRessource.Decharger()
        Return True
    End Function

    ''' <summary>
    ''' Walks the top-level target nodes from last to first because each call moves the selected
    ''' node out of trv_Destination and shrinks Nodes; an upward walk would skip nodes. Each
    ''' top-level node is a group, so its whole branch moves back.
    ''' </summary>
    Private Sub f_Action_Retirer_Toutes_Ressources()
        For intIndex As Integer = trv_Destination.Nodes.Count - 1 To 0 Step -1
            Me.trv_Destination.SelectedNode = Me.trv_Destination.Nodes(intIndex)
            f_Action_Retirer_Ressource()
        Next
    End Sub
    ''' <summary>
    ''' Selecting the source root, whose Tag is Nothing, makes f_Action_Ajouter_Ressource move every
    ''' group beneath it.
    ''' </summary>
    Private Sub f_Action_Ajouter_Toutes_Ressources()
        Me.trv_Source.SelectedNode = Me.trv_Source.Nodes(0)
        f_Action_Ajouter_Ressource()
    End Sub

    ''' <summary>
    ''' Copier is disabled once the target tree is left empty.
    ''' </summary>
    Private Sub f_Action_Retirer_Ressource()
        f_Ajout_Noeud(Me.trv_Destination, Me.trv_Source, Me.trv_Destination.SelectedNode)

        If Me.trv_Destination.Nodes.Count = 0 Then
            btn_Copier.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' With the root selected, each child group is moved, last first, since each move takes the
    ''' group out of oNode.Nodes. Otherwise just the selected group or resource is moved.
    ''' </summary>
    Private Sub f_Action_Ajouter_Ressource()
        If (Me.trv_Source.SelectedNode Is Nothing) Then
            Exit Sub
        End If
        If Me.trv_Source.SelectedNode.Tag Is Nothing Then
            Dim oNode As TreeNode = Me.trv_Source.SelectedNode
            For intIndex As Integer = oNode.Nodes.Count - 1 To 0 Step -1
                f_Ajout_Noeud(Me.trv_Source, Me.trv_Destination, oNode.Nodes(intIndex))
            Next
        Else
            f_Ajout_Noeud(Me.trv_Source, Me.trv_Destination, Me.trv_Source.SelectedNode)
        End If

        btn_Copier.Enabled = True
    End Sub

    ''' <summary>
    ''' Moves p_trvNode from p_trvSource to p_trvCible; callers swap the two trees to move either
    ''' way. Nodes are matched in the target by label through f_TrouveNoeud, so a group already
    ''' present there receives the moved resources instead of being duplicated. The Tag travels with
    ''' the node, and the copy pass reads it.
    ''' </summary>
    Private Sub f_Ajout_Noeud(ByRef p_trvSource As TreeView, ByRef p_trvCible As TreeView, ByVal p_trvNode As TreeNode)
        If p_trvNode Is Nothing Then
            Exit Sub
        End If

        Dim oNewNode As New TreeNode(p_trvNode.Text)
        oNewNode.Tag = p_trvNode.Tag
        p_trvSource.SelectedNode = Nothing
        p_trvSource.Refresh()

        ' A node counts as a group if it has children or is tagged Groupe, so a group with no
        ' resources is still handled as one.
        If p_trvNode.Nodes.Count > 0 OrElse (TypeOf p_trvNode.Tag Is sTreeItem AndAlso _
                CType(p_trvNode.Tag, sTreeItem).Type = TYPE_ELEMENT.Groupe) Then
            ' Il s'agit d'un noeud de type groupe
            ' On verifie que le noeud n'existe pas déjà en cible
            Dim nodeAdd As TreeNode = f_TrouveNoeud(p_trvCible, p_trvNode)
            ' Example: the target already has group A holding r1, and the source A holds r2 and
            ' r3. Then r3 and r2 are moved into the existing A, the emptied source A is removed,
            ' and oNewNode becomes Nothing so nothing new is added or selected.
            If nodeAdd IsNot Nothing Then
                ' On ajoute la ressource au noeud
                oNewNode = nodeAdd
                Dim intIndex As Integer
                For intIndex = p_trvNode.Nodes.Count - 1 To 0 Step -1
                    ' On gère le ressource du noeud
                    Dim nodeSouce As TreeNode = p_trvNode.Nodes.Item(intIndex)
                    p_trvSource.Nodes.Remove(nodeSouce)
                    oNewNode.Nodes.Add(nodeSouce)
                Next
                oNewNode = Nothing
            Else
                oNewNode = p_trvNode
            End If
            ' TreeNodeCollection.Remove detaches the node from wherever it sits, not only from the
            ' top level of the tree.
            p_trvSource.Nodes.Remove(p_trvNode)
            ' On crée si nécessaire le noeud parent
            If oNewNode IsNot Nothing Then
                ' Ajout à la racine
                If p_trvCible Is trv_Source Then
                    trv_Source.Nodes.Item(0).Nodes.Add(oNewNode)
                Else
                    p_trvCible.Nodes.Add(oNewNode)
                End If
                oNewNode.BackColor = Color.White
            End If
            p_trvCible.ExpandAll()
        Else
            ' Il s'agit d'un noeud de type ressource : 
            ' - le premier noeud
            ' - le noeud du groupe

            ' Ajout du groupe
            ' Création du maître si il n'existe pas
            Dim oNewParentNode As TreeNode = f_TrouveNoeud(p_trvCible, p_trvNode.Parent)
            If oNewParentNode Is Nothing Then
                ' Le parent n'existe pas, il est recréer
                oNewParentNode = New TreeNode(p_trvNode.Parent.Text)
                oNewParentNode.Tag = p_trvNode.Parent.Tag
                If p_trvCible Is trv_Source Then
                    trv_Source.Nodes.Item(0).Nodes.Add(oNewParentNode)
                Else
                    p_trvCible.Nodes.Add(oNewParentNode)
                End If

                ' On supprime la ressource de son maître
                If p_trvNode.Parent.Nodes.Count > 1 Then
                    p_trvSource.Nodes.Remove(p_trvNode)
                Else
                    p_trvSource.Nodes.Remove(p_trvNode.Parent)
                End If
                ' On ajoute la ressource en cible
                oNewParentNode.Nodes.Add(p_trvNode)

                oNewParentNode = Nothing
            Else
                ' Le parent est trouvé en cible : transfert de l'objet
                Dim oNodeParent As TreeNode = p_trvNode.Parent

                ' On supprime la ressource de son maître
                p_trvSource.Nodes.Remove(p_trvNode)
                ' The count is read after the removal, so zero means the resource was the group's
                ' last child and the empty group is dropped.
                If oNodeParent.Nodes.Count = 0 Then
                    p_trvSource.Nodes.Remove(oNodeParent)
                End If

                ' On ajoute la ressource en cible
                oNewParentNode.Nodes.Add(p_trvNode)
            End If
            p_trvCible.ExpandAll()
        End If

        p_trvCible.SelectedNode = Nothing
        p_trvCible.Refresh()
        If Not oNewNode Is Nothing Then
            p_trvCible.SelectedNode = oNewNode
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search of p_trvCible for the first node whose Text equals that of p_Noeud, at
    ''' any depth; it returns Nothing when there is none. Without p_NoeudStart it scans the top
    ''' level, otherwise the children of p_NoeudStart, recursing into each node with children before
    ''' its next sibling. Only the label is compared, so two groups with the same label are treated
    ''' as one.
    ''' </summary>
    Private Function f_TrouveNoeud(ByRef p_trvCible As TreeView, ByVal p_Noeud As TreeNode, Optional ByRef p_NoeudStart As TreeNode = Nothing) As TreeNode
        Dim nodeReturn As TreeNode = Nothing
        Dim nodeAdd As TreeNode
        If p_NoeudStart Is Nothing Then
            ' Si le noeud n'est pas précisé, on affiche le principale
            For Each nodeAdd In p_trvCible.Nodes
                If nodeAdd.Text = p_Noeud.Text Then
                    ' Le noeud est présent, on le récupère
                    nodeReturn = nodeAdd
                    Exit For
                ElseIf nodeAdd.Nodes.Count > 0 Then
                    nodeReturn = f_TrouveNoeud(p_trvCible, p_Noeud, nodeAdd)
                    If nodeReturn IsNot Nothing Then
                        Exit For
                    End If
                End If
            Next
        Else
            ' Sinon on affiche celui passé
            For Each nodeAdd In p_NoeudStart.Nodes
                If nodeAdd.Text = p_Noeud.Text Then
                    ' Le noeud est présent, on le récupère
                    nodeReturn = nodeAdd
                    Exit For
                ElseIf nodeAdd.Nodes.Count > 0 Then
                    nodeReturn = f_TrouveNoeud(p_trvCible, p_Noeud, nodeAdd)
                    If nodeReturn IsNot Nothing Then
                        Exit For
                    End If
                End If
            Next
        End If

        Return nodeReturn
    End Function
#End Region

#Region "Drag'n drop"

    ''' <summary>
    ''' A node dropped on the source tree is treated as a removal from the targets: it is selected
    ''' in trv_Destination and sent back through f_Action_Retirer_Ressource.
    ''' </summary>
    Private Sub trv_Source_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_Source.DragDrop
        ' Vérifie qu'il s'agit du format attendu, 
        ' ici le même processus que pour le DragEnter. 
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then

            Dim draggedNode As TreeNode

            ' Récupération du noeud en cours de déplacement
            draggedNode = _
                e.Data.GetData("System.Windows.Forms.TreeNode")

            trv_Destination.SelectedNode = Nothing
            trv_Destination.SelectedNode = draggedNode
            f_Action_Retirer_Ressource()
            ' The tree control's own multi-selection list is emptied so no selection is left over
            ' after the drop.
            Me.trv_Source.SelectedNodesList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of trv_Source_DragDrop: a node dropped on the target tree is selected in trv_Source
    ''' and added through f_Action_Ajouter_Ressource, so dropping the root moves every group.
    ''' </summary>
    Private Sub trv_Destination_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_Destination.DragDrop
        ' Vérifie qu'il s'agit du format attendu, 
        ' ici le même processus que pour le DragEnter. 
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then

            Dim draggedNode As TreeNode

            ' Récupération du noeud en cours de déplacement
            draggedNode = _
                e.Data.GetData("System.Windows.Forms.TreeNode")

            trv_Source.SelectedNode = Nothing
            trv_Source.SelectedNode = draggedNode
            f_Action_Ajouter_Ressource()
            Me.trv_Destination.SelectedNodesList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Shared by both trees: any drag carrying a TreeNode is accepted as a move, whichever tree it
    ''' came from, and anything else is refused.
    ''' </summary>
    Private Sub trv_Source_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_Source.DragEnter, trv_Destination.DragEnter
        ' Vérifie que le format des données doit être compris 
        ' par l'application pour déplacer le node. 
        ' ici les données sont un TreeNode 
        ' et l'information contenue dans TreeNode est suffisante 
        ' pour permettre un déplacement. 
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Shared by both trees: a drag starts only with the left mouse button, and sender is the tree
    ''' the drag started from.
    ''' </summary>
    Private Sub trv_Source_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trv_Source.ItemDrag, trv_Destination.ItemDrag
        If Control.MouseButtons = Windows.Forms.MouseButtons.Left Then
            sender.DoDragDrop(e.Item, DragDropEffects.Move)

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Escape closes through Formulaire_Fermer, so the source resource is unloaded as with the
    ''' close button.
    ''' </summary>
    Private Sub frmCopieCalendrier_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Formulaire_Fermer()
        End If
    End Sub
End Class
