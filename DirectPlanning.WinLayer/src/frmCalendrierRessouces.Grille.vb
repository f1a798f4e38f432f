' Builds and maintains the resource calendar grid of the form, where each row is a week and each
' resource has a column showing the week type its calendar assigns to that week.
' f_Configurer_Grille lays out the columns for the year and f_Visualiser_Annee rebuilds the grid,
' reloads the controller and rebinds the data. The f_Actualise_* methods write the controller's
' week values back into cells, rows or columns. The context-menu handlers change week types, copy
' and paste weeks between calendars, and copy a selection to other resources. All edits go through
' _oCtrlCalendriers, and each refresh is guarded by the shared _blnActionEncours flag.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer
Imports CalreVo.Controls
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections.Generic

Partial Public Class frmCalendrierRessouces
    Inherits System.Windows.Forms.Form

    'copier/coller

#Region "initilisation de la grille du calendrier"
    ''' <summary>
    ''' Rebuilds every column for the current year, so _oAnneeCourante must be set before the call.
    ''' Columns are added in a fixed order: a hidden Date column, then Sem, Du and Au, then a pair
    ''' for each resource. In each pair the visible column shows the week type's label and the
    ''' hidden column after it holds its code. The row-selection loop in
    ''' f_Menu_Modifier_Semaine_Type relies on this layout when it starts at index 4 and steps by 2.
    ''' </summary>
    Private Sub f_Configurer_Grille()
        Dim oColumn As VSDataGridViewColumn
        Dim oColumnGroupIndex As Integer
        Dim strLibelleColumn As String
        Dim oRowSemaineType As dsCalendrier.SEMAINE_TYPERow
        Dim oRessource As dsRessource0.RESSOURCERow
        Dim oColumnTag As sTagCalendrier
        Dim l_oListeItemsSource As New List(Of VSDataGridViewItemDataSource)

        ' Builds one list entry for each week type, holding its code, its label and an image made
        ' from its colour, and shares it with every resource column as the choice list.
        For Each oRowSemaineType In _oCtrlCalendriers.getListeSemaineType()
            l_oListeItemsSource.Add(New VSDataGridViewItemDataSource(oRowSemaineType.COD_SEMAINE_TYPE, oRowSemaineType.LIB_SEMAINE_TYPE, _oCtrlCalendriers.f_Create_Image(oRowSemaineType.COULEUR)))
        Next

        gri_Calendrier.Columns.Clear()

        ' Any pending copy is cleared, because a rebuild can change the column layout.
        _oCtrlCalendriers.Efface_Copie_EnCours()
        gri_Calendrier.Datasource = _oCtrlCalendriers.DataSource
        gri_Calendrier.DataMember = "Calendriers"

        gri_Calendrier.AllowUserToOrderColumns = False
        gri_Calendrier.SelectionMode = DataGridViewSelectionMode.CellSelect
        gri_Calendrier.ReadOnly = False
        gri_Calendrier.ActivateColumnSelectionOnClick = True
        gri_Calendrier.AutomaticSelectionOnRightClick = True
        ' Copy, cut and paste are handled by this form's own menu handlers and not by the grid.
        gri_Calendrier.AllowGridManageCopyPasteCut = False


        'Colonne Dates 
        oColumn = gri_Calendrier.AddColumn("Date", "Date", eTextBoxColumnType.Date_Time, eDataGridViewTypeSaisie.lecture_seule, 100, True, Nothing, Nothing)
        oColumn.TextAlignment = StringAlignment.Center
        oColumn.Visible = False
        oColumn.ExportVisible = False
        oColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        oColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        'Colonnes groupe planning
        'Abscisses
        oColumn = gri_Calendrier.AddHeaderColumn("Sem", "Num_Sem", eTextBoxColumnType.Char_Numerique, 25)
        oColumn.TextAlignment = StringAlignment.Center
        oColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        oColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        oColumn = gri_Calendrier.AddHeaderColumn("Du", "Du", eTextBoxColumnType.Char_Alphanumeric, 70)
        oColumn.TextAlignment = StringAlignment.Near
        oColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        oColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        oColumn = gri_Calendrier.AddHeaderColumn("Au", "Au", eTextBoxColumnType.Char_Alphanumeric, 70)
        oColumn.TextAlignment = StringAlignment.Near
        oColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        oColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        'Une colonne par planning ressource
        For Each oRessource In _oPlanning.dsRessource.RESSOURCE.Select("", "ORDRE", DataViewRowState.CurrentRows)
            If Not _oCtrlCalendriers.RessourceFiltrer(oRessource.COD_RESSOURCE) Then
                ' The header of the week-type column is the label of the calendar's annual week
                ' for the displayed year; it is recomputed in f_Actualise_Colonne.
                strLibelleColumn = _oCtrlCalendriers.getLibSemaineAnnuelle(oRessource.COD_CALENDRIER, _oAnneeCourante)
                oColumnGroupIndex = gri_Calendrier.AddGroup(oRessource.COD_RESSOURCE, oRessource.LIB_RESSOURCE)
                'Colonne semaine type
                oColumn = gri_Calendrier.AddColumn(strLibelleColumn, oRessource.COD_RESSOURCE & "_SEM", eTextBoxColumnType.Char_Alphanumeric, eDataGridViewTypeSaisie.Expert_Liste, 100, _
                                                   False, l_oListeItemsSource, oColumnGroupIndex)
                oColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                oColumn.MinimumWidth = 200
                oColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                oColumn.Selectable = True

                strLibelleColumn = _oCtrlCalendriers.getCodeSemaineAnnuelle(oRessource.COD_CALENDRIER, _oAnneeCourante)
                ' sTagCalendrier is a value type, because its fields are set without New. Each
                ' assignment to Tag therefore boxes a copy, and reusing oColumnTag for the next
                ' resource does not change the tags already stored.
                oColumnTag.strCodeSem = strLibelleColumn
                oColumnTag.strCodeRes = oRessource.COD_RESSOURCE
                oColumnTag.strCodeCal = oRessource.COD_CALENDRIER
                oColumn.Tag = oColumnTag

                ' This hidden, non-selectable column is bound to the field named by the resource
                ' code and receives the week-type code written by f_Actualise_Cellule into column
                ' + 1.
                oColumn = gri_Calendrier.AddColumn(oRessource.LIB_RESSOURCE, oRessource.COD_RESSOURCE, eTextBoxColumnType.Char_Alphanumeric, eDataGridViewTypeSaisie.Expert_Liste, 150, True, l_oListeItemsSource, oColumnGroupIndex)
                oColumn.AllowUserInput = False
                oColumn.Selectable = False
                oColumn.Visible = False
                oColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                oColumn.ExportVisible = False
            End If
        Next


    End Sub

    ''' <summary>
    ''' Shows a year. The whole grid is rebuilt and reloaded with layout suspended and the grid
    ''' disabled, so the user cannot edit while the columns and data source change.
    ''' </summary>
    Private Sub f_Visualiser_Annee(ByVal p_Annee As Integer)
        Me.Cursor = Cursors.WaitCursor
        Me.SuspendLayout()
        gri_Calendrier.SuspendLayout()
        gri_Calendrier.Enabled = False
        _oAnneeCourante = p_Annee
        f_Configurer_Grille()

        ' The week-selection form, when it exists, gets the new year, and its date range is passed
        ' to the controller before Charger runs. The toolbar button shows its image only while
        ' that filter is active.
        If Not _frmSelectionSemaine Is Nothing Then
            _frmSelectionSemaine.Annee = _oAnneeCourante
            _oCtrlCalendriers.SetfiltreDate(_frmSelectionSemaine.DateDebut, _frmSelectionSemaine.DateFin, _frmSelectionSemaine.Semaines_Differentes)
            If _frmSelectionSemaine.FiltreActif Then
                tsb_Selection_Periode.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            Else
                tsb_Selection_Periode.DisplayStyle = ToolStripItemDisplayStyle.Text
            End If
        End If

        _oCtrlCalendriers.Charger(_oAnneeCourante)
        ' The data source is assigned again after Charger, so the grid binds to the reloaded data.
        gri_Calendrier.Datasource = _oCtrlCalendriers.DataSource
        gri_Calendrier.ResumeLayout(True)
        gri_Calendrier.CalcAutosize()
        gri_Calendrier.Enabled = True
        ' The detail panel is refreshed last, once the grid has been enabled again.
        f_Rafraichir_Detail()
        Me.ResumeLayout(True)
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "methode de rafraichissement des calendrier"
    ''' <summary>
    ''' Writes one week value into a cell. The controller returns both the code and the label of the
    ''' week type for the row's date in the column's calendar. The label goes into the visible
    ''' column and the code into the hidden column to its right.
    ''' </summary>
    Private Sub f_Actualise_Cellule(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer)
        Dim strCodeSEM As String = String.Empty
        Dim dteDate As Date
        Dim oColonne As VSDataGridViewColumn
        Dim strTagCalendrier As sTagCalendrier
        Dim strItem As String = String.Empty

        'Actualise le libelle d une celulle
        oColonne = gri_Calendrier.Columns.Item(p_intColonne)
        strTagCalendrier = f_getColonneTag(p_intColonne)
        ' Columns whose tag has no calendar code, such as Date, Sem, Du and Au, are left
        ' untouched.
        If strTagCalendrier.strCodeCal.Trim.Length = 0 Then Exit Sub
        ' The flag is given back the value the caller had set, so a caller looping over cells
        ' stays guarded until it clears the flag itself.
        Dim blnActionEncoursPrec As Boolean = _blnActionEncours
        _blnActionEncours = True

        dteDate = f_getDateLigne(p_intLigne)
        ' A Date compared with Nothing is compared with its default value, so rows with no date
        ' set are skipped.
        If dteDate > Nothing Then
            _oCtrlCalendriers.get_Semaine_Calendrier(strTagCalendrier.strCodeCal, _oAnneeCourante, dteDate, strCodeSEM, strItem)
            gri_Calendrier.Rows.Item(p_intLigne).Cells(p_intColonne).Value = strItem
            gri_Calendrier.Rows.Item(p_intLigne).Cells(p_intColonne + 1).Value = strCodeSEM
        End If
        _blnActionEncours = blnActionEncoursPrec
        gri_Calendrier.InvalidateColumn(p_intColonne)
    End Sub

    ''' <summary>
    ''' Refreshes a whole resource column after its calendar's annual week may have changed. The
    ''' tag's week code and the header label are recomputed for the current year, then every row is
    ''' rewritten.
    ''' </summary>
    Private Sub f_Actualise_Colonne(ByVal p_intColonne As Integer)
        Dim strCodeSEM As String = String.Empty
        Dim oColonne As VSDataGridViewColumn
        Dim oRow As VSDataGridViewRow
        Dim strItem As String = String.Empty
        Dim strTagCalendrier As sTagCalendrier

        'Actualise le libelle d une colonne
        oColonne = gri_Calendrier.Columns.Item(p_intColonne)
        strTagCalendrier = f_getColonneTag(p_intColonne)
        If strTagCalendrier.strCodeCal.Trim.Length = 0 Then Exit Sub
        _blnActionEncours = True

        ' The tag is a boxed copy of a structure, so this change only reaches the column when the
        ' tag is stored back below.
        strTagCalendrier.strCodeSem = _oCtrlCalendriers.getCodeSemaineAnnuelle(strTagCalendrier.strCodeCal, _oAnneeCourante)
        oColonne.HeaderText = _oCtrlCalendriers.getLibSemaineAnnuelle(strTagCalendrier.strCodeCal, _oAnneeCourante)

        For Each oRow In gri_Calendrier.Rows
            f_Actualise_Cellule(oColonne.Index, oRow.Index)
        Next

        oColonne.Tag = strTagCalendrier
        ' The flag is cleared here even though f_Actualise_Cellule restored it. The cell loop
        ' above ran with the flag held True.
        _blnActionEncours = False

        gri_Calendrier.InvalidateColumn(p_intColonne)


    End Sub

    ''' <summary>
    ''' Rewrites every cell of one row. Row indexes outside the grid are ignored, which also covers
    ''' the -1 row index passed by callers.
    ''' </summary>
    Private Sub f_Actualise_Ligne(ByVal p_intLigne As Integer)
        Dim strCodeSEM As String = String.Empty
        Dim dteDateLigne As Date
        Dim oColonne As VSDataGridViewColumn
        Dim strItem As String = String.Empty

        If p_intLigne < 0 OrElse p_intLigne > gri_Calendrier.Rows.Count - 1 Then Exit Sub

        dteDateLigne = f_getDateLigne(p_intLigne)
        _blnActionEncours = True
        ' Every column is visited, and f_Actualise_Cellule skips those without a calendar code in
        ' their tag.
        For Each oColonne In gri_Calendrier.Columns
            f_Actualise_Cellule(oColonne.Index, p_intLigne)
        Next
        _blnActionEncours = False
        gri_Calendrier.InvalidateRow(p_intLigne)
    End Sub

#End Region

#Region "menu contextuel de la grille"
    ''' <summary>
    ''' Fills the grid's context menu from the current selection. blnSelectionEmpty turns False once
    ''' a selected cell or column belongs to a calendar that has an annual week code for the year.
    ''' Only then are the week-type, copy, paste and delete items offered.
    ''' </summary>
    Private Sub f_Ajoute_Menu_Cellule(ByRef p_Menu As ContextMenuStrip)
        Dim oMenuItem As ToolStripMenuItem
        Dim blnSelectionEmpty As Boolean = True
        Dim strCodeCal As String
        Dim oColonneTag As sTagCalendrier

        Select Case gri_Calendrier.CurrentSelectionType
            Case eDataGridViewTypeSelection.Cellules
                Dim iColonne As Integer
                blnSelectionEmpty = True
                For Each oCell As sDataGridViewCellCoordinate In gri_Calendrier.CurrentSelectionCells.Values
                    oColonneTag = f_getColonneTag(oCell.Column)
                    strCodeCal = _oCtrlCalendriers.getCodeSemaineAnnuelle(oColonneTag.strCodeCal, _oAnneeCourante)
                    If strCodeCal.Trim.Length > 0 Then blnSelectionEmpty = False
                Next
            Case eDataGridViewTypeSelection.Lignes
                Dim iLigne As Integer
                For Each iLigne In gri_Calendrier.CurrentSelectionRows.Values
                Next
            ' For column selections the loop stops at the first column whose calendar has an
            ' annual week code.
            Case eDataGridViewTypeSelection.Colonnes
                For Each iColonne As Integer In gri_Calendrier.CurrentSelectionColumns.Values
                    oColonneTag = f_getColonneTag(iColonne)
                    If blnSelectionEmpty Then
                        strCodeCal = _oCtrlCalendriers.getCodeSemaineAnnuelle(oColonneTag.strCodeCal, _oAnneeCourante)
                        If strCodeCal.Trim.Length > 0 Then blnSelectionEmpty = False
                    Else
                        Exit For
                    End If
                Next
        End Select

        ' A read-only calendar only gets the "Afficher détail" item, shown in the else branch.
        If Not _oCtrlCalendriers.Lecture_Seule Then
            Dim oToolStrip As ToolStripItem = Nothing
            If Not blnSelectionEmpty Then
                oMenuItem = p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3156", "Modifier Semaine Type"))
                f_Ajoute_Sous_Menu_SemaineType(oMenuItem, AddressOf f_Menu_Modifier_Semaine_Type)
            End If
            ' The check mark shows whether the detail panel is currently displayed.
            oMenuItem = p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3073", "Afficher détail"), Nothing, Sub(sender As Object, e As EventArgs) f_Menu_Afficher_Detail())
            oMenuItem.Checked = _blnAfficheDetail
            If Not blnSelectionEmpty Then
                oToolStrip = p_Menu.Items.Add("-")
                If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Cellules Then p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3157", "Copier sélection"), Nothing, AddressOf f_Menu_Copier_Cellules)
                ' Copying to other resources is offered only when all selected cells with a
                ' calendar share the same calendar. For example, cells from calendars A and A
                ' allow it, while cells from A and B set blnDestinationPlanningsSuperposes and
                ' hide the item.
                If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Cellules Then
                    Dim blnDestinationPlanningsSuperposes As Boolean = False
                    Dim strCodeCalendrier As String = String.Empty
                    For Each oCell As sDataGridViewCellCoordinate In gri_Calendrier.CurrentSelectionCells.Values
                        oColonneTag = f_getColonneTag(oCell.Column)
                        If Not oColonneTag.strCodeCal Is Nothing AndAlso oColonneTag.strCodeCal.Trim.Length > 0 Then
                            If strCodeCalendrier = String.Empty Then
                                strCodeCalendrier = oColonneTag.strCodeCal
                            ElseIf oColonneTag.strCodeCal <> strCodeCalendrier Then
                                blnDestinationPlanningsSuperposes = True
                            End If
                        End If
                    Next
                    If Not blnDestinationPlanningsSuperposes Then p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3158", "Copier sélection vers machine ..."), Nothing, AddressOf f_Menu_Coller_Cellules_Machines)
                End If
                ' Paste items appear only while the controller holds a cell copy; this form offers
                ' no row or column copy.
                If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Cellules Then
                    p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3159", "Coller sélection"), Nothing, AddressOf f_Menu_Coller_Cellules)
                    p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3160", "Coller sélection avec options ..."), Nothing, AddressOf f_Menu_Coller_Cellules_Options)
                End If
            End If
            p_Menu.Items.Add("-")
            p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3161", "Sélectionner toutes les cellules"), Nothing, AddressOf f_Menu_Tout_Selectionner)
            If Not blnSelectionEmpty Then
                p_Menu.Items.Add("-")
                p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#1169", "Supprimer..."), Nothing, AddressOf f_Menu_Effacer_Contenu_Cellule)
            End If
        Else
            oMenuItem = p_Menu.Items.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#3073", "Afficher détail"), Nothing, Sub(sender As Object, e As EventArgs) f_Menu_Afficher_Detail())
            oMenuItem.Checked = _blnAfficheDetail
        End If
    End Sub

    ''' <summary>
    ''' The clicked submenu item's Tag carries the week-type code to apply. "SUPP" clears the week,
    ''' and an empty Tag does nothing. Each changed cell is written through the controller and
    ''' redrawn, and _blnActualisePlanning is set.
    ''' </summary>
    Private Sub f_Menu_Modifier_Semaine_Type(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strNewSemaineType As String
        Dim strCodeCalendrier As String
        Dim dteDateSemaine As Date
        Dim iLigne As Integer, iColonne As Integer

        strNewSemaineType = CStr(CType(sender, ToolStripItem).Tag)
        If strNewSemaineType = "SUPP" Then
            strNewSemaineType = String.Empty
        ElseIf strNewSemaineType.Trim.Length = 0 Then
            Exit Sub
        End If
        _blnActionEncours = True
        ' The form is suspended around the edits and resumed only after the detail panel has been
        ' refreshed.
        Formulaire_Suspendre(True)

        Select Case gri_Calendrier.CurrentSelectionType
            Case eDataGridViewTypeSelection.Cellules
                For Each oCell As sDataGridViewCellCoordinate In gri_Calendrier.CurrentSelectionCells.Values
                    strCodeCalendrier = f_getColonneTag(oCell.Column).strCodeCal
                    dteDateSemaine = f_getDateLigne(oCell.Row)
                    _oCtrlCalendriers.set_Semaine_Hebdomadaire(strCodeCalendrier, dteDateSemaine, strNewSemaineType)
                    f_Actualise_Cellule(oCell.Column, oCell.Row)
                    _blnActualisePlanning = True
                Next
            Case eDataGridViewTypeSelection.Lignes
                For Each iLigne In gri_Calendrier.CurrentSelectionRows.Values
                    dteDateSemaine = f_getDateLigne(iLigne)
                    ' For a row selection, every resource's visible week-type column is changed.
                    ' These columns start at index 4 and sit every second column, skipping the
                    ' hidden code columns.
                    For iColonne = 4 To gri_Calendrier.Columns.Count - 1 Step 2
                        strCodeCalendrier = f_getColonneTag(iColonne).strCodeCal
                        _oCtrlCalendriers.set_Semaine_Hebdomadaire(strCodeCalendrier, dteDateSemaine, strNewSemaineType)
                        f_Actualise_Cellule(iColonne, iLigne)
                        _blnActualisePlanning = True
                    Next
                Next
        End Select
        f_Rafraichir_Detail()

        Formulaire_Suspendre(False)
        _blnActionEncours = False
    End Sub

    ''' <summary>
    ''' Handler for the copy item, which is only added for cell selections.
    ''' </summary>
    Private Sub f_Menu_Copier_Cellules(ByVal sender As System.Object, ByVal e As System.EventArgs)
        f_Copier_Selection()
    End Sub

    ''' <summary>
    ''' A plain paste uses the default copy options but leaves out public holidays.
    ''' </summary>
    Private Sub f_Menu_Coller_Cellules(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oOptions As New sOptionsCopie
        oOptions.Defaut()
        oOptions.blnJoursFeries = False
        f_Coller_Cellules(oOptions)
    End Sub


    ''' <summary>
    ''' Pastes the pending copy at the current selection. The selection's top cell becomes the
    ''' anchor and is stored in _intCurrentColumnLocation and _intCurrentRowLocation. The paste
    ''' helpers below read these fields, so they must be reached through this method.
    ''' </summary>
    Private Sub f_Coller_Cellules(ByVal p_Options As sOptionsCopie)
        Dim oDestinationCoord As sDataGridViewCellCoordinate
        oDestinationCoord = f_getTopCellCurrentSelection()
        _intCurrentColumnLocation = oDestinationCoord.Column
        _intCurrentRowLocation = oDestinationCoord.Row

        'Verification selection destination
        If Not f_Controle_Destination_Copie() Then
            f_Affiche_MessageCopieImpossible()
            Exit Sub
        End If

        Formulaire_Suspendre(True)

        ' The branch is chosen from the controller's copied weeks, while the helpers read the
        ' grid's pending copy. Both must describe the same copy.
        If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Cellules Then
            If _oCtrlCalendriers.CurrentCopyWeeks.Count = 1 Then
                f_Coller_Cellule_Unique(p_Options)
            Else
                f_Coller_Cellules_Multiples(p_Options)
            End If
        End If

        f_Rafraichir_Detail()
        Formulaire_Suspendre(False)
    End Sub

    ''' <summary>
    ''' Pastes a single copied week into every selected cell. For example, one week from calendar A
    ''' pasted onto five selected cells gives five Copie_Semaines calls from that same source.
    ''' </summary>
    Private Sub f_Coller_Cellule_Unique(ByVal p_Options As sOptionsCopie)
        If gri_Calendrier.GetCopieEnCours.CopyType <> eDataGridViewTypeSelection.Cellules OrElse gri_Calendrier.GetCopieEnCours.Count > 1 Then Exit Sub

        Dim iColonneOriginal As Integer
        Dim iLigneOriginal As Integer
        Dim iColonnneDestination As Integer = _intCurrentColumnLocation
        Dim iLigneDestination As Integer = _intCurrentRowLocation
        Dim iColonne As Integer
        Dim iLigne As Integer

        Dim iColonneOrigine As Integer
        Dim iLigneOrigine As Integer
        Dim strCodeCalendrierOrigine As String
        Dim strCodeCalendrierDestination As String
        Dim dteDateSemaineOrigine As Date
        Dim dteDateSemaineDestination As Date
        Dim strColonneTag As sTagCalendrier

        iColonneOriginal = gri_Calendrier.GetCopieEnCours.OriginColumn

        iLigneOriginal = gri_Calendrier.GetCopieEnCours.OriginRow

        iColonneOrigine = iColonneOriginal
        iLigneOrigine = iLigneOriginal

        strColonneTag = f_getColonneTag(iColonneOrigine)
        ' Nothing is pasted when the source column has no calendar.
        If strColonneTag.strCodeCal.Trim.Length = 0 Then Exit Sub
        strCodeCalendrierOrigine = strColonneTag.strCodeCal
        dteDateSemaineOrigine = f_getDateLigne(iLigneOrigine)

        For Each oCell As sDataGridViewCellCoordinate In gri_Calendrier.CurrentSelectionCells.Values
            iColonne = oCell.Column
            iLigne = oCell.Row

            strColonneTag = f_getColonneTag(iColonne)
            If strColonneTag.strCodeCal.Trim.Length = 0 Then Continue For
            strCodeCalendrierDestination = strColonneTag.strCodeCal
            dteDateSemaineDestination = f_getDateLigne(iLigne)
            'Copie
            If _oCtrlCalendriers.Copie_Semaines(strCodeCalendrierOrigine, dteDateSemaineOrigine, strCodeCalendrierDestination, dteDateSemaineDestination, p_Options) Then
                f_Actualise_Cellule(iColonne, iLigne)
                _blnActualisePlanning = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pastes a block of copied weeks while keeping its shape. Each element's offset from the copy
    ''' origin is applied both to the origin and to the destination anchor. For example, with origin
    ''' (4,10), anchor (6,20) and element offset (0,2), week (4,12) is copied to cell (6,22).
    ''' </summary>
    Private Sub f_Coller_Cellules_Multiples(ByVal p_Options As sOptionsCopie)
        If gri_Calendrier.GetCopieEnCours.CopyType <> eDataGridViewTypeSelection.Cellules Then Exit Sub

        Dim iColonneOriginal As Integer
        Dim iLigneOriginal As Integer
        Dim iColonnneDestination As Integer = _intCurrentColumnLocation
        Dim iLigneDestination As Integer = _intCurrentRowLocation
        Dim iColonne As Integer
        Dim iLigne As Integer

        Dim iColonneOrigine As Integer
        Dim iLigneOrigine As Integer
        Dim strCodeCalendrierOrigine As String
        Dim strCodeCalendrierDestination As String
        Dim dteDateSemaineOrigine As Date
        Dim dteDateSemaineDestination As Date
        Dim strColonneTag As sTagCalendrier

        iColonneOriginal = gri_Calendrier.GetCopieEnCours.OriginColumn

        iLigneOriginal = gri_Calendrier.GetCopieEnCours.OriginRow

        For Each oElement As CalreVo.Controls.VsDataGridViewCopyElement In gri_Calendrier.GetCopieEnCours
            iColonneOrigine = iColonneOriginal + oElement.Decalage_Reference_X
            iLigneOrigine = iLigneOriginal + oElement.Decalage_Reference_Y

            iColonne = iColonnneDestination + oElement.Decalage_Reference_X
            iLigne = iLigneDestination + oElement.Decalage_Reference_Y

            strColonneTag = f_getColonneTag(iColonneOrigine)
            ' Elements whose source or destination column has no calendar are skipped, so a block
            ' that runs past the resource columns is partly pasted.
            If strColonneTag.strCodeCal.Trim.Length = 0 Then Continue For
            strCodeCalendrierOrigine = strColonneTag.strCodeCal
            dteDateSemaineOrigine = f_getDateLigne(iLigneOrigine)

            strColonneTag = f_getColonneTag(iColonne)
            If strColonneTag.strCodeCal.Trim.Length = 0 Then Continue For
            strCodeCalendrierDestination = strColonneTag.strCodeCal
            dteDateSemaineDestination = f_getDateLigne(iLigne)
            'Copie
            If _oCtrlCalendriers.Copie_Semaines(strCodeCalendrierOrigine, dteDateSemaineOrigine, strCodeCalendrierDestination, dteDateSemaineDestination, p_Options) Then
                f_Actualise_Cellule(iColonne, iLigne)
                _blnActualisePlanning = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lets the user choose what to paste, starting from the options used last time. On OK those
    ''' options are kept in _OptionsCopieCourante for the next paste, and the dialog is disposed
    ''' whether or not the paste happens.
    ''' </summary>
    Private Sub f_Menu_Coller_Cellules_Options(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmCopyOptions As New frmOptionsCopie(_oBag)
        frmCopyOptions.Formulaire_Configurer(_oBag.Local.GetText(My.Resources.ID_RES, "_#3062", "Coller avec options ..."), _
                                             _oBag.Local.GetText(My.Resources.ID_RES, "_#3063", "Sélectionnez les éléments à coller :"), _
                                             _OptionsCopieCourante, False, False, True)
        If frmCopyOptions.ShowDialog(Me) = DialogResult.OK Then
            _OptionsCopieCourante = frmCopyOptions.Options
            f_Coller_Cellules(_OptionsCopieCourante)
        End If
        frmCopyOptions.Dispose() : frmCopyOptions = Nothing
    End Sub

    ''' <summary>
    ''' Select-all item, offered whenever the calendar is editable, whatever the selection.
    ''' </summary>
    Private Sub f_Menu_Tout_Selectionner(ByVal sender As System.Object, ByVal e As System.EventArgs)
        gri_Calendrier.SelectAll()
    End Sub

    ''' <summary>
    ''' Copies the current selection to the calendars of resources picked in a dialog. Each copied
    ''' week goes to the same date in the target calendar. Targets sharing the source calendar are
    ''' skipped, because the week is already there. The rows of all copied dates are then redrawn.
    ''' </summary>
    Private Sub f_Menu_Coller_Cellules_Machines(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmSelection As New frmSelectionCopieVers(_oBag, _oPlanning)
        Dim strCodeCalendrierDestination As String
        Dim dteDatesDestination As New List(Of Date)
        Dim strCodeCalendrier As String
        Dim dteDate As Date
        strCodeCalendrier = String.Empty

        ' The selection is copied first, so this item always works on what is selected now and not
        ' on an earlier copy.
        f_Copier_Selection()

        frmSelection.CodeRessourceCopiee = _oCtrlCalendriers.get_Code_Ressource_Calendrier(_oCtrlCalendriers.CurrentCopyCalendar)

        frmSelection.Formulaire_Configurer(_OptionsCopieCourante, False, False)
        If frmSelection.ShowDialog(Me) = DialogResult.OK Then
            ' The source calendar is taken from the copied weeks. The menu only offers this item
            ' when the selection lies in one calendar, so every week gives the same code.
            For Each oCopie As sCopieSemaine In _oCtrlCalendriers.CurrentCopyWeeks
                dteDatesDestination.Add(oCopie.dteDateSemaine)
                strCodeCalendrier = oCopie.strCodeCalendrier
            Next
            gri_Calendrier.ClearSelection()
            Dim iColonne As Integer
            Dim oColonneTag As sTagCalendrier
            For Each strCodeRessource As String In frmSelection.Selection
                For iColonne = 0 To gri_Calendrier.Columns.Count - 1
                    oColonneTag = f_getColonneTag(iColonne)
                    If oColonneTag.strCodeCal.Trim.Length = 0 Then Continue For
                    If oColonneTag.strCodeRes <> strCodeRessource Then Continue For
                    ' A resource sharing the source calendar is skipped, because copying a week
                    ' onto itself would change nothing.
                    If strCodeCalendrier <> oColonneTag.strCodeCal Then
                        For Each dteDate In dteDatesDestination
                            If _oCtrlCalendriers.Copie_Semaines(strCodeCalendrier, dteDate, oColonneTag.strCodeCal, dteDate, frmSelection.Options) Then
                                _blnActualisePlanning = True
                            End If
                        Next
                    End If
                Next
            Next
            ' Whole rows are redrawn for each copied date, because the target columns can lie
            ' anywhere in the row.
            For Each dteDate In dteDatesDestination
                f_Actualise_Ligne(f_getLigneDate(dteDate))
            Next
        End If
        frmSelection.Dispose() : frmSelection = Nothing
    End Sub

    ''' <summary>
    ''' Handler for the "Supprimer..." item, which is only added when the selection touches a
    ''' calendar with an annual week code.
    ''' </summary>
    Private Sub f_Menu_Effacer_Contenu_Cellule(ByVal sender As System.Object, ByVal e As System.EventArgs)
        f_Efface_Contenu()
    End Sub
#End Region

End Class
