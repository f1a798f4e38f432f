' Stand-in for the mail sending of the crash report (SMTP and MAPI): no mail server can be
' reached here, so each message is written as a text file, with copies of its attachments, into
' the outbox folder %TEMP%\CalreVo.Mail.
Imports System.IO
Imports System.Text

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Dossier d'envoi des messages : chaque message y devient un fichier .eml (en-têtes puis
    ''' texte) et un dossier du même nom pour ses pièces jointes.
    ''' </summary>
    Friend NotInheritable Class claBoiteEnvoi

        ''' <summary>
        ''' Dossier d'envoi.
        ''' </summary>
        Friend Shared ReadOnly Property Dossier() As String
            Get
                Return Path.Combine(Path.GetTempPath(), "CalreVo.Mail")
            End Get
        End Property

        ''' <summary>
        ''' Dépose le message ; renvoie le chemin du fichier écrit.
        ''' </summary>
        Friend Shared Function Deposer(ByVal p_strDe As String, ByVal p_strA As String, ByVal p_strCc As String, ByVal p_strCci As String, _
                                       ByVal p_strSujet As String, ByVal p_strTexte As String, ByVal p_colPiecesJointes As IEnumerable(Of String)) As String
            Dim l_strNom As String = Now.ToString("yyyyMMdd-HHmmss-fff") & "-" & Guid.NewGuid.ToString("N").Substring(0, 8)
            Dim l_strFichier As String = Path.Combine(Dossier, l_strNom & ".eml")
            Dim l_sb As New StringBuilder

            Directory.CreateDirectory(Dossier)
            l_sb.AppendLine("From: " & p_strDe)
            l_sb.AppendLine("To: " & p_strA)
            If Not String.IsNullOrEmpty(p_strCc) Then l_sb.AppendLine("Cc: " & p_strCc)
            If Not String.IsNullOrEmpty(p_strCci) Then l_sb.AppendLine("Bcc: " & p_strCci)
            l_sb.AppendLine("Date: " & Now.ToString("R"))
            l_sb.AppendLine("Subject: " & p_strSujet)
            For Each l_strPiece As String In p_colPiecesJointes
                Dim l_strCopie As String = Path.Combine(Dossier, l_strNom, Path.GetFileName(l_strPiece))

                Directory.CreateDirectory(Path.GetDirectoryName(l_strCopie))
                File.Copy(l_strPiece, l_strCopie, True)
                l_sb.AppendLine("X-Attachment: " & l_strCopie)
            Next
            l_sb.AppendLine()
            l_sb.Append(p_strTexte)
            File.WriteAllText(l_strFichier, l_sb.ToString, Encoding.UTF8)
            Return l_strFichier
        End Function

    End Class

End Namespace
