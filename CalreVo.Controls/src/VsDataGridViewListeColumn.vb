Public Class VsDataGridViewListeColumn
    Inherits VSDataGridViewColumn

#Region " Properties "

    ''' <summary>
    ''' Indique quel type de cellule sera utilisé
    ''' par défaut par cette colonne.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            ' A template of Nothing is passed on unchecked. Any other template must pass the type
            ' check, or InvalidCastException is raised before the base template changes.
            If Not value Is Nothing AndAlso _
                Not value.GetType().IsAssignableFrom(GetType(VsDataGridViewListeCell)) Then
                Throw New InvalidCastException("VsDataGridViewListeCell")

            End If
            MyBase.CellTemplate = value
        End Set
    End Property

#End Region

End Class
