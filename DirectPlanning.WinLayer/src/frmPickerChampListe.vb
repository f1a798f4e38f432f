' Shows a dialog where the user ticks fields in a tree of groups, built from two DataTables
' supplied by the caller, and writes the ticks back into the field table. The caller sets dt_Champ
' and dt_Groupe, then calls Formulaire_Configurer before showing the form; that call places the
' window, sets the translated texts and builds the tree recursively. OK sets a flag and closes.
' OnClosing then runs Formulaire_Enregistrer, which either cancels the close when nothing is
' ticked or copies each node's check state into its row. The dialog returns OK only when at least
' one row actually changed and Abort otherwise.
Imports CalreVo.Kernel
Public Class frmPickerChampListe
    Private _oBag As claBag
    Private _oLocal As ClaLocalisation
    Private _Type_Planning As eTypePlanning
    ''' <summary>
    ''' Its rows supply the field nodes, and their Checked column is overwritten on a successful OK,
    ''' so the caller's table is changed in place; it must be set before Formulaire_Configurer runs
    ''' its Select.
    ''' </summary>
    Private _dt_Champ As dsListeConfig.dtListeChampDataTable
    Private _dt_Groupe As dsListeConfig.dtListeGroupeDataTable
    ''' <summary>
    ''' Set only by btn_Ok_Click and read in OnClosing; it is cleared after a failed save so that a
    ''' later close by Escape or Cancel does not try to save again.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    ''' <summary>
    ''' Set by Champ_Parcourir_Groupe when any row's Checked value differs from its node; it chooses
    ''' between OK and Abort.
    ''' </summary>
    Private _Liste_Modifiee As Boolean = False
    Private _FormulaireCharge As Boolean = False
    Private _ToolTip As ToolTip = New ToolTip()

    Public Property dt_Champ() As dsListeConfig.dtListeChampDataTable
        Get
            Return _dt_Champ
        End Get
        Set(ByVal value As dsListeConfig.dtListeChampDataTable)
            _dt_Champ = value
        End Set
    End Property
    Public Property dt_Groupe() As dsListeConfig.dtListeGroupeDataTable
        Get
            Return _dt_Groupe
        End Get
        Set(ByVal value As dsListeConfig.dtListeGroupeDataTable)
            _dt_Groupe = value
        End Set
    End Property

    '---------------------------------------------------------------------------------------
    ' Procedure : frmPickerChampListe
    '---------------------------------------------------------------------------------------
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : frmPickerChampListe
    '---------------------------------------------------------------------------------------
    Public Sub New(ByVal p_oBag As claBag)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Formulaire_Initialiser()
        _oBag = p_oBag

        ' Every visible text is looked up through this object, so p_oBag must carry it before
        ' Formulaire_Configurer is called.
        _oLocal = p_oBag.Local

    End Sub

    Private Sub Formulaire_Initialiser()

    End Sub


    '---------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Configurer
    '---------------------------------------------------------------------------------------
    Public Sub Formulaire_Configurer(ByVal p_Type_Planning As eTypePlanning)
        'Pour éviter les bords du picker en dehors de l'écran
        Dim oCurrentScreen As Rectangle = SystemInformation.WorkingArea
        ' Only the right and bottom edges are clamped; e.g. with a working area 1280 wide, Left
        ' 1100 and Width 300, Left becomes 980.
        If Me.Left + Me.Width > oCurrentScreen.Width Then
            Me.Left = oCurrentScreen.Width - Me.Width
        End If

        If Me.Top + Me.Height > oCurrentScreen.Height Then
            Me.Top = oCurrentScreen.Height - Me.Height
        End If

        _Type_Planning = p_Type_Planning
        Formulaire_Localiser()

        ' An empty group name selects the top level: groups whose parentname is null or empty, and
        ' fields whose groupname is null or empty.
        Champ_Charger_Groupe(tvw_Champs.Nodes, "")

        tvw_Champs.ExpandAll()
        ' OK stays disabled until a check changes (tvw_aftercheck), which keeps the user from
        ' confirming an untouched list.
        btn_OK.Enabled = False
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Localiser
    '---------------------------------------------------------------------------------------
    Private Sub Formulaire_Localiser()
        lbl_Titre.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1024", "Sélecteur de champs")
        btn_OK.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1026", "OK")
        btn_Annuler.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
       
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : frmPickerChampListe_Activated
    ' Purpose   : Donne le focus à l'arborescence et sélectionne le premier nœud
    '---------------------------------------------------------------------------------------
    Private Sub frmPickerChampListe_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        tvw_Champs.Focus()
        If tvw_Champs.Nodes.Count > 0 Then
            tvw_Champs.SelectedNode = tvw_Champs.Nodes(0)
        End If
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : OnKeyDown
    '---------------------------------------------------------------------------------------
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub


    '---------------------------------------------------------------------------------------
    ' Procedure : OnClosing
    '---------------------------------------------------------------------------------------
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Every way of closing passes through here, so the save happens only after an OK click and
        ' never on Escape, Cancel or the window's close box.
        If (_Btn_OK_clic) Then
            'Enregistrer les modifs
            If Formulaire_Enregistrer() Then
                ' Confirming with no real change reports Abort, the same result as a cancel, so
                ' the caller can skip reloading.
                Me.DialogResult = CType(IIf(_Liste_Modifiee, DialogResult.OK, DialogResult.Abort), DialogResult)
            Else
                _Btn_OK_clic = False
                ' Keeps the dialog open after the "select at least one field" message, letting the
                ' user correct the selection.
                e.Cancel = True
            End If
        Else
            DialogResult = DialogResult.Abort

        End If

    End Sub

    Private Sub Champ_Charger_Groupe(ByVal p_ColNodes As TreeNodeCollection, ByVal p_GroupName As String)
        Dim l_Filtre As String = ""
        Dim dr_Champ As dsListeConfig.dtListeChampRow
        Dim dr_Groupe As dsListeConfig.dtListeGroupeRow

        Dim node As TreeNode

        ' Doubling single quotes keeps the DataTable filter valid, e.g. O'Neil becomes 'O''Neil';
        ' subgroups come back sorted by position.
        Dim tblGroupe() As dsListeConfig.dtListeGroupeRow = _
             _dt_Groupe.Select("isnull(parentname,'')='" & Replace(p_GroupName, "'", "''") & "'", "position")
        Select Case _Type_Planning
            Case eTypePlanning.ModeIndustrie
                l_Filtre = _dt_Champ.Planning_IndustrieColumn.ColumnName & "=true"
            Case eTypePlanning.ModeProjet
                l_Filtre = _dt_Champ.Planning_ProjetColumn.ColumnName & "=true"
            Case eTypePlanning.ModeService
                l_Filtre = _dt_Champ.Planning_ServiceColumn.ColumnName & "=true"
            Case Else
                ' An unknown planning mode matches no field, so every group ends up empty and is
                ' removed, leaving an empty tree.
                l_Filtre = "1=2"
        End Select
        ' The group condition and GridEnabled are joined to the mode filter, so only grid-enabled
        ' fields of this mode and this group are listed, ordered by PickerPosition.
        SqlTools.addAnd(l_Filtre, "isnull(groupname,'')='" & Replace(p_GroupName, "'", "''") & "' AND GridEnabled=True")
        Dim tblChamp() As dsListeConfig.dtListeChampRow = _
             _dt_Champ.Select(l_Filtre, "PickerPosition")

        ' Groups are added before fields, so at each level subgroups appear above the fields they
        ' sit beside.
        For Each dr_Groupe In tblGroupe
            node = p_ColNodes.Add(dr_Groupe.GroupName, dr_Groupe.LongName)
            node.Tag = "groupe"

            ' The recursion builds the whole subtree depth-first, then drops the group if nothing
            ' survived, so branches with no eligible field at any depth disappear.
            Champ_Charger_Groupe(node.Nodes, dr_Groupe.GroupName)
            If node.Nodes.Count = 0 Then
                p_ColNodes.Remove(node)
            End If
        Next

        For Each dr_Champ In tblChamp
            ' The node key is the field name; Champ_Parcourir_Groupe later uses it with
            ' FindByFieldName to find the row again.
            node = p_ColNodes.Add(dr_Champ.FieldName, dr_Champ.LongName)
            node.Tag = ""

            If dr_Champ.Checked Then
                tvw_Champs.CheckNode(node)
            Else
                tvw_Champs.UncheckNode(node)
            End If

        Next
    End Sub

#Region "Enregistrement des modifications"

    '---------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Enregistrer
    '---------------------------------------------------------------------------------------
    Public Function Formulaire_Enregistrer() As Boolean
        Dim l_Message As String

        _Liste_Modifiee = False

        ' At least one field must stay ticked; returning False makes OnClosing cancel the close.
        If tvw_Champs.GetNodeCheckedCount = 0 Then
            l_Message = _oLocal.GetText(My.Resources.ID_RES, "_#1025", "Vous devez sélectionner au moins 1 champ.")
            MsgBox(l_Message, MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            Champ_Parcourir_Groupe(tvw_Champs.Nodes)

            Return True
        End If

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : Champ_Parcourir_Groupe
    '---------------------------------------------------------------------------------------
    Private Sub Champ_Parcourir_Groupe(ByVal p_ColNodes As TreeNodeCollection)
        Dim Node As TreeNode
        Dim l_Checked As Boolean
        Dim dr_Champ As dsListeConfig.dtListeChampRow
        For Each Node In p_ColNodes
            ' Group nodes carry the "groupe" tag from Champ_Charger_Groupe and are only descended
            ' into; their own check state is never saved.
            If Node.Tag = "groupe" Then
                Champ_Parcourir_Groupe(Node.Nodes)
            Else
                l_Checked = tvw_Champs.IsNodeChecked(Node)
                dr_Champ = _dt_Champ.FindByFieldName(Node.Name)
                ' Writing only rows that differ keeps _Liste_Modifiee accurate, so an OK with an
                ' unchanged selection still yields Abort.
                If dr_Champ.Checked <> l_Checked Then
                    dr_Champ.Checked = l_Checked
                    _Liste_Modifiee = True
                End If
            End If
        Next
    End Sub

#End Region

    Private Sub tvw_aftercheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Champs.AfterCheck
        ' Any check change, even one reverted later, enables OK.
        btn_OK.Enabled = True
    End Sub

    Private Sub tvw_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvw_Champs.KeyDown
        ' Keys on the tree map to the buttons, so Enter confirms and Escape cancels without
        ' reaching for the mouse.
        If e.KeyCode = Keys.Escape Then
            btn_Annuler_Click(Me, New System.EventArgs())
        ElseIf e.KeyCode = Keys.Enter Then
            btn_Ok_Click(Me, New System.EventArgs())
        End If
    End Sub

    Private Sub btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' The flag must be set before Close, because OnClosing reads it to decide whether to save.
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' Clearing the flag makes OnClosing skip the save and return Abort.
        _Btn_OK_clic = False
        Me.Close()
    End Sub

 
End Class
