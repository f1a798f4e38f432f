' Builds the Gantt control's calendars from the planning's calendar and resource tables. Yearly
' standard weeks are laid down first, then resource calendars are created, then week-by-week rows
' with per-day exceptions are added. Chargement_Charger_Calendriers_Old empties and rebuilds every
' calendar. f_Chargement_Calendrier_Echelle fills only BaseCalendar and builds missing workweek
' definitions on demand through f_Chargement_Charger_SemainesType. Both depend on named workweeks
' and workdays in the Gantt collections and end by handing the Gantt calendar collection to the
' planning's Chrono object.
Imports CalreVo.CommandLib
Imports CalreVo.Kernel
Imports CalreVo.UserInterface
Imports CalreVo.UserInterface.WindowsControls
Imports DirectPlanning.BusinessLayer
Imports DirectPlanning.BusinessLayer.Chrono
Imports NETRONIC.XGantt
Imports CalreVo.Kernel.Serialization
Imports CalreVo.DataAccessLib
Imports System.Data.SqlClient
Imports CalreVo.DataAccessLib.Providers.MsSqlClient

Partial Public Class frmGantt
    Inherits frmMDIRoot

#Region "Chargement des calendriers"

#Region "Chargement des calendriers avant corrections bug"

    ''' <summary>
    ''' Rebuilds every Gantt calendar in passes whose order matters: clear, yearly weeks, default
    ''' resource calendars, then weekly rows. Weekly rows need their calendar to exist already, so
    ''' they must come after the passes that create calendars. Throws claException when the
    ''' 'WorkWeek' workweek, or a calendar named by a weekly row, cannot be found.
    ''' </summary>
    Private Sub Chargement_Charger_Calendriers_Old()
        Dim l_obj_GanttCalendar As VcCalendar
        Dim l_obj_GanttCalendarCollection As VcCalendarCollection
        Dim dteDebut As DateTime
        Dim dteFin As DateTime

        Dim l_intCompter As Integer = 0

        ' Progress value read at entry, and only when the progress display is visible. It is then
        ' stepped by one per emptied calendar and capped at 90 until the clearing pass ends.
        Dim l_intProgressionInitial As Integer

        ' Shared by every pass below: calendars are looked up and created by name in this one
        ' collection.
        l_obj_GanttCalendarCollection = _obj_Gantt.CalendarCollection


        Dim l_obj_SemaineTypeHebdo As dsCalendrier.SEMAINE_TYPERow
        Dim l_obj_Ressource As DSressource0.RESSOURCERow
        Dim l_obj_SemaineTypeEnCours As dsCalendrier.SEMAINE_TYPERow
        Dim l_arr_Rows As DataRow()

        Dim l_obj_GanttSemaineType As VcWorkweek
        Dim l_obj_GanttJourType As VcWorkday


        Dim l_arr_drwRessources() As DSressource0.RESSOURCERow

        Dim l_obj_GanttWorkdayCollection As VcWorkdayCollection
        Dim l_obj_GanttWorkweekCollection As VcWorkweekCollection

        Dim l_obj_GanttSemaineEnCours As VcWorkweek

        l_obj_GanttWorkweekCollection = _obj_Gantt.WorkweekCollection

        l_obj_GanttWorkdayCollection = _obj_Gantt.WorkdayCollection

        ' The 'WorkWeek' workweek must exist before anything is touched, since new resource
        ' calendars fall back to it; if it is missing, the load aborts before any calendar is
        ' changed.
        l_obj_GanttSemaineEnCours = l_obj_GanttWorkweekCollection.WorkweekByName("WorkWeek")
        If l_obj_GanttSemaineEnCours Is Nothing Then
            Throw New claException("Internal Error : 'WorkWeek' not found", "Xgantt_Charger_Calendriers")
        End If

        If _oBag.Progression.Visible Then
            l_intProgressionInitial = _oBag.Progression.Valeur_Courante1()
        End If

        ' Visits calendars from the last index down to 0, emptying all but BaseCalendar and
        ' refreshing each one.
        For l_intIndex As Integer = l_obj_GanttCalendarCollection.Count - 1 To 0 Step -1
            l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CalendarByIndex(l_intIndex)

            ' BaseCalendar keeps its intervals here; every other calendar is emptied so that the
            ' passes below rebuild it from the tables alone. Only emptied calendars advance the
            ' progress bar.
            If l_obj_GanttCalendar.Name <> "BaseCalendar" Then
                ' Removes intervals by name, going from the last index to 0 so that each removal
                ' leaves the indexes still to be visited unchanged.
                For l_intInterval As Integer = l_obj_GanttCalendar.IntervalCollection.Count - 1 To 0 Step -1
                    l_obj_GanttCalendar.IntervalCollection.Remove(l_obj_GanttCalendar.IntervalCollection.IntervalByIndex(l_intInterval).Name)
                Next l_intInterval

                If _oBag.Progression.Visible Then
                    ' Example: starting at 85 with ten calendars to empty, the value goes 86, 87,
                    ' 88, 89, 90 and then stays at 90 for the remaining five.
                    If l_intProgressionInitial < 90 Then
                        l_intProgressionInitial += 1
                    End If
                    _oBag.Progression.ModifierProgression1(l_intProgressionInitial, _
                        _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2198", "Actualisation des calendriers"))
                End If
            End If


            ' Update runs for every calendar, BaseCalendar included, unless _blnFormulaire_Geler
            ' is set.
            If Not _blnFormulaire_Geler Then
                l_obj_GanttCalendar.Update()
            End If
        Next l_intIndex

        ' Sets the end of the clearing pass at 90, however far the per-calendar steps got.
        If _oBag.Progression.Visible Then
            _oBag.Progression.ModifierProgression1(90, _
                _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2198", "Actualisation des calendriers"))
        End If

        Dim l_obj_SemaineTypeAnnuelle As dsCalendrier.CALENDRIER_ANNEERow
        Dim l_obj_Ressource2 As DSressource0.RESSOURCERow

        ' Yearly rows for all calendars, sorted by calendar code then year, so each calendar
        ' receives its years in ascending order. A calendar named here but absent from the Gantt
        ' is created on the spot.
        l_arr_Rows = CType(Me._oPlanning.dsCalendrier.CALENDRIER_ANNEE, DataTable).Select("", "COD_CALENDRIER,ANNEE", DataViewRowState.CurrentRows)

        For Each l_obj_SemaineTypeAnnuelle In l_arr_Rows

            l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CalendarByName(l_obj_SemaineTypeAnnuelle.COD_CALENDRIER)
            If l_obj_GanttCalendar Is Nothing Then
                l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CreateCalendar(l_obj_SemaineTypeAnnuelle.COD_CALENDRIER)
            End If

            ' The yearly workweek is looked up by the row's COD_SEMAINE_TYPE_ANNUELLE. Unlike
            ' f_Chargement_Calendrier_Echelle, this method does not build a missing workweek
            ' first.
            l_obj_GanttSemaineEnCours = l_obj_GanttWorkweekCollection.WorkweekByName(l_obj_SemaineTypeAnnuelle.COD_SEMAINE_TYPE_ANNUELLE)

            ' The span runs from the first day of the first week of ANNEE to the day before the
            ' first day of the first week of ANNEE + 1. For ANNEE = N, if those dates are D1 and
            ' D2, the span is D1 to D2 minus one day, so consecutive year rows meet without
            ' overlapping.
            dteDebut = DateTimeTools.GetFirstDayOfFirstWeek(l_obj_SemaineTypeAnnuelle.ANNEE)
            dteFin = DateTimeTools.GetFirstDayOfFirstWeek(CShort(l_obj_SemaineTypeAnnuelle.ANNEE + 1)).AddDays(-1)

            l_obj_GanttCalendar.AddWorkweek(l_obj_GanttSemaineEnCours, dteDebut, dteFin)


        Next


        ''''''''''''''''''''''''''''
        ' calendrier ressource - debut
        ''''''''''''''''''''''''''''


        l_arr_Rows = Me._oPlanning.dsRessource.RESSOURCE.Select("", "", DataViewRowState.CurrentRows)

        ' Gives each resource a calendar. A resource whose COD_CALENDRIER had no yearly row gets a
        ' new calendar holding only the default 'WorkWeek' for the current year. Calendars already
        ' created above are left as they are.
        For Each l_obj_Ressource2 In l_arr_Rows
            l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CalendarByName(l_obj_Ressource2.COD_CALENDRIER)
            If l_obj_GanttCalendar Is Nothing Then
                l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CreateCalendar(l_obj_Ressource2.COD_CALENDRIER)

                ' Current-year span, computed like the yearly rows: from the first day of the
                ' first week of Now.Year to the day before that of Now.Year + 1. Dates outside it
                ' get no workweek from this pass.
                dteDebut = DateTimeTools.GetFirstDayOfFirstWeek(CShort(Now.Year))
                dteFin = DateTimeTools.GetFirstDayOfFirstWeek(CShort(Now.Year + 1)).AddDays(-1)
                l_obj_GanttSemaineEnCours = l_obj_GanttWorkweekCollection.WorkweekByName("WorkWeek")
                l_obj_GanttCalendar.AddWorkweek(l_obj_GanttSemaineEnCours, dteDebut, dteFin)
            End If


        Next


        ''''''''''''''''''''''''''''
        ' calendrier ressource - fin
        ''''''''''''''''''''''''''''

        If _oBag.Progression.Visible Then
            ' Progress moves to 95 once the calendars exist and before the weekly rows are
            ' applied.
            _oBag.Progression.ModifierProgression1(95, _
                _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2198", "Actualisation des calendriers"))
        End If


        Dim l_obj_SemaineType As dsCalendrier.CALENDRIER_SEMAINERow

        ' Weekly rows, sorted by calendar then week start, are added after the yearly spans. The
        ' earlier passes create calendars only from yearly rows and resources, so a weekly row
        ' naming any other calendar raises claException.
        l_arr_Rows = CType(Me._oPlanning.dsCalendrier.CALENDRIER_SEMAINE, DataTable).Select("", "COD_CALENDRIER,DATE_DEBUT_SEMAINE", DataViewRowState.CurrentRows)

        For Each l_obj_SemaineType In l_arr_Rows

            l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CalendarByName(l_obj_SemaineType.COD_CALENDRIER)
            If l_obj_GanttCalendar Is Nothing Then
                Throw New claException("Internal Error : calendar not found", "Xgantt_Charger_Calendriers")
            End If

            ' Reset for each row. The weekly standard week is looked up only when
            ' FLAG_SEMAINE_TYPE_HEBDO_ACTIVE is set; otherwise it stays Nothing, which the
            ' branches below use to decide whether a fallback exists.
            l_obj_SemaineTypeEnCours = Nothing
            If l_obj_SemaineType.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE Then
                l_obj_SemaineTypeEnCours = Me._oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_obj_SemaineType.COD_SEMAINE_TYPE_HEBDO)
            End If

            ' Without an exceptional week, the row applies its weekly standard week to the seven
            ' days from DATE_DEBUT_SEMAINE to start + 6. When no weekly standard week is active,
            ' it adds nothing.
            If Not l_obj_SemaineType.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
                If l_obj_SemaineTypeEnCours IsNot Nothing Then
                    l_obj_GanttSemaineEnCours = l_obj_GanttWorkweekCollection.WorkweekByName(l_obj_SemaineType.COD_SEMAINE_TYPE_HEBDO)
                    l_obj_GanttCalendar.AddWorkweek(l_obj_GanttSemaineEnCours, l_obj_SemaineType.DATE_DEBUT_SEMAINE, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6))
                End If
            Else

                ' Exceptional week: each of the seven days J1 to J7 is resolved on its own. The
                ' exceptional week's day wins when its exceptional-hours or day-type flag is set.
                ' Otherwise the weekly standard week's day is used when that week exists and flags
                ' it. Otherwise the day gets a non-working fallback. With no weekly standard week
                ' and no flag on the exceptional day, the day gets nothing.
                l_obj_SemaineTypeHebdo = Me._oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_obj_SemaineType.COD_SEMAINE_EXCEPTIONNELLE)

                ' Day Jn covers DATE_DEBUT_SEMAINE + (n - 1) up to DATE_DEBUT_SEMAINE + n. For J1
                ' that is the start day up to the next day.
                If l_obj_SemaineTypeHebdo.FLAG_J1_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J1_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J1_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J1_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J1_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J1_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1))
                    Else
                        ' The first day falls back to a non-working interval, whereas days J2 to
                        ' J7 fall back to the 'JT_NT' workday.
                        l_obj_GanttCalendar.AddNonWorkInterval(l_obj_SemaineType.DATE_DEBUT_SEMAINE, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1))
                    End If
                End If

                ' Second day, covering start + 1 to start + 2, resolved with the same priority as
                ' J1.
                If l_obj_SemaineTypeHebdo.FLAG_J2_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J2_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J2_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J2_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J2_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J2_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2))
                    Else
                        ' 'JT_NT' is fetched by name from the workday collection, so that workday
                        ' has to be defined there for this fallback.
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2))
                    End If
                End If

                ' Example for J3 with a week starting on day D. If the exceptional week flags J3,
                ' its J3_COD_JOUR_TYPE covers D + 2 to D + 3. Otherwise the weekly standard week's
                ' flagged J3 day type covers that span. Otherwise 'JT_NT' covers it.
                If l_obj_SemaineTypeHebdo.FLAG_J3_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J3_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J3_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J3_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J3_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J3_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3))
                    End If
                End If

                ' Fourth day, covering start + 3 to start + 4.
                If l_obj_SemaineTypeHebdo.FLAG_J4_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J4_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J4_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J4_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J4_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J4_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4))
                    End If
                End If

                ' Fifth day, covering start + 4 to start + 5.
                If l_obj_SemaineTypeHebdo.FLAG_J5_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J5_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J5_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J5_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J5_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J5_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5))
                    End If
                End If

                ' Sixth day, covering start + 5 to start + 6.
                If l_obj_SemaineTypeHebdo.FLAG_J6_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J6_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J6_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J6_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J6_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J6_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6))
                    End If
                End If

                ' The seventh day ends at start + 7, whereas the non-exceptional weekly span above
                ' ends at start + 6.
                If l_obj_SemaineTypeHebdo.FLAG_J7_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J7_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J7_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(7))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J7_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J7_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J7_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(7))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(7))
                    End If
                End If

            End If

        Next

        ' A second resource pass creates any resource calendar still missing by name; a calendar
        ' created here receives no workweek or workday.
        l_arr_drwRessources = Me._oPlanning.dsRessource.RESSOURCE.Select("", "", DataViewRowState.CurrentRows)

        For Each l_obj_Ressource In l_arr_drwRessources
            l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CalendarByName(l_obj_Ressource.COD_CALENDRIER)
            If l_obj_GanttCalendar Is Nothing Then
                l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CreateCalendar(l_obj_Ressource.COD_CALENDRIER)
            End If
        Next

        ' Hands the Gantt calendar collection to the planning's Chrono as the last step, once
        ' every pass has run.
        Me._oPlanning.Chrono.CalendarCollection = _obj_Gantt.CalendarCollection

    End Sub

#End Region

#Region "calcul de la portion du calendrier standard utile a l'echelle en cours"

    ''' <summary>
    ''' Fills only BaseCalendar from its yearly and weekly rows, using the same day-by-day rules as
    ''' the full rebuild. Each missing workweek is built on demand with
    ''' f_Chargement_Charger_SemainesType. It neither empties existing intervals nor calls Update,
    ''' and throws claException if BaseCalendar is absent from the Gantt.
    ''' </summary>
    Private Sub f_Chargement_Calendrier_Echelle(ByVal p_dteMin As Date, ByVal p_dteMax As Date)

        Dim l_obj_GanttCalendar As VcCalendar
        Dim l_obj_GanttCalendarCollection As VcCalendarCollection

        Dim dteDebut As DateTime
        Dim dteFin As DateTime

        Dim l_intProgressionInitial As Integer = 0

        l_obj_GanttCalendarCollection = _obj_Gantt.CalendarCollection


        Dim l_obj_SemaineTypeHebdo As dsCalendrier.SEMAINE_TYPERow


        Dim l_obj_SemaineTypeEnCours As dsCalendrier.SEMAINE_TYPERow
        Dim l_arr_Rows As DataRow()

        Dim l_obj_GanttJourType As VcWorkday


        Dim l_obj_GanttWorkdayCollection As VcWorkdayCollection
        Dim l_obj_GanttWorkweekCollection As VcWorkweekCollection

        Dim l_obj_GanttSemaineEnCours As VcWorkweek

        l_obj_GanttWorkweekCollection = _obj_Gantt.WorkweekCollection

        l_obj_GanttWorkdayCollection = _obj_Gantt.WorkdayCollection

        ' Unlike the full rebuild, this method never creates a calendar; BaseCalendar must already
        ' be in the collection.
        l_obj_GanttCalendar = l_obj_GanttCalendarCollection.CalendarByName("BaseCalendar")
        If l_obj_GanttCalendar Is Nothing Then
            Throw New claException("Internal Error : calendar not found", "Xgantt_Charger_Calendriers")
        End If


        Dim l_obj_SemaineTypeAnnuelle As dsCalendrier.CALENDRIER_ANNEERow


        ' The filter keeps only BaseCalendar's yearly rows, and sorting by year applies them in
        ' ascending order.
        l_arr_Rows = CType(Me._oPlanning.dsCalendrier.CALENDRIER_ANNEE, DataTable).Select("COD_CALENDRIER = 'BaseCalendar'", "COD_CALENDRIER,ANNEE", DataViewRowState.CurrentRows)

        For Each l_obj_SemaineTypeAnnuelle In l_arr_Rows

            l_obj_GanttSemaineEnCours = l_obj_GanttWorkweekCollection.WorkweekByName(l_obj_SemaineTypeAnnuelle.COD_SEMAINE_TYPE_ANNUELLE)
            ' A workweek not yet defined in the Gantt is built by
            ' f_Chargement_Charger_SemainesType and then fetched again by name, so AddWorkweek
            ' receives the newly built definition.
            If l_obj_GanttSemaineEnCours Is Nothing Then
                f_Chargement_Charger_SemainesType(l_obj_SemaineTypeAnnuelle.COD_SEMAINE_TYPE_ANNUELLE)
                l_obj_GanttSemaineEnCours = l_obj_GanttWorkweekCollection.WorkweekByName(l_obj_SemaineTypeAnnuelle.COD_SEMAINE_TYPE_ANNUELLE)
            End If

            ' Same year span as in the full rebuild: from the first day of the first week of ANNEE
            ' to the day before that of ANNEE + 1, so consecutive years meet without overlap.
            dteDebut = DateTimeTools.GetFirstDayOfFirstWeek(l_obj_SemaineTypeAnnuelle.ANNEE)
            dteFin = DateTimeTools.GetFirstDayOfFirstWeek(CShort(l_obj_SemaineTypeAnnuelle.ANNEE + 1)).AddDays(-1)

            l_obj_GanttCalendar.AddWorkweek(l_obj_GanttSemaineEnCours, dteDebut, dteFin)

        Next

        If _oBag.Progression.Visible Then
            ' Progress jumps straight to 95; this method reports no steps between.
            _oBag.Progression.ModifierProgression1(95, _
                _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2198", "Actualisation des calendriers"))
        End If

        Dim l_obj_SemaineType As dsCalendrier.CALENDRIER_SEMAINERow

        ' Only BaseCalendar's weekly rows, sorted by week start, added after its yearly spans.
        l_arr_Rows = CType(Me._oPlanning.dsCalendrier.CALENDRIER_SEMAINE, DataTable).Select("COD_CALENDRIER = 'BaseCalendar'", "COD_CALENDRIER,DATE_DEBUT_SEMAINE", DataViewRowState.CurrentRows)

        For Each l_obj_SemaineType In l_arr_Rows

            ' Reset per row; Nothing means no weekly standard week is active, which removes the
            ' second level of the per-day fallback below.
            l_obj_SemaineTypeEnCours = Nothing
            If l_obj_SemaineType.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE Then
                l_obj_SemaineTypeEnCours = Me._oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_obj_SemaineType.COD_SEMAINE_TYPE_HEBDO)
            End If

            ' Without an exceptional week, the weekly standard week covers start to start + 6, or
            ' nothing is added when none is active.
            If Not l_obj_SemaineType.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
                If l_obj_SemaineTypeEnCours IsNot Nothing Then
                    l_obj_GanttSemaineEnCours = l_obj_GanttWorkweekCollection.WorkweekByName(l_obj_SemaineType.COD_SEMAINE_TYPE_HEBDO)
                    ' Only the weekly standard workweek is built on demand. Workdays looked up for
                    ' exceptional days below are not built and must already exist by name.
                    If l_obj_GanttSemaineEnCours Is Nothing Then
                        f_Chargement_Charger_SemainesType(l_obj_SemaineType.COD_SEMAINE_TYPE_HEBDO)
                        l_obj_GanttSemaineEnCours = l_obj_GanttWorkweekCollection.WorkweekByName(l_obj_SemaineType.COD_SEMAINE_TYPE_HEBDO)
                    End If
                    l_obj_GanttCalendar.AddWorkweek(l_obj_GanttSemaineEnCours, l_obj_SemaineType.DATE_DEBUT_SEMAINE, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6))
                End If
            Else

                ' Exceptional week, resolved per day in the same order as the full rebuild. The
                ' exceptional week's flagged day comes first, then the weekly standard week's
                ' flagged day, then the non-working fallback.
                l_obj_SemaineTypeHebdo = Me._oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_obj_SemaineType.COD_SEMAINE_EXCEPTIONNELLE)

                ' J1 covers DATE_DEBUT_SEMAINE to the next day.
                If l_obj_SemaineTypeHebdo.FLAG_J1_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J1_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J1_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J1_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J1_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J1_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1))
                    Else
                        ' As in the full rebuild, only the first day falls back to a non-working
                        ' interval; J2 to J7 use the 'JT_NT' workday.
                        l_obj_GanttCalendar.AddNonWorkInterval(l_obj_SemaineType.DATE_DEBUT_SEMAINE, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1))
                    End If
                End If

                ' Second day, start + 1 to start + 2.
                If l_obj_SemaineTypeHebdo.FLAG_J2_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J2_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J2_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J2_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J2_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J2_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(1), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2))
                    End If
                End If

                ' Third day, start + 2 to start + 3.
                If l_obj_SemaineTypeHebdo.FLAG_J3_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J3_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J3_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J3_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J3_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J3_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(2), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3))
                    End If
                End If

                ' Fourth day, start + 3 to start + 4.
                If l_obj_SemaineTypeHebdo.FLAG_J4_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J4_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J4_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J4_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J4_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J4_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(3), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4))
                    End If
                End If

                ' Fifth day, start + 4 to start + 5.
                If l_obj_SemaineTypeHebdo.FLAG_J5_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J5_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J5_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J5_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J5_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J5_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(4), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5))
                    End If
                End If

                ' Sixth day, start + 5 to start + 6.
                If l_obj_SemaineTypeHebdo.FLAG_J6_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J6_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J6_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J6_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J6_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J6_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(5), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6))
                    End If
                End If

                ' Seventh day, start + 6 to start + 7.
                If l_obj_SemaineTypeHebdo.FLAG_J7_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeHebdo.FLAG_J7_JOUR_TYPE_ACTIF Then
                    l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeHebdo.J7_COD_JOUR_TYPE)
                    l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(7))
                ElseIf l_obj_SemaineTypeEnCours IsNot Nothing Then
                    If l_obj_SemaineTypeEnCours.FLAG_J7_HORAIRE_EXCEPTIONNEL_ACTIF OrElse l_obj_SemaineTypeEnCours.FLAG_J7_JOUR_TYPE_ACTIF Then
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName(l_obj_SemaineTypeEnCours.J7_COD_JOUR_TYPE)
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(7))
                    Else
                        l_obj_GanttJourType = l_obj_GanttWorkdayCollection.WorkdayByName("JT_NT")
                        l_obj_GanttCalendar.AddWorkday(l_obj_GanttJourType, l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(6), l_obj_SemaineType.DATE_DEBUT_SEMAINE.AddDays(7))
                    End If
                End If

            End If

        Next

        ' Hands the Gantt calendar collection to the planning's Chrono after BaseCalendar has been
        ' filled.
        Me._oPlanning.Chrono.CalendarCollection = _obj_Gantt.CalendarCollection


    End Sub


#End Region

#End Region

End Class
