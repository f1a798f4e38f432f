Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Security

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Écriture d'un classeur Excel (.xlsx, une feuille) cellule par cellule : valeurs, formats
    ''' numériques, cellules fusionnées, bordures, largeur des colonnes. Les cellules sont
    ''' repérées par (colonne, ligne), à partir de 1.
    ''' </summary>
    Public Class claExportExcelXlsx

#Region " Déclarations "

        ' Une cellule de la feuille
        Private Class claCellule
            ''' <summary>
            ''' Sets how f_XmlCellule writes the cell. A Date becomes a serial number with a default
            ''' date format, a Boolean becomes t="b", and Byte, Short, Integer, Long, Single, Double
            ''' and Decimal become plain invariant numbers. Nothing or DBNull gives an empty but
            ''' styled cell, and any other value becomes an inline string.
            ''' </summary>
            Public Valeur As Object
            ''' <summary>
            ''' Excel number format code, or Nothing for none. It also goes into the style key, and
            ''' f_Texte uses it to estimate the displayed width.
            ''' </summary>
            Public Format As String
            ''' <summary>
            ''' Stays 0 (no border) unless Bordures sets it. f_Trait turns it and Epaisseur into an
            ''' Excel border style.
            ''' </summary>
            Public TypeTrait As Integer
            Public Epaisseur As Integer
        End Class

        Private _strRepertoire As String = ""
        ''' <summary>
        ''' File name only. Enregistrer combines it with Repertoire.
        ''' </summary>
        Private _strFichier As String = ""
        ''' <summary>
        ''' Raw sheet name. f_NomFeuille removes forbidden characters and truncates it when the
        ''' workbook is written.
        ''' </summary>
        Private _strFeuille As String = ""
        ''' <summary>
        ''' The key is row * 100000 + column, so the sorted dictionary gives cells row by row, then
        ''' column by column. For example, column 3, row 12 gives 1200003. f_Feuille depends on this
        ''' order to open each row once. Columns must stay below 100000 for the key to decode back.
        ''' </summary>
        Private _colCellules As New SortedDictionary(Of Long, claCellule)
        ''' <summary>
        ''' Merged ranges from f_Plage, with Right and Bottom exclusive. They are written as
        ''' mergeCells and checked by f_Fusionnee.
        ''' </summary>
        Private _colFusions As New List(Of Rectangle)
        ''' <summary>
        ''' Column widths keyed by column number. The sorted order writes the col entries in
        ''' ascending column order.
        ''' </summary>
        Private _colLargeurs As New SortedDictionary(Of Integer, Double)
        ''' <summary>
        ''' Only Bordures reads it. After Fermer it is Rectangle.Empty, so Bordures then loops over
        ''' no column.
        ''' </summary>
        Private _rctSelection As Rectangle

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Dossier du classeur.
        ''' </summary>
        Public Property Repertoire() As String
            Get
                Return _strRepertoire
            End Get
            Set(ByVal value As String)
                _strRepertoire = value
            End Set
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Commence un classeur vide p_strFichier (dans Repertoire), de feuille p_strFeuille.
        ''' </summary>
        Public Sub Nouveau(ByVal p_strFichier As String, ByVal p_strFeuille As String)
            ' Clears cells, merges, widths and selection so nothing from the previous workbook is
            ' written again. Repertoire is kept.
            Fermer()
            _strFichier = p_strFichier
            _strFeuille = p_strFeuille
        End Sub

        ''' <summary>
        ''' Valeur de la cellule (colonne, ligne) : texte, nombre, date ou booléen.
        ''' </summary>
        Public Sub SetValeur(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer, ByVal p_oValeur As Object)
            ' A new value replaces the old one but keeps the cell's format and border.
            f_Cellule(p_intColonne, p_intLigne).Valeur = p_oValeur
        End Sub

        ''' <summary>
        ''' Fusionne la plage (colonne1, ligne1)-(colonne2, ligne2) et y met p_oValeur.
        ''' </summary>
        Public Sub SetValeur(ByVal p_intColonne1 As Integer, ByVal p_intLigne1 As Integer, ByVal p_intColonne2 As Integer, ByVal p_intLigne2 As Integer, ByVal p_oValeur As Object)
            ' Corners may be given in any order, since f_Plage normalizes them. Duplicate or
            ' overlapping merges are not checked.
            _colFusions.Add(f_Plage(p_intColonne1, p_intLigne1, p_intColonne2, p_intLigne2))
            ' The value goes only to the top-left cell of the range. The other cells keep whatever
            ' they already hold.
            SetValeur(Math.Min(p_intColonne1, p_intColonne2), Math.Min(p_intLigne1, p_intLigne2), p_oValeur)
        End Sub

        ''' <summary>
        ''' Format numérique de la cellule ("0.00", "0.0%", "dd/mm/yyyy"...).
        ''' </summary>
        Public Sub SetFormatNumerique(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer, ByVal p_strFormat As String)
            ' Creates the cell if needed. A cell with only a format is still written, as an empty
            ' styled cell.
            f_Cellule(p_intColonne, p_intLigne).Format = p_strFormat
        End Sub

        ''' <summary>
        ''' Sélectionne la plage que Bordures traite.
        ''' </summary>
        Public Sub SelectionnePlage(ByVal p_intColonne1 As Integer, ByVal p_intLigne1 As Integer, ByVal p_intColonne2 As Integer, ByVal p_intLigne2 As Integer)
            _rctSelection = f_Plage(p_intColonne1, p_intLigne1, p_intColonne2, p_intLigne2)
        End Sub

        ''' <summary>
        ''' Trait du bord haut de la plage sélectionnée. p_intTypeTrait : 0 aucun, 1 continu,
        ''' 2 tirets, 3 pointillés ; p_intEpaisseur : 1 fin, 2 moyen, 3 épais.
        ''' </summary>
        Public Sub Bordures(ByVal p_intTypeTrait As Integer, ByVal p_intEpaisseur As Integer)
            ' Only the top row of the selection gets a border, from Left to Right - 1, the last
            ' column included. For example, SelectionnePlage(2, 5, 4, 9) gives columns 2 to 4 on
            ' row 5. Missing cells are created empty.
            For l_intColonne As Integer = _rctSelection.Left To _rctSelection.Right - 1
                With f_Cellule(l_intColonne, _rctSelection.Top)
                    .TypeTrait = p_intTypeTrait
                    .Epaisseur = p_intEpaisseur
                End With
            Next
        End Sub

        ''' <summary>
        ''' Largeur de la colonne ajustée au plus long de ses textes (hors cellules fusionnées).
        ''' </summary>
        Public Sub AutoFitColonne(ByVal p_intColonne As Integer)
            Dim l_intLongueur As Integer = 0

            For Each l_oPaire As KeyValuePair(Of Long, claCellule) In _colCellules
                ' Key Mod 100000 recovers the column. Every cell is scanned because the dictionary
                ' is sorted by row, not by column.
                If CInt(l_oPaire.Key Mod 100000) <> p_intColonne Then Continue For
                ' Text spread over several merged columns does not widen this one. A merge one
                ' column wide still counts.
                If f_Fusionnee(p_intColonne, CInt(l_oPaire.Key \ 100000)) Then Continue For
                l_intLongueur = Math.Max(l_intLongueur, f_Texte(l_oPaire.Value).Length)
            Next
            ' The width is a snapshot, set to the longest text plus 2 with a floor of 8.43. For
            ' example, 10 characters give 12, and an empty column gives 8.43. Cells changed later
            ' are not taken into account unless this is called again.
            _colLargeurs(p_intColonne) = Math.Max(8.43, l_intLongueur + 2)
        End Sub

        ''' <summary>
        ''' Écrit le classeur dans Repertoire\fichier (il remplace un fichier existant).
        ''' </summary>
        Public Sub Enregistrer()
            Dim l_strChemin As String = Path.Combine(_strRepertoire, _strFichier)
            ' Collects distinct style keys in order of first use. A key's index + 1 is the cell's
            ' s attribute and must match the cellXfs order built by f_Styles.
            Dim l_colStyles As New List(Of String)

            ' Create mode needs a new file, so an existing one is deleted first.
            If File.Exists(l_strChemin) Then File.Delete(l_strChemin)
            Using l_oArchive As ZipArchive = ZipFile.Open(l_strChemin, ZipArchiveMode.Create)
                ' The sheet is built before f_Styles runs, because building it is what fills
                ' l_colStyles.
                Dim l_strFeuille As String = f_Feuille(l_colStyles)

                f_Ecrire(l_oArchive, "[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/><Override PartName=""/xl/styles.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.styles+xml""/></Types>")
                f_Ecrire(l_oArchive, "_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
                ' The sheet name is cleaned and escaped. rId1 here links the workbook to the
                ' sheet; rId2 links it to the styles.
                f_Ecrire(l_oArchive, "xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""" & f_Xml(f_NomFeuille()) & """ sheetId=""1"" r:id=""rId1""/></sheets></workbook>")
                f_Ecrire(l_oArchive, "xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/><Relationship Id=""rId2"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/styles"" Target=""styles.xml""/></Relationships>")
                f_Ecrire(l_oArchive, "xl/worksheets/sheet1.xml", l_strFeuille)
                f_Ecrire(l_oArchive, "xl/styles.xml", f_Styles(l_colStyles))
            End Using
        End Sub

        ''' <summary>
        ''' Abandonne le contenu en mémoire (le fichier enregistré reste).
        ''' </summary>
        Public Sub Fermer()
            _colCellules.Clear()
            _colFusions.Clear()
            _colLargeurs.Clear()
            _rctSelection = Rectangle.Empty
        End Sub

#End Region

#Region " Construction du fichier "

        ' La cellule (colonne, ligne), créée au besoin ; la clé trie par ligne puis colonne
        Private Function f_Cellule(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer) As claCellule
            ' The key is computed in Long, so large rows cannot overflow Integer.
            Dim l_lngCle As Long = CLng(p_intLigne) * 100000 + p_intColonne
            Dim l_oCellule As claCellule = Nothing

            ' Each key has exactly one cell object. Callers change the returned object in place.
            If Not _colCellules.TryGetValue(l_lngCle, l_oCellule) Then
                l_oCellule = New claCellule
                _colCellules.Add(l_lngCle, l_oCellule)
            End If
            Return l_oCellule
        End Function

        ' Plage (colonnes en X, lignes en Y), bornes comprises
        Private Shared Function f_Plage(ByVal p_intColonne1 As Integer, ByVal p_intLigne1 As Integer, ByVal p_intColonne2 As Integer, ByVal p_intLigne2 As Integer) As Rectangle
            ' The +1 makes Width and Height count cells, and lets Contains include the last column
            ' and row. For example, (4, 9)-(2, 5) gives Left 2, Top 5, Right 5, Bottom 10, so
            ' Width is 3.
            Return Rectangle.FromLTRB(Math.Min(p_intColonne1, p_intColonne2), Math.Min(p_intLigne1, p_intLigne2), Math.Max(p_intColonne1, p_intColonne2) + 1, Math.Max(p_intLigne1, p_intLigne2) + 1)
        End Function

        ' Vrai si la cellule fait partie d'une fusion de plusieurs colonnes
        Private Function f_Fusionnee(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer) As Boolean
            ' Rectangle.Contains tests Left <= x < Right and Top <= y < Bottom, which matches the
            ' exclusive bounds from f_Plage.
            Return _colFusions.Exists(Function(r) r.Width > 1 AndAlso r.Contains(p_intColonne, p_intLigne))
        End Function

        ' Texte affiché d'une cellule (pour la largeur des colonnes)
        Private Shared Function f_Texte(ByVal p_oCellule As claCellule) As String
            If p_oCellule.Valeur Is Nothing Then Return ""
            If p_oCellule.Format IsNot Nothing AndAlso TypeOf p_oCellule.Valeur Is IFormattable Then
                ' Swapping mm for MM makes .NET read it as a month, since .NET mm means minutes.
                ' The result only measures length, in the current culture.
                Return CType(p_oCellule.Valeur, IFormattable).ToString(p_oCellule.Format.Replace("mm", "MM"), Nothing)
            End If
            ' A date without a format is measured as the current culture's short date.
            If TypeOf p_oCellule.Valeur Is Date Then Return CDate(p_oCellule.Valeur).ToShortDateString
            Return Convert.ToString(p_oCellule.Valeur)
        End Function

        ' Nom de feuille valide : sans []:*?/\, 31 caractères au plus
        Private Function f_NomFeuille() As String
            ' Removes the characters a sheet name cannot hold. Nothing is treated as an empty
            ' name.
            Dim l_strNom As String = New String(If(_strFeuille, "").Where(Function(c) "[]:*?/\".IndexOf(c) < 0).ToArray())

            ' A blank or all-space name falls back to Feuil1.
            If l_strNom.Trim.Length = 0 Then l_strNom = "Feuil1"
            If l_strNom.Length > 31 Then l_strNom = l_strNom.Substring(0, 31)
            Return l_strNom
        End Function

        ' XML de la feuille ; p_colStyles reçoit les styles (format|trait|épaisseur) utilisés
        Private Function f_Feuille(ByVal p_colStyles As List(Of String)) As String
            Dim l_sb As New StringBuilder
            ' 0 means no row element has been opened yet.
            Dim l_intLigne As Integer = 0

            l_sb.Append("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"">")
            ' The cols element must come before sheetData and is left out when no width is set.
            If _colLargeurs.Count > 0 Then
                l_sb.Append("<cols>")
                For Each l_oLargeur As KeyValuePair(Of Integer, Double) In _colLargeurs
                    ' Invariant culture forces a decimal point. For example, 8.43 is written as
                    ' 8.43 and 12 as 12.
                    l_sb.AppendFormat(CultureInfo.InvariantCulture, "<col min=""{0}"" max=""{0}"" width=""{1:0.##}"" customWidth=""1""/>", l_oLargeur.Key, l_oLargeur.Value)
                Next
                l_sb.Append("</cols>")
            End If
            l_sb.Append("<sheetData>")
            For Each l_oPaire As KeyValuePair(Of Long, claCellule) In _colCellules
                Dim l_intLigneCellule As Integer = CInt(l_oPaire.Key \ 100000)

                ' A new row number closes the previous row element and opens the next one. This
                ' relies on the keys being sorted by row.
                If l_intLigneCellule <> l_intLigne Then
                    If l_intLigne > 0 Then l_sb.Append("</row>")
                    l_intLigne = l_intLigneCellule
                    l_sb.AppendFormat("<row r=""{0}"">", l_intLigne)
                End If
                ' The reference is the text from ExcelTools.GetColumnText for the column, followed
                ' by the row number.
                l_sb.Append(f_XmlCellule(ExcelTools.GetColumnText(CInt(l_oPaire.Key Mod 100000)) & l_intLigne, l_oPaire.Value, p_colStyles))
            Next
            ' Closes the last row only if one was opened.
            If l_intLigne > 0 Then l_sb.Append("</row>")
            l_sb.Append("</sheetData>")
            If _colFusions.Count > 0 Then
                l_sb.AppendFormat("<mergeCells count=""{0}"">", _colFusions.Count)
                For Each l_rctFusion As Rectangle In _colFusions
                    ' Arguments go row first, then column, with the exclusive bounds turned back
                    ' into inclusive last cells.
                    l_sb.AppendFormat("<mergeCell ref=""{0}""/>", ExcelTools.GetRangeText(l_rctFusion.Top, l_rctFusion.Left, l_rctFusion.Bottom - 1, l_rctFusion.Right - 1))
                Next
                l_sb.Append("</mergeCells>")
            End If
            l_sb.Append("</worksheet>")
            Return l_sb.ToString
        End Function

        ' XML d'une cellule
        Private Shared Function f_XmlCellule(ByVal p_strReference As String, ByVal p_oCellule As claCellule, ByVal p_colStyles As List(Of String)) As String
            Dim l_oValeur As Object = p_oCellule.Valeur
            Dim l_strFormat As String = p_oCellule.Format
            Dim l_strStyle As String
            Dim l_strContenu As String = ""
            Dim l_strType As String = ""

            If TypeOf l_oValeur Is Date Then
                ' With no format, a date at midnight gets dd/mm/yyyy; any other time of day adds
                ' hh:mm.
                If l_strFormat Is Nothing Then l_strFormat = If(CDate(l_oValeur).TimeOfDay.Ticks = 0, "dd/mm/yyyy", "dd/mm/yyyy hh:mm")
                ' ToOADate gives a day count with the time as a fraction; for example, 06:00 adds
                ' .25. Invariant culture keeps the decimal point.
                l_strContenu = "<v>" & CDate(l_oValeur).ToOADate.ToString(CultureInfo.InvariantCulture) & "</v>"
            ElseIf TypeOf l_oValeur Is Boolean Then
                ' Excel booleans are written as 1 or 0.
                l_strType = " t=""b"""
                l_strContenu = "<v>" & If(CBool(l_oValeur), "1", "0") & "</v>"
            ElseIf l_oValeur IsNot Nothing AndAlso (TypeOf l_oValeur Is Byte OrElse TypeOf l_oValeur Is Short OrElse TypeOf l_oValeur Is Integer OrElse TypeOf l_oValeur Is Long _
                    OrElse TypeOf l_oValeur Is Single OrElse TypeOf l_oValeur Is Double OrElse TypeOf l_oValeur Is Decimal) Then
                ' Invariant culture writes 1.5 rather than a culture's 1,5.
                l_strContenu = "<v>" & Convert.ToString(l_oValeur, CultureInfo.InvariantCulture) & "</v>"
            ElseIf l_oValeur IsNot Nothing AndAlso l_oValeur IsNot DBNull.Value Then
                l_strType = " t=""inlineStr"""
                ' An inline string avoids a shared strings part. xml:space preserve keeps leading
                ' and trailing spaces, and the text is escaped.
                l_strContenu = "<is><t xml:space=""preserve"">" & f_Xml(Convert.ToString(l_oValeur)) & "</t></is>"
            End If

            ' The key is format|type|thickness. A Nothing format leaves the first part empty; for
            ' example, a cell with no format and no border gives |0|0.
            l_strStyle = String.Concat(l_strFormat, "|", p_oCellule.TypeTrait, "|", p_oCellule.Epaisseur)
            If Not p_colStyles.Contains(l_strStyle) Then p_colStyles.Add(l_strStyle)
            ' The style index is + 1 because f_Styles puts the default style first, at position 0.
            Return String.Format("<c r=""{0}"" s=""{1}""{2}>{3}</c>", p_strReference, p_colStyles.IndexOf(l_strStyle) + 1, l_strType, l_strContenu)
        End Function

        ' styles.xml : le style 0 par défaut, puis un style par combinaison utilisée
        Private Shared Function f_Styles(ByVal p_colStyles As List(Of String)) As String
            Dim l_colFormats As New List(Of String)
            ' Border 0 is the empty border, shared by the default style and by every style key
            ' ending in |0|0.
            Dim l_colBordures As New List(Of String) From {"|0|0"}
            ' Style 0 is the default. Each later style follows the order of p_colStyles, so
            ' position i + 1 is the s value of that key.
            Dim l_sbXfs As New StringBuilder("<xf numFmtId=""0"" fontId=""0"" fillId=""0"" borderId=""0""/>")
            Dim l_sb As New StringBuilder

            For Each l_strStyle As String In p_colStyles
                Dim l_tabParties() As String = l_strStyle.Split("|"c)
                ' The border key leaves out the format, so styles that differ only by format share
                ' one border element.
                Dim l_strBordure As String = "|" & l_tabParties(1) & "|" & l_tabParties(2)
                Dim l_intFormat As Integer = 0

                ' An empty format part keeps numFmtId 0, Excel's General format.
                If l_tabParties(0).Length > 0 Then
                    If Not l_colFormats.Contains(l_tabParties(0)) Then l_colFormats.Add(l_tabParties(0))
                    ' Custom formats are numbered from 164 in order of first use. For example,
                    ' 0.00 then dd/mm/yyyy give 164 and 165.
                    l_intFormat = 164 + l_colFormats.IndexOf(l_tabParties(0))
                End If
                If Not l_colBordures.Contains(l_strBordure) Then l_colBordures.Add(l_strBordure)
                l_sbXfs.AppendFormat("<xf numFmtId=""{0}"" fontId=""0"" fillId=""0"" borderId=""{1}"" applyNumberFormat=""1"" applyBorder=""1""/>", l_intFormat, l_colBordures.IndexOf(l_strBordure))
            Next

            l_sb.Append("<styleSheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"">")
            If l_colFormats.Count > 0 Then
                l_sb.AppendFormat("<numFmts count=""{0}"">", l_colFormats.Count)
                For l_intIdx As Integer = 0 To l_colFormats.Count - 1
                    ' The ids repeat the numbering used at 309, so each style points to its own
                    ' format code.
                    l_sb.AppendFormat("<numFmt numFmtId=""{0}"" formatCode=""{1}""/>", 164 + l_intIdx, f_Xml(l_colFormats(l_intIdx)))
                Next
                l_sb.Append("</numFmts>")
            End If
            l_sb.Append("<fonts count=""1""><font><sz val=""11""/><name val=""Calibri""/></font></fonts>")
            ' The first two fills are none and gray125, as the format reserves them at indexes 0
            ' and 1.
            l_sb.Append("<fills count=""2""><fill><patternFill patternType=""none""/></fill><fill><patternFill patternType=""gray125""/></fill></fills>")
            l_sb.AppendFormat("<borders count=""{0}"">", l_colBordures.Count)
            ' Borders are written in list order, so each index matches the borderId given in the
            ' styles.
            For Each l_strBordure As String In l_colBordures
                Dim l_tabParties() As String = l_strBordure.Split("|"c)
                ' The key starts with a pipe, so parts 1 and 2 hold the type and the thickness.
                Dim l_strTrait As String = f_Trait(CInt(l_tabParties(1)), CInt(l_tabParties(2)))

                If l_strTrait Is Nothing Then
                    l_sb.Append("<border><left/><right/><top/><bottom/><diagonal/></border>")
                Else
                    ' Only the top edge is drawn, in automatic color.
                    l_sb.AppendFormat("<border><left/><right/><top style=""{0}""><color auto=""1""/></top><bottom/><diagonal/></border>", l_strTrait)
                End If
            Next
            l_sb.Append("</borders>")
            l_sb.Append("<cellStyleXfs count=""1""><xf numFmtId=""0"" fontId=""0"" fillId=""0"" borderId=""0""/></cellStyleXfs>")
            ' The count includes the default style in addition to one per style key.
            l_sb.AppendFormat("<cellXfs count=""{0}"">{1}</cellXfs>", p_colStyles.Count + 1, l_sbXfs)
            l_sb.Append("</styleSheet>")
            Return l_sb.ToString
        End Function

        ' Style de trait Excel (Nothing : pas de trait)
        Private Shared Function f_Trait(ByVal p_intTypeTrait As Integer, ByVal p_intEpaisseur As Integer) As String
            Select Case p_intTypeTrait
                ' Solid line: thickness 3 or more gives thick, 2 gives medium, anything lower
                ' gives thin.
                Case 1
                    If p_intEpaisseur >= 3 Then Return "thick"
                    If p_intEpaisseur = 2 Then Return "medium"
                    Return "thin"
                Case 2
                    ' Dashes: thickness 2 or more gives mediumDashed.
                    Return If(p_intEpaisseur >= 2, "mediumDashed", "dashed")
                Case 3
                    ' Dotted lines ignore thickness.
                    Return "dotted"
                Case Else
                    ' Type 0 or any unknown type gives no border.
                    Return Nothing
            End Select
        End Function

        Private Shared Function f_Xml(ByVal p_strTexte As String) As String
            ' Replaces <, >, &, " and ' with XML entities so text and attribute values stay well
            ' formed.
            Return SecurityElement.Escape(p_strTexte)
        End Function

        Private Shared Sub f_Ecrire(ByVal p_oArchive As ZipArchive, ByVal p_strNom As String, ByVal p_strXml As String)
            ' UTF-8 without a byte order mark matches the declaration written first. Disposing the
            ' writer closes the entry, which must happen before the next CreateEntry in Create
            ' mode.
            Using l_oEcrivain As New StreamWriter(p_oArchive.CreateEntry(p_strNom).Open(), New UTF8Encoding(False))
                l_oEcrivain.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>")
                l_oEcrivain.Write(p_strXml)
            End Using
        End Sub

#End Region

    End Class

End Namespace
