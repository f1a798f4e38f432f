' Fills the Gantt chart's scheduling objects from planning data. It builds XGantt workweeks and
' workdays from a calendar week. For a task row it writes dates, marker positions, marker colours,
' left-side labels, line texts and bar colours, either into a VcNode's data fields or into an
' object array. Most Node_ setters come as a VcNode overload plus an array overload that mirrors
' it. The setters share the form's _oPlanning, _oAppDonnee and _oFormStatus, and the date setters
' also widen the chart's time scale as a side effect.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppData


Partial Public Class frmGantt
    Inherits frmMDIRoot

#Region " DEFINITION DES VARIABLES PROTEGEES "

#End Region

#Region " DEFINITION DES VARIABLES PRIVEES "

#End Region

#Region " DEFINITION DES FONCTIONS ET PROCEDURES PRIVEES "

    '---------------------------------------------------------------------------------------
    ' Procedure : f_Creation_SemaineXgantt
    ' DateTime  : 20/03/2009 17:05
    ' Purpose   : Creation d'un calendrier (Semaine) dans Xgantt
    ' Return    :
    '---------------------------------------------------------------------------------------
    '
    Private Function f_Creation_SemaineXgantt(ByRef p_SemaineCalendrier As AppLayer.claAppSemaineCalendrier, ByVal p_blnEchelleTemps As Boolean) As NETRONIC.XGantt.VcWorkweek
        ' Returns the XGantt workweek named after p_SemaineCalendrier.Hash, creating it on the
        ' first call for that hash. Later calls with the same hash get the existing workweek back
        ' unchanged, so it is never rebuilt from changed intervals. On creation, each of the seven
        ' days is mapped to an XGantt workday and attached to its weekday. When p_blnEchelleTemps
        ' is True, pause intervals are left out of new workdays.
        Dim blnJourCree As Boolean = False
        Dim lngMapIdx As Integer
        Dim oIntervalCalcule As claAppIntervalCalendrier
        Dim RetWorkWeek As NETRONIC.XGantt.VcWorkweek

        'On vérifie si le calendrier est déjà cree, si c'est le cas pas la peine de le créer a nouveau
        RetWorkWeek = Me._WorkWeekCollection.WorkweekByName(p_SemaineCalendrier.Hash.ToString())

        If RetWorkWeek Is Nothing Then
            'la semaine n'existe pas 
            RetWorkWeek = Me._WorkWeekCollection.CreateWorkweek(p_SemaineCalendrier.Hash.ToString())
        Else
            ' The workweek and its days were filled on an earlier call, so running the day loop
            ' again would attach the workdays a second time.
            Return RetWorkWeek
        End If

        ' IdxJour runs from 1 for Monday to 7 for Sunday, as the Select Case below maps them.
        For IdxJour As Int16 = 1 To 7

            'Création d'un Workday par jour de semaine
            '-> Le workday existe-t il dans xgantt ?
            '   Si oui , on recupere l'existant
            '   Si non -> creation d'un nouveau workday

            Dim WorkDay As NETRONIC.XGantt.VcWorkday
            ' Reset for each day so that intervals are loaded only into a workday created in this
            ' pass.
            blnJourCree = False

            ' A day with no Code cannot be shared with other weeks, so its workday is named from
            ' the week hash and the day number, e.g. hash 42 and day 3 give "42-3". This branch
            ' always creates a new workday.
            If p_SemaineCalendrier.GetJour(IdxJour).Code = String.Empty Then
                'Comme dans ce cas , le code du workday ne juste pas la peine de faire une recherhce 
                ' d'un workday d'idenrique , un workday va toujoours etre ajouté

                WorkDay = Me._WorkDayCollection.CreateWorkday(p_SemaineCalendrier.Hash.ToString() & "-" & IdxJour.ToString())

                blnJourCree = True
            Else

                ' Days with a Code share one XGantt workday across every week that uses that code.
                ' A workday found here keeps the intervals loaded when it was first created, and
                ' nothing is added to it.
                WorkDay = Me._WorkDayCollection.WorkdayByName(p_SemaineCalendrier.GetJour(IdxJour).Code)

                If WorkDay Is Nothing Then
                    WorkDay = Me._WorkDayCollection.CreateWorkday(p_SemaineCalendrier.GetJour(IdxJour).Code)
                    blnJourCree = True
                End If

            End If

            ' Loading intervals only into a new workday keeps shared workdays from collecting the
            ' same intervals twice.
            If blnJourCree = True Then
                '5.2 parcours des intervals calculés par appliction de la discrétion sur les interval calendrier
                'chargement du Workday avec les Intervals calculés 

                For idx As Integer = 0 To p_SemaineCalendrier.GetJour(IdxJour).IntervalesCalcules.Count - 1
                    oIntervalCalcule = p_SemaineCalendrier.GetJour(IdxJour).IntervalesCalcules.Values(idx)
                    lngMapIdx = lngMapIdx + 1

                    ' With the time-scale option on, pause intervals are skipped; the existing
                    ' comment says they could block marker construction.
                    If p_blnEchelleTemps Then
                        If Not oIntervalCalcule.EstPause Then
                            'les intervals de production sont ajouté
                            'sauf si la discretion devient svan influence

                        Else
                            'les pauses ne sont pas ajoutée car elle risque de bloquer la construction des marqueurs
                            Continue For
                        End If
                    End If

                    ' Debut and Fin are minutes from midnight added to a fixed base day, so only
                    ' the time of day matters: Debut 480 and Fin 720 give 08:00 to 12:00.
                    ' Travailler chooses a working or a non-working interval.
                    If oIntervalCalcule.Travailler Then
                        WorkDay.AddWorkInterval(New Date(1899, 12, 31).AddMinutes(oIntervalCalcule.Debut), New Date(1899, 12, 31).AddMinutes(oIntervalCalcule.Fin))

                    Else
                        WorkDay.AddNonWorkInterval(New Date(1899, 12, 31).AddMinutes(oIntervalCalcule.Debut), New Date(1899, 12, 31).AddMinutes(oIntervalCalcule.Fin))
                    End If

                Next
            End If

            'Affectation du WorkDay à un numero de jour dans la semaine xgantt
            Select Case IdxJour
                Case 1
                    ' The same weekday is passed as start and end, so each workday covers exactly
                    ' one day of the week.
                    RetWorkWeek.AddWorkday(WorkDay, NETRONIC.XGantt.VcWeekday.vcMonday, NETRONIC.XGantt.VcWeekday.vcMonday)
                Case 2
                    RetWorkWeek.AddWorkday(WorkDay, NETRONIC.XGantt.VcWeekday.vcTuesday, NETRONIC.XGantt.VcWeekday.vcTuesday)
                Case 3
                    RetWorkWeek.AddWorkday(WorkDay, NETRONIC.XGantt.VcWeekday.vcWednesday, NETRONIC.XGantt.VcWeekday.vcWednesday)
                Case 4
                    RetWorkWeek.AddWorkday(WorkDay, NETRONIC.XGantt.VcWeekday.vcThursday, NETRONIC.XGantt.VcWeekday.vcThursday)
                Case 5
                    RetWorkWeek.AddWorkday(WorkDay, NETRONIC.XGantt.VcWeekday.vcFriday, NETRONIC.XGantt.VcWeekday.vcFriday)
                Case 6
                    RetWorkWeek.AddWorkday(WorkDay, NETRONIC.XGantt.VcWeekday.vcSaturday, NETRONIC.XGantt.VcWeekday.vcSaturday)
                Case 7
                    RetWorkWeek.AddWorkday(WorkDay, NETRONIC.XGantt.VcWeekday.vcSunday, NETRONIC.XGantt.VcWeekday.vcSunday)

            End Select


        Next

        ' Reached only for a newly created workweek, which now holds all seven days.
        Return RetWorkWeek

    End Function

    ''' <summary>
    ''' Turns a minute count into an "HH:mm" string. For example, 570 gives Int(9.5) = 9 hours and
    ''' 570 Mod 60 = 30 minutes, so "09:30". The MINUTES_24H00 constant returns "00:00" before the
    ''' formula runs. Hours are not wrapped, so 1500 gives "25:00".
    ''' </summary>
    Private Function to_xgantt_date(ByVal p_intMinutes As Integer) As String

        Dim Dte_retour As Date = Date.MinValue

        If p_intMinutes = Constantes.MINUTES_24H00 Then
            Return "00:00"
        End If

        Dte_retour.AddMinutes(p_intMinutes)

        Dim strRetour As String = Format(Int(p_intMinutes / 60), "00") & ":" & Format((p_intMinutes Mod 60), "00")

        Return strRetour

    End Function

    ''' <summary>
    ''' Writes the row's transition start as the bar start, its task start as the start constraint,
    ''' its end, and its planned and increased durations into the node. It also widens the chart's
    ''' time scale when the task falls outside it. Widening happens only for dates inside the active
    ''' display's horizon, so a task before DateDebutHorizon or after DateFinHorizon never stretches
    ''' the scale.
    ''' </summary>
    Protected Sub Node_SetDates(ByRef p_Node As NETRONIC.XGantt.VcNode, ByRef p_rowTache As dsTache.TACHERow)
        p_Node.DataField(eVCHierarchyCol.StartTime) = p_rowTache.DATE_DEBUT_TRANSITION
        p_Node.DataField(eVCHierarchyCol.StartTimeConstraint) = p_rowTache.DATE_DEBUT_TACHE
        'Si la date de la tache s'affiche avant le debut de l'echelle de temps, on elargi l'echelle
        If _oFormStatus.AffichageActif.DateDebutHorizon <= p_rowTache.DATE_DEBUT_TRANSITION AndAlso _obj_Gantt.TimeScaleStart > p_rowTache.DATE_DEBUT_TRANSITION Then
            ' The new start sits a week before the transition start as a margin: a transition two
            ' days before the current scale start moves the start back by nine days.
            _obj_Gantt.TimeScaleStart = p_rowTache.DATE_DEBUT_TRANSITION.AddDays(-7)
        End If

        p_Node.DataField(eVCHierarchyCol.EndTime) = p_rowTache.DATE_FIN_TACHE
        'Si la date de la tache s'affiche apres la fin de l'echelle de temps, on elargi l'echelle
        If _oFormStatus.AffichageActif.DateFinHorizon >= p_rowTache.DATE_FIN_TACHE AndAlso _obj_Gantt.TimeScaleEnd < p_rowTache.DATE_FIN_TACHE Then
            ' The end gets the same margin: the scale end becomes seven days after the task end.
            _obj_Gantt.TimeScaleEnd = p_rowTache.DATE_FIN_TACHE.AddDays(7)
        End If

        ' Duration takes the planned duration and TwinDuration the increased planned duration of
        ' the row.
        p_Node.DataField(eVCHierarchyCol.Duration) = p_rowTache.DUREE_TACHE_PLANIFIEE
        p_Node.DataField(eVCHierarchyCol.TwinDuration) = p_rowTache.DUREE_TACHE_PLANIFIEE_MAJOREE

    End Sub

    '   Ajouté le 21/12/09

    Protected Sub Node_SetDates(ByRef p_tab_Node() As Object, ByRef p_rowTache As dsTache.TACHERow)
        ' Array counterpart of the VcNode overload above, filling the same eVCHierarchyCol
        ' positions. Its horizon tests compare DATE_DEBUT_TACHE against both horizon bounds, while
        ' the scale is still moved from DATE_DEBUT_TRANSITION and DATE_FIN_TACHE.
        p_tab_Node(eVCHierarchyCol.StartTime) = p_rowTache.DATE_DEBUT_TRANSITION
        p_tab_Node(eVCHierarchyCol.StartTimeConstraint) = p_rowTache.DATE_DEBUT_TACHE
        'Si la date de la tache s'affiche avant le debut de l'echelle de temps, on elargi l'echelle
        If _oFormStatus.AffichageActif.DateDebutHorizon <= p_rowTache.DATE_DEBUT_TACHE AndAlso _obj_Gantt.TimeScaleStart > p_rowTache.DATE_DEBUT_TRANSITION Then
            _obj_Gantt.TimeScaleStart = p_rowTache.DATE_DEBUT_TRANSITION.AddDays(-7)
        End If
        p_tab_Node(eVCHierarchyCol.EndTime) = p_rowTache.DATE_FIN_TACHE
        p_tab_Node(eVCHierarchyCol.Duration) = p_rowTache.DUREE_TACHE_PLANIFIEE
        p_tab_Node(eVCHierarchyCol.TwinDuration) = p_rowTache.DUREE_TACHE_PLANIFIEE_MAJOREE
        'Si la date de la tache s'affiche apres la fin de l'echelle de temps, on elargi l'echelle
        If _oFormStatus.AffichageActif.DateFinHorizon >= p_rowTache.DATE_DEBUT_TACHE AndAlso _obj_Gantt.TimeScaleEnd < p_rowTache.DATE_FIN_TACHE Then
            _obj_Gantt.TimeScaleEnd = p_rowTache.DATE_FIN_TACHE.AddDays(7)
        End If
    End Sub

    ''' <summary>
    ''' Places the five dated markers of a task bar: the first four at one to four marker lengths
    ''' after the task start, the fifth just before the task end. The length is the planned duration
    ''' split by _Nb_MarqueursH_Visibles when the whole marker set (_Largeur_Ensemble_MarqueursH) is
    ''' wider than the task. Otherwise it is the registry value for horizontal marker duration.
    ''' Every offset goes through Chrono.Calendrier_AddDuration, so it is counted on the task's
    ''' calendar.
    ''' </summary>
    Protected Sub Node_SetTailleMarqueurs(ByRef p_Node As NETRONIC.XGantt.VcNode, ByRef p_rowTache As dsTache.TACHERow)

        Dim LongeurMinimaleTacheNonCoupee As Integer
        Dim DureeMarqueursH As Integer = 0

        If _Largeur_Ensemble_MarqueursH > p_rowTache.DUREE_TACHE_PLANIFIEE Then
            ' Integer division: a planned duration of 10 with 4 visible markers gives 2, and the
            ' remainder is dropped. _Nb_MarqueursH_Visibles must be non-zero on this path, because
            ' integer division by zero throws.
            DureeMarqueursH = p_rowTache.DUREE_TACHE_PLANIFIEE \ _Nb_MarqueursH_Visibles
        Else
            ' When the task is at least as long as the marker set, every marker keeps the fixed
            ' registry length.
            DureeMarqueursH = CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Affichage_Gantt, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.Duree_Marqueurs_Horizontaux))
        End If

        Dim CodeCalend As String

        ' Tasks still to plan use "BaseCalendar", the same code Node_SetProjection writes into
        ' CodeCalendar, so the markers and the bar follow one calendar.
        If p_rowTache.FLAG_TACHE_A_PLANIFIER Then
            CodeCalend = "BaseCalendar"
        Else
            CodeCalend = p_rowTache.SUP_COD_CALENDRIER
        End If

        p_Node.DataField(eVCHierarchyCol.FirstMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_DEBUT_TACHE, DureeMarqueursH, CodeCalend)
        p_Node.DataField(eVCHierarchyCol.SecondMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_DEBUT_TACHE, DureeMarqueursH * 2, CodeCalend)
        p_Node.DataField(eVCHierarchyCol.ThirdMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_DEBUT_TACHE, DureeMarqueursH * 3, CodeCalend)
        p_Node.DataField(eVCHierarchyCol.FourthMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_DEBUT_TACHE, DureeMarqueursH * 4, CodeCalend)

        ' This is stored before the cap below, so the first marker length can be longer than the
        ' length used for the end marker.
        p_Node.DataField(eVCHierarchyCol.DurationFirstMarker) = DureeMarqueursH

        ' The end marker length is capped at the planned duration minus 2. For example, a duration
        ' of 10 with a registry length of 12 gives 8, and the fifth marker is placed 9 units
        ' before the task end.
        LongeurMinimaleTacheNonCoupee = CInt(p_rowTache.DUREE_TACHE_PLANIFIEE - 2)
        If DureeMarqueursH > LongeurMinimaleTacheNonCoupee Then DureeMarqueursH = LongeurMinimaleTacheNonCoupee

        p_Node.DataField(eVCHierarchyCol.FifthMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_FIN_TACHE, -DureeMarqueursH - 1, CodeCalend)
        p_Node.DataField(eVCHierarchyCol.DurationSecondMarker) = DureeMarqueursH

    End Sub

    '  Ajouté le 21/12/09

    Protected Sub Node_SetTailleMarqueurs(ByRef p_tab_Node() As Object, ByRef p_rowTache As dsTache.TACHERow)

        ' Array counterpart of the VcNode overload above, with the same computation and order:
        ' DurationFirstMarker is written before the cap and DurationSecondMarker after it.
        Dim LongeurMinimaleTacheNonCoupee As Integer
        Dim DureeMarqueursH As Integer = 0
        If _Largeur_Ensemble_MarqueursH > p_rowTache.DUREE_TACHE_PLANIFIEE Then
            DureeMarqueursH = p_rowTache.DUREE_TACHE_PLANIFIEE \ _Nb_MarqueursH_Visibles
        Else
            DureeMarqueursH = CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Affichage_Gantt, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.Duree_Marqueurs_Horizontaux))
        End If
        Dim CodeCalend As String
        If p_rowTache.FLAG_TACHE_A_PLANIFIER Then
            CodeCalend = "BaseCalendar"
        Else
            CodeCalend = p_rowTache.SUP_COD_CALENDRIER
        End If
        p_tab_Node(eVCHierarchyCol.FirstMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_DEBUT_TACHE, DureeMarqueursH, CodeCalend)
        p_tab_Node(eVCHierarchyCol.SecondMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_DEBUT_TACHE, DureeMarqueursH * 2, CodeCalend)
        p_tab_Node(eVCHierarchyCol.ThirdMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_DEBUT_TACHE, DureeMarqueursH * 3, CodeCalend)
        p_tab_Node(eVCHierarchyCol.FourthMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_DEBUT_TACHE, DureeMarqueursH * 4, CodeCalend)

        p_tab_Node(eVCHierarchyCol.DurationFirstMarker) = DureeMarqueursH

        LongeurMinimaleTacheNonCoupee = CInt(p_rowTache.DUREE_TACHE_PLANIFIEE - 2)
        If DureeMarqueursH > LongeurMinimaleTacheNonCoupee Then DureeMarqueursH = LongeurMinimaleTacheNonCoupee
        p_tab_Node(eVCHierarchyCol.FifthMarkerDate) = _oPlanning.Chrono.Calendrier_AddDuration(p_rowTache.DATE_FIN_TACHE, -DureeMarqueursH - 1, CodeCalend)
        p_tab_Node(eVCHierarchyCol.DurationSecondMarker) = DureeMarqueursH
    End Sub

    ''' <summary>
    ''' Copies the ten marker fill colours and images for the task from
    ''' GetCouleursMotifsMarqueurs_ByIdTache, where row idx holds the colour in column 0 and the
    ''' image in column 1. Fields are written at FirstMarkerFillColor + idx and FirstMarkerImage +
    ''' idx, so those ten columns must stay consecutive in eVCHierarchyCol.
    ''' </summary>
    Public Sub Node_SetMarqueurs(ByRef p_Node As NETRONIC.XGantt.VcNode, ByRef p_rowTache As dsTache.TACHERow)

        Dim Marqueurs_Couleurs(9, 1) As String

        Marqueurs_Couleurs = _oPlanning.GetCouleursMotifsMarqueurs_ByIdTache(p_rowTache.ID_TACHE)

        For idx As Integer = 0 To 9

            ' For a task at 100 percent progress, each marker with a non-zero colour is shown
            ' white, written as the ARGB integer "-1", and a zero colour stays zero. On a finished
            ' task CDbl runs on every colour entry, so each one must parse as a number.
            If p_rowTache.DEGRE_AVANCEMENT = 100 AndAlso CDbl(Marqueurs_Couleurs(idx, 0)) <> 0 Then
                p_Node.DataField(eVCHierarchyCol.FirstMarkerFillColor + idx) = CInt(Color.White.ToArgb).ToString()
            Else
                p_Node.DataField(eVCHierarchyCol.FirstMarkerFillColor + idx) = Marqueurs_Couleurs(idx, 0)
            End If

            ' The image is copied whatever the progress, so a finished task keeps its marker
            ' symbols.
            p_Node.DataField(eVCHierarchyCol.FirstMarkerImage + idx) = Marqueurs_Couleurs(idx, 1)

        Next idx
    End Sub

    '  Ajouté le 21/12/09

    Protected Sub Node_SetMarqueurs(ByRef p_tab_Node() As Object, ByRef p_rowTache As dsTache.TACHERow)

        ' Array counterpart of the VcNode overload above, with the same white rule for finished
        ' tasks.
        Dim Marqueurs_Couleurs(9, 1) As String
        Marqueurs_Couleurs = _oPlanning.GetCouleursMotifsMarqueurs_ByIdTache(p_rowTache.ID_TACHE)
        For idx As Integer = 0 To 9
            If p_rowTache.DEGRE_AVANCEMENT = 100 AndAlso CDbl(Marqueurs_Couleurs(idx, 0)) <> 0 Then
                p_tab_Node(eVCHierarchyCol.FirstMarkerFillColor + idx) = CInt(Color.White.ToArgb).ToString()
            Else
                p_tab_Node(eVCHierarchyCol.FirstMarkerFillColor + idx) = Marqueurs_Couleurs(idx, 0)
            End If
            p_tab_Node(eVCHierarchyCol.FirstMarkerImage + idx) = Marqueurs_Couleurs(idx, 1)
        Next idx
    End Sub

    Protected Sub Node_SetProjection(ByRef p_Node As NETRONIC.XGantt.VcNode, ByRef p_rowTache As dsTache.TACHERow)

        Dim _donnee As New claStrDonnee(Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_TRI)
        ' Each zone key is parsed into a claStrDonnee to pick its formatting. An entity label key
        ' also gets the entity code appended, looked up under "COD_ENTITE_" plus the key's
        ' NumDonnee, so label "L" with code "C" becomes "L [C] ". A blank label gets no code
        ' appended, so empty groups stay empty.
        If _donnee.Element = "ENTITE" AndAlso _donnee.Prefix = "LIB" Then
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn1) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_TRI)
            If Trim(p_Node.DataField(eVCHierarchyCol.LeftSideColumn1)).Length > 0 Then
                p_Node.DataField(eVCHierarchyCol.LeftSideColumn1) &= _
                   " [" & _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, "COD_ENTITE_" & _donnee.NumDonnee) & "] "
            End If
        Else
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn1) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_TRI)
        End If

        '--------------

        _donnee = New claStrDonnee(Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_AFFICHAGE)
        ' The same label and code rule fills column 2 from ZONE_GROUPEMENT_AFFICHAGE, then columns
        ' 3 and 4 from ZONE_PROJECTION_TRI and ZONE_PROJECTION_AFFICHAGE.
        If _donnee.Element = "ENTITE" AndAlso _donnee.Prefix = "LIB" Then
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn2) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_AFFICHAGE)
            If Trim(p_Node.DataField(eVCHierarchyCol.LeftSideColumn2)).Length > 0 Then
                p_Node.DataField(eVCHierarchyCol.LeftSideColumn2) &= _
                   " [" & _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, "COD_ENTITE_" & _donnee.NumDonnee) & "] "
            End If
        Else
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn2) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_AFFICHAGE)
        End If

        '--------------

        _donnee = New claStrDonnee(Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_TRI)
        If _donnee.Element = "ENTITE" AndAlso _donnee.Prefix = "LIB" Then
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn3) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_TRI)
            If Trim(p_Node.DataField(eVCHierarchyCol.LeftSideColumn3)).Length > 0 Then
                p_Node.DataField(eVCHierarchyCol.LeftSideColumn3) &= _
                   " [" & _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, "COD_ENTITE_" & _donnee.NumDonnee) & "] "
            End If
        Else
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn3) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_TRI)
        End If

        '--------------  

        _donnee = New claStrDonnee(Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_AFFICHAGE)
        If _donnee.Element = "ENTITE" AndAlso _donnee.Prefix = "LIB" Then
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn4) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_AFFICHAGE)
            If Trim(p_Node.DataField(eVCHierarchyCol.LeftSideColumn4)).Length > 0 Then
                p_Node.DataField(eVCHierarchyCol.LeftSideColumn4) &= _
                   " [" & _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, "COD_ENTITE_" & _donnee.NumDonnee) & "] "
            End If
        Else
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn4) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_AFFICHAGE)
        End If

        '-------------- FLAG_TACHE_A_PLANIFIER

        If p_rowTache.FLAG_TACHE_A_PLANIFIER = True Then
            ' Tasks still to plan get NonPlanned = 1, a " [*]" mark at the end of columns 3 and 4
            ' (appended after those columns are filled), and "BaseCalendar". Other tasks get
            ' NonPlanned = 0 and their own SUP_COD_CALENDRIER.
            p_Node.DataField(eVCHierarchyCol.NonPlanned) = 1
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn3) &= " [*]"
            p_Node.DataField(eVCHierarchyCol.LeftSideColumn4) &= " [*]"
            p_Node.DataField(eVCHierarchyCol.CodeCalendar) = "BaseCalendar"

        Else
            p_Node.DataField(eVCHierarchyCol.NonPlanned) = 0
            p_Node.DataField(eVCHierarchyCol.CodeCalendar) = p_rowTache.SUP_COD_CALENDRIER
        End If

    End Sub

    '  Ajouté le 21/12/09

    '-------------------------------------------------------------------------

    Protected Sub Node_SetInactif(ByRef p_tab_Node() As Object)
        '
        ' But: remplir les array avec des valeurs 'INACTIF'
        '
        Dim IdxColCouleur As Int32
        ' Sets a node row held as an array to its inactive look. Both enabled flags go to INACTIF.
        p_tab_Node(eVCHierarchyCol.IsActualEnabled) = INACTIF
        p_tab_Node(eVCHierarchyCol.IsPlannedEnabled) = INACTIF
        ' Indexes 17 to 21 hold the five bar colours. A colour equal to eCouleurs.aucune keeps
        ' that value, and every other becomes INACTIF.
        For IdxColCouleur = 0 To 4
            '-- initialiser les couleurs des barres de gantt a INACTIF
            If p_tab_Node(17 + IdxColCouleur) <> eCouleurs.aucune Then
                p_tab_Node(17 + IdxColCouleur) = INACTIF
            End If
        Next
        '--
        '-- initialiser les marqueurs de couleurs blanc et de symboles aux 'code interne' de NETRONIC
        If p_tab_Node(eVCHierarchyCol.FirstMarkerFillColor) <> 0 Then
            ' Each of the ten marker fill colours becomes INACTIF unless it is 0, so markers with
            ' no colour stay without one.
            p_tab_Node(eVCHierarchyCol.FirstMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.SecondMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.SecondMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.ThirdMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.ThirdMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.FourthMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.FourthMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.FifthMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.FifthMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.SixthMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.SixthMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.SeventhMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.SeventhMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.EightMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.EightMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.NinethMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.NinethMarkerFillColor) = INACTIF
        End If
        '--
        If p_tab_Node(eVCHierarchyCol.TenthMarkerFillColor) <> 0 Then
            p_tab_Node(eVCHierarchyCol.TenthMarkerFillColor) = INACTIF
        End If

    End Sub

    ''-----------------------remplir les array au lieu de colonnes node ---------------------

    Protected Sub Node_SetProjection(ByRef p_tab_Node() As Object, ByRef p_rowTache As dsTache.TACHERow)
        '   initialiser _donnee une seule fois
        If _donneeTri Is Nothing Then
            ' The four claStrDonnee objects are parsed on the first call and reused until
            ' _donneeTri is set back to Nothing, so a change to the active display's zones is not
            ' seen before then. This avoids parsing the same zone keys once for every task row.
            _donneeTri = New claStrDonnee(Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_TRI)
            _donneeProTri = New claStrDonnee(Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_TRI)
            _donneeGrp = New claStrDonnee(Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_AFFICHAGE)
            _donneePro = New claStrDonnee(Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_AFFICHAGE)
        End If
        ' Indexes 7 to 10 receive, in order, the grouping sort, grouping display, projection sort
        ' and projection display values, with the same entity code suffix rule as the VcNode
        ' overload.
        If _donneeTri.Element = "ENTITE" AndAlso _donneeTri.Prefix = "LIB" Then
            p_tab_Node(7) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_TRI)
            If Trim(p_tab_Node(7)).Length > 0 Then
                p_tab_Node(7) = _
                    p_tab_Node(7) & _
                    " [" & _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, "COD_ENTITE_" & _donneeTri.NumDonnee) & "] "
            End If
        Else
            p_tab_Node(7) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_TRI)
        End If
        '   LigneGrp
        If _donneeGrp.Element = "ENTITE" AndAlso _donneeGrp.Prefix = "LIB" Then
            p_tab_Node(8) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_AFFICHAGE)
            If Trim(p_tab_Node(8)).Length > 0 Then
                p_tab_Node(8) = _
                    p_tab_Node(8) & _
                    " [" & _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, "COD_ENTITE_" & _donneeGrp.NumDonnee) & "] "
            End If
        Else
            p_tab_Node(8) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_GROUPEMENT_AFFICHAGE)
        End If

        '   LigneProTri 
        If _donneeProTri.Element = "ENTITE" AndAlso _donneeProTri.Prefix = "LIB" Then
            p_tab_Node(9) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_TRI)
            If Trim(p_tab_Node(9)).Length > 0 Then
                p_tab_Node(9) = _
                    p_tab_Node(9) & _
                    " [" & _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, "COD_ENTITE_" & _donneeProTri.NumDonnee) & "] "
            End If
        Else
            p_tab_Node(9) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_TRI)
        End If
        '   LigneProAff
        If _donneePro.Element = "ENTITE" AndAlso _donneePro.Prefix = "LIB" Then
            p_tab_Node(10) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_AFFICHAGE)
            If Trim(p_tab_Node(10)).Length > 0 Then
                p_tab_Node(10) = _
                    p_tab_Node(10) & _
                    " [" & _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, "COD_ENTITE_" & _donneePro.NumDonnee) & "] "
            End If
        Else
            p_tab_Node(10) = _
                _oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me.FormStatus.AffichageActif.Enregistrement.ZONE_PROJECTION_AFFICHAGE)
        End If
        '   FLAG_TACHE_A_PLANIFIER
        If p_rowTache.FLAG_TACHE_A_PLANIFIER = True Then
            ' Unlike the VcNode overload, the " [*]" mark is added only when a display zone's
            ' Element is "RESSOURCE": the grouping display controls indexes 7 and 8, and the
            ' projection display controls 9 and 10.
            p_tab_Node(eVCHierarchyCol.NonPlanned) = 1
            If _donneeGrp.Element = "RESSOURCE" Then
                p_tab_Node(7) = p_tab_Node(7) & " [*]"
                p_tab_Node(8) = p_tab_Node(8) & " [*]"
            End If
            If _donneePro.Element = "RESSOURCE" Then
                p_tab_Node(9) = p_tab_Node(9) & " [*]"
                p_tab_Node(10) = p_tab_Node(10) & " [*]"
            End If
            p_tab_Node(eVCHierarchyCol.CodeCalendar) = "BaseCalendar"
        Else
            p_tab_Node(eVCHierarchyCol.NonPlanned) = 0
            p_tab_Node(eVCHierarchyCol.CodeCalendar) = p_rowTache.SUP_COD_CALENDRIER
        End If
    End Sub

    ''-----------------------remplir les array au lieu de colonnes node ---------------------

    Protected Sub Node_SetLignesEtCouleurs(ByRef p_Node As NETRONIC.XGantt.VcNode, ByRef p_rowTache As dsTache.TACHERow)

        ' Sets the main bar colour, five line texts with their colours, and the side transition
        ' colour on the node. Only a VcNode form exists for this setter.
        Dim _donCouleur As claStrDonnee
        Dim strCouleurBarre As String
        Dim Ligne_Couleurs(4, 1) As String
        Dim strDonnee As String

        strCouleurBarre = p_Node.DataField(eVCHierarchyCol.MainFillColor)

        ' The bar colour is recomputed from the main form's colour choice only when Evidence
        ' exists and is not loading; otherwise the colour already on the node is kept.
        If _frmMain.Evidence IsNot Nothing AndAlso _frmMain.Evidence.Statut <> eStatutEvidence.Chargement Then
            _donCouleur = New claStrDonnee(_frmMain.rcbAffichage_Couleur.Selected_Value)
            strCouleurBarre = fa_Tache_GetCouleur(p_rowTache, _donCouleur)
            p_Node.DataField(eVCHierarchyCol.MainFillColor) = strCouleurBarre
        End If

        ' Chargement_Construire_Lignes_Node returns five rows with the text in column 0 and the
        ' colour in column 1. They are written to Line1 + idx and LineColor1 + idx, so those
        ' columns must stay consecutive.
        Ligne_Couleurs = Chargement_Construire_Lignes_Node(p_rowTache)

        For idxCouleur As Int32 = 0 To 4

            strDonnee = Ligne_Couleurs(idxCouleur, 0)

            p_Node.DataField(eVCHierarchyCol.Line1 + idxCouleur) = strDonnee
            p_Node.DataField(eVCHierarchyCol.LineColor1 + idxCouleur) = Ligne_Couleurs(idxCouleur, 1)
        Next
        ' strCouleurBarre is settled above first, so with transition colouring off the side block
        ' matches the main bar, whether or not it was recomputed.
        If _oFormStatus.AffichageActif.Enregistrement.FLAG_ACTIVE_COULEUR_TRANSITION Then
            p_Node.DataField(eVCHierarchyCol.SideTransitionFillColor) = p_rowTache.COULEUR_TRANSITION
        Else
            p_Node.DataField(eVCHierarchyCol.SideTransitionFillColor) = strCouleurBarre
        End If

    End Sub

#End Region

End Class
