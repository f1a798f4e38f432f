Namespace CalreVo.Kernel

    ''' <summary>
    ''' Boîte d'erreur simple : le titre, le message de l'erreur et, sur demande, le détail
    ''' (chaîne des exceptions et pile d'appels).
    ''' </summary>
    Public Class frmErreurSimple
        Inherits Form

#Region " Déclarations "

        Friend WithEvents pic_Icone As PictureBox
        Friend WithEvents lbl_Message As Label
        Friend WithEvents txt_Details As TextBox
        Friend WithEvents btn_OK As Button
        Friend WithEvents btn_Details As Button

#End Region

#Region " Constructeur "

        ''' <summary>
        ''' The layout is fixed. The form opens at a client height of 116, which is exactly where
        ''' txt_Details starts, so the details box is hidden until btn_Details enlarges the form.
        ''' </summary>
        Public Sub New()
            Me.pic_Icone = New PictureBox
            Me.lbl_Message = New Label
            Me.txt_Details = New TextBox
            Me.btn_OK = New Button
            Me.btn_Details = New Button
            Me.SuspendLayout()

            Me.pic_Icone.Location = New Point(12, 12)
            Me.pic_Icone.Size = New Size(32, 32)
            Me.pic_Icone.Image = SystemIcons.Error.ToBitmap()
            Me.lbl_Message.Location = New Point(56, 12)
            Me.lbl_Message.Size = New Size(400, 60)
            Me.txt_Details.Location = New Point(12, 116)
            Me.txt_Details.Size = New Size(444, 180)
            Me.txt_Details.Multiline = True
            Me.txt_Details.ReadOnly = True
            Me.txt_Details.ScrollBars = ScrollBars.Both
            Me.txt_Details.WordWrap = False
            Me.btn_Details.Location = New Point(12, 80)
            Me.btn_Details.Size = New Size(100, 26)
            Me.btn_Details.Text = "Détails…"
            Me.btn_OK.Location = New Point(356, 80)
            Me.btn_OK.Size = New Size(100, 26)
            Me.btn_OK.Text = "OK"
            Me.btn_OK.DialogResult = DialogResult.OK

            Me.AcceptButton = Me.btn_OK
            ' Escape also triggers OK, because this box has nothing to cancel.
            Me.CancelButton = Me.btn_OK
            Me.ClientSize = New Size(468, 116)
            Me.Controls.AddRange(New Control() {Me.pic_Icone, Me.lbl_Message, Me.txt_Details, Me.btn_Details, Me.btn_OK})
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Affiche p_oException dans une boîte modale de titre p_strTitre.
        ''' </summary>
        Public Shared Sub afficherErreur(ByVal p_oException As Exception, ByVal p_strTitre As String)
            ' The form is disposed once its modal display ends. If the exception is Nothing, the
            ' box still opens with an empty message and no Détails button.
            Using l_frmErreur As New frmErreurSimple
                l_frmErreur.f_Configurer(p_oException, p_strTitre)
                l_frmErreur.ShowDialog()
            End Using
        End Sub

        ' Remplit la boîte : titre, message, détail de la chaîne des exceptions
        Private Sub f_Configurer(ByVal p_oException As Exception, ByVal p_strTitre As String)
            Dim l_oDetail As New System.Text.StringBuilder
            Dim l_oException As Exception = p_oException

            Me.Text = p_strTitre
            ' A missing exception shows an empty message instead of failing.
            Me.lbl_Message.Text = If(p_oException Is Nothing, "", p_oException.Message)
            ' Follows the InnerException chain from the outermost exception inward. Each level
            ' writes its type name and message, then its source and stack trace when they exist,
            ' then a blank line.
            Do While l_oException IsNot Nothing
                l_oDetail.AppendLine(String.Concat(l_oException.GetType.FullName, " : ", l_oException.Message))
                If Not String.IsNullOrEmpty(l_oException.Source) Then l_oDetail.AppendLine(l_oException.Source)
                If l_oException.StackTrace IsNot Nothing Then l_oDetail.AppendLine(l_oException.StackTrace)
                l_oDetail.AppendLine()
                l_oException = l_oException.InnerException
            Loop
            Me.txt_Details.Text = l_oDetail.ToString
            ' Any exception writes at least one line, so the button is hidden only when there is
            ' no exception.
            Me.btn_Details.Visible = l_oDetail.Length > 0
        End Sub

        Private Sub btn_Details_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Details.Click
            ' Déplie ou replie le détail
            If Me.ClientSize.Height > 116 Then
                Me.ClientSize = New Size(468, 116)
            Else
                Me.ClientSize = New Size(468, 308)
            End If
        End Sub

#End Region

    End Class

End Namespace
