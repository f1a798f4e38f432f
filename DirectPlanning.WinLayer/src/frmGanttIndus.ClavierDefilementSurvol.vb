' Handles the keyboard, scroll, resize, selection and hover events of the XGantt chart on the
' industrial Gantt form. Left and Right arrows move the view by a step chosen from the active time
' scale, and Delete and Ctrl+X are intercepted depending on the planning input mode. Horizontal
' scroll events stretch the chart's time scale past its current ends, but never beyond the horizon
' of the active display. When the condensed scale is on, the new date is snapped to worktime
' through _CalendrierEchelle. Hover events fill the tooltip for tasks, time scale units and group
' headers, and show or hide the "LigneGuide" date line.
Imports System.Windows.Forms.Ribbon
Imports DirectPlanning.DPData
Imports NETRONIC.XGantt
Imports DirectPlanning.AppLayer

Partial Public Class frmGanttIndus
    Inherits DirectPlanning.WinLayer.frmGantt


#Region "Evènements du tree Gantt"

    ''' <summary>
    ''' Sorts the key into an axis (Direction 1 for Left/Right, 2 for Up/Down) and a sign
    ''' (DimensionCollapse -1 or +1). The second Select then turns a horizontal key into a date
    ''' shift. Keys that scroll nothing leave both values at 0.
    ''' </summary>
    Private Sub obj_gantt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles obj_gantt.KeyDown

        Dim Direction As Int16 'Direction de la navigation : gauche/droite/haut/bas
        Dim Unite As String 'Unité de la navigation
        Dim NombreUnites As Int16 'Nombre d'unites de navigation
        Dim Page As Int16 'Flag pour savoir si on scrolle de 1 seule ou si on scrolle d'une page
        Dim NouvelleDate As DateTime
        Dim DimensionCollapse As Int16 'Position verticale pour scroller uniquement les noeuds visibles

        Direction = 0
        DimensionCollapse = 0

        Select Case e.KeyCode
            'Flèches de navigation
            Case Keys.Left
                Direction = 1
                DimensionCollapse = -1
            Case Keys.Right
                Direction = 1
                DimensionCollapse = 1
            Case Keys.Up
                Direction = 2
                DimensionCollapse = -1
            Case Keys.Down
                Direction = 2
                DimensionCollapse = 1
                'Suppression de tache sélectionnée
            Case Keys.Delete
                ' Outside ModeGestion, the selected tasks are deleted by
                ' Action_Nodes_Supprimer(False). In both branches the key press is suppressed, so
                ' XGantt's own delete never runs on the chart.
                If _oPlanning.ModeSaisie <> eModeSaisie.ModeGestion Then
                    'Suppression des taches sélectionnées
                    Me.Action_Nodes_Supprimer(False)
                    'Désactive le delete sous XGANTT , pour le conserver sous PROJET
                    e.SuppressKeyPress = True
                Else
                    'désactive le delete sous XGANTT
                    e.SuppressKeyPress = True
                End If
                'Désactive le CTRL-X de XGANTT (sinon , les tâches sont coupées) 
            Case Keys.X
                ' Ctrl+X is suppressed only in ModeGestion. In every other mode the key reaches
                ' XGantt unchanged.
                If e.Control = True Then
                    If _oPlanning.ModeSaisie = eModeSaisie.ModeGestion Then
                        e.SuppressKeyPress = True
                    End If
                End If
            Case Else
                Direction = 0
                DimensionCollapse = 0
        End Select

        Select Case Direction
            'Scroll dans le diagramme
            Case 1
                Dim Date_Debut As Date
                Dim Date_Fin As Date
                ' GetCurrentViewDates fills both dates by reference with the visible range. Only
                ' the start is used, as the base for the shift.
                Call obj_gantt.GetCurrentViewDates(Date_Debut, Date_Fin)

                NouvelleDate = Date_Debut

                'Valeur par défaut
                NombreUnites = 0
                ' Picks the step from the active scale's name. Minutes, Hours and Days move 1
                ' hour, Weeks moves 1 day, and Months moves 24 hours. Any other scale name gives 0
                ' units, so the view stays where it is.
                Select Case obj_gantt.TimeScaleCollection.Active.Name
                    'Navigation de 1h en 1h
                    Case "Minutes"
                        Unite = "h"
                        NombreUnites = 1
                        'Navigation de 1h en 1h
                    Case "Hours"
                        Unite = "h"
                        NombreUnites = 1
                        'Navigation de 1h en 1h
                    Case "Days"
                        Unite = "h"
                        NombreUnites = 1
                        'Navigation de 1j en 1j
                    Case "Weeks"
                        Unite = "d"
                        NombreUnites = 1
                    Case "Months"
                        Unite = "h"
                        NombreUnites = 24
                    Case Else
                        Unite = "h"
                        NombreUnites = 0
                End Select

                'Calcul de la nouvelle date de scrolling
                NouvelleDate = DateAdd(Unite, NombreUnites * DimensionCollapse, NouvelleDate)

                ' DateAdd shifts the start by units times sign. For example, with the Days scale
                ' and Left pressed, a start of 08:00 becomes 07:00. The result then goes through
                ' HeureEte_ValideDate, as every scroll date below does. ScrollToDate with hrLeft
                ' places that date at the left edge of the diagram.
                NouvelleDate = claAppChrono.HeureEte_ValideDate(NouvelleDate)

                'Positionne le nouveau centre d'écran
                obj_gantt.ScrollToDate(NouvelleDate, VcHorizontalAlignment.hrLeft, 1)
                'Scroll dans le diagramme
            Case 2

        End Select

    End Sub

    ''' <summary>
    ''' Clears the two stored resource-change answers to DialogResult.None and resets the node
    ''' counter before the new selection is processed. This way the next modification starts with no
    ''' recorded answer from an earlier selection.
    ''' </summary>
    Private Sub obj_gantt_VcNodesMarked(ByVal sender As System.Object, ByVal e As NETRONIC.XGantt.VcNodesMarkedEventArgs) Handles obj_gantt.VcNodesMarked
        Me._NodeModifying_Changement_Groupe_Ressource_Accepte = DialogResult.None
        Me._NodeModifying_Changement_Ressource_Non_Compatible_Accepte = DialogResult.None
        _NodeModifying_cptNode1 = 0
        Xgantt_Nouvelle_Selection_Nodes()

    End Sub

    Private Sub obj_gantt_VcViewComponentsSizeModified(ByVal sender As Object, ByVal e As VcViewComponentsSizeModifiedEventArgs) Handles obj_gantt.VcViewComponentsSizeModified
        Dim wLeft As Integer
        Dim wTop As Integer
        Dim wWidth As Integer
        Dim wHeight As Integer

        ' GetViewComponentSize returns the logo area by reference. The picture is placed 1 pixel
        ' inside it on every side; for example, a 200 by 60 area gives a 198 by 58 picture at
        ' (1,1).
        Call obj_gantt.GetViewComponentSize(VcComponentType.ctLogo, wLeft, wTop, wWidth, wHeight)

        pic_logo.Left = 1
        pic_logo.Top = 1
        pic_logo.Width = wWidth - 2
        pic_logo.Height = wHeight - 2
    End Sub

    ''' <summary>
    ''' Forward actions target the day after the current end, or 7 days after for a page step.
    ''' Backward actions target the day before the current start, or 7 days before. If the target
    ''' lies outside the time scale but inside the display horizon, the scale is extended and
    ''' ReturnStatus is set to stFalse. Targets already inside the scale or beyond the horizon leave
    ''' ReturnStatus untouched.
    ''' </summary>
    Private Sub obj_gantt_VcDiagramHorizontalScrolling(ByVal sender As Object, ByVal e As VcDiagramHorizontalScrollingEventArgs) Handles obj_gantt.VcDiagramHorizontalScrolling
        Dim ScaleStart As Date
        Dim ctlStartDate As Date

        Dim TypeScroll As NETRONIC.XGantt.VcScrollAction
        TypeScroll = e.ScrollAction

        Select Case TypeScroll
            Case VcScrollAction.saSmallStep
                ' Example: the visible end is day 10, so the target is day 11. If TimeScaleEnd is
                ' day 10 and DateFinHorizon is day 31, the scale end becomes day 11.
                ctlStartDate = claAppChrono.HeureEte_ValideDate(e.CurEndDate.AddDays(1))

                ' With the condensed scale, a target that falls outside worktime moves to the
                ' start of the next worktime plus one day. A target already in worktime is kept as
                ' is.
                If _oFormStatus.Echelle_Condensee = True Then
                    If Not (_CalendrierEchelle Is Nothing) Then
                        Try
                            If _CalendrierEchelle.IsWorktime(ctlStartDate) = False Then
                                ctlStartDate = _CalendrierEchelle.GetStartOfNextWorktime(ctlStartDate)
                                ctlStartDate = claAppChrono.HeureEte_ValideDate(ctlStartDate.AddDays(1))
                            End If
                        Catch ex As Exception
                            ' A calendar failure only shows a message. The scroll then continues
                            ' with the last value ctlStartDate held before the failing call.
                            MsgBox("Error XGantt in frmGantt.obj_Gantt_VcDiagramHorizontalScrolling", MsgBoxStyle.Exclamation)
                        End Try
                    End If
                End If


                If ctlStartDate > obj_gantt.TimeScaleEnd And ctlStartDate <= Me.FormStatus.AffichageActif.DateFinHorizon Then
                    e.ReturnStatus = VcReturnStatus.stFalse
                    ' TimeScaleStart is read before TimeScaleEnd is changed and written back
                    ' afterwards. This keeps the start at its prior value once the end has moved.
                    ScaleStart = obj_gantt.TimeScaleStart
                    obj_gantt.TimeScaleEnd = ctlStartDate
                    obj_gantt.TimeScaleStart = ScaleStart

                    ' hrRight puts the newly added date at the right edge, so the extension comes
                    ' into view.
                    obj_gantt.ScrollToDate(ctlStartDate, VcHorizontalAlignment.hrRight, 0)
                End If

            Case VcScrollAction.saSmallStepBack

                ' Mirror of the forward case: the day before the visible start, snapped to the end
                ' of the previous worktime minus one day when the condensed scale is on.
                ctlStartDate = claAppChrono.HeureEte_ValideDate(e.CurStartDate.AddDays(-1))

                If _oFormStatus.Echelle_Condensee = True Then
                    If Not (_CalendrierEchelle Is Nothing) Then
                        Try
                            If _CalendrierEchelle.IsWorktime(ctlStartDate) = False Then
                                ctlStartDate = _CalendrierEchelle.GetEndOfPreviousWorktime(ctlStartDate)
                                ctlStartDate = claAppChrono.HeureEte_ValideDate(ctlStartDate.AddDays(-1))
                            End If
                        Catch ex As Exception
                            MsgBox("Error XGantt in frmGantt.obj_Gantt_VcDiagramHorizontalScrolling", MsgBoxStyle.Exclamation)
                        End Try
                    End If
                End If

                ' Moving backward only needs TimeScaleStart lowered. The target must not be
                ' earlier than DateDebutHorizon.
                If ctlStartDate < obj_gantt.TimeScaleStart And ctlStartDate >= Me.FormStatus.AffichageActif.DateDebutHorizon Then
                    e.ReturnStatus = VcReturnStatus.stFalse
                    obj_gantt.TimeScaleStart = ctlStartDate
                    obj_gantt.ScrollToDate(ctlStartDate, VcHorizontalAlignment.hrLeft, 0)
                End If

            Case VcScrollAction.saLargeStep
                ' A large step is computed exactly like a small step, one day past the visible
                ' end.
                ctlStartDate = claAppChrono.HeureEte_ValideDate(e.CurEndDate.AddDays(1))

                If _oFormStatus.Echelle_Condensee = True Then
                    If Not (_CalendrierEchelle Is Nothing) Then
                        Try
                            If _CalendrierEchelle.IsWorktime(ctlStartDate) = False Then
                                ctlStartDate = _CalendrierEchelle.GetStartOfNextWorktime(ctlStartDate)
                                ctlStartDate = claAppChrono.HeureEte_ValideDate(ctlStartDate.AddDays(1))
                            End If
                        Catch ex As Exception
                            MsgBox("Error XGantt in frmGantt.obj_Gantt_VcDiagramHorizontalScrolling", MsgBoxStyle.Exclamation)
                        End Try
                    End If
                End If

                ' Same extension rule as the small step: later than TimeScaleEnd and no later than
                ' DateFinHorizon.
                If ctlStartDate > obj_gantt.TimeScaleEnd And ctlStartDate <= Me.FormStatus.AffichageActif.DateFinHorizon Then
                    e.ReturnStatus = VcReturnStatus.stFalse
                    ScaleStart = obj_gantt.TimeScaleStart
                    obj_gantt.TimeScaleEnd = ctlStartDate
                    obj_gantt.TimeScaleStart = ScaleStart
                    obj_gantt.ScrollToDate(ctlStartDate, VcHorizontalAlignment.hrRight, 0)
                End If

            Case VcScrollAction.saLargeStepBack
                ' A large step back is computed exactly like a small step back, one day before the
                ' visible start.
                ctlStartDate = claAppChrono.HeureEte_ValideDate(e.CurStartDate.AddDays(-1))

                If _oFormStatus.Echelle_Condensee = True Then
                    If Not (_CalendrierEchelle Is Nothing) Then
                        Try
                            If _CalendrierEchelle.IsWorktime(ctlStartDate) = False Then
                                ctlStartDate = _CalendrierEchelle.GetEndOfPreviousWorktime(ctlStartDate)
                                ctlStartDate = claAppChrono.HeureEte_ValideDate(ctlStartDate.AddDays(-1))
                            End If
                        Catch ex As Exception
                            MsgBox("Error XGantt in frmGantt.obj_Gantt_VcDiagramHorizontalScrolling", MsgBoxStyle.Exclamation)
                        End Try
                    End If
                End If

                If ctlStartDate < obj_gantt.TimeScaleStart And ctlStartDate >= Me.FormStatus.AffichageActif.DateDebutHorizon Then
                    e.ReturnStatus = VcReturnStatus.stFalse
                    obj_gantt.TimeScaleStart = ctlStartDate
                    obj_gantt.ScrollToDate(ctlStartDate, VcHorizontalAlignment.hrLeft, 0)
                End If

            Case VcScrollAction.saPageStep

                ' A page step aims 7 days past the visible end. The worktime snap still adds a
                ' single day.
                ctlStartDate = claAppChrono.HeureEte_ValideDate(e.CurEndDate.AddDays(7))

                If _oFormStatus.Echelle_Condensee = True Then
                    If Not (_CalendrierEchelle Is Nothing) Then
                        Try
                            If _CalendrierEchelle.IsWorktime(ctlStartDate) = False Then
                                ctlStartDate = _CalendrierEchelle.GetStartOfNextWorktime(ctlStartDate)
                                ctlStartDate = claAppChrono.HeureEte_ValideDate(ctlStartDate.AddDays(1))
                            End If
                        Catch ex As Exception
                            MsgBox("Error XGantt in frmGantt.obj_Gantt_VcDiagramHorizontalScrolling", MsgBoxStyle.Exclamation)
                        End Try
                    End If
                End If

                If ctlStartDate > obj_gantt.TimeScaleEnd And ctlStartDate <= Me.FormStatus.AffichageActif.DateFinHorizon Then
                    e.ReturnStatus = VcReturnStatus.stFalse
                    ScaleStart = obj_gantt.TimeScaleStart
                    obj_gantt.TimeScaleEnd = ctlStartDate
                    obj_gantt.TimeScaleStart = ScaleStart
                    obj_gantt.ScrollToDate(ctlStartDate, VcHorizontalAlignment.hrRight, 0)
                End If

            Case VcScrollAction.saPageStepBack

                ' A page step back aims 7 days before the visible start. The worktime snap still
                ' subtracts a single day.
                ctlStartDate = claAppChrono.HeureEte_ValideDate(e.CurStartDate.AddDays(-7))

                If _oFormStatus.Echelle_Condensee = True Then
                    If Not (_CalendrierEchelle Is Nothing) Then
                        Try
                            If _CalendrierEchelle.IsWorktime(ctlStartDate) = False Then
                                ctlStartDate = _CalendrierEchelle.GetEndOfPreviousWorktime(ctlStartDate)
                                ctlStartDate = claAppChrono.HeureEte_ValideDate(ctlStartDate.AddDays(-1))
                            End If
                        Catch ex As Exception
                            MsgBox("Error XGantt in frmGantt.obj_Gantt_VcDiagramHorizontalScrolling", MsgBoxStyle.Exclamation)
                        End Try
                    End If
                End If

                If ctlStartDate < obj_gantt.TimeScaleStart And ctlStartDate >= Me.FormStatus.AffichageActif.DateDebutHorizon Then
                    e.ReturnStatus = VcReturnStatus.stFalse
                    obj_gantt.TimeScaleStart = ctlStartDate
                    obj_gantt.ScrollToDate(ctlStartDate, VcHorizontalAlignment.hrLeft, 0)
                End If

            Case Else
                ' Any other scroll action is left to XGantt's default handling.
                e.ReturnStatus = VcReturnStatus.stDefault
        End Select
    End Sub


#End Region


#Region "Evènements files attente"

#End Region

#Region "Evènement survol"

    ''' <summary>
    ''' Fills e.Text for the hovered object. A task shows its text fields, dates, durations and
    ''' alerts. A time scale unit shows week and date, and a group header shows its label from the
    ''' data layer. The "LigneGuide" date line is shown only over the time scale.
    ''' </summary>
    Private Sub obj_gantt_VcToolTipTextSupplying(ByVal sender As Object, ByVal e As VcToolTipTextSupplyingEventArgs) Handles obj_gantt.VcToolTipTextSupplying
        Dim Texte As String
        Dim ldt_temps As Date
        Dim lcol_alertes As ArrayList
        Dim obj_node As VcNode
        Dim odtrTache As dsTache1.TACHERow
        Dim li_count As Integer
        Dim lrowr_Subject As DataRow
        Dim lstr_subject As String
        Dim lrowr_subject2 As DataRow
        Dim lstr_subject2 As String
        Dim lobjt_object As VcObjectType
        Dim ltspn_Duree As TimeSpan
        Dim hours As Integer
        Dim minutes As Integer
        'Teste si l'objet survolé est un noeud
        Texte = ""
        Dim ID_Node As Integer

        lcol_alertes = New ArrayList()
        Dim PaddingSize As Integer = 50

        Select Case e.HitObjectType
            'Tache
            Case VcObjectType.otNode

                obj_node = CType(e.HitObject, VcNode)
                ' DataField(0) holds the task ID, which is looked up in the planning's TACHE
                ' table. If no row matches, the handler exits and the tooltip text is not set.
                ID_Node = CInt(obj_node.DataField(0))
                odtrTache = _oPlanning.dsTache.TACHE.FindByID_TACHE(ID_Node)

                If odtrTache Is Nothing Then
                    Exit Sub
                End If

                Dim b_SautLigne As Boolean
                ' b_SautLigne records whether text has already been written. Non-empty fields 11
                ' to 15 are then joined with exactly one line break between them, with none before
                ' the first.
                b_SautLigne = False
                Texte = ""
                If obj_node.DataField(11).ToString.Length > 0 Then
                    Texte = CStr(obj_node.DataField(11))
                    b_SautLigne = True
                End If
                If obj_node.DataField(12).ToString.Length > 0 Then
                    If b_SautLigne Then
                        Texte &= Environment.NewLine
                    End If
                    Texte &= obj_node.DataField(12)
                    b_SautLigne = True

                End If
                If obj_node.DataField(13).ToString.Length > 0 Then
                    If b_SautLigne Then
                        Texte &= Environment.NewLine
                    End If
                    Texte &= obj_node.DataField(13)
                    b_SautLigne = True
                End If
                If obj_node.DataField(14).ToString.Length > 0 Then
                    If b_SautLigne Then
                        Texte &= Environment.NewLine
                    End If
                    Texte &= obj_node.DataField(14)
                    b_SautLigne = True
                End If
                If obj_node.DataField(15).ToString.Length > 0 Then
                    If b_SautLigne Then
                        Texte &= Environment.NewLine
                    End If
                    Texte &= obj_node.DataField(15)
                    b_SautLigne = True
                End If
                ' One line break separates the last text field from the dates. When all five
                ' fields are empty, the dates start the tooltip.
                If b_SautLigne Then
                    Texte &= Environment.NewLine
                End If


                ' Labels come from GetText with a resource key and a built-in fallback. Format "g"
                ' gives short date plus short time. The duration is converted from minutes to
                ' whole hours plus minutes; for example, 1590 minutes gives 1 day 2 h 30 min,
                ' shown as 26:30 h. Minutes are padded to two digits.
                Texte &= _oLocal.GetText(My.Resources.ID_RES, "_#0694", "Début : ") & Format(odtrTache.DATE_DEBUT_TACHE, "g") & Environment.NewLine &
                         _oLocal.GetText(My.Resources.ID_RES, "_#0695", "Fin      : ") & Format(odtrTache.DATE_FIN_TACHE, "g") & Environment.NewLine &
                         _oLocal.GetText(My.Resources.ID_RES, "_#0696", "Durée : ") & (TimeSpan.FromMinutes(odtrTache.DUREE_TACHE_PLANIFIEE).Days * 24) + TimeSpan.FromMinutes(odtrTache.DUREE_TACHE_PLANIFIEE).Hours & ":" & TimeSpan.FromMinutes(odtrTache.DUREE_TACHE_PLANIFIEE).Minutes.ToString("00") & " h"
                ' Setup time is added on the duration's line, only for Reglage plannings and only
                ' when it is above zero. It uses the same hours:minutes format.
                If _oPlanning.Type_Planning = eTypePlanning.Reglage Then
                    If odtrTache.DUREE_REGLAGE_PLANIFIEE > 0 Then
                        Texte &= _oLocal.GetText(My.Resources.ID_RES, "_#2790", " dont réglage : ") & (TimeSpan.FromMinutes(odtrTache.DUREE_REGLAGE_PLANIFIEE).Days * 24) + TimeSpan.FromMinutes(odtrTache.DUREE_REGLAGE_PLANIFIEE).Hours & ":" & TimeSpan.FromMinutes(odtrTache.DUREE_REGLAGE_PLANIFIEE).Minutes.ToString("00") & " h"
                    End If
                End If

                ' GetListeAlertes fills lcol_alertes. Each alert is written on its own line with a
                ' "(!) " prefix, and an empty list adds nothing.
                Call _oAppTache.GetListeAlertes(odtrTache, lcol_alertes, Nothing)

                For li_count = 0 To lcol_alertes.Count - 1
                    Texte &= Environment.NewLine & "(!) " & lcol_alertes(li_count)
                Next

                e.Text = Texte

                ' Over a task the guide line is hidden, so it does not overlap the node.
                Me.obj_gantt.DateLineCollection.DateLineByName("LigneGuide").Visible = False

            Case VcObjectType.otTimeScaleUnit

                Dim DATE_PLANIFIEE As Date
                ' GetDate converts the mouse x position to a date. The guide line is moved to that
                ' date, shown and made movable.
                DATE_PLANIFIEE = obj_gantt.GetDate(e.X)
                obj_gantt.DateLineCollection.DateLineByName("LigneGuide").Date = DATE_PLANIFIEE
                obj_gantt.DateLineCollection.DateLineByName("LigneGuide").Visible = True
                obj_gantt.DateLineCollection.DateLineByName("LigneGuide").Movable = True

                ' The week number counts Monday as the first day, and week 1 is the first week
                ' with at least four days of the year. Day name, short date and short time follow,
                ' each formatted through _oLocal.
                e.Text = _oBag.GlobalInfo.Text_S_Semaine & DatePart(Microsoft.VisualBasic.DateInterval.WeekOfYear, DATE_PLANIFIEE, Microsoft.VisualBasic.FirstDayOfWeek.Monday, Microsoft.VisualBasic.FirstWeekOfYear.FirstFourDays) & " - " & _oLocal.Format(DATE_PLANIFIEE, "ddd") & " " & _oLocal.Format(DATE_PLANIFIEE, "d") & " " & _oLocal.Format(DATE_PLANIFIEE, "t")

            ' Level 1 headers are resolved against ZoneProjection, and any other level against
            ' ZoneGroupement. The group's Name is the key passed to the lookup. The TypeDonnee
            ' selects which label column is read.
            Case VcObjectType.otGroup

                'Teste si on a un entete de groupe de niveau 1 ou 2

                If CType(e.HitObject, VcGroup).GroupingLevel = 1 Then
                    lstr_subject = CType(e.HitObject, VcGroup).Name

                    'Niveau grouping 1
                    Select Case _oFormStatus.AffichageActif.ZoneProjection.TypeDonnee
                        Case "GROUPE_RESSOURCE"
                            lrowr_Subject = _oAppDonnee.GetGroupeRessource_ByZone(_oFormStatus.AffichageActif.ZoneProjection, lstr_subject)
                            If lrowr_Subject IsNot Nothing Then
                                e.Text = lrowr_Subject.Item("LIB_GROUPE_RESSOURCE")
                            End If
                        Case "RESSOURCE"
                            lrowr_Subject = _oAppDonnee.GetRessource_ByZone(_oFormStatus.AffichageActif.ZoneProjection, lstr_subject)
                            If lrowr_Subject IsNot Nothing Then
                                e.Text = lrowr_Subject.Item("LIB_RESSOURCE")
                            End If
                        Case "ELEMENT_TECHNIQUE"
                            lrowr_Subject = _oAppDonnee.GetElementTechnique_ByZone(_oFormStatus.AffichageActif.ZoneProjection, lstr_subject)
                            If lrowr_Subject IsNot Nothing Then
                                e.Text = lrowr_Subject.Item("LIB_ELEMENT_TECHNIQUE")
                            End If
                        Case "ENTITE"
                            lrowr_Subject = _oAppDonnee.GetEntite_ByZone(_oFormStatus.AffichageActif.ZoneProjection, lstr_subject)
                            If lrowr_Subject IsNot Nothing Then
                                ' Entities show their label followed by their code in brackets.
                                ' Other types show the label only, and an unknown type or missing
                                ' row leaves e.Text unset.
                                e.Text = lrowr_Subject.Item("LIB_ENTITE") & " [" & lrowr_Subject.Item("COD_ENTITE") & "] "
                            End If
                    End Select
                Else

                    lstr_subject2 = CType(e.HitObject, VcGroup).Name

                    'Niveau grouping 2
                    Select Case _oFormStatus.AffichageActif.ZoneGroupement.TypeDonnee
                        Case "GROUPE_RESSOURCE"
                            lrowr_subject2 = _oAppDonnee.GetGroupeRessource_ByZone(_oFormStatus.AffichageActif.ZoneGroupement, lstr_subject2)
                            If lrowr_subject2 IsNot Nothing Then
                                e.Text = lrowr_subject2.Item("LIB_GROUPE_RESSOURCE")
                            End If
                        Case "RESSOURCE"
                            lrowr_subject2 = _oAppDonnee.GetRessource_ByZone(_oFormStatus.AffichageActif.ZoneGroupement, lstr_subject2)
                            If lrowr_subject2 IsNot Nothing Then
                                e.Text = lrowr_subject2.Item("LIB_RESSOURCE")
                            End If
                        Case "ELEMENT_TECHNIQUE"
                            lrowr_subject2 = _oAppDonnee.GetElementTechnique_ByZone(_oFormStatus.AffichageActif.ZoneGroupement, lstr_subject2)
                            If lrowr_subject2 IsNot Nothing Then
                                e.Text = lrowr_subject2.Item("LIB_ELEMENT_TECHNIQUE")
                            End If
                        Case "ENTITE"
                            lrowr_subject2 = _oAppDonnee.GetEntite_ByZone(_oFormStatus.AffichageActif.ZoneGroupement, lstr_subject2)
                            If lrowr_subject2 IsNot Nothing Then
                                e.Text = lrowr_subject2.Item("LIB_ENTITE") & " [" & lrowr_subject2.Item("COD_ENTITE") & "] "
                            End If
                    End Select

                End If

            ' Any other hovered object hides the guide line. Group headers leave its visibility as
            ' it was.
            Case Else
                Me.obj_gantt.DateLineCollection.DateLineByName("LigneGuide").Visible = False
        End Select
    End Sub


#End Region

End Class
