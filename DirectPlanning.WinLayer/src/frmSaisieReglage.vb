' Dialog for entering the setup times of one activity on one resource as a grid: one row per value
' of the first technical element and, in two-element mode, one time column per value of the
' second. Gestion_Deux_Elements_Techniques must be set before Formulaire_Configurer, because that
' call decides the grid shape. Formulaire_Configurer then loads the business objects, chooses the
' two element kinds, builds and fills a DataTable, copies its rows into the grid, and highlights
' the reference cell. Each validated cell is parsed into minutes and written through the settings
' object, and a blanked cell deletes its saved row. Formulaire_Fermer saves pending changes, and
' closing the form purges the loaded setting rows.
Imports System.Text.RegularExpressions

Public Class frmSaisieReglage
    Inherits System.Windows.Forms.Form

#Region "Déclarations"
    ''' <summary>
    ''' Supplies the localised texts through Local.GetText for every label, title and message box.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' Planning context whose element-technique tables provide the values listed as rows and
    ''' columns, filtered by element number and sorted on ORDRE.
    ''' </summary>
    Private _oPlanning As AppLayer.ClaAppPlanning
    ''' <summary>
    ''' Built over the settings DataTable in Formulaire_Charger_Grille, while the grid itself is
    ''' filled by copying rows directly.
    ''' </summary>
    Private _dv_Liste As DataView
    Private _strCodeActivite As String
    Private _strCodeRessource As String
    ''' <summary>
    ''' Number of the element kind shown as rows. Formulaire_Configurer sets it to -1 when the
    ''' resource has no active element.
    ''' </summary>
    Private _intNumElementTechnique_1 As Integer
    ''' <summary>
    ''' Number of the element kind shown as columns in two-element mode, or -1 when fewer than two
    ''' elements are active. f_Enregistre_Valeur_Reglage forces it to 0 in one-element mode.
    ''' </summary>
    Private _intNumElementTechnique_2 As Integer
    ''' <summary>
    ''' When False the grid has a single time column, C1. When True it has one column per value of
    ''' the second element.
    ''' </summary>
    Private _blnGestion2Elements As Boolean
    ' source de chargement de la grille
    Private _dtReglages As DataTable
    ' Gestion de sélection des cellules
    Private _TabCol As SortedList(Of String, String)
    ''' <summary>
    ''' Maps a column name such as "C2" to the label of the second-element value shown in its
    ''' header. The map above does the opposite and goes from that value's code to its column name.
    ''' </summary>
    Private _TabColLibelle As SortedList(Of String, String)

    ''' <summary>
    ''' Setting rows of the current activity and resource. Charger reloads them before every read,
    ''' update or delete in this form.
    ''' </summary>
    Private _oclaGestion_Reglages As AppLayer.claAppGestionActiviteRessourceReglage
    Private _oclaRessource As AppLayer.claAppGestionRessource
    Private _oclaActivite As AppLayer.claAppGestionActivite
    Private WithEvents _oclaActiviteRessource As AppLayer.claAppGestionActiviteRessource
    ' Pour l'activation du controle CellEnter
    Private _blnInitialisationGrille As Boolean
    ''' <summary>
    ''' In Consultation mode the grid and boxes are read-only, and both element pickers return
    ''' before opening.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie
    Private _intQuantite_Reference As Integer
    ''' <summary>
    ''' Codes of the reference cell that Formulaire_Positionne_Reference highlights. An empty code
    ''' means no highlight.
    ''' </summary>
    Private _strCodeElementTechnique_1 As String
    Private _strCodeElementTechnique_2 As String
    ''' <summary>
    ''' Four duration patterns, indexed 0 to 3, that f_Valider_Saisie_Duree tries in order.
    ''' </summary>
    Private _BoxRegex(3) As Regex

#End Region

#Region "Constructeur"
    ''' <summary>
    ''' Default values are set before InitializeComponent. A caller is expected to follow the
    ''' constructor with Formulaire_Configurer before showing the form.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As AppLayer.ClaAppPlanning)
        ' obligatoire interface designer
        MyBase.New()
        _oBag = p_oBag
        _oPlanning = p_oPlanning
        _blnGestion2Elements = False
        _intNumElementTechnique_1 = 1
        _intNumElementTechnique_2 = 2
        _intQuantite_Reference = -1
        _strCodeElementTechnique_1 = String.Empty
        _strCodeElementTechnique_2 = String.Empty
        ' ****************************************************
        ' Regex pour controle du temps de réglage
        ' ***************************************************
        _BoxRegex(0) = New Regex("^\s*(\d*)\s*[:.,h]\s*(([0-6]?|[0-6]\d))\s*[m]?\s*$", RegexOptions.IgnoreCase)
        ' The pattern above reads hours, a separator (":", ".", "," or "h") and at most two minute
        ' digits, as in "2h15". This one reads a minute count ending in m, as in "45m".
        _BoxRegex(1) = New Regex("^\s*(\d+)\s*[m]\s*$", RegexOptions.IgnoreCase)
        ' A bare number counts as hours: "3" becomes 180 minutes.
        _BoxRegex(2) = New Regex("^\s*(\d+)\s*$", RegexOptions.IgnoreCase)
        ' Days followed by d or j, then an optional hour count up to 23: "2j5" is 2 days and 5
        ' hours, which gives 3180 minutes.
        _BoxRegex(3) = New Regex("^\s*(\d+)\s*[dj]\s*(([01]?\d?|[2]?[0-3]?))\s*[h]?\s*$", RegexOptions.IgnoreCase)
        InitializeComponent()
        ' Runs after InitializeComponent because it writes labels into designer controls.
        Formulaire_Initialiser()
    End Sub

#End Region

#Region "Accèsseurs"
    ''' <summary>
    ''' Changing the mode only relocalises labels and toggles the second-element panel. The grid and
    ''' DataTable take the new shape on the next Formulaire_Configurer.
    ''' </summary>
    Public Property Gestion_Deux_Elements_Techniques() As Boolean
        Get
            Gestion_Deux_Elements_Techniques = _blnGestion2Elements
        End Get
        Set(ByVal p_blnGestion2Elements As Boolean)
            _blnGestion2Elements = p_blnGestion2Elements
            Formulaire_Initialiser()
        End Set
    End Property

    Public Property Quantite_Reference() As Integer
        Get
            Quantite_Reference = _intQuantite_Reference
        End Get
        Set(ByVal p_value As Integer)
            _intQuantite_Reference = p_value
        End Set
    End Property

    ''' <summary>
    ''' Code of the first-element value whose row holds the reference cell. Together with
    ''' Code_Element_Technique_2 in two-element mode, it selects the cell that
    ''' Formulaire_Positionne_Reference highlights.
    ''' </summary>
    Public Property Code_Element_Technique_1() As String
        Get
            Code_Element_Technique_1 = _strCodeElementTechnique_1
        End Get
        Set(ByVal p_value As String)
            _strCodeElementTechnique_1 = p_value
        End Set
    End Property

    Public Property Code_Element_Technique_2() As String
        Get
            Code_Element_Technique_2 = _strCodeElementTechnique_2
        End Get
        Set(ByVal p_value As String)
            _strCodeElementTechnique_2 = p_value
        End Set
    End Property

#End Region

#Region "Méthodes Accès externes"
    ''' <summary>
    ''' Links the form to the caller's business objects, settles which element numbers apply, saves
    ''' them in the activity-resource record, then builds, fills and highlights the grid. It must
    ''' run before the form is shown, because every grid routine depends on the fields it sets.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_ModeSaisie As eModeSaisie, _
                                     ByRef p_oclaActivite As AppLayer.claAppGestionActivite, _
                                     ByRef p_oclaRessource As AppLayer.claAppGestionRessource, _
                                     ByRef p_oclaActiviteRessource As AppLayer.claAppGestionActiviteRessource, _
                                     ByRef p_oclaRessouceReglage As AppLayer.claAppGestionActiviteRessourceReglage)
        Dim _intIndex As Integer
        Dim _ListeElementTechniques As List(Of dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow)

        _ModeSaisie = p_ModeSaisie
        _oclaRessource = p_oclaRessource
        _oclaActivite = p_oclaActivite
        _oclaActiviteRessource = p_oclaActiviteRessource

        ' These two codes identify the activity and resource for every later Charger, Ajouter and
        ' Supprimer call on the settings object.
        _strCodeActivite = p_oclaActivite.Enregistrement.COD_ACTIVITE
        _strCodeRessource = p_oclaRessource.Enregistrement.COD_RESSOURCE
        _oclaGestion_Reglages = p_oclaRessouceReglage
        _oclaGestion_Reglages.Charger(_strCodeActivite, _strCodeRessource)
        ' The activity-resource record is reloaded only when the caller has not loaded it yet, so
        ' edits the caller already made are kept.
        If Not _oclaActiviteRessource.EstCharger Then
            _oclaActiviteRessource.Charger(_strCodeActivite, _strCodeRessource)
        End If
        ' The default setup time comes from the record. Leaving this box triggers
        ' txt_Reglage_Defaut_Validated, which writes it back in minutes.
        txt_Reglage_Defaut.Valeur = _oclaActiviteRessource.Enregistrement.DUREE_REGLAGE

        ' Index unique gerer par DirectPlanning (peut etre modifier dans _oclaActiviteRessource)
        ' peut etre > 0 ou =-1 (Donc valeur par defaut peut etre differente)
        _ListeElementTechniques = _oclaRessource.Elements_Techniques_Actifs

        ' The first active element is the default. A stored number greater than 0 that exists
        ' among the active elements replaces it. For example, with active elements 3, 7 and 9 and
        ' a stored value of 9, element 1 becomes 9 with its label.
        _intNumElementTechnique_1 = -1
        If _ListeElementTechniques.Count >= 1 Then
            _intNumElementTechnique_1 = _ListeElementTechniques.Item(0).NUM_ELEMENT_TECHNIQUE
            txt_Element_Technique_1.BoxText = _ListeElementTechniques.Item(0).LABEL_ELEMENT_TECHNIQUE
        End If
        ' If the stored number is not among the active elements, the first active one stays
        ' selected and the record keeps its stored value.
        If _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1 > 0 Then
            For _intIndex = 0 To (_ListeElementTechniques.Count - 1)
                If (_ListeElementTechniques.Item(_intIndex).NUM_ELEMENT_TECHNIQUE = _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1) Then
                    _intNumElementTechnique_1 = _ListeElementTechniques.Item(_intIndex).NUM_ELEMENT_TECHNIQUE
                    txt_Element_Technique_1.BoxText = _ListeElementTechniques.Item(_intIndex).LABEL_ELEMENT_TECHNIQUE
                End If
            Next
        Else
            ' When no element was stored, the chosen default, or -1 when none is active, is
            ' written into the record.
            _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1 = CShort(_intNumElementTechnique_1)
        End If

        ' The same rule applies to the second element, with the second active element as the
        ' default. With active elements 3, 7 and 9 and nothing stored, element 2 becomes 7, and 7
        ' is written back.
        _intNumElementTechnique_2 = -1
        If _ListeElementTechniques.Count >= 2 Then
            _intNumElementTechnique_2 = _ListeElementTechniques.Item(1).NUM_ELEMENT_TECHNIQUE
            txt_Element_Technique_2.BoxText = _ListeElementTechniques.Item(1).LABEL_ELEMENT_TECHNIQUE
        End If
        If _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2 > 0 Then
            For _intIndex = 0 To (_ListeElementTechniques.Count - 1)
                If (_ListeElementTechniques.Item(_intIndex).NUM_ELEMENT_TECHNIQUE = _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2) Then
                    _intNumElementTechnique_2 = _ListeElementTechniques.Item(_intIndex).NUM_ELEMENT_TECHNIQUE
                    txt_Element_Technique_2.BoxText = _ListeElementTechniques.Item(_intIndex).LABEL_ELEMENT_TECHNIQUE
                End If
            Next
        Else
            _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2 = CShort(_intNumElementTechnique_2)
        End If
        ' The record is saved only when its own Valider accepts it.
        If _oclaActiviteRessource.Valider Then
            _oclaActiviteRessource.Enregistrer()
        End If
        ' The order matters: the grid's columns need the DataTable built in
        ' Formulaire_Initialiser_Grille, and the highlight needs the rows copied by
        ' Formulaire_Charger_Grille.
        Formulaire_Initialiser_Grille()
        Formulaire_Charger_Grille()
        Formulaire_Positionne_Reference()
        ' %1 and %2 in the localised title are replaced by the activity and resource labels.
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1439", "Temps de réglage pour l'opération « %1 » sur la machine « %2 »", New String() {_oclaActivite.Enregistrement.LIB_ACTIVITE, _oclaRessource.Enregistrement.LIB_RESSOURCE})
        ' Read-only mode also stops the clear button. The pickers check _ModeSaisie themselves.
        If p_ModeSaisie = eModeSaisie.Consultation Then
            Me.gri_Reglages.ReadOnly = True
            Me.txt_Element_Technique_1.ReadOnly = True
            Me.txt_Element_Technique_2.ReadOnly = True
            Me.txt_Reglage_Defaut.ReadOnly = True
            Me.ts_btn_Effacer.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Saves, in order, the settings, the activity-resource record and the resource, each only if
    ''' its Valider accepts it, then releases the references. Every grid handler that touches these
    ''' objects needs them set, so this belongs after the user is done.
    ''' </summary>
    Public Sub Formulaire_Fermer()
        _oclaActivite = Nothing
        If _oclaGestion_Reglages.Valider Then
            _oclaGestion_Reglages.Enregistrer()
        End If
        If _oclaActiviteRessource.Valider Then
            _oclaActiviteRessource.Enregistrer()
        End If
        _oclaActiviteRessource = Nothing
        If _oclaRessource.Valider Then
            _oclaRessource.Enregistrer()
        End If
        _oclaGestion_Reglages = Nothing
        _oclaRessource = Nothing
    End Sub

#End Region

#Region "Méthodes privues - Init. Fromulaire"
    ''' <summary>
    ''' Runs from the constructor and each time the two-element mode changes.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        Formulaire_Localiser()
        Formulaire_Gestion_Affichage()
    End Sub

    ''' <summary>
    ''' The second-element label and the wording of the hint depend on the mode, so this runs again
    ''' whenever the mode is set.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        txt_Reglage_Defaut.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1383", "Temps de réglage par défaut :")
        ts_btn_Effacer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2923", "Tout effacer")
        ts_btn_Effacer.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2923", "Tout effacer")
        If _blnGestion2Elements Then
            txt_Element_Technique_1.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1427", "Premier élément technique")
            txt_Element_Technique_2.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1428", "Second élément technique")
            lbl_Informations.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1440", "Veuillez saisir ci-dessous les temps de réglage fonction des deux éléments techniques. Si vous laissez un temps de réglage à blanc, c'est le temps de réglage par défaut saisi ci-dessus qui s'appliquera.")
        Else
            txt_Element_Technique_1.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1430", "Element technique")
            lbl_Informations.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1441", "Veuillez saisir ci-dessous les temps de réglage fonction de l'éléments technique. Si vous laissez un temps de réglage à blanc, c'est le temps de réglage par défaut saisi ci-dessus qui s'appliquera.")
        End If
        btn_Fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
    End Sub

    ''' <summary>
    ''' Rebuilds the DataTable schema and the grid columns for the current mode. The flag keeps the
    ''' cell handlers from firing while the columns are cleared and recreated.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Grille()
        _blnInitialisationGrille = True
        ' Must come first: in two-element mode it fills _TabCol, which sets the column count
        ' below.
        Call f_Contruit_DataTable()

        Me.gri_Reglages.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.gri_Reglages.RowHeadersVisible = True

        ' Clearing rows and columns inside SuspendLayout/ResumeLayout avoids a redraw for each
        ' change.
        Me.gri_Reglages.SuspendLayout()
        Me.gri_Reglages.Rows.Clear()
        Me.gri_Reglages.Columns.Clear()
        If _blnGestion2Elements Then
            Formulaire_Initialiser_Grille_2_Elements()
        Else
            Formulaire_Initialiser_Grille_1_Element()
        End If
        Me.gri_Reglages.ResumeLayout()
        _blnInitialisationGrille = False
    End Sub

    ''' <summary>
    ''' Three columns: two hidden columns for the row's element-1 data, and one editable time
    ''' column, C1, at index 2.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Grille_1_Element()
        Me.gri_Reglages.ColumnCount = 3
        ' Libelle de l'element
        Me.gri_Reglages.Columns(0).ValueType = GetType(String)
        ' Rows are added positionally from DataRow.ItemArray, so column 0 receives Code_Element
        ' and column 1 receives Lib_Element, whatever DataPropertyName says.
        ' f_Recupere_Code_ElementTech_1 reads column 0, and RowsAdded shows column 1 as the row
        ' header.
        Me.gri_Reglages.Columns(0).DataPropertyName = "Lib_Element"
        Me.gri_Reglages.Columns(0).Width = Me.gri_Reglages.Columns(0).MinimumWidth
        Me.gri_Reglages.Columns(0).HeaderText = ""
        Me.gri_Reglages.Columns(0).ReadOnly = True
        Me.gri_Reglages.Columns(0).Visible = False
        ' Code de l'element
        Me.gri_Reglages.Columns(1).ValueType = GetType(String)
        Me.gri_Reglages.Columns(1).DataPropertyName = "Code_Element"
        Me.gri_Reglages.Columns(1).Width = Me.gri_Reglages.Columns(1).MinimumWidth
        Me.gri_Reglages.Columns(1).Visible = False
        Me.gri_Reglages.Columns(1).HeaderText = txt_Element_Technique_1.BoxText
        Me.gri_Reglages.Columns(1).ReadOnly = True

        Me.gri_Reglages.Columns(2).ValueType = GetType(String)
        Me.gri_Reglages.Columns(2).DataPropertyName = "C1"
        Me.gri_Reglages.Columns(2).Width = 150
        Me.gri_Reglages.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.gri_Reglages.Columns(2).HeaderText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1442", "Temps de réglage")
        Me.gri_Reglages.Columns(2).ReadOnly = False

    End Sub

    ''' <summary>
    ''' Same two hidden columns, then one editable column per second-element value. Grid column n+1
    ''' shows DataTable column "Cn".
    ''' </summary>
    Private Sub Formulaire_Initialiser_Grille_2_Elements()
        Dim _intIndex As Integer
        ' _TabCol has one entry per column built by f_Contruit_DataTable_2_Element, plus the two
        ' hidden columns.
        Me.gri_Reglages.ColumnCount = _TabCol.Count + 2
        ' Libelle de l'element
        Me.gri_Reglages.Columns(0).ValueType = GetType(String)
        Me.gri_Reglages.Columns(0).DataPropertyName = "Lib_Element"
        Me.gri_Reglages.Columns(0).Width = Me.gri_Reglages.Columns(0).MinimumWidth
        Me.gri_Reglages.Columns(0).HeaderText = ""
        Me.gri_Reglages.Columns(0).ReadOnly = True
        Me.gri_Reglages.Columns(0).Visible = False
        ' Code de l'element
        Me.gri_Reglages.Columns(1).ValueType = GetType(String)
        Me.gri_Reglages.Columns(1).DataPropertyName = "Code_Element"
        Me.gri_Reglages.Columns(1).Width = Me.gri_Reglages.Columns(1).MinimumWidth
        Me.gri_Reglages.Columns(1).Visible = False
        Me.gri_Reglages.Columns(1).HeaderText = txt_Element_Technique_1.BoxText
        Me.gri_Reglages.Columns(1).ReadOnly = True

        ' Initialise les colonnes
        _intIndex = 1
        ' Column names run from C1 without gaps, so the loop stops after the last mapped column.
        ' With two second-element values it fills grid columns 2 and 3.
        Do While _TabCol.ContainsValue("C" & _intIndex)
            Me.gri_Reglages.Columns(_intIndex + 1).ValueType = GetType(String)
            Me.gri_Reglages.Columns(_intIndex + 1).DataPropertyName = "C" & _intIndex
            Me.gri_Reglages.Columns(_intIndex + 1).Width = 150
            Me.gri_Reglages.Columns(_intIndex + 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Me.gri_Reglages.Columns(_intIndex + 1).HeaderText = _TabColLibelle("C" & _intIndex)
            Me.gri_Reglages.Columns(_intIndex + 1).ReadOnly = False
            ' Supprime les messages de validation derriere du DataTable 
            Me.gri_Reglages.Columns(_intIndex + 1).DataGridView.EditMode = DataGridViewEditMode.EditProgrammatically
            ' Setting EditMode on the grid means cells enter edit mode only through the BeginEdit
            ' call in gri_Reglages_CellEnter.
            _intIndex += 1
        Loop
    End Sub

    ''' <summary>
    ''' Refills the DataTable from the saved settings, then copies each row into the grid as an
    ''' unbound row.
    ''' </summary>
    Private Sub Formulaire_Charger_Grille()
        ' Alimente le Datatable
        f_Charger_DataTable()
        ' This view is configured but not attached to the grid.
        _dv_Liste = New DataView()
        _dv_Liste.Table = _dtReglages
        _dv_Liste.Sort = ""
        _dv_Liste.AllowEdit = True
        ' les lignes peuvent etre editées
        _dtReglages.DefaultView.AllowEdit = True
        Me.gri_Reglages.Rows.Clear()
        ' Each ItemArray fills grid cells by position, so a saved duration lands in the column
        ' that matches its DataTable column.
        For Each _oRowView As DataRow In _dtReglages.Rows
            Me.gri_Reglages.Rows.Add(_oRowView.ItemArray)
        Next
        ' Mi en place de la selection 
        If Me.gri_Reglages.Rows.Count > 0 Then
            ' Starts with the first time cell selected, because columns 0 and 1 are hidden.
            Me.gri_Reglages.Rows(0).Selected = True
            Me.gri_Reglages.Rows(0).Cells(2).Selected = True
        End If
        ' Programmatic sort mode stops header clicks from sorting rows automatically.
        ' gri_Reglages_SortCompare orders empty cells before filled ones.
        For Each _oColumn As DataGridViewColumn In Me.gri_Reglages.Columns
            _oColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        Next
    End Sub

    ''' <summary>
    ''' Finds the cell for the reference codes, selects the cell after it and colours it yellow on
    ''' red. It runs after loading and after every mouse click in the grid.
    ''' </summary>
    Private Sub Formulaire_Positionne_Reference()
        Dim _intIndexRow As Integer
        Dim _intIndex As Integer
        Dim _strCode_ElementTechnique_1 As String
        Dim _strCode_ElementTechnique_2 As String
        Dim _oDataRow As DataRow
        Dim _oCouleur As System.Drawing.Color
        '***************************************************************************************
        ' Gestion de sorties de la procédure
        ' cas ou pas d'element non renseigné
        ' et cas ou mode mono-element activité
        '***************************************************************************************
        If Me._strCodeElementTechnique_1.Trim.Length = 0 Then
            Exit Sub
        End If
        If Me._blnGestion2Elements Then
            If Me._strCodeElementTechnique_2.Trim.Length = 0 Then
                Exit Sub
            End If
        End If

        ' Rows are walked in DataTable order, which matches grid order because
        ' Formulaire_Charger_Grille added them one for one.
        Dim _blnElementTrouve As Boolean = False
        ' parcourt du tableau de donnees
        _intIndexRow = 0
        For Each _oDataRow In _dtReglages.Rows
            ' Recup. de l'element connexe
            _strCode_ElementTechnique_1 = Me.f_Recupere_Code_ElementTech_1(_intIndexRow)
            ' parcourt de la grille cellule par cellule
            For _intIndex = 2 To Me.gri_Reglages.Rows(_intIndexRow).Cells.Count - 1
                ' In two-element mode both the row code and the column code must match, so at most
                ' one cell is highlighted.
                If Me._blnGestion2Elements Then
                    _strCode_ElementTechnique_2 = Me.f_Recupere_Code_ElementTech_2(_intIndex)
                    If _strCode_ElementTechnique_1 = Me._strCodeElementTechnique_1 AndAlso _
                        _strCode_ElementTechnique_2 = Me._strCodeElementTechnique_2 Then
                        ' Positionnement CurrentCell
                        SelectNextCell(_intIndexRow, _intIndex)
                        ' On la colore colore
                        Me.gri_Reglages.Rows(_intIndexRow).Cells(_intIndex).Style.BackColor = Color.Yellow
                        Me.gri_Reglages.Rows(_intIndexRow).Cells(_intIndex).Style.ForeColor = Color.Red
                        _blnElementTrouve = True
                        Exit For
                    End If
                Else
                    ' In one-element mode only column 2 exists, so the first matching row is
                    ' highlighted at that cell.
                    If _strCode_ElementTechnique_1 = Me._strCodeElementTechnique_1 Then
                        ' Positionnement CurrentCell
                        SelectNextCell(_intIndexRow, _intIndex)
                        ' On la colore colore
                        Me.gri_Reglages.Rows(_intIndexRow).Cells(_intIndex).Style.BackColor = Color.Yellow
                        Me.gri_Reglages.Rows(_intIndexRow).Cells(_intIndex).Style.ForeColor = Color.Red
                        _blnElementTrouve = True
                        Exit For
                    End If
                End If
            Next
            If _blnElementTrouve Then
                Exit For
            End If
            _intIndexRow = _intIndexRow + 1
        Next

    End Sub

    ''' <summary>
    ''' Moves the selection to the cell right of the given one or, at the last column, to the first
    ''' time cell of the next row. In the one-element grid, a match at row 0 therefore selects row
    ''' 1, column 2.
    ''' </summary>
    Private Sub SelectNextCell(ByVal p_intLigne As Integer, ByVal p_intCol As Integer)
        If Me.gri_Reglages.ColumnCount > p_intCol + 1 Then
            Me.gri_Reglages.Rows(p_intLigne).Cells(p_intCol + 1).Selected = True
        Else
            If Me.gri_Reglages.RowCount > p_intLigne + 1 Then
                Me.gri_Reglages.Rows(p_intLigne + 1).Cells(2).Selected = True
            Else
                If p_intLigne > 1 Then
                    Me.gri_Reglages.Rows(0).Cells(2).Selected = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The second-element picker panel is visible only in two-element mode.
    ''' </summary>
    Private Sub Formulaire_Gestion_Affichage()
        Me.pnl_ComboElementTech2.Visible = _blnGestion2Elements
        If _blnGestion2Elements Then
        End If
    End Sub

    ''' <summary>
    ''' Returns True in every case, so FormClosing is not cancelled through this check.
    ''' </summary>
    Private Function Formulaire_Valider() As Boolean
        Dim _strLocal As String
        _strLocal = _oBag.Local.GetText(My.Resources.ID_RES, "_#1433", "Contrôle de validation du formulaire")
        Me.txt_Reglage_Defaut.Validate()
        Return True
    End Function

#End Region

#Region "Méthodes privues - Gestion de la grille"
    ''' <summary>
    ''' Escape closes the form, which runs frmSaisieReglage_FormClosing.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Chooses the DataTable schema for the current mode. Both variants start with Code_Element and
    ''' Lib_Element.
    ''' </summary>
    Private Sub f_Contruit_DataTable()
        If _blnGestion2Elements Then
            f_Contruit_DataTable_2_Element()
        Else
            f_Contruit_DataTable_1_Element()
        End If
    End Sub

    ''' <summary>
    ''' A single time column, C1, holds the duration text for each element-1 value.
    ''' </summary>
    Private Sub f_Contruit_DataTable_1_Element()
        _dtReglages = New DataTable("Reglages")
        _dtReglages.Columns.Add("Code_Element", GetType(String))
        _dtReglages.Columns.Add("Lib_Element", GetType(String))
        _dtReglages.Columns.Add("C1", GetType(String))
    End Sub

    ''' <summary>
    ''' Creates one string column per value of the second element, in ORDRE order, and records the
    ''' code-to-column and column-to-label maps used by the grid builder and the code lookups.
    ''' </summary>
    Private Sub f_Contruit_DataTable_2_Element()
        Dim _intIndex As Integer
        Dim _strFiltreElementTech2 As String
        Dim _oElementTech2 As dsElementTechnique0.ELEMENT_TECHNIQUERow
        Dim _oResult() As dsElementTechnique0.ELEMENT_TECHNIQUERow

        _intIndex = 1
        _dtReglages = New DataTable("Reglages")
        _dtReglages.Columns.Add("Code_Element", GetType(String))
        _dtReglages.Columns.Add("Lib_Element", GetType(String))
        _TabCol = New SortedList(Of String, String)
        _TabColLibelle = New SortedList(Of String, String)

        ' For example, with element 2 set to 7 the filter reads "NUM_ELEMENT_TECHNIQUE = 7". With
        ' -1 it matches no row, so no time column is created.
        _strFiltreElementTech2 = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName _
            & " = " & _intNumElementTechnique_2

        _oResult = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(_strFiltreElementTech2, _
                                                                         "ORDRE", DataViewRowState.CurrentRows)
        ' With values A then B in ORDRE, A gets column C1 and B gets column C2.
        For Each _oElementTech2 In _oResult
            _dtReglages.Columns.Add("C" & _intIndex, GetType(String))
            _dtReglages.Columns("C" & _intIndex).ReadOnly = False
            ' SortedList.Add throws if the same code appears twice among the selected values.
            _TabCol.Add(_oElementTech2.COD_ELEMENT_TECHNIQUE, "C" & _intIndex)
            _TabColLibelle.Add("C" & _intIndex, _oElementTech2.LIB_ELEMENT_TECHNIQUE)
            _intIndex += 1
        Next

    End Sub

    ''' <summary>
    ''' Fills the DataTable for the current mode. It needs the schema from f_Contruit_DataTable,
    ''' which Formulaire_Initialiser_Grille builds.
    ''' </summary>
    Private Sub f_Charger_DataTable()

        If _blnGestion2Elements Then
            f_Charger_DataTable_2_Element()
        Else
            f_Charger_DataTable_1_Element()
        End If

    End Sub

    ''' <summary>
    ''' One row per element-1 value in ORDRE order, with C1 filled from any saved setting for that
    ''' code.
    ''' </summary>
    Private Sub f_Charger_DataTable_1_Element()

        Dim _oNvLigneDTReglages As DataRow
        Dim _strFiltreElementTech As String
        Dim _oElementTech() As dsElementTechnique0.ELEMENT_TECHNIQUERow
        Dim _oSauvEnreg() As dsActiviteRessourceReglage0.ACTIVITE_RESSOURCE_REGLAGERow
        Dim _strDureeReglageFormatee As String

        _strFiltreElementTech = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName _
            & " = " & _intNumElementTechnique_1

        _oElementTech = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(_strFiltreElementTech, _
                                             "ORDRE", DataViewRowState.CurrentRows)

        ' Reloaded so the grid reflects the latest saved durations for this activity and resource.
        _oclaGestion_Reglages.Charger(_strCodeActivite, _strCodeRessource)
        _oSauvEnreg = _oclaGestion_Reglages.Enregistrements
        _dtReglages.Clear()
        ' A saved setting is matched on its first element code alone. If several match, the last
        ' one wins.
        For Each _oElement1Row As dsElementTechnique0.ELEMENT_TECHNIQUERow In _oElementTech
            _oNvLigneDTReglages = _dtReglages.NewRow
            _oNvLigneDTReglages.Item("Code_Element") = _oElement1Row.COD_ELEMENT_TECHNIQUE
            _oNvLigneDTReglages.Item("Lib_Element") = _oElement1Row.LIB_ELEMENT_TECHNIQUE

            ' Gestion de la croix des réglages
            For Each _oSauvegarde As dsActiviteRessourceReglage0.ACTIVITE_RESSOURCE_REGLAGERow In _oSauvEnreg
                ' un reglage est enregistrer
                If _oSauvegarde.COD_ELEMENT_TECHNIQUE_1 = _oElement1Row.COD_ELEMENT_TECHNIQUE Then
                    ' renseigne la valeur du reglage
                    _strDureeReglageFormatee = Convertit_Minute_Chaine(CStr(_oSauvegarde.DUREE_REGLAGE))
                    ' The stored minute count becomes H:MM text. For example, 90 gives "1:30", and
                    ' Controle_Format reparses and normalises it to the same text before it is
                    ' shown.
                    If Controle_Format(_strDureeReglageFormatee) Then
                        _oNvLigneDTReglages.Item("C1") = _strDureeReglageFormatee
                    End If
                End If
            Next
            ' Ajout de la ligne dans la grille
            _dtReglages.Rows.Add(_oNvLigneDTReglages)
        Next
    End Sub

    ''' <summary>
    ''' Builds the cross table: for each element-1 value a row, and for each element-2 value the
    ''' cell in its mapped column, filled when a saved setting matches both codes.
    ''' </summary>
    Private Sub f_Charger_DataTable_2_Element()
        Dim _oNvLigneDTReglages As DataRow
        Dim _strFiltreElementTech As String
        Dim _oElementTech1() As dsElementTechnique0.ELEMENT_TECHNIQUERow
        Dim _oElementTech2() As dsElementTechnique0.ELEMENT_TECHNIQUERow
        Dim _oSauvEnreg() As dsActiviteRessourceReglage0.ACTIVITE_RESSOURCE_REGLAGERow
        Dim _strDureeReglageFormatee As String

        ' Without second-element columns there is nothing to fill, and the table stays empty.
        If _TabCol.Count = 0 Then
            Return
        End If

        _strFiltreElementTech = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName _
            & " = " & _intNumElementTechnique_1

        _oElementTech1 = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(_strFiltreElementTech, _
                                             "ORDRE", DataViewRowState.CurrentRows)

        _strFiltreElementTech = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName _
            & " = " & _intNumElementTechnique_2

        _oElementTech2 = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(_strFiltreElementTech, _
                                             "ORDRE", DataViewRowState.CurrentRows)

        ' Fetched once and scanned for every row-and-column pair, which costs rows × columns ×
        ' saved settings comparisons.
        _oclaGestion_Reglages.Charger(_strCodeActivite, _strCodeRessource)

        _oSauvEnreg = _oclaGestion_Reglages.Enregistrements

        _dtReglages.Clear()
        For Each _oElement1Row As dsElementTechnique0.ELEMENT_TECHNIQUERow In _oElementTech1
            _oNvLigneDTReglages = _dtReglages.NewRow
            _oNvLigneDTReglages.Item("Code_Element") = _oElement1Row.COD_ELEMENT_TECHNIQUE
            _oNvLigneDTReglages.Item("Lib_Element") = _oElement1Row.LIB_ELEMENT_TECHNIQUE
            For Each _oElement2Row As dsElementTechnique0.ELEMENT_TECHNIQUERow In _oElementTech2
                ' Gestion de la croix des réglages
                For Each _oSauvegarde As dsActiviteRessourceReglage0.ACTIVITE_RESSOURCE_REGLAGERow In _oSauvEnreg
                    ' un reglage est enregistrer
                    If _oSauvegarde.COD_ELEMENT_TECHNIQUE_1 = _oElement1Row.COD_ELEMENT_TECHNIQUE _
                        AndAlso _oSauvegarde.COD_ELEMENT_TECHNIQUE_2 = _oElement2Row.COD_ELEMENT_TECHNIQUE Then
                        ' renseigne la valeur du reglage
                        _strDureeReglageFormatee = Convertit_Minute_Chaine(CStr(_oSauvegarde.DUREE_REGLAGE))
                        If Controle_Format(_strDureeReglageFormatee) Then
                            ' _TabCol converts the second-element code into its column name, for
                            ' example code B into "C2".
                            _oNvLigneDTReglages.Item(Me._TabCol(_oElement2Row.COD_ELEMENT_TECHNIQUE)) = _
                            _strDureeReglageFormatee
                        End If
                    End If
                Next
            Next
            ' Ajout de la ligne dans la grille
            _dtReglages.Rows.Add(_oNvLigneDTReglages)
        Next

    End Sub

    ''' <summary>
    ''' Deletes every saved setting for this activity and resource and blanks every time cell. The
    ''' confirmation is skipped when p_blnMessage is False, as the element pickers do after asking
    ''' their own question.
    ''' </summary>
    Private Sub f_Effacer_Tout(Optional ByVal p_blnMessage As Boolean = True)
        Dim _strLocal As String
        Dim _strMessage As String
        Dim _oRow As DataGridViewRow
        Dim _intIndex As Integer

        _strLocal = _oBag.Local.GetText(My.Resources.ID_RES, "_#1411", "Confirmation")
        _strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#2505", "Attention cette action effacera l'ensemble des informations saisies dans la grille.%/%/Etes-vous sûr de vouloir continuer?")
        ' Answering No leaves both the stored settings and the grid unchanged.
        If p_blnMessage Then
            If MessageBox.Show(Me, _strMessage, _strLocal, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If
        ' The delete runs only when Charger reports loaded rows for this activity and resource.
        If Not _oclaGestion_Reglages Is Nothing Then
            If _oclaGestion_Reglages.Charger(_strCodeActivite, _strCodeRessource) Then
                _oclaGestion_Reglages.Supprimer()
            End If
        End If
        Me.gri_Reglages.EndEdit()
        ' With the flag set, blanking the cells does not reach CellValidating or
        ' f_Enregistre_Valeur_Reglage, so no per-cell delete is attempted after the bulk delete.
        Me._blnInitialisationGrille = True

        If _blnGestion2Elements Then
            For Each _oRow In Me.gri_Reglages.Rows
                For _intIndex = 2 To Me.gri_Reglages.ColumnCount - 1
                    _oRow.Cells(_intIndex).Value = String.Empty
                Next
            Next
        Else
            For Each _oRow In Me.gri_Reglages.Rows
                _oRow.Cells(2).Value = String.Empty
            Next
        End If
        If Not Me.gri_Reglages.CurrentCell Is Nothing Then
            Me.gri_Reglages.CurrentCell.Selected = True
        End If
        Me._blnInitialisationGrille = False
    End Sub

    ''' <summary>
    ''' Opens a code picker over the resource's active elements and, after a change, makes the
    ''' chosen element the row element, clears all saved settings, stores the numbers in the
    ''' activity-resource record and rebuilds the grid.
    ''' </summary>
    Private Sub txt_Element_Technique_1_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Element_Technique_1.RightButtonClick

        Dim _form As frmPickerCodeLib
        Dim _dsSource As dsConfigElementTechnique0
        Dim _oSource As dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow
        Dim _oRectangle As Rectangle
        Dim _strMessageElemTech As String
        Dim _strLocal As String

        _form = New frmPickerCodeLib(_oBag)

        _dsSource = New dsConfigElementTechnique0

        ' In Consultation mode the objects created above are disposed and nothing opens.
        If _ModeSaisie = eModeSaisie.Consultation Then
            ' On ne peut pas changer de code en mode consultation
            _dsSource.Dispose()
            _form.Dispose()
            Exit Sub
        End If
        ' The picker works on a copy of the active elements, loaded into a new typed dataset.
        For Each _oSource In _oclaRessource.Elements_Techniques_Actifs
            _dsSource.CONFIG_ELEMENT_TECHNIQUE.LoadDataRow(_oSource.ItemArray, True)
        Next

        With _form
            .ds_ListeCodes = _dsSource
            .Nom_DataTable = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.TableName
            .Nom_Colonne_Code = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName
            .Nom_Colonne_Libelle = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.LABEL_ELEMENT_TECHNIQUEColumn.ColumnName
            .Largeur_Colonne_Code = 60
            .FiltreGrille = ""
            .Options_Visible = False
            .Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1437", "Sélection d'un élément technique")
            .SelectionMultiplePermise = False
        End With
        _oRectangle = Me.txt_Element_Technique_1.RectangleToScreen(Me.txt_Element_Technique_1.ClientRectangle)
        ' Opens the picker at the right end of the box, 16 pixels in from its edge.
        _oRectangle.X += (Me.txt_Element_Technique_1.Width - 16)
        _form.Location = _oRectangle.Location
        ' The current number is passed as the picker's initial code so it opens on the current
        ' selection.
        _form.Code_Initial = CStr(_intNumElementTechnique_1)
        With _form
            .Formulaire_Configurer()
            If .ShowDialog = DialogResult.OK Then
                _strMessageElemTech = _oBag.Local.GetText(My.Resources.ID_RES, "_#1438", "La modification de l'élément technique va provoquer la réinitialisation du tableau.%/%/Etes-vous sûr de vouloir continuer ?")
                _strLocal = _oBag.Local.GetText(My.Resources.ID_RES, "_#1411", "Confirmation")
                ' Picking the same element again changes nothing. Otherwise no confirmation is
                ' asked when nothing would be lost: the grid is empty, or two-element mode has no
                ' second element yet.
                If CInt(._Code_Choisi(0)) <> _intNumElementTechnique_1 AndAlso (GrilleVide() OrElse (_blnGestion2Elements And _intNumElementTechnique_2 = -1) OrElse MessageBox.Show(Me, _strMessageElemTech, _strLocal, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes) Then
                    ' Effacement 
                    Call f_Effacer_Tout(False)
                    ' Picking the current second element swaps the two: with element 1 = 3 and
                    ' element 2 = 7, choosing 7 sets element 2 to 3 and element 1 to 7.
                    If _blnGestion2Elements AndAlso Integer.Parse(._Code_Choisi(0)) = _intNumElementTechnique_2 Then
                        _intNumElementTechnique_2 = _intNumElementTechnique_1
                        txt_Element_Technique_2.BoxText = txt_Element_Technique_1.BoxText
                    End If
                    _intNumElementTechnique_1 = Integer.Parse(._Code_Choisi(0))
                    txt_Element_Technique_1.BoxText = ._Libelle_Choisi(0)
                    Me.Select(True, True)
                    ' controle pour ReCaculer le temps standard en regle generale
                    _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1 = CShort(_intNumElementTechnique_1)
                    ' A missing second element (-1) is stored as 0 in the record.
                    _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2 = CShort(IIf(_intNumElementTechnique_2 = -1, 0, _intNumElementTechnique_2))
                    ' The grid is rebuilt because its rows, and in two-element mode its columns,
                    ' depend on the element numbers.
                    Formulaire_Initialiser_Grille()
                    Formulaire_Charger_Grille()
                Else
                    '  déplacement à la notification du conflit
                    Me.txt_Element_Technique_1.Focus()
                End If
            End If
            .Dispose()
        End With
        _dsSource = Nothing
        _oSource = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when every time cell, from column 2 onwards, is blank after trimming. The
    ''' element pickers use it to skip the confirmation when no entered time would be lost.
    ''' </summary>
    Private Function GrilleVide() As Boolean
        Dim _intIndex As Integer
        Dim _oRow As DataGridViewRow
        For Each _oRow In Me.gri_Reglages.Rows
            For _intIndex = 2 To Me.gri_Reglages.Columns.Count - 1
                If _oRow.Cells(_intIndex).Value.ToString.Trim.Length > 0 Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Same flow as the first-element picker, but for the column element. No confirmation is asked
    ''' when the grid is empty or no second element was set.
    ''' </summary>
    Private Sub txt_Element_Technique_2_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Element_Technique_2.RightButtonClick

        Dim _form As frmPickerCodeLib
        Dim _dsSource As dsConfigElementTechnique0
        Dim _oSource As dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow
        Dim _oRectangle As Rectangle
        Dim _strMessageElemTech As String
        Dim _strLocal As String

        _form = New frmPickerCodeLib(_oBag)

        _dsSource = New dsConfigElementTechnique0

        If _ModeSaisie = eModeSaisie.Consultation Then
            ' On ne peut pas changer de code en mode consultation
            _dsSource.Dispose()
            _form.Dispose()
            Exit Sub
        End If

        For Each _oSource In _oclaRessource.Elements_Techniques_Actifs
            _dsSource.CONFIG_ELEMENT_TECHNIQUE.LoadDataRow(_oSource.ItemArray, True)
        Next

        With _form
            .ds_ListeCodes = _dsSource
            .Nom_DataTable = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.TableName
            .Nom_Colonne_Code = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName
            .Nom_Colonne_Libelle = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.LABEL_ELEMENT_TECHNIQUEColumn.ColumnName
            .Largeur_Colonne_Code = 60
            .FiltreGrille = ""
            .Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1437", "Sélection d'un élément technique")
            .Options_Visible = False
            .SelectionMultiplePermise = False
        End With
        _oRectangle = Me.txt_Element_Technique_2.RectangleToScreen(Me.txt_Element_Technique_2.ClientRectangle)
        _oRectangle.X += (Me.txt_Element_Technique_2.Width - 16)
        _form.Location = _oRectangle.Location
        _form.Code_Initial = CStr(_intNumElementTechnique_2)
        With _form
            .Formulaire_Configurer()
            If .ShowDialog = DialogResult.OK Then
                _strMessageElemTech = _oBag.Local.GetText(My.Resources.ID_RES, "_#1438", "La modification de l'élément technique va provoquer la réinitialisation du tableau.%/%/Etes-vous sûr de vouloir continuer ?")
                _strLocal = _oBag.Local.GetText(My.Resources.ID_RES, "_#1411", "Confirmation")
                ' When the user declines or picks the same element, nothing changes.
                If CInt(._Code_Choisi(0)) <> _intNumElementTechnique_2 AndAlso (GrilleVide() OrElse _intNumElementTechnique_2 = -1 OrElse MessageBox.Show(Me, _strMessageElemTech, _strLocal, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes) Then
                    Call f_Effacer_Tout(False)
                    ' Effacement
                    If Integer.Parse(._Code_Choisi(0)) = _intNumElementTechnique_1 Then
                        _intNumElementTechnique_1 = _intNumElementTechnique_2
                        txt_Element_Technique_1.BoxText = txt_Element_Technique_2.BoxText
                    End If
                    _intNumElementTechnique_2 = Integer.Parse(._Code_Choisi(0))
                    txt_Element_Technique_2.BoxText = ._Libelle_Choisi(0)
                    Me.Select(True, True)
                    ' controle pour ReCaculer le temps standard en regle generale
                    _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1 = CShort(_intNumElementTechnique_1)
                    _oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2 = CShort(_intNumElementTechnique_2)
                    Formulaire_Initialiser_Grille()
                    Formulaire_Charger_Grille()
                End If
            Else
                'Ramène le focus sur le premier element technique
                Me.txt_Element_Technique_1.Focus()
            End If
        End With
        _dsSource.Dispose()
        _dsSource = Nothing
        _form.Dispose()
        _form = Nothing
    End Sub

    ''' <summary>
    ''' Setting the strip to Nothing removes any context menu from the cells.
    ''' </summary>
    Private Sub gri_Reglages_CellContextMenuStripNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellContextMenuStripNeededEventArgs) Handles gri_Reglages.CellContextMenuStripNeeded
        e.ContextMenuStrip = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites the edited text in its normalised H:MM form. For example, "1h30" is shown as
    ''' "1:30". Invalid text is left as typed.
    ''' </summary>
    Private Sub gri_Reglages_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_Reglages.CellEndEdit
        Dim _strDuree As String
        If Me._blnInitialisationGrille Then
            Exit Sub
        End If
        ' Empty cells may hold DBNull, because rows copied from the DataTable carry DBNull for
        ' durations never saved.
        If Not IsDBNull(Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
            _strDuree = CStr(Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
            If Not _strDuree Is Nothing Then
                If Controle_Format(_strDuree) Then
                    Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = _strDuree
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Row and column of the last cell where CellEnter started an edit.
    ''' </summary>
    Private _curCellEditIndex As Integer
    Private _cuCellEditRow As Integer
    ''' <summary>
    ''' Starts editing as soon as a cell is entered, so typing replaces the value without a double
    ''' click. This is needed in two-element mode, where EditMode is programmatic.
    ''' </summary>
    Private Sub gri_Reglages_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_Reglages.CellEnter
        If Me._blnInitialisationGrille Then
            Exit Sub
        End If
        ' Re-entering the same cell discards the pending edit, while moving to another cell
        ' commits it first.
        If Me._curCellEditIndex = e.ColumnIndex AndAlso _
            Me._cuCellEditRow = e.RowIndex Then
            Me.gri_Reglages.CancelEdit()
        Else
            Me.gri_Reglages.EndEdit()
        End If
        Me.gri_Reglages.BeginEdit(False)
        Me._curCellEditIndex = e.ColumnIndex
        Me._cuCellEditRow = e.RowIndex
    End Sub

    ''' <summary>
    ''' Checks the typed duration. When it is valid, it clears the error colour, saves the setting
    ''' under the row and column codes, and stores the normalised text. When it is not, it colours
    ''' the cell salmon and keeps focus there.
    ''' </summary>
    Private Sub gri_Reglages_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles gri_Reglages.CellValidating
        Dim _strCode_ElementTechnique_2 As String = String.Empty
        Dim _strCode_ElementTechnique_1 As String
        Dim _strValeur As String

        If Me._blnInitialisationGrille Then
            Exit Sub
        End If

        ' In one-element mode the second code stays empty, which matches how
        ' f_Enregistre_Valeur_Reglage stores those rows.
        If Me._blnGestion2Elements Then
            _strCode_ElementTechnique_2 = Me.f_Recupere_Code_ElementTech_2(e.ColumnIndex)
        End If
        _strCode_ElementTechnique_1 = Me.f_Recupere_Code_ElementTech_1(e.RowIndex)
        _strValeur = CStr(e.FormattedValue)
        ' Controle_Format also normalises _strValeur: "2h" becomes "2:00" and "" stays "". An
        ' invalid entry shows a message box before returning False.
        If Controle_Format(_strValeur) Then
            If Not Me.gri_Reglages.EditingControl Is Nothing Then
                Me.gri_Reglages.EditingControl.BackColor = System.Drawing.Color.White
            End If
            Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.White
            ' Saving happens during validation, so each accepted cell is written without waiting
            ' for the form to close.
            f_Enregistre_Valeur_Reglage(_strCode_ElementTechnique_1, _strCode_ElementTechnique_2, _strValeur)
            Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = _strValeur
        Else
            If Not Me.gri_Reglages.EditingControl Is Nothing Then
                Me.gri_Reglages.EditingControl.BackColor = System.Drawing.Color.Salmon
            End If
            Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.Salmon
            Me.gri_Reglages.Refresh()
            ' Cancelling keeps the cell in edit mode until the entry is valid or blank.
            e.Cancel = True
        End If
    End Sub

    Private Sub gri_Reglages_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles gri_Reglages.CellValueNeeded

    End Sub

    ''' <summary>
    ''' The row header shows grid column 1, which holds the element label because of the positional
    ''' copy.
    ''' </summary>
    Private Sub gri_Reglages_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles gri_Reglages.RowsAdded
        Me.gri_Reglages.Rows(e.RowIndex).HeaderCell.Value = Me.gri_Reglages(1, e.RowIndex).Value
    End Sub

    ''' <summary>
    ''' Maps a grid column index to the second-element code behind it. Grid column n shows "C(n-1)",
    ''' and the key whose value is that name is the code. For example, column 3 gives "C2" and then
    ''' code B.
    ''' </summary>
    Private Function f_Recupere_Code_ElementTech_2(ByVal p_IndexColonne As Integer) As String
        Dim _intIndex As Integer
        Dim _strCode_ElementTech_2 As String

        _strCode_ElementTech_2 = String.Empty

        If Me._blnInitialisationGrille Then
            Return _strCode_ElementTech_2
        End If
        If _TabCol.Count + 2 < p_IndexColonne Then
            Return _strCode_ElementTech_2
        End If
        ' _TabCol is sorted by code, not by column order, so the column name is looked up by value
        ' instead of by position.
        _intIndex = _TabCol.IndexOfValue("C" & (p_IndexColonne - 1))
        _strCode_ElementTech_2 = _TabCol.Keys.Item(_intIndex)
        Return _strCode_ElementTech_2
    End Function

    ''' <summary>
    ''' Returns the row's element-1 code from hidden column 0, which holds Code_Element because of
    ''' the positional copy.
    ''' </summary>
    Private Function f_Recupere_Code_ElementTech_1(ByVal p_IndexLigne As Integer) As String
        Dim _strCode_ElementTech_1 As String

        _strCode_ElementTech_1 = String.Empty

        If Me._blnInitialisationGrille Then
            Return _strCode_ElementTech_1
        End If
        If Me.gri_Reglages.ColumnCount > 0 Then
            _strCode_ElementTech_1 = CStr(Me.gri_Reglages.Item(0, p_IndexLigne).Value)
        End If
        Return _strCode_ElementTech_1
    End Function

    ''' <summary>
    ''' Saves one cell. A non-blank value updates the matching setting or adds a new one, then saves
    ''' if valid. A blank value deletes the matching setting. It returns False only when the value
    ''' is Nothing.
    ''' </summary>
    Private Function f_Enregistre_Valeur_Reglage(ByVal p_strCode1 As String, ByVal p_strCode2 As String, _
                                                 ByVal p_strValeur As String) As Boolean
        ' Cette procedure enregistre la valeur du reglage
        ' - Lit la table de données existante
        ' - Modif ou ajout eventuelle d'une ligne de donnée 
        ' dans la table 
        Dim _blnRecordTrouve As Boolean = False
        Dim _oEnreg As dsActiviteRessourceReglage0.ACTIVITE_RESSOURCE_REGLAGERow

        If p_strValeur Is Nothing Then
            Return False
        End If

        ' Fixes the second element number at 0 for one-element mode, so the lookups and new rows
        ' use the same key.
        If Not _blnGestion2Elements Then
            _intNumElementTechnique_2 = 0
        End If

        ' A value of "1:30" is stored as DUREE_REGLAGE = 90 through f_Convertit_Minutes.
        If p_strValeur.Trim.Length > 0 Then
            ' Recup Enregistrement
            If _oclaGestion_Reglages.Charger(p_strCode1, _intNumElementTechnique_1, _
                                             p_strCode2, _intNumElementTechnique_2) Then
                ' A setting is matched on both element numbers and both codes, and every match
                ' gets the new duration.
                For Each _oEnreg In _oclaGestion_Reglages.Enregistrements
                    ' Controle du tuple
                    If _oEnreg.NUM_ELEMENT_TECHNIQUE_1 = _intNumElementTechnique_1 AndAlso _
                       _oEnreg.NUM_ELEMENT_TECHNIQUE_2 = _intNumElementTechnique_2 AndAlso _
                       _oEnreg.COD_ELEMENT_TECHNIQUE_1 = p_strCode1 AndAlso _
                       _oEnreg.COD_ELEMENT_TECHNIQUE_2 = p_strCode2 Then
                        _blnRecordTrouve = True
                        _oEnreg.DUREE_REGLAGE = f_Convertit_Minutes(p_strValeur)
                    End If
                Next
            End If
            ' When no row matches, a new setting is added. In one-element mode its second number
            ' is 0 and its second code is empty.
            If Not _blnRecordTrouve Then
                _oclaGestion_Reglages.Ajouter(_strCodeActivite, _strCodeRessource)
                _oclaGestion_Reglages.Enregistrement.NUM_ELEMENT_TECHNIQUE_1 = CShort(_intNumElementTechnique_1)
                _oclaGestion_Reglages.Enregistrement.COD_ELEMENT_TECHNIQUE_1 = p_strCode1
                If _blnGestion2Elements Then
                    _oclaGestion_Reglages.Enregistrement.NUM_ELEMENT_TECHNIQUE_2 = CShort(_intNumElementTechnique_2)
                    _oclaGestion_Reglages.Enregistrement.COD_ELEMENT_TECHNIQUE_2 = p_strCode2
                Else
                    _oclaGestion_Reglages.Enregistrement.NUM_ELEMENT_TECHNIQUE_2 = CShort(0)
                    _oclaGestion_Reglages.Enregistrement.COD_ELEMENT_TECHNIQUE_2 = String.Empty
                End If
                _oclaGestion_Reglages.Enregistrement.DUREE_REGLAGE = f_Convertit_Minutes(p_strValeur)
            End If
            ' The save is attempted only when the settings object's Valider accepts its rows.
            If _oclaGestion_Reglages.Valider() Then
                _oclaGestion_Reglages.Enregistrer()
            End If
        Else
            ' Recup Enregistrement existant si c'est un existant on le supprime
            If _oclaGestion_Reglages.Charger(p_strCode1, _intNumElementTechnique_1, _
                                             p_strCode2, _intNumElementTechnique_2) Then
                ' Only the first matching row is deleted, because the loop stops once it is found.
                For Each _oEnreg In _oclaGestion_Reglages.Enregistrements
                    ' Suppresion si tuple trouve
                    If _oEnreg.NUM_ELEMENT_TECHNIQUE_1 = _intNumElementTechnique_1 AndAlso _
                       _oEnreg.NUM_ELEMENT_TECHNIQUE_2 = _intNumElementTechnique_2 AndAlso _
                       _oEnreg.COD_ELEMENT_TECHNIQUE_1 = p_strCode1 AndAlso _
                       _oEnreg.COD_ELEMENT_TECHNIQUE_2 = p_strCode2 Then
                        _blnRecordTrouve = True
                        _oEnreg.Delete()
                    End If
                    If _blnRecordTrouve Then
                        Exit For
                    End If
                Next
            End If
            ' Decharger follows the delete in the blank-value branch.
            _oclaGestion_Reglages.Decharger()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks and normalises a duration in place. Blank text becomes "" and is accepted, and valid
    ''' text is rewritten as H:MM: "1.5" gives 110 minutes, so "1:50".
    ''' </summary>
    Private Function Controle_Format(ByRef p_strvaleur As String) As Boolean
        Dim _intValeur As Integer
        If p_strvaleur.Trim.Length > 0 Then
            If f_Valider_Saisie_Duree(p_strvaleur, _intValeur) Then
                p_strvaleur = Convertit_Minute_Chaine(CStr(_intValeur))
                Return True
            Else
                ' Valeur non gérable
                Return False
            End If
        Else
            p_strvaleur = String.Empty
            Return True
        End If
    End Function

    ''' <summary>
    ''' Formats a minute count given as text into hours and two-digit minutes. Hours keep counting
    ''' past 24: "1505" gives 1 day, 1 hour and 5 minutes, shown as "25:05".
    ''' </summary>
    Private Function Convertit_Minute_Chaine(ByVal p_intMinutes As String) As String
        Dim _ReglageTime As TimeSpan
        Dim _strValeurReglageText As String
        ' Zero or negative counts give "0:00".
        If CDbl(p_intMinutes) > 0 Then
            _ReglageTime = TimeSpan.FromMinutes(CDbl(p_intMinutes))
            _strValeurReglageText = (_ReglageTime.Days * 24 + _ReglageTime.Hours).ToString & ":" & String.Format("{0:00}", _ReglageTime.Minutes)
        Else
            _strValeurReglageText = "0:00"
        End If
        Convertit_Minute_Chaine = _strValeurReglageText
    End Function

    ''' <summary>
    ''' Parses H:MM text back into minutes: "25:05" gives 25 × 60 + 5 = 1505. Text without both an
    ''' hour part and a minute part, such as "90", gives 0.
    ''' </summary>
    Private Function f_Convertit_Minutes(ByVal p_strValeur As String) As Integer
        Dim _intValeur As Integer = 0
        If p_strValeur.Trim.Length = 0 Then
            Return 0
        End If
        Dim _moteur As Regex
        Dim _match As Match
        ' The character class accepts ":", "|", "h" or "H" as the optional separator between hours
        ' and up to two minute digits.
        _moteur = New Regex("^([0-9]*)[\s]*([:|h|H]?)[\s]*([0-9]{0,2})$")
        _match = _moteur.Match(p_strValeur.Trim)
        If _match.Captures.Count() > 0 Then
            ' When the text does not match, or either part is empty, the result stays 0.
            If _match.Groups(1).Value.Trim.Length > 0 And _match.Groups(3).Value.Trim.Length > 0 Then
                _intValeur = CInt(_match.Groups(1).Value) * 60 + CInt(_match.Groups(3).Value)
            End If
        End If
        Return _intValeur
    End Function

    ''' <summary>
    ''' Tries the four duration patterns in order and returns the total in minutes through p_Value.
    ''' If none fits, it shows the Hours-Minutes message and returns False.
    ''' </summary>
    Private Function f_Valider_Saisie_Duree(ByVal p_Text As String, ByRef p_Value As Object) As Boolean

        Dim _Match As Match

        ' Pattern 2
        ' Pattern 2 a
        If p_Text.Length = 0 Then
            ' Text of length zero counts as 0 minutes.
            Return f_Valider_Saisie_Heure_minute("0", "0", "0", p_Value)
        End If
        ' The separator pattern is tried first, so "1h" means 1 hour and "h30" means 30 minutes.
        _Match = _BoxRegex(0).Match(p_Text)
        If _Match.Success AndAlso _Match.Groups.Count >= 3 Then
            ' Haz Pattern 2
            '  On ajoute un zero si l'heure est un chiffre inferieur a 10 (Format=00)
            Dim _strMinute As String = _Match.Groups(2).ToString
            ' A single minute digit is read as tens: "1:5" means 1 hour 50 minutes, or 110 in
            ' total.
            If _strMinute.Length = 1 Then
                _strMinute = _strMinute & "0"
            End If
            Return f_Valider_Saisie_Heure_minute("0", _Match.Groups(1).ToString, _strMinute, p_Value)
        End If
        ' Only reached when there is no separator: "45m" means 45 minutes.
        _Match = _BoxRegex(1).Match(p_Text)
        If _Match.Success AndAlso _Match.Groups.Count >= 2 Then
            ' Haz Pattern 3
            Return f_Valider_Saisie_Heure_minute("0", "0", _Match.Groups(1).ToString, p_Value)
        End If
        ' A bare number: "3" means 3 hours, or 180 minutes.
        _Match = _BoxRegex(2).Match(p_Text)
        If _Match.Success AndAlso _Match.Groups.Count >= 2 Then
            ' Haz Pattern 4
            Return f_Valider_Saisie_Heure_minute("0", _Match.Groups(1).ToString, "0", p_Value)
        End If
        ' Days followed by hours: "1j2h" gives 1440 + 120 = 1560 minutes.
        _Match = _BoxRegex(3).Match(p_Text)
        If _Match.Success AndAlso _Match.Groups.Count >= 3 Then
            ' Haz Pattern 5
            Return f_Valider_Saisie_Heure_minute(_Match.Groups(1).ToString, _Match.Groups(2).ToString, "0", p_Value)
        End If

        ' Any other text, such as "abc", shows the message and is rejected.
        f_Afficher_message(2)
        Return False

    End Function

    ''' <summary>
    ''' Combines days, hours and minutes given as text into a total in minutes. Blank parts count as
    ''' 0. A part that does not parse as an Integer shows the message and returns False.
    ''' </summary>
    Private Function f_Valider_Saisie_Heure_minute(ByVal p_strJours As String, ByVal p_strHeures As String, ByVal p_strMinutes As String, ByRef p_Value As Object) As Boolean
        Dim _intJours As Integer
        Dim _intHeures As Integer
        Dim _intMinutes As Integer

        If p_strJours.Trim.Length = 0 Then
            p_strJours = "0"
        End If
        If p_strHeures.Trim.Length = 0 Then
            p_strHeures = "0"
        End If
        If p_strMinutes.Trim.Length = 0 Then
            p_strMinutes = "0"
        End If

        If Not Integer.TryParse(p_strJours, _intJours) Then
            f_Afficher_message(2)
            Return False
        End If
        If Not Integer.TryParse(p_strHeures, _intHeures) Then
            f_Afficher_message(2)
            Return False
        End If
        ' on est Ok sur les heures et jours
        If Not Integer.TryParse(p_strMinutes, _intMinutes) Then
            f_Afficher_message(2)
            Return False
        End If
        ' For example, days "1", hours "2" and minutes "30" give 30 + 1440 + 120 = 1590.
        _intMinutes += (_intJours * (24 * 60)) + (_intHeures * 60)
        p_Value = _intMinutes
        Return True
    End Function

    ''' <summary>
    ''' Only index 2 has its own wording. The message text is fixed, and only the title is
    ''' localised.
    ''' </summary>
    Private Sub f_Afficher_message(ByVal Index As Integer)
        Dim _strMsg As String
        Select Case Index
            Case 2
                _strMsg = "Valeur incorrecte. Veuillez saisir au format Heures - Minutes."
            Case Else
                _strMsg = "Valeur incorrecte."
        End Select
        MsgBox(_strMsg, MsgBoxStyle.Exclamation, _
               _oBag.Local().GetText(My.Resources.ID_RES, "_#1444", "Contrôle de saisie"))
    End Sub


    ''' <summary>
    ''' Runs for every close, including Escape and the close button. After the validation check, the
    ''' settings rows loaded for this activity and resource are purged.
    ''' </summary>
    Private Sub frmSaisieReglage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Formulaire_Valider() Then
            e.Cancel = True
        End If
        ' supprime le buffer de gestion des activités ressource reglage
        If _oclaGestion_Reglages.Charger(_strCodeActivite, _strCodeRessource) Then
            ' Purge runs only when Charger reports rows to purge.
            _oclaGestion_Reglages.Purge()
        End If

    End Sub

    ''' <summary>
    ''' Closing goes through frmSaisieReglage_FormClosing.
    ''' </summary>
    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the default setup time in minutes ("1h30" or "1:30" gives 90), then rewrites the box
    ''' from the stored value. Text that f_Convertit_Minutes cannot split into hours and minutes is
    ''' stored as 0.
    ''' </summary>
    Private Sub txt_Reglage_Defaut_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Reglage_Defaut.Validated
        ' le format est vérifié par le control txt_Reglage_Defaut
        _oclaActiviteRessource.Enregistrement.DUREE_REGLAGE = f_Convertit_Minutes(txt_Reglage_Defaut.BoxText)
        ' After this line the box shows the stored minute count as H:MM text.
        txt_Reglage_Defaut.BoxText = Convertit_Minute_Chaine(CStr(_oclaActiviteRessource.Enregistrement.DUREE_REGLAGE))

    End Sub

    ''' <summary>
    ''' Empty or DBNull cells sort before filled ones, and two empty cells compare equal. When both
    ''' cells hold values, the grid's default comparison is used.
    ''' </summary>
    Private Sub gri_Reglages_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles gri_Reglages.SortCompare
        If e.CellValue1 Is Nothing Or IsDBNull(e.CellValue1) Then
            If e.CellValue2 Is Nothing Or IsDBNull(e.CellValue2) Then
                e.SortResult = 0
                e.Handled = True
            Else
                e.SortResult = -1
                e.Handled = True
            End If
        Else
            If e.CellValue2 Is Nothing Or IsDBNull(e.CellValue2) Then
                e.SortResult = 1
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the default parameter, so the user is asked to confirm before everything is cleared.
    ''' </summary>
    Private Sub ts_btn_Effacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_Effacer.Click
        Call f_Effacer_Tout()

    End Sub

    ''' <summary>
    ''' Each click reapplies the reference highlight, which also moves the selection to the cell
    ''' after the reference.
    ''' </summary>
    Private Sub gri_Reglages_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles gri_Reglages.CellMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            e = e
        End If
        Call Formulaire_Positionne_Reference()
    End Sub


    Private Sub gri_Reglages_RowContextMenuStripNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowContextMenuStripNeededEventArgs) Handles gri_Reglages.RowContextMenuStripNeeded

    End Sub


    ''' <summary>
    ''' Reapplies the reference highlight and selection in the same way as the cell click handler.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Call Formulaire_Positionne_Reference()
    End Sub


#End Region

End Class
