' Wraps a SQL Server command for the shared data-command base, bound to the connection's
' SqlConnection at construction. AddParameter registers each parameter on the SqlCommand and in
' the base's value table under its "@"-prefixed name. Both Execute methods copy that table's
' values into the matching parameters, attach the connection's transaction if one is open, and
' apply the timeout. Failures return False with a message in _ErrorMsg instead of throwing.
Imports System.Data.SqlClient

Public Class claSQLCommand : Inherits claDataCommand

    Private _SQLCommand As SqlClient.SqlCommand

    Public Overrides Property CommandText() As String
        Get
            Return _SQLCommand.CommandText
        End Get
        Set(ByVal value As String)
            _SQLCommand.CommandText = value
        End Set
    End Property

    Public Sub New(ByVal Connection As claSQLConnection)
        MyBase.New(Connection)
        _SQLCommand = New SqlClient.SqlCommand
        _SQLCommand.Connection = Connection.SQLConnection

        ' CommandTimeout is in seconds, so the default is 15 minutes; it is reapplied on each
        ' execution.
        _TimeOut = 900

        _Connection = Connection
    End Sub

    Public Overrides Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim param As Object

        param = New SqlClient.SqlParameter

        ' The prefix makes the name match the _ValParameters key used to find it again, e.g. "Id"
        ' becomes "@Id".
        CType(param, SqlClient.SqlParameter).ParameterName = "@" & Name
        CType(param, SqlClient.SqlParameter).SqlDbType = claSQLConnection.SQLDataType(Type)
        CType(param, SqlClient.SqlParameter).SourceColumn = Column

        ' Original reads the row's value before edits, as needed to match the unchanged row in a
        ' WHERE clause.
        If Original Then
            CType(param, SqlClient.SqlParameter).SourceVersion = DataRowVersion.Original
        Else
            CType(param, SqlClient.SqlParameter).SourceVersion = DataRowVersion.Current
        End If

        _SQLCommand.Parameters.Add(CType(param, SqlClient.SqlParameter))
        ' The parameter receives this empty string on execution unless a caller replaces the
        ' value.
        _ValParameters.Add(CType(param, SqlClient.SqlParameter).ParameterName, "")
    End Sub

    Public Overrides Function ExecuteScalar() As Boolean
        Dim pos As IDictionaryEnumerator

        _ErrorMsg = "A conexão não foi encontrada."
        _Result = Nothing
        _RowCount = -1

        ' Checked on every call so a reused command never keeps a finished transaction.
        If _Connection.TransactionStarted Then
            _SQLCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
        Else
            _SQLCommand.Transaction = Nothing
        End If
        _SQLCommand.CommandTimeout = _TimeOut

        If _ValParameters.Count > 0 Then
            pos = _ValParameters.GetEnumerator
            Do While pos.MoveNext
                _SQLCommand.Parameters.Item(pos.Key).Value = pos.Value
            Loop
        End If

        Try
            _Result = _SQLCommand.ExecuteScalar
            Return True
        Catch ex As SqlClient.SqlException
            ' The connection formats SQL Server errors; other exceptions keep their own message.
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
            Return False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    Public Overrides Function ExecuteNonQuery() As Boolean
        Dim pos As IDictionaryEnumerator

        _ErrorMsg = "A conexão não foi encontrada."
        _Result = Nothing
        _RowCount = -1

        If _Connection.TransactionStarted Then
            _SQLCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
        Else
            _SQLCommand.Transaction = Nothing
        End If
        _SQLCommand.CommandTimeout = _TimeOut

        If _ValParameters.Count > 0 Then
            pos = _ValParameters.GetEnumerator
            Do While pos.MoveNext
                _SQLCommand.Parameters.Item(pos.Key).Value = pos.Value
            Loop
        End If

        Try
            ' Stays -1 if execution fails.
            _RowCount = _SQLCommand.ExecuteNonQuery
            Return True
        Catch ex As SqlClient.SqlException
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
            Return False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function
End Class
