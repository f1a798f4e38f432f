Option Strict Off
Imports System.Windows.Forms
Public Class VsDataGridViewTreeViewCell
    Inherits VsDataGridViewCell


    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(VsDataGridViewTreeViewEditingControl)
        End Get
    End Property

    ' Return the type of the value that the cell contains.
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return ""
        End Get
    End Property

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        ' Set the value of the editing control to the current cell value.
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' The base call runs first, so this editing control is already in place. A null
        ' value becomes an empty string.
        Dim ctl As VsDataGridViewTreeViewEditingControl = TryCast(Me.DataGridView.EditingControl, VsDataGridViewTreeViewEditingControl)
        ctl.Text = Convert.ToString(Me.Value)
        ctl.TreeView.ImageList = Me.ImageList
        ' PrepareEditingControlForEdit loads the tree for this column index.
        ctl.Column = Me.OwningColumn.Index
    End Sub

End Class
