''' <summary>
''' Wraps a SqlClient command and data reader behind the claDataReader base so that callers set
''' CommandText, declare parameters with AddParameter, run ExecuteReader, then walk rows with Read
''' and NextResult and the typed getters. Each parameter is mirrored by its "@" name in the base
''' class's _ValParameters table, and those values are copied into the command just before it runs.
''' ExecuteReader reports failure as False with the text in _ErrorMsg instead of throwing. The typed
''' getters give a default value for a missing or null column. Read, NextResult and the getters need
''' a reader already opened by ExecuteReader, and Close ends that reader.
''' </summary>
Public Class claSQLReader
    Inherits claDataReader

    Private Command As New System.Data.SqlClient.SqlCommand
    Private SQLDataReader As System.Data.SqlClient.SqlDataReader
    Public Overrides Property CommandText() As String
        Get
            Return Command.CommandText
        End Get
        Set(ByVal Value As String)
            Command.CommandText = Value
        End Set
    End Property
    Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return SQLDataReader.Item(i)
        End Get
    End Property
    Public Overrides ReadOnly Property HasRows() As Boolean
        Get
            Return SQLDataReader.HasRows
        End Get
    End Property
    ''' <summary>
    ''' Binds the command to the connection's underlying SqlConnection and sets a 900 second default
    ''' timeout. The wrapper connection is kept for transaction lookup and error formatting.
    ''' </summary>
    Public Sub New(ByVal connection As claSQLConnection)
        Command.Connection = connection.SQLConnection
        Me._TimeOut = 900
        Me._Connection = connection
    End Sub
    Public Overrides Function ExecuteReader() As Boolean
        Me._ErrorMsg = ""
        ' Enlists in the connection's open transaction, or clears it so a reused command does not
        ' carry a transaction that has since ended.
        If Me._Connection.TransactionStarted Then
            Command.Transaction = DirectCast(_Connection, claSQLConnection).SQLTransaction
        Else
            Command.Transaction = Nothing
        End If
        Command.CommandTimeout = Me._TimeOut
        ' Keys are the "@"-prefixed names stored by AddParameter, so each one matches a parameter
        ' already on Command. Values set through the base table overwrite the empty placeholders
        ' here.
        If Me._ValParameters.Count > 0 Then
            For Each de As DictionaryEntry In Me._ValParameters
                Command.Parameters(de.Key).Value = de.Value
            Next
        End If

        Try
            Me.SQLDataReader = Command.ExecuteReader
            Return True
        Catch ex As SqlClient.SqlException
            Me._ErrorMsg = DirectCast(Me._Connection, claSQLConnection).SetErrorMsg(ex)
            Return False
        Catch ex As Exception
            Me._ErrorMsg = ex.Message
            Return False
        End Try
    End Function
    Public Overrides Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        ' Builds the parameter named "@" plus Name, with its type mapped from eDataType and its
        ' source column and row version set. Original selects the row's original values rather
        ' than its current ones.
        Dim parameter As ICloneable = New System.Data.SqlClient.SqlParameter
        DirectCast(parameter, System.Data.SqlClient.SqlParameter).ParameterName = "@" & Name
        DirectCast(parameter, System.Data.SqlClient.SqlParameter).SqlDbType = claSQLConnection.SQLDataType(Type)
        DirectCast(parameter, System.Data.SqlClient.SqlParameter).SourceColumn = Column
        DirectCast(parameter, System.Data.SqlClient.SqlParameter).SourceVersion = If(Original, System.Data.DataRowVersion.Original, System.Data.DataRowVersion.Current)
        Me.Command.Parameters.Add(TryCast(parameter, System.Data.SqlClient.SqlParameter))
        ' Registers an empty placeholder value that the caller must replace before ExecuteReader.
        Me._ValParameters.Add(DirectCast(parameter, System.Data.SqlClient.SqlParameter).ParameterName, "")
    End Sub
    Public Overrides Function Read() As Boolean
        Return SQLDataReader.Read
    End Function
    Public Overrides Function NextResult() As Boolean
        Return SQLDataReader.NextResult
    End Function
    Public Overrides Sub Close()
        ' Does nothing when no reader is open, for example after a failed ExecuteReader or a
        ' second Close. The command is disposed only when a reader existed.
        If Not SQLDataReader Is Nothing Then
            Me.Command.Dispose()
            SQLDataReader.Close()
            SQLDataReader = Nothing
        End If
    End Sub
    Public Overrides Function IsDBNull(ByVal i As Integer) As Boolean
        ' An index at or past FieldCount reports null instead of throwing, so callers can probe
        ' columns that a result set may lack.
        If i >= Me.SQLDataReader.FieldCount Then
            Return True
        Else
            Return SQLDataReader.IsDBNull(i)
        End If
    End Function
    ''' <summary>
    ''' For a row with 3 fields, GetByte(5) and a NULL column both return 0, so only IsDBNull tells
    ''' a null apart from a real zero. The getters below follow the same pattern.
    ''' </summary>
    Public Overrides Function GetByte(ByVal i As Integer) As Byte
        If i >= Me.SQLDataReader.FieldCount Then
            Return 0
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return 0
        Else
            Return SQLDataReader.GetByte(i)
        End If
    End Function
    Public Overrides Function GetInt16(ByVal i As Integer) As Short
        If i >= Me.SQLDataReader.FieldCount Then
            Return 0
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return 0
        Else
            Return SQLDataReader.GetInt16(i)
        End If
    End Function
    Public Overrides Function GetInt32(ByVal i As Integer) As Integer
        If i >= Me.SQLDataReader.FieldCount Then
            Return 0
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return 0
        Else
            Return SQLDataReader.GetInt32(i)
        End If
    End Function
    Public Overrides Function GetInt64(ByVal i As Integer) As Long
        If i >= Me.SQLDataReader.FieldCount Then
            Return 0
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return 0
        Else
            Return SQLDataReader.GetInt64(i)
        End If
    End Function
    Public Overrides Function GetString(ByVal i As Integer) As String
        If i >= Me.SQLDataReader.FieldCount Then
            Return ""
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return ""
        Else
            Return SQLDataReader.GetString(i)
        End If
    End Function
    Public Overrides Function GetBoolean(ByVal i As Integer) As Boolean
        If i >= Me.SQLDataReader.FieldCount Then
            Return False
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return False
        Else
            Return SQLDataReader.GetBoolean(i)
        End If
    End Function
    Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
        If i >= Me.SQLDataReader.FieldCount Then
            Return 0
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return 0
        Else
            Return SQLDataReader.GetDecimal(i)
        End If
    End Function
    Public Overrides Function GetDateTime(ByVal i As Integer) As DateTime
        If i >= Me.SQLDataReader.FieldCount Then
            ' Nothing here is the default DateTime value, not a null reference.
            Return Nothing
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return Nothing
        Else
            Return SQLDataReader.GetDateTime(i)
        End If
    End Function
    Public Overrides Function GetGuid(ByVal i As Integer) As Guid
        If i >= Me.SQLDataReader.FieldCount Then
            Return Guid.Empty
        ElseIf SQLDataReader.IsDBNull(i) Then
            Return Guid.Empty
        Else
            Return SQLDataReader.GetGuid(i)
        End If
    End Function
End Class
