Imports System.IO
Imports CalreVo.Controls
Imports Xunit

''' <summary>
''' VSDataGridView as the calendar forms use it: a week table bound through Datasource/DataMember,
''' built with AddColumn, AddHeaderColumn and AddGroup, shown in a form under Xvfb.
''' </summary>
Public Class VSDataGridViewTests

#Region "Grille de calendrier"

    ''' <summary>The grid, with a way to press a key combination on it.</summary>
    Private Class GrilleTest
        Inherits VSDataGridView

        ''' <summary>
        ''' ProcessCmdKey is protected, so this wrapper lets tests press Ctrl+V as a command key;
        ''' its result tells whether the grid handled the keys.
        ''' </summary>
        Public Function Touche(ByVal p_eTouches As Keys) As Boolean
            Return Me.ProcessCmdKey(New Message, p_eTouches)
        End Function

        ''' <summary>Right click (down and up) at the centre of a cell.</summary>
        Public Sub Clic_Droit(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer)
            ' The rectangle covers the whole displayed cell, and its centre is the click point.
            ' Calling OnMouseDown and then OnMouseUp runs the grid's mouse handling without a real
            ' pointer.
            Dim oCase As Rectangle = Me.GetCellDisplayRectangle(p_intColonne, p_intLigne, False)
            Dim oClic As New MouseEventArgs(MouseButtons.Right, 1, oCase.X + oCase.Width \ 2, oCase.Y + oCase.Height \ 2, 0)
            Me.OnMouseDown(oClic)
            Me.OnMouseUp(oClic)
        End Sub
    End Class

    ''' <summary>
    ''' Form holding the grid of frmCalendrierUnique: Date (hidden), three header columns, then the
    ''' day columns of one resource group (Lundi with its hidden code J1, Mardi).
    ''' </summary>
    Private Class frmGrille
        Inherits Form

        Public Grille As New GrilleTest
        Public DataSet As New DataSet

        Public Sub New()
            Dim oTable As DataTable = DataSet.Tables.Add("Calendriers")
            oTable.Columns.Add("Date", GetType(Date))
            oTable.Columns.Add("Num_Sem", GetType(Integer))
            oTable.Columns.Add("Du", GetType(String))
            oTable.Columns.Add("Au", GetType(String))
            oTable.Columns.Add("J1_LIB", GetType(String))
            oTable.Columns.Add("J1", GetType(String))
            oTable.Columns.Add("J2_LIB", GetType(String))
            For intSemaine As Integer = 1 To 4
                ' Week n starts 7 × (n − 1) days after the first date, has Num_Sem n, and pairs
                ' "Jour n" with the code "JTn"; the tests depend on these values.
                oTable.Rows.Add(New Date(2024, 1, 1).AddDays(7 * (intSemaine - 1)), intSemaine, "Lun", "Dim", "Jour " & intSemaine, "JT" & intSemaine, "Nuit " & intSemaine)
            Next

            Me.Size = New Size(600, 300)
            Grille.Dock = DockStyle.Fill
            Me.Controls.Add(Grille)
            ' Datasource is set to the DataSet with DataMember naming the table, the same binding
            ' the calendar forms use.
            Grille.Datasource = DataSet
            Grille.DataMember = "Calendriers"
            Grille.AllowUserToAddRows = False
            Grille.SelectionMode = DataGridViewSelectionMode.CellSelect
            Grille.ReadOnly = False

            Dim oListe As New List(Of VSDataGridViewItemDataSource)
            oListe.Add(New VSDataGridViewItemDataSource("JT1", "Jour 1", Nothing))
            ' The columns get grid indexes in the order they are added: 0 Date, 1 Sem, 2 Du, 3 Au,
            ' 4 Lundi, 5 J1, 6 Mardi. The group number returned here is passed to the three day
            ' columns.
            Dim intGroupe As Integer = Grille.AddGroup("M1", "Machine 1")
            Grille.AddColumn("Date", "Date", eTextBoxColumnType.Date, eDataGridViewTypeSaisie.CelluleTexte, 100, True, Nothing, 0).Visible = False
            Grille.AddHeaderColumn("Sem", "Num_Sem", eTextBoxColumnType.Entier, 30)
            Grille.AddHeaderColumn("Du", "Du", eTextBoxColumnType.Texte, 40)
            Grille.AddHeaderColumn("Au", "Au", eTextBoxColumnType.Texte, 40)
            ' Lundi is a drop-down image column fed by oListe, whose only item pairs the code JT1
            ' with "Jour 1"; the hidden J1 column gets the same list.
            Grille.AddColumn("Lundi", "J1_LIB", eTextBoxColumnType.Texte, eDataGridViewTypeSaisie.ComboBoxDropDownImage, 100, False, oListe, intGroupe)
            Dim oCode As VSDataGridViewColumn = Grille.AddColumn("J1", "J1", eTextBoxColumnType.Texte, eDataGridViewTypeSaisie.CelluleTexte, 50, True, oListe, intGroupe)
            oCode.Visible = False
            ' J1 is both hidden and left out of exports, which is why the CSV header is only
            ' Sem;Du;Au;Lundi;Mardi.
            oCode.ExportVisible = False
            Grille.AddColumn("Mardi", "J2_LIB", eTextBoxColumnType.Texte, eDataGridViewTypeSaisie.CelluleTexte, 100, False, Nothing, intGroupe)
        End Sub
    End Class

#End Region

    <Fact>
    Public Sub Grille_Calendrier_Affiche_Les_Semaines_Et_Formate_Les_Entetes()
        Using oForm As frmGrille = f_Ouvrir(New frmGrille)
            Dim lstEntetes As New List(Of Integer)
            Dim lstCellules As New List(Of Integer)
            AddHandler oForm.Grille.CellHeaderFormating, Sub(ByRef s As Object, ByRef e As VSDataGridViewCellFormatEventArg) lstEntetes.Add(e.ColumnIndex)
            AddHandler oForm.Grille.CellFormating, Sub(ByRef s As Object, ByRef e As VSDataGridViewCellFormatEventArg)
                                                       lstCellules.Add(e.ColumnIndex)
                                                   End Sub
            ' Refresh followed by DoEvents makes the grid paint, which raises both formatting
            ' events.
            oForm.Grille.Refresh()
            Application.DoEvents()

            Assert.Equal(4, oForm.Grille.Rows.Count)
            Assert.Equal("Jour 2", oForm.Grille.Rows(1).Cells(4).Value)
            ' Au, the last header column at index 3, is frozen, so the header columns stay in view
            ' when the grid scrolls sideways.
            Assert.True(oForm.Grille.Columns(3).Frozen)
            ' The header columns are numbered among themselves (Sem = 0, Du = 1, Au = 2).
            Assert.Equal(New Integer() {0, 1, 2}, lstEntetes.Distinct.OrderBy(Function(i) i).ToArray)
            Assert.Contains(4, lstCellules)
            ' A drop-down column edits with the image and text cell of CalreVo.Controls.
            Assert.IsType(Of VsDataGridViewTextImageCell)(oForm.Grille.Rows(0).Cells(4))
            ' The permanent filter narrows the rows shown.
            oForm.Grille.PermanentFilter = "Num_Sem > 2"
            ' Only weeks 3 and 4 have Num_Sem > 2.
            Assert.Equal(2, oForm.Grille.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Selection_Distingue_Cellules_Lignes_Et_Colonnes()
        Using oForm As frmGrille = f_Ouvrir(New frmGrille)
            Dim oGrille As VSDataGridView = oForm.Grille
            oGrille.ClearSelection()
            ' Once ClearSelection has run, the selection type is None.
            Assert.Equal(eDataGridViewTypeSelection.None, oGrille.CurrentSelectionType)

            oGrille.Rows(0).Cells(4).Selected = True
            Assert.Equal(eDataGridViewTypeSelection.Cells, oGrille.CurrentSelectionType)
            Assert.Equal(1, oGrille.CurrentSelectionCells.Count)

            ' A cell of a header column cannot be selected.
            oGrille.Rows(0).Cells(1).Selected = True
            ' Selecting a header cell (column 1) is refused, so the count stays at 1.
            Assert.Equal(1, oGrille.CurrentSelectionCells.Count)
            Assert.False(oGrille.Rows(0).Cells(1).Selected)

            ' A row is its selectable visible cells (Lundi and Mardi).
            oGrille.RowSelectionChange(2)
            ' RowSelectionChange replaces the selection with row 2. Its cells are Lundi and Mardi
            ' only, because Date, the header columns and the hidden J1 are left out.
            Assert.Equal(eDataGridViewTypeSelection.Rows, oGrille.CurrentSelectionType)
            Assert.Equal(New Integer() {2}, oGrille.CurrentSelectionRows.Values.ToArray)
            Assert.Equal(2, oGrille.CurrentSelectionCells.Count)
            ' RowSelectionAdd keeps row 2 and adds row 3.
            oGrille.RowSelectionAdd(3)
            Assert.Equal(2, oGrille.CurrentSelectionRows.Count)

            oGrille.ClearSelection()
            ' Column 6 (Mardi) is accepted; column 5 is the hidden J1.
            oGrille.ColumnSelectionAdd(6)
            Assert.Equal(eDataGridViewTypeSelection.Columns, oGrille.CurrentSelectionType)
            Assert.Equal(New Integer() {6}, oGrille.CurrentSelectionColumns.Values.ToArray)
            ' A hidden column is never added.
            oGrille.ColumnSelectionAdd(5)
            Assert.Equal(1, oGrille.CurrentSelectionColumns.Count)

            ' SelectAllRows takes all four weeks and switches the type to Rows.
            oGrille.SelectAllRows()
            Assert.Equal(eDataGridViewTypeSelection.Rows, oGrille.CurrentSelectionType)
            Assert.Equal(4, oGrille.CurrentSelectionRows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Clic_Droit_Selectionne_La_Cellule_Et_Construit_Le_Menu()
        Using oForm As frmGrille = f_Ouvrir(New frmGrille)
            Dim oGrille As GrilleTest = oForm.Grille
            Dim oMenu As VSDataGridViewContextMenuEventArg = Nothing
            Dim lstDefaut As New List(Of String)
            ' The handler keeps the event args and the texts of the default items, then empties
            ' the menu.
            AddHandler oGrille.ContextMenuShow, Sub(s As Object, e As VSDataGridViewContextMenuEventArg)
                                                    oMenu = e
                                                    lstDefaut.AddRange(e.ContextMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
                                                    e.ContextMenu.Items.Clear()
                                                End Sub
            ' With AutomaticSelectionOnRightClick on, the right click selects the cell under the
            ' pointer; the selection is cleared first so only that cell is left.
            oGrille.AutomaticSelectionOnRightClick = True
            oGrille.ClearSelection()
            oGrille.Clic_Droit(6, 2)

            Assert.Equal(New String() {"2;6;Cell"}, New String() {oMenu.RowIndex & ";" & oMenu.ColumnIndex & ";" & oMenu.TypeElement.ToString})
            Assert.Equal(New String() {"Copier", "Coller", "Tout sélectionner"}, lstDefaut.ToArray)
            Assert.Equal(eDataGridViewTypeSelection.Cells, oGrille.CurrentSelectionType)
            ' Cell keys are written column first, then row: "6;2" is column 6, row 2, while the
            ' menu args gave row 2 and column 6.
            Assert.Equal("6;2", oGrille.CurrentSelectionCells.Keys.Single)
        End Using
    End Sub

    <Fact>
    Public Sub Copie_Garde_Les_Decalages_Et_Colle_Au_Meme_Ecart()
        Using oForm As frmGrille = f_Ouvrir(New frmGrille)
            Dim oGrille As GrilleTest = oForm.Grille
            oGrille.ClearSelection()
            oGrille.Rows(0).Cells(4).Selected = True
            oGrille.Rows(1).Cells(6).Selected = True
            oGrille.Copier()

            Dim oCopie As VsDataGridViewCopie = oGrille.GetCopieEnCours
            Assert.Equal(eDataGridViewTypeSelection.Cells, oCopie.CopyType)
            Assert.Equal(4, oCopie.OriginColumn)
            Assert.Equal(0, oCopie.OriginRow)
            ' Offsets are measured from the top-left copied cell (column 4, row 0): "Jour 1" is at
            ' 0;0, and "Nuit 2" at column 6, row 1 is at X = 2, Y = 1.
            Assert.Equal(New String() {"0;0", "2;1"}, oCopie.Select(Function(c) c.Decalage_Reference_X & ";" & c.Decalage_Reference_Y).ToArray)
            Assert.True(CType(oGrille.Rows(1), VSDataGridViewRow).Copied)

            ' Ctrl+V pastes from the top-left selected cell at the same offsets.
            oGrille.ClearSelection()
            oGrille.Rows(2).Cells(4).Selected = True
            ' The paste anchor is row 2, column 4: "Jour 1" lands there, and "Nuit 2" lands at row
            ' 3, column 6 by the same offset 2;1.
            Assert.True(oGrille.Touche(Keys.Control Or Keys.V))
            Assert.Equal("Jour 1", oGrille.Rows(2).Cells(4).Value)
            Assert.Equal("Nuit 2", oGrille.Rows(3).Cells(6).Value)

            ' When the form handles copying, the keys only raise the requests.
            Dim intDemandes As Integer = 0
            ' With AllowGridManageCopyPasteCut off, Ctrl+V only raises UserQueryPaste once, and
            ' row 3, column 4 keeps "Jour 4".
            oGrille.AllowGridManageCopyPasteCut = False
            AddHandler oGrille.UserQueryPaste, Sub(s As Object, e As EventArgs) intDemandes += 1
            oGrille.Rows(3).Cells(4).Selected = True
            oGrille.Touche(Keys.Control Or Keys.V)
            Assert.Equal(1, intDemandes)
            Assert.Equal("Jour 4", oGrille.Rows(3).Cells(4).Value)
        End Using
    End Sub

    <Fact>
    Public Sub Export_CSV_Ecrit_Les_Colonnes_Visibles_Et_Protege_Les_Separateurs()
        Using oForm As frmGrille = f_Ouvrir(New frmGrille)
            ' The value holds both the separator and quotes, so it must be protected in the CSV.
            oForm.DataSet.Tables(0).Rows(0)("J2_LIB") = "Nuit; ""longue"""
            Dim strFichier As String = Path.GetTempFileName()
            Try
                Assert.True(oForm.Grille.ExportCSV(strFichier, ";"))
                Dim astrLignes() As String = File.ReadAllLines(strFichier)
                ' One header line plus four weeks makes 5 lines; the hidden Date and J1 columns
                ' are not written.
                Assert.Equal(5, astrLignes.Length)
                Assert.Equal("Sem;Du;Au;Lundi;Mardi", astrLignes(0))
                ' The field is wrapped in quotes and each inner quote is doubled: Nuit; "longue"
                ' becomes "Nuit; ""longue""".
                Assert.Equal("1;Lun;Dim;Jour 1;""Nuit; """"longue""""""", astrLignes(1))
                Assert.Equal("4;Lun;Dim;Jour 4;Nuit 4", astrLignes(4))
            Finally
                File.Delete(strFichier)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Impression_Passe_A_La_Page_Suivante_A_Chaque_Rupture()
        ' The page is an 850 × 1100 bitmap, and 50-pixel margins leave 750 × 1000 for the grid.
        Using oForm As frmGrille = f_Ouvrir(New frmGrille), oImage As New Bitmap(850, 1100), oGraphique As Graphics = Graphics.FromImage(oImage)
            Dim oMarges As New Rectangle(50, 50, 750, 1000)
            Dim intPages As Integer = 0
            Dim oPage As Printing.PrintPageEventArgs
            ' PrintPage is called until HasMorePages is False. The cap of 10 makes a print that
            ' never ends fail the page count instead of hanging the test.
            Do
                oPage = New Printing.PrintPageEventArgs(oGraphique, oMarges, New Rectangle(0, 0, 850, 1100), Nothing)
                oForm.Grille.PrintPage(oPage, 1)
                intPages += 1
            Loop While oPage.HasMorePages AndAlso intPages < 10
            Assert.Equal(1, intPages)

            ' A page break at each new week number, with its sub-total.
            oForm.Grille.BreakMappingName = "Num_Sem"
            ' Each week has its own Num_Sem, so with a break on that field every week gets its own
            ' page: 4 pages.
            oForm.Grille.BreakSumPrinted = True
            intPages = 0
            Do
                oPage = New Printing.PrintPageEventArgs(oGraphique, oMarges, New Rectangle(0, 0, 850, 1100), Nothing)
                oForm.Grille.PrintPage(oPage, 1)
                intPages += 1
            Loop While oPage.HasMorePages AndAlso intPages < 10
            Assert.Equal(4, intPages)
            ' The visible widths add up to 30 + 40 + 40 + 100 + 100 = 310; the hidden Date and J1
            ' columns are not counted.
            Assert.True(oForm.Grille.AllColumnsWidth >= 30 + 40 + 40 + 100 + 100)
        End Using
    End Sub

    <Fact>
    Public Sub Export_OpenXML_Ecrit_Un_Classeur_Type()
        Using oForm As frmGrille = f_Ouvrir(New frmGrille)
            oForm.Grille.Title = "Calendrier 2024"
            ' A new Guid name keeps the file from clashing with files left by other runs.
            Dim strFichier As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".xlsx")
            Try
                Assert.True(oForm.Grille.ExportOpenXML(strFichier))
                Using oDocument = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(strFichier, False)
                    Dim oFeuille = oDocument.WorkbookPart.WorksheetParts.First.Worksheet
                    Dim lstLignes = oFeuille.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Row).ToList
                    ' Title, blank line, headers, four weeks.
                    Assert.Equal(6, lstLignes.Count)
                    ' In the Row elements, index 0 is the title, 1 the headers and 2 the first
                    ' week; InnerText joins the texts of a row's cells.
                    Assert.Equal("Calendrier 2024", lstLignes(0).InnerText)
                    Assert.Equal("SemDuAuLundiMardi", lstLignes(1).InnerText)
                    Dim oSemaine = lstLignes(2).Elements(Of DocumentFormat.OpenXml.Spreadsheet.Cell).First
                    ' Num_Sem is an integer column, so it is written as a Number cell holding "1",
                    ' not as text.
                    Assert.Equal(DocumentFormat.OpenXml.Spreadsheet.CellValues.Number, oSemaine.DataType.Value)
                    Assert.Equal("1", oSemaine.CellValue.Text)
                End Using
            Finally
                File.Delete(strFichier)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Export_Arrete_Quand_ProcessingStep_Annule()
        Using oForm As frmGrille = f_Ouvrir(New frmGrille)
            ' The handler cancels at the first ProcessingStep; both exports must then return False
            ' and leave no file at the path.
            AddHandler oForm.Grille.ProcessingStep, Sub(s As Object, ByRef e As VSProcessingStepEventArgs) e.Cancel = True
            Dim strFichier As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".xlsx")
            Assert.False(oForm.Grille.ExportOpenXML(strFichier))
            Assert.False(File.Exists(strFichier))
            Assert.False(oForm.Grille.ExportCSV(strFichier, ";"))
            Assert.False(File.Exists(strFichier))
        End Using
    End Sub

End Class
