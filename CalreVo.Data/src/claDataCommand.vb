Imports System.Data.SqlClient
Imports System.Data.OracleClient

''' <summary>Comando de datos</summary>
Public Class claDataCommand

#Region " Propiedades protegidas de comunicación con derivadas "

    ''' <summary>Colección de pares parámetro-valor de la consulta a ejecutar</summary>
    ''' <remarks>Se van insertando desde el controlador del comando mediante el indizador (this, propiedad Parameters)</remarks>
    Protected _ValParameters As New Hashtable


    ''' <summary>Contiene la lista de parámetros y su información</summary>
    Protected _BagParameters As New Hashtable

    ''' <summary>Conexión que utilizará el comando</summary>
    Protected _Connection As claDataConnection

    Protected _TimeOut As Integer = 0

#End Region
#Region " Propiedades protegidas con tratamiento a través de funciones abstractos "

    ''' <summary>Resultado correspondiente a la operación de escalar ejecutada</summary>
    ''' <remarks>Recoger el resultado del método ExecuteScalar</remarks>
    Protected _Result As Object

    ''' <summary>Número de filas afectadas en esta operación ejecutada</summary>
    ''' <remarks>Fuera de una operación, este atributo contendrá -1</remarks>
    Protected _RowCount As Integer = -1

    ''' <summary>
    ''' This message stays until an execution overwrites it, so ErrorMsg is never empty before the
    ''' first operation.
    ''' </summary>
    Protected _ErrorMsg As String = "No se ha recibido respuesta de la operación solicitada"

    Friend _OraCommand As OracleCommand

#End Region
#Region " Constructor "

    Public Sub New(ByVal Connection As claDataConnection)
    End Sub

#End Region
#Region " Propiedades publicas "

    ''' <summary>Tiempo máximo de ejecución del comando dado</summary>
    Public Property TimeOut() As Integer
        Get
            Return _TimeOut
        End Get
        Set(ByVal Value As Integer)
            ' No range check is made, so any value, including a negative one, is stored as given.
            _TimeOut = Value
        End Set
    End Property


    Public Overridable Property CommandText() As String
        Get
            ' The base getter returns Nothing and the setter discards the value. Derived commands
            ' hold the text.
            Return Nothing
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>Se le da un valor a un parámetro de la consulta</summary>
    ''' <param name="Key">Propiedad @<name/> spuesta en la consulta</param>
    ''' <value>Valor del parámetro en la consulta</value>
    ''' <remarks>Tantos valores como en la historia se le han ido dando</remarks>
    Default Public Property Parameters(ByVal Key As Object) As Object
        Get
            ' The Hashtable indexer returns Nothing for an unknown key rather than throwing, so a
            ' missing parameter reads the same as one set to Nothing.
            Return _ValParameters.Item(Key)
        End Get
        Set(ByVal Value As Object)
            ' Setting an existing key replaces its value, so each name keeps only the last value
            ' given. A Key of Nothing raises ArgumentNullException.
            _ValParameters.Item(Key) = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property

    ''' <summary>Resultado correspondiente a la operación de escalar ejecutada</summary>
    ''' <remarks>A continuación del método ExecuteScalar puede ser consultado</remarks>
    Public ReadOnly Property Result() As Object
        Get
            Return _Result
        End Get
    End Property

    ''' <summary>Número de filas afectadas en esta operación ejecutada</summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return _RowCount
        End Get
    End Property

    Public ReadOnly Property NotFound() As Boolean
        Get
            ' True whenever _Result is Nothing. That includes before any ExecuteScalar has run. A
            ' DBNull.Value result is not Nothing, so it counts as found.
            Return _Result Is Nothing
        End Get
    End Property

#End Region
#Region " Métodos "

    ''' <summary>Ejecuta una consulta que devuelve resultados escalares</summary>
    ''' <returns>Valor de la operación realizada</returns>
    Public Overridable Function ExecuteScalar() As Boolean
        ' The base does not execute anything and returns False. _Result and _RowCount keep their
        ' current values.
        Return False
    End Function

    ''' <summary>Ejecuta una consulta sin devolver resultados</summary>
    Public Overridable Function ExecuteNonQuery() As Boolean
        ' As in ExecuteScalar, the base returns False and leaves _RowCount at its current value.
        Return False
    End Function

#End Region

#Region "[sub] AddParameter: Incorpora un parámetro a la colección"
    ''' <summary>Identifica un parámetro y prepara su valor</summary>
    ''' <param name="Name">Nombre del parámetro en la sentencia</param>
    ''' <param name="Column">Columna de la tabla a la que se refiere</param>
    ''' <param name="Type">Tipo de datos del parámetro</param>
    Public Overridable Sub AddParameter(ByVal Name As String, _
     ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)

    End Sub
#End Region

#Region " Clases internas "

    Friend NotInheritable Class SqlObjects
        Friend Adapter As SqlDataAdapter
        Friend FirstCommand As SqlCommand
        Friend SecondCommand As SqlCommand

        Friend Sub New()
        End Sub
    End Class

    Friend NotInheritable Class ParameterInfo
        Friend Column As String
        Friend Type As eDataType
        Friend Original As Boolean

        Friend Sub New()
        End Sub
    End Class

#End Region

End Class
