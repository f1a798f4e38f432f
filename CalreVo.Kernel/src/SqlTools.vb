Imports System.Globalization

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Construction des filtres d'expressions (DataTable.Select, RowFilter) : littéraux texte et
    ''' date, ajout de conditions.
    ''' </summary>
    Public Module SqlTools

        ''' <summary>
        ''' Littéral texte : entre apostrophes, les apostrophes doublées (O'Neil -> 'O''Neil').
        ''' </summary>
        Public Function PrepareString(ByVal p_strValeur As String) As String
            Return "'" & If(p_strValeur, "").Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' Littéral date (sans l'heure) : #MM/dd/yyyy#.
        ''' </summary>
        Public Function PrepareDate(ByVal p_dteValeur As Date) As String
            Return "#" & p_dteValeur.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture) & "#"
        End Function

        ''' <summary>
        ''' Littéral date et heure : #MM/dd/yyyy HH:mm:ss#.
        ''' </summary>
        Public Function PrepareDateTime(ByVal p_dteValeur As Date) As String
            Return "#" & p_dteValeur.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#"
        End Function

        ''' <summary>
        ''' Ajoute la condition p_strCondition au filtre p_strFiltre par un AND ; chaque membre est
        ''' mis entre parenthèses. Une condition vide laisse le filtre tel quel.
        ''' </summary>
        Public Sub addAnd(ByRef p_strFiltre As String, ByVal p_strCondition As String)
            If p_strCondition Is Nothing OrElse p_strCondition.Trim.Length = 0 Then Exit Sub
            If p_strFiltre Is Nothing OrElse p_strFiltre.Trim.Length = 0 Then
                p_strFiltre = p_strCondition
            Else
                p_strFiltre = "(" & p_strFiltre & ") AND (" & p_strCondition & ")"
            End If
        End Sub

    End Module

End Namespace
