Namespace CalreVo.Kernel

    ''' <summary>
    ''' Outils sur les DataSet, DataTable et DataRow.
    ''' </summary>
    Public NotInheritable Class DatasetTools

        ''' <summary>
        ''' Vrai si le DataSet a des lignes ajoutées ou supprimées, ou des lignes modifiées dont une
        ''' valeur diffère vraiment de l'originale (une valeur réécrite à l'identique ne compte pas).
        ''' </summary>
        Public Shared Function HasChanges(ByVal p_ds As DataSet) As Boolean
            If p_ds Is Nothing Then Return False
            For Each l_dt As DataTable In p_ds.Tables
                For Each l_dr As DataRow In l_dt.Rows
                    Select Case l_dr.RowState
                        Case DataRowState.Added, DataRowState.Deleted
                            Return True
                        Case DataRowState.Modified
                            If f_Ligne_Modifiee(l_dr) Then Return True
                    End Select
                Next
            Next
            Return False
        End Function

        ''' <summary>
        ''' Nombre de lignes de la table, hors lignes supprimées.
        ''' </summary>
        Public Shared Function GetRowCount(ByVal p_dt As DataTable) As Integer
            Dim l_intNombre As Integer = 0

            For Each l_dr As DataRow In p_dt.Rows
                If l_dr.RowState <> DataRowState.Deleted Then l_intNombre += 1
            Next
            Return l_intNombre
        End Function

        ''' <summary>
        ''' Recopie dans p_drCible les valeurs de p_drSource, colonne par colonne de même nom ; les
        ''' colonnes calculées, en lecture seule ou auto-incrémentées de la cible gardent la leur.
        ''' </summary>
        Public Shared Sub CopyRow(ByVal p_drSource As DataRow, ByVal p_drCible As DataRow)
            For Each l_dcCible As DataColumn In p_drCible.Table.Columns
                If l_dcCible.ReadOnly OrElse l_dcCible.AutoIncrement OrElse l_dcCible.Expression.Length > 0 Then Continue For
                If Not p_drSource.Table.Columns.Contains(l_dcCible.ColumnName) Then Continue For
                p_drCible(l_dcCible) = p_drSource(l_dcCible.ColumnName)
            Next
        End Sub

        ' Une ligne modifiée dont une valeur courante diffère de l'originale
        Private Shared Function f_Ligne_Modifiee(ByVal p_dr As DataRow) As Boolean
            For Each l_dc As DataColumn In p_dr.Table.Columns
                If l_dc.Expression.Length > 0 Then Continue For
                If Not Object.Equals(p_dr(l_dc, DataRowVersion.Original), p_dr(l_dc, DataRowVersion.Current)) Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
