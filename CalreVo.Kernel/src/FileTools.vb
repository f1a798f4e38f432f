Imports System.IO

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Outils sur les noms de fichiers.
    ''' </summary>
    Public NotInheritable Class FileTools

        ' Caractères interdits dans un nom de fichier, sous Windows comme ailleurs
        Friend Shared ReadOnly cst_CARACTERES_INTERDITS As Char() = Path.GetInvalidFileNameChars().Union("\/:*?""<>|".ToCharArray()).ToArray()

        ''' <summary>
        ''' Nom de fichier tiré d'un texte libre : chaque caractère interdit devient "_"
        ''' ("Export 12/03" -> "Export 12_03").
        ''' </summary>
        Public Shared Function Convert_String_to_FileName(ByVal p_strTexte As String) As String
            Dim l_sbNom As New System.Text.StringBuilder(If(p_strTexte, ""))

            For l_intIdx As Integer = 0 To l_sbNom.Length - 1
                If Char.IsControl(l_sbNom(l_intIdx)) OrElse Array.IndexOf(cst_CARACTERES_INTERDITS, l_sbNom(l_intIdx)) >= 0 Then l_sbNom(l_intIdx) = "_"c
            Next
            Return l_sbNom.ToString.Trim
        End Function

    End Class

End Namespace
