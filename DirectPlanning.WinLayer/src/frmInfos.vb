''' <summary>
''' Détails techniques d'une erreur logicielle : l'application, puis pour l'exception et chacune
''' de ses exceptions internes son type, son message et sa pile d'appels, à copier dans un
''' rapport.
''' </summary>
Public Class frmInfos
    Inherits Form

#Region "Déclarations"
    Private txt_Infos As TextBox
    Private pan_Bas As Panel
    Private WithEvents btn_Copier As Button
    Private WithEvents btn_Fermer As Button
#End Region

#Region "Constructeur"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.txt_Infos = New TextBox
        Me.pan_Bas = New Panel
        Me.btn_Copier = New Button
        Me.btn_Fermer = New Button
        Me.pan_Bas.SuspendLayout()
        Me.SuspendLayout()
        Me.txt_Infos.Dock = DockStyle.Fill
        Me.txt_Infos.Font = New Font("Courier New", 8.25!)
        Me.txt_Infos.Multiline = True
        Me.txt_Infos.ReadOnly = True
        Me.txt_Infos.ScrollBars = ScrollBars.Both
        Me.txt_Infos.WordWrap = False
        Me.txt_Infos.Name = "txt_Infos"
        Me.pan_Bas.Controls.Add(Me.btn_Copier)
        Me.pan_Bas.Controls.Add(Me.btn_Fermer)
        Me.pan_Bas.Dock = DockStyle.Bottom
        Me.pan_Bas.Height = 36
        Me.pan_Bas.Name = "pan_Bas"
        Me.btn_Copier.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btn_Copier.Location = New Point(476, 7)
        Me.btn_Copier.Size = New Size(100, 23)
        Me.btn_Copier.Text = "Copier"
        Me.btn_Copier.Name = "btn_Copier"
        Me.btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btn_Fermer.DialogResult = DialogResult.OK
        Me.btn_Fermer.Location = New Point(582, 7)
        Me.btn_Fermer.Size = New Size(100, 23)
        Me.btn_Fermer.Text = "Fermer"
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.AcceptButton = Me.btn_Fermer
        Me.CancelButton = Me.btn_Fermer
        Me.ClientSize = New Size(690, 420)
        Me.Controls.Add(Me.txt_Infos)
        Me.Controls.Add(Me.pan_Bas)
        Me.MinimizeBox = False
        Me.Name = "frmInfos"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.pan_Bas.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
#End Region

#Region "Méthodes"
    ''' <summary>Détails de l'exception p_oException levée dans l'application p_strAppName.</summary>
    Public Sub Formulaire_Configurer(ByVal p_strAppName As String, ByVal p_oException As Exception)
        Dim l_oTexte As New System.Text.StringBuilder
        Dim l_oException As Exception = p_oException
        ' Nesting depth: 0 for p_oException itself, then 1, 2 and so on for each inner exception,
        ' shown as "Inner exception n" headers.
        Dim l_intNiveau As Integer = 0

        Me.Text = p_strAppName
        l_oTexte.AppendLine(p_strAppName)
        l_oTexte.AppendLine(Now.ToString("G"))
        ' Follows the InnerException chain until Nothing; with p_oException Nothing, only the
        ' application name and the time are written.
        While l_oException IsNot Nothing
            l_oTexte.AppendLine()
            l_oTexte.AppendLine(New String("-"c, 60))
            If l_intNiveau > 0 Then l_oTexte.AppendLine("Inner exception " & l_intNiveau.ToString)
            l_oTexte.AppendLine(l_oException.GetType.FullName)
            l_oTexte.AppendLine(l_oException.Message)
            If l_oException.Source IsNot Nothing Then l_oTexte.AppendLine("Source : " & l_oException.Source)
            ' Source and StackTrace can be Nothing, as for an exception that was never thrown, so
            ' their lines are then skipped.
            If l_oException.StackTrace IsNot Nothing Then l_oTexte.AppendLine(l_oException.StackTrace)
            l_oException = l_oException.InnerException
            l_intNiveau += 1
        End While
        txt_Infos.Text = l_oTexte.ToString
        txt_Infos.SelectionLength = 0
    End Sub

    Private Sub btn_Copier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Copier.Click
        ' Clipboard.SetText throws on an empty string, hence the length check.
        If txt_Infos.Text.Length > 0 Then Clipboard.SetText(txt_Infos.Text)
    End Sub
#End Region

End Class
