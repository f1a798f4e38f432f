' Rebuilds the Gantt control's calendars from the planning's calendar tables, so that BaseCalendar
' and each resource's calendar carry the working weeks defined for them.
' Chargement_Charger_Calendriers removes every calendar except BaseCalendar and ShiftCalendar,
' derives a date span from task dates and configured years, and fills a day-type cache. It then
' calls f_Chargement_Calendrier_2 for BaseCalendar and once per current resource row.
' f_Chargement_Calendrier_2 walks the span in 7-day steps, resolves week types through
' f_getSemaineType, builds or reuses week profiles through f_Creation_SemaineType and a hash-keyed
' cache, and writes each run of identical weeks as one Gantt workweek. The day-type, week-type and
' profile caches are shared by all these calls within one load; the day and week caches are
' unloaded and cleared once every calendar is done, while f_Chargement_Calendrier is a separate
' day-by-day path that writes non-work intervals.
#Region "Imports"

Imports NETRONIC.XGantt
Imports CalreVo.DirectPlanning.Specialized
Imports CalreVo.Kernel
Imports CalreVo.Kernel.StringTools
Imports CalreVo.Kernel.DateTimeTools
Imports CalreVo.Kernel.Date_Maths
Imports System.Collections.ObjectModel
Imports CalreVo.Kernel.ApplicationTrace
#End Region

Partial Public Class frmGantt
    Inherits frmMDIRoot

#Region "Déclaration des variables"

#End Region

#Region "Déclaration des variables"

#End Region ' Déclaration des variables

#Region "Appli. de l'ordonancement"

#Region "Calendriers"
#Region "Variables privées"

#End Region

#Region "Création des calendriers"

    ''' <summary>
    ''' Description : Chargement des calendriers
    ''' </summary>
    Private Sub Chargement_Charger_Calendriers()

        Dim calBase As VcCalendar
        Dim calShift As VcCalendar
        Dim dteDebutVisible As Date
        Dim dteFinVisible As Date

        Dim dteBDDMin As Date
        Dim dteBDDMax As Date
        Dim dteMin As DateTime
        Dim dteMax As DateTime

        Dim claSemaine As claAppGestionSemaine
        Dim claJourType As claAppGestionJour

        Dim nPrctBaseCalendrier As Integer


        Dim objApplicationCalendrier As claAppGestionCalendrier

        Dim tabCalendrierSemaine As SortedList(Of String, claAppGestionSemaine)
        Dim tabCalendrierProfil As Dictionary(Of Integer, claAppSemaineCalendrier)
        Dim tabCalendrierJour As SortedList(Of String, claAppGestionJour)

        Dim nIntPrct As Integer = 0

        ' Keeps the control's calendar, workweek and workday collections in form fields; the rest
        ' of this method works on these.
        _CalendarCollection = _obj_Gantt.CalendarCollection
        _WorkWeekCollection = _obj_Gantt.WorkweekCollection
        _WorkDayCollection = _obj_Gantt.WorkdayCollection


        'Récupération de la semaine type Xgantt
        Dim objWorkWeek As VcWorkweek

        ' The workweek named "WorkWeek" must already exist in the control; if it is absent, the
        ' whole load stops with an internal-error exception before any calendar is touched.
        objWorkWeek = _WorkWeekCollection.WorkweekByName("WorkWeek")
        If objWorkWeek Is Nothing Then
            Throw New claException("Internal Error : 'WorkWeek' not found", "Xgantt_Charger_Calendriers")
        End If

        'Affichage de la barre de progression
        If _oBag.Progression.Visible Then
            nPrctBaseCalendrier = _oBag.Progression.Valeur_Courante1
        End If

        'supression des anciens calendriers
        Dim calendrierTmp As VcCalendar
        Dim nIdx As Integer

        ' Walks the collection from the last index down, so removing a calendar does not shift the
        ' indices still to be visited. BaseCalendar and ShiftCalendar are kept; every other
        ' calendar is removed and rebuilt later from the resource rows.
        nIdx = _CalendarCollection.Count - 1
        While nIdx >= 0
            calendrierTmp = _CalendarCollection.CalendarByIndex(nIdx)
            If calendrierTmp.Name <> "BaseCalendar" AndAlso calendrierTmp.Name <> "ShiftCalendar" Then
                _CalendarCollection.Remove(calendrierTmp.Name)
            End If
            ' While the form is not frozen (_blnFormulaire_Geler False), Update is called on each
            ' visited calendar, whether it was removed or kept.
            If _blnFormulaire_Geler = False Then
                calendrierTmp.Update()
            End If
            nIdx -= 1
        End While

        'Modifier la barre de progression
        If _oBag.Progression.Visible Then
            _oBag.Progression.ModifierProgression1(25, _oBag.Local.GetText(My.Resources.ID_RES, "_#2198", "Actualisation des calendriers"))
        End If

        'Récupération de la taille du planning XGantt
        If _oPlanning.dsTache.TACHE.GetCurrentRowsCount > 0 Then
            Dim objDate As Object
            ' DataTable.Compute returns DBNull when no row has a start date, which falls back to
            ' now. A start later than now, or equal to Date.MinValue, is also replaced by now, so
            ' the span always includes the current day.
            objDate = _oPlanning.dsTache.TACHE.Compute("MIN(" & _oPlanning.dsTache.TACHE.DATE_DEBUT_TRANSITIONColumn.ColumnName & ")", "")
            If Not IsDBNull(objDate) Then
                dteMin = CDate(objDate)
                If dteMin > Now() Then
                    dteMin = Now()
                ElseIf dteMin = Date.MinValue Then
                    dteMin = Now()
                End If
            Else
                dteMin = Now()
            End If
            ' The upper bound is the latest task end, or now when there is none; only its year is
            ' used below.
            objDate = _oPlanning.dsTache.TACHE.Compute("MAX(" & _oPlanning.dsTache.TACHE.DATE_FIN_TACHEColumn.ColumnName & ")", "")
            If IsDBNull(objDate) Then
                dteMax = Now()
            Else
                dteMax = CDate(objDate)
            End If
        Else
            dteMin = Now()
            dteMax = Now()
        End If

        'Marge avant
        dteMin = dteMin.AddMonths(-2)

        'Calcul de la taille minimale du calendrier Xgantt
        dteBDDMin = GetFirstDayOfFirstWeek(dteMin.Year)
        ' GetFirstDayOfFirstWeek gives the first day of the year's first week. When that day falls
        ' before the start already moved back two months, the start moves back to it. Both steps
        ' only ever move the start earlier.
        If dteBDDMin < dteMin Then
            dteMin = dteBDDMin
        End If

        'Marge react
        dteMax = GetFirstDayOfFirstWeek(dteMax.Year + 1)


        'Création de l'objet comparateur de calendrier
        objApplicationCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)

        'Création de la collection de semaines du planning
        tabCalendrierSemaine = New SortedList(Of String, claAppGestionSemaine)()


        ' Day-type cache keyed by COD_JOUR_TYPE, preloaded read-only from every current JOUR_TYPE
        ' row; a row whose Charger fails is left out. f_Chargement_Calendrier_2 and
        ' f_Creation_SemaineType load any code still missing on demand. SortedList.Add throws if
        ' two current rows share a code.
        tabCalendrierJour = New SortedList(Of String, claAppGestionJour)()
        For Each objJourTypeRow As dsCalendrier.JOUR_TYPERow In _
                _oPlanning.dsCalendrier.JOUR_TYPE.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
            Dim objJourType As New claAppGestionJour(_oBag, _oPlanning)
            objJourType.Lecture_Seule = True
            If objJourType.Charger(objJourTypeRow.COD_JOUR_TYPE) = True Then
                tabCalendrierJour.Add(objJourTypeRow.COD_JOUR_TYPE, objJourType)
            End If
        Next objJourTypeRow

        'Chargement du gestionnaire de calendrier
        objApplicationCalendrier.Lecture_Seule() = True

        'Chargement du calendrier de base
        If _oBag.Progression.Visible Then
            _oBag.Progression.ModifierProgression1(30, _oBag.Local.GetText(My.Resources.ID_RES, "_#2198", "Actualisation des calendriers"))
        End If


        ' Current resource rows only. Each row drives one calendar load below, and their count
        ' sizes both the profile cache and the progress steps.
        Dim tabRessource() As dsRessource0.RESSOURCERow = _
            CType(_oPlanning.dsRessource.RESSOURCE.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows), dsRessource0.RESSOURCERow())

        ' Week-profile cache keyed by the claAppSemaineCalendrier hash. It is shared by
        ' BaseCalendar and every resource calendar, so each combination of annual, weekly and
        ' exceptional week types is built and computed once. The argument is only an initial
        ' capacity: with 3 resources it reserves 162 * 4 = 648 entries, and it grows past that
        ' when needed.
        tabCalendrierProfil = New Dictionary(Of Integer, claAppSemaineCalendrier)(162 * (tabRessource.Count + 1))

        ' May be Nothing; f_Chargement_Calendrier_2 then looks the calendar up by name itself and
        ' returns without doing anything if it is still missing.
        calBase = _CalendarCollection.CalendarByName("BaseCalendar")
        ' dteMax is now the first day of the first week of the year after the latest task end; it
        ' is the end used when no calendar year is configured.
        dteBDDMax = dteMax


        ' When CALENDRIER_ANNEE has rows, the end becomes GetFirstDayOfFirstWeek(Y + 1) for the
        ' largest configured year Y, so year Y is covered in full.
        Dim objAnneeMax As Object = _oPlanning.dsCalendrier.CALENDRIER_ANNEE.Compute("MAX(" & _oPlanning.dsCalendrier.CALENDRIER_ANNEE.ANNEEColumn.ColumnName & ")", "")
        If Not IsDBNull(objAnneeMax) Then
            dteBDDMax = GetFirstDayOfFirstWeek(CType(objAnneeMax + 1, Short))
        End If


        ' When BaseCalendar is missing, both visible bounds keep their default Date values.
        If Not calBase Is Nothing Then
            dteDebutVisible = GetFirstDayOfFirstWeek(dteMin.Year)
            dteFinVisible = dteBDDMax
        End If

        ' BaseCalendar spans from the first week of the start year to the end of the configured
        ' years. The name "BaseCalendar" switches f_Chargement_Calendrier_2 to condensed-scale
        ' profiles.
        Call f_Chargement_Calendrier_2(calBase, "BaseCalendar", dteDebutVisible, dteFinVisible, _
                tabCalendrierJour, tabCalendrierSemaine, tabCalendrierProfil)


        'Chargement du calendrier partagé
        calShift = Nothing
        ' ShiftCalendar is kept by the removal loop above and is only looked up here.
        calShift = _CalendarCollection.CalendarByName("ShiftCalendar")
        If Not calShift Is Nothing Then
            Dim calProfil As VcCalendarProfile
            calProfil = calShift.CalendarProfileCollection.CalendarProfileByIndex(0)
        End If


        'Chargement de la base de donnée
        Dim nRes As Integer = 0
        Dim nTotalRess As Integer = tabRessource.Count
        For Each tacheRes As dsRessource0.RESSOURCERow In tabRessource

            'Affichage de la barre de progression
            If _oBag.Progression.Visible Then
                ' Spreads the resource loop over progress values 30 to 75; with 4 resources the
                ' computed values are 30, 41.25, 52.5 and 63.75. With no resources the loop body
                ' never runs, so the division never sees a zero count.
                _oBag.Progression.ModifierProgression1(30 + 45 / nTotalRess * (nRes), _oBag.Local.GetText(My.Resources.ID_RES, "_#2198", "Actualisation des calendriers"))
            End If

            'Récupération de la taille du planning BD
            dteBDDMax = dteMax
            ' For every resource, the end bound is reset from dteMax and recomputed from
            ' CALENDRIER_ANNEE in the same way as for BaseCalendar.
            objAnneeMax = _oPlanning.dsCalendrier.CALENDRIER_ANNEE.Compute("MAX(" & _oPlanning.dsCalendrier.CALENDRIER_ANNEE.ANNEEColumn.ColumnName & ")", "")
            If Not IsDBNull(objAnneeMax) Then dteBDDMax = GetFirstDayOfFirstWeek(CType(objAnneeMax + 1, Short))

            'Vérification du calendrier
            calBase = _CalendarCollection.CalendarByName(tacheRes.COD_CALENDRIER)
            ' A resource whose calendar code has no Gantt calendar gets a new one of derived type
            ' under that code.
            If calBase Is Nothing Then
                calBase = _CalendarCollection.CreateCalendar(tacheRes.COD_CALENDRIER)
                calBase.Type = VcCalendarType.vcCalendarTypeDerivedFrom
            End If

            'Création du calendrier
            dteMin = GetFirstDayOfWeek(dteMin)
            dteBDDMax = GetFirstDayOfWeek(dteBDDMax).AddDays(7)

            ' The calendar is loaded once per resource row, including when several rows share a
            ' calendar code.
            Call f_Chargement_Calendrier_2(calBase, tacheRes.COD_CALENDRIER, dteMin, dteBDDMax, _
                    tabCalendrierJour, tabCalendrierSemaine, tabCalendrierProfil)

            nRes += 1
        Next tacheRes

        ' The cached day and week types are unloaded only after every calendar is built, because
        ' each call to f_Chargement_Calendrier_2 above reads and extends them. Both lists are then
        ' emptied.
        For Each claJourType In tabCalendrierJour.Values
            claJourType.Decharger()
        Next claJourType

        For Each claSemaine In tabCalendrierSemaine.Values
            claSemaine.Decharger()
        Next claSemaine
        tabCalendrierSemaine.Clear()
        tabCalendrierJour.Clear()

        '(Chrono)
        _oPlanning.Chrono.CalendarCollection = _obj_Gantt.CalendarCollection

    End Sub
    ''' <summary>
    ''' Description : Chargement d'un calendrier
    ''' </summary>
    ''' <param name="p_codeCalendrier">Calendrier a charger</param>
    ''' <param name="p_dteMin">Date minimale de chargment du calendrier.</param>
    ''' <param name="p_dteMax">Date maximale de chargement du calendrier</param>
    ''' <param name="w_tabJourType">Ensemble des jours types utilises dans les calendriers</param>
    Private Sub f_Chargement_Calendrier(ByVal p_codeCalendrier As String, _
                                                      ByVal p_dteMin As DateTime, ByVal p_dteMax As DateTime, _
                                                      ByRef w_tabJourType As SortedList(Of String, claAppGestionJour), _
                                                      ByRef p_tabSemaine As SortedList(Of String, claAppGestionSemaine))

        ' Works day by day from p_dteMin to p_dteMax. Each day's type, resolved by
        ' claCal.getJourType, becomes working and break intervals in minutes from midnight (0 to
        ' 1440), collected per day. Each day's collection is then computed, and its non-working
        ' parts are written to the Gantt calendar with AddNonWorkInterval. Intervals are added on
        ' top of what the calendar already holds.
        Dim calGantt As VcCalendar
        Dim claCal As claAppGestionCalendrier

        Dim calendriers As VcCalendarCollection

        Dim heureDebutFaction As Integer
        Dim heureFinFaction As Integer

        Dim dteCur As DateTime
        Dim dteCurJour As DateTime

        ' One interval collection per calendar day, keyed by the date at midnight and kept in date
        ' order. A night shift can create the next day's entry before the walk reaches that day.
        ' 5000 is only an initial capacity.
        Dim tabProfilJour As SortedList(Of DateTime, claAppCollectionIntervalCalendrier)
        Dim logIntervalProfil As claAppCollectionIntervalCalendrier
        Dim logIntervalProfilJ7 As claAppCollectionIntervalCalendrier

        calendriers = _obj_Gantt.CalendarCollection
        claCal = New claAppGestionCalendrier(_oBag, _oPlanning)

        Dim isCalendrierBase As Boolean = False
        Dim flagLectureModeDurees_JourSansFaction As Boolean = False

        'On travaille depuis une base de donnees en lecture seule
        tabProfilJour = New SortedList(Of DateTime, claAppCollectionIntervalCalendrier)(5000)
        logIntervalProfil = Nothing

        'Determination du mode se lecture
        If p_codeCalendrier = "BaseCalendar" Then
            isCalendrierBase = True
        End If
        claCal.Lecture_Seule() = True

        'Recuperation du calendrier
        calGantt = calendriers.CalendarByName(p_codeCalendrier)
        ' Exits before claCal is loaded, so nothing needs unloading on this path.
        If calGantt Is Nothing Then Exit Sub

        'Chargement du calendrier dans le gestionnaire de calendrier
        If claCal.Charger(p_codeCalendrier) Then

            ' The time part of p_dteMin is dropped while p_dteMax is compared as given, so a
            ' p_dteMax with a time part still includes its own day.
            dteCur = New DateTime(p_dteMin.Year, p_dteMin.Month, p_dteMin.Day)
            While dteCur <= p_dteMax

                'On récupéres le profil associé au jour
                dteCurJour = dteCur
                Dim codeJourType As String = String.Empty
                ' An empty code returned by getJourType marks the day as fully non-working further
                ' down.
                codeJourType = claCal.getJourType(dteCur, p_tabSemaine)

                If codeJourType <> String.Empty Then

                    ' A code missing from the day-type cache leaves the day without intervals from
                    ' this branch.
                    If w_tabJourType.ContainsKey(codeJourType) Then

                        Dim jourProfil As claAppGestionJour

                        jourProfil = w_tabJourType.Item(codeJourType)

                        dteCurJour = New DateTime(dteCur.Year, dteCur.Month, dteCur.Day)
                        ' Reuses an entry already created for this day by the previous day's night
                        ' shift, so its carry-over intervals are kept.
                        If tabProfilJour.TryGetValue(dteCurJour, logIntervalProfil) = False Then
                            logIntervalProfil = New claAppCollectionIntervalCalendrier(dteCurJour)
                            tabProfilJour.Add(dteCurJour, logIntervalProfil)
                        End If
                        ' JT_NT and JT_FERIE day types are non-working for the whole day, 0 to
                        ' 1440, in the Else branch below.
                        If Not jourProfil.CODE_JOUR_TYPE = "JT_NT" AndAlso Not jourProfil.CODE_JOUR_TYPE = "JT_FERIE" Then

                            ' An active whole-day shift takes precedence; the morning, afternoon
                            ' and night shifts are then not read for this day.
                            If jourProfil.FLAG_FACTION_JOUR_ACTIVE = True Then

                                'Création d'un intervalle
                                jourProfil.getHeureFaction(eFaction.Jour_Id, heureDebutFaction, heureFinFaction)
                                logIntervalProfil.AddInterval(New claAppIntervalCalendrier(True, heureDebutFaction, heureFinFaction, False))

                                'Récupération des pauses
                                For i As Integer = 1 To 4
                                    ' Breaks are read in order 1 to 4, and reading stops at the
                                    ' first one not returned, so a break 3 that follows a missing
                                    ' break 2 is ignored. Breaks are added as non-working
                                    ' intervals on top of the shift's working interval.
                                    If jourProfil.getPauseFaction(eFaction.Jour_Id, i, heureDebutFaction, heureFinFaction) = True Then

                                        logIntervalProfil.AddInterval(New claAppIntervalCalendrier(False, heureDebutFaction, heureFinFaction, False))

                                    Else
                                        Exit For
                                    End If
                                Next i
                                flagLectureModeDurees_JourSansFaction = False

                            Else

                                'Lecture des heures de fautions
                                If jourProfil.FLAG_FACTION_MATIN_ACTIVE = True Then

                                    jourProfil.getHeureFaction(eFaction.Matin_Id, heureDebutFaction, heureFinFaction)
                                    logIntervalProfil.AddInterval(New claAppIntervalCalendrier(True, heureDebutFaction, heureFinFaction, False))

                                    If isCalendrierBase = False Then
                                        'Lecture des pauses
                                        For i As Integer = 1 To 4
                                            ' Same stop-at-the-first-missing-break rule as for the
                                            ' whole-day shift.
                                            If jourProfil.getPauseFaction(eFaction.Matin_Id, i, heureDebutFaction, heureFinFaction) = True Then
                                                logIntervalProfil.AddInterval(New claAppIntervalCalendrier(False, heureDebutFaction, heureFinFaction, False))
                                            Else
                                                Exit For
                                            End If
                                        Next i
                                    End If
                                End If
                                If jourProfil.FLAG_FACTION_APRESMIDI_ACTIVE = True Then

                                    jourProfil.getHeureFaction(eFaction.ApresMidi_Id, heureDebutFaction, heureFinFaction)
                                    logIntervalProfil.AddInterval(New claAppIntervalCalendrier(True, heureDebutFaction, heureFinFaction, False))

                                    If isCalendrierBase = False Then
                                        'Lecture des pauses
                                        For i As Integer = 1 To 4
                                            If jourProfil.getPauseFaction(eFaction.ApresMidi_Id, i, heureDebutFaction, heureFinFaction) = True Then
                                                logIntervalProfil.AddInterval(New claAppIntervalCalendrier(False, heureDebutFaction, heureFinFaction, False))
                                            Else
                                                Exit For
                                            End If
                                        Next i
                                    End If
                                End If
                                If jourProfil.FLAG_FACTION_NUIT_ACTIVE = True Then

                                    jourProfil.getHeureFaction(eFaction.Nuit_Id, heureDebutFaction, heureFinFaction)
                                    ' Cleared so that night breaks go to the next day only when
                                    ' this night shift is split at midnight below.
                                    logIntervalProfilJ7 = Nothing

                                    ' A night end below 440 minutes is treated as next morning:
                                    ' for a shift from 1320 to 360, this day gets 1320 to 1440 and
                                    ' the next day gets 0 to 360. An end from 440 to 1440 only
                                    ' yields heureDebutFaction to 1440 on this day, and an end
                                    ' above 1440 adds no working interval.
                                    If heureFinFaction < 440 Then
                                        logIntervalProfil.AddInterval(New claAppIntervalCalendrier(True, heureDebutFaction, 1440, False))

                                        ' The next day's collection is created ahead of the walk,
                                        ' and the walk later picks it up with TryGetValue instead
                                        ' of replacing it.
                                        If Not tabProfilJour.TryGetValue(dteCurJour.AddDays(1), logIntervalProfilJ7) Then
                                            logIntervalProfilJ7 = New claAppCollectionIntervalCalendrier(dteCurJour.AddDays(1))
                                            tabProfilJour.Add(dteCurJour.AddDays(1), logIntervalProfilJ7)
                                        End If

                                        logIntervalProfilJ7.AddInterval(New claAppIntervalCalendrier(True, 0, heureFinFaction, False))

                                    ElseIf heureFinFaction <= 1440 Then
                                        logIntervalProfil.AddInterval(New claAppIntervalCalendrier(True, heureDebutFaction, 1440, False))

                                    End If

                                    If isCalendrierBase = False Then
                                        'Lecture des pauses
                                        For i As Integer = 1 To 4
                                            If jourProfil.getPauseFaction(eFaction.Nuit_Id, i, heureDebutFaction, heureFinFaction) = True Then
                                                ' Night breaks starting after 1140 belong to this
                                                ' day. One that also ends after 1140 stays within
                                                ' it; otherwise it wraps midnight and is split at
                                                ' 1440. Breaks starting at or before 1140 go to the
                                                ' next day's collection when the shift crossed
                                                ' midnight above, and stay in this day otherwise.
                                                If heureDebutFaction > 1140 Then
                                                    Dim dtePrecedent As DateTime
                                                    dtePrecedent = dteCurJour.AddDays(-1)

                                                    If heureFinFaction > 1140 Then
                                                        logIntervalProfil.AddInterval(New claAppIntervalCalendrier(False, heureDebutFaction, heureFinFaction, False))
                                                    Else
                                                        logIntervalProfil.AddInterval(New claAppIntervalCalendrier(False, heureDebutFaction, 1440, False))
                                                        If Not logIntervalProfilJ7 Is Nothing Then logIntervalProfilJ7.AddInterval(New claAppIntervalCalendrier(False, 0, heureFinFaction, False))
                                                    End If

                                                ElseIf logIntervalProfilJ7 Is Nothing Then
                                                    logIntervalProfil.AddInterval(New claAppIntervalCalendrier(False, heureDebutFaction, heureFinFaction, False))
                                                Else
                                                    logIntervalProfilJ7.AddInterval(New claAppIntervalCalendrier(False, heureDebutFaction, heureFinFaction, False))
                                                End If
                                            Else
                                                Exit For
                                            End If
                                        Next i
                                    End If

                                Else
                                    flagLectureModeDurees_JourSansFaction = False
                                End If
                            End If

                        Else
                            logIntervalProfil.AddInterval(New claAppIntervalCalendrier(False, 0, 1440, False))
                        End If

                    End If

                Else
                    dteCurJour = New DateTime(dteCur.Year, dteCur.Month, dteCur.Day)
                    ' A day with no type is fully non-working; its entry may already hold a night
                    ' carry-over from the previous day.
                    If tabProfilJour.TryGetValue(dteCurJour, logIntervalProfil) = False Then
                        logIntervalProfil = New claAppCollectionIntervalCalendrier(dteCurJour)
                        tabProfilJour.Add(dteCurJour, logIntervalProfil)
                    End If
                    If flagLectureModeDurees_JourSansFaction = False Then
                        logIntervalProfil.AddInterval(New claAppIntervalCalendrier(False, 0, 1440, False))
                    End If
                End If

                dteCur = dteCur.AddDays(1)

            End While


        End If


        ' Second pass over every collected day in date order. This can include the day after
        ' p_dteMax when a night shift spilled into it. If claCal.Charger failed, the list is empty
        ' and nothing is written.
        dteCur = New DateTime(p_dteMin.Year, p_dteMin.Month, p_dteMin.Day)
        logIntervalProfil = Nothing
        Dim nIdxInterval As Integer
        Dim intervalSuivant As claAppIntervalCalendrier
        For nIdxDate As Integer = 0 To tabProfilJour.Keys.Count - 1

            dteCur = tabProfilJour.Keys(nIdxDate)
            nIdxInterval = 0
            logIntervalProfil = tabProfilJour.Item(dteCur)
            ' Calcul(False) resolves the day's intervals into IntervalesCalcules. Each non-working
            ' result becomes an absolute interval by adding its minutes to the day's midnight, so
            ' Debut 720 and Fin 780 give noon to 13:00 of that day.
            logIntervalProfil.Calcul(False)
            For i As Integer = 0 To logIntervalProfil.IntervalesCalcules.Count - 1
                intervalSuivant = logIntervalProfil.IntervalesCalcules.Values(i)
                nIdxInterval += 1
                If intervalSuivant.Travailler = False Then
                    calGantt.AddNonWorkInterval(dteCur.AddMinutes(intervalSuivant.Debut), dteCur.AddMinutes(intervalSuivant.Fin))
                End If
            Next i

        Next
        '(Libération)
        calendriers = Nothing
        ' Unloads the calendar manager created for this call; the day-type and week caches passed
        ' in stay with the caller.
        claCal.Decharger()
        tabProfilJour.Clear()
        tabProfilJour = Nothing
        logIntervalProfil = Nothing
    End Sub

    ''' <summary>
    ''' Adds to p_Calendar's IntervalCollection an interval named by the string form of the hash
    ''' code of the calendar name, "-Work_", p_strNom and the ISO text of p_dteCur. Any exception
    ''' from Add is caught and dropped.
    ''' </summary>
    Private Sub addWorkInterval(ByRef p_Calendar As VcCalendar, p_strNomCalendrier As String, p_strNom As String, _
                                p_dteCur As Date, p_DteDebut As Date, p_dteFin As Date)
        Dim nomProfil As String
        Dim xgI As VcInterval

        nomProfil = p_strNomCalendrier & "-Work_" & p_strNom & DateTimeToISO(p_dteCur)
        Try
            xgI = p_Calendar.IntervalCollection.Add(CStr(nomProfil.GetHashCode()))
        Catch ex As Exception
            Dim m As Exception = ex
        End Try

    End Sub

    ''' <summary>
    ''' Forwards p_DteDebut and p_dteFin to p_Calendar.AddNonWorkInterval and catches and drops any
    ''' exception, so a failing interval does not stop the caller.
    ''' </summary>
    Private Sub addNonWorkInterval(ByRef p_Calendar As VcCalendar, p_strNomCalendrier As String, p_strNom As String, _
                              p_dteCur As Date, p_DteDebut As Date, p_dteFin As Date)

        Try
            p_Calendar.AddNonWorkInterval(p_DteDebut, p_dteFin)
        Catch ex As Exception
            Dim m As Exception = ex
        End Try

    End Sub

    ''' <summary>
    ''' Description : Chargement d'un calendrier dans le gantt
    ''' </summary>
    ''' <param name="p_codeCalendrier">Calendrier à charger</param>
    ''' <param name="p_dteMin">Date minimale de chargment du calendrier.</param>
    ''' <param name="p_dteMax">Date maximale de chargement du calendrier</param>
    ''' <param name="p_tabJourType">Ensemble des jours types utilises dans les calendriers</param>
    Private Sub f_Chargement_Calendrier_2(ByRef Calendar As VcCalendar, ByVal p_codeCalendrier As String, _
                                                      ByVal p_dteMin As DateTime, ByVal p_dteMax As DateTime, _
                                                      ByRef p_tabJourType As SortedList(Of String, claAppGestionJour), _
                                                      ByRef p_tabSemaine As SortedList(Of String, claAppGestionSemaine), _
                                                      ByRef p_ListSemaineCalendrier As Dictionary(Of Integer, claAppSemaineCalendrier))

        ' Walks from p_dteMin to p_dteMax in 7-day steps. For each week it resolves the annual,
        ' weekly and exceptional week types, takes the matching profile from the shared hash-keyed
        ' cache or builds it, and switches to a variant when the previous week ends with a night
        ' shift. Consecutive weeks with the same profile form a run, and each run is written as
        ' one workweek from its first week up to the week where the profile changes. Calendar is
        ' ByRef, so a calendar looked up here is also returned to the caller.
        Dim calGantt As VcCalendarCollection = _obj_Gantt.CalendarCollection
        Dim xgWeek As VcWorkweek
        Dim anneeCourante As Short
        Dim flagFactionNuitJ7 As Boolean
        Dim claGestionnaireCalendrier As claAppGestionCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)

        Dim semaineCurrentProfil, semainePrecedentProfil As claAppSemaineCalendrier
        Dim logIntervalProfilDay As claAppCollectionIntervalCalendrier


        Dim claSemainePrecedente As claAppGestionSemaine = Nothing
        Dim claSemaineCourante As claAppGestionSemaine = Nothing
        Dim claSemaineAnnuelle As claAppGestionSemaine = Nothing

        Dim tabProfilJour As SortedList(Of DateTime, claAppCollectionIntervalCalendrier)

        Dim dteDebutSemaine As DateTime
        Dim claJourType As claAppGestionJour

        Dim codeSemaineAnnuelle As String = String.Empty

        Dim isCalendrierBase As Boolean = False
        Dim strSuffix As String = String.Empty

        ' BaseCalendar uses the condensed scale. Its profile keys carry the suffix "-1" on the
        ' annual code, matching the name f_Creation_SemaineType gives such profiles, so base and
        ' resource profiles differ in the codes hashed even when they use the same week types.
        If p_codeCalendrier = "BaseCalendar" Then
            isCalendrierBase = True
            strSuffix = "-1"
        End If

        tabProfilJour = New SortedList(Of DateTime, claAppCollectionIntervalCalendrier)(5000)
        logIntervalProfilDay = Nothing

        claGestionnaireCalendrier.Lecture_Seule = True

        'Récupération du calendrier Genererale dans Xgantt
        If Calendar Is Nothing Then
            Calendar = calGantt.CalendarByName(p_codeCalendrier)
            If Calendar Is Nothing Then Exit Sub
        End If

        'Chargement du calendrier dans le gestionnaire de calendrier
        If claGestionnaireCalendrier.Charger(p_codeCalendrier) = True Then

            Dim firstProfilDate As New DateTime(p_dteMin.Year, p_dteMin.Month, p_dteMin.Day)
            ' -1 matches no calendar year, so the first iteration always selects its year.
            anneeCourante = -1
            flagFactionNuitJ7 = False
            semaineCurrentProfil = Nothing
            Dim codeKey As Integer

            dteDebutSemaine = firstProfilDate
            While (firstProfilDate <= p_dteMax)
                ' When the week's calendar year changes, the pending run is written up to this
                ' week before the new year's annual week type is loaded, so no workweek spans two
                ' calendar years.
                If anneeCourante <> claGestionnaireCalendrier.GetCalendarYear(firstProfilDate) Then

                    If firstProfilDate <> dteDebutSemaine AndAlso Not semaineCurrentProfil Is Nothing Then
                        xgWeek = f_Creation_SemaineXgantt(semaineCurrentProfil, isCalendrierBase)
                        Calendar.AddWorkweek(xgWeek, dteDebutSemaine, firstProfilDate)
                        dteDebutSemaine = firstProfilDate
                    End If

                    anneeCourante = claGestionnaireCalendrier.GetCalendarYear(firstProfilDate)
                    ' A year without a record in Annees is skipped. The walk jumps to the first
                    ' week of the next year and starts a new run there, leaving the skipped weeks
                    ' without a workweek.
                    If claGestionnaireCalendrier.Annees.SetAnneeCourante(anneeCourante) = True Then
                        codeSemaineAnnuelle = claGestionnaireCalendrier.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE
                        claSemaineAnnuelle = f_getSemaineType(p_tabSemaine, codeSemaineAnnuelle)
                    Else
                        firstProfilDate = GetFirstDayOfFirstWeek(anneeCourante + 1)
                        dteDebutSemaine = firstProfilDate
                        Continue While
                    End If
                End If

                'Récupération des semaines types
                claSemaineCourante = Nothing
                claSemainePrecedente = Nothing
                ' Find_Dich positions Semaines.Enregistrement on this week's record. The weekly
                ' type applies only when its flag is set, and the exceptional type likewise;
                ' claSemainePrecedente holds the exceptional week type here, not the previous
                ' week.
                If claGestionnaireCalendrier.Semaines.Find_Dich(firstProfilDate) = True Then
                    If claGestionnaireCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True Then
                        claSemaineCourante = f_getSemaineType(p_tabSemaine, claGestionnaireCalendrier.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO)
                    End If
                    If claGestionnaireCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True Then
                        claSemainePrecedente = f_getSemaineType(p_tabSemaine, claGestionnaireCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE)
                    End If
                End If
                '------------------------------------------------------------------------

                'Creation de la semaine type pour cette semaine définie
                Dim codeSemaineHebdo As String = String.Empty
                Dim codeSemaineExcept As String = String.Empty

                If Not claSemaineCourante Is Nothing Then
                    codeSemaineHebdo = claSemaineCourante.Code_Semaine_Type
                End If
                If Not claSemainePrecedente Is Nothing Then
                    codeSemaineExcept = claSemainePrecedente.Code_Semaine_Type
                End If

                ' Key of this week's plain profile: the annual code with its suffix, the weekly
                ' and exceptional codes (empty when absent), and an empty fourth part.
                ' semainePrecedentProfil receives this week's profile despite its name.
                codeKey = claAppSemaineCalendrier.GetHash(claSemaineAnnuelle.Code_Semaine_Type & strSuffix, codeSemaineHebdo, codeSemaineExcept, String.Empty)
                semainePrecedentProfil = Nothing
                ' On a cache miss, the profile is built and stored under its own Hash, which later
                ' lookups with the same codes find only if it equals the key from GetHash. It is
                ' then computed; a Calcul failure is shown in a message box and the profile stays
                ' cached.
                If p_ListSemaineCalendrier.TryGetValue(codeKey, semainePrecedentProfil) = False Then
                    semainePrecedentProfil = f_Creation_SemaineType(claSemaineAnnuelle, claSemaineCourante, claSemainePrecedente, p_tabJourType, isCalendrierBase)
                    p_ListSemaineCalendrier.Add(semainePrecedentProfil.Hash, semainePrecedentProfil)
                    Try
                        semainePrecedentProfil.Calcul(isCalendrierBase)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try

                End If

                'calcul de l'egalite entre les jour7 sur les profil week7(courant) et week1(precedent)
                Dim codeKeySemainePrecedentJ7 As Integer
                ' Rebuilds the plain key of the previous week's profile from its codes with an
                ' empty fourth part, even when that profile was itself a night carry-over variant.
                If Not semaineCurrentProfil Is Nothing Then
                    codeKeySemainePrecedentJ7 = claAppSemaineCalendrier.GetHash(semaineCurrentProfil.CodeSemaineAnnuelle & strSuffix, semaineCurrentProfil.CodeSemaineHebdo, semaineCurrentProfil.CodeSemaineExceptionnell, String.Empty)
                End If

                ' When the previous week's profile has a night shift on its seventh day, this week
                ' needs a variant that carries that night into its first day. The seventh day's
                ' type is added to the day-type cache if missing; a failed Charger is ignored and
                ' the object is still cached.
                If Not semaineCurrentProfil Is Nothing AndAlso semaineCurrentProfil.FlagFactionNuitJ7 Then
                    'si le meme profil existe (ecart vide) la nuit j7 est géré, sinon elle doit etre écrite
                    'Je regénere une variante du profil sur w0 de la semaine courante

                    If Not p_tabJourType.ContainsKey(semaineCurrentProfil.CodeJourJ7) Then
                        claJourType = New claAppGestionJour(_oBag, _oPlanning)
                        claJourType.Lecture_Seule = True
                        If claJourType.Charger(semaineCurrentProfil.CodeJourJ7) = False Then
                        End If
                        p_tabJourType.Add(semaineCurrentProfil.CodeJourJ7, claJourType)
                    Else
                        claJourType = p_tabJourType.Item(semaineCurrentProfil.CodeJourJ7)
                    End If

                    Dim codeKeyNewSemaineProfil As Integer
                    ' The variant key uses the previous week's plain key as its fourth part. Each
                    ' pairing of this week's codes with a previous plain profile is therefore
                    ' reported, computed and cached once, with CodeSemainePrecedente recording
                    ' that plain key.
                    codeKeyNewSemaineProfil = claAppSemaineCalendrier.GetHash(claSemaineAnnuelle.Code_Semaine_Type & strSuffix, codeSemaineHebdo, codeSemaineExcept, CStr(codeKeySemainePrecedentJ7))
                    If Not p_ListSemaineCalendrier.ContainsKey(codeKeyNewSemaineProfil) Then
                        Dim semaineProfil As claAppSemaineCalendrier
                        semaineProfil = semainePrecedentProfil.Copy()
                        semaineProfil.ReportFactionNuitPrecedente(claJourType)

                        semaineProfil.CodeSemainePrecedente = CStr(codeKeySemainePrecedentJ7)
                        semaineProfil.Calcul(isCalendrierBase)
                        p_ListSemaineCalendrier.Add(semaineProfil.Hash, semaineProfil)
                        semainePrecedentProfil = semaineProfil

                    Else
                        semainePrecedentProfil = p_ListSemaineCalendrier.Item(codeKeyNewSemaineProfil)
                    End If
                    ' When the previous plain key differs from the variant's hash, the current run
                    ' is written up to this week and a new run starts here. The run start then
                    ' equals this week, so the check below writes nothing twice.
                    If firstProfilDate <> dteDebutSemaine AndAlso Not semaineCurrentProfil Is Nothing AndAlso codeKeySemainePrecedentJ7 <> semainePrecedentProfil.Hash Then
                        xgWeek = f_Creation_SemaineXgantt(semaineCurrentProfil, isCalendrierBase)
                        Calendar.AddWorkweek(xgWeek, dteDebutSemaine, firstProfilDate)
                        dteDebutSemaine = firstProfilDate
                    End If

                End If

                ' Weeks with the same profile hash are merged: for weeks A, A, B, one workweek for
                ' A runs from the first week up to the start of the third, and B's run starts
                ' there. On the first iteration nothing is pending, so the profile is only
                ' adopted.
                If Not semaineCurrentProfil Is Nothing AndAlso semaineCurrentProfil.Hash <> semainePrecedentProfil.Hash Then
                    If dteDebutSemaine <> firstProfilDate Then
                        xgWeek = f_Creation_SemaineXgantt(semaineCurrentProfil, isCalendrierBase)
                        Calendar.AddWorkweek(xgWeek, dteDebutSemaine, firstProfilDate)
                    End If
                    semaineCurrentProfil = semainePrecedentProfil
                    flagFactionNuitJ7 = semaineCurrentProfil.FlagFactionNuitJ7
                    dteDebutSemaine = firstProfilDate
                Else
                    semaineCurrentProfil = semainePrecedentProfil
                End If

                ' Steps one week at a time; p_dteMax is inclusive, so the last week processed
                ' starts on or before it.
                firstProfilDate = firstProfilDate.AddDays(7)

            End While
            ' Writes the last pending run, ending at the first date past p_dteMax reached by the
            ' walk.
            If firstProfilDate <> dteDebutSemaine AndAlso Not semaineCurrentProfil Is Nothing Then
                xgWeek = f_Creation_SemaineXgantt(semaineCurrentProfil, isCalendrierBase)
                Calendar.AddWorkweek(xgWeek, dteDebutSemaine, firstProfilDate)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recuperer une semaine type.
    ''' </summary>
    ''' <param name="p_tabSemaine">Distionnaire des semaines types</param>
    ''' <param name="p_strCodeSemaine">Code de la semaine type</param>
    ''' <returns>Semaine type ou rien</returns>
    Private Function f_getSemaineType(ByRef p_tabSemaine As SortedList(Of String, claAppGestionSemaine), ByVal p_strCodeSemaine As String) As claAppGestionSemaine
        ' A blank or whitespace-only code returns Nothing without touching the cache. Otherwise
        ' the week type comes from the shared cache or is loaded read-only and cached. A failed
        ' load throws, which aborts the calendar load.
        Dim claSemaine As claAppGestionSemaine

        claSemaine = Nothing
        If p_strCodeSemaine.Trim.Length = 0 Then
            Return claSemaine
        End If
        If p_tabSemaine.TryGetValue(p_strCodeSemaine, claSemaine) = False Then

            claSemaine = New claAppGestionSemaine(_oBag, _oPlanning)
            claSemaine.Lecture_Seule = True
            If claSemaine.Charger(p_strCodeSemaine) = False Then
                Throw New Exception("Internal error while loading standard week : " & p_strCodeSemaine)
            End If
            p_tabSemaine.Add(p_strCodeSemaine, claSemaine)
        End If

        Return claSemaine
    End Function

    ''' <summary>
    ''' Builds a week profile day by day from Monday to Sunday. The exceptional week wins for a day
    ''' it defines, unless the scale is condensed. Otherwise an existing weekly week decides alone,
    ''' using JT_NT for undefined days, and only without a weekly week does the annual week decide,
    ''' also defaulting to JT_NT. Example: the exceptional week defines Monday and the weekly week
    ''' defines Monday to Friday; Monday comes from the exceptional week, Tuesday to Friday from the
    ''' weekly week, and the weekend is JT_NT even if the annual week defines it.
    ''' </summary>
    Private Function f_Creation_SemaineType(ByRef p_claSemaineAnnuelle As claAppGestionSemaine, _
                                            ByRef p_claSemaineHebdo As claAppGestionSemaine, _
                                            ByRef p_claSemaineExcep As claAppGestionSemaine, _
                                            ByRef w_tabJourType As SortedList(Of String, claAppGestionJour), _
                                           ByVal p_blnEchelleTemps As Boolean) As claAppSemaineCalendrier
        Dim strCodeJourType As String = String.Empty
        Dim isNonTravaille As Boolean = False

        Dim jourOrdo As claAppGestionJour = Nothing


        Dim codeSemaineHebdo As String = String.Empty
        Dim codeSemaineExcept As String = String.Empty
        If Not p_claSemaineHebdo Is Nothing Then
            codeSemaineHebdo = p_claSemaineHebdo.Code_Semaine_Type
        End If
        If Not p_claSemaineExcep Is Nothing Then
            codeSemaineExcept = p_claSemaineExcep.Code_Semaine_Type
        End If

        Dim strSuffix As String = String.Empty

        ' The condensed scale (p_blnEchelleTemps, True for BaseCalendar) adds "-1" to the annual
        ' code, matching the cache key built by f_Chargement_Calendrier_2, and marks the profile
        ' with EstEchelleCondensee.
        If p_blnEchelleTemps = True Then
            strSuffix = "-1"
        End If
        'Creation du profil
        Dim semProfil As claAppSemaineCalendrier = _
            New claAppSemaineCalendrier(p_claSemaineAnnuelle.Code_Semaine_Type & strSuffix, codeSemaineHebdo, codeSemaineExcept)

        If p_blnEchelleTemps = True Then
            semProfil.EstEchelleCondensee()
        End If

        For i As Short = eJOUR.LUNDI_id To eJOUR.DIMANCHE_id

            strCodeJourType = String.Empty
            isNonTravaille = False

            Dim isSemaineTrouvee As Boolean = False

            'Regle 1: Semaine Exceptionnelle ('Non-applicable' à l'échelle condensé)
            If Not p_claSemaineExcep Is Nothing AndAlso p_blnEchelleTemps = False Then
                If p_claSemaineExcep.Est_Jour_Definit(i, strCodeJourType, isNonTravaille) = True Then
                    'Semaine Exceptionnelle trouvé.
                    isSemaineTrouvee = True
                End If
            End If

            'Regle 2: Semaine Type
            If isSemaineTrouvee = False Then
                strCodeJourType = String.Empty
                isNonTravaille = False

                If Not p_claSemaineHebdo Is Nothing Then
                    If p_claSemaineHebdo.Est_Jour_Definit(i, strCodeJourType, isNonTravaille) = False Then
                        strCodeJourType = "JT_NT"
                        isNonTravaille = True
                    End If
                    isSemaineTrouvee = True
                End If
            End If

            'Regle 3 : Semaine Type Annuelle
            If Not p_claSemaineAnnuelle Is Nothing AndAlso isSemaineTrouvee = False Then

                strCodeJourType = String.Empty
                isNonTravaille = False

                If p_claSemaineAnnuelle.Est_Jour_Definit(i, strCodeJourType, isNonTravaille) = False Then
                    strCodeJourType = "JT_NT"
                    isNonTravaille = True
                End If

            End If

            ' A day type missing from the shared cache is loaded read-only and cached whatever
            ' Charger returns, so every day of the profile gets a day object.
            If w_tabJourType.TryGetValue(strCodeJourType, jourOrdo) = False Then
                jourOrdo = New claAppGestionJour(_oBag, _oPlanning)
                jourOrdo.Lecture_Seule = True
                jourOrdo.Charger(strCodeJourType)
                w_tabJourType.Add(strCodeJourType, jourOrdo)
            End If

            semProfil.SetJour(i, jourOrdo)

        Next i

        Return semProfil


    End Function

#End Region ' Création des calendriers

#End Region


#End Region 'Application de l'ordonancement

End Class
