' Event handlers for the resource calendar form, whose grid shows one week per row (f_getDateLigne
' gives its date) and calendar columns tagged with resource, calendar and default week type codes.
' Toolbar handlers change the displayed year, open the period and machine filter dialogs, print,
' export and copy or paste, while grid handlers gate editing, colour cells and write chosen week
' types back through _oCtrlCalendriers. _blnActionEncours is shared by CellValueChanged and
' SelectionChanged so the grid's own writes do not re-enter them, and Lecture_Seule on the
' calendar controller blocks editing, copy and paste. Exports open the _oBag.Progression window
' before calling the grid and close it afterwards, and the grid's ProcessingStep events feed it.
' sDetailSemaine collects what the selection covers.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports CalreVo.Kernel
Imports CalreVo.Controls

Partial Public Class frmCalendrierRessouces
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for a target file, then writes the grid to it in the format chosen by p_eType, under a
    ''' cancellable progress window. Extension, filter label and its localisation code all come from
    ''' attributes of the enum value.
    ''' </summary>
    Private Sub Grille_Exporter_Fichier(ByVal p_eType As eTypeExportFichier)

        Dim strSource As String
        Dim strFiltre As String
        Dim strLoc As String

        strSource = claEnumAcces.GetAttribut_Source(p_eType)
        strFiltre = claEnumAcces.GetDescription(p_eType)
        strLoc = claEnumAcces.GetCodeLocalisation(p_eType)

        Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog
        SaveFileDialog1.Title = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3144", "Exporter dans un fichier")
        ' The suggested name is the localised "Export calendrier %1" with the current year put in,
        ' turned into a valid file name, plus the extension. For example, 2024 and "xlsx" give
        ' "Export calendrier 2024.xlsx" when no characters need replacing.
        SaveFileDialog1.FileName = FileTools.Convert_String_to_FileName(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3209", "Export calendrier %1", CStr(_oAnneeCourante))) & "." & strSource
        SaveFileDialog1.DefaultExt = strSource
        ' Gives two filter entries, the export type first and then all files. FilterIndex 1
        ' preselects the export type.
        SaveFileDialog1.Filter = _oBag.Local.GetText(CInt(My.Resources.ID_RES), strLoc, strFiltre) & "|*." & strSource & "|" & _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1309", "Tous les fichiers") & " (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True

        ' Cancelling the dialog leaves before the progress window is opened, so there is nothing
        ' to close.
        If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        If p_eType = eTypeExportFichier.Excel2007 Then
            _oBag.Progression.Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1673", "Export %1 de la liste", "XLSX")
        ElseIf p_eType = eTypeExportFichier.Excel2003 Then
            _oBag.Progression.Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1673", "Export %1 de la liste", "XLS")
        Else
            _oBag.Progression.Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1673", "Export %1 de la liste", "CSV")
        End If
        _oBag.Progression.EtatText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0914", "Etat")
        _oBag.Progression.AfficherBoutonAnnuler = True

        _oBag.Progression.Start()

        ' A True result from the grid export is what shows the success message. Types with no
        ' branch here, and exports that throw, leave it False.
        Dim blnErr As Boolean
        Try
            Select Case p_eType

                Case eTypeExportFichier.Excel2007
                    blnErr = gri_Calendrier.ExportOpenXML(SaveFileDialog1.FileName)

                Case eTypeExportFichier.CSV_PointVirgule
                    blnErr = gri_Calendrier.ExportCSV(SaveFileDialog1.FileName, ";")

                Case eTypeExportFichier.CSV_Virgule
                    blnErr = gri_Calendrier.ExportCSV(SaveFileDialog1.FileName, ",")

                Case eTypeExportFichier.CSV_Tabulation
                    blnErr = gri_Calendrier.ExportCSV(SaveFileDialog1.FileName, vbTab)

                Case Else
                    blnErr = False
            End Select
        Catch ex As Exception
            MessageBox.Show(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1310", "Echec à l'enregistrement du fichier :" & vbCrLf & ex.Message), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' Errors while closing the progress window are swallowed, so they cannot block the success
        ' message.
        Try
            _oBag.Progression.Stop()
        Catch ex As Exception
        End Try

        ' Lets pending paint messages run after the progress window closes and before the message
        ' box appears.
        System.Windows.Forms.Application.DoEvents()

        If blnErr = True Then
            MessageBox.Show(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3145", "Le fichier d'export a été créé avec succès."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Exports straight to a spreadsheet application, with no file dialog. When the user setting
    ''' equals 1 it uses OpenOffice, otherwise Excel, and the progress title names the same
    ''' application.
    ''' </summary>
    Private Sub Grille_Exporter_Tableur()

        If _oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.OuvrirLeDocumentExportApplication) = 1 Then
            _oBag.Progression.Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1673", "Export %1 de la liste", "OpenOffice")          ' Export %1 de la liste
        Else
            _oBag.Progression.Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1673", "Export %1 de la liste", "Excel")          ' Export %1 de la liste
        End If
        _oBag.Progression.EtatText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0914", "Etat")
        _oBag.Progression.AfficherBoutonAnnuler = True

        _oBag.Progression.Start()

        If _oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.OuvrirLeDocumentExportApplication) = 1 Then
            gri_Calendrier.ExportOpenOffice()
        Else
            gri_Calendrier.ExportExcel()
        End If

        Try
            _oBag.Progression.Stop()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the export drop-down, then makes the split button show the text, tooltip and image of
    ''' the item picked. A Nothing item leaves the button as it was.
    ''' </summary>
    Private Sub Action_Exporter(ByVal p_Id_Export As eTypeExportFichier, ByVal p_Item As ToolStripItem)

        btn_ts_Actions_Export.HideDropDown()

        Select Case p_Id_Export
            Case eTypeExportFichier.Tableur
        End Select

        If p_Item IsNot Nothing Then
            btn_ts_Actions_Export.Text = p_Item.Text
            btn_ts_Actions_Export.ToolTipText = p_Item.ToolTipText
            btn_ts_Actions_Export.Image = p_Item.Image
        End If
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Filters keys in the year box. Top-row and numpad digits, Backspace, Left and Right pass
    ''' through, Enter applies the year, and every other key is suppressed.
    ''' </summary>
    Private Sub txt_Annee_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Annee.KeyDown

        If e.KeyCode >= Keys.D0 AndAlso e.KeyCode <= Keys.D9 Then
            Exit Sub
        End If

        If e.KeyCode >= Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9 Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Enter Then
            Dim iAnnee As Integer
            ' The year is applied only if it parses, is strictly above 1990 and differs from the
            ' one shown. "2024" while 2023 is shown reloads; "1990" is ignored.
            If Integer.TryParse(txt_Annee.Text, iAnnee) AndAlso iAnnee > 1990 AndAlso _oAnneeCourante <> iAnnee Then
                f_Visualiser_Annee(iAnnee)
            End If
            Exit Sub
        ElseIf e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Left Then
            Exit Sub
        ElseIf e.KeyCode = Keys.Right Then
            Exit Sub
        End If

        e.Handled = True
        e.SuppressKeyPress = True

    End Sub

    ''' <summary>
    ''' Keeps focus in the year box while its text is not numeric or not above 1990, so Validated
    ''' only runs on an accepted year.
    ''' </summary>
    Private Sub txt_Annee_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Annee.Validating
        Dim blnCancel As Boolean = False

        If IsNumeric(txt_Annee.Text) = True Then
            Dim iAnnee As Integer = Integer.Parse(txt_Annee.Text)
            If iAnnee > 1990 Then
                ' Ok
            Else
                blnCancel = True
            End If
        Else
            blnCancel = True
        End If

        e.Cancel = blnCancel
    End Sub

    Private Sub txt_Annee_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Annee.Validated


        ' Reloads only when the validated year differs from the current one, which avoids
        ' rebuilding the grid when focus just leaves the box.
        If _oAnneeCourante <> Integer.Parse(txt_Annee.Text) Then
            f_Visualiser_Annee(Integer.Parse(txt_Annee.Text))
        End If

    End Sub

    Private Sub btn_Affiche_Masque_Detail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Affiche_Masque_Detail.Click

        If pan_Detail_Jours.Visible = True Then
            f_Afficher_Detail(False)
        Else
            f_Afficher_Detail(True)
        End If
    End Sub

    Private Sub btn_Annee_Suiv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Annee_Suiv.Click

        ' The box is updated first and then read back, so the displayed text and the loaded year
        ' stay the same.
        txt_Annee.Text = (Integer.Parse(txt_Annee.Text) + 1).ToString

        f_Visualiser_Annee(Integer.Parse(txt_Annee.Text))

    End Sub

    Private Sub btn_Annee_Prec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Annee_Prec.Click

        txt_Annee.Text = (Integer.Parse(txt_Annee.Text) - 1).ToString

        f_Visualiser_Annee(Integer.Parse(txt_Annee.Text))

    End Sub


    ''' <summary>
    ''' Opens the period filter as a dialog just under its toolbar button. The dialog is created
    ''' once and reused, but it is reconfigured with the current year on every opening.
    ''' </summary>
    Private Sub tsb_Selection_Periode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsb_Selection_Periode.Click

        If _frmSelectionSemaine Is Nothing Then
            _frmSelectionSemaine = New frmSelectionSemaine(_oBag)
        End If

        ' Screen rectangle of the tool strip, moved by the button's offset plus a small margin,
        ' then placed one button height lower.
        Dim p As Rectangle = Me.RectangleToScreen(tsm_Principal.Bounds)
        p.X = p.X + tsb_Selection_Periode.Bounds.X + 5
        p.Y = p.Y + tsb_Selection_Periode.Bounds.Y + 4

        _frmSelectionSemaine.Location = New System.Drawing.Point(p.X, p.Y + tsb_Selection_Periode.Height)
        _frmSelectionSemaine.Annee = Integer.Parse(txt_Annee.Text)

        _frmSelectionSemaine.Formulaire_Configurer()

        _frmSelectionSemaine.ShowDialog()

        ' On OK the alert icon shows whether a filter is active and the list is rebuilt. Cancel
        ' leaves both unchanged.
        If _frmSelectionSemaine.DialogResult = Windows.Forms.DialogResult.OK Then

            If _frmSelectionSemaine.FiltreActif = True Then
                tsb_Selection_Periode.Image = My.Resources.Images.fichier_importer_alerte16
            Else
                tsb_Selection_Periode.Image = Nothing
            End If
            f_Actualiser_Liste()
        End If
    End Sub

    ''' <summary>
    ''' Opens the machine filter dialog the same way as the period one. Formulaire_Configurer runs
    ''' only when the dialog is first created, so its choices carry over between openings.
    ''' </summary>
    Private Sub tsb_Selection_Machine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsb_Selection_Machine.Click

        Dim blnActionConfig As Boolean = False

        If _frmSelectionMachine Is Nothing Then
            _frmSelectionMachine = New frmSelectionMachine(_oBag, _oPlanning)
            blnActionConfig = True
        End If

        Dim p As Rectangle = Me.RectangleToScreen(tsm_Principal.Bounds)
        p.X = p.X + tsb_Selection_Machine.Bounds.X + 5
        p.Y = p.Y + tsb_Selection_Machine.Bounds.Y + 4

        _frmSelectionMachine.Location = New System.Drawing.Point(p.X, p.Y + tsb_Selection_Machine.Height)
        If blnActionConfig = True Then
            _frmSelectionMachine.Formulaire_Configurer()
        End If

        _frmSelectionMachine.ShowDialog(Me)

        If _frmSelectionMachine.DialogResult = Windows.Forms.DialogResult.OK Then

            If _frmSelectionMachine.FiltreActif = True Then
                tsb_Selection_Machine.Image = My.Resources.Images.fichier_importer_alerte16
            Else
                tsb_Selection_Machine.Image = Nothing
            End If
            f_Actualiser_Liste()
        End If
    End Sub

    ''' <summary>
    ''' Printing always sets the grid's title and totals first and forces landscape before sending
    ''' to the printer.
    ''' </summary>
    Private Sub tsb_Imprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsb_Imprimer.Click

        Grille_Configurer_impression()
        _WinPrint.PageSettings.Landscape = True
        _WinPrint.Impression_Directe()
    End Sub

    ''' <summary>
    ''' Same setup as direct printing, but opens the preview with the scaling adjustment shown.
    ''' </summary>
    Private Sub tsb_Apercu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsb_Apercu.Click

        Grille_Configurer_impression()

        _WinPrint.AdjustmentVisible = True
        _WinPrint.PageSettings.Landscape = True
        _WinPrint.Ouvrir_Apercu()

    End Sub

    Private Sub tsb_Export_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        gri_Calendrier.ExportExcel()
    End Sub

    Private Sub tsb_Copier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Copier.Click
        f_Copier_Selection()
    End Sub

    Private Sub tsb_Coller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Coller.Click
        f_Coller_Element()
    End Sub

    Private Sub tsb_Effacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Effacer.Click
        f_Efface_Contenu()
    End Sub

    Private Sub tsb_Jours_Type_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsb_Jours_Type.Click

        Action_Afficher_Jours_Type()
        f_Rafraichir_Detail()

    End Sub

    Private Sub tsb_Semaines_Type_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsb_Semaines_Type.Click

        Action_Afficher_Semaines_Type()
        f_Rafraichir_Detail()

    End Sub

#Region "Grille"

#Region "Gestion du contenu"

    ''' <summary>
    ''' Editing is allowed only in columns whose tag holds a non-empty week type code, and only when
    ''' the calendars are not read-only. Every other case, including the empty first branch, falls
    ''' through to Cancel.
    ''' </summary>
    Private Sub gri_Calendrier_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles gri_Calendrier.CellBeginEdit

        Dim structColonne As sTagCalendrier = f_getColonneTag(e.ColumnIndex)
        If (structColonne.strCodeSem Is Nothing) OrElse structColonne.strCodeSem.Trim.Length = 0 Then
        ElseIf _oCtrlCalendriers.Lecture_Seule = False Then
            ' Modification autorisée hors lecture seule
            Exit Sub
        End If

        e.Cancel = True

    End Sub

    ''' <summary>
    ''' Keyboard copy and paste on the grid do nothing while the calendars are read-only.
    ''' </summary>
    Private Sub gri_Calendrier_UserQueryCopy(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.UserQueryCopy
        If _oCtrlCalendriers.Lecture_Seule = False Then
            f_Copier_Selection()
        End If
    End Sub

    Private Sub gri_Calendrier_UserQueryPaste(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.UserQueryPaste
        If _oCtrlCalendriers.Lecture_Seule = False Then
            f_Coller_Element()
        End If
    End Sub

    Private Sub gri_Calendrier_UserQueryRedo(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.UserQueryRedo
    End Sub

    Private Sub gri_Calendrier_UserQueryUndo(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.UserQueryUndo
    End Sub

    ''' <summary>
    ''' Styles one calendar cell from its week's status and type. Bold means an imposed or
    ''' exceptional status, the background comes from the week type's colour, and grey text means
    ''' the week only inherits the column's default type, matching the legend built in
    ''' tsb_Legende_Click.
    ''' </summary>
    Private Sub gri_Calendrier_CellFormating(ByRef sender As Object, ByRef e As CalreVo.Controls.VSDataGridViewCellFormatEventArg) Handles gri_Calendrier.CellFormating

        Dim strCodeDefault As String

        Dim tagCol As sTagCalendrier
        tagCol.strCodeRes = String.Empty
        tagCol.strCodeCal = String.Empty
        tagCol.strCodeSem = String.Empty
        tagCol = f_getColonneTag(e.ColumnIndex)

        Dim dteDateLigne As Date = f_getDateLigne(e.RowIndex)
        strCodeDefault = gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex + 1).Value.ToString

        ' Only columns tagged with a resource are styled. getStatutSemaine fills the type and
        ' status strings by reference for this calendar and row date.
        If tagCol.strCodeRes.Trim.Length <> 0 Then
            Dim strSemType As String = String.Empty
            Dim strSemStatut As String = String.Empty

            _oCtrlCalendriers.getStatutSemaine(tagCol.strCodeCal, dteDateLigne, strSemType, strSemStatut)

            ' Selected cells only get bold, so the selection colours stay visible.
            If gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected = True Then
                If strSemStatut.Trim.Length > 0 Then        ' === Semaine imposée ou exceptionnelle
                    e.CellStyle.Font = f_Get_Font_Gras(e.CellStyle.Font)
                End If

            Else        ' Cellule non selectionnée
                If strSemStatut.Trim.Length > 0 Then
                    e.CellStyle.Font = f_Get_Font_Gras(e.CellStyle.Font)
                End If

                ' A week type set for this week takes priority. Without one, the column's default
                ' week code gives the colour.
                If strSemType.Trim.Length > 0 Then

                    Dim oSemType As dsCalendrier.SEMAINE_TYPERow = _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(strSemType) 'Prend la semaine selectionnée
                    ' A week type code not found in the table leaves the default colour.
                    If (oSemType Is Nothing) = False Then
                        e.CellStyle.BackColor = Drawing.Color.FromArgb(oSemType.COULEUR)
                        ' COULEUR is read as ARGB. A value with a zero alpha byte would paint
                        ' nothing, so it is made opaque; for example 0x00FF8000 becomes alpha 255
                        ' with red 255, green 128, blue 0.
                        If e.CellStyle.BackColor.A = 0 Then e.CellStyle.BackColor = Drawing.Color.FromArgb(255, e.CellStyle.BackColor)
                    End If

                Else

                    Dim oSemType As dsCalendrier.SEMAINE_TYPERow = _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(tagCol.strCodeSem) 'Prend la semaine selectionnée
                    If (oSemType Is Nothing) = False Then
                        e.CellStyle.BackColor = Drawing.Color.FromArgb(oSemType.COULEUR)
                        If e.CellStyle.BackColor.A = 0 Then e.CellStyle.BackColor = Drawing.Color.FromArgb(255, e.CellStyle.BackColor)
                    End If

                    If strSemStatut.Trim.Length = 0 Then        ' === Semaine héritée
                        e.CellStyle.ForeColor = Drawing.Color.Gray
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Bold fonts cached by their base font, so formatting cells does not create a new Font for
    ''' each one. They are disposed when the form is disposed.
    ''' </summary>
    Private _dicFontsGras As New Dictionary(Of Font, Font)

    Private Function f_Get_Font_Gras(ByVal p_oFont As Font) As Font
        Dim oGras As Font = Nothing
        If Not _dicFontsGras.TryGetValue(p_oFont, oGras) Then
            oGras = New Font(p_oFont, FontStyle.Bold)
            _dicFontsGras.Add(p_oFont, oGras)
        End If
        Return oGras
    End Function

    Private Sub f_Liberer_Fonts_Gras(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        For Each oGras As Font In _dicFontsGras.Values
            oGras.Dispose()
        Next
        _dicFontsGras.Clear()
    End Sub

    ''' <summary>Formatage de l'entete</summary>

    Private Sub gri_Calendrier_CellHeaderFormating(ByRef sender As Object, ByRef e As CalreVo.Controls.VSDataGridViewCellFormatEventArg) Handles gri_Calendrier.CellHeaderFormating

        ' In the first three header columns, the row dated on the first day of the current week is
        ' drawn in red.
        If e.ColumnIndex >= 0 AndAlso e.ColumnIndex < 3 Then

            If f_getDateLigne(e.RowIndex) = CalreVo.Kernel.DateTimeTools.GetFirstDayOfWeek(Now) Then
                e.CellStyle.ForeColor = Drawing.Color.Red
            End If
        End If

    End Sub

    ''' <summary>
    ''' When a week type code is entered in a cell, it is replaced by that type's label, the code is
    ''' kept in the cell just to its right, and the choice is saved as the weekly week for the
    ''' column's calendar and the row's date.
    ''' </summary>
    Private Sub gri_Calendrier_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_Calendrier.CellValueChanged

        If _blnActionEncours = True Then
            Exit Sub
        End If

        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then
            Exit Sub
        End If


        Dim strCodeSemTrouve As String = gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString

        ' Setting the flag before writing to the cells stops the Value changes below from running
        ' this handler again, and also stops SelectionChanged from refreshing the detail halfway
        ' through.
        _blnActionEncours = True

        ' Codes that match no loaded week type leave the typed value as it is, and nothing is
        ' saved.
        Dim oCodeSemaine As claAppGestionSemaine = _oCtrlCalendriers.getSemaineType(strCodeSemTrouve)
        If Not (oCodeSemaine Is Nothing) Then
            If oCodeSemaine.EstCharger = True Then
                gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = oCodeSemaine.Enregistrement.LIB_SEMAINE_TYPE
                gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex + 1).Value = strCodeSemTrouve

                gri_Calendrier.InvalidateCell(gri_Calendrier.Rows(e.RowIndex).Cells(e.ColumnIndex + 1))

                Dim structCol As sTagCalendrier = f_getColonneTag(e.ColumnIndex)
                Dim dteLigne As Date = f_getDateLigne(e.RowIndex)
                _oCtrlCalendriers.set_Semaine_Hebdomadaire(structCol.strCodeCal, dteLigne, strCodeSemTrouve)
            End If
        End If

        _blnActionEncours = False
    End Sub

#End Region

#Region "Menu contextuel"

    ''' <summary>
    ''' Rebuilds the context menu each time it opens. It stores the clicked row and column for the
    ''' menu actions and picks cell, row or column items from the grid's selection type.
    ''' </summary>
    Private Sub gri_Calendrier_ContextMenuShow(ByVal sender As Object, ByVal e As CalreVo.Controls.VSDataGridViewContextMenuEventArg) Handles gri_Calendrier.ContextMenuShow

        e.ContextMenu.Items.Clear()

        _intCurrentColumnLocation = e.ColumnIndex
        _intCurrentRowLocation = e.RowIndex

        Select Case gri_Calendrier.CurrentSelectionType
            Case eDataGridViewTypeSelection.Cellule
                Me.f_Ajoute_Menu_Cellule(e.ContextMenu)


            Case eDataGridViewTypeSelection.Ligne
                Me.f_Ajoute_Menu_Ligne(e.ContextMenu)


            Case eDataGridViewTypeSelection.Colonne
                Me.f_Ajoute_Menu_Colonne(e.ContextMenu)


        End Select

    End Sub
#End Region

#Region "Evènements"

    ''' <summary>
    ''' Recomputes the week detail for the new selection and shows it, unless an edit is currently
    ''' writing to the grid.
    ''' </summary>
    Private Sub gri_Calendrier_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Calendrier.SelectionChanged
        If _blnActionEncours = True Then
            Exit Sub
        End If

        f_Affiche_Detail_Semaine_Selection(f_Calcul_Detail_Semaine())

    End Sub

#End Region
#End Region

#Region "Impression"

    ''' <summary>
    ''' Sets the print title with the current year and clears the subtitle. With no break mapping
    ''' and neither break nor report sums printed, the two sum labels are set but not shown.
    ''' </summary>
    Private Sub Grille_Configurer_impression()

        Me.gri_Calendrier.Title = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3208", "Vue générale des calendriers pour l'année %1.", CStr(_oAnneeCourante))
        Me.gri_Calendrier.SubTitle = String.Empty

        With Me.gri_Calendrier
            .BreakMappingName = ""
            .BreakSumPrinted = False
            .ReportSumPrinted = False
            .BreakSumText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0988", "Sous-total")
            .ReportSumText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0989", "Total général")

        End With
    End Sub

    ''' <summary>
    ''' For each page, scales the grid's full column width and row height to fit the page, prints
    ''' the grid at that scale, then adds the footer.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        _WinPrint.NewPage()

        _WinPrint.Ajuster_Echelle_Impression(e, gri_Calendrier.AllColumnsWidth, gri_Calendrier.AllRowsHeight)

        Me.gri_Calendrier.PrintPage(e, _WinPrint.PrintScale)

        _WinPrint.Imprimer_bas_page(e, False)

    End Sub

#End Region

    Private Sub pic_Efface_Semaine_Annuelle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Efface_Semaine_Annuelle.Click
        ' --- Efface la semaine annuelle

        f_Action_Efface_Semaine_Annuelle()
    End Sub

    Private Sub btn_ts_Actions_Export_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Export.ButtonClick

        Action_Exporte(eTypeExportFichier.Tableur)

    End Sub

    Private Sub tsb_Jour_Feries_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsb_Jour_Feries.Click

        f_Action_Jour_Feries()

    End Sub

#Region "Progression"
    ''' <summary>
    ''' Drives the progress window from the grid's processing steps. When the user asks to stop,
    ''' Cancel is set on the step instead of updating the bar.
    ''' </summary>
    Private Sub gri_Calendrier_ProcessingStep(ByVal sender As Object, ByRef e As CalreVo.Controls.VSProcessingStepEventArgs) Handles gri_Calendrier.ProcessingStep

        If _oBag.Progression.ArretDemande Then
            e.Cancel = True
        Else
            _oBag.Progression.ModifierProgression1(e.StepPourcent, e.StepText)
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Shows a colour legend with one label per style used in CellFormating: bold, plain black and
    ''' dark grey.
    ''' </summary>
    Private Sub tsb_Legende_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsb_Legende.Click

        Dim frmMsg As New frmPopUpMessage(String.Empty, _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3210", "Légende des couleurs de la grille"), eTypePopUpMessage.Popup)


        Dim lbl As System.Windows.Forms.Label
        lbl = frmMsg.AddText(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3211", "Semaine type contenant un jour type imposé ou exceptionnel"), False, -1)
        lbl.ForeColor = Color.Black
        lbl.BackColor = Color.White
        lbl.Font = New Font(lbl.Font, FontStyle.Bold)

        lbl = frmMsg.AddText(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3212", "Semaine type hebdomadaire imposée"), False, -1)
        lbl.ForeColor = Color.Black
        lbl.BackColor = Color.White

        lbl = frmMsg.AddText(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3213", "Semaine type héritée de la semaine type annuelle"), False, -1)
        lbl.ForeColor = Color.DarkGray
        lbl.BackColor = Color.White

        Dim p As Point
        ' Right-aligns the popup with the grid, 2 pixels below the tool strip, converted to screen
        ' coordinates.
        p.X = gri_Calendrier.Right - frmMsg.Width - 2
        p.Y = tsm_Principal.Bottom + 2
        frmMsg.Location = Me.PointToScreen(p)
        frmMsg.TopMost = True

        ' Shown modeless with this form as owner and kept on top, so the grid stays usable while
        ' the legend is open.
        frmMsg.Show(Me)

    End Sub

End Class

#Region "Structure DétailSemaine"
''' <summary>
''' Describes the current grid selection: its resource, date range, week count, annual, weekly and
''' exceptional week types, and the distinct calendar weeks selected.
''' </summary>
Public Class sDetailSemaine

    Public strCodeRessource As String
    Public strLibRessource As String
    Public dteDateDebut As Date
    Public dteDatefin As Date
    Public intNumSemaines As Integer

    Public strCodeSemaineAnnuelle As String
    Public strLibSemaineAnnuelle As String
    Public strCodeSemaineHebdo As String
    Public strLibSemaineHebdo As String

    Public SemaineExcep As claAppGestionSemaine
    Public SemaineHebdo As claAppGestionSemaine
    Public SemaineAnnuelle As claAppGestionSemaine

    Public blnSelectionMultiple As Boolean
    Public tabSemaines As New List(Of sCopieSemaine)

    Public blnAfficheDetailJours As Boolean

    Public Sub New()
        Efface()
    End Sub

    ''' <summary>
    ''' Puts every field back to an empty state. The week count -1 and the MinValue and MaxValue
    ''' dates act as "no selection", and showing the day detail is turned back on.
    ''' </summary>
    Public Sub Efface()

        strCodeRessource = String.Empty
        strLibRessource = String.Empty
        strCodeSemaineAnnuelle = String.Empty
        strLibSemaineAnnuelle = String.Empty
        strCodeSemaineHebdo = String.Empty
        strLibSemaineHebdo = String.Empty

        SemaineHebdo = Nothing
        SemaineAnnuelle = Nothing
        SemaineExcep = Nothing

        blnSelectionMultiple = False

        ' -1 rather than 0, so an empty selection can be told apart from a counted one.
        intNumSemaines = -1
        dteDateDebut = Date.MinValue
        dteDatefin = Date.MaxValue

        blnAfficheDetailJours = True

        tabSemaines.Clear()

    End Sub

    ''' <summary>
    ''' Records a week and calendar pair only once. For example, adding the same date with "CAL1"
    ''' twice leaves one entry, while the same date with a different calendar adds a second entry.
    ''' </summary>
    Public Sub AjouteSemaine(ByVal p_date As Date, ByVal p_strCal As String)

        ' Fields are set without New, so sCopieSemaine is a structure and a copy of it goes into
        ' the list.
        Dim oCopie As sCopieSemaine
        oCopie.dteDateSemaine = p_date
        oCopie.strCodeCalendrier = p_strCal

        ' Linear scan over the list; a pair is a duplicate only if both the date and the calendar
        ' code match.
        For Each oCopie2 As sCopieSemaine In tabSemaines
            If oCopie2.dteDateSemaine = oCopie.dteDateSemaine Then
                If oCopie2.strCodeCalendrier = oCopie.strCodeCalendrier Then
                    Exit Sub
                End If
            End If
        Next
        tabSemaines.Add(oCopie)
    End Sub

End Class
#End Region
