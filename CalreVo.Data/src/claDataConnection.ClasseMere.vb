''' <summary>
''' Base of the engine connections (claSQLConnection, claOraConnection and the drivers that
''' claDataObjectProvider loads): connection settings, transaction flag and last error, and the
''' lists an engine may fill.
''' </summary>
Public MustInherit Class claDataConnection

#Region "Attributs"
    Protected _DataEngine As eDataEngine
    Protected _DataContext As eDataContext = eDataContext.None
    Protected _DriverName As String = String.Empty

    Protected _DataSourceName As String = String.Empty
    Protected _DataBaseName As String = String.Empty
    Protected _UserId As String = String.Empty
    Protected _UserPassword As String = String.Empty
    Protected _FileName As String = String.Empty

    ''' <summary>In seconds; 0 lets the engine take its default.</summary>
    Protected _TimeOut As Integer = 0

    Protected _TransactionStarted As Boolean = False

    Protected _ErrorMsg As String = String.Empty
    Protected _ErrorCode As Integer = 0
#End Region

#Region "Propriétés"
    ''' <summary>Set by each engine's constructor.</summary>
    Public ReadOnly Property DataEngine() As eDataEngine
        Get
            Return _DataEngine
        End Get
    End Property

    Public Property DataContext() As eDataContext
        Get
            Return _DataContext
        End Get
        Set(ByVal value As eDataContext)
            _DataContext = value
        End Set
    End Property

    ''' <summary>Set by claDataObjectProvider.NewDataConnection; picks the driver of an engine.</summary>
    Public Property DriverName() As String
        Get
            Return _DriverName
        End Get
        Set(ByVal value As String)
            _DriverName = value
        End Set
    End Property

    ''' <summary>Server (or server\instance) the next Open connects to.</summary>
    Public Property DataSourceName() As String
        Get
            Return _DataSourceName
        End Get
        Set(ByVal value As String)
            _DataSourceName = value
        End Set
    End Property

    Public Property DataBaseName() As String
        Get
            Return _DataBaseName
        End Get
        Set(ByVal value As String)
            _DataBaseName = value
        End Set
    End Property

    Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(ByVal value As String)
            _UserId = value
        End Set
    End Property

    Public Property UserPassword() As String
        Get
            Return _UserPassword
        End Get
        Set(ByVal value As String)
            _UserPassword = value
        End Set
    End Property

    ''' <summary>True between a successful BeginTransaction and the Commit or Rollback.</summary>
    Public ReadOnly Property TransactionStarted() As Boolean
        Get
            Return _TransactionStarted
        End Get
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property
#End Region

#Region "Connexion et transaction"
    Public MustOverride Function Open() As Boolean
    Public MustOverride Sub Close()
    Public MustOverride Function IsReady() As Boolean

    Public MustOverride Function BeginTransaction() As Boolean
    Public MustOverride Function Commit() As Boolean
    Public MustOverride Sub Rollback()
#End Region

#Region "Listes"
    ' An engine that does not override a list returns False and says so in ErrorMsg.

    Public Overridable Function FillBaseList(ByRef al As ArrayList) As Boolean
        Return f_NonDisponible("FillBaseList")
    End Function

    Public Overridable Function FillTableList(ByRef ds As DataSet) As Boolean
        Return f_NonDisponible("FillTableList")
    End Function

    Public Overridable Function FillInfosBase(ByRef ds As DataSet) As Boolean
        Return f_NonDisponible("FillInfosBase")
    End Function

    Public Overridable Function FillFileList(ByRef ds As DataSet) As Boolean
        Return f_NonDisponible("FillFileList")
    End Function

    Public Overridable Function FillColumnList(ByVal p_TableName As String, ByRef al As ArrayList) As Boolean
        Return f_NonDisponible("FillColumnList")
    End Function

    Public Overridable Function GetDataBaseSizeKo(ByRef p_Size As Long) As Boolean
        Return f_NonDisponible("GetDataBaseSizeKo")
    End Function

    Private Function f_NonDisponible(ByVal p_strMethode As String) As Boolean
        _ErrorMsg = p_strMethode & " n'est pas disponible pour le moteur " & _DataEngine.ToString()
        Return False
    End Function
#End Region

#Region "Proxys"
    ''' <summary>Boolean conversion of a value (Conversions.ToBoolean).</summary>
    Friend Shared Function f_Booleen(ByVal p_oValeur As Object, ByVal i As Integer, ByVal j As Integer) As Boolean
        Return CBool(p_oValeur)
    End Function
#End Region

End Class
