Imports System.ComponentModel

''' <summary>
''' Case à cocher suivie de son libellé dessiné (souligné si LabelUnderLine). Un clic sur le
''' libellé coche ou décoche comme un clic sur la case. En lecture seule (ReadOnly) ou bouton
''' inactif (RbtnButtonEnabled à False) l'état ne change plus par l'utilisateur. Avec une ImageList
''' d'au moins deux images, la case montre l'image 0 (décochée) ou 1 (cochée).
''' </summary>
Public Class VSCheckBox
    Inherits VSLibelleBase

#Region "Déclarations"

    Private Const c_intTailleCase As Integer = 16

    Private WithEvents CheckBox1 As CheckBox
    Private _oImageList As ImageList

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        Me.CheckBox1 = New CheckBox
        Me.SuspendLayout()
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Text = ""
        Me.CheckBox1.Size = New Size(c_intTailleCase, c_intTailleCase)
        Me.CheckBox1.TabIndex = 0
        Me.Controls.Add(Me.CheckBox1)
        Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        Me.Name = "VSCheckBox"
        Me.Size = New Size(200, 20)
        Me.ResumeLayout(False)
    End Sub

#End Region

#Region "Propriétés"

    <Category("Comportement"), DefaultValue(False), Description("Indique si la case est cochée.")> _
    Public Property Checked() As Boolean
        Get
            Return Me.CheckBox1.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.CheckBox1.Checked = Value
        End Set
    End Property

    <Category("Comportement"), DefaultValue(True), Description("Indique si la case est active.")> _
    Public Property RbtnButtonEnabled() As Boolean
        Get
            Return Me.CheckBox1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.CheckBox1.Enabled = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Comportement"), Description("Images de la case : 0 décochée, 1 cochée.")> _
    Public Property ImageList() As ImageList
        Get
            Return _oImageList
        End Get
        Set(ByVal Value As ImageList)
            _oImageList = Value
            Me.f_Appliquer_Etat()
        End Set
    End Property

#End Region

#Region "Evènements"

    ''' <summary>
    ''' Levé à chaque changement de Checked, par l'utilisateur ou par code.
    ''' </summary>
    Public Event CheckedChanged As EventHandler

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox1.CheckedChanged
        Me.f_Appliquer_Etat()
        RaiseEvent CheckedChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Un clic sur le libellé bascule la case, si elle peut l'être.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If e.Button = MouseButtons.Left AndAlso Me.CheckBox1.Enabled AndAlso Not Me.ReadOnly Then
            Me.CheckBox1.Focus()
            Me.CheckBox1.Checked = Not Me.CheckBox1.Checked
        End If
    End Sub

#End Region

#Region "Méthodes Privées"

    ''' <summary>
    ''' Lecture seule : la case ne se coche plus au clic.
    ''' </summary>
    Protected Overrides Sub f_Appliquer_Lecture_Seule()
        Me.CheckBox1.AutoCheck = Not Me.ReadOnly
    End Sub

    ''' <summary>
    ''' Images : celle de l'état courant.
    ''' </summary>
    Private Sub f_Appliquer_Etat()
        If _oImageList IsNot Nothing AndAlso _oImageList.Images.Count >= 2 Then
            Me.CheckBox1.Appearance = Appearance.Button
            Me.CheckBox1.FlatStyle = FlatStyle.Flat
            Me.CheckBox1.FlatAppearance.BorderSize = 0
            Me.CheckBox1.ImageList = _oImageList
            Me.CheckBox1.ImageIndex = If(Me.CheckBox1.Checked, 1, 0)
        Else
            Me.CheckBox1.Appearance = Appearance.Normal
            Me.CheckBox1.FlatStyle = FlatStyle.Standard
            Me.CheckBox1.ImageList = Nothing
        End If
    End Sub

#End Region

#Region "Dessin du control"

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Me.CheckBox1.Location = New Point(0, Math.Max(0, (Me.Height - c_intTailleCase) \ 2))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Me.LabelText.Length = 0 Then Exit Sub
        Me.f_Dessiner_Libelle(e.Graphics, New Rectangle(c_intTailleCase + 3, 0, Me.Width - c_intTailleCase - 3, Me.Height), Me.Height - 1)
    End Sub

#End Region

End Class
