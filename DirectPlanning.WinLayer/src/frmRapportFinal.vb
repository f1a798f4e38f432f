Imports CalreVo.Kernel

''' <summary>
''' Rapport de fin d'un traitement : un message, puis le détail du rapport (une ligne par élément)
''' dans une zone de texte que l'on peut copier.
''' </summary>
Public Class frmRapportFinal
    Inherits Form

#Region "Déclarations"
    ''' <summary>
    ''' Gives access to the localized texts through Local.
    ''' </summary>
    Private _oBag As claBag

    Private lbl_Message As Label
    Private txt_Rapport As TextBox
    Private pan_Bas As Panel
    Private WithEvents btn_Copier As Button
    Private WithEvents btn_Fermer As Button
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' _oBag is stored before InitializeComponent and Formulaire_Localiser, because localization
    ''' reads _oBag.Local and writes to the buttons that InitializeComponent creates.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New()
        _oBag = p_oBag
        InitializeComponent()
        Formulaire_Localiser()
    End Sub

    Private Sub InitializeComponent()
        Me.lbl_Message = New Label
        Me.txt_Rapport = New TextBox
        Me.pan_Bas = New Panel
        Me.btn_Copier = New Button
        Me.btn_Fermer = New Button
        Me.pan_Bas.SuspendLayout()
        Me.SuspendLayout()
        Me.lbl_Message.Dock = DockStyle.Top
        Me.lbl_Message.Height = 36
        Me.lbl_Message.Padding = New Padding(6)
        Me.lbl_Message.Name = "lbl_Message"
        Me.txt_Rapport.Dock = DockStyle.Fill
        Me.txt_Rapport.Multiline = True
        Me.txt_Rapport.ReadOnly = True
        Me.txt_Rapport.ScrollBars = ScrollBars.Both
        Me.txt_Rapport.WordWrap = False
        Me.txt_Rapport.Name = "txt_Rapport"
        Me.pan_Bas.Controls.Add(Me.btn_Copier)
        Me.pan_Bas.Controls.Add(Me.btn_Fermer)
        Me.pan_Bas.Dock = DockStyle.Bottom
        Me.pan_Bas.Height = 36
        Me.pan_Bas.Name = "pan_Bas"
        Me.btn_Copier.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btn_Copier.Location = New Point(282, 7)
        Me.btn_Copier.Size = New Size(100, 23)
        Me.btn_Copier.Name = "btn_Copier"
        Me.btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btn_Fermer.DialogResult = DialogResult.OK
        Me.btn_Fermer.Location = New Point(388, 7)
        Me.btn_Fermer.Size = New Size(100, 23)
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.AcceptButton = Me.btn_Fermer
        Me.CancelButton = Me.btn_Fermer
        Me.ClientSize = New Size(496, 320)
        Me.Controls.Add(Me.txt_Rapport)
        Me.Controls.Add(Me.lbl_Message)
        Me.Controls.Add(Me.pan_Bas)
        Me.MinimizeBox = False
        Me.Name = "frmRapportFinal"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.pan_Bas.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>Message affiché au-dessus du rapport.</summary>
    Public Property Message() As String
        Get
            ' The message lives only in the label, so reading it returns whatever was last set.
            Return lbl_Message.Text
        End Get
        Set(ByVal value As String)
            lbl_Message.Text = value
        End Set
    End Property

    ''' <summary>Texte du rapport.</summary>
    Public Property Rapport() As String
        Get
            Return txt_Rapport.Text
        End Get
        Set(ByVal value As String)
            ' A Nothing report is shown as an empty box.
            txt_Rapport.Text = If(value, String.Empty)
            ' Clears any selection so the new text does not appear highlighted.
            txt_Rapport.SelectionLength = 0
        End Set
    End Property
#End Region

#Region "Méthodes"
    Private Sub Formulaire_Localiser()
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "Rapport du traitement")
        btn_Copier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1048", "Copier")
        btn_Fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
    End Sub

    Private Sub btn_Copier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Copier.Click
        ' With an empty report nothing is copied, even when a message is set; otherwise the
        ' clipboard gets the message, a line break, then the report.
        If txt_Rapport.Text.Length > 0 Then Clipboard.SetText(lbl_Message.Text & Environment.NewLine & txt_Rapport.Text)
    End Sub
#End Region

End Class
