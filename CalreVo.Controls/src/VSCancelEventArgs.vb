''' <summary>
''' Arguments de l'évènement ValidatingValue des boîtes de saisie : Value porte la nouvelle valeur
''' saisie (déjà convertie : Decimal, Long, Date ou texte selon la boîte). Cancel = True refuse la
''' valeur : la boîte reprend sa valeur précédente.
''' </summary>
Public Class VSCancelEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Private _oValue As Object

    Public Sub New(ByVal p_Value As Object)
        MyBase.New(False)
        _oValue = p_Value
    End Sub

    ''' <summary>
    ''' Nouvelle valeur proposée par la saisie.
    ''' </summary>
    Public ReadOnly Property Value() As Object
        Get
            Return _oValue
        End Get
    End Property

End Class
