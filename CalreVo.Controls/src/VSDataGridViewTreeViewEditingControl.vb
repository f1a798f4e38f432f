' Provides a combo box whose drop-down is a TreeView hosted in a ToolStripDropDown, and a grid
' editing control built on it. VsComboBoxTreeView intercepts left clicks in WndProc to open its
' own popup. It preselects the node whose text matches the current Text and copies a picked node's
' text back into Text. VsDataGridViewTreeViewEditingControl rebuilds the tree from
' getEditControlDataList in PrepareEditingControlForEdit, linking children to parents by code.
' Every Text change marks the grid's current cell dirty, and Column must be set before editing
' because it chooses the list.
Imports System
Imports System.Windows.Forms
Imports System.Collections.Generic

Public Class VsComboBoxTreeView
    Inherits ComboBox

    ''' <summary>
    ''' Left-button down and double-click messages are swallowed in WndProc and replaced by the tree
    ''' popup, so the native list never opens from the mouse.
    ''' </summary>
    Private Const WM_LBUTTONDOWN As Int32 = &H201
    Private Const WM_LBUTTONDBLCLK As Int32 = &H203
    ''' <summary>
    ''' Wraps the TreeView so it can sit as an item in the popup; the TreeView property reads the
    ''' tree back out of this host.
    ''' </summary>
    Private treeViewHost As ToolStripControlHost
    Private dropDown As ToolStripDropDown

    Public Sub New()
        Dim oTreeView As New TreeView()
        AddHandler oTreeView.AfterSelect, AddressOf treeView_AfterSelect
        AddHandler oTreeView.AfterExpand, AddressOf treeView_AfterExpand
        oTreeView.BorderStyle = BorderStyle.None

        treeViewHost = New ToolStripControlHost(oTreeView)

        ' The popup width comes from the combo's width at construction time; ShowDropDown later
        ' resizes the hosted tree, not the popup.
        dropDown = New ToolStripDropDown()
        dropDown.Width = Me.Width * 2
        dropDown.Items.Add(treeViewHost)
    End Sub

    ''' <summary>
    ''' dropDown is set to Nothing after disposal, so a second Dispose skips it and ShowDropDown
    ''' then does nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso dropDown IsNot Nothing Then
            dropDown.Dispose()
            dropDown = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public ReadOnly Property TreeView() As TreeView
        Get
            Return TryCast(treeViewHost.Control, TreeView)
        End Get
    End Property

    ''' <summary>
    ''' Runs on user selection: copying the node text into Text raises OnTextChanged, then the popup
    ''' closes.
    ''' </summary>
    Public Sub treeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        Text = TreeView.SelectedNode.Text
        dropDown.Close()
    End Sub

    ''' <summary>
    ''' Widens the tree's client area to the rightmost edge of the expanded node's children and
    ''' never narrows it. Example: client width 150 with children ending at 120 and 210 gives 210;
    ''' children ending at 140 keep 150.
    ''' </summary>
    Private Sub treeView_AfterExpand(ByVal sender As Object, ByVal e As TreeViewEventArgs)

        Dim nWidth As Integer = TreeView.ClientSize.Width
        If e.Node.Nodes IsNot Nothing Then
            For Each node As TreeNode In e.Node.Nodes
                nWidth = Math.Max(nWidth, node.Bounds.Right)
            Next

            TreeView.ClientSize = New Size(nWidth, TreeView.ClientSize.Height)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the hosted tree to DropDownWidth - 2 by DropDownHeight and shows the popup directly
    ''' below the combo.
    ''' </summary>
    Private Sub ShowDropDown()
        If dropDown IsNot Nothing Then
            treeViewHost.Size = New Size(DropDownWidth - 2, DropDownHeight)
            dropDown.Show(Me, 0, Height)
            Dim node As TreeNode = TrouverNoeud(Text)
            If node IsNot Nothing Then
                ' Makes the preselected node show its normal icon rather than its separate
                ' selected-image index.
                node.SelectedImageIndex = node.ImageIndex
                ' AfterSelect is detached during preselection so setting SelectedNode neither
                ' rewrites Text nor closes the popup that was just opened.
                RemoveHandler TreeView.AfterSelect, AddressOf treeView_AfterSelect
                TreeView.SelectedNode = node
                AddHandler TreeView.AfterSelect, AddressOf treeView_AfterSelect
                treeViewHost.Focus()
            End If
            ' Treats the first root node as just expanded, so the width is recomputed from its
            ' children each time the popup opens.
            If TreeView.Nodes.Count > 0 Then
                treeView_AfterExpand(TreeView, New TreeViewEventArgs(TreeView.Nodes(0)))
            End If
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_LBUTTONDBLCLK OrElse m.Msg = WM_LBUTTONDOWN Then
            ShowDropDown()
        Else
            MyBase.WndProc(m)
        End If
    End Sub
    ''' <summary>
    ''' Depth-first, pre-order search by node Text, starting at the roots when p_Node is Nothing.
    ''' The first match wins, so duplicate texts resolve to the earliest node; Nothing means no
    ''' match.
    ''' </summary>
    Private Function TrouverNoeud(ByVal p_strLibelle As String, Optional ByRef p_Node As TreeNode = Nothing) As TreeNode
        If p_Node Is Nothing Then
            For Each l_Node As TreeNode In TreeView.Nodes
                If l_Node.Text = p_strLibelle Then
                    Return l_Node
                Else
                    If l_Node.Nodes.Count > 0 Then
                        Dim objNode As TreeNode = TrouverNoeud(p_strLibelle, l_Node)
                        If Not objNode Is Nothing Then
                            Return objNode
                        End If
                    End If
                End If
            Next
        Else
            For Each l_Node As TreeNode In p_Node.Nodes
                If l_Node.Text = p_strLibelle Then
                    Return l_Node
                Else
                    If l_Node.Nodes.Count > 0 Then
                        Dim objNode As TreeNode = TrouverNoeud(p_strLibelle, l_Node)
                        If Not objNode Is Nothing Then
                            Return objNode
                        End If
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function
End Class

Public Class VsDataGridViewTreeViewEditingControl

    Inherits VsComboBoxTreeView
    Implements IDataGridViewEditingControl

    Protected _rowIndex As Integer
    Protected dataGridView As VSDataGridView
    Protected valueChanged As Boolean = False
    ''' <summary>
    ''' Set through Column by the owning cell's InitializeEditingControl; together with _rowIndex it
    ''' chooses the list loaded in PrepareEditingControlForEdit.
    ''' </summary>
    Protected _columnIndex As Integer
    ''' <summary>
    ''' Items of the latest prepared edit; also bound as DataSource when the grid is assigned.
    ''' </summary>
    Private _oList As List(Of VSDataGridViewItemDataSource)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' This property and SelectedCode both require a selected node; SelectedCode returns the Tag,
    ''' which holds the item's Code.
    ''' </summary>
    Public ReadOnly Property SelectedText() As String
        Get
            Return TreeView.SelectedNode.Text
        End Get
    End Property
    Public ReadOnly Property SelectedCode() As String
        Get
            Return CStr(TreeView.SelectedNode.Tag)
        End Get
    End Property
    Public Property Column() As Integer
        Get
            Return Me._columnIndex
        End Get
        Set(ByVal value As Integer)
            Me._columnIndex = value
        End Set
    End Property

    ' Implements the IDataGridViewEditingControl.EditingControlFormattedValue 
    ' property.
    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            Me.Text = value.ToString
            NotifyDataGridViewOfValueChange()
        End Set
    End Property

    ' Implements the IDataGridViewEditingControl.ApplyCellStyleToEditingControl 
    ' method.
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        Me.ForeColor = dataGridViewCellStyle.ForeColor
        Me.BackColor = dataGridViewCellStyle.BackColor
    End Sub

    ' Implements the IDataGridViewEditingControl.EditingControlWantsInputKey 
    ' method.
    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Modifier bits are masked off, so Shift+Down counts as Down. Navigation keys stay with
        ' the control, and any other key, such as Enter or Tab, is left to the grid.
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, _
                Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                Return False
        End Select
    End Function

    ' Implements the IDataGridViewEditingControl.PrepareEditingControlForEdit 
    ' method.
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' The tree is rebuilt from scratch on every edit; selectAll is not used.
        _oList = dataGridView.getEditControlDataList(_columnIndex, _rowIndex)
        TreeView.Nodes.Clear()
        For Each item As VSDataGridViewItemDataSource In _oList
            ' Items with a blank Parent become roots, and Parent must not be Nothing because Trim
            ' is called on it. Other items go under the node whose Tag equals the Parent code,
            ' found by this class's TrouverNoeud. A parent must come earlier in the list: if B
            ' names A as parent but precedes A, B is added as a root.
            If item.Parent.Trim.Length = 0 Then
                ' The selected-image index stays 0 while ImageIndex takes the item's value;
                ' ShowDropDown copies ImageIndex over it for the preselected node.
                Dim l_Node As New TreeNode(item.Libelle, 0, 0)
                l_Node.Tag = item.Code
                l_Node.ImageIndex = item.ImageIndex
                TreeView.Nodes.Add(l_Node)
            Else
                Dim parentNode As TreeNode = TrouverNoeud(item.Parent)
                If Not parentNode Is Nothing Then
                    Dim l_Node As New TreeNode(item.Libelle, 0, 0)
                    l_Node.Tag = item.Code
                    l_Node.ImageIndex = item.ImageIndex
                    parentNode.Nodes.Add(l_Node)
                Else
                    Dim l_Node As New TreeNode(item.Libelle, 0, 0)
                    l_Node.Tag = item.Code
                    l_Node.ImageIndex = item.ImageIndex
                    TreeView.Nodes.Add(l_Node)
                End If
            End If
        Next

    End Sub

    ' Implements the IDataGridViewEditingControl.EditingControlRowIndex 
    ' property.
    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return Me._rowIndex
        End Get
        Set(ByVal value As Integer)
            Me._rowIndex = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return Me.valueChanged
        End Get
        Set(ByVal value As Boolean)
            Me.valueChanged = value
        End Set
    End Property

    ' Implements the IDataGridViewEditingControl.RepositionEditingControlOnValueChange
    ' property.
    Public Overridable ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    ' Implements the IDataGridViewEditingControl.EditingControlDataGridView 
    ' property.
    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return Me.dataGridView
        End Get
        Set(ByVal value As DataGridView)
            ' The cast requires a VSDataGridView. _oList is assigned only in
            ' PrepareEditingControlForEdit, so this binds the list from its latest call, or
            ' Nothing if it has not run.
            Me.dataGridView = CType(value, VSDataGridView)
            Me.DisplayMember = "Libelle"
            Me.ValueMember = "Code"
            Me.DataSource = _oList
        End Set
    End Property

    ' Implements the IDataGridViewEditingControl.EditingPanelCursor property
    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursors.IBeam
        End Get
    End Property

    ' Notifies the DataGridView that the value of the cell has changed.
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        ' Every Text change, including those from tree selection and from the cell loading its
        ' value, marks the current cell dirty.
        MyBase.OnTextChanged(e)
        NotifyDataGridViewOfValueChange()

    End Sub

    ''' <summary>
    ''' The context is ignored; the formatted value is the displayed text.
    ''' </summary>
    Public Overridable Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Text
    End Function

    ''' <summary>
    ''' Requires the grid to be assigned through EditingControlDataGridView first, since
    ''' NotifyCurrentCellDirty is called on it.
    ''' </summary>
    Private Sub NotifyDataGridViewOfValueChange()
        Me.valueChanged = True
        Me.dataGridView.NotifyCurrentCellDirty(True)
    End Sub

    ''' <summary>
    ''' The same pre-order search as the base version, but matching Tag, the item code, instead of
    ''' Text. Inside this class it hides the base version, so PrepareEditingControlForEdit finds
    ''' parents by code while the popup preselects by text.
    ''' </summary>
    Private Function TrouverNoeud(ByVal p_strCode As String, Optional ByRef p_Node As TreeNode = Nothing) As TreeNode
        If p_Node Is Nothing Then
            For Each l_Node As TreeNode In TreeView.Nodes
                If l_Node.Tag = p_strCode Then
                    Return l_Node
                Else
                    If l_Node.Nodes.Count > 0 Then
                        Dim objNode As TreeNode = TrouverNoeud(p_strCode, l_Node)
                        If Not objNode Is Nothing Then
                            Return objNode
                        End If
                    End If
                End If
            Next
        Else
            For Each l_Node As TreeNode In p_Node.Nodes
                If l_Node.Tag = p_strCode Then
                    Return l_Node
                Else
                    If l_Node.Nodes.Count > 0 Then
                        Dim objNode As TreeNode = TrouverNoeud(p_strCode, l_Node)
                        If Not objNode Is Nothing Then
                            Return objNode
                        End If
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

End Class
