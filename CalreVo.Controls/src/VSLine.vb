Imports System.ComponentModel

''' <summary>
''' Ligne de séparation, horizontale ou verticale (Orientation), avec un texte facultatif. Style
''' Standard : le texte puis un trait fin jusqu'au bout ; Titre : le texte en gras au-dessus d'un
''' trait sur toute la largeur ; RecessedLine : le texte puis un trait en creux. Une ligne
''' verticale ne montre que le trait, au milieu du contrôle. Les traits prennent ForeColor.
''' </summary>
Public Class VSLine
    Inherits System.Windows.Forms.Control

#Region "Enumérations"

    ''' <summary>
    ''' Styles de la ligne ; les autres noms sont des alias.
    ''' </summary>
    Public Enum VSLine_STYLE
        ''' <summary>Texte puis trait fin (valeur par défaut).</summary>
        VSLIN_STYLE_STANDARD = 0
        ''' <summary>Texte en gras au-dessus d'un trait sur toute la largeur.</summary>
        L_Titre = 1
        ''' <summary>Texte puis trait en creux.</summary>
        RecessedLine = 2

        ' Alias
        [Line] = VSLIN_STYLE_STANDARD
        HORIZONTAL = VSLIN_STYLE_STANDARD
        [Double] = L_Titre
        LIBELLE_AVEC_LIGNE = L_Titre
        LINEFORMCHART = L_Titre
        LINE_TITLE = L_Titre
        NoDivider = L_Titre
        Option_2 = L_Titre
        PICTO = L_Titre
        TEXT_UNDERLINE = L_Titre
        Title = L_Titre
        VSLEFT = L_Titre
        VSLINE_STYLE_PROCHE_GAUCHE = L_Titre
        VSLIN_STYLE_TITLE = L_Titre
        VSL_LEVEL_3 = L_Titre
        VSLine_OR = L_Titre
        VSLine_STYLE_1 = L_Titre
        VSLine_STYLE_CAPTION = L_Titre
        VSLine_STYLE_IMPORTANT = L_Titre
        VSLine_STYLE_SEPARATORTEXT = L_Titre
        VSLine_STYLE_Separator = L_Titre
        theme = L_Titre
    End Enum

#End Region

#Region "Déclarations"

    Private _eStyle As VSLine_STYLE = VSLine_STYLE.VSLIN_STYLE_STANDARD
    Private _eOrientation As Orientation = Orientation.Horizontal

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer _
                    Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.TabStop = False
        Me.Size = New Size(200, 20)
    End Sub

#End Region

#Region "Propriétés"

    <Category("Apparence"), DefaultValue(GetType(VSLine_STYLE), "VSLIN_STYLE_STANDARD"), Description("Style de la ligne.")> _
    Public Property Style() As VSLine_STYLE
        Get
            Return _eStyle
        End Get
        Set(ByVal Value As VSLine_STYLE)
            _eStyle = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Apparence"), DefaultValue(GetType(Orientation), "Horizontal"), Description("Sens de la ligne.")> _
    Public Property Orientation() As Orientation
        Get
            Return _eOrientation
        End Get
        Set(ByVal Value As Orientation)
            _eOrientation = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Dessin du control"

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Trait de p_X1,p_Y1 à p_X2,p_Y2 : en ForeColor, ou en creux (sombre puis clair, décalé d'un
    ''' pixel vers le bas ou la droite) pour RecessedLine.
    ''' </summary>
    Private Sub f_Tracer(ByVal g As Graphics, ByVal p_X1 As Integer, ByVal p_Y1 As Integer, ByVal p_X2 As Integer, ByVal p_Y2 As Integer)
        If _eStyle = VSLine_STYLE.RecessedLine Then
            Dim w_intDx As Integer = If(_eOrientation = Orientation.Vertical, 1, 0)
            Using w_PenSombre As New Pen(SystemColors.ControlDark), w_PenClair As New Pen(SystemColors.ControlLightLight)
                g.DrawLine(w_PenSombre, p_X1, p_Y1, p_X2, p_Y2)
                g.DrawLine(w_PenClair, p_X1 + w_intDx, p_Y1 + 1 - w_intDx, p_X2 + w_intDx, p_Y2 + 1 - w_intDx)
            End Using
        Else
            Using w_Pen As New Pen(Me.ForeColor)
                g.DrawLine(w_Pen, p_X1, p_Y1, p_X2, p_Y2)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        If _eOrientation = Orientation.Vertical Then
            f_Tracer(g, Me.Width \ 2, 0, Me.Width \ 2, Me.Height - 1)
            Exit Sub
        End If
        Dim w_Couleur As Color = If(Me.Enabled, Me.ForeColor, SystemColors.GrayText)
        Dim w_Flags As TextFormatFlags = TextFormatFlags.Left Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
        If _eStyle = VSLine_STYLE.L_Titre Then
            ' Texte en gras au-dessus du trait du bas.
            Using w_Font As New Font(Me.Font, FontStyle.Bold)
                TextRenderer.DrawText(g, Me.Text, w_Font, New Rectangle(0, 0, Me.Width, Math.Max(0, Me.Height - 2)), w_Couleur, w_Flags Or TextFormatFlags.Bottom)
            End Using
            f_Tracer(g, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
            Exit Sub
        End If
        Dim w_intMilieu As Integer = (Me.Height - 1) \ 2
        Dim w_intDebut As Integer = 0
        If Me.Text.Length > 0 Then
            TextRenderer.DrawText(g, Me.Text, Me.Font, Me.ClientRectangle, w_Couleur, w_Flags Or TextFormatFlags.VerticalCenter)
            w_intDebut = Math.Min(Me.Width, TextRenderer.MeasureText(g, Me.Text, Me.Font, Me.Size, w_Flags).Width + 4)
        End If
        If w_intDebut < Me.Width Then f_Tracer(g, w_intDebut, w_intMilieu, Me.Width - 1, w_intMilieu)
    End Sub

#End Region

End Class
