Imports System.Drawing.Printing

''' <summary>
''' Exports and printing of the VSDataGridView: the visible columns whose ExportVisible is set, the
''' rows in their displayed order, with the texts the grid shows.
''' </summary>
Partial Public Class VSDataGridView

#Region "Variables"

    Private _strTitle As String = String.Empty
    Private _strSubTitle As String = String.Empty
    Private _oTitleFont As Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
    Private _blnPrintRowHeaders As Boolean = False
    Private _strBreakMappingName As String = String.Empty
    Private _blnBreakSumPrinted As Boolean = False
    Private _strBreakSumText As String = String.Empty
    Private _blnReportSumPrinted As Boolean = False
    Private _strReportSumText As String = String.Empty
    Private _oImpression As New VSGrilleImpression

#End Region

#Region "Propriétés"

    ''' <summary>Title of the exports and of the first printed page.</summary>
    Public Property Title() As String
        Get
            Return _strTitle
        End Get
        Set(ByVal value As String)
            _strTitle = If(value, String.Empty)
        End Set
    End Property

    Public Property SubTitle() As String
        Get
            Return _strSubTitle
        End Get
        Set(ByVal value As String)
            _strSubTitle = If(value, String.Empty)
        End Set
    End Property

    Public Property TitleFont() As Font
        Get
            Return _oTitleFont
        End Get
        Set(ByVal value As Font)
            _oTitleFont = value
        End Set
    End Property

    ''' <summary>True prints the row headers as a first column.</summary>
    Public Property PrintRowHeaders() As Boolean
        Get
            Return _blnPrintRowHeaders
        End Get
        Set(ByVal value As Boolean)
            _blnPrintRowHeaders = value
        End Set
    End Property

    ''' <summary>Data column whose change of value starts a new printed page (empty: none).</summary>
    Public Property BreakMappingName() As String
        Get
            Return _strBreakMappingName
        End Get
        Set(ByVal value As String)
            _strBreakMappingName = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>True prints the sub-total of the numbers before each page break.</summary>
    Public Property BreakSumPrinted() As Boolean
        Get
            Return _blnBreakSumPrinted
        End Get
        Set(ByVal value As Boolean)
            _blnBreakSumPrinted = value
        End Set
    End Property

    Public Property BreakSumText() As String
        Get
            Return _strBreakSumText
        End Get
        Set(ByVal value As String)
            _strBreakSumText = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>True prints the grand total of the numbers at the end.</summary>
    Public Property ReportSumPrinted() As Boolean
        Get
            Return _blnReportSumPrinted
        End Get
        Set(ByVal value As Boolean)
            _blnReportSumPrinted = value
        End Set
    End Property

    Public Property ReportSumText() As String
        Get
            Return _strReportSumText
        End Get
        Set(ByVal value As String)
            _strReportSumText = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Width of all the printed columns, in pixels.</summary>
    Public ReadOnly Property AllColumnsWidth() As Integer
        Get
            Dim intLargeur As Integer = 0
            For Each oColonne As VSGrilleTableau.Colonne In f_Tableau(False).Colonnes
                intLargeur += oColonne.Largeur
            Next
            Return intLargeur
        End Get
    End Property

    ''' <summary>Height of the column headers and of all the rows, in pixels.</summary>
    Public ReadOnly Property AllRowsHeight() As Integer
        Get
            Dim intHauteur As Integer = If(Me.ColumnHeadersVisible, Me.ColumnHeadersHeight, 0)
            For Each oLigne As DataGridViewRow In Me.Rows
                If Not oLigne.IsNewRow AndAlso oLigne.Visible Then intHauteur += oLigne.Height
            Next
            Return intHauteur
        End Get
    End Property

#End Region

#Region "Export et impression"

    ''' <summary>Writes the grid to a CSV file; False when stopped through ProcessingStep.</summary>
    Public Function ExportCSV(ByVal p_strFichier As String, ByVal p_strSeparateur As String) As Boolean
        Return f_Tableau(True).ExporterCSV(p_strFichier, p_strSeparateur)
    End Function

    ''' <summary>Writes the grid to an OpenXML workbook (.xlsx).</summary>
    Public Function ExportOpenXML(ByVal p_strFichier As String) As Boolean
        Return f_Tableau(True).ExporterOpenXML(p_strFichier)
    End Function

    ''' <summary>Opens the grid in a new workbook of the spreadsheet program.</summary>
    Public Sub ExportExcel()
        f_Tableau(True).ExporterExcel()
    End Sub

    ''' <summary>Opens the grid in the program the system gives CSV files to (OpenOffice Calc).</summary>
    Public Sub ExportOpenOffice()
        f_Tableau(True).ExporterOpenOffice()
    End Sub

    ''' <summary>
    ''' Prints one page of the grid at the given scale; e.HasMorePages tells whether rows remain.
    ''' </summary>
    Public Sub PrintPage(ByVal e As PrintPageEventArgs, Optional ByVal p_sngEchelle As Single = 1)
        _oImpression.PrintPage(e, f_Tableau(False), p_sngEchelle, Me.Font, _oTitleFont)
    End Sub

#End Region

#Region "Fonctions"

    ''' <summary>
    ''' The exported (or printed) contents: the visible columns with ExportVisible, the row headers
    ''' when printed, each row's values and shown texts.
    ''' </summary>
    Private Function f_Tableau(ByVal p_blnExport As Boolean) As VSGrilleTableau
        Dim oTableau As New VSGrilleTableau
        Dim lstColonnes As New List(Of DataGridViewColumn)
        Dim blnEntetesLignes As Boolean = (Not p_blnExport) AndAlso _blnPrintRowHeaders AndAlso Me.RowHeadersVisible

        oTableau.Titre = _strTitle
        oTableau.SousTitre = _strSubTitle
        oTableau.Rupture = _strBreakMappingName
        oTableau.SousTotal = _blnBreakSumPrinted
        oTableau.TexteSousTotal = _strBreakSumText
        oTableau.Total = _blnReportSumPrinted
        oTableau.TexteTotal = _strReportSumText
        oTableau.Progression = AddressOf f_Etape_Traitement

        If blnEntetesLignes Then oTableau.Colonnes.Add(New VSGrilleTableau.Colonne With {.Largeur = Me.RowHeadersWidth})
        For Each oColonne As DataGridViewColumn In Me.Columns
            lstColonnes.Add(oColonne)
        Next
        lstColonnes.Sort(Function(a As DataGridViewColumn, b As DataGridViewColumn) a.DisplayIndex.CompareTo(b.DisplayIndex))
        lstColonnes.RemoveAll(Function(c As DataGridViewColumn) Not c.Visible OrElse (TypeOf c Is VSDataGridViewColumn AndAlso Not CType(c, VSDataGridViewColumn).ExportVisible))

        For Each oColonne As DataGridViewColumn In lstColonnes
            Dim oDescription As New VSGrilleTableau.Colonne With {.Entete = oColonne.HeaderText, .Nom = oColonne.DataPropertyName, .Largeur = oColonne.Width}
            Dim oVS As VSDataGridViewColumn = TryCast(oColonne, VSDataGridViewColumn)
            If Not oVS Is Nothing Then
                oDescription.Alignement = oVS.TextAlignment
                oDescription.Numerique = (oVS.ColumnType = eTextBoxColumnType.Entier OrElse oVS.ColumnType = eTextBoxColumnType.Numeric)
                oDescription.EstDate = (oVS.ColumnType = eTextBoxColumnType.Date OrElse oVS.ColumnType = eTextBoxColumnType.Date_Time)
                oDescription.AvecHeure = (oVS.ColumnType = eTextBoxColumnType.Date_Time)
            End If
            oTableau.Colonnes.Add(oDescription)
        Next

        For Each oLigne As DataGridViewRow In Me.Rows
            If oLigne.IsNewRow OrElse Not oLigne.Visible Then Continue For
            Dim intDecalage As Integer = If(blnEntetesLignes, 1, 0)
            Dim aoValeurs(lstColonnes.Count - 1 + intDecalage) As Object
            Dim astrTextes(lstColonnes.Count - 1 + intDecalage) As String
            If blnEntetesLignes Then
                aoValeurs(0) = oLigne.HeaderCell.Value
                astrTextes(0) = CStr(oLigne.HeaderCell.FormattedValue)
            End If
            For intColonne As Integer = 0 To lstColonnes.Count - 1
                Dim oCellule As DataGridViewCell = oLigne.Cells(lstColonnes(intColonne).Index)
                Dim oVS As VSDataGridViewColumn = TryCast(lstColonnes(intColonne), VSDataGridViewColumn)
                aoValeurs(intColonne + intDecalage) = oCellule.Value
                If Not oVS Is Nothing AndAlso oVS.ColumnType = eTextBoxColumnType.ColBool Then
                    astrTextes(intColonne + intDecalage) = If(VsDataGridViewCell.f_Est_Coche(oCellule.Value), "X", String.Empty)
                Else
                    astrTextes(intColonne + intDecalage) = f_Texte_Cellule(oCellule)
                End If
            Next
            oTableau.Valeurs.Add(aoValeurs)
            oTableau.Textes.Add(astrTextes)
        Next
        Return oTableau
    End Function

    ''' <summary>Text the cell shows; for a list column, the label of its code.</summary>
    Private Function f_Texte_Cellule(ByVal p_oCellule As DataGridViewCell) As String
        Dim oValeur As Object = p_oCellule.Value
        If oValeur Is Nothing OrElse IsDBNull(oValeur) Then Return String.Empty
        Dim oVS As VSDataGridViewColumn = TryCast(p_oCellule.OwningColumn, VSDataGridViewColumn)
        If Not oVS Is Nothing AndAlso Not oVS.List Is Nothing Then
            For Each oItem As VSDataGridViewItemDataSource In oVS.List
                If oItem.Code = oValeur.ToString Then Return oItem.Libelle
            Next
        End If
        Dim oTexte As Object = p_oCellule.FormattedValue
        If oTexte Is Nothing Then Return oValeur.ToString
        Return oTexte.ToString
    End Function

    ''' <summary>Raises ProcessingStep; True when the handler asked to stop.</summary>
    Private Function f_Etape_Traitement(ByVal p_intPourcent As Integer, ByVal p_strTexte As String) As Boolean
        Dim oArguments As New VSProcessingStepEventArgs(p_intPourcent, p_strTexte)
        RaiseEvent ProcessingStep(Me, oArguments)
        Return oArguments.Cancel
    End Function

#End Region

End Class
