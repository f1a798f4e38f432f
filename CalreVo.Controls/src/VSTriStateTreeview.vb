''' <summary>
''' TreeView whose nodes carry a three-state check box (unchecked, checked, partly checked). Checking
''' a node checks all the nodes under it; a parent is checked when all its children are, unchecked
''' when none is, and partly checked otherwise. A click on the box or the space bar switches the
''' node; every change raises BeforeCheck (which may cancel it) and AfterCheck, also when made by
''' CheckNode and UncheckNode.
''' </summary>
Public Class VSTriStateTreeview
    Inherits TreeView

    Private Const ETAT_DECOCHE As Integer = 0
    Private Const ETAT_COCHE As Integer = 1
    Private Const ETAT_PARTIEL As Integer = 2
    Private Const WM_PAINT As Integer = &HF

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        Me.CheckBoxes = False
        Me.StateImageList = f_Images_Etats()
    End Sub

#End Region

#Region "Méthodes"

    ''' <summary>True when the node is checked (a partly checked node is not).</summary>
    Public Function IsNodeChecked(ByVal p_oNoeud As TreeNode) As Boolean
        Return Not p_oNoeud Is Nothing AndAlso p_oNoeud.StateImageIndex = ETAT_COCHE
    End Function

    Public Sub CheckNode(ByVal p_oNoeud As TreeNode)
        f_Changer_Etat(p_oNoeud, True, TreeViewAction.Unknown)
    End Sub

    Public Sub UncheckNode(ByVal p_oNoeud As TreeNode)
        f_Changer_Etat(p_oNoeud, False, TreeViewAction.Unknown)
    End Sub

    ''' <summary>Number of checked nodes, at every level.</summary>
    Public ReadOnly Property GetNodeCheckedCount() As Integer
        Get
            Return f_Compter_Coches(Me.Nodes)
        End Get
    End Property

#End Region

#Region "Evènements surchargés"

    ''' <summary>A click on the check box of a node switches it.</summary>
    Protected Overrides Sub OnNodeMouseClick(ByVal e As TreeNodeMouseClickEventArgs)
        If e.Button = MouseButtons.Left AndAlso Not e.Node Is Nothing Then
            Dim intFinCase As Integer = e.Node.Bounds.Left
            If Not Me.ImageList Is Nothing Then intFinCase -= Me.ImageList.ImageSize.Width + 3
            Dim intDebutCase As Integer = intFinCase - Me.StateImageList.ImageSize.Width - 3
            If e.X >= intDebutCase AndAlso e.X < intFinCase Then f_Changer_Etat(e.Node, Not IsNodeChecked(e.Node), TreeViewAction.ByMouse)
        End If
        MyBase.OnNodeMouseClick(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Space AndAlso Not Me.SelectedNode Is Nothing Then
            f_Changer_Etat(Me.SelectedNode, Not IsNodeChecked(Me.SelectedNode), TreeViewAction.ByKeyboard)
            e.Handled = True
        End If
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>Nodes added without a state get the unchecked box before the tree is drawn.</summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_PAINT Then f_Initialiser_Etats(Me.Nodes)
        MyBase.WndProc(m)
    End Sub

#End Region

#Region "Fonctions"

    ''' <summary>
    ''' Checks or unchecks a node and the nodes under it (each raising its events), then updates its
    ''' parents. Returns False when BeforeCheck cancelled the change.
    ''' </summary>
    Private Function f_Changer_Etat(ByVal p_oNoeud As TreeNode, ByVal p_blnCoche As Boolean, ByVal p_eAction As TreeViewAction, Optional ByVal p_blnParents As Boolean = True) As Boolean
        If p_oNoeud Is Nothing Then Return False
        Dim intEtat As Integer = If(p_blnCoche, ETAT_COCHE, ETAT_DECOCHE)
        If p_oNoeud.StateImageIndex = intEtat Then Return True

        Dim oAvant As New TreeViewCancelEventArgs(p_oNoeud, False, p_eAction)
        Me.OnBeforeCheck(oAvant)
        If oAvant.Cancel Then Return False

        p_oNoeud.StateImageIndex = intEtat
        For Each oEnfant As TreeNode In p_oNoeud.Nodes
            f_Changer_Etat(oEnfant, p_blnCoche, p_eAction, False)
        Next
        Me.OnAfterCheck(New TreeViewEventArgs(p_oNoeud, p_eAction))
        If p_blnParents Then f_Mettre_A_Jour_Parents(p_oNoeud.Parent, p_eAction)
        Return True
    End Function

    ''' <summary>State of each parent from its children; AfterCheck when a parent becomes checked or not.</summary>
    Private Sub f_Mettre_A_Jour_Parents(ByVal p_oParent As TreeNode, ByVal p_eAction As TreeViewAction)
        While Not p_oParent Is Nothing
            Dim intCoches As Integer = 0
            Dim intVides As Integer = 0
            For Each oEnfant As TreeNode In p_oParent.Nodes
                If oEnfant.StateImageIndex = ETAT_COCHE Then intCoches += 1
                If oEnfant.StateImageIndex <= ETAT_DECOCHE Then intVides += 1
            Next
            Dim intEtat As Integer = ETAT_PARTIEL
            If intCoches = p_oParent.Nodes.Count Then intEtat = ETAT_COCHE
            If intVides = p_oParent.Nodes.Count Then intEtat = ETAT_DECOCHE
            If p_oParent.StateImageIndex = intEtat Then Exit While
            Dim blnEtaitCoche As Boolean = IsNodeChecked(p_oParent)
            p_oParent.StateImageIndex = intEtat
            If blnEtaitCoche <> IsNodeChecked(p_oParent) Then Me.OnAfterCheck(New TreeViewEventArgs(p_oParent, p_eAction))
            p_oParent = p_oParent.Parent
        End While
    End Sub

    Private Shared Sub f_Initialiser_Etats(ByVal p_oNoeuds As TreeNodeCollection)
        For Each oNoeud As TreeNode In p_oNoeuds
            If oNoeud.StateImageIndex < 0 Then oNoeud.StateImageIndex = ETAT_DECOCHE
            f_Initialiser_Etats(oNoeud.Nodes)
        Next
    End Sub

    Private Shared Function f_Compter_Coches(ByVal p_oNoeuds As TreeNodeCollection) As Integer
        Dim intNombre As Integer = 0
        For Each oNoeud As TreeNode In p_oNoeuds
            If oNoeud.StateImageIndex = ETAT_COCHE Then intNombre += 1
            intNombre += f_Compter_Coches(oNoeud.Nodes)
        Next
        Return intNombre
    End Function

    ''' <summary>The three boxes: empty, checked, and partly checked (a filled square).</summary>
    Private Shared Function f_Images_Etats() As ImageList
        Dim oImages As New ImageList With {.ImageSize = New Size(16, 16), .ColorDepth = ColorDepth.Depth32Bit}
        For intEtat As Integer = ETAT_DECOCHE To ETAT_PARTIEL
            Dim oImage As New Bitmap(16, 16)
            Using oGraphique As Graphics = Graphics.FromImage(oImage)
                oGraphique.Clear(Color.Transparent)
                Dim oCase As New Rectangle(1, 1, 13, 13)
                ControlPaint.DrawCheckBox(oGraphique, oCase, If(intEtat = ETAT_COCHE, ButtonState.Checked Or ButtonState.Flat, ButtonState.Flat))
                If intEtat = ETAT_PARTIEL Then oGraphique.FillRectangle(Brushes.DimGray, 4, 4, 7, 7)
            End Using
            oImages.Images.Add(oImage)
        Next
        Return oImages
    End Function

#End Region

End Class
