Partial Class frmCopieCalendrier

#Region "Types"

    ''' <summary>
    ''' Nature d'un noeud de l'arbre des destinations (sTreeItem.Type : 1 famille, 0 ressource).
    ''' </summary>
    Private Enum TYPE_ELEMENT
        Ressource = 0
        Groupe = 1
    End Enum

#End Region

End Class
