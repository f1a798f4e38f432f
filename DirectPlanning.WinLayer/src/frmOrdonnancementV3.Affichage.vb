' Fills the result grids and draws the chart that compare a set of scheduling solutions, taken in
' the order held by _ordreSolution. A quality grid and four criterion grids (Lmax, Cmax, ETi, EUi)
' each put a solution's 1-based rank in that order into column 0. That rank is the key that
' selectionnerSolution, colorerLigne and the SelectionChanged handler use to find the same
' solution in every grid. Each grid shows a LED image scaled between the smallest and largest
' value, and initial solutions get their own colours. The chart part throws away the previous
' CtlChart and docks a new one in pan_graphique, either as a two-criterion point projection or as
' a quality histogram, and chk_limiterSolutions restricts grids and projection to the first
' upd_nombreSolutions solutions of that order.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmOrdonnancementV3
    Inherits System.Windows.Forms.Form

#Region "Composants Windows"

#End Region

#Region "Propriétés"

#End Region

#Region "Displays"

    ''' <summary>
    ''' Affichage d'une solution dans une grille
    ''' </summary>
    ''' <param name="p_numSolution"></param>
    ''' <param name="p_grille"></param>
    ''' <remarks></remarks>
    Public Sub selectionnerSolution(ByVal p_numSolution As Integer, _
                                    ByRef p_grille As DataGridView)
        ' Finds the row by a linear scan of column 0 from the top, stopping at the first row whose
        ' value equals p_numSolution, then selects it and scrolls it to the top of the visible
        ' area. The loop only ends on a match, so callers pass a number present in the grid.
        Dim i As Integer
        Dim j As Integer

        i = 0
        j = 0

        While p_grille.Rows(j).Cells(i).Value <> p_numSolution
            j += 1
        End While

        ' Selecting a row raises SelectionChanged on this grid; the _batch flag in the handler
        ' keeps that from cascading back.
        p_grille.Rows(j).Selected = True
        p_grille.FirstDisplayedScrollingRowIndex = j

    End Sub

    ''' <summary>
    ''' Paints the text of one row in p_couleur, finding it with the same column-0 scan as
    ''' selectionnerSolution but stopping at the end of the grid, so an unknown number leaves every
    ''' row unchanged.
    ''' </summary>
    Public Sub colorerLigne(ByVal p_numSolution As Integer, _
                            ByRef p_grille As DataGridView, _
                            ByRef p_couleur As Color)
        Dim n As Integer
        Dim m As Integer
        Dim j As Integer

        n = 0
        j = 0

        While j < p_grille.Rows.Count AndAlso p_grille.Rows(j).Cells(n).Value <> p_numSolution
            j += 1
        End While

        If j < p_grille.Rows.Count Then
            For m = 0 To p_grille.ColumnCount - 1
                p_grille.Rows(j).Cells(m).Style.ForeColor = p_couleur
                ' Only gri_Resultats also gets the selection fore colour, so its selected row
                ' keeps p_couleur; in the other grids a selected row shows the default selection
                ' text colour.
                If p_grille Is Me.gri_Resultats Then
                    p_grille.Rows(j).Cells(m).Style.SelectionForeColor = p_couleur
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Obtention de l'image d'une led associée à un indice
    ''' </summary>
    ''' <param name="p_indice"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Bonne qualité pour un indice entre 0 et 4.
    ''' </remarks>
    Private Function f_selectImage(ByVal p_indice As Integer) As Image
        ' Maps a scale index to a LED image: 0 gives led10sur10 and each step up removes one
        ' tenth, down to led00sur10 at 10. Any index outside 0 to 10, negative included, falls
        ' back to led10sur10. Callers pass a value rescaled so that 0 is the smallest value and 10
        ' the largest.
        Select Case p_indice
            Case 0 : Return My.Resources.Images.led10sur10
            Case 1 : Return My.Resources.Images.led09sur10
            Case 2 : Return My.Resources.Images.led08sur10
            Case 3 : Return My.Resources.Images.led07sur10
            Case 4 : Return My.Resources.Images.led06sur10
            Case 5 : Return My.Resources.Images.led05sur10
            Case 6 : Return My.Resources.Images.led04sur10
            Case 7 : Return My.Resources.Images.led03sur10
            Case 8 : Return My.Resources.Images.led02sur10
            Case 9 : Return My.Resources.Images.led01sur10
            Case 10 : Return My.Resources.Images.led00sur10
            Case Else : Return My.Resources.Images.led10sur10
        End Select

    End Function

    ''' <summary>
    ''' Rebuilds the quality grid with one row per displayed solution in _ordreSolution order: the
    ''' rank in columns 0 and 1 and a LED image in column 2. _qualite is read by position, so
    ''' _qualite(i - 1) is taken as the quality of the solution on row i.
    ''' </summary>
    Private Sub f_remplirTableQualite()
        Dim i As Integer
        Dim j As Integer
        Dim n As Decimal
        Dim m As Decimal
        Dim s(7) As Integer
        Dim ligneActive As DataGridViewRow
        Dim nombre_solutions As Integer

        Me.gri_qualite.Rows.Clear()
        Me.gri_qualite.BackgroundColor = _couleurChoisie

        ' The smallest (m) and largest (n) quality are taken over every solution, not only the
        ' displayed ones, so the LED scale does not depend on the limit.
        n = _qualite(0)
        m = _qualite(0)

        For i = 1 To _ordreSolution.Length - 1
            If n < _qualite(i) Then
                n = _qualite(i)
            End If
            If m > _qualite(i) Then
                m = _qualite(i)
            End If
        Next

        ' The limit is the spin box value capped at the number of solutions; Math.Min over Decimal
        ' returns a Decimal, hence the CInt.
        If chk_limiterSolutions.Checked Then
            nombre_solutions = CInt(Math.Min(Me.upd_nombreSolutions.Value, _ordreSolution.Length))
        Else
            nombre_solutions = _ordreSolution.Length
        End If

        For i = 1 To nombre_solutions
            ligneActive = Me.gri_qualite.Rows(Me.gri_qualite.Rows.Add())
            ' Column 0 keeps the bare rank as the key for grid synchronisation, while column 1 is
            ' the visible label that may gain a suffix below.
            ligneActive.Cells(0).Value = i
            ligneActive.Cells(1).Value = i
            ' When every quality is equal the range is zero, so the first image is used instead of
            ' dividing by zero.
            If m = n Then
                ligneActive.Cells(2).Value = f_selectImage(0)
            Else
                ' Rescales to 0..10 with CInt, which rounds half to even. For example, with m = 2
                ' and n = 7, quality 4.5 gives 2.5 * 10 / 5 = 5 (led05sur10), and quality 2.25
                ' gives 0.5, which rounds to 0.
                j = CInt((_qualite(i - 1) - m) * 10 / (n - m))
                ligneActive.Cells(2).Value = f_selectImage(j)
            End If
            ligneActive.Cells(2).Style.BackColor = Me._couleurChoisie
            ligneActive.Cells(1).Style.BackColor = Me._couleurChoisie
            ligneActive.Cells(2).Style.SelectionBackColor = Me._couleurChoisieSelect
            ligneActive.Cells(1).Style.SelectionBackColor = Me._couleurChoisieSelect

            ' The initial solution is marked with the initial colour, white text and a localized
            ' suffix in parentheses after its rank.
            If Me._oOrdo.isSolutionInitiale(_ordreSolution(i - 1)) Then
                ligneActive.Cells(2).Style.BackColor = Me._couleurInitiale
                ligneActive.Cells(1).Style.BackColor = Me._couleurInitiale
                ligneActive.Cells(1).Style.ForeColor = Color.White
                ligneActive.Cells(2).Style.ForeColor = Color.White
                ligneActive.Cells(1).Value = i.ToString & " (" _
                                            & Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2481", "init." _
                                            ) & ")"
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the four criterion grids, one pass per criterion: values are gathered in
    ''' _ordreSolution order, sorted together with their positions, bounded over the displayed
    ''' solutions for the LED scale, then written as rows from smallest to largest value. Column 0
    ''' gets the 1-based rank in _ordreSolution, matching the quality grid.
    ''' </summary>
    Private Sub f_remplirTableaux()
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim k As Integer
        Dim ind As Integer
        Dim index As Integer
        Dim grilles(3) As DataGridView
        Dim ligneActive As DataGridViewRow
        Dim minimum As Integer
        Dim maximum As Integer
        Dim t As Integer
        Dim s As String
        Dim l_affiche() As Boolean
        Dim tableau_eval As Double()
        Dim tableau_pos As Integer()
        Dim nombre_solutions As Integer

        ' One flag per grid, in the same order as grilles: a checked criterion colours its grid
        ' with the chosen colours, otherwise with the non-chosen ones.
        ReDim l_affiche(3)

        With _ordreSolution
            ' Both arrays get one slot more than there are solutions; only indices 0 to Length - 1
            ' are used.
            ReDim tableau_pos(0 To .Length)
            ReDim tableau_eval(0 To .Length)
        End With

        grilles(0) = gri_resultatLmax
        grilles(1) = gri_resultatCmax
        grilles(2) = gri_resultatETi
        grilles(3) = gri_resultatEUi

        l_affiche(0) = chk_TSLmax.Checked
        l_affiche(1) = chk_TSCmax.Checked
        l_affiche(2) = chk_TSETi.Checked
        l_affiche(3) = chk_TSEUi.Checked

        ' Déterminer le nombre de solutions à afficher.
        If chk_limiterSolutions.Checked Then
            nombre_solutions = CInt(Math.Min(Me.upd_nombreSolutions.Value, _ordreSolution.Length))
        Else
            nombre_solutions = _ordreSolution.Length
        End If

        ' Remplir les cellules de résultats pour chacun des tableaux en
        ' respectant l'ordre décroissant.
        ' Chaque tableaux est identifié par un indice "ind".
        For ind = 0 To 3
            maximum = Integer.MinValue
            ' Chaque solution est identifiée par un indice 'i'
            i = 0
            ' tableau_pos(i) starts as the solution's position in _ordreSolution and follows its
            ' value through the sort. Lmax is clamped at 0, so a negative value counts as no
            ' lateness.
            For Each index In _ordreSolution
                Select Case ind
                    Case 0 : tableau_eval(i) = Math.Max(0, _param.Lmax(index))
                    Case 1 : tableau_eval(i) = _param.Cmax(index)
                    Case 2 : tableau_eval(i) = _param.ETi(index)
                    Case 3 : tableau_eval(i) = _param.EUi(index)
                End Select
                tableau_pos(i) = i
                i += 1
            Next

            ' Exchange sort into ascending order: after pass i, slot i holds the smallest
            ' remaining value. Example: values 30, 10, 20 at positions 0, 1, 2 end as 10, 20, 30
            ' with positions 1, 2, 0.
            For i = 0 To _ordreSolution.Length - 1
                For j = i + 1 To _ordreSolution.Length - 1
                    If tableau_eval(i) > tableau_eval(j) Then
                        ' The swap goes through a Double temporary, so the value moved to position j
                        ' keeps its fractional part.
                        Dim d As Double = tableau_eval(i)
                        tableau_eval(i) = tableau_eval(j)
                        tableau_eval(j) = d
                        n = tableau_pos(i)
                        tableau_pos(i) = tableau_pos(j)
                        tableau_pos(j) = n
                    End If
                Next
            Next

            ' Creation des lignes du tableau
            minimum = Integer.MaxValue
            ' The bounds cover only the solutions that will be shown, so the LED scale spreads
            ' over the visible rows; each bound is rounded to Integer by CInt.
            maximum = Integer.MinValue
            For i = 1 To _ordreSolution.Length
                For j = 0 To _ordreSolution.Length - 1
                    ' The inner search finds the entry of _ordreSolution equal to the sorted
                    ' position and keeps it when that position plus one is within
                    ' nombre_solutions; the next loop applies the same test to decide whether a
                    ' row is added.
                    If (_ordreSolution(j) = tableau_pos(i - 1)) Then
                        If ((_ordreSolution(j) + 1) <= nombre_solutions) Then
                            If (maximum < tableau_eval(i - 1)) Then
                                maximum = CInt(tableau_eval(i - 1))
                            End If
                            If (minimum > tableau_eval(i - 1)) Then
                                minimum = CInt(tableau_eval(i - 1))
                            End If
                            Exit For
                        End If
                    End If
                Next
            Next

            ' Rows are rebuilt from scratch on each call.
            grilles(ind).Rows.Clear()
            For i = 1 To _ordreSolution.Length
                For j = 0 To _ordreSolution.Length - 1
                    If (_ordreSolution(j) = tableau_pos(i - 1)) Then
                        Exit For
                    End If
                Next
                ' k is the 1-based rank, the sorted position plus one; solutions beyond the limit
                ' get no row but stay in the sorted arrays.
                k = _ordreSolution(j) + 1
                If k <= nombre_solutions Then
                    ligneActive = grilles(ind).Rows(grilles(ind).Rows.Add())
                    ligneActive.Cells(0).Value = _ordreSolution(j) + 1
                    ' Same zero-range guard as in the quality grid; otherwise the value is
                    ' rescaled to 0..10, e.g. minimum 60, maximum 160 and value 110 give 50 * 10 /
                    ' 100 = 5.
                    If maximum = minimum Then
                        ligneActive.Cells(1).Value = f_selectImage(0)
                    Else
                        ligneActive.Cells(1).Value = f_selectImage(CInt((tableau_eval(i - 1) - minimum) * 10 / (maximum - minimum)).ToString)
                    End If
                    Select Case ind
                        Case 0
                            Dim heure As Integer
                            ' Lmax is shown in hours and minutes: DivRem returns the quotient into
                            ' heure and overwrites n with the remainder, so 135 becomes "02h
                            ' 15min". A zero value skips the division and shows "00h 00min".
                            n = CInt(Math.Max(tableau_eval(i - 1), 0))
                            heure = 0
                            If n > 0 Then
                                heure = Math.DivRem(n, 60, n)
                            End If
                            ligneActive.Cells(2).Value = heure.ToString("00") & "h " & n.ToString("00") & "min"
                        Case 1
                            t = CInt(tableau_eval(i - 1))
                            ' Cmax is turned into a date by the scheduler object and shown in the
                            ' "g" format, a short date with short time.
                            s = Format(Me._oOrdo.f_OrdoFlexibleInteger2Date(t), "g")
                            ligneActive.Cells(2).Value = s
                        Case 2
                            Dim heure As Integer
                            n = CInt(tableau_eval(i - 1))
                            ' ETi uses the same split without the clamp at 0; DivRem keeps the
                            ' sign, so -75 gives heure -1 and n -15.
                            heure = Math.DivRem(n, 60, n)
                            ligneActive.Cells(2).Value = heure.ToString("00") & "h " & n.ToString("00") & "min"
                        Case 3
                            ' EUi is a count and is shown unformatted.
                            n = CInt(tableau_eval(i - 1))
                            ligneActive.Cells(2).Value = n
                    End Select

                    ' isSolutionInitiale receives the solution stored at the sorted position in
                    ' _ordreSolution; the initial solution gets its colours whether its criterion
                    ' is checked or not.
                    If (Me._oOrdo.isSolutionInitiale(_ordreSolution(tableau_pos(i - 1)))) Then
                        ligneActive.Cells(0).Style.BackColor = _couleurInitiale
                        ligneActive.Cells(1).Style.BackColor = _couleurInitiale
                        ligneActive.Cells(2).Style.BackColor = _couleurInitiale
                        ligneActive.Cells(0).Style.ForeColor = Color.White
                        ligneActive.Cells(1).Style.ForeColor = Color.White
                        ligneActive.Cells(2).Style.ForeColor = Color.White
                    Else
                        If l_affiche(ind) Then
                            ligneActive.Cells(0).Style.BackColor = _couleurChoisie
                            ligneActive.Cells(1).Style.BackColor = _couleurChoisie
                            ligneActive.Cells(2).Style.BackColor = _couleurChoisie
                            ligneActive.Cells(0).Style.SelectionBackColor = _couleurChoisieSelect
                            ligneActive.Cells(1).Style.SelectionBackColor = _couleurChoisieSelect
                            ligneActive.Cells(2).Style.SelectionBackColor = _couleurChoisieSelect
                        Else
                            ligneActive.Cells(0).Style.BackColor = _couleurNonChoisie
                            ligneActive.Cells(1).Style.BackColor = _couleurNonChoisie
                            ligneActive.Cells(2).Style.BackColor = _couleurNonChoisie
                            ligneActive.Cells(0).Style.SelectionBackColor = _couleurNonChoisieSelect
                            ligneActive.Cells(1).Style.SelectionBackColor = _couleurNonChoisieSelect
                            ligneActive.Cells(2).Style.SelectionBackColor = _couleurNonChoisieSelect
                        End If
                    End If 'Solution initiale
                End If
            Next

            ' The empty area of the grid follows the criterion checkbox too, so the whole grid
            ' reads as chosen or not chosen.
            If l_affiche(ind) Then
                grilles(ind).BackgroundColor = Me._couleurChoisie
            Else
                grilles(ind).BackgroundColor = Me._couleurNonChoisie
            End If
        Next

    End Sub

#Region "Selections"

    Private Sub gri_qualite_CellDoubleClick(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                            Handles gri_qualite.CellDoubleClick, _
                                            gri_Resultats.CellDoubleClick, _
                                            gri_resultatEUi.CellDoubleClick, _
                                            gri_resultatETi.CellDoubleClick, _
                                            gri_resultatCmax.CellDoubleClick, _
                                            gri_resultatLmax.CellDoubleClick
        ' Every grid routes double-clicks to the same action; the selection it works on is already
        ' the same in all grids thanks to the SelectionChanged handler below.
        Me.Action_AfficherSolutionSelectionnee()

    End Sub

    ''' <summary>
    ''' On sélectionne l'une des solutions d'une grille.
    ''' On synchronise la sélection pour les autres grilles.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gri_qualite_SelectionChanged(ByVal sender As Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles gri_qualite.SelectionChanged, _
                                             gri_Resultats.SelectionChanged, _
                                             gri_resultatEUi.SelectionChanged, _
                                             gri_resultatETi.SelectionChanged, _
                                             gri_resultatCmax.SelectionChanged, _
                                             gri_resultatLmax.SelectionChanged
        ' Reads the rank from column 0 of the first selected row of the grid that raised the event
        ' and selects that rank in the other five grids.
        Dim n As Integer

        ' selectionnerSolution changes the selection of other grids, which raises this handler
        ' again; _batch makes those nested calls return at once, otherwise the grids would keep
        ' reselecting one another. The flag is cleared at the end so the next user selection is
        ' handled.
        If Me._batch Then
            Exit Sub
        Else
            Me._batch = True

            ' A grid with no selected row leaves the other grids as they are.
            If CType(sender, DataGridView).SelectedRows.Count > 0 Then
                n = CInt(CType(sender, DataGridView).SelectedRows(0).Cells(0).Value)

                If Not sender Is Me.gri_qualite Then
                    Me.selectionnerSolution(n, Me.gri_qualite)
                End If
                If Not sender Is Me.gri_resultatCmax Then
                    Me.selectionnerSolution(n, Me.gri_resultatCmax)
                End If
                If Not sender Is Me.gri_resultatLmax Then
                    Me.selectionnerSolution(n, Me.gri_resultatLmax)
                End If
                If Not sender Is Me.gri_resultatETi Then
                    Me.selectionnerSolution(n, Me.gri_resultatETi)
                End If
                If Not sender Is Me.gri_resultatEUi Then
                    Me.selectionnerSolution(n, Me.gri_resultatEUi)
                End If
                If Not sender Is Me.gri_Resultats Then
                    Me.selectionnerSolution(n, Me.gri_Resultats)
                End If
            End If
            Me._batch = False
        End If

    End Sub

#End Region

#End Region

#Region "Graphique"

    ''' <summary>
    ''' Construction d'un graphique pour chaque projection ou 
    ''' affichage de la contribution des critères
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub construireGraphique()

        ' Shows the option group of the chart chosen by the radio buttons and rebuilds that chart;
        ' with neither button checked nothing changes. The projection gets the combo box indices,
        ' which are -1 when nothing is selected.
        If rdb_contribution.Checked Then
            grp_analyse.Visible = True
            grp_projection.Visible = False
            Diagramme_Construire_Histogramme_Qualite()
        ElseIf rdb_projection.Checked Then
            grp_analyse.Visible = False
            grp_projection.Visible = True
            Diagramme_Construire_Projection(cbo_axeX.SelectedIndex, cbo_axeY.SelectedIndex)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the current chart with a new empty one for the projection. The histogram's
    ''' Customize handler is detached first; RemoveHandler has no effect when that handler was not
    ''' attached, as after a previous projection.
    ''' </summary>
    Private Sub Diagramme_Nouveau_Projection()
        If Me._oChart IsNot Nothing Then
            RemoveHandler Me._oChart.Customize, AddressOf Me.Diagramme_evt_Customize_Histogramme_Qualite
            Me._oChart.Dispose()
        End If
        Me._oChart = New CtlChart(Me._oBag)
        Me._oChart.Initialiser()

        Me._oChart.Titre_General = Me._oLocal.GetText(My.Resources.ID_RES, "_#2482", "Projection des solutions")
        Me._oChart.Nom_Diagramme = Me.rdb_projection.Text

        ' Clearing the panel removes the old chart before the new one is added, so the panel holds
        ' only the new chart.
        Me.pan_graphique.Controls.Clear()
        Me.pan_graphique.Controls.Add(Me._oChart)
        Me._oChart.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' Same replacement as for the projection, but the disposal sits in a Try that ignores any
    ''' error, and the Customize handler is attached to the new chart before Initialiser runs.
    ''' </summary>
    Private Sub Diagramme_Nouveau_Histogramme_Qualite()
        If Me._oChart IsNot Nothing Then
            Try
                RemoveHandler Me._oChart.Customize, AddressOf Me.Diagramme_evt_Customize_Histogramme_Qualite
                Me._oChart.Dispose()
                Me._oChart = Nothing
            Catch ex As Exception

            End Try
        End If

        Me._oChart = New CtlChart(Me._oBag)
        AddHandler Me._oChart.Customize, AddressOf Me.Diagramme_evt_Customize_Histogramme_Qualite

        Me._oChart.Initialiser()

        Me._oChart.Titre_General = Me._oLocal.GetText(My.Resources.ID_RES, "_#2483", _
                                                      "Contribution des critères à la qualité de chaque solution")
        Me._oChart.Nom_Diagramme = Me.rdb_contribution.Text

        Me.pan_graphique.Controls.Clear()
        Me.pan_graphique.Controls.Add(Me._oChart)
        Me._oChart.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' Builds a point chart with one point per displayed solution, X and Y taken from the criteria
    ''' chosen by axis index: 0 is EUi (late orders), 1 is ETi (sum of delays), 2 is Lmax clamped at
    ''' 0 (largest delay) and 3 is Cmax (end date of the last task).
    ''' </summary>
    Private Sub Diagramme_Construire_Projection(ByVal p_index_axeX As Integer, _
                                                ByVal p_index_axeY As Integer)
        Dim i As Integer
        Dim n As Integer
        Dim l_ix As Integer
        Dim l_date As Date
        Dim ch_str As String
        Dim handle As ChartArea
        Dim l_serieSolution As Series
        Dim unite As String
        Dim valeurs_x As Double()
        Dim valeurs_y As Double()

        ReDim valeurs_x(0)
        ReDim valeurs_y(0)

        ch_str = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        unite = ""

        ' 1) Construction d'un nouveau Chart pour la projection
        Me.Diagramme_Nouveau_Projection()
        ' The axis titles use the same index-to-criterion mapping as the values below; an X index
        ' outside 0 to 3 leaves the title empty, while a Y index outside it repeats the X title.
        handle = Me._oChart.Ajouter_Diagramme(False)
        Select Case p_index_axeX
            Case 0
                unite = Me._oLocal.GetText(My.Resources.ID_RES, "_#1003", _
                                              "Nombre d'OF en retard")
            Case 1
                unite = Me._oLocal.GetText(My.Resources.ID_RES, "_#2484", _
                                              "Somme des retards (heures)")
            Case 2
                unite = Me._oLocal.GetText(My.Resources.ID_RES, "_#2485", _
                                              "Plus grand retard (heures)")
            Case 3
                unite = Me._oLocal.GetText(My.Resources.ID_RES, "_#1000", _
                                              "Date de fin de la dernière tâche")
        End Select
        Me._oChart.Configurer_Axe_Horizontal(handle, unite)
        Select Case p_index_axeY
            Case 0
                unite = Me._oLocal.GetText(My.Resources.ID_RES, "_#1003", _
                                              "Nombre d'OF en retard")
            Case 1
                unite = Me._oLocal.GetText(My.Resources.ID_RES, "_#2484", _
                                              "Somme des retards (heures)")
            Case 2
                unite = Me._oLocal.GetText(My.Resources.ID_RES, "_#2485", _
                                              "Plus grand retard (heures)")
            Case 3
                unite = Me._oLocal.GetText(My.Resources.ID_RES, "_#1000", _
                                              "Date de fin de la dernière tâche")
        End Select
        Me._oChart.Configurer_Axe_Vertical(handle, unite, False)

        ' 2) Remplissage du chart avec les projections  
        If Not _param Is Nothing AndAlso p_index_axeX >= 0 AndAlso p_index_axeY >= 0 Then
            n = _ordreSolution.Length
            If Me.chk_limiterSolutions.Checked Then
                n = CInt(Math.Min(n, Me.upd_nombreSolutions.Value))
            End If

            ' The arrays are resized to the displayed count, which takes the first n solutions of
            ' _ordreSolution.
            ReDim valeurs_x(n - 1)
            ReDim valeurs_y(n - 1)

            For i = 0 To n - 1
                l_ix = _ordreSolution(i)
                Select Case p_index_axeX
                    Case 0 : valeurs_x(i) = _param.EUi(l_ix)
                    ' ETi and Lmax go through the scheduler's integer-to-double conversion; Cmax
                    ' becomes a date and then an OLE Automation date, a Double counting days, so
                    ' it can sit on a numeric axis.
                    Case 1 : valeurs_x(i) = Me._oOrdo.f_OrdoFlexibleIntegerToDouble(CInt(_param.ETi(l_ix)))
                    Case 2 : valeurs_x(i) = Me._oOrdo.f_OrdoFlexibleIntegerToDouble(CInt(Math.Max(0, _param.Lmax(l_ix))))
                    Case 3
                        l_date = Me._oOrdo.f_OrdoFlexibleInteger2Date(CInt(_param.Cmax(l_ix)))
                        valeurs_x(i) = l_date.ToOADate
                End Select
                Select Case p_index_axeY
                    Case 0 : valeurs_y(i) = _param.EUi(l_ix)
                    Case 1 : valeurs_y(i) = Me._oOrdo.f_OrdoFlexibleIntegerToDouble(CInt(_param.ETi(l_ix)))
                    Case 2 : valeurs_y(i) = Me._oOrdo.f_OrdoFlexibleIntegerToDouble(CInt(Math.Max(0, _param.Lmax(l_ix))))
                    Case 3
                        l_date = Me._oOrdo.f_OrdoFlexibleInteger2Date(CInt(_param.Cmax(l_ix)))
                        valeurs_y(i) = l_date.ToOADate
                End Select
            Next

            l_serieSolution = Me._oChart.Ajouter_Serie(handle, SeriesChartType.Point, False)
            l_serieSolution.Color = Color.Green
            l_serieSolution.MarkerStyle = MarkerStyle.Cross
            l_serieSolution.MarkerSize = 10

            ' The OADate values are read back as dates only when the axis index equals
            ' _index_item_date_fin, so that field has to match case 3 of the selections above.
            If p_index_axeX = _index_item_date_fin Then
                l_serieSolution.XValueType = ChartValueType.DateTime
            End If
            If p_index_axeY = _index_item_date_fin Then
                l_serieSolution.YValueType = ChartValueType.DateTime
            End If

            If chk_affNumero.Checked Then
                Me._oChart.Ajouter_Points_Indices(l_serieSolution, valeurs_x, valeurs_y)
            Else
                Me._oChart.Ajouter_Points(l_serieSolution, valeurs_x, valeurs_y)
            End If

            ' An interval of 0 lets the chart choose the X tick spacing itself; the Y axis loses
            ' its major grid and minor ticks.
            handle.AxisX.Interval = 0
            handle.AxisY.MajorGrid.Enabled = False
            handle.AxisY.MinorTickMark.Enabled = False

            ' Date axes use the "g" format; other axes show whole numbers with group separators,
            ' e.g. 12345.6 as "12,346" under an English culture.
            If p_index_axeX = _index_item_date_fin Then
                handle.AxisX.LabelStyle.Format = "g"
            Else
                handle.AxisX.LabelStyle.Format = "#,##0"
            End If
            If p_index_axeY = _index_item_date_fin Then
                handle.AxisY.LabelStyle.Format = "g"
            Else
                handle.AxisY.LabelStyle.Format = "#,##0"
            End If
        End If

    End Sub

#End Region

End Class
