Imports System.Reflection
Imports System.Text

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Texte d'un rapport d'erreur : l'application, la date, le poste et le système, les
    ''' assemblages chargés et le détail de l'erreur.
    ''' </summary>
    Public Class claEnvInfos

#Region " Déclarations "

        ''' <summary>
        ''' Stays empty until Construire_Infos_Erreur runs; each call replaces the whole text
        ''' instead of appending to it, so only the latest report is kept.
        ''' </summary>
        Private _strInfosText As String = ""

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Texte construit par Construire_Infos_Erreur.
        ''' </summary>
        Public ReadOnly Property InfosText() As String
            Get
                Return _strInfosText
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Construit InfosText pour l'application p_strApplication et l'erreur p_oException
        ''' (Nothing : rapport sans erreur).
        ''' </summary>
        Public Sub Construire_Infos_Erreur(ByVal p_strApplication As String, ByVal p_oException As Exception)
            Dim l_sbTexte As New StringBuilder
            Dim l_oException As Exception = p_oException

            l_sbTexte.AppendLine("Application : " & p_strApplication)
            ' Now is local time, so the stamp follows the workstation's time zone.
            l_sbTexte.AppendLine("Date : " & Now.ToString("yyyy-MM-dd HH:mm:ss"))
            l_sbTexte.AppendLine("Poste : " & Environment.MachineName)
            l_sbTexte.AppendLine("Utilisateur : " & Environment.UserName)
            l_sbTexte.AppendLine("Système : " & Environment.OSVersion.ToString & If(Environment.Is64BitProcess, " (64 bits)", " (32 bits)"))
            l_sbTexte.AppendLine("CLR : " & Environment.Version.ToString)
            l_sbTexte.AppendLine("Culture : " & Globalization.CultureInfo.CurrentCulture.Name)
            ' WorkingSet is in bytes, and the integer division by 1024 * 1024 truncates to whole
            ' megabytes, e.g. 157,286,399 bytes gives 149 Mo.
            l_sbTexte.AppendLine("Mémoire : " & (Environment.WorkingSet \ (1024 * 1024)).ToString & " Mo")
            l_sbTexte.AppendLine()

            ' Walks the InnerException chain from the outermost exception inward, one block per
            ' level, so the wrapper comes first and the root cause last. When p_oException is
            ' Nothing, the loop is skipped and the report has no error section.
            Do While l_oException IsNot Nothing
                l_sbTexte.AppendLine("Erreur : " & l_oException.GetType.FullName)
                l_sbTexte.AppendLine("Message : " & l_oException.Message)
                If Not String.IsNullOrEmpty(l_oException.Source) Then l_sbTexte.AppendLine("Source : " & l_oException.Source)
                ' StackTrace is Nothing for an exception that was created but never thrown, hence
                ' the check.
                If l_oException.StackTrace IsNot Nothing Then l_sbTexte.AppendLine(l_oException.StackTrace)
                l_sbTexte.AppendLine()
                l_oException = l_oException.InnerException
            Loop

            l_sbTexte.AppendLine("Assemblages :")
            ' Lists the assemblies loaded in the current AppDomain at the moment of the call, not
            ' those loaded when the error occurred.
            For Each l_oAssembly As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                l_sbTexte.AppendLine("  " & l_oAssembly.GetName.Name & " " & l_oAssembly.GetName.Version.ToString)
            Next
            _strInfosText = l_sbTexte.ToString
        End Sub

#End Region

    End Class

End Namespace
