' Part of the stand-in for the third-party Ribbon control: the orb's drop-down menu, a control
' shown over the form under the orb, listing MenuItems one per row; and RibbonForm, the form a
' ribbon is made for.
Namespace System.Windows.Forms

    Public Class RibbonOrbDropDown
        Inherits Control
        Implements IRibbonParent, IMessageFilter

#Region "Déclarations"

        Private Const HauteurItem As Integer = 26
        Private Const WM_LBUTTONDOWN As Integer = &H201
        Private Const WM_RBUTTONDOWN As Integer = &H204

        Private _oRibbon As Ribbon
        Private _colMenuItems As RibbonItemCollection
        Private _intBorderRoundness As Integer
        Private _oItemSurvole As RibbonItem
        Private _blnFiltre As Boolean

#End Region

#Region "Constructeur"

        Friend Sub New(ByVal p_oRibbon As Ribbon)
            MyBase.New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            _oRibbon = p_oRibbon
            _colMenuItems = New RibbonItemCollection(Me)
            Visible = False
            Size = New Size(260, 300)
            BackColor = RibbonRendu.CouleurPanneau
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property MenuItems As RibbonItemCollection
            Get
                Return _colMenuItems
            End Get
        End Property

        ''' <summary>Radius of the menu's rounded corners.</summary>
        Public Property BorderRoundness As Integer
            Get
                Return _intBorderRoundness
            End Get
            Set(ByVal p_value As Integer)
                _intBorderRoundness = Math.Max(0, p_value)
                Invalidate()
            End Set
        End Property

#End Region

#Region "Méthodes"

        Friend Function f_Ribbon() As Ribbon Implements IRibbonParent.f_Ribbon
            Return _oRibbon
        End Function

        ''' <summary>Lays the visible entries out in rows and puts the menu at p_oPosition.</summary>
        Friend Sub f_Placer(ByVal p_oPosition As Point)
            Dim l_intY As Integer = 6
            Using l_oGraphics As Graphics = CreateGraphics()
                Dim l_intLargeur As Integer = Width
                For Each l_oItem As RibbonItem In _colMenuItems.Where(Function(i) i.Visible).OrderBy(Function(i) i.PositionSectionMenu).ToList()
                    l_intLargeur = Math.Max(l_intLargeur, l_oItem.f_Taille(l_oGraphics, Font, RibbonElementSizeMode.Medium).Width + 16)
                Next
                Width = l_intLargeur
            End Using
            For Each l_oItem As RibbonItem In _colMenuItems.Where(Function(i) i.Visible).OrderBy(Function(i) i.PositionSectionMenu).ToList()
                Dim l_intHauteur As Integer = If(TypeOf l_oItem Is RibbonSeparator, 9, HauteurItem)
                l_oItem.ModeCourant = RibbonElementSizeMode.Medium
                l_oItem.Bounds = New Rectangle(6, l_intY, Width - 12, l_intHauteur)
                l_intY += l_intHauteur
            Next
            Location = p_oPosition
            Height = l_intY + 6
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' While shown, a click anywhere else closes the menu
            If Visible AndAlso Not _blnFiltre Then
                Application.AddMessageFilter(Me)
                _blnFiltre = True
            ElseIf Not Visible AndAlso _blnFiltre Then
                Application.RemoveMessageFilter(Me)
                _blnFiltre = False
            End If
            If _oRibbon IsNot Nothing Then _oRibbon.Invalidate()
        End Sub

        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            If m.Msg = WM_LBUTTONDOWN OrElse m.Msg = WM_RBUTTONDOWN Then
                Dim l_oCible As Control = Control.FromHandle(m.HWnd)
                If l_oCible IsNot Me AndAlso l_oCible IsNot _oRibbon AndAlso (l_oCible Is Nothing OrElse Not Contains(l_oCible)) Then
                    Visible = False
                End If
            End If
            Return False
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim l_oGraphics As Graphics = e.Graphics
            Using l_oStylo As New Pen(RibbonRendu.CouleurBord)
                If _intBorderRoundness > 0 Then
                    Dim l_intD As Integer = Math.Min(_intBorderRoundness * 2, Math.Min(Width, Height) - 1)
                    Using l_oChemin As New Drawing2D.GraphicsPath()
                        l_oChemin.AddArc(0, 0, l_intD, l_intD, 180, 90)
                        l_oChemin.AddArc(Width - 1 - l_intD, 0, l_intD, l_intD, 270, 90)
                        l_oChemin.AddArc(Width - 1 - l_intD, Height - 1 - l_intD, l_intD, l_intD, 0, 90)
                        l_oChemin.AddArc(0, Height - 1 - l_intD, l_intD, l_intD, 90, 90)
                        l_oChemin.CloseFigure()
                        l_oGraphics.DrawPath(l_oStylo, l_oChemin)
                    End Using
                Else
                    l_oGraphics.DrawRectangle(l_oStylo, 0, 0, Width - 1, Height - 1)
                End If
            End Using
            For Each l_oItem As RibbonItem In _colMenuItems.Where(Function(i) i.Visible)
                l_oItem.f_Dessiner(l_oGraphics, Font)
            Next
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim l_oItem As RibbonItem = _colMenuItems.FirstOrDefault(Function(i) i.f_ItemA(e.Location) IsNot Nothing)
            If l_oItem Is _oItemSurvole Then Exit Sub
            If _oItemSurvole IsNot Nothing Then _oItemSurvole.Survole = False
            _oItemSurvole = l_oItem
            If l_oItem IsNot Nothing Then l_oItem.Survole = True
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            If _oItemSurvole IsNot Nothing Then _oItemSurvole.Survole = False
            _oItemSurvole = Nothing
            Invalidate()
        End Sub

        ''' <summary>A click on an entry clicks it (an entry with drop-down items opens them).</summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Exit Sub
            Dim l_oItem As RibbonItem = _colMenuItems.FirstOrDefault(Function(i) i.f_ItemA(e.Location) IsNot Nothing)
            If l_oItem IsNot Nothing Then l_oItem.f_Cliquer(e.Location)
        End Sub

        Protected Overrides Sub Dispose(ByVal p_blnDisposing As Boolean)
            If _blnFiltre Then
                Application.RemoveMessageFilter(Me)
                _blnFiltre = False
            End If
            MyBase.Dispose(p_blnDisposing)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The form a Ribbon is made for: frmMain inherits it. It behaves as a Form.
    ''' </summary>
    Public Class RibbonForm
        Inherits Form
    End Class

End Namespace
