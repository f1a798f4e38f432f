Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Threading
Imports Xunit
Imports CalreVo.Kernel

''' <summary>The load exports of frmHistogrammeCharge: CSV writer and .xlsx workbook.</summary>
Public Class ExportTests

    <Fact>
    Public Sub Csv_met_entre_guillemets_les_valeurs_qui_contiennent_le_separateur()
        ' The thread culture is saved so the Finally block can put it back for whatever runs next
        ' on this thread.
        Dim oCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim strFichier As String = Path.Combine(Path.GetTempPath(), "kernel_tests_export.csv")

        Try
            ' Under fr-FR the decimal mark is a comma and dates are day/month, which is why the
            ' expected text holds "3,50" and "04/03/2024".
            Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
            ' Both separators are run because "3,50" contains a comma. It is quoted when "," is
            ' the separator and left bare with ";".
            For Each strSeparateur As String In {";", ","}
                Dim oWriter As New claCsvStreamWriter(strFichier, strSeparateur)
                oWriter.AddValue("G1")
                ' This value holds both a quote and ";". It is quoted in both runs, with its inner
                ' quotes doubled.
                oWriter.AddValue("Presse ""A"";B")
                oWriter.AddValue(3.5, "0.00")
                oWriter.AddValue(#3/4/2024#)
                oWriter.NewLine()
                ' The embedded line break makes this value quoted. Nothing then writes an empty
                ' field, which leaves a trailing separator before the CrLf.
                oWriter.AddValue("deux" & vbCrLf & "lignes")
                oWriter.AddValue(Nothing)
                oWriter.NewLine()
                oWriter.Close()

                If strSeparateur = ";" Then
                    Assert.Equal("G1;""Presse """"A"""";B"";3,50;04/03/2024" & vbCrLf & """deux" & vbCrLf & "lignes"";" & vbCrLf, File.ReadAllText(strFichier))
                Else
                    Assert.Equal("G1,""Presse """"A"""";B"",""3,50"",04/03/2024" & vbCrLf & """deux" & vbCrLf & "lignes""," & vbCrLf, File.ReadAllText(strFichier))
                End If
            Next
        Finally
            Thread.CurrentThread.CurrentCulture = oCulture
            File.Delete(strFichier)
        End Try
    End Sub

    <Fact>
    Public Sub Xlsx_ecrit_un_classeur_avec_valeurs_fusion_formats_et_bordures()
        Dim strDossier As String = Path.GetTempPath()
        Dim strFichier As String = Path.Combine(strDossier, "kernel_tests_charge.xlsx")
        Dim oExport As New claExportExcelXlsx

        ' The calls of Exporter_Excel_Xlsx (frmHistogrammeCharge).
        oExport.Repertoire = strDossier
        oExport.Nouveau("kernel_tests_charge.xlsx", "Export de la charge")
        ' Arguments are column then row: this call writes the title over columns 1 to 9 of row 1
        ' and merges them into A1:I1. Likewise (1,3) is A3, (5,4) is E4 and (6,4) is F4.
        oExport.SetValeur(1, 1, 9, 1, "Export de la charge")
        oExport.SetValeur(1, 3, "Section")
        oExport.SetValeur(5, 4, #3/4/2024#)
        oExport.SetValeur(6, 4, 7.25)
        oExport.SetFormatNumerique(6, 4, "0.00")
        ' Row 4, columns 1 to 9, is selected; the Bordures call that follows gives F4 a thick top
        ' border.
        oExport.SelectionnePlage(1, 4, 9, 4)
        oExport.Bordures(1, 3)
        oExport.AutoFitColonne(1)
        ' Enregistrer and Fermer both run before the archive is opened, so the test reads the
        ' finished file.
        oExport.Enregistrer()
        oExport.Fermer()

        Using oArchive As ZipArchive = ZipFile.OpenRead(strFichier)
            Dim xFeuille As XDocument = XDocument.Load(oArchive.GetEntry("xl/worksheets/sheet1.xml").Open())
            Dim xStyles As XDocument = XDocument.Load(oArchive.GetEntry("xl/styles.xml").Open())
            Dim ns As XNamespace = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
            ' Cells are keyed by their reference, such as "F4", for direct lookup.
            Dim xCellules = xFeuille.Descendants(ns + "c").ToDictionary(Function(c) c.Attribute("r").Value)
            Dim xXfs = xStyles.Descendants(ns + "cellXfs").Elements(ns + "xf").ToList()

            Assert.Equal("A1:I1", xFeuille.Descendants(ns + "mergeCell").Single().Attribute("ref").Value)
            Assert.Equal("Section", xCellules("A3").Value)
            Assert.Equal("7.25", xCellules("F4").Value)
            Assert.Equal(#3/4/2024#.ToOADate.ToString(CultureInfo.InvariantCulture), xCellules("E4").Value)
            ' F4 carries the "0.00" format and the thick top border of the selected row.
            Dim xXf As XElement = xXfs(CInt(xCellules("F4").Attribute("s").Value))
            Dim strFormat As String = xStyles.Descendants(ns + "numFmt").Single(Function(f) f.Attribute("numFmtId").Value = xXf.Attribute("numFmtId").Value).Attribute("formatCode").Value
            Assert.Equal("0.00", strFormat)
            Assert.Equal("thick", xStyles.Descendants(ns + "border")(CInt(xXf.Attribute("borderId").Value)).Element(ns + "top").Attribute("style").Value)
            ' The merged title does not widen column A; "Section" does.
            Assert.Equal("9", xFeuille.Descendants(ns + "col").Single().Attribute("width").Value)
            Assert.NotNull(XDocument.Load(oArchive.GetEntry("xl/workbook.xml").Open()))
        End Using
        File.Delete(strFichier)
    End Sub

End Class
