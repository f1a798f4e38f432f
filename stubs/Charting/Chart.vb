' Stand-in for the framework chart control (System.Windows.Forms.DataVisualization.Charting.Chart),
' which Mono ships as an empty shell whose members throw. It keeps the areas, series, titles,
' legends and annotations the program sets and draws them plainly: each area in its band, columns
' (side by side or stacked), lines, areas, points and pies, axes with their labels and titles, a
' legend; it tells which point lies under the mouse, draws into a printed page and saves an image.
Imports System.Drawing.Drawing2D
Imports System.IO

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

#Region "Déclarations"

        ' Couleurs des séries quand la palette n'est pas personnalisée
        Private Shared ReadOnly s_tabPalette() As Color = {Color.FromArgb(65, 140, 240), Color.FromArgb(252, 180, 65), Color.FromArgb(224, 64, 10), Color.FromArgb(5, 100, 146), _
                                                           Color.FromArgb(191, 191, 191), Color.FromArgb(26, 59, 105), Color.FromArgb(255, 227, 130), Color.FromArgb(18, 156, 221)}

        ' Rectangles des points au dernier dessin, pour HitTest
        Private ReadOnly _colZonesPoints As New List(Of KeyValuePair(Of RectangleF, HitTestResult))
        Private ReadOnly _colZonesAires As New List(Of KeyValuePair(Of RectangleF, ChartArea))

        Public Event Customize As EventHandler

#End Region

#Region "Constructeur et propriétés"

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
            Size = New Size(300, 300)
            Printing = New PrintingManager(Me)
            DataManipulator = New DataManipulator
        End Sub

        Public ReadOnly Property ChartAreas As New ChartNamedElementCollection(Of ChartArea)("ChartArea")
        Public ReadOnly Property Series As New ChartNamedElementCollection(Of Series)("Series")
        Public ReadOnly Property Titles As New ChartNamedElementCollection(Of Title)("Title")
        Public ReadOnly Property Legends As New ChartNamedElementCollection(Of Legend)("Legend")
        Public ReadOnly Property Annotations As New ChartNamedElementCollection(Of Annotation)("Annotation")
        Public ReadOnly Property Printing As PrintingManager
        Public ReadOnly Property DataManipulator As DataManipulator
        Public Property Palette As ChartColorPalette = ChartColorPalette.BrightPastel
        Public Property PaletteCustomColors As Color() = New Color() {}

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            ResumeLayout(False)
            Invalidate()
        End Sub

#End Region

#Region "Images et recherche"

        Public Sub SaveImage(ByVal p_oFlux As Stream, ByVal p_eFormat As Imaging.ImageFormat)
            Using l_oImage As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
                Using l_oGraphics As Graphics = Graphics.FromImage(l_oImage)
                    Dessiner(l_oGraphics, New Rectangle(0, 0, l_oImage.Width, l_oImage.Height))
                End Using
                l_oImage.Save(p_oFlux, p_eFormat)
            End Using
        End Sub

        ''' <summary>
        ''' Element under a point of the control, as drawn last: a data point, an area, or nothing.
        ''' </summary>
        Public Function HitTest(ByVal p_intX As Integer, ByVal p_intY As Integer) As HitTestResult
            ' In this stub only data points, plot areas or nothing are reported. The library also
            ' reports titles, legend items, axes, axis labels and gridlines.
            For l_intIndex As Integer = _colZonesPoints.Count - 1 To 0 Step -1
                If _colZonesPoints(l_intIndex).Key.Contains(p_intX, p_intY) Then Return _colZonesPoints(l_intIndex).Value
            Next
            For Each l_oZone As KeyValuePair(Of RectangleF, ChartArea) In _colZonesAires
                If l_oZone.Key.Contains(p_intX, p_intY) Then Return New HitTestResult(ChartElementType.PlottingArea, l_oZone.Value, Nothing, -1)
            Next
            Return New HitTestResult(ChartElementType.Nothing, Nothing, Nothing, -1)
        End Function

#End Region

#Region "Dessin"

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dessiner(e.Graphics, ClientRectangle)
        End Sub

        ''' <summary>
        ''' Draws the whole chart in p_rect: the titles not docked to an area on top, then one band
        ''' per area (its titles, legend, axes, series). Customize is raised first, once the labels
        ''' the chart computes itself are in the axes' CustomLabels.
        ''' </summary>
        Friend Sub Dessiner(ByVal g As Graphics, ByVal p_rect As Rectangle)
            _colZonesPoints.Clear()
            _colZonesAires.Clear()
            For Each l_oAire As ChartArea In ChartAreas
                f_Calculer_Etiquettes(l_oAire, l_oAire.AxisX, AxisType.Primary)
            Next
            RaiseEvent Customize(Me, EventArgs.Empty)

            g.SmoothingMode = SmoothingMode.AntiAlias
            Using l_oFond As New SolidBrush(BackColor)
                g.FillRectangle(l_oFond, p_rect)
            End Using
            Dim l_rectReste As RectangleF = p_rect
            ' Title Docking is not read in this stub: titles not docked to an area always stack at
            ' the top. The library honours Top, Bottom, Left or Right.
            For Each l_oTitre As Title In Titles.Where(Function(t) String.IsNullOrEmpty(t.DockedToChartArea))
                l_rectReste = f_Dessiner_Titre(g, l_oTitre, l_rectReste)
            Next
            If ChartAreas.Count = 0 Then Exit Sub
            Dim l_sngHauteur As Single = l_rectReste.Height / ChartAreas.Count
            For l_intIndex As Integer = 0 To ChartAreas.Count - 1
                f_Dessiner_Aire(g, ChartAreas(l_intIndex), New RectangleF(l_rectReste.X, l_rectReste.Y + l_intIndex * l_sngHauteur, l_rectReste.Width, l_sngHauteur))
            Next
        End Sub

        Private Function f_Dessiner_Titre(ByVal g As Graphics, ByVal p_oTitre As Title, ByVal p_rect As RectangleF) As RectangleF
            If String.IsNullOrEmpty(p_oTitre.Text) Then Return p_rect
            Dim l_sngHauteur As Single = g.MeasureString(p_oTitre.Text, p_oTitre.Font).Height + 4
            Dim l_rectTitre As New RectangleF(p_rect.X, p_rect.Y, p_rect.Width, l_sngHauteur)
            If Not p_oTitre.BackColor.IsEmpty Then
                Using l_oFond As New SolidBrush(p_oTitre.BackColor)
                    g.FillRectangle(l_oFond, l_rectTitre)
                End Using
            End If
            Using l_oTexte As New SolidBrush(p_oTitre.ForeColor), l_oFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(p_oTitre.Text, p_oTitre.Font, l_oTexte, l_rectTitre, l_oFormat)
            End Using
            Return New RectangleF(p_rect.X, p_rect.Y + l_sngHauteur, p_rect.Width, Math.Max(0, p_rect.Height - l_sngHauteur))
        End Function

        Private Function f_Series(ByVal p_oAire As ChartArea) As List(Of Series)
            Dim l_strPremiere As String = If(ChartAreas.Count > 0, ChartAreas(0).Name, String.Empty)
            Return Series.Where(Function(s) s.Enabled AndAlso (s.ChartArea = p_oAire.Name OrElse (String.IsNullOrEmpty(s.ChartArea) AndAlso p_oAire.Name = l_strPremiere))).ToList
        End Function

        Friend Function f_Couleur(ByVal p_oSerie As Series, ByVal p_oPoint As DataPoint, ByVal p_intRangPoint As Integer) As Color
            If p_oPoint IsNot Nothing AndAlso Not p_oPoint.Color.IsEmpty Then Return p_oPoint.Color
            ' In this stub, every palette other than None gets these same eight colours, and so
            ' does None without custom colours. The library gives each named palette its own
            ' colour set.
            Dim l_tabCouleurs() As Color = If(Palette = ChartColorPalette.None AndAlso PaletteCustomColors IsNot Nothing AndAlso PaletteCustomColors.Length > 0, PaletteCustomColors, s_tabPalette)
            If p_oSerie.ChartType = SeriesChartType.Pie OrElse p_oSerie.ChartType = SeriesChartType.Doughnut Then Return l_tabCouleurs(p_intRangPoint Mod l_tabCouleurs.Length)
            If Not p_oSerie.Color.IsEmpty Then Return p_oSerie.Color
            Return l_tabCouleurs(Math.Max(0, Series.IndexOf(p_oSerie)) Mod l_tabCouleurs.Length)
        End Function

        Private Shared Function f_Empile(ByVal p_eType As SeriesChartType) As Boolean
            ' StackedColumn100 is stacked here like StackedColumn, with the raw values summed; the
            ' library rescales each X so that its stack reaches 100 percent.
            Return p_eType = SeriesChartType.StackedColumn OrElse p_eType = SeriesChartType.StackedColumn100 OrElse p_eType = SeriesChartType.StackedArea
        End Function

        Private Shared Function f_Colonne(ByVal p_eType As SeriesChartType) As Boolean
            Return p_eType = SeriesChartType.Column OrElse p_eType = SeriesChartType.StackedColumn OrElse p_eType = SeriesChartType.StackedColumn100
        End Function

        ''' <summary>
        ''' X of each point: its XValue, or its rank (1, 2...) when the series has no X values.
        ''' </summary>
        Private Shared Function f_X(ByVal p_oSerie As Series, ByVal p_intIndex As Integer) As Double
            If p_oSerie.Points.All(Function(p) p.XValue = 0) Then Return p_intIndex + 1
            Return p_oSerie.Points(p_intIndex).XValue
        End Function

        ''' <summary>
        ''' Bounds of an axis: those set, else the extent of the series on it (stacked series
        ''' summed by X), from 0 for values; the X axis of columns keeps half a step on each side.
        ''' </summary>
        Private Sub f_Bornes(ByVal p_oAire As ChartArea, ByVal p_oAxe As Axis, ByVal p_eAxe As AxisType, ByRef p_dblMin As Double, ByRef p_dblMax As Double)
            Dim l_colSeries As List(Of Series) = f_Series(p_oAire).Where(Function(s) p_oAxe.EstHorizontal OrElse s.YAxisType = p_eAxe).ToList
            Dim l_colValeurs As New List(Of Double)
            If p_oAxe.EstHorizontal Then
                For Each l_oSerie As Series In l_colSeries
                    For l_intIndex As Integer = 0 To l_oSerie.Points.Count - 1
                        l_colValeurs.Add(f_X(l_oSerie, l_intIndex))
                    Next
                Next
            Else
                Dim l_dicCumuls As New Dictionary(Of Double, Double())
                For Each l_oSerie As Series In l_colSeries
                    For l_intIndex As Integer = 0 To l_oSerie.Points.Count - 1
                        Dim l_dblY As Double = l_oSerie.Points(l_intIndex).YValues(0)
                        If f_Empile(l_oSerie.ChartType) Then
                            Dim l_dblX As Double = f_X(l_oSerie, l_intIndex)
                            If Not l_dicCumuls.ContainsKey(l_dblX) Then l_dicCumuls(l_dblX) = New Double() {0, 0}
                            l_dicCumuls(l_dblX)(If(l_dblY >= 0, 1, 0)) += l_dblY
                        Else
                            l_colValeurs.Add(l_dblY)
                        End If
                    Next
                Next
                l_colValeurs.AddRange(l_dicCumuls.Values.SelectMany(Function(c) c))
                l_colValeurs.Add(0)
            End If
            Dim l_blnColonnes As Boolean = p_oAxe.EstHorizontal AndAlso l_colSeries.Any(Function(s) f_Colonne(s.ChartType))
            p_dblMin = If(Double.IsNaN(p_oAxe.Minimum), If(l_colValeurs.Count = 0, 0, l_colValeurs.Min - If(l_blnColonnes, 0.5, 0)), p_oAxe.Minimum)
            p_dblMax = If(Double.IsNaN(p_oAxe.Maximum), If(l_colValeurs.Count = 0, 1, l_colValeurs.Max + If(l_blnColonnes, 0.5, 0)), p_oAxe.Maximum)
            If p_dblMax <= p_dblMin Then p_dblMax = p_dblMin + 1
        End Sub

        Private Shared Function f_Pas(ByVal p_oAxe As Axis, ByVal p_dblMin As Double, ByVal p_dblMax As Double) As Double
            If p_oAxe.Interval > 0 AndAlso Not Double.IsNaN(p_oAxe.Interval) Then Return p_oAxe.Interval
            Dim l_dblBrut As Double = (p_dblMax - p_dblMin) / 6
            Dim l_dblPuissance As Double = Math.Pow(10, Math.Floor(Math.Log10(l_dblBrut)))
            For Each l_dblFacteur As Double In {1, 2, 5, 10}
                If l_dblFacteur * l_dblPuissance >= l_dblBrut Then Return l_dblFacteur * l_dblPuissance
            Next
            Return 10 * l_dblPuissance
        End Function

        ''' <summary>
        ''' Labels of an axis that has none of the program's: the points' axis labels, else one
        ''' label a step, formatted as the axis says (dates for date values).
        ''' </summary>
        Private Sub f_Calculer_Etiquettes(ByVal p_oAire As ChartArea, ByVal p_oAxe As Axis, ByVal p_eAxe As AxisType)
            For Each l_oEtiquette As CustomLabel In p_oAxe.CustomLabels.Where(Function(c) c.Calculee).ToList
                p_oAxe.CustomLabels.Remove(l_oEtiquette)
            Next
            If p_oAxe.CustomLabels.Count > 0 Then Exit Sub
            Dim l_dblMin, l_dblMax As Double
            f_Bornes(p_oAire, p_oAxe, p_eAxe, l_dblMin, l_dblMax)
            Dim l_oSerie As Series = f_Series(p_oAire).FirstOrDefault(Function(s) s.Points.Any(Function(p) p.AxisLabel.Length > 0))
            If l_oSerie IsNot Nothing Then
                For l_intIndex As Integer = 0 To l_oSerie.Points.Count - 1
                    Dim l_dblX As Double = f_X(l_oSerie, l_intIndex)
                    p_oAxe.CustomLabels.Add(New CustomLabel(l_dblX - 0.5, l_dblX + 0.5, l_oSerie.Points(l_intIndex).AxisLabel, 0, 0) With {.Calculee = True})
                Next
                Exit Sub
            End If
            Dim l_blnDates As Boolean = f_Series(p_oAire).Any(Function(s) s.XValueType = ChartValueType.DateTime)
            Dim l_dblPas As Double = f_Pas(p_oAxe, l_dblMin, l_dblMax)
            Dim l_dblValeur As Double = Math.Ceiling(l_dblMin / l_dblPas) * l_dblPas
            While l_dblValeur <= l_dblMax + l_dblPas / 1000
                p_oAxe.CustomLabels.Add(New CustomLabel(l_dblValeur - l_dblPas / 2, l_dblValeur + l_dblPas / 2, f_Texte(l_dblValeur, p_oAxe.LabelStyle.Format, l_blnDates), 0, 0) With {.Calculee = True})
                l_dblValeur += l_dblPas
            End While
        End Sub

        Private Shared Function f_Texte(ByVal p_dblValeur As Double, ByVal p_strFormat As String, ByVal p_blnDate As Boolean) As String
            If p_blnDate Then Return DateTime.FromOADate(p_dblValeur).ToString(If(String.IsNullOrEmpty(p_strFormat), "d", p_strFormat))
            Return p_dblValeur.ToString(If(String.IsNullOrEmpty(p_strFormat), "G", p_strFormat))
        End Function

        Private Sub f_Dessiner_Aire(ByVal g As Graphics, ByVal p_oAire As ChartArea, ByVal p_rect As RectangleF)
            ' Titres et légende de l'aire, au-dessus du tracé
            For Each l_oTitre As Title In Titles.Where(Function(t) t.DockedToChartArea = p_oAire.Name)
                p_rect = f_Dessiner_Titre(g, l_oTitre, p_rect)
            Next
            Dim l_colSeries As List(Of Series) = f_Series(p_oAire)
            Dim l_oLegende As Legend = Legends.FirstOrDefault(Function(l) l.Enabled AndAlso (l.DockedToChartArea = p_oAire.Name OrElse String.IsNullOrEmpty(l.DockedToChartArea)))
            If l_oLegende IsNot Nothing Then p_rect = f_Dessiner_Legende(g, l_oLegende, l_colSeries, p_rect)
            If l_colSeries.Any(Function(s) s.ChartType = SeriesChartType.Pie OrElse s.ChartType = SeriesChartType.Doughnut) Then
                f_Dessiner_Secteurs(g, l_colSeries.First(Function(s) s.ChartType = SeriesChartType.Pie OrElse s.ChartType = SeriesChartType.Doughnut), p_rect)
                Exit Sub
            End If

            ' Tracé : marges pour les étiquettes et les titres des axes
            Dim l_blnY2 As Boolean = l_colSeries.Any(Function(s) s.YAxisType = AxisType.Secondary)
            Dim l_rectTrace As New RectangleF(p_rect.X + 60, p_rect.Y + 10, Math.Max(10, p_rect.Width - 60 - If(l_blnY2, 70, 15)), Math.Max(10, p_rect.Height - 70))
            _colZonesAires.Add(New KeyValuePair(Of RectangleF, ChartArea)(l_rectTrace, p_oAire))
            Using l_oFond As Brush = If(p_oAire.BackGradientStyle = GradientStyle.None OrElse p_oAire.BackSecondaryColor.IsEmpty, _
                                        CType(New SolidBrush(If(p_oAire.BackColor.IsEmpty, Color.White, p_oAire.BackColor)), Brush), _
                                        New LinearGradientBrush(Rectangle.Round(l_rectTrace), If(p_oAire.BackColor.IsEmpty, Color.White, p_oAire.BackColor), p_oAire.BackSecondaryColor, _
                                                                If(p_oAire.BackGradientStyle = GradientStyle.LeftRight, LinearGradientMode.Horizontal, LinearGradientMode.Vertical)))
                g.FillRectangle(l_oFond, l_rectTrace)
            End Using

            Dim l_dblXMin, l_dblXMax, l_dblYMin, l_dblYMax, l_dblY2Min, l_dblY2Max As Double
            f_Bornes(p_oAire, p_oAire.AxisX, AxisType.Primary, l_dblXMin, l_dblXMax)
            f_Bornes(p_oAire, p_oAire.AxisY, AxisType.Primary, l_dblYMin, l_dblYMax)
            f_Bornes(p_oAire, p_oAire.AxisY2, AxisType.Secondary, l_dblY2Min, l_dblY2Max)
            Dim l_fctX As Func(Of Double, Single) = Function(x) CSng(l_rectTrace.Left + (x - l_dblXMin) / (l_dblXMax - l_dblXMin) * l_rectTrace.Width)
            Dim l_fctY As Func(Of Double, AxisType, Single) = Function(y, a) If(a = AxisType.Secondary, _
                                                                                 CSng(l_rectTrace.Bottom - (y - l_dblY2Min) / (l_dblY2Max - l_dblY2Min) * l_rectTrace.Height), _
                                                                                 CSng(l_rectTrace.Bottom - (y - l_dblYMin) / (l_dblYMax - l_dblYMin) * l_rectTrace.Height))

            f_Dessiner_Axe_Vertical(g, p_oAire.AxisY, l_rectTrace, l_dblYMin, l_dblYMax, False, l_colSeries.Any(Function(s) s.YAxisType = AxisType.Primary AndAlso s.YValueType = ChartValueType.DateTime))
            If l_blnY2 Then f_Dessiner_Axe_Vertical(g, p_oAire.AxisY2, l_rectTrace, l_dblY2Min, l_dblY2Max, True, l_colSeries.Any(Function(s) s.YAxisType = AxisType.Secondary AndAlso s.YValueType = ChartValueType.DateTime))
            f_Dessiner_Axe_Horizontal(g, p_oAire.AxisX, l_rectTrace, l_fctX)

            ' Séries : colonnes côte à côte (ou empilées), puis aires, lignes et points
            Dim l_colColonnes As List(Of Series) = l_colSeries.Where(Function(s) f_Colonne(s.ChartType)).ToList
            Dim l_colGroupes As List(Of String) = l_colColonnes.Select(Function(s) If(f_Empile(s.ChartType), "#empile", s.Name)).Distinct.ToList
            If l_colColonnes.Any(Function(s) s.Item("DrawSideBySide") = "false") Then l_colGroupes = New List(Of String) From {"#"}
            Dim l_dicBas As New Dictionary(Of Double, Double())
            Dim l_sngPas As Single = Math.Abs(l_fctX(l_dblXMin + 1) - l_fctX(l_dblXMin))
            For Each l_oSerie As Series In l_colSeries
                Dim l_sngLargeur As Single = l_sngPas * CSng(If(l_oSerie.Item("PointWidth").Length > 0, Val(l_oSerie.Item("PointWidth")), 0.8))
                Dim l_intGroupe As Integer = Math.Max(0, If(l_colGroupes.Count = 1, 0, l_colGroupes.IndexOf(If(f_Empile(l_oSerie.ChartType), "#empile", l_oSerie.Name))))
                Dim l_colPoints As New List(Of PointF)
                For l_intIndex As Integer = 0 To l_oSerie.Points.Count - 1
                    Dim l_oPoint As DataPoint = l_oSerie.Points(l_intIndex)
                    Dim l_dblX As Double = f_X(l_oSerie, l_intIndex)
                    Dim l_dblY As Double = l_oPoint.YValues(0)
                    Dim l_rectPoint As RectangleF
                    If f_Colonne(l_oSerie.ChartType) Then
                        Dim l_dblBas As Double = 0
                        If f_Empile(l_oSerie.ChartType) Then
                            If Not l_dicBas.ContainsKey(l_dblX) Then l_dicBas(l_dblX) = New Double() {0, 0}
                            l_dblBas = l_dicBas(l_dblX)(If(l_dblY >= 0, 1, 0))
                            l_dicBas(l_dblX)(If(l_dblY >= 0, 1, 0)) += l_dblY
                        End If
                        Dim l_sngLarge As Single = l_sngLargeur / l_colGroupes.Count
                        Dim l_sngGauche As Single = l_fctX(l_dblX) - l_sngLargeur / 2 + l_intGroupe * l_sngLarge
                        Dim l_sngHaut As Single = l_fctY(l_dblBas + l_dblY, l_oSerie.YAxisType)
                        Dim l_sngBasPx As Single = l_fctY(l_dblBas, l_oSerie.YAxisType)
                        l_rectPoint = New RectangleF(l_sngGauche, Math.Min(l_sngHaut, l_sngBasPx), l_sngLarge, Math.Abs(l_sngBasPx - l_sngHaut))
                        Using l_oPinceau As New SolidBrush(f_Couleur(l_oSerie, l_oPoint, l_intIndex))
                            g.FillRectangle(l_oPinceau, l_rectPoint)
                        End Using
                    Else
                        Dim l_ptPoint As New PointF(l_fctX(l_dblX), l_fctY(l_dblY, l_oSerie.YAxisType))
                        l_colPoints.Add(l_ptPoint)
                        l_rectPoint = New RectangleF(l_ptPoint.X - 4, l_ptPoint.Y - 4, 8, 8)
                        ' A bubble is drawn here as a fixed 8-pixel dot, whereas the library sizes
                        ' it from the point's second Y value.
                        If l_oSerie.ChartType = SeriesChartType.Point OrElse l_oSerie.ChartType = SeriesChartType.Bubble OrElse l_oSerie.MarkerStyle <> MarkerStyle.None Then
                            Using l_oPinceau As New SolidBrush(f_Couleur(l_oSerie, l_oPoint, l_intIndex))
                                g.FillEllipse(l_oPinceau, l_rectPoint)
                            End Using
                        End If
                    End If
                    _colZonesPoints.Add(New KeyValuePair(Of RectangleF, HitTestResult)(l_rectPoint, New HitTestResult(ChartElementType.DataPoint, p_oAire, l_oSerie, l_intIndex)))
                    f_Dessiner_Etiquette(g, l_oSerie, l_oPoint, l_rectPoint)
                Next
                If l_colPoints.Count > 1 AndAlso Not f_Colonne(l_oSerie.ChartType) AndAlso l_oSerie.ChartType <> SeriesChartType.Point AndAlso l_oSerie.ChartType <> SeriesChartType.Bubble Then
                    Using l_oStylo As New Pen(f_Couleur(l_oSerie, Nothing, 0), Math.Max(1, l_oSerie.BorderWidth))
                        ' In this stub, Spline and SplineArea series are joined by straight
                        ' segments through their points, whereas the library draws smooth curves.
                        If l_oSerie.ChartType = SeriesChartType.Area OrElse l_oSerie.ChartType = SeriesChartType.SplineArea OrElse l_oSerie.ChartType = SeriesChartType.StackedArea Then
                            Dim l_colContour As New List(Of PointF)(l_colPoints)
                            l_colContour.Add(New PointF(l_colPoints.Last.X, l_fctY(0, l_oSerie.YAxisType)))
                            l_colContour.Add(New PointF(l_colPoints.First.X, l_fctY(0, l_oSerie.YAxisType)))
                            Using l_oPinceau As New SolidBrush(Color.FromArgb(160, l_oStylo.Color))
                                g.FillPolygon(l_oPinceau, l_colContour.ToArray)
                            End Using
                        End If
                        g.DrawLines(l_oStylo, l_colPoints.ToArray)
                    End Using
                End If
            Next

            ' Annotations ancrées sur un point de cette aire
            For Each l_oAnnotation As Annotation In Annotations.Where(Function(a) a.AnchorDataPoint IsNot Nothing)
                ' In this stub, annotations without an AnchorDataPoint are never drawn, and
                ' anchored ones appear only as text above their point. The library places free
                ' annotations by their X and Y and draws their shapes.
                Dim l_oZone As KeyValuePair(Of RectangleF, HitTestResult) = _colZonesPoints.FirstOrDefault(Function(z) z.Value.ChartArea Is p_oAire AndAlso z.Value.Series.Points(z.Value.PointIndex) Is l_oAnnotation.AnchorDataPoint)
                If l_oZone.Value Is Nothing Then Continue For
                Using l_oTexte As New SolidBrush(l_oAnnotation.ForeColor), l_oFormat As New StringFormat With {.Alignment = StringAlignment.Center}
                    g.DrawString(l_oAnnotation.Text, l_oAnnotation.Font, l_oTexte, l_oZone.Key.X + l_oZone.Key.Width / 2, l_oZone.Key.Y - l_oAnnotation.Font.Height - CSng(l_oAnnotation.AnchorOffsetY), l_oFormat)
                End Using
            Next
        End Sub

        ''' <summary>
        ''' Label of a point: its Label, where #VALY, #VALX and #AXISLABEL (with an optional
        ''' {format}) stand for its values; else its series' Label.
        ''' </summary>
        Private Sub f_Dessiner_Etiquette(ByVal g As Graphics, ByVal p_oSerie As Series, ByVal p_oPoint As DataPoint, ByVal p_rect As RectangleF)
            Dim l_strTexte As String = If(p_oPoint.Label.Length > 0, p_oPoint.Label, If(p_oSerie.Label.Length > 0, p_oSerie.Label, String.Empty))
            If l_strTexte.Length = 0 Then Exit Sub
            ' Only #VALY, #VALX and #AXISLABEL are replaced here. Other keywords the library fills
            ' in, such as #PERCENT or #SERIESNAME, stay in the label as literal text.
            l_strTexte = System.Text.RegularExpressions.Regex.Replace(l_strTexte, "#(VALY|VALX|AXISLABEL)(\{([^}]*)\})?", _
                Function(m)
                    Select Case m.Groups(1).Value
                        Case "VALX" : Return p_oPoint.XValue.ToString(If(m.Groups(3).Success, m.Groups(3).Value, "G"))
                        Case "AXISLABEL" : Return p_oPoint.AxisLabel
                        Case Else : Return p_oPoint.YValues(0).ToString(If(m.Groups(3).Success, m.Groups(3).Value, "G"))
                    End Select
                End Function)
            ' The label font, size and black colour are fixed in this stub: the point's and
            ' series' Font and LabelForeColor are not read, unlike in the library.
            Using l_oPolice As New Font("Microsoft Sans Serif", 7), l_oFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far}
                Dim l_szTexte As SizeF = g.MeasureString(l_strTexte, l_oPolice)
                Dim l_rectTexte As New RectangleF(p_rect.X + p_rect.Width / 2 - l_szTexte.Width / 2, p_rect.Y - l_szTexte.Height, l_szTexte.Width, l_szTexte.Height)
                If Not p_oPoint.LabelBorderColor.IsEmpty OrElse Not p_oSerie.LabelBorderColor.IsEmpty Then
                    Using l_oStylo As New Pen(If(p_oPoint.LabelBorderColor.IsEmpty, p_oSerie.LabelBorderColor, p_oPoint.LabelBorderColor))
                        g.DrawRectangle(l_oStylo, l_rectTexte.X, l_rectTexte.Y, l_rectTexte.Width, l_rectTexte.Height)
                    End Using
                End If
                g.DrawString(l_strTexte, l_oPolice, Brushes.Black, l_rectTexte, l_oFormat)
            End Using
        End Sub

        Private Sub f_Dessiner_Axe_Horizontal(ByVal g As Graphics, ByVal p_oAxe As Axis, ByVal p_rect As RectangleF, ByVal p_fctX As Func(Of Double, Single))
            g.DrawLine(Pens.Black, p_rect.Left, p_rect.Bottom, p_rect.Right, p_rect.Bottom)
            Dim l_oPolice As Font = p_oAxe.LabelStyle.Font
            Using l_oFormat As New StringFormat With {.Alignment = StringAlignment.Center}
                For Each l_oEtiquette As CustomLabel In p_oAxe.CustomLabels
                    Dim l_sngX As Single = p_fctX((l_oEtiquette.FromPosition + l_oEtiquette.ToPosition) / 2)
                    If l_sngX < p_rect.Left - 1 OrElse l_sngX > p_rect.Right + 1 Then Continue For
                    If p_oAxe.MajorGrid.Enabled Then
                        Using l_oStylo As New Pen(Color.LightGray) With {.DashStyle = f_Trait(p_oAxe.MajorGrid.LineDashStyle)}
                            g.DrawLine(l_oStylo, l_sngX, p_rect.Top, l_sngX, p_rect.Bottom)
                        End Using
                    End If
                    g.DrawString(l_oEtiquette.Text, l_oPolice, Brushes.Black, l_sngX, p_rect.Bottom + 3, l_oFormat)
                Next
            End Using
            Using l_oTexte As New SolidBrush(p_oAxe.TitleForeColor), l_oFormat As New StringFormat With {.Alignment = StringAlignment.Center}
                g.DrawString(p_oAxe.Title, p_oAxe.TitleFont, l_oTexte, p_rect.Left + p_rect.Width / 2, p_rect.Bottom + 22, l_oFormat)
            End Using
        End Sub

        Private Sub f_Dessiner_Axe_Vertical(ByVal g As Graphics, ByVal p_oAxe As Axis, ByVal p_rect As RectangleF, ByVal p_dblMin As Double, ByVal p_dblMax As Double, ByVal p_blnDroite As Boolean, ByVal p_blnDates As Boolean)
            Dim l_sngX As Single = If(p_blnDroite, p_rect.Right, p_rect.Left)
            g.DrawLine(Pens.Black, l_sngX, p_rect.Top, l_sngX, p_rect.Bottom)
            ' In this stub, Y axes always get stepped labels, and any CustomLabels set on them are
            ' ignored; the library would draw those instead.
            Dim l_dblPas As Double = f_Pas(p_oAxe, p_dblMin, p_dblMax)
            Dim l_dblValeur As Double = Math.Ceiling(p_dblMin / l_dblPas) * l_dblPas
            Using l_oFormat As New StringFormat With {.Alignment = If(p_blnDroite, StringAlignment.Near, StringAlignment.Far), .LineAlignment = StringAlignment.Center}
                While l_dblValeur <= p_dblMax + l_dblPas / 1000
                    Dim l_sngY As Single = CSng(p_rect.Bottom - (l_dblValeur - p_dblMin) / (p_dblMax - p_dblMin) * p_rect.Height)
                    If p_oAxe.MajorGrid.Enabled AndAlso Not p_blnDroite Then
                        Using l_oStylo As New Pen(Color.LightGray) With {.DashStyle = f_Trait(p_oAxe.MajorGrid.LineDashStyle)}
                            g.DrawLine(l_oStylo, p_rect.Left, l_sngY, p_rect.Right, l_sngY)
                        End Using
                    End If
                    g.DrawString(f_Texte(l_dblValeur, p_oAxe.LabelStyle.Format, p_blnDates), p_oAxe.LabelStyle.Font, Brushes.Black, l_sngX + If(p_blnDroite, 3, -3), l_sngY, l_oFormat)
                    l_dblValeur += l_dblPas
                End While
            End Using
            Dim l_oEtat As GraphicsState = g.Save
            g.TranslateTransform(If(p_blnDroite, p_rect.Right + 60, p_rect.Left - 55), p_rect.Top + p_rect.Height / 2)
            g.RotateTransform(If(p_blnDroite, 90, -90))
            Using l_oTexte As New SolidBrush(p_oAxe.TitleForeColor), l_oFormat As New StringFormat With {.Alignment = StringAlignment.Center}
                g.DrawString(p_oAxe.Title, p_oAxe.TitleFont, l_oTexte, 0, 0, l_oFormat)
            End Using
            g.Restore(l_oEtat)
        End Sub

        ''' <summary>
        ''' In this stub, every dash style other than Dot draws as a solid line, although the
        ''' library also renders Dash, DashDot and DashDotDot.
        ''' </summary>
        Private Shared Function f_Trait(ByVal p_eStyle As ChartDashStyle) As DashStyle
            Select Case p_eStyle
                Case ChartDashStyle.Dot : Return DashStyle.Dot
                Case Else : Return DashStyle.Solid
            End Select
        End Function

        ''' <summary>
        ''' The legend's Docking is not read in this stub: the legend is always one row above the
        ''' plot. The library docks it to the right by default.
        ''' </summary>
        Private Function f_Dessiner_Legende(ByVal g As Graphics, ByVal p_oLegende As Legend, ByVal p_colSeries As List(Of Series), ByVal p_rect As RectangleF) As RectangleF
            If p_colSeries.Count = 0 Then Return p_rect
            Dim l_sngX As Single = p_rect.X + 60
            Dim l_sngHauteur As Single = p_oLegende.Font.Height + 6
            For Each l_oSerie As Series In p_colSeries
                Dim l_strTexte As String = If(l_oSerie.LegendText.Length > 0, l_oSerie.LegendText, l_oSerie.Name)
                Using l_oPinceau As New SolidBrush(f_Couleur(l_oSerie, Nothing, 0))
                    g.FillRectangle(l_oPinceau, l_sngX, p_rect.Y + 3, 12, p_oLegende.Font.Height)
                End Using
                g.DrawString(l_strTexte, p_oLegende.Font, Brushes.Black, l_sngX + 15, p_rect.Y + 3)
                l_sngX += 25 + g.MeasureString(l_strTexte, p_oLegende.Font).Width
            Next
            Return New RectangleF(p_rect.X, p_rect.Y + l_sngHauteur, p_rect.Width, Math.Max(0, p_rect.Height - l_sngHauteur))
        End Function

        Private Sub f_Dessiner_Secteurs(ByVal g As Graphics, ByVal p_oSerie As Series, ByVal p_rect As RectangleF)
            Dim l_dblTotal As Double = p_oSerie.Points.Sum(Function(p) Math.Abs(p.YValues(0)))
            If l_dblTotal = 0 Then Exit Sub
            Dim l_sngCote As Single = Math.Min(p_rect.Width, p_rect.Height) - 20
            Dim l_rectDisque As New RectangleF(p_rect.X + (p_rect.Width - l_sngCote) / 2, p_rect.Y + (p_rect.Height - l_sngCote) / 2, l_sngCote, l_sngCote)
            Dim l_sngAngle As Single = -90
            For l_intIndex As Integer = 0 To p_oSerie.Points.Count - 1
                Dim l_sngBalayage As Single = CSng(Math.Abs(p_oSerie.Points(l_intIndex).YValues(0)) / l_dblTotal * 360)
                Using l_oPinceau As New SolidBrush(f_Couleur(p_oSerie, p_oSerie.Points(l_intIndex), l_intIndex))
                    g.FillPie(l_oPinceau, l_rectDisque.X, l_rectDisque.Y, l_rectDisque.Width, l_rectDisque.Height, l_sngAngle, l_sngBalayage)
                End Using
                ' Each slice registers the whole bounding square, and HitTest scans from the last
                ' entry, so any point inside the square reports the last slice. The library
                ' returns the slice actually under the cursor.
                _colZonesPoints.Add(New KeyValuePair(Of RectangleF, HitTestResult)(l_rectDisque, New HitTestResult(ChartElementType.DataPoint, Nothing, p_oSerie, l_intIndex)))
                l_sngAngle += l_sngBalayage
            Next
            If p_oSerie.ChartType = SeriesChartType.Doughnut Then
                Using l_oFond As New SolidBrush(BackColor)
                    g.FillEllipse(l_oFond, l_rectDisque.X + l_sngCote / 4, l_rectDisque.Y + l_sngCote / 4, l_sngCote / 2, l_sngCote / 2)
                End Using
            End If
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Element found under a point of the chart.
    ''' </summary>
    Public Class HitTestResult
        Friend Sub New(ByVal p_eType As ChartElementType, ByVal p_oAire As ChartArea, ByVal p_oSerie As Series, ByVal p_intIndex As Integer)
            ChartElementType = p_eType
            ChartArea = p_oAire
            Series = p_oSerie
            PointIndex = p_intIndex
        End Sub

        Public ReadOnly Property ChartElementType As ChartElementType
        Public ReadOnly Property ChartArea As ChartArea
        Public ReadOnly Property Series As Series
        Public ReadOnly Property PointIndex As Integer
    End Class

    ''' <summary>
    ''' Printing of a chart: draws it into a page the caller prints.
    ''' </summary>
    Public Class PrintingManager
        Private ReadOnly _oChart As Chart

        Friend Sub New(ByVal p_oChart As Chart)
            _oChart = p_oChart
        End Sub

        Public Sub PrintPaint(ByVal p_oGraphics As Graphics, ByVal p_rect As Rectangle)
            _oChart.Dessiner(p_oGraphics, p_rect)
        End Sub
    End Class

    ''' <summary>
    ''' Operations on the points of series: sorting by a value.
    ''' </summary>
    Public Class DataManipulator
        Public Sub Sort(ByVal p_eOrdre As PointSortOrder, ByVal p_strCle As String, ByVal p_oSerie As Series)
            ' In this stub, any key other than X or AxisLabel sorts on the first Y value, so Y2
            ' and higher give the same order. The library sorts on the named Y value.
            Dim l_fctCle As Func(Of DataPoint, Object) = Function(p) If(p_strCle = "X", CObj(p.XValue), If(p_strCle = "AxisLabel", CObj(p.AxisLabel), CObj(p.YValues(0))))
            Dim l_colTries As List(Of DataPoint) = If(p_eOrdre = PointSortOrder.Ascending, p_oSerie.Points.OrderBy(l_fctCle), p_oSerie.Points.OrderByDescending(l_fctCle)).ToList
            p_oSerie.Points.Clear()
            For Each l_oPoint As DataPoint In l_colTries
                p_oSerie.Points.Add(l_oPoint)
            Next
        End Sub
    End Class

End Namespace
