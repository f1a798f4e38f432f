''' <summary>
''' Élément d'une liste déroulante : le texte affiché et la valeur qu'il représente
''' (DisplayMember "Affichage", ValueMember "Valeur").
''' </summary>
Public Class cboItem

    Private _strAffichage As String
    Private _oValeur As Object

    Public Sub New(ByVal p_strAffichage As String, ByVal p_oValeur As Object)
        _strAffichage = p_strAffichage
        _oValeur = p_oValeur
    End Sub

    Public ReadOnly Property Affichage() As String
        Get
            Return _strAffichage
        End Get
    End Property

    Public ReadOnly Property Valeur() As Object
        Get
            Return _oValeur
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _strAffichage
    End Function

End Class
