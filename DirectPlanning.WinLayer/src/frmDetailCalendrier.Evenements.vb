' Handles the user events of the calendar detail form and includes the helpers that clear and fill
' its current-week panel. The events come from the per-day schedule checkboxes and buttons, the
' weekly and annual week-type checkboxes, the filter radios and pickers, and the dialogs for day
' and week types. The handlers share _blnCheckEnCours as a guard, so a checkbox change made by
' code is not treated as a user action. They set _blnActualisePlanning whenever planning data
' changes. Week edits go through ClasseGestion.Semaines.Enregistrement: a handler changes the
' record, calls Valider(-1) and then Enregistrer, and finally refreshes the list row and the
' panel. The filter radios and the filter-text validation act only once _FormulaireCharge is set.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppData.dsCalendrier
Partial Public Class frmDetailCalendrier
    Inherits DirectPlanning.WinLayer.frmAdvDetailRoot

#Region " Contrôles "
#End Region

#Region " Variables privées "

    '*** Flag permettant de savoir si un élément du planning à été modifié ***'
#End Region

#Region " Gestion des evenements "
    Private Sub chk_JourType_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chk_JourType0.MouseUp, chk_JourType1.MouseUp, chk_JourType2.MouseUp, chk_JourType3.MouseUp, chk_JourType4.MouseUp, chk_JourType5.MouseUp, chk_JourType6.MouseUp
    End Sub

    ''' <summary>
    ''' One handler serves all seven day checkboxes, and each checkbox's Tag holds its day number.
    ''' Checking a day forces the week into exceptional mode and asks for a day type. Cancelling
    ''' that choice undoes everything it set up. Unchecking clears the day's code.
    ''' </summary>
    Private Sub chk_HoraireX0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_HoraireX0.Click, chk_HoraireX1.Click, chk_HoraireX2.Click, chk_HoraireX3.Click, chk_HoraireX4.Click, chk_HoraireX5.Click, chk_HoraireX6.Click
        Dim objGestionJour As New claAppGestionJour(_oBag, _oPlanning)
        Dim chk As CheckBox
        Dim intNumJour As Integer
        ' Records whether this click created the exceptional week, so that a cancelled picker can
        ' delete that week again rather than leave an empty exceptional week behind.
        Dim wnewSemaine As Boolean

        Dim strJourType As String

        wnewSemaine = False
        objGestionJour.Active_Evenement_Message = False

        ' A second entry while a checkbox is being changed by code returns at once. The guard is
        ' taken only after this test, and every exit below releases it.
        If _blnCheckEnCours Then Exit Sub

        _blnCheckEnCours = True

        chk = CType(sender, CheckBox)

        intNumJour = CType(chk.Tag, Integer)

        '*** Exception pour la case verouillée ***'
        If Not chk.Enabled Then

            ' The Click event still fires on a disabled checkbox, so its state is flipped back
            ' here. The branch below then works on the restored value.
            chk.Checked = Not chk.Checked

        End If

        If chk.Checked Then
            ' An exceptional week is needed before any single day can carry its own type. It is
            ' created when the week has no record or when its record is not yet flagged
            ' exceptional.
            If ClasseGestion.Semaines.Enregistrement Is Nothing OrElse Not ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
                If Not f_Creation_Semaine_Exceptionnelle() Then
                    _blnCheckEnCours = False
                    Exit Sub
                Else
                    wnewSemaine = True
                End If
            End If

            ' An empty or blank result means the picker was cancelled.
            strJourType = f_Affiche_Picker_Horaire_Type("", True, True, intNumJour)

            If strJourType.Trim.Length = 0 Then

                objGestionJour.Supprimer()

                chk.Checked = False

                ' Rolls back the exceptional week created just above by deleting it, clearing its
                ' flag and code, and then validating and saving the record.
                If wnewSemaine Then
                    f_Suppression_Semaine_Exceptionnelle("")
                    ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False
                    ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = ""

                    ClasseGestion.Semaines.Valider(-1)
                    ClasseGestion.Semaines.Enregistrer()
                End If

                f_Active_Jour_Horaire(intNumJour, False)

                _blnCheckEnCours = False

                Exit Sub

            End If

            f_Change_Code_Jour_Type(intNumJour, strJourType, False)

            f_Active_Jour_Horaire(intNumJour, True)
            ' Refreshes the selected list row from the updated week record. f_getSelectedItem may
            ' select the focused row to make this possible.
            f_Actualise_Liste(f_getSelectedItem, ClasseGestion.Semaines.Enregistrement)
        Else
            f_Change_Code_Jour_Type(intNumJour, "", False)

            f_Active_Jour_Horaire(intNumJour, False)
            f_Actualise_Liste(f_getSelectedItem, ClasseGestion.Semaines.Enregistrement)
            ' Unchecking a day also goes through f_Supprime_Semaine_Courante once the list has
            ' been refreshed.
            f_Supprime_Semaine_Courante()
        End If

        _blnActualisePlanning = True
        _blnCheckEnCours = False
    End Sub

    Private Sub chk_HoraireX0_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chk_HoraireX0.MouseUp, chk_HoraireX1.MouseUp, chk_HoraireX2.MouseUp, chk_HoraireX3.MouseUp, chk_HoraireX4.MouseUp, chk_HoraireX5.MouseUp, chk_HoraireX6.MouseUp
    End Sub

    ''' <summary>
    ''' Assigns or removes a weekly week type on the current week. The handler ignores clicks made
    ''' while the form is loading or while the guard is held.
    ''' </summary>
    Private Sub chk_SemaineType1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_SemaineType1.Click
        Dim strSemaineType As String


        If _blnCheckEnCours Or Not _FormulaireCharge Then Exit Sub

        _blnCheckEnCours = True

        If chk_SemaineType1.Checked Then

            ' A blank choice means the picker was cancelled. In that case the checkbox is unticked
            ' rather than the week record being changed.
            strSemaineType = f_Affiche_Picker_Semaine_Type("", False)

            If strSemaineType.Trim.Length > 0 Then
                ' When no week record exists yet, a standard week is created with the chosen type.
                ' Otherwise the existing record takes the type code and is saved. A failed
                ' creation or save releases the guard and stops.
                If ClasseGestion.Semaines.Enregistrement Is Nothing Then
                    If Not f_Creation_Semaine_Standard(strSemaineType) Then
                        _blnCheckEnCours = False
                        Exit Sub
                    End If
                Else
                    ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True
                    ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO = strSemaineType

                    ClasseGestion.Semaines.Valider(-1)

                    If Not ClasseGestion.Semaines.Enregistrer() Then
                        _blnCheckEnCours = False
                        Exit Sub
                    End If
                End If
            Else
                chk_SemaineType1.Checked = False
            End If

            f_Efface_Semaine_Courante()

            f_Active_Controles_Semaine_Courante(chk_SemaineType1.Checked)
        Else

            If Not ClasseGestion.Semaines.Enregistrement Is Nothing Then
                ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = False
                ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO = String.Empty
            End If

            ' The cleared record is saved only when Valider(-1) succeeds. The current week is then
            ' removed and the panel emptied.
            If ClasseGestion.Semaines.Valider(-1) Then ClasseGestion.Semaines.Enregistrer()

            f_Supprime_Semaine_Courante()
            f_Efface_Semaine_Courante()
        End If

        f_Charger_Semaine_Courante()

        ' The list row is refreshed only when the list has rows and a week record is still loaded.
        If lis_Semaines.Items.Count >= 1 AndAlso Not ClasseGestion.Semaines.Enregistrement Is Nothing Then
            Me.f_Actualise_Liste(f_getSelectedItem, ClasseGestion.Semaines.Enregistrement)
        End If

        _blnActualisePlanning = True
        _blnCheckEnCours = False
    End Sub
    ''' <summary>
    ''' Returns the selected row of lis_Semaines. When nothing is selected, the focused row is
    ''' selected first. Reading SelectedItems(0) needs at least one selected row after that step.
    ''' </summary>
    Private Function f_getSelectedItem() As ListViewItem
        f_getSelectedItem = Nothing
        If Me.lis_Semaines.SelectedItems.Count = 0 AndAlso Not Me.lis_Semaines.FocusedItem Is Nothing Then
            Me.lis_Semaines.FocusedItem.Selected = True
        End If
        Return Me.lis_Semaines.SelectedItems(0)
    End Function

    Private Sub chk_SemaineType1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chk_SemaineType1.MouseUp

    End Sub

    ''' <summary>
    ''' Opens the day-type list as a modal dialog. Its mode follows this form: read-only stays
    ''' read-only, and any other mode opens it in creation mode.
    ''' </summary>
    Private Sub btn_JoursType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_JoursType.Click
        Dim frmListeJoursType As New frmListeJoursTypeV2(_oBag, _oPlanning)

        ' Pending week edits are saved before the dialog opens. If validation passes but the save
        ' fails, the dialog is not shown.
        If ClasseGestion.Semaines.Valider(-1) AndAlso Not ClasseGestion.Semaines.Enregistrer Then
            _blnCheckEnCours = False
            Exit Sub
        End If

        frmListeJoursType.Formulaire_Initialiser()

        If _ModeSaisie = eModeSaisie.Lecture Then
            frmListeJoursType.Formulaire_Configurer(eModeSaisie.Lecture)
        Else
            frmListeJoursType.Formulaire_Configurer(eModeSaisie.Creation)
        End If

        frmListeJoursType.ShowDialog(Me)

        ' The dialog's own refresh flag is carried into this form before the dialog is disposed.
        If frmListeJoursType.Actualise_Planning Then _blnActualisePlanning = True
        frmListeJoursType.Dispose()
    End Sub

    ''' <summary>
    ''' Works the same way as btn_JoursType_Click but opens the week-type list, and it does not save
    ''' pending week edits first.
    ''' </summary>
    Private Sub btn_SemainesType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SemainesType.Click
        Dim frmListeSemainesType As New frmListeSemainesType(_oBag, _oPlanning)

        frmListeSemainesType.Formulaire_Initialiser()

        If _ModeSaisie = eModeSaisie.Lecture Then
            frmListeSemainesType.Formulaire_Configurer(eModeSaisie.Lecture)
        Else
            frmListeSemainesType.Formulaire_Configurer(eModeSaisie.Creation)
        End If

        frmListeSemainesType.ShowDialog(Me)

        If frmListeSemainesType.Actualise_Planning Then _blnActualisePlanning = True
        frmListeSemainesType.Dispose()
    End Sub

    ''' <summary>
    ''' Each button's Tag is its day index. That index selects the day's current type code, which is
    ''' then opened for editing. Only an OK result reloads the week and flags the planning for
    ''' refresh.
    ''' </summary>
    Private Sub btn_HoraireX0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_HoraireX0.Click, btn_HoraireX1.Click, btn_HoraireX2.Click, btn_HoraireX3.Click, btn_HoraireX4.Click, btn_HoraireX5.Click, btn_HoraireX6.Click
        Dim frmDetailJourType As New frmDetailJourTypeV2(_oBag, _oPlanning, Nothing)
        Dim strCodJourType As String

        strCodJourType = String.Empty

        strCodJourType = Recherche_Code_Jour_Type(CType(CType(sender, Button).Tag, Integer))

        frmDetailJourType.Formulaire_Configurer(eModeSaisie.Creation, strCodJourType)

        If frmDetailJourType.ShowDialog(Me) = DialogResult.OK Then
            f_Charger_Semaine_Courante()
            _blnActualisePlanning = True
        End If
        frmDetailJourType.Dispose()
    End Sub

    ''' <summary>
    ''' Lets the user pick a week type as a filter, starting from the current _strSemaineFiltre. The
    ''' label of the chosen type is shown when that type loads. The week list is refilled whether or
    ''' not the load succeeded.
    ''' </summary>
    Private Sub txt_FiltreSemaineType_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FiltreSemaineType.RightButtonClick
        Dim clsAppGestionSemaine As New claAppGestionSemaine(_oBag, _oPlanning)


        _strSemaineFiltre = f_Affiche_Picker_Semaine_Type(_strSemaineFiltre, False)

        If clsAppGestionSemaine.Charger(_strSemaineFiltre) Then
            Me.txt_FiltreSemaineType.BoxText = clsAppGestionSemaine.Enregistrement.LIB_SEMAINE_TYPE
            Me.txt_FiltreSemaineType.Validate()
        End If
        clsAppGestionSemaine.Decharger()

        f_Remplit_Liste_Semaines()

    End Sub
    ''' <summary>
    ''' Opens the day-type list in read-only selection mode. On OK, the chosen code goes into
    ''' _strJourFiltre and its label into the filter box. The week list is refilled even when the
    ''' dialog is cancelled.
    ''' </summary>
    Private Sub txt_FiltreJoursType_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FiltreJoursType.RightButtonClick
        Dim clsfrmListeJoursType As New frmListeJoursType(_oBag, _oPlanning)
        Dim clsAppGestionJour As New claAppGestionJour(_oBag, _oPlanning)

        clsAppGestionJour.Lecture_Seule = True

        clsfrmListeJoursType.Mode_Selection = True

        clsfrmListeJoursType.Formulaire_Initialiser()
        clsfrmListeJoursType.Formulaire_Configurer(eModeSaisie.Lecture)

        If clsfrmListeJoursType.ShowDialog(Me) = DialogResult.OK Then
            _strJourFiltre = clsfrmListeJoursType.Code_Jour_Selectionner
            If clsAppGestionJour.Charger(clsfrmListeJoursType.Code_Jour_Selectionner) Then
                Me.txt_FiltreJoursType.BoxText = clsAppGestionJour.Enregistrement.LIB_JOUR_TYPE
                Me.txt_FiltreJoursType.Validate()
            End If
            clsAppGestionJour.Decharger()
        End If
        clsfrmListeJoursType.Dispose()

        f_Remplit_Liste_Semaines()

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the radio being cleared and for the one being set. Testing
    ''' Checked lets only the newly selected radio act. This "show all" filter turns off both picker
    ''' buttons, clears both filter texts and refills the list.
    ''' </summary>
    Private Sub rdo_Filtre_Tout_Voir_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Filtre_Tout_Voir.CheckedChanged
        If rdo_Filtre_Tout_Voir.Checked And _FormulaireCharge Then
            Me.txt_FiltreJoursType.RbtnEnabled = False
            Me.txt_FiltreSemaineType.RbtnEnabled = False

            Me.txt_FiltreJoursType.BoxText = String.Empty
            Me.txt_FiltreSemaineType.BoxText = String.Empty

            f_Remplit_Liste_Semaines()
        End If
    End Sub

    ''' <summary>
    ''' Does the same as the "show all" radio: both pickers are turned off, both texts are cleared
    ''' and the list is refilled, this time for the week-difference filter.
    ''' </summary>
    Private Sub rdo_Filtre_Semaine_Diff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Filtre_Semaine_Diff.CheckedChanged
        If rdo_Filtre_Semaine_Diff.Checked And _FormulaireCharge Then
            Me.txt_FiltreJoursType.RbtnEnabled = False
            Me.txt_FiltreSemaineType.RbtnEnabled = False

            Me.txt_FiltreJoursType.BoxText = String.Empty
            Me.txt_FiltreSemaineType.BoxText = String.Empty

            f_Remplit_Liste_Semaines()
        End If
    End Sub

    ''' <summary>
    ''' Turns on only the week-type picker. The list and panel stay empty until a week type is
    ''' entered, because the Validated handler refills only for non-blank text.
    ''' </summary>
    Private Sub rdo_Filtre_Semaine_Specifique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Filtre_Semaine_Specifique.CheckedChanged
        If rdo_Filtre_Semaine_Specifique.Checked And _FormulaireCharge Then
            Me.txt_FiltreJoursType.RbtnEnabled = False
            Me.txt_FiltreSemaineType.RbtnEnabled = True

            Me.txt_FiltreJoursType.BoxText = String.Empty

            f_Efface_Liste_Semaines()
            f_Efface_Semaine_Courante()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the week-specific radio: only the day-type picker is turned on, and the list waits
    ''' for a day type to be entered.
    ''' </summary>
    Private Sub rdo_Filtre_Jour_Specifique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Filtre_Jour_Specifique.CheckedChanged
        If rdo_Filtre_Jour_Specifique.Checked And _FormulaireCharge Then
            Me.txt_FiltreJoursType.RbtnEnabled = True
            Me.txt_FiltreSemaineType.RbtnEnabled = False

            Me.txt_FiltreSemaineType.BoxText = String.Empty

            f_Efface_Liste_Semaines()
            f_Efface_Semaine_Courante()
        End If
    End Sub

    ''' <summary>
    ''' Refills the list only for a non-blank filter, and only once the form is loaded.
    ''' </summary>
    Private Sub txt_FiltreJoursType_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FiltreJoursType.Validated
        If Me.txt_FiltreJoursType.BoxText.Trim.Length > 0 And _FormulaireCharge Then
            f_Remplit_Liste_Semaines()
        End If
    End Sub

    Private Sub txt_FiltreSemaineType_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FiltreSemaineType.Validated
        If Me.txt_FiltreSemaineType.BoxText.Trim.Length > 0 And _FormulaireCharge Then
            f_Remplit_Liste_Semaines()
        End If
    End Sub

    ''' <summary>
    ''' Turns the annual week type on or off for the displayed year. Turning it off is refused while
    ''' any week of that year still has its own definition.
    ''' </summary>
    Private Sub chk_SemaineType_Annuelle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_SemaineType_Annuelle.CheckedChanged
        If _ModeSaisie = eModeSaisie.Lecture Then txt_Semaines_Type.RbtnEnabled = False

        ' This branch covers a change made by code while the guard is held, including the re-check
        ' done below. It only syncs the picker button with the box, and it leaves that button off
        ' in read-only mode.
        If _blnCheckEnCours Then

            txt_Semaines_Type.RbtnEnabled = (chk_SemaineType_Annuelle.Checked And _ModeSaisie <> eModeSaisie.Lecture)
            Exit Sub
        End If

        _blnCheckEnCours = True

        If chk_SemaineType_Annuelle.Checked Then


            txt_Semaines_Type.RbtnEnabled = (True And _ModeSaisie <> eModeSaisie.Lecture)


            ' Ticking the box opens the annual week-type picker at once, as if its button had been
            ' clicked.
            txt_Semaines_Type_RightButtonClick(Nothing, Nothing)
        Else
            '*** Vérification des semaines types actives ***'
            For Each enr As dsCalendrier.CALENDRIER_SEMAINERow In ClasseGestion.Semaines.Enregistrements
                ' A week counts for the shown year when it starts in that year or when its start
                ' plus 6 days falls in it. For example, a week starting on 28 December counts for
                ' both years, because 6 days later is in January.
                If enr.DATE_DEBUT_SEMAINE.Year = Me.upd_Annee.Value OrElse enr.DATE_DEBUT_SEMAINE.AddDays(6).Year = Me.upd_Annee.Value Then

                    ' Re-ticking the box raises this handler again while the guard is held. The
                    ' branch above then switches the picker button back on, except in read-only
                    ' mode.
                    chk_SemaineType_Annuelle.Checked = True

                    MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1518", "Vous devez d'abord supprimer les définitions des semaines encore actives."), _oBag.Local.GetText(My.Resources.ID_RES, "_#2837", "Modification impossible"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                    _blnCheckEnCours = False

                    Exit Sub
                End If
            Next

            txt_Semaines_Type.RbtnEnabled = False

            ' The year's form data is repositioned only when the year record was actually deleted.
            If ClasseGestion.Annees.Supprimer() Then
                f_Positionne_Donnees_Formulaire()
            End If
        End If


        Me._blnActualisePlanning = True
        _blnCheckEnCours = False

    End Sub

    Private Sub btn_Copier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Copier.Click
        f_Action_Copier_Calendrier()
    End Sub
#End Region

#Region " Gestion interne du module "
    ''' <summary>
    ''' Shows the annual week type in the weekly label and hides its action button. It then fills
    ''' each of the seven day columns from the annual type, with days numbered 1 to 7.
    ''' </summary>
    Private Sub f_Charger_Semaine_Type_Annuelle()

        lbl_SemaineType1.Text = txt_Semaines_Type.BoxText
        btn_Action_SemaineType1.Visible = False

        '*** Parcours des jours de la semaine ***'
        For intIdx As Integer = 1 To 7

            Me.f_Affiche_Information_Jour_Type_Semaine_Annuelle(intIdx)

        Next

    End Sub

    ''' <summary>
    ''' Empties the current-week panel: labels, colours, checkboxes and every time range. It then
    ''' reapplies which week controls are enabled.
    ''' </summary>
    Private Sub f_Efface_Semaine_Courante()
        Dim blnReset As Boolean

        blnReset = False

        ' The guard is taken only when it is free, and released only by the call that took it. A
        ' caller that already holds the guard keeps it. In both cases, the checkbox changes below
        ' are not handled as user actions.
        If Not _blnCheckEnCours Then
            blnReset = True
            _blnCheckEnCours = True
        End If

        Me.lbl_SemaineType1.Text = String.Empty
        Me.lbl_SemaineType1.BackColor = SystemColors.Control
        Me.chk_SemaineType1.Checked = False

        Me.btn_Action_SemaineType1.Visible = False

        For intIdx As Integer = 1 To 7
            ' Controls are found by name with a 0-based suffix. Loop index 1 maps to suffix 0, so
            ' day 1 uses lbl_JourType0, chk_JourType0 and chk_HoraireX0.
            Dim lbl As Label = CType(Panel_Droite.Controls.Item("lbl_JourType" & CType(intIdx - 1, String)), Label)
            Dim chk_Jour As CheckBox = CType(Panel_Droite.Controls.Item("chk_JourType" & CType(intIdx - 1, String)), CheckBox)
            Dim chk_Horaire As CheckBox = CType(Panel_Droite.Controls.Item("chk_HoraireX" & CType(intIdx - 1, String)), CheckBox)
            Dim intPlage As Integer

            lbl.Text = String.Empty
            lbl.BackColor = SystemColors.Control


            chk_Jour.Checked = False
            chk_Horaire.Checked = False

            ' Each day has five range labels named lbl_Plage<day>_<range>, both 0-based. For
            ' example, the fifth range of day 4 is lbl_Plage3_4. Each label is reset to a zero
            ' range and hidden.
            For intPlage = 1 To 5
                lbl = CType(Panel_Droite.Controls.Item("lbl_Plage" & CType(intIdx - 1, String) & "_" & CType(intPlage - 1, String)), Label)
                lbl.Text = "00:00-00:00"
                lbl.Visible = False
                lbl.BackColor = SystemColors.Control
            Next
        Next

        Me.f_Active_Controles_Semaine()

        If blnReset Then _blnCheckEnCours = False
    End Sub

    ''' <summary>
    ''' Shows the label of the first resource that uses this calendar. When no resource uses it, the
    ''' code "BaseCalendar" gets a special localized label. Any other code leaves the text as it
    ''' was.
    ''' </summary>
    Private Sub f_Affiche_informations_Calendrier()
        Dim ListRessources() As dsRessource0.RESSOURCERow


        If Not ClasseGestion.EstCharger Then
            Exit Sub
        End If


        ListRessources = _oPlanning.dsRessource.RESSOURCE.FindByCodCalendrier(ClasseGestion.CodeCalendrier)

        '*** Ajout du libelle de la ressource ***'

        If Not ListRessources Is Nothing AndAlso ListRessources.Length > 0 Then
            Me.txt_Libelle.BoxText = ListRessources(0).LIB_RESSOURCE
        Else
            '**** Traitement specifique echelle de temps ***'
            If ClasseGestion.CodeCalendrier = "BaseCalendar" Then
                Me.txt_Libelle.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1486", "_ Calendrier spécial échelle de temps _")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The year has an annual week type when its record exists and the type code is not blank. The
    ''' type's label is read through the related week-type row. The copy button is enabled only
    ''' outside read-only mode.
    ''' </summary>
    Private Sub f_Affiche_informations_Annee()

        If Not ClasseGestion.EstCharger Then
            Exit Sub
        End If

        If Not ClasseGestion.Annees.Enregistrement Is Nothing AndAlso ClasseGestion.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE.Trim.Length > 0 Then

            ' Changing Checked here raises chk_SemaineType_Annuelle_CheckedChanged when the value
            ' actually changes. That handler treats the change as a user action unless
            ' _blnCheckEnCours is already held.
            Me.chk_SemaineType_Annuelle.Checked = True
            Me.txt_Semaines_Type.BoxText = ClasseGestion.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE

            If _ModeSaisie <> eModeSaisie.Lecture Then Me.btn_Copier.Enabled = True

        Else
            '*** Pas de semaine annuelle ***'
            Me.chk_SemaineType_Annuelle.Checked = False
            Me.txt_Semaines_Type.BoxText = String.Empty
            Me.btn_Copier.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the week title and the seven day labels. The labels assume that p_dteDate is the first
    ''' day of the week shown.
    ''' </summary>
    Private Sub f_Affiche_Information_Semaine(ByVal p_dteDate As DateTime)
        Dim intIdx As Integer
        Dim intNumSemaine As Int16

        ' GetWeekOfYear returns the week number through intNumSemaine, computed against the year
        ' shown in upd_Annee.
        ClasseGestion.GetWeekOfYear(p_dteDate, intNumSemaine, Convert.ToInt16(Me.upd_Annee.Value))

        ' When the start date and the date 7 days later are in the same month, the start prints as
        ' a day number only. For example, a start on the 22nd of a 31-day month gives the 29th, so
        ' only "22" prints. A start on the 25th reaches the next month, so the month name is
        ' added.
        If p_dteDate.Month = p_dteDate.AddDays(7).Month Then
            Me.lbl_TitreSemaine.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0094", _
                                                        "Semaine %1 : du %2 au %3", _
                                                        String.Format("{0:00}", intNumSemaine), _
                                                        String.Format("{0:dd}", p_dteDate), _
                                                        String.Format("{0:dd MMMM yyyy}", p_dteDate.AddDays(6)))
        Else
            Me.lbl_TitreSemaine.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0094", _
                                                            "Semaine %1 : du %2 au %3", _
                                                            String.Format("{0:00}", intNumSemaine), _
                                                            String.Format("{0:dd MMMM}", p_dteDate), _
                                                            String.Format("{0:dd MMMM yyyy}", p_dteDate.AddDays(6)))
        End If

        For intIdx = 0 To 6
            ' Labels 0 to 5 take day names 1 to 6, which are Monday to Saturday. DayOfWeek numbers
            ' Sunday as 0, so the last label cannot use intIdx + 1 = 7 and names Sunday
            ' explicitly.
            If intIdx = 6 Then
                Me.Panel_Droite.Controls.Item("lbl_Jour" & CType(intIdx, String)).Text = _oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Sunday) + "  " + String.Format("{0:dd MMMM yyyy}", p_dteDate.AddDays(intIdx))
            Else
                Me.Panel_Droite.Controls.Item("lbl_Jour" & CType(intIdx, String)).Text = _oBag.Local.DateTimeInfo.GetDayName(intIdx + 1) + "  " + String.Format("{0:dd MMMM yyyy}", p_dteDate.AddDays(intIdx))
            End If
        Next
    End Sub
#End Region
End Class
