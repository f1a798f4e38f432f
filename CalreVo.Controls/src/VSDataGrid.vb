Imports System.Drawing.Printing

''' <summary>
''' DataGrid of the list and picker forms. Its columns are VSDataGridTextBoxColumn. It reports the
''' clicks with the cell under the mouse, keeps its own selection of rows (RowSelectionEnabled:
''' click, Ctrl+click, Shift+click) drawn through SetRowBrushes, fits the column widths
''' (CalcAutosize), can move columns by dragging their header (AllowColumnMoving), and exports or
''' prints the rows of its bound list.
''' </summary>
Public Class VSDataGrid
    Inherits DataGrid

#Region "Variables"

    Private _blnRowSelectionEnabled As Boolean = False
    Private _oRowSelectionBackColor As Color = Color.LightBlue
    Private _oRowSelectionForeColor As Color = Color.Black
    Private _blnUseAlternateColor As Boolean = True
    Private _blnAllowColumnMoving As Boolean = False
    Private _lstSelection As New List(Of Integer)
    Private _intLigneAncre As Integer = -1
    Private _intColonneDeplacee As Integer = -1
    Private _strSelectionSignalee As String = String.Empty
    ' Liste liée suivie avant la liaison de la grille (voir DataSource)
    Private _oListe As ComponentModel.IBindingList

    Private _blnExportColumnHeaders As Boolean = True
    Private _strExportStartStepMessage As String = "Ouverture du tableur"
    Private _strExportLinesStepMessage As String = "Transfert des lignes #1 à #2"
    Private _strExportWriteStepMessage As String = "Enregistrement du fichier"

    Private _strBreakMappingName As String = String.Empty
    Private _blnBreakSumPrinted As Boolean = False
    Private _strBreakSumText As String = String.Empty
    Private _blnReportSumPrinted As Boolean = False
    Private _strReportSumText As String = String.Empty
    Private _oImpression As New VSGrilleImpression

#End Region

#Region "Evènements"

    Public Event LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs)
    Public Event RightClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs)
    Public Shadows Event DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs)
    Public Event ColumnHeaderLeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs)
    Public Event ColumnHeaderRightClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs)
    Public Event BackgroundRightClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs)
    ''' <summary>Raised along an export; setting Cancel stops it.</summary>
    Public Event ProcessingStep(ByVal sender As Object, ByRef e As VSProcessingStepEventArgs)
    ''' <summary>The current row or the selection of rows changed.</summary>
    Public Event SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Liste de la grille. Mono garde les lignes sélectionnées de la liste remplacée, hors de la
    ''' nouvelle : la sélection est vidée avant. La grille suit aussi les changements de la liste
    ''' avant sa liaison (f_Liste_Changee).
    ''' </summary>
    Public Shadows Property DataSource() As Object
        Get
            Return MyBase.DataSource
        End Get
        Set(ByVal value As Object)
            Me.ResetSelection()
            Dim oListe As ComponentModel.IBindingList = TryCast(value, ComponentModel.IBindingList)
            If Not oListe Is Nothing AndAlso Not oListe Is _oListe Then
                If Not _oListe Is Nothing Then RemoveHandler _oListe.ListChanged, AddressOf f_Liste_Changee
                _oListe = oListe
                AddHandler _oListe.ListChanged, AddressOf f_Liste_Changee
            End If
            MyBase.DataSource = value
        End Set
    End Property

    ''' <summary>Ligne courante, -1 quand la liste n'a pas de ligne (Mono donne alors 0).</summary>
    Public Shadows Property CurrentRowIndex() As Integer
        Get
            If f_Nb_Lignes() = 0 Then Return -1
            Return MyBase.CurrentRowIndex
        End Get
        Set(ByVal value As Integer)
            MyBase.CurrentRowIndex = value
        End Set
    End Property

    ''' <summary>True lets the user select several rows (Ctrl and Shift clicks).</summary>
    Public Property RowSelectionEnabled() As Boolean
        Get
            Return _blnRowSelectionEnabled
        End Get
        Set(ByVal value As Boolean)
            _blnRowSelectionEnabled = value
            If Not value Then _lstSelection.Clear()
            Me.Invalidate()
        End Set
    End Property

    Public Property RowSelectionBackColor() As Color
        Get
            Return _oRowSelectionBackColor
        End Get
        Set(ByVal value As Color)
            _oRowSelectionBackColor = value
        End Set
    End Property

    Public Property RowSelectionForeColor() As Color
        Get
            Return _oRowSelectionForeColor
        End Get
        Set(ByVal value As Color)
            _oRowSelectionForeColor = value
        End Set
    End Property

    ''' <summary>False draws every row with the back colour of the grid (no alternate colour).</summary>
    Public Property UseAlternateColor() As Boolean
        Get
            Return _blnUseAlternateColor
        End Get
        Set(ByVal value As Boolean)
            _blnUseAlternateColor = value
        End Set
    End Property

    ''' <summary>True lets the user move a column by dragging its header onto another one.</summary>
    Public Property AllowColumnMoving() As Boolean
        Get
            Return _blnAllowColumnMoving
        End Get
        Set(ByVal value As Boolean)
            _blnAllowColumnMoving = value
        End Set
    End Property

    ''' <summary>False leaves the column headers out of the exports.</summary>
    Public Property ExportColumnHeaders() As Boolean
        Get
            Return _blnExportColumnHeaders
        End Get
        Set(ByVal value As Boolean)
            _blnExportColumnHeaders = value
        End Set
    End Property

    Public Property ExportStartStepMessage() As String
        Get
            Return _strExportStartStepMessage
        End Get
        Set(ByVal value As String)
            _strExportStartStepMessage = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Step text of a block of exported rows; #1 and #2 are its first and last rows.</summary>
    Public Property ExportLinesStepMessage() As String
        Get
            Return _strExportLinesStepMessage
        End Get
        Set(ByVal value As String)
            _strExportLinesStepMessage = If(value, String.Empty)
        End Set
    End Property

    Public Property ExportWriteStepMessage() As String
        Get
            Return _strExportWriteStepMessage
        End Get
        Set(ByVal value As String)
            _strExportWriteStepMessage = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Column whose change of value starts a new printed page (empty: none).</summary>
    Public Property BreakMappingName() As String
        Get
            Return _strBreakMappingName
        End Get
        Set(ByVal value As String)
            _strBreakMappingName = If(value, String.Empty)
        End Set
    End Property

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

    ''' <summary>Bottom of the last printed line.</summary>
    Public ReadOnly Property CurrentYPrint() As Integer
        Get
            Return _oImpression.CurrentY
        End Get
    End Property

    ''' <summary>Width of all the columns, in pixels.</summary>
    Public ReadOnly Property AllColumnsWidth() As Integer
        Get
            Dim intLargeur As Integer = 0
            For Each oColonne As DataGridColumnStyle In f_Colonnes()
                intLargeur += oColonne.Width
            Next
            Return intLargeur
        End Get
    End Property

    ''' <summary>Height of the header and of all the rows, in pixels.</summary>
    Public ReadOnly Property AllRowsHeight() As Integer
        Get
            Return (f_Nb_Lignes() + 1) * Math.Max(Me.PreferredRowHeight, Me.Font.Height + 3)
        End Get
    End Property

    ''' <summary>Number of selected rows.</summary>
    Public ReadOnly Property GetSelection_Count() As Integer
        Get
            Return f_Selection.Count
        End Get
    End Property

    ''' <summary>First selected row, -1 when none.</summary>
    Public ReadOnly Property GetSelection_FirstRowIndex() As Integer
        Get
            Dim lstSelection As List(Of Integer) = f_Selection()
            Return If(lstSelection.Count = 0, -1, lstSelection(0))
        End Get
    End Property

    ''' <summary>Last selected row, -1 when none.</summary>
    Public ReadOnly Property GetSelection_LastRowIndex() As Integer
        Get
            Dim lstSelection As List(Of Integer) = f_Selection()
            Return If(lstSelection.Count = 0, -1, lstSelection(lstSelection.Count - 1))
        End Get
    End Property

#End Region

#Region "Sélection"

    ''' <summary>Selected row following p_intLigne, -1 after the last.</summary>
    Public Function GetSelection_NextRowIndex(ByVal p_intLigne As Integer) As Integer
        For Each intLigne As Integer In f_Selection()
            If intLigne > p_intLigne Then Return intLigne
        Next
        Return -1
    End Function

    ''' <summary>Selected row before p_intLigne, -1 before the first.</summary>
    Public Function GetSelection_PrevRowIndex(ByVal p_intLigne As Integer) As Integer
        Dim lstSelection As List(Of Integer) = f_Selection()
        For intIndex As Integer = lstSelection.Count - 1 To 0 Step -1
            If lstSelection(intIndex) < p_intLigne Then Return lstSelection(intIndex)
        Next
        Return -1
    End Function

    ''' <summary>Empties the selection of rows.</summary>
    Public Sub UnSelectAllRows()
        _lstSelection.Clear()
        _intLigneAncre = -1
        Me.ResetSelection()
        Me.Invalidate()
        f_Signaler_Selection()
    End Sub

    ''' <summary>Selects the row and makes it current; it joins the selection of rows.</summary>
    Public Overloads Sub [Select](ByVal row As Integer)
        If row < 0 OrElse row >= f_Nb_Lignes() Then Return
        ' Mono ne change la cellule courante que d'une grille dont la fenêtre existe
        If Not Me.IsHandleCreated Then Me.CreateHandle()
        If _blnRowSelectionEnabled AndAlso Not _lstSelection.Contains(row) Then
            _lstSelection.Add(row)
            _lstSelection.Sort()
        End If
        Me.CurrentRowIndex = row
        MyBase.Select(row)
        Me.Invalidate()
        f_Signaler_Selection()
    End Sub

    ''' <summary>
    ''' Brushes of a cell: the row selection colours for a selected row; otherwise the grid's back
    ''' colour when the alternate colour is off.
    ''' </summary>
    Public Sub SetRowBrushes(ByVal e As VSFormatCellEventArgs)
        If _blnRowSelectionEnabled AndAlso _lstSelection.Contains(e.Row) Then
            e.BackBrush = New SolidBrush(_oRowSelectionBackColor)
            e.ForeBrush = New SolidBrush(_oRowSelectionForeColor)
        ElseIf Not _blnUseAlternateColor AndAlso Not Me.IsSelected(e.Row) AndAlso e.Row <> Me.CurrentRowIndex Then
            e.BackBrush = New SolidBrush(Me.BackColor)
        End If
    End Sub

#End Region

#Region "Largeurs, export et impression"

    ''' <summary>Fits the Autosize columns to their header and to the texts of all the rows.</summary>
    Public Sub CalcAutosize()
        Dim oSource As CurrencyManager = f_Source()
        Using oGraphique As Graphics = Me.CreateGraphics()
            For Each oColonne As DataGridColumnStyle In f_Colonnes()
                Dim oVS As VSDataGridTextBoxColumn = TryCast(oColonne, VSDataGridTextBoxColumn)
                If oVS Is Nothing OrElse Not oVS.Autosize Then Continue For
                Dim sngLargeur As Single = oGraphique.MeasureString(If(oColonne.HeaderText, String.Empty), Me.HeaderFont).Width
                If Not oSource Is Nothing AndAlso Not oColonne.PropertyDescriptor Is Nothing Then
                    For intLigne As Integer = 0 To oSource.Count - 1
                        sngLargeur = Math.Max(sngLargeur, oGraphique.MeasureString(oVS.f_Texte(oVS.f_Valeur(oSource, intLigne)), Me.Font).Width)
                    Next
                End If
                oColonne.Width = CInt(Math.Ceiling(sngLargeur)) + 8
            Next
        End Using
    End Sub

    Public Function ExportCSV(ByVal p_strFichier As String, ByVal p_strSeparateur As String) As Boolean
        Return f_Tableau().ExporterCSV(p_strFichier, p_strSeparateur)
    End Function

    Public Function ExportOpenXML(ByVal p_strFichier As String) As Boolean
        Return f_Tableau().ExporterOpenXML(p_strFichier)
    End Function

    ''' <summary>Opens the rows in a new workbook of the spreadsheet program.</summary>
    Public Sub ExportExcel()
        f_Tableau().ExporterExcel()
    End Sub

    ''' <summary>Opens the rows in the program the system gives CSV files to (OpenOffice Calc).</summary>
    Public Sub ExportOpenOffice()
        f_Tableau().ExporterOpenOffice()
    End Sub

    ''' <summary>Starts the next printing at the first row.</summary>
    Public Sub InitPrint()
        _oImpression.Reinitialiser()
    End Sub

    ''' <summary>Prints one page of the rows at the given scale; e.HasMorePages tells whether rows remain.</summary>
    Public Sub PrintPage(ByVal e As PrintPageEventArgs, Optional ByVal p_sngEchelle As Single = 1)
        _oImpression.PrintPage(e, f_Tableau(), p_sngEchelle, Me.Font, Me.CaptionFont)
    End Sub

    ''' <summary>Prints the headers and the first p_intNbLignes rows in a frame at p_oPosition.</summary>
    Public Sub PrintFrame(ByVal e As PrintPageEventArgs, ByVal p_oPosition As Point, ByVal p_intNbLignes As Integer)
        _oImpression.PrintFrame(e, f_Tableau(), p_oPosition, p_intNbLignes, Me.Font)
    End Sub

#End Region

#Region "Evènements surchargés"

    ''' <summary>
    ''' Raises the click events with the cell under the mouse (before the grid acts, so a handler can
    ''' still change the sorting), and updates the selection of rows.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Dim oTest As HitTestInfo = Me.HitTest(e.X, e.Y)
        Dim oArguments As New VSCellPositionEventArgs(oTest.Column, oTest.Row, e.X, e.Y)

        Select Case oTest.Type
            Case HitTestType.Cell, HitTestType.RowHeader
                If e.Button = MouseButtons.Left Then
                    If _blnRowSelectionEnabled Then f_Selectionner(oTest.Row)
                    RaiseEvent LeftClick(Me, oArguments)
                ElseIf e.Button = MouseButtons.Right Then
                    RaiseEvent RightClick(Me, oArguments)
                End If
            Case HitTestType.ColumnHeader
                If e.Button = MouseButtons.Left Then
                    _intColonneDeplacee = oTest.Column
                    RaiseEvent ColumnHeaderLeftClick(Me, oArguments)
                ElseIf e.Button = MouseButtons.Right Then
                    RaiseEvent ColumnHeaderRightClick(Me, oArguments)
                End If
            Case Else
                If e.Button = MouseButtons.Right Then RaiseEvent BackgroundRightClick(Me, oArguments)
        End Select
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>A header dropped on another header moves its column there.</summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        Dim intSource As Integer = _intColonneDeplacee
        _intColonneDeplacee = -1
        If _blnAllowColumnMoving AndAlso intSource >= 0 AndAlso e.Button = MouseButtons.Left Then
            Dim oTest As HitTestInfo = Me.HitTest(e.X, e.Y)
            If oTest.Type = HitTestType.ColumnHeader AndAlso oTest.Column >= 0 AndAlso oTest.Column <> intSource Then
                f_Deplacer_Colonne(intSource, oTest.Column)
                Return
            End If
        End If
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        Dim oPoint As Point = Me.PointToClient(Control.MousePosition)
        Dim oTest As HitTestInfo = Me.HitTest(oPoint)
        RaiseEvent DoubleClick(Me, New VSCellPositionEventArgs(oTest.Column, oTest.Row, oPoint.X, oPoint.Y))
    End Sub

    ''' <summary>A new list starts with an empty selection of rows.</summary>
    Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
        _lstSelection.Clear()
        _intLigneAncre = -1
        _strSelectionSignalee = String.Empty
        MyBase.OnDataSourceChanged(e)
    End Sub

    ''' <summary>
    ''' Entering a read-only grid with no row edits nothing (Mono's DataGrid would open an editor on
    ''' the new-row line, which a read-only grid doesn't show, and fail).
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        If Me.ReadOnly AndAlso f_Nb_Lignes() = 0 Then Return
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
        MyBase.OnCurrentCellChanged(e)
        f_Signaler_Selection()
    End Sub

#End Region

#Region "Fonctions"

    ''' <summary>
    ''' Mono : la liste vide qui reçoit sa première ligne change la ligne courante de la grille avant
    ''' que celle-ci ait créé ses lignes (sauf la ligne d'ajout d'une grille modifiable) ; l'erreur,
    ''' que la DataView tait, laisse la grille bloquée sur la ligne 0. Abonné avant la liaison (voir
    ''' DataSource), ce gestionnaire relie d'abord la grille à sa liste. La dernière ligne, courante,
    ''' supprimée, la liste ne signale pas sa nouvelle position : la grille garderait une ligne
    ''' qu'elle n'a plus et le clic suivant la bloquerait. Refresh la signale.
    ''' </summary>
    Private Sub f_Liste_Changee(ByVal sender As Object, ByVal e As ComponentModel.ListChangedEventArgs)
        If Not sender Is MyBase.DataSource Then Return
        If e.ListChangedType = ComponentModel.ListChangedType.ItemDeleted AndAlso MyBase.CurrentRowIndex >= _oListe.Count Then f_Source().Refresh()
        If e.ListChangedType <> ComponentModel.ListChangedType.ItemAdded OrElse _oListe.Count <> 1 Then Return
        If Not Me.ReadOnly AndAlso _oListe.AllowNew Then Return
        MyBase.DataSource = Nothing
        MyBase.DataSource = _oListe
    End Sub

    ''' <summary>Bound list of the grid, Nothing before binding.</summary>
    Friend Function f_Source() As CurrencyManager
        If Me.DataSource Is Nothing OrElse Me.BindingContext Is Nothing Then Return Nothing
        Return TryCast(Me.BindingContext(Me.DataSource, Me.DataMember), CurrencyManager)
    End Function

    Private Function f_Nb_Lignes() As Integer
        Dim oSource As CurrencyManager = f_Source()
        Return If(oSource Is Nothing, 0, oSource.Count)
    End Function

    ''' <summary>Column styles of the table style in use (the first one).</summary>
    Friend Function f_Colonnes() As List(Of DataGridColumnStyle)
        Dim lstColonnes As New List(Of DataGridColumnStyle)
        If Me.TableStyles.Count = 0 Then Return lstColonnes
        For Each oColonne As DataGridColumnStyle In Me.TableStyles(0).GridColumnStyles
            lstColonnes.Add(oColonne)
        Next
        Return lstColonnes
    End Function

    ''' <summary>
    ''' Horizontal position of each column in the client area (row headers and scrolling included).
    ''' </summary>
    Friend Function f_Positions_Colonnes() As List(Of Integer)
        Dim lstPositions As New List(Of Integer)
        Dim intX As Integer = If(Me.TableStyles.Count > 0 AndAlso Me.TableStyles(0).RowHeadersVisible AndAlso Me.RowHeadersVisible, Me.RowHeaderWidth, 0)
        intX -= Me.HorizScrollBar.Value
        For Each oColonne As DataGridColumnStyle In f_Colonnes()
            lstPositions.Add(intX)
            intX += oColonne.Width
        Next
        Return lstPositions
    End Function

    ''' <summary>Selected rows in order: the row selection, or the current row.</summary>
    Private Function f_Selection() As List(Of Integer)
        If _blnRowSelectionEnabled Then
            _lstSelection.RemoveAll(Function(i As Integer) i >= f_Nb_Lignes())
            Return _lstSelection
        End If
        Dim lstSelection As New List(Of Integer)
        If Me.CurrentRowIndex >= 0 AndAlso Me.CurrentRowIndex < f_Nb_Lignes() Then lstSelection.Add(Me.CurrentRowIndex)
        Return lstSelection
    End Function

    ''' <summary>Click: the row alone; Ctrl+click: the row switched; Shift+click: the rows from the anchor.</summary>
    Private Sub f_Selectionner(ByVal p_intLigne As Integer)
        If p_intLigne < 0 Then Return
        Dim eTouches As Keys = Control.ModifierKeys
        If (eTouches And Keys.Shift) = Keys.Shift AndAlso _intLigneAncre >= 0 Then
            If (eTouches And Keys.Control) <> Keys.Control Then _lstSelection.Clear()
            For intLigne As Integer = Math.Min(_intLigneAncre, p_intLigne) To Math.Max(_intLigneAncre, p_intLigne)
                If Not _lstSelection.Contains(intLigne) Then _lstSelection.Add(intLigne)
            Next
        ElseIf (eTouches And Keys.Control) = Keys.Control Then
            If Not _lstSelection.Remove(p_intLigne) Then _lstSelection.Add(p_intLigne)
            _intLigneAncre = p_intLigne
        Else
            _lstSelection.Clear()
            _lstSelection.Add(p_intLigne)
            _intLigneAncre = p_intLigne
        End If
        _lstSelection.Sort()
        Me.Invalidate()
        f_Signaler_Selection()
    End Sub

    ''' <summary>Raises SelectionChanged when the current row or the selected rows differ from the last time.</summary>
    Private Sub f_Signaler_Selection()
        Dim strSelection As String = Me.CurrentRowIndex & ":" & String.Join(",", f_Selection().ConvertAll(Function(i As Integer) i.ToString).ToArray)
        If strSelection = _strSelectionSignalee Then Return
        _strSelectionSignalee = strSelection
        RaiseEvent SelectionChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Moves the column style p_intSource to the position p_intCible.</summary>
    Private Sub f_Deplacer_Colonne(ByVal p_intSource As Integer, ByVal p_intCible As Integer)
        Dim lstColonnes As List(Of DataGridColumnStyle) = f_Colonnes()
        If p_intSource >= lstColonnes.Count OrElse p_intCible >= lstColonnes.Count Then Return
        Dim oColonne As DataGridColumnStyle = lstColonnes(p_intSource)
        lstColonnes.RemoveAt(p_intSource)
        lstColonnes.Insert(p_intCible, oColonne)
        Me.TableStyles(0).GridColumnStyles.Clear()
        Me.TableStyles(0).GridColumnStyles.AddRange(lstColonnes.ToArray)
        Me.Invalidate()
    End Sub

    ''' <summary>Rows of the bound list as exported or printed, with the column headers when asked.</summary>
    Private Function f_Tableau() As VSGrilleTableau
        Dim oTableau As New VSGrilleTableau
        Dim oSource As CurrencyManager = f_Source()
        Dim lstColonnes As List(Of DataGridColumnStyle) = f_Colonnes()

        oTableau.Titre = Me.CaptionText
        oTableau.AvecEntetes = _blnExportColumnHeaders
        oTableau.MessageDebut = _strExportStartStepMessage
        oTableau.MessageLignes = _strExportLinesStepMessage
        oTableau.MessageEcriture = _strExportWriteStepMessage
        oTableau.Rupture = _strBreakMappingName
        oTableau.SousTotal = _blnBreakSumPrinted
        oTableau.TexteSousTotal = _strBreakSumText
        oTableau.Total = _blnReportSumPrinted
        oTableau.TexteTotal = _strReportSumText
        oTableau.Progression = AddressOf f_Etape_Traitement

        For Each oColonne As DataGridColumnStyle In lstColonnes
            Dim oDescription As New VSGrilleTableau.Colonne With {.Entete = oColonne.HeaderText, .Nom = oColonne.MappingName, .Largeur = oColonne.Width}
            Dim oVS As VSDataGridTextBoxColumn = TryCast(oColonne, VSDataGridTextBoxColumn)
            If Not oVS Is Nothing Then
                oDescription.Alignement = oVS.TextAlignment
                oDescription.Numerique = (oVS.ColumnType = eTextBoxColumnType.Entier OrElse oVS.ColumnType = eTextBoxColumnType.Numeric)
                oDescription.EstDate = (oVS.ColumnType = eTextBoxColumnType.Date OrElse oVS.ColumnType = eTextBoxColumnType.Date_Time)
                oDescription.AvecHeure = oVS.ColumnType = eTextBoxColumnType.Date_Time OrElse (Not String.IsNullOrEmpty(oVS.Format) AndAlso oVS.Format.Contains("H"))
                oDescription.FormatTableur = oVS.ExportFormat
            End If
            oTableau.Colonnes.Add(oDescription)
        Next

        If oSource Is Nothing Then Return oTableau
        ' Colonnes que la grille n'a pas encore liées à la source (jamais affichée) : liées ici
        For Each oColonne As DataGridColumnStyle In lstColonnes
            If oColonne.PropertyDescriptor Is Nothing Then oColonne.PropertyDescriptor = oSource.GetItemProperties.Find(oColonne.MappingName, True)
        Next
        For intLigne As Integer = 0 To oSource.Count - 1
            Dim aoValeurs(lstColonnes.Count - 1) As Object
            Dim astrTextes(lstColonnes.Count - 1) As String
            For intColonne As Integer = 0 To lstColonnes.Count - 1
                Dim oVS As VSDataGridTextBoxColumn = TryCast(lstColonnes(intColonne), VSDataGridTextBoxColumn)
                If oVS Is Nothing OrElse oVS.PropertyDescriptor Is Nothing Then Continue For
                aoValeurs(intColonne) = oVS.f_Valeur(oSource, intLigne)
                astrTextes(intColonne) = oVS.f_Texte(aoValeurs(intColonne))
            Next
            oTableau.Valeurs.Add(aoValeurs)
            oTableau.Textes.Add(astrTextes)
        Next
        Return oTableau
    End Function

    Private Function f_Etape_Traitement(ByVal p_intPourcent As Integer, ByVal p_strTexte As String) As Boolean
        Dim oArguments As New VSProcessingStepEventArgs(p_intPourcent, p_strTexte)
        RaiseEvent ProcessingStep(Me, oArguments)
        Return oArguments.Cancel
    End Function

#End Region

End Class
