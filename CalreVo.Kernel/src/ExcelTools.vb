Namespace CalreVo.Kernel

    ''' <summary>
    ''' Outils pour les feuilles de calcul.
    ''' </summary>
    Public NotInheritable Class ExcelTools

        ''' <summary>
        ''' Lettres de la colonne p_intColonne (1 = A, 26 = Z, 27 = AA).
        ''' </summary>
        Friend Shared Function GetColumnText(ByVal p_intColonne As Integer) As String
            Dim l_strLettres As String = ""

            Do While p_intColonne > 0
                l_strLettres = Chr(Asc("A"c) + (p_intColonne - 1) Mod 26) & l_strLettres
                p_intColonne = (p_intColonne - 1) \ 26
            Loop
            Return l_strLettres
        End Function

        ''' <summary>
        ''' Adresse de la plage de (ligne, colonne) à (ligne, colonne) : GetRangeText(2, 1, 10, 9) = "A2:I10".
        ''' </summary>
        Public Shared Function GetRangeText(ByVal p_intLigne1 As Integer, ByVal p_intColonne1 As Integer, ByVal p_intLigne2 As Integer, ByVal p_intColonne2 As Integer) As String
            Return String.Concat(GetColumnText(p_intColonne1), p_intLigne1, ":", GetColumnText(p_intColonne2), p_intLigne2)
        End Function

    End Class

End Namespace
