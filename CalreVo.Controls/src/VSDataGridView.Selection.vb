''' <summary>
''' Selection, copy and context menu of the VSDataGridView. After every change of selection the
''' grid works out what is selected: the cells (CurrentSelectionCells), the rows whose selectable
''' cells are all selected (CurrentSelectionRows), the columns whose cells are all selected
''' (CurrentSelectionColumns), and the kind of the whole (CurrentSelectionType).
''' </summary>
Partial Public Class VSDataGridView

#Region "Variables"

    Private _eTypeSelection As eDataGridViewTypeSelection = eDataGridViewTypeSelection.None
    Private _eTypeDemande As eDataGridViewTypeSelection = eDataGridViewTypeSelection.Cells
    Private _dicLignes As New Dictionary(Of Integer, Integer)
    Private _dicColonnes As New Dictionary(Of Integer, Integer)
    Private _dicCellules As New Dictionary(Of String, sDataGridViewCellCoordinate)
    Private _intMiseAJour As Integer = 0
    Private _blnSelectionChangee As Boolean = False
    Private _intLigneAncre As Integer = -1
    Private _strSignature As String = String.Empty

    Private _oCopie As New VsDataGridViewCopie
    Private _oMenu As ContextMenuStrip

    Private _blnAllowGridManageCopyPasteCut As Boolean = True
    Private _blnActivateColumnSelectionOnClick As Boolean = False
    Private _blnAutomaticSelectionOnRightClick As Boolean = False

#End Region

#Region "Evènements"

    ''' <summary>Ctrl+C (or Ctrl+X) when the grid does not copy by itself.</summary>
    Public Event UserQueryCopy(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>Ctrl+V when the grid does not paste by itself.</summary>
    Public Event UserQueryPaste(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>Ctrl+Z.</summary>
    Public Event UserQueryUndo(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>Ctrl+Y.</summary>
    Public Event UserQueryRedo(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Propriétés"

    Public ReadOnly Property CurrentSelectionType() As eDataGridViewTypeSelection
        Get
            f_Actualiser_Selection()
            Return _eTypeSelection
        End Get
    End Property

    ''' <summary>Rows whose selectable cells are all selected (key and value: row index).</summary>
    Public ReadOnly Property CurrentSelectionRows() As Dictionary(Of Integer, Integer)
        Get
            f_Actualiser_Selection()
            Return _dicLignes
        End Get
    End Property

    ''' <summary>Columns whose cells are all selected (key and value: column index).</summary>
    Public ReadOnly Property CurrentSelectionColumns() As Dictionary(Of Integer, Integer)
        Get
            f_Actualiser_Selection()
            Return _dicColonnes
        End Get
    End Property

    ''' <summary>Every selected cell, by row then column.</summary>
    Public ReadOnly Property CurrentSelectionCells() As Dictionary(Of String, sDataGridViewCellCoordinate)
        Get
            f_Actualiser_Selection()
            Return _dicCellules
        End Get
    End Property

    ''' <summary>The copy made by the last Copier.</summary>
    Public ReadOnly Property GetCopieEnCours() As VsDataGridViewCopie
        Get
            Return _oCopie
        End Get
    End Property

    ''' <summary>
    ''' True: Ctrl+C, Ctrl+X and Ctrl+V copy, cut and paste inside the grid. False: they raise
    ''' UserQueryCopy and UserQueryPaste for the form to act.
    ''' </summary>
    Public Property AllowGridManageCopyPasteCut() As Boolean
        Get
            Return _blnAllowGridManageCopyPasteCut
        End Get
        Set(ByVal value As Boolean)
            _blnAllowGridManageCopyPasteCut = value
        End Set
    End Property

    ''' <summary>True makes a click on a column header select the whole column.</summary>
    Public Property ActivateColumnSelectionOnClick() As Boolean
        Get
            Return _blnActivateColumnSelectionOnClick
        End Get
        Set(ByVal value As Boolean)
            _blnActivateColumnSelectionOnClick = value
        End Set
    End Property

    ''' <summary>True makes a right click on an unselected cell select it first.</summary>
    Public Property AutomaticSelectionOnRightClick() As Boolean
        Get
            Return _blnAutomaticSelectionOnRightClick
        End Get
        Set(ByVal value As Boolean)
            _blnAutomaticSelectionOnRightClick = value
        End Set
    End Property

#End Region

#Region "Méthodes de sélection"

    ''' <summary>Selects the row p_intLigne only and makes it current.</summary>
    Public Sub RowSelectionChange(ByVal p_intLigne As Integer)
        f_Debut_Selection()
        Try
            Me.ClearSelection()
            f_Selectionner_Ligne(p_intLigne, True)
        Finally
            f_Fin_Selection()
        End Try
    End Sub

    ''' <summary>Adds the row p_intLigne to the selection.</summary>
    Public Sub RowSelectionAdd(ByVal p_intLigne As Integer)
        f_Debut_Selection()
        Try
            f_Selectionner_Ligne(p_intLigne, False)
        Finally
            f_Fin_Selection()
        End Try
    End Sub

    ''' <summary>Adds the column p_intColonne to the selection (a selectable, visible column).</summary>
    Public Sub ColumnSelectionAdd(ByVal p_intColonne As Integer)
        f_Debut_Selection()
        Try
            f_Selectionner_Colonne(p_intColonne)
        Finally
            f_Fin_Selection()
        End Try
    End Sub

    ''' <summary>Selects every row.</summary>
    Public Sub SelectAllRows()
        f_Debut_Selection()
        Try
            Me.ClearSelection()
            For intLigne As Integer = 0 To Me.Rows.Count - 1
                f_Selectionner_Ligne(intLigne, False)
            Next
        Finally
            f_Fin_Selection()
        End Try
    End Sub

    ''' <summary>Selects every selectable column.</summary>
    Public Sub SelectAllColumns()
        f_Debut_Selection()
        Try
            Me.ClearSelection()
            For intColonne As Integer = 0 To Me.Columns.Count - 1
                f_Selectionner_Colonne(intColonne)
            Next
        Finally
            f_Fin_Selection()
        End Try
    End Sub

#End Region

#Region "Copie"

    ''' <summary>
    ''' Copies the selected cells: the copy keeps the kind of the selection, its top-left cell as
    ''' origin and, for each cell, its offset from the origin and its value. The rows of the copy are
    ''' marked Copied.
    ''' </summary>
    Public Sub Copier()
        f_Actualiser_Selection()
        For Each oLigne As DataGridViewRow In Me.Rows
            Dim oVSLigne As VSDataGridViewRow = TryCast(oLigne, VSDataGridViewRow)
            If Not oVSLigne Is Nothing AndAlso oVSLigne.Copied Then oVSLigne.Copied = False
        Next
        If _dicCellules.Count = 0 Then
            _oCopie = New VsDataGridViewCopie
            Me.Invalidate()
            Return
        End If

        Dim intColonneMin As Integer = Integer.MaxValue
        Dim intLigneMin As Integer = Integer.MaxValue
        For Each oCoordonnee As sDataGridViewCellCoordinate In _dicCellules.Values
            intColonneMin = Math.Min(intColonneMin, oCoordonnee.Column)
            intLigneMin = Math.Min(intLigneMin, oCoordonnee.Row)
        Next

        _oCopie = New VsDataGridViewCopie(_eTypeSelection, intColonneMin, intLigneMin)
        For Each oCoordonnee As sDataGridViewCellCoordinate In _dicCellules.Values
            _oCopie.Add(New VsDataGridViewCopyElement(oCoordonnee.Column - intColonneMin, oCoordonnee.Row - intLigneMin, _
                                                      Me.Rows(oCoordonnee.Row).Cells(oCoordonnee.Column).Value))
            Dim oVSLigne As VSDataGridViewRow = TryCast(Me.Rows(oCoordonnee.Row), VSDataGridViewRow)
            If Not oVSLigne Is Nothing Then oVSLigne.Copied = True
        Next

        If _blnActivateEnhancedCopyMode Then
            Try
                Clipboard.SetText(f_Texte_Selection())
            Catch ex As Exception
                ' Presse-papiers indisponible : la copie interne reste faite
            End Try
        End If
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Pastes the copy from the top-left selected cell (or the current cell): each copied value goes
    ''' to the cell at the same offset. Cells outside the grid, hidden or read-only are skipped.
    ''' </summary>
    Private Sub f_Coller()
        If _oCopie.Count = 0 Then Return
        f_Actualiser_Selection()
        Dim oDestination As sDataGridViewCellCoordinate
        If _dicCellules.Count > 0 Then
            oDestination.Column = Integer.MaxValue
            oDestination.Row = Integer.MaxValue
            For Each oCoordonnee As sDataGridViewCellCoordinate In _dicCellules.Values
                oDestination.Column = Math.Min(oDestination.Column, oCoordonnee.Column)
                oDestination.Row = Math.Min(oDestination.Row, oCoordonnee.Row)
            Next
        ElseIf Not Me.CurrentCell Is Nothing Then
            oDestination = New sDataGridViewCellCoordinate(Me.CurrentCell.ColumnIndex, Me.CurrentCell.RowIndex)
        Else
            Return
        End If

        For Each oElement As VsDataGridViewCopyElement In _oCopie
            Dim intColonne As Integer = oDestination.Column + oElement.Decalage_Reference_X
            Dim intLigne As Integer = oDestination.Row + oElement.Decalage_Reference_Y
            If intColonne < 0 OrElse intColonne >= Me.Columns.Count OrElse intLigne < 0 OrElse intLigne >= Me.Rows.Count Then Continue For
            If Me.Rows(intLigne).IsNewRow OrElse Not Me.Columns(intColonne).Visible Then Continue For
            Dim oCellule As DataGridViewCell = Me.Rows(intLigne).Cells(intColonne)
            If oCellule.ReadOnly Then Continue For
            oCellule.Value = oElement.Valeur
        Next
        Me.Invalidate()
    End Sub

    ''' <summary>Empties the selected cells that can be written (cut).</summary>
    Private Sub f_Effacer_Selection()
        f_Actualiser_Selection()
        For Each oCoordonnee As sDataGridViewCellCoordinate In _dicCellules.Values
            Dim oCellule As DataGridViewCell = Me.Rows(oCoordonnee.Row).Cells(oCoordonnee.Column)
            If oCellule.ReadOnly Then Continue For
            Dim oColonne As VSDataGridViewColumn = TryCast(Me.Columns(oCoordonnee.Column), VSDataGridViewColumn)
            If Not oColonne Is Nothing AndAlso oColonne.ColumnType = eTextBoxColumnType.ColBool Then
                oCellule.Value = False
            Else
                oCellule.Value = DBNull.Value
            End If
        Next
    End Sub

    ''' <summary>True when the cell belongs to the pending copy.</summary>
    Private Function f_Est_Dans_Copie(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer) As Boolean
        For Each oElement As VsDataGridViewCopyElement In _oCopie
            If _oCopie.OriginColumn + oElement.Decalage_Reference_X = p_intColonne AndAlso _oCopie.OriginRow + oElement.Decalage_Reference_Y = p_intLigne Then Return True
        Next
        Return False
    End Function

    ''' <summary>Selected cells as text: one line per row, cells separated by tabs.</summary>
    Private Function f_Texte_Selection() As String
        Dim oTexte As New System.Text.StringBuilder
        Dim intLigne As Integer = -1
        For Each oCoordonnee As sDataGridViewCellCoordinate In _dicCellules.Values
            If intLigne <> -1 Then oTexte.Append(If(oCoordonnee.Row = intLigne, vbTab, vbCrLf))
            intLigne = oCoordonnee.Row
            oTexte.Append(CStr(Me.Rows(oCoordonnee.Row).Cells(oCoordonnee.Column).FormattedValue))
        Next
        Return oTexte.ToString
    End Function

#End Region

#Region "Evènements surchargés"

    Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
        If _intMiseAJour > 0 Then
            _blnSelectionChangee = True
            Return
        End If
        f_Calculer_Selection()
        MyBase.OnSelectionChanged(e)
    End Sub

    ''' <summary>
    ''' Row header and header column clicks select the row; with ActivateColumnSelectionOnClick a
    ''' column header click selects the column (Ctrl adds, Shift extends rows). A right click selects
    ''' the cell under the mouse when AutomaticSelectionOnRightClick is set.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Dim oTest As HitTestInfo = Me.HitTest(e.X, e.Y)
        Dim blnAjout As Boolean = (Control.ModifierKeys And Keys.Control) = Keys.Control
        Dim blnEtendre As Boolean = (Control.ModifierKeys And Keys.Shift) = Keys.Shift

        If oTest.Type = DataGridViewHitTestType.Cell AndAlso f_Est_Selectionnable(oTest.ColumnIndex) AndAlso e.Button = MouseButtons.Left Then
            _eTypeDemande = eDataGridViewTypeSelection.Cells
            _intLigneAncre = oTest.RowIndex
        End If

        ' Cellule déjà sélectionnée avant le clic. Au clic droit, la grille de Mono sélectionne la
        ' cellule (ou la ligne) seule et met la cellule courante en édition : la sélection d'avant
        ' est rendue, l'édition annulée (la terminer enregistrerait la valeur vide de sa liste)
        Dim blnSelectionnee As Boolean = oTest.Type = DataGridViewHitTestType.Cell AndAlso Me.Rows(oTest.RowIndex).Cells(oTest.ColumnIndex).Selected
        Dim lstLignes As List(Of DataGridViewRow) = Me.SelectedRows.Cast(Of DataGridViewRow).ToList
        Dim lstCellules As List(Of DataGridViewCell) = Me.SelectedCells.Cast(Of DataGridViewCell).ToList
        f_Debut_Selection()
        Try
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Right Then
                If Me.IsCurrentCellInEditMode Then Me.CancelEdit()
                Me.ClearSelection()
                If Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then lstLignes.ForEach(Sub(o) o.Selected = True) Else lstCellules.ForEach(Sub(o) o.Selected = True)
            End If
            If e.Button = MouseButtons.Left Then
                f_Selection_Clic(oTest, blnAjout, blnEtendre)
            ElseIf e.Button = MouseButtons.Right AndAlso _blnAutomaticSelectionOnRightClick AndAlso oTest.Type = DataGridViewHitTestType.Cell Then
                If Not blnSelectionnee Then
                    If f_Est_Selectionnable(oTest.ColumnIndex) Then
                        _eTypeDemande = eDataGridViewTypeSelection.Cells
                        Me.ClearSelection()
                        Me.CurrentCell = Me.Rows(oTest.RowIndex).Cells(oTest.ColumnIndex)
                        Me.Rows(oTest.RowIndex).Cells(oTest.ColumnIndex).Selected = True
                    Else
                        f_Selection_Clic(oTest, False, False)
                    End If
                End If
            End If
        Finally
            f_Fin_Selection()
        End Try
    End Sub

    ''' <summary>A right click opens the context menu built through ContextMenuShow.</summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button <> MouseButtons.Right Then Return
        Dim oTest As HitTestInfo = Me.HitTest(e.X, e.Y)
        _oMenu.Items.Clear()
        _oMenu.Items.Add("Copier", Nothing, AddressOf f_Menu_Copier)
        _oMenu.Items.Add("Coller", Nothing, AddressOf f_Menu_Coller).Enabled = _oCopie.Count > 0
        _oMenu.Items.Add("Tout sélectionner", Nothing, AddressOf f_Menu_Tout_Selectionner)
        RaiseEvent ContextMenuShow(Me, New VSDataGridViewContextMenuEventArg(_oMenu, oTest.RowIndex, oTest.ColumnIndex, oTest.Type))
        If _oMenu.Items.Count > 0 Then _oMenu.Show(Me, e.Location)
    End Sub

    ''' <summary>Ctrl+C, Ctrl+X, Ctrl+V, Ctrl+Z and Ctrl+Y outside cell editing.</summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If Not Me.IsCurrentCellInEditMode AndAlso (keyData And Keys.Modifiers) = Keys.Control Then
            Select Case keyData And Keys.KeyCode
                Case Keys.C
                    f_Menu_Copier(Me, EventArgs.Empty)
                    Return True
                Case Keys.X
                    f_Menu_Copier(Me, EventArgs.Empty)
                    If _blnAllowGridManageCopyPasteCut AndAlso Not Me.ReadOnly Then f_Effacer_Selection()
                    Return True
                Case Keys.V
                    f_Menu_Coller(Me, EventArgs.Empty)
                    Return True
                Case Keys.Z
                    RaiseEvent UserQueryUndo(Me, EventArgs.Empty)
                    Return True
                Case Keys.Y
                    RaiseEvent UserQueryRedo(Me, EventArgs.Empty)
                    Return True
            End Select
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

#End Region

#Region "Fonctions"

    Private Sub f_Menu_Copier(ByVal sender As Object, ByVal e As EventArgs)
        If _blnAllowGridManageCopyPasteCut Then
            Me.Copier()
        Else
            RaiseEvent UserQueryCopy(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub f_Menu_Coller(ByVal sender As Object, ByVal e As EventArgs)
        If _blnAllowGridManageCopyPasteCut Then
            If Not Me.ReadOnly Then f_Coller()
        Else
            RaiseEvent UserQueryPaste(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub f_Menu_Tout_Selectionner(ByVal sender As Object, ByVal e As EventArgs)
        Me.SelectAll()
    End Sub

    Private Sub f_Debut_Selection()
        _intMiseAJour += 1
    End Sub

    ''' <summary>
    ''' Ends a grouped change: the selection is worked out and SelectionChanged raised once, when
    ''' the grid reported a change or the selected cells differ.
    ''' </summary>
    Private Sub f_Fin_Selection()
        _intMiseAJour -= 1
        If _intMiseAJour > 0 Then Return
        Dim blnChangee As Boolean = _blnSelectionChangee
        Dim strAvant As String = _strSignature
        f_Calculer_Selection()
        If blnChangee OrElse strAvant <> _strSignature Then MyBase.OnSelectionChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Works the selection out again outside a grouped change (the grid does not report every change
    ''' of selection made by code).
    ''' </summary>
    Private Sub f_Actualiser_Selection()
        If _intMiseAJour = 0 Then f_Calculer_Selection()
    End Sub

    ''' <summary>True for a visible column whose cells may be selected.</summary>
    Private Function f_Est_Selectionnable(ByVal p_intColonne As Integer) As Boolean
        If p_intColonne < 0 OrElse p_intColonne >= Me.Columns.Count Then Return False
        If Not Me.Columns(p_intColonne).Visible Then Return False
        Dim oColonne As VSDataGridViewColumn = TryCast(Me.Columns(p_intColonne), VSDataGridViewColumn)
        Return oColonne Is Nothing OrElse oColonne.Selectable
    End Function

    Private Function f_Est_Selection_Lignes() As Boolean
        Return Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect OrElse Me.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
    End Function

    ''' <summary>Selects the selectable cells of a row (the row itself in row selection modes).</summary>
    Private Sub f_Selectionner_Ligne(ByVal p_intLigne As Integer, ByVal p_blnCourante As Boolean)
        If p_intLigne < 0 OrElse p_intLigne >= Me.Rows.Count Then Return
        _eTypeDemande = eDataGridViewTypeSelection.Rows
        Dim intPremiere As Integer = -1
        For intColonne As Integer = 0 To Me.Columns.Count - 1
            If f_Est_Selectionnable(intColonne) AndAlso intPremiere = -1 Then intPremiere = intColonne
        Next
        If p_blnCourante AndAlso intPremiere >= 0 Then Me.CurrentCell = Me.Rows(p_intLigne).Cells(intPremiere)
        If f_Est_Selection_Lignes() Then
            Me.Rows(p_intLigne).Selected = True
        Else
            For intColonne As Integer = 0 To Me.Columns.Count - 1
                If f_Est_Selectionnable(intColonne) Then Me.Rows(p_intLigne).Cells(intColonne).Selected = True
            Next
        End If
    End Sub

    ''' <summary>Selects every cell of a selectable column.</summary>
    Private Sub f_Selectionner_Colonne(ByVal p_intColonne As Integer)
        If Not f_Est_Selectionnable(p_intColonne) Then Return
        _eTypeDemande = eDataGridViewTypeSelection.Columns
        If f_Est_Selection_Lignes() Then
            For Each oLigne As DataGridViewRow In Me.Rows
                If Not oLigne.IsNewRow Then oLigne.Selected = True
            Next
            Return
        End If
        For Each oLigne As DataGridViewRow In Me.Rows
            If Not oLigne.IsNewRow Then oLigne.Cells(p_intColonne).Selected = True
        Next
    End Sub

    ''' <summary>
    ''' Row selection by a click on a row header or a header column, column selection by a click on
    ''' a column header; a click on a selectable cell is left to the grid.
    ''' </summary>
    Private Sub f_Selection_Clic(ByVal p_oTest As HitTestInfo, ByVal p_blnAjout As Boolean, ByVal p_blnEtendre As Boolean)
        Dim blnLigne As Boolean = (p_oTest.Type = DataGridViewHitTestType.RowHeader)
        If p_oTest.Type = DataGridViewHitTestType.Cell AndAlso Not f_Est_Selectionnable(p_oTest.ColumnIndex) Then blnLigne = True

        If blnLigne AndAlso p_oTest.RowIndex >= 0 Then
            If Not p_blnAjout Then Me.ClearSelection()
            If p_blnEtendre AndAlso _intLigneAncre >= 0 AndAlso _intLigneAncre < Me.Rows.Count Then
                For intLigne As Integer = Math.Min(_intLigneAncre, p_oTest.RowIndex) To Math.Max(_intLigneAncre, p_oTest.RowIndex)
                    f_Selectionner_Ligne(intLigne, False)
                Next
            Else
                f_Selectionner_Ligne(p_oTest.RowIndex, Not p_blnAjout)
                _intLigneAncre = p_oTest.RowIndex
            End If
        ElseIf p_oTest.Type = DataGridViewHitTestType.ColumnHeader AndAlso _blnActivateColumnSelectionOnClick AndAlso p_oTest.ColumnIndex >= 0 Then
            If Not p_blnAjout Then Me.ClearSelection()
            f_Selectionner_Colonne(p_oTest.ColumnIndex)
        End If
    End Sub

    ''' <summary>
    ''' Works out the selection: unselects cells of columns that cannot be selected, lists the
    ''' selected cells, the full rows and full columns, and the kind of the selection. When the cells
    ''' are both full rows and full columns, the kind last asked for (row or column click) decides.
    ''' </summary>
    Private Sub f_Calculer_Selection()
        Dim lstCellules As New List(Of sDataGridViewCellCoordinate)
        Dim intNbSelectionnables As Integer = 0
        Dim intNbLignes As Integer = 0

        _intMiseAJour += 1
        Try
            For intColonne As Integer = 0 To Me.Columns.Count - 1
                If f_Est_Selectionnable(intColonne) Then intNbSelectionnables += 1
            Next
            For Each oLigne As DataGridViewRow In Me.Rows
                If Not oLigne.IsNewRow Then intNbLignes += 1
            Next

            If f_Est_Selection_Lignes() AndAlso Me.SelectedRows.Count > 0 Then
                For Each oLigne As DataGridViewRow In Me.SelectedRows
                    For intColonne As Integer = 0 To Me.Columns.Count - 1
                        If f_Est_Selectionnable(intColonne) Then lstCellules.Add(New sDataGridViewCellCoordinate(intColonne, oLigne.Index))
                    Next
                Next
            Else
                Dim lstAOter As New List(Of DataGridViewCell)
                For Each oCellule As DataGridViewCell In Me.SelectedCells
                    If f_Est_Selectionnable(oCellule.ColumnIndex) Then
                        lstCellules.Add(New sDataGridViewCellCoordinate(oCellule.ColumnIndex, oCellule.RowIndex))
                    ElseIf Me.SelectionMode = DataGridViewSelectionMode.CellSelect Then
                        lstAOter.Add(oCellule)
                    End If
                Next
                For Each oCellule As DataGridViewCell In lstAOter
                    oCellule.Selected = False
                Next
            End If
        Finally
            _intMiseAJour -= 1
            _blnSelectionChangee = False
        End Try

        lstCellules.Sort(Function(a As sDataGridViewCellCoordinate, b As sDataGridViewCellCoordinate) If(a.Row = b.Row, a.Column.CompareTo(b.Column), a.Row.CompareTo(b.Row)))

        Dim dicParLigne As New Dictionary(Of Integer, Integer)
        Dim dicParColonne As New Dictionary(Of Integer, Integer)
        _dicCellules = New Dictionary(Of String, sDataGridViewCellCoordinate)
        For Each oCoordonnee As sDataGridViewCellCoordinate In lstCellules
            Dim strCle As String = oCoordonnee.Column & ";" & oCoordonnee.Row
            If _dicCellules.ContainsKey(strCle) Then Continue For
            _dicCellules.Add(strCle, oCoordonnee)
            dicParLigne(oCoordonnee.Row) = If(dicParLigne.ContainsKey(oCoordonnee.Row), dicParLigne(oCoordonnee.Row), 0) + 1
            dicParColonne(oCoordonnee.Column) = If(dicParColonne.ContainsKey(oCoordonnee.Column), dicParColonne(oCoordonnee.Column), 0) + 1
        Next

        _dicLignes = New Dictionary(Of Integer, Integer)
        For Each oPaire As KeyValuePair(Of Integer, Integer) In dicParLigne
            If oPaire.Value = intNbSelectionnables Then _dicLignes.Add(oPaire.Key, oPaire.Key)
        Next
        _dicColonnes = New Dictionary(Of Integer, Integer)
        For Each oPaire As KeyValuePair(Of Integer, Integer) In dicParColonne
            If oPaire.Value = intNbLignes Then _dicColonnes.Add(oPaire.Key, oPaire.Key)
        Next
        _strSignature = String.Join("|", _dicCellules.Keys.ToArray)

        Dim blnLignesEntieres As Boolean = _dicLignes.Count = dicParLigne.Count
        Dim blnColonnesEntieres As Boolean = _dicColonnes.Count = dicParColonne.Count
        If _dicCellules.Count = 0 Then
            _eTypeSelection = eDataGridViewTypeSelection.None
        ElseIf f_Est_Selection_Lignes() AndAlso Me.SelectedRows.Count > 0 Then
            _eTypeSelection = eDataGridViewTypeSelection.Rows
        ElseIf blnLignesEntieres AndAlso blnColonnesEntieres Then
            If _eTypeDemande = eDataGridViewTypeSelection.Columns Then
                _eTypeSelection = eDataGridViewTypeSelection.Columns
            ElseIf _eTypeDemande = eDataGridViewTypeSelection.Rows Then
                _eTypeSelection = eDataGridViewTypeSelection.Rows
            Else
                _eTypeSelection = eDataGridViewTypeSelection.Cells
            End If
        ElseIf blnLignesEntieres Then
            _eTypeSelection = eDataGridViewTypeSelection.Rows
        ElseIf blnColonnesEntieres Then
            _eTypeSelection = eDataGridViewTypeSelection.Columns
        Else
            _eTypeSelection = eDataGridViewTypeSelection.Cells
        End If
    End Sub

#End Region

End Class
