' Builds and handles the calendar grid's right-click menus for whole week rows: copying and
' pasting weeks, clearing content, applying a standard week and toggling the day-detail panel.
' Every paste passes through f_Controle_Destination_Copie before anything is written, and refused
' pastes are explained by f_Affiche_MessageCopieImpossible. Actual changes go through
' _oCtrlCalendriers (Copie_Dates, Copie_Semaines, Efface_Contenu). Each changed row is then
' redrawn with f_Actualise_Ligne, and _blnActualisePlanning is set so the planning is refreshed
' later. While a paste runs, _blnActionEncours stays True, and the form is suspended and resumed
' around the paste.
Imports CalreVo.Controls
Imports DirectPlanning.ToolsGeneral
Partial Public Class frmCalendrierUnique
    Inherits System.Windows.Forms.Form

#Region "Variables privées"
#End Region

#Region "Menus Contextuels du Calendrier"
    ''' <summary>
    ''' Picks the message from the pending copy type only when it matches the grid's current
    ''' selection type; any mismatch between copy and selection types gets the generic "not
    ''' compatible" text.
    ''' </summary>
    Private Sub f_Affiche_MessageCopieImpossible()
        Dim strMessage As String = String.Empty
        If _oCtrlCalendriers.CurrentCopyType = Me.gri_Calendrier.CurrentSelectionType Then
            'On vat mettre un petit de détail s'il est possible de copier
            Select Case _oCtrlCalendriers.CurrentCopyType
                Case eDataGridViewTypeSelection.Cells
                    strMessage = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3107", "Impossible d'effectuer la copie des jours, car un ou plusieurs jours de destination sont également des jours copiés.")
                Case eDataGridViewTypeSelection.Columns
                    strMessage = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3108", "Impossible d'effectuer la copie des jours, car un des jours de destination est également celui qui est copié.")
                Case eDataGridViewTypeSelection.Rows
                    strMessage = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3109", "Impossible d'effectuer la copie des semaines, car une ou plusieurs des semaines de destination sont également des semaines copiées.")
            End Select
        Else
            strMessage = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3167", "Impossible d'effectuer la copie, car la source et la destination ne sont pas compatibles.")
        End If
        Dim strTitreMessage As String = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3069", "Copie impossible")
        MessageBox.Show(strMessage, strTitreMessage, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' Returns False when the paste target overlaps the copied source or has a different kind of
    ''' selection. Returns True when no overlap is found, and also when the copy type is none of
    ''' Cells, Columns or Rows.
    ''' </summary>
    Private Function f_Controle_Destination_Copie() As Boolean
        Dim blnResultat As Boolean = True
        If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Cells Then 'Pour effectuer le collage il faut que la source et la destination soit du même type
            ' Destination origin is the current cell location and source origin is the copied
            ' block's origin; each copied element gives its offset from that origin.
            Dim intX1 As Integer = _intCurrentColumnLocation, intX2 As Integer, intY1 As Integer = _intCurrentRowLocation, intY2 As Integer, intX1Source As Integer = Me.gri_Calendrier.GetCopieEnCours.OriginColumn, intX2Source As Integer, intY1Source As Integer = Me.gri_Calendrier.GetCopieEnCours.OriginRow, intY2Source As Integer
            If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Cells Then 'Controle que la destination est une portion de cellule
                ' Compares every source cell with every destination cell, both built from the same
                ' offsets. Example: source at column 6, row 2 with offsets (0,0) and (0,1) covers
                ' (6,2) and (6,3). Pasting at (6,3) covers (6,3) and (6,4), so (6,3) matches and
                ' the paste is refused.
                For Each oElementSource As VsDataGridViewCopyElement In Me.gri_Calendrier.GetCopieEnCours
                    intX2Source = intX1Source + oElementSource.Decalage_Reference_X
                    intY2Source = intY1Source + oElementSource.Decalage_Reference_Y
                    For Each oElementDestination As VsDataGridViewCopyElement In Me.gri_Calendrier.GetCopieEnCours
                        intX2 = intX1 + oElementDestination.Decalage_Reference_X
                        intY2 = intY1 + oElementDestination.Decalage_Reference_Y
                        If intX2 = intX2Source AndAlso intY2 = intY2Source Then Return False 'Le jour source de la copie a une intersection non vide avec la destination, alors on ne peut pas faire la destination
                    Next
                Next
            Else 'Il y a plus que la simple sélection de cellules et donc que un element source is défini
                ' A cell copy can only be pasted onto a cell selection; row or column selections
                ' are rejected outright.
                Return False
            End If
        ElseIf _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Columns Then 'On est dans le cadre d'un collage de jour unique
            If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Columns Then 'Controle que la destination est une colonne ou une cellule (jour unique)
                If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Columns Then
                    ' Refuses the paste if any selected column belongs to the very calendar that
                    ' was copied, so the source is never overwritten by itself.
                    For Each intColumn As Integer In Me.gri_Calendrier.CurrentSelectionColumns.Values
                        Dim oTagColonne As sTagCalendrier = Me.f_getColonneTag(intColumn) 'Dans le cadre du collage uniquement dans la même ressource
                        If oTagColonne.strCodeCal = _oCtrlCalendriers.CurrentCopyCalendar Then 'on vérifie que l'on n'est pas dans un cas d'auto-destruction
                            Return False 'la source ou partie de la source fait partie de la destination
                        End If
                    Next
                Else
                    Return False
                End If
            Else
                Return False
            End If
        ElseIf _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Rows Then
            If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Rows Then
                ' Rows are pasted downward from the topmost selected row, so only that anchor
                ' matters here.
                Dim intRow As Integer = Me.f_getTopCellCurrentSelection.Row
                ' Checks each target row (anchor + index, one per copied week) against every
                ' copied week date. Example: copied weeks sit on rows 3 and 4 and the paste starts
                ' at row 4; row 4's date equals a source week, so the paste is refused.
                For intIndexSource As Integer = 0 To _oCtrlCalendriers.CurrentCopyWeeks.Count - 1
                    For Each oElementSource As sCopieSemaine In _oCtrlCalendriers.CurrentCopyWeeks
                        If Me.f_getDateLigne(intRow + intIndexSource) = oElementSource.dteDateSemaine Then Return False
                    Next
                Next
            Else
                Return False
            End If
        End If
        Return blnResultat
    End Function
    ''' <summary>
    ''' Lets the user pick target machines, then turns that choice into a column selection so the
    ''' normal calendar paste can run on it with the current copy options.
    ''' </summary>
    Private Sub f_Menu_Coller_Calendrier_Machines(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim formularyCopieVers As New frmSelectionCopieVers(Me._oBag, Me._oPlanning)
        formularyCopieVers.CodeRessourceCopiee = _oCtrlCalendriers.get_Code_Ressource_Calendrier(Me._oCtrlCalendriers.CurrentCopyCalendar)
        formularyCopieVers.Formulaire_Configurer(_OptionsCopieCourante, True, True)
        If formularyCopieVers.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Clearing first ensures only the chosen machines' columns end up selected before
            ' pasting.
            Me.gri_Calendrier.ClearSelection()
            For Each strCodeMachine As String In formularyCopieVers.Selection
                For intIndexColonne As Integer = 0 To Me.gri_Calendrier.Columns.Count - 1
                    Dim oTagColonne As sTagCalendrier = Me.f_getColonneTag(intIndexColonne)
                    ' A machine may own several columns, and each one whose resource code matches
                    ' is added.
                    If oTagColonne.strCodeRes = strCodeMachine Then Me.gri_Calendrier.ColumnSelectionAdd(intIndexColonne)
                Next
            Next
            Me.f_Coller_Calendrier(_OptionsCopieCourante)
        End If
    End Sub
    Private Sub f_Menu_Effacer_Contenu_Calendrier(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.f_Efface_Contenu()
    End Sub
    ''' <summary>
    ''' Returns a tag with empty codes when the index is out of range or the column carries no tag;
    ''' because the test is "&gt; 0", column 0 also yields the empty tag. Callers compare codes
    ''' against this result, so they never get Nothing.
    ''' </summary>
    Private Function f_getColonneTag(ByVal p_intColonne As Integer) As sTagCalendrier
        Dim oTag As New sTagCalendrier
        oTag.strCodeCal = String.Empty
        oTag.strCodeRes = String.Empty
        oTag.strCodeSem = String.Empty
        If p_intColonne > 0 AndAlso p_intColonne < Me.gri_Calendrier.Columns.Count AndAlso Me.gri_Calendrier.Columns(p_intColonne).Tag IsNot Nothing Then oTag = CType(Me.gri_Calendrier.Columns(p_intColonne).Tag, sTagCalendrier)
        Return oTag
    End Function
#End Region

#Region "Ajout Menus Lignes Pour Semaines Annuelles Imposées"
    ''' <summary>
    ''' Each row's first cell holds the date that identifies its week. An out-of-range index returns
    ''' the default Date value rather than failing.
    ''' </summary>
    Private Function f_getDateLigne(ByVal p_intLigne As Integer) As Date
        Dim dteDateLigne As Date = Nothing
        If p_intLigne >= 0 AndAlso p_intLigne < Me.gri_Calendrier.Rows.Count Then dteDateLigne = CType(Me.gri_Calendrier.Rows(p_intLigne).Cells(0).Value, Date)
        Return dteDateLigne
    End Function
    ''' <summary>
    ''' Linear search for the row whose first-cell date equals the given date; -1 means no row has
    ''' it.
    ''' </summary>
    Private Function f_getLigneDate(ByVal p_Date As Date) As Integer
        Dim intIndex As Integer = 0
        For intIndex = 0 To Me.gri_Calendrier.Rows.Count - 1
            If f_getDateLigne(intIndex) = p_Date Then Return intIndex
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Appends row-level entries to the given menu. The full menu appears only for an editable
    ''' calendar that has a standard week code for the current year; otherwise only the detail
    ''' toggle is added.
    ''' </summary>
    Private Sub f_Ajoute_Menu_Ligne(ByRef p_Menu As ContextMenuStrip)
        Dim itemCompleter As System.Windows.Forms.ToolStripItem = Nothing
        If Not Me._oCtrlCalendriers.Lecture_Seule AndAlso Me._oCtrlCalendriers.getCodeSemaineAnnuelle(Me._oCtrlCalendriers.Code_Calendrier_Unique, Me._oAnneeCourante).Trim().Length <> 0 Then
            'Ajoute la fonctionnalité seulement s'il y a une semaine type connue défini
            Dim oItem As ToolStripMenuItem = CType(p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3156", "Modifier semaine type ")), ToolStripMenuItem)
            ' Each standard week becomes a sub-item wired to the same handler.
            f_Ajoute_Sous_Menu_SemaineType(oItem, AddressOf f_Menu_Modifier_Semaine_Type)
            oItem = CType(p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3073", "Afficher détail"), Nothing, AddressOf f_Menu_Afficher_Detail), ToolStripMenuItem)
            ' The check mark mirrors the panel state kept by f_Afficher_Detail.
            oItem.Checked = Me._blnAfficheDetail
            p_Menu.Items.Add("-")
            'Gestion de la copie/collage
            If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Rows Then 'On ne met le choix que lorsque les sélections sont des "lignes".
                'Dans ce cas là, la copie en cours pour determiner si l'on propose le collage est bien sur une ligne de semaine.
                Dim p_SortedSetIndexRow As New SortedSet(Of Integer)
                ' Copying rows is offered only for an unbroken block of rows. Multi-week paste
                ' later writes week k onto anchor row + k, so a gap would not be reproduced.
                Dim blnLignesConsecutives As Boolean = True
                'We initialize the Set
                For Each intRowIndex As Integer In Me.gri_Calendrier.CurrentSelectionRows.Values : p_SortedSetIndexRow.Add(intRowIndex) : Next
                Dim intLastIndex As Integer = -1
                ' Walks the sorted indices and flags any jump from the previous one. Example:
                ' {5,3,4} sorts to 3,4,5, which is consecutive; {3,5} has a gap, so "Copier
                ' lignes" is not offered.
                For Each intRowIndex As Integer In p_SortedSetIndexRow
                    If intLastIndex = -1 Then
                        intLastIndex = intRowIndex
                    Else
                        If intLastIndex <> intRowIndex - 1 Then blnLignesConsecutives = False
                        intLastIndex = intRowIndex
                    End If
                Next
                If blnLignesConsecutives Then p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3168", "Copier lignes"), Nothing, AddressOf Me.f_Menu_Copier_Lignes)
                ' Copying to other machines does not need consecutive rows, but it is hidden in
                ' time-scale mode.
                If Not Me._blnEchelleDeTemps Then p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3188", "Copier lignes vers machine ..."), Nothing, AddressOf Me.f_Menu_Copier_Lignes_Machines)
            End If
            ' Paste entries depend only on what is on the copy clipboard (week rows), not on the
            ' current selection.
            If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Rows Then
                p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3170", "Coller lignes"), Nothing, AddressOf Me.f_Menu_Coller_Lignes)
                If Not Me._blnEchelleDeTemps Then p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3171", "Coller lignes avec options ..."), Nothing, AddressOf Me.f_Menu_Coller_Lignes_Options)
            End If
            'Effacer contenu ligne, colonne, cellule
            If itemCompleter Is Nothing Then itemCompleter = p_Menu.Items.Add("-")
            p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3172", "Sélectionner toutes les lignes"), Nothing, AddressOf Me.f_Menu_Select_Lignes)
            p_Menu.Items.Add("-")
            p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3070", "Supprimer ..."), Nothing, AddressOf Me.f_Menu_Effacer_Contenu_Lignes)
        Else
            ' Read-only calendars, or years with no standard week, get only the detail toggle.
            Dim oItem As ToolStripMenuItem = CType(p_Menu.Items.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3073", "Afficher détail"), Nothing, AddressOf Me.f_Menu_Afficher_Detail), ToolStripMenuItem)
            oItem.Checked = Me._blnAfficheDetail
        End If
    End Sub
#Region "Copier Coller Sur Ligne Unique (Ne se produit pas sur les Colonnes à cause du remplacement de toutes les dates)"
    Private Sub f_Menu_Copier_Lignes(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' False is passed through to the shared copy routine; its meaning is defined there.
        f_Copier_Selection(False)
    End Sub
    Private Sub f_Menu_Coller_Lignes(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim p_Options As New sOptionsCopie
        ' A plain paste uses the default options but leaves public holidays out.
        p_Options.Defaut() : p_Options.blnJoursFeries = False
        Me.f_Coller_Lignes(p_Options)
    End Sub
    ''' <summary>
    ''' Validation comes first so nothing is written when the target overlaps the source. A single
    ''' copied week is spread over every selected row, while several weeks are laid out one per row
    ''' from the top of the selection.
    ''' </summary>
    Private Sub f_Coller_Lignes(ByVal p_Options As sOptionsCopie)
        If Not Me.f_Controle_Destination_Copie Then
            Me.f_Affiche_MessageCopieImpossible()
        Else
            ' Suspending before the paste and resuming after the detail refresh must stay paired;
            ' an exit between them would leave the form suspended.
            Me.Formulaire_Suspendre(True)
            If Me._oCtrlCalendriers.CurrentCopyWeeks.Count = 1 Then
                Me.f_Coller_Ligne_Unique(p_Options)
            Else
                Me.f_Coller_Lignes_Multiples(p_Options)
            End If
            Me.f_Rafraichir_Detail()
            Me.Formulaire_Suspendre(False)
        End If
    End Sub
    ''' <summary>
    ''' Copies the one copied week onto each selected row with Copie_Dates. Only rows where the copy
    ''' reports success are redrawn.
    ''' </summary>
    Private Sub f_Coller_Ligne_Unique(ByVal p_Options As sOptionsCopie)
        If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Rows Then
            Dim dteDateSemaineDestination As Date, strCodeSemaineDestination As String = String.Empty, p_intIndexRow As New Integer : p_intIndexRow = Integer.MaxValue : Dim p_intIndexColumn As New Integer : p_intIndexColumn = 0
            Dim strCodeSemaineSource As String = String.Empty
            For Each intRowIndex As Integer In Me.gri_Calendrier.CurrentSelectionRows.Values
                p_intIndexRow = Math.Min(intRowIndex, p_intIndexRow)
            Next
            ' Marks an action in progress; every exit path below resets it to False.
            _blnActionEncours = True
            ' If more than one date is on the copy clipboard, this single-week path stops without
            ' pasting.
            If _oCtrlCalendriers.CurrentCopyDates.Count > 1 Then _blnActionEncours = False : Exit Sub
            Dim oDateSelection As sCopieSemaine = _oCtrlCalendriers.CurrentCopyWeeks.Item(0)
            ' Selection order does not matter here, because each row receives the same source week
            ' independently.
            For Each intRowIndex As Integer In Me.gri_Calendrier.CurrentSelectionRows.Values
                dteDateSemaineDestination = Me.f_getDateLigne(intRowIndex)
                If _oCtrlCalendriers.Copie_Dates(oDateSelection.dteDateSemaine, dteDateSemaineDestination, p_Options) Then
                    Me.f_Actualise_Ligne(intRowIndex)
                    Me._blnActualisePlanning = True
                End If
            Next
            _blnActionEncours = False
        End If
    End Sub
    ''' <summary>
    ''' Pastes the copied weeks in order onto consecutive rows, starting at the topmost selected
    ''' row; the other selected rows are not used.
    ''' </summary>
    Private Sub f_Coller_Lignes_Multiples(ByVal p_Options As sOptionsCopie)
        If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Rows Then
            Dim dteDateSemaineDestination As Date, strCodeSemaineDestination As String = String.Empty, p_intIndexRow As New Integer : p_intIndexRow = Integer.MaxValue
            Dim strCodeSemaineSource As String = String.Empty
            For Each intRowIndex As Integer In Me.gri_Calendrier.CurrentSelectionRows.Values
                ' Finds the anchor row as the smallest selected index; Integer.MaxValue is only
                ' the starting value for the minimum.
                p_intIndexRow = Math.Min(intRowIndex, p_intIndexRow)
            Next : Dim intOffset As Integer = 0
            _blnActionEncours = True
            For Each oDateSelection As sCopieSemaine In _oCtrlCalendriers.CurrentCopyWeeks
                ' A week is written only while the target index is below Rows.Count - 1. Example:
                ' with 12 rows and the anchor at 10, week 1 goes to row 10, and weeks 2 and 3
                ' (rows 11 and 12) are skipped.
                If p_intIndexRow + intOffset < Me.gri_Calendrier.Rows.Count - 1 Then
                    dteDateSemaineDestination = Me.f_getDateLigne(p_intIndexRow + intOffset)
                    ' Source and destination use the same calendar code, so weeks move within
                    ' their own calendar.
                    If _oCtrlCalendriers.Copie_Semaines(oDateSelection.strCodeCalendrier, oDateSelection.dteDateSemaine, oDateSelection.strCodeCalendrier, dteDateSemaineDestination, p_Options) Then
                        Me.f_Actualise_Ligne(p_intIndexRow + intOffset)
                        Me._blnActualisePlanning = True
                    End If
                    intOffset += 1 'On collera la copie de la ligne suivante seulement sur la ligne suivante.
                End If

            Next
            _blnActionEncours = False
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Opens the options dialog preset with the last options used. On OK, the options are kept in
    ''' _OptionsCopieCourante, so the next dialog and the machine paste reuse them, and then the
    ''' paste runs.
    ''' </summary>
    Private Sub f_Menu_Coller_Lignes_Options(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim formularyCopie As New frmOptionsCopie(Me._oBag)
        formularyCopie.Formulaire_Configurer(_oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3062", "Coller avec options ..."), _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3063", "Sélectionnez les éléments à coller :"), Me._OptionsCopieCourante, False, False, True)
        If formularyCopie.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me._OptionsCopieCourante = formularyCopie.Options : Me.f_Coller_Lignes(Me._OptionsCopieCourante)
        End If
    End Sub
    ''' <summary>
    ''' Copying rows and copying cells to machines share one routine, which works from the current
    ''' selection.
    ''' </summary>
    Private Sub f_Menu_Copier_Lignes_Machines(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.f_Action_Copier_Selection_Vers()
    End Sub
    Private Sub f_Menu_Copier_Cellules_Machines(ByVal sender As Object, ByVal e As EventArgs)
        Me.f_Action_Copier_Selection_Vers()
    End Sub
    Private Sub f_Menu_Effacer_Contenu_Lignes(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.f_Efface_Contenu()
    End Sub
#End Region

#Region "Fonctions Transverses"
    ''' <summary>
    ''' Adds one drop-down entry per standard week, with its colour swatch and its code in Tag, all
    ''' sharing handler e. After a separator, a final "none imposed" entry carries an empty Tag.
    ''' </summary>
    Private Sub f_Ajoute_Sous_Menu_SemaineType(ByRef p As ToolStripMenuItem, ByRef e As EventHandler)
        Dim tabSemaineType() As dsCalendrier.SEMAINE_TYPERow = Me._oCtrlCalendriers.getListeSemaineType : Dim oItem As ToolStripItem
        For Each oSemaineType As dsCalendrier.SEMAINE_TYPERow In tabSemaineType
            oItem = p.DropDownItems.Add(oSemaineType.LIB_SEMAINE_TYPE, Me._oCtrlCalendriers.f_Create_Image(oSemaineType.COULEUR), e) : oItem.Tag = oSemaineType.COD_SEMAINE_TYPE
        Next
        oItem = p.DropDownItems.Add("-") : oItem.Tag = String.Empty
        oItem = p.DropDownItems.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3173", "< Aucune semaine type imposée >"), My.Resources.Images.data_supprimer16, e) : oItem.ForeColor = Color.SteelBlue : oItem.Tag = String.Empty
    End Sub
    ''' <summary>
    ''' Same pattern for standard days, except the "JT_FERIE" day type is never listed and the "none
    ''' imposed" entry is tagged "SUPP".
    ''' </summary>
    Private Sub f_Ajoute_Sous_Menu_JourType(ByRef p As ToolStripMenuItem, ByRef e As EventHandler)
        Dim tabJourType() As dsCalendrier.JOUR_TYPERow = Me._oCtrlCalendriers.getListeJourType : Dim oItem As ToolStripItem
        For Each oJourType As dsCalendrier.JOUR_TYPERow In tabJourType
            If oJourType.COD_JOUR_TYPE <> "JT_FERIE" Then
                oItem = p.DropDownItems.Add(oJourType.LIB_JOUR_TYPE, Me._oCtrlCalendriers.f_Create_Image(oJourType.COULEUR), e) : oItem.Tag = oJourType.COD_JOUR_TYPE
            End If
        Next
        oItem = p.DropDownItems.Add("-") : oItem.Tag = String.Empty
        oItem = p.DropDownItems.Add(Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3175", "< Aucun jour type imposé >"), My.Resources.Images.data_supprimer16, e) : oItem.ForeColor = Color.SteelBlue : oItem.Tag = "SUPP"
    End Sub
    ''' <summary>
    ''' Clicking the button in code reuses its click handling, so menu and button toggle the panel
    ''' the same way.
    ''' </summary>
    Private Sub f_Menu_Afficher_Detail()
        Me.btn_Affiche_Masque_Detail.PerformClick()
    End Sub
    ''' <summary>
    ''' Clears content for the current selection: weeks for row selections and per-year day cells
    ''' for cell selections. Column selections are not handled yet. Afterwards the detail panel is
    ''' refreshed and the planning is flagged for refresh.
    ''' </summary>
    Private Sub f_Efface_Contenu()
        Dim frmEffacer As New frmOptionsCopie(Me._oBag), intAnnee As Integer, dteDate As Date
        Dim oOptionSuppression As New sOptionsCopie
        ' Holidays are excluded by default, as for a plain paste.
        oOptionSuppression.Defaut() : oOptionSuppression.blnJoursFeries = False
        ' Which option groups the dialog offers depends on whether the selection is columns or
        ' rows.
        frmEffacer.Formulaire_Configurer( _
            _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3070", "Supprimer ..."), _
            _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3071", "Sélectionnez les éléments à supprimer :"), _
            oOptionSuppression, _
            Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Columns, _
            True, _
            Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Rows)
        ' The dialog is shown only for non-cell selections outside time-scale mode, and Cancel
        ' aborts the whole deletion. Cell selections use the defaults adjusted below.
        If Me.gri_Calendrier.CurrentSelectionType <> eDataGridViewTypeSelection.Cells AndAlso Not Me._blnEchelleDeTemps Then
            If frmEffacer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                oOptionSuppression = frmEffacer.Options
            Else
                Exit Sub
            End If
        End If
        Select Case Me.gri_Calendrier.CurrentSelectionType
            Case eDataGridViewTypeSelection.Cells
                ' For single cells, holidays, annual weeks and weekly weeks are never cleared;
                ' only the remaining default elements are.
                oOptionSuppression.blnJoursFeries = False : oOptionSuppression.blnSemaineAnnuelle = False : oOptionSuppression.blnSemaineHebdo = False
                For Each sCelluleSelection As sDataGridViewCellCoordinate In Me.gri_Calendrier.CurrentSelectionCells.Values
                    dteDate = Me.f_getDateLigne(sCelluleSelection.Row)
                    ' The first six columns are not year cells. From column 6 on, each year takes
                    ' three columns, and only the first of each group is handled.
                    If sCelluleSelection.Column < 6 Then
                        'Pour le moment rien
                    ElseIf (sCelluleSelection.Column - 6) Mod 3 = 0 Then
                        ' Example: column 9 gives (9 - 6) / 3 + 1 = 2, the second year. Columns 7
                        ' and 8 fail the Mod test and are ignored.
                        intAnnee = CInt((sCelluleSelection.Column - 6) / 3 + 1)
                        _oCtrlCalendriers.Efface_Contenu(_oCtrlCalendriers.Code_Calendrier_Unique, dteDate, intAnnee, oOptionSuppression)
                        If oOptionSuppression.blnSemaineHebdo Then
                            'Il faut supprimer la semaine hebdo du jour sélectionné
                            Dim oOptions As sOptionsCopie = oOptionSuppression : oOptions.blnJoursFeries = False : oOptions.blnSemaineAnnuelle = False : oOptions.blnJoursExceptionnels = False
                            _oCtrlCalendriers.Efface_Contenu(_oCtrlCalendriers.Code_Calendrier_Unique, dteDate, oOptions)
                            Me.f_Actualise_Ligne(sCelluleSelection.Row)
                        Else
                            Me.f_Actualise_Cellule(sCelluleSelection.Column, sCelluleSelection.Row)
                        End If
                    End If
                Next
            Case eDataGridViewTypeSelection.Columns
                'Pour le moment rien
            Case eDataGridViewTypeSelection.Rows
                ' Each selected row's week is cleared with the chosen options and redrawn.
                For Each intRowIndex As Integer In Me.gri_Calendrier.CurrentSelectionRows.Values
                    dteDate = Me.f_getDateLigne(intRowIndex)
                    _oCtrlCalendriers.Efface_Contenu(_oCtrlCalendriers.Code_Calendrier_Unique, dteDate, oOptionSuppression)
                    Me.f_Actualise_Ligne(intRowIndex)
                Next
        End Select
        ' Runs for every selection type, including the unhandled column case.
        Me.f_Rafraichir_Detail()
        Me._blnActualisePlanning = True
    End Sub
#End Region

#Region "Fonctions Privées"
    ''' <summary>
    ''' Keeps the button image, caption, panel visibility and _blnAfficheDetail in step. That flag
    ''' later sets the check mark of the "Afficher détail" menu entry.
    ''' </summary>
    Private Sub f_Afficher_Detail(ByVal p_Affiche As Boolean)
        If p_Affiche Then
            Me.btn_Affiche_Masque_Detail.Image = My.Resources.Images.fleche_bas
            Me.pan_Detail_Jours.Visible = True
            Me.btn_Affiche_Masque_Detail.Text = Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3072", "Masquer détail")
        Else
            Me.btn_Affiche_Masque_Detail.Image = My.Resources.Images.fleche_haut
            Me.pan_Detail_Jours.Visible = False
            Me.btn_Affiche_Masque_Detail.Text = Me._oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#3073", "Afficher détail")
        End If
        Me._blnAfficheDetail = p_Affiche
    End Sub
#End Region

#Region "Fonctions Publiques"
    ''' <summary>
    ''' Stores the week first, because f_Actualise_Detail reads _sDetailSemaineCourante to fill the
    ''' panel.
    ''' </summary>
    Private Sub f_Affiche_Detail_Semaine_Selection(ByVal p_sSemaine As sDetailSemaineUnique)
        Me._sDetailSemaineCourante = p_sSemaine
        Me.f_Actualise_Detail()
    End Sub
#End Region

End Class
