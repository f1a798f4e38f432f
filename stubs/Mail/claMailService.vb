' Stand-in for the SMTP mail sender of the crash report: no mail server can be reached here, so
' Send writes the message into the outbox folder (see claBoiteEnvoi) instead of sending it.
Namespace CalreVo.Kernel

    ''' <summary>
    ''' Message envoyé par SMTP : serveur, adresses (séparées par ";"), sujet et texte.
    ''' </summary>
    Public Class claMailService

#Region " Déclarations "

        Private _blnErreurTransport As Boolean

#End Region

#Region " Propriétés "

        Public Property SmtpServer() As String = ""
        Public Property SmtpPort() As Integer
        Public Property From() As String = ""
        Public Property [To]() As String = ""
        Public Property Cc() As String = ""
        Public Property Bcc() As String = ""
        Public Property Subject() As String = ""
        Public Property Body() As String = ""

        ''' <summary>
        ''' Vrai quand le dernier Send a échoué faute de pouvoir joindre le serveur (ici : écrire
        ''' dans le dossier d'envoi).
        ''' </summary>
        Public ReadOnly Property Flag_erreur_transport() As Boolean
            Get
                Return _blnErreurTransport
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Montre le message avant l'envoi ; vrai si l'utilisateur confirme (le texte modifié
        ''' dans l'aperçu devient le texte du message).
        ''' </summary>
        Public Function ShowMailPreview_Error() As Boolean
            Using l_frmApercu As New frmApercuMessage(Me.To, Me.Cc, Me.Subject, Me.Body)
                If l_frmApercu.ShowDialog() <> DialogResult.OK Then Return False
                Me.Body = l_frmApercu.Texte
                Return True
            End Using
        End Function

        ''' <summary>
        ''' Envoie le message (le dépose dans le dossier d'envoi) ; faux en cas d'échec.
        ''' </summary>
        Public Function Send() As Boolean
            _blnErreurTransport = False
            Try
                claBoiteEnvoi.Deposer(Me.From, Me.To, Me.Cc, Me.Bcc, Me.Subject, Me.Body, New String() {})
                Return True
            Catch ex As IO.IOException
                _blnErreurTransport = True
                Return False
            Catch ex As UnauthorizedAccessException
                _blnErreurTransport = True
                Return False
            End Try
        End Function

#End Region

    End Class

End Namespace
