Imports System.Drawing.Printing

''' <summary>
''' Prints a VSGrilleTableau page by page: the title and sub-title on the first page, the column
''' headers on every page, the rows until the page is full, a new page when the value of the
''' break column changes (with its sub-total), and the grand total at the end. It keeps the next
''' row to print between two pages, and CurrentY, the bottom of the last printed line.
''' </summary>
Friend Class VSGrilleImpression

    ''' <summary>
    ''' Index of the next row to print. It survives between PrintPage calls, and 0 also means that
    ''' the titles are still to be printed.
    ''' </summary>
    Private _intLigne As Integer = 0
    Private _intCurrentY As Integer = 0
    ''' <summary>
    ''' The two sums are allocated on the first page and kept across pages until Reinitialiser.
    ''' Group sums restart at each break.
    ''' </summary>
    Private _adblSousTotal() As Double
    Private _adblTotal() As Double

    Public ReadOnly Property CurrentY() As Integer
        Get
            Return _intCurrentY
        End Get
    End Property

    ''' <summary>Starts the next printing at the first row.</summary>
    Public Sub Reinitialiser()
        _intLigne = 0
        _adblSousTotal = Nothing
        _adblTotal = Nothing
    End Sub

    ''' <summary>
    ''' Prints one page of the table from the next row, at the scale given, and sets HasMorePages.
    ''' </summary>
    Public Sub PrintPage(ByVal e As PrintPageEventArgs, ByVal p_oTableau As VSGrilleTableau, ByVal p_sngEchelle As Single, ByVal p_oPolice As Font, ByVal p_oPoliceTitre As Font)
        ' A zero or negative scale falls back to 1 so that fonts and widths never collapse.
        Dim sngEchelle As Single = If(p_sngEchelle <= 0, 1.0F, p_sngEchelle)
        Dim intNbColonnes As Integer = p_oTableau.Colonnes.Count
        If _adblTotal Is Nothing Then
            ReDim _adblTotal(intNbColonnes - 1)
            ReDim _adblSousTotal(intNbColonnes - 1)
        End If

        ' Scaled copies of the fonts are created for this page and disposed at its end. Header and
        ' total lines always use bold.
        Using oPolice As New Font(p_oPolice.FontFamily, p_oPolice.Size * sngEchelle, p_oPolice.Style), _
              oPoliceGras As New Font(p_oPolice.FontFamily, p_oPolice.Size * sngEchelle, FontStyle.Bold), _
              oPoliceTitre As New Font(p_oPoliceTitre.FontFamily, p_oPoliceTitre.Size * sngEchelle, p_oPoliceTitre.Style)

            ' The row height is the font's line height plus a margin of 4 units, scaled: a 14-unit
            ' font at scale 1 gives 18.
            Dim intHauteur As Integer = CInt(oPolice.GetHeight(e.Graphics) + 4 * sngEchelle)
            Dim intY As Integer = e.MarginBounds.Top

            ' Titles appear only on the page that starts with row 0, that is the first page.
            If _intLigne = 0 Then
                For Each strTitre As String In New String() {p_oTableau.Titre, p_oTableau.SousTitre}
                    If String.IsNullOrEmpty(strTitre) Then Continue For
                    e.Graphics.DrawString(strTitre, oPoliceTitre, Brushes.Black, e.MarginBounds.Left, intY)
                    intY += CInt(oPoliceTitre.GetHeight(e.Graphics) + 4 * sngEchelle)
                Next
            End If

            If p_oTableau.AvecEntetes Then
                f_Imprimer_Ligne(e.Graphics, p_oTableau, p_oTableau.Colonnes.ConvertAll(Function(c As VSGrilleTableau.Colonne) c.Entete).ToArray, e.MarginBounds.Left, intY, intHauteur, sngEchelle, oPoliceGras, Brushes.LightGray)
                intY += intHauteur
            End If

            ' The break column is found by its name, ignoring case. Empty names never match, so an
            ' empty Rupture gives -1 and there are no breaks.
            Dim intRupture As Integer = p_oTableau.Colonnes.FindIndex(Function(c As VSGrilleTableau.Colonne) c.Nom.Length > 0 AndAlso String.Equals(c.Nom, p_oTableau.Rupture, StringComparison.OrdinalIgnoreCase))
            Dim intPremiere As Integer = _intLigne
            While _intLigne < p_oTableau.Textes.Count
                ' A break is only checked from the second row printed on this page, so the page
                ' that opens a new group does not break again at once.
                If intRupture >= 0 AndAlso _intLigne > 0 AndAlso _intLigne > intPremiere AndAlso f_Rupture(p_oTableau, intRupture, _intLigne) Then
                    If p_oTableau.SousTotal Then
                        ' The group's sub-total goes at the bottom of the page it ends on, before
                        ' the next group moves to a new page.
                        intY = f_Imprimer_Somme(e.Graphics, p_oTableau, _adblSousTotal, p_oTableau.TexteSousTotal, e.MarginBounds.Left, intY, intHauteur, sngEchelle, oPoliceGras)
                    End If
                    ' The sums of the finished group are cleared. _intLigne still points at the
                    ' first row of the new group, which the next page prints.
                    ReDim _adblSousTotal(intNbColonnes - 1)
                    _intCurrentY = intY
                    e.HasMorePages = True
                    Return
                End If
                ' The page is full when the next row would cross the bottom margin. At least one
                ' row is always printed, so an oversized row cannot produce endless empty pages.
                If intY + intHauteur > e.MarginBounds.Bottom AndAlso _intLigne > intPremiere Then
                    _intCurrentY = intY
                    e.HasMorePages = True
                    Return
                End If
                f_Imprimer_Ligne(e.Graphics, p_oTableau, p_oTableau.Textes(_intLigne), e.MarginBounds.Left, intY, intHauteur, sngEchelle, oPolice, Nothing)
                ' The row is summed only once it has been printed, so a row pushed to the next
                ' page is not counted twice.
                f_Cumuler(p_oTableau, _intLigne)
                intY += intHauteur
                _intLigne += 1
            End While

            ' After the last row, the last group still needs its sub-total, because no break
            ' closes it.
            If intRupture >= 0 AndAlso p_oTableau.SousTotal Then
                intY = f_Imprimer_Somme(e.Graphics, p_oTableau, _adblSousTotal, p_oTableau.TexteSousTotal, e.MarginBounds.Left, intY, intHauteur, sngEchelle, oPoliceGras)
            End If
            If p_oTableau.Total Then
                intY = f_Imprimer_Somme(e.Graphics, p_oTableau, _adblTotal, p_oTableau.TexteTotal, e.MarginBounds.Left, intY, intHauteur, sngEchelle, oPoliceGras)
            End If
            _intCurrentY = intY
        End Using

        e.HasMorePages = False
        ' CurrentY was set before this call, so it keeps the bottom of the last line. Only the row
        ' and the sums are reset, ready for the next print job.
        Reinitialiser()
    End Sub

    ''' <summary>
    ''' Prints the headers and at most p_intNbLignes rows at p_oPosition inside a frame, on the
    ''' current page only.
    ''' </summary>
    Public Sub PrintFrame(ByVal e As PrintPageEventArgs, ByVal p_oTableau As VSGrilleTableau, ByVal p_oPosition As Point, ByVal p_intNbLignes As Integer, ByVal p_oPolice As Font)
        ' The frame uses the given font unscaled (scale 1) and does not move _intLigne, so it does
        ' not disturb a page-by-page print.
        Using oPoliceGras As New Font(p_oPolice, FontStyle.Bold)
            Dim intHauteur As Integer = CInt(p_oPolice.GetHeight(e.Graphics) + 4)
            Dim intY As Integer = p_oPosition.Y
            f_Imprimer_Ligne(e.Graphics, p_oTableau, p_oTableau.Colonnes.ConvertAll(Function(c As VSGrilleTableau.Colonne) c.Entete).ToArray, p_oPosition.X, intY, intHauteur, 1, oPoliceGras, Brushes.LightGray)
            intY += intHauteur
            ' Math.Min keeps the loop inside the table when fewer rows exist than asked for.
            For intLigne As Integer = 0 To Math.Min(p_intNbLignes, p_oTableau.Textes.Count) - 1
                f_Imprimer_Ligne(e.Graphics, p_oTableau, p_oTableau.Textes(intLigne), p_oPosition.X, intY, intHauteur, 1, p_oPolice, Nothing)
                intY += intHauteur
            Next
            Dim intLargeur As Integer = 0
            For Each oColonne As VSGrilleTableau.Colonne In p_oTableau.Colonnes
                intLargeur += oColonne.Largeur
            Next
            ' The frame's width is the sum of the unscaled column widths, matching the scale of 1
            ' used for the cells. Its height runs from the header's top to the bottom of the last
            ' row.
            e.Graphics.DrawRectangle(Pens.Black, p_oPosition.X, p_oPosition.Y, intLargeur, intY - p_oPosition.Y)
            ' Only CurrentY is updated, so the caller can place further content below the frame.
            _intCurrentY = intY
        End Using
    End Sub

#Region "Fonctions"

    Private Shared Sub f_Imprimer_Ligne(ByVal p_oGraphique As Graphics, ByVal p_oTableau As VSGrilleTableau, ByVal p_astrTextes() As String, ByVal p_intX As Integer, ByVal p_intY As Integer, ByVal p_intHauteur As Integer, ByVal p_sngEchelle As Single, ByVal p_oPolice As Font, ByVal p_oFond As Brush)
        Dim intX As Integer = p_intX
        For intColonne As Integer = 0 To p_oTableau.Colonnes.Count - 1
            Dim oColonne As VSGrilleTableau.Colonne = p_oTableau.Colonnes(intColonne)
            ' Each cell's width is scaled, and cells are laid left to right from p_intX. The texts
            ' array must have at least one entry per column.
            Dim oCase As New Rectangle(intX, p_intY, CInt(oColonne.Largeur * p_sngEchelle), p_intHauteur)
            If Not p_oFond Is Nothing Then p_oGraphique.FillRectangle(p_oFond, oCase)
            p_oGraphique.DrawRectangle(Pens.Gray, oCase)
            Dim oFormat As New StringFormat With {.Alignment = oColonne.Alignement, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            ' The text is inset by 2 units on each side, kept on one line and cut with an
            ' ellipsis. Nothing prints as empty.
            p_oGraphique.DrawString(If(p_astrTextes(intColonne), String.Empty), p_oPolice, Brushes.Black, New RectangleF(oCase.X + 2, oCase.Y, oCase.Width - 4, oCase.Height), oFormat)
            intX += oCase.Width
        Next
    End Sub

    ''' <summary>Prints a total line: the label in the first column, the sums under the numbers.</summary>
    Private Shared Function f_Imprimer_Somme(ByVal p_oGraphique As Graphics, ByVal p_oTableau As VSGrilleTableau, ByVal p_adblSommes() As Double, ByVal p_strTexte As String, ByVal p_intX As Integer, ByVal p_intY As Integer, ByVal p_intHauteur As Integer, ByVal p_sngEchelle As Single, ByVal p_oPolice As Font) As Integer
        Dim astrTextes(p_oTableau.Colonnes.Count - 1) As String
        For intColonne As Integer = 0 To p_oTableau.Colonnes.Count - 1
            ' Only numeric columns show a sum. The format uses the current culture and keeps at
            ' most two decimals: 1234.567 gives 1,234.57 with an English culture.
            If p_oTableau.Colonnes(intColonne).Numerique Then astrTextes(intColonne) = p_adblSommes(intColonne).ToString("#,##0.##")
        Next
        ' The label goes in the first column only when that column has no sum.
        If astrTextes.Length > 0 AndAlso String.IsNullOrEmpty(astrTextes(0)) Then astrTextes(0) = p_strTexte
        f_Imprimer_Ligne(p_oGraphique, p_oTableau, astrTextes, p_intX, p_intY, p_intHauteur, p_sngEchelle, p_oPolice, Brushes.WhiteSmoke)
        ' Returns the Y just below the line so that the caller can chain the sub-total and the
        ' total lines.
        Return p_intY + p_intHauteur
    End Function

    Private Sub f_Cumuler(ByVal p_oTableau As VSGrilleTableau, ByVal p_intLigne As Integer)
        For intColonne As Integer = 0 To p_oTableau.Colonnes.Count - 1
            If Not p_oTableau.Colonnes(intColonne).Numerique Then Continue For
            ' Sums come from the raw values, not from the shown texts, so the display format does
            ' not affect the totals.
            Dim oValeur As Object = p_oTableau.Valeurs(p_intLigne)(intColonne)
            ' Empty, DBNull and non-numeric values are skipped instead of raising an error on
            ' conversion.
            If oValeur Is Nothing OrElse IsDBNull(oValeur) OrElse Not IsNumeric(oValeur) Then Continue For
            _adblSousTotal(intColonne) += CDbl(oValeur)
            _adblTotal(intColonne) += CDbl(oValeur)
        Next
    End Sub

    ''' <summary>True when the break column's text differs from the row before.</summary>
    Private Shared Function f_Rupture(ByVal p_oTableau As VSGrilleTableau, ByVal p_intColonne As Integer, ByVal p_intLigne As Integer) As Boolean
        ' The shown texts are compared case-sensitively, so two values that display alike are
        ' treated as one group. The row must be at least 1.
        Return Not String.Equals(p_oTableau.Textes(p_intLigne)(p_intColonne), p_oTableau.Textes(p_intLigne - 1)(p_intColonne))
    End Function

#End Region

End Class
