''' <summary>
''' Bar of filter boxes above a grid, one box under each filtered column (VSDataGrid columns whose
''' FilterVisible is set, or the visible columns of a VSDataGridView). What is typed in the boxes
''' is turned into a row filter (Filter): a number, a date, a boolean or the beginning of a text,
''' with an optional operator (see VSFiltreExpression). SyntaxError tells that a box could not be
''' read; FilterChanged is raised when the filter changes, at each key when KeySensitive, else on
''' Enter or when a box is left. The button empties every box.
''' </summary>
Public Class VSDataGridFilterBar
    Inherits UserControl

#Region "Types"

    ''' <summary>
    ''' One entry per grid column, in display order, filtered or not, so an entry's index is the
    ''' column position used as key in _dicTextes and as Tag of its box; Boite stays Nothing for a
    ''' column that is not filtered.
    ''' </summary>
    Private Class sColonneFiltre
        Public Nom As String
        Public Type As eFilterTextBoxColumnType
        Public Filtree As Boolean
        Public Boite As TextBox
    End Class

#End Region

#Region "Variables"

    ''' <summary>
    ''' At most one of _oDataGrid and _oGrilleVue is set: the DataGrid setter clears _oGrilleVue and
    ''' f_Lier_Grille clears _oDataGrid. WithEvents lets the Handles clause of _oDataGrid_Scroll
    ''' follow whichever grid is set.
    ''' </summary>
    Private WithEvents _oDataGrid As VSDataGrid
    Private WithEvents _oGrilleVue As VSDataGridView
    Private WithEvents _btnEffacer As Button
    Private _lstColonnes As New List(Of sColonneFiltre)
    ''' <summary>
    ''' Texts are kept by column position, not by column name, so they outlive the boxes that
    ''' BuildFilter disposes. After a rebuild, a text goes to whatever column now sits at that
    ''' position. Binding another grid clears them.
    ''' </summary>
    Private _dicTextes As New Dictionary(Of Integer, String)
    Private _strFilter As String = String.Empty
    Private _blnSyntaxError As Boolean = False
    Private _blnKeySensitive As Boolean = False
    ''' <summary>
    ''' Set while code writes box texts, so that f_Boite_TextChanged does not work out and signal
    ''' the filter once per box written.
    ''' </summary>
    Private _blnMiseAJour As Boolean = False

    ''' <summary>
    ''' The button is docked left with this width; f_Placer_Boites keeps boxes from starting left of
    ''' it when it is visible.
    ''' </summary>
    Private Const LARGEUR_BOUTON As Integer = 20

#End Region

#Region "Evènements"

    Public Event FilterChanged()

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        _btnEffacer = New Button With {.Text = "X", .FlatStyle = FlatStyle.Flat, .Width = LARGEUR_BOUTON, .Dock = DockStyle.Left, .TabStop = False}
        Me.Controls.Add(_btnEffacer)
        ' f_Placer_Boites lays out boxes at Y 1 with a height of Height - 2, so 20 pixels at this
        ' height.
        Me.Height = 22
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>Grid whose columns the bar filters; the boxes are emptied.</summary>
    Public Property DataGrid() As VSDataGrid
        Get
            Return _oDataGrid
        End Get
        Set(ByVal value As VSDataGrid)
            ' Binding a grid rebuilds the boxes and the filter without raising FilterChanged.
            _oDataGrid = value
            _oGrilleVue = Nothing
            _dicTextes.Clear()
            BuildFilter()
        End Set
    End Property

    ''' <summary>True raises FilterChanged at each key typed.</summary>
    Public Property KeySensitive() As Boolean
        Get
            Return _blnKeySensitive
        End Get
        Set(ByVal value As Boolean)
            _blnKeySensitive = value
        End Set
    End Property

    Public Property BtnVisible() As Boolean
        Get
            Return _btnEffacer.Visible
        End Get
        Set(ByVal value As Boolean)
            _btnEffacer.Visible = value
            ' Showing or hiding the button moves the left limit of the boxes, so they are laid out
            ' again.
            f_Placer_Boites()
        End Set
    End Property

    Public Property BtnBackColor() As Color
        Get
            Return _btnEffacer.BackColor
        End Get
        Set(ByVal value As Color)
            _btnEffacer.BackColor = value
        End Set
    End Property

    ''' <summary>Row filter of the boxes that could be read, joined with AND.</summary>
    Public ReadOnly Property Filter() As String
        Get
            Return _strFilter
        End Get
    End Property

    ''' <summary>True when a box holds a text that cannot be read for its column.</summary>
    Public ReadOnly Property SyntaxError() As Boolean
        Get
            Return _blnSyntaxError
        End Get
    End Property

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Rebuilds the boxes from the columns of the grid, with the texts already given to each
    ''' column position, and works out the filter.
    ''' </summary>
    Public Sub BuildFilter()
        ' Texts are read before the old boxes are disposed, so what was typed survives the
        ' rebuild.
        f_Lire_Textes()
        For Each oColonne As sColonneFiltre In _lstColonnes
            If Not oColonne.Boite Is Nothing Then
                Me.Controls.Remove(oColonne.Boite)
                oColonne.Boite.Dispose()
            End If
        Next
        _lstColonnes = f_Colonnes_Grille()

        _blnMiseAJour = True
        For intColonne As Integer = 0 To _lstColonnes.Count - 1
            Dim oColonne As sColonneFiltre = _lstColonnes(intColonne)
            If Not oColonne.Filtree Then Continue For
            ' The Tag holds the column position; f_Lire_Textes and SetFilterText find the text's
            ' key through it.
            oColonne.Boite = New TextBox With {.BorderStyle = BorderStyle.FixedSingle, .Tag = intColonne}
            ' Setting Text here fires TextChanged, which _blnMiseAJour silences until every box is
            ' built.
            If _dicTextes.ContainsKey(intColonne) Then oColonne.Boite.Text = _dicTextes(intColonne)
            AddHandler oColonne.Boite.TextChanged, AddressOf f_Boite_TextChanged
            AddHandler oColonne.Boite.KeyDown, AddressOf f_Boite_KeyDown
            AddHandler oColonne.Boite.Leave, AddressOf f_Boite_Leave
            Me.Controls.Add(oColonne.Boite)
        Next
        _blnMiseAJour = False
        f_Placer_Boites()
        ' The filter is worked out silently; BuildFilter never raises FilterChanged itself.
        f_Calculer_Filtre()
    End Sub

    ''' <summary>Text typed for the column at position p_intColonne.</summary>
    Public Function FilterText(ByVal p_intColonne As Integer) As String
        ' Boxes are read first so that text typed but not yet signalled is returned.
        f_Lire_Textes()
        If _dicTextes.ContainsKey(p_intColonne) Then Return _dicTextes(p_intColonne)
        Return String.Empty
    End Function

    ''' <summary>Gives the text of the column at position p_intColonne and works out the filter.</summary>
    Public Sub SetFilterText(ByVal p_intColonne As Integer, ByVal p_strTexte As String)
        f_Lire_Textes()
        ' Nothing is stored as an empty text. A position with no box keeps its text, but
        ' f_Calculer_Filtre ignores positions whose column is not filtered. FilterChanged is not
        ' raised here.
        _dicTextes(p_intColonne) = If(p_strTexte, String.Empty)
        _blnMiseAJour = True
        For Each oColonne As sColonneFiltre In _lstColonnes
            If Not oColonne.Boite Is Nothing AndAlso CInt(oColonne.Boite.Tag) = p_intColonne Then oColonne.Boite.Text = _dicTextes(p_intColonne)
        Next
        _blnMiseAJour = False
        f_Calculer_Filtre()
    End Sub

    ''' <summary>Ties the bar to a VSDataGridView (its FilterBar).</summary>
    Friend Sub f_Lier_Grille(ByVal p_oGrille As VSDataGridView)
        _oGrilleVue = p_oGrille
        _oDataGrid = Nothing
        _dicTextes.Clear()
        BuildFilter()
    End Sub

#End Region

#Region "Evènements des contrôles"

    Private Sub f_Boite_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Without KeySensitive, typing changes nothing until Enter or leaving the box.
        If Not _blnMiseAJour AndAlso _blnKeySensitive Then f_Signaler_Filtre()
    End Sub

    Private Sub f_Boite_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key keeps Enter from reaching the box.
            e.SuppressKeyPress = True
            f_Signaler_Filtre()
        End If
    End Sub

    Private Sub f_Boite_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' Leaving always works out the filter; f_Signaler_Filtre raises FilterChanged only if
        ' filter or error state changed, so leaving an untouched box raises nothing.
        f_Signaler_Filtre()
    End Sub

    Private Sub _btnEffacer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnEffacer.Click
        ' Boxes are emptied silently, then the filter is signalled once for all of them.
        _blnMiseAJour = True
        For Each oColonne As sColonneFiltre In _lstColonnes
            If Not oColonne.Boite Is Nothing Then oColonne.Boite.Text = String.Empty
        Next
        _blnMiseAJour = False
        f_Signaler_Filtre()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        f_Placer_Boites()
    End Sub

    ''' <summary>
    ''' Any scroll, resize or column width change of the bound grid, and each paint of a VSDataGrid,
    ''' lays out the boxes again so they stay under their columns.
    ''' </summary>
    Private Sub _oDataGrid_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles _oDataGrid.Scroll, _oDataGrid.Resize, _oDataGrid.Paint, _oGrilleVue.Scroll, _oGrilleVue.ColumnWidthChanged, _oGrilleVue.Resize
        f_Placer_Boites()
    End Sub

#End Region

#Region "Fonctions"

    ''' <summary>Keeps the texts of the current boxes by column position.</summary>
    Private Sub f_Lire_Textes()
        For Each oColonne As sColonneFiltre In _lstColonnes
            If Not oColonne.Boite Is Nothing Then _dicTextes(CInt(oColonne.Boite.Tag)) = oColonne.Boite.Text
        Next
    End Sub

    ''' <summary>Columns of the grid, in display order, with their filter type.</summary>
    Private Function f_Colonnes_Grille() As List(Of sColonneFiltre)
        Dim lstColonnes As New List(Of sColonneFiltre)
        If Not _oDataGrid Is Nothing Then
            ' A VSDataGrid column gets a box only if it is a VSDataGridTextBoxColumn with
            ' FilterVisible and a width above zero; other columns keep an entry without a box so
            ' positions still match.
            For Each oColonne As DataGridColumnStyle In _oDataGrid.f_Colonnes()
                Dim oVS As VSDataGridTextBoxColumn = TryCast(oColonne, VSDataGridTextBoxColumn)
                lstColonnes.Add(New sColonneFiltre With {.Nom = oColonne.MappingName, _
                                                         .Type = f_Type_Filtre(If(oVS Is Nothing, eTextBoxColumnType.Texte, oVS.ColumnType)), _
                                                         .Filtree = Not oVS Is Nothing AndAlso oVS.FilterVisible AndAlso oColonne.Width > 0})
            Next
        ElseIf Not _oGrilleVue Is Nothing Then
            ' For a VSDataGridView, every visible column with a DataPropertyName gets a box; a
            ' column that is not a VSDataGridViewColumn is filtered as text.
            For Each oColonne As DataGridViewColumn In f_Colonnes_Vue()
                Dim oVS As VSDataGridViewColumn = TryCast(oColonne, VSDataGridViewColumn)
                lstColonnes.Add(New sColonneFiltre With {.Nom = oColonne.DataPropertyName, _
                                                         .Type = f_Type_Filtre(If(oVS Is Nothing, eTextBoxColumnType.Texte, oVS.ColumnType)), _
                                                         .Filtree = oColonne.DataPropertyName.Length > 0})
            Next
        End If
        Return lstColonnes
    End Function

    Private Function f_Colonnes_Vue() As List(Of DataGridViewColumn)
        Dim lstColonnes As New List(Of DataGridViewColumn)
        For Each oColonne As DataGridViewColumn In _oGrilleVue.Columns
            If oColonne.Visible Then lstColonnes.Add(oColonne)
        Next
        ' Sorting by DisplayIndex makes positions follow the columns as shown; f_Placer_Boites
        ' uses this same list so widths and positions line up with _lstColonnes.
        lstColonnes.Sort(Function(a As DataGridViewColumn, b As DataGridViewColumn) a.DisplayIndex.CompareTo(b.DisplayIndex))
        Return lstColonnes
    End Function

    ''' <summary>
    ''' Date and Date_Time both filter as dates; any type not listed, including Texte, filters as a
    ''' string.
    ''' </summary>
    Private Shared Function f_Type_Filtre(ByVal p_eType As eTextBoxColumnType) As eFilterTextBoxColumnType
        Select Case p_eType
            Case eTextBoxColumnType.Entier
                Return eFilterTextBoxColumnType.ColumnInteger
            Case eTextBoxColumnType.Numeric
                Return eFilterTextBoxColumnType.ColumnNbr
            Case eTextBoxColumnType.Date, eTextBoxColumnType.Date_Time
                Return eFilterTextBoxColumnType.ColumnDate
            Case eTextBoxColumnType.ColumnTime
                Return eFilterTextBoxColumnType.ColumnTime
            Case eTextBoxColumnType.ColBool
                Return eFilterTextBoxColumnType.ColumnBoolean
            Case Else
                Return eFilterTextBoxColumnType.ColumnString
        End Select
    End Function

    ''' <summary>Places each box under its column, at the column's width.</summary>
    Private Sub f_Placer_Boites()
        If _lstColonnes.Count = 0 Then Return
        Dim lstPositions As New List(Of Integer)
        Dim lstLargeurs As New List(Of Integer)
        Dim oGrille As Control = Nothing
        If Not _oDataGrid Is Nothing Then
            oGrille = _oDataGrid
            ' Positions are added to the grid's offset below, so they are x values within the
            ' grid.
            lstPositions = _oDataGrid.f_Positions_Colonnes()
            For Each oColonne As DataGridColumnStyle In _oDataGrid.f_Colonnes()
                lstLargeurs.Add(oColonne.Width)
            Next
        ElseIf Not _oGrilleVue Is Nothing Then
            oGrille = _oGrilleVue
            ' The first column starts after the row headers, moved left by the horizontal scroll.
            ' Example: headers 40 wide and scrolled 100 give a first column at -60.
            Dim intX As Integer = If(_oGrilleVue.RowHeadersVisible, _oGrilleVue.RowHeadersWidth, 0) - _oGrilleVue.HorizontalScrollingOffset
            For Each oColonne As DataGridViewColumn In f_Colonnes_Vue()
                lstPositions.Add(intX)
                lstLargeurs.Add(oColonne.Width)
                intX += oColonne.Width
            Next
        End If
        ' If the column count no longer matches the boxes (columns changed since the last
        ' BuildFilter), the boxes are left where they are until a rebuild.
        If oGrille Is Nothing OrElse lstPositions.Count <> _lstColonnes.Count Then Return

        ' Going through screen coordinates turns the grid's left edge into an x of this bar.
        ' Example: grid at screen x 110 and bar at 100 give 10.
        Dim intDecalage As Integer = Me.PointToClient(oGrille.PointToScreen(Point.Empty)).X
        Dim intGauche As Integer = If(_btnEffacer.Visible, LARGEUR_BOUTON, 0)
        For intColonne As Integer = 0 To _lstColonnes.Count - 1
            Dim oBoite As TextBox = _lstColonnes(intColonne).Boite
            If oBoite Is Nothing Then Continue For
            Dim intX As Integer = intDecalage + lstPositions(intColonne)
            Dim intLargeur As Integer = lstLargeurs(intColonne)
            ' Boxes are clipped at the button. Example: button 20 wide, box at x 5 and 100 wide
            ' gives a box at 20, 85 wide.
            If intX < intGauche Then
                intLargeur -= intGauche - intX
                intX = intGauche
            End If
            ' Boxes under 5 pixels wide are hidden. The width can fall to zero or below when a
            ' column is scrolled behind the button, so SetBounds gets at least 1.
            oBoite.Visible = intLargeur > 4
            oBoite.SetBounds(intX, 1, Math.Max(intLargeur, 1), Me.Height - 2)
        Next
    End Sub

    ''' <summary>Works out the filter and the syntax error from the boxes.</summary>
    Private Sub f_Calculer_Filtre()
        f_Lire_Textes()
        Dim lstFiltres As New List(Of String)
        _blnSyntaxError = False
        For intColonne As Integer = 0 To _lstColonnes.Count - 1
            Dim oColonne As sColonneFiltre = _lstColonnes(intColonne)
            ' Columns not filtered and positions never given a text are skipped.
            If Not oColonne.Filtree OrElse Not _dicTextes.ContainsKey(intColonne) Then Continue For
            Dim strFiltre As String = String.Empty
            ' f_Construire tells whether the text could be read for the column type and gives its
            ' DataView filter in strFiltre; a readable text that yields an empty filter adds
            ' nothing.
            Dim blnLu As Boolean = VSFiltreExpression.f_Construire(oColonne.Nom, oColonne.Type, _dicTextes(intColonne), eFilterTextBoxEngine.EngineDataView, False, String.Empty, strFiltre)
            ' A box whose text cannot be read is tinted; a readable one gets the window colour
            ' back.
            If Not oColonne.Boite Is Nothing Then oColonne.Boite.BackColor = If(blnLu, SystemColors.Window, Color.MistyRose)
            If Not blnLu Then
                _blnSyntaxError = True
            ElseIf strFiltre.Length > 0 Then
                lstFiltres.Add(strFiltre)
            End If
        Next
        ' Only readable boxes take part, so a syntax error in one box does not stop the others
        ' from filtering; with none the filter is empty.
        _strFilter = String.Join(" AND ", lstFiltres.ToArray)
    End Sub

    ''' <summary>Works out the filter and raises FilterChanged when it changed.</summary>
    Private Sub f_Signaler_Filtre()
        Dim strAncien As String = _strFilter
        Dim blnAncienneErreur As Boolean = _blnSyntaxError
        f_Calculer_Filtre()
        ' A change of the error state alone also raises FilterChanged, even when the filter text
        ' is the same.
        If strAncien <> _strFilter OrElse blnAncienneErreur <> _blnSyntaxError Then RaiseEvent FilterChanged()
    End Sub

#End Region

End Class
