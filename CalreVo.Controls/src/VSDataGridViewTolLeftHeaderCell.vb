''' <summary>
''' Top-left header cell that drops the base class's mouse and click handling. The enter, leave,
''' click, move, down and up overrides have empty bodies and never call the base, so the cell reacts
''' to none of these events. Painting is passed straight through to the base header cell, so the
''' corner still draws like a standard top-left header.
''' </summary>
Public Class VSDataGridViewTolLeftHeaderCell
    Inherits System.Windows.Forms.DataGridViewTopLeftHeaderCell

    Public Sub New()
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal rowIndex As Integer)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal rowIndex As Integer)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
    End Sub

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
    End Sub

End Class
