''' <summary>
''' Draws a task diagram made of a panel with up to five text lines and ten marker boxes, each
''' marker being a picture box paired with a label. The constructor copies the designer controls
''' into index arrays, and every property and handler then uses 0-based indexes into them, while the
''' Click event reports markers with 1-based numbers. Callers choose a brush per marker and switch
''' it on through MarqueurActif, whose setter repaints the box. Each box's Paint handler fills it
''' with that brush or with the shared checkered inactive brush. NbLignes resizes the panel and
''' hides the unused line labels.
''' </summary>
Public Class ctlSchemaTache

    Inherits UserControl

    ''' <summary>
    ''' Marker arrays are parallel: slot i of the labels, picture boxes, active flags and brushes
    ''' all describe the same marker, 0 to 9.
    ''' </summary>
    Private _tab_lbl_Marqueur(9) As Label
    Private _tab_pic_Marqueur(9) As PictureBox
    Private _tab_lbl_Ligne(4) As Label
    Private _MarqueurActif(9) As Boolean
    Private _MarqueurBrush(9) As Brush
    ''' <summary>
    ''' Shared by every inactive marker, and put back by MarqueurActif when a marker is switched
    ''' off.
    ''' </summary>
    Private _InactiveBrush As Brush
    Private _NbLignes As Integer
    Private _Hauteur5lignes As Integer
    Private _ToolTip As New ToolTip()

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' User painting with double buffering keeps the marker boxes and the gradient panel from
        ' flickering when they are refreshed.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)

        ' Must run before the loops below, since the arrays hold Nothing until the designer
        ' controls are copied into them.
        f_grouper_Controles()

        _InactiveBrush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.LargeCheckerBoard, _
                                                  System.Drawing.Color.White, System.Drawing.Color.LightGray)

        For i As Integer = 0 To 9
            _tab_lbl_Marqueur(i).Visible = True
            _tab_pic_Marqueur(i).Visible = True
            _MarqueurActif(i) = False
            _MarqueurBrush(i) = _InactiveBrush
        Next
        For i As Integer = 0 To 4
            _tab_lbl_Ligne(i).Text = ""
        Next
        ' Hauteur pour 5 lignes
        _NbLignes = 5
        ' _NbLignes is set to 5 directly rather than through the property, so f_Calculer_Hauteur
        ' is not called and the panel keeps its designer height, which is recorded here.
        _Hauteur5lignes = pan_Tache.Height

        ' AutomaticDelay of 200 ms also derives the tooltip's initial, reshow and popup delays,
        ' and ShowAlways shows tips even when the parent form is not active.
        _ToolTip.AutomaticDelay = 200
        _ToolTip.ShowAlways = True
        _ToolTip.IsBalloon = True

    End Sub

    ''' <summary>
    ''' Number of visible text lines, 1 to 5; other values are ignored without error. Setting a
    ''' valid value resizes the panel and hides the extra line labels.
    ''' </summary>
    Public Property NbLignes() As Integer
        Get
            Return _NbLignes
        End Get
        Set(ByVal value As Integer)
            If value > 0 And value < 6 Then
                _NbLignes = value
                f_Calculer_Hauteur()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property, so ctl(i) reads or sets marker i (0 to 9). The setter shows or
    ''' hides the label and picture box together, and the getter reads only the picture box.
    ''' </summary>
    Default Public Property MarqueurVisible(ByVal p_Idx_Marqueur As Integer) As Boolean
        Get
            Return _tab_pic_Marqueur(p_Idx_Marqueur).Visible
        End Get
        Set(ByVal value As Boolean)
            _tab_lbl_Marqueur(p_Idx_Marqueur).Visible = value
            _tab_pic_Marqueur(p_Idx_Marqueur).Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Switching a marker off also resets its brush to the inactive hatch, so a marker turned on
    ''' again draws the hatch until MarqueurBrush is set anew. Refresh forces an immediate repaint
    ''' through the box's Paint handler.
    ''' </summary>
    Public Property MarqueurActif(ByVal p_Idx_Marqueur As Integer) As Boolean
        Get
            Return _MarqueurActif(p_Idx_Marqueur)
        End Get
        Set(ByVal value As Boolean)
            _MarqueurActif(p_Idx_Marqueur) = value
            If Not value Then _MarqueurBrush(p_Idx_Marqueur) = _InactiveBrush
            _tab_pic_Marqueur(p_Idx_Marqueur).Refresh()
        End Set
    End Property

    Public Property MarqueurBrush(ByVal p_Idx_Marqueur As Integer) As Brush
        Get
            Return _MarqueurBrush(p_Idx_Marqueur)
        End Get
        Set(ByVal value As Brush)
            ' Only stores the brush; the box shows it at its next repaint, such as the one
            ' triggered by setting MarqueurActif to True afterwards.
            _MarqueurBrush(p_Idx_Marqueur) = value
        End Set
    End Property

    ''' <summary>
    ''' Text of line label 0 to 4. A line hidden by NbLignes keeps its text.
    ''' </summary>
    Public Property Ligne(ByVal p_Idx_Ligne As Integer) As String
        Get
            Return _tab_lbl_Ligne(p_Idx_Ligne).Text
        End Get
        Set(ByVal value As String)
            _tab_lbl_Ligne(p_Idx_Ligne).Text = value
        End Set
    End Property

    ''' <summary>
    ''' Takes the 0-based marker index, unlike the 1-based number carried by the Click event.
    ''' </summary>
    Public Sub SetToolTipMarqueur(ByVal p_idx_marqueur As Integer, ByVal p_tooltiptext As String)
        _ToolTip.SetToolTip(_tab_pic_Marqueur(p_idx_marqueur), p_tooltiptext)
    End Sub

    Private Sub f_grouper_Controles()

        _tab_pic_Marqueur(0) = pic_Marqueur_1
        _tab_pic_Marqueur(1) = pic_Marqueur_2
        _tab_pic_Marqueur(2) = pic_Marqueur_3
        _tab_pic_Marqueur(3) = pic_Marqueur_4
        _tab_pic_Marqueur(4) = pic_Marqueur_5
        _tab_pic_Marqueur(5) = pic_Marqueur_6
        _tab_pic_Marqueur(6) = pic_Marqueur_7
        _tab_pic_Marqueur(7) = pic_Marqueur_8
        _tab_pic_Marqueur(8) = pic_Marqueur_9
        _tab_pic_Marqueur(9) = pic_Marqueur_10

        _tab_lbl_Marqueur(0) = lbl_Marqueur_1
        _tab_lbl_Marqueur(1) = lbl_Marqueur_2
        _tab_lbl_Marqueur(2) = lbl_Marqueur_3
        _tab_lbl_Marqueur(3) = lbl_Marqueur_4
        _tab_lbl_Marqueur(4) = lbl_Marqueur_5
        _tab_lbl_Marqueur(5) = lbl_Marqueur_6
        _tab_lbl_Marqueur(6) = lbl_Marqueur_7
        _tab_lbl_Marqueur(7) = lbl_Marqueur_8
        _tab_lbl_Marqueur(8) = lbl_Marqueur_9
        _tab_lbl_Marqueur(9) = lbl_Marqueur_10

        _tab_lbl_Ligne(0) = lbl_Ligne_1
        _tab_lbl_Ligne(1) = lbl_Ligne_2
        _tab_lbl_Ligne(2) = lbl_Ligne_3
        _tab_lbl_Ligne(3) = lbl_Ligne_4
        _tab_lbl_Ligne(4) = lbl_Ligne_5

    End Sub

    Private Sub f_Calculer_Hauteur()

        ' The panel ends 5 pixels below the marker at index NbLignes + 4. For example, NbLignes =
        ' 3 uses index 7 (pic_Marqueur_8); if that box has Top 120 and Height 16, the panel
        ' becomes 141 high. NbLignes = 5 reaches index 9, the last marker.
        pan_Tache.Height = _tab_pic_Marqueur(_NbLignes + 4).Top + _
                           _tab_pic_Marqueur(_NbLignes + 4).Height + 5

        ' Counts lines from 1 so each one compares directly with _NbLignes, then shifts to the
        ' 0-based array. For NbLignes = 2, labels 0 and 1 show and labels 2 to 4 hide.
        For i As Integer = 1 To 5
            If i <= _NbLignes Then
                _tab_lbl_Ligne(i - 1).Visible = True
            Else
                _tab_lbl_Ligne(i - 1).Visible = False
            End If
        Next

    End Sub

    Private Sub f_Paint_Marqueur(ByVal g As Graphics, ByVal p_Idx_Marqueur As Integer)

        ' An active marker still draws the hatch if its brush was never set, since the constructor
        ' fills every slot with the inactive brush.
        If _MarqueurActif(p_Idx_Marqueur) Then
            g.FillRectangle(_MarqueurBrush(p_Idx_Marqueur), _
                            _tab_pic_Marqueur(p_Idx_Marqueur).ClientRectangle)
        Else
            g.FillRectangle(_InactiveBrush, _
                            _tab_pic_Marqueur(p_Idx_Marqueur).ClientRectangle)
        End If

    End Sub

    ''' <summary>
    ''' Raised for marker clicks with zone Marqueur and the marker number 1 to 10, which is one more
    ''' than the array index the properties use.
    ''' </summary>
    Public Event Click As ctlSchemaTacheClicEventHandler

    Private Sub pic_Marqueur_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_1.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 1))
    End Sub
    Private Sub pic_Marqueur_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_2.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 2))
    End Sub
    Private Sub pic_Marqueur_3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_3.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 3))
    End Sub
    Private Sub pic_Marqueur_4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_4.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 4))
    End Sub
    Private Sub pic_Marqueur_5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_5.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 5))
    End Sub
    Private Sub pic_Marqueur_6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_6.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 6))
    End Sub
    Private Sub pic_Marqueur_7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_7.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 7))
    End Sub
    Private Sub pic_Marqueur_8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_8.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 8))
    End Sub
    Private Sub pic_Marqueur_9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_9.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 9))
    End Sub
    Private Sub pic_Marqueur_10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur_10.Click
        RaiseEvent Click(Me, _
                         New ctlSchemaTacheClicEventArgs( _
                                eSchemaTableZone.Marqueur, 10))
    End Sub

    ''' <summary>
    ''' Each Paint handler passes its own box's 0-based index, so pic_Marqueur_1 paints slot 0.
    ''' </summary>
    Private Sub pic_Marqueur_1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_1.Paint
        f_Paint_Marqueur(e.Graphics, 0)
    End Sub
    Private Sub pic_Marqueur_2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_2.Paint
        f_Paint_Marqueur(e.Graphics, 1)
    End Sub
    Private Sub pic_Marqueur_3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_3.Paint
        f_Paint_Marqueur(e.Graphics, 2)
    End Sub
    Private Sub pic_Marqueur_4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_4.Paint
        f_Paint_Marqueur(e.Graphics, 3)
    End Sub
    Private Sub pic_Marqueur_5_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_5.Paint
        f_Paint_Marqueur(e.Graphics, 4)
    End Sub
    Private Sub pic_Marqueur_6_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_6.Paint
        f_Paint_Marqueur(e.Graphics, 5)
    End Sub
    Private Sub pic_Marqueur_7_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_7.Paint
        f_Paint_Marqueur(e.Graphics, 6)
    End Sub
    Private Sub pic_Marqueur_8_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_8.Paint
        f_Paint_Marqueur(e.Graphics, 7)
    End Sub
    Private Sub pic_Marqueur_9_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_9.Paint
        f_Paint_Marqueur(e.Graphics, 8)
    End Sub
    Private Sub pic_Marqueur_10_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur_10.Paint
        f_Paint_Marqueur(e.Graphics, 9)
    End Sub

    Private Sub pic_Tache_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pan_Tache.Paint

        Dim lgb As Drawing2D.LinearGradientBrush
        ' Horizontal gradient from yellow at the left edge to white at the right. It is built for
        ' the current client size on every paint and disposed right after, because GDI+ brushes
        ' hold unmanaged resources.
        lgb = New Drawing2D.LinearGradientBrush(pan_Tache.ClientRectangle, _
                                                Color.Yellow, Color.White, _
                                                Drawing2D.LinearGradientMode.Horizontal)
        e.Graphics.FillRectangle(lgb, pan_Tache.ClientRectangle)
        lgb.Dispose()
        lgb = Nothing

    End Sub

End Class
