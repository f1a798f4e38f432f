' Stand-in for the MAPI mail sender of the crash report: no mail client is available here, so
' SendMailPopup shows the message for the user to complete, then writes it and its attachments
' into the outbox folder (see claBoiteEnvoi).
Namespace CalreVo.Kernel

    ''' <summary>
    ''' Message remis au logiciel de messagerie du poste : destinataires, copies, pièces jointes.
    ''' </summary>
    Public Class claMailMAPI

#Region " Déclarations "

        Private _colA As New List(Of String)
        Private _colCc As New List(Of String)
        Private _colPiecesJointes As New List(Of String)

#End Region

#Region " Méthodes "

        Public Sub AddAttachment(ByVal p_strFichier As String)
            _colPiecesJointes.Add(p_strFichier)
        End Sub

        ''' <summary>
        ''' Ajoute un destinataire (une adresse vide est ignorée).
        ''' </summary>
        Public Sub AddRecipientTo(ByVal p_strAdresse As String)
            If Not String.IsNullOrEmpty(p_strAdresse) Then _colA.Add(p_strAdresse)
        End Sub

        ''' <summary>
        ''' Ajoute un destinataire en copie (une adresse vide est ignorée).
        ''' </summary>
        Public Sub AddRecipientCC(ByVal p_strAdresse As String)
            If Not String.IsNullOrEmpty(p_strAdresse) Then _colCc.Add(p_strAdresse)
        End Sub

        ''' <summary>
        ''' Ouvre le message pour que l'utilisateur le complète ; à la confirmation il part (est
        ''' déposé dans le dossier d'envoi) avec ses pièces jointes. Vrai s'il est parti.
        ''' </summary>
        Public Function SendMailPopup(ByVal p_strSujet As String, ByVal p_strTexte As String) As Boolean
            Dim l_strA As String = String.Join(";", _colA)
            Dim l_strCc As String = String.Join(";", _colCc)

            Using l_frmApercu As New frmApercuMessage(l_strA, l_strCc, p_strSujet, p_strTexte)
                If l_frmApercu.ShowDialog() <> DialogResult.OK Then Return False
                claBoiteEnvoi.Deposer(Environment.UserName, l_strA, l_strCc, "", p_strSujet, l_frmApercu.Texte, _colPiecesJointes)
                Return True
            End Using
        End Function

#End Region

    End Class

End Namespace
