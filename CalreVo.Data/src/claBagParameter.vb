'************************************************************
'*  Descrição:
'*     Essa classe define um elemento do array de parâmetros
'*     que será utilizado por index/name em comando SQL.
'************************************************************

Public Class claBagParameter
    ''' <summary>
    ''' Holds the Column value only. Name is kept in prvDataCommand, so setting Column never
    ''' changes Name.
    ''' </summary>
    Dim strName As String

    ''' <summary>
    ''' Each instance creates its own ParameterData. Name, type and Original are read and
    ''' written there, but Column is not.
    ''' </summary>
    Dim prvDataCommand As New claDataCommand.ParameterData

    '* Gets or sets the name of the Parameter.
    Public Property Name() As String

        Get
            Return prvDataCommand.Name
        End Get

        Set(ByVal value As String)
            prvDataCommand.Name = value
        End Set

    End Property

    '* Gets or sets the data type of the parameter.
    Public Property type() As eDataType

        Get
            Return prvDataCommand.Type
        End Get

        Set(ByVal value As eDataType)
            prvDataCommand.Type = value
        End Set

    End Property

    '* Gets or sets the name of the source column that is mapped to the System.Data.DataSet
    '* and used for loading or returning the value.
    Public Property Column() As String

        Get
            Return strName
        End Get

        Set(ByVal Value As String)
            strName = Value
        End Set

    End Property

    ''' <summary>
    ''' Kept in prvDataCommand.Version, not in a field of this class.
    ''' </summary>
    Public Property Original() As Boolean

        Get
            Return prvDataCommand.Version
        End Get

        Set(ByVal Value As Boolean)
            prvDataCommand.Version = Value
        End Set

    End Property

End Class
