''' <summary>
''' Classe contenant des informations requises à la gestion des évènements du script
''' </summary>
''' <remarks>Pour le moment ne contient qu'un objet variant qui peut être utilisé pour y insérer n'importe quelle valeur</remarks>
Public Class DataScriptEventArg
    Inherits System.EventArgs


    ''' <summary>
    ''' Holds any value, boxed when it is a value type; handlers must cast it back to the stored
    ''' type.
    ''' </summary>
    Private _oValeur As Object

    ''' <summary>
    ''' Valeur imposée à l'évènement
    ''' </summary>
    Public Property Valeur() As Object
        Get
            Return _oValeur
        End Get
        Set(ByVal Value As Object)
            _oValeur = Value
        End Set
    End Property

    ''' <summary>
    ''' Constructeur par défaut
    ''' </summary>
    Public Sub New()
        MyBase.New()

        _oValeur = Nothing
    End Sub

    Public Sub New(ByVal p_oValeur As Object)
        ' Chains to the default constructor first, so its setup also runs here before the
        ' argument replaces the value.
        Me.New()

        _oValeur = p_oValeur
    End Sub
End Class
