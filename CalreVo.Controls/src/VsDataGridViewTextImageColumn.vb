' Column for VsDataGridViewTextImageCell that stores the image and text layout its cells read when
' painting, and checks which cell templates it accepts.
Option Strict Off
Public Class VsDataGridViewTextImageColumn
    Inherits VSDataGridViewColumn

    Private _TypeImageText As VSDataGridViewImageTextCellType

    Public Property TypeImageTextColumn() As VSDataGridViewImageTextCellType
        Get
            Return _TypeImageText
        End Get
        Set(ByVal value As VSDataGridViewImageTextCellType)
            _TypeImageText = value
        End Set
    End Property

    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            ' Nothing is accepted; otherwise the template's type must be
            ' VsDataGridViewTextImageCell or one of its base types, else InvalidCastException is
            ' thrown.
            If Not value Is Nothing AndAlso Not value.GetType().IsAssignableFrom(GetType(VsDataGridViewTextImageCell)) Then
                Throw New InvalidCastException("VsDataGridViewImageCell")
            Else
                MyBase.CellTemplate = value
            End If
        End Set
    End Property

End Class
