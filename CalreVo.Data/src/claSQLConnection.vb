' Wraps a SQL Server connection behind the shared claDataConnection interface: it opens, closes
' and reports on the connection, runs one transaction at a time, and fills lists and dsDataInfo0
' datasets with catalog and space figures. The constructor only sets default settings, and Open
' reads them to build the connection string, so any change to the settings must come before Open.
' Every query goes through a claSQLReader built on this instance, so Open must have succeeded
' first. Errors are kept in _ErrorMsg, or for the fill methods shown in a MsgBox, and the caller
' gets False.
Imports System.Threading
Imports System.Math
Imports System.Text
Imports System.Data.SqlClient
Public Class claSQLConnection
	Inherits claDataConnection

#Region "TYPE de DONNEES"
	Public Shared SQLDataType() As SqlDbType = {SqlDbType.NVarChar, SqlDbType.DateTime, SqlDbType.Bit, SqlDbType.TinyInt, SqlDbType.SmallInt, SqlDbType.Int, SqlDbType.BigInt, SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Text, SqlDbType.VarBinary, SqlDbType.Time}
#End Region


#Region "CONNECTION"
	Private m_Connection As SqlClient.SqlConnection
	''' <summary>
	''' Set by BeginTransaction and used by Commit and Rollback. It is never cleared afterwards, so
	''' only _TransactionStarted tells whether it is still live.
	''' </summary>
	Private m_SQLTransaction As SqlClient.SqlTransaction

	Public ReadOnly Property SQLConnection() As SqlClient.SqlConnection
		Get
			Return (m_Connection)
		End Get
	End Property

	Public ReadOnly Property SQLTransaction() As SqlClient.SqlTransaction
		Get
			Return m_SQLTransaction
		End Get
	End Property

	Public Sub New()

		_DataEngine = eDataEngine.SQLServer
		_UserId = "sa"
		_UserPassword = "<password>"
		_DataSourceName = "TESTSQL"
		_DataBaseName = "VOLUMETRIE"
	End Sub

	Public Overrides Function Open() As Boolean
		Dim Cmd As Common.DbCommand

		' Closes any connection that is still open before it is replaced, so reopening does not
		' leave the old one open.
		If m_Connection IsNot Nothing AndAlso m_Connection.State <> ConnectionState.Closed Then
			m_Connection.Close()
		End If

		m_Connection = New SqlClient.SqlConnection
		' Any earlier transaction belonged to the replaced connection, so the flag starts over.
		_TransactionStarted = False

		' Zero means no timeout was set, which falls back to 15 seconds.
		If _TimeOut = 0 Then _TimeOut = 15

		' With no file name, it uses SQL login credentials against _DataBaseName. With a file
		' name, it attaches that file under integrated security in a user instance.
		If String.IsNullOrEmpty(_FileName) Then
			m_Connection.ConnectionString = "Data Source=" & _DataSourceName & ";Initial Catalog=" & _DataBaseName & ";Persist Security Info=True;User ID=" & _UserId & ";Password=" & _UserPassword & ";Connection Timeout=" & _TimeOut.ToString() & ";"
		Else
			m_Connection.ConnectionString = "Data Source=" & _DataSourceName & ";Failover partner=;Integrated Security=SSPI;AttachDbFilename=" & _FileName & ";Connection Timeout=" & _TimeOut.ToString() & ";User Instance=TRUE"
		End If

		Try
			m_Connection.Open()
			' Probe query that proves the connection can run a command. The result is not
			' inspected, so only an exception makes Open return False.
			Cmd = New SqlClient.SqlCommand("SELECT name FROM sysobjects WHERE name='SUIVIVOLUMETRIE' AND xtype='U'", m_Connection)
			CType(Cmd, SqlClient.SqlCommand).ExecuteScalar()

			Open = True

		Catch x_Exception_Sql As SqlClient.SqlException
			' Dropping the reference on failure makes IsReady return False and Close do nothing.
			m_Connection = Nothing
			_ErrorMsg = SetErrorMsg(x_Exception_Sql)
			Open = False
		Catch x_Exception As Exception
			m_Connection = Nothing
			_ErrorMsg = x_Exception.Message
			Open = False
		End Try
	End Function

	Public Overrides Sub Close()
		If m_Connection IsNot Nothing Then
			m_Connection.Close()
			m_Connection = Nothing
			_TransactionStarted = False
		End If
	End Sub

	Public Overrides Function IsReady() As Boolean
		If m_Connection Is Nothing Then
			Return (False)
		Else
			Return (m_Connection.State = ConnectionState.Open)
		End If
	End Function

	Public Overrides Function BeginTransaction() As Boolean

		' Only one transaction per instance. A second call fails until Commit or Rollback clears
		' the flag.
		If _TransactionStarted Then
			_ErrorMsg = "Cette base est déjà en cours de transaction"
			Return False
		End If

		Try
			' If Open failed, m_Connection is Nothing here; the general Catch turns the resulting
			' exception into a False return.
			m_SQLTransaction = m_Connection.BeginTransaction
			_TransactionStarted = True

			BeginTransaction = True

		Catch x_Exception_Sql As SqlClient.SqlException
			_ErrorMsg = SetErrorMsg(x_Exception_Sql)
			BeginTransaction = False

		Catch x_Exception As Exception
			_ErrorMsg = x_Exception.Message
			BeginTransaction = False
		End Try
	End Function

	Public Overrides Function Commit() As Boolean


		If Not _TransactionStarted Then
			_ErrorMsg = "No Begin Transaction"
			Return False
		End If

		Try
			m_SQLTransaction.Commit()
			_TransactionStarted = False

			Commit = True

		Catch x_Exception_Sql As SqlClient.SqlException
			_ErrorMsg = SetErrorMsg(x_Exception_Sql)
			' A failed commit is rolled back where possible. The flag is cleared in Finally
			' whatever the outcome, so a new BeginTransaction is allowed.
			Try
				m_SQLTransaction.Rollback()
			Catch x_Exception As Exception
				_ErrorMsg = _ErrorMsg & Environment.NewLine & "Impossible de Rollback la transaction" & Environment.NewLine & x_Exception.Message
			Finally
				_TransactionStarted = False
			End Try

			Commit = False

		Catch x_Exception As Exception
			_ErrorMsg = x_Exception.Message
			Try
				m_SQLTransaction.Rollback()
			Catch x_ex As Exception
				_ErrorMsg = _ErrorMsg & Environment.NewLine & "Impossible de Rollback la transaction" & Environment.NewLine & x_ex.Message
			Finally
				_TransactionStarted = False
			End Try

			Commit = False
		End Try
	End Function

	''' <summary>
	''' Does nothing when no transaction was begun. Unlike Commit, it lets errors from the rollback
	''' reach the caller, and the flag then stays set.
	''' </summary>
	Public Overrides Sub Rollback()
		If _TransactionStarted Then
			m_SQLTransaction.Rollback()
			_TransactionStarted = False
		End If
	End Sub

	''' <summary>
	''' Joins every error in the exception into one message, and leaves _ErrorCode at the number of
	''' the last error. For two errors the result is "SQL Server message(s): msgA (line - n), msgB
	''' (line - n)", where n is always the exception's own Number.
	''' </summary>
	Public Function SetErrorMsg(ByVal e As SqlException) As String
		Dim msg As String = "SQL Server message(s): "
		Dim n As Integer
		Dim cnt As Integer = e.Errors.Count - 1

		For n = 0 To cnt
			If n > 0 Then
				msg = msg & ", "
			End If
			msg = msg & e.Errors(n).Message & " (" & CStr(e.Errors(n).LineNumber) & " - " & CStr(e.Number) & ")"
			_ErrorCode = e.Errors(n).Number
		Next n

		SetErrorMsg = msg
	End Function

#End Region

#Region "FILL BASED LIST"

	Public Overrides Function FillBaseList(ByRef al As ArrayList) As Boolean
		Dim obj_DataReader As claDataReader = New claSQLReader(Me)
		' The caller's list is replaced even when the query fails, so it is empty in that case.
		al = New ArrayList

		obj_DataReader.CommandText = "SELECT Name FROM Master.dbo.SysDatabases ORDER BY Name"

		If Not obj_DataReader.ExecuteReader() Then
			MsgBox(obj_DataReader.ErrorMsg)
			Return False
		End If

		If obj_DataReader.HasRows Then
			While obj_DataReader.Read
				al.Add(obj_DataReader.GetString(0))
			End While
		End If

		obj_DataReader.Close()
		obj_DataReader = Nothing
		Return True
	End Function

	''' <summary>
	''' ds must actually be a dsDataInfo0, or DirectCast throws. Rows get only the table name here;
	''' the space columns are filled afterwards by FillTableSpace.
	''' </summary>
	Public Overrides Function FillTableList(ByRef ds As System.Data.DataSet) As Boolean
		Dim row As dsDataInfo0.datainfoRow
		Dim reader As claDataReader = New claSQLReader(Me)

		ds.Clear()
		reader.CommandText = "SELECT uid, name, crdate, refdate FROM sysobjects WHERE xtype='U' ORDER BY name"

		If Not reader.ExecuteReader() Then
			MsgBox(reader.ErrorMsg)
			Return False
		End If

		If reader.HasRows Then
			While reader.Read
				row = DirectCast(ds, dsDataInfo0).datainfo.NewdatainfoRow()
				row.name = reader.GetString(1)
				DirectCast(ds, dsDataInfo0).datainfo.AdddatainfoRow(row)
			End While
		End If

		reader.Close()
		reader = Nothing

		' Stops at the first table whose space query fails, leaving the remaining rows without
		' figures, while the method still returns True.
		For Each row In DirectCast(ds, dsDataInfo0).datainfo.Rows
			If Not FillTableSpace(row) Then Exit For
		Next

		Return True
	End Function

	Private Function FillTableSpace(ByRef r As dsDataInfo0.datainfoRow) As Boolean
		Dim obj_DataReader As claDataReader = New claSQLReader(Me)


		With obj_DataReader
			' Single quotes in the name are doubled so the name stays one string literal.
			.CommandText = "exec sp_spaceused '" & Replace(r.name, "'", "''") & "'"

			If Not .ExecuteReader() Then
				MsgBox(.ErrorMsg)
				Return False
			End If

			If .HasRows Then
				If .Read Then
					' Val parses only the leading number of each text column, so a value such as
					' "128 KB" becomes 128.
					r.rows = Val(.GetString(1))
					r.reserved = Val(.GetString(2))
					r.size_data = Val(.GetString(3))
					r.size_index = Val(.GetString(4))
					r.unused = Val(.GetString(5))
				End If
			End If
			.Close()
			obj_DataReader = Nothing
		End With

		Return True
	End Function

	Public Overrides Function FillInfosBase(ByRef ds As System.Data.DataSet) As Boolean
		Dim obj_DataReader As claDataReader
		ds.Clear()
		' Produces a single row named after the current database.
		Dim row As dsDataInfo0.datainfoRow = DirectCast(ds, dsDataInfo0).datainfo.NewdatainfoRow()
		row.name = DataBaseName

		DirectCast(ds, dsDataInfo0).datainfo.AdddatainfoRow(row)


		obj_DataReader = New claSQLReader(Me)
		With obj_DataReader
			.CommandText = "exec sp_spaceused"

			If Not .ExecuteReader() Then
				MsgBox(.ErrorMsg)
				Return False
			End If

			If .HasRows Then
				If .Read Then
					' The first result set of sp_spaceused gives the database size and unallocated
					' space in columns 1 and 2. The table-style figures come from the second
					' result set read below.
					row.size_base = Val(.GetString(1)) * 1024
					row.unallocated_base = Val(.GetString(2)) * 1024
				End If

				If .NextResult Then
					If .Read Then
						row.reserved = Val(.GetString(0))
						row.size_data = Val(.GetString(1))
						row.size_index = Val(.GetString(2))
						row.unused = Val(.GetString(3))
					End If
				End If
			End If

			.Close()
			obj_DataReader = Nothing
		End With

		Return True
	End Function

	Public Overrides Function FillFileList(ByRef ds As System.Data.DataSet) As Boolean
		Dim row As dsDataInfo0.datainfoRow = Nothing
		Dim obj_DataReader As claDataReader = New claSQLReader(Me)

		ds.Clear()

		With obj_DataReader
			.CommandText = "exec sp_helpfile"

			If Not .ExecuteReader() Then
				MsgBox(.ErrorMsg)
				Return False
			End If

			If .HasRows Then
				While .Read
					row = DirectCast(ds, dsDataInfo0).datainfo.NewdatainfoRow()
					row.name = .GetString(2)
					row.size_base = Val(.GetString(4))
					' Values beyond the Integer range are stored as 0 instead of being assigned to
					' size_max.
					If Val(.GetString(5)) <= Integer.MaxValue Then
						row.size_max = Val(.GetString(5))
					Else
						row.size_max = 0
					End If

					row.increment = .GetString(6)
					row.type = obj_DataReader.GetString(7)
					DirectCast(ds, dsDataInfo0).datainfo.AdddatainfoRow(row)
				End While
			End If

			.Close()
			obj_DataReader = Nothing
		End With

		Return True
	End Function


	''' <summary>
	''' The table name is passed as a parameter to OBJECT_ID. Column names come back trimmed, in
	''' their defined column order.
	''' </summary>
	Public Overrides Function FillColumnList(ByVal p_TableName As String, ByRef al As System.Collections.ArrayList) As Boolean
		Dim obj_DataReader As claDataReader = New claSQLReader(Me)

		al = New ArrayList

		With obj_DataReader
			.CommandText = "SELECT Name FROM SYSCOLUMNS WHERE ID = OBJECT_ID(@TableName) ORDER BY colorder"
			.AddParameter("TableName", "", eDataType.String)
			.Parameters("@TableName") = p_TableName

			If Not .ExecuteReader() Then
				MsgBox(.ErrorMsg)
				Return False
			End If

			If .HasRows Then
				While .Read
					al.Add(Trim(.GetString(0)))
				End While
			End If

			.Close()
			obj_DataReader = Nothing
			Return True
		End With
	End Function

	Public Overrides Function GetDataBaseSizeKo(ByRef p_Size As Long) As Boolean
		Dim obj_DataReader As claDataReader = New claSQLReader(Me)

		' Reset first, so the result is 0 when the query fails or returns no rows.
		p_Size = 0

		With obj_DataReader
			.CommandText = "SELECT convert(bigint,size) from master.dbo.sysaltfiles where dbid = db_id() and groupid<>0"

			If Not .ExecuteReader() Then
				MsgBox(.ErrorMsg)
				Return False
			End If

			If .HasRows Then
				If .Read Then
					' Only the first returned file row is read, even when several match.
					p_Size = obj_DataReader.GetInt64(0) * 64
				End If
			End If

			.Close()
			obj_DataReader = Nothing
			Return True
		End With
	End Function

	Public Function ExisteDataBase(ByVal p_NomBase As String) As Boolean
		Dim ret_val As Boolean = False
		Dim obj_DataReader As claDataReader = New claSQLReader(Me)

		' Matches on name with quotes doubled. The result is True only when the query runs and the
		' count is above zero; a query error is shown and gives False.
		obj_DataReader.CommandText = "SELECT count(*) FROM Master.dbo.SysDatabases WHERE Name='" & Replace(p_NomBase, "'", "''") & "'"

		If Not obj_DataReader.ExecuteReader() Then
			MsgBox(obj_DataReader.ErrorMsg)
			ret_val = False
		ElseIf obj_DataReader.Read() AndAlso obj_DataReader.GetInt32(0) > 0 Then
			ret_val = True
		Else
			ret_val = False
		End If

		obj_DataReader.Close()
		obj_DataReader = Nothing
		Return ret_val
	End Function
#End Region

End Class
