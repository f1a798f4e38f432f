Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' Panneau dont le fond, si ShowGradientColor, est un dégradé de GradientColorStart à
''' GradientColorEnd selon l'angle GradientAlpha (en degrés, 0 : de gauche à droite).
''' </summary>
Public Class VSctlGradientPanel
    Inherits System.Windows.Forms.Panel

#Region "Déclarations"

    ''' <summary>
    ''' Angle passed unchanged to LinearGradientBrush, measured clockwise from the x axis: 0 goes
    ''' from left to right, 90 from top to bottom.
    ''' </summary>
    Private _sngGradientAlpha As Single = 0
    Private _GradientColorStart As Color = SystemColors.Control
    Private _GradientColorEnd As Color = SystemColors.Window
    ''' <summary>
    ''' Off by default, so the panel paints like a plain Panel until this is set.
    ''' </summary>
    Private _blnShowGradientColor As Boolean = False

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        ' ResizeRedraw repaints the whole client area on each resize, so the gradient is rebuilt
        ' at the new size instead of only on the uncovered strip. The double-buffering flags avoid
        ' flicker.
        Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

#End Region

#Region "Propriétés"

    <Category("Apparence"), DefaultValue(0.0F), Description("Angle du dégradé, en degrés.")> _
    Public Property GradientAlpha() As Single
        Get
            Return _sngGradientAlpha
        End Get
        Set(ByVal Value As Single)
            _sngGradientAlpha = Value
            ' Invalidate only marks the panel for repaint, so setting several gradient properties
            ' in a row leads to a single paint.
            Me.Invalidate()
        End Set
    End Property

    <Category("Apparence"), Description("Couleur de départ du dégradé.")> _
    Public Property GradientColorStart() As Color
        Get
            Return _GradientColorStart
        End Get
        Set(ByVal Value As Color)
            _GradientColorStart = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Apparence"), Description("Couleur d'arrivée du dégradé.")> _
    Public Property GradientColorEnd() As Color
        Get
            Return _GradientColorEnd
        End Get
        Set(ByVal Value As Color)
            _GradientColorEnd = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Apparence"), DefaultValue(False), Description("Indique si le fond est un dégradé.")> _
    Public Property ShowGradientColor() As Boolean
        Get
            Return _blnShowGradientColor
        End Get
        Set(ByVal Value As Boolean)
            _blnShowGradientColor = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Dessin du control"

    ''' <summary>
    ''' Le fond (BackColor) est peint d'abord, le dégradé par-dessus : une couleur transparente du
    ''' dégradé laisse voir BackColor.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        ' A zero width or height, such as a panel shrunk to nothing, would make
        ' LinearGradientBrush throw, so only the plain background is painted then.
        If Not _blnShowGradientColor OrElse Me.ClientRectangle.Width <= 0 OrElse Me.ClientRectangle.Height <= 0 Then Exit Sub
        ' The brush spans the client rectangle, so with a width of 200 and an angle of 0 the start
        ' colour is at x = 0 and the end colour at the right edge. Using frees the GDI+ brush
        ' after each paint.
        Using w_Pinceau As New LinearGradientBrush(Me.ClientRectangle, _GradientColorStart, _GradientColorEnd, _sngGradientAlpha)
            e.Graphics.FillRectangle(w_Pinceau, Me.ClientRectangle)
        End Using
    End Sub

#End Region

End Class
