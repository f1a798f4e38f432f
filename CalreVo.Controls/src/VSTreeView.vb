''' <summary>
''' TreeView with a selection of several nodes (SelectedNodesList): a click selects the node alone,
''' Ctrl+click adds or removes it, Shift+click selects the visible nodes from the last clicked one.
''' The selected nodes are drawn with the selection colours. Nodes that have left the tree are
''' dropped from the selection when it next changes.
''' </summary>
Public Class VSTreeView
    Inherits TreeView

    ''' <summary>Original colours of the nodes drawn as selected, for all the trees.</summary>
    Private Shared _dicCouleurs As New Dictionary(Of TreeNode, Color())

    Private _lstSelection As New List(Of TreeNode)
    Private _oAncre As TreeNode

#Region "Propriétés"

    ''' <summary>Nodes selected, in the order they were selected.</summary>
    Public Property SelectedNodesList() As List(Of TreeNode)
        Get
            Return _lstSelection
        End Get
        Set(ByVal value As List(Of TreeNode))
            _lstSelection = If(value, New List(Of TreeNode))
            f_Rafraichir_Couleurs()
        End Set
    End Property

#End Region

#Region "Evènements surchargés"

    Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
        If Not e.Node Is Nothing Then
            Dim eTouches As Keys = Control.ModifierKeys
            If (eTouches And Keys.Control) = Keys.Control Then
                If Not _lstSelection.Remove(e.Node) Then _lstSelection.Add(e.Node)
                _oAncre = e.Node
            ElseIf (eTouches And Keys.Shift) = Keys.Shift AndAlso Not _oAncre Is Nothing AndAlso _oAncre.TreeView Is Me Then
                _lstSelection.Clear()
                _lstSelection.AddRange(f_Noeuds_Entre(_oAncre, e.Node))
            Else
                _lstSelection.Clear()
                _lstSelection.Add(e.Node)
                _oAncre = e.Node
            End If
        End If
        f_Rafraichir_Couleurs()
        MyBase.OnAfterSelect(e)
    End Sub

    ''' <summary>A click on the node already current still sets the selection (no AfterSelect then).</summary>
    Protected Overrides Sub OnNodeMouseClick(ByVal e As TreeNodeMouseClickEventArgs)
        If e.Button = MouseButtons.Left AndAlso e.Node Is Me.SelectedNode AndAlso Not e.Node Is Nothing Then
            Dim eTouches As Keys = Control.ModifierKeys
            If (eTouches And Keys.Control) = Keys.Control Then
                If Not _lstSelection.Remove(e.Node) Then _lstSelection.Add(e.Node)
            ElseIf (eTouches And Keys.Shift) <> Keys.Shift Then
                _lstSelection.Clear()
                _lstSelection.Add(e.Node)
            End If
            _oAncre = e.Node
            f_Rafraichir_Couleurs()
        End If
        MyBase.OnNodeMouseClick(e)
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        f_Rafraichir_Couleurs()
        MyBase.OnEnter(e)
    End Sub

#End Region

#Region "Fonctions"

    ''' <summary>Visible nodes from p_oDebut to p_oFin (in either order), both included.</summary>
    Private Function f_Noeuds_Entre(ByVal p_oDebut As TreeNode, ByVal p_oFin As TreeNode) As List(Of TreeNode)
        Dim lstNoeuds As New List(Of TreeNode)
        Dim blnDedans As Boolean = False
        Dim oNoeud As TreeNode = If(Me.Nodes.Count > 0, Me.Nodes(0), Nothing)
        While Not oNoeud Is Nothing
            Dim blnBorne As Boolean = oNoeud Is p_oDebut OrElse oNoeud Is p_oFin
            If blnBorne OrElse blnDedans Then lstNoeuds.Add(oNoeud)
            If blnBorne Then
                If blnDedans OrElse p_oDebut Is p_oFin Then Exit While
                blnDedans = True
            End If
            oNoeud = oNoeud.NextVisibleNode
        End While
        Return lstNoeuds
    End Function

    ''' <summary>
    ''' Drops from the selection the nodes no longer in this tree, gives back their colours to the
    ''' nodes no longer selected in the tree they are in, and draws the selected ones with the
    ''' selection colours.
    ''' </summary>
    Private Sub f_Rafraichir_Couleurs()
        _lstSelection.RemoveAll(Function(n As TreeNode) n Is Nothing OrElse Not n.TreeView Is Me)
        For Each oNoeud As TreeNode In New List(Of TreeNode)(_dicCouleurs.Keys)
            Dim oArbre As VSTreeView = TryCast(oNoeud.TreeView, VSTreeView)
            If oArbre Is Nothing OrElse Not oArbre._lstSelection.Contains(oNoeud) Then
                oNoeud.BackColor = _dicCouleurs(oNoeud)(0)
                oNoeud.ForeColor = _dicCouleurs(oNoeud)(1)
                _dicCouleurs.Remove(oNoeud)
            End If
        Next
        For Each oNoeud As TreeNode In _lstSelection
            If _dicCouleurs.ContainsKey(oNoeud) Then Continue For
            _dicCouleurs.Add(oNoeud, New Color() {oNoeud.BackColor, oNoeud.ForeColor})
            oNoeud.BackColor = SystemColors.Highlight
            oNoeud.ForeColor = SystemColors.HighlightText
        Next
    End Sub

#End Region

End Class
