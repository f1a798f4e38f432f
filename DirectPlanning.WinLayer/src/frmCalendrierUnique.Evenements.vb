' Event handlers for the single-calendar form: they link the toolbar, the calendar grid, the
' export and print menus and the calendar picker to the calendar controller `_oCtrlCalendriers`
' and the planning dataset. The grid shows one week per row. Columns 0 to 2 hold the week number,
' column 3 shows the week type and column 4 holds its code. From column 6 onward, each day takes
' three cells: a label, a day-type code and a third value. The formatting, editing and copy/paste
' handlers read these cells by offset. They share the `_blnActionEncours` flag, which stops grid
' events from reacting while the code itself writes to the grid. Both export and printing set the
' grid title and subtitle from the current calendar and year before the grid produces its output.
Option Explicit On

Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer
Imports DirectPlanning.Tools


Partial Public Class frmCalendrierUnique
    Inherits System.Windows.Forms.Form

#Region "Menu"

    Private Sub tsb_Selection_Periode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Selection_Periode.Click
        ' ----------------------------------------------------------------------------------------------------
        ' Sélectionner une période à afficher.
        ' ----------------------------------------------------------------------------------------------------

        ' --- Afficher le formulaire de sélection de filtre
        If _frmSelectionSemaine Is Nothing Then
            ' The week-selection dialog is created on first use only, and the same instance is
            ' reused afterwards, so it keeps the filter chosen last time.
            _frmSelectionSemaine = New frmSelectionSemaine(Me._oBag)
        End If

        ' Affichage de la flèche de filtre actif (conservé provisoirement pour provoquer un repositionnement systématique et éviter les erreurs)
        Dim oP As Rectangle = Me.RectangleToScreen(Me.tsm_Principal.Bounds)
        ' The dialog is placed just under the button. For example, if the toolstrip is at screen
        ' point (100,200) and the button sits at (30,2) with height 22, the dialog opens at
        ' (135,228).
        oP.X = oP.X + (Me.tsb_Selection_Periode.Bounds.X + 5)
        oP.Y = oP.Y + (Me.tsb_Selection_Periode.Bounds.Y + 4)
        _frmSelectionSemaine.Location = New Point(oP.X, oP.Y + Me.tsb_Selection_Periode.Height)
        ' The year comes from the year text box and is parsed with Integer.Parse, so the box must
        ' hold a whole number for the dialog to open.
        _frmSelectionSemaine.Annee = Integer.Parse(txt_Annee.Text)
        _frmSelectionSemaine.Formulaire_Configurer()
        ' ShowDialog is modal, so everything below runs only after the user closes the dialog.
        _frmSelectionSemaine.ShowDialog()

        ' --- Valider l'action de filtre
        If _frmSelectionSemaine.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' The button image signals an active period filter. When no filter is active, the
            ' image is removed.
            If _frmSelectionSemaine.FiltreActif Then
                ' Afficher la petite loupe sur le bouton "Périodes"
                Me.tsb_Selection_Periode.Image = My.Resources.Images.fichier_importer_alerte16
            Else
                ' After OK, the list is reloaded even when the filter was just cleared, so the
                ' grid matches the new selection.
                Me.tsb_Selection_Periode.Image = Nothing
            End If

            ' Lancement de la recherche et réaffichage de la grille
            f_Actualiser_Liste()
        End If
    End Sub

    ''' <summary>
    ''' Print and preview share the same setup: texts and sums are configured first, then landscape
    ''' is forced before output starts.
    ''' </summary>
    Private Sub tsb_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Imprimer.Click
        Call Grille_Configurer_impression()
        Me._WinPrint.PageSettings.Landscape = True
        Me._WinPrint.Impression_Directe()
    End Sub

    Private Sub tsb_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Apercu.Click
        Call Grille_Configurer_impression()
        Me._WinPrint.PageSettings.Landscape = True
        ' AdjustmentVisible is turned on only for the preview. Direct printing leaves it at its
        ' current value.
        Me._WinPrint.AdjustmentVisible = True
        Me._WinPrint.Ouvrir_Apercu()
    End Sub

    Private Sub tsb_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Export.Click
        ' This toolbar button always exports through the grid's ExportExcel, whatever spreadsheet
        ' the user selected in the export menu.
        Me.gri_Calendrier.ExportExcel()
    End Sub

    Private Sub tsb_Copier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Copier.Click
        f_Copier_Selection(False)
    End Sub

    Private Sub tsb_Coller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Coller.Click
        f_Coller_Element()
    End Sub

    Private Sub tsb_Effacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Effacer.Click
        f_Efface_Contenu()
    End Sub

#Region "Menu Contextuel"
    ''' <summary>
    ''' After the day-type panel is shown, the detail is refreshed so the panel reflects the current
    ''' selection.
    ''' </summary>
    Private Sub tsb_Jours_Type_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Jours_Type.Click
        Action_Afficher_Jours_Type()
        f_Rafraichir_Detail()
    End Sub

    Private Sub tsb_Semaines_Type_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Semaines_Type.Click
        Call Action_Afficher_Semaines_Type()
        f_Rafraichir_Detail()
    End Sub

    ''' <summary>
    ''' Unlike the toolbar handlers, these two have no Handles clause, so they only run when they
    ''' are attached to the context-menu items built elsewhere.
    ''' </summary>
    Private Sub f_Menu_Select_Colonnes(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.gri_Calendrier.SelectAllColumns()
    End Sub

    Private Sub f_Menu_Select_Lignes(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.gri_Calendrier.SelectAllRows()
    End Sub
#End Region

#End Region

#Region "Actions sur grille"
    ''' <summary>
    ''' Editing is cancelled when the calendar is read-only or the time-scale view is active. Each
    ''' check sets Cancel on its own, so either one is enough.
    ''' </summary>
    Private Sub gri_Calendrier_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles gri_Calendrier.CellBeginEdit
        ' --- Interdire les cellules non modifiables ou en lecture seule
        If _oCtrlCalendriers.Lecture_Seule Or _blnEchelleDeTemps Then
            e.Cancel = True
        End If

        ' --- Interdire l'édition des cellules pour les fériés
        If Me.gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex + 1).Value.ToString = "JT_FERIE" Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Header cells are coloured here, in addition to the day cells handled in CellFormating.
    ''' </summary>
    Private Sub gri_Calendrier_CellHeaderFormating(ByRef sender As Object, ByRef e As VSDataGridViewCellFormatEventArg) Handles gri_Calendrier.CellHeaderFormating

        Dim sCod_Semaine_Type As String

        ' ### Afficher le n° de semaine en couleur
        ' si c'est la semaine courante en rouge
        If (e.ColumnIndex >= 0 AndAlso e.ColumnIndex < 3) AndAlso _
            f_getDateLigne(e.RowIndex) = DateTimeTools.GetFirstDayOfWeek(Now()) Then
            e.CellStyle.ForeColor = Color.Red

            ' ### Afficher la semaine type en couleur de fond
        ElseIf e.ColumnIndex = 3 Then
            Dim oS_Type As dsCalendrier.SEMAINE_TYPERow

            ' Column 4 holds the week-type code that goes with the label in column 3. An empty or
            ' blank code leaves the default colour.
            sCod_Semaine_Type = Me.gri_Calendrier.Rows(e.RowIndex).Cells(4).Value.ToString
            If sCod_Semaine_Type.Trim.Length > 0 Then
                oS_Type = Me._oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(sCod_Semaine_Type)

                If Not (oS_Type Is Nothing) Then
                    ' The colour is stored as an integer and may carry no alpha. For example,
                    ' 0x00FF0000 gives a fully transparent red. Forcing alpha to 255 makes it an
                    ' opaque red, so the colour actually shows.
                    e.CellStyle.BackColor = Color.FromArgb(oS_Type.COULEUR)
                    If e.CellStyle.BackColor.A = 0 Then
                        e.CellStyle.BackColor = Color.FromArgb(255, e.CellStyle.BackColor)
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub gri_Calendrier_UserQueryCopy(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.UserQueryCopy
        ' Copy and paste from the grid's own shortcuts follow the same rule as editing: nothing
        ' happens when the calendar is read-only or in time-scale mode.
        If Not _oCtrlCalendriers.Lecture_Seule AndAlso Not _blnEchelleDeTemps Then Me.f_Copier_Selection(False)
    End Sub

    Private Sub gri_Calendrier_UserQueryPaste(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.UserQueryPaste
        If Not _oCtrlCalendriers.Lecture_Seule AndAlso Not _blnEchelleDeTemps Then Me.f_Coller_Element()
    End Sub

    Private Sub gri_Calendrier_UserQueryRedo(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.UserQueryRedo

    End Sub

    Private Sub gri_Calendrier_UserQueryUndo(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.UserQueryUndo

    End Sub

    ''' <summary>
    ''' This handler runs for every formatted cell. It reads the two cells to the right of the
    ''' current one as the day-type code and the third cell of the day triple. If those cells do not
    ''' exist, the exception is caught below and its message is shown.
    ''' </summary>
    Private Sub gri_Calendrier_CellFormating(ByRef sender As Object, ByRef e As VSDataGridViewCellFormatEventArg) Handles gri_Calendrier.CellFormating
        ' ----------------------------------------------------------------------------------------------------
        ' Formater la cellule avant affichage.
        ' ----------------------------------------------------------------------------------------------------
        Dim oJour_Type As dsCalendrier.JOUR_TYPERow
        Dim sCod_Jour_Type, sMod_Detail As String

        Try
            sCod_Jour_Type = Me.gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex + 1).Value.ToString
            sMod_Detail = Me.gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex + 2).Value.ToString

            ' sur la cellule sélectionnée on enlève les possibles couleurs de fond du jour type
            If Me.gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected Then
                If (sMod_Detail = "F") OrElse _
                    (sMod_Detail = "FH") Then
                    e.CellStyle.Font = f_Get_Font_Gras(e.CellStyle.Font)
                End If
                Return
            End If

            If sCod_Jour_Type.Trim.Length > 0 Then
                ' The background comes from the JOUR_TYPE row found by code. An unknown code
                ' leaves the default colour, and alpha is forced to opaque as for week types.
                oJour_Type = Me._oPlanning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE(sCod_Jour_Type)

                If Not (oJour_Type Is Nothing) Then
                    e.CellStyle.BackColor = Color.FromArgb(oJour_Type.COULEUR)
                    If e.CellStyle.BackColor.A = 0 Then
                        e.CellStyle.BackColor = Color.FromArgb(255, e.CellStyle.BackColor)
                    End If
                End If
            End If

            ' ### Afficher le font en couleur
            Select Case sMod_Detail
                Case "S", "SH"
                    e.CellStyle.ForeColor = Color.Gray

                Case "I", "IH"
                    e.CellStyle.ForeColor = Color.Black

                Case "F", "FH"
                    e.CellStyle.Font = f_Get_Font_Gras(e.CellStyle.Font)

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ' One bold font is kept per base font, so formatting cells creates no new font each time.
    ' They are released with the form.
    Private _dicFontsGras As New Dictionary(Of Font, Font)

    ''' <summary>
    ''' The cache key is the Font instance passed in. The first call for a font builds its bold
    ''' version, and later calls return that same object without allocating.
    ''' </summary>
    Private Function f_Get_Font_Gras(ByVal p_oFont As Font) As Font
        Dim oGras As Font = Nothing
        If Not _dicFontsGras.TryGetValue(p_oFont, oGras) Then
            oGras = New Font(p_oFont, FontStyle.Bold)
            _dicFontsGras.Add(p_oFont, oGras)
        End If
        Return oGras
    End Function

    ''' <summary>
    ''' Runs when the form is disposed. It disposes every cached bold font and empties the cache, so
    ''' fonts handed out earlier must not be used after this.
    ''' </summary>
    Private Sub f_Liberer_Fonts_Gras(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        For Each oGras As Font In _dicFontsGras.Values
            oGras.Dispose()
        Next
        _dicFontsGras.Clear()
    End Sub

    ''' <summary>
    ''' A manual edit of a day label is sent to the controller. The grid then rewrites the day's
    ''' three cells with the label, code and abbreviation the controller returns.
    ''' </summary>
    Private Sub gri_Calendrier_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gri_Calendrier.CellValueChanged
        ' ----------------------------------------------------------------------------------------------------
        ' Changer les valeurs lors de la saisie manuelle de la cellule
        ' ----------------------------------------------------------------------------------------------------
        Dim oD As Date
        Dim iIndex As Integer = 0
        Dim sCod_Jour_Type As String = String.Empty
        Dim sLib_Jour_Type As String = String.Empty
        Dim sAbr_Jour_Type As String = String.Empty

        ' Actions en encours ... ou CellValueChanged appelée par f_Rafraichir_Detail() ...
        If Me._blnActionEncours Then
            Exit Sub
        End If

        ' --- Empécher sélections de champs non autorisés
        If e.RowIndex < 0 OrElse _
            e.ColumnIndex < 0 Then

            Exit Sub
        End If

        ' --- Récupération des paramètres de modification
        If ((e.ColumnIndex - 6) Mod 3 <> 0) Then
            ' Seuls les jours type / plage horaire sont modifiables
            Exit Sub
        Else
            ' Recherche de la colonne 1 à 5
            iIndex = CInt(((e.ColumnIndex - 6) / 3) + 1)
        End If

        sCod_Jour_Type = Me.gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
        ' The flag is raised before the controller call so that SelectionChanged and this handler
        ' ignore the grid changes that follow. Every exit path below clears it again.
        Me._blnActionEncours = True

        oD = f_getDateLigne(e.RowIndex)
        ' --- Lancer l'action de modification (non sauvegardé dans le planning par -> Set Jour_Type )
        If Not Me._oCtrlCalendriers.set_Jour_Type(Me._oCtrlCalendriers.Code_Calendrier_Unique, oD, iIndex, sCod_Jour_Type, True, True) Then
            ' Modification refusée (semaine unique par exemple), annuler cette action
            Me._blnActionEncours = False
            Exit Sub
        End If

        ' recup du Nouveau abrégé et du nouveau libellé du calendrier renvoyé par Set_Jour_type
        Me._oCtrlCalendriers.get_Jour_Calendrier(Me._oCtrlCalendriers.Code_Calendrier_Unique, Me._oAnneeCourante, oD, iIndex, sCod_Jour_Type, sLib_Jour_Type, sAbr_Jour_Type)
        ' --- Affecter cette modification à la grille
        Me.gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = sLib_Jour_Type
        Me.gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex + 1).Value = sCod_Jour_Type
        Me.gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex + 2).Value = sAbr_Jour_Type

        ' Offsette le rafraichissement, nécessaire pour semaine unique (les jours changent)
        Me._blnActualisePlanning = True

        ' --- Valider l'action de modification 
        Me._blnActionEncours = False
    End Sub

    ''' <summary>
    ''' The context menu is rebuilt on every opening: its items are cleared, then filled according
    ''' to the grid's current selection type.
    ''' </summary>
    Private Sub gri_Calendrier_ContextMenuShow(ByVal sender As Object, ByVal e As VSDataGridViewContextMenuEventArg) Handles gri_Calendrier.ContextMenuShow

        e.ContextMenu.Items.Clear()

        ' Sauvegarder l'emplacement actuel
        Me._intCurrentColumnLocation = e.ColumnIndex
        Me._intCurrentRowLocation = e.RowIndex

        Select Case Me.gri_Calendrier.CurrentSelectionType
            Case eDataGridViewTypeSelection.Cell
                Me.f_Ajoute_Menu_Cellule(e.ContextMenu)

            Case eDataGridViewTypeSelection.Row
                Me.f_Ajoute_Menu_Ligne(e.ContextMenu)

            Case eDataGridViewTypeSelection.Column
                Me.f_Ajoute_Menu_Colonne(e.ContextMenu)

        End Select
    End Sub

    ''' <summary>
    ''' The week detail is recalculated on each selection change, except while an action is running,
    ''' when the grid is being changed by code.
    ''' </summary>
    Private Sub gri_Calendrier_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.SelectionChanged
        If Not Me._blnActionEncours Then
            f_Affiche_Detail_Semaine_Selection(f_Calcul_Detail_Semaine())
        End If
    End Sub
#End Region

#Region "Export"
    ''' <summary>
    ''' Builds the export drop-down: one item per export type, tagged with its value, all routed to
    ''' f_Exporte. The first item is then relabelled for the user's spreadsheet program and shown on
    ''' the split button.
    ''' </summary>
    Private Sub Formulaire_Configurer_Export()
        ' ----------------------------------------------------------------------------------------------------
        ' Construire le menu des formats d'export
        ' ----------------------------------------------------------------------------------------------------
        Dim eType As eTypeExportFichier
        Dim iTableur As Integer
        Dim sSource As String
        Dim oItem As ToolStripItem
        Dim sDescription, sImage, sCode As String

        ' Distinct keeps one entry when several enum names share the same underlying value, so no
        ' export format is listed twice.
        For Each eType In [Enum].GetValues(GetType(eTypeExportFichier)).Cast(Of eTypeExportFichier).Distinct
            sDescription = claEnumAcces.GetDescription(eType)
            sCode = claEnumAcces.GetCodeLocalisation(eType)
            ' The localisation source is read as a string attribute and then converted with CInt,
            ' so it must be numeric.
            sSource = claEnumAcces.GetSourceLocalisation(eType, CStr(0))
            sImage = claEnumAcces.GetImageCritere(eType)

            oItem = Me.btn_ts_Actions_Export.DropDownItems.Add(Me._oBag.Local.GetText(CInt(sSource), sCode, sDescription), _
                                                               CType(My.Resources.Images.ResourceManager.GetObject(sImage), Image), _
                                                               AddressOf f_Exporte)
            oItem.Name = eType.ToString
            oItem.ToolTipText = oItem.Text
            oItem.Tag = eType
        Next

        ' --- Premier élément : tableur choisi par l'utilisateur
        iTableur = CInt(Me._oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.TypeTableur))
        oItem = Me.btn_ts_Actions_Export.DropDownItems(0)
        Select Case iTableur
            Case eTypeTableurExport.OpenOffice
                oItem.Text = Me._oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#1648", _
                    "Export %1", _
                    "OpenOffice")
                oItem.ToolTipText = Me._oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#1648", _
                    "Export %1", _
                    "OpenOffice")
                oItem.Image = My.Resources.Images.fichier_OpenOfficeCalc16

            Case Else
                oItem.Text = Me._oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#1648", _
                    "Export %1", _
                    "Excel")
                oItem.ToolTipText = Me._oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#1648", _
                    "Export %1", _
                    "Excel")
                oItem.Image = My.Resources.Images.fichier_Excel16

        End Select

        ' Copies the first item's text, tooltip and image onto the split button, so the button
        ' shows the user's spreadsheet program.
        Me.Action_Exporter(eTypeExportFichier.XLS, oItem)
    End Sub

    Private Sub f_Exporte(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not sender Is Nothing Then
            ' The export type is read back from the Tag set when the menu was built. The Tag
            ' property is accessed late-bound on the Object sender.
            Me.Action_Exporte(CType(sender.tag, eTypeExportFichier))
        End If
    End Sub

    ''' <summary>
    ''' Title and subtitle are set first because both export paths take them from the grid, and they
    ''' name the calendar and the current year.
    ''' </summary>
    Private Sub Action_Exporte(ByVal p_typeExport As eTypeExportFichier)
        Me.gri_Calendrier.Title = Me._oBag.Local.GetText( _
            My.Resources.ID_RES, _
            "_#3215", _
            "Calendrier détaillé « %1 » pour l’année %2.", _
            Me._oCtrlCalendriers.get_Code_Ressource_Calendrier(Me._oCtrlCalendriers.Code_Calendrier_Unique) & " - " & Me._oCtrlCalendriers.get_Lib_Ressource_Calendrier(Me._oCtrlCalendriers.Code_Calendrier_Unique), _
            CStr(Me._oAnneeCourante))

        Me.gri_Calendrier.SubTitle = Me._oBag.Local.GetText( _
            My.Resources.ID_RES, _
            "_#3216", _
            "Semaine type annuelle : %1 - %2", _
            Me._oCtrlCalendriers.getCodeSemaineAnnuelle(Me._oCtrlCalendriers.Code_Calendrier_Unique, Me._oAnneeCourante), _
            Me._oCtrlCalendriers.getLibSemaineAnnuelle(Me._oCtrlCalendriers.Code_Calendrier_Unique, Me._oAnneeCourante))

        Select Case p_typeExport
            ' XLS goes to the spreadsheet export. Every other type is written to a file chosen by
            ' the user.
            Case eTypeExportFichier.XLS
                Me.Grille_Exporter_Tableur()
            Case Else
                Me.Grille_Exporter_Fichier(p_typeExport)
        End Select
    End Sub

    Private Sub Grille_Exporter_Fichier(ByVal p_eType As eTypeExportFichier)
        ' ----------------------------------------------------------------------------------------------------
        ' Exporter la grille dans un fichier
        ' ----------------------------------------------------------------------------------------------------
        Dim sNomFichier As String
        Dim blnOk As Boolean
        Dim oDialog As New SaveFileDialog
        Dim sDescription As String
        ' The file extension comes from the enum's source attribute and is used for the default
        ' name, the default extension and the first filter.
        Dim sExtension As String = claEnumAcces.GetAttribut_Source(p_eType)
        sDescription = claEnumAcces.GetDescription(p_eType)
        Dim sCode As String = claEnumAcces.GetCodeLocalisation(p_eType)

        Using oDialog
            With oDialog
                .Title = Me._oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#3144", _
                    "Exporter dans un fichier")
                sNomFichier = Me._oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#3217", _
                    "Export calendrier %1 %2", _
                    Me._oCtrlCalendriers.get_Code_Ressource_Calendrier(Me._oCtrlCalendriers.Code_Calendrier_Unique), _
                    CStr(Me._oAnneeCourante))
                ' The localised name, built from the calendar code and year, is converted to a
                ' valid file name before the extension is added.
                .FileName = FileTools.Convert_String_to_FileName(sNomFichier) & "." & sExtension
                .DefaultExt = sExtension
                .Filter = Me._oBag.Local.GetText(My.Resources.ID_RES, sCode, sDescription) & "|*." & sExtension & "|" & _
                          Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1309", "Tous les fichiers") & " (*.*)|*.*"
                .FilterIndex = 1
                .RestoreDirectory = True

                ' If the user cancels the save dialog, the method exits at once. The Using block
                ' still disposes the dialog.
                If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                ' --- Affichage de la progression
                If p_eType = eTypeExportFichier.XLSX Then
                    Me._oBag.Progression.Titre = Me._oBag.Local.GetText( _
                        My.Resources.ID_RES, _
                        "_#1673", _
                        "Export %1 de la liste", _
                        "XLSX")
                ElseIf p_eType = eTypeExportFichier.XLS Then
                    Me._oBag.Progression.Titre = Me._oBag.Local.GetText( _
                        My.Resources.ID_RES, _
                        "_#1673", _
                        "Export %1 de la liste", _
                        "XLS")
                Else
                    Me._oBag.Progression.Titre = Me._oBag.Local.GetText( _
                        My.Resources.ID_RES, _
                        "_#1673", _
                        "Export %1 de la liste", _
                        "CSV")
                End If
                Me._oBag.Progression.EtatText = Me._oBag.Local.GetText( _
                    My.Resources.ID_RES, _
                    "_#0914", _
                    "Etat")
                Me._oBag.Progression.AfficherBoutonAnnuler = True
                Me._oBag.Progression.Start()

                ' --- Export
                Try
                    ' Each CSV type differs only in its separator: semicolon, comma or tab. An
                    ' unlisted type gives False and no file.
                    Select Case p_eType
                        Case eTypeExportFichier.XLSX
                            blnOk = Me.gri_Calendrier.ExportOpenXML(.FileName)
                        Case eTypeExportFichier.CSV_PointVirgule
                            blnOk = Me.gri_Calendrier.ExportCSV(.FileName, ";")
                        Case eTypeExportFichier.CSV_Virgule
                            blnOk = Me.gri_Calendrier.ExportCSV(.FileName, ",")
                        Case eTypeExportFichier.CSV_Tabulation
                            blnOk = Me.gri_Calendrier.ExportCSV(.FileName, vbTab)
                        Case Else
                            blnOk = False
                    End Select
                Catch ex As Exception
                    ' When the export throws, the error is shown and blnOk stays False, so the
                    ' success message is not shown.
                    MessageBox.Show(Me._oBag.Local.GetText( _
                                        My.Resources.ID_RES, _
                                        "_#1310", _
                                        "Echec à l'enregistrement du fichier :" & vbCrLf & ex.Message), _
                                    "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try

                Try
                    ' Errors while stopping the progress display are ignored, so they cannot hide
                    ' the export result.
                    Me._oBag.Progression.Stop()
                Catch ex As Exception
                End Try

                ' Lets the window repaint after the progress display closes, before the result
                ' message box appears.
                Application.DoEvents()

                If blnOk Then
                    MessageBox.Show(Me._oBag.Local.GetText( _
                                        My.Resources.ID_RES, _
                                        "_#3145", _
                                        "Le fichier d'export a été créé avec succès."), _
                                    "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With
        End Using
    End Sub

    Private Sub Grille_Exporter_Tableur()
        ' ----------------------------------------------------------------------------------------------------
        ' Exporter la grille dans le tableur de l'utilisateur
        ' ----------------------------------------------------------------------------------------------------
        If Me._oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.TypeTableur) = 1 Then
            Me._oBag.Progression.Titre = Me._oBag.Local.GetText( _
                My.Resources.ID_RES, _
                "_#1673", _
                "Export %1 de la liste", _
                "OpenOffice")
        Else
            Me._oBag.Progression.Titre = Me._oBag.Local.GetText( _
                My.Resources.ID_RES, _
                "_#1673", _
                "Export %1 de la liste", _
                "Excel")
        End If
        Me._oBag.Progression.EtatText = Me._oBag.Local.GetText( _
            My.Resources.ID_RES, _
            "_#0914", _
            "Etat")
        Me._oBag.Progression.AfficherBoutonAnnuler = True
        Me._oBag.Progression.Start()

        If Me._oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.TypeTableur) = 1 Then
            Me.gri_Calendrier.ExportOpenOffice()
        Else
            Me.gri_Calendrier.ExportExcel()
        End If

        Try
            Me._oBag.Progression.Stop()
        Catch ex As Exception
        End Try

        ' This message is shown after every spreadsheet export, because the grid's spreadsheet
        ' export methods return nothing to check.
        MessageBox.Show("Traitement terminé", "DirectPlanning 2")
    End Sub

    Private Sub Action_Exporter(ByVal p_Id_Export As eTypeExportFichier, ByVal p_Item As ToolStripItem)
        Me.btn_ts_Actions_Export.HideDropDown()

        Select Case p_Id_Export
            Case eTypeExportFichier.XLS
        End Select

        If Not p_Item Is Nothing Then
            Me.btn_ts_Actions_Export.Text = p_Item.Text
            Me.btn_ts_Actions_Export.ToolTipText = p_Item.ToolTipText
            Me.btn_ts_Actions_Export.Image = p_Item.Image
        End If
    End Sub
#End Region

#Region "Impression"

    ''' <summary>
    ''' Used before both print and preview. It sets the same title and subtitle as export, then
    ''' disables subtotals and grand totals by clearing the break column and both sum flags.
    ''' </summary>
    Private Sub Grille_Configurer_impression()
        ' ----------------------------------------------------------------------------------------------------
        ' Configurer les textes d'impressions
        ' ----------------------------------------------------------------------------------------------------
        Me.gri_Calendrier.Title = Me._oBag.Local.GetText( _
            My.Resources.ID_RES, _
            "_#3215", _
            "Calendrier détaillé « %1 » pour l’année %2.", _
            Me._oCtrlCalendriers.get_Code_Ressource_Calendrier(Me._oCtrlCalendriers.Code_Calendrier_Unique) & " - " & Me._oCtrlCalendriers.get_Lib_Ressource_Calendrier(Me._oCtrlCalendriers.Code_Calendrier_Unique), _
            CStr(Me._oAnneeCourante))

        Me.gri_Calendrier.SubTitle = Me._oBag.Local.GetText( _
            My.Resources.ID_RES, _
            "_#3216", _
            "Semaine type annuelle : %1 - %2", _
            Me._oCtrlCalendriers.getCodeSemaineAnnuelle(Me._oCtrlCalendriers.Code_Calendrier_Unique, Me._oAnneeCourante), _
            Me._oCtrlCalendriers.getLibSemaineAnnuelle(Me._oCtrlCalendriers.Code_Calendrier_Unique, Me._oAnneeCourante))

        With Me.gri_Calendrier
            .BreakMappingName = ""
            .BreakSumPrinted = False
            .ReportSumPrinted = False
            .BreakSumText = Me._oBag.Local.GetText( _
                My.Resources.ID_RES, _
                "_#0988", _
                "Sous-total")
            .ReportSumText = Me._oBag.Local.GetText( _
                My.Resources.ID_RES, _
                "_#0989", _
                "Total général")
        End With
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Each printed page starts a new page in the print helper. The scale is then fitted to the
        ' grid's full width and height, so the whole calendar is drawn on the page with that scale
        ' before the footer is added.
        Call Me._WinPrint.NewPage()

        Me._WinPrint.Ajuster_Echelle_Impression(e, Me.gri_Calendrier.AllColumnsWidth, Me.gri_Calendrier.AllRowsHeight)

        Me.gri_Calendrier.PrintPage(e, Me._WinPrint.PrintScale)

        Call Me._WinPrint.Imprimer_bas_page(e, False)
    End Sub
#End Region

#Region "Gestion Picker"
    Private Sub txt_Calendrier_Affiche_Code(ByRef sender As Object, ByVal e As VsCodeLibellePicker.eventCodeLibelle) Handles txt_Calendrier.Affiche_Code

    End Sub

    ''' <summary>
    ''' Runs when the picker code changes: it looks up the resource read-only and, if found, shows
    ''' its code and label and switches the controller to that resource's calendar. Otherwise it
    ''' clears the picker and the active calendar. In both cases the controller is reinitialised.
    ''' </summary>
    Private Sub txt_Calendrier_Changement_Code(ByRef sender As Object, ByRef e As EventArgs) Handles txt_Calendrier.Changement_Code
        Dim oRES As claAppGestionRessource

        oRES = New claAppGestionRessource(Me._oBag, Me._oPlanning)
        oRES.Lecture_Seule = True

        ' While an action is running, the picker change is not applied. The resource is still
        ' unloaded and the year redrawn below.
        If Not Me._blnActionEncours Then
            If oRES.Charger(Me.txt_Calendrier.GetCode) Then
                ' --- Chargement du calendrier
                Me.txt_Calendrier.SetCode(oRES.Enregistrement.COD_RESSOURCE)
                Me.txt_Calendrier.SetLibelle(oRES.Enregistrement.LIB_RESSOURCE)

                ' --- Appliquer le changement d'identifiant
                Me._oCtrlCalendriers.Code_Calendrier_Unique = oRES.Enregistrement.COD_CALENDRIER

                ' --- Rafraichissement global ... 
                Me._oCtrlCalendriers.Initialiser()
            Else
                ' --- Mettre à jour l'affichage du code et libelle sur le picker (suppression des cellules) ... 
                Me.txt_Calendrier.SetCode(String.Empty)
                Me.txt_Calendrier.SetLibelle(String.Empty)

                ' --- Jarter le calendrier actif et réinitialiser les variables
                Me._oCtrlCalendriers.Code_Calendrier_Unique = String.Empty

                ' --- Rafraichissement global ... 
                Me._oCtrlCalendriers.Initialiser()
            End If
        End If

        ' Decharger is called on every path, whether or not the resource was loaded.
        oRES.Decharger()

        ' Mise à jour du calendrier
        Me.f_Visualiser_Annee(Me._oAnneeCourante)
    End Sub

    Private Sub txt_Calendrier_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Calendrier.Validated
        ' Leaving the picker passes its current code to f_Action_ChangementCalendrier, in addition
        ' to the processing done in Changement_Code.
        Call Me.f_Action_ChangementCalendrier(Me.txt_Calendrier.GetCode)
    End Sub

    Private Sub txt_Calendrier_NouveauCodeLibellePicker(ByRef sender As Object, ByVal e As EventArgs) Handles txt_Calendrier.NouveauCodeLibellePicker
        ' A new resource picker is created each time the control asks for one. The picker's
        ' removal methods are then called with -1.
        Me.txt_Calendrier.Picker = New frmPickerRessource(Me._oBag, Me._oPlanning)
        Me.txt_Calendrier.SupprimmeFiltre(-1)
        Me.txt_Calendrier.SupprimmeOption(-1)
    End Sub

    Private Sub txt_Calendrier_Avant_Changement_Code(ByRef sender As Object, ByRef e As VsCodeLibellePicker.eventCancelCodeLibelle) Handles txt_Calendrier.Avant_Changement_Code

    End Sub

#End Region

End Class
