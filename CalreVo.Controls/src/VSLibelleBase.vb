Imports System.ComponentModel

''' <summary>
''' Base des contrôles à libellé (VSBaseBox, VSNotePad, VSCheckBox, VSDurationBox) : le libellé (LabelText,
''' LabelFont, souligné si LabelUnderLine) se dessine à gauche de la boîte, placée à BoxLeft ou,
''' BoxLeft à -1, contre le bord droit sur BoxWidth ; Autoscaling met ces deux mesures à
''' l'échelle de la police du formulaire ; ReadOnly verrouille la saisie.
''' </summary>
Public MustInherit Class VSLibelleBase
    Inherits System.Windows.Forms.UserControl

#Region "Déclarations"

    Private _strLabelText As String = ""
    Private _oLabelFont As Font = Nothing
    Private _blnLabelUnderLine As Boolean = True
    Private _intBoxLeft As Integer = -1
    Private _intBoxWidth As Integer = 100
    Private _blnAutoscaling As Boolean = False
    Private _blnReadOnly As Boolean = False

#End Region

#Region "Propriétés"

    <Category("Libellé"), Localizable(True), DefaultValue(""), _
    Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return _strLabelText
        End Get
        Set(ByVal Value As String)
            _strLabelText = If(Value, "")
            Me.Invalidate()
        End Set
    End Property

    <Category("Libellé"), Description("Fonte du libellé.")> _
    Public Property LabelFont() As Font
        Get
            If _oLabelFont Is Nothing Then Return Me.Font
            Return _oLabelFont
        End Get
        Set(ByVal Value As Font)
            _oLabelFont = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Libellé"), DefaultValue(True), Description("Indique si le libellé doit être souligné.")> _
    Public Property LabelUnderLine() As Boolean
        Get
            Return _blnLabelUnderLine
        End Get
        Set(ByVal Value As Boolean)
            _blnLabelUnderLine = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Box"), DefaultValue(-1), Description("Position gauche de la partie 'boite' du controle (-1 : alignée à droite).")> _
    Public Property BoxLeft() As Integer
        Get
            Return _intBoxLeft
        End Get
        Set(ByVal Value As Integer)
            _intBoxLeft = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Box"), Localizable(True), DefaultValue(100), Description("Largeur de la partie 'boite' du controle.")> _
    Public Property BoxWidth() As Integer
        Get
            Return _intBoxWidth
        End Get
        Set(ByVal Value As Integer)
            _intBoxWidth = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si BoxLeft et BoxWidth suivent l'échelle du formulaire.")> _
    Public Property Autoscaling() As Boolean
        Get
            Return _blnAutoscaling
        End Get
        Set(ByVal Value As Boolean)
            _blnAutoscaling = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si la saisie est en lecture seule.")> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return _blnReadOnly
        End Get
        Set(ByVal Value As Boolean)
            _blnReadOnly = Value
            Me.f_Appliquer_Lecture_Seule()
        End Set
    End Property

#End Region

#Region "Méthodes protégées"

    ''' <summary>
    ''' Applique ReadOnly aux éléments de saisie du contrôle.
    ''' </summary>
    Protected MustOverride Sub f_Appliquer_Lecture_Seule()

    ''' <summary>
    ''' Échelle de la police courante du formulaire parent par rapport à 6 x 13 (ou 96 ppp) ; 1
    ''' sans Autoscaling.
    ''' </summary>
    Private Function f_Echelle_Formulaire() As Single
        Dim w_Form As Form = Me.FindForm()
        If Not _blnAutoscaling OrElse w_Form Is Nothing OrElse w_Form.CurrentAutoScaleDimensions.IsEmpty Then Return 1
        Select Case w_Form.AutoScaleMode
            Case AutoScaleMode.Font : Return w_Form.CurrentAutoScaleDimensions.Width / 6
            Case AutoScaleMode.Dpi : Return w_Form.CurrentAutoScaleDimensions.Width / 96
        End Select
        Return 1
    End Function

    ''' <summary>
    ''' Place de la boîte : p_intLargeur reçoit BoxWidth à l'échelle ; la gauche rendue est BoxLeft
    ''' à l'échelle, ou (BoxLeft à -1) ce qui laisse p_intDroite pixels à droite de la boîte.
    ''' </summary>
    Protected Function f_Gauche_Boite(ByVal p_intDroite As Integer, ByRef p_intLargeur As Integer) As Integer
        Dim w_sngEchelle As Single = f_Echelle_Formulaire()
        p_intLargeur = CInt(_intBoxWidth * w_sngEchelle)
        If _intBoxLeft >= 0 Then Return CInt(_intBoxLeft * w_sngEchelle)
        Return Math.Max(0, Me.Width - p_intLargeur - p_intDroite)
    End Function

    ''' <summary>
    ''' Couleur du trait sous le libellé.
    ''' </summary>
    Protected Overridable Function f_Couleur_Soulignement() As Color
        Return SystemColors.ControlDark
    End Function

    ''' <summary>
    ''' Écrit le libellé dans p_Rect, centré en hauteur, et le souligne à la ligne p_intLigne si
    ''' LabelUnderLine.
    ''' </summary>
    Protected Sub f_Dessiner_Libelle(ByVal g As Graphics, ByVal p_Rect As Rectangle, ByVal p_intLigne As Integer)
        If p_Rect.Width <= 0 Then Exit Sub
        TextRenderer.DrawText(g, _strLabelText, Me.LabelFont, p_Rect, If(Me.Enabled, Me.ForeColor, SystemColors.GrayText), _
                              TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
        If _blnLabelUnderLine Then
            Using w_Pen As New Pen(Me.f_Couleur_Soulignement())
                g.DrawLine(w_Pen, p_Rect.Left, p_intLigne, p_Rect.Right, p_intLigne)
            End Using
        End If
    End Sub

#End Region

End Class
