' Defines a base data reader whose overridable members give the shape of a row reader: execute,
' read, move to the next result, close, and typed column getters. At this level each of these
' returns a fixed default, so calling it directly reads no data. Parameter values are kept in a
' hashtable reached through the default indexed property, beside a timeout and an error message.
Imports System.Data.SqlClient
Imports System.Data.OracleClient

Public Class claDataReader

#Region "Atributos"
    ''' <summary>
    ''' Holds parameter values by key. The default property Parameters reads and writes it.
    ''' </summary>
    Protected _ValParameters As New Hashtable
    Protected _BagParameters As New Hashtable
    Protected _Connection As claDataConnection
    ''' <summary>
    ''' Starts at 0. The TimeOut property stores any integer without a range check.
    ''' </summary>
    Protected _TimeOut As Integer = 0
#End Region

#Region "Propiedades"
    Public Property TimeOut() As Integer
        Get
            TimeOut = _TimeOut
        End Get
        Set(ByVal Value As Integer)
            _TimeOut = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string whatever is assigned, since the setter keeps nothing.
    ''' </summary>
    Public Overridable Property CommandText() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' This is the default member, so reader(key) = value works. A missing key reads back as
    ''' Nothing, an existing key is overwritten, and a Nothing key makes the Hashtable throw.
    ''' </summary>
    Default Public Overridable Property Parameters(ByVal Key As Object) As Object
        Get
            Parameters = _ValParameters(Key)
        End Get
        Set(ByVal Value As Object)
            _ValParameters(Key) = Value
        End Set
    End Property

    Public Overridable ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property HasRows() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region "Métodos"
    Public Sub New()

    End Sub

    Public Overridable Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
    End Sub

    ''' <summary>
    ''' Returns False here, so a loop such as While r.Read() runs zero times.
    ''' </summary>
    Public Overridable Function Read() As Boolean
        Return False
    End Function

    Public Overridable Function NextResult() As Boolean
        Return False
    End Function

    Public Overridable Function ExecuteReader() As Boolean
        Return False
    End Function

    Public Overridable Sub Close()
    End Sub

    Public Overridable Function IsDBNull(ByVal i As Integer) As Boolean
        Return False
    End Function

    Public Overridable Function GetByte(ByVal i As Integer) As Byte
        Return 0
    End Function

    Public Overridable Function GetInt16(ByVal i As Integer) As Short
        Return 0
    End Function

    Public Overridable Function GetInt32(ByVal i As Integer) As Integer
        Return 0
    End Function

    Public Overridable Function GetInt64(ByVal i As Integer) As Long
        Return 0L
    End Function

    Public Overridable Function GetString(ByVal i As Integer) As String
        Return String.Empty
    End Function

    Public Overridable Function GetBoolean(ByVal i As Integer) As Boolean
        Return False
    End Function

    Public Overridable Function GetDecimal(ByVal i As Integer) As Decimal
        Return Decimal.Zero
    End Function

    ''' <summary>
    ''' DateTime.MinValue here, like Guid.Empty below, is a default result rather than a null
    ''' marker. IsDBNull also returns False.
    ''' </summary>
    Public Overridable Function GetDateTime(ByVal i As Integer) As DateTime
        Return DateTime.MinValue
    End Function

    Public Overridable Function GetGuid(ByVal i As Integer) As Guid
        Return Guid.Empty
    End Function
#End Region

#Region "Atributos"
    ''' <summary>
    ''' Starts empty. Only this class and derived classes can set it, since it is Protected.
    ''' </summary>
    Protected _ErrorMsg As String = ""
#End Region

#Region "Propiedades"
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property
#End Region

    Friend rdr As SqlDataReader
    Friend cmm As SqlCommand

End Class
