' Windows Forms dialog that lets a user search a DataTable taken from a caller-supplied DataSet
' and pick one code, or several codes, from it. The caller first sets the data properties and may
' add radio options, labels and code/label filter controls to the options panel. It then calls
' Formulaire_Configurer before showing the form. Configuration localizes the captions, builds the
' grid columns, binds a DataView over a copy of the table, filters it and selects the initial row.
' Codes_Filtrer_Liste rebuilds one RowFilter expression from the grid's filter row and every panel
' control, and can also drop rows that lack matching child rows through a DataSet relation. On
' validation the chosen codes and labels go to Code_Choisi and Libelle_Choisi, and in
' multi-selection mode they are also written into the linked text box, joined by semicolons.
Option Explicit On
Imports System.Windows.Forms
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports System.Collections.Generic

#Region " Informations "

' Commentaire: interface graphique de recherche et de selection d'un code dans la base de donées
'              à partir d'une datatable contenue dans un dataset passé en propriété de la   classe

#End Region

''' <summary>
''' Exposed through IfrmPickerCodeLib, so callers can configure the form, show it and read the
''' result without using the concrete class.
''' </summary>
Public Class frmPickerCodeLib
    Implements IfrmPickerCodeLib

#Region "Variables et propriétés privées"

    ''' <summary>
    ''' The caller's DataSet. The grid is bound only to copies of its table (see Codes_ChargerListe
    ''' and Codes_Filtrer_Liste), so rows removed by the linked filter are removed from the copy,
    ''' not from this DataSet.
    ''' </summary>
    Private _ds_ListeCodes As System.Data.DataSet
    ''' <summary>
    ''' Used both to find the table in the DataSet and as the MappingName of the grid table style.
    ''' DataTable.Copy keeps the table name, so the style still applies to the copies.
    ''' </summary>
    Private _Nom_DataTable As String = ""
    ''' <summary>
    ''' Base RowFilter fragment from the caller. Every filter pass starts from it before the other
    ''' pieces are added.
    ''' </summary>
    Private _FiltreGrille As String = ""
    ''' <summary>
    ''' Controls grid row selection, the visibility of the Add button, the OK and Cancel captions,
    ''' and which validation path btn_OK_Click takes.
    ''' </summary>
    Private _SelectionMultiplePermise As Boolean = False
    ''' <summary>
    ''' When True, labels rather than codes are written into the linked text box.
    ''' </summary>
    Private _SelectionLibelle As Boolean = False

    Private _Titre_Colonne_Code As String = ""
    Private _Titre_Colonne_Libelle As String = ""
    ''' <summary>
    ''' When empty, only the grid column mapping falls back to "code". Sorting, row lookup and
    ''' result reading use this field as it is.
    ''' </summary>
    Private _Nom_Colonne_Code As String = ""
    Private _Nom_Colonne_Libelle As String = ""
    ''' <summary>
    ''' The default of 70 is raised to 150 after autosizing in Codes_InitGrille, so smaller values
    ''' have no visible effect.
    ''' </summary>
    Private _Largeur_Colonne_Code As Integer = 70

    ''' <summary>
    ''' Optional target box. When it is Nothing, Codes_Remplir_FilterTextBox returns without writing
    ''' anything.
    ''' </summary>
    Private _TextBox As VSTextBox

    ''' <summary>
    ''' Public result arrays. Formulaire_Configurer resets them to empty, and they are filled by the
    ''' validation methods or by Nouvel_Element.
    ''' </summary>
    Public _Code_Choisi() As String
    Public _Libelle_Choisi() As String
    ''' <summary>
    ''' Set to True only by the Add button and never set back in this class, so after one Add click,
    ''' later OK clicks also append to the text box instead of replacing its content.
    ''' </summary>
    Public _Ajouter As Boolean = False

    Private _oBag As claBag
    Private _oLocal As CalreVo.Kernel.ClaLocalisation
    Private dv_ListeCodes As System.Data.DataView

    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Shared tooltip that gri_ListeCodes_LeftClick fills with the content of the clicked cell.
    ''' </summary>
    Private _ToolTip As New ToolTip()
    ''' <summary>
    ''' Code to preselect. When it is empty, the first row of the filtered view is selected instead.
    ''' </summary>
    Private _strCodeInitial As String
    ''' <summary>
    ''' Tag of the last clicked radio option, or of an option added as checked. It stays -1 until
    ''' either happens.
    ''' </summary>
    Private _intOptionCourante As Integer
    ''' <summary>
    ''' Becomes True once any option or code/label filter is added, which enables the scan of the
    ''' options panel in Codes_Filtrer_Liste.
    ''' </summary>
    Private _blnGestionFiltreSupplementaire As Boolean
    ''' <summary>
    ''' Option definitions keyed by option code, which is also each radio button's Tag.
    ''' SortedList.Add throws on a duplicate key, so option codes must be unique.
    ''' </summary>
    Private _tabFiltreOption As New SortedList(Of Integer, sOptionFiltre)
    ''' <summary>
    ''' Fitre is a RowFilter fragment. RelationLier names a DataRelation of the DataSet. ColonneLier
    ''' is a column of the child rows. FiltreLier is a comma-separated list of accepted child
    ''' values.
    ''' </summary>
    Private Structure sOptionFiltre
        Dim Fitre As String
        Dim RelationLier As String
        Dim ColonneLier As String
        Dim FiltreLier As String
    End Structure

    ''' <summary>
    ''' Number of code/label filter controls added. Each one adds a code column and a label column,
    ''' so the grid has 2 + 2n columns.
    ''' </summary>
    Private _intNbColonneSupplementaires As Integer
    ''' <summary>
    ''' Sort expression; when it is empty, the view sorts on the code column. Formulaire_Configurer
    ''' clears it after the first load and filter, so later refilters sort on the code column unless
    ''' Tri is set again.
    ''' </summary>
    Private _strTri As String
    ''' <summary>
    ''' The last applied filter expression, linked flag and linked option id. Codes_Filtrer_Liste
    ''' compares against them to skip a rebuild when nothing has changed.
    ''' </summary>
    Private _strFiltreEnCours As String = ""
    Private _blnFiltrerLierEnCours As Boolean = False
    Private _intIdFilterLierEnCours As Integer = -1
    ''' <summary>
    ''' Shows the New and Duplicate buttons, whose clicks raise events for the caller to handle.
    ''' </summary>
    Private _blnAjoutAutoriser As Boolean

#End Region

#Region "Contructeur"

    ''' <summary>
    ''' Designer constructor. It leaves _oBag, _oLocal and _strCodeInitial unset, and
    ''' Formulaire_Localiser and Codes_Filtrer_Liste both read them, so configuration relies on the
    ''' constructor that takes the bag.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' Ajout nouveau constructeur pour recevoir le Bag en argument
    Public Sub New(ByVal p_oBag As claBag)

        ' The bag's localisation object supplies every caption in Formulaire_Localiser.
        _oBag = p_oBag
        _oLocal = p_oBag.Local

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Delays are in milliseconds: the tip appears after 1 s, stays for 2 s and takes 0.5 s to
        ' move between cells. ShowAlways lets it show even when the form is not active.
        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True

        ' Defaults: no initial code, no current option (-1), no extra filter columns, sorting on
        ' the code column, and adding disabled.
        _strCodeInitial = String.Empty
        _intOptionCourante = -1
        _intNbColonneSupplementaires = 0
        _strTri = String.Empty
        _blnAjoutAutoriser = False
    End Sub

#End Region

#Region "Widget propriétés"

    ''' <summary>
    ''' Box that receives the selected codes or labels in multi-selection mode.
    ''' </summary>
    Public Property TextBox() As VSTextBox
        Get
            Return _TextBox
        End Get
        Set(ByVal Value As VSTextBox)
            _TextBox = Value
        End Set
    End Property

    ''' <summary>
    ''' Sort expression applied to the DataView. It is read on the first load, then cleared by
    ''' Formulaire_Configurer.
    ''' </summary>
    Public Property Tri() As String
        Get
            Return _strTri
        End Get
        Set(ByVal Value As String)
            _strTri = Value
        End Set
    End Property

    ''' <summary>
    ''' Tag of the last chosen radio option, or -1 when none has been chosen.
    ''' </summary>
    Public ReadOnly Property Option_Courante() As Integer
        Get
            Return _intOptionCourante
        End Get
    End Property
#End Region

#Region "Form"

    ''' <summary>
    ''' Keeps the form inside the primary screen's working area by pulling back only its right and
    ''' bottom edges. For example, with a working width of 1280, a form 400 wide at Left 1000 ends
    ''' at 1400, so Left becomes 880.
    ''' </summary>
    Private Sub frmPickerCodeLib_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Me.Left + Me.Width > Screen.PrimaryScreen.WorkingArea.Width Then Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        If Me.Top + Me.Height > Screen.PrimaryScreen.WorkingArea.Height Then Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
    End Sub

    ''' <summary>
    ''' Must run after all properties are set and all options and filters are added, because the
    ''' column count and the captions are read here. The order matters: captions are localized
    ''' before the columns use them, the columns exist before the data is bound, and the view exists
    ''' before it is filtered and positioned.
    ''' </summary>
    Public Sub Formulaire_Configurer() Implements IfrmPickerCodeLib.Formulaire_Configurer
        Formulaire_Localiser()
        Codes_InitGrille()
        Codes_ChargerListe()
        Codes_Filtrer_Liste()
        Selection_LigneInitial()
        ' Add-to-selection appears only in multi-selection mode; New and Duplicate appear only
        ' when adding is allowed.
        btn_Ajouter.Visible = _SelectionMultiplePermise
        btn_Ajouter_Nouveau.Visible = _blnAjoutAutoriser
        btn_Dupliquer_Selection.Visible = _blnAjoutAutoriser
        ' Results are reset so that closing with Cancel or Escape leaves empty arrays rather than
        ' stale values.
        _Code_Choisi = New String() {}
        _Libelle_Choisi = New String() {}
        _strTri = String.Empty
        ' With an empty result the grid has no current row, so duplication is disabled.
        If gri_ListeCodes.CurrentRowIndex = -1 Then
            btn_Dupliquer_Selection.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Column titles are localized only when the caller left them empty. In multi-selection mode OK
    ''' means finishing the selection and Cancel means closing, since rows can already have been
    ''' added to the box.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        Text = _oLocal.GetText(My.Resources.ID_RES, "_#2490", "Recherche d'un code")

        If _Titre_Colonne_Code.Length = 0 Then
            _Titre_Colonne_Code = _oLocal.GetText(My.Resources.ID_RES, "_#2292", "Code")
        End If
        If _Titre_Colonne_Libelle.Length = 0 Then
            _Titre_Colonne_Libelle = _oLocal.GetText(My.Resources.ID_RES, "_#2491", "Libellé")
        End If
        btn_Ajouter.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2828", "Ajouter à la sélection")
        If _SelectionMultiplePermise Then
            btn_OK.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2829", "Finir la sélection")
            btn_Annuler.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
        Else
            btn_OK.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1026", "OK")
            btn_Annuler.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0681", "Annuler")

        End If
        lbl_Vide.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2794", "Aucun élément trouvé")
        btn_Ajouter_Nouveau.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0606", "Nouveau")

    End Sub


    ''' <summary>
    ''' Escape gives an Abort result, which ends a modal ShowDialog. The base method is not called,
    ''' so the form's KeyDown event is not raised from here.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then DialogResult = Windows.Forms.DialogResult.Abort
    End Sub


#End Region

#Region "Grille Codes"

    ''' <summary>
    ''' Builds one read-only style with code and label columns plus one code/label pair per filter
    ''' control. For example, n = 2 gives upper bound 5: the code and label columns at 0 and 1, then
    ''' pairs at 2-3 and 4-5.
    ''' </summary>
    Private Sub Codes_InitGrille()
        Dim Tab_Style_Grille As New DataGridTableStyle
        ' VB array bounds are upper indexes, so 1 + 2n yields 2 + 2n columns.
        Dim Tab_Col_Codes(1 + _intNbColonneSupplementaires * 2) As VSDataGridTextBoxColumn
        Dim i As Integer, intCol As Integer

        For i = 0 To 1 + _intNbColonneSupplementaires * 2
            ' Création des VSDataGridTextBoxColumn qui vont etre affectée à TabStyle_Grille
            Tab_Col_Codes(i) = New VSDataGridTextBoxColumn(i)
            ' Every column routes its cell formatting to Codes_FormatterCellules for alternating
            ' row colours.
            AddHandler Tab_Col_Codes(i).CellFormat, New VSFormatCellEventHandler(AddressOf Codes_FormatterCellules)
        Next i

        With gri_ListeCodes
            .CaptionText = ""
            .CaptionVisible = False
            .RowSelectionEnabled = _SelectionMultiplePermise
            .TableStyles.Add(Tab_Style_Grille)
        End With

        With Tab_Style_Grille
            .GridColumnStyles.AddRange(Tab_Col_Codes)
            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = Color.Gold
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            ' The style applies only while this matches the bound table's name, which the copies
            ' keep.
            .MappingName = _Nom_DataTable
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With Tab_Col_Codes(0)
            .HeaderText = _Titre_Colonne_Code
            If _Nom_Colonne_Code.Length = 0 Then .MappingName = "code" Else .MappingName = _Nom_Colonne_Code
            .ReadOnly = True
            .Autosize = True
            .Width = _Largeur_Colonne_Code
        End With

        With Tab_Col_Codes(1)
            .HeaderText = _Titre_Colonne_Libelle
            If _Nom_Colonne_Libelle.Length = 0 Then .MappingName = "libelle" Else .MappingName = _Nom_Colonne_Libelle
            .ReadOnly = True
            .Autosize = True
        End With

        If _intNbColonneSupplementaires > 0 Then

            ' For each pair start 2, 4, …, the control whose Code equals the pair index over 2
            ' names the two columns; for example, column 4 pairs with the control whose Code is 2.
            ' A pair with no matching control keeps empty headers and mappings.
            For intCol = 2 To _intNbColonneSupplementaires * 2 Step 2
                Dim oCtl As Windows.Forms.Control
                For Each oCtl In Me.pnl_Options.Controls
                    If oCtl.GetType() Is GetType(ctlFiltreCodeLibelle) Then
                        If CType(oCtl, ctlFiltreCodeLibelle).Code = intCol / 2 Then
                            With Tab_Col_Codes(intCol)
                                .HeaderText = CType(oCtl, ctlFiltreCodeLibelle).LibelleChampCode
                                .MappingName = CType(oCtl, ctlFiltreCodeLibelle).NomChampCode
                                .ReadOnly = True
                                .Autosize = False
                                .Width = 150
                                .FilterVisible = False
                            End With

                            With Tab_Col_Codes(intCol + 1)
                                .HeaderText = CType(oCtl, ctlFiltreCodeLibelle).LibelleChampLibelle
                                .MappingName = CType(oCtl, ctlFiltreCodeLibelle).NomChampLibelle
                                .ReadOnly = True
                                .Autosize = False
                                .Width = 150
                                .FilterVisible = False
                            End With
                        End If
                    End If
                Next
            Next intCol
        End If

        ' ajustement des largeurs
        gri_ListeCodes.CalcAutosize()
        'Gestion des largeurs
        If Tab_Col_Codes(0).Width < 150 Then Tab_Col_Codes(0).Width = 150
        ' Together with the line above, this keeps the code and label columns at least 150 pixels
        ' wide after autosizing, which overrides smaller Largeur_Colonne_Code values.
        If Tab_Col_Codes(1).Width < 150 Then Tab_Col_Codes(1).Width = 150

    End Sub

    ''' <summary>
    ''' Binds the grid to a DataView over a copy of the caller's table, attaches the filter row to
    ''' the grid and applies the sort. BuildFilter runs after DataGrid is assigned, so it can see
    ''' the grid's columns.
    ''' </summary>
    Private Sub Codes_ChargerListe()
        dv_ListeCodes = New System.Data.DataView
        ' Copy avant affection à une DataView pour figer les colonnes de la table
        dv_ListeCodes.Table = ds_ListeCodes.Tables(_Nom_DataTable).Copy
        gri_ListeCodes.DataSource = dv_ListeCodes
        gri_ListeCodes.DataMember = ""
        grf_ListeCodes.DataGrid = gri_ListeCodes
        grf_ListeCodes.KeySensitive = True
        grf_ListeCodes.BuildFilter()

        ' An empty Tri falls back to sorting on the code column.
        If _strTri.Trim().Length = 0 Then
            dv_ListeCodes.Sort = _Nom_Colonne_Code
        Else
            dv_ListeCodes.Sort = _strTri
        End If

    End Sub

    Private Sub Codes_SelectLigneActuelle()

    End Sub

    ''' <summary>
    ''' Called for every cell through the CellFormat handlers added in Codes_InitGrille.
    ''' </summary>
    Private Sub Codes_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)

        ' Changement de couleur sur un enregistrement sur 2
        Me.gri_ListeCodes.SetRowBrushes(e)

    End Sub

    ''' <summary>
    ''' A double-click validates exactly as the OK button does.
    ''' </summary>
    Private Sub gri_ListeCodes_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeCodes.DoubleClick
        'Selectionne l'enregistrement qui vient d'etre "doubleclicke"
        btn_OK_Click(sender, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' DBNull cells are skipped, because converting them to String would fail.
    ''' </summary>
    Private Sub gri_ListeCodes_LeftClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_ListeCodes.LeftClick
        ' Affiche le contenu de la cellule dans un tooltip 
        If IsDBNull(gri_ListeCodes.Item(e.Row, e.Column)) = False Then
            _ToolTip.SetToolTip(gri_ListeCodes, CType(gri_ListeCodes.Item(e.Row, e.Column), String))
        End If
    End Sub

    ''' <summary>
    ''' Enter validates like OK, so keyboard users can pick a row without the mouse.
    ''' </summary>
    Private Sub gri_ListeCodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeCodes.KeyDown
        'Il ne se passe rien sur une simple slection
        'Mais lorsque l'on appuie sur la touche "entrer", on referme la fenetre sous l'effet d'un double click
        If e.KeyCode = Keys.Enter Then
            btn_OK_Click(sender, New System.EventArgs)
        End If
    End Sub

#End Region

#Region "Filtrer Grille Codes"

    ''' <summary>
    ''' Any edit in the grid's filter row recomputes the full filter expression.
    ''' </summary>
    Private Sub grf_ListeCodes_FilterChanged() Handles grf_ListeCodes.FilterChanged
        Codes_Filtrer_Liste()

    End Sub

    ' on rend public pour l'aide à la saisie et la recherche
    Public Sub Codes_Filtrer_Liste() Implements IfrmPickerCodeLib.Codes_Filtrer_Liste


        ' The filter is built in this order: FiltreGrille, the grid filter row when its syntax is
        ' valid, then each non-empty code/label control filter and the checked radio option's
        ' fragment, each wrapped in parentheses and joined with AND. For example, "actif = 1"
        ' followed by an option Fitre "type = 'A'" becomes "actif = 1 AND  (type = 'A') ".
        Dim strFiltre As String = _FiltreGrille
        Dim blnFiltrerLier As Boolean = False
        ' Left at 0 when no linked option is checked. Because the stored id starts at -1, the
        ' first call is never skipped as unchanged.
        Dim intIdFilterLier As Int32
        Dim blnLigne As Boolean
        Dim dr As System.Data.DataRowView
        Dim i As Integer
        Dim drRow As System.Data.DataRow
        Dim drRowFils() As DataRow
        Dim drFils As DataRow
        Dim strValeur As String


        ' Filter-row text that does not parse is ignored, so it cannot make RowFilter throw.
        If grf_ListeCodes.SyntaxError = False Then
            SqlTools.addAnd(strFiltre, grf_ListeCodes.Filter)
        End If

        ' Filtre Option Code choisi
        If _blnGestionFiltreSupplementaire Then
            ' Controls are read in the panel's collection order, which sets the order of the AND
            ' terms.
            Dim oCtl As Windows.Forms.Control
            For Each oCtl In Me.pnl_Options.Controls
                If oCtl.GetType() Is GetType(ctlFiltreCodeLibelle) Then
                    If (CType(oCtl, ctlFiltreCodeLibelle)).Filtre.Trim.Length > 0 Then
                        If strFiltre.Trim.Length > 0 Then strFiltre &= " AND "
                        strFiltre = strFiltre & " (" & CType(oCtl, ctlFiltreCodeLibelle).Filtre & ") "
                    End If
                Else
                    ' Only the checked radio button contributes. Its Tag is the option code and
                    ' the key into _tabFiltreOption.
                    If oCtl.GetType() Is GetType(System.Windows.Forms.RadioButton) Then
                        Select Case DirectCast(oCtl, System.Windows.Forms.RadioButton).Checked
                            Case True
                                If _tabFiltreOption(CInt(oCtl.Tag)).Fitre.Trim().Length > 0 Then
                                    If strFiltre.Trim.Length > 0 Then strFiltre &= " AND "
                                    strFiltre = strFiltre & " (" & _tabFiltreOption(CInt(oCtl.Tag)).Fitre & ") "
                                End If
                                ' An option with a relation also requests the child-row pass
                                ' below. Radio buttons in the same panel are mutually exclusive,
                                ' so at most one id is recorded.
                                If _tabFiltreOption(CInt(oCtl.Tag)).RelationLier.Trim().Length > 0 Then
                                    blnFiltrerLier = True
                                    intIdFilterLier = Convert.ToInt32(oCtl.Tag)
                                End If
                        End Select
                    End If
                End If
            Next
        End If

        ' si la chaine de filtre est identique à la précédente ne pas déclencher le filtrage
        If Not dv_ListeCodes Is Nothing Then
            ' Skips the rebuild when the expression, the linked flag and the linked id all match
            ' the last applied values.
            If strFiltre = _strFiltreEnCours AndAlso blnFiltrerLier = _blnFiltrerLierEnCours AndAlso intIdFilterLier = _intIdFilterLierEnCours Then
                Exit Sub
            End If
        End If

        ' mise à jour du contexte de recherche
        _strFiltreEnCours = strFiltre
        ' The new state is stored before filtering, so a later call with the same inputs exits
        ' early.
        _blnFiltrerLierEnCours = blnFiltrerLier
        _intIdFilterLierEnCours = intIdFilterLier


        ' The view is missing only when this public method runs before Codes_ChargerListe.
        If dv_ListeCodes Is Nothing Then
            ' initialisation de la première DataView à partir de la DataTable
            dv_ListeCodes = New System.Data.DataView
            dv_ListeCodes.Table = ds_ListeCodes.Tables(_Nom_DataTable)
            gri_ListeCodes.DataSource = dv_ListeCodes
        End If

        ' Optimisation par figeage des colonnes de DataTable par Copy
        dv_ListeCodes.Table = ds_ListeCodes.Tables(_Nom_DataTable).Copy

        ' Selected row indexes refer to the previous view content, so they are cleared before the
        ' rows change.
        gri_ListeCodes.UnSelectAllRows()


        ' DataColumn expression syntax applies here; an invalid fragment from FiltreGrille or the
        ' options throws.
        dv_ListeCodes.RowFilter = strFiltre


        ' Same sort rule as Codes_ChargerListe: empty Tri means sorting on the code column.
        If _strTri.Trim().Length = 0 Then
            dv_ListeCodes.Sort = _Nom_Colonne_Code
        Else
            dv_ListeCodes.Sort = _strTri
        End If

        ' filtre sur les lignes filles
        If blnFiltrerLier Then
            ' Quotes are removed from the accepted values, so "'A','B'" gives A and B.
            Dim oSplittedCodes() As String = Strings.Split(_tabFiltreOption(intIdFilterLier).FiltreLier, ",")
            For i = 0 To oSplittedCodes.GetUpperBound(0)
                oSplittedCodes(i) = oSplittedCodes(i).Replace("'", "")
            Next
            ' Runs backwards because deleting a row removes it from the view and shifts the rows
            ' after it; going from the end keeps the unvisited indexes valid.
            For i = dv_ListeCodes.Count - 1 To 0 Step -1
                dr = dv_ListeCodes(i)
                ' The relation belongs to the DataSet, so the parent row is looked up in the
                ' original table by its code. Rows.Find requires a primary key on that table.
                drRow = ds_ListeCodes.Tables(_Nom_DataTable).Rows.Find(dv_ListeCodes(i).Row(_Nom_Colonne_Code))
                blnLigne = False
                If Not drRow Is Nothing Then
                    drRowFils = drRow.GetChildRows(_tabFiltreOption(intIdFilterLier).RelationLier)
                    If drRowFils.Length > 0 Then
                        For Each drFils In drRowFils
                            For Each strValeur In oSplittedCodes
                                ' A row is kept as soon as any child's linked column equals any
                                ' accepted value.
                                If strValeur = drFils(_tabFiltreOption(intIdFilterLier).ColonneLier) Then
                                    blnLigne = True
                                    Exit For
                                End If
                            Next
                            If blnLigne Then Exit For
                        Next
                    End If
                End If

                If Not blnLigne Then
                    ' Deletes only from the bound copy; the caller's table is left as it was.
                    dv_ListeCodes(i).Delete()
                End If
            Next
        End If


        'Si on ne trouve aucun élement dans la grille => on fait apparaitre un Label
        If dv_ListeCodes.Count > 0 Then
            ' When the filtered view is empty, the grid is hidden and the "no item found" label is
            ' shown in its place.
            gri_ListeCodes.Visible = True  ' on rend visible si la grille contient des éléments
            ' Re-selects the initial code after each filter; otherwise the first row is selected.
            If _strCodeInitial.Trim().Length > 0 Then
                Selection_LigneInitial()
            Else
                gri_ListeCodes.Select(0)
            End If

            lbl_Vide.Visible = False

        Else
            gri_ListeCodes.Visible = False
            lbl_Vide.Visible = True

        End If
    End Sub

#End Region

#Region "Selection d'une ligne de la grille Codes"

    ''' <summary>
    ''' With a current row, the results become one-element arrays read from that row; with no row,
    ''' both arrays are empty.
    ''' </summary>
    Private Sub Codes_Valider_Selection_Simple()
        If gri_ListeCodes.CurrentRowIndex = -1 Then
            _Code_Choisi = New String() {}
            _Libelle_Choisi = New String() {}
        Else
            _Code_Choisi = New String() {String.Empty}
            _Libelle_Choisi = New String() {String.Empty}
            With dv_ListeCodes.Item(gri_ListeCodes.CurrentRowIndex).Row
                _Code_Choisi(0) = CType(.Item(_Nom_Colonne_Code), String)
                _Libelle_Choisi(0) = CType(.Item(_Nom_Colonne_Libelle), String)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Sizes the arrays from the selection count, then walks the selection from its first row index
    ''' through each next index until -1, filling one slot per row; i starts at -1 and is
    ''' incremented before each write.
    ''' </summary>
    Private Sub Codes_Valider_Selection_Multiple()
        Dim Nombre As Integer
        Dim i As Integer
        Dim Index As Integer

        Nombre = gri_ListeCodes.GetSelection_Count()
        i = -1

        If Nombre = 0 Then
            _Code_Choisi = New String() {}
            _Libelle_Choisi = New String() {}
        Else
            ReDim _Code_Choisi(Nombre - 1)
            ReDim _Libelle_Choisi(Nombre - 1)

            Index = gri_ListeCodes.GetSelection_FirstRowIndex
            While Index > -1
                With dv_ListeCodes.Item(Index).Row
                    i += 1
                    _Code_Choisi(i) = CType(.Item(_Nom_Colonne_Code), String)
                    _Libelle_Choisi(i) = CType(.Item(_Nom_Colonne_Libelle), String)
                End With
                Index = gri_ListeCodes.GetSelection_NextRowIndex(Index)
            End While
        End If

    End Sub

#End Region

#Region "Recherche et affectation du code dans la FilterTextBox"
    ''' <summary>
    ''' Remplissage du Textbox à partir des sélections faites dans la grille
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Codes_Remplir_FilterTextBox() As Boolean
        ' The If operator reads the box text only when a box exists. Every path returns True, so
        ' the check in btn_OK_Click always passes.
        Dim strFiltreSelectMultiple As String = If(_TextBox Is Nothing, "", _TextBox.BoxText)
        Dim intNbLigneSelect As Integer = gri_ListeCodes.GetSelection_Count()
        Dim i As Integer

        If _TextBox Is Nothing Then
            Return True
        End If

        Dim s As String
        Dim arrString() As String
        'Si l'option multi-sélection n'est pas activée on prend en compte la propriété _SelectionLibelle
        If _SelectionLibelle Then
            arrString = _Libelle_Choisi
        Else
            arrString = _Code_Choisi
        End If

        ' si on ajoute à la sélection
        If _Ajouter AndAlso (Not String.IsNullOrEmpty(_TextBox.BoxText)) Then
            ' In append mode, each value is wrapped in semicolons and searched in the wrapped box
            ' text to avoid duplicates. For example, with the box at "A;B" and selected values B
            ' and C, ";B;" is found and skipped while C is added, giving "A;B;C".
            If intNbLigneSelect > 0 Then
                For i = 0 To arrString.GetUpperBound(0)
                    s = arrString(i).Trim
                    ' si le code n'est n'est pas déjà présent dans la liste on l'ajoute
                    If Not (";" & _TextBox.BoxText & ";").Contains(";" & s & ";") Then
                        _TextBox.BoxText &= ";" & s
                    End If
                Next
            End If
            ' Sinon (pas d'ajout) on réinitialise...
        Else
            ' si aucun élément n'est sélectionné initialisation du texte
            If intNbLigneSelect = 0 Then
                ' Replace mode with nothing selected empties the box.
                _TextBox.BoxText = ""
                ' remplacement du 1er code
            Else

                ' Replace mode joins the trimmed values with semicolons; for example, "A " and "B"
                ' give "A;B".
                _TextBox.BoxText = arrString(0).Trim

                ' ajout des codes suivants
                For i = 1 To arrString.GetUpperBound(0)
                    _TextBox.BoxText &= ";" & arrString(i).Trim
                Next
            End If
        End If

        Return True


    End Function

    ''' <summary>
    ''' Only the multi-selection path writes to the text box; the single path only fills the result
    ''' arrays before returning OK.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        'On ferme la fenetre sous l'effet d'une clique sur les buttons.
        If _SelectionMultiplePermise = True Then
            Codes_Valider_Selection_Multiple()
            If Codes_Remplir_FilterTextBox() Then DialogResult = Windows.Forms.DialogResult.OK
        Else
            Codes_Valider_Selection_Simple()
            DialogResult = Windows.Forms.DialogResult.OK

        End If

    End Sub


    'Sub permettant de clicquer sur un bouton Ajouter qui rajoute une sélection sans fermer
    Private Sub btn_Ajouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Ajouter.Click
        ' Collects the current selection and adds it to the box without closing the form; the flag
        ' stays set afterwards.
        _Ajouter = True
        Codes_Valider_Selection_Multiple()
        Codes_Remplir_FilterTextBox()
    End Sub

#End Region



#Region "option utilisateur"

    ''' <summary>
    ''' Cancel returns Abort, the same result Escape gives.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        'On ferme la fenetre sous l'effet d'une clique sur les buttons.
        DialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    ''' <summary>Permet d'ajoute des options personnalisable</summary>
    ''' <param name="p_intCode">Code de l'option</param>
    ''' <param name="p_strLabel">Libellé de l'option</param>
    ''' <param name="p_blnEtat">Etat de l'option par defaut</param>
    ''' <param name="p_strFiltre">filtre associé à l'option</param>
    ''' <param name="p_strFiltreLier">tableau des truc</param>
    Public Function Ajoute_Option(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_blnEtat As Boolean, Optional ByVal p_strFiltre As String = "", Optional ByVal p_strRelationFiltreLier As String = "", Optional ByVal p_strColonneLier As String = "", Optional ByVal p_strFiltreLier As String = "") As Boolean Implements IfrmPickerCodeLib.Ajoute_Option
        ' Adds a radio button whose Tag is the option code, and stores its filter data under the
        ' same key. Each new control is docked to the top and brought to the front, so it lands
        ' below the controls added earlier.
        Dim oFiltre As sOptionFiltre
        Dim oOption As New System.Windows.Forms.RadioButton
        oOption.Text = p_strLabel
        oOption.Tag = p_intCode
        oOption.Dock = DockStyle.Top
        oFiltre.Fitre = p_strFiltre
        oFiltre.RelationLier = p_strRelationFiltreLier
        oFiltre.ColonneLier = p_strColonneLier
        oFiltre.FiltreLier = p_strFiltreLier
        ' A duplicate code throws here, before the button is added to the panel.
        _tabFiltreOption.Add(p_intCode, oFiltre)
        pnl_Options.Controls.Add(oOption)
        oOption.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        ' Any option turns on extra filtering; a checked option also becomes the current option.
        _blnGestionFiltreSupplementaire = True
        If p_blnEtat Then
            ' An option added as checked becomes the current option right away, without a click.
            _intOptionCourante = p_intCode
        End If
        oOption.Checked = p_blnEtat
        ' A click records the current option and refilters.
        AddHandler oOption.Click, AddressOf Click_Controle
        oOption.Visible = True
        oOption.BringToFront()
        ' The panel grows to fit the new control.
        Calcul_Hauteur_Panel(pnl_Options)
        Return True
    End Function

    ''' <summary>Permet d'ajoute un label dans le panneau des options</summary>
    ''' <param name="p_strLabel">Libellé de l'option</param>
    Public Function Ajoute_Label(ByVal p_strLabel As String) As Boolean Implements IfrmPickerCodeLib.Ajoute_Label
        ' Adds a caption line stacked like the options, below the controls added earlier.
        Dim oLabel As New System.Windows.Forms.Label
        oLabel.Text = p_strLabel
        oLabel.Dock = DockStyle.Top
        oLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        pnl_Options.Controls.Add(oLabel)
        oLabel.Visible = True
        oLabel.BringToFront()
        Calcul_Hauteur_Panel(pnl_Options)
        Return True

    End Function

    ''' <summary>Permet d'ajoute un filtre</summary>
    ''' <param name="p_strLabel">Libellé de l'option</param>
    Public Function Ajoute_Filtre_Code_Libelle(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_strNomChampCodeFiltrage As String, ByVal p_strNomChampLibFiltrage As String, ByVal p_strLibelleChampCode As String, ByVal p_strLibelleChampLibelle As String, Optional ByVal p_strFiltreCodeDefaut As String = "", Optional ByVal p_strFiltreLibelleDefaut As String = "", Optional ByVal p_strFiltreOptionnel As String = "") As Boolean Implements IfrmPickerCodeLib.Ajoute_Filtre_Code_Libelle
        ' The control's code is matched against half of each pair index in Codes_InitGrille, so
        ' filters are found when their codes run from 1 to the number added.
        Dim oFiltre As New ctlFiltreCodeLibelle(p_intCode, p_strLabel, p_strNomChampCodeFiltrage, p_strNomChampLibFiltrage)
        oFiltre.Dock = DockStyle.Top
        oFiltre.Code_Filtre = p_strFiltreCodeDefaut
        oFiltre.Libelle_Filtre = p_strFiltreLibelleDefaut
        oFiltre.Filtre_Supplementaire = p_strFiltreOptionnel
        oFiltre.LibelleChampCode = p_strLibelleChampCode
        oFiltre.LibelleChampLibelle = p_strLibelleChampLibelle
        pnl_Options.Controls.Add(oFiltre)
        ' Any change in the control's criteria refilters the grid.
        AddHandler oFiltre.Changement_Filtre, AddressOf Change_Filtre
        oFiltre.Visible = True
        oFiltre.BringToFront()
        Calcul_Hauteur_Panel(pnl_Options)
        ' Read by Codes_InitGrille, so filters must be added before Formulaire_Configurer.
        _intNbColonneSupplementaires += 1
        _blnGestionFiltreSupplementaire = True

        ' si on ajoute une colonne supplémentaire, il faut recharger la colonne
        Selection_LigneInitial()
        Return True
    End Function

    ''' <summary>
    ''' Sets the panel height to the lowest control bottom plus 3 pixels; for example, controls
    ''' ending at 23 and 46 give a height of 49.
    ''' </summary>
    Private Sub Calcul_Hauteur_Panel(ByRef p_Panel As System.Windows.Forms.Panel)
        Dim intY As Integer = 0
        Dim oControle As System.Windows.Forms.Control
        For Each oControle In p_Panel.Controls
            If intY < oControle.Bottom Then intY = oControle.Bottom
        Next
        p_Panel.Height = intY + 3
    End Sub

    Private Sub Click_Controle(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender's Tag holds the option code set in Ajoute_Option.
        _intOptionCourante = CInt(CType(sender, System.Windows.Forms.Control).Tag)
        Codes_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' The code is ignored: every filter change recomputes the whole expression.
    ''' </summary>
    Private Sub Change_Filtre(ByVal p_intCode As Integer)
        Codes_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' Linear scan that selects the first row whose code equals Code_Initial. Without a match the
    ''' selection is left as it was.
    ''' </summary>
    Private Sub Selection_LigneInitial()
        Dim intPosition As Integer
        If Not Me.dv_ListeCodes Is Nothing Then
            For intPosition = 0 To dv_ListeCodes.Count - 1
                Dim dr As System.Data.DataRowView
                dr = dv_ListeCodes.Item(intPosition)
                With dr.Row

                    If .Item(_Nom_Colonne_Code) = _strCodeInitial Then
                        Me.gri_ListeCodes.Select(intPosition)
                        Exit For
                    End If

                End With
            Next
        End If
    End Sub

#End Region

#Region "Widget propriétés (2)"

    ''' <summary>
    ''' Codes chosen at validation; empty after Cancel or when no row was chosen.
    ''' </summary>
    Public Property Code_Choisi() As String() Implements IfrmPickerCodeLib.Code_Choisi
        Get
            Return _Code_Choisi
        End Get
        Set(ByVal Value() As String)
            _Code_Choisi = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set, with a table named Nom_DataTable, before Formulaire_Configurer.
    ''' </summary>
    Public Property ds_ListeCodes() As System.Data.DataSet Implements IfrmPickerCodeLib.ds_ListeCodes

        Get
            Return _ds_ListeCodes
        End Get
        Set(ByVal Value As System.Data.DataSet)
            _ds_ListeCodes = Value
        End Set
    End Property

    ''' <summary>
    ''' Base filter combined with all other filter pieces on every pass.
    ''' </summary>
    Public Property FiltreGrille() As String Implements IfrmPickerCodeLib.FiltreGrille
        Get
            Return _FiltreGrille
        End Get
        Set(ByVal Value As String)
            _FiltreGrille = Value
        End Set
    End Property

    ''' <summary>
    ''' Labels parallel to Code_Choisi, index for index.
    ''' </summary>
    Public Property Libelle_Choisi() As String() Implements IfrmPickerCodeLib.Libelle_Choisi
        Get
            Return _Libelle_Choisi
        End Get
        Set(ByVal Value() As String)
            _Libelle_Choisi = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the form's Location so the interface can position the dialog; the value is copied
    ''' into the base property.
    ''' </summary>
    Public Shadows Property Location() As System.Drawing.Point Implements IfrmPickerCodeLib.Location
        Get
            Return MyBase.Location
        End Get
        Set(ByVal Value As System.Drawing.Point)
            MyBase.Location = New Point(Value.X, Value.Y)
        End Set
    End Property

    ''' <summary>
    ''' Column used for sorting, for parent lookup, for initial selection and for reading the
    ''' result.
    ''' </summary>
    Public Property Nom_Colonne_Code() As String Implements IfrmPickerCodeLib.Nom_Colonne_Code
        Get
            Return _Nom_Colonne_Code
        End Get
        Set(ByVal Value As String)
            _Nom_Colonne_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' Column read for the label results.
    ''' </summary>
    Public Property Nom_Colonne_Libelle() As String Implements IfrmPickerCodeLib.Nom_Colonne_Libelle
        Get
            Return _Nom_Colonne_Libelle
        End Get
        Set(ByVal Value As String)
            _Nom_Colonne_Libelle = Value
        End Set
    End Property

    ''' <summary>
    ''' Name of the table in the DataSet, also used as the grid style mapping.
    ''' </summary>
    Public Property Nom_DataTable() As String Implements IfrmPickerCodeLib.Nom_DataTable
        Get
            Return _Nom_DataTable
        End Get
        Set(ByVal Value As String)
            _Nom_DataTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides the options panel.
    ''' </summary>
    Public Property Options_Visible() As Boolean Implements IfrmPickerCodeLib.Options_Visible
        Get
            Return Me.pnl_Options.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.pnl_Options.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Casts the owner to IWin32Window and uses the standard modal ShowDialog.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef Owner As Object) As System.Windows.Forms.DialogResult Implements IfrmPickerCodeLib.ShowDialog
        Return ShowDialog(CType(Owner, IWin32Window))
    End Function

    ''' <summary>
    ''' Stored directly in the title label.
    ''' </summary>
    Public Property Titre() As String Implements IfrmPickerCodeLib.Titre
        Get
            Return lbl_Titre.Text
        End Get
        Set(ByVal Value As String)
            lbl_Titre.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Code preselected after configuration and after each filter.
    ''' </summary>
    Public Property Code_Initial() As String Implements IfrmPickerCodeLib.Code_Initial
        Get
            Return _strCodeInitial
        End Get
        Set(ByVal Value As String)
            _strCodeInitial = Value
        End Set
    End Property

    ''' <summary>
    ''' Initial code column width; Codes_InitGrille raises it to at least 150.
    ''' </summary>
    Public Property Largeur_Colonne_Code() As Integer Implements IfrmPickerCodeLib.Largeur_Colonne_Code
        Get
            Return _Largeur_Colonne_Code
        End Get
        Set(ByVal Value As Integer)
            _Largeur_Colonne_Code = Value
        End Set
    End Property

    ''' <summary>Permet d'autoriser la sélectio nmultiple d'enregistrement</summary>
    Public Property SelectionMultiplePermise() As Boolean Implements IfrmPickerCodeLib.SelectionMultiplePermise
        Get
            Return _SelectionMultiplePermise
        End Get
        Set(ByVal Value As Boolean)
            _SelectionMultiplePermise = Value
        End Set
    End Property

    ''' <summary>Titre de la colonne code</summary>
    Public Property Titre_Colonne_Code() As String Implements IfrmPickerCodeLib.Titre_Colonne_Code
        Get
            Return _Titre_Colonne_Code
        End Get
        Set(ByVal Value As String)
            _Titre_Colonne_Code = Value
        End Set
    End Property

    ''' <summary>Titre de la colonne libelle</summary>
    Public Property Titre_Colonne_Libelle() As String Implements IfrmPickerCodeLib.Titre_Colonne_Libelle
        Get
            Return _Titre_Colonne_Libelle
        End Get
        Set(ByVal Value As String)
            _Titre_Colonne_Libelle = Value
        End Set
    End Property

    ''' <summary>Permet d'indiquer que l'on souhaite sélectionner le libellé plutôt que le code</summary>
    Public Property SelectionLibelle() As Boolean Implements IfrmPickerCodeLib.SelectionLibelle
        Get
            Return _SelectionLibelle
        End Get
        Set(ByVal Value As Boolean)
            _SelectionLibelle = Value
        End Set
    End Property

    ''' <summary>INDIQUE QU ON SOUHAITE PERMETTRE L ‘AJOUT AUSSI</summary>
    Public Event Ajoute_Element(ByRef sender As Object, ByRef e As EventArgs) Implements IfrmPickerCodeLib.Ajoute_Element
    ''' <summary>EVENEMENT DE DUPLICATION</summary>
    Public Event Duplique_Element(ByRef sender As Object, ByRef e As CodeEventArg) Implements IfrmPickerCodeLib.Duplique_Element

    ''' <summary>
    ''' Must be set before Formulaire_Configurer, which shows the New and Duplicate buttons from it.
    ''' </summary>
    Public Property Autorise_Ajout() As Boolean Implements IfrmPickerCodeLib.Autorise_Ajout
        Get
            Return _blnAjoutAutoriser
        End Get
        Set(ByVal Value As Boolean)
            _blnAjoutAutoriser = Value
        End Set
    End Property

    ''' <summary>
    ''' Lets the handler of Ajoute_Element return a newly created element as the only result.
    ''' Setting DialogResult to OK ends a modal ShowDialog, and the form is then hidden rather than
    ''' closed.
    ''' </summary>
    Public Function Nouvel_Element(ByVal p_strCode As String, ByVal p_strLabel As String) As Boolean Implements IfrmPickerCodeLib.Nouvel_Element
        _Code_Choisi = New String() {p_strCode}
        _Libelle_Choisi = New String() {p_strLabel}
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Creating the element is left to the caller, which can answer through Nouvel_Element.
    ''' </summary>
    Private Sub btn_Ajouter_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajouter_Nouveau.Click
        RaiseEvent Ajoute_Element(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Sends the current row's code so the caller can duplicate it; nothing is raised when there is
    ''' no current row.
    ''' </summary>
    Private Sub btn_Dupliquer_Selection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Dupliquer_Selection.Click
        If gri_ListeCodes.CurrentRowIndex > -1 Then
            Dim drRow As DataRow = dv_ListeCodes.Item(gri_ListeCodes.CurrentRowIndex).Row
            RaiseEvent Duplique_Element(Me, New CodeEventArg(CType(drRow.Item(_Nom_Colonne_Code), String)))
        End If
    End Sub
End Class
