' Part of the stand-in for the third-party Ribbon control: a tab (header plus its panels) and a
' panel (a titled box of items).
Namespace System.Windows.Forms

    Public Class RibbonTab
        Inherits RibbonElement

#Region "Déclarations"

        Private _eEtat As eTabEtat = eTabEtat.Normal
        Private _blnVisible As Boolean = True
        Private _colPanels As RibbonPanelCollection

        Friend Ribbon As Ribbon
        Friend BoundsEntete As Rectangle

#End Region

#Region "Constructeur"

        Public Sub New()
            _colPanels = New RibbonPanelCollection(Me)
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Panels As RibbonPanelCollection
            Get
                Return _colPanels
            End Get
        End Property

        Public Property ToolTipText As String
            Get
                Return Bulle
            End Get
            Set(ByVal p_value As String)
                Bulle = p_value
            End Set
        End Property

        ''' <summary>State shown by the colour of the tab's header.</summary>
        Public Property Etat As eTabEtat
            Get
                Return _eEtat
            End Get
            Set(ByVal p_value As eTabEtat)
                If _eEtat <> p_value Then
                    _eEtat = p_value
                    f_Redessiner(False)
                End If
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _blnVisible
            End Get
            Set(ByVal p_value As Boolean)
                If _blnVisible <> p_value Then
                    _blnVisible = p_value
                    If Not p_value AndAlso Ribbon IsNot Nothing AndAlso Ribbon.ActiveTab Is Me Then
                        Ribbon.ActiveTab = Ribbon.Tabs.FirstOrDefault(Function(t) t.Visible)
                    End If
                    f_Redessiner(True)
                End If
            End Set
        End Property

#End Region

#Region "Méthodes"

        Friend Overrides Function f_Ribbon() As Ribbon
            Return Ribbon
        End Function

        ''' <summary>Colour of the header for the tab's state (Empty: the ordinary colour).</summary>
        Friend Function f_CouleurEtat() As Color
            Select Case _eEtat
                Case eTabEtat.Ajour
                    Return Color.FromArgb(170, 225, 160)
                Case eTabEtat.EnAttente
                    Return Color.FromArgb(255, 215, 120)
                Case eTabEtat.AlerteModification
                    Return Color.FromArgb(255, 150, 130)
                Case eTabEtat.Special
                    Return Color.FromArgb(200, 170, 240)
                Case Else
                    Return Color.Empty
            End Select
        End Function

#End Region

    End Class

    Public Class RibbonPanel
        Inherits RibbonElement

#Region "Déclarations"

        Private _blnEnabled As Boolean = True
        Private _blnVisible As Boolean = True
        Private _blnButtonMoreVisible As Boolean = True
        Private _blnDoNotChangeOrder As Boolean
        Private _eFlowsTo As RibbonPanelFlowDirection = RibbonPanelFlowDirection.Down
        Private _eSizeModeForce As RibbonElementSizeMode = RibbonElementSizeMode.None
        Private _colItems As RibbonItemCollection

        Friend Tab As RibbonTab
        Friend Bounds As Rectangle

#End Region

#Region "Constructeur"

        Public Sub New()
            _colItems = New RibbonItemCollection(Me)
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Items As RibbonItemCollection
            Get
                Return _colItems
            End Get
        End Property

        ''' <summary>A disabled panel draws its items greyed and ignores clicks on them.</summary>
        Public Property Enabled As Boolean
            Get
                Return _blnEnabled
            End Get
            Set(ByVal p_value As Boolean)
                If _blnEnabled <> p_value Then
                    _blnEnabled = p_value
                    f_Redessiner(False)
                End If
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _blnVisible
            End Get
            Set(ByVal p_value As Boolean)
                If _blnVisible <> p_value Then
                    _blnVisible = p_value
                    f_Redessiner(True)
                End If
            End Set
        End Property

        ''' <summary>Shows the small "more" button at the bottom right of the panel.</summary>
        Public Property ButtonMoreVisible As Boolean
            Get
                Return _blnButtonMoreVisible
            End Get
            Set(ByVal p_value As Boolean)
                _blnButtonMoreVisible = p_value
                f_Redessiner(False)
            End Set
        End Property

        ''' <summary>Keeps the items in the collection's order; otherwise Large items come first.</summary>
        Public Property DoNotChangeOrder As Boolean
            Get
                Return _blnDoNotChangeOrder
            End Get
            Set(ByVal p_value As Boolean)
                _blnDoNotChangeOrder = p_value
                f_Redessiner(True)
            End Set
        End Property

        Public Property FlowsTo As RibbonPanelFlowDirection
            Get
                Return _eFlowsTo
            End Get
            Set(ByVal p_value As RibbonPanelFlowDirection)
                _eFlowsTo = p_value
                f_Redessiner(True)
            End Set
        End Property

        ''' <summary>Largest mode the items are drawn at (None: each item's own).</summary>
        Public Property SizeModeForce As RibbonElementSizeMode
            Get
                Return _eSizeModeForce
            End Get
            Set(ByVal p_value As RibbonElementSizeMode)
                _eSizeModeForce = p_value
                f_Redessiner(True)
            End Set
        End Property

#End Region

#Region "Méthodes"

        Friend Overrides Function f_Ribbon() As Ribbon
            If Tab Is Nothing Then Return Nothing
            Return Tab.Ribbon
        End Function

        ''' <summary>
        ''' Lays the visible items out from p_intX, p_intY within p_intHauteur, and returns the
        ''' panel's width. Down: Large items take a column, the others stack three to a column.
        ''' Right: item groups take a row each, the other items share rows.
        ''' </summary>
        Friend Function f_Placer(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_intX As Integer, ByVal p_intY As Integer, ByVal p_intHauteur As Integer) As Integer
            Dim l_lstItems As List(Of RibbonItem) = _colItems.Where(Function(i) i.Visible).ToList()
            For Each l_oItem As RibbonItem In l_lstItems
                l_oItem.ModeCourant = l_oItem.f_Mode(_eSizeModeForce)
            Next
            If Not _blnDoNotChangeOrder Then
                l_lstItems = l_lstItems.OrderBy(Function(i) If(i.ModeCourant = RibbonElementSizeMode.Large, 0, 1)).ToList()
            End If
            Dim l_intX As Integer = p_intX + 3
            Dim l_intLigne As Integer = 0
            Dim l_intLargeurColonne As Integer = 0
            Dim l_intHauteurLigne As Integer = RibbonRendu.HauteurLigne
            Dim l_intLignes As Integer = Math.Max(1, p_intHauteur \ l_intHauteurLigne)
            If _eFlowsTo = RibbonPanelFlowDirection.Right Then
                Dim l_intFinLigne As Integer = l_intX
                Dim l_intLargeur As Integer = 0
                For Each l_oItem As RibbonItem In l_lstItems
                    Dim l_oTaille As Size = l_oItem.f_Taille(p_oGraphics, p_oFont, l_oItem.ModeCourant)
                    If l_oItem.ModeCourant = RibbonElementSizeMode.Large Then l_oTaille.Height = l_intHauteurLigne
                    If TypeOf l_oItem Is RibbonItemGroup Then
                        If l_intFinLigne > l_intX Then l_intLigne += 1
                        l_oItem.f_Placer(p_oGraphics, p_oFont, New Rectangle(l_intX, p_intY + (l_intLigne Mod l_intLignes) * l_intHauteurLigne, l_oTaille.Width, l_intHauteurLigne))
                        l_intLargeur = Math.Max(l_intLargeur, l_oTaille.Width)
                        l_intLigne += 1
                        l_intFinLigne = l_intX
                    Else
                        l_oItem.f_Placer(p_oGraphics, p_oFont, New Rectangle(l_intFinLigne, p_intY + (l_intLigne Mod l_intLignes) * l_intHauteurLigne, l_oTaille.Width, l_intHauteurLigne))
                        l_intFinLigne += l_oTaille.Width
                        l_intLargeur = Math.Max(l_intLargeur, l_intFinLigne - l_intX)
                    End If
                Next
                Return Math.Max(l_intLargeur + 6, f_LargeurTitre(p_oGraphics, p_oFont))
            End If
            For Each l_oItem As RibbonItem In l_lstItems
                Dim l_oTaille As Size = l_oItem.f_Taille(p_oGraphics, p_oFont, l_oItem.ModeCourant)
                If l_oItem.ModeCourant = RibbonElementSizeMode.Large OrElse (TypeOf l_oItem Is RibbonSeparator) Then
                    ' A Large item (or a separator) closes the current column and takes its own
                    If l_intLigne > 0 Then
                        l_intX += l_intLargeurColonne
                        l_intLigne = 0
                        l_intLargeurColonne = 0
                    End If
                    l_oItem.f_Placer(p_oGraphics, p_oFont, New Rectangle(l_intX, p_intY, l_oTaille.Width, p_intHauteur))
                    l_intX += l_oTaille.Width
                Else
                    l_oItem.f_Placer(p_oGraphics, p_oFont, New Rectangle(l_intX, p_intY + l_intLigne * l_intHauteurLigne, l_oTaille.Width, l_intHauteurLigne))
                    l_intLargeurColonne = Math.Max(l_intLargeurColonne, l_oTaille.Width)
                    l_intLigne += 1
                    If l_intLigne >= Math.Min(3, l_intLignes) Then
                        l_intX += l_intLargeurColonne
                        l_intLigne = 0
                        l_intLargeurColonne = 0
                    End If
                End If
            Next
            l_intX += l_intLargeurColonne
            Return Math.Max(l_intX - p_intX + 3, f_LargeurTitre(p_oGraphics, p_oFont))
        End Function

        Private Function f_LargeurTitre(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font) As Integer
            Return RibbonRendu.f_LargeurTexte(p_oGraphics, p_oFont, Text) + If(_blnButtonMoreVisible, 24, 10)
        End Function

        Friend Function f_ItemA(ByVal p_oPoint As Point) As RibbonItem
            If Not _blnVisible OrElse Not Bounds.Contains(p_oPoint) Then Return Nothing
            Return RibbonItem.f_ItemDans(_colItems, p_oPoint)
        End Function

#End Region

    End Class

End Namespace
