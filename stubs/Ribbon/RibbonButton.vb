' Part of the stand-in for the third-party Ribbon control: the button (plain, check, drop-down
' and split styles, with drop-down items), the orb menu entry and the separator.
Namespace System.Windows.Forms

    Public Class RibbonButton
        Inherits RibbonItem

#Region "Déclarations"

        Private _oSmallImage As Image
        Private _eStyle As RibbonButtonStyle = RibbonButtonStyle.Normal
        Private _eDropDownArrowDirection As RibbonArrowDirection = RibbonArrowDirection.Down
        Private _oDropDownArrowSize As New Size(5, 3)
        Private _colDropDownItems As RibbonItemCollection
        Private _blnChecked As Boolean
        Private _blnCheckOnClick As Boolean
        Private _blnIsGrouped As Boolean
        Private _blnToolTipVisible As Boolean
        Private _oMenu As ContextMenuStrip

#End Region

#Region "Constructeur"

        Public Sub New()
            MyBase.New()
            _colDropDownItems = New RibbonItemCollection(Me)
        End Sub

        Public Sub New(ByVal p_strTexte As String)
            MyBase.New(p_strTexte)
            _colDropDownItems = New RibbonItemCollection(Me)
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>Small image (16 x 16), drawn in the Medium and Compact modes and in menus.</summary>
        Public Property SmallImage As Image
            Get
                Return _oSmallImage
            End Get
            Set(ByVal p_value As Image)
                _oSmallImage = p_value
                f_Redessiner(False)
            End Set
        End Property

        Public Property Style As RibbonButtonStyle
            Get
                Return _eStyle
            End Get
            Set(ByVal p_value As RibbonButtonStyle)
                _eStyle = p_value
                f_Redessiner(True)
            End Set
        End Property

        Public Property DropDownArrowDirection As RibbonArrowDirection
            Get
                Return _eDropDownArrowDirection
            End Get
            Set(ByVal p_value As RibbonArrowDirection)
                _eDropDownArrowDirection = p_value
                f_Redessiner(False)
            End Set
        End Property

        Public Property DropDownArrowSize As Size
            Get
                Return _oDropDownArrowSize
            End Get
            Set(ByVal p_value As Size)
                _oDropDownArrowSize = p_value
                f_Redessiner(False)
            End Set
        End Property

        Public ReadOnly Property DropDownItems As RibbonItemCollection
            Get
                Return _colDropDownItems
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return _blnChecked
            End Get
            Set(ByVal p_value As Boolean)
                If _blnChecked <> p_value Then
                    _blnChecked = p_value
                    f_Redessiner(False)
                End If
            End Set
        End Property

        ''' <summary>A click toggles Checked (a grouped button is checked, and its grouped
        ''' neighbours unchecked).</summary>
        Public Property CheckOnClick As Boolean
            Get
                Return _blnCheckOnClick
            End Get
            Set(ByVal p_value As Boolean)
                _blnCheckOnClick = p_value
            End Set
        End Property

        ''' <summary>Belongs to the group of grouped buttons of its panel: one of them is checked
        ''' at a time.</summary>
        Public Property IsGrouped As Boolean
            Get
                Return _blnIsGrouped
            End Get
            Set(ByVal p_value As Boolean)
                _blnIsGrouped = p_value
            End Set
        End Property

        ''' <summary>Shows the tooltip when the mouse rests on the button.</summary>
        Public Property ToolTipVisible As Boolean
            Get
                Return _blnToolTipVisible
            End Get
            Set(ByVal p_value As Boolean)
                _blnToolTipVisible = p_value
            End Set
        End Property

        Friend Overrides ReadOnly Property PetiteImage As Image
            Get
                Return If(_oSmallImage, Image)
            End Get
        End Property

        ''' <summary>True when the button draws an arrow and opens its drop-down items.</summary>
        Friend ReadOnly Property AvecMenu As Boolean
            Get
                Select Case _eStyle
                    Case RibbonButtonStyle.DropDown, RibbonButtonStyle.SplitDropDown, RibbonButtonStyle.DropDownListItem, RibbonButtonStyle.SplitCheckBox
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>Closes the drop-down menu if it is open.</summary>
        Public Sub CloseDropDown()
            If _oMenu IsNot Nothing Then
                _oMenu.Close()
                _oMenu = Nothing
            End If
        End Sub

        ''' <summary>Draws the button again.</summary>
        Public Sub RedrawItem()
            Dim l_oRibbon As Ribbon = f_Ribbon()
            If l_oRibbon IsNot Nothing Then l_oRibbon.Invalidate(Bounds)
        End Sub

        Friend Overrides Function f_Enfants() As IEnumerable(Of RibbonItem)
            Return _colDropDownItems
        End Function

        ''' <summary>
        ''' DropDown opens the items; the split styles and DropDownListItem open them from their
        ''' arrow part only;
        ''' otherwise the button is checked as CheckOnClick and IsGrouped say, then raises Click.
        ''' </summary>
        Friend Overrides Sub f_Cliquer(ByVal p_oPoint As Point?)
            If Not Actif Then Exit Sub
            Select Case _eStyle
                Case RibbonButtonStyle.DropDown
                    If _colDropDownItems.Count > 0 AndAlso p_oPoint.HasValue Then
                        f_OuvrirMenu()
                        Exit Sub
                    End If
                Case RibbonButtonStyle.SplitDropDown, RibbonButtonStyle.DropDownListItem, RibbonButtonStyle.SplitCheckBox
                    If _colDropDownItems.Count > 0 AndAlso p_oPoint.HasValue AndAlso f_ZoneFleche().Contains(p_oPoint.Value) Then
                        f_OuvrirMenu()
                        Exit Sub
                    End If
            End Select
            If _blnCheckOnClick Then
                If _blnIsGrouped Then
                    f_CocherDansGroupe()
                Else
                    Checked = Not _blnChecked
                End If
            End If
            OnClick(EventArgs.Empty)
        End Sub

        ''' <summary>Checks this button and unchecks the other grouped buttons beside it.</summary>
        Private Sub f_CocherDansGroupe()
            Dim l_colVoisins As IEnumerable(Of RibbonItem) = Nothing
            If TypeOf Proprietaire Is RibbonPanel Then
                l_colVoisins = DirectCast(Proprietaire, RibbonPanel).Items
            ElseIf TypeOf Proprietaire Is RibbonItem Then
                l_colVoisins = DirectCast(Proprietaire, RibbonItem).f_Enfants()
            End If
            If l_colVoisins IsNot Nothing Then
                For Each l_oBouton As RibbonButton In l_colVoisins.OfType(Of RibbonButton)()
                    If l_oBouton IsNot Me AndAlso l_oBouton.IsGrouped Then l_oBouton.Checked = False
                Next
            End If
            Checked = True
        End Sub

        Private Function f_ZoneFleche() As Rectangle
            If ModeCourant = RibbonElementSizeMode.Large Then
                Return New Rectangle(Bounds.X, Bounds.Bottom - 14, Bounds.Width, 14)
            End If
            Return New Rectangle(Bounds.Right - RibbonRendu.LargeurFleche, Bounds.Y, RibbonRendu.LargeurFleche, Bounds.Height)
        End Function

        ''' <summary>Opens the drop-down items under the button (on its right in the orb menu).</summary>
        Friend Sub f_OuvrirMenu()
            Dim l_oRibbon As Ribbon = f_Ribbon()
            If l_oRibbon Is Nothing Then Exit Sub
            CloseDropDown()
            _oMenu = New ContextMenuStrip()
            RibbonRendu.f_RemplirMenu(_oMenu.Items, _colDropDownItems, AddressOf RibbonRendu.f_CliquerDepuisMenu, AddressOf RibbonRendu.f_EstCoche)
            If TypeOf Proprietaire Is RibbonOrbDropDown Then
                Dim l_oOrb As RibbonOrbDropDown = DirectCast(Proprietaire, RibbonOrbDropDown)
                RibbonRendu.f_AfficherMenu(_oMenu, l_oOrb, Bounds, True)
            Else
                RibbonRendu.f_AfficherMenu(_oMenu, l_oRibbon, Bounds, _eDropDownArrowDirection = RibbonArrowDirection.Right)
            End If
        End Sub

        Friend Overrides Function f_Taille(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_eMode As RibbonElementSizeMode) As Size
            Return RibbonRendu.f_TailleBouton(p_oGraphics, p_oFont, Text, p_eMode, AvecMenu)
        End Function

        Friend Overrides Sub f_Dessiner(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font)
            RibbonRendu.f_DessinerBouton(p_oGraphics, p_oFont, Me, PetiteImage, Image, _blnChecked, AvecMenu, Me)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' An entry of the orb's drop-down menu: a button drawn on a row of the orb menu.
    ''' </summary>
    Public Class RibbonOrbMenuItem
        Inherits RibbonButton

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

    ''' <summary>
    ''' A separator: a vertical line in a panel, a line (or a title when it has a text) in a menu.
    ''' </summary>
    Public Class RibbonSeparator
        Inherits RibbonItem

        Public Sub New()
            MyBase.New()
        End Sub

        Friend Overrides Function f_Taille(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_eMode As RibbonElementSizeMode) As Size
            Return New Size(7, RibbonRendu.HauteurLigne)
        End Function

        Friend Overrides Sub f_Dessiner(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font)
            Using l_oStylo As New Pen(RibbonRendu.CouleurBord)
                If Bounds.Width <= 10 Then
                    p_oGraphics.DrawLine(l_oStylo, Bounds.X + 3, Bounds.Y + 2, Bounds.X + 3, Bounds.Bottom - 2)
                Else
                    p_oGraphics.DrawLine(l_oStylo, Bounds.X + 2, Bounds.Y + Bounds.Height \ 2, Bounds.Right - 2, Bounds.Y + Bounds.Height \ 2)
                End If
            End Using
        End Sub

        ''' <summary>A separator takes no click.</summary>
        Friend Overrides Function f_ItemA(ByVal p_oPoint As Point) As RibbonItem
            Return Nothing
        End Function

    End Class

End Namespace
