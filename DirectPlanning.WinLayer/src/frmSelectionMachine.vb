' Shows a dialog where the user picks which planning resources to show, as a tree of resource
' groups, each holding its resources, and reports the choice back to the caller. After
' construction, the caller can add excluded codes and set a title and the preselection flag, then
' must call Formulaire_Configurer so the tree is built with those settings. OK stores the checked
' resource codes, or an empty list when the "all" box is ticked, and hides the form. Cancel and
' closing put the tree back to the last confirmed choice. The form is hidden rather than disposed,
' so its state carries over between showings. The flag _blnActionEnCours stops the tree and the
' "all" checkbox from re-triggering each other's handlers.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel

Public Class frmSelectionMachine

    ''' <summary>
    ''' Supplies the localized texts through Local.GetText.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' Supplies the planning type, the registry value used in the labels, and the resource dataset
    ''' that fills the tree.
    ''' </summary>
    Private _oPlanning As ClaAppPlanning
    ''' <summary>
    ''' Last confirmed "all resources" choice. It starts True, so a cancel before any OK checks
    ''' everything again.
    ''' </summary>
    Private _blnToutSelectionner As Boolean
    ''' <summary>
    ''' Codes confirmed at the last OK. Selection returns this same list instance, and it is empty
    ''' whenever "all" was confirmed.
    ''' </summary>
    Private _lstMachineSelectionnee As List(Of String)
    ''' <summary>
    ''' Re-entrancy guard. While it is True, the AfterCheck and CheckedChanged handlers ignore check
    ''' changes made by code.
    ''' </summary>
    Private _blnActionEnCours As Boolean
    ''' <summary>
    ''' Codes to leave out of the tree. They only take effect when the tree is next rebuilt by
    ''' Formulaire_Initialiser.
    ''' </summary>
    Private _lstCodeExclues As List(Of String)
    Private _blnPreselection As Boolean
    ''' <summary>
    ''' Optional caption. It replaces the localized label only when it is not blank.
    ''' </summary>
    Private _Titre As String

    ' The window icon is made once and shared by every instance, so configuring the form again
    ' creates no new icon handle.
    Private Shared _oIconeCalendrier As Icon

    '----------------------------------------------------------------------------------- NEW
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)

        ' The references must be stored before Formulaire_Localiser runs, because it reads the
        ' planning type and registry through them.
        Me._oBag = p_oBag
        Me._oPlanning = p_oPlanning

        ' Controls must exist before Formulaire_Localiser assigns their texts.
        Me.InitializeComponent()
        Me._blnPreselection = True
        Me._blnToutSelectionner = True
        Me._lstMachineSelectionnee = New List(Of String)
        Me._lstCodeExclues = New List(Of String)
        Me.Formulaire_Localiser()

    End Sub

    '----------------------------------------------------------------------------- Selection
    Public ReadOnly Property Selection() As List(Of String)
        Get
            Return Me._lstMachineSelectionnee
        End Get
    End Property

    '----------------------------------------------------------------------------- Toutes_Machines
    Public ReadOnly Property Toutes_Machines() As Boolean
        Get
            Return Me._blnToutSelectionner
        End Get
    End Property

    ''' <summary>
    ''' True when the caller should filter, meaning a subset was confirmed; see f_Filtrage_Actif.
    ''' </summary>
    Public ReadOnly Property FiltreActif() As Boolean
        Get
            Return Me.f_Filtrage_Actif()
        End Get
    End Property

    Public Property Titre() As String
        Get
            Return _Titre
        End Get
        Set(ByVal value As String)
            _Titre = value
        End Set
    End Property

    Public Property PreSelection() As Boolean
        Get
            Return Me._blnPreselection
        End Get
        Set(ByVal value As Boolean)
            Me._blnPreselection = value
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Escape only sets Cancel and hides the form. Hiding does not raise FormClosing, so the
        ' form instance is kept for the next showing.
        If (e.KeyCode = Keys.Escape) Then
            Me.DialogResult = DialogResult.Cancel
            Me.Hide()
        End If
    End Sub

    '----------------------------------------------------------------------------- Formulaire_Configurer
    Public Sub Formulaire_Configurer()
        ' The shared icon is created on the first call only and reused afterwards.
        If _oIconeCalendrier Is Nothing Then _oIconeCalendrier = Icon.FromHandle(My.Resources.Images.cal_calendrier16.GetHicon())
        Icon = _oIconeCalendrier

        If Not _Titre Is Nothing AndAlso _Titre.Trim.Length > 0 Then
            lbl_Titre.Text = _Titre
        End If

        ' The tree is rebuilt on every call, so exclusions added since the last call are applied.
        Me.Formulaire_Initialiser()
    End Sub

    '----------------------------------------------------------------------------- Formulaire_Initialiser
    Public Sub Formulaire_Initialiser()
        ' The guard is raised so that filling and preselecting the tree do not run the sync
        ' handlers.
        Me._blnActionEnCours = True

        Me.Remplit_TreeView_Machine()

        If Me._blnPreselection Then
            chk_ToutesMachines.Checked = True
            Me.f_Force_Selection_Machines()
        End If

        Me._blnActionEnCours = False
    End Sub

    '----------------------------------------------------------------------------- Formulaire_Localiser
    Public Sub Formulaire_Localiser()

        ' Capa plannings use fixed texts. Other planning types put the registry value into the %1
        ' placeholder of each text.
        If _oPlanning.Type_Planning = eTypePlanning.Capa Then
            lbl_Titre.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3138", "Afficher les calendriers des machines suivantes :") 'frm_SelectionMachine.lbl_LibelleMachine
            chk_ToutesMachines.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1319", "Toutes les machines") 'frm_SelectionMachine.chk_ToutesMachines
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3180", "Sélection des machines") 'frm_SelectionMachine
        Else
            ' The registry value is converted to a string and passed to GetText as the
            ' substitution argument.
            Dim p_strCocheNewClicMachine As String = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.SysRegistre_General, eSousChapitreSysRegistre_General.General_ORDONNANCEMENT, eCleSysRegistre_Ressource.COMPORTEMENT_CLIC_NOUVELLE_RESSOURCE))

            lbl_Titre.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3244", "Afficher les calendriers suivants :", p_strCocheNewClicMachine)
            chk_ToutesMachines.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3245", "Toutes les ressources '%1'", p_strCocheNewClicMachine)
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3240", "Sélection des ressources '%1'", p_strCocheNewClicMachine)
        End If

        btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1026", "OK") 'frm_SelectionMachine.btn_OK
        btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler") 'frm_SelectionMachine.btn_Annuler

    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.f_Annuler()
    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' f_Enregistre_Selection sets this flag again from the same checkbox, then rebuilds the
        ' list.
        Me._blnToutSelectionner = Me.chk_ToutesMachines.Checked

        '-- extraction des machines cochés 
        Me.f_Enregistre_Selection()

        ' Example: the "all" box is cleared and no resource is checked, so the list is empty and
        ' the flag is False. The warning shows and the dialog stays open. With the "all" box
        ' ticked, an empty list is accepted.
        If Me._lstMachineSelectionnee.Count = 0 AndAlso Not Me._blnToutSelectionner Then
            MessageBox.Show(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3182", "Vous devez au moins sélectionner un élément dans la liste"), "Attention", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Else
            Me.DialogResult = DialogResult.OK
            Me.Hide()
        End If

    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub trv_List_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trv_List.AfterCheck
        Dim tn As TreeNode
        Dim bln As Boolean = True

        ' Check changes made by code while the guard is raised are ignored.
        If Me._blnActionEnCours Then
            Exit Sub
        End If

        Me._blnActionEnCours = True
        ' Unchecking any node clears the "all" box. The guard keeps CheckedChanged from then
        ' unchecking every resource.
        If trv_List.IsNodeChecked(e.Node) = False Then
            If Me.chk_ToutesMachines.Checked Then
                Me.chk_ToutesMachines.Checked = False
            End If
        Else
            ' Only the top-level group nodes are tested, so the "all" box is ticked once every
            ' group reports checked.
            For Each tn In trv_List.Nodes
                If trv_List.IsNodeChecked(tn) = False Then
                    bln = False
                    Exit For
                End If
            Next tn

            If bln Then
                Me.chk_ToutesMachines.Checked = True
            End If
        End If

        Me._blnActionEnCours = False
    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub chk_ToutesMachines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_ToutesMachines.CheckedChanged
        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' A user toggle checks or unchecks every resource node in the tree.
        If chk_ToutesMachines.Checked Then
            Me.f_Force_Selection_Machines(True)
        Else
            Me.f_Force_Selection_Machines(False)
        End If

    End Sub

    '----------------------------------------------------------------------------- 
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Closing with a Cancel result undoes unconfirmed changes. OK hides the form with an OK
        ' result, so that path never reaches this restore.
        If Me.DialogResult = DialogResult.Cancel Then
            Me.f_Annuler()
        End If

        MyBase.OnFormClosing(e)
    End Sub

    '----------------------------------------------------------------------------- 
    Public Sub AddMachineExclue(ByVal p_strCode As String)
        ' Duplicate codes are accepted. They are harmless, because the list is only tested with
        ' Contains.
        Me._lstCodeExclues.Add(p_strCode)
    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub f_Annuler()
        Dim blnTrouvee As Boolean
        Dim strMachine As String
        Dim tnGroupeMachine As TreeNode
        Dim tnMachine As TreeNode

        ' Restores the tree to the last confirmed choice, so the next showing starts from it.
        Me.DialogResult = DialogResult.Cancel

        Me._blnActionEnCours = True
        ' Confirmed "all": every resource is checked and the list is emptied, keeping the rule
        ' that "all" means an empty list.
        If Me._blnToutSelectionner Then
            '-- on cochera toutes les machines
            Me.chk_ToutesMachines.Checked = True
            Me.f_Force_Selection_Machines()

            '-- on vide donc la liste des machines sélectionnées 
            Me._lstMachineSelectionnee.Clear()
        Else
            '-- on decoche toutes les machines
            Me.f_Force_Selection_Machines(False)

            ' No confirmed subset, so the tree falls back to everything checked.
            If Me._lstMachineSelectionnee.Count = 0 Then
                '-- on coche toutes les machines
                Me.f_Force_Selection_Machines(True)
            Else
                '-- on coche les machines sélectionnées
                For Each strMachine In Me._lstMachineSelectionnee
                    ' Each saved code is searched group by group, and the search stops at the
                    ' first matching resource node. Codes missing from the current tree are
                    ' skipped.
                    blnTrouvee = False
                    For Each tnGroupeMachine In Me.trv_List.Nodes
                        For Each tnMachine In tnGroupeMachine.Nodes
                            If tnMachine.Tag = strMachine Then
                                Me.trv_List.CheckNode(tnMachine)
                                blnTrouvee = True
                                Exit For
                            End If
                        Next tnMachine

                        If blnTrouvee Then
                            Exit For
                        End If
                    Next tnGroupeMachine
                Next strMachine
            End If
        End If

        ' The guard is lowered only after all programmatic checks have been made.
        Me._blnActionEnCours = False

        Me.Hide()
    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub Remplit_TreeView_Machine()
        Dim nodGroupeMachine As TreeNode
        Dim nodMachine As TreeNode
        Dim drwGroupe As DirectPlanning.dsRessource.GROUPE_RESSOURCERow
        Dim drwMachine As DirectPlanning.dsRessource.RESSOURCERow

        ' Existing nodes are cleared so that repeated rebuilds do not duplicate groups.
        trv_List.Nodes.Clear()

        ' Groups come in ORDRE order from current rows only, so rows marked deleted are not shown.
        For Each drw As DataRow In _oPlanning.dsRessource.GROUPE_RESSOURCE.Select(String.Empty, "ORDRE ASC", DataViewRowState.CurrentRows)
            drwGroupe = CType(drw, DirectPlanning.dsRessource.GROUPE_RESSOURCERow)

            nodGroupeMachine = New TreeNode(drwGroupe.LIB_GROUPE_RESSOURCE)
            ' A Nothing Tag marks a group node. Every other method skips such nodes when reading
            ' or forcing resource checks.
            nodGroupeMachine.Tag = Nothing
            nodGroupeMachine.Checked = True
            trv_List.Nodes.Add(nodGroupeMachine)

            ' Resources of this group are filtered by code, with the code value passed through
            ' SqlTools.PrepareString, and sorted by ORDRE.
            For Each drwMc As DataRow In _oPlanning.dsRessource.RESSOURCE.Select("COD_GROUPE_RESSOURCE = " & SqlTools.PrepareString(drwGroupe.COD_GROUPE_RESSOURCE), "ORDRE ASC", DataViewRowState.CurrentRows)
                drwMachine = CType(drwMc, DirectPlanning.dsRessource.RESSOURCERow)

                If Not _lstCodeExclues.Contains(drwMachine.COD_RESSOURCE) Then
                    ' The node text shows the label followed by the code in brackets. The Tag
                    ' holds the bare code, which is what ends up in Selection.
                    nodMachine = New TreeNode(drwMachine.LIB_RESSOURCE & "   [" & drwMachine.COD_RESSOURCE & "]")
                    nodMachine.Tag = drwMachine.COD_RESSOURCE
                    nodMachine.Checked = True
                    nodGroupeMachine.Nodes.Add(nodMachine)
                End If
            Next drwMc

            ' A group whose resources were all excluded, or that has none, is dropped from the
            ' tree.
            If nodGroupeMachine.Nodes.Count = 0 Then
                trv_List.Nodes.Remove(nodGroupeMachine)
            End If
        Next drw

    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub f_Enregistre_Selection()
        Me._lstMachineSelectionnee.Clear()
        ' When "all" is ticked, no codes are collected, so Selection stays empty.
        Me._blnToutSelectionner = Me.chk_ToutesMachines.Checked

        If Not Me._blnToutSelectionner Then
            Me.f_ParcoursNode()
        End If
    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub f_Force_Selection_Machines(Optional ByVal p_blnForce As Boolean = True)
        Dim nodGroupeMachine As TreeNode
        Dim nodMachine As TreeNode

        For Each nodGroupeMachine In trv_List.Nodes
            For Each nodMachine In nodGroupeMachine.Nodes
                If Not nodMachine.Tag Is Nothing Then
                    If p_blnForce Then
                        Me.trv_List.CheckNode(nodMachine)
                    Else
                        Me.trv_List.UncheckNode(nodMachine)
                    End If
                End If
            Next nodMachine
        Next nodGroupeMachine

    End Sub

    '----------------------------------------------------------------------------- 
    Private Sub f_ParcoursNode()
        ' Collects the codes of checked resource nodes in tree order, adding them to the list
        ' emptied by f_Enregistre_Selection.
        Dim tnGroupeMachine As TreeNode
        Dim tnMachine As TreeNode

        For Each tnGroupeMachine In trv_List.Nodes
            For Each tnMachine In tnGroupeMachine.Nodes
                If Not tnMachine.Tag Is Nothing Then
                    If trv_List.IsNodeChecked(tnMachine) = True Then
                        Me._lstMachineSelectionnee.Add(CType(tnMachine.Tag, String))
                    End If
                End If
            Next tnMachine
        Next tnGroupeMachine
    End Sub

    '----------------------------------------------------------------------------- 
    Private Function f_Filtrage_Actif() As Boolean
        ' Example: "all" was confirmed and the list is empty, so the result is False. Any
        ' confirmed subset gives True.
        If Not Me._blnToutSelectionner Then
            Return True
        Else
            If Me._lstMachineSelectionnee.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

End Class
