''' <summary>
''' Liste déroulante dessinée par le contrôle : une image de ImageList devant chaque élément
''' (l'image de même rang que l'élément) quand ImageItemVisible, et l'élément dont la valeur
''' (ValueMember) vaut "0" écrit en Item0ForeColor, avec le texte Item0Text s'il est donné.
''' </summary>
Public Class VSImageComboBox
    Inherits System.Windows.Forms.ComboBox

#Region "Déclarations"

    ''' <summary>
    ''' The image list is only read. Row n draws its image at index n, so the list's order must
    ''' match the order of Items.
    ''' </summary>
    Private _oImageList As ImageList
    ''' <summary>
    ''' Never Nothing: the Item0Text setter turns Nothing into "", so OnDrawItem can test Length
    ''' directly. An empty value keeps the row's own text.
    ''' </summary>
    Private _strItem0Text As String = ""
    Private _Item0ForeColor As Color = Color.Blue
    Private _blnImageItemVisible As Boolean = False

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        ' OwnerDrawFixed makes the ComboBox raise OnDrawItem for every row. All rows share
        ' ItemHeight, and that height caps the image size.
        Me.DrawMode = DrawMode.OwnerDrawFixed
    End Sub

#End Region

#Region "Propriétés"

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.Description("Le contrôle ImageList associé.")> _
    Public Property ImageList() As ImageList
        Get
            Return _oImageList
        End Get
        Set(ByVal Value As ImageList)
            _oImageList = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Indique le texte forcé de l'élément dont ValueMember='0'.")> _
    Public Property Item0Text() As String
        Get
            Return _strItem0Text
        End Get
        Set(ByVal Value As String)
            ' Turning Nothing into "" keeps the Length test in OnDrawItem from failing on a null
            ' string.
            If Value Is Nothing Then Value = ""
            _strItem0Text = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.Description("Indique la couleur du texte de l'élément dont ValueMember='0'.")> _
    Public Property Item0ForeColor() As Color
        Get
            Return _Item0ForeColor
        End Get
        Set(ByVal Value As Color)
            _Item0ForeColor = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique si une image doit être dessinée devant chaque élément.")> _
    Public Property ImageItemVisible() As Boolean
        Get
            Return _blnImageItemVisible
        End Get
        Set(ByVal Value As Boolean)
            _blnImageItemVisible = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Méthodes Privées"

    ''' <summary>
    ''' Vrai quand la valeur de l'élément (ValueMember, ou l'élément lui-même) s'écrit "0".
    ''' </summary>
    Private Function f_Est_Element0(ByVal p_Item As Object) As Boolean
        ' With an empty ValueMember, FilterItemOnProperty returns the item itself. A plain list of
        ' strings or numbers is therefore tested on the items directly.
        Dim w_Valeur As Object = Me.FilterItemOnProperty(p_Item, Me.ValueMember)
        ' An unbound row or a DBNull column value is never treated as the "0" item.
        If w_Valeur Is Nothing OrElse IsDBNull(w_Valeur) Then Return False
        ' The value is compared as text after trimming, so both the integer 0 and the string " 0 "
        ' match.
        Return CStr(w_Valeur).Trim = "0"
    End Function

#End Region

#Region "Dessin du control"

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        ' Index is -1 when there is no row to draw, for example the edit part with nothing
        ' selected. Only the background and focus are drawn then, and Items is never read out of
        ' range.
        If e.Index < 0 OrElse e.Index >= Me.Items.Count Then
            e.DrawFocusRectangle()
            Exit Sub
        End If
        Dim w_Item As Object = Me.Items(e.Index)
        Dim w_strTexte As String = Me.GetItemText(w_Item)
        Dim w_Couleur As Color = e.ForeColor
        Dim w_intGauche As Integer = e.Bounds.Left
        If f_Est_Element0(w_Item) Then
            ' Only the shown text changes. The value and SelectedItem stay the same.
            If _strItem0Text.Length > 0 Then w_strTexte = _strItem0Text
            ' A selected row keeps e.ForeColor, the highlight text colour. Item0ForeColor is used
            ' only on unselected rows.
            If (e.State And DrawItemState.Selected) = 0 Then w_Couleur = _Item0ForeColor
        End If
        If _blnImageItemVisible AndAlso _oImageList IsNot Nothing Then
            ' L'image de même rang que l'élément, réduite à la hauteur de la ligne.
            Dim w_intTaille As Integer = Math.Min(_oImageList.ImageSize.Height, e.Bounds.Height)
            ' The image space is reserved even when the list has fewer images than rows, so all
            ' texts stay aligned in one column.
            If e.Index < _oImageList.Images.Count Then
                ' Worked example: images 16 high in a 20-pixel row give a size of 16 and a top of
                ' Bounds.Top + (20 - 16) \ 2 = Top + 2. A 13-pixel row shrinks them to 13 with a
                ' top offset of 0.
                e.Graphics.DrawImage(_oImageList.Images(e.Index), w_intGauche + 1, e.Bounds.Top + (e.Bounds.Height - w_intTaille) \ 2, w_intTaille, w_intTaille)
            End If
            ' The text starts at 1 pixel of margin, plus the image, plus 2 pixels of gap. With
            ' 16-pixel images, that is Bounds.Left + 19.
            w_intGauche += w_intTaille + 3
        End If
        ' Math.Max keeps the width at zero or more when the image space goes past a very narrow
        ' row.
        Dim w_Rect As New Rectangle(w_intGauche, e.Bounds.Top, Math.Max(0, e.Bounds.Right - w_intGauche), e.Bounds.Height)
        ' EndEllipsis cuts a text that is too long with "..." instead of letting it run past the
        ' row.
        TextRenderer.DrawText(e.Graphics, w_strTexte, e.Font, w_Rect, w_Couleur, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
        e.DrawFocusRectangle()
    End Sub

#End Region

End Class
