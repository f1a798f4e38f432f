Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' Contents of a grid (VSDataGrid or VSDataGridView) as they are exported or printed: the titles,
''' the exported columns, and for each row the values and the texts shown. It writes the CSV file,
''' fills a spreadsheet through Excel automation, writes an OpenXML (.xlsx) file, and prints the
''' table page by page with page breaks, sub-totals and a grand total.
''' </summary>
Friend Class VSGrilleTableau

#Region "Types"

    Friend Class Colonne
        Public Entete As String = String.Empty
        Public Nom As String = String.Empty
        Public Largeur As Integer = 100
        Public Alignement As StringAlignment = StringAlignment.Near
        ''' <summary>Numbers are summed in the totals and written as numbers.</summary>
        Public Numerique As Boolean = False
        ''' <summary>Dates are written as dates; with hours when AvecHeure.</summary>
        Public EstDate As Boolean = False
        Public AvecHeure As Boolean = False
        ''' <summary>Number format of the spreadsheet cells, empty for the default.</summary>
        Public FormatTableur As String = String.Empty
    End Class

#End Region

#Region "Variables"

    Public Titre As String = String.Empty
    Public SousTitre As String = String.Empty
    Public Colonnes As New List(Of Colonne)
    Public Valeurs As New List(Of Object())
    Public Textes As New List(Of String())
    Public AvecEntetes As Boolean = True

    ''' <summary>Step callback: percentage and text; returns True to stop the export.</summary>
    Public Progression As Func(Of Integer, String, Boolean)
    Public MessageDebut As String = "Ouverture du tableur"
    Public MessageLignes As String = "Transfert des lignes #1 à #2"
    Public MessageEcriture As String = "Enregistrement du fichier"

    ''' <summary>Printing: column whose change of value starts a new page (empty: none).</summary>
    Public Rupture As String = String.Empty
    Public SousTotal As Boolean = False
    Public TexteSousTotal As String = String.Empty
    Public Total As Boolean = False
    Public TexteTotal As String = String.Empty

    Private Const NB_LIGNES_ETAPE As Integer = 50

#End Region

#Region "CSV"

    ''' <summary>
    ''' The table as CSV text: the header line, then one line per row. A field holding the
    ''' separator, a quote or a line break is quoted, its quotes doubled.
    ''' </summary>
    Public Function f_Texte_CSV(ByVal p_strSeparateur As String) As String
        Dim oTexte As New System.Text.StringBuilder
        If AvecEntetes Then
            oTexte.Append(f_Ligne_CSV(Colonnes.ConvertAll(Function(c As Colonne) c.Entete).ToArray, p_strSeparateur)).Append(vbCrLf)
        End If
        For intLigne As Integer = 0 To Textes.Count - 1
            If f_Etape_Lignes(intLigne) Then Return Nothing
            oTexte.Append(f_Ligne_CSV(Textes(intLigne), p_strSeparateur)).Append(vbCrLf)
        Next
        Return oTexte.ToString
    End Function

    ''' <summary>Writes the CSV file; False when the export was stopped.</summary>
    Public Function ExporterCSV(ByVal p_strFichier As String, ByVal p_strSeparateur As String) As Boolean
        Dim strTexte As String = f_Texte_CSV(p_strSeparateur)
        If strTexte Is Nothing Then Return False
        If f_Etape(100, MessageEcriture) Then Return False
        File.WriteAllText(p_strFichier, strTexte, System.Text.Encoding.UTF8)
        Return True
    End Function

    Private Shared Function f_Ligne_CSV(ByVal p_astrChamps() As String, ByVal p_strSeparateur As String) As String
        Dim astrChamps(p_astrChamps.Length - 1) As String
        For intChamp As Integer = 0 To p_astrChamps.Length - 1
            Dim strChamp As String = If(p_astrChamps(intChamp), String.Empty)
            If strChamp.Contains(p_strSeparateur) OrElse strChamp.Contains("""") OrElse strChamp.Contains(vbCr) OrElse strChamp.Contains(vbLf) Then
                strChamp = """" & strChamp.Replace("""", """""") & """"
            End If
            astrChamps(intChamp) = strChamp
        Next
        Return String.Join(p_strSeparateur, astrChamps)
    End Function

#End Region

#Region "Tableur"

    ''' <summary>
    ''' Opens the table in the program the system gives CSV files to (OpenOffice Calc), through a
    ''' temporary file.
    ''' </summary>
    Public Function ExporterOpenOffice() As Boolean
        Dim strFichier As String = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) & ".csv")
        If Not ExporterCSV(strFichier, ";") Then Return False
        Process.Start(New ProcessStartInfo(strFichier) With {.UseShellExecute = True})
        Return True
    End Function

    ''' <summary>
    ''' Fills a new workbook of the spreadsheet program (Excel automation) and shows it: the titles,
    ''' the headers, then the values.
    ''' </summary>
    Public Function ExporterExcel() As Boolean
        If f_Etape(0, MessageDebut) Then Return False
        Dim oExcel As Object = CreateObject("Excel.Application")
        oExcel.ScreenUpdating = False
        Dim oClasseur As Object = oExcel.Workbooks.Add
        Dim oFeuille As Object = oClasseur.Worksheets(1)

        Dim intLigneFeuille As Integer = 1
        For Each strTitre As String In New String() {Titre, SousTitre}
            If Not String.IsNullOrEmpty(strTitre) Then
                oFeuille.Cells(intLigneFeuille, 1).Value = strTitre
                intLigneFeuille += 1
            End If
        Next
        If intLigneFeuille > 1 Then intLigneFeuille += 1
        If AvecEntetes Then
            For intColonne As Integer = 0 To Colonnes.Count - 1
                oFeuille.Cells(intLigneFeuille, intColonne + 1).Value = Colonnes(intColonne).Entete
            Next
            intLigneFeuille += 1
        End If

        For intLigne As Integer = 0 To Valeurs.Count - 1
            If f_Etape_Lignes(intLigne) Then
                oExcel.ScreenUpdating = True
                oExcel.Visible = True
                Return False
            End If
            For intColonne As Integer = 0 To Colonnes.Count - 1
                Dim oValeur As Object = f_Valeur_Tableur(intLigne, intColonne)
                If oValeur Is Nothing Then Continue For
                oFeuille.Cells(intLigneFeuille, intColonne + 1).Value = oValeur
                If Colonnes(intColonne).FormatTableur.Length > 0 Then oFeuille.Cells(intLigneFeuille, intColonne + 1).NumberFormat = Colonnes(intColonne).FormatTableur
            Next
            intLigneFeuille += 1
        Next

        For intColonne As Integer = 1 To Colonnes.Count
            oFeuille.Cells(1, intColonne).EntireColumn.AutoFit()
        Next
        oExcel.ScreenUpdating = True
        oExcel.Visible = True
        f_Etape(100, MessageEcriture)
        Return True
    End Function

    ''' <summary>
    ''' Writes the table to an OpenXML workbook (.xlsx), numbers and dates typed, headers in bold.
    ''' False when the export was stopped.
    ''' </summary>
    Public Function ExporterOpenXML(ByVal p_strFichier As String) As Boolean
        If f_Etape(0, MessageDebut) Then Return False
        Using oDocument As SpreadsheetDocument = SpreadsheetDocument.Create(p_strFichier, SpreadsheetDocumentType.Workbook)
            Dim oClasseur As WorkbookPart = oDocument.AddWorkbookPart()
            oClasseur.Workbook = New Workbook()
            Dim oStyles As WorkbookStylesPart = oClasseur.AddNewPart(Of WorkbookStylesPart)()
            oStyles.Stylesheet = f_Feuille_Styles()
            Dim oFeuillePart As WorksheetPart = oClasseur.AddNewPart(Of WorksheetPart)()
            Dim oDonnees As New SheetData()
            oFeuillePart.Worksheet = New Worksheet(oDonnees)

            Dim intLigneFeuille As UInteger = 1
            For Each strTitre As String In New String() {Titre, SousTitre}
                If Not String.IsNullOrEmpty(strTitre) Then
                    oDonnees.Append(New Row(f_Cellule_Texte(strTitre, 0)) With {.RowIndex = intLigneFeuille})
                    intLigneFeuille += 1UI
                End If
            Next
            If intLigneFeuille > 1UI Then intLigneFeuille += 1UI
            If AvecEntetes Then
                Dim oEntete As New Row() With {.RowIndex = intLigneFeuille}
                For Each oColonne As Colonne In Colonnes
                    oEntete.Append(f_Cellule_Texte(oColonne.Entete, 3))
                Next
                oDonnees.Append(oEntete)
                intLigneFeuille += 1UI
            End If

            For intLigne As Integer = 0 To Valeurs.Count - 1
                If f_Etape_Lignes(intLigne) Then Return False
                Dim oLigne As New Row() With {.RowIndex = intLigneFeuille}
                For intColonne As Integer = 0 To Colonnes.Count - 1
                    oLigne.Append(f_Cellule(intLigne, intColonne))
                Next
                oDonnees.Append(oLigne)
                intLigneFeuille += 1UI
            Next

            If f_Etape(100, MessageEcriture) Then Return False
            Dim oFeuilles As Sheets = oClasseur.Workbook.AppendChild(New Sheets())
            oFeuilles.Append(New Sheet() With {.Id = oClasseur.GetIdOfPart(oFeuillePart), .SheetId = 1UI, .Name = "Export"})
            oClasseur.Workbook.Save()
        End Using
        Return True
    End Function

    ''' <summary>Value written to the spreadsheet: numbers and dates typed, the shown text otherwise.</summary>
    Private Function f_Valeur_Tableur(ByVal p_intLigne As Integer, ByVal p_intColonne As Integer) As Object
        Dim oValeur As Object = Valeurs(p_intLigne)(p_intColonne)
        If oValeur Is Nothing OrElse IsDBNull(oValeur) Then Return Nothing
        If Colonnes(p_intColonne).Numerique AndAlso IsNumeric(oValeur) Then Return CDbl(oValeur)
        If Colonnes(p_intColonne).EstDate AndAlso TypeOf oValeur Is Date Then Return oValeur
        Return Textes(p_intLigne)(p_intColonne)
    End Function

    Private Function f_Cellule(ByVal p_intLigne As Integer, ByVal p_intColonne As Integer) As Cell
        Dim oValeur As Object = f_Valeur_Tableur(p_intLigne, p_intColonne)
        If oValeur Is Nothing Then Return New Cell()
        If TypeOf oValeur Is Double Then
            Return New Cell() With {.DataType = CellValues.Number, .CellValue = New CellValue(CDbl(oValeur).ToString(Globalization.CultureInfo.InvariantCulture))}
        ElseIf TypeOf oValeur Is Date Then
            Dim oCellule As New Cell() With {.CellValue = New CellValue(CDate(oValeur).ToOADate().ToString(Globalization.CultureInfo.InvariantCulture))}
            oCellule.StyleIndex = If(Colonnes(p_intColonne).AvecHeure, 2UI, 1UI)
            Return oCellule
        End If
        Return f_Cellule_Texte(CStr(oValeur), 0)
    End Function

    Private Shared Function f_Cellule_Texte(ByVal p_strTexte As String, ByVal p_intStyle As UInteger) As Cell
        Dim oCellule As New Cell() With {.DataType = CellValues.InlineString}
        oCellule.InlineString = New InlineString(New Text(If(p_strTexte, String.Empty)))
        If p_intStyle > 0UI Then oCellule.StyleIndex = p_intStyle
        Return oCellule
    End Function

    ''' <summary>Styles: 0 default, 1 date, 2 date and hour, 3 bold (headers).</summary>
    Private Shared Function f_Feuille_Styles() As Stylesheet
        Dim oPolices As New Fonts(New Font(), New Font(New Bold()))
        Dim oRemplissages As New Fills(New Fill(New PatternFill() With {.PatternType = PatternValues.None}), New Fill(New PatternFill() With {.PatternType = PatternValues.Gray125}))
        Dim oBordures As New Borders(New Border())
        Dim oFormats As New CellFormats(New CellFormat(), _
                                        New CellFormat() With {.NumberFormatId = 14UI, .ApplyNumberFormat = True}, _
                                        New CellFormat() With {.NumberFormatId = 22UI, .ApplyNumberFormat = True}, _
                                        New CellFormat() With {.FontId = 1UI, .ApplyFont = True})
        Return New Stylesheet(oPolices, oRemplissages, oBordures, oFormats)
    End Function

#End Region

#Region "Progression"

    ''' <summary>Reports a step; True when the caller asked to stop.</summary>
    Private Function f_Etape(ByVal p_intPourcent As Integer, ByVal p_strTexte As String) As Boolean
        If Progression Is Nothing Then Return False
        Return Progression(p_intPourcent, p_strTexte)
    End Function

    ''' <summary>Reports every block of rows (#1 and #2 are its first and last row numbers).</summary>
    Private Function f_Etape_Lignes(ByVal p_intLigne As Integer) As Boolean
        If p_intLigne Mod NB_LIGNES_ETAPE <> 0 Then Return False
        Dim intDerniere As Integer = System.Math.Min(p_intLigne + NB_LIGNES_ETAPE, Valeurs.Count)
        Dim intPourcent As Integer = If(Valeurs.Count = 0, 100, CInt(p_intLigne * 100L \ Valeurs.Count))
        Return f_Etape(intPourcent, MessageLignes.Replace("#1", CStr(p_intLigne + 1)).Replace("#2", CStr(intDerniere)))
    End Function

#End Region

End Class
