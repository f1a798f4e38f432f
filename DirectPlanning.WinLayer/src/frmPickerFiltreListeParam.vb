''' <summary>
''' Lets the user pick codes from the caller-supplied ds_ListeCodes and writes the choice back into
''' a VSTextBox as text shaped like "include;values&lt;&gt;exclude;values". The caller sets the
''' public properties, TextBox and ds_ListeCodes, then calls Formulaire_Configurer. That call parses
''' the textbox text into a Boolean "select" column, adds code/label filter zones for RESSOURCE or
''' ENTITE tables, builds the grid columns and binds a DataView. Grid clicks tick rows, while
''' FiltreGrille, the grid's own filter, the filter zones and Tri together drive the view's
''' RowFilter and Sort. OK, Enter or a double-click rebuilds the textbox text from the ticked rows,
''' keeping any old entries that contain one of the characters &lt; &gt; : * %.
''' </summary>
Public Class frmPickerFiltreListeParam

#Region "variables_generales"
    'private variables
    Private _oBag As claBag
    ''' <summary>
    ''' Localisation service taken from the bag; captions and the title come from its GetText with
    ''' the resource ID, a key, a default text and substitution values.
    ''' </summary>
    Private _oLocal As CalreVo.Kernel.ClaLocalisation
    ''' <summary>
    ''' Planning context; its Mode_Service flag and SysRegistre choose the RESSOURCE zone label, and
    ''' it is handed to the entity configuration loaders.
    ''' </summary>
    Private _oPlanning As AppLayer.ClaAppPlanning
    ' données
    Public ds_ListeCodes As DataSet
#End Region

#Region "Propriétés de la classe"

    Private _Nom_DataTable As String = ""
    Private _FiltreGrille As String = ""
    Private _TextBox As CalreVo.Controls.VSTextBox
    Private _SelectionMultiplePermise As Boolean = False
    Private _SelectionLibelle As Boolean = False
    Private _Titre_Colonne_Code As String = ""
    Private _Titre_Colonne_Libelle As String = ""
    Private _Nom_Colonne_Code As String = "code"
    Private _Nom_Colonne_Libelle As String = "libelle"
    Private _Largeur_Colonne_Code As Integer = 70
    Private _Type_Colonne_Code As CalreVo.Controls.eTextBoxColumnType = CalreVo.Controls.eTextBoxColumnType.Texte
    Private _Tri As String = ""
    Private _NumDonnee As Integer = 1
    Private _Code_Choisi() As String
    Private _Libelle_Choisi() As String
    Private _Ajouter As Boolean = False
    ''' <summary>
    ''' Number of filter zones added so far; Codes_InitGrille sizes the grid at 3 + 2 × this count
    ''' columns, so every zone must be added before it runs.
    ''' </summary>
    Private _Nb_Zones_Filtres As Integer = 0
    Private dv_ListeCodes As DataView
    ''' <summary>
    ''' False until Formulaire_Configurer has finished; it guards handlers that need dv_ListeCodes
    ''' to exist.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    Private _ToolTip As ToolTip = New ToolTip
    ''' <summary>
    ''' A split entry containing any of these characters is treated as a filter expression such as
    ''' "B*" or "&gt;10". It is never matched to a row and is carried over unchanged when saving in
    ''' multiple mode.
    ''' </summary>
    Private _OperateursFiltre() As Char = New Char() {"<"c, ">"c, ":"c, "*"c, "%"c}
    ''' <summary>
    ''' DataView index of the row last ticked in single mode, or -1 when none. Because it is a view
    ''' index, it can point at another row after a refilter or sort.
    ''' </summary>
    Private _CurrentRowSelected As Integer = -1
    Private _CodeOrigine As String = ""
    ''' <summary>
    ''' Text before and after the first "&lt;&gt;" as read from the textbox at load; saving splits
    ''' them again to carry the operator entries over.
    ''' </summary>
    Private _Filtre_Inclure_old As String = ""
    Private _Filtre_Exclure_old As String = ""
    ''' <summary>
    ''' True when loading chose the Inclure radio; Saisie_Enregistrer_Multiple then keeps the old
    ''' plain exclusions.
    ''' </summary>
    Private _Flag_Chargement_Inclure As Boolean = False

    ''' <summary>
    ''' Used as the grid table style's MappingName, and chooses which filter zones
    ''' Filtre_Agencer_Panel adds; the rows themselves always come from ds_ListeCodes.Tables(0).
    ''' </summary>
    Public Property Nom_DataTable() As String
        Get
            Return _Nom_DataTable
        End Get
        Set(ByVal Value As String)
            _Nom_DataTable = Value
        End Set
    End Property
    ''' <summary>
    ''' Fixed base RowFilter expression; Codes_Filtrer_Liste starts from it on every refilter and
    ''' ANDs the grid and zone filters onto it.
    ''' </summary>
    Public Property FiltreGrille() As String
        Get
            Return _FiltreGrille
        End Get
        Set(ByVal Value As String)
            _FiltreGrille = Value
        End Set
    End Property
    ''' <summary>
    ''' Both the source of the selection text, read once at load, and its destination, written by OK
    ''' and Actualiser; its LabelText also fills the title. It must be set before
    ''' Formulaire_Configurer.
    ''' </summary>
    Public Property TextBox() As CalreVo.Controls.VSTextBox
        Get
            Return _TextBox
        End Get
        Set(ByVal Value As CalreVo.Controls.VSTextBox)
            _TextBox = Value
        End Set
    End Property
    ''' <summary>
    ''' False gives single ticking: a click clears the previous tick, and only the first ticked row
    ''' is saved. True allows range propagation of ticks and shows the Actualiser and Tout cocher
    ''' buttons.
    ''' </summary>
    Public Property SelectionMultiplePermise() As Boolean
        Get
            Return _SelectionMultiplePermise
        End Get
        Set(ByVal Value As Boolean)
            _SelectionMultiplePermise = Value
        End Set
    End Property
    ''' <summary>
    ''' When True, the libelle column instead of the code column is matched against the textbox text
    ''' and written back to it.
    ''' </summary>
    Public Property SelectionLibelle() As Boolean
        Get
            Return _SelectionLibelle
        End Get
        Set(ByVal Value As Boolean)
            _SelectionLibelle = Value
        End Set
    End Property
    ''' <summary>
    ''' Column read for matching and saving, and shown as the second grid column.
    ''' </summary>
    Public Property Nom_Colonne_Code() As String
        Get
            Return _Nom_Colonne_Code
        End Get
        Set(ByVal Value As String)
            _Nom_Colonne_Code = Value
        End Set
    End Property
    Public Property Nom_Colonne_Libelle() As String
        Get
            Return _Nom_Colonne_Libelle
        End Get
        Set(ByVal Value As String)
            _Nom_Colonne_Libelle = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled from localisation in the constructor, so a value set by the caller afterwards wins;
    ''' for ENTITE tables Filtre_Agencer_Panel overwrites it from the entity configuration.
    ''' </summary>
    Public Property Titre_Colonne_Code() As String
        Get
            Return _Titre_Colonne_Code
        End Get
        Set(ByVal Value As String)
            _Titre_Colonne_Code = Value
        End Set
    End Property
    Public Property Titre_Colonne_Libelle() As String
        Get
            Return _Titre_Colonne_Libelle
        End Get
        Set(ByVal Value As String)
            _Titre_Colonne_Libelle = Value
        End Set
    End Property
    Public Property Largeur_Colonne_Code() As Integer
        Get
            Return _Largeur_Colonne_Code
        End Get
        Set(ByVal Value As Integer)
            _Largeur_Colonne_Code = Value
        End Set
    End Property
    ''' <summary>
    ''' DataView Sort expression applied on every refilter; an empty value keeps the table order.
    ''' </summary>
    Public Property Tri() As String
        Get
            Return _Tri
        End Get
        Set(ByVal Value As String)
            _Tri = Value
        End Set
    End Property
    Public Property Type_Colonne_Code() As CalreVo.Controls.eTextBoxColumnType
        Get
            Return _Type_Colonne_Code
        End Get
        Set(ByVal Value As CalreVo.Controls.eTextBoxColumnType)
            _Type_Colonne_Code = Value
        End Set
    End Property
    Public Property Code_Choisi() As String()
        Get
            Return _Code_Choisi
        End Get
        Set(ByVal Value As String())
            _Code_Choisi = Value
        End Set
    End Property
    Public Property Libelle_Choisi() As String()
        Get
            Return _Libelle_Choisi
        End Get
        Set(ByVal Value As String())
            _Libelle_Choisi = Value
        End Set
    End Property
    ''' <summary>
    ''' Set to True by the Actualiser button, which writes the selection into the textbox without
    ''' closing the form.
    ''' </summary>
    Public Property Ajouter() As Boolean
        Get
            Return _Ajouter
        End Get
        Set(ByVal Value As Boolean)
            _Ajouter = Value
        End Set
    End Property
    ''' <summary>
    ''' Number of the entity configuration loaded for ENTITE tables; entities 1 to NumDonnee - 1 are
    ''' the candidate linked filters, so the default of 1 gives none.
    ''' </summary>
    Public Property NumDonnee() As Integer
        Get
            Return _NumDonnee
        End Get
        Set(ByVal Value As Integer)
            _NumDonnee = Value
        End Set
    End Property
#End Region

#Region "Initialisation"

    ''' <summary>
    ''' Sets no bag, localisation or planning, so Formulaire_Configurer and the localised captions
    ''' need the other constructor.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent(). 

    End Sub
    ''' <summary>
    ''' The fields are stored before InitializeComponent and Formulaire_Initialiser because the
    ''' localisation done there reads _oLocal.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)
        _oBag = p_oBag
        _oLocal = p_oBag.Local
        _oPlanning = p_oPlanning
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
    End Sub
    ''' <summary>
    ''' Tooltip waits 1 s before appearing and stays 2 s. The filter panel stays hidden until
    ''' Filtre_Calculer_Hauteur_Panel runs for an added zone.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        _ToolTip.ShowAlways = True
        Formulaire_Localiser()
        Me.Pan_Filtre.Visible = False
    End Sub

    ''' <summary>
    ''' Call once, after the properties, TextBox and ds_ListeCodes are set.
    ''' Formulaire_Saisie_Charger adds the "select" column that the grid's first column and the
    ''' clicks use. Zones must be counted before Codes_InitGrille sizes the columns, and
    ''' Codes_Charger_Liste creates the view that Codes_Filtrer_Liste filters. A second call on the
    ''' same table fails because the "select" column already exists.
    ''' </summary>
    Public Sub Formulaire_Configurer()
        'Recadrage fenetre
        Dim rect As Rectangle = Screen.GetWorkingArea(Me.Location)
        ' Pulls the form back inside the working area of its screen: with a right edge of 1920,
        ' Left 1800 and Width 400, Left becomes 1520.
        If Me.Left + Me.Width > rect.Right Then Me.Left = rect.Right - Me.Width
        If Me.Top + Me.Height > rect.Bottom Then Me.Top = rect.Bottom - Me.Height

        ' %1 is replaced with the textbox's LabelText.
        lbl_Titre.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2492", "Liste des valeurs de : %1", New String() {Me._TextBox.LabelText})
        'Afficher la sélection courante:
        Formulaire_Saisie_Charger()
        Filtre_Agencer_Panel()
        Codes_InitGrille()
        Codes_Charger_Liste()
        Codes_Filtrer_Liste()
        Me.btn_Actualiser.Visible = _SelectionMultiplePermise
        btn_ToutCocher.Visible = _SelectionMultiplePermise
        _Code_Choisi = New String() {}
        _Libelle_Choisi = New String() {}
        _FormulaireCharge = True
    End Sub

    ''' <summary>
    ''' The column title defaults set here can be replaced later by the caller's property values or
    ''' by the ENTITE configuration.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        Me.Text = ""
        _Titre_Colonne_Code = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2292", "Code", New String() {})
        _Titre_Colonne_Libelle = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0931", "Libellé", New String() {})
        btn_Actualiser.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2830", "Actualiser la sélection", New String() {})
        btn_OK.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2829", "Finir la sélection", New String() {})
        btn_Annuler.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0684", "Fermer", New String() {})
        rad_Inclure.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2831", "Egal à", New String() {}) & " :"
        rad_Exclure.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2832", "Différent de", New String() {}) & " :"
        btn_ToutCocher.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2829", "Tout cocher", New String() {})

    End Sub

#End Region

#Region "Evènement"
    ''' <summary>
    ''' For a modally shown form, setting DialogResult to Abort also closes it.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If (e.KeyCode = Keys.Escape) Then
            Me.DialogResult = DialogResult.Abort
        End If
    End Sub
#End Region

#Region "Panel_Filtre"
    ''' <summary>
    ''' Adds filter zones according to Nom_DataTable; any other table name gets none, and the panel
    ''' stays hidden.
    ''' </summary>
    Private Sub Filtre_Agencer_Panel()
        Dim l_strLabel As String
        Select Case _Nom_DataTable
            Case "RESSOURCE"
                ' In service mode the short section label comes from the system registry;
                ' otherwise the localised "Code section" is used.
                If _oPlanning.Mode_Service Then
                    l_strLabel = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Section_Libelle_Court)
                Else
                    l_strLabel = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0197", "Code section", New String() {})
                End If
                ' One zone, with code 0, on the group code and label columns; the same label
                ' serves as the zone caption and both column headers.
                Ajouter_Filtre_Code_Libelle(0, l_strLabel, "COD_GROUPE_RESSOURCE", "LIB_GROUPE_RESSOURCE", l_strLabel, l_strLabel)
            Case "ENTITE"
                ' Two loaders: one keeps the main entity for its link flags and titles, the other
                ' is reused for each candidate entity and unloaded after each one.
                Dim oEntite As New claAppGestionConfigEntite(_oBag, _oPlanning), oAppSousEntite As New claAppGestionConfigEntite(_oBag, _oPlanning)
                oEntite.Lecture_Seule = True
                oAppSousEntite.Lecture_Seule = True
                ' If the main entity fails to load, no zones are added and the column titles keep
                ' their earlier values.
                If Not oEntite.Charger(_NumDonnee) Then Exit Sub
                _Titre_Colonne_Code = oEntite.Enregistrement.LABEL_COD_ENTITE
                _Titre_Colonne_Libelle = oEntite.Enregistrement.LABEL_LIB_ENTITE
                ' With NumDonnee = 3, entities 1 and 2 are tested; with NumDonnee = 1 the loop
                ' doesn't run.
                For I As Integer = 1 To _NumDonnee - 1
                    If oAppSousEntite.Charger(I) Then
                        ' The main entity's FLAG_LIAISON_ENTITE_<I> field decides; the zone then
                        ' filters on COD_ENTITE_LIEE_<I> and SUP_LIB_ENTITE_<I> and takes the
                        ' linked entity's labels as captions.
                        If oEntite.Enregistrement("FLAG_LIAISON_ENTITE_" & I) Then
                            Ajouter_Filtre_Code_Libelle(I, oAppSousEntite.Enregistrement.LABEL_ENTITE, "COD_ENTITE_LIEE_" & I, "SUP_LIB_ENTITE_" & I, oAppSousEntite.Enregistrement.LABEL_COD_ENTITE, oAppSousEntite.Enregistrement.LABEL_LIB_ENTITE)
                        End If
                        ' Unloading happens only for an entity whose Charger succeeded.
                        oAppSousEntite.Decharger()
                    End If
                Next
                oEntite.Decharger()
        End Select
    End Sub
    ''' <summary>
    ''' Always returns True. The zone's Changement_Filtre event refilters the list, and the column
    ''' names given here become grid columns in Codes_InitGrille.
    ''' </summary>
    Public Function Ajouter_Filtre_Code_Libelle(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_strNomChampCodeFiltrage As String, ByVal p_strNomChampLibFiltrage As String, ByVal p_strLibelleChampCode As String, ByVal p_strLibelleChampLibelle As String, Optional ByVal p_strFiltreCodeDefaut As String = "", Optional ByVal p_strFiltreLibelleDefaut As String = "", Optional ByVal p_strFiltreOptionnel As String = "") As Boolean
        Dim ctl As ctlFiltreCodeLibelle = New ctlFiltreCodeLibelle(p_intCode, p_strLabel, p_strNomChampCodeFiltrage, p_strNomChampLibFiltrage)
        ctl.Dock = DockStyle.Top
        ' Places the code box so its right edge sits 4 pixels left of the libelle box.
        ctl.txt_Code.BoxLeft = ctl.txt_Libelle.Left - ctl.txt_Code.BoxWidth - 4
        ctl.Code_Filtre = p_strFiltreCodeDefaut
        ctl.Libelle_Filtre = p_strFiltreLibelleDefaut
        ctl.Filtre_Supplementaire = p_strFiltreOptionnel
        ctl.LibelleChampCode = p_strLibelleChampCode
        ctl.LibelleChampLibelle = p_strLibelleChampLibelle
        Me.Pan_Filtre.Controls.Add(ctl)
        AddHandler ctl.Changement_Filtre, AddressOf Evt_Changement_Filtre
        ctl.Visible = True
        ' WinForms docks controls in reverse z-order, so bringing each new zone to the front
        ' stacks the zones top to bottom in the order they were added.
        ctl.BringToFront()
        Filtre_Calculer_Hauteur_Panel()
        _Nb_Zones_Filtres = _Nb_Zones_Filtres + 1
        Return True
    End Function
    Private Sub Evt_Changement_Filtre(ByVal p_intCode As Integer)
        Codes_Filtrer_Liste()
    End Sub
    ''' <summary>
    ''' ANDs the non-blank Filtre of every zone; with no zone filled in it returns an empty string.
    ''' </summary>
    Private Function Filtre_Calculer_Expression() As String
        Dim strFiltre As String = ""
        Dim ctl As Control
        For Each ctl In Me.Pan_Filtre.Controls
            If ctl.GetType Is GetType(ctlFiltreCodeLibelle) AndAlso CType(ctl, ctlFiltreCodeLibelle).Filtre.Trim.Length > 0 Then
                CalreVo.Kernel.SqlTools.addAnd(strFiltre, CType(ctl, ctlFiltreCodeLibelle).Filtre)
            End If
        Next
        Return strFiltre
    End Function
    ''' <summary>
    ''' Panel height is the lowest child bottom plus 3 pixels: two 25-pixel zones docked at the top
    ''' give 53. It also makes the panel visible.
    ''' </summary>
    Private Sub Filtre_Calculer_Hauteur_Panel()
        Dim iHeight As Integer = 0
        Dim ctl As Control
        For Each ctl In Me.Pan_Filtre.Controls
            If iHeight < ctl.Bottom Then iHeight = ctl.Bottom
        Next
        Me.Pan_Filtre.Height = iHeight + 3
        Me.Pan_Filtre.Visible = True
    End Sub
#End Region

#Region "Liste des codes"
    ''' <summary>
    ''' Column layout: 0 is the tick box, 1 the code, 2 the libelle, then a code/libelle pair for
    ''' each filter zone.
    ''' </summary>
    Private Sub Codes_InitGrille()
        Dim l_columnstyle_Grille() As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim tableau_grille As New DataGridTableStyle
        ' Upper bound 2 + 2N; with two zones, columns 0 to 6 are created.
        ReDim l_columnstyle_Grille(2 + (_Nb_Zones_Filtres * 2))
        For i As Integer = 0 To 2 + (_Nb_Zones_Filtres * 2)
            l_columnstyle_Grille(i) = New CalreVo.Controls.VSDataGridTextBoxColumn(i)
            AddHandler l_columnstyle_Grille(i).CellFormat, AddressOf Codes_FormatterCellules
        Next
        With Me.gri_ListeCodes
            .CaptionText = ""
            .CaptionVisible = False
            .RowSelectionEnabled = _SelectionMultiplePermise
            .TableStyles.Add(tableau_grille)
        End With
        With tableau_grille
            .GridColumnStyles.AddRange(l_columnstyle_Grille)
            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = Color.Gold
            .HeaderForeColor = SystemColors.ControlText
            ' The style applies only if the bound table's name equals Nom_DataTable.
            .MappingName = _Nom_DataTable
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With
        ' Tick-box column bound to "select"; it has no filter cell, and clicking its header turns
        ' sorting off.
        With l_columnstyle_Grille(0)
            .HeaderText = ""
            .MappingName = "select"
            .ReadOnly = True
            .Width = 40
            .ColumnType = CalreVo.Controls.eTextBoxColumnType.CaseACocher
            .FilterVisible = False
        End With
        With l_columnstyle_Grille(1)
            .HeaderText = _Titre_Colonne_Code
            .MappingName = _Nom_Colonne_Code
            .ReadOnly = True
            .Width = _Largeur_Colonne_Code
            .ColumnType = _Type_Colonne_Code
            .ZeroValue = CalreVo.Controls.eTextBoxZero.Pas_de_valeur
        End With
        With l_columnstyle_Grille(2)
            .HeaderText = _Titre_Colonne_Libelle
            .MappingName = _Nom_Colonne_Libelle
            .ReadOnly = True
            .Autosize = True
        End With
        ' Pairs follow the panel's control order and have fixed widths of 75 and 100.
        If _Nb_Zones_Filtres > 0 Then
            Dim i As Integer = 2
            Dim ctl As Control
            For Each ctl In Me.Pan_Filtre.Controls
                If ctl.GetType Is GetType(ctlFiltreCodeLibelle) Then
                    i = i + 1
                    With l_columnstyle_Grille(i)
                        .HeaderText = CType(ctl, ctlFiltreCodeLibelle).LibelleChampCode
                        .MappingName = CType(ctl, ctlFiltreCodeLibelle).NomChampCode
                        .ReadOnly = True
                        .Autosize = False
                        .Width = 75
                    End With
                    i = i + 1
                    With l_columnstyle_Grille(i)
                        .HeaderText = CType(ctl, ctlFiltreCodeLibelle).LibelleChampLibelle
                        .MappingName = CType(ctl, ctlFiltreCodeLibelle).NomChampLibelle
                        .ReadOnly = True
                        .Autosize = False
                        .Width = 100
                    End With
                End If
            Next
        End If
        gri_ListeCodes.CalcAutosize()
    End Sub
    ''' <summary>
    ''' The view wraps Tables(0) whatever Nom_DataTable says; the grid filter is attached to the
    ''' grid and its filter row is rebuilt for the new source.
    ''' </summary>
    Private Sub Codes_Charger_Liste()
        dv_ListeCodes = New DataView
        dv_ListeCodes.Table = ds_ListeCodes.Tables(0)
        gri_ListeCodes.DataSource = dv_ListeCodes
        gri_ListeCodes.DataMember = ""
        grf_ListeCodes.DataGrid = gri_ListeCodes
        grf_ListeCodes.KeySensitive = True
        grf_ListeCodes.BuildFilter()
    End Sub
    ''' <summary>
    ''' Only rows visible through the current RowFilter are ticked; hidden rows keep their state.
    ''' </summary>
    Private Sub Codes_Cocher_Liste()
        For Each dr As DataRowView In dv_ListeCodes
            With dr.Row
                .Item("select") = True
            End With
        Next
    End Sub
    ''' <summary>
    ''' Row colouring for every column is delegated to the grid's SetRowBrushes.
    ''' </summary>
    Private Sub Codes_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeCodes.SetRowBrushes(e)
    End Sub
    ''' <summary>
    ''' Turning sorting off for column 0 stops a header click on the tick box from sorting by tick
    ''' state.
    ''' </summary>
    Private Sub Codes_Click_HeaderColumnLeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeCodes.ColumnHeaderLeftClick
        If e.Column = 0 Then
            gri_ListeCodes.TableStyles(0).AllowSorting = False
        Else
            gri_ListeCodes.TableStyles(0).AllowSorting = True
        End If
    End Sub
    ''' <summary>
    ''' A double-click on the tick column doesn't finish, so rapid toggling of a box doesn't close
    ''' the form.
    ''' </summary>
    Private Sub gri_ListeCodes_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeCodes.DoubleClick
        If e.Column > 0 Then btn_OK_Click(sender, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' Ignores clicks on null cells or when no row is current, and shows the clicked value as a
    ''' tooltip for columns after the tick box.
    ''' </summary>
    Private Sub gri_ListeCodes_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeCodes.LeftClick
        Dim l_drvRow As DataRowView
        Dim bFlagCheck As Boolean
        Dim bValeurCheck As Boolean
        Dim drRow As DataRow
        If IsDBNull(Me.gri_ListeCodes.Item(e.Row, e.Column)) Then
            Return
        End If
        If Me.gri_ListeCodes.CurrentRowIndex = -1 Then
            Exit Sub
        End If
        If e.Column > 0 Then _ToolTip.SetToolTip(gri_ListeCodes, Me.gri_ListeCodes.Item(e.Row, e.Column))
        ' With several rows selected in multiple mode, the tick state of the anchor row is copied
        ' to the other selected rows, and no row is toggled. Example: rows 2 to 5 selected with
        ' row 5 current, so row 2's state is copied to rows 3, 4 and 5.
        If (_SelectionMultiplePermise = True) AndAlso gri_ListeCodes.GetSelection_Count > 1 Then
            Dim iCurrentRowIndex As Integer
            ' Selection made downwards: the first selected row is the anchor and the walk goes
            ' forward; otherwise the last selected row is the anchor and the walk goes backward.
            If gri_ListeCodes.GetSelection_FirstRowIndex < gri_ListeCodes.CurrentRowIndex Then
                iCurrentRowIndex = gri_ListeCodes.GetSelection_FirstRowIndex
                bFlagCheck = True
                While iCurrentRowIndex > -1
                    l_drvRow = dv_ListeCodes.Item(iCurrentRowIndex)
                    drRow = l_drvRow.Row
                    If bFlagCheck Then
                        bValeurCheck = CBool(drRow("select"))
                        bFlagCheck = False
                    Else
                        drRow("select") = bValeurCheck
                    End If
                    iCurrentRowIndex = gri_ListeCodes.GetSelection_NextRowIndex(iCurrentRowIndex)
                End While
            Else
                iCurrentRowIndex = gri_ListeCodes.GetSelection_LastRowIndex
                bFlagCheck = True
                While iCurrentRowIndex > -1
                    l_drvRow = dv_ListeCodes.Item(iCurrentRowIndex)
                    drRow = l_drvRow.Row
                    If bFlagCheck Then
                        bValeurCheck = CBool(drRow("select"))
                        bFlagCheck = False
                    Else
                        drRow("select") = bValeurCheck
                    End If
                    iCurrentRowIndex = gri_ListeCodes.GetSelection_PrevRowIndex(iCurrentRowIndex)
                End While
            End If
        Else
            ' Single selection: untick the remembered row, or every row when that view index no
            ' longer points at a ticked row, before toggling the clicked one.
            If _SelectionMultiplePermise = False Then
                'Décocher la ligne deja cochée 
                If _CurrentRowSelected > -1 AndAlso _CurrentRowSelected < dv_ListeCodes.Count AndAlso CBool(dv_ListeCodes.Item(_CurrentRowSelected).Row("select")) Then
                    drRow = dv_ListeCodes.Item(_CurrentRowSelected).Row
                    drRow("select") = False
                Else
                    For Each drRow In ds_ListeCodes.Tables(0).Rows
                        If CBool(drRow("select")) = True Then
                            drRow("select") = False
                        End If
                    Next
                End If
            End If
            ' Grid row index is used as a view index because the grid is bound to dv_ListeCodes.
            ' In multiple mode with at most one row selected, only this row is toggled and other
            ' ticks stay.
            l_drvRow = dv_ListeCodes.Item(gri_ListeCodes.CurrentRowIndex)
            drRow = l_drvRow.Row
            drRow("select") = Not drRow("select")
            _CurrentRowSelected = gri_ListeCodes.CurrentRowIndex
        End If
    End Sub
    ''' <summary>
    ''' Enter finishes the selection just like the OK button.
    ''' </summary>
    Private Sub gri_ListeCodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeCodes.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            btn_OK_Click(sender, New System.EventArgs())
        End If
    End Sub
    Private Sub grf_ListeCodes_FilterChanged() Handles grf_ListeCodes.FilterChanged
        Codes_Filtrer_Liste()
    End Sub
    ''' <summary>
    ''' Rebuilds the view: FiltreGrille, then the grid filter unless it has a syntax error, then the
    ''' zone filters, then the Tri sort.
    ''' </summary>
    Private Sub Codes_Filtrer_Liste()
        Dim l_strRowFilter As String = _FiltreGrille
        Dim l_strColumnSortExpression As String = _Tri
        ' Cleared first because the grid's multi-row selection is held as view positions, which
        ' the new filter and sort reshuffle.
        gri_ListeCodes.UnSelectAllRows()
        '-----------------------------------------------------------------------------------------------------
        'Ajouter le filtre de la grille 
        '-----------------------------------------------------------------------------------------------------
        If Not grf_ListeCodes.SyntaxError Then CalreVo.Kernel.SqlTools.addAnd(l_strRowFilter, grf_ListeCodes.Filter)
        '-----------------------------------------------------------------------------------------------------
        'Ajouter les filtres spécifiques
        '-----------------------------------------------------------------------------------------------------
        If _Nb_Zones_Filtres > 0 Then
            CalreVo.Kernel.SqlTools.addAnd(l_strRowFilter, Filtre_Calculer_Expression())
        End If
        '-----------------------------------------------------------------------------------------------------
        'EXECUTION de la grille
        '-----------------------------------------------------------------------------------------------------
        Me.dv_ListeCodes.RowFilter = l_strRowFilter
        ' After the new filter and sort, the first row is selected when any rows remain; an empty
        ' result leaves nothing selected.
        Me.dv_ListeCodes.Sort = l_strColumnSortExpression
        If dv_ListeCodes.Count > 0 Then Me.gri_ListeCodes.Select(0)
    End Sub
#End Region

#Region "Saisie"

    ''' <summary>
    ''' Parses the textbox text and ticks matching rows. "A;B*&lt;&gt;C" gives inclusions "A;B*" and
    ''' exclusions "C"; only A is plain, so Inclure is checked and A is ticked.
    ''' </summary>
    Private Sub Formulaire_Saisie_Charger()
        Dim l_strValeur As String
        Dim l_arrValues As New ArrayList
        Dim l_strValues() As String
        Dim blnFlagPresent As Boolean
        Dim iFilterChainIndex As Int32 = -1 ' Position de la chaine <>
        Dim drCode As DataRow
        'Initialisation des lignes
        _Filtre_Inclure_old = ""
        _Filtre_Exclure_old = ""

        ' Only the first "<>" separates inclusions from exclusions: "<>C<>D" gives an empty
        ' inclusion part and the exclusion text "C<>D".
        iFilterChainIndex = _TextBox.BoxText.IndexOf("<>")
        If iFilterChainIndex > -1 Then
            If iFilterChainIndex > 0 Then  ' La chaine doit etre cherchée apres le premier caractère 
                _Filtre_Inclure_old = _TextBox.BoxText.Substring(0, iFilterChainIndex)
            End If
            If iFilterChainIndex + 2 < _TextBox.BoxText.Length Then  ' La chaine doit etre cherchée jusque l'avant dernier caractère 
                _Filtre_Exclure_old = _TextBox.BoxText.Substring(iFilterChainIndex + 2)
            End If
            ' Later "<>" become separators, so "C<>D" turns into the two exclusions C and D.
            _Filtre_Exclure_old = _Filtre_Exclure_old.Replace("<>", ";")
            blnFlagPresent = False
            If _Filtre_Inclure_old.Length > 0 Then
                l_strValues = _Filtre_Inclure_old.Split(New Char() {";"c})
                For i As Integer = 0 To l_strValues.GetUpperBound(0)
                    If l_strValues(i).IndexOfAny(_OperateursFiltre) = -1 Then ' pas de caractères de filtrages 
                        l_arrValues.Add(l_strValues(i))
                        blnFlagPresent = True
                    End If
                Next
            End If
            If blnFlagPresent Then
                rad_Inclure.Checked = True
                _Flag_Chargement_Inclure = True
            Else
                ' Reached when the inclusion part has no plain value, as in "<>C;D" or "X*<>C".
                ' The plain exclusions are ticked and Exclure is checked.
                If _Filtre_Exclure_old.Length > 0 Then
                    l_strValues = _Filtre_Exclure_old.Split(New Char() {";"c})
                    For i As Integer = 0 To l_strValues.GetUpperBound(0)
                        If l_strValues(i).IndexOfAny(_OperateursFiltre) = -1 Then ' pas de caractères de filtrages 
                            l_arrValues.Add(l_strValues(i))
                        End If
                    Next
                End If
                rad_Exclure.Checked = True
                _Flag_Chargement_Inclure = False
            End If
        Else
            ' Without "<>" the whole text is inclusions: "A;B" ticks A and B.
            _Filtre_Inclure_old = _TextBox.BoxText
            If _Filtre_Inclure_old.Length > 0 Then
                l_strValues = _Filtre_Inclure_old.Split(New Char() {";"c})
                For i As Integer = 0 To l_strValues.GetUpperBound(0)
                    If l_strValues(i).IndexOfAny(_OperateursFiltre) = -1 Then ' pas de caractères de filtrages 
                        l_arrValues.Add(l_strValues(i))
                    End If
                Next
            End If
            rad_Inclure.Checked = True
            _Flag_Chargement_Inclure = True
        End If
        ' Every row gets True or False here, so the later CBool reads and the Not toggle never
        ' meet a null tick.
        ds_ListeCodes.Tables(0).Columns.Add("select", System.Type.GetType("System.Boolean"))
        For Each drCode In ds_ListeCodes.Tables(0).Rows
            If _SelectionLibelle Then
                l_strValeur = drCode.Item(_Nom_Colonne_Libelle)
            Else
                l_strValeur = drCode.Item(_Nom_Colonne_Code)
            End If
            ' The trimmed row value is looked up exactly and case-sensitively among the plain
            ' values parsed above.
            drCode.Item("select") = l_arrValues.Contains(l_strValeur.Trim)
        Next
    End Sub
    Private Function Formulaire_Saisie_Enregistrer() As Boolean
        If _SelectionMultiplePermise Then
            Return Saisie_Enregistrer_Multiple()
        Else
            Return Saisie_Enregistrer_Simple()
        End If
    End Function
    ''' <summary>
    ''' Result is "" or "&lt;&gt;" followed by the first ticked value, and operator entries are
    ''' dropped: with Exclure checked and B ticked, the text becomes "&lt;&gt;B". Always returns
    ''' True.
    ''' </summary>
    Private Function Saisie_Enregistrer_Simple() As Boolean
        Dim l_strValeur As String
        Dim l_strCode As String = ""
        Dim l_arrValues As New ArrayList
        If rad_Exclure.Checked Then l_strCode = "<>"
        ' Walks all table rows in table order, including rows hidden by the filter.
        For Each drCode As DataRow In ds_ListeCodes.Tables(0).Rows
            If CBool(drCode("select")) = True Then
                If SelectionLibelle = True Then
                    l_strValeur = drCode.Item(Nom_Colonne_Libelle)
                Else
                    l_strValeur = drCode.Item(Nom_Colonne_Code)
                End If
                l_strCode &= l_strValeur.Trim
                Exit For
            End If
        Next
        ' With nothing ticked the text becomes "" or just "<>".
        _TextBox.BoxText = l_strCode
        Return True
    End Function
    ''' <summary>
    ''' Always returns True. Operator entries from the old text come first in each list, then the
    ''' ticked values go to the side chosen by the radio buttons.
    ''' </summary>
    Private Function Saisie_Enregistrer_Multiple() As Boolean
        Dim l_strValeur As String
        Dim l_strCode As String = ""
        Dim l_arrInclure As New ArrayList
        Dim l_arrExclure As New ArrayList
        Dim l_strValues() As String
        Dim iFilterChainIndex As Int32 = -1 ' Position de la chaine <>
        Dim bFlagPremier As Boolean = True

        ' Operator entries are kept untrimmed here; trimming happens when the text is joined.
        If _Filtre_Inclure_old.Length > 0 Then
            l_strValues = _Filtre_Inclure_old.Split(New Char() {";"c})
            For i As Integer = 0 To l_strValues.GetUpperBound(0)
                If l_strValues(i).IndexOfAny(_OperateursFiltre) > -1 Then ' caractères de filtrages 
                    l_arrInclure.Add(l_strValues(i))
                End If
            Next
        End If
        If _Filtre_Exclure_old.Length > 0 Then
            l_strValues = _Filtre_Exclure_old.Split(New Char() {";"c})
            For i As Integer = 0 To l_strValues.GetUpperBound(0)
                If l_strValues(i).IndexOfAny(_OperateursFiltre) > -1 Then ' caractères de filtrages 
                    l_arrExclure.Add(l_strValues(i))
                End If
            Next
        End If
        ' Every ticked row counts, including rows hidden by the current filter.
        For Each drCode As DataRow In ds_ListeCodes.Tables(0).Rows
            If CBool(drCode("select")) = True Then
                If _SelectionLibelle Then
                    l_strValeur = drCode.Item(_Nom_Colonne_Libelle)
                Else
                    l_strValeur = drCode.Item(_Nom_Colonne_Code)
                End If
                If rad_Inclure.Checked Then
                    l_arrInclure.Add(l_strValeur)
                Else
                    l_arrExclure.Add(l_strValeur)
                End If
            End If
        Next
        'juste après le premier chargement, après la fermeture de la fenetre si on a un filtre de type EXCLURE , après avoir sélectionné le filtre INCLURE 
        If _Flag_Chargement_Inclure AndAlso _
                rad_Inclure.Checked AndAlso _
                _Filtre_Exclure_old.Length > 0 Then
            ' Load ticked only the inclusions, so plain old exclusions would otherwise be lost.
            ' "A;B<>C" saved with Inclure still checked and A, B ticked gives "A;B<>C".
            l_strValues = _Filtre_Exclure_old.Split(New Char() {";"c})
            For i As Integer = 0 To l_strValues.GetUpperBound(0)
                If l_strValues(i).IndexOfAny(_OperateursFiltre) = -1 Then ' pas de caractères de filtrages 
                    l_arrExclure.Add(l_strValues(i))
                End If
            Next
        End If
        ' Joins the inclusions with ";". Old "A;B*" with only A ticked becomes "B*;A", because
        ' operator entries come first.
        l_strCode = ""
        bFlagPremier = True
        For Each l_strValeur In l_arrInclure
            If bFlagPremier Then
                l_strCode &= l_strValeur.Trim
                bFlagPremier = False
            Else
                l_strCode &= ";" & l_strValeur.Trim
            End If
        Next
        ' "<>" is added only when at least one exclusion exists.
        If l_arrExclure.Count > 0 Then
            l_strCode &= "<>"
            bFlagPremier = True
            For Each l_strValeur In l_arrExclure
                If bFlagPremier Then
                    l_strCode &= l_strValeur.Trim
                    bFlagPremier = False
                Else
                    l_strCode &= ";" & l_strValeur.Trim
                End If
            Next
        End If
        _TextBox.BoxText = l_strCode
        Return True
    End Function
#End Region

#Region "Boutons"

    ''' <summary>
    ''' Ticks only the visible rows, and only once the form is configured.
    ''' </summary>
    Private Sub btn_ToutCocher_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ToutCocher.Click
        If _FormulaireCharge Then Codes_Cocher_Liste()
    End Sub
    ''' <summary>
    ''' The form closes with OK only when saving reports success.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        If Formulaire_Saisie_Enregistrer() Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Writes the selection into the textbox but leaves the form open and ignores the save result.
    ''' </summary>
    Private Sub btn_Ajouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Actualiser.Click
        _Ajouter = True
        Formulaire_Saisie_Enregistrer()
    End Sub
    ''' <summary>
    ''' Abort tells the caller the selection was abandoned; anything Actualiser already wrote to the
    ''' textbox stays.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Refilters only once Formulaire_Configurer has created the view.
    ''' </summary>
    Private Sub cbo_Filtre_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _FormulaireCharge Then Codes_Filtrer_Liste()
    End Sub

End Class
