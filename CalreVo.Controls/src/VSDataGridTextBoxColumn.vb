Imports System.Globalization

''' <summary>
''' Column of a VSDataGrid. It formats its values by type (numbers with thousands, decimals, unit
''' and zero handling; dates with their format, a date not after MinDate shown empty; booleans as a
''' check box), raises CellFormat before drawing each cell so the form can change the brushes, and
''' tells the grid's bars whether it is filtered (FilterVisible) and summed (SumVisible).
''' </summary>
Public Class VSDataGridTextBoxColumn
    Inherits DataGridTextBoxColumn

    Private _intColonne As Integer
    Private _eColumnType As eTextBoxColumnType = eTextBoxColumnType.Texte
    Private _eZeroValue As eTextBoxZero = eTextBoxZero.Affiche
    Private _eTextAlignment As StringAlignment = StringAlignment.Near
    Private _blnAutosize As Boolean = False
    Private _blnThousandsVisible As Boolean = False
    Private _intDecimalDigits As Integer = -1
    Private _strRightUnit As String = String.Empty
    Private _blnFilterVisible As Boolean = True
    Private _strExportFormat As String = String.Empty
    Private _dteMinDate As Date = Date.MinValue
    Private _blnSumVisible As Boolean = False

    ''' <summary>Raised before each cell is drawn, with the brushes the grid would use.</summary>
    Public Event CellFormat As VSFormatCellEventHandler

#Region "Constructeurs"

    ''' <summary>p_intColonne is the position of the column, given back in CellFormat.</summary>
    Public Sub New(ByVal p_intColonne As Integer)
        MyBase.New()
        _intColonne = p_intColonne
    End Sub

#End Region

#Region "Propriétés"

    Public Property ColumnType() As eTextBoxColumnType
        Get
            Return _eColumnType
        End Get
        Set(ByVal value As eTextBoxColumnType)
            _eColumnType = value
        End Set
    End Property

    ''' <summary>How a zero is shown: "0" (Affiche) or an empty cell.</summary>
    Public Property ZeroValue() As eTextBoxZero
        Get
            Return _eZeroValue
        End Get
        Set(ByVal value As eTextBoxZero)
            _eZeroValue = value
        End Set
    End Property

    Public Property TextAlignment() As StringAlignment
        Get
            Return _eTextAlignment
        End Get
        Set(ByVal value As StringAlignment)
            _eTextAlignment = value
            Select Case value
                Case StringAlignment.Center
                    Me.Alignment = HorizontalAlignment.Center
                Case StringAlignment.Far
                    Me.Alignment = HorizontalAlignment.Right
                Case Else
                    Me.Alignment = HorizontalAlignment.Left
            End Select
        End Set
    End Property

    ''' <summary>True lets CalcAutosize fit the width to the header and the texts.</summary>
    Public Property Autosize() As Boolean
        Get
            Return _blnAutosize
        End Get
        Set(ByVal value As Boolean)
            _blnAutosize = value
        End Set
    End Property

    Public Property ThousandsVisible() As Boolean
        Get
            Return _blnThousandsVisible
        End Get
        Set(ByVal value As Boolean)
            _blnThousandsVisible = value
        End Set
    End Property

    ''' <summary>Decimals shown; -1 shows the value's own decimals.</summary>
    Public Property DecimalDigits() As Integer
        Get
            Return _intDecimalDigits
        End Get
        Set(ByVal value As Integer)
            _intDecimalDigits = value
        End Set
    End Property

    ''' <summary>Unit written after a number.</summary>
    Public Property RightUnit() As String
        Get
            Return _strRightUnit
        End Get
        Set(ByVal value As String)
            _strRightUnit = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>False leaves the column without a box in the filter bar.</summary>
    Public Property FilterVisible() As Boolean
        Get
            Return _blnFilterVisible
        End Get
        Set(ByVal value As Boolean)
            _blnFilterVisible = value
        End Set
    End Property

    ''' <summary>Number format of the column in a spreadsheet export.</summary>
    Public Property ExportFormat() As String
        Get
            Return _strExportFormat
        End Get
        Set(ByVal value As String)
            _strExportFormat = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Dates not after MinDate are shown empty.</summary>
    Public Property MinDate() As Date
        Get
            Return _dteMinDate
        End Get
        Set(ByVal value As Date)
            _dteMinDate = value
        End Set
    End Property

    ''' <summary>True shows the total of the column in the sum bar.</summary>
    Public Property SumVisible() As Boolean
        Get
            Return _blnSumVisible
        End Get
        Set(ByVal value As Boolean)
            _blnSumVisible = value
        End Set
    End Property

#End Region

#Region "Méthodes"

    ''' <summary>Value of the column for a row of the bound list.</summary>
    Friend Function f_Valeur(ByVal p_oSource As CurrencyManager, ByVal p_intLigne As Integer) As Object
        Return Me.GetColumnValueAtRow(p_oSource, p_intLigne)
    End Function

    ''' <summary>Text shown for a value.</summary>
    Friend Function f_Texte(ByVal p_oValeur As Object) As String
        If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return String.Empty

        Select Case _eColumnType
            Case eTextBoxColumnType.Entier, eTextBoxColumnType.Numeric
                If Not IsNumeric(p_oValeur) Then Return p_oValeur.ToString
                Dim dblValeur As Double = CDbl(p_oValeur)
                If dblValeur = 0 AndAlso _eZeroValue <> eTextBoxZero.Affiche Then Return String.Empty
                Dim strFormat As String = If(_blnThousandsVisible, "#,##0", "0")
                If _intDecimalDigits > 0 Then
                    strFormat &= "." & New String("0"c, _intDecimalDigits)
                ElseIf _intDecimalDigits < 0 AndAlso _eColumnType = eTextBoxColumnType.Numeric Then
                    strFormat &= ".##########"
                End If
                Dim strTexte As String = dblValeur.ToString(strFormat, CultureInfo.CurrentCulture)
                If _strRightUnit.Length > 0 Then strTexte &= " " & _strRightUnit
                Return strTexte

            Case eTextBoxColumnType.Date, eTextBoxColumnType.Date_Time
                If Not TypeOf p_oValeur Is Date Then Return p_oValeur.ToString
                Dim dteValeur As Date = CDate(p_oValeur)
                If dteValeur <= _dteMinDate Then Return String.Empty
                Dim strFormat As String = Me.Format
                If String.IsNullOrEmpty(strFormat) Then strFormat = If(_eColumnType = eTextBoxColumnType.Date, "dd/MM/yyyy", "dd/MM/yyyy HH:mm")
                Return dteValeur.ToString(strFormat, CultureInfo.CurrentCulture)

            Case eTextBoxColumnType.ColumnTime
                If TypeOf p_oValeur Is Date Then Return CDate(p_oValeur).ToString("HH:mm", CultureInfo.CurrentCulture)
                If Not IsNumeric(p_oValeur) Then Return p_oValeur.ToString
                Dim intMinutes As Integer = CInt(p_oValeur)
                If intMinutes = 0 AndAlso _eZeroValue <> eTextBoxZero.Affiche Then Return String.Empty
                Return If(intMinutes < 0, "-", "") & (Math.Abs(intMinutes) \ 60).ToString & ":" & (Math.Abs(intMinutes) Mod 60).ToString("00")

            Case eTextBoxColumnType.ColBool
                Return If(VsDataGridViewCell.f_Est_Coche(p_oValeur), "X", String.Empty)

            Case Else
                If TypeOf p_oValeur Is IFormattable AndAlso Not String.IsNullOrEmpty(Me.Format) Then
                    Return CType(p_oValeur, IFormattable).ToString(Me.Format, CultureInfo.CurrentCulture)
                End If
                Return p_oValeur.ToString
        End Select
    End Function

    ''' <summary>
    ''' Draws a cell: CellFormat may change the brushes; the grid's row selection colours come in
    ''' through SetRowBrushes.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim oArguments As New VSFormatCellEventArgs(_intColonne, rowNum, backBrush, foreBrush)
        RaiseEvent CellFormat(Me, oArguments)

        g.FillRectangle(oArguments.BackBrush, bounds)
        Dim oValeur As Object = Me.GetColumnValueAtRow(source, rowNum)
        If _eColumnType = eTextBoxColumnType.ColBool Then
            Dim intCote As Integer = Math.Min(13, Math.Max(0, bounds.Height - 4))
            If intCote > 0 Then
                Dim oCase As New Rectangle(bounds.X + (bounds.Width - intCote) \ 2, bounds.Y + (bounds.Height - intCote) \ 2, intCote, intCote)
                ControlPaint.DrawCheckBox(g, oCase, ButtonState.Flat Or If(VsDataGridViewCell.f_Est_Coche(oValeur), ButtonState.Checked, ButtonState.Normal))
            End If
            Return
        End If

        Dim oFormat As New StringFormat With {.Alignment = _eTextAlignment, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        Dim oZone As New RectangleF(bounds.X + 2, bounds.Y, Math.Max(0, bounds.Width - 4), bounds.Height)
        g.DrawString(f_Texte(oValeur), Me.DataGridTableStyle.DataGrid.Font, oArguments.ForeBrush, oZone, oFormat)
    End Sub

#End Region

End Class

''' <summary>
''' Column of a VSDataGrid that shows a column of the row related to the bound row (through a data
''' relation), e.g. the label of a code.
''' </summary>
Public Class VSDataGridJoinTextBoxColumn
    Inherits VSDataGridTextBoxColumn

    Private _strRelation As String
    Private _oColonneLiee As DataColumn

    Public Sub New(ByVal p_intColonne As Integer, ByVal p_strRelation As String, ByVal p_oColonneLiee As DataColumn)
        MyBase.New(p_intColonne)
        _strRelation = p_strRelation
        _oColonneLiee = p_oColonneLiee
    End Sub

    ''' <summary>Value of the related row's column, DBNull when there is no related row.</summary>
    Protected Overrides Function GetColumnValueAtRow(ByVal source As CurrencyManager, ByVal rowNum As Integer) As Object
        Dim oVueLigne As DataRowView = TryCast(source.List(rowNum), DataRowView)
        If oVueLigne Is Nothing OrElse Not oVueLigne.Row.Table.ParentRelations.Contains(_strRelation) Then Return DBNull.Value
        Dim oLiee As DataRow = oVueLigne.Row.GetParentRow(_strRelation)
        If oLiee Is Nothing OrElse Not oLiee.Table.Columns.Contains(_oColonneLiee.ColumnName) Then Return DBNull.Value
        Return oLiee(_oColonneLiee.ColumnName)
    End Function

End Class
