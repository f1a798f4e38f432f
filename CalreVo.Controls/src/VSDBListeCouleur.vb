''' <summary>
''' Colour handling of the elements of a list: holds the kinds of colour action a list form asks
''' its business class to apply (Action_Gestion_Couleur).
''' </summary>
Public NotInheritable Class VSDBListeCouleur

    ''' <summary>Colour action on the elements of a list.</summary>
    Public Enum eTypeActionCouleur
        ''' <summary>A colour chosen by the user.</summary>
        Choisir = 0
        ''' <summary>A random colour for each element.</summary>
        Aleatoire = 1
        ''' <summary>The default colour back on each element.</summary>
        Reinitialiser = 2
    End Enum

    Private Sub New()
    End Sub

End Class
