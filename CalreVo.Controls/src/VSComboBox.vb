''' <summary>
''' Draws a text label on the left with an optional underline, hosts an inner combo box to its
''' right, and can show left and right image buttons whose clicks raise events. Layout happens
''' during painting: OnPaint recomputes scale factors from the parent form, loads button images when
''' flagged, sizes and places the combo, draws the label in the space left of it, then computes and
''' draws the button rectangles. Most setters only store a value and invalidate, so the next paint
''' applies it. Selection, list and data-binding properties pass through to the inner combo, while a
''' hashtable built by AddKey maps items to keys for SelectedKey. Mouse handlers keep pressed-button
''' state between down and up, and inner combo events are raised again with this control as sender.
''' </summary>
Public Class VSComboBox
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Draws the pushed highlight and the disabled image of the buttons; released in Dispose.
    ''' </summary>
    Private _ColorMan As VSColorManager

    ''' <summary>
    ''' A negative value (default -1) right-aligns the combo in f_DrawComboBox; zero or more is an
    ''' absolute, unscaled left position in pixels.
    ''' </summary>
    Private _BoxLeft As Integer = -1
    ''' <summary>
    ''' Unscaled width of the combo; multiplied by _XScaleFactor each time it is laid out.
    ''' </summary>
    Private _BoxWidth As Integer = 100
    Private _LabelText As String = ""
    Private _LabelAlignment As StringAlignment
    Private _LabelFormat As StringFormat
    Private _LabelUnderline As Boolean = True
    Private _LabelFont As Font
    Private _LineColor As Color
    Private _ImageList As ImageList
    ''' <summary>
    ''' When False, the next OnPaint calls f_LoadIcons; every button property setter and ImageList
    ''' handle recreation reset it.
    ''' </summary>
    Private _ImageLoaded As Boolean = False
    Private _LbtnImage As Image
    Private _RbtnImage As Image
    Private _LbtnVisible As Boolean = False
    Private _RbtnVisible As Boolean = False
    Private _LbtnEnabled As Boolean = True
    Private _RbtnEnabled As Boolean = True
    ''' <summary>
    ''' Button rectangles in client coordinates, refreshed on each paint by f_SetButtonsBounds and
    ''' read by the hit tests in the mouse handlers and by the pop-up placement.
    ''' </summary>
    Private _LbtnBounds As Rectangle
    Private _RbtnBounds As Rectangle
    ''' <summary>
    ''' True from a mouse down inside an enabled button until the next mouse up; it selects the
    ''' pushed look in f_DrawButtons and decides which click event OnMouseUp raises.
    ''' </summary>
    Private _LbtnClic As Boolean = False
    Private _RbtnClic As Boolean = False

    ''' <summary>
    ''' SelectedIndex captured when the inner combo last got focus; stays 0 until the first focus.
    ''' </summary>
    Private _OriginalSelectedIndex As Integer = 0
    Private _BoxBackColor As Color
    Private _BoxForeColor As Color
    Private _BoxRoBackColor As Color
    Private _BoxRoForeColor As Color
    Private _ReadOnly As Boolean = False
    ''' <summary>
    ''' Item-to-key map filled by AddKey; created on first use, so Nothing until then, which
    ''' SelectedKey treats as no keys.
    ''' </summary>
    Private _ColKey As Hashtable
    ''' <summary>
    ''' Ratio of the parent form's current auto-scale dimensions to a fixed base, recomputed on each
    ''' paint; 1 means no scaling.
    ''' </summary>
    Private _XScaleFactor As Single = 1
    Private _YScaleFactor As Single = 1
    ''' <summary>
    ''' Kept so Dispose can detach the Format handler added by BindData.
    ''' </summary>
    Private _BindData As Binding

#Region "Constructeurs / Destructeurs"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.InitializeProperties()
    End Sub

    ''' <summary>
    ''' Each release is guarded, so calling this when no color manager or binding was created does
    ''' nothing.
    ''' </summary>
    Public Overloads Sub Dispose()
        If Not _ColorMan Is Nothing Then _ColorMan.Dispose()
        ' Fix a problem : the BindingManagerBase hold a reference to each control that is bound,
        ' even if the data source is disposed. This leads to huge memory leaks :-(
        If Not _BindData Is Nothing Then
            RemoveHandler _BindData.Format, AddressOf Me.OnBindingFormat
        End If
    End Sub

#End Region

#Region "Méthodes Privées"

    ''' <summary>
    ''' Font mode divides the current dimensions by 6 and 13, so 7x15 gives X = 1.167 and Y = 1.154;
    ''' Dpi mode divides by 96, so 120x120 gives 1.25 for both; any other mode resets to 1.
    ''' </summary>
    Private Sub f_Init_ScaleFactor()
        ' With no parent form yet, or no auto-scale dimensions, sizes are used as given.
        If Me.ParentForm Is Nothing OrElse Me.ParentForm.CurrentAutoScaleDimensions.IsEmpty Then
            _XScaleFactor = 1 : _YScaleFactor = 1
        Else
            If Me.ParentForm.AutoScaleMode = AutoScaleMode.Font Then
                _XScaleFactor = Me.ParentForm.CurrentAutoScaleDimensions.Width / 6
                _YScaleFactor = Me.ParentForm.CurrentAutoScaleDimensions.Height / 13
            ElseIf Me.ParentForm.AutoScaleMode = AutoScaleMode.Dpi Then
                _XScaleFactor = Me.ParentForm.CurrentAutoScaleDimensions.Width / 96
                _YScaleFactor = Me.ParentForm.CurrentAutoScaleDimensions.Height / 96
            Else
                _XScaleFactor = 1 : _YScaleFactor = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a button image from the assembly resources only when that button is visible and has no
    ''' image yet; a hidden button's image is cleared, so an image assigned to a hidden button is
    ''' dropped on the next paint.
    ''' </summary>
    Private Sub f_LoadIcons()
        Dim resources As System.Resources.ResourceManager = Nothing, mIcone As Icon
        If _LbtnVisible Then
            If _LbtnImage Is Nothing Then
                ' The left icon is stored as an Icon resource and converted to a bitmap; the right
                ' one is read directly as an Image.
                resources = New Resources.ResourceManager("Calrevo.Controls.resImages", Me.GetType().Assembly)
                mIcone = CType(resources.GetObject("LeftButtonIcon"), Icon)
                ' A missing resource leaves the image Nothing, and f_DrawButtons then draws a
                ' plain black outline instead.
                If mIcone Is Nothing Then
                    _LbtnImage = Nothing
                Else
                    _LbtnImage = mIcone.ToBitmap
                End If
            End If
        Else
            _LbtnImage = Nothing
        End If
        If _RbtnVisible Then
            If _RbtnImage Is Nothing Then
                ' Reuses the resource manager if the left branch already created one.
                If resources Is Nothing Then resources = New Resources.ResourceManager("Calrevo.Controls.resImages", Me.GetType().Assembly)
                _RbtnImage = CType(resources.GetObject("picker"), Image)
            End If
        Else
            _RbtnImage = Nothing
        End If
        ' Set even when resources were missing, so loading is not retried until a setter or
        ' ImageList recreation clears the flag.
        _ImageLoaded = True
    End Sub

    ''' <summary>
    ''' Puts the combo at the top with its scaled width and either the fixed BoxLeft or a
    ''' right-aligned position. Example: control width 300, BoxWidth 100 at scale 1.25 gives 125;
    ''' with a 16-pixel right button, Left = 300 - 125 - 16 - 3 = 156, leaving a 3-pixel gap before
    ''' the button.
    ''' </summary>
    Private Sub f_DrawComboBox()
        Dim retWidth As Integer = CInt(_BoxWidth * _XScaleFactor)
        With Me.ComboBox1
            .Top = 0
            .Width = retWidth
            ' The combo follows the control's font, not LabelFont.
            .Font = Me.Font
            If _BoxLeft > -1 Then
                .Left = _BoxLeft
            Else
                If _RbtnVisible Then
                    ' _RbtnBounds here holds the width set by the previous f_SetButtonsBounds
                    ' call, since that runs after this method in OnPaint.
                    .Left = Me.Width - retWidth - _RbtnBounds.Width - 3
                Else
                    .Left = Me.Width - retWidth
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' The label box runs from x = 0 up to the combo's left edge, minus the left button and a
    ''' 3-pixel gap when shown, so this must run after f_DrawComboBox. Example: combo Left 156 and a
    ''' 16-pixel left button give a label width of 137.
    ''' </summary>
    Private Sub f_DrawLabel(ByVal g As Graphics)
        Dim retBrush As SolidBrush, retRectangle As New Rectangle
        ' A disabled control, which includes ReadOnly, draws its label in the system gray text
        ' color.
        If Me.Enabled Then
            retBrush = New SolidBrush(Me.ForeColor)
        Else
            retBrush = New SolidBrush(SystemColors.GrayText)
        End If
        retRectangle.X = 0
        retRectangle.Y = 0
        If _LbtnVisible Then
            retRectangle.Width = Me.ComboBox1.Left - _LbtnBounds.Width - 3
        Else
            retRectangle.Width = Me.ComboBox1.Left
        End If
        retRectangle.Height = Me.Height
        ' Copied into the shared StringFormat on each paint so a LabelAlignment change shows on
        ' the next repaint.
        _LabelFormat.Alignment = _LabelAlignment
        g.DrawString(_LabelText, _LabelFont, retBrush, retRectangle, _LabelFormat)
        If _LabelUnderline Then
            ' The underline sits on the bottom pixel row and spans only the label width, not the
            ' combo or buttons.
            Dim retPen As Pen, point1 As New Point(0, Me.Height - 1), point2 As New Point(retRectangle.Width, Me.Height - 1)
            retPen = New Pen(_LineColor)
            g.DrawLine(retPen, point1, point2)
            retPen.Dispose()
        End If
        retBrush.Dispose()
    End Sub

    ''' <summary>
    ''' A visible button with no image is drawn as a black outline of its bounds. With an image, the
    ''' pushed highlight is drawn first and the image over it; a disabled button's image goes
    ''' through DrawImageDisabled against the control's back color. Relies on the bounds set just
    ''' before by f_SetButtonsBounds.
    ''' </summary>
    Private Sub f_DrawButtons(ByVal g As Graphics)
        Dim retPen As Pen
        If _LbtnVisible Then
            If _LbtnImage Is Nothing Then
                retPen = New Pen(Color.Black, 1)
                g.DrawRectangle(retPen, _LbtnBounds)
                retPen.Dispose()
            Else
                If _LbtnClic Then
                    _ColorMan.DrawButtonHighlight(g, _LbtnBounds, False, VSColorManager.HighlightMode.Pushed)
                End If
                If _LbtnEnabled Then
                    g.DrawImage(_LbtnImage, _LbtnBounds)
                Else
                    _ColorMan.DrawImageDisabled(g, _LbtnImage, _LbtnBounds, Me.BackColor)
                End If
            End If
        End If
        If _RbtnVisible Then
            If _RbtnImage Is Nothing Then
                retPen = New Pen(Color.Black, 1)
                g.DrawRectangle(retPen, _RbtnBounds)
                retPen.Dispose()
            Else
                If _RbtnClic Then
                    _ColorMan.DrawButtonHighlight(g, _RbtnBounds, False, VSColorManager.HighlightMode.Pushed)
                End If
                If _RbtnEnabled Then
                    g.DrawImage(_RbtnImage, _RbtnBounds)
                Else
                    _ColorMan.DrawImageDisabled(g, _RbtnImage, _RbtnBounds, Me.BackColor)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places a pop-up at the button's top-left corner in screen coordinates. It is shifted left or
    ''' up so that its far edge does not pass the right or bottom edge of the working area of the
    ''' screen that holds the button.
    ''' </summary>
    Public Function f_Calculer_PopUp_Location(ByVal FormSize As Size, ByVal BtnBounds As Rectangle) As Point
        ' The button rectangle is converted to screen coordinates, and the work area is taken from
        ' the screen that contains it, so several monitors are handled.
        Dim retPoint As New Point, retBounds As Rectangle = Me.RectangleToScreen(BtnBounds), screenBounds As Rectangle = Screen.FromRectangle(Me.RectangleToScreen(BtnBounds)).WorkingArea
        ' Example: button left at 1800, pop-up width 200, work area right at 1920; 2000 > 1920, so
        ' X = 1720. Only the right and bottom edges are checked.
        If (retBounds.Left + FormSize.Width) > screenBounds.Right Then
            retPoint.X = screenBounds.Right - FormSize.Width
        Else
            retPoint.X = retBounds.Left
        End If
        If (retBounds.Top + FormSize.Height) > screenBounds.Bottom Then
            retPoint.Y = screenBounds.Bottom - FormSize.Height
        Else
            retPoint.Y = retBounds.Top
        End If
        Return retPoint
    End Function

#End Region

#Region "Propriétés"

#Region "Propriétés propres au ComboBox"

#Region "Propriétés propres au comboBox : Les propriétés transparentes"

    ''' <summary>
    ''' Read through its backing field _DropDownAutoSize by the DropDown handler each time the list
    ''' opens.
    ''' </summary>
    <System.ComponentModel.Category("Comportement"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique si la liste déroulante se redimensionne automatiquement pour s'ajuster à son contenu.")> _
    Public Property DropDownAutoSize() As Boolean = False

    <System.ComponentModel.Category("Comportement"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Hauteur de la liste déroulante.")> _
    Public Property DropDownHeight() As Integer
        Get
            ' Kept only on the inner combo; this control stores no copy.
            Return Me.ComboBox1.DropDownHeight
        End Get
        Set(ByVal Value As Integer)
            Me.ComboBox1.DropDownHeight = Value
        End Set
    End Property

    <System.ComponentModel.Category("Comportement"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Largeur de la liste déroulante.")> _
    Public Property DropDownWidth() As Integer
        Get
            Return Me.ComboBox1.DropDownWidth
        End Get
        Set(ByVal Value As Integer)
            Me.ComboBox1.DropDownWidth = Value
        End Set
    End Property

    <System.ComponentModel.Category("Comportement"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Style de la liste déroulante.")> _
    Public Property DropDownStyle() As System.Windows.Forms.ComboBoxStyle
        Get
            Return Me.ComboBox1.DropDownStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBoxStyle)
            Me.ComboBox1.DropDownStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing with no data source, an empty DisplayMember or no selection. Otherwise it
    ''' casts DataSource to DataTable and uses SelectedIndex as a row index, so a source of any
    ''' other type raises an InvalidCastException.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedDisplayMember() As Object
        Get
            If Me.DataSource Is Nothing Then Return Nothing
            If Me.DisplayMember.Length = 0 Then Return Nothing
            If Me.ComboBox1.SelectedIndex < 0 Then Return Nothing
            Return DirectCast(Me.DataSource, DataTable).Rows(Me.ComboBox1.SelectedIndex).Item(Me.DisplayMember)
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as SelectedDisplayMember but on ValueMember, with the same DataTable
    ''' requirement.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.Bindable(True)> _
    Public ReadOnly Property SelectedValueMember() As Object
        Get
            If Me.DataSource Is Nothing Then Return Nothing
            If Me.ValueMember.Length = 0 Then Return Nothing
            If Me.ComboBox1.SelectedIndex < 0 Then Return Nothing
            Return DirectCast(Me.DataSource, DataTable).Rows(Me.ComboBox1.SelectedIndex).Item(Me.ValueMember)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(GetType(Object), Nothing), _
    System.ComponentModel.Bindable(True)> _
    Public Property SelectedValue() As Object
        Get
            Return Me.ComboBox1.SelectedValue
        End Get
        Set(ByVal Value As Object)
            Me.ComboBox1.SelectedValue = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(-1)> _
    Public Shadows Property SelectedIndex() As Integer
        Get
            Return ComboBox1.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            ComboBox1.SelectedIndex = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Shadows ReadOnly Property SelectedItem() As Object
        Get
            Return Me.ComboBox1.SelectedItem
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Shadows ReadOnly Property Items() As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            Return Me.ComboBox1.Items
        End Get
    End Property

    ''' <summary>
    ''' Lets a caller compare the selection at focus time with the current one, for example to tell
    ''' whether the user changed it.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property OriginalSelectedIndex() As Integer
        Get
            Return _OriginalSelectedIndex
        End Get
    End Property

#End Region

#End Region

#Region "Propriétés propres au VSComboBox : Label"

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Texte du libellé devant la boite de saisie de la valeur.")> _
    Public Property LabelText() As String
        Get
            Return _LabelText
        End Get
        Set(ByVal Value As String)
            _LabelText = Value
            ' Only repaints; the label text is drawn in f_DrawLabel.
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
      System.ComponentModel.Description("Alignement horizontal du libellé."), _
      System.ComponentModel.DefaultValue(GetType(StringAlignment), "Near")> _
    Public Property LabelAlignment() As StringAlignment
        Get
            Return _LabelAlignment
        End Get
        Set(ByVal Value As StringAlignment)
            _LabelAlignment = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Libellé"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Fonte du libellé.")> _
    Public Property LabelFont() As Font
        Get
            Return _LabelFont
        End Get
        Set(ByVal Value As Font)
            _LabelFont = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Propriétés propres au VSComboBox : Box"

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Window"), _
    System.ComponentModel.Description("Indique la couleur d'arrière-plan de la boite de saisie.")> _
    Public Property BoxBackColor() As Color
        Get
            Return _BoxBackColor
        End Get
        Set(ByVal Value As Color)
            _BoxBackColor = Value
            ' The new color reaches the inner combo only when not ReadOnly; otherwise it is stored
            ' and applied when ReadOnly is switched off.
            If Not _ReadOnly Then Me.ComboBox1.BackColor = Value
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
    System.ComponentModel.Description("Indique la couleur du texte de la valeur dans la boite de saisie.")> _
    Public Property BoxForeColor() As Color
        Get
            Return _BoxForeColor
        End Get
        Set(ByVal Value As Color)
            _BoxForeColor = Value
            If Not _ReadOnly Then Me.ComboBox1.ForeColor = Value
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "LemonChiffon"), _
    System.ComponentModel.Description("Indique la couleur d'arrière-plan de la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoBackColor() As Color
        Get
            Return _BoxRoBackColor
        End Get
        Set(ByVal Value As Color)
            _BoxRoBackColor = Value
            ' Applied at once only in ReadOnly mode; otherwise kept for the next switch to
            ' ReadOnly.
            If _ReadOnly Then Me.ComboBox1.BackColor = Value
        End Set
    End Property

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Black"), _
    System.ComponentModel.Description("Indique la couleur du texte de la valeur dans la boite de saisie lorsque le controle est en lecture seule.")> _
    Public Property BoxRoForeColor() As Color
        Get
            Return _BoxRoForeColor
        End Get
        Set(ByVal Value As Color)
            _BoxRoForeColor = Value
            If _ReadOnly Then Me.ComboBox1.ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike BoxWidth this position is not scaled; the default -1 right-aligns the combo.
    ''' </summary>
    <System.ComponentModel.Category("Box"), _
     System.ComponentModel.Description("Position gauche de la partie 'boite' du controle."), _
     System.ComponentModel.DefaultValue(-1)> _
    Public Property BoxLeft() As Integer
        Get
            Return _BoxLeft
        End Get
        Set(ByVal Value As Integer)
            _BoxLeft = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
     System.ComponentModel.Localizable(True), _
     System.ComponentModel.Description("Largeur de la partie 'combo' du controle."), _
     System.ComponentModel.DefaultValue(100)> _
    Public Property BoxWidth() As Integer
        Get
            Return _BoxWidth
        End Get
        Set(ByVal Value As Integer)
            ' Stored unscaled; f_DrawComboBox multiplies it by _XScaleFactor.
            _BoxWidth = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("indique si le combobox est en lecture seule.")> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            ' ReadOnly also disables the whole control, so the combo and buttons stop taking input
            ' and the label turns gray, and removes the Selectable style so the control itself
            ' cannot take focus. The matching pair of stored colors is then applied to the inner
            ' combo.
            _ReadOnly = Value
            Me.Enabled = Not Value
            Me.SetStyle(ControlStyles.Selectable, (Not (Value)))
            If Value Then
                Me.ComboBox1.BackColor = _BoxRoBackColor
                Me.ComboBox1.ForeColor = _BoxRoForeColor
            Else
                Me.ComboBox1.BackColor = _BoxBackColor
                Me.ComboBox1.ForeColor = _BoxForeColor
            End If
        End Set
    End Property

#End Region

#Region "Proprietes propres au VSComboBox : Couleurs"

    <System.ComponentModel.Category("Couleurs"), _
    System.ComponentModel.DefaultValue(GetType(Color), "Window"), _
    System.ComponentModel.Description("Indique la couleur de la ligne sous le libellé.")> _
    Public Property LineColor() As Color
        Get
            Return _LineColor
        End Get
        Set(ByVal Value As Color)
            _LineColor = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Propriétés propres au VSComboBox : Comportement"

    <System.ComponentModel.Category("Libellé"), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("Indique si le libellé doit être souligné.")> _
    Public Property LabelUnderLine() As Boolean
        Get
            Return _LabelUnderline
        End Get
        Set(ByVal Value As Boolean)
            _LabelUnderline = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(8), _
    System.ComponentModel.Description("Le nombre maximal d'entrées à afficher dans la liste déroulante.")> _
    Public Property MaxDropDownItems() As Integer
        Get
            Return Me.ComboBox1.MaxDropDownItems
        End Get
        Set(ByVal Value As Integer)
            Me.ComboBox1.MaxDropDownItems = Value
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique si une image doit être dessinée devant chaque élément.")> _
    Public Property ImageItemVisible() As Boolean
        Get
            Return Me.ComboBox1.ImageItemVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Repaints because the item drawing depends on this setting.
            Me.ComboBox1.ImageItemVisible = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Indique le texte forcé de l'élément dont ValueMember='0'."), _
    System.ComponentModel.Localizable(True)> _
    Public Property Item0Text() As String
        Get
            Return Me.ComboBox1.Item0Text
        End Get
        Set(ByVal Value As String)
            Me.ComboBox1.Item0Text = Value
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Indique la couleur du texte de l'élément dont ValueMember='0'.")> _
    Public Property Item0ForeColor() As Color
        Get
            Return Me.ComboBox1.Item0ForeColor
        End Get
        Set(ByVal Value As Color)
            Me.ComboBox1.Item0ForeColor = Value
        End Set
    End Property

    <System.ComponentModel.Category("Box"), _
    System.ComponentModel.Description("Le contrôle ImageList associé.")> _
    Public Property ImageList() As ImageList
        Get
            Return Me._ImageList
        End Get
        Set(ByVal Value As ImageList)
            ' The handler is taken off the old list before replacing it, so that list no longer
            ' calls back into this control.
            If Not Me._ImageList Is Nothing Then
                RemoveHandler Me._ImageList.RecreateHandle, AddressOf Me.OnImageListHandleRecreated
            End If
            Me._ImageList = Value
            Me.ComboBox1.ImageList = Value
            If Not Me._ImageList Is Nothing Then
                ' A handle recreation on the new list clears _ImageLoaded and repaints, see
                ' OnImageListHandleRecreated.
                AddHandler Me._ImageList.RecreateHandle, AddressOf Me.OnImageListHandleRecreated
            End If
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Propriétés propres au VSComboBox : Buttons"

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(GetType(Image), "nothing"), _
    System.ComponentModel.Description("Image du bouton gauche.")> _
    Public Property LbtnImage() As Image
        Get
            Return _LbtnImage
        End Get
        Set(ByVal Value As Image)
            ' Clearing the flag runs f_LoadIcons on the next paint: the image is kept only while
            ' the left button is visible, and Nothing on a visible button loads the resource icon.
            _LbtnImage = Value
            _ImageLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.Description("Image du bouton droit."), _
    System.ComponentModel.DefaultValue(GetType(Image), "nothing")> _
    Public Property RbtnImage() As Image
        Get
            Return _RbtnImage
        End Get
        Set(ByVal Value As Image)
            _RbtnImage = Value
            _ImageLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique si le bouton gauche doit etre visible.")> _
    Public Property LbtnButtonVisible() As Boolean
        Get
            Return _LbtnVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Showing the button loads its default image when none was set; hiding it clears the
            ' image.
            _LbtnVisible = Value
            _ImageLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Indique si le bouton droit doit etre visible.")> _
    Public Property RbtnButtonVisible() As Boolean
        Get
            Return _RbtnVisible
        End Get
        Set(ByVal Value As Boolean)
            _RbtnVisible = Value
            _ImageLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Indique si le bouton gauche doit etre Enabled.")> _
    Public Property LbtnButtonEnabled() As Boolean
        Get
            Return _LbtnEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' A disabled button is drawn through DrawImageDisabled and ignored by OnMouseDown and
            ' by the hand cursor.
            _LbtnEnabled = Value
            _ImageLoaded = False
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("Boutons"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Indique si le bouton droit doit etre Enabled.")> _
    Public Property RbtnButtonEnabled() As Boolean
        Get
            Return _RbtnEnabled
        End Get
        Set(ByVal Value As Boolean)
            _RbtnEnabled = Value
            _ImageLoaded = False
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Properties data bound"

    <System.ComponentModel.Category("Données"), _
    System.ComponentModel.DefaultValue(GetType(Object), Nothing), _
    System.ComponentModel.Description("La source de données que le controle utilisera pour charger la liste déroulante."), _
    System.ComponentModel.TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design")> _
    Public Shadows Property DataSource() As Object
        Get
            ' SelectedDisplayMember and SelectedValueMember expect this to be a DataTable.
            Return Me.ComboBox1.DataSource
        End Get
        Set(ByVal Value As Object)
            ComboBox1.DataSource = Value
        End Set
    End Property

    <System.ComponentModel.Category("Données"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("La colonne que le controle affichera dans la liste déroulante."), _
        System.ComponentModel.Editor("System.Windows.Forms.Design.DataMemberListEditor, System.Design", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Shadows Property DisplayMember() As String
        Get
            Return Me.ComboBox1.DisplayMember
        End Get
        Set(ByVal Value As String)
            Me.ComboBox1.DisplayMember = Value
        End Set
    End Property

    <System.ComponentModel.Category("Données"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("La colonne que le controle utilisera pour lier la liste déroulante avec le contexte de données du formulaire."), _
    System.ComponentModel.Editor("System.Windows.Forms.Design.DataMemberListEditor, System.Design", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Shadows Property ValueMember() As String
        Get
            Return Me.ComboBox1.ValueMember
        End Get
        Set(ByVal Value As String)
            Me.ComboBox1.ValueMember = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue("-1")> _
    Public Property SelectedKey() As String
        Get
            ' "-1" is returned when no keys exist or the lookup throws; with no selection
            ' SelectedItem is Nothing, a Hashtable rejects a null key, and the catch returns "-1".
            ' A selected item that has no key yields Nothing, not "-1". A non-string key is
            ' converted, so an Integer 5 gives "5".
            Dim retkey As String = "-1"
            If Not _ColKey Is Nothing Then
                Try
                    retkey = CType(_ColKey.Item(Me.ComboBox1.SelectedItem), String)
                Catch
                    retkey = "-1"
                End Try
            End If
            Return retkey
        End Get
        Set(ByVal Value As String)
            ' Scans every entry for a value equal to the given key and selects the first item
            ' found; no match leaves the selection as it is. AddKey refuses duplicate keys, so at
            ' most one entry can match.
            If Not _ColKey Is Nothing Then
                Dim mdic As IDictionaryEnumerator
                mdic = _ColKey.GetEnumerator
                Do While mdic.MoveNext
                    ' Late-bound comparison of the stored Object key with the String argument.
                    If mdic.Value = Value Then
                        Me.ComboBox1.SelectedItem = mdic.Key
                        Exit Property
                    End If
                Loop
            End If
        End Set
    End Property

    ''' <summary>
    ''' Binds SelectedValue to DataMember of DataSource; the Format handler turns DBNull into -1 for
    ''' Integer targets. Each call replaces _BindData, so Dispose detaches only the last binding's
    ''' handler.
    ''' </summary>
    Public Sub BindData(ByVal DataSource As Object, ByVal DataMember As String)
        _BindData = New Binding("SelectedValue", DataSource, DataMember)
        Me.DataBindings.Add(_BindData)
        AddHandler _BindData.Format, AddressOf Me.OnBindingFormat
    End Sub

#End Region

#End Region

#Region "Méthodes Publiques"

#Region "Get Location Of Buttons"

    ''' <summary>
    ''' The button bounds are set during painting, so this gives a useful result only after the
    ''' control has been painted once.
    ''' </summary>
    Public Function Get_LeftPopUp_Location(ByVal FormSize As Size) As Point
        Return f_Calculer_PopUp_Location(FormSize, Me._LbtnBounds)
    End Function

    Public Function Get_RightPopUp_Location(ByVal FormSize As Size) As Point
        Return f_Calculer_PopUp_Location(FormSize, Me._RbtnBounds)
    End Function

#End Region

#Region "Add / Remove Items"

    ''' <summary>
    ''' Compares the displayed text of each item, which GetItemText takes from DisplayMember when
    ''' set, with an exact case-sensitive match; returns the first match or -1, including on an
    ''' empty list.
    ''' </summary>
    Public Shadows Function GetIndexOf(ByVal Item As String) As Integer
        Dim retIndex As Integer = -1, i As Integer
        For i = 0 To Me.ComboBox1.Items.Count - 1
            If Me.ComboBox1.GetItemText(Me.ComboBox1.Items.Item(i)) = Item Then
                retIndex = i : Exit For
            End If
        Next i
        Return retIndex
    End Function

    Public Sub ClearKeys()
        ' Clears both the list and the key map so SelectedKey cannot find keys of removed items.
        Me.ComboBox1.Items.Clear()
        If Not _ColKey Is Nothing Then _ColKey.Clear()
    End Sub

    ''' <summary>
    ''' The item always goes into the list, but the mapping is added only if neither the item nor
    ''' the key is already present. Example: AddKey("A","1") then AddKey("B","1") puts B at index 1
    ''' with no key, so selecting B makes SelectedKey return Nothing. Returns the new index as
    ''' Object.
    ''' </summary>
    Public Function AddKey(ByVal Item As Object, ByVal Key As Object) As Object
        If _ColKey Is Nothing Then _ColKey = New Hashtable
        Dim iret As Integer = Me.ComboBox1.Items.Add(Item)
        If Not _ColKey.ContainsKey(Item) And Not _ColKey.ContainsValue(Key) Then _ColKey.Add(Item, Key)
        Return iret
    End Function

    ''' <summary>
    ''' Refreshes the scale factor first, since this may be called before any paint; 200 at X factor
    ''' 1.25 gives Width 250.
    ''' </summary>
    Public Sub SetNewWidth(ByVal p_Width As Integer)
        f_Init_ScaleFactor()
        Me.Width = CInt(p_Width * _XScaleFactor)
    End Sub

#End Region

#End Region

#Region "Evènements"

    ''' <summary>
    ''' Events of the inner combo are raised again with this control as sender; the two button
    ''' events come from OnMouseUp.
    ''' </summary>
    Public Event LeftButtonClick As EventHandler
    Public Event RightButtonClick As EventHandler
    Public Event SelectedIndexChanged As EventHandler
    Public Event Validating As System.ComponentModel.CancelEventHandler
    Public Event Validated As EventHandler
    Public Event GotFocus As EventHandler

    Private Sub ComboBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.GotFocus
        ' Captured before the event is raised, so GotFocus handlers already see the new
        ' OriginalSelectedIndex.
        _OriginalSelectedIndex = ComboBox1.SelectedIndex
        RaiseEvent GotFocus(Me, e)
    End Sub

    Private Sub ComboBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBox1.Validating
        RaiseEvent Validating(Me, e)
    End Sub

    Private Sub ComboBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Validated
        RaiseEvent Validated(Me, e)
    End Sub

    ''' <summary>
    ''' Every selection change, by the user or from code, moves focus to the next control in tab
    ''' order before SelectedIndexChanged is raised. The empty catch covers a missing parent form or
    ''' active control, such as a control not yet on a form.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            Me.ParentForm.SelectNextControl(Me, True, True, True, True)
            Me.ParentForm.ActiveControl.Focus()
        Catch
        End Try
        RaiseEvent SelectedIndexChanged(Me, e)
    End Sub

    ''' <summary>
    ''' When auto-size is on, measures each item's ToString text, not its displayed member, and sets
    ''' DropDownWidth to the widest, rounded to Integer. Example: items 80.4 and 120.6 pixels wide
    ''' give 121. An empty list measures 0, which DropDownWidth rejects; the empty catch then leaves
    ''' the width unchanged.
    ''' </summary>
    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        If Not Me._DropDownAutoSize Then Exit Sub
        Dim testitem, holdwidth As Single
        Dim g As Graphics = Me.ComboBox1.CreateGraphics
        Dim finder As System.Collections.IEnumerator = Me.ComboBox1.Items.GetEnumerator
        Try
            While finder.MoveNext
                testitem = g.MeasureString(finder.Current.ToString, Me.ComboBox1.Font).Width
                If holdwidth < testitem Then
                    holdwidth = testitem
                End If
            End While
            Me.ComboBox1.DropDownWidth = CType(holdwidth, Integer)
        Catch
        Finally
            ' The Graphics from CreateGraphics is released even when measuring or setting the
            ' width fails.
            g.Dispose()
        End Try
    End Sub

#End Region

#Region "ImageList Event Handler"

    ''' <summary>
    ''' A new ImageList handle means images must be drawn again, so the next paint reloads icons and
    ''' repaints.
    ''' </summary>
    Private Sub OnImageListHandleRecreated(ByVal sender As Object, ByVal e As EventArgs)
        Me._ImageLoaded = False
        Me.Invalidate()
    End Sub

#End Region

#Region "Dessin du control"

    ''' <summary>
    ''' The steps depend on each other: scale factors come first for the widths, the combo must be
    ''' placed before the label measures up to its Left, and the button bounds must exist before the
    ''' buttons are drawn. The inner combo is also given the control's height on each paint.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        f_Init_ScaleFactor()
        If Not _ImageLoaded Then f_LoadIcons()
        Me.ComboBox1.Height = Me.Height
        f_DrawComboBox()
        f_DrawLabel(pe.Graphics)
        f_SetButtonsBounds()
        f_DrawButtons(pe.Graphics)
    End Sub

    Protected Overloads Overrides Sub OnResize(ByVal e As EventArgs)
        ' Layout is computed only in OnPaint, so a resize has to trigger a repaint to move the
        ' combo and buttons.
        MyBase.OnResize(e)
        Me.Invalidate()
    End Sub

#End Region

#Region "Gestion des bindings"

    ''' <summary>
    ''' Only Integer targets are changed: DBNull becomes -1, which leaves the combo with no
    ''' selection; values of other types pass through.
    ''' </summary>
    Private Sub OnBindingFormat(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        If cevent.DesiredType Is GetType(Integer) Then
            If IsDBNull(cevent.Value) Then
                cevent.Value = -1
            End If
        End If
    End Sub

#End Region

#Region "Gestions des clics souris sur les boutons"

    ''' <summary>
    ''' Ignored in the designer so clicks there do not press buttons. The left button is tested
    ''' first, and only an enabled button is pressed; only its rectangle is repainted.
    ''' </summary>
    Protected Overloads Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Me.DesignMode Then Exit Sub
        If _LbtnBounds.Contains(e.X, e.Y) AndAlso _LbtnEnabled Then
            _LbtnClic = True
            Me.Invalidate(_LbtnBounds)
        ElseIf _RbtnBounds.Contains(e.X, e.Y) AndAlso _RbtnEnabled Then
            _RbtnClic = True
            Me.Invalidate(_RbtnBounds)
        End If
    End Sub

    ''' <summary>
    ''' The click event fires on mouse up anywhere, as long as the press started on a button. The
    ''' flag is cleared and the button repainted before raising, so handlers see it released.
    ''' </summary>
    Protected Overloads Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Me.DesignMode Then Exit Sub
        If _LbtnClic Then
            _LbtnClic = False : Me.Invalidate(_LbtnBounds)
            RaiseEvent LeftButtonClick(Me, New EventArgs())
        ElseIf _RbtnClic Then
            _RbtnClic = False : Me.Invalidate(_RbtnBounds)
            RaiseEvent RightButtonClick(Me, New EventArgs())
        End If
    End Sub

    Protected Overloads Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Only the left button shows the hand cursor; the rest of the control, including the right
        ' button, uses the default cursor.
        If _LbtnVisible AndAlso _LbtnEnabled AndAlso _LbtnBounds.Contains(e.X, e.Y) Then
            Me.Cursor = Cursors.Hand
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

#End Region

End Class
