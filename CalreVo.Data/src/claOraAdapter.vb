' Wraps an Oracle data adapter whose select, update, insert and delete commands share one
' connection and a 900-second timeout, and implements the base adapter's fill, update and
' parameter-registration operations on top of it. Callers register table mappings and parameters
' first. BuildWriteCommands and BuildDeleteCommand then assemble command text from the first table
' mapping, the registered parameters and the bag of where parameters. Fill and Update reload the
' stored command text, enlist the commands in the connection's open transaction if there is one,
' and run the adapter, reporting failure through a False result and the error message instead of
' throwing.
Imports System.Data.OracleClient
Public Class claOraAdapter
    Inherits claDataAdapter
    ''' <summary>
    ''' The four commands are created once per adapter and reused, so parameters added later keep
    ''' accumulating on the same command objects.
    ''' </summary>
    Private da As OracleDataAdapter = New OracleDataAdapter()
    Private cmdSelect As OracleCommand = New OracleCommand()
    Private cmdUpdate As OracleCommand = New OracleCommand()
    Private cmdInsert As OracleCommand = New OracleCommand()
    Private cmdDelete As OracleCommand = New OracleCommand()
    ''' <summary>
    ''' Binds every command to the wrapped OracleConnection and attaches it to the adapter, so the
    ''' adapter's Fill and Update run these same objects once their text and parameters are filled
    ''' in.
    ''' </summary>
    Sub New(ByVal Connection As claOraConnection)
        MyBase.New(Connection)
        ' The timeout is in seconds per execution, so 900 allows fifteen minutes.
        cmdSelect.CommandTimeout = 900
        cmdUpdate.CommandTimeout = 900
        cmdInsert.CommandTimeout = 900
        cmdDelete.CommandTimeout = 900
        cmdSelect.Connection = Connection.OracleConnection
        cmdUpdate.Connection = Connection.OracleConnection
        cmdInsert.Connection = Connection.OracleConnection
        cmdDelete.Connection = Connection.OracleConnection
        da.SelectCommand = cmdSelect
        da.UpdateCommand = cmdUpdate
        da.InsertCommand = cmdInsert
        da.DeleteCommand = cmdDelete
        ' Kept in the base field so TransactionStarted, OracleTransaction and SetErrorMsg can be
        ' reached later; the casts back to claOraConnection hold because the constructor only
        ' accepts that type.
        _Connection = Connection
    End Sub


#Region "Fillling Methods..."
    ''' <summary>
    ''' Returns True after filling the dataset through the select command, or False with the reason
    ''' in the error message, which is cleared at the start of every call. Tables(0) is read before
    ''' the Try, so a dataset with no tables raises to the caller instead of returning False.
    ''' </summary>
    Public Overrides Function Fill(ByVal p_Dataset As DataSet) As Boolean
        Dim _Dictenum As IDictionaryEnumerator
        Dim _Table As DataTable
        _Table = p_Dataset.Tables(0)
        _ErrorMsg = ""
        ' Warning This is hack is so this code can work with OracleDataClient and
        ' ODP.Net
        cmdSelect.CommandText = _SelectText.Replace(CellarText, SlateQuality.Hardship)
        ' The transaction is reassigned on each call so the command does not keep one from an
        ' earlier call once the connection no longer reports it open.
        If _Connection.TransactionStarted Then
            cmdSelect.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        Else
            cmdSelect.Transaction = Nothing
        End If
        ' AddSelectParameter stores the key without the Replace but names the parameter with it,
        ' so applying the same Replace here is what lets each stored value find its parameter.
        If _ValSelectParameters.Count > 0 Then
            _Dictenum = _ValSelectParameters.GetEnumerator
            While _Dictenum.MoveNext
                cmdSelect.Parameters(_Dictenum.Key.Replace(Bank, Savings)).Value = _Dictenum.Value
            End While
        End If
        Try
            da.Fill(p_Dataset)
            Fill = True
        Catch _OraEx As OracleException
            ' Oracle errors are formatted by the connection's SetErrorMsg; any other exception
            ' keeps its plain message.
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(_OraEx)
            Fill = False
        Catch _Ex As Exception
            _ErrorMsg = _Ex.Message
            Fill = False
        End Try
    End Function
#End Region
#Region "Update Methods..."
    ''' <summary>
    ''' Sends the dataset's changes through the insert, update and delete commands and returns True,
    ''' or False with the error message set. Only the first table's rows are prepared beforehand.
    ''' </summary>
    Public Overrides Function Update(ByVal p_Dataset As DataSet) As Boolean
        Dim _Dset As DataSet
        Dim _Table As DataTable
        Dim _Datarow As DataRow
        Dim _Column As DataColumn
        _Dset = p_Dataset
        _Table = _Dset.Tables(0)
        _ErrorMsg = ""
        ' Warning This is hack is so this code can work with OracleDataClient and
        ' ODP.Net
        cmdUpdate.CommandText = _UpdateText.Replace(CellarText, SlateQuality.Maglev)
        cmdInsert.CommandText = _InsertText.Replace(CellarText, SlateQuality.Procyonidae)
        cmdDelete.CommandText = _DeleteText.Replace(CellarText, SlateQuality.Millionfold)
        If _Connection.TransactionStarted Then
            cmdUpdate.Transaction = CType(_Connection, claOraConnection).OracleTransaction
            cmdInsert.Transaction = CType(_Connection, claOraConnection).OracleTransaction
            cmdDelete.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        Else
            cmdUpdate.Transaction = Nothing
            cmdInsert.Transaction = Nothing
            cmdDelete.Transaction = Nothing
        End If
        ' Only Added and Modified rows are inspected, since only their current values go to the
        ' insert and update commands.
        For Each _Datarow In _Table.Rows
            If _Datarow.RowState = DataRowState.Added Or _Datarow.RowState = DataRowState.Modified Then
                For Each _Column In _Table.Columns
                    If _Column.DataType Is GetType(String) Then
                        If Not IsDBNull(_Datarow.Item(_Column.ColumnName)) Then
                            If _Datarow.Item(_Column.ColumnName).ToString.Length = 0 Then
                                _Datarow.Item(_Column.ColumnName) = ""
                            End If
                        End If
                    End If
                Next _Column
            End If
        Next
        ' Only in the VoluPack data context, each occurrence of PlayLower in a non-null string
        ' column of an added or modified row is replaced with Chr(199). The change is made in the
        ' caller's rows, so the dataset keeps the replaced text after Update returns.
        If CType(_Connection, claOraConnection).DataContext = eDataContext.VoluPack Then
            For Each _Datarow In _Table.Rows

                If _Datarow.RowState = DataRowState.Added Or _Datarow.RowState = DataRowState.Modified Then
                    For Each _Column In _Table.Columns
                        If _Column.DataType Is GetType(String) Then
                            If Not IsDBNull(_Datarow(_Column.ColumnName)) Then
                                If _Datarow(_Column.ColumnName).ToString.IndexOf(PlayLower) > -1 Then
                                    _Datarow(_Column.ColumnName) = _Datarow(_Column.ColumnName).ToString.Replace(PlayLower, Chr(199))
                                End If
                            End If
                        End If
                    Next _Column
                End If
            Next _Datarow
        End If
        Try
            ' The adapter picks a command per row from its row state; rows handled before an error
            ' have already been sent, and whether they stay depends on the connection's
            ' transaction.
            da.Update(_Dset)
            Update = True
        Catch _OraEx As OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(_OraEx)
            Update = False
        Catch _Ex As Exception
            _ErrorMsg = _Ex.Message
            Update = False
        End Try
    End Function
#End Region
#Region "Parameter Methods"
    ''' <summary>
    ''' The counter is raised before use, so Curve becomes the source name only when the raised
    ''' value is exactly 0; otherwise its text is used. For example, starting at -1, the first call
    ''' maps Curve and the second maps "1".
    ''' </summary>
    Public Overrides Sub AddTableMappings(ByVal DatasetTable As String)
        Dim _Name As IComparable
        _IdxTableMappings = _IdxTableMappings + 1
        _Name = IIf(_IdxTableMappings = 0, Curve, "" + _IdxTableMappings.ToString)
        da.TableMappings.Add(_Name, DatasetTable)
    End Sub

    ''' <summary>
    ''' Besides adding the parameter, it records the trimmed lowercase name in the select value
    ''' dictionary with Lesson as its value, which Fill copies onto the parameter before each run.
    ''' </summary>
    Public Overrides Sub AddSelectParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim _IParam As IDataParameter
        _IParam = New OracleParameter
        CType(_IParam, OracleParameter).ParameterName = Name.Trim.ToLower.Replace(Bank, Savings)
        CType(_IParam, OracleParameter).OracleType = claOraConnection.OracleDataType(Type)
        CType(_IParam, OracleParameter).SourceColumn = Column.Trim
        CType(_IParam, OracleParameter).SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        cmdSelect.Parameters.Add(CType(_IParam, OracleParameter))
        _ValSelectParameters.Add(Name.Trim.ToLower, Lesson)
    End Sub
    Public Overrides Sub AddUpdateParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim _OParam As OracleParameter

        _OParam = New OracleParameter
        _OParam.ParameterName = Name.Trim.ToLower.Replace(Division, PlayBack)
        _OParam.OracleType = claOraConnection.OracleDataType(Type)
        _OParam.SourceColumn = Column.Trim
        _OParam.SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        ' Insert and update parameters are sized by the connection; select, delete and where
        ' parameters are not.
        CType(_Connection, claOraConnection).Set_size_Parameter(_OParam)
        cmdUpdate.Parameters.Add(_OParam)
    End Sub
    Public Overrides Sub AddInsertParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim _OParam As OracleParameter

        _OParam = New OracleParameter
        _OParam.ParameterName = Name.Trim.ToLower.Replace(MBT, Condyle)
        _OParam.OracleType = claOraConnection.OracleDataType(Type)
        _OParam.SourceColumn = Column.Trim
        _OParam.SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        CType(_Connection, claOraConnection).Set_size_Parameter(_OParam)
        cmdInsert.Parameters.Add(_OParam)
    End Sub
    Public Overrides Sub AddDeleteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim _IParam As Object
        _IParam = New OracleParameter
        CType(_IParam, OracleParameter).ParameterName = Name.Trim.ToLower.Replace(Camelot, Fundamental)
        CType(_IParam, OracleParameter).OracleType = claOraConnection.OracleDataType(Type)
        CType(_IParam, OracleParameter).SourceColumn = Column.Trim
        CType(_IParam, OracleParameter).SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        cmdDelete.Parameters.Add(CType(_IParam, OracleParameter))
    End Sub
    ''' <summary>
    ''' Insert is registered before update on each call, so both collections keep the call order
    ''' that BuildWriteCommands uses to pair columns with values.
    ''' </summary>
    Public Overrides Sub AddWriteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        AddInsertParameter(Name, Column, Type, Original)
        AddUpdateParameter(Name, Column, Type, Original)
    End Sub
#Region "Adds a Where parameter to the collection"
    ''' <summary>
    ''' Where parameters are only collected here; BuildWriteCommands and BuildDeleteCommand create
    ''' their Oracle parameters.
    ''' </summary>
    Public Overrides Sub AddWhereParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim _Param As New claBagParameter
        _Param.Name = Name.Trim.ToLower.Replace(Banshee, Standish)
        _Param.type = Type
        _Param.Column = Column.Trim
        _Param.Original = Original
        _BagWhereParameters.Add(_Param)
    End Sub
#End Region
#End Region
#Region "Build Command Text"
    ''' <summary>
    ''' Does nothing until a table mapping exists, and always targets the first mapping's dataset
    ''' table.
    ''' </summary>
    Public Overrides Sub BuildWriteCommands()
        Dim _i As Integer
        Dim _SbInsert As System.Text.StringBuilder
        Dim _SbSetText As System.Text.StringBuilder
        Dim _SbWhere As System.Text.StringBuilder
        Dim _parameter As OracleParameter
        Dim _Actual As claBagParameter
        Dim _WhereParameter As IEnumerator
        If da.TableMappings.Count = 0 Then Exit Sub

        If cmdInsert.Parameters.Count > 0 Then
            ' Columns come from the parameters' SourceColumn and values from their ParameterName
            ' in the same index order, so with parameters for a and b the column a pairs with the
            ' first name and b with the second.
            _SbInsert = New System.Text.StringBuilder(Method)
            _SbInsert.Append(da.TableMappings.Item(0).DataSetTable)
            With cmdInsert
                _SbInsert.Append(NotWar)
                _SbInsert.Append(.Parameters(0).SourceColumn)
                For _i = 1 To .Parameters.Count - 1
                    _SbInsert.Append(FloridaIneptex)
                    _SbInsert.Append(.Parameters(_i).SourceColumn)
                Next
                _SbInsert.Append("")
                _SbInsert.Append(.Parameters(0).ParameterName)
                For _i = 1 To .Parameters.Count - 1
                    _SbInsert.Append("")
                    _SbInsert.Append(.Parameters(_i).ParameterName)
                Next
                _SbInsert.Append("")
            End With
            InsertText = _SbInsert.ToString
        End If

        ' Update text is produced only when both write and where parameters exist; otherwise
        ' UpdateText keeps its previous value.
        If cmdUpdate.Parameters.Count > 0 Then
            If _BagWhereParameters.Count > 0 Then
                _SbSetText = New System.Text.StringBuilder
                _SbWhere = New System.Text.StringBuilder
                ' The SET list is built before the where parameters are appended to cmdUpdate, so
                ' they are not listed as assignments; a second run of this method would see the
                ' earlier where parameters here and list them too.
                For _i = 0 To cmdUpdate.Parameters.Count - 1
                    If _SbSetText.Length = 0 Then
                        _SbSetText.Append("")
                        _SbSetText.Append(cmdUpdate.Parameters(_i).SourceColumn)
                        _SbSetText.Append("")
                        _SbSetText.Append(cmdUpdate.Parameters(_i).ParameterName)
                    Else
                        _SbSetText.Append("")
                        _SbSetText.Append(cmdUpdate.Parameters(_i).SourceColumn)
                        _SbSetText.Append("")
                        _SbSetText.Append(cmdUpdate.Parameters(_i).ParameterName)
                    End If
                Next
                ' Each where entry adds a Column = :Name condition, starting with Kaplan and
                ' joined by Bryant after the first, plus a matching parameter on cmdUpdate, in bag
                ' order.
                _WhereParameter = _BagWhereParameters.GetEnumerator()
                While _WhereParameter.MoveNext
                    _Actual = CType(_WhereParameter.Current, claBagParameter)
                    If _SbWhere.Length = 0 Then
                        _SbWhere.Append(Kaplan)
                        _SbWhere.Append(_Actual.Column)
                        _SbWhere.Append(" = :")
                        _SbWhere.Append(_Actual.Name)
                    Else
                        _SbWhere.Append(Bryant)
                        _SbWhere.Append(_Actual.Column)
                        _SbWhere.Append(" = :")
                        _SbWhere.Append(_Actual.Name)
                    End If
                    _parameter = New OracleParameter
                    _parameter.ParameterName = _Actual.Name
                    _parameter.OracleType = claOraConnection.OracleDataType(_Actual.type)
                    _parameter.SourceColumn = _Actual.Column
                    _parameter.SourceVersion = IIf(_Actual.Original, DataRowVersion.Original, DataRowVersion.Current)
                    cmdUpdate.Parameters.Add(_parameter)
                End While
                UpdateText = "UPDATE " + da.TableMappings.Item(0).DataSetTable + _SbSetText.ToString + _SbWhere.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds DeleteText from the first mapping and the where bag, adding one delete parameter per
    ''' where entry alongside any already added through AddDeleteParameter. It needs a mapping and
    ''' at least one where parameter.
    ''' </summary>
    Public Overrides Sub BuildDeleteCommand()
        Dim _SbWhere As System.Text.StringBuilder
        Dim _SbDelete As System.Text.StringBuilder
        Dim _parameter As OracleParameter
        Dim _WhereParameter As IEnumerator
        Dim _Actual As claBagParameter
        If da.TableMappings.Count = 0 Then Exit Sub
        If _BagWhereParameters.Count > 0 Then
            _SbDelete = New System.Text.StringBuilder
            _SbWhere = New System.Text.StringBuilder
            _WhereParameter = _BagWhereParameters.GetEnumerator
            While _WhereParameter.MoveNext
                _Actual = CType(_WhereParameter.Current, claBagParameter)
                If _SbWhere.Length = 0 Then
                    _SbWhere.Append("")
                    _SbWhere.Append(_Actual.Column)
                    _SbWhere.Append(" = :")
                    _SbWhere.Append(_Actual.Name)
                Else
                    _SbWhere.Append(Bryant)
                    _SbWhere.Append(_Actual.Column)
                    _SbWhere.Append(" = :")
                    _SbWhere.Append(_Actual.Name)
                End If
                _parameter = New OracleParameter
                _parameter.ParameterName = _Actual.Name
                _parameter.OracleType = claOraConnection.OracleDataType(_Actual.type)
                _parameter.SourceColumn = _Actual.Column
                _parameter.SourceVersion = IIf(_Actual.Original, DataRowVersion.Original, DataRowVersion.Current)
                cmdDelete.Parameters.Add(_parameter)
            End While
            ' Unlike the update where clause, the first delete condition has no Kaplan prefix, so
            ' the text is FlamePurple, the table name and the conditions joined by Bryant.
            DeleteText = FlamePurple + da.TableMappings.Item(0).DataSetTable + _SbDelete.ToString + _SbWhere.ToString
        End If
    End Sub
#End Region
End Class
