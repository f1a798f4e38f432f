' Wraps a SqlDataAdapter so that callers set up reads and writes by registering parameters, and
' get a Boolean result plus an error message instead of exceptions. The constructor binds one
' select, update, insert and delete command to the shared connection. The Add*Parameter methods
' fill those commands' parameter collections, while where parameters wait in a bag until
' BuildWriteCommands and BuildDeleteCommand turn them into WHERE clauses and command parameters.
' Fill and Update copy the current command texts, the open transaction and the timeout onto the
' commands just before running. Optional tracing hooks the adapter's RowUpdated event and writes
' into the shared _sbStackTrace buffer.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Text
Public Class claSQLAdapter
	Inherits claDataAdapter
	
	''' <summary>
	''' The adapter and its four commands are created once and reused; afterwards only their text,
	''' parameters, transaction and timeout change.
	''' </summary>
	Dim SQLAdapter As System.Data.SqlClient.SqlDataAdapter
	Dim SQLSelectCommand As System.Data.SqlClient.SqlCommand
	Dim SQLUpdateCommand As System.Data.SqlClient.SqlCommand
	Dim SQLInsertCommand As System.Data.SqlClient.SqlCommand
	Dim SQLDeleteCommand As System.Data.SqlClient.SqlCommand
	
	''' <summary>
	''' All four commands share the connection's underlying SqlConnection, so every read and write
	''' runs on it. The wrapper is also kept in _Connection for transaction lookup and SqlException
	''' formatting.
	''' </summary>
	Public Sub New(ByVal Connection As claSQLConnection)
		MyBase.New(Connection)
		SQLAdapter = New System.Data.SqlClient.SqlDataAdapter
		SQLSelectCommand = New System.Data.SqlClient.SqlCommand
		
		' Instance for update
		SQLUpdateCommand = New System.Data.SqlClient.SqlCommand
		
		' Instance for insert
		SQLInsertCommand = New System.Data.SqlClient.SqlCommand
		
		' Instance for delete
		SQLDeleteCommand = New System.Data.SqlClient.SqlCommand
		
		' Initialisation du Timeout à 900 secondes
		_TimeOut = 900
		SQLSelectCommand.Connection = Connection.SQLConnection
		SQLUpdateCommand.Connection = Connection.SQLConnection
		SQLInsertCommand.Connection = Connection.SQLConnection
		SQLDeleteCommand.Connection = Connection.SQLConnection
		
		' Attaching the commands once here means later methods never need to reassign them on the
		' adapter.
		SQLAdapter.SelectCommand = SQLSelectCommand
		SQLAdapter.UpdateCommand = SQLUpdateCommand
		SQLAdapter.InsertCommand = SQLInsertCommand
		SQLAdapter.DeleteCommand = SQLDeleteCommand
		_Connection = Connection
	End Sub
	
	''' <summary>
	''' Raised by SqlDataAdapter.Update once per row. At TraceAll it logs the statement type and at
	''' most the first six column values. A row with 3 columns has upper bound 2, so indices 0 to 2
	''' are logged; a row with 10 columns stops at index 5. A failure while reading values is
	''' swallowed, so tracing does not interrupt the update.
	''' </summary>
	Protected Sub OnRowUpdated(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlRowUpdatedEventArgs)
		' Event lors de l'update du dataset vers la source de données
		Dim iIndice As Integer
		Dim iMaxCount As Integer
		If _TraceLevel = eTraceLevel.TraceAll Then
			_sbStackTrace.Append(e.StatementType.ToString & vbCrLf)
			Try
				iMaxCount = Math.Min(5, e.Row.ItemArray.GetUpperBound(0))
				For iIndice = 0 To iMaxCount
					_sbStackTrace.Append(e.Row(iIndice) & "")
				Next iIndice
			Catch ex As System.Exception
				_sbStackTrace.Append("")
			End Try
			
			_sbStackTrace.AppendLine()
		End If
		
		' Errors are recorded whenever the handler is attached, which covers both TraceError and
		' TraceAll. _ErrorRow keeps only the most recent failing row.
		If e.Status = UpdateStatus.ErrorsOccurred Then
			_ErrorRow = e.Row
			_sbStackTrace.AppendLine(e.Status.ToString)
			_sbStackTrace.AppendLine(e.Command.CommandText)
		End If
	End Sub
	
	''' <summary>
	''' Detaching first keeps the handler attached at most once; a second AddHandler would make
	''' every row be logged twice. If p_ErrorOnly is True the level becomes TraceError, otherwise
	''' TraceAll.
	''' </summary>
	Public Overloads Overrides Sub SetTraceOn(ByVal p_ErrorOnly As Boolean)
		
		' Remplissage des stacktraces dans _sbStackTrace
		If _TraceLevel > eTraceLevel.TraceNone Then
			SetTraceOff()
		End If
		Try
			AddHandler SQLAdapter.RowUpdated, AddressOf OnRowUpdated
		Catch
			_TraceLevel = eTraceLevel.TraceNone
			Exit Sub
		End Try
		' IIf returns Object; with Option Strict Off, VB converts it back to the enum implicitly.
		_TraceLevel = IIf(p_ErrorOnly, eTraceLevel.TraceError, eTraceLevel.TraceAll)
	End Sub
	
	''' <summary>
	''' The handler is removed only while tracing is marked on, mirroring SetTraceOn, which attaches
	''' it only in that case. The level always ends at TraceNone.
	''' </summary>
	Public Overloads Overrides Sub SetTraceOff()
		' Supprime l'assignation des stactraces dans _sbStackTrace
		If _TraceLevel > eTraceLevel.TraceNone Then
			Try
				RemoveHandler SQLAdapter.RowUpdated, AddressOf OnRowUpdated
			Catch
			End Try
		End If
		_TraceLevel = eTraceLevel.TraceNone
	End Sub
	
	''' <summary>
	''' Returns True on success. On failure it returns False and sets _ErrorMsg: a SqlException is
	''' formatted by the connection's SetErrorMsg, and any other exception contributes its raw
	''' message.
	''' </summary>
	Public Overloads Overrides Function Fill(ByVal p_Dataset As System.Data.DataSet) As Boolean
		Dim myEnum As IDictionaryEnumerator
		
		_ErrorMsg = ""
		_ErrorRow = Nothing
		_sbStackTrace.Clear()
		
		SQLSelectCommand.CommandText = _SelectText
		
		' SqlClient requires a command on a connection with a pending local transaction to carry
		' that transaction. The transaction is cleared otherwise, so an earlier one is not reused.
		If _Connection.TransactionStarted Then
			SQLSelectCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
		Else
			SQLSelectCommand.Transaction = Nothing
		End If
		
		SQLSelectCommand.CommandTimeout = _TimeOut
		
		' Concatène les parameter dans le SelectQuery
		If _ValSelectParameters.Count > 0 Then
			' Values are matched by key against the command's parameter collection, so each key
			' must be an uppercased name added by AddSelectParameter. An unmatched key makes the
			' indexer throw here, outside the Try block.
			myEnum = _ValSelectParameters.GetEnumerator
			Do While myEnum.MoveNext
				SQLSelectCommand.Parameters(myEnum.Key).Value = myEnum.Value
			Loop
		End If
		
		Try
			SQLAdapter.Fill(p_Dataset)
			Fill = True
		Catch ex As System.Data.SqlClient.SqlException
			_ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
			Fill = False
		Catch exp As System.Exception
			_ErrorMsg = exp.Message
			Fill = False
		End Try
	End Function
	
	''' <summary>
	''' The adapter picks the insert, update or delete command for each row from its RowState. All
	''' three commands get the current texts, transaction and timeout first. A row that fails ends
	''' the call with False and the message in _ErrorMsg.
	''' </summary>
	Public Overloads Overrides Function Update(ByVal p_Dataset As System.Data.DataSet) As Boolean
		_ErrorMsg = ""
		_sbStackTrace.Clear()
		_ErrorRow = Nothing
		SQLUpdateCommand.CommandText = _UpdateText
		SQLInsertCommand.CommandText = _InsertText
		SQLDeleteCommand.CommandText = _DeleteText
		If _Connection.TransactionStarted Then
			SQLUpdateCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
			SQLInsertCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
			SQLDeleteCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
		Else
			SQLUpdateCommand.Transaction = Nothing
			SQLInsertCommand.Transaction = Nothing
			SQLDeleteCommand.Transaction = Nothing
		End If
		SQLUpdateCommand.CommandTimeout = _TimeOut
		SQLInsertCommand.CommandTimeout = _TimeOut
		SQLDeleteCommand.CommandTimeout = _TimeOut
		
		Try
			SQLAdapter.Update(p_Dataset)
			Update = True
		Catch ex As System.Data.SqlClient.SqlException
			_ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(ex)
			Update = False
		Catch exp As System.Exception
			_ErrorMsg = exp.Message
			Update = False
		End Try
	End Function
	
	''' <summary>
	''' The counter is incremented before use. If it is -1 before the first call, the first mapping
	''' gets source name "Table" and later ones get "Table1", "Table2", matching the names the
	''' adapter gives to successive result sets.
	''' </summary>
	Public Overrides Sub AddTableMappings(ByVal DatasetTable As String)
		Dim varBuffer As Object
		_IdxTableMappings = _IdxTableMappings + 1
		varBuffer = IIf(_IdxTableMappings = 0, "Table", "Table" & _IdxTableMappings.ToString)
		SQLAdapter.TableMappings.Add(DirectCast(varBuffer, String), DatasetTable)
	End Sub
	
	''' <summary>
	''' The name is trimmed and uppercased. It is also stored with an empty value in
	''' _ValSelectParameters, which Fill later copies into the parameter. Callers must therefore
	''' place values under the uppercased name.
	''' </summary>
	Public Overrides Sub AddSelectParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
		
		Dim NewParameter As Object
		NewParameter = New System.Data.SqlClient.SqlParameter
		CType(NewParameter, SqlParameter).ParameterName = UCase(Trim(Name))
		CType(NewParameter, SqlParameter).SqlDbType = claSQLConnection.SQLDataType(Type)
		CType(NewParameter, SqlParameter).SourceColumn = Trim(Column)
		CType(NewParameter, SqlParameter).SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
		SQLSelectCommand.Parameters.Add(CType(NewParameter, SqlParameter))
		_ValSelectParameters.Add(CType(NewParameter, SqlParameter).ParameterName, "")
	End Sub
	
	Public Overrides Sub AddUpdateParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
		Dim NewParameter As IDataParameter
		
		NewParameter = New System.Data.SqlClient.SqlParameter
		CType(NewParameter, SqlParameter).ParameterName = UCase(Trim(Name))
		CType(NewParameter, SqlParameter).SqlDbType = claSQLConnection.SQLDataType(Type)
		CType(NewParameter, SqlParameter).SourceColumn = Trim(Column)
		CType(NewParameter, SqlParameter).SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
		SQLUpdateCommand.Parameters.Add(CType(NewParameter, SqlParameter))
	End Sub
	
	Public Overrides Sub AddInsertParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
		Dim NewParameter As Object
		
		NewParameter = New System.Data.SqlClient.SqlParameter
		CType(NewParameter, SqlParameter).ParameterName = UCase(Trim(Name))
		CType(NewParameter, SqlParameter).SqlDbType = claSQLConnection.SQLDataType(Type)
		CType(NewParameter, SqlParameter).SourceColumn = Trim(Column)
		CType(NewParameter, SqlParameter).SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
		SQLInsertCommand.Parameters.Add(CType(NewParameter, SqlParameter))
	End Sub
	
	Public Overrides Sub AddDeleteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
		Dim NewParameter As IDbDataParameter
		
		NewParameter = New System.Data.SqlClient.SqlParameter
		CType(NewParameter, SqlParameter).ParameterName = UCase(Trim(Name))
		CType(NewParameter, SqlParameter).SqlDbType = claSQLConnection.SQLDataType(Type)
		CType(NewParameter, SqlParameter).SourceColumn = Trim(Column)
		CType(NewParameter, SqlParameter).SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
		SQLDeleteCommand.Parameters.Add(CType(NewParameter, SqlParameter))
	End Sub
	
	''' <summary>
	''' Two separate SqlParameter objects are created, because a SqlParameter can belong to only one
	''' parameter collection at a time.
	''' </summary>
	Public Overrides Sub AddWriteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
		AddInsertParameter(Name, Column, Type, Original)
		AddUpdateParameter(Name, Column, Type, Original)
	End Sub
	
	''' <summary>
	''' Where parameters are only stored here. BuildWriteCommands and BuildDeleteCommand each create
	''' their own SqlParameter from the same bag entries.
	''' </summary>
	Public Overrides Sub AddWhereParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
		Dim bagParameter As Object
		bagParameter = New claBagParameter
		CType(bagParameter, claBagParameter).Name = UCase(Trim(Name))
		CType(bagParameter, claBagParameter).type = Type
		CType(bagParameter, claBagParameter).Column = Trim(Column)
		CType(bagParameter, claBagParameter).Original = Original
		_BagWhereParameters.Add(CType(bagParameter, claBagParameter))
	End Sub
	
	''' <summary>
	''' Needs at least one table mapping; the first mapping's dataset table name serves as the SQL
	''' table name. Run it once, after all parameters are registered. It appends the where
	''' parameters to the update command, so a second run would read them as SET columns.
	''' </summary>
	Public Overrides Sub BuildWriteCommands()
		Dim CurIndex As Integer
		Dim bagParameter As claBagParameter
		Dim strSQL As StringBuilder
		Dim strWhere As StringBuilder
		Dim nextKey As IEnumerator
		Dim myParameter As SqlParameter
		Dim myCommand As SqlCommand
		
		If SQLAdapter.TableMappings.Count = 0 Then
			Exit Sub
		End If
		
		If SQLInsertCommand.Parameters.Count > 0 Then
			' Concatène les paramètres dans le SQLInsertCommand
			strSQL = New StringBuilder("INSERT INTO ")
			strSQL.Append(SQLAdapter.TableMappings(0).DataSetTable)
			
			myCommand = SQLInsertCommand
			strSQL.Append("")
			' Columns come from SourceColumn and values from ParameterName, in the same order. For
			' example, parameters P1 on column X and P2 on column Y give the column list X, Y and
			' the values P1, P2.
			strSQL.Append(myCommand.Parameters(0).SourceColumn)
			For CurIndex = 1 To myCommand.Parameters.Count - 1
				strSQL.Append("")
				strSQL.Append(myCommand.Parameters(CurIndex).SourceColumn)
			Next CurIndex
			
			strSQL.Append(") VALUES(")
			strSQL.Append(myCommand.Parameters(0).ParameterName)
			For CurIndex = 1 To myCommand.Parameters.Count - 1
				strSQL.Append("")
				strSQL.Append(myCommand.Parameters(CurIndex).ParameterName)
			Next CurIndex
			strSQL.Append(")")
			
			myCommand = Nothing
			InsertText = strSQL.ToString
		End If
		
		' The update text is built only when both SET parameters and where parameters exist;
		' otherwise UpdateText is left unchanged.
		If SQLUpdateCommand.Parameters.Count > 0 Then
			If _BagWhereParameters.Count > 0 Then
				strSQL = New StringBuilder
				strWhere = New StringBuilder
				' The loop bound is read before the where parameters are added below. The SET list
				' therefore holds only parameters from AddUpdateParameter or AddWriteParameter.
				For CurIndex = 0 To SQLUpdateCommand.Parameters.Count - 1
					If strSQL.Length = 0 Then
						strSQL.Append("")
						strSQL.Append(SQLUpdateCommand.Parameters(CurIndex).SourceColumn)
						strSQL.Append(" = ")
						strSQL.Append(SQLUpdateCommand.Parameters(CurIndex).ParameterName)
					Else
						strSQL.Append("")
						strSQL.Append(SQLUpdateCommand.Parameters(CurIndex).SourceColumn)
						strSQL.Append(" = ")
						strSQL.Append(SQLUpdateCommand.Parameters(CurIndex).ParameterName)
					End If
				Next CurIndex
				
				nextKey = _BagWhereParameters.GetEnumerator
				Do While nextKey.MoveNext
					bagParameter = CType(nextKey.Current, claBagParameter)
					' The first condition opens with WHERE and later ones are joined with AND. Bag
					' entries P1 on ID and P2 on SITE give " WHERE ID = P1 AND SITE = P2".
					If strWhere.Length = 0 Then
						strWhere.Append(" WHERE ")
						strWhere.Append(bagParameter.Column)
						strWhere.Append(" = ")
						strWhere.Append(bagParameter.Name)
					Else
						strWhere.Append(" AND ")
						strWhere.Append(bagParameter.Column)
						strWhere.Append(" = ")
						strWhere.Append(bagParameter.Name)
					End If
					
					myParameter = New System.Data.SqlClient.SqlParameter
					myParameter.ParameterName = bagParameter.Name
					myParameter.SqlDbType = claSQLConnection.SQLDataType(bagParameter.type)
					myParameter.SourceColumn = bagParameter.Column
					' With Original, the condition matches the row's values as loaded, so a row
					' whose key was edited in the dataset still finds its database row.
					myParameter.SourceVersion = CType(IIf(bagParameter.Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
					SQLUpdateCommand.Parameters.Add(myParameter)
				Loop
				
				UpdateText = "" & SQLAdapter.TableMappings(0).DataSetTable & strSQL.ToString & strWhere.ToString
			End If
		End If
	End Sub
	
	''' <summary>
	''' Uses only the where bag; nothing is built if the bag is empty or no table mapping exists.
	''' Each run appends a fresh copy of every where parameter to the delete command, so run it
	''' once.
	''' </summary>
	Public Overrides Sub BuildDeleteCommand()
		Dim bagParameter As claBagParameter
		Dim strSQL As StringBuilder
		Dim strWhere As StringBuilder
		Dim KeysList As IEnumerator
		Dim myParameter As SqlParameter
		
		If SQLAdapter.TableMappings.Count = 0 Then
			Exit Sub
		End If
		
		If _BagWhereParameters.Count > 0 Then
			strSQL = New StringBuilder
			strWhere = New StringBuilder
			KeysList = _BagWhereParameters.GetEnumerator
			Do While KeysList.MoveNext
				bagParameter = CType(KeysList.Current, claBagParameter)
				If strWhere.Length = 0 Then
					strWhere.Append(" WHERE ")
					strWhere.Append(bagParameter.Column)
					strWhere.Append(" = ")
					strWhere.Append(bagParameter.Name)
				Else
					strWhere.Append(" AND ")
					strWhere.Append(bagParameter.Column)
					strWhere.Append(" = ")
					strWhere.Append(bagParameter.Name)
				End If
				
				myParameter = New System.Data.SqlClient.SqlParameter
				myParameter.ParameterName = bagParameter.Name
				myParameter.SqlDbType = claSQLConnection.SQLDataType(bagParameter.type)
				myParameter.SourceColumn = bagParameter.Column
				myParameter.SourceVersion = CType(IIf(bagParameter.Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
				SQLDeleteCommand.Parameters.Add(myParameter)
			Loop
			
			DeleteText = "DELETE FROM " & SQLAdapter.TableMappings(0).DataSetTable & strSQL.ToString & strWhere.ToString
		End If
	End Sub
	
End Class
