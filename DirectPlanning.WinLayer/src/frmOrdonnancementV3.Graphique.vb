' Builds and drives the quality histogram on the scheduling form: a stacked-column chart that
' scores up to 15 solutions on four criteria. The four criteria are Lmax (clamped at 0), Cmax, ETi
' and EUi. Diagramme_Construire_Histogramme_Qualite reads the solution order in _ordreSolution and
' the per-solution values in _param, rescales them, and hands one point array per ticked criterion
' to _oChart. The remaining handlers toggle the configuration panel, rebuild the projection chart
' when an axis combo changes, and persist or reset settings. Reentrant checkbox events are
' suppressed through the shared _batch flag.
Imports DirectPlanning.vsordo3

Partial Public Class frmOrdonnancementV3
    Inherits System.Windows.Forms.Form

    '================================= MEMBRES DE CLASSE ================================

    '----------------------------------------------------------------------------------
    Private Sub Diagramme_Construire_Histogramme_Qualite()
        '----------------------------------------------------------------------------------
        Dim xAnalysePRIO As Boolean = True 'Risques toujours evalues

        ' Every four-slot array in this method is indexed by criterion: 0 = Lmax, 1 = Cmax, 2 =
        ' ETi, 3 = EUi. alphas holds the weight of each criterion, and decalCourant holds the
        ' largest weighted, range-scaled value seen for it.
        Dim alphas(), decalCourant() As Double
        Dim indiceCourant As Double
        Dim iSol, n, i, iNumOpt As Integer
        ' Despite their names, these hold one criterion each as a percentage per plotted solution:
        ' abscisse holds Lmax, finEnCours Cmax, indiceMax_Tache ETi and tmp_dataPoint EUi.
        Dim abscisse(), finEnCours(), indiceMax_Tache(), tmp_dataPoint() As Double
        Dim indiceMax_Pbm As Double
        Dim limitesMax(), limitesMin() As Double

        Dim myXSerieName As String
        Dim mySerie As DataVisualization.Charting.Series
        Dim myChartArea As DataVisualization.Charting.ChartArea
        Dim myLegend As DataVisualization.Charting.Legend
        ' Scratch Double reused for each intermediate weighted or percentage value, not a name.
        Dim myAnalyseName As Double
        Dim myAverages() As Double

        Dim mySeparator As String

        mySeparator = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        ReDim limitesMax(3)
        ReDim limitesMin(3)
        ReDim myAverages(3)
        ReDim decalCourant(3)
        ReDim alphas(3)

        'dernier jeu de poids bietype entre [0 et 1]
        If chk_uniforme.Checked Then
            ' Uniform mode gives every criterion the same weight of 0.5, so all four count equally
            ' in the totals.
            For i = 0 To 3
                alphas(i) = 0.5
            Next
        Else
            For i = 0 To 3
                alphas(i) = _alphasUtilisateur(i)
            Next
        End If

        ' Resets the histogram before a fresh chart area and legend are added; the area returned
        ' here receives every axis setting and series below.
        Diagramme_Nouveau_Histogramme_Qualite()
        myChartArea = _oChart.Ajouter_Diagramme(False)

        myLegend = _oChart.Ajouter_Legende(myChartArea)
        If _param IsNot Nothing Then

            ' n is the number of bars drawn. Example: 20 solutions with the limit box ticked at 10
            ' gives 10; with the box unticked the 15 cap gives 15.
            n = _ordreSolution.Length
            If chk_limiterSolutions.Checked Then n = Convert.ToInt32(Math.Min(CDec(n), upd_nombreSolutions.Value))
            n = Math.Min(n, 15) 'forcer a 15 elements maximum

            myXSerieName = _oLocal.GetText(My.Resources.ID_RES, "_#2847", "N° de solution")
            _oChart.Configurer_Axe_Horizontal(myChartArea, myXSerieName)

            myChartArea.AxisX.LabelStyle.Angle = 0

            myXSerieName = _oLocal.GetText(My.Resources.ID_RES, "_#2487", "Indice")
            _oChart.Configurer_Axe_Vertical(myChartArea, myXSerieName, False)
            ' The custom format "0'%'" appends a literal percent sign without multiplying by 100,
            ' so the values fed in must already be percentages, which the point loop produces.
            myChartArea.AxisY.Maximum = 110 'laisse de la marge pour le titre
            myChartArea.AxisY.LabelStyle.Format = "0'%'"

            ' ReDim(n) creates n + 1 slots; only indexes 0 to n - 1 are filled below and index n
            ' stays 0.
            ReDim abscisse(n)
            ReDim finEnCours(n)
            ReDim indiceMax_Tache(n)
            ReDim tmp_dataPoint(n)

            ' Starting maxima at Double.MinValue and minima at Double.MaxValue lets the first
            ' Math.Max/Math.Min in each loop take the first solution's value.
            decalCourant(0) = Double.MinValue
            decalCourant(1) = Double.MinValue
            decalCourant(2) = Double.MinValue
            decalCourant(3) = Double.MinValue
            indiceMax_Pbm = Double.MinValue

            limitesMax(0) = Double.MinValue
            limitesMax(1) = Double.MinValue
            limitesMax(2) = Double.MinValue
            limitesMax(3) = Double.MinValue

            limitesMin(0) = Double.MaxValue
            limitesMin(1) = Double.MaxValue
            limitesMin(2) = Double.MaxValue
            limitesMin(3) = Double.MaxValue

            'ModifV62:centrer les objectifs autour de 0
            'ModifV62: si une variable a une etendue de 0 alors on centre tout à 0
            For iSol = 0 To _ordreSolution.Length - 1
                ' The range is measured over every solution in _ordreSolution, not only the first
                ' n, so bar heights do not change when the display limit changes. Lmax is clamped
                ' at 0 here and everywhere else, so early (negative) lateness counts as zero.
                iNumOpt = _ordreSolution(iSol)
                limitesMax(0) = Math.Max(limitesMax(0), Math.Max(0, _param.Lmax(iNumOpt)))
                limitesMax(1) = Math.Max(limitesMax(1), _param.Cmax(iNumOpt))
                limitesMax(2) = Math.Max(limitesMax(2), _param.ETi(iNumOpt))
                limitesMax(3) = Math.Max(limitesMax(3), _param.EUi(iNumOpt))

                limitesMin(0) = Math.Min(limitesMin(0), Math.Max(0, _param.Lmax(iNumOpt)))
                limitesMin(1) = Math.Min(limitesMin(1), _param.Cmax(iNumOpt))
                limitesMin(2) = Math.Min(limitesMin(2), _param.ETi(iNumOpt))
                limitesMin(3) = Math.Min(limitesMin(3), _param.EUi(iNumOpt))
            Next

            For i = 0 To 3
                ' A range under 0.001 (including every solution sharing one value, or an empty
                ' solution list) is replaced by 0..1. This keeps the divisions below finite and
                ' leaves that criterion's values unscaled.
                If limitesMax(i) - limitesMin(i) < 0.001 Then
                    limitesMin(i) = 0
                    limitesMax(i) = 1
                End If
            Next

            For iSol = 0 To _ordreSolution.Length - 1
                iNumOpt = _ordreSolution(iSol)
                ' Each value is divided by its range, not shifted by the minimum, then weighted.
                ' decalCourant keeps the worst (largest) result so that decalCourant minus a
                ' solution's own value is never negative. Example: Cmax 100 and 150 with weight
                ' 0.5 give range 50, scaled values 1.0 and 1.5, and offset 1.5.
                decalCourant(0) = Math.Max(decalCourant(0), alphas(0) * Math.Max(0, _param.Lmax(iNumOpt)) / (limitesMax(0) - limitesMin(0)))
                decalCourant(1) = Math.Max(decalCourant(1), alphas(1) * _param.Cmax(iNumOpt) / (limitesMax(1) - limitesMin(1)))
                decalCourant(2) = Math.Max(decalCourant(2), alphas(2) * _param.ETi(iNumOpt) / (limitesMax(2) - limitesMin(2)))
                decalCourant(3) = Math.Max(decalCourant(3), alphas(3) * _param.EUi(iNumOpt) / (limitesMax(3) - limitesMin(3)))
            Next

            ' With a single bar, the difference from the worst value would be 0 for that solution.
            ' Doubling the offset turns it into the solution's own scaled value. Example: offset
            ' 1.5 becomes 3.0, so the contribution is 3.0 - 1.5 = 1.5.
            If n = 1 Then
                decalCourant(0) *= 2
                decalCourant(1) *= 2
                decalCourant(2) *= 2
                decalCourant(3) *= 2
            End If

            'Recherche des objectifs maxima pour normaliser
            For iSol = 0 To _ordreSolution.Length - 1
                iNumOpt = _ordreSolution(iSol)
                indiceCourant = 0
                ' xAnalysePRIO is always True, so all four criteria enter the normalizing total
                ' whatever the checkboxes say. When some series are hidden, the tallest stack can
                ' therefore stay below 100%.
                If xAnalysePRIO Or chk_analyseLmax.Checked Then 'plus grand retard
                    myAnalyseName = alphas(0) * Math.Max(0, _param.Lmax(iNumOpt)) / (limitesMax(0) - limitesMin(0))
                    indiceCourant += decalCourant(0) - myAnalyseName
                End If
                If xAnalysePRIO Or chk_analyseCmax.Checked Then 'date de fin de la derniere tache
                    myAnalyseName = alphas(1) * _param.Cmax(iNumOpt) / (limitesMax(1) - limitesMin(1))
                    indiceCourant += decalCourant(1) - myAnalyseName
                End If
                If xAnalysePRIO Or chk_analyseETi.Checked Then
                    myAnalyseName = alphas(2) * _param.ETi(iNumOpt) / (limitesMax(2) - limitesMin(2))
                    indiceCourant += decalCourant(2) - myAnalyseName
                End If
                If xAnalysePRIO Or chk_analyseEUi.Checked Then  'nombres de tâches en retard
                    myAnalyseName = alphas(3) * _param.EUi(iNumOpt) / (limitesMax(3) - limitesMin(3))
                    indiceCourant += decalCourant(3) - myAnalyseName
                End If
                ' The maximum is taken over all solutions, so the best-scoring solution overall,
                ' whether or not it is among the n shown, defines 100%.
                indiceMax_Pbm = Math.Max(indiceMax_Pbm, indiceCourant)
            Next
            ' If no solution has a positive total (for example, all values equal, or an empty
            ' list), dividing by 1 keeps every segment at 0 instead of dividing by zero or a
            ' negative number.
            If indiceMax_Pbm <= 0 Then indiceMax_Pbm = 1 'tous les totaux nuls : segments a 0

            'Mise en place des points du diagramme
            For iSol = 0 To n - 1
                iNumOpt = _ordreSolution(iSol)
                ' Per-criterion percentage = (offset - weight × value / range) / best total × 100.
                ' Continuing the Cmax example with a best total of 2.0: the solution at 100 scores
                ' (1.5 - 1.0) / 2.0 × 100 = 25%, and the one at 150 scores 0%. Lower raw values
                ' therefore produce taller segments.
                myAnalyseName = alphas(0) * Math.Max(0, _param.Lmax(iNumOpt)) / (limitesMax(0) - limitesMin(0))      'normalisation
                myAnalyseName = decalCourant(0) - myAnalyseName
                myAnalyseName = myAnalyseName / indiceMax_Pbm * 100
                abscisse(iSol) = myAnalyseName

                myAnalyseName = alphas(1) * _param.Cmax(iNumOpt) / (limitesMax(1) - limitesMin(1))      'normalisation
                myAnalyseName = decalCourant(1) - myAnalyseName
                myAnalyseName = myAnalyseName / indiceMax_Pbm * 100
                finEnCours(iSol) = myAnalyseName

                myAnalyseName = alphas(2) * _param.ETi(iNumOpt) / (limitesMax(2) - limitesMin(2))      'normalisation
                myAnalyseName = decalCourant(2) - myAnalyseName
                myAnalyseName = myAnalyseName / indiceMax_Pbm * 100
                indiceMax_Tache(iSol) = myAnalyseName

                myAnalyseName = alphas(3) * _param.EUi(iNumOpt) / (limitesMax(3) - limitesMin(3))      'normalisation
                myAnalyseName = decalCourant(3) - myAnalyseName
                myAnalyseName = myAnalyseName / indiceMax_Pbm * 100
                tmp_dataPoint(iSol) = myAnalyseName
            Next

            ' One unit past the last bar leaves room on the right; the customize handler blanks
            ' the label drawn at this maximum.
            myChartArea.AxisX.Maximum = n + 1

            ' Series are added in the order Cmax, Lmax, ETi, EUi, which sets their stacking order
            ' and ties each to a fixed palette slot, 0 to 3. Unticked criteria add no series but
            ' still count in the normalizing total.
            If chk_analyseCmax.Checked Then
                mySerie = _oChart.Ajouter_Serie(myChartArea, DataVisualization.Charting.SeriesChartType.StackedColumn, True)
                mySerie.Color = _oChart.ColorPalette(0)
                myXSerieName = _oLocal.GetText(My.Resources.ID_RES, "_#1000", "Date de fin de la dernière tâche")
                mySerie.LegendText = myXSerieName
                _oChart.Ajouter_Points(mySerie, finEnCours)
            End If

            ' Lmax segment, built from the clamped values, using palette colour 1.
            If chk_analyseLmax.Checked Then
                mySerie = _oChart.Ajouter_Serie(myChartArea, DataVisualization.Charting.SeriesChartType.StackedColumn, True)
                mySerie.Color = _oChart.ColorPalette(1)
                myXSerieName = _oLocal.GetText(My.Resources.ID_RES, "_#0999", "Plus grand retard")
                mySerie.LegendText = myXSerieName
                _oChart.Ajouter_Points(mySerie, abscisse)
            End If

            ' ETi segment, using palette colour 2.
            If chk_analyseETi.Checked Then
                mySerie = _oChart.Ajouter_Serie(myChartArea, DataVisualization.Charting.SeriesChartType.StackedColumn, True)
                mySerie.Color = _oChart.ColorPalette(2)
                myXSerieName = _oLocal.GetText(My.Resources.ID_RES, "_#1002", "Somme des retards")
                mySerie.LegendText = myXSerieName
                _oChart.Ajouter_Points(mySerie, indiceMax_Tache)
            End If

            ' EUi segment, using palette colour 3.
            If chk_analyseEUi.Checked Then
                mySerie = _oChart.Ajouter_Serie(myChartArea, DataVisualization.Charting.SeriesChartType.StackedColumn, True)
                mySerie.Color = _oChart.ColorPalette(3)
                myXSerieName = _oLocal.GetText(My.Resources.ID_RES, "_#1003", "Nombre d'OF en retard")
                mySerie.LegendText = myXSerieName
                _oChart.Ajouter_Points(mySerie, tmp_dataPoint)
            End If
        End If

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub Diagramme_evt_Customize_Histogramme_Qualite(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim zMyCustomLabel As DataVisualization.Charting.CustomLabel

        For Each zMyCustomLabel In _oChart.ChartAreas.Item(0).AxisX.CustomLabels
            ' Blanks the X labels at 0 and at the axis maximum, so only the solution positions
            ' between them keep their numbers. The comparison is textual, so it relies on
            ' Maximum.ToString matching the label text exactly.
            If zMyCustomLabel.Text = "0" OrElse zMyCustomLabel.Text = _oChart.ChartAreas.Item(0).AxisX.Maximum.ToString Then
                zMyCustomLabel.Text = "" 'OBJ V8.1
            Else
                zMyCustomLabel.Text = zMyCustomLabel.Text
            End If
        Next zMyCustomLabel

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub lbl_graphHisto_Click(sender As System.Object, e As System.EventArgs) Handles lbl_graphHisto.Click
        '----------------------------------------------------------------------------------
        If pan_configurationGraphique.Visible Then
            ' Hiding the configuration panel moves the graph back to the left edge and widens it
            ' by the panel's width. The opposite branch subtracts the same width, so repeated
            ' toggles return to the original size.
            pan_graphique.Location = New Point(26, 6)
            pan_graphique.Width += pan_configurationGraphique.Width
            pan_configurationGraphique.Visible = False
            lbl_graphHisto.Image = My.Resources.Images.fleche_droite
        Else
            pan_graphique.Location = New Point(26 + pan_configurationGraphique.Width, 6)
            pan_graphique.Width -= pan_configurationGraphique.Width
            pan_configurationGraphique.Visible = True
            lbl_graphHisto.Image = My.Resources.Images.fleche_gauche
        End If
    End Sub

    '----------------------------------------------------------------------------------
    Private Sub mnu_enregistrer_Click(sender As System.Object, e As System.EventArgs) Handles mnu_enregistrer.Click
        '----------------------------------------------------------------------------------

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub mnu_unzoom_Click(sender As System.Object, e As System.EventArgs) Handles mnu_unzoom.Click
        '----------------------------------------------------------------------------------

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub zgh_graph_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        '----------------------------------------------------------------------------------
    End Sub

    '----------------------------------------------------------------------------------
    Private Sub cbo_axe_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_axeY.SelectedIndexChanged, cbo_axeX.SelectedIndexChanged
        '----------------------------------------------------------------------------------
        Diagramme_Construire_Projection(cbo_axeX.SelectedIndex, cbo_axeY.SelectedIndex)

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub zgh_graph_DoubleClick(sender As Object, e As EventArgs)
        '----------------------------------------------------------------------------------
    End Sub

    '----------------------------------------------------------------------------------
    Private Sub zgh_graph_Click(sender As Object, e As System.EventArgs)
        '----------------------------------------------------------------------------------

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub chk_activerAG_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk_activerAG.CheckedChanged
        '----------------------------------------------------------------------------------
        If _batch Then
            Exit Sub
        End If

        ' Raising _batch while saving stops any CheckedChanged fired during the save from saving
        ' again.
        _batch = True
        fm_enregistrerSession()
        _batch = False

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub chk_affectation_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk_affectation.CheckedChanged
        '----------------------------------------------------------------------------------
        If _batch Then
            Exit Sub
        End If

        _batch = True

        ' The confirmation is only needed when a schedule exists in _oOrdo; without one, the
        ' change is just saved.
        If Not _oOrdo Is Nothing Then
            Dim myMessage As String
            Dim myResult As MsgBoxResult
            myMessage = _oLocal.GetText(My.Resources.ID_RES, "_#2488", "Cette opération invalidera l'ordonnancement")
            myResult = MsgBox(myMessage, MsgBoxStyle.OkCancel)
            If myResult = MsgBoxResult.Cancel Then
                ' Reverting the box raises CheckedChanged again. Because _batch is already True,
                ' that nested call exits at once instead of asking a second time.
                chk_affectation.Checked = Not chk_affectation.Checked
            Else
                setInvalide()
            End If
        End If

        ' The session is saved on both paths, after a cancelled change as well as after
        ' invalidation, and only then is _batch released.
        fm_enregistrerSession()
        _batch = False

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub btn_configuration_Click(sender As System.Object, e As System.EventArgs) Handles btn_configuration.Click
        '----------------------------------------------------------------------------------
        'afficher le form avec la configuration expert
        _frmConfigExpert.Formulaire_ChangerTitre()
        ' The expert form's title and settings are refreshed before it opens modally, so it
        ' reflects the current state each time.
        _frmConfigExpert.Formulaire_Configurer()
        _frmConfigExpert.ShowDialog()

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub btn_RAZ_Configuration_Click(sender As System.Object, e As System.EventArgs) Handles btn_RAZ_Configuration.Click
        '----------------------------------------------------------------------------------
        'chargement des valeurs par defaut
        Action_Valeurs_Par_Defaut()

    End Sub

End Class
