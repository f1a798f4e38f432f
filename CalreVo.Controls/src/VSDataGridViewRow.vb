''' <summary>
''' Row of a VSDataGridView (the grid's RowTemplate). Copied is set by the grid on the rows of the
''' pending copy; the row header then shows a mark.
''' </summary>
Public Class VSDataGridViewRow
    Inherits DataGridViewRow

    Private _blnCopied As Boolean = False

    Public Sub New()
        MyBase.New()
        Me.HeaderCell = New VSDataGridViewRowHeaderCell
    End Sub

    ''' <summary>True while the row holds cells of the grid's pending copy.</summary>
    Public Property Copied() As Boolean
        Get
            Return _blnCopied
        End Get
        Set(ByVal value As Boolean)
            If _blnCopied = value Then Return
            _blnCopied = value
            If Not Me.DataGridView Is Nothing AndAlso Me.Index >= 0 Then Me.DataGridView.InvalidateRow(Me.Index)
        End Set
    End Property

    Public Overrides Function Clone() As Object
        Dim oLigne As VSDataGridViewRow = CType(MyBase.Clone(), VSDataGridViewRow)
        oLigne._blnCopied = _blnCopied
        Return oLigne
    End Function

End Class

''' <summary>
''' Row header cell of a VSDataGridViewRow: draws a dashed frame in the header of a copied row.
''' </summary>
Public Class VSDataGridViewRowHeaderCell
    Inherits DataGridViewRowHeaderCell

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        If Me.DataGridView Is Nothing OrElse rowIndex < 0 OrElse rowIndex >= Me.DataGridView.Rows.Count Then Return
        Dim oLigne As VSDataGridViewRow = TryCast(Me.DataGridView.Rows.SharedRow(rowIndex), VSDataGridViewRow)
        If oLigne Is Nothing OrElse Not oLigne.Copied Then Return
        Using oCrayon As New Pen(Color.Black)
            oCrayon.DashStyle = Drawing2D.DashStyle.Dash
            graphics.DrawRectangle(oCrayon, cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 5, cellBounds.Height - 5)
        End Using
    End Sub

End Class
