''' <summary>
''' Text cell of a VSDataGridView and base of the list, tree and image cells. It reaches its column
''' as a VSDataGridViewColumn, keeps an extra text and image drawn by the image cells, and draws a
''' boolean column as a check box.
''' </summary>
Public Class VsDataGridViewCell
    Inherits DataGridViewTextBoxCell

    Private _strTextSup As String
    Private _oImageSup As Image

#Region "Propriétés"

    Public Shadows ReadOnly Property OwningColumn() As VSDataGridViewColumn
        Get
            Return TryCast(MyBase.OwningColumn, VSDataGridViewColumn)
        End Get
    End Property

    ''' <summary>Image list of the column, Nothing while the cell has no column.</summary>
    Public ReadOnly Property ImageList() As ImageList
        Get
            If Me.OwningColumn Is Nothing Then Return Nothing
            Return Me.OwningColumn.ListeImage
        End Get
    End Property

    ''' <summary>Text drawn after the image by an image-and-text cell.</summary>
    Public Property TextSup() As String
        Get
            Return _strTextSup
        End Get
        Set(ByVal value As String)
            _strTextSup = value
        End Set
    End Property

    ''' <summary>Image drawn after the text by a text-and-image cell.</summary>
    Public Property ImageSup() As Image
        Get
            Return _oImageSup
        End Get
        Set(ByVal value As Image)
            _oImageSup = value
        End Set
    End Property

#End Region

#Region "Méthodes"

    Public Overrides Function Clone() As Object
        Dim oCellule As VsDataGridViewCell = CType(MyBase.Clone(), VsDataGridViewCell)
        oCellule._strTextSup = _strTextSup
        oCellule._oImageSup = _oImageSup
        Return oCellule
    End Function

    ''' <summary>
    ''' A boolean column shows a check box instead of True/False; other cells paint as text cells.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        If Me.OwningColumn Is Nothing OrElse Me.OwningColumn.ColumnType <> eTextBoxColumnType.ColBool Then
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            Return
        End If

        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, String.Empty, errorText, cellStyle, advancedBorderStyle, paintParts)
        Dim intCote As Integer = Math.Min(13, Math.Max(0, cellBounds.Height - 4))
        If intCote = 0 Then Return
        Dim oCase As New Rectangle(cellBounds.X + (cellBounds.Width - intCote) \ 2, cellBounds.Y + (cellBounds.Height - intCote) \ 2, intCote, intCote)
        Dim eEtat As ButtonState = ButtonState.Flat
        If f_Est_Coche(value) Then eEtat = eEtat Or ButtonState.Checked
        ControlPaint.DrawCheckBox(graphics, oCase, eEtat)
    End Sub

    ''' <summary>
    ''' Sous Mono, la cellule texte met sa propre zone de texte à la place du contrôle d'édition que
    ''' la grille a créé d'après EditType : une cellule dont le contrôle n'est pas une zone de texte
    ''' (liste, arbre) garde le sien.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        If GetType(TextBox).IsAssignableFrom(Me.EditType) OrElse Type.GetType("Mono.Runtime") Is Nothing Then
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        End If
    End Sub

    ''' <summary>
    ''' Sous Mono, la grille reprend aussi la valeur d'une édition que l'utilisateur n'a pas changée
    ''' (0 pour une liste où rien n'est choisi) : la cellule garde alors la sienne.
    ''' </summary>
    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        Dim oEdition As IDataGridViewEditingControl = TryCast(If(Me.IsInEditMode, Me.DataGridView.EditingControl, Nothing), IDataGridViewEditingControl)
        If oEdition IsNot Nothing AndAlso Not oEdition.EditingControlValueChanged _
            AndAlso Object.Equals(value, Me.ParseFormattedValue(Me.EditedFormattedValue, Me.InheritedStyle, Nothing, Nothing)) Then Return False
        Return MyBase.SetValue(rowIndex, value)
    End Function

#End Region

#Region "Fonctions"

    ''' <summary>True for True, a non-zero number or the text "True"; False for DBNull or Nothing.</summary>
    Friend Shared Function f_Est_Coche(ByVal p_oValeur As Object) As Boolean
        If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return False
        Dim blnValeur As Boolean
        If TypeOf p_oValeur Is Boolean Then Return CBool(p_oValeur)
        If Boolean.TryParse(p_oValeur.ToString, blnValeur) Then Return blnValeur
        If IsNumeric(p_oValeur) Then Return CDbl(p_oValeur) <> 0
        Return False
    End Function

#End Region

End Class
