Imports System.ComponentModel

''' <summary>
''' Saisie d'une durée en deux boîtes, heures puis minutes, chacune suivie de son unité ; la
''' durée (BoxDuration) est en minutes. Les boîtes n'acceptent que des chiffres ; des minutes
''' de 60 ou plus passent dans les heures à la sortie de la boîte.
''' </summary>
Public Class VSDurationBox
    Inherits VSLibelleBase

#Region "Déclarations"

    Private Const c_intLargeurMinutes As Integer = 30

    Private WithEvents _txtHeures As TextBox
    Private WithEvents _txtMinutes As TextBox
    Private _lblUnite1 As Label
    Private _lblUnite2 As Label
    Private _intBox1Width As Integer = 50

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        _txtHeures = New TextBox
        _txtMinutes = New TextBox
        _lblUnite1 = New Label
        _lblUnite2 = New Label
        Me.SuspendLayout()
        _txtHeures.TextAlign = HorizontalAlignment.Right
        _txtHeures.TabIndex = 0
        _txtMinutes.TextAlign = HorizontalAlignment.Right
        _txtMinutes.MaxLength = 2
        _txtMinutes.TabIndex = 1
        For Each w_Label As Label In New Label() {_lblUnite1, _lblUnite2}
            w_Label.TextAlign = ContentAlignment.MiddleLeft
            w_Label.Width = 20
        Next
        Me.Controls.AddRange(New Control() {_txtHeures, _lblUnite1, _txtMinutes, _lblUnite2})
        Me.Name = "VSDurationBox"
        Me.Size = New Size(300, 20)
        Me.ResumeLayout(False)
        Me.BoxDuration = 0
    End Sub

#End Region

#Region "Propriétés"

    <Category("Box"), DefaultValue(50), Description("Largeur de la boite des heures.")> _
    Public Property Box1Width() As Integer
        Get
            Return _intBox1Width
        End Get
        Set(ByVal Value As Integer)
            _intBox1Width = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Box"), Localizable(True), Description("Unité des heures.")> _
    Public Property Unit1LabelText() As String
        Get
            Return _lblUnite1.Text
        End Get
        Set(ByVal Value As String)
            _lblUnite1.Text = Value
        End Set
    End Property

    <Category("Box"), Description("Largeur de l'unité des heures.")> _
    Public Property Unit1LabelWidth() As Integer
        Get
            Return _lblUnite1.Width
        End Get
        Set(ByVal Value As Integer)
            _lblUnite1.Width = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Box"), Localizable(True), Description("Unité des minutes.")> _
    Public Property Unit2LabelText() As String
        Get
            Return _lblUnite2.Text
        End Get
        Set(ByVal Value As String)
            _lblUnite2.Text = Value
        End Set
    End Property

    <Category("Box"), Description("Largeur de l'unité des minutes.")> _
    Public Property Unit2LabelWidth() As Integer
        Get
            Return _lblUnite2.Width
        End Get
        Set(ByVal Value As Integer)
            _lblUnite2.Width = Value
            Me.PerformLayout()
        End Set
    End Property


    ''' <summary>
    ''' Durée en minutes : heures x 60 + minutes (une boîte vide vaut 0).
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property BoxDuration() As Integer
        Get
            Return f_Lire(_txtHeures) * 60 + f_Lire(_txtMinutes)
        End Get
        Set(ByVal Value As Integer)
            Value = Math.Max(0, Value)
            _txtHeures.Text = (Value \ 60).ToString
            _txtMinutes.Text = (Value Mod 60).ToString("00")
        End Set
    End Property

#End Region

#Region "Saisie"

    Protected Overrides Sub f_Appliquer_Lecture_Seule()
        _txtHeures.ReadOnly = Me.ReadOnly
        _txtMinutes.ReadOnly = Me.ReadOnly
    End Sub

    Private Shared Function f_Lire(ByVal p_Boite As TextBox) As Integer
        Dim w_intValeur As Integer
        If Integer.TryParse(p_Boite.Text.Trim, w_intValeur) Then Return w_intValeur
        Return 0
    End Function

    ''' <summary>
    ''' Seuls les chiffres (et les touches de commande) entrent dans les boîtes.
    ''' </summary>
    Private Sub f_Filtrer_Touche(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles _txtHeures.KeyPress, _txtMinutes.KeyPress
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Remet la durée en forme : 90 minutes deviennent 1 heure 30.
    ''' </summary>
    Private Sub f_Normaliser(ByVal sender As Object, ByVal e As EventArgs) Handles _txtHeures.Validated, _txtMinutes.Validated
        Me.BoxDuration = Me.BoxDuration
    End Sub

    ''' <summary>
    ''' Le focus donné au contrôle passe à la boîte des heures.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        _txtHeures.Focus()
    End Sub

#End Region

#Region "Mise en page et dessin"

    ''' <summary>
    ''' De droite à gauche : unité des minutes, minutes, unité des heures, heures ; le libellé
    ''' prend le reste.
    ''' </summary>
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Dim w_intX As Integer = Me.ClientSize.Width
        For Each w_Ctl As Control In New Control() {_lblUnite2, _txtMinutes, _lblUnite1, _txtHeures}
            If w_Ctl Is _txtMinutes Then w_Ctl.Width = c_intLargeurMinutes
            If w_Ctl Is _txtHeures Then w_Ctl.Width = _intBox1Width
            w_intX -= w_Ctl.Width
            w_Ctl.Location = New Point(w_intX, 0)
            w_Ctl.Height = _txtHeures.Height
        Next
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Me.f_Dessiner_Libelle(e.Graphics, New Rectangle(0, 0, _txtHeures.Left - 3, _txtHeures.Height), _txtHeures.Height - 1)
    End Sub

#End Region

End Class
