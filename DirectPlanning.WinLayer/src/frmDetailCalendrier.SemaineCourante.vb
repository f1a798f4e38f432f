' Displays and edits the current week's day types on the calendar detail form. Each day of the
' week takes its day type from one of three week types held by ClasseGestion: the exceptional week
' type, the weekly week type, or the year's annual week type. Each day has a set of controls in
' Panel_Droite whose names end in the day index 0–6, while the data columns are numbered J1–J7, so
' the code always converts by subtracting one. f_Charger_Semaine_Courante redraws the whole week
' and falls back to f_Affiche_Information_Jour_Type_Semaine_Annuelle for days with no weekly
' source. f_Change_Code_Jour_Type writes one day back through ClasseGestion.Semaines and then
' redraws. The shared _blnCheckEnCours flag stays raised while these routines set checkbox states.
Imports DirectPlanning.AppData
Imports DirectPlanning.TemporaryObjectManager
Imports DirectPlanning.ToolBoxWF
Imports DPBag_VisualBasic

Partial Public Class frmDetailCalendrier
    Inherits DirectPlanning.WinLayer.frmAdvDetailRoot

#Region "MEMBERS"

#End Region

#Region "DECLARATIONS DES SOUS-ROUTINES & FONCTIONS"

#Region "SECTION CALENDRIER"

#Region "DEFINIR SEMAINE TYPE ACTIVE"
    ''' <summary>
    ''' Rebuilds all seven day rows from ClasseGestion.Semaines.Enregistrement. A day uses the
    ''' exceptional week type only when that week type has a day-type code for the day; otherwise it
    ''' uses the weekly week type, and failing both it uses the annual week type. For example, say
    ''' the exceptional week type is active with J3 filled and J4 empty, and the weekly week type is
    ''' active. Day 3 then comes from the exceptional row (l_blnProvenance_Semaine_Spec = True) and
    ''' day 4 from the weekly row (False). Only days from the exceptional source get ticked
    ''' checkboxes, white or pink backgrounds, and visible action buttons.
    ''' </summary>
    Private Sub f_Charger_Semaine_Courante()

            ' Always True, so ANDing with it leaves the source flag unchanged when deciding button
            ' visibility.
            Const c_ActiveJour As Boolean = True
            Dim l_blnInActivationCheckEnCours As Boolean = False
            Dim l_CHK_JourType As CheckBox
            Dim l_CHK_HoraireX As CheckBox

            ' One read-only day helper is reused for every day: each Charger is matched by a
            ' Decharger before the next day loads a different day type.
            Dim l_ClasseJour As claAppGestionJour = New claAppGestionJour(_oBag, _oPlanning)

            l_ClasseJour.Lecture_Seule = True

            ' Raises the shared flag only if it is down, and remembers that it did so; only this
            ' call lowers it at the end. Nested calls, such as the annual fallback, therefore
            ' leave it raised until the outermost call finishes.
            If Not _blnCheckEnCours = True Then
                _blnCheckEnCours = True
                l_blnInActivationCheckEnCours = True
            End If

            With Me
                If ClasseGestion.Semaines.EstCharger Then

                    If Not ClasseGestion.Semaines.Enregistrement Is Nothing Then

                        Dim l_lblJourType As Label
                        Dim l_enrJourType As dsCalendrier.JOUR_TYPERow
                        Dim l_enrSemaineType As dsCalendrier.SEMAINE_TYPERow
                        Dim l_enrSemaineTypeExcept As dsCalendrier.SEMAINE_TYPERow
                        Dim l_enrSemaineTypeHebdo As dsCalendrier.SEMAINE_TYPERow
                        Dim l_blnProvenance_Semaine_Spec As Boolean

                        ' Resets the week label background before deciding on a source; it turns
                        ' white only when a weekly week type row is found.
                        lbl_SemaineType1.BackColor = System.Drawing.SystemColors.Control
                        ' The exceptional row is kept only when its flag is active; a Nothing
                        ' value here makes every day skip straight to the weekly or annual source.
                        If ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
                            l_enrSemaineTypeExcept = ClasseGestion.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE
                        Else
                            l_enrSemaineTypeExcept = Nothing
                        End If
                        If ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE Then
                            l_enrSemaineTypeHebdo = ClasseGestion.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO
                            If Not l_enrSemaineTypeHebdo Is Nothing Then
                                lbl_SemaineType1.Text = l_enrSemaineTypeHebdo.LIB_SEMAINE_TYPE
                                lbl_SemaineType1.BackColor = System.Drawing.Color.White
                                chk_SemaineType1.Checked = True
                                btn_Action_SemaineType1.Visible = True
                            Else
                                lbl_SemaineType1.Text = String.Empty
                                chk_SemaineType1.Checked = False
                                btn_Action_SemaineType1.Visible = False
                            End If
                        Else
                            ' With no active weekly week type, the label shows the text of the
                            ' week type box instead of a row's name, and the action button is
                            ' hidden.
                            lbl_SemaineType1.Text = txt_Semaines_Type.BoxText
                            chk_SemaineType1.Checked = False
                            l_enrSemaineTypeHebdo = Nothing
                            btn_Action_SemaineType1.Visible = False
                        End If
                        ' In modification mode the button stays disabled even when the line above
                        ' made it visible.
                        If _ModeSaisie = eModeSaisie.Modification Then btn_Action_SemaineType1.Enabled = False

                        ' i runs over the data days 1–7; every control lookup in the loop uses i -
                        ' 1 because the control names are suffixed 0–6.
                        For i = 1 To 7

                            l_CHK_JourType = DirectCast(Panel_Droite.Controls("chk_JourType" & i - 1), CheckBox)
                            l_CHK_HoraireX = DirectCast(Panel_Droite.Controls("chk_HoraireX" & i - 1), CheckBox)

                            ' Checkboxes are enabled up front outside modification mode; in
                            ' modification mode they are disabled at the end of the iteration,
                            ' unless a GoTo skips that step.
                            If _ModeSaisie <> eModeSaisie.Modification Then
                                l_CHK_JourType.Enabled = True
                                l_CHK_HoraireX.Enabled = True
                            End If

                            ' Each day is checked separately: an exceptional week type with an
                            ' empty code for this day lets the weekly week type supply that day
                            ' instead.
                            If Not l_enrSemaineTypeExcept Is Nothing AndAlso l_enrSemaineTypeExcept.Item("J" & i & "_COD_JOUR_TYPE").Length > 0 Then
                                l_enrSemaineType = l_enrSemaineTypeExcept
                                l_blnProvenance_Semaine_Spec = True
                            ElseIf Not l_enrSemaineTypeHebdo Is Nothing Then
                                l_enrSemaineType = l_enrSemaineTypeHebdo
                                l_blnProvenance_Semaine_Spec = False
                            Else
                                ' Neither week-level source applies, so the day shows the annual
                                ' week type's values, unchecked and inactive. The GoTo then skips
                                ' the rest of the row's processing, including the
                                ' modification-mode disabling.
                                f_Affiche_Information_Jour_Type_Semaine_Annuelle(i)
                                l_CHK_JourType.Checked = False
                                l_CHK_HoraireX.Checked = False
                                f_Active_Jour_Type(i, False)
                                f_Active_Jour_Horaire(i, False)
                                GoTo Lbl_MODE_LECTURE_SEULE
                            End If


                            ' A day-type code is present, so the row's flags decide the display:
                            ' an active day type is tested first, then an exceptional schedule,
                            ' and otherwise the day falls back to the annual display.
                            If l_enrSemaineType.Item("J" & i & "_COD_JOUR_TYPE").Length > 0 Then

                                ' Both checkboxes are ticked only for days from the exceptional
                                ' week type; for days from the weekly week type the expression is
                                ' always False, whatever the stored flags say.
                                l_CHK_JourType.Checked = l_blnProvenance_Semaine_Spec And l_enrSemaineType.Item("FLAG_J" & i & "_JOUR_TYPE_ACTIF")
                                l_CHK_HoraireX.Checked = l_blnProvenance_Semaine_Spec And l_enrSemaineType.Item("FLAG_J" & i & "_HORAIRE_EXCEPTIONNEL_ACTIF")

                                If l_enrSemaineType.Item("FLAG_J" & i & "_JOUR_TYPE_ACTIF") Then

                                    ' The day type is reached through the data relation named for
                                    ' this day (JOUR_TYPE_SEMAINE_TYPE_J1 … J7). With no parent
                                    ' row, the labels are left untouched, but the buttons are
                                    ' still set below.
                                    If l_enrSemaineType.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & i).Length > 0 Then

                                        l_enrJourType = l_enrSemaineType.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & i)(0)

                                        ' If the day type cannot be loaded, the rest of this day
                                        ' is skipped, including Decharger and the
                                        ' modification-mode disabling.
                                        If Not l_ClasseJour.Charger(l_enrJourType.COD_JOUR_TYPE) = True Then GoTo Lbl_MODE_LECTURE_SEULE

                                        l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_JourType" & i - 1), Label)
                                        l_lblJourType.Text = l_enrJourType.LIB_JOUR_TYPE
                                        If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.White

                                        ' A non-empty all-shift range is shown in the single label
                                        ' suffixed with eFaction.Tous, and the Changement1 and
                                        ' Changement2 labels are hidden. Otherwise each shift slot
                                        ' gets its own label.
                                        If Not l_ClasseJour.GetPlageHoraire(eFaction.Tous) = String.Empty Then
                                            l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Tous), Label)
                                            l_lblJourType.Text = l_ClasseJour.GetPlageHoraire(eFaction.Tous)
                                            If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.White
                                            ' For the "JT_NT" day type, the all-shift range label
                                            ' is hidden even though its text was filled in.
                                            If l_enrJourType.COD_JOUR_TYPE <> "JT_NT" Then
                                                DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Tous), Label).Visible = True
                                            Else
                                                DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Tous), Label).Visible = False
                                            End If
                                            DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Changement1), Label).Visible = False
                                            DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Changement2), Label).Visible = False
                                        Else
                                            Dim l_strPlage As String = String.Empty
                                            ' j counts from 0 up to the value of
                                            ' eFaction.Changement2. Each j reads slot Changement1,
                                            ' 2 or 3 and writes it to the label suffixed _j;
                                            ' labels whose text is blank or whitespace are hidden.
                                            For j As Integer = 0 To eFaction.Changement2
                                                Select Case j
                                                    Case 0
                                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement1)
                                                    Case 1
                                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement2)
                                                    Case 2
                                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement3)
                                                End Select
                                                l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & j), Label)
                                                l_lblJourType.Text = l_strPlage
                                                If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.White
                                                If l_lblJourType.Text.Trim.Length > 0 Then
                                                    l_lblJourType.Visible = True
                                                Else
                                                    l_lblJourType.Visible = False
                                                End If
                                            Next
                                        End If
                                        l_ClasseJour.Decharger()

                                    End If
                                    ' An active day type shows only the day-type action button,
                                    ' and only when the day comes from the exceptional week type;
                                    ' the exceptional-schedule button is always hidden.
                                    Panel_Droite.Controls("btn_HoraireX" & i - 1).Visible = False
                                    Panel_Droite.Controls("btn_Action" & i - 1).Visible = (l_blnProvenance_Semaine_Spec And c_ActiveJour)

                                ElseIf l_enrSemaineType.Item("FLAG_J" & i & "_HORAIRE_EXCEPTIONNEL_ACTIF") Then
                                    If l_enrSemaineType.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & i).Length > 0 Then

                                        l_enrJourType = l_enrSemaineType.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & i)(0)

                                        l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_JourType" & i - 1), Label)
                                        l_lblJourType.Text = l_enrJourType.LIB_JOUR_TYPE
                                        If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.FromArgb(255, 230, 230)

                                        If Not l_ClasseJour.Charger(l_enrJourType.COD_JOUR_TYPE) = True Then GoTo Lbl_MODE_LECTURE_SEULE

                                        If Not l_ClasseJour.GetPlageHoraire(eFaction.Tous) = String.Empty Then
                                            l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Tous), Label)
                                            l_lblJourType.Text = l_ClasseJour.GetPlageHoraire(eFaction.Tous)
                                            l_lblJourType.Visible = True
                                            If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.FromArgb(255, 230, 230)
                                            DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Changement1), Label).Visible = False
                                            DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Changement2), Label).Visible = False
                                        Else
                                            Dim l_strPlage As String = String.Empty
                                            For j As Integer = 0 To eFaction.Changement2
                                                Select Case j
                                                    Case 0
                                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement1)
                                                    Case 1
                                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement2)
                                                    Case 2
                                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement3)
                                                End Select
                                                l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & j), Label)
                                                l_lblJourType.Text = l_strPlage
                                                If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.FromArgb(255, 230, 230)
                                                If l_lblJourType.Text.Trim.Length > 0 Then
                                                    l_lblJourType.Visible = True
                                                Else
                                                    l_lblJourType.Visible = False
                                                End If
                                            Next
                                        End If
                                        l_ClasseJour.Decharger()

                                    End If
                                    ' The reverse of the active-day-type case: only the
                                    ' exceptional-schedule button can be shown here, again only
                                    ' for days from the exceptional week type.
                                    Panel_Droite.Controls("btn_HoraireX" & i - 1).Visible = (l_blnProvenance_Semaine_Spec And c_ActiveJour)
                                    Panel_Droite.Controls("btn_Action" & i - 1).Visible = False
                                Else
                                    ' The code is present, but neither flag is set, so the annual
                                    ' week type is shown. Both buttons are hidden and the
                                    ' checkboxes are cleared.
                                    f_Affiche_Information_Jour_Type_Semaine_Annuelle(i)
                                    l_CHK_JourType.Checked = False
                                    l_CHK_HoraireX.Checked = False
                                    Panel_Droite.Controls("btn_HoraireX" & i - 1).Visible = False
                                    Panel_Droite.Controls("btn_Action" & i - 1).Visible = False
                                End If

                            Else
                                ' This branch is reached only for a day taken from the weekly week
                                ' type, because the exceptional week type is chosen only when its
                                ' code for the day is filled in. The ranges of the fixed "JT_NT"
                                ' row are then shown under the localized label.
                                l_enrJourType = _oPlanning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE("JT_NT")
                                l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_JourType" & i - 1), Label)
                                l_lblJourType.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1525", "Jour non travaillé", New String() {})
                                If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.FromArgb(255, 230, 230)

                                If Not l_ClasseJour.Charger(l_enrJourType.COD_JOUR_TYPE) = True Then GoTo Lbl_MODE_LECTURE_SEULE

                                If Not l_ClasseJour.GetPlageHoraire(eFaction.Tous) = String.Empty Then
                                    l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Tous), Label)
                                    l_lblJourType.Text = l_ClasseJour.GetPlageHoraire(eFaction.Tous)
                                    If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.FromArgb(255, 230, 230)
                                    DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Changement1), Label).Visible = False
                                    DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & eFaction.Changement2), Label).Visible = False
                                Else
                                    Dim l_strPlage As String = String.Empty
                                    For j As Integer = 0 To eFaction.Changement2
                                        Select Case j
                                            Case 0
                                                l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement1)
                                            Case 1
                                                l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement2)
                                            Case 2
                                                l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement3)
                                        End Select
                                        l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & i - 1 & "_" & j), Label)
                                        l_lblJourType.Text = l_strPlage
                                        If l_blnProvenance_Semaine_Spec Then l_lblJourType.BackColor = Color.FromArgb(255, 230, 230)
                                        If l_lblJourType.Text.Trim.Length > 0 Then
                                            l_lblJourType.Visible = True
                                        Else
                                            l_lblJourType.Visible = False
                                        End If
                                    Next
                                End If
                                l_ClasseJour.Decharger()
                            End If

                            ' Locks both checkboxes in modification mode for every day that
                            ' reaches this point without a GoTo.
                            If _ModeSaisie = eModeSaisie.Modification Then
                                l_CHK_JourType.Enabled = False
                                l_CHK_HoraireX.Enabled = False
                            End If
' Target of every GoTo above: it just moves on to the next day.
Lbl_MODE_LECTURE_SEULE:
                        Next

                    Else

                        ' The week is loaded but has no current record, so all seven days show the
                        ' annual week type with cleared checkboxes and hidden buttons.
                        lbl_SemaineType1.Text = txt_Semaines_Type.BoxText

                        For i = 1 To 7

                            l_CHK_JourType = DirectCast(Panel_Droite.Controls("chk_JourType" & i - 1), CheckBox)
                            l_CHK_HoraireX = DirectCast(Panel_Droite.Controls("chk_HoraireX" & i - 1), CheckBox)

                            f_Affiche_Information_Jour_Type_Semaine_Annuelle(i)

                            l_CHK_JourType.Checked = False
                            l_CHK_HoraireX.Checked = False


                            Panel_Droite.Controls("btn_HoraireX" & i - 1).Visible = False
                            Panel_Droite.Controls("btn_Action" & i - 1).Visible = False
                            If _ModeSaisie = eModeSaisie.Modification Then
                                l_CHK_JourType.Enabled = False
                                l_CHK_HoraireX.Enabled = False
                            End If
                        Next

                    End If
                End If

            End With

            ' Lowers the guard only if this call raised it (see the start of the method).
            If l_blnInActivationCheckEnCours Then
                _blnCheckEnCours = False
            End If


        End Sub

#End Region

#Region "DEFINIR SEMAINE TYPE SELECTIONNEE"

        ''' <summary>
        ''' Returns the day-type code for day p_intJour (1–7). The weekly week type is used when its
        ''' flag is active, else the year's annual week type, else an empty string. Unlike the other
        ''' lookups, it tests ClasseGestion.EstCharger rather than Semaines.EstCharger, and it
        ''' ignores the exceptional week type.
        ''' </summary>
        Private Function f_Recherche_Code_Jour_Type_Semaine_Annuelle(ByVal p_intJour As Integer) As String

            With Me
                If ClasseGestion.EstCharger Then

                    If ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE Then
                        Return ClasseGestion.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("J" & p_intJour & "_COD_JOUR_TYPE")
                    ElseIf Not ClasseGestion.Annees.Enregistrement Is Nothing Then
                        Return ClasseGestion.Annees.Enregistrement.SEMAINE_TYPERow.Item("J" & p_intJour & "_COD_JOUR_TYPE")
                    End If

                End If
                Return String.Empty
            End With

        End Function

        ''' <summary>
        ''' Shows one day's row from the year's annual week type with grey (Control) backgrounds and
        ''' leaves both of the day's buttons hidden. When there is no year record, the annual code
        ''' is blank, or the day has no day-type parent row, it shows the localized default label
        ''' and hides the three range labels suffixed 0–2. It uses the same raise-once, lower-once
        ''' handling of _blnCheckEnCours as f_Charger_Semaine_Courante, so it can be called on its
        ''' own or from inside that method.
        ''' </summary>
        Private Sub f_Affiche_Information_Jour_Type_Semaine_Annuelle(ByVal p_intJour As Integer)

            Dim l_blnInActivationCheckEnCours As Boolean
            Dim l_ClasseJour As claAppGestionJour = New claAppGestionJour(_oBag, _oPlanning)

            l_ClasseJour.Lecture_Seule = True

            l_blnInActivationCheckEnCours = False
            If Not _blnCheckEnCours = True Then
                _blnCheckEnCours = True
                l_blnInActivationCheckEnCours = True
            End If

            With Me

                ' The three conditions short-circuit in order, so the annual week type's parent
                ' rows are read only when a year record exists and its annual week type code is
                ' non-blank.
                If Not ClasseGestion.Annees.Enregistrement Is Nothing AndAlso _
                    ClasseGestion.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE.Trim.Length > 0 AndAlso _
                    ClasseGestion.Annees.Enregistrement.SEMAINE_TYPERow.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & p_intJour).Length > 0 Then

                    Dim l_lblJourType As Label
                    Dim l_enrJourType As dsCalendrier.JOUR_TYPERow
                    l_enrJourType = DirectCast(ClasseGestion.Annees.Enregistrement.SEMAINE_TYPERow.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & p_intJour)(0), dsCalendrier.JOUR_TYPERow)
                    l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_JourType" & p_intJour - 1), Label)
                    l_lblJourType.Text = l_enrJourType.LIB_JOUR_TYPE
                    l_lblJourType.BackColor = SystemColors.Control

                    ' If the day type fails to load, the Else below hides the day-type name label
                    ' just filled in, because l_lblJourType still points to it.
                    If l_ClasseJour.Charger(l_enrJourType.COD_JOUR_TYPE) = True Then

                        If Not l_ClasseJour.GetPlageHoraire(eFaction.Tous) = String.Empty Then
                            l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & p_intJour - 1 & "_" & eFaction.Tous), Label)
                            l_lblJourType.Text = l_ClasseJour.GetPlageHoraire(eFaction.Tous)
                            l_lblJourType.BackColor = SystemColors.Control

                            ' Unlike the loop below, the all-shift label is hidden when its text
                            ' is only whitespace, not just when it is empty.
                            If l_lblJourType.Text.Trim.Length > 0 Then
                                l_lblJourType.Visible = True
                            Else
                                l_lblJourType.Visible = False
                            End If

                            DirectCast(Panel_Droite.Controls("lbl_Plage" & p_intJour - 1 & "_" & eFaction.Changement1), Label).Visible = False
                            DirectCast(Panel_Droite.Controls("lbl_Plage" & p_intJour - 1 & "_" & eFaction.Changement2), Label).Visible = False
                        Else
                            Dim l_strPlage As String = String.Empty
                            For j As Integer = 0 To eFaction.Changement2
                                Select Case j
                                    Case 0
                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement1)
                                    Case 1
                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement2)
                                    Case 2
                                        l_strPlage = l_ClasseJour.GetPlageHoraire(eFaction.Changement3)
                                End Select
                                l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & p_intJour - 1 & "_" & j), Label)
                                ' An empty slot is hidden but keeps its previous text; only
                                ' non-empty slots get new text and a grey background.
                                If Not l_strPlage = String.Empty Then
                                    l_lblJourType.Text = l_strPlage
                                    l_lblJourType.Visible = True
                                    l_lblJourType.BackColor = SystemColors.Control
                                Else
                                    l_lblJourType.Visible = False
                                End If
                            Next
                        End If
                    Else
                        l_lblJourType.Visible = False
                    End If
                    ' Decharger runs whether or not Charger succeeded, unlike in
                    ' f_Charger_Semaine_Courante.
                    l_ClasseJour.Decharger()
                Else

                    Dim l_lblJourType As Label
                    l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_JourType" & p_intJour - 1), Label)
                    l_lblJourType.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1525", "Jour non travaillé", New String() {})
                    l_lblJourType.BackColor = SystemColors.Control
                    ' j from 1 to 3 addresses the range labels suffixed 0, 1 and 2.
                    For j As Integer = 1 To 3
                        l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_Plage" & p_intJour - 1 & "_" & j - 1), Label)
                        l_lblJourType.BackColor = SystemColors.Control
                        l_lblJourType.Visible = False
                    Next

                End If

                ' Always hides the day's two action buttons, since days from the annual week type
                ' cannot be acted on here.
                f_Active_Controles_Jour(p_intJour, False)

                If l_blnInActivationCheckEnCours Then
                    _blnCheckEnCours = False
                End If

            End With

        End Sub

#End Region

#Region "ACTIVATION"

        ''' <summary>
        ''' Shows or hides the week-level action button; its enabled state is handled elsewhere.
        ''' </summary>
        Private Sub f_Active_Controles_Semaine_Courante(ByVal p_Actif As Boolean)

            btn_Action_SemaineType1.Visible = p_Actif

        End Sub

        ''' <summary>
        ''' The week checkbox and the fourteen day checkboxes (indexes 0–6) are enabled only when a
        ''' year record exists and its annual week type code is non-blank. Otherwise, including when
        ''' the year record is Nothing, all of them are disabled.
        ''' </summary>
        Private Sub f_Active_Controles_Semaine()

            With Me

                If Not ClasseGestion.Annees.Enregistrement Is Nothing Then
                    ' Trim makes a whitespace-only code count as missing.
                    Dim Actif As Boolean = ClasseGestion.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE.Trim.Length > 0
                    chk_SemaineType1.Enabled = Actif
                    For i As Integer = 0 To 6
                        DirectCast(Panel_Droite.Controls("chk_JourType" & i), CheckBox).Enabled = Actif
                        DirectCast(Panel_Droite.Controls("chk_HoraireX" & i), CheckBox).Enabled = Actif
                    Next
                Else

                    chk_SemaineType1.Enabled = False
                    For i As Integer = 0 To 6
                        DirectCast(Panel_Droite.Controls("chk_JourType" & i), CheckBox).Enabled = False
                        DirectCast(Panel_Droite.Controls("chk_HoraireX" & i), CheckBox).Enabled = False
                    Next

                End If

            End With

        End Sub

        ''' <summary>
        ''' Sets both buttons of day p_intJour (1–7) to the same visibility, using control suffix
        ''' p_intJour - 1.
        ''' </summary>
        Private Sub f_Active_Controles_Jour(ByVal p_intJour As Integer, ByVal p_Actif As Boolean)

            Dim btn As Button
            btn = DirectCast(Panel_Droite.Controls("btn_Action" & p_intJour - 1), Button)
            btn.Visible = p_Actif

            btn = DirectCast(Panel_Droite.Controls("btn_HoraireX" & p_intJour - 1), Button)
            btn.Visible = p_Actif

        End Sub

#End Region

#Region "CHANGEMENT DE CODE JOUR TYPE DE DESTINATION"

        ''' <summary>
        ''' Stores a new day-type code p_strCodeJour for day p_intJour. p_blnJour is passed straight
        ''' to Semaines.Definit_Jour. The method then commits the row edit and redraws the week
        ''' through f_Charger_Semaine_Courante. Because _blnActualisePlanning is set, a planning
        ''' refresh is requested after any change made here.
        ''' </summary>
        Private Sub f_Change_Code_Jour_Type(ByVal p_intJour As Integer, ByVal p_strCodeJour As String, ByVal p_blnJour As Boolean)

            Dim l_strCodeJour As String = String.Empty
            Dim l_enrSemaineType As dsCalendrier.SEMAINE_TYPERow
            l_enrSemaineType = Nothing

            With Me

                If ClasseGestion.Semaines.EstCharger Then
                    If Not ClasseGestion.Semaines.Enregistrement Is Nothing Then

                        ' Here the exceptional week type takes the whole week whenever its flag is
                        ' active, not day by day as in f_Charger_Semaine_Courante. The week label
                        ' shows the week type box text when it does, and the weekly row's name
                        ' otherwise.
                        If ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
                            l_enrSemaineType = ClasseGestion.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE
                            lbl_SemaineType1.Text = txt_Semaines_Type.BoxText
                            lbl_SemaineType1.BackColor = SystemColors.Control
                        Else
                            l_enrSemaineType = ClasseGestion.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO
                            lbl_SemaineType1.Text = l_enrSemaineType.LIB_SEMAINE_TYPE
                            lbl_SemaineType1.BackColor = SystemColors.Window
                        End If
                        ' Reads the day's current code into a local variable before it is
                        ' replaced; the value written is always p_strCodeJour.
                        If l_enrSemaineType.Item("J" & p_intJour & "_COD_JOUR_TYPE").Length > 0 Then
                            l_strCodeJour = l_enrSemaineType.Item("J" & p_intJour & "_COD_JOUR_TYPE")
                        End If

                    End If
                End If

                ' Definit_Jour and EndEdit run even when the week is not loaded, so they rely on
                ' ClasseGestion.Semaines.Enregistrement being set. EndEdit closes the row's
                ' pending edit before the display is rebuilt from it.
                ClasseGestion.Semaines.Definit_Jour(p_intJour, p_blnJour, p_strCodeJour)
                ClasseGestion.Semaines.Enregistrement.EndEdit()

                ' The redraw runs after EndEdit so that f_Charger_Semaine_Courante reads the
                ' committed flags and codes.
                f_Charger_Semaine_Courante()
                _blnActualisePlanning = True

            End With

        End Sub

#End Region

#Region "RECHERCHE DU CODE JOUR TYPE"

        ''' <summary>
        ''' Returns the stored day-type code for day p_intJour from the exceptional week type when
        ''' its flag is active, else from the weekly week type. The result is empty when the week is
        ''' not loaded, there is no record, or the chosen row has no code for that day. There is no
        ''' per-day fallback: an active exceptional week type with an empty J4 returns an empty
        ''' string for day 4, even if the weekly week type has a code.
        ''' </summary>
        Private Function Recherche_Code_Jour_Type(ByVal p_intJour As Integer) As String

            Dim l_strCodeJour As String
            l_strCodeJour = String.Empty
            Dim l_enrSemaineType As dsCalendrier.SEMAINE_TYPERow
            l_enrSemaineType = Nothing

            With Me

                If ClasseGestion.Semaines.EstCharger Then
                    If Not ClasseGestion.Semaines.Enregistrement Is Nothing Then

                        If ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
                            l_enrSemaineType = ClasseGestion.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE
                        Else
                            l_enrSemaineType = ClasseGestion.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO
                        End If
                        If l_enrSemaineType.Item("J" & p_intJour & "_COD_JOUR_TYPE").Length > 0 Then
                            l_strCodeJour = l_enrSemaineType.Item("J" & p_intJour & "_COD_JOUR_TYPE")
                        End If

                    End If
                End If

                Return l_strCodeJour

            End With

        End Function
#End Region

#Region "PICKER JOUR_TYPE"
        ''' <summary>
        ''' Opens the day-type list as a modal selection dialog, preselecting p_strCode. It returns
        ''' the chosen code when the user confirms with OK, and returns p_strCode unchanged
        ''' otherwise, so a cancel leaves the caller's value as it was.
        ''' </summary>
        Private Function f_Affiche_Picker_Jour_Type(ByVal p_strCode As String) As String
            Dim l_frm As DirectPlanning.WinLayer.frmListeJoursTypeV2
            l_frm = New DirectPlanning.WinLayer.frmListeJoursTypeV2(_oBag, Me._oPlanning)
            l_frm.Mode_Selection = True
            ' Initialization and configuration run before Code_Jour_Selectionner is assigned and
            ' before the dialog is shown, in that order.
            l_frm.Formulaire_Initialiser()
            l_frm.Formulaire_Configurer(eModeSaisie.Modification)
            l_frm.Code_Jour_Selectionner = p_strCode
            l_frm.StartPosition = FormStartPosition.Manual
            ' Places the dialog 15 pixels to the right of the cursor, vertically centred on it:
            ' with the cursor at (400, 300) and a height of 200, Left is 415 and Top is 200.
            l_frm.Left = (MousePosition.X + 15)
            l_frm.Top = (MousePosition.Y - l_frm.Height / 2)
            Try
                If l_frm.ShowDialog(Me) = DialogResult.OK Then
                    Return l_frm.Code_Jour_Selectionner
                Else
                    Return p_strCode
                End If
            Finally
                l_frm.Dispose()
            End Try

        End Function
#End Region

#End Region

#End Region

End Class
