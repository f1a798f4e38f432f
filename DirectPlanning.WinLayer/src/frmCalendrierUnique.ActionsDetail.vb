' Event handlers and actions for the detail panel and the year controls of the single-calendar
' form. They edit the shown week's day types, schedules and weekly or annual week types, and copy
' the calendar or the selected weeks or days to other resources' calendars. Each action writes
' through _oCtrlCalendriers, redraws the affected grid cells or rows, and sets
' _blnActualisePlanning so the planning is refreshed afterwards. Most actions read and update
' _sDetailSemaineCourante, which f_Rafraichir_Detail rebuilds from the stored data. Grid day
' columns follow the rule column = (day - 1) * 3 + 6, so day 1 starts at column 6 and day 7 at
' column 24.
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppLayer.Formulaires

Partial Public Class frmCalendrierUnique
    Inherits Form

    ''' <summary>
    ''' Clears the day type of every day in the current detail by passing an empty code to
    ''' set_Jour_Type. Each day's cell is redrawn at (shtNumJour - 1) * 3 + 6, so day 3 is column
    ''' 12. The detail is rebuilt only after all days are written. The result is always True.
    ''' </summary>
    Private Function f_Action_Detail_Efface_Jour_Type(ByVal p_IntNumJour As Integer) As Boolean
        For Each sJourCourant As sCopieSemaine In _sDetailSemaineCourante.tabJours
            _oCtrlCalendriers.set_Jour_Type(_oCtrlCalendriers.Code_Calendrier_Unique, sJourCourant.dteDateSemaine, sJourCourant.shtNumJour, String.Empty, True, False)
            f_Actualise_Cellule((sJourCourant.shtNumJour - 1) * 3 + 6, Me.f_getLigneDate(sJourCourant.dteDateSemaine))
            _blnActualisePlanning = True
        Next
        f_Rafraichir_Detail()

        Return True
    End Function
    ''' <summary>
    ''' Lets the user pick the schedule for one day, p_IntNumJour, of the detail week, then stores
    ''' it and shows it as a specific schedule (type "IH", shown in bold on a MistyRose background).
    ''' Returns False only when the picker is cancelled.
    ''' </summary>
    Private Function f_Action_Detail_Ajout_Modif_Horaire_Type(ByVal p_IntNumJour As Integer) As Boolean
        Dim strCodeJour As String = String.Empty
        Dim blnSaisieJoursSpecifiques As Boolean = True

        ' Commits any pending grid edit and rebuilds the detail first, so claJour and the dates
        ' read below match what is stored.
        gri_Calendrier.EndEdit()
        txt_JourType.Focus()
        f_Rafraichir_Detail()

        ' With no loaded day, the picker opens with an empty code and specific-day entry on. With
        ' a loaded day, it opens on that day's code, and specific entry stays on unless the day is
        ' Flexible.
        If Not _sDetailSemaineCourante.claJour Is Nothing Then 'Horaire spécifique
            strCodeJour = _sDetailSemaineCourante.claJour.CODE_JOUR_TYPE
            blnSaisieJoursSpecifiques = False
            If _sDetailSemaineCourante.claJour.Categorie <> eCategorieJour.Flexible Then blnSaisieJoursSpecifiques = True
        End If

        ' The code written below is whatever strCodeJour holds once the picker returns True.
        If Not Me.f_Affiche_Picker_Horaire_Type(strCodeJour, blnSaisieJoursSpecifiques, p_IntNumJour) Then Return False

        ' The schedule is stored against the week's start date with the day number, not against
        ' each day's own date.
        _oCtrlCalendriers.set_Horaire_Type(_oCtrlCalendriers.Code_Calendrier_Unique, _sDetailSemaineCourante.dteDateDebut, p_IntNumJour, strCodeJour)

        With txt_JourType
            .BoxText = _oCtrlCalendriers.get_Libelle_Jour(strCodeJour)
            .BoxBackColor = Color.MistyRose
            .Font = New Font(.Font, FontStyle.Bold)
            _blnActualisePlanning = True
            f_Actualise_Cellule((p_IntNumJour - 1) * 3 + 6, Me.f_getLigneDate(_sDetailSemaineCourante.dteDateDebut))
            _sDetailSemaineCourante.strCodeJour = strCodeJour
            _sDetailSemaineCourante.strTypeJour = "IH"
            ' A loaded day object is reloaded from the new code so the detail panel reflects the
            ' schedule just written.
            If Not _sDetailSemaineCourante.claJour Is Nothing Then
                _sDetailSemaineCourante.claJour.Decharger()
                _sDetailSemaineCourante.claJour.Charger(strCodeJour)
            End If
            Me.f_Rafraichir_Detail()
            Return True
        End With
    End Function
    ''' <summary>
    ''' Lets the user pick a day type starting from the detail's current code, then writes it to
    ''' every day of the detail and marks it as type "I". Returns False when the picker is cancelled
    ''' or when any write fails.
    ''' </summary>
    Private Function f_Action_Detail_Ajout_Modif_Jour_Type(ByVal p_IntNumJour As Integer) As Boolean
        Dim strCodeJour As String = String.Empty
        Dim blnSaisieJoursSpecifiques As Boolean = True

        gri_Calendrier.EndEdit()
        txt_JourType.Focus()
        f_Rafraichir_Detail()

        strCodeJour = _sDetailSemaineCourante.strCodeJour

        If Not Me.f_Affiche_Picker_Jour_Type(strCodeJour) Then Return False

        With txt_JourType
            .BoxText = _oCtrlCalendriers.get_Libelle_Jour(strCodeJour)
            .BoxRoBackColor = Color.LemonChiffon
            .BoxRoForeColor = Color.Black
            .Font = New Font(.Font, FontStyle.Bold)
            ' The detail's code and type are updated before the writes. If a write fails, the
            ' method returns at once: days already written stay written, and the planning flag is
            ' not set.
            _sDetailSemaineCourante.strCodeJour = strCodeJour
            _sDetailSemaineCourante.strTypeJour = "I"
            For Each sJourCourant As sCopieSemaine In _sDetailSemaineCourante.tabJours
                If Not _oCtrlCalendriers.set_Jour_Type(_oCtrlCalendriers.Code_Calendrier_Unique, sJourCourant.dteDateSemaine, sJourCourant.shtNumJour, strCodeJour, False, True) Then Return False
                f_Actualise_Cellule((sJourCourant.shtNumJour - 1) * 3 + 6, Me.f_getLigneDate(sJourCourant.dteDateSemaine))
            Next
            _blnActualisePlanning = True
            Me.f_Rafraichir_Detail()
            Return True
        End With
    End Function
    ''' <summary>
    ''' Opens the day-type form read-only for the given code. The dialog is shown only when the form
    ''' accepts the configuration. Using disposes the form when it closes.
    ''' </summary>
    Private Sub f_Action_Detail_Visu_Jour_Type(ByVal p_strCodeJour As String)
        Dim strCodeJour As String = String.Empty

        Using ofrmDetailJourType As New frmDetailJourTypeV2(_oBag, _oPlanning)
            If ofrmDetailJourType.Formulaire_Configurer(DirectPlanning.eModeSaisie.Lecture_Seule, p_strCodeJour) Then
                ofrmDetailJourType.ShowDialog(Me)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Opens the week-type form read-only. Unlike the day view, the configuration result is not
    ''' checked before the dialog is shown.
    ''' </summary>
    Private Sub f_Action_Detail_Visu_Semaine_Type(ByVal p_strCodeSemaine As String)
        Using ofrmDetailSemaineType As New frmDetailSemaineTypeV2(_oBag, _oPlanning, Nothing)
            ofrmDetailSemaineType.Formulaire_Configurer(DirectPlanning.eModeSaisie.Lecture_Seule, p_strCodeSemaine)
            ofrmDetailSemaineType.ShowDialog(Me)
        End Using
    End Sub
    ''' <summary>
    ''' Removes the weekly week type from each day of the detail by writing an empty code. It uses
    ''' each day's own strCodeCalendrier rather than the form's single calendar. Each whole row is
    ''' redrawn because a week type affects every day of the row.
    ''' </summary>
    Private Sub f_Action_Efface_Semaine_Type()
        For Each sJourCourant As sCopieSemaine In _sDetailSemaineCourante.tabJours
            _oCtrlCalendriers.set_Semaine_Hebdomadaire(sJourCourant.strCodeCalendrier, sJourCourant.dteDateSemaine, "")
            f_Actualise_Ligne(Me.f_getLigneDate(sJourCourant.dteDateSemaine))
            _blnActualisePlanning = True
        Next
        f_Rafraichir_Detail()
    End Sub
    ''' <summary>
    ''' Asks for confirmation with the resource code and label as %1 and the current year as %2. On
    ''' Yes it deletes the annual week definition for that calendar and year.
    ''' </summary>
    Private Sub f_Action_Efface_Semaine_Type_Annuelle()
        With _oBag.Local
            If MessageBox.Show(.GetText(My.Resources.ID_RES, "_#3114", _
                                        "Vous allez supprimer le calendrier de %1 pour l'année %2." & _
                                        "%/" & _
                                        "Cette action entraine la suppression de l'ensemble des semaines et jours spécifiques." & _
                                        "%/" & _
                                        "Confirmez-vous cette action ?", _
                                        New String() {_oCtrlCalendriers.get_Code_Ressource_Calendrier(_oCtrlCalendriers.Code_Calendrier_Unique) & " - " & _
                                                     _oCtrlCalendriers.get_Lib_Ressource_Calendrier(_oCtrlCalendriers.Code_Calendrier_Unique), _
                                                     CStr(_oAnneeCourante)}), _
                                  _oBag.Local.GetText(My.Resources.ID_RES, "_#0300", _
                                                      "Confirmation de suppression", _
                                                      New String() {}), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                ' On failure only a message is shown. On success the whole year is reloaded with
                ' f_Visualiser_Annee, since every row may have changed.
                If Not _oCtrlCalendriers.Efface_Semaine_Annuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante) Then
                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3115", "La suppression du calendrier n'est pas possible", New String() {}))
                Else
                    f_Visualiser_Annee(_oAnneeCourante)
                    _blnActualisePlanning = True
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Runs the week picker first, so a cancel returns False before any grid edit is committed or
    ''' anything is written.
    ''' </summary>
    Private Function f_Action_Detail_Ajout_Modif_Semaine_Hebdomadaire() As Boolean
        Dim strCodeSemaine As String = String.Empty
        If Not Me.f_Affiche_Picker_Semaine_Type(strCodeSemaine, -1) Then Return False
        gri_Calendrier.EndEdit()
        f_Rafraichir_Detail()

        ' Every day of the detail receives the chosen code, even an empty one, and its row is
        ' redrawn. Only a non-empty code is kept in the detail and raises the planning flag. The
        ' result is True once the picker is confirmed.
        For Each sJourCourant As sCopieSemaine In _sDetailSemaineCourante.tabJours
            _oCtrlCalendriers.set_Semaine_Hebdomadaire(_oCtrlCalendriers.Calendrier_Unique, sJourCourant.dteDateSemaine, strCodeSemaine)
            f_Actualise_Ligne(Me.f_getLigneDate(sJourCourant.dteDateSemaine))
        Next
        If strCodeSemaine.Trim.Length > 0 Then
            _sDetailSemaineCourante.strCodeSemainehebdo = strCodeSemaine
            f_Rafraichir_Detail()
            _blnActualisePlanning = True
        End If
        Return True
    End Function
    ''' <summary>
    ''' Copies the whole current calendar for the current year to the calendars of the chosen
    ''' resources, or of all resources. The copy is taken once, then pasted to each destination, and
    ''' a single summary message is shown.
    ''' </summary>
    Private Sub f_Action_Copier_Calendrier_Vers()
        Dim ofrmSelectionMa As New frmSelectionMachine(_oBag, _oPlanning)
        Dim oAppressource As New claAppGestionRessource(_oBag, _oPlanning)
        Dim nOptionsCopie As sOptionsCopie
        Dim blnRetour As Boolean
        Dim intRetourGlobal As TriState = TriState.True

        ofrmSelectionMa.StartPosition = FormStartPosition.CenterParent
        ofrmSelectionMa.PreSelection = False

        ' The resource object is used only to read each selected resource's calendar code.
        oAppressource.Lecture_Seule = True

        nOptionsCopie.Defaut() 'Reset par défaut les options de copie
        ofrmSelectionMa.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#3214", "Copier vers les calendriers suivants :", New String() {})
        ofrmSelectionMa.Formulaire_Configurer()
        ' A cancelled selection disposes the form and stops before anything is copied.
        If ofrmSelectionMa.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            ofrmSelectionMa.Dispose()
            Exit Sub
        End If
        'Sauvegarde du calendrier courant dans le presse papier clipboard
        _oCtrlCalendriers.Copie_Calendrier(_oCtrlCalendriers.Code_Calendrier_Unique)

        ' Selected resources are loaded one by one. A resource that fails to load, or that already
        ' uses this calendar, is skipped. Decharger runs after every entry either way. Resources
        ' that share a calendar each cause a paste to it.
        If Not ofrmSelectionMa.Toutes_Machines Then
            For Each strRes As String In ofrmSelectionMa.Selection
                If oAppressource.Charger(strRes) AndAlso oAppressource.Enregistrement.COD_CALENDRIER <> _oCtrlCalendriers.Code_Calendrier_Unique Then
                    blnRetour = _oCtrlCalendriers.Coller_Calendrier(oAppressource.Enregistrement.COD_CALENDRIER, _oAnneeCourante)
                    ' The result starts at True. The first failed paste moves it to UseDefault,
                    ' after which the checks are skipped, so it stays there for the rest of the
                    ' loop.
                    If intRetourGlobal <> TriState.UseDefault Then
                        If Not blnRetour Then
                            If intRetourGlobal = TriState.True Then intRetourGlobal = TriState.UseDefault
                        Else
                            If intRetourGlobal = TriState.False Then intRetourGlobal = TriState.UseDefault
                        End If
                    End If
                    _blnActualisePlanning = True
                End If
                oAppressource.Decharger()
            Next
        Else
            ' For all resources, Select with empty filter and sort returns every current row
            ' (deleted rows excluded). Rows whose calendar is the source calendar are skipped.
            For Each oRowCourantes As dsRessource0.RESSOURCERow In CType(_oPlanning.dsRessource.RESSOURCE, Data.DataTable).Select("", "", DataViewRowState.CurrentRows)
                If oRowCourantes.COD_CALENDRIER <> _oCtrlCalendriers.Code_Calendrier_Unique Then
                    blnRetour = _oCtrlCalendriers.Coller_Calendrier(oRowCourantes.COD_CALENDRIER, _oAnneeCourante)
                    If intRetourGlobal <> TriState.UseDefault Then
                        If Not blnRetour Then
                            If intRetourGlobal = TriState.True Then intRetourGlobal = TriState.UseDefault
                        Else
                            If intRetourGlobal = TriState.False Then intRetourGlobal = TriState.UseDefault
                        End If
                    End If
                    _blnActualisePlanning = True
                End If
            Next
        End If


        ' The summary message follows the result gathered over all pastes: success for True and
        ' partial failure for UseDefault.
        Select Case intRetourGlobal
            Case TriState.False
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3176", "Aucune action effectuée (aucun calendrier défini pour la ou les destinations).", New String() {}), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case TriState.True
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3177", "Opération réalisée avec succès.", New String() {}), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case TriState.UseDefault
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3178", "Certaines actions n'ont pas été réalisées (aucun calendrier défini pour la ou les destinations).", New String() {}), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
        ofrmSelectionMa.Dispose()
        ofrmSelectionMa = Nothing
    End Sub
    ''' <summary>
    ''' Copies only what is selected in the grid, on the same dates, to other resources' calendars.
    ''' Annual week and public holidays are excluded from the copy options. Whole selected rows copy
    ''' weeks, selected cells copy single days, and any other selection type copies nothing.
    ''' </summary>
    Private Sub f_Action_Copier_Selection_Vers()
        Dim ofrmSelectionMa As New frmSelectionMachine(_oBag, _oPlanning)
        Dim oAppressource As New claAppGestionRessource(_oBag, _oPlanning)
        Dim nOptionsCopie As sOptionsCopie
        Dim intRetourGlobal As TriState = TriState.True
        Dim blnRetour As Boolean

        ofrmSelectionMa.StartPosition = FormStartPosition.CenterParent
        oAppressource.Lecture_Seule = True

        nOptionsCopie.Defaut() 'Reset par défaut les options de copie
        nOptionsCopie.blnJoursFeries = False 'on ne copie pas les joursFeries
        ofrmSelectionMa.PreSelection = False
        ofrmSelectionMa.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#3214", "Copier vers les calendriers suivants :", New String() {})
        ofrmSelectionMa.Formulaire_Configurer()
        If ofrmSelectionMa.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            ofrmSelectionMa.Dispose()
            Exit Sub
        End If
        ' These options are set after the dialog, so every Copie_Semaines and Copie_Jour call
        ' below leaves out the annual week and public holidays.
        nOptionsCopie.blnSemaineAnnuelle = False
        nOptionsCopie.blnJoursFeries = False
        If Not ofrmSelectionMa.Toutes_Machines Then
            For Each strRes As String In ofrmSelectionMa.Selection
                If oAppressource.Charger(strRes) AndAlso oAppressource.Enregistrement.COD_CALENDRIER <> _oCtrlCalendriers.Code_Calendrier_Unique Then
                    ' The selection is re-read for each destination calendar, so every destination
                    ' receives the same set of weeks or days.
                    Select Case gri_Calendrier.CurrentSelectionType
                        Case eDataGridViewTypeSelection.LignesComplete
                            For Each intLigneCourante As Integer In gri_Calendrier.CurrentSelectionRows.Values
                                Dim dteDateSelect As Date = Me.f_getDateLigne(intLigneCourante)
                                blnRetour = _oCtrlCalendriers.Copie_Semaines(_oCtrlCalendriers.Code_Calendrier_Unique, dteDateSelect, oAppressource.Enregistrement.COD_CALENDRIER, dteDateSelect, nOptionsCopie)
                                If intRetourGlobal <> TriState.UseDefault Then
                                    If Not blnRetour Then
                                        If intRetourGlobal = TriState.True Then intRetourGlobal = TriState.UseDefault
                                    Else
                                        If intRetourGlobal = TriState.False Then intRetourGlobal = TriState.UseDefault
                                    End If
                                End If
                                _blnActualisePlanning = True
                            Next
                        Case eDataGridViewTypeSelection.Cellules
                            For Each oCoordoneeCourante As sDataGridViewCellCoordinate In gri_Calendrier.CurrentSelectionCells.Values
                                Dim dteDateSelect As Date = Me.f_getDateLigne(oCoordoneeCourante.Row)
                                ' Turns a grid column back into a day number with integer
                                ' division. Column 13 gives (13 - 6) \ 3 + 1 = 3, and columns 6 to
                                ' 8 all give day 1.
                                Dim intNumJour As Integer = (oCoordoneeCourante.Column - 6) \ 3 + 1
                                blnRetour = _oCtrlCalendriers.Copie_Jour(_oCtrlCalendriers.Code_Calendrier_Unique, dteDateSelect, intNumJour, oAppressource.Enregistrement.COD_CALENDRIER, dteDateSelect, intNumJour, nOptionsCopie)
                                If intRetourGlobal <> TriState.UseDefault Then
                                    If Not blnRetour Then
                                        If intRetourGlobal = TriState.True Then intRetourGlobal = TriState.UseDefault
                                    Else
                                        If intRetourGlobal = TriState.False Then intRetourGlobal = TriState.UseDefault
                                    End If
                                End If
                                _blnActualisePlanning = True
                            Next
                    End Select
                End If
                oAppressource.Decharger()
            Next
        Else
            ' Same per-row logic as above, applied to every current resource row whose calendar
            ' differs from the source.
            For Each oRowCourantes As dsRessource0.RESSOURCERow In CType(_oPlanning.dsRessource.RESSOURCE, Data.DataTable).Select("", "", DataViewRowState.CurrentRows)
                If oRowCourantes.COD_CALENDRIER <> _oCtrlCalendriers.Code_Calendrier_Unique Then
                    Select Case gri_Calendrier.CurrentSelectionType
                        Case eDataGridViewTypeSelection.LignesComplete
                            For Each intLigneCourante As Integer In gri_Calendrier.CurrentSelectionRows.Values
                                Dim dteDateSelect As Date = Me.f_getDateLigne(intLigneCourante)
                                blnRetour = _oCtrlCalendriers.Copie_Semaines(_oCtrlCalendriers.Code_Calendrier_Unique, dteDateSelect, oRowCourantes.COD_CALENDRIER, dteDateSelect, nOptionsCopie)
                                If intRetourGlobal <> TriState.UseDefault Then
                                    If Not blnRetour Then
                                        If intRetourGlobal = TriState.True Then intRetourGlobal = TriState.UseDefault
                                    Else
                                        If intRetourGlobal = TriState.False Then intRetourGlobal = TriState.UseDefault
                                    End If
                                End If
                                _blnActualisePlanning = True
                            Next
                        Case eDataGridViewTypeSelection.Cellules
                            For Each oCoordoneeCourante As sDataGridViewCellCoordinate In gri_Calendrier.CurrentSelectionCells.Values
                                Dim dteDateSelect As Date = Me.f_getDateLigne(oCoordoneeCourante.Row)
                                Dim intNumJour As Integer = (oCoordoneeCourante.Column - 6) \ 3 + 1
                                blnRetour = _oCtrlCalendriers.Copie_Jour(_oCtrlCalendriers.Code_Calendrier_Unique, dteDateSelect, intNumJour, oRowCourantes.COD_CALENDRIER, dteDateSelect, intNumJour, nOptionsCopie)
                                If intRetourGlobal <> TriState.UseDefault Then
                                    If Not blnRetour Then
                                        If intRetourGlobal = TriState.True Then intRetourGlobal = TriState.UseDefault
                                    Else
                                        If intRetourGlobal = TriState.False Then intRetourGlobal = TriState.UseDefault
                                    End If
                                End If
                                _blnActualisePlanning = True
                            Next
                    End Select
                End If
            Next
        End If
        ' One message for the whole operation, chosen from the same aggregated result as the
        ' full-calendar copy.
        Select Case intRetourGlobal
            Case TriState.False
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3176", "Aucune action effectuée (aucun calendrier défini pour la ou les destinations).", New String() {}), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case TriState.True
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3177", "Opération réalisée avec succès.", New String() {}), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case TriState.UseDefault
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3178", "Certaines actions n'ont pas été réalisées (aucun calendrier défini pour la ou les destinations).", New String() {}), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select

        ofrmSelectionMa.Dispose()
        ofrmSelectionMa = Nothing
    End Sub
    ''' <summary>
    ''' Maps 1 to 7 to localized names, Monday through Sunday. Any other value returns an empty
    ''' string.
    ''' </summary>
    Private Function f_getLibelleJour(ByVal p_intJour As Integer) As String
        Select Case p_intJour
            Case 1
                Return _oBag.Local.GetText(My.Resources.ID_RES, "_#0635", "Lundi", New String() {})
            Case 2
                Return _oBag.Local.GetText(My.Resources.ID_RES, "_#0636", "Mardi", New String() {})
            Case 3
                Return _oBag.Local.GetText(My.Resources.ID_RES, "_#0637", "Mercredi", New String() {})
            Case 4
                Return _oBag.Local.GetText(My.Resources.ID_RES, "_#0638", "Jeudi", New String() {})
            Case 5
                Return _oBag.Local.GetText(My.Resources.ID_RES, "_#0639", "Vendredi", New String() {})
            Case 6
                Return _oBag.Local.GetText(My.Resources.ID_RES, "_#0640", "Samedi", New String() {})
            Case 7
                Return _oBag.Local.GetText(My.Resources.ID_RES, "_#0641", "Dimanche", New String() {})
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Despite its name, this handles the day-type clear picture and clears the day types of the
    ''' current detail.
    ''' </summary>
    Private Sub pic_Semaine_Hebdo_Efface_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_JourType_Efface.Click
        Me.f_Action_Detail_Efface_Jour_Type(_sDetailSemaineCourante.intNumJour)
    End Sub
    Private Sub pic_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        pic_JourType_Modif.MouseHover, _
        pic_JourType_Efface.MouseHover, _
        pic_SemaineHebomadaire_Efface.MouseHover, _
        pic_Efface_Annuelle.MouseHover

        ' The hand cursor shows that these pictures respond to a click.
        CType(sender, PictureBox).Cursor = Cursors.Hand
    End Sub
    ''' <summary>
    ''' The day number comes from the sender's Tag through late binding on Object and is converted
    ''' to Integer. An invalid Tag fails at run time.
    ''' </summary>
    Private Sub pic_Jour_Efface_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intJour As Integer = sender.tag
        f_Action_Detail_Efface_Jour_Type(intJour)
    End Sub
    Private Sub pic_Jour_Modif_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intJour As Integer = sender.tag
        f_Action_Detail_Ajout_Modif_Horaire_Type(intJour)
    End Sub
    Private Sub txt_Jour_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intJour As Integer = sender.tag
        f_Action_Detail_Ajout_Modif_Jour_Type(intJour)
    End Sub
    ''' <summary>
    ''' Shows the current detail's day type only when its day number is between 1 and 7. The Tag
    ''' value read here does not affect which code is shown.
    ''' </summary>
    Private Sub txt_Jour_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intJour As Integer = sender.tag

        If _sDetailSemaineCourante.intNumJour >= 1 AndAlso _sDetailSemaineCourante.intNumJour <= 7 Then f_Action_Detail_Visu_Jour_Type(_sDetailSemaineCourante.strCodeJour)
    End Sub
    Private Sub txt_JourType_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_JourType.RightButtonClick
        Me.f_Action_Detail_Ajout_Modif_Jour_Type(_sDetailSemaineCourante.intNumJour)
    End Sub
    ''' <summary>
    ''' Shows the weekly week type when one is set. Otherwise it shows the annual week type of the
    ''' current calendar for the displayed year.
    ''' </summary>
    Private Sub txt_SemaineHebdomadaire_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SemaineHebdomadaire.LeftButtonClick
        If _sDetailSemaineCourante.strCodeSemainehebdo.Trim.Length > 0 Then
            Me.f_Action_Detail_Visu_Semaine_Type(_sDetailSemaineCourante.strCodeSemainehebdo)
        Else
            Me.f_Action_Detail_Visu_Semaine_Type(_oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante))
        End If
    End Sub
    ''' <summary>
    ''' Nothing opens when the detail has no day code, which avoids a read-only view of an empty
    ''' code.
    ''' </summary>
    Private Sub txt_JourType_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_JourType.LeftButtonClick
        If _sDetailSemaineCourante.strCodeJour.Trim.Length > 0 Then Me.f_Action_Detail_Visu_Jour_Type(_sDetailSemaineCourante.strCodeJour)
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Close()
    End Sub
    Private Sub txt_Annee_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Annee.KeyDown
        ' Digit keys, from the main row or the keypad, pass through untouched. Enter may reload
        ' the year. Backspace, Left and Right pass through. Every other key, Delete included, is
        ' suppressed.
        If Not (e.KeyCode >= Keys.D0 AndAlso e.KeyCode <= Keys.D9) AndAlso Not (e.KeyCode >= Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9) Then
            If e.KeyCode = Keys.Enter Then
                Dim intAnneeSaisie As Integer
                ' Enter reloads only when the text parses, passes the same above-1990 rule as
                ' Validating, and differs from the displayed year.
                If Integer.TryParse(txt_Annee.Text, intAnneeSaisie) AndAlso intAnneeSaisie > 1990 AndAlso _oAnneeCourante <> intAnneeSaisie Then Me.f_Visualiser_Annee(intAnneeSaisie)
                Exit Sub
            Else
                If Not (e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right) Then
                    e.Handled = True
                    e.SuppressKeyPress = True
                    Exit Sub
                Else
                    Exit Sub
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Cancelling keeps focus in the year box. Text that is not numeric, or a year of 1990 or
    ''' below, is refused.
    ''' </summary>
    Private Sub txt_Annee_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Annee.Validating
        Dim blnCancel As Boolean = False
        If IsNumeric(txt_Annee.Text) Then
            Dim intAnnee As Integer = Integer.Parse(txt_Annee.Text)
            If intAnnee <= 1990 Then blnCancel = True
        Else
            blnCancel = True
        End If
        e.Cancel = blnCancel
    End Sub
    ''' <summary>
    ''' Runs only after Validating has accepted the text, so the parse here follows the same checks.
    ''' The year reloads only when it differs from the one shown.
    ''' </summary>
    Private Sub txt_Annee_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Annee.Validated
        If _oAnneeCourante <> Integer.Parse(txt_Annee.Text) Then Me.f_Visualiser_Annee(Integer.Parse(txt_Annee.Text))
    End Sub
    ''' <summary>
    ''' Toggles the detail panel according to its current visibility.
    ''' </summary>
    Private Sub btn_Affiche_Masque_Detail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Affiche_Masque_Detail.Click
        If pan_Detail_Jours.Visible Then
            f_Afficher_Detail(False)
        Else
            f_Afficher_Detail(True)
        End If
    End Sub
    ''' <summary>
    ''' Moves to the next year by editing the text directly, without going through Validating. An
    ''' open week-selection form is kept on the same year before the grid reloads.
    ''' </summary>
    Private Sub btn_Annee_Suiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annee_Suiv.Click
        txt_Annee.Text = CStr(Integer.Parse(txt_Annee.Text) + 1)
        If Not _frmSelectionSemaine Is Nothing Then _frmSelectionSemaine.Annee = Integer.Parse(txt_Annee.Text)
        Me.f_Visualiser_Annee(Integer.Parse(txt_Annee.Text))
    End Sub
    ''' <summary>
    ''' Same as the next-year button, moving back one year.
    ''' </summary>
    Private Sub btn_Annee_Prec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annee_Prec.Click
        txt_Annee.Text = CStr(Integer.Parse(txt_Annee.Text) - 1)
        If Not _frmSelectionSemaine Is Nothing Then _frmSelectionSemaine.Annee = Integer.Parse(txt_Annee.Text)
        Me.f_Visualiser_Annee(Integer.Parse(txt_Annee.Text))
    End Sub
End Class
