' Builds the calendar and display setup of the Gantt form from the planning data. Display loading
' copies layer and colour settings from the active display record into form arrays. It also finds
' the highest horizontal marker that is shown, which sets the total marker label width. Calendar
' loading gets or creates workdays and workweeks by name in the Gantt collections, from fixed
' defaults or from JOUR_TYPE, JOUR_TYPE_OLD and SEMAINE_TYPE rows. "WorkDay" and "NonWorkDay" must
' be created first, because the week loaders exit early when either one is missing.
Imports VSOrdo3.PL
Imports VSOrdo3.VS.TYPE
Imports VSOrdo3.VS.DP
Imports VSOrdo3.DA
Imports VSOrdo3.WE.DP
Imports VSOrdo3.WE.VS
Imports VSCtl10
Imports VSData10
Imports VSKernel10
Imports NETRONIC.XGantt
Imports ToolsCS

Partial Public Class frmGantt

    Inherits DirectPlanning.WinLayer.frmMDIRoot

    ''' <summary>
    ''' Configuration des éléments du sysRegistre relatifs à l'affichage
    ''' </summary>
    Private Sub Chargement_Memoriser_Mode_Affichage()
        ' Marker key, scanned from 5 down to 1; the key that ends the scan becomes the visible
        ' marker count.
        Dim laCle As Integer

        Dim lIndexRang As Integer
        Dim lIndexZone As Integer
        Dim oMarqueur As claAppgestionConfigMarqueur

        ' A single marker object is reused for every key, so it is unloaded after each check
        ' before the next key loads.
        oMarqueur = New claAppgestionConfigMarqueur(_oBag, _oPlanning)

        '---
        '--- Chargement de la configuration relatives aux layers
        '---
        For lIndexRang = 0 To 4
            For lIndexZone = 0 To 2
                ' Record arrays are 1-based and form arrays 0-based, so rank 0 and zone 0 read
                ' ZONE_LAYER(1,1), and rank 4 and zone 2 read ZONE_LAYER(5,3), which fills a 5 by
                ' 3 table.
                Me._tab_Zone_Layer(lIndexRang, lIndexZone) = _oFormStatus.AffichageActif.Enregistrement.ZONE_LAYER(lIndexRang + 1, lIndexZone + 1)
            Next lIndexZone

            ' Each rank's forced-colour flag and its colour use the same +1 offset into the
            ' record.
            Me._tab_Impose_Couleur(lIndexRang) = _oFormStatus.AffichageActif.Enregistrement.IMPOSE_COULEUR_LAYER(lIndexRang + 1)
            Me._tab_Couleur_Layer(lIndexRang) = _oFormStatus.AffichageActif.Enregistrement.ZONE_COULEUR_LAYER(lIndexRang + 1)

        Next lIndexRang

        '--- Chargement de la configuration relatives aux marqueurs horizontaux
        Me._Nb_MarqueursH_Visibles = 0
        ' The scan runs downward and stops at the first key that loads, is active and is flagged
        ' for display, so the result is the highest such key, not how many keys pass: with keys 2
        ' and 4 passing, the value is 4.
        For laCle = 5 To 1 Step -1
            '--- Si le marqueur est actif...
            If oMarqueur.Charger(laCle) AndAlso oMarqueur.EstActif AndAlso _oFormStatus.AffichageActif.Enregistrement.AFFICHE_MARQUEUR(laCle) Then
                ' This key also drives the width computed after the loop, which is the registry
                ' label length times the key, for example 30 × 4 = 120; when no key passes, both
                ' stay 0.
                Me._Nb_MarqueursH_Visibles = laCle
                oMarqueur.Decharger()
                Exit For
            Else
                ' Unloading also runs when Charger returned False, because AndAlso stops the test
                ' before the other conditions.
                oMarqueur.Decharger()
            End If
        Next laCle

        '--- Calcul de la longueur totale des étiquettes de marqueurs horizontaux
        Me._Largeur_Ensemble_MarqueursH = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General,
                                                                                        eSousChapitreSysRegistre_General.ParamPlanningDefaut,
                                                                                        eCleSysRegistre_Taches.LongueurEtiquetteMarqueurH) * _Nb_MarqueursH_Visibles

    End Sub

    ''' <summary>
    '''   Cette procédure charge les jours types dans l'objet gantt _obj_Gantt en fonction du contenu de la bdd.
    '''   Dans le cas où aucun jour type n'est défini dans la bdd, on crée un jour type "WorkDay" sans aucune plage horaire
    '''   (ce cas de figure ne devrait pas exister).
    '''   Dans tous les cas un jour "NonWorkDay" est créé sans aucune plage horaire
    ''' </summary>
    Private Sub Chargement_Charger_JoursType_Old()

        Dim oJourTypeNonTravaille As VcWorkday
        Dim strHeureDebut As String
        Dim strHeureFin As String
        Dim oJourType As VcWorkday
        Dim oGanttJour As NETRONIC.XGantt.VcWorkday = Nothing

        ' The two base days are fetched or created by name, so a later call reuses the existing
        ' objects.
        With Me._obj_Gantt.WorkdayCollection

            oGanttJour = .WorkdayByName("WorkDay")
            If oGanttJour Is Nothing Then oGanttJour = .CreateWorkday("WorkDay")
            ' The interval is added on every call, even when "WorkDay" already existed, so
            ' repeated calls stack identical intervals on the same day.
            oGanttJour.AddWorkInterval(CDate("00:00"), CDate("00:00"))

            oJourTypeNonTravaille = .WorkdayByName("NonWorkDay")
            If oJourTypeNonTravaille Is Nothing Then oJourTypeNonTravaille = .CreateWorkday("NonWorkDay")

            ' "NonWorkDay" gets only this one non-work interval, with the same start and end value
            ' as above.
            oJourTypeNonTravaille.AddNonWorkInterval(CDate("00:00"), CDate("00:00"))

        End With

        ' Every JOUR_TYPE_OLD row is read with no filter; days are reused by code, so running this
        ' method again appends that day's intervals a second time.
        For Each oRow As dsCalendrier.JOUR_TYPE_OLDRow In Me._oPlanning.dsCalendrier.JOUR_TYPE_OLD.Select

            oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.COD_JOUR_TYPE)

            If oJourType Is Nothing Then oJourType = Me._obj_Gantt.WorkdayCollection.CreateWorkday(oRow.COD_JOUR_TYPE)

            ' The non-work interval is added before any work range, so the work ranges are layered
            ' on top of it.
            oJourType.AddNonWorkInterval(CDate("00:00"), CDate("00:00"))

            ' There are five fixed range slots, and each is added only when its flag is True. The
            ' values go through ToString and then CDate, so parsing depends on the text form of
            ' the field and the current culture.
            If oRow.FLAG_PLAGE_1_ACTIVE = True Then
                strHeureDebut = oRow.DP_PLAGE_1_DEBUT.ToString
                strHeureFin = oRow.DP_PLAGE_1_FIN.ToString
                oJourType.AddWorkInterval(CDate(strHeureDebut), CDate(strHeureFin))
            End If

            If oRow.FLAG_PLAGE_2_ACTIVE = True Then
                strHeureDebut = oRow.DP_PLAGE_2_DEBUT.ToString
                strHeureFin = oRow.DP_PLAGE_2_FIN.ToString
                oJourType.AddWorkInterval(CDate(strHeureDebut), CDate(strHeureFin))
            End If

            If oRow.FLAG_PLAGE_3_ACTIVE = True Then
                strHeureDebut = oRow.DP_PLAGE_3_DEBUT.ToString
                strHeureFin = oRow.DP_PLAGE_3_FIN.ToString
                oJourType.AddWorkInterval(CDate(strHeureDebut), CDate(strHeureFin))
            End If

            If oRow.FLAG_PLAGE_4_ACTIVE = True Then
                strHeureDebut = oRow.DP_PLAGE_4_DEBUT.ToString
                strHeureFin = oRow.DP_PLAGE_4_FIN.ToString
                oJourType.AddWorkInterval(CDate(strHeureDebut), CDate(strHeureFin))
            End If

            If oRow.FLAG_PLAGE_5_ACTIVE = True Then
                strHeureDebut = oRow.DP_PLAGE_5_DEBUT.ToString
                strHeureFin = oRow.DP_PLAGE_5_FIN.ToString
                oJourType.AddWorkInterval(CDate(strHeureDebut), CDate(strHeureFin))
            End If

        Next

    End Sub

    ''' <summary>
    ''' [Non utilisé dans la version 6 de DirectPlanning]
    ''' Cette procédure charge un jour type dans l'objet gantt _obj_Gantt en fonction d'un code jour type, du contenu de la bdd
    ''' </summary>
    Private Function f_Chargement_Charger_Jour_Type(ByVal p_DayCode As String) As NETRONIC.XGantt.VcWorkday

        Dim oAppGestionJour As claAppGestionJour
        Dim oJourType As NETRONIC.XGantt.VcWorkday

        ' The helper is set read-only before any Charger call.
        oAppGestionJour = New claAppGestionJour(Me._oBag, Me._oPlanning)
        oAppGestionJour.Lecture_Seule = True

        oJourType = Nothing

        ' Single quotes in the code are doubled for the DataTable filter, so A'B becomes
        ' COD_JOUR_TYPE = 'A''B'.
        For Each oRow As dsCalendrier.JOUR_TYPERow In Me._oPlanning.dsCalendrier.JOUR_TYPE.Select(String.Concat("COD_JOUR_TYPE = '", Replace(p_DayCode, "'", "''"), "'"))

            oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.COD_JOUR_TYPE)

            ' A day already in the collection is returned at once with its current intervals, so
            ' intervals are never appended twice. A second row with the same code also stops the
            ' loop here.
            If oJourType Is Nothing Then
                oJourType = Me._obj_Gantt.WorkdayCollection.CreateWorkday(oRow.COD_JOUR_TYPE)
            Else
                '-- Jour type déjà existant >> on ne le recharge pas
                Return oJourType
            End If

            ' The base non-work interval is set first, and the faction work intervals and pauses
            ' follow it.
            oJourType.AddNonWorkInterval(CDate("00:00"), CDate("00:00"))

            ' If Charger fails, the new day keeps only the non-work interval and is still
            ' returned.
            If oAppGestionJour.Charger(p_DayCode) Then

                ' The four factions (full day, morning, afternoon, night) are checked on their
                ' own, so several can add work intervals to the same day.
                If oAppGestionJour.FLAG_FACTION_JOUR_ACTIVE = True Then

                    With oAppGestionJour.Details_Jour(eFaction.Journee).Enregistrement

                        ' Times are turned into hours:minutes text with a quoted colon, and CDate
                        ' then parses that text into the interval bounds.
                        oJourType.AddWorkInterval(CDate(.DP_HEURE_DEBUT_FACTION.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_FACTION.ToString("hh':'mm")))

                        ' Each active pause becomes a non-work interval inside the faction's work
                        ' range; up to four are applied per faction.
                        If .FLAG_PAUSE_1_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_1.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_1.ToString("hh':'mm")))
                        If .FLAG_PAUSE_2_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_2.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_2.ToString("hh':'mm")))
                        If .FLAG_PAUSE_3_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_3.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_3.ToString("hh':'mm")))
                        If .FLAG_PAUSE_4_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_4.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_4.ToString("hh':'mm")))

                    End With
                End If

                ' The morning faction reads its own detail record and follows the same interval
                ' and pause rules.
                If oAppGestionJour.FLAG_FACTION_MATIN_ACTIVE Then

                    With oAppGestionJour.Details_Jour(eFaction.Matin).Enregistrement

                        oJourType.AddWorkInterval(CDate(.DP_HEURE_DEBUT_FACTION.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_FACTION.ToString("hh':'mm")))

                        If .FLAG_PAUSE_1_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_1.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_1.ToString("hh':'mm")))
                        If .FLAG_PAUSE_2_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_2.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_2.ToString("hh':'mm")))
                        If .FLAG_PAUSE_3_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_3.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_3.ToString("hh':'mm")))
                        If .FLAG_PAUSE_4_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_4.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_4.ToString("hh':'mm")))

                    End With
                End If

                ' Afternoon faction, same pattern as above.
                If oAppGestionJour.FLAG_FACTION_APRESMIDI_ACTIVE Then

                    With oAppGestionJour.Details_Jour(eFaction.ApresMidi).Enregistrement

                        oJourType.AddWorkInterval(CDate(.DP_HEURE_DEBUT_FACTION.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_FACTION.ToString("hh':'mm")))

                        If .FLAG_PAUSE_1_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_1.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_1.ToString("hh':'mm")))
                        If .FLAG_PAUSE_2_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_2.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_2.ToString("hh':'mm")))
                        If .FLAG_PAUSE_3_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_3.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_3.ToString("hh':'mm")))
                        If .FLAG_PAUSE_4_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_4.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_4.ToString("hh':'mm")))

                    End With
                End If

                ' Night faction, same pattern as above.
                If oAppGestionJour.FLAG_FACTION_NUIT_ACTIVE Then

                    With oAppGestionJour.Details_Jour(eFaction.Nuit).Enregistrement

                        oJourType.AddWorkInterval(CDate(.DP_HEURE_DEBUT_FACTION.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_FACTION.ToString("hh':'mm")))

                        If .FLAG_PAUSE_1_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_1.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_1.ToString("hh':'mm")))
                        If .FLAG_PAUSE_2_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_2.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_2.ToString("hh':'mm")))
                        If .FLAG_PAUSE_3_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_3.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_3.ToString("hh':'mm")))
                        If .FLAG_PAUSE_4_ACTIVE = True Then oJourType.AddNonWorkInterval(CDate(.DP_HEURE_DEBUT_PAUSE_4.ToString("hh':'mm")), CDate(.DP_HEURE_FIN_PAUSE_4.ToString("hh':'mm")))

                    End With
                End If

            End If

            ' Unloaded after each row, so the helper is free for the next one.
            oAppGestionJour.Decharger()

        Next

        ' Returns Nothing when no JOUR_TYPE row matches the code.
        Return oJourType

    End Function

    ''' <summary>
    ''' Creates only the two base days and reads no table rows; the week loaders depend on both
    ''' names existing.
    ''' </summary>
    Private Sub Chargement_Charger_JoursType()
        Dim oJour As VcWorkday
        Dim oJourTypeNonTravaille As VcWorkday

        With Me._obj_Gantt.WorkdayCollection

            oJour = .WorkdayByName("WorkDay")
            If oJour Is Nothing Then oJour = .CreateWorkday("WorkDay")
            ' Each call adds another interval when "WorkDay" already exists.
            oJour.AddWorkInterval(CDate("00:00"), CDate("00:00"))

            oJourTypeNonTravaille = .WorkdayByName("NonWorkDay")
            If oJourTypeNonTravaille Is Nothing Then oJourTypeNonTravaille = .CreateWorkday("NonWorkDay")
            ' Same behaviour for "NonWorkDay": one non-work interval is appended per call.
            oJourTypeNonTravaille.AddNonWorkInterval(CDate("00:00"), CDate("00:00"))

        End With

    End Sub

    ''' <summary>
    ''' [Non utilisée par DirectPlanning version 6]
    ''' semaines types
    ''' </summary>
    Private Sub Chargement_Charger_SemainesType_Old()

        Dim oJourTypeNonTravaille As VcWorkday
        Dim oJourType As VcWorkday
        Dim oSemaineType As VcWorkweek

        With Me._obj_Gantt.WorkdayCollection

            oJourType = .WorkdayByName("WorkDay")
            ' Without "WorkDay" nothing is built: not the default week and not the table weeks.
            If oJourType Is Nothing Then Exit Sub

            With Me._obj_Gantt.WorkweekCollection

                oSemaineType = .WorkweekByName("WorkWeek")

                If oSemaineType Is Nothing Then oSemaineType = .CreateWorkweek("WorkWeek")

                ' The default "WorkWeek" maps Monday through Sunday to "WorkDay", and this mapping
                ' is reapplied on every call.
                oSemaineType.AddWorkday(oJourType, VcWeekday.Monday, VcWeekday.Sunday)

            End With

        End With


        ' Every SEMAINE_TYPE row becomes or updates a workweek named by its code.
        For Each oRow As dsCalendrier.SEMAINE_TYPERow In Me._oPlanning.dsCalendrier.SEMAINE_TYPE.Select

            oSemaineType = Me._obj_Gantt.WorkweekCollection.WorkweekByName(oRow.COD_SEMAINE_TYPE)

            If oSemaineType Is Nothing Then oSemaineType = Me._obj_Gantt.WorkweekCollection.CreateWorkweek(oRow.COD_SEMAINE_TYPE)

            oJourTypeNonTravaille = Me._obj_Gantt.WorkdayCollection.WorkdayByName("NonWorkDay")

            ' A missing "NonWorkDay" ends the whole method, so the remaining rows are not
            ' processed.
            If oJourTypeNonTravaille Is Nothing Then Exit Sub

            ' Either flag assigns the row's day type code. The day is only looked up here and
            ' never created, so it relies on the JOUR_TYPE_OLD loader having built it. Otherwise
            ' the day gets "NonWorkDay".
            If oRow.FLAG_J1_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J1_JOUR_TYPE_ACTIF = True Then
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J1_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Monday, VcWeekday.Monday)
            Else
                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Monday, VcWeekday.Monday)
            End If

            ' Tuesday through Sunday repeat the Monday rule with the J2 to J7 fields.
            If oRow.FLAG_J2_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J2_JOUR_TYPE_ACTIF = True Then
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J2_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Tuesday, VcWeekday.Tuesday)
            Else
                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Tuesday, VcWeekday.Tuesday)
            End If

            If oRow.FLAG_J3_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J3_JOUR_TYPE_ACTIF = True Then
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J3_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Wednesday, VcWeekday.Wednesday)
            Else
                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Wednesday, VcWeekday.Wednesday)
            End If

            If oRow.FLAG_J4_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J4_JOUR_TYPE_ACTIF = True Then
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J4_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Thursday, VcWeekday.Thursday)
            Else
                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Thursday, VcWeekday.Thursday)
            End If

            If oRow.FLAG_J5_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J5_JOUR_TYPE_ACTIF = True Then
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J5_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Friday, VcWeekday.Friday)
            Else
                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Friday, VcWeekday.Friday)
            End If

            ' Saturday uses the J6 fields.
            If oRow.FLAG_J6_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J6_JOUR_TYPE_ACTIF = True Then
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J6_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Saturday, VcWeekday.Saturday)
            Else
                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Saturday, VcWeekday.Saturday)
            End If

            ' Sunday uses the J7 fields.
            If oRow.FLAG_J7_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J7_JOUR_TYPE_ACTIF = True Then
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J7_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Sunday, VcWeekday.Sunday)
            Else
                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Sunday, VcWeekday.Sunday)
            End If

        Next

    End Sub

    ''' <summary>
    ''' semaines types
    ''' </summary>
    Private Sub Chargement_Charger_SemainesType()

        ' Builds only the default "WorkWeek" from "WorkDay", without reading SEMAINE_TYPE.
        Dim oJourType As VcWorkday
        Dim oSemaineType As VcWorkweek

        With Me._obj_Gantt.WorkdayCollection

            oJourType = .WorkdayByName("WorkDay")
            ' Exits without creating a week when "WorkDay" has not been loaded yet.
            If oJourType Is Nothing Then Exit Sub

            With Me._obj_Gantt.WorkweekCollection

                oSemaineType = .WorkweekByName("WorkWeek")

                If oSemaineType Is Nothing Then oSemaineType = .CreateWorkweek("WorkWeek")
                ' The seven-day mapping is applied even when the week already existed.
                oSemaineType.AddWorkday(oJourType, VcWeekday.Monday, VcWeekday.Sunday)

            End With

        End With

    End Sub

    ''' <summary>
    ''' Cette procédure charge les semaines types dans l'objet gantt _obj_Gantt en fonction du contenu de la bdd.
    ''' </summary>
    Private Sub f_Chargement_Charger_SemainesType(ByVal p_WeekCode As String)

        ' Loads one week by its code and loads each day type it needs on demand.
        Dim oJourTypeNonTravaille As VcWorkday
        Dim oJourType As VcWorkday
        Dim oSemaineType As VcWorkweek

        With Me._obj_Gantt.WorkdayCollection

            oJourType = .WorkdayByName("WorkDay")
            If oJourType Is Nothing Then Exit Sub

            With Me._obj_Gantt.WorkweekCollection

                oSemaineType = .WorkweekByName("WorkWeek")

                ' Unlike the parameterless loader, the default week gets its days only when it is
                ' first created here.
                If oSemaineType Is Nothing Then

                    oSemaineType = .CreateWorkweek("WorkWeek")

                    oSemaineType.AddWorkday(oJourType, VcWeekday.Monday, VcWeekday.Sunday)

                End If

            End With

        End With

        ' Only rows whose code matches the parameter are read, with single quotes doubled for the
        ' filter; an unknown code adds nothing beyond the default week.
        For Each oRow As dsCalendrier.SEMAINE_TYPERow In Me._oPlanning.dsCalendrier.SEMAINE_TYPE.Select("COD_SEMAINE_TYPE = '" & Replace(p_WeekCode, "'", "''") & "'")

            oSemaineType = Me._obj_Gantt.WorkweekCollection.WorkweekByName(oRow.COD_SEMAINE_TYPE)

            If oSemaineType Is Nothing Then oSemaineType = Me._obj_Gantt.WorkweekCollection.CreateWorkweek(oRow.COD_SEMAINE_TYPE)

            ' "NonWorkDay" is required for the unflagged days; without it the method exits before
            ' mapping any day.
            oJourTypeNonTravaille = Me._obj_Gantt.WorkdayCollection.WorkdayByName("NonWorkDay")

            If oJourTypeNonTravaille Is Nothing Then Exit Sub

            If oRow.FLAG_J1_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J1_JOUR_TYPE_ACTIF = True Then

                ' The day type is looked up first. If it is missing, it is built from JOUR_TYPE by
                ' f_Chargement_Charger_Jour_Type, which returns Nothing when no row matches.
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J1_COD_JOUR_TYPE)
                If oJourType Is Nothing Then oJourType = f_Chargement_Charger_Jour_Type(oRow.J1_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Monday, VcWeekday.Monday)

            Else

                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Monday, VcWeekday.Monday)

            End If

            If oRow.FLAG_J2_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J2_JOUR_TYPE_ACTIF = True Then

                ' Tuesday follows the Monday rule with the J2 fields.
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J2_COD_JOUR_TYPE)
                If oJourType Is Nothing Then oJourType = f_Chargement_Charger_Jour_Type(oRow.J2_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Tuesday, VcWeekday.Tuesday)

            Else

                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Tuesday, VcWeekday.Tuesday)

            End If

            If oRow.FLAG_J3_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J3_JOUR_TYPE_ACTIF = True Then

                ' Wednesday uses the J3 fields.
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J3_COD_JOUR_TYPE)
                If oJourType Is Nothing Then oJourType = f_Chargement_Charger_Jour_Type(oRow.J3_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Wednesday, VcWeekday.Wednesday)

            Else

                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Wednesday, VcWeekday.Wednesday)

            End If

            If oRow.FLAG_J4_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J4_JOUR_TYPE_ACTIF = True Then

                ' Thursday uses the J4 fields.
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J4_COD_JOUR_TYPE)
                If oJourType Is Nothing Then oJourType = f_Chargement_Charger_Jour_Type(oRow.J4_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Thursday, VcWeekday.Thursday)

            Else

                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Thursday, VcWeekday.Thursday)

            End If

            If oRow.FLAG_J5_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J5_JOUR_TYPE_ACTIF = True Then

                ' Friday uses the J5 fields.
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J5_COD_JOUR_TYPE)
                If oJourType Is Nothing Then oJourType = f_Chargement_Charger_Jour_Type(oRow.J5_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Friday, VcWeekday.Friday)

            Else

                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Friday, VcWeekday.Friday)

            End If

            If oRow.FLAG_J6_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J6_JOUR_TYPE_ACTIF = True Then

                ' Saturday uses the J6 fields.
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J6_COD_JOUR_TYPE)
                If oJourType Is Nothing Then oJourType = f_Chargement_Charger_Jour_Type(oRow.J6_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Saturday, VcWeekday.Saturday)

            Else

                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Saturday, VcWeekday.Saturday)

            End If

            If oRow.FLAG_J7_HORAIRE_EXCEPTIONNEL_ACTIF = True _
            OrElse oRow.FLAG_J7_JOUR_TYPE_ACTIF = True Then

                ' Sunday uses the J7 fields, and the day type is loaded on demand like the others.
                oJourType = Me._obj_Gantt.WorkdayCollection.WorkdayByName(oRow.J7_COD_JOUR_TYPE)
                If oJourType Is Nothing Then oJourType = f_Chargement_Charger_Jour_Type(oRow.J7_COD_JOUR_TYPE)
                oSemaineType.AddWorkday(oJourType, VcWeekday.Sunday, VcWeekday.Sunday)

            Else

                ' An unflagged Sunday maps to "NonWorkDay".
                oSemaineType.AddWorkday(oJourTypeNonTravaille, VcWeekday.Sunday, VcWeekday.Sunday)

            End If

        Next

    End Sub

End Class
