' Computes, per resource, the workload and the free capacity over a date range and draws them as
' stacked charts, with printing of the resulting charts. init_nodes fills the shared per-resource
' task tables (v_tabNode/v_tabNbNode for planned tasks, the Aplanif twins for tasks still to
' plan), so it must run before any load is computed. Diagramme_Calculer_Charge_Ressource then
' walks the range day by day, calling calculerChargeJour for each day, which in turn calls
' Calcul_charge on those tables for each working interval. The output arrays (dates, load,
' availability, labels) match the inputs of Diagramme_Ajouter_Area, which turns them into series.
Imports CalreVo.Kernel.Winforms
Partial Public Class frmHistogrammeCharge
    Inherits System.Windows.Forms.Form

    ' couleurs des courbes

    ' état des checkBox : affichage des courbes

    ' échelle d'affichage

    ' état des checkBox : affichage des valeurs

    ' Tableaux contenant les nodes des tâches

    ' tableau qui sert de référence pour le filtrage

    ' Tableaux contenant les nodes des tâches A PLANIFIER

    Private Sub Diagramme_Ajouter_Area(ByRef p_oChart As CtlChart, ByRef p_ChartArea As DataVisualization.Charting.ChartArea, ByVal p_X() As Date, ByVal p_Ycharge() As Double, ByVal p_YchargeAplanif() As Double, ByVal p_Ydispo() As Double, ByVal p_label() As String)
        ' Builds every series for one chart area; the stacked columns are added in the order
        ' charge, to-plan, overload, availability, so each one is drawn on top of the previous.
        Dim xTitre As String = ""
        Dim i As Integer
        Dim _legend1 As DataVisualization.Charting.Legend
        Dim _serie1 As DataVisualization.Charting.Series
        Dim ymaxCharge As Double = Double.NegativeInfinity
        Dim ymaxDispo As Double = Double.NegativeInfinity

        Dim ytmp As Double
        ' VB sizes these arrays at p_X.Length()+1 elements. ys receives the part of the to-plan
        ' load that exceeds the availability, and stays all zeros when capacity display is off.
        Dim ys(p_X.Length()) As Double
        Dim ymax(p_X.Length()) As Double
        Dim yCapacite(p_X.Length()) As Double

        ' The legend is created only on the first call, since the flag is cleared right after;
        ' later areas get no legend of their own.
        If Me._blnPremierArea = True Then
            ' Première area : on ajoute la légende
            _legend1 = p_oChart.Ajouter_Legende(p_ChartArea)
            _legend1.Position = New System.Windows.Forms.DataVisualization.Charting.ElementPosition(CType(70, Single), CType(0, Single), CType(28, Single), CType(15, Single))
            Me._blnPremierArea = False
        End If
        ' The values 1, 2 and 3 are the same day, week and month scales used to bucket the data in
        ' Diagramme_Calculer_Charge_Ressource; any other value leaves the axis title empty.
        Select Case Me.v_echelle
            Case 1
                xTitre = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0932", "Date")

            Case 2
                xTitre = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0944", "Numéro de semaine")

            Case 3
                xTitre = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0701", "Mois")

        End Select


        Call p_oChart.Configurer_Axe_Horizontal(p_ChartArea, xTitre)
        Call p_oChart.Configurer_Axe_Vertical(p_ChartArea, p_oChart.Lib_Unite, False)


        ' Arrays are reference types, so the changes made here to p_Ydispo and p_YchargeAplanif
        ' are seen by the caller's arrays too.
        If Me.v_capacite = True Then
            For i = 0 To p_Ydispo.Length - 1
                yCapacite(i) = p_Ycharge(i) + p_Ydispo(i) + p_YchargeAplanif(i)
                ' ymax is taken before p_Ydispo is reduced, so the capacity line stays at charge
                ' plus the full availability, which is also the top of the charge + to-plan +
                ' remaining-availability stack.
                ymax(i) = p_Ycharge(i) + p_Ydispo(i)
                ytmp = p_Ydispo(i)
                ytmp = ytmp - p_YchargeAplanif(i)
                ' Example: dispo 5, to-plan 3 gives ytmp 2, so no overload and dispo becomes 2.
                ' Dispo 2, to-plan 5 gives ys 3, to-plan capped at 2 and dispo 0. An exact match
                ' (ytmp 0) takes the Else branch with ys 0.
                If ytmp > 0 Then
                    ys(i) = 0
                    p_Ydispo(i) = ytmp
                Else
                    ys(i) = p_YchargeAplanif(i) - p_Ydispo(i)
                    ' This caps the to-plan column at the old availability, so the overload column
                    ' in ys starts exactly at the capacity line.
                    p_YchargeAplanif(i) = p_YchargeAplanif(i) - ys(i)
                    p_Ydispo(i) = 0
                End If

            Next

            ' The capacity is drawn as a step area behind the stacked columns rather than as one
            ' of them.
            _serie1 = p_oChart.Ajouter_Serie_StepArea(p_ChartArea)
            _serie1.Color = Me.v_couleurCapacite
            _serie1.LegendText = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0933", "Capacité")
            If Me.v_afficheValeurCapacite = True Then
                ' Format_Etiquettes_Points is set just before each Ajouter_Points call, so each
                ' series gets its own value-label setting.
                p_oChart.Format_Etiquettes_Points = "#VALY{#0.0}"
            Else
                p_oChart.Format_Etiquettes_Points = ""
            End If


            ' On failure the chart panel is cleared and the message shown, but the method does not
            ' return; the remaining series are still attempted.
            If p_oChart.Ajouter_Points(_serie1, p_label, ymax) = False Then
                Me.flp_Graphique.Controls.Clear()
                MsgBox(p_oChart.Message_Erreur)
            End If
        End If

        If Me.v_charge = True Then
            _serie1 = p_oChart.Ajouter_Serie(p_ChartArea, DataVisualization.Charting.SeriesChartType.StackedColumn, True)
            _serie1.Color = Me.v_couleurCharge
            _serie1.LegendText = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0934", "Charge")
            If Me.v_afficheValeurCharge = True Then
                p_oChart.Format_Etiquettes_Points = "#VALY{#0.0}"
            Else
                p_oChart.Format_Etiquettes_Points = ""
            End If

            If p_oChart.Ajouter_Points(_serie1, p_label, p_Ycharge) = False Then
                Me.flp_Graphique.Controls.Clear()

                MsgBox(p_oChart.Message_Erreur)
            End If
        End If
        If Me.v_chargeAplanif = True Then
            _serie1 = p_oChart.Ajouter_Serie(p_ChartArea, DataVisualization.Charting.SeriesChartType.StackedColumn, True)
            _serie1.Color = Me.v_couleurChargeAplanif
            _serie1.LegendText = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0936", "Charge à planifier")
            If Me.v_afficheValeurChargeAplanif = True Then
                p_oChart.Format_Etiquettes_Points = "#VALY{#0.0}"
            Else
                p_oChart.Format_Etiquettes_Points = ""
            End If

            If p_oChart.Ajouter_Points(_serie1, p_label, p_YchargeAplanif) = False Then
                Me.flp_Graphique.Controls.Clear()

                MsgBox(p_oChart.Message_Erreur)
            End If
            ' The overload series reuses the to-plan label flag, so both columns show or hide
            ' their values together.
            _serie1 = p_oChart.Ajouter_Serie(p_ChartArea, DataVisualization.Charting.SeriesChartType.StackedColumn, True)
            _serie1.Color = Me.v_couleurSurChargeAplanif
            _serie1.LegendText = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2950", "Surcharge")
            If Me.v_afficheValeurChargeAplanif = True Then
                p_oChart.Format_Etiquettes_Points = "#VALY{#0.0}"
            Else
                p_oChart.Format_Etiquettes_Points = ""
            End If

            If p_oChart.Ajouter_Points(_serie1, p_label, ys) = False Then
                Me.flp_Graphique.Controls.Clear()

                MsgBox(p_oChart.Message_Erreur)
            End If
        End If
        ' Availability is added last, so it sits on top of the load columns.
        If Me.v_dispo = True Then

            _serie1 = p_oChart.Ajouter_Serie(p_ChartArea, DataVisualization.Charting.SeriesChartType.StackedColumn, True)
            _serie1.Color = Me.v_couleurDispo
            _serie1.LegendText = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0935", "Disponibilité")
            If Me.v_afficheValeurDispo = True Then
                p_oChart.Format_Etiquettes_Points = "#VALY{#0.0}"
            Else
                p_oChart.Format_Etiquettes_Points = ""
            End If

            If p_oChart.Ajouter_Points(_serie1, p_label, p_Ydispo) = False Then
                Me.flp_Graphique.Controls.Clear()

                MsgBox(p_oChart.Message_Erreur)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills x, yCharge, yDispo and label with one point per bucket (day, week or month by
    ''' p_echelle), with loads and availability in hours; the arrays are only grown by ReDim
    ''' Preserve, so if no bucket closes they keep what the caller passed.
    ''' </summary>
    Private Sub Diagramme_Calculer_Charge_Ressource(ByRef p_ressource As dsRessource0.RESSOURCERow, ByVal p_dateDebut As Date, ByVal p_dateFin As Date, ByVal p_echelle As Integer, ByRef x() As Date, ByRef yCharge() As Double, ByRef yDispo() As Double, ByRef label() As String, Optional ByVal p_aPlanifier As Boolean = False)

        Dim k, m As Integer

        Dim dateCourante As Date
        Dim calFr As New System.Globalization.CultureInfo("fr-FR")
        Dim cal As System.Globalization.Calendar = calFr.Calendar


        ' k is the resource's slot in the tables built by init_nodes; to-plan codes carry the "
        ' [*]" suffix, so they are matched against the Aplanif list.
        If p_aPlanifier = False Then
            For k = 0 To Me.v_NbRessource - 1
                If Me.v_tabRessource(k) = p_ressource.COD_RESSOURCE Then Exit For
            Next
        Else
            For k = 0 To Me.v_NbRessource - 1
                If Me.v_tabRessourceAplanif(k) = p_ressource.COD_RESSOURCE & " [*]" Then Exit For
            Next
        End If


        Dim iPosition As Integer = 0
        ' All these running totals are in minutes; they are turned into hours only when a bucket
        ' is written.
        Dim cumulDispo As Integer = 0
        Dim chargeJour As Integer = 0
        Dim ktot As Integer = 0

        dateCourante = p_dateDebut
        While dateCourante <= p_dateFin

            ' m comes back ByRef as the day's working capacity in minutes, which is added to ktot
            ' on the next line.
            chargeJour += calculerChargeJour(dateCourante, p_ressource, k, m, p_aPlanifier)

            ktot += m
            ' Availability is the bucket's capacity minus its load. Example: 480 capacity minutes
            ' and 300 loaded gives 180, written as 3 hours.
            cumulDispo = ktot - chargeJour

            Select Case p_echelle

                Case 1

                    ReDim Preserve x(iPosition)
                    ReDim Preserve yCharge(iPosition)
                    ReDim Preserve yDispo(iPosition)
                    ReDim Preserve label(iPosition)

                    x(iPosition) = dateCourante
                    ' The / operator gives a Double, so 90 minutes is written as 1.5 rather than
                    ' truncated.
                    yCharge(iPosition) = chargeJour / 60
                    yDispo(iPosition) = cumulDispo / 60

                    chargeJour = 0
                    cumulDispo = 0
                    ktot = 0

                    label(iPosition) = dateCourante.ToString("dd/MM")
                    iPosition += 1


                Case 2

                    ' A week bucket closes on Sunday. If the range starts midweek, those first
                    ' days fall into the first Sunday's point.
                    If dateCourante.DayOfWeek = DayOfWeek.Sunday Then
                        ReDim Preserve x(iPosition)
                        ReDim Preserve yCharge(iPosition)
                        ReDim Preserve yDispo(iPosition)
                        ReDim Preserve label(iPosition)

                        x(iPosition) = dateCourante
                        yCharge(iPosition) = chargeJour / 60
                        yDispo(iPosition) = cumulDispo / 60
                        ' The label is the localised prefix plus the week number (first four-day
                        ' week, Monday start) and the date six days earlier, that is the Monday of
                        ' that week.
                        label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0622", "S") & cal.GetWeekOfYear(dateCourante, System.Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday) & " - " & dateCourante.AddDays(-6).ToString("dd/MM")

                        chargeJour = 0
                        cumulDispo = 0
                        ktot = 0

                        iPosition += 1
                    End If


                Case 3
                    ' A month bucket closes on the month's last day, found with DaysInMonth.
                    If dateCourante.Day = System.DateTime.DaysInMonth(dateCourante.Year, dateCourante.Month) Then
                        ReDim Preserve x(iPosition)
                        ReDim Preserve yCharge(iPosition)
                        ReDim Preserve yDispo(iPosition)
                        ReDim Preserve label(iPosition)

                        x(iPosition) = dateCourante
                        yCharge(iPosition) = chargeJour / 60
                        yDispo(iPosition) = cumulDispo / 60

                        Select Case dateCourante.Month
                            Case 1 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0623", "Janvier")
                            Case 2 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0624", "Février")
                            Case 3 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0625", "Mars")
                            Case 4 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0626", "Avril")
                            Case 5 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0627", "Mai")
                            Case 6 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0628", "Juin")
                            Case 7 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0629", "Juillet")
                            Case 8 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0630", "Août")
                            Case 9 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0631", "Septembre")
                            Case 10 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0632", "Octobre")
                            Case 11 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0633", "Novembre")
                            Case 12 : label(iPosition) = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0634", "Décembre")

                        End Select

                        chargeJour = 0
                        cumulDispo = 0
                        ktot = 0

                        iPosition += 1
                    End If
            End Select
            ' Days after the last Sunday or month end are summed but never written, so a trailing
            ' partial week or month yields no point.
            dateCourante = dateCourante.AddDays(1)
        End While

    End Sub

    ''' <summary>
    ''' Returns the loaded minutes in the 24-hour window starting at p_date, summed over each
    ''' working interval of the calendar that falls in that window, and returns the interval lengths
    ''' through p_capacite.
    ''' </summary>
    Private Function calculerChargeJour(ByVal p_date As Date, ByRef p_ressource As dsRessource0.RESSOURCERow, ByVal p_numRessource As Integer, ByRef p_capacite As Integer, Optional ByVal p_aPlanifier As Boolean = False) As Integer
        Dim dateFinOuvree As Date = Date.MinValue
        Dim i As Integer
        Dim chargeJour As Integer = 0
        Dim encore As Boolean

        Dim dateDebutOuvree As Date
        Dim cod_calendrier As String

        p_capacite = 0


        ' renvoyer la charge pour la ressource donnée à la date donnée
        If p_aPlanifier = False Then
            cod_calendrier = p_ressource.COD_CALENDRIER
        Else
            ' To-plan tasks are always measured against the fixed "BaseCalendar" calendar, not the
            ' resource's own.
            cod_calendrier = "BaseCalendar"
        End If
        dateDebutOuvree = Me._chrono.Calendrier_GetStartOfNextWorktime(p_date, cod_calendrier)


        ' Nothing is counted when p_date is outside working time and the next working time starts
        ' a day or more later; capacity and load then stay 0.
        If (Me._chrono.Calendrier_IsWorktime(p_date, cod_calendrier) = True OrElse dateDebutOuvree < p_date.AddDays(1)) Then
            encore = True

            If Me._chrono.Calendrier_IsWorktime(p_date, cod_calendrier) = True Then
                ' When p_date itself is working time, counting starts at p_date rather than at the
                ' next working start.
                dateDebutOuvree = p_date
            End If
            i = 0

            ' Each pass handles one working interval, from dateDebutOuvree to the next calendar
            ' border.
            While encore = True AndAlso dateDebutOuvree <= p_date.AddDays(1)
                dateFinOuvree = Me._chrono.Calendrier_GetNextIntervalBorder(dateDebutOuvree, cod_calendrier)
                ' A border at or past the next day is clipped to the window end and ends the loop;
                ' a border equal to p_date is treated the same way.
                If (dateFinOuvree >= p_date.AddDays(1) OrElse dateFinOuvree = p_date) Then
                    dateFinOuvree = p_date.AddDays(1)
                    ' TotalMinutes is a Double added to an Integer, so it is converted implicitly
                    ' and rounded.
                    p_capacite += dateFinOuvree.Subtract(dateDebutOuvree).TotalMinutes
                    chargeJour += Calcul_charge(p_numRessource, dateDebutOuvree, dateFinOuvree, p_aPlanifier)
                    encore = False
                Else
                    p_capacite += dateFinOuvree.Subtract(dateDebutOuvree).TotalMinutes
                    chargeJour += Calcul_charge(p_numRessource, dateDebutOuvree, dateFinOuvree, p_aPlanifier)
                    ' The jump goes to the next working start; once that start reaches the next
                    ' day, nothing more lies in the window.
                    dateDebutOuvree = Me._chrono.Calendrier_GetStartOfNextWorktime(dateFinOuvree, cod_calendrier)
                    If dateDebutOuvree >= p_date.AddDays(1) Then encore = False
                End If
                i = i + 1
            End While

        End If

        ' For to-plan tasks the capacity is reset to 0, so they add load but no availability to
        ' the bucket totals.
        If p_aPlanifier = True Then p_capacite = 0

        Return chargeJour
    End Function

    ''' <summary>
    ''' Sums, in minutes, how much of each node of machine p_numMachine overlaps the interval
    ''' [p_date1, p_date2). The four tests below are mutually exclusive and together cover every
    ''' overlapping node.
    ''' </summary>
    Public Function Calcul_charge(ByVal p_numMachine As Integer, ByRef p_date1 As Date, ByRef p_date2 As Date, Optional ByVal p_aPlanifier As Boolean = False) As Integer
        Dim totalTemps As Integer
        Dim i As Integer
        Dim DateFin As TimeSpan
        Dim node As TYPE_NODE

        Dim tabNbNode() As Integer
        Dim tabNode()() As TYPE_NODE


        If p_aPlanifier = False Then
            tabNbNode = Me.v_tabNbNode
            tabNode = Me.v_tabNode
        Else
            tabNbNode = Me.v_tabNbNodeAplanif
            tabNode = Me.v_tabNodeAplanif
        End If


        totalTemps = 0


        For i = 0 To tabNbNode(p_numMachine) - 1
            node = tabNode(p_numMachine)(i)

            ' Only nodes that actually overlap the interval are considered; a node merely touching
            ' one end adds nothing.
            If node.DateDebut < p_date2 AndAlso node.DateFin > p_date1 Then

                ' A task fully inside adds its stored Duree, not its clock span. One ending
                ' exactly at p_date2 fails the strict < test and goes to the next case, which
                ' counts clock minutes instead.
                If node.DateDebut >= p_date1 AndAlso node.DateFin < p_date2 Then
                    'La tâche est entièrement dans l'intervalle
                    totalTemps = totalTemps + node.Duree

                End If


                ' Example: interval 08:00–12:00, task 11:00–13:00 adds 12:00 − 11:00 = 60 minutes.
                If node.DateDebut >= p_date1 AndAlso node.DateFin >= p_date2 Then
                    'La tache est partiellement à droite de l'intervalle
                    DateFin = p_date2.Subtract(node.DateDebut)
                    totalTemps = totalTemps + DateFin.TotalMinutes
                End If

                ' Example: interval 08:00–12:00, task 07:00–09:30 adds 09:30 − 08:00 = 90 minutes.
                If node.DateDebut < p_date1 AndAlso node.DateFin < p_date2 Then
                    'La tache est partiellement à gauche de l'intervalle
                    DateFin = node.DateFin.Subtract(p_date1)
                    totalTemps = totalTemps + DateFin.TotalMinutes
                End If


                ' A task covering the whole interval adds the interval's full length.
                If node.DateDebut < p_date1 AndAlso node.DateFin >= p_date2 Then
                    'La tache englobe l'intervalle
                    DateFin = p_date2.Subtract(p_date1)
                    totalTemps = totalTemps + DateFin.TotalMinutes
                End If

            End If
        Next

        Return totalTemps

    End Function

    ''' <summary>
    ''' Rebuilds the per-resource node tables from the current task rows. Returns −1 as soon as a
    ''' task names a resource that is not in the resource table, leaving the tables partly filled,
    ''' and returns 0 otherwise, including when there are no resources (the tables are then left
    ''' unchanged).
    ''' </summary>
    Private Function init_nodes() As Integer
        Dim trouve As Boolean
        Dim n As Integer
        Dim dateFin As Date = Date.MinValue
        Dim codRessource As String
        ' lire la table des tâches
        ' pour chaque tâche, déterminer la machine sur laquelle elle est calculée puis le numéro al
        ' du node pour cette machine et mettre à jour les tableaux de tâches

        Dim rowsRessource() As dsRessource0.RESSOURCERow
        ' The resource order here fixes the slot numbers that every other method uses to reach a
        ' resource's nodes.
        rowsRessource = CType(Me._oPlanning.dsRessource.RESSOURCE.Select("", "", DataViewRowState.CurrentRows), dsRessource0.RESSOURCERow())
        Dim ressource As dsRessource0.RESSOURCERow
        Dim rowsTache() As DataRow
        Dim tache As dsTache1.TACHERow

        Dim initOk As Boolean
        initOk = True
        Dim i As Integer

        If rowsRessource.Length > 0 Then
            Me.v_NbRessource = rowsRessource.Length

            ReDim Me.v_tabNode(Me.v_NbRessource - 1)
            ReDim Me.v_tabNbNode(Me.v_NbRessource - 1)
            ReDim Me.v_tabRessource(Me.v_NbRessource - 1)

            ReDim Me.v_tabNodeAplanif(Me.v_NbRessource - 1)
            ReDim Me.v_tabNbNodeAplanif(Me.v_NbRessource - 1)
            ReDim Me.v_tabRessourceAplanif(Me.v_NbRessource - 1)

            ' 15/12 initialiser Me.v_tableau_ressource : on veut que toute les ressources apparaissent
            i = 0
            ' Every resource gets a slot with a zero count, even if it has no tasks, so that each
            ' one can still be charted.
            For Each ressource In rowsRessource
                Me.v_tabRessource(i) = ressource.COD_RESSOURCE
                Me.v_tabNbNode(i) = 0
                Me.v_tabRessourceAplanif(i) = ressource.COD_RESSOURCE & " [*]"
                Me.v_tabNbNodeAplanif(i) = 0
                i = i + 1
            Next
            i = 0


            rowsTache = Me._oPlanning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows)

            For Each rowTache As DataRow In rowsTache

                tache = CType(rowTache, dsTache1.TACHERow)
                ' Deleted rows are skipped because their fields cannot be read.
                If tache.RowState <> DataRowState.Deleted Then

                    codRessource = tache.COD_RESSOURCE

                    If tache.FLAG_TACHE_A_PLANIFIER = False Then
                        ' determiner le numéro ressource
                        trouve = True

                        ' On a match trouve is cleared and n keeps the slot; if the loop ends
                        ' without a match, trouve stays True and the method returns −1.
                        For n = 0 To Me.v_NbRessource - 1
                            If codRessource = Me.v_tabRessource(n) Then
                                trouve = False
                                Exit For
                            End If
                        Next

                        If trouve = True Then
                            Return -1
                        End If

                        ' ReDim Preserve on a slot that is still Nothing creates its array; sizing
                        ' it to count+1 leaves a spare element, which is ignored because readers
                        ' stop at v_tabNbNode(n).
                        ReDim Preserve Me.v_tabNode(n)(Me.v_tabNbNode(n) + 1)

                        Me.v_tabNode(n)(Me.v_tabNbNode(n)) = New TYPE_NODE()
                        ' A node starts at the transition start date, not at the task start, so
                        ' the transition time counts as load.
                        Me.v_tabNode(n)(Me.v_tabNbNode(n)).DateDebut = tache.DATE_DEBUT_TRANSITION
                        Me.v_tabNode(n)(Me.v_tabNbNode(n)).DateFin = tache.DATE_FIN_TACHE
                        Me.v_tabNode(n)(Me.v_tabNbNode(n)).Duree = tache.DUREE_TACHE_PLANIFIEE_MAJOREE
                        Me.v_tabNode(n)(Me.v_tabNbNode(n)).Ressource = n

                        If Me.v_tabNode(n)(Me.v_tabNbNode(n)).DateFin > dateFin Then
                            dateFin = Me.v_tabNode(n)(Me.v_tabNbNode(n)).DateFin
                        End If
                        ' The count is bumped last, so the indexes above all refer to the slot
                        ' that was just added.
                        Me.v_tabNbNode(n) = Me.v_tabNbNode(n) + 1

                    Else

                        ' determiner le numéro ressource
                        trouve = True

                        For n = 0 To Me.v_NbRessource - 1

                            If codRessource & " [*]" = Me.v_tabRessourceAplanif(n) Then
                                trouve = False
                                Exit For
                            End If
                        Next

                        If trouve = True Then
                            Return -1
                        End If

                        ReDim Preserve Me.v_tabNodeAplanif(n)(Me.v_tabNbNodeAplanif(n) + 1)

                        Me.v_tabNodeAplanif(n)(Me.v_tabNbNodeAplanif(n)) = New TYPE_NODE()
                        Me.v_tabNodeAplanif(n)(Me.v_tabNbNodeAplanif(n)).DateDebut = tache.DATE_DEBUT_TRANSITION
                        Me.v_tabNodeAplanif(n)(Me.v_tabNbNodeAplanif(n)).DateFin = tache.DATE_FIN_TACHE
                        Me.v_tabNodeAplanif(n)(Me.v_tabNbNodeAplanif(n)).Duree = tache.DUREE_TACHE_PLANIFIEE_MAJOREE
                        Me.v_tabNodeAplanif(n)(Me.v_tabNbNodeAplanif(n)).Ressource = n

                        If Me.v_tabNodeAplanif(n)(Me.v_tabNbNodeAplanif(n)).DateFin > dateFin Then
                            dateFin = Me.v_tabNodeAplanif(n)(Me.v_tabNbNodeAplanif(n)).DateFin
                        End If

                        Me.v_tabNbNodeAplanif(n) = Me.v_tabNbNodeAplanif(n) + 1
                    End If
                End If

            Next
        End If

        Return 0
    End Function

#Region "Print"
    ''' <summary>
    ''' Prints either the one chart held in _printChart, or all charts in flp_Graphique at two per
    ''' page, each in half of the margin height.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Me._Win_Print.Reinitialiser_Echelle_et_Marges(e)

        Dim i As Integer
        Dim oChart As System.Windows.Forms.DataVisualization.Charting.Chart
        Dim y As Integer

        y = e.PageSettings.Margins.Top

        ' With no single chart selected, _printNumGraphEnCours keeps its place across PrintPage
        ' calls, so each page resumes at the next chart.
        If Me._printChart Is Nothing Then

            ' Two passes put two charts on each page, stacked from the top margin; a page with one
            ' chart left prints only that one.
            For i = 0 To 1
                If Me._printNumGraphEnCours < Me.flp_Graphique.Controls.Count Then

                    ' Each control in the panel is cast directly to a Chart.
                    oChart = CType(Me.flp_Graphique.Controls(Me._printNumGraphEnCours), System.Windows.Forms.DataVisualization.Charting.Chart)


                    oChart.Printing.PrintPaint(e.Graphics, New Rectangle(0, y, Me._Win_Print.MarginBounds.Width, Me._Win_Print.MarginBounds.Height \ 2))

                    Me._printNumGraphEnCours += 1
                    y += Me._Win_Print.MarginBounds.Height \ 2

                End If
            Next
            ' HasMorePages asks for another page while charts remain; otherwise the counters are
            ' reset so the next print starts again from the first chart.
            If Me._printNumGraphEnCours < Me.flp_Graphique.Controls.Count Then
                e.HasMorePages = True
            Else
                Me._printNumGraphEnCours = 0
                Me._printYcourant = 0
            End If

        Else
            ' A single selected chart is printed in the top half of one page, and the counters are
            ' reset the same way.
            Me._printChart.Printing.PrintPaint(e.Graphics, New Rectangle(0, y, Me._Win_Print.MarginBounds.Width, Me._Win_Print.MarginBounds.Height \ 2))
            Me._printNumGraphEnCours = 0
            Me._printYcourant = 0
        End If

    End Sub
#End Region

End Class
