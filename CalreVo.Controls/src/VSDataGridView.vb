''' <summary>
''' DataGridView of the calendar and list forms. Columns are added with AddColumn (data, list and
''' read-only columns) and AddHeaderColumn (frozen columns drawn as row headers), optionally under
''' a group banner (AddGroup). The grid tracks what is selected (cells, whole rows or whole
''' columns), keeps its own copy of a selection (Copier, GetCopieEnCours), raises CellFormating and
''' CellHeaderFormating so the form can colour the cells, builds its context menu through
''' ContextMenuShow, and exports or prints its visible columns.
''' </summary>
Partial Public Class VSDataGridView
    Inherits DataGridView

#Region "Variables"

    ''' <summary>Grid whose cell is being edited; getEditControlDataList reads its columns.</summary>
    Private Shared _oGrilleEnEdition As VSDataGridView

    Private _oSource As Object
    Private _strDataMember As String = String.Empty
    Private _oVue As DataView
    Private _strPermanentFilter As String = String.Empty
    Private WithEvents _oFilterBar As VSDataGridFilterBar

    Private _lstGroupes As New List(Of String)
    Private _intHauteurEnTeteSimple As Integer = 0

    Private _blnAllowUserToChangeEditionMode As Boolean = False
    Private _blnActivateEnhancedCopyMode As Boolean = False
    Private _blnDisplayCopyOriginCell As Boolean = False

#End Region

#Region "Evènements"

    ''' <summary>Raised for each data cell about to be drawn; the handler may change its style.</summary>
    Public Event CellFormating(ByRef sender As Object, ByRef e As VSDataGridViewCellFormatEventArg)
    ''' <summary>Raised for each cell of a header column; ColumnIndex counts header columns only.</summary>
    Public Event CellHeaderFormating(ByRef sender As Object, ByRef e As VSDataGridViewCellFormatEventArg)
    ''' <summary>Raised before the context menu opens; the handler fills or clears its items.</summary>
    Public Event ContextMenuShow(ByVal sender As Object, ByVal e As VSDataGridViewContextMenuEventArg)
    ''' <summary>Raised along an export; setting Cancel stops it.</summary>
    Public Event ProcessingStep(ByVal sender As Object, ByRef e As VSProcessingStepEventArgs)
    ''' <summary>Double click, with the cell under the mouse.</summary>
    Public Shadows Event DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs)

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        Me.AutoGenerateColumns = False
        Me.RowTemplate = New VSDataGridViewRow
        _oMenu = New ContextMenuStrip
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then _oMenu.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Data shown: a DataSet (with DataMember naming the table), a DataTable or a DataView. The grid
    ''' shows a view of the table filtered by PermanentFilter and by its FilterBar.
    ''' </summary>
    Public Shadows Property Datasource() As Object
        Get
            Return _oSource
        End Get
        Set(ByVal value As Object)
            _oSource = value
            f_Lier_Source()
        End Set
    End Property

    ''' <summary>Table of the DataSet given in Datasource.</summary>
    Public Shadows Property DataMember() As String
        Get
            Return _strDataMember
        End Get
        Set(ByVal value As String)
            _strDataMember = If(value, String.Empty)
            f_Lier_Source()
        End Set
    End Property

    ''' <summary>Row filter (DataView syntax) always applied to the data shown.</summary>
    Public Property PermanentFilter() As String
        Get
            Return _strPermanentFilter
        End Get
        Set(ByVal value As String)
            _strPermanentFilter = If(value, String.Empty)
            f_Appliquer_Filtre()
        End Set
    End Property

    ''' <summary>Filter bar whose filter is added to PermanentFilter.</summary>
    Public Property FilterBar() As VSDataGridFilterBar
        Get
            Return _oFilterBar
        End Get
        Set(ByVal value As VSDataGridFilterBar)
            _oFilterBar = value
            If Not value Is Nothing Then value.f_Lier_Grille(Me)
            f_Appliquer_Filtre()
        End Set
    End Property

    ''' <summary>
    ''' True lets F2 switch the grid between editing on request and editing on entering a cell.
    ''' </summary>
    Public Property AllowUserToChangeEditionMode() As Boolean
        Get
            Return _blnAllowUserToChangeEditionMode
        End Get
        Set(ByVal value As Boolean)
            _blnAllowUserToChangeEditionMode = value
        End Set
    End Property

    ''' <summary>True also puts a copied selection on the clipboard as tab-separated text.</summary>
    Public Property ActivateEnhancedCopyMode() As Boolean
        Get
            Return _blnActivateEnhancedCopyMode
        End Get
        Set(ByVal value As Boolean)
            _blnActivateEnhancedCopyMode = value
        End Set
    End Property

    ''' <summary>True draws a dashed frame around the cells of the pending copy.</summary>
    Public Property DisplayCopyOriginCell() As Boolean
        Get
            Return _blnDisplayCopyOriginCell
        End Get
        Set(ByVal value As Boolean)
            _blnDisplayCopyOriginCell = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Colonnes"

    ''' <summary>
    ''' Adds a column bound to p_strChamp. A drop-down type with a list gives an image-and-text
    ''' column that edits through the list; p_intGroupe is the group (AddGroup) shown above it.
    ''' </summary>
    Public Function AddColumn(ByVal p_strEntete As String, ByVal p_strChamp As String, ByVal p_eType As eTextBoxColumnType, ByVal p_eSaisie As eDataGridViewTypeSaisie, ByVal p_intLargeur As Integer, ByVal p_blnLectureSeule As Boolean, ByVal p_oListe As List(Of VSDataGridViewItemDataSource), ByVal p_intGroupe As Integer) As VSDataGridViewColumn
        Dim oColonne As VSDataGridViewColumn

        If p_eSaisie = eDataGridViewTypeSaisie.Expert_Liste AndAlso Not p_oListe Is Nothing Then
            Dim oColonneImage As New VsDataGridViewTextImageColumn
            oColonneImage.CellTemplate = New VsDataGridViewTextImageCell
            oColonneImage.TypeImageTextColumn = VSDataGridViewImageTextCellType.TextImage
            oColonne = oColonneImage
        Else
            oColonne = New VSDataGridViewColumn
        End If

        f_Initialiser_Colonne(oColonne, p_strEntete, p_strChamp, p_eType, p_intLargeur)
        oColonne.List = p_oListe
        oColonne.Groupe = p_intGroupe
        oColonne.ReadOnly = p_blnLectureSeule OrElse p_eSaisie = eDataGridViewTypeSaisie.lecture_seule
        Me.Columns.Add(oColonne)
        f_Ajuster_Hauteur_Entetes()
        Return oColonne
    End Function

    Public Function AddColumn(ByVal p_strEntete As String, ByVal p_strChamp As String, ByVal p_eType As eTextBoxColumnType, ByVal p_intLargeur As Integer, ByVal p_blnLectureSeule As Boolean, ByVal p_oListe As List(Of VSDataGridViewItemDataSource)) As VSDataGridViewColumn
        Return Me.AddColumn(p_strEntete, p_strChamp, p_eType, eDataGridViewTypeSaisie.Standard, p_intLargeur, p_blnLectureSeule, p_oListe, 0)
    End Function

    ''' <summary>
    ''' Adds a read-only, frozen column drawn as a row header: a click on it selects the row, and its
    ''' cells are formatted through CellHeaderFormating.
    ''' </summary>
    Public Function AddHeaderColumn(ByVal p_strEntete As String, ByVal p_strChamp As String, ByVal p_eType As eTextBoxColumnType, ByVal p_intLargeur As Integer) As VSDataGridViewColumn
        Dim oColonne As New VSDataGridViewColumn
        f_Initialiser_Colonne(oColonne, p_strEntete, p_strChamp, p_eType, p_intLargeur)
        oColonne.EnTete = True
        oColonne.Selectable = False
        oColonne.ReadOnly = True
        oColonne.DefaultCellStyle.BackColor = Me.RowHeadersDefaultCellStyle.BackColor
        oColonne.DefaultCellStyle.SelectionBackColor = Me.RowHeadersDefaultCellStyle.BackColor
        oColonne.DefaultCellStyle.SelectionForeColor = Me.RowHeadersDefaultCellStyle.ForeColor
        Me.Columns.Add(oColonne)
        oColonne.Frozen = True
        Return oColonne
    End Function

    ''' <summary>
    ''' Adds a column group; its label is drawn above the column headers of the columns added with
    ''' its index. Returns the group index (from 1; 0 means no group).
    ''' </summary>
    Public Function AddGroup(ByVal p_strCode As String, ByVal p_strLibelle As String) As Integer
        _lstGroupes.Add(If(String.IsNullOrEmpty(p_strLibelle), p_strCode, p_strLibelle))
        f_Ajuster_Hauteur_Entetes()
        Return _lstGroupes.Count
    End Function

    ''' <summary>
    ''' Entries of the column p_intColonne of the grid whose cell is being edited (the drop-down
    ''' editing controls of the cells call it).
    ''' </summary>
    Public Shared Function getEditControlDataList(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer) As List(Of VSDataGridViewItemDataSource)
        If _oGrilleEnEdition Is Nothing OrElse p_intColonne < 0 OrElse p_intColonne >= _oGrilleEnEdition.Columns.Count Then
            Return New List(Of VSDataGridViewItemDataSource)
        End If
        Dim oColonne As VSDataGridViewColumn = TryCast(_oGrilleEnEdition.Columns(p_intColonne), VSDataGridViewColumn)
        If oColonne Is Nothing OrElse oColonne.List Is Nothing Then Return New List(Of VSDataGridViewItemDataSource)
        Return oColonne.List
    End Function

    ''' <summary>
    ''' Fits the width of the AutoSizeWidth columns to their content; a filling column keeps it as
    ''' its minimum width.
    ''' </summary>
    Public Sub CalcAutosize()
        For Each oColonne As DataGridViewColumn In Me.Columns
            Dim oVSColonne As VSDataGridViewColumn = TryCast(oColonne, VSDataGridViewColumn)
            If oVSColonne Is Nothing OrElse Not oVSColonne.AutoSizeWidth OrElse Not oColonne.Visible Then Continue For
            Dim intLargeur As Integer = Math.Max(oColonne.GetPreferredWidth(DataGridViewAutoSizeColumnMode.AllCells, True), 2)
            If oColonne.InheritedAutoSizeMode = DataGridViewAutoSizeColumnMode.Fill Then
                oColonne.MinimumWidth = intLargeur
            Else
                oColonne.Width = intLargeur
            End If
        Next
    End Sub

#End Region

#Region "Evènements surchargés"

    Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
        _oGrilleEnEdition = Me
        MyBase.OnCellBeginEdit(e)
    End Sub

    ''' <summary>
    ''' Applies the related colour of the column, then lets the form format the cell through
    ''' CellFormating, or CellHeaderFormating for a header column.
    ''' </summary>
    Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
        MyBase.OnCellFormatting(e)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.ColumnIndex >= Me.Columns.Count Then Return

        Dim oColonne As VSDataGridViewColumn = TryCast(Me.Columns(e.ColumnIndex), VSDataGridViewColumn)
        Dim oArguments As VSDataGridViewCellFormatEventArg
        If Not oColonne Is Nothing AndAlso oColonne.BackgroundColorType = VSDataGridViewBackGroundColorType.BlcOneColor Then
            Dim oCouleur As Color = f_Couleur_Liee(oColonne, e.RowIndex)
            If oCouleur <> Color.Empty Then e.CellStyle.BackColor = oCouleur
        End If

        If Not oColonne Is Nothing AndAlso oColonne.EnTete Then
            oArguments = New VSDataGridViewCellFormatEventArg(e.CellStyle, e.RowIndex, f_Index_EnTete(e.ColumnIndex))
            RaiseEvent CellHeaderFormating(Me, oArguments)
        Else
            oArguments = New VSDataGridViewCellFormatEventArg(e.CellStyle, e.RowIndex, e.ColumnIndex)
            RaiseEvent CellFormating(Me, oArguments)
        End If
    End Sub

    ''' <summary>
    ''' A click on a Bascule boolean cell switches it; a click on an EditOnSelect cell edits it.
    ''' </summary>
    Protected Overrides Sub OnCellClick(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnCellClick(e)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        Dim oColonne As VSDataGridViewColumn = TryCast(Me.Columns(e.ColumnIndex), VSDataGridViewColumn)
        If oColonne Is Nothing Then Return
        Dim oCellule As DataGridViewCell = Me.Rows(e.RowIndex).Cells(e.ColumnIndex)
        If oCellule.ReadOnly Then Return
        If oColonne.Bascule AndAlso oColonne.ColumnType = eTextBoxColumnType.ColBool Then
            oCellule.Value = Not VsDataGridViewCell.f_Est_Coche(oCellule.Value)
        ElseIf oColonne.EditOnSelect AndAlso Not Me.IsCurrentCellInEditMode Then
            Me.BeginEdit(True)
        End If
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        Dim oPoint As Point = Me.PointToClient(Control.MousePosition)
        Dim oTest As HitTestInfo = Me.HitTest(oPoint.X, oPoint.Y)
        RaiseEvent DoubleClick(Me, New VSCellPositionEventArgs(oTest.ColumnIndex, oTest.RowIndex, oPoint.X, oPoint.Y))
    End Sub

    ''' <summary>Draws the group banners above the column headers, and the copy frames.</summary>
    Protected Overrides Sub OnCellPainting(ByVal e As DataGridViewCellPaintingEventArgs)
        MyBase.OnCellPainting(e)
        If e.Handled OrElse e.ColumnIndex < 0 Then Return

        If e.RowIndex = -1 AndAlso _lstGroupes.Count > 0 Then
            f_Dessiner_Entete_Groupe(e)
        ElseIf e.RowIndex >= 0 AndAlso _blnDisplayCopyOriginCell AndAlso f_Est_Dans_Copie(e.ColumnIndex, e.RowIndex) Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Using oCrayon As New Pen(Color.Black)
                oCrayon.DashStyle = Drawing2D.DashStyle.Dash
                e.Graphics.DrawRectangle(oCrayon, e.CellBounds.X + 1, e.CellBounds.Y + 1, e.CellBounds.Width - 3, e.CellBounds.Height - 3)
            End Using
            e.Handled = True
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F2 AndAlso _blnAllowUserToChangeEditionMode AndAlso Not e.Control Then
            If Me.EditMode = DataGridViewEditMode.EditProgrammatically Then
                Me.EditMode = DataGridViewEditMode.EditOnEnter
            Else
                Me.EditMode = DataGridViewEditMode.EditProgrammatically
            End If
            e.Handled = True
        End If
        MyBase.OnKeyDown(e)
    End Sub

#End Region

#Region "Fonctions"

    Private Sub f_Initialiser_Colonne(ByVal p_oColonne As VSDataGridViewColumn, ByVal p_strEntete As String, ByVal p_strChamp As String, ByVal p_eType As eTextBoxColumnType, ByVal p_intLargeur As Integer)
        p_oColonne.Name = p_strChamp
        p_oColonne.HeaderText = p_strEntete
        p_oColonne.DataPropertyName = p_strChamp
        p_oColonne.ColumnType = p_eType
        p_oColonne.SortMode = DataGridViewColumnSortMode.Automatic
        If p_intLargeur >= p_oColonne.MinimumWidth Then p_oColonne.Width = p_intLargeur
    End Sub

    ''' <summary>Position of a header column among the header columns.</summary>
    Private Function f_Index_EnTete(ByVal p_intColonne As Integer) As Integer
        Dim intIndex As Integer = 0
        For intColonne As Integer = 0 To p_intColonne - 1
            Dim oColonne As VSDataGridViewColumn = TryCast(Me.Columns(intColonne), VSDataGridViewColumn)
            If Not oColonne Is Nothing AndAlso oColonne.EnTete Then intIndex += 1
        Next
        Return intIndex
    End Function

    ''' <summary>
    ''' Colour read through the column's relation from the row's bound DataRow, Color.Empty when the
    ''' relation, the related row or the colour is missing.
    ''' </summary>
    Private Function f_Couleur_Liee(ByVal p_oColonne As VSDataGridViewColumn, ByVal p_intLigne As Integer) As Color
        Dim oVueLigne As DataRowView = TryCast(Me.Rows(p_intLigne).DataBoundItem, DataRowView)
        If oVueLigne Is Nothing OrElse oVueLigne.Row.Table.DataSet Is Nothing Then Return Color.Empty
        If Not oVueLigne.Row.Table.DataSet.Relations.Contains(p_oColonne.BackGroundColorRelationReference) Then Return Color.Empty
        Dim oLiee As DataRow = oVueLigne.Row.GetParentRow(p_oColonne.BackGroundColorRelationReference)
        If oLiee Is Nothing OrElse Not oLiee.Table.Columns.Contains(p_oColonne.BackgroundColorFieldReference) Then Return Color.Empty
        Dim oValeur As Object = oLiee(p_oColonne.BackgroundColorFieldReference)
        If IsDBNull(oValeur) Then Return Color.Empty
        Dim oCouleur As Color = Color.FromArgb(CInt(oValeur))
        If oCouleur.A = 0 Then oCouleur = Color.FromArgb(255, oCouleur)
        Return oCouleur
    End Function

    ''' <summary>
    ''' Binds the base grid to a view of the table named by Datasource and DataMember; any other
    ''' source is bound as it is.
    ''' </summary>
    Private Sub f_Lier_Source()
        Dim oTable As DataTable = Nothing

        If TypeOf _oSource Is DataSet Then
            Dim oDataSet As DataSet = CType(_oSource, DataSet)
            If _strDataMember.Length > 0 AndAlso oDataSet.Tables.Contains(_strDataMember) Then
                oTable = oDataSet.Tables(_strDataMember)
            ElseIf _strDataMember.Length = 0 AndAlso oDataSet.Tables.Count > 0 Then
                oTable = oDataSet.Tables(0)
            End If
        ElseIf TypeOf _oSource Is DataTable Then
            oTable = CType(_oSource, DataTable)
        ElseIf TypeOf _oSource Is DataView Then
            oTable = CType(_oSource, DataView).Table
        End If

        If oTable Is Nothing Then
            _oVue = Nothing
            MyBase.DataSource = _oSource
            If _oSource Is Nothing OrElse TypeOf _oSource Is DataSet Then Return
            MyBase.DataMember = _strDataMember
        Else
            If TypeOf _oSource Is DataView Then
                _oVue = CType(_oSource, DataView)
            Else
                _oVue = New DataView(oTable)
            End If
            f_Appliquer_Filtre()
            MyBase.DataMember = String.Empty
            MyBase.DataSource = _oVue
        End If
    End Sub

    ''' <summary>Row filter of the view: PermanentFilter and the filter bar's filter.</summary>
    Friend Sub f_Appliquer_Filtre()
        If _oVue Is Nothing Then Return
        Dim strFiltre As String = _strPermanentFilter.Trim
        If Not _oFilterBar Is Nothing AndAlso Not _oFilterBar.SyntaxError AndAlso _oFilterBar.Filter.Trim.Length > 0 Then
            If strFiltre.Length > 0 Then
                strFiltre = "(" & strFiltre & ") AND (" & _oFilterBar.Filter & ")"
            Else
                strFiltre = _oFilterBar.Filter
            End If
        End If
        If _oVue.RowFilter <> strFiltre Then _oVue.RowFilter = strFiltre
    End Sub

    Private Sub _oFilterBar_FilterChanged() Handles _oFilterBar.FilterChanged
        f_Appliquer_Filtre()
    End Sub

    ''' <summary>With groups, the header row is twice as high: the banner above, the titles below.</summary>
    Private Sub f_Ajuster_Hauteur_Entetes()
        If _lstGroupes.Count = 0 Then Return
        If _intHauteurEnTeteSimple = 0 Then _intHauteurEnTeteSimple = Math.Max(Me.ColumnHeadersHeight, Me.Font.Height + 9)
        Me.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.ColumnHeadersHeight = _intHauteurEnTeteSimple * 2
    End Sub

    ''' <summary>
    ''' Paints a column header under a group: the title in the lower half and, in the upper half, the
    ''' group label centred over all the displayed columns of the group.
    ''' </summary>
    Private Sub f_Dessiner_Entete_Groupe(ByVal e As DataGridViewCellPaintingEventArgs)
        Dim oColonne As VSDataGridViewColumn = TryCast(Me.Columns(e.ColumnIndex), VSDataGridViewColumn)
        Dim intGroupe As Integer = 0
        If Not oColonne Is Nothing Then intGroupe = oColonne.Groupe
        Dim intMoitie As Integer = e.CellBounds.Height \ 2
        Dim oBasse As New Rectangle(e.CellBounds.X, e.CellBounds.Y + intMoitie, e.CellBounds.Width, e.CellBounds.Height - intMoitie)

        e.PaintBackground(e.ClipBounds, False)
        Using oPinceau As New SolidBrush(e.CellStyle.ForeColor)
            Dim oFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
            e.Graphics.DrawString(CStr(e.FormattedValue), e.CellStyle.Font, oPinceau, oBasse, oFormat)

            If intGroupe > 0 AndAlso intGroupe <= _lstGroupes.Count Then
                Dim oBande As Rectangle = Rectangle.Empty
                For Each oAutre As DataGridViewColumn In Me.Columns
                    Dim oVS As VSDataGridViewColumn = TryCast(oAutre, VSDataGridViewColumn)
                    If oVS Is Nothing OrElse oVS.Groupe <> intGroupe OrElse Not oAutre.Displayed Then Continue For
                    Dim oRect As Rectangle = Me.GetColumnDisplayRectangle(oAutre.Index, False)
                    oRect.Height = intMoitie
                    oRect.Y = e.CellBounds.Y
                    If oBande.IsEmpty Then oBande = oRect Else oBande = Rectangle.Union(oBande, oRect)
                Next
                If Not oBande.IsEmpty Then
                    Dim oEtat As Drawing2D.GraphicsState = e.Graphics.Save()
                    e.Graphics.SetClip(e.CellBounds)
                    e.Graphics.DrawString(_lstGroupes(intGroupe - 1), e.CellStyle.Font, oPinceau, oBande, oFormat)
                    Using oCrayon As New Pen(Me.GridColor)
                        e.Graphics.DrawLine(oCrayon, oBande.Left, oBande.Bottom - 1, oBande.Right, oBande.Bottom - 1)
                    End Using
                    e.Graphics.Restore(oEtat)
                End If
            End If
        End Using
        e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
        e.Handled = True
    End Sub

#End Region

End Class
