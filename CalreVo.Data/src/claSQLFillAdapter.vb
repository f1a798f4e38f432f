Option Explicit On

Imports System
Imports System.Collections
Imports System.Data.Common
Imports System.Data.SqlClient

''' <summary>
''' Enables the populating of a DataSet from the values in contained in the datatable used by <see cref="claSQLFillAdapter">claSQLFillAdapter</see>.
''' </summary>
''' <remarks>
''' The Update method of <see cref="claSQLFillAdapter">claSQLFillAdapter</see> takes the inserted, updated, or deleted rows in the DataSet and executes the corresponding INSERT, UPDATE, or DELETE statements on the data source for each row based on the column mappings in the table.
''' When an UPDATE statement is executed, any @Name parameters within the command update the corresponding columns for the current row.
''' </remarks>
''' <example>
''' In the following example, the values from a DataSet are updated in the source.
''' <code>
''' Dim p_Connection As New claSQLConnection
''' 
''' p_Connection.ODBC = False
''' p_Connection.ConnectionString = InputBox("Connection String")
''' 
''' If p_Connection.OpenConnection() Then
'''
'''   Dim Adapter As New claSQLFillAdapter(p_Connection)
'''
'''   Adapter.SetSelect("Select * from personal where empresa = @empresa","Personal")
''' 
'''   Adapter.AddSelectParameter("@empresa", "EMPRESA", eDataType.SQLINTEGER)
'''
'''   If Adapter.Fill(dtsData)
'''     Adapter.SetInsert("Insert into EMPRESA(empresa, rut) values (@empresa, @rut)")
'''     Adapter.SetUpdate("update EMPRESA Set rut=@rut where empresa = @empresa")
'''     Adapter.SetDelete("update EMPRESA Set rut=@rut where empresa = @empresa")
'''
'''     Adapter.AddInsertParameter("@empresa","EMPRESA",eDataType.SQLINTEGER)
'''     Adapter.AddInsertParameter("@rut","RUT",eDataType.SQLCHAR)
'''
'''     Adapter.AddUpdateParameter("@rut","RUT",eDataType.SQLCHAR)
'''     Adapter.AddWhereParameter("@empresa","EMPRESA",eDataType.SQLINTEGER)
'''
'''     If Adapter.Update(dtsData)
'''        MsgBox("OK")
'''     else
'''        MsgBox(Adapter.ErrorMsg)
'''     end if
'''   end if
''' end if
''' 
'''  </code>
''' </example>
Public Class claSQLFillAdapter
   Inherits claDataAdapter

   Private _Adapter As New SqlDataAdapter
   Private _SelectCommand As New SqlCommand

   ''' <summary>
   ''' CommandTimeout is in seconds, so 900 allows 15 minutes.
   ''' </summary>
   Private _TimeOut As Integer = 900

   ''' <summary>
   ''' Initialize object claSQLFillAdapter.
   ''' </summary>
   ''' <param name="Connection">A claSQLConnection object with valid connection to a server.</param>
   Public Sub New(ByVal Connection As claSQLConnection)
      MyBase.New(Connection)
      _SelectCommand.Connection = Connection.SQLConnection
      ' The adapter holds this same command object, so the text, transaction and parameter values
      ' that Fill sets on _SelectCommand are what the adapter runs.
      _Adapter.SelectCommand = _SelectCommand
      _Connection = Connection
   End Sub

   ''' <summary>
   ''' Add or refresh rows in the DataSet from the contents of the table base in the object claDataTable.
   ''' </summary>
   ''' <param name="p_Dataset">A DataSet to fill with records and, if necessary, schema.</param>
   ''' <returns>True if successful or else returns False.</returns>
   ''' <remarks>The Fill method retrieves rows from the data source using the SELECT statement.</remarks> 
   ''' <example>
   ''' In the following example, the values from a table are filled in a DataSet.
   ''' <code>
   ''' Dim p_Connection As New claSQLConnection
   ''' 
   ''' p_Connection.ODBC = False
   ''' p_Connection.ConnectionString = InputBox("Connection String")
   ''' 
   ''' If p_Connection.OpenConnection() Then
   '''
   '''   Dim Adapter As New claSQLFillAdapter(p_Connection)
   '''
   '''   Adapter.SetSelect("Select * from personal where empresa = 45", "Personal")
   ''' 
   '''   If Adapter.Fill(dtsData) then
   '''      MsgBox("OK")
   '''   end if
   ''' end if
   ''' 
   '''  </code>
   ''' </example>
   Public Overrides Function Fill(ByVal p_Dataset As DataSet) As Boolean
      Dim enumParameter As IEnumerator

      ' The error state is reset so a failure from a previous call is not reported after this one.
      _ErrorMsg = ""
      _sbStackTrace.Clear()
      _ErrorRow = Nothing

      ' The text is copied on every call so a SetSelect made after construction takes effect.
      _SelectCommand.CommandText = _SelectText

      ' A command on a connection with an open local transaction must carry that transaction or
      ' SqlClient refuses to run it. Clearing it otherwise drops a transaction left from an
      ' earlier call.
      If _Connection.TransactionStarted Then
         _SelectCommand.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
      Else
         _SelectCommand.Transaction = Nothing
      End If

      _SelectCommand.CommandTimeout = _TimeOut

      If _ValSelectParameters.Count > 0 Then
         enumParameter = _ValSelectParameters.GetEnumerator()

         While enumParameter.MoveNext()
            ' Every key must already be a parameter of _SelectCommand, which AddSelectParameter
            ' ensures. This loop runs outside the Try, so a failure here reaches the caller
            ' instead of ErrorMsg.
            _SelectCommand.Parameters(CType(enumParameter, IDictionaryEnumerator).Key).Value = CType(enumParameter, IDictionaryEnumerator).Value
         End While
      End If

      Try
         ' If the connection is closed, Fill opens it and closes it again afterwards. An open
         ' connection is left open.
         _Adapter.Fill(p_Dataset)

         Return True

      Catch Err As SqlException
         _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(Err)

         Return False
      Catch Err As Exception
         _ErrorMsg = Err.Message

         Return False
      End Try
   End Function

   ''' <summary>
   ''' Add a relationship between the table own and DataSetTable
   ''' </summary>
   Public Overrides Sub AddTableMappings(ByVal DatasetTable As String)
      Dim strTableType As IConvertible

      ' The index is raised before the test, so "Table" is used only when it is 0 after the
      ' increment. Each later call maps the next result set: Table1, Table2 and so on, matching
      ' the names SqlDataAdapter gives to successive result sets.
      _IdxTableMappings += 1

      strTableType = IIf(_IdxTableMappings = 0, "Table", "Table" + _IdxTableMappings.ToString)

      _Adapter.TableMappings.Add(strTableType, DatasetTable)
   End Sub

   ''' <summary>
   ''' Adds a parameter to the Parameters collection in the SELECT statement selected.
   ''' </summary>
   ''' <param name="Name">You can use this name to refer to the parameter in the sql-expression.</param>
   ''' <param name="Column">The name of the source column.</param>
   ''' <param name="Type">Specifies the data type of a field, property, or Parameter object.</param>
   ''' <param name="Original">TRUE for original value in PARAMETER ROW.</param>
   ''' <see cref="AddUpdateParameter"/>
   ''' <see cref="AddDeleteParameter"/>
   Public Overrides Sub AddSelectParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
      Dim vdPar As System.Data.IDbDataParameter

      vdPar = New SqlParameter
      CType(vdPar, SqlParameter).ParameterName = Name
      CType(vdPar, SqlParameter).SqlDbType = claSQLConnection.SQLDataType(Type)
      CType(vdPar, SqlParameter).SourceColumn = Column
      CType(vdPar, SqlParameter).SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
      _SelectCommand.Parameters.Add(CType(vdPar, SqlParameter))
      ' The value starts empty and is copied into the parameter on each Fill.
      _ValSelectParameters.Add(CType(vdPar, SqlParameter).ParameterName, vbNullString)
   End Sub
End Class
