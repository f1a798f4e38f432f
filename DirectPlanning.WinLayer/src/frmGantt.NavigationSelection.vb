' Moves the XGantt view horizontally and reports what is visible or selected on it. Each
' navigation command (scroll a quarter back or forward, jump to the first or last task, to the
' selection, or to the scheduling-aid start or end) measures the current view, picks a destination
' date and hands it to Aller_Positionne_Ecran. That routine widens the loaded time scale when
' needed and scrolls so the date sits at the left edge. It depends on _CalendrierEchelle and
' FormStatus.Echelle_Condensee, so non-working gaps are skipped when the scale is condensed. The
' selection helpers read and write marked nodes and keep _NodeCurr and _TacheCurr in step with the
' planning object, and the last method replans one task after an edit.
#Region "Imports"

Imports DirectPlanning.AppLayer
Imports DirectPlanning.CalendarLayer
Imports DirectPlanning.NetLayer
Imports DirectPlanning.FormsLayer
Imports DevComponents.DotNetBar
Imports NETRONIC.XGantt


#End Region

Partial Public Class frmGantt
    Inherits frmMDIRoot


#Region "Declaration Variables"

#End Region

#Region "Methodes d'alignements d'affichage du gantt"

    ''' <summary>
    ''' Scrolls so the chosen date ends up at the left edge and returns the target date, clamped to
    ''' the display horizon. It returns Nothing when the destination is empty or MaxValue, when the
    ''' time scale is unset or inverted, or when there is no scale calendar.
    ''' p_intIntervalVisibleCourant is the visible span in minutes. p_dblAjustement backs the target
    ''' off by that fraction of the span so the destination lands inside the view. p_blnLimite stops
    ''' a gap-skipping jump from overshooting the destination.
    ''' </summary>
    Protected Function Aller_Positionne_Ecran(ByVal p_DateActuelle As Date, ByVal p_DateDestination As Date, ByVal p_intIntervalVisibleCourant As Integer, Optional ByVal p_dblAjustement As Double = 0, Optional ByVal p_blnLimite As Boolean = False) As Date
        Dim blnDeplacementVersLaDroite As Boolean
        Dim dateDeplacementRequis As Date
        Dim datDateCible As Date
        Dim datDateFin As Date
        Dim datDateDebut As Date
        Dim intDeplacementRequis As Integer
        Dim intTpsNonTravaille As Integer = 0
        Dim intDureeAvantPlage As Integer = 0


        If IsNothing(p_DateDestination) OrElse p_DateDestination = Nothing OrElse p_DateDestination = DateTime.MaxValue _
                Then Return Nothing
        ' The time scale must be loaded and ordered, otherwise the extension and scrolling below
        ' would work on meaningless bounds; the 12/30/1899 date is treated as unset here and
        ' further down.
        If _obj_Gantt.TimeScaleEnd <= #12/30/1899# OrElse _obj_Gantt.TimeScaleStart <= #12/30/1899# OrElse _
            _obj_Gantt.TimeScaleEnd < _obj_Gantt.TimeScaleStart Then Return Nothing
        If _CalendrierEchelle Is Nothing Then Return Nothing


        'Si necessaire, déplacement vers le début du prochain travail
        'calculer la position théorique de la date de début / date de fin
        'selon la taille de l'échelle
        If p_dblAjustement <> 0 Then
            ' With an adjustment, the target is the destination moved back by interval times
            ' adjustment minutes, e.g. 600 visible minutes and 0.2 give 120 minutes earlier. When
            ' the destination lies in non-working time, the back-off starts from the end of the
            ' previous working period instead, so the work before the gap stays in view.
            If Not _CalendrierEchelle.IsWorktime(p_DateDestination) Then
                'on déplace au début du prochain interval suivant la date destination 
                datDateFin = _CalendrierEchelle.GetStartOfNextWorktime(p_DateDestination)
                datDateDebut = _CalendrierEchelle.GetEndOfPreviousWorktime(p_DateDestination)
                intTpsNonTravaille = DateDiff(DateInterval.Minute, datDateDebut, p_DateDestination)
                intDureeAvantPlage = DateDiff(DateInterval.Minute, p_DateDestination, datDateFin)
                'ensuite reculer le temps de l'interval a afficher avant ce nouveau point de depart
                datDateCible = datDateDebut.AddMinutes((p_intIntervalVisibleCourant * -1) * p_dblAjustement)
            Else
                'sinon reculer le temps de l'interval a afficher avant la date destination 
                datDateCible = p_DateDestination.AddMinutes((p_intIntervalVisibleCourant * -1) * p_dblAjustement)
            End If
        Else
            ' Without an adjustment the destination itself is the target, and the unset 12/30/1899
            ' date falls back to the current time.
            If p_DateDestination <> #12/30/1899# Then
                datDateCible = p_DateDestination
            Else
                datDateCible = Now
            End If
        End If

        'On verifie qu'un déplacement est requis
        If p_DateActuelle <> datDateCible Then


            'on determine la distance a parcourir et dans quel sens il faut le faire
            blnDeplacementVersLaDroite = (p_DateActuelle < datDateCible)

            Dim intDureeTravailPlage As Integer
            Dim intTpsTravailRequis As Integer

            If Not _CalendrierEchelle Is Nothing Then

                ' In condensed mode the gap (calendar minutes minus working minutes) is added back
                ' to the working minutes, so the distance equals the plain calendar minute
                ' difference in both modes. For example, 2880 calendar minutes holding 960 working
                ' minutes give a gap of 1920 and a distance of 2880.
                If FormStatus.Echelle_Condensee Then

                    If blnDeplacementVersLaDroite Then
                        intTpsTravailRequis = _CalendrierEchelle.CalcDuration(p_DateActuelle, datDateCible)
                        intDeplacementRequis = DateDiff(DateInterval.Minute, p_DateActuelle, datDateCible)
                    Else
                        intTpsTravailRequis = _CalendrierEchelle.CalcDuration(datDateCible, p_DateActuelle)
                        intDeplacementRequis = DateDiff(DateInterval.Minute, datDateCible, p_DateActuelle)
                    End If
                    intDureeTravailPlage = intDeplacementRequis - intTpsTravailRequis

                    intDeplacementRequis = intTpsTravailRequis + intDureeTravailPlage

                Else
                    'Sinon calcul de la distance avec un calendrier 7j/7  
                    If blnDeplacementVersLaDroite Then
                        intDeplacementRequis = DateDiff(DateInterval.Minute, p_DateActuelle, datDateCible)
                    Else
                        intDeplacementRequis = DateDiff(DateInterval.Minute, datDateCible, p_DateActuelle)
                    End If
                End If

            End If

            'puis on calcule la date de debut de la prochaine periode (avant calage)
            If blnDeplacementVersLaDroite Then
                ' The move date is the current date shifted by the distance in the chosen
                ' direction, which lands on the target computed above.
                dateDeplacementRequis = p_DateActuelle.AddMinutes(intDeplacementRequis)
            Else
                dateDeplacementRequis = p_DateActuelle.AddMinutes(-intDeplacementRequis)
            End If


            ' These hold how far the move date sits inside a non-working gap, measured from each
            ' end; intTpsTravailIgnore is reused further down as the margin before the scale edge.
            Dim intTpsTravailIgnore As Integer
            Dim intTpsCorrection As Integer

            'Si necessaire, déplacement vers le début du prochain travail
            'et mise en place de l'ajustement si l'echelle est condensée
            If Not _CalendrierEchelle Is Nothing AndAlso _
               FormStatus.Echelle_Condensee AndAlso _
               Not _CalendrierEchelle.IsWorktime(dateDeplacementRequis) Then

                'Recherche du prochain interval non travaillé
                If blnDeplacementVersLaDroite Then

                    ' Moving right into a gap, the date is pushed past it while keeping its
                    ' offset. With a gap from 18:00 to 08:00 and a move date of 20:00, the offset
                    ' is 120 minutes, the correction is 720, and the date becomes 10:00 the next
                    ' day. datDateCible also becomes the gap end, and that is what the method
                    ' returns.
                    datDateFin = _CalendrierEchelle.GetStartOfNextWorktime(dateDeplacementRequis)
                    datDateDebut = _CalendrierEchelle.GetEndOfPreviousWorktime(datDateFin)
                    intTpsTravailIgnore = DateDiff(DateInterval.Minute, datDateDebut, dateDeplacementRequis)
                    intTpsCorrection = DateDiff(DateInterval.Minute, dateDeplacementRequis, datDateFin)

                    datDateCible = _CalendrierEchelle.GetStartOfNextWorktime(dateDeplacementRequis)
                    dateDeplacementRequis = datDateCible.AddMinutes(intTpsTravailIgnore)

                    ' With p_blnLimite, if skipping the gap passes the requested destination, the
                    ' date is placed before the gap instead; in the example it becomes 18:00 minus
                    ' 720 minutes, i.e. 06:00.
                    If p_blnLimite AndAlso dateDeplacementRequis > p_DateDestination Then
                        datDateDebut = _CalendrierEchelle.GetEndOfPreviousWorktime(datDateFin)
                        dateDeplacementRequis = datDateDebut.AddMinutes(-intTpsCorrection)
                    End If
                Else

                    ' Moving left into a gap, the date is pulled before the gap by its distance to
                    ' the gap end. With the same 18:00–08:00 gap and a date of 06:00, that
                    ' distance is 120 minutes and the date becomes 16:00.
                    datDateDebut = _CalendrierEchelle.GetEndOfPreviousWorktime(dateDeplacementRequis)
                    datDateFin = _CalendrierEchelle.GetStartOfNextWorktime(datDateDebut)
                    intTpsTravailIgnore = DateDiff(DateInterval.Minute, dateDeplacementRequis, datDateFin)

                    dateDeplacementRequis = _CalendrierEchelle.GetEndOfPreviousWorktime(dateDeplacementRequis)
                    dateDeplacementRequis = dateDeplacementRequis.AddMinutes(-intTpsTravailIgnore)

                End If

            End If

            'Déplacement des dates de début et de fin de la plage de visibilité
            If blnDeplacementVersLaDroite Then
                ' The margin is the calendar minutes between the move date and the scale edge in
                ' the direction of travel, plus 40; intDureeTravailPlage holds the working minutes
                ' over the same stretch.
                intTpsTravailIgnore = CInt(DateDiff(DateInterval.Minute, _
                                           dateDeplacementRequis, _
                                           _obj_Gantt.TimeScaleEnd) + 40)
                intDureeTravailPlage = _CalendrierEchelle.CalcDuration(dateDeplacementRequis, _obj_Gantt.TimeScaleEnd)
            Else
                intTpsTravailIgnore = CInt(DateDiff(DateInterval.Minute, _
                                           _obj_Gantt.TimeScaleStart, _
                                           dateDeplacementRequis) + 40)
                intDureeTravailPlage = _CalendrierEchelle.CalcDuration(_obj_Gantt.TimeScaleStart, dateDeplacementRequis)
            End If

            ' When the visible span fits within the working time left before the edge, the margin
            ' becomes that span. Otherwise it stays at the edge distance plus 40, which always
            ' reaches past that edge and makes the matching edge test below pass.
            If p_intIntervalVisibleCourant <= intDureeTravailPlage Then
                intTpsTravailIgnore = p_intIntervalVisibleCourant
            End If

            Dim dtDebut As Date
            Dim dtFin As Date
            ' The extension step is the current view length in days times Num_Echelle_Temps, with
            ' 7 days as a floor; a 3-day view with a factor of 2 gives 6, which is raised to 7.
            _obj_Gantt.GetCurrentViewDates(dtDebut, dtFin)

            Dim intDureeAffichageVisible As Integer = CInt(dtFin.Subtract(dtDebut).TotalDays _
                                                * _oFormStatus.Num_Echelle_Temps)
            If intDureeAffichageVisible < 7 Then intDureeAffichageVisible = 7

            'si ratrapage a gauche
            If dateDeplacementRequis.AddMinutes(-intTpsTravailIgnore) <= _obj_Gantt.TimeScaleStart AndAlso _
              Controle_Changement_Date(dateDeplacementRequis.AddDays(-intDureeAffichageVisible)) _
              Then

                ' The scale start is pulled back by the extension step only when the margin before
                ' the move date crosses the start and Controle_Changement_Date accepts the new
                ' start, so that the scroll target is loaded.
                Xgantt_Changer_Dates_Planning(dateDeplacementRequis.AddDays(-intDureeAffichageVisible), _obj_Gantt.TimeScaleEnd)
            End If

            'si ratrapage a droite
            If dateDeplacementRequis.AddMinutes(intTpsTravailIgnore) >= _obj_Gantt.TimeScaleEnd AndAlso _
               Controle_Changement_Date(dateDeplacementRequis.AddDays(intDureeAffichageVisible)) _
              Then

                ' Same as the left case, extending the scale end by the extension step when the
                ' margin after the move date crosses it.
                Xgantt_Changer_Dates_Planning(_obj_Gantt.TimeScaleStart, dateDeplacementRequis.AddDays(intDureeAffichageVisible))
            End If

            'Correction des dates correspondant à plusieurs heures pour la compatibilité
            'avec l'heure d'été
            dateDeplacementRequis = claAppChrono.HeureEte_ValideDate(dateDeplacementRequis)

            ' Only the returned target is clamped to the active display horizon; the scroll that
            ' follows uses the move date.
            If datDateCible < _oFormStatus.AffichageActif.DateDebutHorizon Then datDateCible = _oFormStatus.AffichageActif.DateDebutHorizon
            If datDateCible > _oFormStatus.AffichageActif.DateFinHorizon Then datDateCible = _oFormStatus.AffichageActif.DateFinHorizon

            'deplacement 
            _obj_Gantt.ScrollToDate(dateDeplacementRequis, VcHorizontalAlignment.Left, 0)

        Else

            ' No move is needed here, so the target is clamped to the horizon, the scale is
            ' stretched 7 days past it on whichever side it falls outside, and the view scrolls
            ' straight to it.
            If datDateCible < _oFormStatus.AffichageActif.DateDebutHorizon Then datDateCible = _oFormStatus.AffichageActif.DateDebutHorizon
            If datDateCible > _oFormStatus.AffichageActif.DateFinHorizon Then datDateCible = _oFormStatus.AffichageActif.DateFinHorizon
            'verification que la date a atteindre est actuellement dans la plage de data affichée
            If datDateCible > _obj_Gantt.TimeScaleEnd Then
                Xgantt_Changer_Dates_Planning(_obj_Gantt.TimeScaleStart, _
                                            datDateCible.AddDays(7))
            ElseIf datDateCible < _obj_Gantt.TimeScaleStart Then
                    Xgantt_Changer_Dates_Planning(datDateCible.AddDays(-7), _
                                                    _obj_Gantt.TimeScaleEnd)
            End If

            'positionner sur la date de destination
            _obj_Gantt.ScrollToDate(datDateCible, VcHorizontalAlignment.Left, 0)
        End If

        ' The returned date can differ from the destination: it may be backed off by the
        ' adjustment, moved to the end of a skipped gap, or clamped to the horizon.
        Return datDateCible

    End Function

    ''' <summary>
    ''' Scrolls directly, with no calendar handling, scale extension or horizon clamping, unlike
    ''' Aller_Positionne_Ecran.
    ''' </summary>
    Public Sub Repositionner_Date_Gauche(ByVal p_Date As Date)
        _obj_Gantt.ScrollToDate(p_Date, VcHorizontalAlignment.Left, 0)
    End Sub

    ''' <summary>
    ''' Shifts the view back by a quarter of its length. In condensed mode the length is working
    ''' minutes from the calendar, otherwise calendar minutes; e.g. 2400 minutes move the left edge
    ''' 600 minutes earlier. No adjustment is passed, so Aller_Positionne_Ecran takes the new left
    ''' date itself as its target.
    ''' </summary>
    Private Sub Aller_ScrollPrecedent()
        Dim datDebutGauche As Date
        Dim datFinDroite As Date
        _obj_Gantt.GetCurrentViewDates(datDebutGauche, datFinDroite)
        Dim intDurreeAffichageActif As Integer
        If FormStatus.Echelle_Condensee AndAlso _
           Not _CalendrierEchelle Is Nothing Then
            intDurreeAffichageActif = _CalendrierEchelle.CalcDuration(datDebutGauche, datFinDroite)
        Else
            intDurreeAffichageActif = DateDiff(DateInterval.Minute, _
                                        datDebutGauche, datFinDroite)
        End If

        Dim datDebutDestination As Date
        datDebutDestination = datDebutGauche.AddMinutes(-intDurreeAffichageActif / 4)

        'deplacement 
        Aller_Positionne_Ecran(datDebutGauche, datDebutDestination, intDurreeAffichageActif)

    End Sub

    ''' <summary>
    ''' Mirror of Aller_ScrollPrecedent, moving the left edge later by a quarter of the view length.
    ''' </summary>
    Private Sub Aller_ScrollSuivant()
        Dim datDebutGauche As Date
        Dim datFinDroite As Date
        _obj_Gantt.GetCurrentViewDates(datDebutGauche, datFinDroite)
        Dim intDurreeAffichageActif As Integer
        If FormStatus.Echelle_Condensee AndAlso _
           Not _CalendrierEchelle Is Nothing Then
            intDurreeAffichageActif = _CalendrierEchelle.CalcDuration(datDebutGauche, datFinDroite)
        Else
            intDurreeAffichageActif = DateDiff(DateInterval.Minute, _
                                        datDebutGauche, datFinDroite)
        End If

        Dim datDebutDestination As Date
        datDebutDestination = datDebutGauche.AddMinutes(intDurreeAffichageActif / 4)

        'deplacement 
        Aller_Positionne_Ecran(datDebutGauche, datDebutDestination, intDurreeAffichageActif)

    End Sub

    ''' <summary>
    ''' Jumps to the latest task end that does not pass the horizon end, then scrolls the task list
    ''' to that node. Without a calendar the view length stays 0, but Aller_Positionne_Ecran then
    ''' returns at once, so only the task list scrolls.
    ''' </summary>
    Private Sub Aller_FinPlanning()
        'positionner sur la fin du planning (fin de la derniere tache)
        Dim intDurreeAffichageActif As Integer
        Dim objNode As VcNode
        Dim objDernierNode As VcNode = Nothing
        Dim datDebutGauche As Date
        Dim datFinDroite As Date
        _obj_Gantt.GetCurrentViewDates(datDebutGauche, datFinDroite)
        If Not _CalendrierEchelle Is Nothing Then _
            intDurreeAffichageActif = _CalendrierEchelle.CalcDuration(datDebutGauche, datFinDroite)

        Dim objNodeColl As VcNodeCollection
        objNodeColl = _obj_Gantt.NodeCollection
        ' This call passes no select type, unlike Aller_Selection, which filters with
        ' ST_FULL_SELECT.
        objNodeColl.SelectNodes()
        If objNodeColl.Count > 0 Then

            ' 1950 serves as a floor that any later end date replaces.
            Dim dteFinPlanning As New System.DateTime(1950, 1, 1)
            For Each objNode In objNodeColl
                'controle des dates de fin pour les taches ayant un lien avec un planning produit
                If objNode(ColonneNode.dateFin) <= _oFormStatus.AffichageActif.DateFinHorizon AndAlso _
                   objNode(ColonneNode.dateFin) > dteFinPlanning Then
                    dteFinPlanning = objNode(ColonneNode.dateFin)
                    objDernierNode = objNode
                End If
            Next objNode
            If Not objDernierNode Is Nothing Then
                ' The destination is the end date minus 20% of the view length, so the end appears
                ' a fifth of the way into the view; with 2400 minutes the left edge lands 480
                ' minutes before it.
                Aller_Positionne_Ecran(objDernierNode(ColonneNode.dateFin), objDernierNode(ColonneNode.dateFin).AddMinutes((intDurreeAffichageActif * -1) * 0.2), intDurreeAffichageActif)
                'selection de la tache et on fait un scroll to node pour que la selection soit au centre du tableau des taches
                _obj_Gantt.ScrollToNode(objDernierNode)
            End If

        Else
            ' With no nodes the view goes to midnight today, measured from the current left edge.
            Dim dteFinPlanning As New System.DateTime(Today.Year, Today.Month, Today.Day)
            Aller_Positionne_Ecran(datDebutGauche, dteFinPlanning, intDurreeAffichageActif)

        End If

    End Sub

    ''' <summary>
    ''' Jumps to the earliest start among visible tasks whose end is not before the horizon start,
    ''' then scrolls the task list to that node.
    ''' </summary>
    Private Sub Aller_DebutPlanning()
        'postionner sur le debut du planning (date debut la premiere tache)
        Dim intDurreeAffichageActif As Integer
        Dim objNode As VcNode
        Dim objDernierNode As VcNode = Nothing
        Dim datDebutDroite As Date
        Dim datFinDroite As Date
        ' The argument order matches the other calls, so datFinDroite receives the left edge and
        ' datDebutDroite the right edge.
        _obj_Gantt.GetCurrentViewDates(datFinDroite, datDebutDroite)
        If Not _CalendrierEchelle Is Nothing Then _
            intDurreeAffichageActif = _CalendrierEchelle.CalcDuration(datFinDroite, datDebutDroite)

        Dim objNodeColl As VcNodeCollection
        objNodeColl = _obj_Gantt.NodeCollection
        objNodeColl.SelectNodes()
        If objNodeColl.Count > 0 Then
            Dim dteDebutPlanning As Date
            dteDebutPlanning = New System.DateTime(1950, 1, 1)
            For Each objNode In objNodeColl

                ' Each node is matched to its task row by ID so that Tache_Est_Visible can filter
                ' it; hidden tasks are ignored.
                Dim dr As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(objNode.ID)
                'controle de l'affichage des taches
                Dim datetTacheVisible = _oFormStatus.Tache_Est_Visible(dr)
                If datetTacheVisible AndAlso objNode(ColonneNode.dateFin) >= _oFormStatus.AffichageActif.DateDebutHorizon Then
                    ' The first qualifying node replaces the 1950 placeholder, and each later node
                    ' with an earlier start replaces it in turn.
                    If dteDebutPlanning = #1/1/1950# Then
                        dteDebutPlanning = objNode(ColonneNode.dateDebut)
                        objDernierNode = objNode
                    End If
                    If objNode(ColonneNode.dateDebut) < dteDebutPlanning Then
                        dteDebutPlanning = objNode(ColonneNode.dateDebut)
                        objDernierNode = objNode
                    End If
                End If
            Next objNode
            If Not objDernierNode Is Nothing Then
                ' Both the current date and the base of the destination are the earliest start, so
                ' the view lands with that start a fifth of the way in.
                Aller_Positionne_Ecran(dteDebutPlanning, dteDebutPlanning.AddMinutes((intDurreeAffichageActif * -1) * 0.2), intDurreeAffichageActif)
                'selection de la tache et on fait un scroll to node pour que la selection soit au centre du tableau des taches
                _obj_Gantt.ScrollToNode(objDernierNode)
            End If
        Else
            Dim dteDebutPlanning As New System.DateTime(Today.Year, Today.Month, Today.Day)
            Aller_Positionne_Ecran(datDebutDroite, dteDebutPlanning, intDurreeAffichageActif)

        End If

    End Sub

    ''' <summary>
    ''' Positions on the earliest start among the visible tasks in the filtered collection and
    ''' centers the display on that node; nothing moves when none of them is visible.
    ''' </summary>
    Private Sub Aller_Selection()

        Dim intDurreeAffichageActif As Integer
        Dim objNode As VcNode
        Dim objDernierNode As VcNode = Nothing
        Dim datDebutDroite As Date
        Dim datFinDroite As Date
        _obj_Gantt.GetCurrentViewDates(datFinDroite, datDebutDroite)
        If Not _CalendrierEchelle Is Nothing Then _
            intDurreeAffichageActif = _CalendrierEchelle.CalcDuration(datFinDroite, datDebutDroite)

        Dim objNodeColl As VcNodeCollection
        objNodeColl = _obj_Gantt.NodeCollection
        ' The collection is filtered with ST_FULL_SELECT here, and unlike the first-task jump, no
        ' horizon test is applied to end dates.
        objNodeColl.SelectNodes(VgSelectType.ST_FULL_SELECT)
        If objNodeColl.Count > 0 Then
            Dim dteDebutPlanning As Date
            dteDebutPlanning = New System.DateTime(1950, 1, 1)
            For Each objNode In objNodeColl
                Dim dr As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(objNode.ID)
                'controle de l'affichage des taches
                Dim datetTacheVisible = _oFormStatus.Tache_Est_Visible(dr)

                If datetTacheVisible Then
                    If dteDebutPlanning = #1/1/1950# Then
                        dteDebutPlanning = objNode(ColonneNode.dateDebut)
                        objDernierNode = objNode
                    End If
                    If objNode(ColonneNode.dateDebut) < dteDebutPlanning Then
                        dteDebutPlanning = objNode(ColonneNode.dateDebut)
                        objDernierNode = objNode
                    End If
                End If
            Next objNode
            If Not objDernierNode Is Nothing Then
                ' The 0.2 adjustment and the limit flag make Aller_Positionne_Ecran back off by a
                ' fifth of the view and, on a condensed scale, stop a gap skip from passing the
                ' start date.
                Aller_Positionne_Ecran(datDebutDroite, dteDebutPlanning, intDurreeAffichageActif, 0.2, True)
                'selection de la tache et on centre l'affichage sur celle-ci
                Xgantt_Centrer_sur_Tache(objDernierNode)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Positions on the scheduling start date held in the planning's SysRegistre row, with the same
    ''' 0.2 back-off and limit as Aller_Selection.
    ''' </summary>
    Private Sub Aller_DateDebutAidePlanification()
        Dim dr As DirectPlanning.dsRegistreHoraire.SYS_REGISTRE_HORAIRERow
        dr = _oPlanning.SysRegistre
        Dim dteDateDebut As Date
        'selection de la date de debut aide a la planif
        dteDateDebut = dr.Date_Debut_Ordonnancement

        Dim datDebutGauche As Date
        Dim datFinDroite As Date
        _obj_Gantt.GetCurrentViewDates(datDebutGauche, datFinDroite)
        Dim intDurreeAffichageActif As Integer
        If Not _CalendrierEchelle Is Nothing Then _
            intDurreeAffichageActif = _CalendrierEchelle.CalcDuration(datDebutGauche, datFinDroite)
        Aller_Positionne_Ecran(datDebutGauche, dteDateDebut, intDurreeAffichageActif, 0.2, True)

    End Sub

    ''' <summary>
    ''' Same as Aller_DateDebutAidePlanification, but uses the scheduling end date of that row.
    ''' </summary>
    Private Sub Aller_DateFinAidePlanification()
        Dim dr As DirectPlanning.dsRegistreHoraire.SYS_REGISTRE_HORAIRERow
        dr = _oPlanning.SysRegistre
        Dim dteDateFin As Date
        'selection de la date de fin aide a la planif
        dteDateFin = dr.Date_Fin_Ordonnancement

        Dim datDebutGauche As Date
        Dim datFinDroite As Date
        _obj_Gantt.GetCurrentViewDates(datDebutGauche, datFinDroite)
        Dim intDurreeAffichageActif As Integer
        If Not _CalendrierEchelle Is Nothing Then _
            intDurreeAffichageActif = _CalendrierEchelle.CalcDuration(datDebutGauche, datFinDroite)
        Aller_Positionne_Ecran(datDebutGauche, dteDateFin, intDurreeAffichageActif, 0.2, True)

    End Sub

    ''' <summary>
    ''' Fills the two ByRef dates with the view bounds; without a Gantt they keep whatever the
    ''' caller passed in.
    ''' </summary>
    Public Sub GetDatesVisibles(ByRef p_DateDepart As Date, ByRef p_DateFin As Date)
        If Not _obj_Gantt Is Nothing Then _
            _obj_Gantt.GetCurrentViewDates(p_DateDepart, p_DateFin)

    End Sub

    ''' <summary>
    ''' Returns the left view date, falling back to DateDebutPlanning when there is no Gantt or that
    ''' date lies outside the loaded time scale.
    ''' </summary>
    Public Function GetDateGauche() As Date
        Dim datDebut As New Date
        Dim datFin As New Date

        If Not _obj_Gantt Is Nothing Then _
            _obj_Gantt.GetCurrentViewDates(datDebut, datFin)
        If _obj_Gantt Is Nothing OrElse datDebut > _obj_Gantt.TimeScaleEnd OrElse datDebut < _obj_Gantt.TimeScaleStart Then datDebut = _oFormStatus.DateDebutPlanning

        Return datDebut
    End Function

    ''' <summary>
    ''' Returns the right view date, or DateFinPlanning when it lies outside the loaded time scale.
    ''' </summary>
    Public Function GetDateDroite() As Date
        Dim datDebut As New Date
        Dim datFin As New Date

        If Not _obj_Gantt Is Nothing Then _
            _obj_Gantt.GetCurrentViewDates(datDebut, datFin)
        If datFin > _obj_Gantt.TimeScaleEnd OrElse datFin < _obj_Gantt.TimeScaleStart Then datFin = _oFormStatus.DateFinPlanning

        Return datFin
    End Function

    ''' <summary>
    ''' Collects the identifier column of the nodes in the ST_FULL_SELECT collection. The node
    ''' matching _NodeCurr by ID is inserted at index 0 so callers see the current task first; e.g.
    ''' nodes 4, 7 and 9 with current 7 give 7, 4, 9. Without a Gantt the list is empty.
    ''' </summary>
    Public Function GetListeTacheSelectionnee() As Generic.List(Of Integer)
        GetListeTacheSelectionnee = New Generic.List(Of Integer)

        If Not _obj_Gantt Is Nothing Then
            Dim objNodeColl As VcNodeCollection
            objNodeColl = _obj_Gantt.NodeCollection
            objNodeColl.SelectNodes(VgSelectType.ST_FULL_SELECT)

            Dim objNode As VcNode
            For Each objNode In objNodeColl
                If Not Me._NodeCurr Is Nothing AndAlso Me._NodeCurr.ID = objNode.ID Then
                    GetListeTacheSelectionnee.Insert(0, _
                              CInt(objNode(ColonneNode.identifiant)))
                Else
                    GetListeTacheSelectionnee.Add( _
                              CInt(objNode(ColonneNode.identifiant)))
                End If
            Next objNode

        End If
    End Function


    ''' <summary>
    ''' Replaces the marked set with the given task IDs and picks the current task. When p_Actions
    ''' is False, existing marks are kept and Xgantt_Nouvelle_Selection_Nodes is not called, so the
    ''' caller must handle both.
    ''' </summary>
    Public Sub SetListeTacheSelectionnee( _
                                ByRef p_List As Generic.List(Of Integer), _
                              Optional ByVal p_Actions As Boolean = True)
        '1 - deselectionner toutes les taches
        '2 - selectionner les taches de la liste
        'c'est nécessaire pour un retour d'impression de liaisons.

        If Not _obj_Gantt Is Nothing Then

            If p_Actions Then Action_SelectionnerTout(False)
            'Selection des taches de la liste
            For Each idtache As Integer In p_List
                Dim _ObjNode As VcNode
                ' IDs with no node are skipped; each node found is marked and updated so the chart
                ' redraws it.
                _ObjNode = _obj_Gantt.GetNodeByID(idtache)
                If Not _ObjNode Is Nothing Then
                    _ObjNode.Marked = True
                    _ObjNode.Update()
                End If
            Next idtache

        End If

        If p_List.Count >= 1 Then
            Dim intCompteur As Integer = 0
            ' Walks the list until an entry yields an existing, non-deleted task row, showing
            ' connected links and setting _NodeCurr for each entry visited. For example, with 5
            ' then 9 and task 5 deleted, _NodeCurr and _TacheCurr end on 9. If no entry qualifies,
            ' the loop stops after the last one.
            Do
                If p_List.Count > intCompteur Then
                    Dim _ObjNode As VcNode = _obj_Gantt.GetNodeByID(p_List.Item(intCompteur))
                    Liens_Afficher_Connexes_Tache(_ObjNode)
                    _NodeCurr = _ObjNode

                    If Not _ObjNode Is Nothing Then
                        _TacheCurr = _oPlanning.dsTache.TACHE.FindByID_TACHE(_ObjNode(ColonneNode.identifiant))
                    Else
                        _TacheCurr = Nothing
                    End If
                    intCompteur = intCompteur + 1
                Else
                    _TacheCurr = Nothing
                End If

            Loop Until p_List.Count <= intCompteur OrElse _
                        Not (_TacheCurr Is Nothing OrElse _TacheCurr.RowState = DataRowState.Deleted)

            ' The planning object receives the chosen row in both branches, or Nothing for an
            ' empty list, so its selection follows the chart.
            _oPlanning.Selectionner_Tache(_TacheCurr)
        Else
            'gerer l'affichage sur tache vide
            _TacheCurr = Nothing
            _oPlanning.Selectionner_Tache(_TacheCurr)
        End If

        If p_Actions Then Xgantt_Nouvelle_Selection_Nodes()
    End Sub

    ''' <summary>
    ''' Replans a single task after an edit. The task row goes into a one-item collection, and a
    ''' claModifTache marked as fully modified is queued in ColModifTache before planning runs. The
    ''' planning pass then runs without alert updates, history, manual activation or a repeated lock
    ''' check.
    ''' </summary>
    Public Sub Action_Nodes_Valider_Modifs(ByVal p_Id_Tache As Integer)
        Dim oCalcColl As New Collection

        Dim dr As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(p_Id_Tache)
        oCalcColl.Add(dr, Nothing, Nothing, Nothing)
        Dim cMod As New claModifTache(p_Id_Tache)
        cMod.ModifierTout()
        _oPlanning.ColModifTache.Add(cMod)
        Try
            _oPlanning.IndusTache_AutomatePlanificationCollection(oCalcColl, ClaAppPlanning.ePlanif_MajAlertes.Pas_De_Majalerte, ClaAppPlanning.ePlanif_Historisation.Pas_d_historique, ClaAppPlanning.ePlanif_ActivationManuelle.Ne_Pas_Activer_Taches, ClaAppPlanning.ePlanif_VerifVerrouillees.Taches_Verrouillees_Déjà_Verifiee)
        Catch ex As Exception
            ' On failure the error is shown, the scheduling aid and calage are turned off, and the
            ' main menu is reconfigured to match.
            MessageBox.Show( _
                              ex.Message, _
                              _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), _
                              MessageBoxButtons.OK, _
                              MessageBoxIcon.Error)

            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()

            _frmMain.Configuration_Menu_Planification()

        End Try
        ' Runs whether planning succeeded or failed, so the MDI windows refresh the modified tasks
        ' either way.
        _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

    End Sub


#End Region


End Class
