' Shows a dialog for picking a field from a tree built out of the LISTECHAMP rows in
' ds_ListeChamps. Before showing the form, the caller fills ds_ListeChamps,
' _SelectionMultiplePermise, _Titre, _Code_Choisi and _Libelle_Choisi, then calls
' Formulaire_Configurer. That call localises the captions, builds the tree from root rows down
' through the parent column, and preselects the first incoming code. In single mode, OK or a
' double-click writes the chosen FieldName and LongName into one-element output arrays. In
' multiple mode, checkboxes appear and OK only returns OK.
Imports CalreVo.Kernel
Imports CalreVo.Kernel.ClaTools
Imports CalreVo.Kernel.ClaPgi


Public Class frmPickerChamp


#Region "VARIABLES"
    Public ds_ListeChamps As dsListeChamp0

    'donnees en entrées
    Public _SelectionMultiplePermise As Boolean = False         ' Code multi sélection ou pas
    Public _Titre As String = ""  ' Titre à afficher

    'donnees en sorties
    Public _Code_Choisi() As String
    Public _Libelle_Choisi() As String
    Public _Ajouter As Boolean = False ' True si on clique sur le bouton ajouter dans la sélection


    'Autres variables
    Private _oBag As claBag
    Private _oLocal As ClaLocalisation
    Private _FormulaireCharge As Boolean = False

    ''' <summary>
    ''' Delays are in milliseconds and are set by the claBag constructor; the parameterless
    ''' constructor leaves the defaults.
    ''' </summary>
    Dim _ToolTip As New ToolTip

#End Region


#Region "NEW/DISPOSE"

    Sub New()
        Me.InitializeComponent()
    End Sub

    Sub New(ByVal p_oBag As claBag)
        ' Les variables du formulaire
        _oBag = p_oBag
        ' The localisation object is needed by Formulaire_Localiser, so the form must be built
        ' with this constructor before Formulaire_Configurer is called.
        _oLocal = p_oBag.Local
        ' Cet appel est requis par le Concepteur Windows Form.
        Me.InitializeComponent()

        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        ' Ajoutez tout code d'initialisation après l'appel de InitializeComponent().
    End Sub

#End Region


#Region "PROCEDURES PUBLIQUES UTILISEES PAR D'AUTRES FORMULAIRES"

    ''' <summary>
    ''' Moves the form back inside the primary screen's working area when its right or bottom edge
    ''' overflows. The left and top edges are not checked.
    ''' </summary>
    Private Sub frmPickerChamp_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'assure que le formulaire est entierement visible
        If Me.Left + Me.Width > Screen.PrimaryScreen.WorkingArea.Width Then
            Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        End If
        If Me.Top + Me.Height > Screen.PrimaryScreen.WorkingArea.Height Then
            Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        End If
    End Sub

    Public Sub Formulaire_Configurer()
        Me.Formulaire_Localiser()
        Me.Codes_InitTreeView()
        Me.Codes_ChargerTreeView()
        btn_Ajouter.Visible = _SelectionMultiplePermise
        lbl_Titre.Text = _Titre

        ' Uses And rather than AndAlso, so both arrays are evaluated. A non-empty pair preselects
        ' the first code; otherwise both are reset to empty arrays.
        If _Code_Choisi.Length > 0 And _Libelle_Choisi.Length > 0 Then
            Me.Selectionne_Champ(_Code_Choisi(0))
        Else
            _Code_Choisi = New String() {}
            _Libelle_Choisi = New String() {}
        End If
        ' OK stays disabled until AfterSelect sees a node with a non-empty tag.
        btn_OK.Enabled = False
    End Sub


#End Region



#Region "PROCEDURES PRIVEES POUR TRAITER LE FORMULAIRE"

    Private Sub Formulaire_Localiser()
        Me.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2490", "Recherche d'un code", New String() {})
        btn_Ajouter.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2828", "Ajouter à la sélection", New String() {})
        If Me._SelectionMultiplePermise Then
            btn_OK.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2829", "Finir la sélection", New String() {})
            btn_Annuler.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0684", "Fermer", New String() {})
        Else
            btn_OK.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1026", "OK", New String() {})
            btn_Annuler.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0681", "Annuler", New String() {})
        End If
    End Sub

    ''' <summary>
    ''' On a modal form, setting DialogResult closes the dialog, so Escape acts like the cancel
    ''' button.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub

#End Region

#Region "Treeview des codes"

    Private Sub Codes_InitTreeView()
        With Me.tvw_Liste
            .CheckBoxes = _SelectionMultiplePermise
        End With
    End Sub


    Private Sub Codes_ChargerTreeView()
        Dim nDNode As TreeNode
        Dim blnPremiereRubrique As Boolean = True
        Dim rows As dsListeChamp0.LISTECHAMPRow()

        tvw_Liste.BeginUpdate()


        tvw_Liste.Nodes.Clear()
        ' Root rows are those whose parent column holds an empty string.
        rows = DirectCast(ds_ListeChamps.LISTECHAMP.Select(ds_ListeChamps.LISTECHAMP.JoinParentColumn.ColumnName & "=''", "", DataViewRowState.CurrentRows), dsListeChamp0.LISTECHAMPRow())
        For Each oRow As dsListeChamp0.LISTECHAMPRow In rows
            nDNode = tvw_Liste.Nodes.Add(oRow.LongName)

            ' Rows with id_Style 0 are headings: their empty tag keeps OK disabled and makes
            ' validation fail.
            If oRow.id_Style = 0 Then
                nDNode.Tag = "" ' codification pour les rubriques "parents d'en-tete", c'est-à dire qui servent à constituer l'arbre mais qui ne sont pas utilisables
            Else
                nDNode.Tag = oRow.FieldName
                ' Only the first usable root row is selected initially; headings are skipped for
                ' this.
                If blnPremiereRubrique Then
                    tvw_Liste.SelectedNode = nDNode
                    blnPremiereRubrique = False
                End If
            End If
            ' Passing FieldName means children are rows whose parent column equals this row's
            ' FieldName.
            Codes_Charger_Node(nDNode, oRow.FieldName)
        Next
        tvw_Liste.ExpandAll()
        tvw_Liste.EndUpdate()
    End Sub

    ''' <summary>
    ''' Recurses depth-first, so the tree depth follows the parent links in the data.
    ''' </summary>
    Private Sub Codes_Charger_Node(ByRef p_node As TreeNode, ByVal p_parent As String)
        Dim nDNode As TreeNode
        Dim rows As dsListeChamp0.LISTECHAMPRow()

        rows = DirectCast(ds_ListeChamps.LISTECHAMP.Select(ds_ListeChamps.LISTECHAMP.JoinParentColumn.ColumnName & "=" & SqlTools.PrepareString(p_parent), "", DataViewRowState.CurrentRows), dsListeChamp0.LISTECHAMPRow())
        For Each oRow As dsListeChamp0.LISTECHAMPRow In rows
            nDNode = p_node.Nodes.Add(oRow.LongName)
            If oRow.id_Style = 0 Then
                nDNode.Tag = "" ' codification pour les rubriques "parents d'en-tete", c'est-à dire qui servent à constituer l'arbre mais qui ne sont pas utilisables
            Else
                nDNode.Tag = oRow.FieldName
            End If

            Codes_Charger_Node(nDNode, oRow.FieldName)
        Next
    End Sub

    ''' <summary>
    ''' Returns True only for a selected, non-heading row found by its FieldName. Every failure path
    ''' empties both output arrays so the caller never sees a stale choice.
    ''' </summary>
    Private Function Codes_Valider_Selection_Simple() As Boolean
        If Me.tvw_Liste.SelectedNode Is Nothing Then
            _Code_Choisi = New String() {}
            _Libelle_Choisi = New String() {}
            Return False
        End If
        Dim oCritRow As dsListeChamp0.LISTECHAMPRow
        ' A heading's tag is an empty string, which normally matches no FieldName, so the lookup
        ' returns Nothing.
        oCritRow = DirectCast(ds_ListeChamps.LISTECHAMP.FindByFieldName(CType(Me.tvw_Liste.SelectedNode.Tag, String)), dsListeChamp0.LISTECHAMPRow)
        If oCritRow Is Nothing Then
            _Code_Choisi = New String() {}
            _Libelle_Choisi = New String() {}
            Return False
        End If

        If oCritRow.id_Style = 0 Then
            _Code_Choisi = New String() {}
            _Libelle_Choisi = New String() {}
            Return False
        End If

        ' New String(0) creates one element at index 0, for example {"CODE"} and {"Label"}.
        _Code_Choisi = New String(0) {}
        _Libelle_Choisi = New String(0) {}
        _Code_Choisi(0) = oCritRow.FieldName
        _Libelle_Choisi(0) = oCritRow.LongName

        Return True
    End Function


    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' In multiple mode, nothing here reads the checked nodes or fills the output arrays.
        If _SelectionMultiplePermise Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            If Codes_Valider_Selection_Simple() Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub


    Private Sub btn_Ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajouter.Click
        ' Only raises the flag; the dialog stays open and DialogResult is left unchanged.
        _Ajouter = True
    End Sub


    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub tvw_Liste_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Liste.AfterSelect
        If e.Node.Tag IsNot Nothing Then
            ' Tag is an Object, so Length is resolved late-bound on the string. A heading's ""
            ' gives False, and a field name gives True.
            btn_OK.Enabled = (e.Node.Tag.length > 0)
        End If
    End Sub

    Private Sub tvw_Liste_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvw_Liste.NodeMouseDoubleClick
        ' Runs single-selection validation even when checkboxes are shown.
        If Codes_Valider_Selection_Simple() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Searches each root's descendants before the root itself and stops at the first match. For
    ''' example, if a root and its child both carry "X", the child is selected.
    ''' </summary>
    Private Sub Selectionne_Champ(ByVal p_Code As String)
        Dim oNode As TreeNode
        For Each oNode In Me.tvw_Liste.Nodes
            If Recursif(p_Code, oNode) Then Exit For
            If oNode.Tag = p_Code Then
                Me.tvw_Liste.SelectedNode = oNode
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True once a match is selected, so callers further up the recursion stop without
    ''' testing their own nodes.
    ''' </summary>
    Private Function Recursif(ByVal p_Code As String, ByVal p_node As TreeNode) As Boolean
        Dim oNode As TreeNode
        For Each oNode In p_node.Nodes
            If Recursif(p_Code, oNode) Then Return True
            If oNode.Tag = p_Code Then
                Me.tvw_Liste.SelectedNode = oNode
                Return True
            End If
        Next

        Return False
    End Function

End Class
