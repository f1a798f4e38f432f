Imports System.Runtime.CompilerServices

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Outils de chaînes utilisés en extension de String.
    ''' </summary>
    Public Module StringTools

        ''' <summary>
        ''' Met la première lettre en majuscule, le reste inchangé ("calendrier machine" -> "Calendrier machine").
        ''' </summary>
        <Extension()> _
        Public Function ToUpperFirstLetter(ByVal p_strTexte As String) As String
            If String.IsNullOrEmpty(p_strTexte) Then Return p_strTexte
            Return Char.ToUpper(p_strTexte(0)) & p_strTexte.Substring(1)
        End Function

    End Module

End Namespace
