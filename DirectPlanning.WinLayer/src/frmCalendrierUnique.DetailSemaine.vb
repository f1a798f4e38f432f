' Builds and shows the week and day detail panel of the single-calendar form from the cells
' selected in the calendar grid. f_Calcul_Detail_Semaine folds every selected day cell into one
' sDetailSemaineUnique. Where the cells disagree, values collapse to "-1" or to an unset date.
' f_Actualise_Detail then renders the stored _sDetailSemaineCourante into labels, the weekly-week
' and day-type boxes, and read-only detail controls per faction. The picker functions open modal
' lists or the day-type editor and return the chosen code through a ByRef argument. The Action
' procedures open the day-type and week-type lists for browsing or editing, then repaint the grid.
Imports DirectPlanning.AppLayer

Partial Public Class frmCalendrierUnique
    Inherits System.Windows.Forms.Form

#Region "Attributs"

#End Region '################################################################## ATTRIBUTS ##################################################################


#Region "Méthodes"

    ''' <summary>
    ''' Micro-fonction rafraichissant le détail de la semaine pour mettre à jour la 
    ''' semaine selectionnée dans la grille, et inversement.
    ''' </summary>
    Private Function f_Calcul_Detail_Semaine() As sDetailSemaineUnique

        ' Accumulator for the merge. In its string fields and in intNumSemaines, "-1" means the
        ' selected cells disagree; an unset dteDateDebut means the same for the period.
        Dim sDetail As New sDetailSemaineUnique
        Dim strCodeJourType As String = String.Empty
        Dim strTypeJour As String = String.Empty
        Dim strCodeSemainehebdo As String = String.Empty
        Dim intOldLigne As Integer
        Dim blnPremiereCellule As Boolean
        Dim intOldColumn As Integer = -1
        Dim intNouveauNumJouralue As Short

        strCodeSemainehebdo = String.Empty

        blnPremiereCellule = True

        intOldLigne = -1
        intOldColumn = -1
        intNouveauNumJouralue = -1

        ' The merge below treats an empty string and an intNumJour of 0 as not yet filled, so the
        ' accumulator has to start cleared.
        sDetail.Efface()

        For Each oRow As CalreVo.Controls.VsDataGridViewCell In gri_Calendrier.SelectedCells
            ' Day data starts at column 6 and each day spans three columns (cell, day-type code,
            ' day type), so only columns 6, 9, 12… are day anchors. A selected code or type column
            ' is skipped here, and its values are read through the anchor instead.
            If oRow.ColumnIndex >= 6 Then
                If (oRow.ColumnIndex - 6) Mod 3 <> 0 Then
                    Continue For
                End If
            Else
                Continue For
            End If

            '--- Récupération si c'est la première fois

            If intOldLigne = -1 Then
                ' The first anchor fixes the week: its row date is the start, start + 6 is the
                ' end, and column 1 gives the week number. A later anchor on a different row
                ' clears all three. intOldLigne keeps the first row, so once cleared they stay
                ' cleared.
                sDetail.dteDateDebut = f_getDateLigne(oRow.RowIndex)
                sDetail.dteDatefin = sDetail.dteDateDebut.AddDays(6)
                sDetail.intNumSemaines = CInt(gri_Calendrier.Rows(oRow.RowIndex).Cells(1).Value)
                intOldLigne = oRow.RowIndex
            Else
                If intOldLigne <> oRow.RowIndex Then
                    sDetail.dteDateDebut = Nothing
                    sDetail.dteDatefin = Date.MaxValue
                    sDetail.intNumSemaines = -1
                End If
            End If

            '---- Semaine Hebdomadaire

            '--- Récupération de la semaine hebdomadaire et gestion multisélection semaine
            strCodeSemainehebdo = gri_Calendrier.Rows(oRow.RowIndex).Cells(4).Value.ToString
            ' An empty weekly code means the row follows the calendar's annual week, so it counts
            ' as equal to that annual code. For example, accumulated "" with a current code equal
            ' to the annual one keeps the current code. Accumulated "X" with a current "" becomes
            ' "-1" unless X is the annual code. Once "-1", the value stays "-1".
            If sDetail.strCodeSemainehebdo.Trim.Length > 0 OrElse (Not blnPremiereCellule AndAlso strCodeSemainehebdo.Trim.Length > 0) Then
                If sDetail.strCodeSemainehebdo <> "-1" Then
                    If strCodeSemainehebdo = String.Empty Then
                        If sDetail.strCodeSemainehebdo <> _oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante) Then sDetail.strCodeSemainehebdo = "-1"
                    ElseIf sDetail.strCodeSemainehebdo = String.Empty Then
                        If strCodeSemainehebdo <> _oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante) Then sDetail.strCodeSemainehebdo = "-1" Else sDetail.strCodeSemainehebdo = strCodeSemainehebdo
                    Else
                        If sDetail.strCodeSemainehebdo <> strCodeSemainehebdo Then sDetail.strCodeSemainehebdo = "-1" Else sDetail.strCodeSemainehebdo = strCodeSemainehebdo
                    End If
                End If
            Else
                ' Reached when nothing non-empty has been accumulated and either this is the first
                ' cell or the current code is empty, so the current code is simply taken.
                sDetail.strCodeSemainehebdo = strCodeSemainehebdo
            End If

            ' The day-type code and the day type sit in the two columns right after the anchor.
            strCodeJourType = gri_Calendrier.Rows(oRow.RowIndex).Cells(oRow.ColumnIndex + 1).Value.ToString
            strTypeJour = gri_Calendrier.Rows(oRow.RowIndex).Cells(oRow.ColumnIndex + 2).Value.ToString

            ' Converts the anchor column to a 1-based weekday: column 6 gives 1, column 9 gives 2,
            ' column 24 gives 7.
            intNouveauNumJouralue = CShort((oRow.ColumnIndex - 6) / 3 + 1)

            ' Different day-type codes collapse to "-1". With the same code, a differing type is
            ' upgraded by precedence. S/SH gives way to any other type, I/IH gives way only to
            ' F/FH, and an F/FH type is kept.
            If sDetail.strCodeJour.Trim.Length > 0 Then
                If sDetail.strCodeJour <> "-1" Then
                    If sDetail.strCodeJour <> strCodeJourType Then
                        sDetail.strCodeJour = "-1"
                    Else
                        If sDetail.strTypeJour <> strTypeJour Then
                            If sDetail.strTypeJour = "S" Or sDetail.strTypeJour = "SH" Then
                                sDetail.strTypeJour = strTypeJour
                            ElseIf sDetail.strTypeJour = "I" Or sDetail.strTypeJour = "IH" Then
                                If strTypeJour = "F" Or strTypeJour = "FH" Then sDetail.strTypeJour = strTypeJour
                            End If
                        End If
                    End If
                End If
            Else
                ' First day code seen. The type is compared only if one was already stored, and
                ' then any difference gives "-1".
                sDetail.strCodeJour = strCodeJourType
                If sDetail.strTypeJour.Trim.Length > 0 Then
                    If sDetail.strTypeJour <> strTypeJour Then
                        sDetail.strTypeJour = "-1"
                    End If
                Else
                    sDetail.strTypeJour = strTypeJour
                End If
            End If

            ' 0 means no weekday yet. The same weekday on several rows (two Mondays, say) keeps
            ' the number, while two different weekdays give -1.
            If sDetail.intNumJour = 0 OrElse sDetail.intNumJour = intNouveauNumJouralue Then
                sDetail.intNumJour = intNouveauNumJouralue
            Else
                sDetail.intNumJour = -1
            End If

            ' Every selected day is recorded, whatever the merge above decided.
            sDetail.Ajoute_Jour(intNouveauNumJouralue, f_getDateLigne(oRow.RowIndex), _oCtrlCalendriers.Code_Calendrier_Unique)

            ' The day-type record is reloaded at each anchor so it matches the latest merged code.
            ' With disagreeing codes no record is kept, and that later stops the faction detail
            ' from being drawn.
            If sDetail.strCodeJour <> "-1" Then
                sDetail.claJour = _oCtrlCalendriers.getJourType(sDetail.strCodeJour)
            Else
                sDetail.claJour = Nothing
            End If

            blnPremiereCellule = False

        Next

        Return sDetail

    End Function

    ''' <summary>
    ''' Renders _sDetailSemaineCourante into the panel. It reads only that field and the calendar
    ''' controller, so the field must already hold the merged selection when this is called.
    ''' </summary>
    Private Sub f_Actualise_Detail()

        Dim intXPosDetail As Integer = 0

        ' When the calendar has no annual week, the detail is flagged as a multiple selection and
        ' the notice says the detail is not available at all, not just for multiple selections.
        If _oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante).Trim.Length = 0 Then
            _sDetailSemaineCourante.blnSelectionMultiple = True
            lbl_Selection_Multiple.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3195", "Le détail de la semaine n'est pas disponible.")
        Else
            lbl_Selection_Multiple.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3102", "Le détail de la semaine n'est pas disponible pour sélection multiple.")
        End If

        '--- MAJ libellé en pleine page

        If _sDetailSemaineCourante.dteDateDebut <> Nothing Then
            ' An unset start date (the Date default, compared through Nothing) means several weeks
            ' are selected.
            lbl_Periode_Calendrier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3076", " pour la semaine %1 du %2 au %3",
                             _sDetailSemaineCourante.intNumSemaines,
                             _sDetailSemaineCourante.dteDateDebut,
                             _sDetailSemaineCourante.dteDatefin)
        Else
            lbl_Periode_Calendrier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3110", "Plusieurs semaines sélectionnées")
        End If


        ' A single weekday gets its name. When one week is selected it also gets its date, start +
        ' intNumJour - 1; for example, intNumJour 3 with a start on the 1st gives the 3rd.
        If _sDetailSemaineCourante.intNumJour > 0 Then
            If _sDetailSemaineCourante.dteDateDebut <> Nothing Then

                lbl_Nom_Jour.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3111", " pour le %1 %2 ",
                                    f_getLibelleJour(_sDetailSemaineCourante.intNumJour),
                                    _sDetailSemaineCourante.dteDateDebut.AddDays(_sDetailSemaineCourante.intNumJour - 1))
            Else
                lbl_Nom_Jour.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3112", " pour le %1 ", f_getLibelleJour(_sDetailSemaineCourante.intNumJour))
            End If
        Else
            If _sDetailSemaineCourante.dteDateDebut <> Nothing Then
                lbl_Nom_Jour.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3112", " pour le %1 ", _sDetailSemaineCourante.dteDateDebut.AddDays(_sDetailSemaineCourante.intNumJour - 1))
            Else
                lbl_Nom_Jour.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3113", "Plusieurs jours sélectionnés")
            End If
        End If

        ' The day-type edit icon and the day label are hidden as soon as either the week or the
        ' weekday is ambiguous.
        If _sDetailSemaineCourante.intNumSemaines = -1 OrElse _sDetailSemaineCourante.intNumJour = -1 Then
            pic_JourType_Modif.Visible = False
            lbl_Nom_Jour.Visible = False
        Else
            pic_JourType_Modif.Visible = True
            lbl_Nom_Jour.Visible = True
        End If

        '--- MAJ semaine hebdo

        txt_SemaineHebdomadaire.RbtnEnabled = True

        ' An empty code means the row inherits the annual week, shown in grey with no erase icon.
        ' "-1" means several weekly weeks, and picking one is disabled. Any other code is a
        ' specific weekly week, shown highlighted.
        If _sDetailSemaineCourante.strCodeSemainehebdo.Trim.Length = 0 Then
            txt_SemaineHebdomadaire.BoxText = _oCtrlCalendriers.getLibSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante)
            txt_SemaineHebdomadaire.BoxRoForeColor = Color.DarkGray
            txt_SemaineHebdomadaire.BoxRoBackColor = Color.White
            txt_SemaineHebdomadaire.LbtnEnabled = True
            pic_SemaineHebomadaire_Efface.Visible = False
        ElseIf _sDetailSemaineCourante.strCodeSemainehebdo = "-1" Then
            txt_SemaineHebdomadaire.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3074", "Plusieurs semaines types sélectionnées")
            txt_SemaineHebdomadaire.LbtnEnabled = False
            txt_SemaineHebdomadaire.BoxRoForeColor = Color.DarkGray
            txt_SemaineHebdomadaire.BoxRoBackColor = Color.White
            pic_SemaineHebomadaire_Efface.Visible = True
        Else
            txt_SemaineHebdomadaire.BoxText = _oCtrlCalendriers.get_Libelle_Semaine(_sDetailSemaineCourante.strCodeSemainehebdo)
            txt_SemaineHebdomadaire.LbtnEnabled = True
            txt_SemaineHebdomadaire.BoxRoForeColor = Color.Black
            txt_SemaineHebdomadaire.BoxRoBackColor = Color.LemonChiffon
            pic_SemaineHebomadaire_Efface.Visible = True
        End If

        ' With neither a specific nor an annual week there is nothing to pick from, so the left
        ' buttons of both boxes are disabled.
        If _sDetailSemaineCourante.strCodeSemainehebdo.Trim.Length = 0 AndAlso _oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante).Trim.Length = 0 Then
            txt_SemaineHebdomadaire.LbtnEnabled = False
            txt_JourType.LbtnEnabled = False
        End If

        '--- Gestion de la couleur du nom du jour

        txt_JourType.RbtnEnabled = True

        If _sDetailSemaineCourante.strCodeJour <> "-1" Then
            txt_JourType.BoxText = _oCtrlCalendriers.get_Libelle_Jour(_sDetailSemaineCourante.strCodeJour)
            txt_JourType.LbtnEnabled = True
            txt_JourType.Font = New Font(txt_JourType.Font, FontStyle.Regular)
            pic_JourType_Efface.Visible = True

            Select Case _sDetailSemaineCourante.strTypeJour
                Case "-1"
                    txt_JourType.BoxRoBackColor = Color.WhiteSmoke
                    txt_JourType.BoxRoForeColor = Color.Black
                Case "S", "SH"
                    txt_JourType.BoxRoBackColor = Color.White
                    txt_JourType.BoxRoForeColor = Color.DarkGray
                    pic_JourType_Efface.Visible = False
                Case "I"
                    txt_JourType.BoxRoBackColor = Color.LemonChiffon
                    txt_JourType.BoxRoForeColor = Color.Black
                    pic_JourType_Efface.Visible = False
                Case "IH"
                    txt_JourType.BoxRoBackColor = Color.MistyRose
                    txt_JourType.BoxRoForeColor = Color.Black
                    pic_JourType_Efface.Visible = False
                Case "F"
                    txt_JourType.BoxRoBackColor = Color.LemonChiffon
                    If _sDetailSemaineCourante.claJour IsNot Nothing AndAlso _sDetailSemaineCourante.claJour.EstCharger Then
                        If _sDetailSemaineCourante.claJour.Enregistrement.CATEGORIE_JOUR_TYPE = eJourType.Individuel Then
                            txt_JourType.BoxRoBackColor = Color.MistyRose
                        End If
                    End If

                    txt_JourType.BoxRoForeColor = Color.Black
                    txt_JourType.Font = New Font(txt_JourType.Font, FontStyle.Bold)
                Case "FH"
                    txt_JourType.BoxRoBackColor = Color.MistyRose
                    If _sDetailSemaineCourante.claJour IsNot Nothing AndAlso _sDetailSemaineCourante.claJour.EstCharger Then
                        If _sDetailSemaineCourante.claJour.Enregistrement.CATEGORIE_JOUR_TYPE = eJourType.Individuel Then
                            txt_JourType.BoxRoBackColor = Color.MistyRose
                        End If
                    End If
                    txt_JourType.BoxRoForeColor = Color.Black
                    txt_JourType.Font = New Font(txt_JourType.Font, FontStyle.Bold)
            End Select

            ' The JT_FERIE day type cannot be erased, modified or replaced. A missing or unloaded
            ' record, or one with an empty code, also loses its erase icon.
            If _sDetailSemaineCourante.claJour IsNot Nothing Then
                If _sDetailSemaineCourante.claJour.EstCharger = True Then
                    Select Case _sDetailSemaineCourante.claJour.CODE_JOUR_TYPE
                        Case "JT_FERIE"
                            pic_JourType_Efface.Visible = False
                            pic_JourType_Modif.Visible = False
                            txt_JourType.RbtnEnabled = False

                        Case Else
                            If _sDetailSemaineCourante.claJour.CODE_JOUR_TYPE.Trim.Length = 0 Then pic_JourType_Efface.Visible = False
                    End Select
                Else
                    pic_JourType_Efface.Visible = False
                End If
            Else
                pic_JourType_Efface.Visible = False
            End If

        Else
            ' The day-type codes disagree, so the box shows the multiple-days text and nothing can
            ' be picked or erased.
            txt_JourType.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3113", "Plusieurs jours sélectionnés")
            txt_JourType.BoxRoBackColor = Color.White
            txt_JourType.BoxRoForeColor = Color.Black
            pic_JourType_Efface.Visible = False
            txt_JourType.LbtnEnabled = False
            txt_JourType.Font = New Font(txt_JourType.Font, FontStyle.Regular)
        End If

        '--- Gestion des positionnement

        If txt_JourType.BoxText.Trim.Length = 0 Then txt_JourType.LbtnEnabled = False
        ' With no weekly week object and an empty week box, editing of both the day type and the
        ' week is switched off.
        If _sDetailSemaineCourante._SemaineHebdo Is Nothing AndAlso txt_SemaineHebdomadaire.BoxText.Trim.Length = 0 Then
            txt_JourType.RbtnEnabled = False
            pic_JourType_Modif.Visible = False
            txt_SemaineHebdomadaire.RbtnEnabled = False
        End If

        '--- Gestion du détail de la journée type
        If pan_Detail_Jours.Controls.ContainsKey("Jour") Then pan_Detail_Jours.Controls("Jour").Dispose() : pan_Detail_Jours.Controls.RemoveByKey("Jour")
        ' Earlier detail controls are looked up by these four names and disposed before new
        ' controls are added under the same names, so the panel never holds two controls with one
        ' key.
        If pan_Detail_Jours.Controls.ContainsKey("Matin") Then pan_Detail_Jours.Controls("Matin").Dispose() : pan_Detail_Jours.Controls.RemoveByKey("Matin")
        If pan_Detail_Jours.Controls.ContainsKey("ApresMidi") Then pan_Detail_Jours.Controls("ApresMidi").Dispose() : pan_Detail_Jours.Controls.RemoveByKey("ApresMidi")
        If pan_Detail_Jours.Controls.ContainsKey("Nuit") Then pan_Detail_Jours.Controls("Nuit").Dispose() : pan_Detail_Jours.Controls.RemoveByKey("Nuit")
        lbl_JourNonTravaille.Visible = False

        ' Detail is drawn only for a loaded day-type record. A full-day faction gets one control.
        ' Otherwise each active faction (morning, afternoon, night) gets its own control, placed
        ' side by side, and a day with no active faction shows the non-working-day label.
        If _sDetailSemaineCourante.claJour IsNot Nothing AndAlso _sDetailSemaineCourante.claJour.EstCharger Then
            If _sDetailSemaineCourante.claJour.FLAG_FACTION_JOUR_ACTIVE Then
                '--- Si le jour est en faction complete
                Dim _Detail As New ctlDetailJourTypeScroll
                _Detail.Name = "Jour"
                _Detail.nbPausesVisible = 2
                _Detail.Controle_Configurer(_oBag, _oPlanning, _sDetailSemaineCourante.claJour.Details_Jour(eFaction.Jour))
                pan_Detail_Jours.Controls.Add(_Detail)
                _Detail.BackColor = Color.White
                _Detail.Visible = True
                _Detail.BringToFront()
                _Detail.ReadOnly = True

            Else
                If _sDetailSemaineCourante.claJour.FLAG_FACTION_MATIN_ACTIVE = False AndAlso _sDetailSemaineCourante.claJour.FLAG_FACTION_APRESMIDI_ACTIVE = False AndAlso _sDetailSemaineCourante.claJour.FLAG_FACTION_NUIT_ACTIVE = False Then
                    lbl_JourNonTravaille.Visible = True
                Else
                    '--- Si le jour est en plusieurs factions
                    If _sDetailSemaineCourante.claJour.FLAG_FACTION_MATIN_ACTIVE Then
                        Dim _Detail As New ctlDetailJourTypeScroll
                        _Detail.Name = "Matin"
                        ' intXPosDetail moves right by each added control's width. With morning
                        ' and night active and width W, morning sits at 0 and night at W.
                        _Detail.Left = intXPosDetail
                        _Detail.nbPausesVisible = 2
                        _Detail.Controle_Configurer(_oBag, _oPlanning, _sDetailSemaineCourante.claJour.Details_Jour(eFaction.Matin))
                        pan_Detail_Jours.Controls.Add(_Detail)
                        _Detail.BackColor = Color.White
                        _Detail.Visible = True
                        _Detail.BringToFront()
                        _Detail.ReadOnly = True
                        intXPosDetail += _Detail.Width
                    End If

                    If _sDetailSemaineCourante.claJour.FLAG_FACTION_APRESMIDI_ACTIVE Then
                        Dim _Detail As New ctlDetailJourTypeScroll
                        _Detail.Name = "ApresMidi"
                        _Detail.Left = intXPosDetail
                        _Detail.nbPausesVisible = 2
                        _Detail.Controle_Configurer(_oBag, _oPlanning, _sDetailSemaineCourante.claJour.Details_Jour(eFaction.AprèsMidi))
                        pan_Detail_Jours.Controls.Add(_Detail)
                        _Detail.BackColor = Color.White
                        _Detail.Visible = True
                        _Detail.BringToFront()
                        _Detail.ReadOnly = True

                        intXPosDetail += _Detail.Width
                    End If

                    If _sDetailSemaineCourante.claJour.FLAG_FACTION_NUIT_ACTIVE Then
                        Dim _Detail As New ctlDetailJourTypeScroll
                        _Detail.Name = "Nuit"
                        _Detail.Left = intXPosDetail
                        _Detail.nbPausesVisible = 2
                        _Detail.Controle_Configurer(_oBag, _oPlanning, _sDetailSemaineCourante.claJour.Details_Jour(eFaction.Nuit))
                        pan_Detail_Jours.Controls.Add(_Detail)
                        _Detail.BackColor = Color.White
                        _Detail.Visible = True
                        _Detail.ReadOnly = True
                        _Detail.BringToFront()
                    End If
                End If
            End If
            ' The multiple-selection notice is shown only when no day-type record is loaded.
            lbl_Selection_Multiple.Visible = False
        Else
            lbl_Selection_Multiple.Visible = True
        End If

        ' Applied last so these restrictions override any button or icon enabled above. Read-only
        ' mode hides all editing, while time-scale mode blocks only day-type editing.
        If _oCtrlCalendriers.Lecture_Seule Then
            txt_JourType.RbtnEnabled = False
            txt_SemaineHebdomadaire.RbtnEnabled = False
            pic_SemaineHebomadaire_Efface.Visible = False
            pic_JourType_Efface.Visible = False
            pic_JourType_Modif.Visible = False
        Else
            If _blnEchelleDeTemps Then
                txt_JourType.RbtnEnabled = False
                pic_JourType_Efface.Visible = False
                pic_JourType_Modif.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Affiche le formulaire de sélection d'un jour type
    ''' </summary>
    ''' <param name="p_strCode">Code du jour retournée</param>
    ''' <returns>Vrai si OK, false si l'utilisateur a annulé la saisie</returns>
    Private Function f_Affiche_Picker_Jour_Type(ByRef p_strCode As String) As Boolean

        ' Modal picker in selection and consultation mode, with public holidays hidden and
        ' p_strCode preselected. p_strCode changes only when the user confirms with OK.
        Using _frm As New frmListeJoursTypeV2(_oBag, _oPlanning)

            _frm.Mode_Selection = True
            _frm.Formulaire_Initialiser()
            _frm.Affiche_Ferie = False
            _frm.Formulaire_Configurer(eModeSaisie.Consultation)
            _frm.Code_Jour_Selectionner = p_strCode
            _frm.StartPosition = FormStartPosition.Manual
            ' Placed 15 pixels right of the mouse, with its bottom edge at the mouse's height.
            _frm.Left = Windows.Forms.Control.MousePosition.X + 15
            _frm.Top = Windows.Forms.Control.MousePosition.Y - _frm.Height

            If _frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                p_strCode = _frm.Code_Jour_Selectionner
                Return True
            Else
                Return False
            End If
        End Using

    End Function

    ''' <summary>
    ''' Affiche le formulaire de sélection des semaines types
    ''' </summary>
    ''' <param name="p_strCode">Code de la semaine renvoyée</param>
    ''' <returns>Vrai si le formulaire valide, faux sinon (annulotion par l'utilisateur)</returns>
    Private Function f_Affiche_Picker_Semaine_Type(ByRef p_strCode As String, Optional ByVal p_intPosition As Integer = -1) As Boolean

        ' Same contract as the day-type picker: p_strCode is preselected and overwritten only on
        ' OK. This list is centred on screen.
        Using _frm As New frmListeSemainesType(_oBag, _oPlanning)

            _frm.Mode_Selection = True
            _frm.Formulaire_Initialiser()
            _frm.Formulaire_Configurer(eModeSaisie.Consultation)
            _frm.Code_Semaine_Selectionner = p_strCode

            _frm.StartPosition = FormStartPosition.CenterScreen

            If _frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                p_strCode = _frm.Code_Semaine_Selectionner
                Return True
            Else
                Return False
            End If
        End Using

    End Function

    ''' <summary>
    ''' Opens the day-type editor. When p_blnNouveau is set it creates an Individuel day type for
    ''' day p_intNumJour of the current week; otherwise it edits p_strCode. Returns True on OK,
    ''' setting p_strCode to the saved code when the editor holds a record, and False on cancel.
    ''' </summary>
    Private Function f_Affiche_Picker_Horaire_Type(ByRef p_strCode As String, ByVal p_blnNouveau As Boolean, Optional ByVal p_intNumJour As Integer = 0) As Boolean

        Using _frm As New frmDetailJourTypeV2(_oBag, _oPlanning, Nothing)
            Dim oGestSem As claAppGestionSemaine

            If p_blnNouveau Then

                oGestSem = New claAppGestionSemaine(_oBag, _oPlanning)

                ' The new day is tied to the calendar's weekly week at the week's start date, so
                ' dteDateDebut must hold a single week. The helper is released right after use.
                _frm.CodeSemaine = oGestSem.GetCodeSemaine(eSemaineType.Hebdo, _oCtrlCalendriers.Code_Calendrier_Unique, _sDetailSemaineCourante.dteDateDebut)
                oGestSem.Decharger()

                _frm.Categorie = eJourType.Individuel
                ' Date of the target day is start + p_intNumJour - 1: day 1 is the start date
                ' itself and day 7 is start + 6.
                _frm.OptionAjout = _sDetailSemaineCourante.dteDateDebut.AddDays(p_intNumJour - 1)

                _frm.Formulaire_Configurer(eModeSaisie.Insertion, p_strCode)
            Else
                _frm.Formulaire_Configurer(eModeSaisie.Modification, p_strCode)
            End If

            _frm.StartPosition = FormStartPosition.Manual
            _frm.Left = Windows.Forms.Control.MousePosition.X + 15
            _frm.Top = Windows.Forms.Control.MousePosition.Y - _frm.Height

            ' The category is set again after configuration, for both creation and modification.
            _frm.Categorie = eJourType.Individuel

            If _frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' On OK the record is saved here with its category forced to Individuel. If the
                ' editor holds no record, True is still returned and p_strCode is left unchanged.
                If _frm.ClasseGestion IsNot Nothing Then
                    _frm.ClasseGestion.Enregistrement.CATEGORIE_JOUR_TYPE = eJourType.Individuel
                    _frm.ClasseGestion.Enregistrer()

                    p_strCode = _frm.ClasseGestion.Enregistrement.COD_JOUR_TYPE

                End If
            Else
                Return False
            End If

            Return True
        End Using

    End Function

    ''' <summary>
    ''' Afficher la fenêtre des jours types
    ''' </summary>
    Private Sub Action_Afficher_Jours_Type()

        ' Not in a Using block, so the form is disposed explicitly at the end.
        Dim _frm As New frmListeJoursTypeV2(_oBag, _oPlanning)

        _frm.Mode_Selection = False 'on est en mode affichage
        _frm.Formulaire_Initialiser()

        ' Editing is allowed only when the planning is neither in consultation nor in restricted
        ' mode and the user has expert access or the parametrage role. Otherwise the list opens
        ' read-only.
        If (frmMain.DefInstance.Planning_Consultation Or frmMain.DefInstance.Planning_Restreint) = False And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Parametrage)) Then
            _frm.Formulaire_Configurer(eModeSaisie.Modification)
        Else
            _frm.Formulaire_Configurer(eModeSaisie.Consultation)
        End If

        _frm.ShowDialog(Me)

        ' When the list reports planning changes, the form flags them and reloads its list. The
        ' grid is repainted in every case.
        If _frm.Actualise_Planning Then
            Me._blnActualisePlanning = True
            f_Actualiser_Liste()
        End If

        gri_Calendrier.Refresh()

        _frm.Dispose()
        _frm = Nothing
    End Sub

    ''' <summary>
    ''' Ouverture de la fenetre des semaines types sur click du lien
    ''' </summary>
    Private Sub Action_Afficher_Semaines_Type()

        ' Same flow as the day-type list, applied to week types.
        Dim _frm As New frmListeSemainesType(_oBag, _oPlanning)

        _frm.Mode_Selection = False 'on est en mode affichage
        _frm.Formulaire_Initialiser()

        If (frmMain.DefInstance.Planning_Consultation Or frmMain.DefInstance.Planning_Restreint) = False And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Parametrage)) Then
            _frm.Formulaire_Configurer(eModeSaisie.Modification)
        Else
            _frm.Formulaire_Configurer(eModeSaisie.Consultation)
        End If

        _frm.ShowDialog(Me)

        If _frm.Actualise_Planning Then
            Me._blnActualisePlanning = True
            f_Actualiser_Liste()
        End If

        gri_Calendrier.Refresh()

        _frm.Dispose()
        _frm = Nothing
    End Sub

#End Region '################################################################### METHODES ##################################################################


End Class
