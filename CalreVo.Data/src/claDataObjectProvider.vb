''' <summary>
''' Builds engine-specific data access objects (connections, readers, commands and adapters) for SQL
''' Server, Oracle, Informix and MySQL, choosing each class from the DataEngine and DriverName of
''' the provider's current connection. A connection has to be in place first, either through the
''' constructor or through NewDataConnection, because every NewData* factory and the engine-aware
''' SQLvalue_* helpers read _DataConnection directly. SQL Server and the default Oracle driver
''' classes are created with New. Informix, MySQL and the alternate Oracle driver are created by
''' reflection through MyAssemblyLoad, which loads an assembly file from the application base
''' directory, caches it and its types in _Assembly and _Types, and instantiates a class found by
''' case-insensitive full name. Load and creation failures are reported in message boxes, and the
''' method returns Nothing instead of throwing.
''' </summary>
Public Class claDataObjectProvider
    '******************************************************************
    'DataConnection
    Protected _DataConnection As claDataConnection

    Public Const ctOracleDriver_ODP As String = "odp"

    ''' <summary>
    ''' Relative path of the assembly MyAssemblyLoad last tried to load. It is rebuilt on each load
    ''' attempt and appears in the messages shown when a class is missing or cannot be created.
    ''' </summary>
    Private _AssemblyPath As String = claSQLReader.Ⴐ(21, 871964956, 0)
    ''' <summary>
    ''' Cached assembly. It stays Nothing until a reflective load succeeds. Once it is set, later
    ''' MyAssemblyLoad calls reuse it and _Types without loading again, whatever assembly name they
    ''' pass.
    ''' </summary>
    Private _Assembly As System.Reflection.Assembly
    ''' <summary>
    ''' Types of _Assembly, filled only after a successful load and scanned by full name in
    ''' MyAssemblyLoad.
    ''' </summary>
    Private _Types As Type()

    'others
    Public Sub New()

        ' With no connection, NewDataConnection must run before any NewData* method,
        ' SQLvalue_Date, SQLvalue_DateTime or SQLvalue_String, since those dereference
        ' _DataConnection.
        _DataConnection = Nothing
        _Assembly = Nothing

    End Sub

    ''' <summary>
    ''' Adopts an existing connection. _Assembly stays Nothing, so the first reflective creation
    ''' loads the assembly on demand.
    ''' </summary>
    Public Sub New(ByVal p_DataConnection As claDataConnection)
        _DataConnection = p_DataConnection
    End Sub

    Protected Property DataConnection() As claDataConnection
        Get

            Return _DataConnection

        End Get
        Set(ByVal p_DataConnection As claDataConnection)

            _DataConnection = p_DataConnection

        End Set
    End Property

    Public Function NewDataConnection(ByVal p_DataEngine As eDataEngine) As claDataConnection

        ' Passes a fixed default driver name, which the two-argument overload stores on the new
        ' connection.
        Return Me.NewDataConnection(p_DataEngine, claSQLReader.Ⴐ(0, 871964952, 4))

    End Function

    Public Function NewDataConnection(ByVal p_DataEngine As eDataEngine, ByVal p_DriverName As String) As claDataConnection

        ' Kept so that a failed reflective creation restores the earlier connection instead of
        ' leaving the provider with none.
        Dim x_PreviousConnection As claDataConnection = _DataConnection

        If (p_DataEngine = eDataEngine.SQLServer) Then

            _DataConnection = New claSQLConnection()

        ElseIf (p_DataEngine = eDataEngine.Oracle) Then

            If (p_DriverName = claSQLReader.Ⴐ(26, 871967109, 6)) Then
                ' Alternate Oracle driver. Passing Nothing as the connection makes MyAssemblyLoad
                ' use the parameterless constructor. During this call _DataConnection still holds
                ' the previous connection.
                _DataConnection = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(5, 19, 987046864, "¿"c), claSQLReader.Ⴐ(5, 871967114, 3), Nothing), claDataConnection)
            Else
                _DataConnection = New claOraConnection()
            End If

        ElseIf (p_DataEngine = eDataEngine.Informix) Then

            _DataConnection = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(1, 21, 987046866, "½"c), claSQLReader.Ⴐ(25, 871967105, 8), Nothing), claDataConnection)

        ElseIf (p_DataEngine = eDataEngine.MySQL) Then

            _DataConnection = CType(MyAssemblyLoad(claSQLReader.Ⴐ(5, 871967121, 7), claSQLReader.Ⴐ(12, 871967117, 4), Nothing), claDataConnection)

        Else

            ' An unknown engine returns Nothing before any assignment, so the current connection
            ' is left unchanged.
            Return Nothing

        End If

        ' MyAssemblyLoad returns Nothing on a missing file, a failed load, a missing class or a
        ' failed constructor, and CType of Nothing stays Nothing, so all those cases end up here.
        If _DataConnection Is Nothing Then
            _DataConnection = x_PreviousConnection
            Return Nothing
        End If

        ' Stored so that the later reader, command and adapter factories compare the same
        ' DriverName and pick the matching Oracle implementation.
        _DataConnection.DriverName = p_DriverName

        Return _DataConnection

    End Function

    ''' <summary>
    ''' The reader class is chosen by the current connection's engine, and the connection is passed
    ''' to its constructor. An unrecognised engine yields Nothing.
    ''' </summary>
    Public Function NewDataReader() As claDataReader

        ' Declared without a type, so it is Object. Both directly created and reflected instances
        ' fit here, and the final TryCast turns it back into claDataReader.
        Dim x_DataReader

        If (_DataConnection.DataEngine = eDataEngine.SQLServer) Then

            x_DataReader = New claSQLReader(CType(_DataConnection, claSQLConnection))

        ElseIf (_DataConnection.DataEngine = eDataEngine.Oracle) Then

            If (_DataConnection.DriverName = claSQLReader.Ⴐ(0, 871967108, 7)) Then
                ' The reflective path passes _DataConnection as the single constructor argument.
                ' Unless the object name equals the one name MyAssemblyLoad exempts, that call
                ' first requires _DataConnection to be set and IsReady.
                x_DataReader = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(4, 26, 987046865, "Ó"c), claSQLReader.Ⴐ(12, 871967130, 4), _DataConnection), claDataReader)
            Else
                x_DataReader = New claOraReader(CType(_DataConnection, claOraConnection))
            End If

        ElseIf (_DataConnection.DataEngine = eDataEngine.Informix) Then

            x_DataReader = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(2, 19, 987046865, "G"c), claSQLReader.Ⴐ(29, 871967128, 6), _DataConnection), claDataReader)

        ElseIf (_DataConnection.DataEngine = eDataEngine.MySQL) Then

            x_DataReader = CType(MyAssemblyLoad(claSQLReader.Ⴐ(7, 871967125, 3), claSQLReader.Ⴐ(31, 871967135, 1), _DataConnection), claDataReader)

        Else

            x_DataReader = Nothing

        End If

        Return TryCast(x_DataReader, claDataReader)

    End Function

    ''' <summary>
    ''' Follows the same engine and driver selection as NewDataReader, producing a command bound to
    ''' the current connection.
    ''' </summary>
    Public Function NewDataCommand() As claDataCommand

        Dim x_DataCommand

        If (_DataConnection.DataEngine = eDataEngine.SQLServer) Then

            x_DataCommand = New claSQLCommand(CType(_DataConnection, claSQLConnection))

        ElseIf (_DataConnection.DataEngine = eDataEngine.Oracle) Then

            If (_DataConnection.DriverName = claSQLReader.Ⴐ(12, 871967110, 5)) Then
                x_DataCommand = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(6, 24, 987046867, "%"c), My.MyApplication.Ⴀ(2, 12, 987046859, "q"c), _DataConnection), claDataCommand)
            Else
                x_DataCommand = New claOraCommand(CType(_DataConnection, claOraConnection))
            End If

        ElseIf (_DataConnection.DataEngine = eDataEngine.Informix) Then

            x_DataCommand = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(4, 20, 987046871, ChrW(29)), My.MyApplication.Ⴀ(0, 6, 987046857, "D"c), _DataConnection), claDataCommand)

        ElseIf (_DataConnection.DataEngine = eDataEngine.MySQL) Then

            x_DataCommand = CType(MyAssemblyLoad(claSQLReader.Ⴐ(13, 871967124, 2), My.MyApplication.Ⴀ(0, 23, 987046857, "È"c), _DataConnection), claDataCommand)

        Else

            x_DataCommand = Nothing

        End If

        Return TryCast(x_DataCommand, claDataCommand)

    End Function

    ''' <summary>
    ''' Follows the same selection pattern, producing the adapter used for reading and writing.
    ''' NewGenericDataAdapter and NewGenericFillAdapter both build on it.
    ''' </summary>
    Public Function NewDataAdapter() As claDataAdapter

        Dim x_DataAdapter

        If (Me._DataConnection.DataEngine = eDataEngine.SQLServer) Then

            x_DataAdapter = New claSQLAdapter(CType(_DataConnection, claSQLConnection))

        ElseIf (Me._DataConnection.DataEngine = eDataEngine.Oracle) Then

            If (_DataConnection.DriverName = claSQLReader.Ⴐ(10, 871967107, 0)) Then
                x_DataAdapter = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(6, 5, 987046867, ")"c), claSQLReader.Ⴐ(10, 871967139, 4), _DataConnection), claDataAdapter)
            Else
                x_DataAdapter = New claOraAdapter(CType(_DataConnection, claOraConnection))
            End If

        ElseIf (_DataConnection.DataEngine = eDataEngine.Informix) Then

            x_DataAdapter = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(8, 14, 987046875, "¢"c), claSQLReader.Ⴐ(24, 871967141, 2), _DataConnection), claDataAdapter)

        ElseIf (_DataConnection.DataEngine = eDataEngine.MySQL) Then

            x_DataAdapter = CType(MyAssemblyLoad(claSQLReader.Ⴐ(17, 871967125, 3), claSQLReader.Ⴐ(4, 871967151, 8), _DataConnection), claDataAdapter)

        Else

            x_DataAdapter = Nothing

        End If

        Return TryCast(x_DataAdapter, claDataAdapter)

    End Function

    ''' <summary>
    ''' SQL Server gets a separate fill adapter class. The default Oracle driver falls back to
    ''' claOraAdapter, the same class NewDataAdapter returns, while the reflective engines request
    ''' their own object names.
    ''' </summary>
    Public Function NewFillAdapter() As claDataAdapter

        Dim x_DataAdapter

        If (Me._DataConnection.DataEngine = eDataEngine.SQLServer) Then

            x_DataAdapter = New claSQLFillAdapter(CType(_DataConnection, claSQLConnection))

        ElseIf (Me._DataConnection.DataEngine = eDataEngine.Oracle) Then

            If (_DataConnection.DriverName = claSQLReader.Ⴐ(13, 871967111, 4)) Then
                x_DataAdapter = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(6, 7, 987046867, ChrW(145)), claSQLReader.Ⴐ(2, 871967138, 5), _DataConnection), claDataAdapter)
            Else
                x_DataAdapter = New claOraAdapter(CType(_DataConnection, claOraConnection))
            End If

        ElseIf Me._DataConnection.DataEngine = eDataEngine.Informix Then

            x_DataAdapter = CType(MyAssemblyLoad(My.MyApplication.Ⴀ(2, 5, 987046865, "n"c), claSQLReader.Ⴐ(2, 871967140, 3), _DataConnection), claDataAdapter)

        ElseIf _DataConnection.DataEngine = eDataEngine.MySQL Then

            x_DataAdapter = CType(MyAssemblyLoad(claSQLReader.Ⴐ(31, 871967125, 3), claSQLReader.Ⴐ(28, 871967141, 2), _DataConnection), claDataAdapter)

        Else

            x_DataAdapter = Nothing

        End If

        Return TryCast(x_DataAdapter, claDataAdapter)

    End Function

    ''' <summary>
    ''' Builds a write-capable adapter for p_Table. Primary key columns become insert and WHERE
    ''' parameters, and the other columns become write parameters unless their name starts with a
    ''' fixed prefix. For example, with key {Id} and columns Id and Name, Id gets insert and WHERE
    ''' parameters and Name gets a write parameter.
    ''' </summary>
    Public Function NewGenericDataAdapter(ByRef p_Table As DataTable) As claDataAdapter

        Dim x_DataColumn As DataColumn
        Dim x_DataColumnNames As New List(Of String)
        Dim x_DataColumnsKey_Count As Integer
        Dim x_DataAdapter

        ' DataTable.PrimaryKey is an empty array when no key is set, so UBound is -1 and the loop
        ' never runs. In that case no column receives a WHERE parameter.
        For x_DataColumnsKey_Count = 0 To UBound(p_Table.PrimaryKey)

            x_DataColumnNames.Add(p_Table.PrimaryKey(x_DataColumnsKey_Count).ColumnName)

        Next

        x_DataAdapter = Me.NewDataAdapter()

        If (x_DataAdapter Is Nothing) Then

            ' Exit Function returns Nothing for this reference return type, so callers must check
            ' for a missing adapter.
            Exit Function

        End If

        CType(x_DataAdapter, claDataAdapter).AddTableMappings(p_Table.TableName)

        With CType(x_DataAdapter, claDataAdapter)

            ' The select text is a fixed prefix followed by the raw table name, with no quoting
            ' added.
            .SelectText = claSQLReader.Ⴐ(14, 871967156, 5) & p_Table.TableName

            For Each x_DataColumn In p_Table.Columns

                ' List.Contains compares names exactly, so the match is case-sensitive.
                If x_DataColumnNames.Contains(x_DataColumn.ColumnName) Then

                    .AddInsertParameter(x_DataColumn, False)
                    .AddWhereParameter(x_DataColumn, False)

                ElseIf (x_DataColumn.ColumnName.StartsWith(claSQLReader.Ⴐ(21, 871967171, 1)) = False) Then

                    ' Columns whose name starts with the prefix get no parameter at all, so they
                    ' are left out of the write commands.
                    .AddWriteParameter(x_DataColumn, False)

                End If

            Next

            ' Called only after every column has been classified, so the parameters collected
            ' above are complete when the write commands are built.
            .BuildWriteCommands()


        End With

        With CType(x_DataAdapter, claDataAdapter)

            ' The delete command is built in its own step, after the write commands.
            .BuildDeleteCommand()

        End With

        Return x_DataAdapter

    End Function

    ''' <summary>
    ''' Uses NewDataAdapter, not NewFillAdapter, and sets only the select text, with no parameters
    ''' or write commands. p_Table is read only for its TableName.
    ''' </summary>
    Public Function NewGenericFillAdapter(ByRef p_Table As DataTable) As claDataAdapter

        Dim x_DataAdapter

        x_DataAdapter = Me.NewDataAdapter()

        If (x_DataAdapter Is Nothing) Then

            Exit Function

        End If

        With CType(x_DataAdapter, claDataAdapter)

            .SelectText = claSQLReader.Ⴐ(6, 871967161, 8) & p_Table.TableName

        End With

        Return x_DataAdapter

    End Function

    ''' <summary>
    ''' Turns a value into SQL literal text. Strings, dates and booleans go to the typed helpers,
    ''' and a Date goes to SQLvalue_DateTime, not SQLvalue_Date. Other types use VB string
    ''' conversion, so Integer 5 gives "5". Nothing fails every TypeOf test and comes back as
    ''' Nothing.
    ''' </summary>
    Public Function SQLvalue(ByVal p_Value As Object) As String

        If TypeOf p_Value Is String Then

            Return SQLvalue_String(CType(p_Value, String))

        ElseIf TypeOf p_Value Is Date Then

            Return SQLvalue_DateTime(CType(p_Value, Date))

        ElseIf TypeOf p_Value Is Boolean Then

            Return SQLvalue_Boolean(CType(p_Value, Boolean))

        ElseIf TypeOf p_Value Is Decimal OrElse TypeOf p_Value Is Double OrElse TypeOf p_Value Is Single Then

            ' Invariant culture keeps "." as the decimal separator, so 1.5D gives "1.5" even under
            ' a culture such as de-DE that would print "1,5".
            Return Convert.ToString(p_Value, System.Globalization.CultureInfo.InvariantCulture)

        Else

            Return CType(p_Value, String)

        End If

    End Function

    ''' <summary>
    ''' SQL Server gets its own prefix, date format and suffix, and every other engine shares a
    ''' second set. Both format strings are passed to DateTime.ToString.
    ''' </summary>
    Public Function SQLvalue_Date(ByVal p_Date As System.DateTime) As String

        Dim x_DataEngine As eDataEngine
        Dim x_SBuilder As String

        x_DataEngine = Me._DataConnection.DataEngine

        If (x_DataEngine = eDataEngine.SQLServer) Then

            x_SBuilder = My.MyApplication.Ⴀ(5, 9, 987046854, "Í"c) _
                         & p_Date.ToString(claSQLReader.Ⴐ(29, 871967179, 2)) _
                         & claSQLReader.Ⴐ(9, 871967187, 7)

        Else

            x_SBuilder = My.MyApplication.Ⴀ(7, 22, 987046895, "y"c) _
                         & p_Date.ToString(claSQLReader.Ⴐ(3, 871967199, 2)) _
                         & claSQLReader.Ⴐ(0, 871967213, 7)

        End If

        Return x_SBuilder

    End Function

    Public Function SQLvalue_DateTime(ByVal p_Date As System.DateTime) As String

        Dim x_DataEngine As eDataEngine
        Dim x_SBuilder As String

        x_DataEngine = Me._DataConnection.DataEngine

        If (x_DataEngine = eDataEngine.SQLServer) Then

            x_SBuilder = My.MyApplication.Ⴀ(2, 15, 987046849, "7"c) _
                         & p_Date.ToString(My.MyApplication.Ⴀ(3, 7, 987046884, "n"c)) _
                         & My.MyApplication.Ⴀ(0, 23, 987046793, ChrW(23))

        Else

            ' For non-SQL Server engines, the formatted date is placed into a composite format
            ' template instead of being concatenated.
            x_SBuilder = String.Format(claSQLReader.Ⴐ(20, 871967213, 2), p_Date.ToString(My.MyApplication.Ⴀ(4, 10, 987046883, "\"c)))

        End If

        Return x_SBuilder

    End Function

    ''' <summary>
    ''' Does not depend on the engine and returns "1" for True and "0" for False.
    ''' </summary>
    Public Function SQLvalue_Boolean(ByVal p_Boolean As Boolean) As String

        Dim x_Integer As Integer

        x_Integer = -CInt(p_Boolean)
        'True = - (-1) = 1
        'False = 0

        Return x_Integer.ToString()

    End Function

    ''' <summary>
    ''' Wraps the text in delimiters and replaces one substring with another inside it. SQL Server
    ''' and the other engines each use their own set of strings.
    ''' </summary>
    Public Function SQLvalue_String(ByVal p_String As String) As String

        Dim x_DataEngine As eDataEngine
        Dim x_StringBuilder As String

        x_DataEngine = Me._DataConnection.DataEngine

        If (x_DataEngine = eDataEngine.SQLServer) Then

            x_StringBuilder = claSQLReader.Ⴐ(30, 871967229, 1) _
                              & Replace(p_String, claSQLReader.Ⴐ(10, 871966059, 3), claSQLReader.Ⴐ(8, 871968256, 1)) _
                              & claSQLReader.Ⴐ(13, 871966063, 7)

        Else

            x_StringBuilder = claSQLReader.Ⴐ(7, 871966059, 3) _
                              & Replace(p_String, claSQLReader.Ⴐ(8, 871966062, 6), claSQLReader.Ⴐ(9, 871968265, 8)) _
                              & claSQLReader.Ⴐ(28, 871966062, 6)

        End If

        Return x_StringBuilder

    End Function

    ''' <summary>
    ''' Shared, so no connection is needed. Each branch compares the column type with Type.GetType
    ''' of a fixed type name, and the first match wins. Several names map to the same eDataType. A
    ''' name that Type.GetType cannot resolve returns Nothing and never matches.
    ''' </summary>
    Public Shared Function Get_eDataType_DataColumn(ByVal p_col As DataColumn) As eDataType

        If p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(7, 871968257, 7)) Then

            Return eDataType.String

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(8, 871968279, 1)) Then

            Return eDataType.Boolean

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(4, 871968290, 5)) Then

            Return eDataType.Tinyint

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(24, 871968311, 2)) Then

            Return eDataType.Tinyint

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(16, 871968327, 3)) Then

            Return eDataType.Smallint

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(28, 871968338, 1)) Then

            Return eDataType.Integer

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(16, 871968355, 1)) Then

            Return eDataType.Bigint

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(13, 871968375, 6)) Then

            Return eDataType.Smallint

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(30, 871968389, 4)) Then

            Return eDataType.Integer

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(23, 871968407, 6)) Then

            Return eDataType.Bigint

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(29, 871968416, 1)) Then

            Return eDataType.Decimal

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(18, 871968442, 8)) Then

            Return eDataType.Decimal

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(28, 871968451, 1)) Then

            Return eDataType.Double

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(31, 871968466, 0)) Then

            Return eDataType.Date

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(31, 871968482, 6)) Then

            Return eDataType.String

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(22, 871968502, 4)) Then

            Return eDataType.Binary

        ElseIf p_col.DataType Is Type.GetType(claSQLReader.Ⴐ(6, 871968522, 8)) Then

            Return eDataType.Time

        Else

            ' Any column type not matched above is treated as String.
            Return eDataType.String

        End If

    End Function

#Region "Oracle"

    ''' <summary>
    ''' Loads the assembly whose path is built from a fixed prefix, the given name and a fixed
    ''' suffix, relative to AppDomain.CurrentDomain.BaseDirectory. It returns True only when loading
    ''' succeeds and _Types has been filled.
    ''' </summary>
    Private Function MyAssemblyLoad(ByVal p_AssemblyName As String) As Boolean

        Dim x_AssemblyFile As String

        ' Cleared first so that a failed load leaves _Assembly as Nothing, and the next reflective
        ' creation tries to load again.
        Me._Assembly = Nothing
        Me._AssemblyPath = claSQLReader.Ⴐ(12, 871968535, 3) & p_AssemblyName & My.MyApplication.Ⴀ(2, 1, 987046784, "È"c)

        x_AssemblyFile = AppDomain.CurrentDomain.BaseDirectory & Me._AssemblyPath

        ' Dir with FileAttribute.Normal checks the file before loading. When its result equals the
        ' fixed string here, a critical message names the file and False is returned.
        If Dir(x_AssemblyFile, FileAttribute.Normal) = claSQLReader.Ⴐ(22, 871964948, 8) Then

            MsgBox(My.MyApplication.Ⴀ(5, 29, 987046844, "·"c) & x_AssemblyFile & claSQLReader.Ⴐ(29, 871968747, 0), MsgBoxStyle.Critical)

            Return False

        End If

        Try
            ' Exceptions from LoadFrom are caught and shown, and False is returned with _Assembly
            ' still Nothing.
            Me._Assembly = System.Reflection.Assembly.LoadFrom(x_AssemblyFile)
        Catch x_Exception As Exception
            MsgBox(claSQLReader.Ⴐ(28, 871968761, 1) & x_AssemblyFile & My.MyApplication.Ⴀ(4, 8, 987046613, "Ë"c), MsgBoxStyle.Critical)
            Return False
        End Try

        ' GetTypes runs outside the Try, so any exception it raises reaches the caller.
        Me._Types = Me._Assembly.GetTypes()

        Return True

    End Function

    ''' <summary>
    ''' Creates an instance of a class from the loaded assembly. The expected full name is a fixed
    ''' prefix followed by the uppercased assembly name and object name, and it is compared with
    ''' each uppercased Type.FullName, so matching ignores case. For example, names "abc" and
    ''' "Reader" give the prefix followed by "ABCREADER".
    ''' </summary>
    Private Function MyAssemblyLoad(ByVal p_AssemblyName As String, ByVal p_ObjectName As String, ByVal p_Connection As Object) As Object

        Dim x_ObjectName As String
        Dim x_Class As Type
        Dim x_ClassFound As Boolean
        Dim x_Instance As Object

        x_ObjectName = My.MyApplication.Ⴀ(0, 17, 987046653, ChrW(3)) & UCase(p_AssemblyName) & UCase(p_ObjectName)

        x_ClassFound = False
        x_Class = Nothing

        ' For every object name except the one exempted here, the current connection must exist
        ' and report IsReady before anything is loaded.
        If UCase(p_ObjectName) <> claSQLReader.Ⴐ(29, 871967762, 6) Then

            If _DataConnection Is Nothing Then

                MsgBox(My.MyApplication.Ⴀ(3, 18, 987046639, ChrW(15)) & x_ObjectName & claSQLReader.Ⴐ(2, 871967783, 6), MsgBoxStyle.OkOnly)

                Return Nothing

            ElseIf _DataConnection.IsReady() = False Then

                MsgBox(My.MyApplication.Ⴀ(2, 1, 987046638, "m"c) & x_ObjectName & claSQLReader.Ⴐ(16, 871967827, 0), MsgBoxStyle.OkOnly)

                Return Nothing

            End If

        End If

        If _Assembly Is Nothing Then

            ' The assembly name is used only when nothing is cached yet. After that, the cached
            ' assembly is searched whatever name is passed.
            If MyAssemblyLoad(p_AssemblyName) = False Then

                Return Nothing

            End If

        End If

        ' Linear search that stops at the first full-name match.
        For Each x_Class In _Types

            If (UCase(x_Class.FullName) = x_ObjectName) Then

                x_ClassFound = True
                Exit For

            End If

        Next

        If x_ClassFound = False Then

            MsgBox(claSQLReader.Ⴐ(0, 871967859, 8) & x_ObjectName & My.MyApplication.Ⴀ(0, 9, 987046585, ChrW(29)) & _AssemblyPath, MsgBoxStyle.Critical)

            Return Nothing

        End If

        Try

            ' Nothing selects the parameterless constructor. Otherwise a constructor taking the
            ' connection as its single argument is required, and when none exists the failure is
            ' caught below.
            If (p_Connection Is Nothing) Then
                x_Instance = Activator.CreateInstance(x_Class)
            Else
                x_Instance = Activator.CreateInstance(x_Class, New Object() {p_Connection})
            End If

        Catch x_Exception As Exception
            ' An exception thrown inside the constructor reaches this handler wrapped by
            ' reflection, so the message shown is the wrapper's.
            MsgBox(My.MyApplication.Ⴀ(3, 5, 987046639, "Ã"c) _
                   & x_ObjectName _
                   & claSQLReader.Ⴐ(16, 871967901, 0) _
                   & _AssemblyPath _
                   & claSQLReader.Ⴐ(5, 871967915, 0) _
                   & x_Exception.Message, _
                   MsgBoxStyle.Critical)
            Return Nothing

        End Try

        ' Returned as Object, and callers CType it to the base class they expect.
        Return x_Instance

    End Function

#End Region

End Class
