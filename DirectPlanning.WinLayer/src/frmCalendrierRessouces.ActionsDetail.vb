' Handles the user actions of the calendar form's detail panel and export menu: assigning,
' clearing and viewing day types, time types and weekly or annual week types for the selected
' weeks, and opening the public-holiday form. Edit actions commit pending grid edits and refresh
' the detail, read the current value from the loaded week records, and show a picker. They then
' write the choice through _oCtrlCalendriers for every week in
' _sDetailSemaineCourante.tabSemaines, redraw each matching grid cell and set
' _blnActualisePlanning. Per-day controls are told apart by their Tag, which carries the day
' number 1 to 7. Export menu entries are built from the eTypeExportFichier values and dispatched
' by the Tag of the clicked item.
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer.ModelePlanning
Imports CalreVo.Controls
Partial Public Class frmCalendrierRessouces
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigns a time type to day p_IntNumJour of every selected week. It returns False when the
    ''' picker is cancelled, and True once the change is written. The starting code comes from the
    ''' first week layer that has an active flag for that day: exceptional first, then weekly, then
    ''' annual.
    ''' </summary>
    Private Function f_Action_Detail_Ajout_Modif_Horaire_Type(ByVal p_IntNumJour As Integer) As Boolean

        Dim strCodeJourType As String = String.Empty
        Dim bVisuJT As Boolean = True
        Dim bVisuHE As Boolean = True
        Dim bHE As Boolean = False
        Dim bHCB As Boolean = False

        'Bug 371
        gri_Calendrier.EndEdit()
        ' Runs after EndEdit so the detail refresh sees any value just committed in the grid
        ' before the week records are read below.
        f_Rafraichir_Detail()

        'Bug 194
        If Not _sDetailSemaineCourante.SemaineExcep Is Nothing Then

            ' Either flag in the exceptional week sets bHE, so the weekly and annual layers are
            ' skipped. Example for day 3: FLAG_J3_HORAIRE_EXCEPTIONNEL_ACTIF true gives the
            ' J3_COD_JOUR_TYPE code with bVisuJT False. FLAG_J3_JOUR_TYPE_ACTIF alone gives the
            ' same code with bVisuJT True.
            If CBool(_sDetailSemaineCourante.SemaineExcep.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_HORAIRE_EXCEPTIONNEL_ACTIF")) Then
                strCodeJourType = CStr(_sDetailSemaineCourante.SemaineExcep.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                bVisuJT = False
                bHE = True
            ElseIf CBool(_sDetailSemaineCourante.SemaineExcep.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_JOUR_TYPE_ACTIF")) Then
                strCodeJourType = CStr(_sDetailSemaineCourante.SemaineExcep.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                bVisuJT = True
                bHE = True
            End If

        End If
        ' The weekly layer is consulted only when the exceptional week supplied nothing. Both of
        ' its flags leave bVisuJT True.
        If Not _sDetailSemaineCourante.SemaineHebdo Is Nothing And Not bHE Then
            If CBool(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_HORAIRE_EXCEPTIONNEL_ACTIF")) Then
                strCodeJourType = CStr(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                bVisuJT = True
                bHCB = True
            ElseIf CBool(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_JOUR_TYPE_ACTIF")) Then
                strCodeJourType = CStr(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                bVisuJT = True
                bHCB = True
            End If

        End If
        'Fin Bug 194

        If Not bHE And Not bHCB Then
            ' The annual layer is the fallback and only its day-type flag is checked. When no
            ' layer matches, the picker starts from an empty code.
            If CBool(_sDetailSemaineCourante.SemaineAnnuelle.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_JOUR_TYPE_ACTIF")) Then
                strCodeJourType = CStr(_sDetailSemaineCourante.SemaineAnnuelle.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                bVisuJT = True
                bVisuHE = True 'bug 185
            End If
        End If

        ' The picker receives the resolved code and the bVisuJT flag. A False result means the
        ' user cancelled, so no week is modified.
        If Not f_Affiche_Picker_Horaire_Type(strCodeJourType, bVisuJT, p_IntNumJour) Then Return False

        ' The same code is written to each copied week, and the cell at that calendar's column and
        ' that week's row is redrawn.
        For Each sDetailSemaine As sCopieSemaine In _sDetailSemaineCourante.tabSemaines

            _oCtrlCalendriers.set_Horaire_Type(sDetailSemaine.strCodeCalendrier, sDetailSemaine.dteDateSemaine, p_IntNumJour, strCodeJourType)
            f_Actualise_Cellule(f_getCalColonne(sDetailSemaine.strCodeCalendrier), f_getLigneDate(sDetailSemaine.dteDateSemaine))
            _blnActualisePlanning = True

        Next

        ' The day's text box is looked up by the name "txt_Jour_" plus the day number, so the
        ' controls must keep that naming for days 1 to 7. The label is re-read for the code and
        ' marked bold on a MistyRose background.
        With CType(pan_Detail_Jours.Controls("txt_Jour_" & CStr(p_IntNumJour)), CalreVo.Controls.VSTextBox)
            .BoxText = _oCtrlCalendriers.get_Libelle_Jour(strCodeJourType)
            .BoxBackColor = Color.MistyRose
            .Font = New Font(.Font, FontStyle.Bold)
        End With

        'Bug 517
        f_Rafraichir_Detail()

        Return True

    End Function


    ''' <summary>
    ''' Assigns a day type to day p_IntNumJour of every selected week. It returns False on cancel
    ''' and True after writing. Only the weekly layer is read to seed the picker, so the starting
    ''' code is empty when that week is absent or its day-type flag is off.
    ''' </summary>
    Private Function f_Action_Detail_Ajout_Modif_Jour_Type(ByVal p_IntNumJour As Integer) As Boolean

        Dim strCodeJourType As String = String.Empty
        Dim bVisu As Boolean = True

        'Bug 371
        gri_Calendrier.EndEdit()
        f_Rafraichir_Detail()

        If Not _sDetailSemaineCourante.SemaineHebdo Is Nothing Then

            If CBool(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_JOUR_TYPE_ACTIF")) Then

                strCodeJourType = CStr(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                bVisu = False

            End If

        End If

        ' If the picker is cancelled, nothing is written.
        If Not f_Affiche_Picker_Jour_Type(strCodeJourType) Then Return False

        For Each sDetailSemaine As sCopieSemaine In _sDetailSemaineCourante.tabSemaines

            ' The two True arguments are passed unchanged for every week, and each affected grid
            ' cell is redrawn.
            _oCtrlCalendriers.set_Jour_Type(sDetailSemaine.strCodeCalendrier, sDetailSemaine.dteDateSemaine, p_IntNumJour, strCodeJourType, True, True)
            f_Actualise_Cellule(f_getCalColonne(sDetailSemaine.strCodeCalendrier), f_getLigneDate(sDetailSemaine.dteDateSemaine))
            _blnActualisePlanning = True

        Next

        ' The day box is restyled through its read-only colours (LemonChiffon background, black
        ' text), unlike the time-type action, which sets BoxBackColor.
        With CType(pan_Detail_Jours.Controls("txt_Jour_" & CStr(p_IntNumJour)), CalreVo.Controls.VSTextBox)
            .BoxText = _oCtrlCalendriers.get_Libelle_Jour(strCodeJourType)
            .BoxRoBackColor = Color.LemonChiffon
            .BoxRoForeColor = Color.Black
            .Font = New Font(.Font, FontStyle.Bold)
        End With

        'Bug 517
        f_Rafraichir_Detail()

        Return True

    End Function

    ''' <summary>
    ''' Opens the day-type detail read-only for day p_IntNumJour. The layers are read from annual to
    ''' weekly to exceptional, and each loaded layer with an active flag overwrites the code. The
    ''' most specific layer therefore wins.
    ''' </summary>
    Private Sub f_Action_Detail_Visu_Jour_Type(ByVal p_IntNumJour As Integer)

        Dim frmXchoixJourTypeBis As frmDetailJourTypeV2
        Dim strCodeJourType As String = String.Empty
        Dim bVisu As Boolean

        'Bug 371
        gri_Calendrier.EndEdit()
        f_Rafraichir_Detail()

        frmXchoixJourTypeBis = New frmDetailJourTypeV2(_oBag, _oPlanning, Nothing)

        'Parametage du jour type a visualiser
        If Not _sDetailSemaineCourante.SemaineAnnuelle Is Nothing Then

            ' A loaded annual week with neither flag set yields "JT_NT", so the dialog still opens
            ' for that day unless a later layer replaces the code.
            If _sDetailSemaineCourante.SemaineAnnuelle.EstCharger Then

                If CBool(_sDetailSemaineCourante.SemaineAnnuelle.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_JOUR_TYPE_ACTIF")) Then
                    strCodeJourType = CStr(_sDetailSemaineCourante.SemaineAnnuelle.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                ElseIf CBool(_sDetailSemaineCourante.SemaineAnnuelle.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_HORAIRE_EXCEPTIONNEL_ACTIF")) Then
                    strCodeJourType = CStr(_sDetailSemaineCourante.SemaineAnnuelle.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                Else
                    strCodeJourType = "JT_NT"
                End If

            End If

        End If

        If Not _sDetailSemaineCourante.SemaineHebdo Is Nothing Then

            If _sDetailSemaineCourante.SemaineHebdo.EstCharger Then

                If CBool(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_JOUR_TYPE_ACTIF")) Then
                    strCodeJourType = CStr(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                ElseIf CBool(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_HORAIRE_EXCEPTIONNEL_ACTIF")) Then
                    strCodeJourType = CStr(_sDetailSemaineCourante.SemaineHebdo.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                End If

            End If

        End If

        If Not _sDetailSemaineCourante.SemaineExcep Is Nothing Then

            If _sDetailSemaineCourante.SemaineExcep.EstCharger Then

                If CBool(_sDetailSemaineCourante.SemaineExcep.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_JOUR_TYPE_ACTIF")) Then
                    strCodeJourType = CStr(_sDetailSemaineCourante.SemaineExcep.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                ElseIf CBool(_sDetailSemaineCourante.SemaineExcep.Enregistrement("FLAG_J" & CStr(p_IntNumJour) & "_HORAIRE_EXCEPTIONNEL_ACTIF")) Then
                    strCodeJourType = CStr(_sDetailSemaineCourante.SemaineExcep.Enregistrement("J" & CStr(p_IntNumJour) & "_COD_JOUR_TYPE"))
                End If

            End If

        End If

        ' The dialog is shown only for a non-blank code. This happens when no layer is loaded, or
        ' when the weekly or exceptional layers have no active flag and the annual one is absent.
        If strCodeJourType.Trim.Length > 0 Then

            frmXchoixJourTypeBis.Formulaire_Configurer(eModeSaisie.Visu, strCodeJourType)
            frmXchoixJourTypeBis.ShowDialog(Me)

        End If

        ' The form is disposed whether or not it was shown, because it is created before the code
        ' is known.
        frmXchoixJourTypeBis.Dispose()

        frmXchoixJourTypeBis = Nothing

    End Sub

    ''' <summary>
    ''' Shows the given week type read-only in a modal dialog and disposes the dialog afterwards.
    ''' </summary>
    Private Sub f_Action_Detail_Visu_Semaine_Type(ByVal p_strCodeSemaine As String)

        Dim frmXchoixSemaineTypeBis As frmDetailSemaineTypeV2

        frmXchoixSemaineTypeBis = New frmDetailSemaineTypeV2(_oBag, _oPlanning, Nothing)

        frmXchoixSemaineTypeBis.Formulaire_Configurer(eModeSaisie.Visu, p_strCodeSemaine)
        frmXchoixSemaineTypeBis.ShowDialog(Me)

        frmXchoixSemaineTypeBis.Dispose()

        frmXchoixSemaineTypeBis = Nothing

    End Sub

    ''' <summary>
    ''' Clears the weekly week type on every selected week, so the detail falls back to the annual
    ''' week.
    ''' </summary>
    Private Sub f_Action_Efface_Semaine_Type()

        For Each sDetailSemaine As sCopieSemaine In _sDetailSemaineCourante.tabSemaines

            ' An empty code is what the controller receives to clear the weekly assignment for
            ' that calendar and week.
            _oCtrlCalendriers.set_Semaine_Hebdomadaire(sDetailSemaine.strCodeCalendrier, sDetailSemaine.dteDateSemaine, "")
            f_Actualise_Cellule(f_getCalColonne(sDetailSemaine.strCodeCalendrier), f_getLigneDate(sDetailSemaine.dteDateSemaine))
            _blnActualisePlanning = True

        Next

        ' The weekly label is reset to the annual label even when the weekly record is kept below.
        _sDetailSemaineCourante.strLibSemaineHebdo = _sDetailSemaineCourante.strLibSemaineAnnuelle

        'Potentiellement supprimer la semaine hebdo mais verifier les semaines en suppression qui
        'sont des semaines speciale (sans code semaine)
        If Not _sDetailSemaineCourante.SemaineHebdo Is Nothing Then

            ' Weekly records whose type code starts with "CA" stay attached to the detail. Other
            ' codes are dropped, so the detail returns to the annual week.
            If Not _sDetailSemaineCourante.SemaineHebdo.Enregistrement.COD_SEMAINE_TYPE.StartsWith("CA") Then

                'cela revient à la semaine annuelle
                _sDetailSemaineCourante.strCodeSemaineHebdo = ""
                _sDetailSemaineCourante.SemaineHebdo = Nothing

            End If

        End If

        'Affichage du detail de la semaine hebdomadaire
        f_Rafraichir_Detail()

    End Sub

    ''' <summary>
    ''' Clears the annual week type by passing the literal code "SUPP" to the shared annual-week
    ''' routine instead of a picked code.
    ''' </summary>
    Private Sub f_Action_Efface_Semaine_Annuelle()

        f_Action_Modifie_Semaine_Type_Annuelle("SUPP")

    End Sub

    ''' <summary>
    ''' Opens the public-holiday form for the current year, starting on 1 January, and shares this
    ''' form's calendar controller with it. The grid list is reloaded only when the child form
    ''' reports that the planning must be refreshed.
    ''' </summary>
    Private Sub f_Action_Jour_Feries()

        Dim Child_frmCalendrierJoursFeries As frmCalendrierJoursFeries

        Child_frmCalendrierJoursFeries = New frmCalendrierJoursFeries(_oBag, _oPlanning) With {.ControleurCalendrier = _oCtrlCalendriers}
        Child_frmCalendrierJoursFeries.Formulaire_Configurer(eModeSaisie.Multiple, New Date(_oAnneeCourante, 1, 1))
        Child_frmCalendrierJoursFeries.ShowDialog()
        If CBool(Child_frmCalendrierJoursFeries.Actualise_Planning) Then
            _blnActualisePlanning = True
            f_Actualiser_Liste()
        End If
        Child_frmCalendrierJoursFeries.Dispose()
        Child_frmCalendrierJoursFeries = Nothing

    End Sub

    ''' <summary>
    ''' Assigns the picked week type as the weekly week of every selected week. It returns False on
    ''' cancel and True otherwise.
    ''' </summary>
    Private Function f_Action_Detail_Ajout_Modif_Semaine_Hebdomadaire() As Boolean

        Dim strCodeSemaineType As String = String.Empty
        If Not f_Affiche_Picker_Semaine_Type(strCodeSemaineType) Then Return False
        For Each sDetailSemaine As sCopieSemaine In _sDetailSemaineCourante.tabSemaines
            ' The picked code is written even when it is blank.
            _oCtrlCalendriers.set_Semaine_Hebdomadaire(sDetailSemaine.strCodeCalendrier, sDetailSemaine.dteDateSemaine, strCodeSemaineType)
            f_Actualise_Cellule(f_getCalColonne(sDetailSemaine.strCodeCalendrier), f_getLigneDate(sDetailSemaine.dteDateSemaine))
        Next
        'Actualisation du detail
        If strCodeSemaineType.Trim.Length > 0 Then

            _sDetailSemaineCourante.SemaineHebdo = _oCtrlCalendriers.getSemaineType(strCodeSemaineType)
            _sDetailSemaineCourante.strCodeSemaineHebdo = _sDetailSemaineCourante.SemaineHebdo.Enregistrement.COD_SEMAINE_TYPE
            _sDetailSemaineCourante.strLibSemaineHebdo = _sDetailSemaineCourante.SemaineHebdo.Enregistrement.LIB_SEMAINE_TYPE
            f_Rafraichir_Detail()
            _blnActualisePlanning = True

        End If
        Return True

    End Function

    ''' <summary>
    ''' Picks a week type and hands it to the shared annual-week routine. It returns False only when
    ''' the picker is cancelled.
    ''' </summary>
    Private Function f_Action_Detail_Ajout_Modif_Semaine_Annuelle() As Boolean

        Dim strCodeSemaineType As String = String.Empty

        If Not f_Affiche_Picker_Semaine_Type(strCodeSemaineType) Then Return False

        f_Action_Modifie_Semaine_Type_Annuelle(strCodeSemaineType)
        Return True

    End Function

    ''' <summary>
    ''' Maps a day number to its localized name, with 1 giving Monday up to 7 giving Sunday. Any
    ''' other number yields an empty string. Each lookup passes the resource identifier, a text key
    ''' and the French default text.
    ''' </summary>
    Private Function f_getLibelleJour(ByVal p_intJour As Integer) As String
        Select Case (p_intJour)
            Case 1
                Return _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#0635", "Lundi")
            Case 2
                Return _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#0636", "Mardi")
            Case 3
                Return _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#0637", "Mercredi")
            Case 4
                Return _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#0638", "Jeudi")
            Case 5
                Return _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#0639", "Vendredi")
            Case 6
                Return _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#0640", "Samedi")
            Case 7
                Return _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#0641", "Dimanche")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Clears the weekly week type when the weekly clear icon is clicked.
    ''' </summary>
    Private Sub pic_Semaine_Hebdo_Efface_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pic_Semaine_Hebdo_Efface.Click

        f_Action_Efface_Semaine_Type()

    End Sub

    ''' <summary>
    ''' Shows a hand cursor over every day icon and over the weekly clear icon so they read as
    ''' clickable.
    ''' </summary>
    Private Sub pic_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles pic_Jour_1_Efface.MouseHover, pic_Jour_1_Modif.MouseHover, pic_Jour_2_Efface.MouseHover, pic_Jour_2_Modif.MouseHover, pic_Jour_3_Efface.MouseHover, pic_Jour_3_Modif.MouseHover, pic_Jour_4_Efface.MouseHover, pic_Jour_4_Modif.MouseHover, pic_Jour_5_Efface.MouseHover, pic_Jour_5_Modif.MouseHover, pic_Jour_6_Efface.MouseHover, pic_Jour_6_Modif.MouseHover, pic_Jour_7_Efface.MouseHover, pic_Jour_7_Modif.MouseHover, pic_Semaine_Hebdo_Efface.MouseHover

        CType(sender, PictureBox).Cursor = Cursors.Hand

    End Sub


    ''' <summary>
    ''' Clears the day type of the day whose number is stored in the clicked icon's Tag.
    ''' </summary>
    Private Sub pic_Jour_Efface_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pic_Jour_1_Efface.Click, pic_Jour_2_Efface.Click, pic_Jour_3_Efface.Click, pic_Jour_4_Efface.Click, pic_Jour_5_Efface.Click, pic_Jour_6_Efface.Click, pic_Jour_7_Efface.Click

        Dim intNumJour As Integer

        ' Tag is read late-bound on an Object, and CInt fails if a Tag is empty or not numeric.
        intNumJour = CInt(sender.tag)

        f_Action_Detail_Efface_Jour_Type(intNumJour)

    End Sub

    ''' <summary>
    ''' The modify icon of a day opens the time-type action, not the day-type action.
    ''' </summary>
    Private Sub pic_Jour_Modif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pic_Jour_1_Modif.Click, pic_Jour_2_Modif.Click, pic_Jour_3_Modif.Click, pic_Jour_4_Modif.Click, pic_Jour_5_Modif.Click, pic_Jour_6_Modif.Click, pic_Jour_7_Modif.Click

        Dim intNumJour As Integer

        intNumJour = CInt(sender.tag)

        f_Action_Detail_Ajout_Modif_Horaire_Type(intNumJour)

    End Sub

    ''' <summary>
    ''' The right button of a day box assigns or changes that day's day type. The day number comes
    ''' from the box's Tag.
    ''' </summary>
    Private Sub txt_Jour_RightButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Jour_1.RightButtonClick, txt_Jour_2.RightButtonClick, txt_Jour_3.RightButtonClick, txt_Jour_4.RightButtonClick, txt_Jour_5.RightButtonClick, txt_Jour_6.RightButtonClick, txt_Jour_7.RightButtonClick

        'Ajout Modif d'un jour type
        Dim intNumJour As Integer

        intNumJour = CInt(sender.tag)

        f_Action_Detail_Ajout_Modif_Jour_Type(intNumJour)

    End Sub

    ''' <summary>
    ''' The left button of a day box only displays the resolved day type and changes nothing.
    ''' </summary>
    Private Sub txt_Jour_LeftButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Jour_1.LeftButtonClick, txt_Jour_2.LeftButtonClick, txt_Jour_3.LeftButtonClick, txt_Jour_4.LeftButtonClick, txt_Jour_5.LeftButtonClick, txt_Jour_6.LeftButtonClick, txt_Jour_7.LeftButtonClick

        'Visualisation du jour type
        Dim intNumJour As Integer

        intNumJour = CInt(sender.tag)

        f_Action_Detail_Visu_Jour_Type(intNumJour)

    End Sub

    ''' <summary>
    ''' Commits grid edits and refreshes before picking, so the assignment applies to the weeks
    ''' currently selected. The Boolean result is ignored.
    ''' </summary>
    Private Sub txt_Semaine_Hebdo_RightButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Semaine_Hebdo.RightButtonClick

        gri_Calendrier.EndEdit()
        f_Rafraichir_Detail()

        'Ajout Modif d'une semaine type dans les calendriers ressources
        f_Action_Detail_Ajout_Modif_Semaine_Hebdomadaire()

    End Sub

    ''' <summary>
    ''' Displays the annual week type, committing pending grid edits first.
    ''' </summary>
    Private Sub txt_Semaine_Annuelle_LeftButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Semaine_Annuelle.LeftButtonClick

        gri_Calendrier.EndEdit()

        f_Rafraichir_Detail()

        'Visualisation de la semaine type
        If _sDetailSemaineCourante.strCodeSemaineAnnuelle.Trim.Length > 0 _
            AndAlso _sDetailSemaineCourante.strCodeSemaineAnnuelle <> "-1" Then

            ' Runs only when the annual code is neither blank nor "-1".
            f_Action_Detail_Visu_Semaine_Type(_sDetailSemaineCourante.strCodeSemaineAnnuelle)

        End If

    End Sub

    ''' <summary>
    ''' Commits grid edits, refreshes the detail, then picks and applies an annual week type.
    ''' </summary>
    Private Sub txt_Semaine_Annuelle_RightButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Semaine_Annuelle.RightButtonClick

        gri_Calendrier.EndEdit()
        f_Rafraichir_Detail()

        If Not f_Action_Detail_Ajout_Modif_Semaine_Annuelle() Then Exit Sub

    End Sub

    ''' <summary>
    ''' Displays the weekly week type. A blank code, one starting with "CA" or "-1" shows the annual
    ''' week's type instead, which assumes an annual record is loaded.
    ''' </summary>
    Private Sub txt_Semaine_Hebdo_LeftButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Semaine_Hebdo.LeftButtonClick

        gri_Calendrier.EndEdit()
        f_Rafraichir_Detail()

        If _sDetailSemaineCourante.strCodeSemaineHebdo.Trim.Length > 0 _
            AndAlso Not _sDetailSemaineCourante.strCodeSemaineHebdo.StartsWith("CA") _
            AndAlso _sDetailSemaineCourante.strCodeSemaineHebdo <> "-1" Then
            f_Action_Detail_Visu_Semaine_Type(_sDetailSemaineCourante.strCodeSemaineHebdo)

        Else
            f_Action_Detail_Visu_Semaine_Type(_sDetailSemaineCourante.SemaineAnnuelle.Enregistrement.COD_SEMAINE_TYPE)

        End If

    End Sub

    ''' <summary>
    ''' Fills the export drop-down with one item per eTypeExportFichier value. Each item gets a
    ''' localized text, an image and f_Exporte as its click handler. The first item is then
    ''' relabelled for the user's default spreadsheet tool.
    ''' </summary>
    Private Sub Formulaire_Configurer_Export()

        ' Distinct keeps one item per enum value even if several names share a value.
        For Each eTypeExport As eTypeExportFichier In [Enum].GetValues(GetType(eTypeExportFichier)).Cast(Of eTypeExportFichier).Distinct

            Dim TypeExportTexte As String = claEnumAcces.GetDescription(eTypeExport)
            Dim TypeExportCodeLocalisation As String = claEnumAcces.GetCodeLocalisation(eTypeExport)
            ' The localization source id is returned as text with "0" as the fallback argument and
            ' converted back with CInt below.
            Dim TypeExportSourceLocalisation As String = claEnumAcces.GetSourceLocalisation(eTypeExport, CStr(0))

            Dim TypeExportImage As String = claEnumAcces.GetImageCritere(eTypeExport)

            Dim TSitem As ToolStripItem = btn_ts_Actions_Export.DropDownItems.Add(_oBag.Local.GetText(CInt(TypeExportSourceLocalisation), TypeExportCodeLocalisation, TypeExportTexte), DirectCast(My.Resources.Images.ResourceManager.GetObject(TypeExportImage), System.Drawing.Image), AddressOf f_Exporte)
            TSitem.Name = eTypeExport.ToString()
            TSitem.ToolTipText = TSitem.Text
            ' The enum value stored in Tag is what f_Exporte reads to choose the export.
            TSitem.Tag = eTypeExport
        Next

        ' Any setting value other than OpenOffice, including an unset one converted to 0, labels
        ' the item as the Excel export.
        Dim typeRessourceExportDefaut As Integer = CInt(_oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.TYPE_RESSOURCE_EXPORT_DEFAUT))

        Dim tsItemExport As ToolStripItem = btn_ts_Actions_Export.DropDownItems(0)

        Select Case typeRessourceExportDefaut
            Case eTypeTableurExport.OpenOffice
                ' The product name is passed as the argument that fills the %1 placeholder of the
                ' localized text.
                tsItemExport.Text = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#1648", "Export %1", "OpenOffice")
                tsItemExport.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#1648", "Export %1", "OpenOffice")
                tsItemExport.Image = My.Resources.Images.fichier_OpenOfficeCalc16
            Case Else
                tsItemExport.Text = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#1648", "Export %1", "Excel")
                tsItemExport.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#1648", "Export %1", "Excel")
                tsItemExport.Image = My.Resources.Images.fichier_Excel16
        End Select

        ' The first drop-down item is handed to Action_Exporter together with the spreadsheet
        ' export type.
        Action_Exporter(eTypeExportFichier.Tableur, tsItemExport)

    End Sub

    ''' <summary>
    ''' Click handler of the export items, which turns the sender's Tag back into the export type. A
    ''' null sender does nothing.
    ''' </summary>
    Private Sub f_Exporte(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not sender Is Nothing Then
            Action_Exporte(CType(sender.tag, eTypeExportFichier))
        End If
    End Sub
    ''' <summary>
    ''' Titles the grid with the current year, clears its subtitle and starts the progress display
    ''' with a cancel button. It then runs the spreadsheet export or the file export for the
    ''' requested type.
    ''' </summary>
    Private Sub Action_Exporte(p_typeExport As eTypeExportFichier)

        gri_Calendrier.Title = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3208", "Vue générale des calendriers pour l'année %1.", CStr(_oAnneeCourante))
        gri_Calendrier.SubTitle = String.Empty

        _oBag.Progression.EtatText = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#0914", "Etat")
        _oBag.Progression.AfficherBoutonAnnuler = True
        _oBag.Progression.Start()
        Select Case (p_typeExport)
            Case eTypeExportFichier.Tableur
                Grille_Exporter_Tableur()
            Case Else
                ' Every type other than Tableur goes through the generic file export with the type
                ' passed along.
                Grille_Exporter_Fichier(p_typeExport)
        End Select
        ' Errors thrown while stopping the progress display are swallowed, so the export method
        ' ends normally once the export itself has returned.
        Try
            _oBag.Progression.Stop()
        Catch
        End Try

    End Sub

End Class
