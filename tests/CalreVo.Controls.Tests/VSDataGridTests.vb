Imports System.IO
Imports CalreVo.Controls
Imports Xunit

''' <summary>
''' VSDataGrid with its filter bar, as the picker and list forms build them: a DataView bound to
''' the grid, one VSDataGridTextBoxColumn per field in a table style, the filter bar tied to the
''' grid.
''' </summary>
Public Class VSDataGridTests

#Region "Liste"

    ''' <summary>
    ''' Every test that needs the list opens a new instance through f_Ouvrir, so column formats,
    ''' filter texts and selections set by one test never reach another.
    ''' </summary>
    Private Class frmListe
        Inherits Form

        Public Grille As New VSDataGrid
        Public Barre As New VSDataGridFilterBar
        Public Vue As DataView
        ''' <summary>
        ''' Colonnes(4) holds five entries, 0 to 4, in the same order as the DataTable fields, so
        ''' the tests use one index for both: 2 is QTE, 3 is DEBUT and 4 is ACTIF.
        ''' </summary>
        Public Colonnes(4) As VSDataGridTextBoxColumn

        Public Sub New()
            Dim oTable As New DataTable("RESSOURCE")
            oTable.Columns.Add("COD", GetType(String))
            oTable.Columns.Add("LIB", GetType(String))
            oTable.Columns.Add("QTE", GetType(Double))
            oTable.Columns.Add("DEBUT", GetType(Date))
            oTable.Columns.Add("ACTIF", GetType(Boolean))
            ' The three rows give known values to the assertions: P02 holds quoted text, a zero
            ' quantity and the date that Colonnes_Formatent_Nombres_Zeros_Et_Dates sets as
            ' MinDate, while P01 and T01 are active and have non-zero quantities.
            oTable.Rows.Add("P01", "Presse", 1234.5, New Date(2024, 1, 2, 8, 0, 0), True)
            oTable.Rows.Add("P02", "Presse 'lourde'", 0.0, New Date(1899, 12, 31), False)
            oTable.Rows.Add("T01", "Tour", 10.0, New Date(2024, 1, 3), True)
            Vue = New DataView(oTable)

            Me.Size = New Size(600, 300)
            Grille.Dock = DockStyle.Fill
            Barre.Dock = DockStyle.Top
            ' The Fill grid is added before the Top bar, so the bar takes its strip first and the
            ' grid fills what is left; in the other order the grid would lie under the bar.
            Me.Controls.Add(Grille)
            Me.Controls.Add(Barre)

            Dim oStyle As New DataGridTableStyle With {.MappingName = "RESSOURCE", .RowHeadersVisible = False}
            For intColonne As Integer = 0 To 4
                Colonnes(intColonne) = New VSDataGridTextBoxColumn(intColonne)
                ' MappingName has to equal the DataTable column name for the style to bind to it;
                ' HeaderText repeats the name, and the CSV export checks it as
                ' COD;LIB;QTE;DEBUT;ACTIF.
                Colonnes(intColonne).MappingName = oTable.Columns(intColonne).ColumnName
                Colonnes(intColonne).HeaderText = oTable.Columns(intColonne).ColumnName
            Next
            ' The column type decides how a filter text and an exported value are read; COD and
            ' LIB keep the default and get text conditions (IN, LIKE, <>) in the filter tests.
            Colonnes(2).ColumnType = eTextBoxColumnType.ColumnNbr
            Colonnes(3).ColumnType = eTextBoxColumnType.ColDate
            Colonnes(4).ColumnType = eTextBoxColumnType.CaseACocher
            oStyle.GridColumnStyles.AddRange(Colonnes)
            ' The style's MappingName "RESSOURCE" equals the DataTable name, which is how the grid
            ' matches this style to the bound DataView.
            Grille.TableStyles.Add(oStyle)
            Grille.DataSource = Vue
            Barre.DataGrid = Grille
            ' With KeySensitive on, the first test expects FilterChanged right after each change
            ' of a box's Text, with no key press or validation.
            Barre.KeySensitive = True
            Barre.BuildFilter()
        End Sub
    End Class

#End Region

    <Fact>
    Public Sub Barre_De_Filtre_Filtre_La_Liste_Pendant_La_Saisie()
        Using oForm As frmListe = f_Ouvrir(New frmListe)
            Dim intChangements As Integer = 0
            ' The handler applies Filter to the DataView only when SyntaxError is False, so an
            ' unreadable entry leaves the last valid row filter in place; intChangements counts
            ' the raises.
            AddHandler oForm.Barre.FilterChanged, Sub()
                                                      intChangements += 1
                                                      If Not oForm.Barre.SyntaxError Then oForm.Vue.RowFilter = oForm.Barre.Filter
                                                  End Sub
            ' The boxes are sorted by their Tag read as an integer, so lstBoites(i) is the box of
            ' column i whatever order Controls keeps them in.
            Dim lstBoites As List(Of TextBox) = oForm.Barre.Controls.OfType(Of TextBox).OrderBy(Function(b) CInt(b.Tag)).ToList
            Assert.Equal(5, lstBoites.Count)

            ' "pre" in the LIB box becomes a prefix LIKE; "Presse" and "Presse 'lourde'" match and
            ' "Tour" does not, so the view keeps 2 of the 3 rows.
            lstBoites(1).Text = "pre"
            Assert.Equal(1, intChangements)
            Assert.Equal("[LIB] LIKE 'pre*'", oForm.Barre.Filter)
            Assert.Equal(2, oForm.Vue.Count)

            ' "beaucoup" cannot be read as a number for QTE, so SyntaxError is raised and Filter
            ' still holds the LIB condition from before.
            lstBoites(2).Text = "beaucoup"
            Assert.True(oForm.Barre.SyntaxError)
            Assert.Equal("[LIB] LIKE 'pre*'", oForm.Barre.Filter)

            ' Of the three rows, only P01 (1234.5) has QTE over 100, so the view keeps one row;
            ' FilterText(2) gives back the text exactly as it was typed.
            lstBoites(2).Text = ">100"
            Assert.False(oForm.Barre.SyntaxError)
            Assert.Equal(1, oForm.Vue.Count)
            Assert.Equal(">100", oForm.Barre.FilterText(2))
        End Using
    End Sub

    <Fact>
    Public Sub Filtres_Selon_Le_Type_De_Colonne()
        Using oForm As frmListe = f_Ouvrir(New frmListe)
            Dim oBarre As VSDataGridFilterBar = oForm.Barre
            Dim lstCas As New List(Of String())
            ' Each case holds a column index, the typed text and the expected filter; a semicolon
            ' list becomes IN, a quote inside a LIKE pattern is doubled, and "oui" on the check
            ' box column becomes True.
            lstCas.Add(New String() {"0", "P01;T01", "[COD] IN ('P01', 'T01')"})
            lstCas.Add(New String() {"1", "l'o*", "[LIB] LIKE 'l''o*'"})
            lstCas.Add(New String() {"1", "<>Tour", "[LIB] <> 'Tour'"})
            ' "1,5" with a comma comes out as 1.5, with the point that DataView expressions use.
            lstCas.Add(New String() {"2", ">= 1,5", "[QTE] >= 1.5"})
            ' A date on its own becomes a one-day range, from its midnight up to the next
            ' midnight; the day-first text 02/01/2024 is written month first as #01/02/2024#. With
            ' <= only the upper bound "< next day" is kept, and a date with a time gives an
            ' equality.
            lstCas.Add(New String() {"3", "02/01/2024", "([DEBUT] >= #01/02/2024 00:00:00# AND [DEBUT] < #01/03/2024 00:00:00#)"})
            lstCas.Add(New String() {"3", "<=02/01/2024", "[DEBUT] < #01/03/2024 00:00:00#"})
            lstCas.Add(New String() {"3", "02/01/2024 08:00", "[DEBUT] = #01/02/2024 08:00:00#"})
            lstCas.Add(New String() {"4", "oui", "[ACTIF] = True"})
            For Each astrCas As String() In lstCas
                For intColonne As Integer = 0 To 4
                    ' All five boxes are emptied before each case, so Filter shows only that
                    ' case's condition.
                    oBarre.SetFilterText(intColonne, "")
                Next
                oBarre.SetFilterText(CInt(astrCas(0)), astrCas(1))
                Assert.False(oBarre.SyntaxError, astrCas(1))
                Assert.Equal(astrCas(2), oBarre.Filter)
            Next
            ' Texts that cannot be read for the column.
            For Each astrCas As String() In New String()() {New String() {"2", "abc"}, New String() {"3", "31/02/2024"}, New String() {"4", "peut-être"}, New String() {"2", ">"}}
                ' Each text here must set SyntaxError: "abc" is not a number, 31/02/2024 is not a
                ' real day, "peut-être" is neither yes nor no, and ">" has an operator without a
                ' value. The box is emptied again before the next case.
                oBarre.SetFilterText(CInt(astrCas(0)), astrCas(1))
                Assert.True(oBarre.SyntaxError, astrCas(1))
                oBarre.SetFilterText(CInt(astrCas(0)), "")
            Next
            ' The expressions of the first and last cases are applied together on the DataView:
            ' P01 and T01 are both active, so the generated syntax is accepted and 2 rows remain.
            oForm.Vue.RowFilter = "[COD] IN ('P01', 'T01') AND [ACTIF] = True"
            Assert.Equal(2, oForm.Vue.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Boite_De_Filtre_Ecrit_Le_Filtre_SQL_Des_Listes()
        Using oBoite As New VSFilterTextBox
            ' As the parametrable list builds its SQL criteria.
            oBoite.DefaultOperatorIsEqual = True
            ' With EngineSQL and DefaultOperatorIsEqual on, plain text gives "=", "*" becomes the
            ' SQL wildcard "%" inside LIKE, ids stay unquoted in IN, "OUI" becomes 1, and dates
            ' are written as ISO text.
            oBoite.Engine = eFilterTextBoxEngine.EngineSQL
            Dim lstCas As New List(Of Object())
            lstCas.Add(New Object() {"COD_RESSOURCE", eFilterTextBoxColumnType.ColumnString, "P01", "COD_RESSOURCE = 'P01'"})
            lstCas.Add(New Object() {"COD_RESSOURCE", eFilterTextBoxColumnType.ColumnString, "P*", "COD_RESSOURCE LIKE 'P%'"})
            lstCas.Add(New Object() {"ID_TIERS", eFilterTextBoxColumnType.ColumnId, "12;15", "ID_TIERS IN (12, 15)"})
            lstCas.Add(New Object() {"FLAG", eFilterTextBoxColumnType.ColumnBoolean, "OUI", "FLAG = 1"})
            ' ">1:30" on a time column is compared as 1 × 60 + 30 = 90.
            lstCas.Add(New Object() {"DUREE", eFilterTextBoxColumnType.ColumnTime, ">1:30", "DUREE > 90"})
            lstCas.Add(New Object() {"DATE_DEBUT", eFilterTextBoxColumnType.ColumnDate, "02/01/2024", "(DATE_DEBUT >= '2024-01-02T00:00:00' AND DATE_DEBUT < '2024-01-03T00:00:00')"})
            For Each aoCas As Object() In lstCas
                oBoite.ColumnName = CStr(aoCas(0))
                oBoite.ColumnType = CType(aoCas(1), eFilterTextBoxColumnType)
                oBoite.BoxText = CStr(aoCas(2))
                Assert.True(oBoite.BuildFilter(), CStr(aoCas(2)))
                Assert.Equal(CStr(aoCas(3)), oBoite.Filter)
            Next
            ' SQLDateFormat changes only how the literal is written: the same day becomes
            ' '20240102'. ColumnName is still DATE_DEBUT, left from the last case of the loop.
            oBoite.SQLDateFormat = "yyyyMMdd"
            oBoite.BoxText = ">=02/01/2024"
            Assert.True(oBoite.BuildFilter())
            Assert.Equal("DATE_DEBUT >= '20240102'", oBoite.Filter)
            oBoite.ColumnType = eFilterTextBoxColumnType.ColumnNbr
            oBoite.BoxText = "douze"
            ' "douze" cannot be read as a number, so BuildFilter returns False and Filter is
            ' emptied instead of keeping the earlier date condition.
            Assert.False(oBoite.BuildFilter())
            Assert.Equal("", oBoite.Filter)
        End Using
    End Sub

    <Fact>
    Public Sub Colonnes_Formatent_Nombres_Zeros_Et_Dates()
        Using oForm As frmListe = f_Ouvrir(New frmListe)
            ' QTE is exported with thousands separators, two decimals and the unit "kg", and a
            ' zero is left blank.
            With oForm.Colonnes(2)
                .ThousandsVisible = True
                .DecimalDigits = 2
                .RightUnit = "kg"
                .ZeroValue = eTextBoxZero.NonAffiche
            End With
            ' P02's date equals MinDate; the expected empty field shows that a date not after
            ' MinDate is hidden.
            oForm.Colonnes(3).MinDate = #12/31/1899#
            Dim strFichier As String = Path.GetTempFileName()
            Try
                Assert.True(oForm.Grille.ExportCSV(strFichier, ";"))
                Dim astrLignes() As String = File.ReadAllLines(strFichier)
                ' The separators are read from the current culture so the expected text holds
                ' under any culture; with a space and a comma, 1234.5 is written "1 234,50 kg".
                Dim strMillier As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
                Dim strDecimale As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Assert.Equal("COD;LIB;QTE;DEBUT;ACTIF", astrLignes(0))
                ' DEBUT is written as a day-first date with no time even though P01 holds 08:00,
                ' and the ticked ACTIF box is written as X.
                Assert.Equal("P01;Presse;1" & strMillier & "234" & strDecimale & "50 kg;02/01/2024;X", astrLignes(1))
                ' Zero hidden, date not after MinDate hidden, unchecked box empty.
                Assert.Equal("P02;Presse 'lourde';;;", astrLignes(2))
                oForm.Colonnes(2).ZeroValue = eTextBoxZero.Affiche
                oForm.Grille.ExportColumnHeaders = False
                Assert.True(oForm.Grille.ExportCSV(strFichier, ";"))
                Assert.Equal("P02;Presse 'lourde';0" & strDecimale & "00 kg;;", File.ReadAllLines(strFichier)(1))
            Finally
                ' Finally removes the temporary file even when an assertion fails.
                File.Delete(strFichier)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Selection_De_Lignes_Et_Parcours()
        Using oForm As frmListe = f_Ouvrir(New frmListe)
            Dim oGrille As VSDataGrid = oForm.Grille
            Dim lstLignesDessinees As New List(Of Integer)
            ' The CellFormat handler records every row drawn in LIB and calls SetRowBrushes, the
            ' way the list forms colour their selected rows.
            AddHandler oForm.Colonnes(1).CellFormat, Sub(s As Object, e As VSFormatCellEventArgs)
                                                         lstLignesDessinees.Add(e.Row)
                                                         oGrille.SetRowBrushes(e)
                                                     End Sub
            Dim intChangements As Integer = 0
            AddHandler oGrille.SelectionChanged, Sub(s As Object, e As EventArgs) intChangements += 1
            oGrille.RowSelectionEnabled = True
            oGrille.RowSelectionBackColor = Color.LightBlue
            ' Selecting row 2 and then row 0 raises SelectionChanged twice and keeps both rows, so
            ' Select adds to the selection rather than replacing it.
            oGrille.Select(2)
            oGrille.Select(0)
            Assert.Equal(2, intChangements)
            Assert.Equal(2, oGrille.GetSelection_Count)
            Assert.Equal(0, oGrille.GetSelection_FirstRowIndex)
            ' The selection is walked in row order: after 0 comes 2, after 2 the result is -1, and
            ' before 2 comes 0; row 1 is skipped because it was never selected.
            Assert.Equal(2, oGrille.GetSelection_NextRowIndex(0))
            Assert.Equal(-1, oGrille.GetSelection_NextRowIndex(2))
            Assert.Equal(0, oGrille.GetSelection_PrevRowIndex(2))
            Assert.Equal(2, oGrille.GetSelection_LastRowIndex)

            ' The second argument is the row: row 2 is selected, so its back brush becomes a
            ' SolidBrush of RowSelectionBackColor, while row 1 keeps the same White brush it was
            ' given.
            Dim oSelectionnee As New VSFormatCellEventArgs(1, 2, Brushes.White, Brushes.Black)
            oGrille.SetRowBrushes(oSelectionnee)
            Assert.Equal(Color.LightBlue, CType(oSelectionnee.BackBrush, SolidBrush).Color)
            Dim oAutre As New VSFormatCellEventArgs(1, 1, Brushes.White, Brushes.Black)
            oGrille.SetRowBrushes(oAutre)
            Assert.Same(Brushes.White, oAutre.BackBrush)

            ' Refresh followed by DoEvents lets the painting run, so CellFormat fires for all
            ' three rows.
            oGrille.Refresh()
            Application.DoEvents()
            Assert.Equal(New Integer() {0, 1, 2}, lstLignesDessinees.Distinct.OrderBy(Function(i) i).ToArray)

            ' UnSelectAllRows raises SelectionChanged a third time; when nothing is selected,
            ' FirstRowIndex is -1.
            oGrille.UnSelectAllRows()
            Assert.Equal(3, intChangements)
            Assert.Equal(0, oGrille.GetSelection_Count)
            Assert.Equal(-1, oGrille.GetSelection_FirstRowIndex)
        End Using
    End Sub

End Class
