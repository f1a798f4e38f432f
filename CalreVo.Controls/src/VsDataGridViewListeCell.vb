Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports System.ComponentModel

''' <summary>
''' Cell that saves an entry's Code and shows its Libelle. Entries come from OwningColumn.List and
''' are read by late binding, so each entry must expose Code and Libelle.
''' </summary>
Public Class VsDataGridViewListeCell
    Inherits VsDataGridViewCell
    
#Region " Properties "

    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            Return GetType(VsDataGridViewListeEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As System.Type
        Get
            ' The stored type follows the column, so a code can be an Integer or a String. A cell
            ' not yet in a column falls back to String.
            If Not MyBase.OwningColumn Is Nothing Then
                Return MyBase.OwningColumn.ValueType
            End If
            Return GetType(String)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            ' New rows start with an empty string, even when the column type is an integer.
            Return String.Empty
        End Get
    End Property

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Permet de positionner la cellule
    ''' </summary>
    ''' <param name="rowIndex"></param>
    ''' <param name="initialFormattedValue"></param>
    ''' <param name="dataGridViewCellStyle"></param>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)

        '------
        '------ Positionnement de la cellule en cours de positionnement
        '------
        Dim ctlListe As VsDataGridViewListeEditingControl = TryCast(Me.DataGridView.EditingControl, VsDataGridViewListeEditingControl)

        '----- Mise à Jour de la liste
        ctlListe.Initialise = True

        '----- Gestion de sélection 
        ctlListe.ValueMember = "Code"
        ' These names must match the property names of the list entries.
        ctlListe.DisplayMember = "Libelle"
        ' The list is rebuilt at every edit start, so changes to OwningColumn.List show at the
        ' next edit. Clearing first keeps entries from being added twice.
        ctlListe.Items.Clear()
        For Each _Item As Object In Me.OwningColumn.List
            Dim _Index As Integer = ctlListe.Items.Add(_Item)
            ' If several entries share the code, the last match stays selected. With no match,
            ' nothing is selected.
            If Convert.ToString(Me.Value) = Convert.ToString(_Item.Code) Then
                ctlListe.SelectedIndex = _Index
            End If
        Next
        ctlListe.Initialise = False
    End Sub

    ''' <summary>
    ''' Gestion de l'affichage de la Cellule
    ''' </summary>
    ''' <param name="setLocation"></param>
    ''' <param name="setSize"></param>
    ''' <param name="cellBounds"></param>
    ''' <param name="cellClip"></param>
    ''' <param name="cellStyle"></param>
    ''' <param name="singleVerticalBorderAdded"></param>
    ''' <param name="singleHorizontalBorderAdded"></param>
    ''' <param name="isFirstDisplayedColumn"></param>
    ''' <param name="isFirstDisplayedRow"></param>
    Public Overrides Sub PositionEditingControl(ByVal setLocation As Boolean, ByVal setSize As Boolean, ByVal cellBounds As System.Drawing.Rectangle, ByVal cellClip As System.Drawing.Rectangle, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal singleVerticalBorderAdded As Boolean, ByVal singleHorizontalBorderAdded As Boolean, ByVal isFirstDisplayedColumn As Boolean, ByVal isFirstDisplayedRow As Boolean)
        MyBase.PositionEditingControl(setLocation, setSize, cellBounds, cellClip, cellStyle, singleVerticalBorderAdded, singleHorizontalBorderAdded, isFirstDisplayedColumn, isFirstDisplayedRow)

    End Sub

    ''' <summary>
    ''' Determine la veleur à sauvegarder en fonction de
    ''' ce qui a été choisie (Le libellé ou le Code
    ''' du libellé
    ''' </summary>
    ''' <param name="formattedValue">Objet géééré par le controle</param>
    ''' <param name="cellStyle">Style de la cellule</param>
    ''' <param name="formattedValueTypeConverter"></param>
    ''' <param name="valueTypeConverter"></param>
    ''' <returns></returns>
    ''' <remarks>Utiliser l'objet renvoyé par le contrôle afin de connaitre la valeur.</remarks>
    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As TypeConverter, ByVal valueTypeConverter As TypeConverter) As Object

        Dim ctlListe As VsDataGridViewListeEditingControl = TryCast(Me.DataGridView.EditingControl, VsDataGridViewListeEditingControl)
        ' The saved value comes from the editing control's selection. formattedValue is not read.
        If Not ctlListe.SelectedItem Is Nothing Then
            Return ctlListe.SelectedItem.Code

        End If
        ' With no selection, an Int32 or Int64 column gets -1 and every other type gets an empty
        ' string.
        Select Case Me.ValueType.FullName
            Case "System.Int32", _
                    "System.Int64", _
                    "System.Int"
                Return -1

            Case "System.String"
                Return String.Empty

            Case Else
                Return String.Empty

        End Select

    End Function

    ''' <summary>
    ''' Permet l'affichage de la valeur
    ''' De la cellule à l'écran.
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="clipBounds"></param>
    ''' <param name="cellBounds"></param>
    ''' <param name="rowIndex"></param>
    ''' <param name="cellState"></param>
    ''' <param name="value">Objet Stocké</param>
    ''' <param name="formattedValue">Objet formué affichable</param>
    ''' <param name="errorText"></param>
    ''' <param name="cellStyle"></param>
    ''' <param name="advancedBorderStyle"></param>
    ''' <param name="paintParts"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Dim _Left As Integer = 0

        ' A value of Nothing paints nothing at all, not even the background.
        If Not value Is Nothing Then
            ' The base paints the background and borders with empty text, and the label is drawn
            ' on top.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, "", "", errorText, cellStyle, advancedBorderStyle, paintParts)
            ' Each entry whose code matches is drawn. A code with no match leaves the cell blank.
            For Each _Item As Object In Me.OwningColumn.List
                If Convert.ToString(_Item.Code) = Convert.ToString(value) Then
                    Call f_DrawText(graphics, cellBounds, cellStyle, _Left, _Item.Libelle)

                End If
            Next

        End If

    End Sub

#End Region

#Region "Fonctions"
    Private Sub f_DrawText(ByVal graphics As System.Drawing.Graphics, _
                           ByVal cellBounds As System.Drawing.Rectangle, _
                           ByVal cellStyle As DataGridViewCellStyle, _
                           ByVal p_Left As Integer, _
                           ByVal p_Text As String)
        '------
        Dim _Brush As SolidBrush
        Dim _Drawing As StringFormat
        '----
        Dim _DrawingObject As Rectangle = New Rectangle
        _DrawingObject.X = cellBounds.X
        _DrawingObject.Y = cellBounds.Y
        _DrawingObject.Width = cellBounds.Width
        _DrawingObject.Height = cellBounds.Height

        '----- Gestion congifuration de l'affichage
        _Drawing = New StringFormat
        ' The text is centred vertically and fills the full cell bounds with no padding.
        _Drawing.LineAlignment = StringAlignment.Center

        ' A selected cell uses the selection fore colour so the text stays readable on the
        ' selection background.
        If Me.Selected Then
            _Brush = New SolidBrush(cellStyle.SelectionForeColor)
        Else
            _Brush = New SolidBrush(cellStyle.ForeColor)
        End If

        '----- Affichage de la Chaine de caractères
        graphics.DrawString(p_Text, cellStyle.Font, _Brush, _DrawingObject, _Drawing)
        _Brush.Dispose()
        _Drawing.Dispose()

    End Sub
#End Region

End Class
