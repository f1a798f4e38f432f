' Stand-in for the third-party Ribbon control that frmMain uses as its menu: a control docked at
' the top of its form that shows a caption strip (quick-access toolbar, help and hide buttons),
' the orb button with its drop-down menu, the tab headers and the active tab's panels, and
' raises the items' events when they are used.
Namespace System.Windows.Forms

    Public Class Ribbon
        Inherits Control
        Implements IRibbonParent

#Region "Déclarations"

        Private Const HauteurBandeau As Integer = 24
        Private Const HauteurOnglets As Integer = 24
        Private Const HauteurTitrePanneau As Integer = 16

        Private _colTabs As RibbonTabCollection
        Private _oActiveTab As RibbonTab
        Private _oOrbDropDown As RibbonOrbDropDown
        Private _oQuickAcessToolbar As RibbonQuickAccessToolbar
        Private _intSuspension As Integer
        Private _blnMiseEnPageAFaire As Boolean = True
        Private _blnMinimized As Boolean
        Private _intHauteurPleine As Integer = 143
        Private _eBorderMode As RibbonWindowMode = RibbonWindowMode.InsideWindow
        Private _blnDisplayHelpButton As Boolean
        Private _blnDisplayHideButton As Boolean
        Private _oHelpImage As Image
        Private _rctHelpImageBound As New Rectangle(0, 0, 16, 16)
        Private _blnOrbCustomRenderer As Boolean
        Private _oOrbImage As Image
        Private _strOrbText As String = String.Empty
        Private _eStyleOrb As eStyleOrb = eStyleOrb.Rectangle
        Private _intTabSpacing As Integer = 6

        Private _rctOrb As Rectangle
        Private _rctAide As Rectangle
        Private _rctMasquer As Rectangle
        Private _oItemSurvole As RibbonItem
        Private WithEvents _oBulle As New ToolTip()

#End Region

#Region "Evénements"

        ''' <summary>Raised by the help button of the caption strip.</summary>
        Public Event DisplayHelp As EventHandler

        ''' <summary>Raised by Localiser for each element: sender is the element (IRibbonElement).</summary>
        Public Event Localise(ByVal sender As Object, ByVal e As RibbonLocalizeEvenArgs)

#End Region

#Region "Constructeur"

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            _colTabs = New RibbonTabCollection(Me)
            _oQuickAcessToolbar = New RibbonQuickAccessToolbar(Me)
            _oOrbDropDown = New RibbonOrbDropDown(Me)
            Dock = DockStyle.Top
            Height = _intHauteurPleine
            BackColor = RibbonRendu.CouleurFond
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Tabs As RibbonTabCollection
            Get
                Return _colTabs
            End Get
        End Property

        ''' <summary>The tab whose panels are shown.</summary>
        Public Property ActiveTab As RibbonTab
            Get
                Return _oActiveTab
            End Get
            Set(ByVal p_value As RibbonTab)
                If _oActiveTab IsNot p_value Then
                    _oActiveTab = p_value
                    f_Actualiser(True)
                End If
            End Set
        End Property

        Public ReadOnly Property OrbDropDown As RibbonOrbDropDown
            Get
                Return _oOrbDropDown
            End Get
        End Property

        Public ReadOnly Property QuickAcessToolbar As RibbonQuickAccessToolbar
            Get
                Return _oQuickAcessToolbar
            End Get
        End Property

        ''' <summary>With NonClientAreaCustomDrawn the caption strip also shows the form's title.</summary>
        Public Property BorderMode As RibbonWindowMode
            Get
                Return _eBorderMode
            End Get
            Set(ByVal p_value As RibbonWindowMode)
                _eBorderMode = p_value
                f_Actualiser(False)
            End Set
        End Property

        Public Property DisplayHelpButton As Boolean
            Get
                Return _blnDisplayHelpButton
            End Get
            Set(ByVal p_value As Boolean)
                _blnDisplayHelpButton = p_value
                f_Actualiser(True)
            End Set
        End Property

        Public Property DisplayHideButton As Boolean
            Get
                Return _blnDisplayHideButton
            End Get
            Set(ByVal p_value As Boolean)
                _blnDisplayHideButton = p_value
                f_Actualiser(True)
            End Set
        End Property

        Public Property HelpImage As Image
            Get
                Return _oHelpImage
            End Get
            Set(ByVal p_value As Image)
                _oHelpImage = p_value
                f_Actualiser(False)
            End Set
        End Property

        ''' <summary>Bounds of the help image; its size is kept, the button sits at the right of
        ''' the caption strip.</summary>
        Public Property HelpImageBound As Rectangle
            Get
                Return _rctHelpImageBound
            End Get
            Set(ByVal p_value As Rectangle)
                _rctHelpImageBound = p_value
                f_Actualiser(True)
            End Set
        End Property

        ''' <summary>Hides the tabs' contents: only the caption strip and the tab headers stay.</summary>
        Public Property Minimized As Boolean
            Get
                Return _blnMinimized
            End Get
            Set(ByVal p_value As Boolean)
                If _blnMinimized <> p_value Then
                    _blnMinimized = p_value
                    Height = If(p_value, HauteurBandeau + HauteurOnglets + 2, _intHauteurPleine)
                    f_Actualiser(True)
                End If
            End Set
        End Property

        ''' <summary>True while the tabs' contents are hidden.</summary>
        Public ReadOnly Property HideShowTabContents As Boolean
            Get
                Return _blnMinimized
            End Get
        End Property

        ''' <summary>Draws the orb in the ribbon's colours (else as a system button).</summary>
        Public Property OrbCustomRenderer As Boolean
            Get
                Return _blnOrbCustomRenderer
            End Get
            Set(ByVal p_value As Boolean)
                _blnOrbCustomRenderer = p_value
                f_Actualiser(False)
            End Set
        End Property

        Public Property OrbImage As Image
            Get
                Return _oOrbImage
            End Get
            Set(ByVal p_value As Image)
                _oOrbImage = p_value
                f_Actualiser(True)
            End Set
        End Property

        Public Property OrbText As String
            Get
                Return _strOrbText
            End Get
            Set(ByVal p_value As String)
                _strOrbText = If(p_value, String.Empty)
                f_Actualiser(True)
            End Set
        End Property

        Public Property StyleOrb As eStyleOrb
            Get
                Return _eStyleOrb
            End Get
            Set(ByVal p_value As eStyleOrb)
                _eStyleOrb = p_value
                f_Actualiser(False)
            End Set
        End Property

        ''' <summary>Space between two tab headers.</summary>
        Public Property TabSpacing As Integer
            Get
                Return _intTabSpacing
            End Get
            Set(ByVal p_value As Integer)
                _intTabSpacing = p_value
                f_Actualiser(True)
            End Set
        End Property

#End Region

#Region "Méthodes publiques"

        Public Sub ShowOrbDropDown()
            Dim l_oForm As Form = FindForm()
            If l_oForm Is Nothing Then Exit Sub
            ' In this stub the orb menu is added to the form as a child control, so it is clipped
            ' to the form's client area and stays open until the orb is clicked again or the
            ' ribbon is clicked elsewhere. The Ribbon library instead shows the orb drop-down as a
            ' separate pop-up window.
            If _oOrbDropDown.Parent IsNot l_oForm Then l_oForm.Controls.Add(_oOrbDropDown)
            _oOrbDropDown.f_Placer(l_oForm.PointToClient(PointToScreen(New Point(_rctOrb.Left, _rctOrb.Bottom))))
            _oOrbDropDown.Visible = True
            _oOrbDropDown.BringToFront()
            _oOrbDropDown.Focus()
        End Sub

        Public Sub HideOrbDropDown()
            _oOrbDropDown.Visible = False
        End Sub

        ''' <summary>Hides (True) or shows (False) the tabs' contents.</summary>
        Public Sub HideTabsContents(ByVal p_blnMasquer As Boolean)
            Minimized = p_blnMasquer
        End Sub

        ''' <summary>Stops laying out and drawing until ResumeUpdating.</summary>
        Public Sub SuspendUpdating()
            _intSuspension += 1
        End Sub

        ''' <summary>Ends a SuspendUpdating; p_blnActualiser lays out and draws again at once.</summary>
        Public Sub ResumeUpdating(ByVal p_blnActualiser As Boolean)
            If _intSuspension > 0 Then _intSuspension -= 1
            If _intSuspension = 0 AndAlso p_blnActualiser Then
                _blnMiseEnPageAFaire = True
                Invalidate()
                _oOrbDropDown.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Raises Localise for the text then for the tooltip of every element: tabs, panels, their
        ''' items and the items these hold, the quick-access toolbar and the orb menu.
        ''' </summary>
        Public Sub Localiser()
            SuspendUpdating()
            Try
                For Each l_oTab As RibbonTab In _colTabs
                    f_Localiser(l_oTab)
                    For Each l_oPanel As RibbonPanel In l_oTab.Panels
                        f_Localiser(l_oPanel)
                        f_LocaliserItems(l_oPanel.Items)
                    Next
                Next
                f_Localiser(_oQuickAcessToolbar)
                f_LocaliserItems(_oQuickAcessToolbar.Items)
                f_LocaliserItems(_oOrbDropDown.MenuItems)
            Finally
                ResumeUpdating(True)
            End Try
        End Sub

#End Region

#Region "Méthodes internes"

        Friend Function f_Ribbon() As Ribbon Implements IRibbonParent.f_Ribbon
            Return Me
        End Function

        ''' <summary>Something changed: draw again (lay out first when p_blnMiseEnPage).</summary>
        Friend Sub f_Actualiser(ByVal p_blnMiseEnPage As Boolean)
            If p_blnMiseEnPage Then _blnMiseEnPageAFaire = True
            If _intSuspension > 0 Then Exit Sub
            Invalidate()
            If _oOrbDropDown.Visible Then _oOrbDropDown.Invalidate()
        End Sub

        Private Sub f_Localiser(ByVal p_oElement As IRibbonElement)
            RaiseEvent Localise(p_oElement, New RibbonLocalizeEvenArgs(False))
            RaiseEvent Localise(p_oElement, New RibbonLocalizeEvenArgs(True))
        End Sub

        Private Sub f_LocaliserItems(ByVal p_colItems As IEnumerable(Of RibbonItem))
            For Each l_oItem As RibbonItem In p_colItems.ToList()
                f_Localiser(l_oItem)
                f_LocaliserItems(l_oItem.f_Enfants())
            Next
        End Sub

        ''' <summary>Items that can be clicked now: quick-access toolbar and active tab.</summary>
        Private Function f_ItemsAffiches() As IEnumerable(Of RibbonItem)
            Dim l_lstItems As New List(Of RibbonItem)(_oQuickAcessToolbar.Items)
            If _oActiveTab IsNot Nothing AndAlso Not _blnMinimized Then
                For Each l_oPanel As RibbonPanel In _oActiveTab.Panels.Where(Function(p) p.Visible AndAlso p.Enabled)
                    For Each l_oItem As RibbonItem In l_oPanel.Items
                        l_lstItems.Add(l_oItem)
                        If TypeOf l_oItem Is RibbonItemGroup Then l_lstItems.AddRange(l_oItem.f_Enfants())
                    Next
                Next
            End If
            Return l_lstItems.Where(Function(i) i.Visible)
        End Function

#End Region

#Region "Mise en page"

        Private Sub f_MiseEnPage(ByVal p_oGraphics As Graphics)
            _blnMiseEnPageAFaire = False
            Dim l_intDroite As Integer = Width - 4
            ' Caption strip: quick-access toolbar on the left, help then hide buttons on the right
            _rctAide = Rectangle.Empty
            If _blnDisplayHelpButton Then
                Dim l_oTaille As Size = If(_rctHelpImageBound.Size.IsEmpty, New Size(16, 16), _rctHelpImageBound.Size)
                _rctAide = New Rectangle(l_intDroite - l_oTaille.Width - 4, (HauteurBandeau - l_oTaille.Height) \ 2, l_oTaille.Width + 4, l_oTaille.Height)
                l_intDroite = _rctAide.Left - 2
            End If
            _rctMasquer = If(_blnDisplayHideButton, New Rectangle(l_intDroite - 18, 3, 18, HauteurBandeau - 6), Rectangle.Empty)
            _oQuickAcessToolbar.f_Placer(p_oGraphics, Font, New Rectangle(4, 1, 0, HauteurBandeau - 2))
            ' Tab strip: orb, then the headers of the visible tabs
            Dim l_intOrb As Integer = Math.Max(48, RibbonRendu.f_LargeurTexte(p_oGraphics, Font, _strOrbText) + 20) + If(_oOrbImage Is Nothing, 0, 20)
            _rctOrb = New Rectangle(2, HauteurBandeau, l_intOrb, HauteurOnglets)
            Dim l_intX As Integer = _rctOrb.Right + _intTabSpacing
            For Each l_oTab As RibbonTab In _colTabs
                If Not l_oTab.Visible Then
                    l_oTab.BoundsEntete = Rectangle.Empty
                    Continue For
                End If
                Dim l_intLargeur As Integer = RibbonRendu.f_LargeurTexte(p_oGraphics, Font, l_oTab.Text) + 16
                l_oTab.BoundsEntete = New Rectangle(l_intX, HauteurBandeau + 2, l_intLargeur, HauteurOnglets - 2)
                l_intX += l_intLargeur + _intTabSpacing
            Next
            ' Panels of the active tab
            If _oActiveTab Is Nothing OrElse _blnMinimized Then Exit Sub
            Dim l_intY As Integer = HauteurBandeau + HauteurOnglets + 3
            Dim l_intHauteur As Integer = Math.Max(RibbonRendu.HauteurLigne, Height - l_intY - 3)
            l_intX = 4
            For Each l_oPanel As RibbonPanel In _oActiveTab.Panels
                If Not l_oPanel.Visible Then
                    l_oPanel.Bounds = Rectangle.Empty
                    Continue For
                End If
                Dim l_intLargeur As Integer = l_oPanel.f_Placer(p_oGraphics, Font, l_intX, l_intY + 2, l_intHauteur - HauteurTitrePanneau - 4)
                l_oPanel.Bounds = New Rectangle(l_intX, l_intY, l_intLargeur, l_intHauteur)
                l_intX += l_intLargeur + 3
            Next
        End Sub

        Private Sub f_VerifierMiseEnPage()
            If Not _blnMiseEnPageAFaire Then Exit Sub
            Using l_oGraphics As Graphics = CreateGraphics()
                f_MiseEnPage(l_oGraphics)
            End Using
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If Not _blnMinimized AndAlso Height > HauteurBandeau + HauteurOnglets + 2 Then _intHauteurPleine = Height
            _blnMiseEnPageAFaire = True
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            _blnMiseEnPageAFaire = True
        End Sub

#End Region

#Region "Dessin"

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _intSuspension > 0 AndAlso Not _blnMiseEnPageAFaire Then Exit Sub
            Dim l_oGraphics As Graphics = e.Graphics
            If _blnMiseEnPageAFaire Then f_MiseEnPage(l_oGraphics)
            l_oGraphics.Clear(RibbonRendu.CouleurFond)
            ' Caption strip
            If _eBorderMode = RibbonWindowMode.NonClientAreaCustomDrawn AndAlso FindForm() IsNot Nothing Then
                ' In this stub, NonClientAreaCustomDrawn only centres the form's title in the
                ' caption strip, between the quick-access toolbar and the hide button; the form's
                ' own border and caption are left alone. In the Ribbon library, this mode makes
                ' the ribbon draw the form's non-client area, including the caption and the window
                ' buttons.
                RibbonRendu.f_DessinerTexte(l_oGraphics, Font, FindForm().Text, New Rectangle(_oQuickAcessToolbar.Bounds.Right + 8, 0, Math.Max(0, If(_rctMasquer.IsEmpty, Width, _rctMasquer.Left) - _oQuickAcessToolbar.Bounds.Right - 16), HauteurBandeau), True, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
            _oQuickAcessToolbar.f_Dessiner(l_oGraphics, Font)
            If Not _rctMasquer.IsEmpty Then RibbonRendu.f_DessinerFleche(l_oGraphics, _rctMasquer, If(_blnMinimized, RibbonArrowDirection.Down, RibbonArrowDirection.Up), New Size(7, 4))
            If Not _rctAide.IsEmpty Then
                If _oHelpImage IsNot Nothing Then
                    l_oGraphics.DrawImage(_oHelpImage, New Rectangle(_rctAide.X + 2, _rctAide.Y, _rctAide.Width - 4, _rctAide.Height))
                Else
                    RibbonRendu.f_DessinerTexte(l_oGraphics, Font, "?", _rctAide, True, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                End If
            End If
            f_DessinerOrb(l_oGraphics)
            ' Tab headers, the active one joined to the panels' area
            Using l_oStylo As New Pen(RibbonRendu.CouleurBord)
                Dim l_intBasOnglets As Integer = HauteurBandeau + HauteurOnglets
                If Not _blnMinimized Then
                    Using l_oPinceau As New SolidBrush(RibbonRendu.CouleurPanneau)
                        l_oGraphics.FillRectangle(l_oPinceau, 0, l_intBasOnglets, Width, Height - l_intBasOnglets)
                    End Using
                End If
                l_oGraphics.DrawLine(l_oStylo, 0, l_intBasOnglets, Width, l_intBasOnglets)
                For Each l_oTab As RibbonTab In _colTabs.Where(Function(t) t.Visible)
                    Dim l_rct As Rectangle = l_oTab.BoundsEntete
                    Dim l_oCouleur As Color = l_oTab.f_CouleurEtat()
                    If l_oTab Is _oActiveTab Then
                        Using l_oPinceau As New SolidBrush(If(l_oCouleur.IsEmpty, RibbonRendu.CouleurPanneau, l_oCouleur))
                            l_oGraphics.FillRectangle(l_oPinceau, l_rct.X, l_rct.Y, l_rct.Width, l_rct.Height + 1)
                        End Using
                        l_oGraphics.DrawLines(l_oStylo, {New Point(l_rct.X, l_rct.Bottom), New Point(l_rct.X, l_rct.Y), New Point(l_rct.Right, l_rct.Y), New Point(l_rct.Right, l_rct.Bottom)})
                    ElseIf Not l_oCouleur.IsEmpty Then
                        Using l_oPinceau As New SolidBrush(l_oCouleur)
                            l_oGraphics.FillRectangle(l_oPinceau, l_rct.X + 1, l_rct.Y + 2, l_rct.Width - 2, l_rct.Height - 3)
                        End Using
                    End If
                    RibbonRendu.f_DessinerTexte(l_oGraphics, Font, l_oTab.Text, l_rct, True, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Next
                If _oActiveTab Is Nothing OrElse _blnMinimized Then Exit Sub
                ' Panels: frame, items, title and "more" button
                For Each l_oPanel As RibbonPanel In _oActiveTab.Panels.Where(Function(p) p.Visible)
                    Dim l_rct As Rectangle = l_oPanel.Bounds
                    l_oGraphics.DrawRectangle(l_oStylo, l_rct.X, l_rct.Y, l_rct.Width - 1, l_rct.Height - 1)
                    Dim l_rctTitre As New Rectangle(l_rct.X + 1, l_rct.Bottom - HauteurTitrePanneau - 1, l_rct.Width - 2, HauteurTitrePanneau)
                    Using l_oPinceau As New SolidBrush(RibbonRendu.CouleurFond)
                        l_oGraphics.FillRectangle(l_oPinceau, l_rctTitre)
                    End Using
                    RibbonRendu.f_DessinerTexte(l_oGraphics, Font, l_oPanel.Text, l_rctTitre, l_oPanel.Enabled, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                    If l_oPanel.ButtonMoreVisible Then
                        RibbonRendu.f_DessinerFleche(l_oGraphics, New Rectangle(l_rctTitre.Right - 12, l_rctTitre.Y, 12, l_rctTitre.Height), RibbonArrowDirection.Down, New Size(5, 3))
                    End If
                    For Each l_oItem As RibbonItem In l_oPanel.Items.Where(Function(i) i.Visible)
                        l_oItem.f_Dessiner(l_oGraphics, Font)
                    Next
                Next
            End Using
        End Sub

        Private Sub f_DessinerOrb(ByVal p_oGraphics As Graphics)
            Dim l_rct As Rectangle = _rctOrb
            Dim l_blnOuvert As Boolean = _oOrbDropDown.Visible
            If _blnOrbCustomRenderer Then
                Dim l_oCouleur As Color = If(l_blnOuvert, Color.FromArgb(30, 80, 160), Color.FromArgb(45, 110, 200))
                Using l_oPinceau As New SolidBrush(l_oCouleur)
                    p_oGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    If _eStyleOrb = eStyleOrb.Circle Then
                        p_oGraphics.FillEllipse(l_oPinceau, l_rct.X, l_rct.Y + 1, l_rct.Width - 1, l_rct.Height - 2)
                    Else
                        p_oGraphics.FillRectangle(l_oPinceau, l_rct.X, l_rct.Y + 1, l_rct.Width - 1, l_rct.Height - 2)
                    End If
                    p_oGraphics.SmoothingMode = Drawing2D.SmoothingMode.Default
                End Using
            Else
                ControlPaint.DrawButton(p_oGraphics, l_rct, If(l_blnOuvert, ButtonState.Pushed, ButtonState.Normal))
            End If
            Dim l_rctTexte As Rectangle = l_rct
            If _oOrbImage IsNot Nothing Then
                p_oGraphics.DrawImage(_oOrbImage, New Rectangle(l_rct.X + 6, l_rct.Y + (l_rct.Height - 16) \ 2, 16, 16))
                l_rctTexte = New Rectangle(l_rct.X + 22, l_rct.Y, l_rct.Width - 22, l_rct.Height)
            End If
            TextRenderer.DrawText(p_oGraphics, _strOrbText, Font, l_rctTexte, If(_blnOrbCustomRenderer, Color.White, SystemColors.ControlText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub

#End Region

#Region "Souris et clavier"

        Private Function f_ItemA(ByVal p_oPoint As Point) As RibbonItem
            f_VerifierMiseEnPage()
            Dim l_oItem As RibbonItem = _oQuickAcessToolbar.f_ItemA(p_oPoint)
            If l_oItem IsNot Nothing Then Return l_oItem
            If _oActiveTab Is Nothing OrElse _blnMinimized Then Return Nothing
            For Each l_oPanel As RibbonPanel In _oActiveTab.Panels
                If Not l_oPanel.Enabled Then Continue For
                l_oItem = l_oPanel.f_ItemA(p_oPoint)
                If l_oItem IsNot Nothing Then Return l_oItem
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim l_oItem As RibbonItem = f_ItemA(e.Location)
            If l_oItem Is _oItemSurvole Then Exit Sub
            If _oItemSurvole IsNot Nothing Then _oItemSurvole.Survole = False
            _oItemSurvole = l_oItem
            _oBulle.Hide(Me)
            If l_oItem IsNot Nothing Then
                l_oItem.Survole = True
                f_AfficherBulle(l_oItem)
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            If _oItemSurvole IsNot Nothing Then
                _oItemSurvole.Survole = False
                _oItemSurvole = Nothing
                _oBulle.Hide(Me)
                Invalidate()
            End If
        End Sub

        ''' <summary>Tooltip of an item: its ToolTipTitle as title and its ToolTip as text (for a
        ''' button, only with ToolTipVisible).</summary>
        Private Sub f_AfficherBulle(ByVal p_oItem As RibbonItem)
            If String.IsNullOrEmpty(p_oItem.ToolTip) Then Exit Sub
            If TypeOf p_oItem Is RibbonButton AndAlso Not DirectCast(p_oItem, RibbonButton).ToolTipVisible Then Exit Sub
            _oBulle.ToolTipTitle = If(p_oItem.ToolTipTitle, String.Empty)
            _oBulle.OwnerDraw = p_oItem.ToolTipImage IsNot Nothing
            _oBulle.Show(p_oItem.ToolTip, Me, p_oItem.Bounds.Left, p_oItem.Bounds.Bottom + 2, 5000)
        End Sub

        ''' <summary>A tooltip with a ToolTipImage: room for the image on the left.</summary>
        Private Sub _oBulle_Popup(ByVal sender As Object, ByVal e As PopupEventArgs) Handles _oBulle.Popup
            If _oItemSurvole Is Nothing OrElse _oItemSurvole.ToolTipImage Is Nothing Then Exit Sub
            Dim l_oImage As Image = _oItemSurvole.ToolTipImage
            Dim l_oTexte As Size = TextRenderer.MeasureText(_oBulle.ToolTipTitle & Environment.NewLine & _oItemSurvole.ToolTip, Font)
            e.ToolTipSize = New Size(l_oImage.Width + l_oTexte.Width + 16, Math.Max(l_oImage.Height, l_oTexte.Height) + 8)
        End Sub

        ''' <summary>Draws the image, then the title in bold and the text.</summary>
        Private Sub _oBulle_Draw(ByVal sender As Object, ByVal e As DrawToolTipEventArgs) Handles _oBulle.Draw
            e.DrawBackground()
            e.DrawBorder()
            Dim l_intX As Integer = e.Bounds.X + 4
            If _oItemSurvole IsNot Nothing AndAlso _oItemSurvole.ToolTipImage IsNot Nothing Then
                e.Graphics.DrawImage(_oItemSurvole.ToolTipImage, l_intX, e.Bounds.Y + 4)
                l_intX += _oItemSurvole.ToolTipImage.Width + 6
            End If
            Using l_oGras As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(e.Graphics, _oBulle.ToolTipTitle, l_oGras, New Point(l_intX, e.Bounds.Y + 4), SystemColors.InfoText)
                TextRenderer.DrawText(e.Graphics, e.ToolTipText, Font, New Point(l_intX, e.Bounds.Y + 6 + l_oGras.Height), SystemColors.InfoText)
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Exit Sub
            f_VerifierMiseEnPage()
            If _rctOrb.Contains(e.Location) Then
                If _oOrbDropDown.Visible Then HideOrbDropDown() Else ShowOrbDropDown()
                Invalidate()
                Exit Sub
            End If
            HideOrbDropDown()
            If _rctAide.Contains(e.Location) Then
                RaiseEvent DisplayHelp(Me, EventArgs.Empty)
                Exit Sub
            End If
            If _rctMasquer.Contains(e.Location) Then
                HideTabsContents(Not _blnMinimized)
                Exit Sub
            End If
            For Each l_oTab As RibbonTab In _colTabs
                If l_oTab.Visible AndAlso l_oTab.BoundsEntete.Contains(e.Location) Then
                    ActiveTab = l_oTab
                    Exit Sub
                End If
            Next
            Dim l_oItem As RibbonItem = f_ItemA(e.Location)
            If l_oItem IsNot Nothing Then l_oItem.f_Cliquer(e.Location)
        End Sub

        ''' <summary>Alt + a key clicks the shown item whose AltKey is that key.</summary>
        Protected Overrides Function ProcessMnemonic(ByVal p_chrCode As Char) As Boolean
            If (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
                Dim l_colItems As IEnumerable(Of RibbonItem) = If(_oOrbDropDown.Visible, _oOrbDropDown.MenuItems.Where(Function(i) i.Visible), f_ItemsAffiches())
                Dim l_oItem As RibbonItem = l_colItems.FirstOrDefault(Function(i) i.Enabled AndAlso Not String.IsNullOrEmpty(i.AltKey) AndAlso String.Equals(i.AltKey, p_chrCode.ToString(), StringComparison.OrdinalIgnoreCase))
                If l_oItem IsNot Nothing Then
                    l_oItem.f_Cliquer(New Point(l_oItem.Bounds.X + l_oItem.Bounds.Width \ 2, l_oItem.Bounds.Y + l_oItem.Bounds.Height \ 2))
                    Return True
                End If
            End If
            Return MyBase.ProcessMnemonic(p_chrCode)
        End Function

        Protected Overrides Sub Dispose(ByVal p_blnDisposing As Boolean)
            If p_blnDisposing Then
                _oBulle.Dispose()
                If _oOrbDropDown.Parent Is Nothing Then _oOrbDropDown.Dispose()
            End If
            MyBase.Dispose(p_blnDisposing)
        End Sub

#End Region

    End Class

End Namespace
