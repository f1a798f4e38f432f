''' <summary>
''' Bar under a VSDataGrid showing, under each column whose SumVisible is set, the total of the
''' column over the rows of the grid's list (filtered rows only), formatted as the column formats
''' its values. Calculate recomputes the totals.
''' </summary>
Public Class VSDataGridSumBar
    Inherits UserControl

    Private WithEvents _oDataGrid As VSDataGrid
    ''' <summary>
    ''' Keys are column indexes in the order of f_Colonnes, and values are already-formatted totals.
    ''' OnPaint draws only the columns found here.
    ''' </summary>
    Private _dicSommes As New Dictionary(Of Integer, String)

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        Me.Height = 20
    End Sub

    ''' <summary>Grid whose columns are summed.</summary>
    Public Property DataGrid() As VSDataGrid
        Get
            Return _oDataGrid
        End Get
        Set(ByVal value As VSDataGrid)
            _oDataGrid = value
            ' Dropping the old totals keeps totals from the previous grid from being painted under
            ' the new one until Calculate runs again.
            _dicSommes.Clear()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Recomputes the totals of the summed columns.</summary>
    Public Sub Calculate()
        _dicSommes.Clear()
        If Not _oDataGrid Is Nothing Then
            Dim oSource As CurrencyManager = _oDataGrid.f_Source()
            Dim lstColonnes As List(Of DataGridColumnStyle) = _oDataGrid.f_Colonnes()
            For intColonne As Integer = 0 To lstColonnes.Count - 1
                Dim oVS As VSDataGridTextBoxColumn = TryCast(lstColonnes(intColonne), VSDataGridTextBoxColumn)
                ' A skipped column gets no entry, so nothing is drawn under it. A missing source
                ' skips every column.
                If oVS Is Nothing OrElse Not oVS.SumVisible OrElse oVS.PropertyDescriptor Is Nothing OrElse oSource Is Nothing Then Continue For
                Dim dblSomme As Double = 0
                For intLigne As Integer = 0 To oSource.Count - 1
                    Dim oValeur As Object = oVS.f_Valeur(oSource, intLigne)
                    ' Values that are null, DBNull or not numeric add nothing. For example, 2,
                    ' DBNull and 3 give 5.
                    If Not oValeur Is Nothing AndAlso Not IsDBNull(oValeur) AndAlso IsNumeric(oValeur) Then dblSomme += CDbl(oValeur)
                Next
                ' Formatting through the column's f_Texte keeps its rules, so a zero total is
                ' shown empty when ZeroValue is not Affiche.
                _dicSommes(intColonne) = oVS.f_Texte(dblSomme)
            Next
        End If
        Me.Invalidate()
    End Sub

    ''' <summary>Draws each total under its column, aligned as the column.</summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If _oDataGrid Is Nothing OrElse _dicSommes.Count = 0 Then Return
        Dim lstColonnes As List(Of DataGridColumnStyle) = _oDataGrid.f_Colonnes()
        Dim lstPositions As List(Of Integer) = _oDataGrid.f_Positions_Colonnes()
        ' This is the grid's left edge in this bar's coordinates. For example, grid at screen X
        ' 110 and bar at 104 gives 6.
        Dim intDecalage As Integer = Me.PointToClient(_oDataGrid.PointToScreen(Point.Empty)).X
        For Each oPaire As KeyValuePair(Of Integer, String) In _dicSommes
            ' Columns may have been removed since Calculate, so indexes past the end are ignored.
            If oPaire.Key >= lstColonnes.Count Then Continue For
            Dim oVS As VSDataGridTextBoxColumn = TryCast(lstColonnes(oPaire.Key), VSDataGridTextBoxColumn)
            ' The 2-pixel inset on each side matches the text inset used when cells are painted.
            Dim oZone As New RectangleF(intDecalage + lstPositions(oPaire.Key) + 2, 0, lstColonnes(oPaire.Key).Width - 4, Me.Height)
            Dim oFormat As New StringFormat With {.Alignment = If(oVS Is Nothing, StringAlignment.Far, oVS.TextAlignment), .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
            Using oPinceau As New SolidBrush(Me.ForeColor)
                e.Graphics.DrawString(oPaire.Value, Me.Font, oPinceau, oZone, oFormat)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Column positions move on scroll and resize, so only a repaint is needed. The totals are not
    ''' recomputed.
    ''' </summary>
    Private Sub _oDataGrid_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles _oDataGrid.Scroll, _oDataGrid.Resize
        Me.Invalidate()
    End Sub

End Class
