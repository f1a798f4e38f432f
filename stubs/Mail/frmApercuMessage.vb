' Stand-in for the mail sending of the crash report: the preview window shown before a message
' goes to the outbox (see claBoiteEnvoi).
Namespace CalreVo.Kernel

    ''' <summary>
    ''' Aperçu d'un message avant son envoi : destinataires, sujet et texte (modifiable) ;
    ''' Envoyer rend OK.
    ''' </summary>
    Friend Class frmApercuMessage
        Inherits Form

        Friend WithEvents lbl_Entete As Label
        Friend WithEvents txt_Texte As TextBox
        Friend WithEvents btn_Envoyer As Button
        Friend WithEvents btn_Annuler As Button

        Public Sub New(ByVal p_strA As String, ByVal p_strCc As String, ByVal p_strSujet As String, ByVal p_strTexte As String)
            Me.lbl_Entete = New Label
            Me.txt_Texte = New TextBox
            Me.btn_Envoyer = New Button
            Me.btn_Annuler = New Button
            Me.SuspendLayout()

            Me.lbl_Entete.SetBounds(12, 12, 560, 54)
            Me.lbl_Entete.Text = String.Concat("À : ", p_strA, ControlChars.CrLf, "Cc : ", p_strCc, ControlChars.CrLf, "Sujet : ", p_strSujet)
            Me.txt_Texte.SetBounds(12, 72, 560, 280)
            Me.txt_Texte.Multiline = True
            Me.txt_Texte.ScrollBars = ScrollBars.Both
            Me.txt_Texte.Text = p_strTexte
            Me.btn_Envoyer.SetBounds(402, 362, 80, 26)
            Me.btn_Envoyer.Text = "Envoyer"
            Me.btn_Envoyer.DialogResult = DialogResult.OK
            Me.btn_Annuler.SetBounds(492, 362, 80, 26)
            Me.btn_Annuler.Text = "Annuler"
            Me.btn_Annuler.DialogResult = DialogResult.Cancel

            Me.Controls.AddRange(New Control() {Me.lbl_Entete, Me.txt_Texte, Me.btn_Envoyer, Me.btn_Annuler})
            Me.CancelButton = Me.btn_Annuler
            Me.ClientSize = New Size(584, 400)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Text = p_strSujet
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Texte du message, tel que modifié dans l'aperçu.
        ''' </summary>
        Public ReadOnly Property Texte() As String
            Get
                Return Me.txt_Texte.Text
            End Get
        End Property

    End Class

End Namespace
