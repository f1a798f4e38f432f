' Part of the stand-in for the third-party Ribbon control: the check box, the combo box, the
' text box, the item group and the quick-access toolbar.
Namespace System.Windows.Forms

    Public Class RibbonCheckBox
        Inherits RibbonItem

        Private _blnChecked As Boolean

        Public Event CheckBoxCheckChanged As EventHandler

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property Checked As Boolean
            Get
                Return _blnChecked
            End Get
            Set(ByVal p_value As Boolean)
                If _blnChecked <> p_value Then
                    _blnChecked = p_value
                    f_Redessiner(False)
                    RaiseEvent CheckBoxCheckChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>A click toggles the box, then raises Click.</summary>
        Friend Overrides Sub f_Cliquer(ByVal p_oPoint As Point?)
            If Not Actif Then Exit Sub
            Checked = Not _blnChecked
            OnClick(EventArgs.Empty)
        End Sub

        Friend Overrides Function f_Taille(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_eMode As RibbonElementSizeMode) As Size
            Return New Size(6 + 13 + 4 + RibbonRendu.f_LargeurTexte(p_oGraphics, p_oFont, Text) + 4, RibbonRendu.HauteurLigne)
        End Function

        Friend Overrides Sub f_Dessiner(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font)
            RibbonRendu.f_DessinerFondEtat(p_oGraphics, Bounds, Me, False)
            Dim l_rctCase As New Rectangle(Bounds.X + 4, Bounds.Y + (Bounds.Height - 13) \ 2, 13, 13)
            ControlPaint.DrawCheckBox(p_oGraphics, l_rctCase, If(_blnChecked, ButtonState.Checked, ButtonState.Normal) Or If(Actif, ButtonState.Normal, ButtonState.Inactive) Or ButtonState.Flat)
            RibbonRendu.f_DessinerTexte(p_oGraphics, p_oFont, Text, New Rectangle(l_rctCase.Right + 4, Bounds.Y, Bounds.Width - 21, Bounds.Height), Actif, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
        End Sub

    End Class

    ''' <summary>
    ''' A text box with its label: the label is the item's Text, the box shows TextBoxText, and
    ''' its image (left of the box, or right with PositionImageDroite) raises ClickImage when
    ''' ImageClickable. With AllowTextEdit, a click lets the user type the text.
    ''' </summary>
    Public Class RibbonTextBox
        Inherits RibbonItem

#Region "Déclarations"

        Private _strTextBoxText As String
        Private _blnAllowTextEdit As Boolean = True
        Private _intLabelWidth As Integer
        Private _intTextBoxWidth As Integer = 100
        Private _blnImageClickable As Boolean
        Private _blnPositionImageDroite As Boolean
        Private _oEdition As TextBox

#End Region

        Public Event ClickImage As EventHandler

        Public Sub New()
            MyBase.New()
        End Sub

#Region "Propriétés"

        Public Property TextBoxText As String
            Get
                Return _strTextBoxText
            End Get
            Set(ByVal p_value As String)
                If _strTextBoxText <> p_value Then
                    _strTextBoxText = p_value
                    f_Redessiner(False)
                End If
            End Set
        End Property

        Public Property AllowTextEdit As Boolean
            Get
                Return _blnAllowTextEdit
            End Get
            Set(ByVal p_value As Boolean)
                _blnAllowTextEdit = p_value
            End Set
        End Property

        ''' <summary>Width of the label (0: the width of its text).</summary>
        Public Property LabelWidth As Integer
            Get
                Return _intLabelWidth
            End Get
            Set(ByVal p_value As Integer)
                _intLabelWidth = p_value
                f_Redessiner(True)
            End Set
        End Property

        Public Property TextBoxWidth As Integer
            Get
                Return _intTextBoxWidth
            End Get
            Set(ByVal p_value As Integer)
                _intTextBoxWidth = p_value
                f_Redessiner(True)
            End Set
        End Property

        Public Property ImageClickable As Boolean
            Get
                Return _blnImageClickable
            End Get
            Set(ByVal p_value As Boolean)
                _blnImageClickable = p_value
            End Set
        End Property

        Public Property PositionImageDroite As Boolean
            Get
                Return _blnPositionImageDroite
            End Get
            Set(ByVal p_value As Boolean)
                _blnPositionImageDroite = p_value
                f_Redessiner(False)
            End Set
        End Property

        Friend ReadOnly Property ImageAffichee As Image
            Get
                Return PetiteImage
            End Get
        End Property

#End Region

#Region "Mise en page et dessin"

        Private Function f_LargeurLabel(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font) As Integer
            If _intLabelWidth > 0 Then Return _intLabelWidth
            Dim l_intTexte As Integer = RibbonRendu.f_LargeurTexte(p_oGraphics, p_oFont, Text)
            Return If(l_intTexte > 0, l_intTexte + 6, 0)
        End Function

        Friend Overrides Function f_Taille(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_eMode As RibbonElementSizeMode) As Size
            Dim l_intImage As Integer = If(ImageAffichee Is Nothing, 0, RibbonRendu.PetiteImage + 4)
            Return New Size(4 + l_intImage + f_LargeurLabel(p_oGraphics, p_oFont) + _intTextBoxWidth + 4, RibbonRendu.HauteurLigne)
        End Function

        Friend Function f_ZoneImage() As Rectangle
            If ImageAffichee Is Nothing Then Return Rectangle.Empty
            If _blnPositionImageDroite Then
                Return New Rectangle(Bounds.Right - RibbonRendu.PetiteImage - 4, Bounds.Y + (Bounds.Height - RibbonRendu.PetiteImage) \ 2, RibbonRendu.PetiteImage, RibbonRendu.PetiteImage)
            End If
            Return New Rectangle(Bounds.X + 3, Bounds.Y + (Bounds.Height - RibbonRendu.PetiteImage) \ 2, RibbonRendu.PetiteImage, RibbonRendu.PetiteImage)
        End Function

        Friend Function f_ZoneBoite(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font) As Rectangle
            Dim l_intX As Integer = Bounds.X + 4 + If(ImageAffichee Is Nothing OrElse _blnPositionImageDroite, 0, RibbonRendu.PetiteImage + 4) + f_LargeurLabel(p_oGraphics, p_oFont)
            Return New Rectangle(l_intX, Bounds.Y + 2, _intTextBoxWidth, Bounds.Height - 4)
        End Function

        Friend Overrides Sub f_Dessiner(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font)
            RibbonRendu.f_DessinerFondEtat(p_oGraphics, Bounds, Me, False)
            Dim l_rctImage As Rectangle = f_ZoneImage()
            If Not l_rctImage.IsEmpty Then RibbonRendu.f_DessinerImage(p_oGraphics, ImageAffichee, l_rctImage, Actif)
            Dim l_rctBoite As Rectangle = f_ZoneBoite(p_oGraphics, p_oFont)
            Dim l_intLabel As Integer = f_LargeurLabel(p_oGraphics, p_oFont)
            RibbonRendu.f_DessinerTexte(p_oGraphics, p_oFont, Text, New Rectangle(l_rctBoite.X - l_intLabel, Bounds.Y, l_intLabel, Bounds.Height), Actif, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            f_DessinerBoite(p_oGraphics, p_oFont, l_rctBoite, _strTextBoxText)
        End Sub

        Friend Sub f_DessinerBoite(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_rctBoite As Rectangle, ByVal p_strTexte As String)
            p_oGraphics.FillRectangle(If(Actif, Brushes.White, SystemBrushes.Control), p_rctBoite)
            Using l_oStylo As New Pen(RibbonRendu.CouleurBord)
                p_oGraphics.DrawRectangle(l_oStylo, p_rctBoite.X, p_rctBoite.Y, p_rctBoite.Width - 1, p_rctBoite.Height - 1)
            End Using
            RibbonRendu.f_DessinerTexte(p_oGraphics, p_oFont, p_strTexte, New Rectangle(p_rctBoite.X + 2, p_rctBoite.Y, p_rctBoite.Width - 4, p_rctBoite.Height), Actif, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
        End Sub

#End Region

#Region "Clic"

        ''' <summary>
        ''' A click on a clickable image raises ClickImage; a click on the box of an editable
        ''' text box opens it for typing; any other click raises Click.
        ''' </summary>
        Friend Overrides Sub f_Cliquer(ByVal p_oPoint As Point?)
            If Not Actif Then Exit Sub
            If p_oPoint.HasValue AndAlso _blnImageClickable AndAlso f_ZoneImage().Contains(p_oPoint.Value) Then
                RaiseEvent ClickImage(Me, EventArgs.Empty)
                Exit Sub
            End If
            Dim l_oRibbon As Ribbon = f_Ribbon()
            If p_oPoint.HasValue AndAlso _blnAllowTextEdit AndAlso l_oRibbon IsNot Nothing Then
                Using l_oGraphics As Graphics = l_oRibbon.CreateGraphics()
                    Dim l_rctBoite As Rectangle = f_ZoneBoite(l_oGraphics, l_oRibbon.Font)
                    If l_rctBoite.Contains(p_oPoint.Value) Then
                        f_Editer(l_oRibbon, l_rctBoite)
                        Exit Sub
                    End If
                End Using
            End If
            OnClick(EventArgs.Empty)
        End Sub

        ''' <summary>Puts a text box over the box; Enter or leaving it keeps the text, Escape drops it.</summary>
        Private Sub f_Editer(ByVal p_oRibbon As Ribbon, ByVal p_rctBoite As Rectangle)
            _oEdition = New TextBox()
            _oEdition.BorderStyle = BorderStyle.None
            _oEdition.Font = p_oRibbon.Font
            _oEdition.Text = _strTextBoxText
            _oEdition.Bounds = New Rectangle(p_rctBoite.X + 2, p_rctBoite.Y + 2, p_rctBoite.Width - 4, p_rctBoite.Height - 4)
            p_oRibbon.Controls.Add(_oEdition)
            AddHandler _oEdition.KeyDown, Sub(sender, e)
                                              If e.KeyCode = Keys.Enter Then f_FinEdition(True)
                                              If e.KeyCode = Keys.Escape Then f_FinEdition(False)
                                          End Sub
            AddHandler _oEdition.LostFocus, Sub(sender, e) f_FinEdition(True)
            _oEdition.Focus()
            _oEdition.SelectAll()
        End Sub

        Private Sub f_FinEdition(ByVal p_blnGarder As Boolean)
            If _oEdition Is Nothing Then Exit Sub
            Dim l_oEdition As TextBox = _oEdition
            _oEdition = Nothing
            If p_blnGarder Then TextBoxText = l_oEdition.Text
            If l_oEdition.Parent IsNot Nothing Then l_oEdition.Parent.Controls.Remove(l_oEdition)
            l_oEdition.Dispose()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' A combo box: a text box whose drop-down lists DropDownItems. Choosing an item selects it
    ''' (Selected_Item, Selected_Value, the box's text), raises Selection_Changed, then the
    ''' item's Click.
    ''' </summary>
    Public Class RibbonComboBox
        Inherits RibbonTextBox

        Private _colDropDownItems As RibbonItemCollection
        Private _oSelected_Item As RibbonItem
        Private _strSelected_Value As String
        Private _oMenu As ContextMenuStrip

        Public Event Selection_Changed As EventHandler

        Public Sub New()
            MyBase.New()
            _colDropDownItems = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property DropDownItems As RibbonItemCollection
            Get
                Return _colDropDownItems
            End Get
        End Property

        ''' <summary>The selected item, Nothing when no item has the selected value.</summary>
        Public ReadOnly Property Selected_Item As RibbonItem
            Get
                If _oSelected_Item IsNot Nothing AndAlso Not _colDropDownItems.Contains(_oSelected_Item) Then Return Nothing
                Return _oSelected_Item
            End Get
        End Property

        ''' <summary>
        ''' Value of the selected item. Setting it selects the item with that value (none when no
        ''' item has it; the value is then kept as given).
        ''' </summary>
        Public Property Selected_Value As String
            Get
                If Selected_Item IsNot Nothing Then Return Selected_Item.Value
                Return _strSelected_Value
            End Get
            Set(ByVal p_value As String)
                _strSelected_Value = p_value
                f_Selectionner(_colDropDownItems.FirstOrDefault(Function(i) Not TypeOf i Is RibbonSeparator AndAlso String.Equals(i.Value, p_value)))
            End Set
        End Property

        ''' <summary>The value of a combo is its selected value.</summary>
        Public Overrides Property Value As String
            Get
                If Selected_Item IsNot Nothing Then Return Selected_Item.Value
                Return MyBase.Value
            End Get
            Set(ByVal p_value As String)
                MyBase.Value = p_value
            End Set
        End Property

        Friend Overrides Function f_Enfants() As IEnumerable(Of RibbonItem)
            Return _colDropDownItems
        End Function

        ''' <summary>Selects p_oItem; raises Selection_Changed when the selection changes.</summary>
        Private Sub f_Selectionner(ByVal p_oItem As RibbonItem)
            Dim l_blnChange As Boolean = p_oItem IsNot Selected_Item
            _oSelected_Item = p_oItem
            For Each l_oBouton As RibbonButton In _colDropDownItems.OfType(Of RibbonButton)()
                l_oBouton.Checked = l_oBouton Is p_oItem
            Next
            TextBoxText = If(p_oItem Is Nothing, String.Empty, p_oItem.Text)
            If l_blnChange Then RaiseEvent Selection_Changed(Me, EventArgs.Empty)
        End Sub

        Private Sub f_Choisir(ByVal p_oItem As RibbonItem)
            If Not p_oItem.Actif Then Exit Sub
            _strSelected_Value = p_oItem.Value
            f_Selectionner(p_oItem)
            p_oItem.f_LeverClick()
        End Sub

        ''' <summary>A click anywhere on the combo opens its list.</summary>
        Friend Overrides Sub f_Cliquer(ByVal p_oPoint As Point?)
            If Not Actif Then Exit Sub
            Dim l_oRibbon As Ribbon = f_Ribbon()
            If l_oRibbon Is Nothing Then Exit Sub
            If _oMenu IsNot Nothing Then _oMenu.Close()
            _oMenu = New ContextMenuStrip()
            RibbonRendu.f_RemplirMenu(_oMenu.Items, _colDropDownItems, AddressOf f_Choisir, Function(i) i Is Selected_Item)
            Using l_oGraphics As Graphics = l_oRibbon.CreateGraphics()
                RibbonRendu.f_AfficherMenu(_oMenu, l_oRibbon, f_ZoneBoite(l_oGraphics, l_oRibbon.Font), False)
            End Using
        End Sub

        Friend Overrides Function f_Taille(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_eMode As RibbonElementSizeMode) As Size
            Dim l_oTaille As Size = MyBase.f_Taille(p_oGraphics, p_oFont, p_eMode)
            Return New Size(l_oTaille.Width + RibbonRendu.LargeurFleche, l_oTaille.Height)
        End Function

        Friend Overrides Sub f_Dessiner(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font)
            MyBase.f_Dessiner(p_oGraphics, p_oFont)
            Dim l_rctBoite As Rectangle = f_ZoneBoite(p_oGraphics, p_oFont)
            RibbonRendu.f_DessinerFleche(p_oGraphics, New Rectangle(l_rctBoite.Right, l_rctBoite.Y, RibbonRendu.LargeurFleche, l_rctBoite.Height), RibbonArrowDirection.Down, New Size(5, 3))
        End Sub

    End Class

    ''' <summary>
    ''' A row of items drawn side by side in their compact or medium form.
    ''' </summary>
    Public Class RibbonItemGroup
        Inherits RibbonItem

        Private _colItems As RibbonItemCollection
        Private _blnDrawBackground As Boolean = True

        Public Sub New()
            MyBase.New()
            _colItems = New RibbonItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _colItems
            End Get
        End Property

        ''' <summary>Draws a frame behind the group's items.</summary>
        Public Property DrawBackground As Boolean
            Get
                Return _blnDrawBackground
            End Get
            Set(ByVal p_value As Boolean)
                _blnDrawBackground = p_value
                f_Redessiner(False)
            End Set
        End Property

        Friend Overrides Function f_Enfants() As IEnumerable(Of RibbonItem)
            Return _colItems
        End Function

        ''' <summary>The items of a group are drawn at most Medium.</summary>
        Private Function f_ModeEnfant(ByVal p_oItem As RibbonItem) As RibbonElementSizeMode
            Return p_oItem.f_Mode(RibbonElementSizeMode.Medium)
        End Function

        Friend Overrides Function f_Taille(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_eMode As RibbonElementSizeMode) As Size
            Dim l_intLargeur As Integer = 2
            For Each l_oItem As RibbonItem In _colItems.Where(Function(i) i.Visible)
                l_intLargeur += l_oItem.f_Taille(p_oGraphics, p_oFont, f_ModeEnfant(l_oItem)).Width
            Next
            Return New Size(l_intLargeur + 2, RibbonRendu.HauteurLigne)
        End Function

        Friend Overrides Sub f_Placer(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_rctZone As Rectangle)
            MyBase.f_Placer(p_oGraphics, p_oFont, p_rctZone)
            Dim l_intX As Integer = p_rctZone.X + 2
            For Each l_oItem As RibbonItem In _colItems.Where(Function(i) i.Visible)
                l_oItem.ModeCourant = f_ModeEnfant(l_oItem)
                Dim l_intLargeur As Integer = l_oItem.f_Taille(p_oGraphics, p_oFont, l_oItem.ModeCourant).Width
                l_oItem.f_Placer(p_oGraphics, p_oFont, New Rectangle(l_intX, p_rctZone.Y, l_intLargeur, p_rctZone.Height))
                l_intX += l_intLargeur
            Next
        End Sub

        Friend Overrides Sub f_Dessiner(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font)
            If _blnDrawBackground Then
                Using l_oPinceau As New SolidBrush(Color.White), l_oStylo As New Pen(RibbonRendu.CouleurBord)
                    p_oGraphics.FillRectangle(l_oPinceau, Bounds.X, Bounds.Y + 1, Bounds.Width - 1, Bounds.Height - 3)
                    p_oGraphics.DrawRectangle(l_oStylo, Bounds.X, Bounds.Y + 1, Bounds.Width - 1, Bounds.Height - 3)
                End Using
            End If
            For Each l_oItem As RibbonItem In _colItems.Where(Function(i) i.Visible)
                l_oItem.f_Dessiner(p_oGraphics, p_oFont)
            Next
        End Sub

        Friend Overrides Function f_ItemA(ByVal p_oPoint As Point) As RibbonItem
            If Not Visible OrElse Not Bounds.Contains(p_oPoint) Then Return Nothing
            Return f_ItemDans(_colItems, p_oPoint)
        End Function

    End Class

    ''' <summary>
    ''' The quick-access toolbar: a row of small buttons in the ribbon's caption strip. With
    ''' DropDownButtonVisible, an arrow after them lists them in a menu.
    ''' </summary>
    Public Class RibbonQuickAccessToolbar
        Inherits RibbonItem

        Private _colItems As RibbonItemCollection
        Private _blnDropDownButtonVisible As Boolean = True
        Private _oMenu As ContextMenuStrip
        Friend BoundsFleche As Rectangle

        Friend Sub New(ByVal p_oRibbon As Ribbon)
            MyBase.New()
            _colItems = New RibbonItemCollection(Me)
            Proprietaire = p_oRibbon
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _colItems
            End Get
        End Property

        Public Property DropDownButtonVisible As Boolean
            Get
                Return _blnDropDownButtonVisible
            End Get
            Set(ByVal p_value As Boolean)
                _blnDropDownButtonVisible = p_value
                f_Redessiner(True)
            End Set
        End Property

        Friend Overrides Function f_Enfants() As IEnumerable(Of RibbonItem)
            Return _colItems
        End Function

        Friend Overrides Sub f_Placer(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_rctZone As Rectangle)
            Dim l_intX As Integer = p_rctZone.X
            For Each l_oItem As RibbonItem In _colItems.Where(Function(i) i.Visible)
                l_oItem.ModeCourant = RibbonElementSizeMode.Compact
                Dim l_intLargeur As Integer = l_oItem.f_Taille(p_oGraphics, p_oFont, RibbonElementSizeMode.Compact).Width
                l_oItem.f_Placer(p_oGraphics, p_oFont, New Rectangle(l_intX, p_rctZone.Y, l_intLargeur, p_rctZone.Height))
                l_intX += l_intLargeur
            Next
            BoundsFleche = If(_blnDropDownButtonVisible, New Rectangle(l_intX, p_rctZone.Y, RibbonRendu.LargeurFleche, p_rctZone.Height), Rectangle.Empty)
            l_intX += BoundsFleche.Width
            Bounds = New Rectangle(p_rctZone.X, p_rctZone.Y, l_intX - p_rctZone.X, p_rctZone.Height)
        End Sub

        Friend Overrides Sub f_Dessiner(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font)
            For Each l_oItem As RibbonItem In _colItems.Where(Function(i) i.Visible)
                l_oItem.f_Dessiner(p_oGraphics, p_oFont)
            Next
            If Not BoundsFleche.IsEmpty Then RibbonRendu.f_DessinerFleche(p_oGraphics, BoundsFleche, RibbonArrowDirection.Down, New Size(5, 3))
        End Sub

        Friend Overrides Function f_ItemA(ByVal p_oPoint As Point) As RibbonItem
            If Not Visible Then Return Nothing
            If BoundsFleche.Contains(p_oPoint) Then Return Me
            Return f_ItemDans(_colItems, p_oPoint)
        End Function

        ''' <summary>The arrow lists the toolbar's buttons in a menu.</summary>
        Friend Overrides Sub f_Cliquer(ByVal p_oPoint As Point?)
            Dim l_oRibbon As Ribbon = f_Ribbon()
            If l_oRibbon Is Nothing Then Exit Sub
            If _oMenu IsNot Nothing Then _oMenu.Close()
            _oMenu = New ContextMenuStrip()
            RibbonRendu.f_RemplirMenu(_oMenu.Items, _colItems, AddressOf RibbonRendu.f_CliquerDepuisMenu, AddressOf RibbonRendu.f_EstCoche)
            RibbonRendu.f_AfficherMenu(_oMenu, l_oRibbon, BoundsFleche, False)
        End Sub

    End Class

End Namespace
