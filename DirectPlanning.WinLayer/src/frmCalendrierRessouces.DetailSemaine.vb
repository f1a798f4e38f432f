' Fills the week-detail panel of the resource calendar form from the current week selection held
' in _sDetailSemaineCourante, and opens the dialogs used to pick or edit day types, week types and
' schedule types. f_Actualise_Detail writes the seven day boxes in layers: annual week first, then
' weekly week, then exception week. Each later layer overwrites text written by the earlier ones.
' Read-only and empty-text restrictions are applied last, so they override everything set before
' them. The picker functions open a modal dialog near the mouse pointer, return True only on OK
' and pass the chosen code back through their ByRef parameter. The list actions and the erase
' function set _blnActualisePlanning when something has changed.
Imports DirectPlanning.DBObjects

Partial Class frmCalendrierRessouces
    Inherits System.Windows.Forms.Form

#Region " Déclarations "

#End Region

#Region " Gestion du détail d'une semaine "

    ''' <summary>
    ''' Affichage du détail d'une semaine dans le panneau de saisie
    ''' </summary>
    Private Sub f_Actualise_Detail()

        ' Becomes True when the annual week code is blank. It then replaces the three-layer day
        ' fill with blank, disabled day boxes.
        Dim blnErreur As Boolean = False
        Dim TxtBox As CalreVo.Controls.VSTextBox
        Dim intCpt, intNumCal As Integer
        Dim strJourType As String
        Dim blnIsAnnee, blnIsDimanche As Boolean
        Dim oColor As System.Drawing.Color
        ' Vérifie les semaines
        ' Semaine annuelle
        Me.txt_Semaine_Annuelle.RbtnEnabled = True
        ' "-1" in the annual week code marks a selection spanning several annual week types. The
        ' box shows a localized message instead of a label, and its left button is disabled
        ' because there is no single week to open.
        If (_sDetailSemaineCourante.strCodeSemaineAnnuelle = ("-1")) Then
            txt_Semaine_Annuelle.BoxText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3074", "Plusieurs semaines types sélectionnées")
            txt_Semaine_Annuelle.LbtnEnabled = (False)
        Else
            ' A blank annual code means there is no annual week. The selection is flagged as
            ' multiple, so the day grid is later hidden behind the multiple-selection panel.
            If (String.IsNullOrEmpty(_sDetailSemaineCourante.strCodeSemaineAnnuelle.Trim)) Then
                _sDetailSemaineCourante.blnSelectionMultiple = True
                txt_Semaine_Annuelle.BoxText = String.Empty
                txt_Semaine_Annuelle.LbtnEnabled = (False)
            Else
                txt_Semaine_Annuelle.BoxText = _sDetailSemaineCourante.strLibSemaineAnnuelle
                txt_Semaine_Annuelle.LbtnEnabled = (True)
            End If
        End If

        ' The erase icon and right button of the annual week box are offered only for a range
        ' selection in the grid, and the erase icon also needs an annual code and a writable
        ' planning.
        If Me.gri_Calendrier.CurrentSelectionType = CalreVo.Controls.eDataGridViewTypeSelection.Range Then

            If String.IsNullOrEmpty(_sDetailSemaineCourante.strCodeSemaineAnnuelle.Trim()) OrElse _oCtrlCalendriers.Lecture_Seule = True Then

                Me.pic_Efface_Semaine_Annuelle.Visible = False
            Else

                Me.pic_Efface_Semaine_Annuelle.Visible = True
            End If

            Me.txt_Semaine_Annuelle.RbtnEnabled = Not _oCtrlCalendriers.Lecture_Seule
        Else

            Me.pic_Efface_Semaine_Annuelle.Visible = False
            ' The And with False always yields False, so any non-range selection disables the
            ' right button regardless of the read-only flag.
            Me.txt_Semaine_Annuelle.RbtnEnabled = (Not _oCtrlCalendriers.Lecture_Seule) And (False)
        End If

        ' Checked after the annual box is filled, so the box still shows its text; the flag only
        ' changes how the day boxes are filled below.
        If (_sDetailSemaineCourante.strCodeSemaineAnnuelle.Trim.Length = 0) Then
            blnErreur = True
        End If
        ' Masque le texte d'alerte du planning
        txt_Alerte.Visible = False
        ' Semaine Hebdo
        Me.txt_Semaine_Hebdo.RbtnEnabled = (True)
        ' The weekly box has three cases: "-1" for several week types, a loaded weekly week, or no
        ' loaded weekly week, which falls back to the annual label.
        If (_sDetailSemaineCourante.strCodeSemaineHebdo = ("-1")) Then
            ' Sélection Multiple de plusieures semaines
            txt_Semaine_Hebdo.BoxText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3074", "Plusieurs semaines types sélectionnées")
            txt_Semaine_Hebdo.BoxRoForeColor = System.Drawing.Color.Black
            pic_Semaine_Hebdo_Efface.Visible = (Not _oCtrlCalendriers.Lecture_Seule)
            txt_Semaine_Hebdo.BoxRoBackColor = Color.White
            txt_Semaine_Hebdo.LbtnEnabled = (False)
        ElseIf Not (_sDetailSemaineCourante.SemaineHebdo Is Nothing) AndAlso _sDetailSemaineCourante.SemaineHebdo.EstCharger Then
            ' S'il s'agit d'une copie de la semaine annuelle, alors ce n'est pas une semaine spécifique
            If Not (_sDetailSemaineCourante.SemaineHebdo.Enregistrement.COD_SEMAINE_TYPE.StartsWith("CA")) OrElse (_sDetailSemaineCourante.strLibSemaineHebdo _
                <> _sDetailSemaineCourante.strLibSemaineAnnuelle) Then
                ' Reached when the loaded weekly week is specific, meaning its code does not start
                ' with "CA" or its label differs from the annual one. A "CA" code with the same
                ' label as the annual week counts as a copy and goes to the Else branch instead.
                txt_Semaine_Hebdo.BoxText = _sDetailSemaineCourante.strLibSemaineHebdo
                pic_Semaine_Hebdo_Efface.Visible = (Not _oCtrlCalendriers.Lecture_Seule)
                txt_Semaine_Hebdo.BoxRoForeColor = System.Drawing.Color.Black
                txt_Semaine_Hebdo.BoxRoBackColor = Color.LemonChiffon
                txt_Semaine_Hebdo.LbtnEnabled = True

            Else
                ' Pas de semaine spéciale
                pic_Semaine_Hebdo_Efface.Visible = False
                ' In this branch the box text is left as it was; only the colors, erase icon and
                ' left button change.
                txt_Semaine_Hebdo.BoxRoBackColor = Color.White
                txt_Semaine_Hebdo.LbtnEnabled = False
            End If
        Else
            ' With no loaded weekly week, the annual label (or the multiple-selection message) is
            ' shown in dark gray, marking an inherited value that cannot be erased.
            txt_Semaine_Hebdo.BoxRoBackColor = Color.White
            txt_Semaine_Hebdo.BoxRoForeColor = System.Drawing.Color.DarkGray
            If (_sDetailSemaineCourante.strCodeSemaineAnnuelle = ("-1")) Then
                Me.txt_Semaine_Hebdo.BoxText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3074", "Plusieurs semaines types sélectionnées")
            Else
                Me.txt_Semaine_Hebdo.BoxText = _sDetailSemaineCourante.strLibSemaineAnnuelle
            End If
            pic_Semaine_Hebdo_Efface.Visible = False
            txt_Semaine_Hebdo.LbtnEnabled = True
        End If

        ' Détail du libellé
        ' Si il s'agit de la ressource
        If Not Me._sDetailSemaineCourante.strCodeRessource = "-1" Then
            ' Any resource code other than "-1" puts the resource name into the %1 slot of the
            ' localized title.
            Me.lbl_Nom_Calendrier.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3075", " pour %1", _sDetailSemaineCourante.strLibRessource)
        Else
            Me.lbl_Nom_Calendrier.Text = String.Empty
        End If
        ' Période
        If Not (_sDetailSemaineCourante.dteDateDebut = Date.MinValue) Then
            ' Date.MinValue stands for "no start date", in which case the period label is emptied.
            ' Otherwise the week number and both dates fill %1, %2 and %3.
            Me.lbl_Periode_Calendrier.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3076", " pour la semaine %1 du %2 au %3", CStr(_sDetailSemaineCourante.intNumSemaines), CStr(_sDetailSemaineCourante.dteDateDebut), CStr(_sDetailSemaineCourante.dteDatefin))
        Else
            Me.lbl_Periode_Calendrier.Text = (String.Empty)
        End If

        ' Affichage du détail
        If Not (_sDetailSemaineCourante.blnSelectionMultiple) And _sDetailSemaineCourante.blnAfficheDetailJours Then
            ' The day grid is shown only for a single selection with day detail requested.
            ' Otherwise the multiple-selection panel is brought in front of it.
            pan_Selection_Multiple.Visible = False
            pan_Selection_Multiple.SendToBack()
            ' On error the three layers are skipped and the seven boxes are blanked in the Else
            ' branch below.
            If Not (blnErreur) Then
                ' Calendrier Annuel
                ' Chaque semaine est représentée par le même jour (Lundi à dimanche)
                ' Initialise les jours types avec la semaine type annuelle
                If Not _sDetailSemaineCourante.SemaineAnnuelle Is Nothing Then
                    ' Annual layer. Each of the seven boxes is reset to regular font and white
                    ' background with dark gray text before the annual day label is written, which
                    ' clears leftovers from a previous week. Controls are found by the names
                    ' txt_Jour_n, lbl_Jour_n, pic_Jour_n_Efface and pic_Jour_n_Modif, so renaming
                    ' a control makes the lookup return Nothing and the cast or property access
                    ' fail.
                    For intCpt = 1 To 7
                        TxtBox = CType(pan_Detail_Jours.Controls("txt_Jour_" & intCpt), CalreVo.Controls.VSTextBox)
                        CType(pan_Detail_Jours.Controls("lbl_Jour_" & intCpt), Label).Text = f_getLibelleJour(intCpt)
                        If Not _sDetailSemaineCourante.dteDateDebut = Date.MinValue Then
                            ' The box caption is the date of that weekday, that is the start date
                            ' plus intCpt − 1 days. For example, intCpt = 3 shows the start date
                            ' plus two days, formatted dd/MM/yyyy.
                            TxtBox.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3077", "%1", _sDetailSemaineCourante.dteDateDebut.AddDays(intCpt - 1).ToString("dd/MM/yyyy"))
                        Else
                            TxtBox.LabelText = ("")
                        End If
                        TxtBox.Font = New System.Drawing.Font(TxtBox.Font, System.Drawing.FontStyle.Regular)
                        TxtBox.BoxRoBackColor = System.Drawing.Color.White
                        TxtBox.BoxRoForeColor = Color.DarkGray
                        strJourType = (String.Empty)
                        TxtBox.RbtnEnabled = (True)
                        TxtBox.LbtnEnabled = (True)

                        ' strJourType is cleared before each call and compared after it, so the
                        ' call supplies the day type code along with whether the day is defined.
                        If (_sDetailSemaineCourante.SemaineAnnuelle.Est_Jour_Definit(intCpt, strJourType, blnIsAnnee)) Then
                            If blnIsAnnee Then
                                TxtBox.BoxText = _sDetailSemaineCourante.SemaineAnnuelle.getLibelleJourType(intCpt)
                                ' Holiday days (JT_FERIE) get neither a modify nor an erase icon
                                ' and their right button is disabled, so they cannot be changed
                                ' from this panel.
                                If Not (strJourType = ("JT_FERIE")) Then
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = (False)
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = (True)
                                Else
                                    TxtBox.RbtnEnabled = (False)
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = (False)
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = (False)
                                End If
                            Else
                                TxtBox.BoxText = _sDetailSemaineCourante.SemaineAnnuelle.getLibelleJourType(intCpt)
                                CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = (False)
                                CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = (True)
                            End If
                        Else
                            ' An undefined day shows the localized "not worked" text but keeps the
                            ' modify icon, so a type can still be assigned.
                            TxtBox.BoxText = (_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1525", "Jour non travaillé"))
                            CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = (False)
                            CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = (True)
                        End If
                    Next
                End If

                ' Calendrier Hebdomadaire
                If Not (_sDetailSemaineCourante.SemaineHebdo Is Nothing) Then
                    ' Weekly layer. It overwrites the box text but keeps the colors and font set
                    ' by the annual pass, so weekly values look inherited. For defined non-holiday
                    ' days it only hides the erase icon and leaves the modify icon as the annual
                    ' pass set it.
                    For intCpt = 1 To 7
                        TxtBox = CType(pan_Detail_Jours.Controls("txt_Jour_" & intCpt), CalreVo.Controls.VSTextBox)
                        CType(pan_Detail_Jours.Controls("lbl_Jour_" & intCpt), Label).Text = f_getLibelleJour(intCpt)
                        If Not _sDetailSemaineCourante.dteDateDebut = Date.MinValue Then
                            TxtBox.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3077", "%1", _sDetailSemaineCourante.dteDateDebut.AddDays(intCpt - 1).ToString("dd/MM/yyyy"))
                        Else
                            TxtBox.LabelText = ("")
                        End If

                        strJourType = String.Empty
                        TxtBox.RbtnEnabled = (True)
                        TxtBox.LbtnEnabled = (True)

                        If (_sDetailSemaineCourante.SemaineHebdo.Est_Jour_Definit(intCpt, strJourType, blnIsAnnee)) Then
                            If blnIsAnnee Then
                                TxtBox.BoxText = _sDetailSemaineCourante.SemaineHebdo.getLibelleJourType(intCpt)
                                If Not (strJourType = ("JT_FERIE")) Then
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = False
                                Else
                                    TxtBox.RbtnEnabled = False
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = (False)
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = (False)
                                End If
                            Else
                                TxtBox.BoxText = _sDetailSemaineCourante.SemaineHebdo.getLibelleJourType(intCpt)
                                CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = False
                            End If
                        Else
                            ' Jour non travaillé
                            TxtBox.BoxText = (_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1525", "Jour non travaillé"))
                            ' An undefined day in the weekly week overrides the annual text with
                            ' "not worked" and shows the modify icon again.
                            CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = False
                            CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = True
                        End If
                    Next


                End If

                ' Calendrier Hebdomadaire surchargé
                If Not (_sDetailSemaineCourante.SemaineExcep Is Nothing) Then
                    ' Exception layer. It shows the alert text and highlights each defined day in
                    ' bold: LemonChiffon when blnIsAnnee is set, MistyRose otherwise. The erase
                    ' icon lets the override be removed, while undefined days keep the text from
                    ' the earlier layers.
                    Me.txt_Alerte.Visible = True
                    blnIsDimanche = False
                    For intCpt = 1 To 7
                        TxtBox = CType(pan_Detail_Jours.Controls("txt_Jour_" & intCpt), CalreVo.Controls.VSTextBox)
                        CType(pan_Detail_Jours.Controls("lbl_Jour_" & intCpt), Label).Text = f_getLibelleJour(intCpt)
                        If Not _sDetailSemaineCourante.dteDateDebut = Date.MinValue Then
                            TxtBox.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3077", "%1", _sDetailSemaineCourante.dteDateDebut.AddDays(intCpt - 1).ToString("dd/MM/yyyy"))
                        Else
                            TxtBox.LabelText = ("")
                        End If

                        strJourType = (String.Empty)
                        TxtBox.RbtnEnabled = (True)
                        TxtBox.LbtnEnabled = (True)

                        If (_sDetailSemaineCourante.SemaineExcep.Est_Jour_Definit(intCpt, strJourType, blnIsAnnee)) Then
                            If blnIsAnnee Then
                                TxtBox.BoxText = (_sDetailSemaineCourante.SemaineExcep.getLibelleJourType(intCpt))
                                TxtBox.BoxRoBackColor = Color.LemonChiffon
                                TxtBox.BoxRoForeColor = Color.Black
                                ' A new Font is built from the current one. The bold style lasts
                                ' only until the next refresh, where the annual pass resets it to
                                ' regular.
                                TxtBox.Font = New System.Drawing.Font(TxtBox.Font, System.Drawing.FontStyle.Bold)
                                If Not (strJourType = "JT_FERIE") Then
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = (True)
                                Else
                                    TxtBox.RbtnEnabled = (False)
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = (False)
                                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = (False)
                                End If
                            Else
                                TxtBox.BoxText = (_sDetailSemaineCourante.SemaineExcep.getLibelleJourType(intCpt))
                                TxtBox.BoxRoBackColor = Color.MistyRose
                                TxtBox.BoxRoForeColor = Color.Black
                                TxtBox.Font = New System.Drawing.Font(TxtBox.Font, System.Drawing.FontStyle.Bold)
                                CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = (True)
                            End If
                        End If
                    Next

                Else
                    ' Without an exception week, the weekly box goes back to a regular font.
                    Me.txt_Semaine_Hebdo.Font = New System.Drawing.Font(Me.txt_Semaine_Hebdo.Font, System.Drawing.FontStyle.Regular)
                End If

            Else

                ' Désactive les RB
                For intCpt = 1 To 7
                    ' Error case: all seven boxes are emptied, both buttons are disabled and both
                    ' icons are hidden, so nothing can be edited without an annual week.
                    TxtBox = CType(pan_Detail_Jours.Controls("txt_Jour_" & intCpt), CalreVo.Controls.VSTextBox)
                    CType(pan_Detail_Jours.Controls("lbl_Jour_" & intCpt), Label).Text = f_getLibelleJour(intCpt)
                    TxtBox.BoxText = (String.Empty)
                    CType(pan_Detail_Jours.Controls("txt_Jour_" & intCpt), CalreVo.Controls.VSTextBox).LabelText = ""
                    CType(pan_Detail_Jours.Controls("txt_Jour_" & intCpt), CalreVo.Controls.VSTextBox).RbtnEnabled = (False)
                    CType(pan_Detail_Jours.Controls("txt_Jour_" & intCpt), CalreVo.Controls.VSTextBox).LbtnEnabled = (False)
                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = (False)
                    CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = False
                Next

            End If

        Else
            ' Shown for multiple selection or when day detail is not requested. Its message is
            ' chosen at the end of this method.
            pan_Selection_Multiple.Visible = True
            pan_Selection_Multiple.BringToFront()
        End If

        ' Si le planning est en lecture seule
        If _oCtrlCalendriers.Lecture_Seule Then
            ' Applied after all layers so that a read-only planning overrides every icon and right
            ' button turned on above. Left buttons stay as they are.
            Me.txt_Semaine_Hebdo.RbtnEnabled = False

            For intCpt = 1 To 7
                TxtBox = CType(pan_Detail_Jours.Controls("txt_Jour_" & intCpt), CalreVo.Controls.VSTextBox)
                ' Icones du jour type
                CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Efface"), PictureBox).Visible = False
                CType(Me.pan_Detail_Jours.Controls("pic_Jour_" & intCpt & "_Modif"), PictureBox).Visible = False
                TxtBox.RbtnEnabled = False
            Next
        End If

        ' An empty weekly box disables both of its buttons, whatever the earlier branches set.
        If (txt_Semaine_Hebdo.BoxText.Trim().Length = 0) Then
            txt_Semaine_Hebdo.RbtnEnabled = (False)
            txt_Semaine_Hebdo.LbtnEnabled = (False)
        End If

        ' An empty annual box forces the unavailable panel even for a single selection, with the
        ' generic message. Otherwise the multiple-selection wording is prepared, and it is seen
        ' only when the panel is visible.
        If (txt_Semaine_Annuelle.BoxText.Trim.Length = 0) Then
            Me.txt_Semaine_Annuelle.LbtnEnabled = (False)
            pan_Selection_Multiple.Visible = True
            pan_Selection_Multiple.BringToFront()
            lbl_Selection_Multiple.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3195", "Le détail de la semaine n'est pas disponible.")
        Else
            lbl_Selection_Multiple.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3059", "Le détail de la semaine n'est pas disponible pour cette sélection multiple.")
        End If

    End Sub

    ''' <summary>
    ''' Affiche Picker de sélection des jours types
    ''' </summary>
    ''' <param name="p_strCode">Paramètre de retour</param>
    Private Function f_Affiche_Picker_Jour_Type(ByRef p_strCode As String) As Boolean

        ' Opens the day type list in selection mode, without holidays and with p_strCode
        ' preselected. The dialog is placed 15 pixels right of the pointer, with its bottom edge
        ' at pointer height. p_strCode is replaced only on OK, and the form is disposed in both
        ' outcomes.
        Dim frm As frmListeJoursTypeV2 = New frmListeJoursTypeV2(_oBag, _oPlanning)
        ' This initial value is always overwritten by one of the two branches below.
        f_Affiche_Picker_Jour_Type = (True)
        frm.Mode_Selection = True
        frm.Affiche_Ferie = False
        frm.Formulaire_Initialiser()
        frm.Formulaire_Configurer(eModeSaisie.Consultation)
        frm.Code_Jour_Selectionner = p_strCode
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Windows.Forms.Control.MousePosition.X + 15
        frm.Top = Windows.Forms.Control.MousePosition.Y - frm.Height
        If frm.ShowDialog(Me) = DialogResult.OK Then
            p_strCode = frm.Code_Jour_Selectionner
            f_Affiche_Picker_Jour_Type = True
        Else
            f_Affiche_Picker_Jour_Type = False
        End If
        frm.Dispose()
        frm = Nothing

    End Function

    ''' <summary>
    ''' Affiche Picker de sélection d'une semaine type
    ''' </summary>
    ''' <param name="p_strCode">Paramètre de retour</param>
    Private Function f_Affiche_Picker_Semaine_Type(ByRef p_strCode As String) As Boolean

        ' Same pattern as the day type picker, applied to the week type list. The result stays
        ' False unless the user confirms with OK.
        Dim frm As frmListeSemainesType = New frmListeSemainesType(_oBag, _oPlanning)
        f_Affiche_Picker_Semaine_Type = (False)
        frm.Mode_Selection = True
        frm.Formulaire_Initialiser()
        frm.Formulaire_Configurer(eModeSaisie.Consultation)
        frm.Code_Semaine_Selectionner = p_strCode
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Windows.Forms.Control.MousePosition.X + 15
        frm.Top = Windows.Forms.Control.MousePosition.Y - frm.Height
        If frm.ShowDialog(Me) = DialogResult.OK Then
            p_strCode = frm.Code_Semaine_Selectionner
            f_Affiche_Picker_Semaine_Type = (True)
        Else
            f_Affiche_Picker_Semaine_Type = (False)
        End If
        frm.Dispose()
        frm = Nothing

    End Function

    ''' <summary>
    ''' Affiche Picker de sélection d'un horaire type
    ''' </summary>
    ''' <param name="p_strCode">Paramètre de retour</param>
    Private Function f_Affiche_Picker_Horaire_Type(ByRef p_strCode As String, ByVal p_blnNouveau As Boolean, Optional ByVal p_intNumJour As Integer = 0) As Boolean

        ' Opens the schedule type detail. With p_blnNouveau set it opens in creation mode;
        ' otherwise it opens in deletion mode on p_strCode.
        Dim frm As frmDetailJourTypeV2 = New frmDetailJourTypeV2(_oBag, _oPlanning, Nothing)
        f_Affiche_Picker_Horaire_Type = True

        If p_blnNouveau Then
            ' The exception week is used when one exists. Otherwise the weekly week code of the
            ' first selected week is looked up, and the helper is unloaded right after.
            ' tabSemaines must hold at least one entry.
            If Not _sDetailSemaineCourante.SemaineExcep Is Nothing Then
                frm.CodeSemaine = _sDetailSemaineCourante.SemaineExcep.Enregistrement.COD_SEMAINE_TYPE
            Else
                Dim obj = New claAppGestionSemaine(_oBag, _oPlanning)
                ' On utilise par défaut la semaine Hebdo de la première semaine sélectionnée
                ' Nécessaire pour identifier le jour travaillé ou non dans l'horaire type
                frm.CodeSemaine = obj.GetCodeSemaine(eSemaineType.Hebdo, _sDetailSemaineCourante.tabSemaines(0).strCodeCalendrier, _sDetailSemaineCourante.tabSemaines(0).dteDateSemaine)
                obj.Decharger()
            End If

            frm.Categorie = eJourType.Horaire
            ' The date of day p_intNumJour within the first selected week: 1 gives dteDateSemaine
            ' itself and 7 gives six days later.
            frm.OptionAjout = _sDetailSemaineCourante.tabSemaines(0).dteDateSemaine.AddDays(p_intNumJour - 1)
            frm.Formulaire_Configurer(eModeSaisie.Ajout, p_strCode)

        Else
            frm.Formulaire_Configurer(eModeSaisie.Suppression, p_strCode)

        End If


        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Windows.Forms.Control.MousePosition.X + 15
        frm.Top = Windows.Forms.Control.MousePosition.Y - frm.Height
        frm.Categorie = eJourType.Horaire
        ' On OK the category is forced to Horaire and the record is saved here rather than by the
        ' dialog. The saved code is then returned through p_strCode. When ClasseGestion is
        ' Nothing, True is returned and p_strCode is left unchanged.
        If frm.ShowDialog(Me) = DialogResult.OK Then
            If Not frm.ClasseGestion Is Nothing Then
                ' Alimente l'enregistrement
                frm.ClasseGestion.Enregistrement.CATEGORIE_JOUR_TYPE = CShort(eJourType.Horaire)
                frm.ClasseGestion.Enregistrer()

                p_strCode = frm.ClasseGestion.Enregistrement.COD_JOUR_TYPE
            End If
            f_Affiche_Picker_Horaire_Type = True
        Else
            f_Affiche_Picker_Horaire_Type = False
        End If
        frm.Dispose()
        frm = Nothing

    End Function

    ''' <summary>
    ''' Action du clique pour afficher la liste des jours types.
    ''' </summary>
    Private Sub Action_Afficher_Jours_Type()

        ' Opens the day type list for browsing, not picking. It opens in editable mode only when
        ' the main form is in neither consultation nor restricted mode and the user is a
        ' supervisor or holds the planning modification privilege. In every other case it opens
        ' read-only.
        Dim obj As New frmListeJoursTypeV2(_oBag, _oPlanning)
        obj.Mode_Selection = False
        obj.Formulaire_Initialiser()

        If _
            frmMain.DefInstance.Planning_Consultation = False And frmMain.DefInstance.Planning_Restreint = False _
            And
            (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Superviseur) = True _
             OrElse
             _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.ModificationPlanning) = True) _
            Then
            obj.Formulaire_Configurer(eModeSaisie.Suppression)
        Else
            obj.Formulaire_Configurer(eModeSaisie.Consultation)
        End If

        obj.ShowDialog(Me)
        'Détecte si au moins un jour type a été modifié
        If obj.Actualise_Planning Then
            ' Only records that a day type changed; the grid itself is just repainted below.
            Me._blnActualisePlanning = True
        End If

        ' The grid is repainted after the dialog closes, whether or not anything changed.
        gri_Calendrier.Refresh()
        obj.Dispose()
        obj = Nothing

    End Sub

    ''' <summary>
    ''' Action du clique pour afficher la liste des semaines types.
    ''' </summary>
    Private Sub Action_Afficher_Semaines_Type()

        ' Same access rule as the day type list, applied to the week type list.
        Dim obj As New frmListeSemainesType(_oBag, _oPlanning)
        obj.Mode_Selection = False
        obj.Formulaire_Initialiser()

        If _
            frmMain.DefInstance.Planning_Consultation = False And frmMain.DefInstance.Planning_Restreint = False _
            And
            (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Superviseur) = True _
             OrElse
             _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.ModificationPlanning) = True) _
            Then
            obj.Formulaire_Configurer(eModeSaisie.Suppression)
        Else
            obj.Formulaire_Configurer(eModeSaisie.Consultation)
        End If
        obj.ShowDialog(Me)

        'Détecte si au moins une semaine type annuelle à été modifiée
        If obj.Actualise_Planning Then
            Me._blnActualisePlanning = True
            ' A changed week type also reloads the list through f_Actualiser_Liste, besides
            ' setting the refresh flag.
            f_Actualiser_Liste()
        End If

        gri_Calendrier.Refresh()
        obj.Dispose()
        obj = Nothing

    End Sub

    ''' <summary>
    ''' Efface un jourtype à un jour donné dans le calendrier
    ''' </summary>
    Private Function f_Action_Detail_Efface_Jour_Type(ByVal p_IntNumJour As Integer) As Boolean

        ' For every selected week, the day type of day p_IntNumJour is cleared by passing an empty
        ' code. That week's cell, located by calendar column and week row, is then redrawn. The
        ' detail panel is refreshed once after the loop. With no selected weeks, nothing is
        ' cleared, but the panel is still refreshed and True is returned.
        For Each oSemaine As sCopieSemaine In _sDetailSemaineCourante.tabSemaines
            _oCtrlCalendriers.set_Jour_Type(oSemaine.strCodeCalendrier, oSemaine.dteDateSemaine, p_IntNumJour, String.Empty)
            f_Actualise_Cellule(f_getCalColonne(oSemaine.strCodeCalendrier), f_getLigneDate(oSemaine.dteDateSemaine))
            _blnActualisePlanning = True
        Next

        ' Mise à jour du calendrier
        f_Rafraichir_Detail()

        Return True
    End Function

#End Region

End Class
