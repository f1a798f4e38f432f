Imports System.Data.Common

Partial Public Class SQLServerTool

    ''' <summary>Enumerator of the servers of a provider, given by its invariant name.</summary>
    Public Shared Function getDataSource(ByVal p_strFournisseur As String) As DbDataSourceEnumerator
        Return DbProviderFactories.GetFactory(p_strFournisseur).CreateDataSourceEnumerator()
    End Function

End Class
