' Draws a grid cell in one of three layouts, chosen by the owning VsDataGridViewTextImageColumn's
' TypeImageTextColumn: an image, an image followed by TextSup, or text followed by ImageSup.
' Editing uses a VsDataGridViewComboBoxEditingControl. Paint lets the base draw first, then
' overlays pieces left to right, each drawing helper returning the x offset where the next piece
' starts. Images come from the column's List item whose Code matches the value, from ListeImage
' keyed by the value text, or from the value itself when it is an Image. Parsing reads the editing
' control's SelectedValue rather than typed text.
Option Strict Off
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections.Generic
Imports System.ComponentModel

Public Class VsDataGridViewTextImageCell
    Inherits VsDataGridViewCell

    Public Sub New()
        MyBase.New()
        Me.Style.Format = ""
    End Sub

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        Dim control As VsDataGridViewComboBoxEditingControl
        Dim bDroppedDown As Boolean = False
        control = TryCast(Me.DataGridView.EditingControl, VsDataGridViewComboBoxEditingControl)
        ' A row index or Column of -1 before the base call marks the control as not yet tied to a
        ' cell, and in that case its list is opened after setup.
        If control.EditingControlRowIndex = -1 OrElse control.Column = -1 Then
            bDroppedDown = True
        End If
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        control = TryCast(Me.DataGridView.EditingControl, VsDataGridViewComboBoxEditingControl)
        ' The list is reloaded only when the control moves to another column; another row of the
        ' same column keeps the list fetched for the earlier row.
        If control.Column <> OwningColumn.Index Then
            control.Column = OwningColumn.Index
            control.Liste = VsDataGridView.getEditControlDataList(OwningColumn.Index, rowIndex)
        End If
        ' Selects the item matching the cell's stored value, read as a String.
        control.SelectedValue = CType(Me.DataGridView.Rows(rowIndex).Cells(OwningColumn.Index).Value, String)
        If bDroppedDown Then
            control.DroppedDown = True
        End If
        ' Without user input the text area is locked to list items. When no item matches the cell
        ' value, the first list item is selected and its value shown.
        If Not OwningColumn.AllowUserInput Then
            control.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            control.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
            control.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
            If Not control.SelectedValue Is Nothing Then
            Else
                If control.Liste IsNot Nothing AndAlso control.Liste.Count > 0 Then
                    control.SelectedItem = control.Liste(0)
                    control.Text = control.SelectedValue
                End If
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(VsDataGridViewComboBoxEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As Type
        Get
            ' Falls back to String while the cell has no owning column.
            If Not OwningColumn Is Nothing Then
                Return OwningColumn.ValueType
            Else
                Return GetType(String)
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return String.Empty
        End Get
    End Property

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' Only a value whose runtime type is exactly DataColumnType passes through. Example: an
        ' Integer in a column whose DataColumnType is String formats to Nothing.
        If Not value Is Nothing AndAlso value.GetType Is OwningColumn.DataColumnType Then
            Return value
        Else
            Return Nothing
        End If
    End Function

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Dim nLeft As Integer = 0

        ' A Nothing value draws nothing at all, not even the base background.
        If Not value Is Nothing Then
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            ' Each helper returns the x offset from the cell's left edge where the next piece
            ' begins. Example: a 16-pixel-wide image followed by TextSup starts the text at 16.
            Select Case (CType(OwningColumn, VsDataGridViewTextImageColumn).TypeImageTextColumn)
                Case VSDataGridViewImageTextCellType.Image
                    nLeft = f_DrawImage(graphics, clipBounds, cellBounds, 0, value)
                Case VSDataGridViewImageTextCellType.ImageText
                    nLeft = f_DrawImage(graphics, clipBounds, cellBounds, 0, value)
                    If (Not TextSup Is Nothing) Then
                        nLeft = f_DrawText(graphics, cellBounds, cellStyle, nLeft, TextSup)
                    End If
                Case VSDataGridViewImageTextCellType.TextImage
                    nLeft = f_DrawText(graphics, cellBounds, cellStyle, 0, value)
                    If (Not Me.ImageSup Is Nothing) Then
                        nLeft = Me.f_DrawImage(graphics, clipBounds, cellBounds, nLeft, Me.ImageSup)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The formatted text is ignored; the result is the editing control's SelectedValue, or 0 when
    ''' nothing is selected.
    ''' </summary>
    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
        Dim control As VsDataGridViewComboBoxEditingControl
        control = TryCast(Me.DataGridView.EditingControl, VsDataGridViewComboBoxEditingControl)
        If control.SelectedValue Is Nothing Then
            Return 0
        Else
            Return control.SelectedValue
        End If
    End Function

    ''' <summary>
    ''' For numeric or string values with a List, the first item whose Code equals value.ToString
    ''' supplies the ListeImage image at its ImageIndex, or its own Image when the index is -1.
    ''' Without a List, ListeImage is searched with the value text as key. An Image value is drawn
    ''' directly. Returns the drawn width, or 0 when nothing matches or the type is not listed.
    ''' </summary>
    Private Function f_DrawImage(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal p_Left As Integer, ByRef p_Value As Object) As Integer
        Dim nImageWidth As Integer
        If Not p_Value Is Nothing Then
            Select Case (p_Value.GetType)
                Case GetType(Integer), GetType(Int16), GetType(Int32), GetType(Int64), GetType(Decimal), GetType(Short), GetType(Byte), GetType(String)
                    If (Not Me.OwningColumn.List Is Nothing) Then
                        Dim item As VSDataGridViewItemDataSource
                        For Each item In Me.OwningColumn.List
                            If item.Code = p_Value.ToString Then
                                If (item.ImageIndex <> -1) Then
                                    nImageWidth = Me.f_DrawImage(graphics, cellBounds, p_Left, Me.OwningColumn.ListeImage.Images.Item(item.ImageIndex))
                                Else
                                    nImageWidth = Me.f_DrawImage(graphics, cellBounds, p_Left, item.Image)
                                End If
                                Return nImageWidth
                            End If
                        Next
                    Else
                        If Me.OwningColumn.ListeImage.Images.ContainsKey(CStr(p_Value)) Then
                            Return Me.f_DrawImage(graphics, cellBounds, p_Left, Me.OwningColumn.ListeImage.Images.Item(CStr(p_Value)))
                        End If
                    End If
                Case GetType(Drawing.Image)
                    Return Me.f_DrawImage(graphics, cellBounds, p_Left, CType(p_Value, Image))
            End Select
        End If
        Return 0
    End Function

    ''' <summary>
    ''' A Nothing image fills the whole cell with Style.BackColor, covering what the base painted,
    ''' and adds no width.
    ''' </summary>
    Private Function f_DrawImage(ByVal graphics As System.Drawing.Graphics, ByVal cellBounds As Rectangle, ByVal p_Left As Integer, ByVal p_Image As Drawing.Image) As Integer
        Dim nImageLeft As Integer
        If p_Image Is Nothing Then
            Dim bckBrush As New SolidBrush(Me.Style.BackColor)
            graphics.FillRectangle(bckBrush, cellBounds)
            bckBrush.Dispose()
            Return 0
        End If

        ' Centres the image vertically, clamped at the top. Example: cell height 22 and image
        ' height 16 give (22 - 16) / 2 = 3; an image taller than the cell starts at the top.
        Dim nImageTop As Integer = CInt((cellBounds.Height - p_Image.Height) / 2)
        If nImageTop < 0 Then nImageTop = 0
        nImageLeft = p_Left
        If nImageLeft < 0 Then nImageLeft = 0
        nImageLeft = nImageLeft + cellBounds.Left
        nImageTop = nImageTop + cellBounds.Top
        graphics.DrawImage(p_Image, New Point(nImageLeft, nImageTop))
        ' Returns only the image width, whereas f_DrawText returns p_Left plus the text width.
        Return p_Image.Width
    End Function

    ''' <summary>
    ''' Text is clipped to the part of the cell right of p_Left and drawn in the cell style's font
    ''' and fore color.
    ''' </summary>
    Private Function f_DrawText(ByVal graphics As System.Drawing.Graphics, ByVal cellBounds As Rectangle, ByVal cellStyle As DataGridViewCellStyle, ByVal p_Left As Integer, ByVal p_Text As String) As Integer
        Dim textRect As Rectangle = New Rectangle()
        Dim fgBrush As SolidBrush

        fgBrush = New SolidBrush(cellStyle.ForeColor)

        textRect.X = cellBounds.X + p_Left
        textRect.Y = cellBounds.Y
        textRect.Width = cellBounds.Width - p_Left
        textRect.Height = cellBounds.Height
        graphics.DrawString(p_Text, cellStyle.Font, fgBrush, textRect)
        fgBrush.Dispose()
        ' The Single width is rounded to Integer on return. Example: p_Left 16 plus a measured
        ' 40.6 gives 56.6, returned as 57.
        Return p_Left + graphics.MeasureString(p_Text, cellStyle.Font).Width
    End Function

End Class
