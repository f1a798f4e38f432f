' Stand-in for the spreadsheet program reached through CreateObject("Excel.Application") (COM
' automation, late bound): the part of its object model the exports use (application,
' workbooks, worksheets, cells and ranges with values, number formats, borders and column
' widths). It keeps the workbooks in memory and writes each one as a real .xlsx file when the
' application is made visible (where the real program would show it): to the temporary folder,
' as ClasseurN.xlsx.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml.Packaging
Imports X = DocumentFormat.OpenXml.Spreadsheet

Namespace Excel

    ''' <summary>
    ''' Only Workbooks, Visible, ScreenUpdating and WindowState exist here; a late-bound call to any
    ''' other Excel Application member, such as Quit, fails.
    ''' </summary>
    <ProgId("Excel.Application")>
    <ComVisible(True)>
    Public Class Application

        Private _blnVisible As Boolean
        Private _blnScreenUpdating As Boolean = True
        Private _intWindowState As Integer
        Private _oWorkbooks As Workbooks

        Public Sub New()
            _oWorkbooks = New Workbooks()
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _oWorkbooks
            End Get
        End Property

        ''' <summary>Making the application visible shows its workbooks: each one not saved yet
        ''' is written to its file.</summary>
        Public Property Visible As Boolean
            Get
                Return _blnVisible
            End Get
            Set(ByVal p_value As Boolean)
                ' Excel only shows its window here, but this writes each workbook changed since
                ' its last write to its .xlsx file; setting False writes nothing.
                _blnVisible = p_value
                If p_value Then
                    For Each l_oClasseur As Workbook In _oWorkbooks
                        If Not l_oClasseur.Saved Then l_oClasseur.Save()
                    Next
                End If
            End Set
        End Property

        Public Property ScreenUpdating As Boolean
            Get
                Return _blnScreenUpdating
            End Get
            Set(ByVal p_value As Boolean)
                ' Only stored; unlike in Excel, turning it off pauses no redrawing.
                _blnScreenUpdating = p_value
            End Set
        End Property

        Public Property WindowState As Integer
            Get
                Return _intWindowState
            End Get
            Set(ByVal p_value As Integer)
                ' Only stored; in Excel this value, an XlWindowState constant, minimizes,
                ' maximizes or restores the window.
                _intWindowState = p_value
            End Set
        End Property

    End Class

    Public Class Workbooks
        Implements IEnumerable(Of Workbook)

        Private _lstClasseurs As New List(Of Workbook)
        Private Shared _intNumero As Integer

        Friend Sub New()
        End Sub

        ''' <summary>A new workbook with one empty sheet, named ClasseurN.</summary>
        Public Function Add() As Workbook
            ' A Shared counter keeps numbering across every Application in the process, where each
            ' Excel instance starts again at 1; the workbook always gets one sheet.
            _intNumero += 1
            Dim l_oClasseur As New Workbook("Classeur" & _intNumero)
            _lstClasseurs.Add(l_oClasseur)
            Return l_oClasseur
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Workbook) Implements IEnumerable(Of Workbook).GetEnumerator
            Return _lstClasseurs.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

    Public Class Workbook

        Private _strFullName As String
        Private _oWorksheets As Sheets
        Private _blnSaved As Boolean

        ''' <summary>A workbook written to the temporary folder as p_strNom.xlsx.</summary>
        Friend Sub New(ByVal p_strNom As String)
            _strFullName = Path.Combine(Path.GetTempPath(), p_strNom & ".xlsx")
            _oWorksheets = New Sheets(Me)
            _oWorksheets.Add()
        End Sub

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return _oWorksheets
            End Get
        End Property

        ''' <summary>False once a cell changed since the workbook was last written.</summary>
        Friend ReadOnly Property Saved As Boolean
            Get
                Return _blnSaved
            End Get
        End Property

        Friend Sub f_Modifie()
            _blnSaved = False
        End Sub

        ''' <summary>Writes the workbook to its .xlsx file.</summary>
        Friend Sub Save()
            ClasseurXlsx.f_Ecrire(Me, _strFullName)
            _blnSaved = True
        End Sub

    End Class

    Public Class Sheets
        Implements IEnumerable(Of Worksheet)

        Private _oClasseur As Workbook
        Private _lstFeuilles As New List(Of Worksheet)

        Friend Sub New(ByVal p_oClasseur As Workbook)
            _oClasseur = p_oClasseur
        End Sub

        ''' <summary>A new empty sheet at the end, named FeuilN.</summary>
        Friend Function Add() As Worksheet
            Dim l_oFeuille As New Worksheet(_oClasseur, "Feuil" & (_lstFeuilles.Count + 1))
            _lstFeuilles.Add(l_oFeuille)
            _oClasseur.f_Modifie()
            Return l_oFeuille
        End Function

        ''' <summary>The sheet at p_intIndex (from 1).</summary>
        Default Public ReadOnly Property Item(ByVal p_intIndex As Integer) As Worksheet
            Get
                ' Takes a position from 1 only. A sheet name, which Excel accepts, fails here, and
                ' an index out of range throws ArgumentOutOfRangeException.
                Return _lstFeuilles(p_intIndex - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Worksheet) Implements IEnumerable(Of Worksheet).GetEnumerator
            Return _lstFeuilles.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

    ''' <summary>A sheet: its cells (value, number format, borders) and its column widths.</summary>
    Public Class Worksheet

        Friend Const MaxLignes As Integer = 1048576
        Friend Const MaxColonnes As Integer = 16384

        Private _oClasseur As Workbook
        Private _strNom As String
        Friend ReadOnly Cellules As New Dictionary(Of Long, Cellule)
        Friend ReadOnly LargeursColonnes As New Dictionary(Of Integer, Double)

        Friend Sub New(ByVal p_oClasseur As Workbook, ByVal p_strNom As String)
            _oClasseur = p_oClasseur
            _strNom = p_strNom
        End Sub

        ''' <summary>
        ''' Friend and read-only here, whereas Excel's Worksheet.Name can also be set.
        ''' </summary>
        Friend ReadOnly Property Name As String
            Get
                Return _strNom
            End Get
        End Property

        ''' <summary>All the cells of the sheet; Cells(row, column) is one of them.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxLignes, MaxColonnes)
            End Get
        End Property

        ''' <summary>The range an A1 reference ("B2", "A1:I10") names.</summary>
        Public ReadOnly Property Range(ByVal p_strReference As String) As Range
            Get
                ' Needs a cell with a row number. Whole columns or rows ("A:A", "1:1") and names,
                ' which Excel accepts, throw ArgumentException here.
                Dim l_tBornes() As String = p_strReference.Split(":"c)
                Dim l_oDebut As Point = f_Adresse(l_tBornes(0))
                Dim l_oFin As Point = If(l_tBornes.Length > 1, f_Adresse(l_tBornes(1)), l_oDebut)
                Return New Range(Me, Math.Min(l_oDebut.Y, l_oFin.Y), Math.Min(l_oDebut.X, l_oFin.X), Math.Max(l_oDebut.Y, l_oFin.Y), Math.Max(l_oDebut.X, l_oFin.X))
            End Get
        End Property

        ''' <summary>"C12" as column 3 (X), row 12 (Y).</summary>
        Private Shared Function f_Adresse(ByVal p_strCellule As String) As Point
            Dim l_strTexte As String = p_strCellule.Trim().Replace("$", "").ToUpperInvariant()
            Dim l_intColonne As Integer = 0
            Dim l_intPos As Integer = 0
            While l_intPos < l_strTexte.Length AndAlso Char.IsLetter(l_strTexte(l_intPos))
                l_intColonne = l_intColonne * 26 + (AscW(l_strTexte(l_intPos)) - AscW("A"c) + 1)
                l_intPos += 1
            End While
            If l_intColonne = 0 OrElse l_intPos = l_strTexte.Length Then Throw New ArgumentException("Référence de cellule non valide : " & p_strCellule)
            Return New Point(l_intColonne, Integer.Parse(l_strTexte.Substring(l_intPos), CultureInfo.InvariantCulture))
        End Function

        Friend Shared Function f_Cle(ByVal p_intLigne As Integer, ByVal p_intColonne As Integer) As Long
            Return CLng(p_intLigne) * (MaxColonnes + 1) + p_intColonne
        End Function

        Friend Function f_Cellule(ByVal p_intLigne As Integer, ByVal p_intColonne As Integer) As Cellule
            Dim l_oCellule As Cellule = Nothing
            If Not Cellules.TryGetValue(f_Cle(p_intLigne, p_intColonne), l_oCellule) Then
                l_oCellule = New Cellule(p_intLigne, p_intColonne)
                Cellules(f_Cle(p_intLigne, p_intColonne)) = l_oCellule
            End If
            _oClasseur.f_Modifie()
            Return l_oCellule
        End Function

        Friend Sub f_Modifie()
            _oClasseur.f_Modifie()
        End Sub

    End Class

    ''' <summary>What the sheet keeps of one cell.</summary>
    Friend Class Cellule
        Friend ReadOnly Ligne As Integer
        Friend ReadOnly Colonne As Integer
        Friend Valeur As Object
        Friend Format As String
        ''' <summary>Borders by edge (7 left, 8 top, 9 bottom, 10 right): line style and weight.</summary>
        Friend ReadOnly Bordures As New Dictionary(Of Integer, Tuple(Of Integer, Integer))

        Friend Sub New(ByVal p_intLigne As Integer, ByVal p_intColonne As Integer)
            Ligne = p_intLigne
            Colonne = p_intColonne
        End Sub
    End Class

    ''' <summary>A rectangle of cells of a sheet, from (row1, column1) to (row2, column2).</summary>
    Public Class Range

        Private _oFeuille As Worksheet
        Private _intLigne1 As Integer
        Private _intColonne1 As Integer
        Private _intLigne2 As Integer
        Private _intColonne2 As Integer

        Friend Sub New(ByVal p_oFeuille As Worksheet, ByVal p_intLigne1 As Integer, ByVal p_intColonne1 As Integer, ByVal p_intLigne2 As Integer, ByVal p_intColonne2 As Integer)
            _oFeuille = p_oFeuille
            _intLigne1 = p_intLigne1
            _intColonne1 = p_intColonne1
            _intLigne2 = p_intLigne2
            _intColonne2 = p_intColonne2
        End Sub

        ''' <summary>The cell at p_intLigne, p_intColonne counted from the range's first cell.</summary>
        Default Public ReadOnly Property Item(ByVal p_intLigne As Integer, ByVal p_intColonne As Integer) As Range
            Get
                Dim l_intLigne As Integer = _intLigne1 + p_intLigne - 1
                Dim l_intColonne As Integer = _intColonne1 + p_intColonne - 1
                Return New Range(_oFeuille, l_intLigne, l_intColonne, l_intLigne, l_intColonne)
            End Get
        End Property

        ''' <summary>Each cell of the range, created when needed.</summary>
        Private Function f_Cellules() As IEnumerable(Of Cellule)
            ' Excel lets a whole column (1,048,576 cells) be set, but any range over 1,000,000
            ' cells throws here, so setting Value or NumberFormat on an EntireColumn fails.
            If CLng(_intLigne2 - _intLigne1 + 1) * (_intColonne2 - _intColonne1 + 1) > 1000000 Then
                Throw New InvalidOperationException("Plage trop grande pour être modifiée cellule par cellule.")
            End If
            Dim l_lstCellules As New List(Of Cellule)
            For l_intLigne As Integer = _intLigne1 To _intLigne2
                For l_intColonne As Integer = _intColonne1 To _intColonne2
                    l_lstCellules.Add(_oFeuille.f_Cellule(l_intLigne, l_intColonne))
                Next
            Next
            Return l_lstCellules
        End Function

        ''' <summary>Value of the first cell; setting it sets every cell of the range.</summary>
        Public Property Value As Object
            Get
                ' For several cells Excel gives a two-dimensional array; this gives only the first
                ' cell's value, or Nothing if that cell was never set.
                Dim l_oCellule As Cellule = Nothing
                If _oFeuille.Cellules.TryGetValue(Worksheet.f_Cle(_intLigne1, _intColonne1), l_oCellule) Then Return l_oCellule.Valeur
                Return Nothing
            End Get
            Set(ByVal p_value As Object)
                ' Every cell gets the same object. An array is not spread over the cells as in
                ' Excel, and a string such as "12" stays text where Excel would store a number.
                For Each l_oCellule As Cellule In f_Cellules()
                    l_oCellule.Valeur = p_value
                Next
            End Set
        End Property

        ''' <summary>Number format, written with the invariant separators ("0.00").</summary>
        Public Property NumberFormat As String
            Get
                ' The first cell's format only; Excel gives Null when the range's cells have
                ' different formats.
                Dim l_oCellule As Cellule = Nothing
                If _oFeuille.Cellules.TryGetValue(Worksheet.f_Cle(_intLigne1, _intColonne1), l_oCellule) AndAlso l_oCellule.Format IsNot Nothing Then Return l_oCellule.Format
                Return "General"
            End Get
            Set(ByVal p_value As String)
                For Each l_oCellule As Cellule In f_Cellules()
                    l_oCellule.Format = p_value
                Next
            End Set
        End Property

        ''' <summary>Number format written with the current culture's separators ("0,00" in French).</summary>
        Public Property NumberFormatLocal As String
            Get
                ' Only the current culture's decimal and group separators are swapped, so "0.00"
                ' reads back as "0,00" under a French culture; Excel also translates keywords,
                ' with General shown as Standard in French Excel.
                Return f_Convertir(NumberFormat, NumberFormatInfo.InvariantInfo, NumberFormatInfo.CurrentInfo)
            End Get
            Set(ByVal p_value As String)
                NumberFormat = f_Convertir(p_value, NumberFormatInfo.CurrentInfo, NumberFormatInfo.InvariantInfo)
            End Set
        End Property

        ''' <summary>Swaps the decimal and group separators of p_oDe for those of p_oVers.</summary>
        Private Shared Function f_Convertir(ByVal p_strFormat As String, ByVal p_oDe As NumberFormatInfo, ByVal p_oVers As NumberFormatInfo) As String
            If p_strFormat Is Nothing Then Return Nothing
            Dim l_oTexte As New Text.StringBuilder()
            For Each l_chr As Char In p_strFormat
                If p_oDe.NumberDecimalSeparator.Length = 1 AndAlso l_chr = p_oDe.NumberDecimalSeparator(0) Then
                    l_oTexte.Append(p_oVers.NumberDecimalSeparator)
                ElseIf p_oDe.NumberGroupSeparator.Length = 1 AndAlso l_chr = p_oDe.NumberGroupSeparator(0) Then
                    l_oTexte.Append(p_oVers.NumberGroupSeparator)
                Else
                    l_oTexte.Append(l_chr)
                End If
            Next
            Return l_oTexte.ToString()
        End Function

        ''' <summary>The whole columns of the range.</summary>
        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(_oFeuille, 1, _intColonne1, Worksheet.MaxLignes, _intColonne2)
            End Get
        End Property

        ''' <summary>Sets the width of the range's columns to their longest text.</summary>
        Public Sub AutoFit()
            ' Excel measures the shown text in its font, but this uses the character count of the
            ' column's longest filled cell, in any row: max(8.43, length × 1.1 + 2), so 10
            ' characters give a width of 13.
            For l_intColonne As Integer = _intColonne1 To Math.Min(_intColonne2, Worksheet.MaxColonnes)
                Dim l_intColonneCourante As Integer = l_intColonne
                Dim l_intLongueur As Integer = _oFeuille.Cellules.Values.Where(Function(c) c.Colonne = l_intColonneCourante AndAlso c.Valeur IsNot Nothing).Select(Function(c) ClasseurXlsx.f_TexteAffiche(c).Length).DefaultIfEmpty(0).Max()
                _oFeuille.LargeursColonnes(l_intColonne) = Math.Max(8.43, l_intLongueur * 1.1 + 2)
            Next
            _oFeuille.f_Modifie()
        End Sub

        ''' <summary>One edge of the range's borders: 7 left, 8 top, 9 bottom, 10 right.</summary>
        Public ReadOnly Property Borders(ByVal p_intBord As Integer) As Border
            Get
                ' Excel's Borders with no index (all edges) and its diagonal and inside edges (5,
                ' 6, 11, 12) are not handled here: setting those throws
                ' ArgumentOutOfRangeException.
                Return New Border(Me, p_intBord)
            End Get
        End Property

        ''' <summary>Sets edge p_intBord of the range: on the cells along that edge.</summary>
        Friend Sub f_Bordure(ByVal p_intBord As Integer, ByVal p_intStyle As Integer?, ByVal p_intPoids As Integer?)
            Dim l_colCellules As IEnumerable(Of Cellule)
            Select Case p_intBord
                Case 7
                    l_colCellules = New Range(_oFeuille, _intLigne1, _intColonne1, _intLigne2, _intColonne1).f_Cellules()
                Case 8
                    l_colCellules = New Range(_oFeuille, _intLigne1, _intColonne1, _intLigne1, _intColonne2).f_Cellules()
                Case 9
                    l_colCellules = New Range(_oFeuille, _intLigne2, _intColonne1, _intLigne2, _intColonne2).f_Cellules()
                Case 10
                    l_colCellules = New Range(_oFeuille, _intLigne1, _intColonne2, _intLigne2, _intColonne2).f_Cellules()
                Case Else
                    Throw New ArgumentOutOfRangeException("p_intBord", p_intBord, "Bord de plage non géré.")
            End Select
            For Each l_oCellule As Cellule In l_colCellules
                Dim l_oActuel As Tuple(Of Integer, Integer) = Nothing
                l_oCellule.Bordures.TryGetValue(p_intBord, l_oActuel)
                Dim l_intStyle As Integer = If(p_intStyle, If(l_oActuel Is Nothing, 1, l_oActuel.Item1))
                Dim l_intPoids As Integer = If(p_intPoids, If(l_oActuel Is Nothing, 2, l_oActuel.Item2))
                l_oCellule.Bordures(p_intBord) = Tuple.Create(l_intStyle, l_intPoids)
            Next
        End Sub

    End Class

    ''' <summary>One edge of a range's borders.</summary>
    Public Class Border

        Private _oPlage As Range
        Private _intBord As Integer
        ''' <summary>
        ''' The getters give the last value set through this object, or else 1 (continuous) and 2
        ''' (thin), even for cells with no border; Excel reads the actual border and gives -4142 for
        ''' none.
        ''' </summary>
        Private _intLineStyle As Integer = 1
        Private _intWeight As Integer = 2

        Friend Sub New(ByVal p_oPlage As Range, ByVal p_intBord As Integer)
            _oPlage = p_oPlage
            _intBord = p_intBord
        End Sub

        ''' <summary>1 continuous, -4115 dashed, -4118 dotted, -4119 double, -4142 none.</summary>
        Public Property LineStyle As Integer
            Get
                Return _intLineStyle
            End Get
            Set(ByVal p_value As Integer)
                _intLineStyle = p_value
                _oPlage.f_Bordure(_intBord, p_value, Nothing)
            End Set
        End Property

        ''' <summary>1 hairline, 2 thin, -4138 medium, 4 thick.</summary>
        Public Property Weight As Integer
            Get
                Return _intWeight
            End Get
            Set(ByVal p_value As Integer)
                _intWeight = p_value
                _oPlage.f_Bordure(_intBord, Nothing, p_value)
            End Set
        End Property

    End Class

    ''' <summary>Writes a workbook as an .xlsx file.</summary>
    Friend NotInheritable Class ClasseurXlsx

        Private Sub New()
        End Sub

        ''' <summary>The text a cell shows (its value; a date in the short date format).</summary>
        Friend Shared Function f_TexteAffiche(ByVal p_oCellule As Cellule) As String
            ' A date shows in .NET's short date format whatever the cell's format, and a Double's
            ' format is read as a .NET format string, not by Excel's rules.
            If TypeOf p_oCellule.Valeur Is Date Then Return DirectCast(p_oCellule.Valeur, Date).ToShortDateString()
            If TypeOf p_oCellule.Valeur Is Double AndAlso p_oCellule.Format IsNot Nothing Then
                Return DirectCast(p_oCellule.Valeur, Double).ToString(p_oCellule.Format.Replace("\", ""), CultureInfo.InvariantCulture)
            End If
            Return Convert.ToString(p_oCellule.Valeur, CultureInfo.CurrentCulture)
        End Function

        Private Shared Function f_StyleBordure(ByVal p_oBord As Tuple(Of Integer, Integer)) As X.BorderStyleValues
            If p_oBord Is Nothing Then Return X.BorderStyleValues.None
            ' Excel's other line styles, such as the dash-dot ones, come out here as continuous
            ' lines of the given weight.
            Select Case p_oBord.Item1
                Case -4142
                    Return X.BorderStyleValues.None
                Case -4115
                    Return X.BorderStyleValues.Dashed
                Case -4118
                    Return X.BorderStyleValues.Dotted
                Case -4119
                    Return X.BorderStyleValues.Double
            End Select
            Select Case p_oBord.Item2
                Case 1
                    Return X.BorderStyleValues.Hair
                Case -4138, 3
                    Return X.BorderStyleValues.Medium
                Case 4
                    Return X.BorderStyleValues.Thick
                Case Else
                    Return X.BorderStyleValues.Thin
            End Select
        End Function

        Private Shared Function f_Bord(Of T As {X.BorderPropertiesType, New})(ByVal p_oCellule As Cellule, ByVal p_intBord As Integer) As T
            Dim l_oBord As Tuple(Of Integer, Integer) = Nothing
            p_oCellule.Bordures.TryGetValue(p_intBord, l_oBord)
            Dim l_eStyle As X.BorderStyleValues = f_StyleBordure(l_oBord)
            Dim l_oElement As New T()
            If l_eStyle <> X.BorderStyleValues.None Then l_oElement.Style = l_eStyle
            Return l_oElement
        End Function

        Friend Shared Sub f_Ecrire(ByVal p_oClasseur As Workbook, ByVal p_strFichier As String)
            Dim l_strDossier As String = Path.GetDirectoryName(p_strFichier)
            If l_strDossier.Length > 0 Then Directory.CreateDirectory(l_strDossier)
            ' Styles: one per distinct (number format, borders) of the cells
            Dim l_lstFormats As New List(Of String)
            Dim l_lstBordures As New List(Of String) From {String.Empty}
            Dim l_oBordures As New X.Borders(New X.Border(New X.LeftBorder(), New X.RightBorder(), New X.TopBorder(), New X.BottomBorder(), New X.DiagonalBorder()))
            Dim l_lstStyles As New List(Of String) From {"0|0"}
            Dim l_oStyles As New X.CellFormats(New X.CellFormat() With {.NumberFormatId = 0UI, .FontId = 0UI, .FillId = 0UI, .BorderId = 0UI})
            Dim l_oStyleDeCellule As New Dictionary(Of Cellule, UInteger)
            For Each l_oFeuille As Worksheet In p_oClasseur.Worksheets
                For Each l_oCellule As Cellule In l_oFeuille.Cellules.Values
                    Dim l_uintFormat As UInteger = 0UI
                    If l_oCellule.Format IsNot Nothing AndAlso l_oCellule.Format <> "General" Then
                        If Not l_lstFormats.Contains(l_oCellule.Format) Then l_lstFormats.Add(l_oCellule.Format)
                        l_uintFormat = CUInt(164 + l_lstFormats.IndexOf(l_oCellule.Format))
                    ElseIf TypeOf l_oCellule.Valeur Is Date Then
                        l_uintFormat = 14UI
                    End If
                    Dim l_strCleBordure As String = String.Join(";", l_oCellule.Bordures.OrderBy(Function(b) b.Key).Select(Function(b) b.Key & "=" & b.Value.Item1 & "," & b.Value.Item2))
                    If Not l_lstBordures.Contains(l_strCleBordure) Then
                        l_lstBordures.Add(l_strCleBordure)
                        l_oBordures.Append(New X.Border(f_Bord(Of X.LeftBorder)(l_oCellule, 7), f_Bord(Of X.RightBorder)(l_oCellule, 10), f_Bord(Of X.TopBorder)(l_oCellule, 8), f_Bord(Of X.BottomBorder)(l_oCellule, 9), New X.DiagonalBorder()))
                    End If
                    Dim l_uintBordure As UInteger = CUInt(l_lstBordures.IndexOf(l_strCleBordure))
                    Dim l_strStyle As String = l_uintFormat & "|" & l_uintBordure
                    If Not l_lstStyles.Contains(l_strStyle) Then
                        l_lstStyles.Add(l_strStyle)
                        l_oStyles.Append(New X.CellFormat() With {.NumberFormatId = l_uintFormat, .FontId = 0UI, .FillId = 0UI, .BorderId = l_uintBordure, .ApplyNumberFormat = l_uintFormat <> 0UI, .ApplyBorder = l_uintBordure <> 0UI})
                    End If
                    l_oStyleDeCellule(l_oCellule) = CUInt(l_lstStyles.IndexOf(l_strStyle))
                Next
            Next
            Using l_oDocument As SpreadsheetDocument = SpreadsheetDocument.Create(p_strFichier, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
                Dim l_oPartClasseur As WorkbookPart = l_oDocument.AddWorkbookPart()
                l_oPartClasseur.Workbook = New X.Workbook()
                Dim l_oPartStyles As WorkbookStylesPart = l_oPartClasseur.AddNewPart(Of WorkbookStylesPart)()
                Dim l_oFormats As New X.NumberingFormats()
                For l_intIndex As Integer = 0 To l_lstFormats.Count - 1
                    l_oFormats.Append(New X.NumberingFormat() With {.NumberFormatId = CUInt(164 + l_intIndex), .FormatCode = l_lstFormats(l_intIndex)})
                Next
                l_oFormats.Count = CUInt(l_lstFormats.Count)
                l_oBordures.Count = CUInt(l_lstBordures.Count)
                l_oStyles.Count = CUInt(l_lstStyles.Count)
                l_oPartStyles.Stylesheet = New X.Stylesheet(l_oFormats,
                    New X.Fonts(New X.Font(New X.FontSize() With {.Val = 11}, New X.FontName() With {.Val = "Calibri"})) With {.Count = 1UI},
                    New X.Fills(New X.Fill(New X.PatternFill() With {.PatternType = X.PatternValues.None}), New X.Fill(New X.PatternFill() With {.PatternType = X.PatternValues.Gray125})) With {.Count = 2UI},
                    l_oBordures, l_oStyles)
                Dim l_oFeuilles As X.Sheets = l_oPartClasseur.Workbook.AppendChild(New X.Sheets())
                Dim l_uintNumero As UInteger = 1UI
                For Each l_oFeuille As Worksheet In p_oClasseur.Worksheets
                    Dim l_oPartFeuille As WorksheetPart = l_oPartClasseur.AddNewPart(Of WorksheetPart)()
                    Dim l_oElementFeuille As New X.Worksheet()
                    If l_oFeuille.LargeursColonnes.Count > 0 Then
                        Dim l_oColonnes As New X.Columns()
                        For Each l_oLargeur In l_oFeuille.LargeursColonnes.OrderBy(Function(c) c.Key)
                            l_oColonnes.Append(New X.Column() With {.Min = CUInt(l_oLargeur.Key), .Max = CUInt(l_oLargeur.Key), .Width = l_oLargeur.Value, .CustomWidth = True})
                        Next
                        l_oElementFeuille.Append(l_oColonnes)
                    End If
                    Dim l_oDonnees As New X.SheetData()
                    For Each l_oLigne In l_oFeuille.Cellules.Values.GroupBy(Function(c) c.Ligne).OrderBy(Function(g) g.Key)
                        Dim l_oElementLigne As New X.Row() With {.RowIndex = CUInt(l_oLigne.Key)}
                        For Each l_oCellule As Cellule In l_oLigne.OrderBy(Function(c) c.Colonne)
                            Dim l_oElement As X.Cell = f_Cellule(l_oCellule)
                            l_oElement.StyleIndex = l_oStyleDeCellule(l_oCellule)
                            l_oElementLigne.Append(l_oElement)
                        Next
                        l_oDonnees.Append(l_oElementLigne)
                    Next
                    l_oElementFeuille.Append(l_oDonnees)
                    l_oPartFeuille.Worksheet = l_oElementFeuille
                    l_oFeuilles.Append(New X.Sheet() With {.Id = l_oPartClasseur.GetIdOfPart(l_oPartFeuille), .SheetId = l_uintNumero, .Name = l_oFeuille.Name})
                    l_uintNumero += 1UI
                Next
            End Using
        End Sub

        ''' <summary>The cell element: a number, a date (as its serial number), a boolean or a text.</summary>
        Private Shared Function f_Cellule(ByVal p_oCellule As Cellule) As X.Cell
            Dim l_oElement As New X.Cell() With {.CellReference = f_NomColonne(p_oCellule.Colonne) & p_oCellule.Ligne}
            Dim l_oValeur As Object = p_oCellule.Valeur
            If l_oValeur Is Nothing Then Return l_oElement
            Select Case Type.GetTypeCode(l_oValeur.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    l_oElement.CellValue = New X.CellValue(Convert.ToDouble(l_oValeur).ToString("R", CultureInfo.InvariantCulture))
                Case TypeCode.DateTime
                    l_oElement.CellValue = New X.CellValue(DirectCast(l_oValeur, Date).ToOADate().ToString("R", CultureInfo.InvariantCulture))
                Case TypeCode.Boolean
                    l_oElement.DataType = X.CellValues.Boolean
                    l_oElement.CellValue = New X.CellValue(If(CBool(l_oValeur), "1", "0"))
                Case Else
                    l_oElement.DataType = X.CellValues.InlineString
                    l_oElement.InlineString = New X.InlineString(New X.Text(Convert.ToString(l_oValeur, CultureInfo.CurrentCulture)))
            End Select
            Return l_oElement
        End Function

        ''' <summary>3 as "C", 28 as "AB".</summary>
        Private Shared Function f_NomColonne(ByVal p_intColonne As Integer) As String
            Dim l_strNom As String = String.Empty
            Dim l_intReste As Integer = p_intColonne
            While l_intReste > 0
                Dim l_intChiffre As Integer = (l_intReste - 1) Mod 26
                l_strNom = ChrW(AscW("A"c) + l_intChiffre) & l_strNom
                l_intReste = (l_intReste - 1) \ 26
            End While
            Return l_strNom
        End Function

    End Class

End Namespace
