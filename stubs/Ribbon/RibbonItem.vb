' Stand-in for the base item of the third-party Ribbon control: what every button, check box,
' combo, text box, group, separator and orb menu entry shares (texts, localisation codes,
' images, state, Click), plus the layout, drawing and click hooks the Ribbon calls.
Namespace System.Windows.Forms

    Public Class RibbonItem
        Inherits RibbonElement

#Region "Déclarations"

        Private _strValue As String
        Private _oImage As Image
        Private _intPositionSectionMenu As Integer
        Private _oToolTipImage As Image
        Private _strToolTipTitle As String
        Private _strAltKey As String
        Private _blnEnabled As Boolean = True
        Private _blnVisible As Boolean = True
        Private _eMaxSizeMode As RibbonElementSizeMode = RibbonElementSizeMode.None
        Private _eMinSizeMode As RibbonElementSizeMode = RibbonElementSizeMode.None
        Private _blnHighLight As Boolean

        ' Layout and state given by the Ribbon
        Friend Proprietaire As IRibbonParent
        Friend Bounds As Rectangle
        Friend ModeCourant As RibbonElementSizeMode = RibbonElementSizeMode.Medium
        Friend Survole As Boolean

#End Region

#Region "Evénements"

        Public Event Click As EventHandler

#End Region

#Region "Constructeur"

        Public Sub New()
        End Sub

        Public Sub New(ByVal p_strTexte As String)
            Me.Text = p_strTexte
        End Sub

#End Region

#Region "Propriétés"

        Public Property ToolTip As String
            Get
                Return Bulle
            End Get
            Set(ByVal p_value As String)
                Bulle = p_value
            End Set
        End Property

        Public Property ToolTipTitle As String
            Get
                Return _strToolTipTitle
            End Get
            Set(ByVal p_value As String)
                _strToolTipTitle = p_value
            End Set
        End Property

        Public Property ToolTipImage As Image
            Get
                Return _oToolTipImage
            End Get
            Set(ByVal p_value As Image)
                _oToolTipImage = p_value
            End Set
        End Property

        Public Overridable Property Value As String
            Get
                Return _strValue
            End Get
            Set(ByVal p_value As String)
                _strValue = p_value
            End Set
        End Property

        ''' <summary>Large image (32 x 32), drawn in Large mode.</summary>
        Public Property Image As Image
            Get
                Return _oImage
            End Get
            Set(ByVal p_value As Image)
                _oImage = p_value
                f_Redessiner(False)
            End Set
        End Property

        ''' <summary>Rank of the item in the drop-down menu it belongs to (equal ranks keep the
        ''' order of the collection).</summary>
        Public Property PositionSectionMenu As Integer
            Get
                Return _intPositionSectionMenu
            End Get
            Set(ByVal p_value As Integer)
                _intPositionSectionMenu = p_value
            End Set
        End Property

        ''' <summary>Key that, pressed with Alt, clicks the item while it is shown.</summary>
        Public Property AltKey As String
            Get
                Return _strAltKey
            End Get
            Set(ByVal p_value As String)
                _strAltKey = p_value
            End Set
        End Property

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

        Public Property MaxSizeMode As RibbonElementSizeMode
            Get
                Return _eMaxSizeMode
            End Get
            Set(ByVal p_value As RibbonElementSizeMode)
                _eMaxSizeMode = p_value
                f_Redessiner(True)
            End Set
        End Property

        Public Property MinSizeMode As RibbonElementSizeMode
            Get
                Return _eMinSizeMode
            End Get
            Set(ByVal p_value As RibbonElementSizeMode)
                _eMinSizeMode = p_value
                f_Redessiner(True)
            End Set
        End Property

        ''' <summary>Draws the item with a highlight, to draw the user's eye to it.</summary>
        Public Property HighLight As Boolean
            Get
                Return _blnHighLight
            End Get
            Set(ByVal p_value As Boolean)
                If _blnHighLight <> p_value Then
                    _blnHighLight = p_value
                    f_Redessiner(False)
                End If
            End Set
        End Property

        ''' <summary>Enabled, and so is the panel or item that holds it.</summary>
        Friend ReadOnly Property Actif As Boolean
            Get
                If Not _blnEnabled Then Return False
                If TypeOf Proprietaire Is RibbonPanel Then Return DirectCast(Proprietaire, RibbonPanel).Enabled
                If TypeOf Proprietaire Is RibbonItem Then Return DirectCast(Proprietaire, RibbonItem).Actif
                Return True
            End Get
        End Property

        ''' <summary>Image shown in the small modes and in drop-down menus.</summary>
        Friend Overridable ReadOnly Property PetiteImage As Image
            Get
                Return _oImage
            End Get
        End Property

#End Region

#Region "Localisation"

        ''' <summary>The elements this item holds, for localisation and grouped buttons.</summary>
        Friend Overridable Function f_Enfants() As IEnumerable(Of RibbonItem)
            Return New RibbonItem() {}
        End Function

#End Region

#Region "Ribbon"

        Friend Overrides Function f_Ribbon() As Ribbon
            If Proprietaire Is Nothing Then Return Nothing
            Return Proprietaire.f_Ribbon()
        End Function

        ''' <summary>Raises Click.</summary>
        Protected Overridable Sub OnClick(ByVal e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        ''' <summary>Raises Click as a click on the item would, without its other effects.</summary>
        Friend Sub f_LeverClick()
            OnClick(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' The user clicked the item at p_oPoint (ribbon coordinates; Nothing from a menu).
        ''' A disabled item does nothing.
        ''' </summary>
        Friend Overridable Sub f_Cliquer(ByVal p_oPoint As Point?)
            If Not Actif Then Exit Sub
            OnClick(EventArgs.Empty)
        End Sub

#End Region

#Region "Mise en page et dessin"

        ''' <summary>Mode the item is drawn at inside a panel whose forced mode is p_eForce.</summary>
        Friend Function f_Mode(ByVal p_eForce As RibbonElementSizeMode) As RibbonElementSizeMode
            Dim l_eMode As RibbonElementSizeMode = If(_eMaxSizeMode = RibbonElementSizeMode.None, f_ModeParDefaut(), _eMaxSizeMode)
            If p_eForce <> RibbonElementSizeMode.None AndAlso p_eForce < l_eMode Then l_eMode = p_eForce
            If l_eMode < _eMinSizeMode Then l_eMode = _eMinSizeMode
            If l_eMode = RibbonElementSizeMode.DropDownOnly Then l_eMode = RibbonElementSizeMode.Compact
            Return l_eMode
        End Function

        Friend Overridable Function f_ModeParDefaut() As RibbonElementSizeMode
            Return RibbonElementSizeMode.Medium
        End Function

        ''' <summary>Size of the item drawn in mode p_eMode.</summary>
        Friend Overridable Function f_Taille(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_eMode As RibbonElementSizeMode) As Size
            Return RibbonRendu.f_TailleBouton(p_oGraphics, p_oFont, Text, p_eMode, False)
        End Function

        ''' <summary>Places the item (and what it holds) in p_rctZone.</summary>
        Friend Overridable Sub f_Placer(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_rctZone As Rectangle)
            Bounds = p_rctZone
        End Sub

        Friend Overridable Sub f_Dessiner(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font)
            RibbonRendu.f_DessinerBouton(p_oGraphics, p_oFont, Me, PetiteImage, _oImage, False, False, Nothing)
        End Sub

        ''' <summary>The item (itself or one it holds) under p_oPoint, or Nothing.</summary>
        Friend Overridable Function f_ItemA(ByVal p_oPoint As Point) As RibbonItem
            If _blnVisible AndAlso Bounds.Contains(p_oPoint) Then Return Me
            Return Nothing
        End Function

        ''' <summary>The item of p_colItems (or one they hold) under p_oPoint, or Nothing.</summary>
        Friend Shared Function f_ItemDans(ByVal p_colItems As IEnumerable(Of RibbonItem), ByVal p_oPoint As Point) As RibbonItem
            For Each l_oItem As RibbonItem In p_colItems
                Dim l_oTrouve As RibbonItem = l_oItem.f_ItemA(p_oPoint)
                If l_oTrouve IsNot Nothing Then Return l_oTrouve
            Next
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
