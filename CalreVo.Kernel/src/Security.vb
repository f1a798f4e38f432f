Imports System.IO

Namespace CalreVo.Tools

    ''' <summary>
    ''' Contrôle des droits d'accès de l'utilisateur courant sur un dossier (dossiers d'import,
    ''' d'export et de sauvegarde). CheckAccesModification essaie d'y écrire puis d'effacer un
    ''' fichier témoin : False avec Error vide si l'écriture est refusée, False avec Error
    ''' renseigné si le contrôle n'a pas pu se faire (dossier absent, disque...).
    ''' </summary>
    Public Class Security

        Private _strError As String = String.Empty

        ''' <summary>Raison pour laquelle le dernier contrôle n'a pas pu se faire ("" sinon).</summary>
        Public ReadOnly Property [Error]() As String
            Get
                Return _strError
            End Get
        End Property

        ''' <summary>Utilisateur dont les droits sont contrôlés (DOMAINE\nom).</summary>
        Public ReadOnly Property NomUtilisateur() As String
            Get
                If String.IsNullOrEmpty(Environment.UserDomainName) Then Return Environment.UserName
                Return Environment.UserDomainName & "\" & Environment.UserName
            End Get
        End Property

        ''' <summary>
        ''' Vrai si l'utilisateur peut créer et supprimer un fichier dans le dossier.
        ''' </summary>
        Public Function CheckAccesModification(ByVal p_oDossier As DirectoryInfo) As Boolean
            _strError = String.Empty
            If p_oDossier Is Nothing OrElse Not p_oDossier.Exists Then
                _strError = "Le répertoire " & If(p_oDossier Is Nothing, String.Empty, p_oDossier.FullName) & " n'existe pas."
                Return False
            End If
            Dim l_strTemoin As String = Path.Combine(p_oDossier.FullName, "~droits_" & Guid.NewGuid.ToString("N") & ".tmp")
            Try
                File.WriteAllText(l_strTemoin, String.Empty)
                File.Delete(l_strTemoin)
                Return True
            Catch ex As UnauthorizedAccessException
                Return False
            Catch ex As System.Security.SecurityException
                Return False
            Catch ex As Exception
                _strError = ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
