' Extends the WinForms Chart control so a caller can build a chart in steps and then offer a
' right-click menu on it. Initialiser resets the chart and installs the colour palette.
' Ajouter_Diagramme then adds chart areas, which the legend, title, axis and series helpers attach
' to by name, and Ajouter_Points fills each series. Each mouse press stores a hit test in
' _HitTestResult, and the double-click and context-menu handlers read it to toggle the exploded
' state of a slice. The menu also copies or saves a rendered image and raises Print for the host
' to handle.
Imports System.Windows.Forms.DataVisualization.Charting

Public Class CtlChart
    Inherits DataVisualization.Charting.Chart

#Region "Déclarations"
    Public Const MAX_GRADUATIONS As Integer = 60
    Public Const MAX_POINTS_PAR_GRADUATION As Integer = 20
    ''' <summary>
    ''' Supplies the localised texts for the save dialog in pop_GraphiqueEnregistrerSous_Click; it
    ''' is set only by the constructor.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' When not empty, gives the default file name offered by the save dialog (name plus ".png").
    ''' </summary>
    Private _Nom_Diagramme As String = ""
    Private _Symbole_Unite As String = ""
    Private _Lib_Unite As String = ""
    Private _Diviseur_unite As Integer = 1
    Private _Message_Erreur As String = ""
    ''' <summary>
    ''' Label text applied to points added by the Ajouter_Points overloads; left empty, no point
    ''' labels are set.
    ''' </summary>
    Private _Format_Etiquettes_Points As String = ""
    Private _Couleur_Courbe_Total As Color = Color.LightSalmon
    ''' <summary>
    ''' Written on every mouse press over a chart that has an area, then read later by the
    ''' context-menu and explode handlers.
    ''' </summary>
    Private _HitTestResult As DataVisualization.Charting.HitTestResult
    ''' <summary>
    ''' Read only when a series is created, so it must be set before Ajouter_Serie to affect
    ''' markers.
    ''' </summary>
    Private _Dessiner_Marqueurs As Boolean = True
    ''' <summary>
    ''' Becomes True once Ajouter_Serie gives any series markers, and only Initialiser resets it to
    ''' False.
    ''' </summary>
    Private _Contient_Marqueurs As Boolean = False
    Private _Impression_Active As Boolean = False

    ' Palette standard de couleurs
    Private _ColorPalette() As Color = { _
                                        Color.FromArgb(65, 140, 240), Color.FromArgb(252, 180, 65), _
                                        Color.FromArgb(224, 64, 10), Color.LimeGreen, _
                                        Color.FromArgb(5, 100, 146), Color.FromArgb(194, 191, 191), _
                                        Color.FromArgb(26, 59, 105), Color.FromArgb(255, 227, 130), _
                                        Color.FromArgb(18, 156, 221), Color.FromArgb(202, 107, 75), _
                                        Color.FromArgb(0, 92, 219), Color.FromArgb(243, 210, 136), _
                                        Color.FromArgb(80, 99, 129), Color.FromArgb(241, 185, 168), _
                                        Color.FromArgb(224, 131, 10), Color.FromArgb(120, 147, 190) _
                              }
#End Region


#Region "Initialisation"
    ''' <summary>
    ''' The bag is stored before InitializeComponent so it is available to every handler the
    ''' designer wires up.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag)
        _oBag = p_oBag
        InitializeComponent()
    End Sub

    Public Property Impression_Active() As Boolean
        Get
            Return _Impression_Active
        End Get
        Set(ByVal Value As Boolean)
            _Impression_Active = Value
        End Set
    End Property

    Public ReadOnly Property HitTestResult() As DataVisualization.Charting.HitTestResult
        Get
            Return _HitTestResult
        End Get
    End Property

    Public ReadOnly Property Symbole_Unite() As String
        Get
            Return _Symbole_Unite
        End Get
    End Property

    Public Property Lib_Unite() As String
        Get
            Return _Lib_Unite
        End Get
        Set(ByVal Value As String)
            _Lib_Unite = Value
        End Set
    End Property

    Public Property Format_Etiquettes_Points() As String
        Get
            Return _Format_Etiquettes_Points
        End Get
        Set(ByVal Value As String)
            _Format_Etiquettes_Points = Value
        End Set
    End Property

    Public Enum eChargeGraphic
        Aucun
        CourbeSimple
        CourbeDetail
        CourbeDetailCumul
        HistoSimple
        HistoDetail
        HistoDetailCumul
        Camembert
        Donut
        Pyramide
        Entonnoir
        Bulles
    End Enum

    Public ReadOnly Property Message_Erreur() As String
        Get
            Return _Message_Erreur
        End Get
    End Property

    Public Property Nom_Diagramme() As String
        Get
            Return _Nom_Diagramme
        End Get
        Set(ByVal Value As String)
            _Nom_Diagramme = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads or writes the first title, which Initialiser creates; before that call the getter
    ''' returns "" and the setter does nothing.
    ''' </summary>
    Public Property Titre_General() As String
        Get
            If Titles.Count > 0 Then
                Return Titles(0).Text
            Else
                Return ""
            End If
        End Get

        Set(ByVal Value As String)
            If Titles.Count > 0 Then
                Titles(0).Text = Value
            End If
        End Set
    End Property

    Public Property Dessiner_Marqueurs() As Boolean
        Get
            Return _Dessiner_Marqueurs
        End Get
        Set(ByVal Value As Boolean)
            _Dessiner_Marqueurs = Value
        End Set
    End Property

    Public ReadOnly Property Contient_Marqueurs() As Boolean
        Get
            Return _Contient_Marqueurs
        End Get
    End Property

    ''' <summary>
    ''' Returns the array itself, so changing its elements changes the colours that later
    ''' Initialiser calls install.
    ''' </summary>
    Public ReadOnly Property ColorPalette() As Color()
        Get
            Return _ColorPalette
        End Get
    End Property

    ''' <summary>
    ''' Clears every annotation, area, legend, series and title, then resets the error message and
    ''' marker flag, so a chart can be rebuilt from scratch; call it before any Ajouter_ method.
    ''' </summary>
    Public Sub Initialiser()
        Dim oTitle As New Title

        Annotations.Clear()
        ChartAreas.Clear()
        Legends.Clear()
        Series.Clear()
        ' Titles are cleared, so Titles(0), used by Titre_General, is the title added by
        ' this call.
        Titles.Clear()
        Titles.Add(oTitle)

        _Message_Erreur = ""
        _Contient_Marqueurs = False

        Me.BackColor = Color.White
        ' Setting Palette to None makes the chart use PaletteCustomColors, the 16-colour list
        ' above, instead of a built-in palette.
        PaletteCustomColors = _ColorPalette
        Palette = ChartColorPalette.None

        With oTitle
            .Font = New Font("Arial", 12, FontStyle.Bold)
        End With

    End Sub

    ''' <summary>
    ''' Docks the new legend above the given area but outside its plot, linking them by the area's
    ''' Name, so the area must already be in ChartAreas.
    ''' </summary>
    Public Function Ajouter_Legende(ByVal p_ChartArea As ChartArea) As Legend
        Dim oLegend As New Legend

        Legends.Add(oLegend)
        With oLegend
            .DockedToChartArea = p_ChartArea.Name
            .Docking = Docking.Top
            .IsDockedInsideChartArea = False
            .BorderWidth = 1
            .BorderColor = Color.Black
            .BorderDashStyle = ChartDashStyle.Solid
        End With
        Return oLegend
    End Function

    ''' <summary>
    ''' Adds an area with a top-to-bottom blue-to-white gradient; with p_3D it turns on 3D with
    ''' right-angle axes and realistic lighting, which Ajouter_Serie later checks to pick marker
    ''' shapes.
    ''' </summary>
    Public Function Ajouter_Diagramme(ByVal p_3D As Boolean) As ChartArea
        Dim oChartArea As New ChartArea

        ChartAreas.Add(oChartArea)
        With oChartArea
            .BackColor = Color.FromArgb(209, 222, 238)
            .BackSecondaryColor = Color.White
            .BackGradientStyle = GradientStyle.TopBottom

            If p_3D Then
                .Area3DStyle.Enable3D = True
                .Area3DStyle.IsRightAngleAxes = True
                .Area3DStyle.LightStyle = LightStyle.Realistic
            End If
        End With
        Return oChartArea
    End Function

    ''' <summary>
    ''' Unlike the general title from Initialiser, this title is docked to one area by name, outside
    ''' its plot, with a left-to-right gradient starting at p_Couleur.
    ''' </summary>
    Public Sub Ajouter_Titre(ByVal p_ChartArea As ChartArea, ByVal p_Titre As String, ByVal p_Couleur As Color)
        Dim oTitle As New Title
        Titles.Add(oTitle)
        With oTitle
            .DockedToChartArea = p_ChartArea.Name
            .Text = p_Titre
            .Font = New Font("Arial", 10, FontStyle.Bold)
            .BackColor = p_Couleur
            .BackSecondaryColor = Color.White
            .BackGradientStyle = GradientStyle.LeftRight
            .IsDockedInsideChartArea = False
        End With
    End Sub

    ''' <summary>
    ''' Works only on the first chart area, so at least one must exist; only the inclination comes
    ''' from p_Degres.
    ''' </summary>
    Public Sub Incliner_3D(ByVal p_Degres As Integer)
        ChartAreas(0).Area3DStyle.Rotation = MAX_POINTS_PAR_GRADUATION
        ChartAreas(0).Area3DStyle.Perspective = MAX_POINTS_PAR_GRADUATION
        ChartAreas(0).Area3DStyle.Inclination = p_Degres
    End Sub

    ''' <summary>
    ''' An interval of 1 puts a label on every category, and the -35 degree angle keeps long labels
    ''' from overlapping.
    ''' </summary>
    Public Sub Configurer_Axe_Horizontal(ByVal p_ChartArea As DataVisualization.Charting.ChartArea, ByVal p_Titre As String)
        Dim oAxis As Axis = p_ChartArea.AxisX

        With oAxis
            .Title = p_Titre
            .TitleFont = New Font("Arial", 10)
            .LabelStyle.Angle = -35
            .MajorGrid.Enabled = False
            .Interval = 1
        End With
    End Sub

    ''' <summary>
    ''' The format "#,##0" shows whole numbers with thousands grouping, so 12345.6 is shown as
    ''' 12,346 with the culture's separator; the secondary Y2 axis also gets its text rotated 270
    ''' degrees.
    ''' </summary>
    Public Sub Configurer_Axe_Vertical(ByVal p_ChartArea As DataVisualization.Charting.ChartArea, ByVal p_Titre As String, ByVal p_Axe_Secondaire As Boolean)
        Dim oAxis As Axis

        If p_Axe_Secondaire Then
            oAxis = p_ChartArea.AxisY2
            oAxis.TextOrientation = TextOrientation.Rotated270
        Else
            oAxis = p_ChartArea.AxisY
        End If

        With oAxis
            .Title = p_Titre
            .TitleFont = New Font("Arial", 10)
            .LabelStyle.Format = "#,##0"
            .MajorGrid.LineDashStyle = ChartDashStyle.Dot
            .MinorTickMark.Enabled = True
            .MinorTickMark.TickMarkStyle = TickMarkStyle.InsideArea
        End With
    End Sub

    ''' <summary>
    ''' Adds a series to the given area and applies settings by chart type. Line, Spline and
    ''' StackedArea get a 2-pixel line and, if markers are on, circles in 3D or squares in 2D.
    ''' Columns are narrowed to 0.6 of the slot and may be cylinders. Pie-like types put labels
    ''' outside, and bubbles get circle markers.
    ''' </summary>
    Public Function Ajouter_Serie(ByVal p_ChartArea As DataVisualization.Charting.ChartArea, ByVal p_ChartType As SeriesChartType, ByVal p_Cylindrique As Boolean) As Series
        Dim oSeries As New Series
        Series.Add(oSeries)

        With oSeries
            .ChartArea = p_ChartArea.Name
            .ChartType = p_ChartType
            Select Case p_ChartType
                Case SeriesChartType.Line, SeriesChartType.Spline, SeriesChartType.StackedArea
                    .BorderWidth = 2
                    If _Dessiner_Marqueurs Then
                        If p_ChartArea.Area3DStyle.Enable3D Then
                            .MarkerStyle = MarkerStyle.Circle
                        Else
                            .MarkerStyle = MarkerStyle.Square
                        End If
                        ' Recorded so callers can learn through Contient_Marqueurs that the chart
                        ' shows markers.
                        _Contient_Marqueurs = True
                    End If
                Case SeriesChartType.Column, SeriesChartType.StackedColumn, SeriesChartType.StackedColumn100
                    If p_Cylindrique Then .Item("DrawingStyle") = "cylinder"
                    .Item("PointWidth") = "0.6"
                Case SeriesChartType.Pie
                    .Item("PieLabelStyle") = "Outside"
                Case SeriesChartType.Doughnut
                    .Item("PieLabelStyle") = "Outside"
                Case SeriesChartType.Pyramid
                    .Item("PyramidLabelStyle") = "Outside"
                    .Item("PyramidPointGap") = "1"
                    .Item("PyramidMinPointHeight") = "1"
                Case SeriesChartType.Funnel
                    .Item("FunnelLabelStyle") = "Outside"
                    .Item("FunnelPointGap") = "1"
                    .Item("FunnelMinPointHeight") = "1"
                Case SeriesChartType.Bubble
                    .MarkerStyle = MarkerStyle.Circle
                    .Item("BubbleUseSizeForLabel") = "true"
            End Select
        End With
        Return oSeries
    End Function

    ''' <summary>
    ''' A PointWidth of 1 with DrawSideBySide off makes neighbouring columns touch and overlap
    ''' series, drawing a stepped area; labels get a black one-pixel border.
    ''' </summary>
    Public Function Ajouter_Serie_StepArea(ByVal p_ChartArea As DataVisualization.Charting.ChartArea) As Series
        Dim oSerie As New Series
        Series.Add(oSerie)
        With oSerie
            .ChartArea = p_ChartArea.Name
            .ChartType = SeriesChartType.Column
            .Item("PointWidth") = "1"
            .Item("DrawSideBySide") = "false"
            .LabelBorderColor = Color.Black
            .LabelBorderDashStyle = ChartDashStyle.Solid
            .LabelBorderWidth = 1
        End With
        Return oSerie
    End Function
#End Region

#Region "Ajout des points"
    ''' <summary>
    ''' Pairs labels and values by index only up to the shorter array. With 5 labels (upper bound 4)
    ''' and 3 values (upper bound 2), Min gives 2 and points 0 to 2 are added. An empty array gives
    ''' an upper bound of -1, so nothing is added. The result is always True.
    ''' </summary>
    Public Function Ajouter_Points(ByVal p_Series As DataVisualization.Charting.Series, ByVal p_Labels() As String, ByVal p_Valeurs() As Double) As Boolean
        Dim NumPoint As Integer
        Dim Nb_Points As Integer

        Nb_Points = Math.Min(p_Labels.GetUpperBound(0), p_Valeurs.GetUpperBound(0))
        For i As Integer = 0 To Nb_Points
            NumPoint = p_Series.Points.AddXY(p_Labels(i), p_Valeurs(i))
            If Not String.IsNullOrEmpty(_Format_Etiquettes_Points) Then
                ' Labels are set only on values above zero, so zero or negative bars and slices
                ' stay without a label.
                If p_Valeurs(i) > 0 Then p_Series.Points(NumPoint).Label = _Format_Etiquettes_Points
            End If
        Next

        Select Case p_Series.ChartType
            Case SeriesChartType.Area, SeriesChartType.SplineArea, SeriesChartType.StackedArea
                p_Series.Item("ShowMarkerLines") = "true"
            Case SeriesChartType.Funnel, SeriesChartType.Pyramid
                ' Funnel and pyramid points are sorted by Y, largest first, after all points are
                ' added, so the widest part comes from the largest value whatever the input order.
                DataManipulator.Sort(PointSortOrder.Descending, "Y", p_Series)
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Same pairing rule as the label overload, but with numeric X values. Here every point gets
    ''' the label format, with no check on its sign, and there is no sorting by chart type.
    ''' </summary>
    Public Function Ajouter_Points(ByVal p_Series As DataVisualization.Charting.Series, ByVal p_ValeursX() As Double, ByVal p_ValeursY() As Double) As Boolean
        Dim NumPoint As Integer
        Dim Nb_Points As Integer

        Nb_Points = Math.Min(p_ValeursX.GetUpperBound(0), p_ValeursY.GetUpperBound(0))
        For i As Integer = 0 To Nb_Points
            NumPoint = p_Series.Points.AddXY(p_ValeursX(i), p_ValeursY(i))
            If Not String.IsNullOrEmpty(_Format_Etiquettes_Points) Then
                p_Series.Points(NumPoint).Label = _Format_Etiquettes_Points
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' Labels each point with its 1-based position in the arrays, so the third pair is labelled
    ''' "3", inside a black one-pixel border; the label format field is not used.
    ''' </summary>
    Public Function Ajouter_Points_Indices(ByVal p_Series As DataVisualization.Charting.Series, ByVal p_ValeursX() As Double, ByVal p_ValeursY() As Double) As Boolean
        Dim NumPoint As Integer
        Dim Nb_Points As Integer

        Nb_Points = Math.Min(p_ValeursX.GetUpperBound(0), p_ValeursY.GetUpperBound(0))
        For i As Integer = 0 To Nb_Points
            NumPoint = p_Series.Points.AddXY(p_ValeursX(i), p_ValeursY(i))
            p_Series.Points(NumPoint).Label = CStr(i + 1)
            p_Series.Points(NumPoint).LabelBorderColor = Color.Black
            p_Series.Points(NumPoint).LabelBorderWidth = 1
        Next
        Return True
    End Function

    ''' <summary>
    ''' Adds Y values only, so the chart places points by index along X; no labels are set, and an
    ''' empty array adds nothing.
    ''' </summary>
    Public Function Ajouter_Points(ByVal p_Series As DataVisualization.Charting.Series, ByVal p_ValeursY() As Double) As Boolean
        Dim NumPoint As Integer
        Dim Nb_Points As Integer

        Nb_Points = p_ValeursY.GetUpperBound(0)
        For i As Integer = 0 To Nb_Points
            NumPoint = p_Series.Points.AddY(p_ValeursY(i))
        Next
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Anchors one transparent text box to each point of the series, showing the matching value
    ''' grouped as "#,##0" followed by the unit symbol. p_Valeurs is read by point index, so it
    ''' needs at least as many items as the series has points.
    ''' </summary>
    Public Sub Ajouter_Annotation_Column(ByVal p_Serie As DataVisualization.Charting.Series, ByVal p_Valeurs() As Double)
        For i As Integer = 0 To p_Serie.Points.Count - 1
            Dim oRectAnnot As New RectangleAnnotation()
            oRectAnnot.Text = p_Valeurs(i).ToString("#,##0") & " " & _Symbole_Unite
            oRectAnnot.BackColor = Color.Transparent
            oRectAnnot.ClipToChartArea = p_Serie.ChartArea
            oRectAnnot.AnchorDataPoint = p_Serie.Points(i)
            ' A NaN Y lets the annotation be placed from its anchor point, 2 units above it
            ' because of AnchorOffsetY.
            oRectAnnot.Y = Double.NaN
            oRectAnnot.AnchorOffsetY = 2
            Annotations.Add(oRectAnnot)
        Next
    End Sub

#Region "Gestion des évènements"
    ''' <summary>
    ''' Raised by the Print menu item, which is shown only when Impression_Active is True; the host
    ''' does the printing.
    ''' </summary>
    Public Event Print As EventHandler

    ''' <summary>
    ''' Nothing happens on an empty chart, so _HitTestResult keeps its previous value. Otherwise the
    ''' hit test is stored first, so the double-click and right-click paths below see the element
    ''' under the cursor.
    ''' </summary>
    Private Sub Graphic_Chart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If ChartAreas.Count = 0 Then
            Exit Sub
        End If

        _HitTestResult = HitTest(e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.Clicks = 2 Then
                CtlChart_DoubleClick(Me, e)
            ElseIf e.Clicks = 1 Then
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            If e.Clicks = 1 Then CtlChart_RightClick(Me, e)
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking toggles the exploded state of the point hit, but only when Tag converts to
    ''' 17 or 18; CInt needs a Tag that converts to an integer.
    ''' </summary>
    Private Sub CtlChart_DoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Select Case CInt(Me.Tag)
            Case 17, 18
                pop_GraphiqueSortir_Click(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' The menu is shown at the cursor, and its Opening handler adjusts the items from the hit test
    ''' stored just before.
    ''' </summary>
    Private Sub CtlChart_RightClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        cms_Chart.Show(Me, e.X, e.Y)
    End Sub

    ''' <summary>
    ''' The explode item appears only when a data point was hit and Tag is 17 or 18. Its text
    ''' follows the point's current "Exploded" property, so the menu offers the opposite state.
    ''' </summary>
    Private Sub cms_Chart_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cms_Chart.Opening
        Dim oDataPoint As DataPoint

        pop_GraphiqueImprimer.Visible = _Impression_Active

        If HitTestResult.ChartElementType = DataVisualization.Charting.ChartElementType.DataPoint Then
            oDataPoint = HitTestResult.Series.Points(HitTestResult.PointIndex)

            Select Case CInt(Me.Tag)
                Case 17, 18
                    pop_GraphiqueSortir.Visible = True
                    If oDataPoint("Exploded") = "true" Then
                        pop_GraphiqueSortir.Text = "Rentrer la part"
                    Else
                        pop_GraphiqueSortir.Text = "Sortir la part"
                    End If
                Case Else
                    pop_GraphiqueSortir.Visible = False
            End Select
        Else
            pop_GraphiqueSortir.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Flips the point's "Exploded" custom property between the strings "true" and "false". A point
    ''' with no value set counts as not exploded, so the first click sets "true".
    ''' </summary>
    Private Sub pop_GraphiqueSortir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pop_GraphiqueSortir.Click
        Dim oDataPoint As DataPoint

        If HitTestResult.ChartElementType = DataVisualization.Charting.ChartElementType.DataPoint Then
            oDataPoint = HitTestResult.Series.Points(HitTestResult.PointIndex)
            If oDataPoint("Exploded") = "true" Then
                oDataPoint("Exploded") = "false"
            Else
                oDataPoint("Exploded") = "true"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders the chart as a PNG into memory and places a bitmap built from it on the clipboard.
    ''' </summary>
    Private Sub pop_GraphiqueCopier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_GraphiqueCopier.Click
        Dim oMemoryStream As New IO.MemoryStream
        Dim oBitmap As Bitmap

        SaveImage(oMemoryStream, Imaging.ImageFormat.Png)
        oBitmap = New Bitmap(oMemoryStream)

        Clipboard.SetDataObject(oBitmap)
    End Sub

    ''' <summary>
    ''' Asks for a file name, renders the chart into memory in the format picked by the extension,
    ''' builds a bitmap from it and writes that bitmap to the chosen path. Cancelling the dialog or
    ''' choosing any other extension returns without writing. The Finally block disposes the bitmap,
    ''' stream and dialog on every exit path.
    ''' </summary>
    Private Sub pop_GraphiqueEnregistrerSous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_GraphiqueEnregistrerSous.Click
        Dim oMemoryStream As New IO.MemoryStream
        Dim oSaveFileDialog As New SaveFileDialog
        Dim oBitmap As Bitmap
        Dim Ex As Exception

        Try
            With oSaveFileDialog
                .Title = _oBag.Local.GetText(My.Resources.ID_RES, "_#1307", "Enregistrer une image du graphique")
                If _Nom_Diagramme.Length > 0 Then
                    .FileName = _Nom_Diagramme & ".png"
                Else
                    .FileName = "chart.png"
                End If
                .DefaultExt = "png"
                ' The three image filters share one localised word; the fourth filter allows every
                ' file.
                .Filter = _oBag.Local.GetText(My.Resources.ID_RES, "_#1308", "Images") & " PNG (*.png)|*.png|" & _
                          _oBag.Local.GetText(My.Resources.ID_RES, "_#1308", "Images") & " JPEG (*.jpg)|*.jpg|" & _
                          _oBag.Local.GetText(My.Resources.ID_RES, "_#1308", "Images") & " Bitmap (*.bmp)|*.bmp|" & _
                          _oBag.Local.GetText(My.Resources.ID_RES, "_#1309", "Tous les fichiers") & " (*.*)|*.*"
                .FilterIndex = 1
                .RestoreDirectory = True

                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                ' The format depends only on the typed extension, not on the selected filter, so a
                ' name ending in something other than .png, .jpg or .bmp is not saved.
                Select Case IO.Path.GetExtension(.FileName)
                    Case ".png" : SaveImage(oMemoryStream, Imaging.ImageFormat.Png)
                    Case ".jpg" : SaveImage(oMemoryStream, Imaging.ImageFormat.Jpeg)
                    Case ".bmp" : SaveImage(oMemoryStream, Imaging.ImageFormat.Bmp)
                    Case Else
                        Exit Sub
                End Select

                oBitmap = New Bitmap(oMemoryStream)

                Try
                    oBitmap.Save(.FileName)
                Catch Ex
                    MsgBox(_oBag.Local.GetText(My.Resources.ID_RES, "_#1310", "Echec à l'enregistrement du fichier") & " :" & vbCrLf _
                           & Ex.Message, MsgBoxStyle.Critical, .Title)
                End Try
            End With
        Finally
            If oBitmap IsNot Nothing Then oBitmap.Dispose()
            oMemoryStream.Dispose()
            oSaveFileDialog.Dispose()
        End Try

    End Sub

    Private Sub pop_GraphiqueImprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_GraphiqueImprimer.Click
        RaiseEvent Print(Me, e)
    End Sub

#End Region

End Class
