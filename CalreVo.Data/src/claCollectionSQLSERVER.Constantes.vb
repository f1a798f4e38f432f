Partial Public Class claCollectionSQLSERVER

#Region "Constantes"
    ''' <summary>Invariant name of the SQL Server provider, whose enumerator lists the servers.</summary>
    Private Const cstConnectionStringSQLDEFAULT As String = "System.Data.SqlClient"

    ' Columns of the table SqlDataSourceEnumerator.GetDataSources returns.
    Private Const cstServerName As String = "ServerName"
    Private Const cstInstanceName As String = "InstanceName"
    Private Const cstIsCLuster As String = "IsClustered"
    Private Const cstVersion As String = "Version"

    ''' <summary>Name of this computer.</summary>
    Private Shared ReadOnly cstComputerName As String = Environment.MachineName
#End Region

    ''' <summary>p_oDefaut in place of DBNull, the value itself otherwise.</summary>
    Private Shared Function ValueIfDBNull(ByVal p_oValeur As Object, ByVal p_oDefaut As Object) As Object
        Return If(IsDBNull(p_oValeur), p_oDefaut, p_oValeur)
    End Function

End Class
