''' <summary>
''' Standard picker of a VsCodeLibellePicker whose form gives none: lists the code and label of the
''' rows of a table, filtered by FiltreGrille, by the checked option, by the code and label filters
''' and by the text typed in the search box (start of the code or part of the label). OK (or a
''' double click, or Enter) gives back the selected rows; Nouveau and Dupliquer raise Ajoute_Element
''' and Duplique_Element when Autorise_Ajout.
''' </summary>
Friend Class frmVsPickerCodeLib
    Inherits Form
    Implements IfrmPickerCodeLib

#Region "Types"

    ''' <summary>
    ''' One radio option: Filtre is a row filter expression; Relation, Colonne and FiltreLier feed
    ''' f_Filtre_Lie, which keeps parent rows whose child rows through Relation have a Colonne value
    ''' among the comma-separated FiltreLier values.
    ''' </summary>
    Private Class sOption
        Public Bouton As RadioButton
        Public Filtre As String
        Public Relation As String
        Public Colonne As String
        Public FiltreLier As String
    End Class

#End Region

#Region "Variables"

    Private WithEvents _txtRecherche As TextBox
    Private _pnlOptions As FlowLayoutPanel
    Private WithEvents _oGrille As DataGridView
    Private WithEvents _btnOK As Button
    Private WithEvents _btnAnnuler As Button
    Private WithEvents _btnNouveau As Button
    Private WithEvents _btnDupliquer As Button
    Private _lblTitre As Label

    Private _oDataSet As DataSet
    ''' <summary>
    ''' Built by Formulaire_Configurer; it stays Nothing when the data set lacks the table, and
    ''' Codes_Filtrer_Liste then does nothing.
    ''' </summary>
    Private _oVue As DataView
    Private _strTable As String = String.Empty
    Private _strColonneCode As String = String.Empty
    Private _strColonneLibelle As String = String.Empty
    Private _strTitreCode As String = "Code"
    Private _strTitreLibelle As String = "Libellé"
    Private _intLargeurCode As Integer = 70
    Private _strFiltreGrille As String = String.Empty
    ''' <summary>
    ''' After every refilter the first visible row with this code is selected.
    ''' </summary>
    Private _strCodeInitial As String = String.Empty
    Private _blnSelectionMultiple As Boolean = False
    Private _blnSelectionLibelle As Boolean = False
    Private _astrCodes() As String = New String() {}
    Private _astrLibelles() As String = New String() {}
    Private _lstOptions As New List(Of sOption)
    ''' <summary>
    ''' Fixed filters from Ajoute_Filtre_Code_Libelle; they are never cleared, so each call adds to
    ''' every later filtering.
    ''' </summary>
    Private _lstFiltres As New List(Of String)

#End Region

#Region "Evènements"

    Public Event Ajoute_Element(ByRef sender As Object, ByRef e As EventArgs) Implements IfrmPickerCodeLib.Ajoute_Element
    Public Event Duplique_Element(ByRef sender As Object, ByRef e As CodeEventArg) Implements IfrmPickerCodeLib.Duplique_Element

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        Me.Text = "Recherche d'un code"
        ' Manual placement lets the Location given through the interface be used as is.
        Me.StartPosition = FormStartPosition.Manual
        Me.Size = New Size(440, 360)
        ' KeyPreview lets OnKeyDown see Enter from any child control and treat it as OK.
        Me.KeyPreview = True
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Me.MaximizeBox = False

        _lblTitre = New Label With {.Dock = DockStyle.Top, .Height = 20, .TextAlign = ContentAlignment.MiddleLeft, .Font = New Font(Me.Font, FontStyle.Bold)}
        _txtRecherche = New TextBox With {.Dock = DockStyle.Top}
        _pnlOptions = New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
        ' AutoGenerateColumns is off so only the code and label columns added by
        ' Formulaire_Configurer appear, whatever other columns the table has.
        _oGrille = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, _
                                          .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .RowHeadersVisible = False, _
                                          .AutoGenerateColumns = False}
        Dim pnlBas As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        _btnAnnuler = New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
        _btnOK = New Button With {.Text = "OK"}
        _btnNouveau = New Button With {.Text = "Nouveau", .Visible = False}
        _btnDupliquer = New Button With {.Text = "Dupliquer", .Visible = False}
        ' With right-to-left flow the first button added sits at the far right: Annuler, then OK,
        ' Dupliquer and Nouveau to its left.
        pnlBas.Controls.AddRange(New Control() {_btnAnnuler, _btnOK, _btnDupliquer, _btnNouveau})
        ' Docking runs from the last control added to the first: the bottom panel and the title
        ' are placed first, then the search box and options under the title, and the grid fills
        ' what is left.
        Me.Controls.AddRange(New Control() {_oGrille, _pnlOptions, _txtRecherche, _lblTitre, pnlBas})
        ' Escape closes the form with Cancel through CancelButton; there is no AcceptButton, Enter
        ' is handled in OnKeyDown.
        Me.CancelButton = _btnAnnuler
    End Sub

#End Region

#Region "Implémentations - propriétés"

    Public Property ds_ListeCodes() As DataSet Implements IfrmPickerCodeLib.ds_ListeCodes
        Get
            Return _oDataSet
        End Get
        Set(ByVal value As DataSet)
            _oDataSet = value
        End Set
    End Property

    Public Property Nom_DataTable() As String Implements IfrmPickerCodeLib.Nom_DataTable
        Get
            Return _strTable
        End Get
        Set(ByVal value As String)
            ' Nothing becomes an empty string so the later Contains and Trim calls never work on
            ' Nothing.
            _strTable = If(value, String.Empty)
        End Set
    End Property

    Public Property Nom_Colonne_Code() As String Implements IfrmPickerCodeLib.Nom_Colonne_Code
        Get
            Return _strColonneCode
        End Get
        Set(ByVal value As String)
            _strColonneCode = If(value, String.Empty)
        End Set
    End Property

    Public Property Nom_Colonne_Libelle() As String Implements IfrmPickerCodeLib.Nom_Colonne_Libelle
        Get
            Return _strColonneLibelle
        End Get
        Set(ByVal value As String)
            _strColonneLibelle = If(value, String.Empty)
        End Set
    End Property

    Public Property Titre_Colonne_Code() As String Implements IfrmPickerCodeLib.Titre_Colonne_Code
        Get
            Return _strTitreCode
        End Get
        Set(ByVal value As String)
            _strTitreCode = value
        End Set
    End Property

    Public Property Titre_Colonne_Libelle() As String Implements IfrmPickerCodeLib.Titre_Colonne_Libelle
        Get
            Return _strTitreLibelle
        End Get
        Set(ByVal value As String)
            _strTitreLibelle = value
        End Set
    End Property

    Public Property Largeur_Colonne_Code() As Integer Implements IfrmPickerCodeLib.Largeur_Colonne_Code
        Get
            Return _intLargeurCode
        End Get
        Set(ByVal value As Integer)
            _intLargeurCode = value
        End Set
    End Property

    Public Property FiltreGrille() As String Implements IfrmPickerCodeLib.FiltreGrille
        Get
            Return _strFiltreGrille
        End Get
        Set(ByVal value As String)
            _strFiltreGrille = If(value, String.Empty)
        End Set
    End Property

    Public Property Titre() As String Implements IfrmPickerCodeLib.Titre
        Get
            Return _lblTitre.Text
        End Get
        Set(ByVal value As String)
            _lblTitre.Text = value
        End Set
    End Property

    Public Property Code_Initial() As String Implements IfrmPickerCodeLib.Code_Initial
        Get
            Return _strCodeInitial
        End Get
        Set(ByVal value As String)
            _strCodeInitial = If(value, String.Empty)
        End Set
    End Property

    Public Shadows Property Location() As Point Implements IfrmPickerCodeLib.Location
        Get
            Return MyBase.Location
        End Get
        Set(ByVal value As Point)
            MyBase.Location = value
        End Set
    End Property

    Public Property Options_Visible() As Boolean Implements IfrmPickerCodeLib.Options_Visible
        Get
            Return _pnlOptions.Visible
        End Get
        Set(ByVal value As Boolean)
            _pnlOptions.Visible = value
        End Set
    End Property

    Public Property SelectionMultiplePermise() As Boolean Implements IfrmPickerCodeLib.SelectionMultiplePermise
        Get
            Return _blnSelectionMultiple
        End Get
        Set(ByVal value As Boolean)
            _blnSelectionMultiple = value
            ' The grid's MultiSelect follows this setting, so the OK handler can return several
            ' rows.
            _oGrille.MultiSelect = value
        End Set
    End Property

    ''' <summary>Kept for the interface: this picker gives back the codes and the labels.</summary>
    Public Property SelectionLibelle() As Boolean Implements IfrmPickerCodeLib.SelectionLibelle
        Get
            Return _blnSelectionLibelle
        End Get
        Set(ByVal value As Boolean)
            _blnSelectionLibelle = value
        End Set
    End Property

    Public Property Autorise_Ajout() As Boolean Implements IfrmPickerCodeLib.Autorise_Ajout
        Get
            ' Nouveau and Dupliquer are always shown or hidden together, so Nouveau's visibility
            ' stands for both.
            Return _btnNouveau.Visible
        End Get
        Set(ByVal value As Boolean)
            _btnNouveau.Visible = value
            _btnDupliquer.Visible = value
        End Set
    End Property

    Public Property Code_Choisi() As String() Implements IfrmPickerCodeLib.Code_Choisi
        Get
            Return _astrCodes
        End Get
        Set(ByVal value As String())
            _astrCodes = value
        End Set
    End Property

    Public Property Libelle_Choisi() As String() Implements IfrmPickerCodeLib.Libelle_Choisi
        Get
            Return _astrLibelles
        End Get
        Set(ByVal value As String())
            _astrLibelles = value
        End Set
    End Property

#End Region

#Region "Implémentations - méthodes"

    ''' <summary>Binds the list to the table and selects the initial code.</summary>
    Public Sub Formulaire_Configurer() Implements IfrmPickerCodeLib.Formulaire_Configurer
        ' Previous results are dropped so a new configuration never returns an earlier choice.
        _astrCodes = New String() {}
        _astrLibelles = New String() {}
        _oGrille.Columns.Clear()
        ' The code column is kept at least 20 pixels wide, even for a smaller or negative width.
        _oGrille.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = _strColonneCode, .HeaderText = _strTitreCode, .Width = Math.Max(_intLargeurCode, 20)})
        _oGrille.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = _strColonneLibelle, .HeaderText = _strTitreLibelle, .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
        _oVue = Nothing
        If Not _oDataSet Is Nothing AndAlso _oDataSet.Tables.Contains(_strTable) Then
            _oVue = New DataView(_oDataSet.Tables(_strTable))
            ' Sorting only when the code column exists, since a sort on an unknown column fails;
            ' the grid rows then follow code order.
            If _oVue.Table.Columns.Contains(_strColonneCode) Then _oVue.Sort = _strColonneCode
        End If
        _oGrille.DataSource = _oVue
        ' Applies the filters and selects the initial code on the fresh view.
        Codes_Filtrer_Liste()
    End Sub

    ''' <summary>Row filter of the list from every filter, then the initial code selected.</summary>
    Public Sub Codes_Filtrer_Liste() Implements IfrmPickerCodeLib.Codes_Filtrer_Liste
        If _oVue Is Nothing Then Return
        Dim lstFiltres As New List(Of String)
        ' Every filter is wrapped in parentheses and joined with AND: grid filter "Actif = 1" with
        ' search "AB" gives "(Actif = 1) AND ([CODE] LIKE 'AB*' OR [LIB] LIKE '*AB*')".
        If _strFiltreGrille.Trim.Length > 0 Then lstFiltres.Add(_strFiltreGrille)
        lstFiltres.AddRange(_lstFiltres)
        For Each oOption As sOption In _lstOptions
            ' Only checked options add their filter and linked filter.
            If Not oOption.Bouton.Checked Then Continue For
            If oOption.Filtre.Trim.Length > 0 Then lstFiltres.Add(oOption.Filtre)
            If oOption.Relation.Trim.Length > 0 Then lstFiltres.Add(f_Filtre_Lie(oOption))
        Next
        ' Quotes are doubled and wildcard and bracket characters removed, so the typed text is
        ' matched literally: "l'a*" becomes "l''a".
        Dim strRecherche As String = _txtRecherche.Text.Trim.Replace("'", "''").Replace("*", "").Replace("%", "").Replace("[", "").Replace("]", "")
        If strRecherche.Length > 0 Then
            ' The code must start with the text, while the label may contain it anywhere, and only
            ' when the label column exists.
            Dim strFiltre As String = "[" & _strColonneCode & "] LIKE '" & strRecherche & "*'"
            If _oVue.Table.Columns.Contains(_strColonneLibelle) Then strFiltre &= " OR [" & _strColonneLibelle & "] LIKE '*" & strRecherche & "*'"
            lstFiltres.Add(strFiltre)
        End If
        ' With no filter at all the joined string is empty and the view shows every row.
        _oVue.RowFilter = String.Join(" AND ", lstFiltres.ConvertAll(Function(f As String) "(" & f & ")").ToArray)

        _oGrille.ClearSelection()
        ' The grid is bound to the view, so view index and grid row index match; the first row
        ' whose code equals the initial code becomes current, and when none matches nothing stays
        ' selected.
        For intLigne As Integer = 0 To _oVue.Count - 1
            If VsCodeLibellePicker.f_Texte(_oVue(intLigne).Row, _strColonneCode) = _strCodeInitial Then
                _oGrille.CurrentCell = _oGrille.Rows(intLigne).Cells(0)
                _oGrille.Rows(intLigne).Selected = True
                Exit For
            End If
        Next
    End Sub

    Public Function Ajoute_Option(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_blnEtat As Boolean, Optional ByVal p_strFiltre As String = "", Optional ByVal p_strRelationFiltreLier As String = "", Optional ByVal p_strColonneLier As String = "", Optional ByVal p_strFiltreLier As String = "") As Boolean Implements IfrmPickerCodeLib.Ajoute_Option
        ' The option's code is kept in Tag; Checked is set before the handler is attached, so the
        ' initial state does not refilter.
        Dim oBouton As New RadioButton With {.Text = p_strLabel, .Tag = p_intCode, .Checked = p_blnEtat, .AutoSize = True}
        AddHandler oBouton.CheckedChanged, AddressOf f_Option_Changee
        _lstOptions.Add(New sOption With {.Bouton = oBouton, .Filtre = If(p_strFiltre, ""), .Relation = If(p_strRelationFiltreLier, ""), .Colonne = If(p_strColonneLier, ""), .FiltreLier = If(p_strFiltreLier, "")})
        _pnlOptions.Controls.Add(oBouton)
        Return True
    End Function

    Public Function Ajoute_Label(ByVal p_strLabel As String) As Boolean Implements IfrmPickerCodeLib.Ajoute_Label
        _pnlOptions.Controls.Add(New Label With {.Text = p_strLabel, .AutoSize = True})
        Return True
    End Function

    ''' <summary>Keeps the rows whose filter columns equal the given code and label (when given).</summary>
    Public Function Ajoute_Filtre_Code_Libelle(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_strNomChampCodeFiltrage As String, ByVal p_strNomChampLibFiltrage As String, ByVal p_strLibelleChampCode As String, ByVal p_strLibelleChampLibelle As String, Optional ByVal p_strFiltreCodeDefaut As String = "", Optional ByVal p_strFiltreLibelleDefaut As String = "", Optional ByVal p_strFiltreOptionnel As String = "") As Boolean Implements IfrmPickerCodeLib.Ajoute_Filtre_Code_Libelle
        ' Equality filters on the given columns with quotes doubled, plus any raw optional filter,
        ' all kept for the life of the form.
        If Not String.IsNullOrEmpty(p_strFiltreCodeDefaut) Then _lstFiltres.Add("[" & p_strNomChampCodeFiltrage & "] = '" & p_strFiltreCodeDefaut.Replace("'", "''") & "'")
        If Not String.IsNullOrEmpty(p_strFiltreLibelleDefaut) Then _lstFiltres.Add("[" & p_strNomChampLibFiltrage & "] = '" & p_strFiltreLibelleDefaut.Replace("'", "''") & "'")
        If Not String.IsNullOrEmpty(p_strFiltreOptionnel) Then _lstFiltres.Add(p_strFiltreOptionnel)
        _pnlOptions.Controls.Add(New Label With {.Text = p_strLabel & " : " & p_strFiltreCodeDefaut & " " & p_strFiltreLibelleDefaut, .AutoSize = True})
        Return True
    End Function

    Public Function Nouvel_Element(ByVal p_strCode As String, ByVal p_strLabel As String) As Boolean Implements IfrmPickerCodeLib.Nouvel_Element
        ' The new element becomes the single result, and setting DialogResult to OK ends a modal
        ' ShowDialog.
        _astrCodes = New String() {p_strCode}
        _astrLibelles = New String() {p_strLabel}
        Me.DialogResult = DialogResult.OK
        Me.Hide()
        Return True
    End Function

    Public Overloads Function ShowDialog(ByRef Owner As Object) As DialogResult Implements IfrmPickerCodeLib.ShowDialog
        ' An owner that is not a window passes Nothing, so the dialog opens without an explicit
        ' owner.
        Return MyBase.ShowDialog(TryCast(Owner, IWin32Window))
    End Function

#End Region

#Region "Evènements des contrôles"

    Private Sub _txtRecherche_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _txtRecherche.TextChanged
        Codes_Filtrer_Liste()
    End Sub

    Private Sub f_Option_Changee(ByVal sender As Object, ByVal e As EventArgs)
        ' CheckedChanged fires both on the option losing its check and on the one gaining it;
        ' refiltering only on the latter filters once per change.
        If CType(sender, RadioButton).Checked Then Codes_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' Also runs on a double click in the grid and on Enter through OnKeyDown.
    ''' </summary>
    Private Sub _btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnOK.Click, _oGrille.DoubleClick
        Dim lstCodes As New List(Of String)
        Dim lstLibelles As New List(Of String)
        For Each oLigne As DataGridViewRow In _oGrille.SelectedRows
            Dim oVueLigne As DataRowView = TryCast(oLigne.DataBoundItem, DataRowView)
            If oVueLigne Is Nothing Then Continue For
            lstCodes.Add(VsCodeLibellePicker.f_Texte(oVueLigne.Row, _strColonneCode))
            lstLibelles.Add(VsCodeLibellePicker.f_Texte(oVueLigne.Row, _strColonneLibelle))
        Next
        ' With no selected row the dialog stays open and the previous results are kept.
        If lstCodes.Count = 0 Then Return
        _astrCodes = lstCodes.ToArray
        _astrLibelles = lstLibelles.ToArray
        ' Setting DialogResult closes a modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub _btnNouveau_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnNouveau.Click
        RaiseEvent Ajoute_Element(Me, EventArgs.Empty)
    End Sub

    Private Sub _btnDupliquer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnDupliquer.Click
        ' Duplicating needs a current row; its code is passed in the event arguments.
        If _oGrille.CurrentRow Is Nothing Then Return
        Dim oVueLigne As DataRowView = TryCast(_oGrille.CurrentRow.DataBoundItem, DataRowView)
        If oVueLigne Is Nothing Then Return
        Dim oArguments As New CodeEventArg(VsCodeLibellePicker.f_Texte(oVueLigne.Row, _strColonneCode))
        RaiseEvent Duplique_Element(Me, oArguments)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Enter is marked handled and triggers the same selection as OK.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            _btnOK_Click(Me, EventArgs.Empty)
        End If
        MyBase.OnKeyDown(e)
    End Sub

#End Region

#Region "Fonctions"

    ''' <summary>
    ''' Filter keeping the rows having a child row (through the option's relation) whose linked
    ''' column is one of the comma-separated values of the option.
    ''' </summary>
    Private Function f_Filtre_Lie(ByVal p_oOption As sOption) As String
        Dim lstValeurs As New List(Of String)
        ' Values are trimmed of spaces and quotes: "'A', 'B'" gives A and B.
        For Each strValeur As String In p_oOption.FiltreLier.Split(","c)
            lstValeurs.Add(strValeur.Trim.Trim("'"c))
        Next
        Dim lstCodes As New List(Of String)
        ' All rows of the table are scanned, not just the visible ones, skipping deleted rows and
        ' tables without the relation.
        For Each oLigne As DataRow In _oVue.Table.Rows
            If oLigne.RowState = DataRowState.Deleted OrElse Not oLigne.Table.ChildRelations.Contains(p_oOption.Relation) Then Continue For
            For Each oEnfant As DataRow In oLigne.GetChildRows(p_oOption.Relation)
                If lstValeurs.Contains(VsCodeLibellePicker.f_Texte(oEnfant, p_oOption.Colonne)) Then
                    lstCodes.Add("'" & VsCodeLibellePicker.f_Texte(oLigne, _strColonneCode).Replace("'", "''") & "'")
                    ' Stops at the first matching child so each parent code is listed once.
                    Exit For
                End If
            Next
        Next
        ' With no matching parent the option keeps no row at all, through an always false
        ' condition, instead of building an empty IN list.
        If lstCodes.Count = 0 Then Return "1 = 0"
        ' Codes A and O'B give "[CODE] IN ('A', 'O''B')".
        Return "[" & _strColonneCode & "] IN (" & String.Join(", ", lstCodes.ToArray) & ")"
    End Function

#End Region

End Class
