' Suite de la classe VSComboBox : initialisation des propriétés et placement des boutons.
Partial Class VSComboBox

    ''' <summary>
    ''' Côté des boutons image gauche et droit.
    ''' </summary>
    Private Const c_intTailleBouton As Integer = 16

#Region "Initialisation"

    ''' <summary>
    ''' Valeurs initiales des propriétés (celles de leurs attributs DefaultValue), appliquées à la
    ''' liste déroulante.
    ''' </summary>
    Private Sub InitializeProperties()
        Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        _ColorMan = New VSColorManager
        _LabelAlignment = StringAlignment.Near
        _LabelFormat = New StringFormat
        _LabelFormat.LineAlignment = StringAlignment.Center
        _LabelFormat.Trimming = StringTrimming.EllipsisCharacter
        _LabelFormat.FormatFlags = StringFormatFlags.NoWrap
        _LabelFont = Me.Font
        _LineColor = SystemColors.Window
        _BoxBackColor = SystemColors.Window
        _BoxForeColor = SystemColors.WindowText
        _BoxRoBackColor = Color.LemonChiffon
        _BoxRoForeColor = Color.Black
        Me.ComboBox1.BackColor = _BoxBackColor
        Me.ComboBox1.ForeColor = _BoxForeColor
    End Sub

#End Region

#Region "Placement des boutons"

    ''' <summary>
    ''' Le bouton gauche se place juste avant la liste, le bouton droit juste après, centrés en
    ''' hauteur. Un bouton caché a des limites vides, ce qui le rend insensible à la souris.
    ''' </summary>
    Private Sub f_SetButtonsBounds()
        Dim w_intCote As Integer = Math.Min(c_intTailleBouton, Me.Height)
        Dim w_intHaut As Integer = (Me.Height - w_intCote) \ 2
        If _LbtnVisible Then
            _LbtnBounds = New Rectangle(Me.ComboBox1.Left - w_intCote - 2, w_intHaut, w_intCote, w_intCote)
        Else
            _LbtnBounds = Rectangle.Empty
        End If
        If _RbtnVisible Then
            _RbtnBounds = New Rectangle(Me.ComboBox1.Right + 3, w_intHaut, w_intCote, w_intCote)
        Else
            _RbtnBounds = Rectangle.Empty
        End If
    End Sub

#End Region

End Class
