' Builds the row context menu of the calendar grid and carries out its row actions: copying,
' pasting, clearing and the week-type submenu, plus the panel that summarises the selected weeks.
' The menu items only enable or route actions; pasting and clearing go through _oCtrlCalendriers
' and then refresh the grid rows, cells or columns they touched. Each bulk change is bracketed by
' Formulaire_Suspendre(True/False). It then recomputes the detail panel with f_Rafraichir_Detail
' and sets _blnActualisePlanning so the planning is refreshed later. f_Calcul_Detail_Semaine
' reduces the current cell selection to one sDetailSemaine, using "-1" to mark values that differ
' across the selection.
Imports DirectPlanning.ModuleFonctions
Imports CalreVo.Controls

Partial Public Class frmCalendrierRessouces
    Inherits System.Windows.Forms.Form

#Region " Gestion des menus contextuels"

    ''' <summary>
    ''' Fills the given context menu according to the calendar's read-only state, the current
    ''' selection type and what is held in the copy buffer.
    ''' </summary>
    Private Sub f_Ajoute_Menu_Ligne(ByRef p_Menu As ContextMenuStrip)

        Dim oSubmenu As ToolStripMenuItem
        Dim oStripItem As ToolStripItem : oStripItem = Nothing
        Dim blnSelectionConsecutive As Boolean
        Dim oSelection As SortedSet(Of Integer)
        Dim intRow As Integer
        Dim intFirst As Integer
        Dim intNext As Integer

        ' In read-only mode only the detail toggle is offered, and nothing that changes data is
        ' added.
        If _oCtrlCalendriers.Lecture_Seule Then
            oSubmenu = p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3073", "Afficher détail"), Nothing, AddressOf f_Menu_Afficher_Detail)
            oSubmenu.Checked = _blnAfficheDetail
            Exit Sub
        End If

        'plagerder les semaines type
        oSubmenu = p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3156", "Modifier semaine type "))
        ' Every week-type entry shares one handler, f_Menu_Modifier_Semaine_Type; the entries are
        ' told apart by their Tag.
        f_Ajoute_Sous_Menu_SemaineType(oSubmenu, AddressOf f_Menu_Modifier_Semaine_Type)
        'Afficher détail
        oSubmenu = p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3073", "Afficher détail"), Nothing, AddressOf f_Menu_Afficher_Detail)
        ' The check mark mirrors _blnAfficheDetail, which f_Afficher_Detail keeps in step with the
        ' panel's visibility.
        oSubmenu.Checked = _blnAfficheDetail

        'Copier lignes
        oStripItem = p_Menu.Items.Add("-")

        ' Copy is offered only when whole rows are selected; a cell or column selection gets no
        ' copy entry here.
        If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Rows Then
            'vérifier la contiguité des lignes
            oSelection = New SortedSet(Of Integer)
            blnSelectionConsecutive = True

            ' The SortedSet drops duplicate row indexes and orders them, so the gap test below
            ' only has to compare each index with the one before it.
            For Each intRow In gri_Calendrier.CurrentSelectionRows.Values
                oSelection.Add(intRow)
            Next
            ' -1 marks that no row has been seen yet; grid row indexes are never negative.
            intFirst = -1
            For Each intNext In oSelection
                If intFirst = -1 Then
                    intFirst = intNext
                Else
                    ' Any gap breaks contiguity, e.g. rows {3,4,6}: 4 = 3+1 passes, but 6 ≠ 4+1,
                    ' so the flag turns False.
                    If intFirst <> intNext - 1 Then
                        blnSelectionConsecutive = False
                    End If
                    intFirst = intNext
                End If
            Next

            ' A non-contiguous selection still shows the entry, with an explanatory label and
            ' disabled, so the user can see why copying is unavailable.
            If blnSelectionConsecutive Then
                p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3168", "Copier lignes"), Nothing, AddressOf f_Menu_Copier_Lignes)
            Else
                oSubmenu = p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3169", "Copier lignes (les lignes doivent être contigües)"), Nothing, AddressOf f_Menu_Copier_Lignes)
                oSubmenu.Enabled = False
            End If
        End If

        'Coller lignes
        If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Rows Then
            ' Paste entries appear only when the copy buffer holds rows, whatever the current
            ' selection is.
            p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3170", "Coller lignes"), Nothing, AddressOf f_Menu_Coller_Lignes)
            p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3171", "Coller lignes avec options ..."), Nothing, AddressOf f_Menu_Coller_Lignes_Options)
        End If


        oStripItem = p_Menu.Items.Add("-")

        'Sélectionner toutes les lignes
        p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3172", "Sélectionner toutes les lignes"), Nothing, AddressOf f_Menu_Select_Lignes)

        ' Separates selection and deletion from the copy/paste group.
        p_Menu.Items.Add("-")

        'Supprimer ...
        p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3070", "Supprimer ..."), Nothing, AddressOf f_Menu_Effacer_Contenu_Lignes)

    End Sub

    ''' <summary>
    ''' Copies the current selection into the copy buffer, which then drives the paste entries the
    ''' next time the menu is built.
    ''' </summary>
    Private Sub f_Menu_Copier_Lignes(ByVal sender As Object, ByVal e As System.EventArgs)
        f_Copier_Selection()
    End Sub

    ''' <summary>
    ''' A plain paste uses the default options with blnJoursFeries cleared, without asking the user.
    ''' </summary>
    Private Sub f_Menu_Coller_Lignes(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim oOptions As sOptionsCopie

        oOptions.Defaut()
        oOptions.blnJoursFeries = False
        f_Coller_Lignes(oOptions)
    End Sub

    ''' <summary>
    ''' Shared paste path for the plain and the options-dialog pastes; it refuses to run when the
    ''' destination check fails.
    ''' </summary>
    Private Sub f_Coller_Lignes(ByVal p_Options As sOptionsCopie)

        If Not f_Controle_Destination_Copie() Then
            f_Affiche_MessageCopieImpossible()
            Exit Sub
        End If

        ' Screen updates are suspended around the whole paste, so f_Rafraichir_Detail sees
        ' _blnSuspendu set and leaves the resume to this method.
        Formulaire_Suspendre(True)
        ' One copied week is pasted onto every selected row; several copied weeks are laid out on
        ' consecutive rows starting at the topmost selected row.
        If _oCtrlCalendriers.CurrentCopyDates.Count = 1 Then
            f_Coller_Ligne_Unique(p_Options)
        Else
            f_Coller_Lignes_Multiples(p_Options)
        End If
        f_Rafraichir_Detail()
        Formulaire_Suspendre(False)
    End Sub

    ''' <summary>
    ''' Pastes the single copied source date onto the date of each selected row and refreshes each
    ''' row that Copie_Dates reports as changed.
    ''' </summary>
    Private Sub f_Coller_Ligne_Unique(ByVal p_Options As sOptionsCopie)

        Dim dteSource As Date
        Dim dteDest As Date
        Dim intPremiereLigneSelectionnee As Integer
        Dim intFinSelection As Integer
        Dim strCodeCal As String
        Dim strCodeRes As String

        Dim intLigneCourante As Integer
        Dim intLigneSource As Integer

        If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Rows Then
            intFinSelection = Integer.MaxValue
            intPremiereLigneSelectionnee = 0
            strCodeCal = String.Empty
            strCodeRes = String.Empty

            ' intFinSelection ends up holding the smallest selected row index.
            For Each intLigneCourante In gri_Calendrier.CurrentSelectionRows.Values
                intFinSelection = Math.Min(intLigneCourante, intFinSelection)
            Next

            _blnActionEncours = True
            ' This path is only meant for a buffer holding exactly one date; f_Coller_Lignes
            ' already routes larger buffers elsewhere.
            If _oCtrlCalendriers.CurrentCopyDates.Count > 1 Then
                Exit Sub
            End If
            dteSource = _oCtrlCalendriers.CurrentCopyDates(0)
            ' Each selected row, contiguous or not, receives the same source week.
            For Each intLigneSource In gri_Calendrier.CurrentSelectionRows.Values
                dteDest = f_getDateLigne(intLigneSource)
                If _oCtrlCalendriers.Copie_Dates(dteSource, dteDest, p_Options) Then
                    f_Actualise_Ligne(intLigneSource)
                    _blnActualisePlanning = True
                End If
            Next
            _blnActionEncours = False
        End If
    End Sub

    ''' <summary>
    ''' Pastes the copied dates one per row, in buffer order, starting at the lowest selected row;
    ''' the size of the selection does not limit how many rows are written.
    ''' </summary>
    Private Sub f_Coller_Lignes_Multiples(ByVal p_Options As sOptionsCopie)

        Dim dteSource As Date
        Dim dteDest As Date
        Dim intPremiereLigneSelectionnee As Integer
        Dim intFinSelection As Integer
        Dim strCodeCal As String
        Dim strCodeRes As String

        Dim intLigneSource As Integer

        If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Rows Then
            intFinSelection = Integer.MaxValue
            intPremiereLigneSelectionnee = 0
            strCodeCal = String.Empty
            strCodeRes = String.Empty

            ' Only the smallest selected index matters; the paste always starts from the top of
            ' the selection.
            For Each intLigneSource In gri_Calendrier.CurrentSelectionRows.Values
                intFinSelection = Math.Min(intLigneSource, intFinSelection)
            Next

            _blnActionEncours = True

            For Each dteSource In _oCtrlCalendriers.CurrentCopyDates
                ' The grid's last row is never a target. Example: 3 copied dates, lowest selected
                ' row 5, 8 rows, so the limit is 7: rows 5 and 6 are pasted, and the third date
                ' (row 7) is dropped.
                If intFinSelection + intPremiereLigneSelectionnee < gri_Calendrier.Rows.Count - 1 Then
                    dteDest = f_getDateLigne(intFinSelection + intPremiereLigneSelectionnee)
                    If _oCtrlCalendriers.Copie_Dates(dteSource, dteDest, p_Options) Then
                        f_Actualise_Ligne(intFinSelection + intPremiereLigneSelectionnee)
                        _blnActualisePlanning = True
                    End If
                    ' The offset only advances inside the bound, so once the bound is reached,
                    ' every later source date is skipped.
                    intPremiereLigneSelectionnee += 1
                End If
            Next
            _blnActionEncours = False
        End If

    End Sub
    ''' <summary>
    ''' Opens the options dialog preset with the last options used; on OK those options are kept in
    ''' _OptionsCopieCourante so the next dialog opens with them.
    ''' </summary>
    Private Sub f_Menu_Coller_Lignes_Options(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim oFormOptionsCopie As New frmOptionsCopie(_oBag)

        oFormOptionsCopie.Formulaire_Configurer(_oBag.Local.GetText(My.Resources.ID_RES, "_#3062", "Coller avec options ..."), _
                                                _oBag.Local.GetText(My.Resources.ID_RES, "_#3063", "Sélectionnez les éléments à coller :"), _
                                                _OptionsCopieCourante, False, False, True)

        If oFormOptionsCopie.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The options are stored before pasting, so the choice is remembered even if the
            ' destination check then refuses the paste.
            _OptionsCopieCourante = oFormOptionsCopie.Options
            f_Coller_Lignes(_OptionsCopieCourante)
        End If
        ' The dialog is disposed whether the user confirmed or cancelled.
        oFormOptionsCopie.Dispose()
        oFormOptionsCopie = Nothing
    End Sub

    Private Sub f_Menu_Coller_Lignes_Machines(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Menu entry for deletion; the options dialog and the work itself are in f_Efface_Contenu.
    ''' </summary>
    Private Sub f_Menu_Effacer_Contenu_Lignes(ByVal sender As Object, ByVal e As System.EventArgs)
        f_Efface_Contenu()
    End Sub

    ''' <summary>
    ''' Adds one entry per week type returned by getListeSemaineType, each with a colour image and
    ''' its code in Tag, followed by a separator and a removal entry.
    ''' </summary>
    Private Sub f_Ajoute_Sous_Menu_SemaineType(ByRef p As ToolStripMenuItem, ByRef e As EventHandler)

        Dim arrSemaineTypeRows As dsCalendrier.SEMAINE_TYPERow() = _oCtrlCalendriers.getListeSemaineType()
        Dim oToolStripItem As ToolStripItem
        Dim oSemaine As dsCalendrier.SEMAINE_TYPERow

        ' An empty week-type list still yields the separator and the removal entry.
        For Each oSemaine In arrSemaineTypeRows
            oToolStripItem = p.DropDownItems.Add(oSemaine.LIB_SEMAINE_TYPE, _oCtrlCalendriers.f_Create_Image(oSemaine.COULEUR), e)
            oToolStripItem.Tag = oSemaine.COD_SEMAINE_TYPE
        Next

        ' The separator gets an empty Tag, so any code that reads Tag finds a string on every
        ' item.
        oToolStripItem = p.DropDownItems.Add("-")
        oToolStripItem.Tag = String.Empty

        ' The removal entry carries the fixed Tag "SUPP" instead of a week-type code, which is how
        ' it is told apart from the real week types under the same handler.
        oToolStripItem = p.DropDownItems.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3173", "< Aucune semaine type imposée >"), My.Resources.Images.data_supprimer16, e)
        oToolStripItem.ForeColor = Drawing.Color.SteelBlue
        oToolStripItem.Tag = "SUPP"
    End Sub


    ''' <summary>
    ''' Has no parameters but is wired as a menu click handler, which VB's relaxed delegate
    ''' conversion allows.
    ''' </summary>
    Private Sub f_Menu_Afficher_Detail()
        ' Goes through the button so that showing or hiding the panel follows the same path as a
        ' direct click on it.
        btn_Affiche_Masque_Detail.PerformClick()
    End Sub

    ''' <summary>
    ''' Asks which elements to delete, then clears them for the current selection, working by cell,
    ''' by column or by row.
    ''' </summary>
    Private Sub f_Efface_Contenu()

        Dim dteSemaine As Date
        Dim oTagColonne As sTagCalendrier
        Dim objCellule As CalreVo.Controls.sDataGridViewCellCoordinate
        Dim intColonne As Integer
        Dim intLigne As Integer

        Dim oFormOptionsCopie As New frmOptionsCopie(_oBag)
        Dim oOptionsEfface As sOptionsCopie
        ' The dialog is preset with the default options minus blnJoursFeries, matching the plain
        ' paste.
        oOptionsEfface.Defaut()
        oOptionsEfface.blnJoursFeries = False

        'Configurer le formulaire:
        oFormOptionsCopie.Formulaire_Configurer(_oBag.Local.GetText(My.Resources.ID_RES, "_#3070", "Supprimer ..."), _
                                             _oBag.Local.GetText(My.Resources.ID_RES, "_#3071", "Sélectionnez les éléments à supprimer :"), _
                                              oOptionsEfface, False, True, True)
        ' Cancelling leaves the data, the grid and the planning flag untouched.
        If oFormOptionsCopie.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            oOptionsEfface = oFormOptionsCopie.Options
            Formulaire_Suspendre(True)
            ' A selection type other than cells, columns or rows falls through with nothing
            ' cleared, but the detail is still refreshed.
            Select Case gri_Calendrier.CurrentSelectionType
                Case eDataGridViewTypeSelection.Cell
                    For Each objCellule In gri_Calendrier.CurrentSelectionCells.Values
                        oTagColonne = f_getColonneTag(objCellule.Column)
                        dteSemaine = f_getDateLigne(objCellule.Row)
                        ' A cell targets one calendar, taken from its column's tag, and one week,
                        ' taken from its row's date.
                        _oCtrlCalendriers.Efface_Contenu(oTagColonne.strCodeCal, dteSemaine, oOptionsEfface)
                        f_Actualise_Cellule(objCellule.Column, objCellule.Row)
                        _blnActualisePlanning = True
                    Next
                Case eDataGridViewTypeSelection.Columns
                    For Each intColonne In gri_Calendrier.CurrentSelectionColumns.Values
                        oTagColonne = f_getColonneTag(intColonne)
                        ' A column clears its calendar for the whole current year, then the column
                        ' is redrawn.
                        _oCtrlCalendriers.Efface_Contenu(oTagColonne.strCodeCal, _oAnneeCourante, oOptionsEfface)
                        f_Actualise_Colonne(intColonne)
                        _blnActualisePlanning = True
                    Next
                Case eDataGridViewTypeSelection.Rows
                    For Each intLigne In gri_Calendrier.CurrentSelectionRows.Values
                        ' A row uses the overload without a calendar code, clearing that week in
                        ' every calendar, then the row is redrawn.
                        _oCtrlCalendriers.Efface_Contenu(f_getDateLigne(intLigne), oOptionsEfface)
                        f_Actualise_Ligne(intLigne)
                        _blnActualisePlanning = True
                    Next
            End Select
            f_Rafraichir_Detail()
            Formulaire_Suspendre(False)
            _blnActualisePlanning = True
        End If
        ' Disposed on both the OK and the cancel path.
        oFormOptionsCopie.Dispose()
        oFormOptionsCopie = Nothing
    End Sub

#End Region


    ''' <summary>
    ''' Recomputes the detail summary from the selection and redraws the panel.
    ''' </summary>
    Private Sub f_Rafraichir_Detail()
        Dim blnSuspenduIci As Boolean = False
        ' Suspends only if no caller has already suspended, and resumes only what it suspended
        ' itself, so it does not resume the form in the middle of a paste or delete.
        If Not _blnSuspendu Then
            Formulaire_Suspendre(True)
            blnSuspenduIci = True
        End If
        _sDetailSemaineCourante = f_Calcul_Detail_Semaine()
        f_Actualise_Detail()
        If blnSuspenduIci Then
            Formulaire_Suspendre(False)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the day-detail panel and switches the button's arrow image and label to offer
    ''' the opposite action.
    ''' </summary>
    Private Sub f_Afficher_Detail(ByVal p_Affiche As Boolean)
        If p_Affiche Then
            btn_Affiche_Masque_Detail.Image = My.Resources.Images.fleche_bas
            pan_Detail_Jours.Visible = True
            btn_Affiche_Masque_Detail.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3072", "Masquer détail")
        Else
            btn_Affiche_Masque_Detail.Image = My.Resources.Images.fleche_haut
            pan_Detail_Jours.Visible = False
            btn_Affiche_Masque_Detail.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3073", "Afficher détail")
        End If
        ' Stored so the context menu can show the current state as a check mark.
        _blnAfficheDetail = p_Affiche
    End Sub


    ''' <summary>
    ''' Displays a detail summary supplied by the caller instead of computing it from the grid
    ''' selection.
    ''' </summary>
    Private Sub f_Affiche_Detail_Semaine_Selection(ByVal p_sSemaine As sDetailSemaine)
        _sDetailSemaineCourante = p_sSemaine

        f_Actualise_Detail()
    End Sub

    'Se base sur la sélection en cours pour actualiser le volet de détail des semaines
    Private Function f_Calcul_Detail_Semaine() As sDetailSemaine

        Dim oSemaineCollection As New Dictionary(Of String, sInfosSemaine)
        Dim oSemaine As sInfosSemaine
        Dim oDetail As New sDetailSemaine

        Dim strCodeSemaine As String
        Dim strCodeSemaineAnnuelle As String = String.Empty
        Dim strCodeSemaineHebdo As String = String.Empty
        Dim strCodeRessources As String = String.Empty
        Dim strLibCode As String = String.Empty
        Dim strLibLundi As String = String.Empty
        Dim oAgSemaineType As claAppGestionSemaine = Nothing

        Dim blnPremiereSemaine As Boolean = True
        Dim intAnnee As Integer = -1
        Dim intSemaine As Integer = -1
        Dim intNumSem As Integer = -1
        Dim blnAutoInsertion As Boolean = False
        Dim blnAffecteCodeSemaine As Boolean
        Dim blnAffecteCodeSemaineAnnuelle As Boolean
        Dim blnAffecteCodeSemaineHebdo As Boolean
        Dim blnAffecteCodeSemaineExcep As Boolean


        Dim strCodeSemaineAnnuelCourante As String
        Dim strCodeSemaineHebdoCourante As String
        Dim strCodeSemaineExcepCourante As String
        Dim strCodeSemaineCsv As String = String.Empty

        Dim arrValeursCellulesSel As New List(Of String())
        Dim strTagCellule As sTagCalendrier
        Dim objCellule As Object
        ' Each selected cell yields an array: 0 annual code, 1 weekly code, 2 exception code, 3
        ' calendar code, 4 the weekly code if set, otherwise the annual code.
        Dim strDetailSemaineCourant(4) As String
        Dim strDetailSemaine As String()

        ' Starts from a cleared summary; cells whose column tag has a blank calendar code are
        ' skipped below and add nothing.
        oDetail.Efface()
        For Each objCellule In gri_Calendrier.SelectedCells
            strTagCellule = f_getColonneTag(objCellule.ColumnIndex)
            If strTagCellule.strCodeCal.Trim.Length = 0 Then
                Continue For
            Else
                ' Despite its name, intAnnee holds the row index of the first counted cell. That
                ' first cell sets a seven-day range from its row date and takes the week number
                ' from the row's second cell.
                If intAnnee = -1 Then
                    oDetail.dteDateDebut = f_getDateLigne(objCellule.RowIndex)
                    oDetail.dteDatefin = oDetail.dteDateDebut.AddDays(6)
                    oDetail.intNumSemaines = gri_Calendrier.Rows(objCellule.RowIndex).Cells(1).Value  'numéro de semaine
                    intAnnee = objCellule.RowIndex
                Else
                    ' When cells on different rows are selected, the range becomes
                    ' MinValue..MaxValue and the week number -1, marking a multiple selection.
                    If intAnnee <> objCellule.RowIndex Then
                        oDetail.dteDateDebut = Date.MinValue
                        oDetail.dteDatefin = Date.MaxValue
                        oDetail.intNumSemaines = -1
                    End If
                End If
                ' The first cell sets the resource; a different resource later turns the code into
                ' "-1" with an empty label, and it stays "-1" after that.
                If oDetail.strCodeRessource = String.Empty Then
                    oDetail.strCodeRessource = strTagCellule.strCodeRes
                    oDetail.strLibRessource = _oCtrlCalendriers.getLibRessource(strTagCellule.strCodeRes)
                ElseIf oDetail.strCodeRessource <> strTagCellule.strCodeRes AndAlso oDetail.strCodeRessource <> "-1" Then
                    oDetail.strCodeRessource = "-1"
                    oDetail.strLibRessource = String.Empty
                End If

                ' The year comes from txt_Annee via Integer.Parse, which throws if the text is not
                ' a whole number.
                strCodeSemaineAnnuelCourante = _oCtrlCalendriers.getCodeSemaineAnnuelle(strTagCellule.strCodeCal, Integer.Parse(txt_Annee.Text))

                strCodeSemaineHebdoCourante = String.Empty
                strCodeSemaineExcepCourante = String.Empty

                blnAffecteCodeSemaineAnnuelle = False
                ' Both codes are reset to empty just before this call, so they are empty
                ' afterwards unless getStatutSemaine supplies them.
                _oCtrlCalendriers.getStatutSemaine(strTagCellule.strCodeCal, _
                                                    f_getDateLigne(CType(objCellule, VsDataGridViewCell).RowIndex), _
                                                    strCodeSemaineHebdoCourante, strCodeSemaineExcepCourante)

                ' Records each counted week and calendar in the summary, duplicates included.
                oDetail.AjouteSemaine(f_getDateLigne(CType(objCellule, VsDataGridViewCell).RowIndex), strTagCellule.strCodeCal)

                ' Per-cell priority: a weekly code overrides the annual one. For example, annual
                ' "A" with weekly "H" gives "H"; with no weekly code it gives "A".
                If strCodeSemaineHebdoCourante <> String.Empty Then
                    strCodeSemaineCsv = strCodeSemaineHebdoCourante
                ElseIf strCodeSemaineAnnuelCourante <> String.Empty Then
                    strCodeSemaineCsv = strCodeSemaineAnnuelCourante
                Else
                    strCodeSemaineCsv = String.Empty
                End If

                ' The values are only collected here; comparing them across cells is done in the
                ' second pass.
                arrValeursCellulesSel.Add(New String() {strCodeSemaineAnnuelCourante, strCodeSemaineHebdoCourante, strCodeSemaineExcepCourante, _
                                                        strTagCellule.strCodeCal, strCodeSemaineCsv})

            End If
        Next 'de la boucle de sélection

        'arrValeursCellulesSel contient l'ensemble des éléments sélectionnés); le résumé de la sélection gère le codes semaines à afficher
        strCodeSemaineAnnuelle = String.Empty
        ' The second pass keeps running values per column and raises a flag whenever a later cell
        ' differs from the running value.
        blnAffecteCodeSemaineAnnuelle = False
        strCodeSemaineHebdo = String.Empty
        blnAffecteCodeSemaineHebdo = False
        strCodeSemaine = String.Empty
        blnAffecteCodeSemaine = False
        strCodeSemaineCsv = String.Empty
        blnAffecteCodeSemaineExcep = False

        ' The running names are offset from the array columns: strCodeSemaine follows index 0,
        ' strCodeSemaineAnnuelle index 1, strCodeSemaineHebdo index 2.
        For Each strDetailSemaine In arrValeursCellulesSel
            ' The first array only seeds the running values; no difference flag can be raised on
            ' it.
            If blnPremiereSemaine Then
                strCodeSemaine = strDetailSemaine(0)
                strCodeSemaineAnnuelle = strDetailSemaine(1)
                strCodeSemaineHebdo = strDetailSemaine(2)
                strCodeSemaineCsv = strDetailSemaine(4)
                If strCodeSemaineAnnuelle <> String.Empty Then
                    blnAffecteCodeSemaineExcep = True
                End If
                blnPremiereSemaine = False
            Else
                ' Once any cell has a non-empty index 1 the exception flag stays set, and from
                ' then on the index-4 value is kept at the end of each pass instead of being
                ' emptied.
                If strDetailSemaine(1) <> String.Empty Then
                    blnAffecteCodeSemaineExcep = True
                End If
                ' Any difference in index 0 between cells marks the first summary code as
                ' multiple.
                If strCodeSemaine <> strDetailSemaine(0) Then
                    blnAffecteCodeSemaine = True
                    strCodeSemaine = strDetailSemaine(0)
                End If
                ' The flag rises only when both index 1 and index 4 differ from the running
                ' values; a match on either one keeps the selection treated as uniform.
                If strCodeSemaineAnnuelle <> strDetailSemaine(1) AndAlso strCodeSemaineCsv <> strDetailSemaine(4) Then
                    blnAffecteCodeSemaineAnnuelle = True
                    strCodeSemaineAnnuelle = strDetailSemaine(1)
                End If
                ' A first non-empty index 2 that appears after the first cell also raises the
                ' flag. Example: "", "X" raises it, while "X", "X" does not.
                If strCodeSemaineHebdo <> String.Empty Then
                    If strCodeSemaineHebdo <> strDetailSemaine(2) Then
                        blnAffecteCodeSemaineHebdo = True
                    End If
                ElseIf strDetailSemaine(2) <> String.Empty Then
                    strCodeSemaineHebdo = strDetailSemaine(2)
                    blnAffecteCodeSemaineHebdo = True
                End If
            End If
            ' Without the exception flag, the index-4 value is emptied after each pass, so it
            ' stays empty when no selected cell has an index-1 code.
            If blnAffecteCodeSemaineExcep Then
                strCodeSemaineCsv = strCodeSemaineCsv
            Else
                strCodeSemaineCsv = String.Empty
            End If
        Next

        ' Mixed index-0 codes store "-1" and hide the day detail; otherwise the common code and
        ' its label are stored.
        If blnAffecteCodeSemaine Then
            '(Multiple)
            oDetail.strCodeSemaineAnnuelle = "-1"
            oDetail.blnAfficheDetailJours = False
        Else
            oDetail.strCodeSemaineAnnuelle = strCodeSemaine
            oDetail.strLibSemaineAnnuelle = _oCtrlCalendriers.get_Libelle_Semaine(strCodeSemaine)
        End If

        ' A differing index-1/index-4 pair stores "-1" as the weekly code and hides the day
        ' detail; otherwise the running index-4 value becomes the weekly code.
        If blnAffecteCodeSemaineAnnuelle Then
            '(Multiple)
            oDetail.blnAfficheDetailJours = False
            oDetail.strCodeSemaineHebdo = "-1"
        Else
            oDetail.strCodeSemaineHebdo = strCodeSemaineCsv
            If strCodeSemaineCsv <> String.Empty Then
                oDetail.strLibSemaineAnnuelle = _oCtrlCalendriers.get_Libelle_Semaine(strCodeSemaineCsv)
            End If
        End If


        ' Differing index-2 codes only hide the day detail; they store no code.
        If blnAffecteCodeSemaineHebdo Then
            oDetail.blnAfficheDetailJours = False
        End If


        ' Neither the "-1" marker nor an empty code is looked up, so only a real code loads a week
        ' type and overwrites the label with the record's label.
        If (oDetail.strCodeSemaineAnnuelle = "-1") OrElse (oDetail.strCodeSemaineAnnuelle = String.Empty) Then
            oDetail.SemaineAnnuelle = Nothing
        Else
            oDetail.SemaineAnnuelle = _oCtrlCalendriers.getSemaineType(oDetail.strCodeSemaineAnnuelle)
            oDetail.strLibSemaineAnnuelle = oDetail.SemaineAnnuelle.Enregistrement.LIB_SEMAINE_TYPE
        End If

        ' An empty weekly code under a multiple annual code is itself set to "-1" and flags the
        ' selection as multiple; a "-1" weekly code sets the same flag; a real code loads its week
        ' type and label.
        If oDetail.strCodeSemaineHebdo = "" Then
            oDetail.SemaineHebdo = Nothing
            If oDetail.strCodeSemaineAnnuelle = "-1" Then
                oDetail.strCodeSemaineHebdo = "-1"
                oDetail.blnSelectionMultiple = True
            End If
        ElseIf oDetail.strCodeSemaineHebdo = "-1" Then
            oDetail.blnSelectionMultiple = True
        ElseIf oDetail.strCodeSemaineHebdo <> String.Empty Then
            oDetail.SemaineHebdo = _oCtrlCalendriers.getSemaineType(oDetail.strCodeSemaineHebdo)
            oDetail.strLibSemaineHebdo = oDetail.SemaineHebdo.Enregistrement.LIB_SEMAINE_TYPE
        End If

        'Gérer les semaines exception: 
        If strCodeSemaineCsv.Trim.Length <> 0 Then
            ' Runs only with a non-empty index-4 value: an exception week already loaded under a
            ' different code is cleared, otherwise the week for that code is loaded.
            If oDetail.SemaineExcep IsNot Nothing AndAlso oDetail.SemaineExcep.EstCharger AndAlso oDetail.SemaineExcep.Enregistrement.COD_SEMAINE_TYPE <> strCodeSemaineCsv Then
                oDetail.SemaineExcep = Nothing
            Else
                oDetail.SemaineExcep = _oCtrlCalendriers.getSemaineType(strCodeSemaineCsv)
            End If
        End If

        ' The caller stores the result in _sDetailSemaineCourante and redraws the panel from it.
        Return oDetail
    End Function

End Class
