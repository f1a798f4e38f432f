Imports System.Text

''' <summary>What an adapter writes to its trace while saving.</summary>
Public Enum eTraceLevel
    TraceNone = 0
    TraceError
    TraceAll
End Enum

''' <summary>
''' Base of the engine adapters (claSQLAdapter, claSQLFillAdapter, claOraAdapter and the drivers
''' that claDataObjectProvider loads): statement texts, table mappings, parameters, last error and
''' the trace of a save.
''' </summary>
Public MustInherit Class claDataAdapter

#Region "Attributs"
    Protected _Connection As claDataConnection

    ''' <summary>In seconds; 0 lets the engine take its default.</summary>
    Protected _TimeOut As Integer = 0

    ''' <summary>
    ''' Raised before each mapping is added, so the first mapping gets index 0 and the source name
    ''' "Table", the next ones "Table1", "Table2"...
    ''' </summary>
    Protected _IdxTableMappings As Integer = -1

    Protected _SelectText As String = String.Empty
    Protected _InsertText As String = String.Empty
    Protected _UpdateText As String = String.Empty
    Protected _DeleteText As String = String.Empty

    ''' <summary>Select parameter name -> value copied onto the parameter at each Fill.</summary>
    Protected _ValSelectParameters As New Hashtable

    ''' <summary>claBagParameter items, in call order; the build methods turn them into the WHERE.</summary>
    Protected _BagWhereParameters As New ArrayList

    Protected _TraceLevel As eTraceLevel = eTraceLevel.TraceNone
    Protected _sbStackTrace As New StringBuilder
    Protected _ErrorRow As DataRow

    Protected _ErrorMsg As String = String.Empty
#End Region

#Region "Constructeur"
    Public Sub New(ByVal p_Connection As claDataConnection)
        _Connection = p_Connection
    End Sub
#End Region

#Region "Propriétés"
    Public Property SelectText() As String
        Get
            Return _SelectText
        End Get
        Set(ByVal value As String)
            _SelectText = value
        End Set
    End Property

    Public Property InsertText() As String
        Get
            Return _InsertText
        End Get
        Set(ByVal value As String)
            _InsertText = value
        End Set
    End Property

    Public Property UpdateText() As String
        Get
            Return _UpdateText
        End Get
        Set(ByVal value As String)
            _UpdateText = value
        End Set
    End Property

    Public Property DeleteText() As String
        Get
            Return _DeleteText
        End Get
        Set(ByVal value As String)
            _DeleteText = value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property
#End Region

#Region "Lecture et écriture"
    Public MustOverride Function Fill(ByVal p_Dataset As DataSet) As Boolean

    ''' <summary>An adapter that only reads returns False and says so in ErrorMsg.</summary>
    Public Overridable Function Update(ByVal p_Dataset As DataSet) As Boolean
        _ErrorMsg = f_LectureSeule("Update")
        Return False
    End Function

    Public MustOverride Sub AddTableMappings(ByVal DatasetTable As String)
#End Region

#Region "Paramètres"
    Public MustOverride Sub AddSelectParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)

    Public Overridable Sub AddUpdateParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Throw New NotSupportedException(f_LectureSeule("AddUpdateParameter"))
    End Sub

    Public Overridable Sub AddInsertParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Throw New NotSupportedException(f_LectureSeule("AddInsertParameter"))
    End Sub

    Public Overridable Sub AddDeleteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Throw New NotSupportedException(f_LectureSeule("AddDeleteParameter"))
    End Sub

    ''' <summary>In the adapters that write, the column goes to inserts and updates alike.</summary>
    Public Overridable Sub AddWriteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Throw New NotSupportedException(f_LectureSeule("AddWriteParameter"))
    End Sub

    ''' <summary>In the adapters that write, stored in _BagWhereParameters for the build methods.</summary>
    Public Overridable Sub AddWhereParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Throw New NotSupportedException(f_LectureSeule("AddWhereParameter"))
    End Sub

    ' A parameter for a table column: named "@" and the column, typed from the column's type.
    Public Sub AddInsertParameter(ByVal p_Colonne As DataColumn, ByVal p_Original As Boolean)
        AddInsertParameter("@" & p_Colonne.ColumnName, p_Colonne.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(p_Colonne), p_Original)
    End Sub

    Public Sub AddWriteParameter(ByVal p_Colonne As DataColumn, ByVal p_Original As Boolean)
        AddWriteParameter("@" & p_Colonne.ColumnName, p_Colonne.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(p_Colonne), p_Original)
    End Sub

    Public Sub AddWhereParameter(ByVal p_Colonne As DataColumn, ByVal p_Original As Boolean)
        AddWhereParameter("@" & p_Colonne.ColumnName, p_Colonne.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(p_Colonne), p_Original)
    End Sub
#End Region

#Region "Construction des commandes"
    Public Overridable Sub BuildWriteCommands()
        Throw New NotSupportedException(f_LectureSeule("BuildWriteCommands"))
    End Sub

    Public Overridable Sub BuildDeleteCommand()
        Throw New NotSupportedException(f_LectureSeule("BuildDeleteCommand"))
    End Sub
#End Region

#Region "Trace"
    ''' <summary>With p_ErrorOnly only the failing rows are traced.</summary>
    Public Overridable Sub SetTraceOn(ByVal p_ErrorOnly As Boolean)
        _TraceLevel = If(p_ErrorOnly, eTraceLevel.TraceError, eTraceLevel.TraceAll)
    End Sub

    Public Overridable Sub SetTraceOff()
        _TraceLevel = eTraceLevel.TraceNone
    End Sub
#End Region

    Private Function f_LectureSeule(ByVal p_strMethode As String) As String
        Return p_strMethode & " : l'adaptateur " & Me.GetType().Name & " ne fait que lire."
    End Function

End Class
