' Wraps one Oracle connection and its transaction behind the claDataConnection base, and defines
' an event argument that carries a progress value. Open builds a connection string from the
' inherited user, password and data source fields, then opens it. BeginTransaction, Commit and
' Rollback use that connection and share the _TransactionStarted flag, which Open and Close reset.
' Open, BeginTransaction and Commit catch their exceptions, return False and leave the message in
' _ErrorMsg, and Oracle errors also set _ErrorCode through SetErrorMsg.
Imports System.Data.OracleClient

' Summary: Informations script parse completed.
Public Class ScriptProgressionEventArg
  Inherits EventArgs

  ''' <summary>
  ''' The constructor replaces this placeholder with a boxed Integer, so callers of Progression must
  ''' cast the Object back.
  ''' </summary>
  Private _ProgressionValue As Object = New Object()

  Sub New(ByVal p_IntProgress As Integer)

    _ProgressionValue = p_IntProgress

  End Sub

  ReadOnly Property Progression As Object

    Get
      Return _ProgressionValue
    End Get
  End Property

End Class
' Summary: data connection class 
Public Class claOraConnection
   Inherits claDataConnection

   Public Shared OracleDataType() As System.Data.OracleClient.OracleType

   Shared Sub New()
      ' OracleType(11) allocates twelve slots, indexes 0 through 11; indexes 2 to 8 all map to
      ' Number.
      Dim lArr As OracleType() = New OracleType(11) {}

      lArr(0) = OracleType.NVarChar
      lArr(1) = OracleType.DateTime
      lArr(2) = OracleType.Number
      lArr(3) = OracleType.Number
      lArr(4) = OracleType.Number
      lArr(5) = OracleType.Number
      lArr(6) = OracleType.Number
      lArr(7) = OracleType.Number
      lArr(8) = OracleType.Number
      lArr(9) = OracleType.NClob
      lArr(10) = OracleType.Blob
      lArr(11) = OracleType.IntervalDayToSecond

      OracleDataType = lArr
   End Sub

   Private _OraConnection As OracleClient.OracleConnection
   Private _OraTransaction As OracleClient.OracleTransaction

   ' Summary: get connection component member 
   Public ReadOnly Property OracleConnection As OracleClient.OracleConnection

      Get
         Return _OraConnection
      End Get
   End Property

   ' Summary: get transation component member 
   Public ReadOnly Property OracleTransaction As OracleClient.OracleTransaction

      Get
         Return _OraTransaction
      End Get
   End Property

   ' Summary: class constructor 
   Public Sub New()

      _DataEngine = eDataEngine.Oracle
      _UserId = ""
      _UserPassword = ""
      _DataSourceName = ""
      _DataBaseName = ""

   End Sub

   ' Summary: connect class to oracle data base 
   Public Overrides Function Open() As Boolean

      ' Closes any connection still open before it is replaced, so calling Open twice does not
      ' leave the first one open.
      If _OraConnection IsNot Nothing AndAlso _OraConnection.State <> ConnectionState.Closed Then

         _OraConnection.Close()
      End If

      _OraConnection = New OracleClient.OracleConnection()

      ' Any earlier transaction belonged to the replaced connection, so the flag starts over.
      _TransactionStarted = False

      ' make connection to oracel data base 
      If _UserId.Length > 0 Then

         ' The seven pieces are joined in this order with no separators beyond those written in
         ' the literals.
         Dim OracleUser As String() = New String(6) _
                {"User ID=", _
                   _DataSourceName, _
                   "", _
                   _UserId, _
                   ";Password=", _
                   _UserPassword, ""}

         _OraConnection.ConnectionString = String.Concat(OracleUser)
      Else

         ' Without a user id, the data source value alone becomes the whole connection string.
         _OraConnection.ConnectionString = "" & _DataSourceName & ""
      End If

      Try

         _OraConnection.Open()
         Return True

      Catch ex As OracleException

         ' Clearing the connection on failure makes IsReady return False and Close skip it.
         _OraConnection = Nothing
         _ErrorMsg = SetErrorMsg(ex)

         Return False

      Catch ex As Exception

         _OraConnection = Nothing
         _ErrorMsg = ex.Message

         Return False
      End Try

   End Function
   ' Summary: close connection
   Public Overrides Sub Close()

      ' close opened connection
      If _OraConnection IsNot Nothing Then

         _OraConnection.Close()
         ' The flag is cleared without an explicit rollback call.
         _TransactionStarted = False
      End If
   End Sub

   ' Summary: ready 
   Public Overrides Function IsReady() As Boolean

      If _OraConnection Is Nothing Then

         Return False
      Else

         ' Any state other than Open, such as Connecting or Broken, counts as not ready.
         If _OraConnection.State = ConnectionState.Open Then
            Return True
         Else

            Return False
         End If
      End If
   End Function

   ' Summary: begin transaction 
   Public Overrides Function BeginTransaction() As Boolean

      ' If Open failed, _OraConnection is Nothing; the resulting exception is caught below and the
      ' method returns False.
      If _TransactionStarted = False Then

         Try
            ' set transaction to transaction component 
            _OraTransaction = _OraConnection.BeginTransaction()

            _TransactionStarted = True
            Return True

         Catch ex As OracleException

            _ErrorMsg = SetErrorMsg(ex)
            Return False
         Catch ex As Exception

            _ErrorMsg = ex.Message
            Return False
         End Try
      Else

         ' A second call while a transaction is active fails with an empty message.
         _ErrorMsg = ""
         Return False
      End If
   End Function
   ' Summary: commit transaction 
   Public Overrides Function Commit() As Boolean

      ' Commit without an active transaction returns False with an empty message.
      If _TransactionStarted Then

         Try
            _OraTransaction.Commit()
            _TransactionStarted = False

            Return True

         Catch ex As OracleException

            _ErrorMsg = SetErrorMsg(ex)

            ' A failed commit is rolled back and the flag cleared; an exception from this Rollback
            ' is not caught and reaches the caller.
            _OraTransaction.Rollback()
            _TransactionStarted = False

            Return False
         Catch ex As Exception

            _ErrorMsg = ex.Message

            _OraTransaction.Rollback()
            _TransactionStarted = False

            Return False
         End Try
      Else

         _ErrorMsg = ""
         Return False
      End If
   End Function

   ' Summary: rollback transac tion 
   Public Overrides Sub Rollback()

      ' Does nothing when no transaction is active.
      If _TransactionStarted Then
            _OraTransaction.Rollback()

               _TransactionStarted = False
      End If
   End Sub

   ' Summary: set error msg 
   Public Function SetErrorMsg(ByVal e As OracleClient.OracleException) As String

      Dim oMessage As Object

      oMessage = e.Message.Trim()

      ' Besides returning the trimmed message, this records the Oracle error code in _ErrorCode.
      _ErrorCode = e.Code
      Return CStr(oMessage)

   End Function

   ' Summary: set column size parameter 
   Public Sub Set_size_Parameter(ByRef p_OracleParam As OracleParameter)

      ' NClob gets 4000 and NVarChar gets 256; Number and every other type keep the size they
      ' already had.
      Select Case p_OracleParam.OracleType

         Case OracleType.NClob

            p_OracleParam.Size = 4000

         Case OracleType.Number

         Case OracleType.NVarChar

            p_OracleParam.Size = 256
      End Select
   End Sub
End Class
