Option Strict Off
Public Class VsDataGridViewTreeViewColumn
    Inherits VSDataGridViewColumn

    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            ' The getter adds no check, so the type rule applies only when a template is assigned.
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            ' Nothing, VsDataGridViewTreeViewCell or one of its base types is accepted. Anything
            ' else throws.
            If Not value Is Nothing AndAlso Not value.GetType().IsAssignableFrom(GetType(VsDataGridViewTreeViewCell)) Then
                ' A class derived from VsDataGridViewTreeViewCell also throws here, because the
                ' check asks whether the value's type can hold a tree-view cell, not the reverse.
                Throw New InvalidCastException("VsDataGridViewTreeViewCell")
            Else
                MyBase.CellTemplate = value
            End If
        End Set
    End Property

End Class
