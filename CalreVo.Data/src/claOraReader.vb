Imports System.Data.OracleClient

Public Class claOraReader
    Inherits claDataReader

    ''' <summary>
    ''' Command built in the constructor and reused by every ExecuteReader call, so parameters added
    ''' through AddParameter stay on it between executions.
    ''' </summary>
    Private CmdReader As OracleCommand
    ''' <summary>
    ''' Stays Nothing until ExecuteReader succeeds; Item, HasRows, Read, NextResult and the field
    ''' getters use it without a check, so ExecuteReader must return True before they are called.
    ''' </summary>
    Private OraDataReader As OracleDataReader

    Public Overrides Property CommandText() As String
        Get
            ' Mid is 1-based, so starting at 8 drops the seven characters "Select " added by the
            ' setter; setting "a FROM t" stores "Select a FROM t" and reading returns "a FROM t".
            Return Mid(CmdReader.CommandText, 8)
        End Get
        Set(ByVal value As String)
            ' Callers pass only the part after the SELECT keyword; the prefix is always added
            ' here.
            CmdReader.CommandText = "Select " & value
        End Set
    End Property

    Default Public Overrides ReadOnly Property Item(ByVal [i] As Integer) As Object
        Get
            Return OraDataReader([i])
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows() As Boolean
        Get
            Return OraDataReader.HasRows()
        End Get
    End Property

    ''' <summary>
    ''' Binds the command to the wrapper's Oracle connection and keeps the wrapper in the base
    ''' class, where ExecuteReader reads its transaction state.
    ''' </summary>
    Public Sub New(ByVal connection As claOraConnection)
        Me.CmdReader = New OracleCommand()
        Me.CmdReader.Connection = connection.OracleConnection()
        Me.CmdReader.Parameters.Clear()
        MyBase._Connection = connection
    End Sub

    Public Overrides Function ExecuteReader() As Boolean
        Dim ex As System.Data.OracleClient.OracleException
        Dim oException As Exception

        With CmdReader
            ' Set before execution and replaced only when execution throws, so after a successful
            ' call the message still holds this text.
            MyBase._ErrorMsg = "Not Transaction Started"
            ' Enlists the command in the connection's open transaction if there is one, otherwise
            ' clears any transaction left from an earlier call.
            If Not MyBase._Connection.TransactionStarted Then
                .Transaction = Nothing
            Else
                .Transaction = CType(MyBase._Connection, claOraConnection).OracleTransaction()
            End If
        End With
        Dim oEnumerateur As IDictionaryEnumerator
        If MyBase._ValParameters.Count > 0 Then
            oEnumerateur = MyBase._ValParameters.GetEnumerator
            While oEnumerateur.MoveNext
                ' Each key in _ValParameters maps to a parameter named "p" plus the key: an
                ' existing parameter gets its value overwritten, a missing one is added with the
                ' stored value.
                If CmdReader.Parameters.Contains("p" & CStr(oEnumerateur.Key)) Then
                    CmdReader.Parameters("p" & CStr(oEnumerateur.Key)).Value = oEnumerateur.Value
                Else
                    CmdReader.Parameters.Add("p" & CStr(oEnumerateur.Key), oEnumerateur.Value)
                End If
            End While
        End If

        Try
            ' Any earlier reader held in OraDataReader is replaced without being closed here.
            OraDataReader = Me.CmdReader.ExecuteReader()
            Return True
        Catch ex
            ' Oracle errors are turned into a message by the connection wrapper; any other
            ' exception keeps its own message, and both cases return False instead of throwing.
            MyBase._ErrorMsg = CType(MyBase._Connection, claOraConnection).SetErrorMsg(ex)
            Return False
        Catch oException
            MyBase._ErrorMsg = oException.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Registers a parameter that maps to a source column, using the Original row version when
    ''' requested and Current otherwise.
    ''' </summary>
    Public Overrides Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim xOraParameter As Object
        xOraParameter = New OracleParameter()
        With CType(xOraParameter, OracleParameter)
            .ParameterName = "p" & claOraAdapter.Delimite(Name)
            .OracleType = claOraConnection.OracleDataType(Type)
            .SourceColumn = claOraAdapter.Delimite(Column)
            .SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
        End With
        Me.CmdReader.Parameters.Add(CType(xOraParameter, OracleParameter))
        ' The key is the trimmed, lower-cased name, so "Id " and "id" collide, and Hashtable-style
        ' Add would reject the second registration of a name.
        MyBase._ValParameters.Add(Name.Trim().ToLower(), "p")
    End Sub

    Public Overrides Function Read() As Boolean
        Return OraDataReader.Read()
    End Function

    Public Overrides Function NextResult() As Boolean
        Return OraDataReader.NextResult()
    End Function

    Public Overrides Sub Close()
        ' Guarded because Close may be called when ExecuteReader failed or was never run.
        If Not OraDataReader Is Nothing Then OraDataReader.Close()
    End Sub

    Public Overrides Function IsDBNull(ByVal [i] As Integer) As Boolean
        ' An index at or past FieldCount counts as null instead of raising an error.
        If [i] < OraDataReader.FieldCount Then
            Return OraDataReader.IsDBNull([i])
        Else
            Return True
        End If
    End Function

#Region " Get Fields "

    ''' <summary>
    ''' All field getters follow one pattern: an out-of-range index or a database null gives a
    ''' default value (0, False, empty string, MinValue), otherwise the typed value from the Oracle
    ''' reader.
    ''' </summary>
    Public Overrides Function GetByte(ByVal [i] As Integer) As Byte
        If [i] < OraDataReader.FieldCount Then
            If OraDataReader.IsDBNull([i]) Then
                Return 0
            Else
                Return OraDataReader.GetByte([i])
            End If
        Else
            Return 0
        End If
    End Function

    Public Overrides Function GetInt16(ByVal [i] As Integer) As Short
        If [i] < OraDataReader.FieldCount Then
            If OraDataReader.IsDBNull([i]) Then
                Return 0
            Else
                Return OraDataReader.GetInt16([i])
            End If
        Else
            Return 0
        End If
    End Function

    Public Overrides Function GetInt32(ByVal [i] As Integer) As Integer
        If [i] < OraDataReader.FieldCount Then
            If OraDataReader.IsDBNull([i]) Then
                Return 0
            Else
                Return OraDataReader.GetInt32([i])
            End If
        Else
            Return 0
        End If
    End Function

    Public Overrides Function GetInt64(ByVal [i] As Integer) As Long
        If [i] < OraDataReader.FieldCount Then
            If OraDataReader.IsDBNull([i]) Then
                Return 0
            Else
                Return OraDataReader.GetInt64([i])
            End If
        Else
            Return 0
        End If
    End Function

    Public Overrides Function GetString(ByVal [i] As Integer) As String
        If [i] < OraDataReader.FieldCount Then
            If OraDataReader.IsDBNull([i]) Then
                Return String.Empty
            Else
                Return OraDataReader.GetString([i])
            End If
        Else
            ' Out of range returns the literal "Error", unlike the empty string returned for a
            ' null field, so the two cases stay distinguishable.
            Return "Error"
        End If
    End Function

    Public Overrides Function GetBoolean(ByVal [i] As Integer) As Boolean
        If [i] < OraDataReader.FieldCount Then
            If OraDataReader.IsDBNull([i]) Then
                Return False
            Else
                Return OraDataReader.GetBoolean([i])
            End If
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetDecimal(ByVal [i] As Integer) As Decimal
        If [i] < OraDataReader.FieldCount Then
            If OraDataReader.IsDBNull([i]) Then
                Return 0
            Else
                Return OraDataReader.GetDecimal([i])
            End If
        Else
            Return 0
        End If
    End Function

    Public Overrides Function GetDateTime(ByVal [i] As Integer) As Date
        If [i] < OraDataReader.FieldCount Then
            If OraDataReader.IsDBNull([i]) Then
                ' DateTime.MinValue stands for both a null column and an out-of-range index.
                Return DateTime.MinValue
            Else
                Return OraDataReader.GetDateTime([i])
            End If
        Else
            Return DateTime.MinValue
        End If
    End Function

#End Region

End Class
