' Holds a database name together with an integer number and an identifier, exposed as read-write
' properties with no checks on the values set.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class claBaseSQLSERVER

#Region "Variables"

    Private _strNomBase As String
    Private _strNumeroBase As Integer
    Private _lngId As Integer

#End Region

#Region "Constructeurs"

    Public Sub New()
        _strNomBase = String.Empty
        _lngId = 0
    End Sub

    ''' <summary>
    ''' Id is not assigned here, so it keeps the Integer default of 0, as with the parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal p_NomBase As String)
        _strNomBase = p_NomBase
    End Sub

    Public Sub New(ByVal p_NomBase As String, ByVal p_Id As Integer)
        _strNomBase = p_NomBase
        _lngId = p_Id
    End Sub

#End Region

#Region "Proprietes"

    Public Property Nom_Base() As String
        Get
            Return _strNomBase
        End Get
        Set(ByVal value As String)
            _strNomBase = value
        End Set
    End Property

    ''' <summary>
    ''' No constructor sets this number, so it stays 0 until assigned through this property.
    ''' </summary>
    Public Property Numero_Base() As Integer
        Get
            Return _strNumeroBase
        End Get
        Set(ByVal value As Integer)
            _strNumeroBase = value
        End Set
    End Property

    Public Property Id() As Integer
        Get
            Return _lngId
        End Get
        Set(ByVal value As Integer)
            _lngId = value
        End Set
    End Property

#End Region

End Class
