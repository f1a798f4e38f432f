''' <summary>
''' Wraps an OracleCommand for the shared data-command base: SQL text is filtered and length-capped
''' on assignment, and parameters are declared once and then filled from the `_ValParameters` table
''' at each execution. AddParameter builds the provider parameter and also records its trimmed,
''' lower-cased name in `_ValParameters`. Both execute methods share one sequence: reset
''' `_ErrorMsg`, `_Result` and `_RowCount`; attach the connection's transaction or clear it; copy
''' each stored value into the matching command parameter; run; then report success as a Boolean.
''' Callers read `_Result`, `_RowCount` or `_ErrorMsg` afterwards.
''' </summary>
Public Class claOraCommand : Inherits claDataCommand

#Region "Protected Declaration"
    ''' <summary>
    ''' Shadows hides the base member named _OraCommand, so code in this class works on an
    ''' OracleCommand.
    ''' </summary>
    Protected Shadows _OraCommand As New OracleClient.OracleCommand
#End Region


#Region "Public Declaration"
    '--------------------------------------------------------------
    ' Override to inherit
    '--------------------------------------------------------------
    Overrides Property CommandText() As String
        Set(ByVal value As String)
            ' Invalid characters are stripped first, and the cleaned text is then cut to
            ' `str.Len_Field` characters.
            _OraCommand.CommandText = Left(str.RemoveNonValidChar(value), str.Len_Field)
        End Set
        Get
            CommandText = _OraCommand.CommandText
        End Get
    End Property
    '--------------------------------------------------------------

#End Region

#Region "Constructor"
    Sub New(ByVal Connection As claOraConnection)
        MyBase.New(Connection)
        ' The command runs on the connection's underlying OracleConnection, while `_Connection`
        ' keeps the wrapper so later calls can reach its transaction and error formatting.
        _OraCommand.Connection = Connection.OracleConnection
        _Connection = Connection
    End Sub

#End Region

#Region "My Function Region"
    '--------------------------------------------------------------
    Overrides Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim p As New OracleClient.OracleParameter
        p.ParameterName = str.Left(stSQL.cFix(Name))
        If Type <> eDataType.edtNone Then
            ' With `edtNone` the parameter keeps the provider's default type.
            p.OracleType = claOraConnection.OracleDataType(Type)
        End If
        p.SourceColumn = stSQL.cFix(Column)
        ' Original makes the parameter read the row's original values, as needed to match
        ' unchanged rows in update or delete statements.
        p.SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        ' The connection applies its size rule to the parameter before it is added.
        CType(_Connection, claOraConnection).Set_size_Parameter(p)
        _OraCommand.Parameters.Add(p)
        ' The value starts as `c.cNull` and is copied into the parameter by the execute methods.
        _ValParameters.Add(Name.Trim.ToLower, c.cNull)
    End Sub
    '--------------------------------------------------------------
    Overrides Function ExecuteScalar() As Boolean
        _ErrorMsg = c.gsNoActiveConnection
        _Result = Nothing
        ' -1 stands until a non-query execution returns a row count.
        _RowCount = -1

        ' The transaction is re-read on every call, so a command created before or after a
        ' transaction starts follows the connection's current state.
        If Not _Connection.TransactionStarted Then
            _OraCommand.Transaction = Nothing
        Else
            _OraCommand.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        End If

        Dim oEnumerateur As IDictionaryEnumerator
        '*******************************************************************************************************

        ' Check Number of Parameter.
        If _ValParameters.Count > 0 Then
            ' Reset Data on Parameters.
            oEnumerateur = _ValParameters.GetEnumerator
            While oEnumerateur.MoveNext
                ' Each stored value is pushed into the provider parameter whose name equals the
                ' dictionary key.
                _OraCommand.Parameters(CType(oEnumerateur.Key, String)).Value = oEnumerateur.Value
            End While
        End If

        Try
            _Result = _OraCommand.ExecuteScalar
            ExecuteScalar = True
        Catch ex As OracleClient.OracleException
            ' Oracle errors are formatted by the connection; any other exception keeps its own
            ' message.
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(ex)
            ExecuteScalar = False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            ExecuteScalar = False
        End Try
        '*******************************************************************************************************

    End Function
    '--------------------------------------------------------------
    Overrides Function ExecuteNonQuery() As Boolean
        _ErrorMsg = c.gsNoActiveConnection
        _Result = Nothing
        _RowCount = -1

        If Not _Connection.TransactionStarted Then
            _OraCommand.Transaction = Nothing
        Else
            _OraCommand.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        End If

        Dim oEnumerateur As IDictionaryEnumerator
        '*******************************************************************************************************

        ' Check Number of Parameter.
        If _ValParameters.Count > 0 Then
            ' Reset Data on Parameters.
            oEnumerateur = _ValParameters.GetEnumerator
            While oEnumerateur.MoveNext
                _OraCommand.Parameters(CType(oEnumerateur.Key, String)).Value = oEnumerateur.Value
            End While
        End If

        Try
            ' The affected-row count is stored for callers, and `_Result` stays Nothing.
            _RowCount = _OraCommand.ExecuteNonQuery
            ExecuteNonQuery = True
        Catch ex As OracleClient.OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(ex)
            ExecuteNonQuery = False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            ExecuteNonQuery = False
        End Try

    End Function
#End Region

End Class
