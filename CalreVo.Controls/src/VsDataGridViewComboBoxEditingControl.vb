''' <summary>
''' Drop-down editing control of the image cells (VsDataGridViewTextImageCell): lists the entries of
''' its column (Liste) with their image and label, and gives back the code of the chosen entry.
''' Column and EditingControlRowIndex stay -1 until the control has served a cell.
''' </summary>
Public Class VsDataGridViewComboBoxEditingControl
    Inherits ComboBox
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' Grid that assigned itself through EditingControlDataGridView; while it is Nothing, f_Image
    ''' only returns an entry's own image and f_Signaler_Modification reports nothing.
    ''' </summary>
    Private _oGrille As DataGridView
    Private _intLigne As Integer = -1
    Private _intColonne As Integer = -1
    ''' <summary>
    ''' Set to True only by a selection or text change made while the grid's current cell is in edit
    ''' mode, and reset by PrepareEditingControlForEdit and the EditingControlFormattedValue setter;
    ''' VsDataGridViewCell.SetValue reads it through EditingControlValueChanged to leave the cell's
    ''' value alone when the user changed nothing.
    ''' </summary>
    Private _blnValeurModifiee As Boolean = False
    Private _oListe As List(Of VSDataGridViewItemDataSource)

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        ' Owner drawing is what makes the combo box call OnDrawItem, where each entry's image is
        ' drawn before its label.
        Me.DrawMode = DrawMode.OwnerDrawFixed
        Me.TabStop = False
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>Index of the grid column whose list is loaded, -1 before the first edit.</summary>
    Public Property Column() As Integer
        Get
            Return _intColonne
        End Get
        Set(ByVal value As Integer)
            _intColonne = value
        End Set
    End Property

    ''' <summary>Entries shown; the label is displayed and the code is the value.</summary>
    Public Property Liste() As List(Of VSDataGridViewItemDataSource)
        Get
            Return _oListe
        End Get
        Set(ByVal value As List(Of VSDataGridViewItemDataSource))
            _oListe = value
            ' The data source must be removed before Items.Clear, because a combo box refuses
            ' changes to Items while it is bound.
            Me.DataSource = Nothing
            Me.Items.Clear()
            If Not value Is Nothing Then
                ' Display and value members are set before the data source, so binding uses the
                ' label for display and the code for SelectedValue from the start.
                Me.DisplayMember = "Libelle"
                Me.ValueMember = "Code"
                Me.DataSource = value
            End If
        End Set
    End Property

#End Region

#Region "Evènements"

    ''' <summary>Draws the entry's image (its own or the column's image list) then its label.</summary>
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        ' Index is -1 when there is no entry to draw, such as the edit part of an empty list; the
        ' background and focus rectangle are still drawn.
        If e.Index >= 0 AndAlso e.Index < Me.Items.Count Then
            Dim oItem As VSDataGridViewItemDataSource = TryCast(Me.Items(e.Index), VSDataGridViewItemDataSource)
            Dim intGauche As Integer = e.Bounds.X + 2
            If Not oItem Is Nothing Then
                Dim oImage As Image = f_Image(oItem)
                If Not oImage Is Nothing Then
                    ' The image is shrunk to fit the item: a 16x16 image in a 13-pixel item is
                    ' drawn 13x13 at the top of the item, and the label then starts at X+2+13+3 =
                    ' X+18.
                    Dim intHauteur As Integer = Math.Min(oImage.Height, e.Bounds.Height)
                    e.Graphics.DrawImage(oImage, intGauche, e.Bounds.Y + (e.Bounds.Height - intHauteur) \ 2, Math.Min(oImage.Width, e.Bounds.Height), intHauteur)
                    intGauche += Math.Min(oImage.Width, e.Bounds.Height) + 3
                End If
            End If
            Using oPinceau As New SolidBrush(e.ForeColor)
                ' GetItemText goes through DisplayMember, so a bound entry shows its label rather
                ' than its type name.
                e.Graphics.DrawString(Me.GetItemText(Me.Items(e.Index)), e.Font, oPinceau, intGauche, e.Bounds.Y + 1)
            End Using
        End If
        e.DrawFocusRectangle()
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' Both a new selection and typed text count as a change, but only while the grid is
        ' editing, so loading the list outside an edit does not dirty the cell.
        f_Signaler_Modification()
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        f_Signaler_Modification()
    End Sub

#End Region

#Region "Fonctions"

    Private Function f_Image(ByVal p_oItem As VSDataGridViewItemDataSource) As Image
        ' ImageIndex -1 means the entry carries its own Image; any other index is looked up in the
        ' image list of the column being edited, and an index out of range draws no image.
        If p_oItem.ImageIndex = -1 Then Return p_oItem.Image
        ' Column stays -1 until set, so before the first edit no column image is found.
        If _oGrille Is Nothing OrElse _intColonne < 0 OrElse _intColonne >= _oGrille.Columns.Count Then Return Nothing
        Dim oColonne As VSDataGridViewColumn = TryCast(_oGrille.Columns(_intColonne), VSDataGridViewColumn)
        If oColonne Is Nothing OrElse oColonne.ListeImage Is Nothing Then Return Nothing
        If p_oItem.ImageIndex < 0 OrElse p_oItem.ImageIndex >= oColonne.ListeImage.Images.Count Then Return Nothing
        Return oColonne.ListeImage.Images(p_oItem.ImageIndex)
    End Function

    ''' <summary>Marks the grid's current cell as changed while the control edits it.</summary>
    Private Sub f_Signaler_Modification()
        If _oGrille Is Nothing OrElse Not _oGrille.IsCurrentCellInEditMode Then Return
        _blnValeurModifiee = True
        ' Marking the current cell dirty lets the grid commit the chosen value when the edit ends.
        _oGrille.NotifyCurrentCellDirty(True)
    End Sub

#End Region

#Region "Implémentations"

    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return _oGrille
        End Get
        Set(ByVal value As DataGridView)
            _oGrille = value
        End Set
    End Property

    ''' <summary>The code of the chosen entry, or the typed text when no entry is chosen.</summary>
    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.GetEditingControlFormattedValue(DataGridViewDataErrorContexts.Formatting)
        End Get
        Set(ByVal value As Object)
            ' Setting Text raises OnTextChanged, which during an edit sets the change flag and
            ' dirties the cell; the flag is cleared just after, because this value comes from the
            ' grid.
            If value Is Nothing Then Me.Text = String.Empty Else Me.Text = value.ToString
            ' Mono le donne après PrepareEditingControlForEdit : ce n'est pas un choix de l'utilisateur
            _blnValeurModifiee = False
        End Set
    End Property

    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return _intLigne
        End Get
        Set(ByVal value As Integer)
            _intLigne = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return _blnValeurModifiee
        End Get
        Set(ByVal value As Boolean)
            _blnValeurModifiee = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        Me.ForeColor = dataGridViewCellStyle.ForeColor
        ' Only a fully opaque cell back color is copied, since a control's BackColor rejects
        ' transparency unless its style allows it.
        If dataGridViewCellStyle.BackColor.A = 255 Then Me.BackColor = dataGridViewCellStyle.BackColor
    End Sub

    ''' <summary>While the list is open the arrows, Enter and Escape stay with the list.</summary>
    Public Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Masking with KeyCode drops Shift, Ctrl and Alt, so Shift+Down is treated as Down.
        Select Case keyData And Keys.KeyCode
            Case Keys.Up, Keys.Down, Keys.PageUp, Keys.PageDown
                Return True
            Case Keys.Enter, Keys.Escape
                Return Me.DroppedDown
            Case Keys.Left, Keys.Right, Keys.Home, Keys.End
                ' A DropDownList has no text caret, so horizontal and Home/End keys are left to
                ' the grid for moving between cells.
                Return Me.DropDownStyle <> ComboBoxStyle.DropDownList
            Case Else
                ' Any other key goes to the control only when the grid does not ask for it.
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        ' SelectedValue is the entry's code through ValueMember, so code 5 gives "5"; with no
        ' entry chosen the typed text is returned as is.
        If Not Me.SelectedValue Is Nothing Then Return Me.SelectedValue.ToString
        Return Me.Text
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' A DropDownList has no editable text to select, so SelectAll is skipped for it.
        If selectAll AndAlso Me.DropDownStyle <> ComboBoxStyle.DropDownList Then Me.SelectAll()
        ' Preparing the edit does not count as a user change.
        _blnValeurModifiee = False
    End Sub

#End Region

End Class
