'************************************************************
'*  Descrição:
'*     Essa classe define um elemento do array de parâmetros
'*     que será utilizado por index/name em comando SQL.
'************************************************************

Public Class claBagParameter
    ''' <summary>
    ''' Holds the Column value only. Name is kept in prvParameterData, so setting Column never
    ''' changes Name.
    ''' </summary>
    Dim strColumn As String

    ''' <summary>
    ''' Each instance creates its own ParameterData. Name, type and Original are read and
    ''' written there, but Column is not.
    ''' </summary>
    Dim prvParameterData As New claDataCommand.ParameterData

    '* Gets or sets the name of the Parameter.
    Public Property Name() As String

        Get
            Return prvParameterData.Name
        End Get

        Set(ByVal value As String)
            prvParameterData.Name = value
        End Set

    End Property

    '* Gets or sets the data type of the parameter.
    Public Property type() As eDataType

        Get
            Return prvParameterData.Type
        End Get

        Set(ByVal value As eDataType)
            prvParameterData.Type = value
        End Set

    End Property

    '* Gets or sets the name of the source column that is mapped to the System.Data.DataSet
    '* and used for loading or returning the value.
    Public Property Column() As String

        Get
            Return strColumn
        End Get

        Set(ByVal Value As String)
            strColumn = Value
        End Set

    End Property

    ''' <summary>
    ''' Kept in prvParameterData.Version, not in a field of this class.
    ''' </summary>
    Public Property Original() As Boolean

        Get
            Return prvParameterData.Version
        End Get

        Set(ByVal Value As Boolean)
            prvParameterData.Version = Value
        End Set

    End Property

End Class
