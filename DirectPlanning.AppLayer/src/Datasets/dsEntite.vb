' Membres écrits à la main de dsEntite et dsConfigEntite : codes des entités liées et drapeaux
' de liaison accessibles par numéro d'entité, libellé de l'entité liée tenu à jour avec son code.

Namespace DirectPlanning

    Partial Public Class dsEntite

        Partial Public Class ENTITERow
            ''' <summary>Code de l'entité n° p_intNumEntite liée à cette entité (1 à 9).</summary>
            Public Property COD_ENTITE_LIEE(ByVal p_intNumEntite As Integer) As String
                Get
                    Return CStr(f_Lire(Me, "COD_ENTITE_LIEE_", p_intNumEntite))
                End Get
                Set(ByVal value As String)
                    f_Ecrire(Me, "COD_ENTITE_LIEE_", p_intNumEntite, value)
                End Set
            End Property
        End Class

        Partial Public Class ENTITEDataTable
            ''' <summary>
            ''' Quand le code d'une entité liée n (COD_ENTITE_LIEE_n) change, son libellé
            ''' (SUP_LIB_ENTITE_n) le suit.
            ''' </summary>
            Protected Overrides Sub OnColumnChanged(ByVal e As DataColumnChangeEventArgs)
                MyBase.OnColumnChanged(e)
                Const l_strPrefixe As String = "COD_ENTITE_LIEE_"
                If Not e.Column.ColumnName.StartsWith(l_strPrefixe) Then Exit Sub
                Dim l_intNum As Integer = CInt(e.Column.ColumnName.Substring(l_strPrefixe.Length))
                Dim l_strLibelle As String = String.Empty
                If e.ProposedValue IsNot Nothing AndAlso Not IsDBNull(e.ProposedValue) Then l_strLibelle = GetLibelle(l_intNum, CStr(e.ProposedValue))
                If Not Object.Equals(e.Row("SUP_LIB_ENTITE_" & l_intNum.ToString), l_strLibelle) Then e.Row("SUP_LIB_ENTITE_" & l_intNum.ToString) = l_strLibelle
            End Sub
        End Class

    End Class

    Partial Public Class dsConfigEntite
        Partial Public Class CONFIG_ENTITERow
            ''' <summary>Vrai si l'entité peut être liée à l'entité n° p_intNumEntite (1 à 9).</summary>
            Public Property LIAISON_ENTITE(ByVal p_intNumEntite As Integer) As Boolean
                Get
                    Dim l_oValeur As Object = Me("FLAG_LIAISON_ENTITE_" & p_intNumEntite.ToString)
                    Return l_oValeur IsNot DBNull.Value AndAlso CBool(l_oValeur)
                End Get
                Set(ByVal value As Boolean)
                    Me("FLAG_LIAISON_ENTITE_" & p_intNumEntite.ToString) = value
                End Set
            End Property
        End Class
    End Class

End Namespace
