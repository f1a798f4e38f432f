''' <summary>
''' Edits, for one activity on one resource, up to six quantity thresholds with their cadences, plus
''' a grid of cadence coefficients keyed by one or two technical elements. The caller constructs the
''' form, sets the mode and reference properties, then calls Formulaire_Configurer. That call loads
''' the records, picks the element numbers, builds the grid and locks fields by mode. Text box
''' Validating and Validated events check the ranges and write them into the activity-resource
''' record. Grid CellValidating normalises each coefficient and stores it through the cadence
''' manager, keyed by the row and column element codes. Closing validates and purges, and
''' Formulaire_Fermer then saves every manager and releases it.
''' </summary>
Public Class frmSaisieCadence

#Region " Déclaration des variables "
    Private _oBag As claBag    'Variable obligatoire permettant de récupérer le contexte du client
    ''' <summary>
    ''' Shared planning data; its technical-element configuration and element tables supply the
    ''' default element numbers, the grid rows and the grid columns.
    ''' </summary>
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    Private _dv_Liste As DataView
    ''' <summary>
    ''' Activity and resource codes copied from the records in Formulaire_Configurer; they key every
    ''' load of the cadence manager and every new cadence row.
    ''' </summary>
    Private _strCodeActivite As String
    Private _strCodeRessource As String
    ''' <summary>
    ''' Numbers of the first and second technical elements: the first supplies the grid rows, the
    ''' second the grid columns. They default to 1 and 2 until Formulaire_Configurer reads the
    ''' configuration, and the pickers swap them when a choice would make them equal.
    ''' </summary>
    Private _intNumElementTechnique_1 As Integer
    Private _intNumElementTechnique_2 As Integer

    ''' <summary>
    ''' Display mode flags. When both are true the two-element branch is taken everywhere, since
    ''' each test checks it first. When both are false no grid is built and the form shrinks to the
    ''' cadence panel.
    ''' </summary>
    Private _blnGestion2Elements As Boolean
    Private _blnGestion1Element As Boolean

    ''' <summary>
    ''' Table built and filled from the element and cadence data. Its rows are copied into
    ''' gri_Reglages by position, so its column order (Code_Element, Lib_Element, C1...) decides
    ''' which grid cell holds what.
    ''' </summary>
    Private _dtReglages As DataTable
    ''' <summary>
    ''' _TabCol maps a second-element code to its table column name (C1, C2...), and _TabColLibelle
    ''' maps that column name to the element label used as header. Both are rebuilt only in
    ''' two-element mode.
    ''' </summary>
    Private _TabCol As SortedList(Of String, String)
    Private _TabColLibelle As SortedList(Of String, String)
    ''' <summary>
    ''' Cadence coefficient manager handed in by the caller; the grid handlers load, add, update and
    ''' delete its rows, and Formulaire_Fermer saves it.
    ''' </summary>
    Private _oclaGestion_Cadences As claAppGestionActiviteRessourceCadence
    Private _oclaRessource As claAppGestionRessource
    Private _oclaActivite As claAppGestionActivite
    ''' <summary>
    ''' Holds the activity-resource record whose CADENCE, CADENCE_n, QUANTITE_n and element passage
    ''' numbers the form reads and writes.
    ''' </summary>
    Private WithEvents _oclaActiviteRessource As claAppGestionActiviteRessource

    Private _blnTab As Boolean
    Private _blnAltTab As Boolean
    ''' <summary>
    ''' True while the grid is rebuilt or blanked. The grid event handlers then return at once and
    ''' the code lookups return empty, so programmatic changes are not validated or stored as user
    ''' entries.
    ''' </summary>
    Private _blnInitialisationGrille As Boolean
    ''' <summary>
    ''' Visualisation locks the fields and makes both element pickers return without opening.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie

    ''' <summary>
    ''' Quantity to highlight in the range panel; the -1 default, and any value of 0 or less, turns
    ''' that highlight off.
    ''' </summary>
    Private _intQuantite_Reference As Integer
    ''' <summary>
    ''' Element codes of the reference cell to highlight in the grid. An empty first code, or an
    ''' empty second code in two-element mode, turns that highlight off.
    ''' </summary>
    Private _strCodeElementTechnique_1 As String
    Private _strCodeElementTechnique_2 As String
#End Region

#Region " Constructeur du formulaire "
    ''' <summary>
    ''' The bag must be stored before Formulaire_Initialiser, which localises through it, and
    ''' InitializeComponent must run first because that method touches the controls. Both mode flags
    ''' start false, so the form first takes its short layout.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)

        Me._oBag = p_oBag
        Me._oPlanning = p_oPlanning
        Me._blnGestion2Elements = False
        Me._intNumElementTechnique_1 = 1
        Me._intNumElementTechnique_2 = 2

        ' -1 and empty codes mean no reference to highlight until the caller sets
        ' Quantite_Reference and the code properties.
        Me._intQuantite_Reference = -1
        Me._strCodeElementTechnique_1 = String.Empty
        Me._strCodeElementTechnique_2 = String.Empty

        'Lancement de la sequence de création standard Winform
        Me.InitializeComponent()

        'Lancement de la sequence de création du formulaire
        Me.Formulaire_Initialiser()

    End Sub
#End Region

#Region " Propriéres du formulaire "
    ''' <summary>
    ''' Setting either mode flag reruns Formulaire_Initialiser, which relabels and resizes the form.
    ''' The grid itself is only built by Formulaire_Configurer, so the flags must be set before that
    ''' call.
    ''' </summary>
    Public Property Gestion_Deux_Elements_Techniques() As Boolean
        Get
            Return Me._blnGestion2Elements
        End Get
        Set(ByVal value As Boolean)
            Me._blnGestion2Elements = value
            Me.Formulaire_Initialiser()
        End Set
    End Property
    Public Property Gestion_Un_Element_Technique() As Boolean
        Get
            Return Me._blnGestion1Element
        End Get
        Set(ByVal value As Boolean)
            Me._blnGestion1Element = value
            Me.Formulaire_Initialiser()
        End Set
    End Property
    ''' <summary>
    ''' Read only when Formulaire_Configurer places the quantity highlight, so it must be set before
    ''' that call.
    ''' </summary>
    Public Property Quantite_Reference() As Integer
        Get
            Return Me._intQuantite_Reference
        End Get
        Set(ByVal value As Integer)
            _intQuantite_Reference = value
        End Set
    End Property
    ''' <summary>
    ''' Read by Formulaire_Positionne_Reference, at configuration and on each grid click, to find
    ''' the cell to highlight.
    ''' </summary>
    Public Property Code_Element_Technique_1() As String
        Get
            Return Me._strCodeElementTechnique_1
        End Get
        Set(ByVal value As String)
            Me._strCodeElementTechnique_1 = value
        End Set
    End Property
    Public Property Code_Element_Technique_2() As String
        Get
            Return Me._strCodeElementTechnique_2
        End Get
        Set(ByVal value As String)
            Me._strCodeElementTechnique_2 = value
        End Set
    End Property
#End Region

#Region " Configuration du formulaire "
    ''' <summary>
    ''' Must be called once, after construction and after the mode properties are set. Besides
    ''' filling the controls, it writes defaulted element passage numbers back into the
    ''' activity-resource record and saves it when valid, so opening the form can change stored data
    ''' even if nothing is edited.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_ModeSaisie As eModeSaisie, ByRef p_oclaActivite As claAppGestionActivite, ByRef p_oclaRessource As claAppGestionRessource, ByRef p_oclaActiviteRessource As claAppGestionActiviteRessource, ByRef p_oclaRessouceCadence As claAppGestionActiviteRessourceCadence)

        _ModeSaisie = p_ModeSaisie
        Me._oclaRessource = p_oclaRessource
        Me._oclaActivite = p_oclaActivite
        Me._oclaActiviteRessource = p_oclaActiviteRessource

        Me._strCodeActivite = Me._oclaActivite.Enregistrement.COD_ACTIVITE
        Me._strCodeRessource = Me._oclaRessource.Enregistrement.COD_RESSOURCE
        Me._oclaGestion_Cadences = p_oclaRessouceCadence

        ' The resource's average cadence is the default shown. It is replaced only when the
        ' activity-resource record has its own positive cadence, and only then are ranges and
        ' extra cadences shown. Example: average 40 with record cadence 0 shows 40 and leaves
        ' ranges 2 to 6 blank.
        Me.txt_Cadence_1.BoxText = Me._oclaRessource.Enregistrement.CADENCE_MOYENNE

        If Me._oclaActiviteRessource.Enregistrement.CADENCE > 0 Then
            Me.txt_Cadence_1.BoxText = Me._oclaActiviteRessource.Enregistrement.CADENCE
            If Not Me._oclaActiviteRessource.Enregistrement.IsCADENCE_2Null Then Me.txt_Cadence_2.BoxText = Me._oclaActiviteRessource.Enregistrement.CADENCE_2
            If Not Me._oclaActiviteRessource.Enregistrement.IsCADENCE_3Null Then Me.txt_Cadence_3.BoxText = Me._oclaActiviteRessource.Enregistrement.CADENCE_3
            If Not Me._oclaActiviteRessource.Enregistrement.IsCADENCE_4Null Then Me.txt_Cadence_4.BoxText = Me._oclaActiviteRessource.Enregistrement.CADENCE_4
            If Not Me._oclaActiviteRessource.Enregistrement.IsCADENCE_5Null Then Me.txt_Cadence_5.BoxText = Me._oclaActiviteRessource.Enregistrement.CADENCE_5
            If Not Me._oclaActiviteRessource.Enregistrement.IsCADENCE_6Null Then Me.txt_Cadence_6.BoxText = Me._oclaActiviteRessource.Enregistrement.CADENCE_6
            If Not Me._oclaActiviteRessource.Enregistrement.IsQUANTITE_2Null Then Me.txt_Plage_2.BoxText = Me._oclaActiviteRessource.Enregistrement.QUANTITE_2
            If Not Me._oclaActiviteRessource.Enregistrement.IsQUANTITE_3Null Then Me.txt_Plage_3.BoxText = Me._oclaActiviteRessource.Enregistrement.QUANTITE_3
            If Not Me._oclaActiviteRessource.Enregistrement.IsQUANTITE_4Null Then Me.txt_Plage_4.BoxText = Me._oclaActiviteRessource.Enregistrement.QUANTITE_4
            If Not Me._oclaActiviteRessource.Enregistrement.IsQUANTITE_5Null Then Me.txt_Plage_5.BoxText = Me._oclaActiviteRessource.Enregistrement.QUANTITE_5
            If Not Me._oclaActiviteRessource.Enregistrement.IsQUANTITE_6Null Then Me.txt_Plage_6.BoxText = Me._oclaActiviteRessource.Enregistrement.QUANTITE_6
        End If

        Dim ldr_ElementTech() As dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow
        Dim i As Integer
        ' Configuration rows sorted by element number; the first two become the default first and
        ' second elements when the record names none.
        ldr_ElementTech = CType(Me._oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.Select("", "NUM_ELEMENT_TECHNIQUE"), dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow())

        ' With an empty configuration the constructor defaults 1 and 2 stay in place.
        If ldr_ElementTech.Length >= 1 Then
            Me._intNumElementTechnique_1 = ldr_ElementTech(0).NUM_ELEMENT_TECHNIQUE
            Me.txt_Element_Technique_1.BoxText = ldr_ElementTech(0).LABEL_ELEMENT_TECHNIQUE
        End If

        ' A stored passage number wins only if it matches a configuration row. A number absent
        ' from the configuration leaves the index-0 default in the field and on screen, while the
        ' record keeps its own number.
        If Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1 > 0 Then
            For i = 0 To ldr_ElementTech.Length - 1
                If ldr_ElementTech(i).NUM_ELEMENT_TECHNIQUE = Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1 Then
                    Me._intNumElementTechnique_1 = ldr_ElementTech(i).NUM_ELEMENT_TECHNIQUE
                    Me.txt_Element_Technique_1.BoxText = ldr_ElementTech(i).LABEL_ELEMENT_TECHNIQUE
                End If
            Next
        Else
            ' No stored first element: the default is written into the record so later loads find
            ' it.
            Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1 = Me._intNumElementTechnique_1
        End If


        ' With a single configuration row the second element keeps its constructor default of 2.
        If ldr_ElementTech.Length > 1 Then
            Me._intNumElementTechnique_2 = ldr_ElementTech(1).NUM_ELEMENT_TECHNIQUE
            Me.txt_Element_Technique_2.BoxText = ldr_ElementTech(1).LABEL_ELEMENT_TECHNIQUE
        End If

        If Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2 > 0 Then
            For i = 0 To ldr_ElementTech.Length - 1
                If ldr_ElementTech(i).NUM_ELEMENT_TECHNIQUE = Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2 Then
                    Me._intNumElementTechnique_2 = ldr_ElementTech(i).NUM_ELEMENT_TECHNIQUE
                    Me.txt_Element_Technique_2.BoxText = ldr_ElementTech(i).LABEL_ELEMENT_TECHNIQUE
                End If
            Next
        Else
            ' IIf maps a -1 number to 0 before storing it in the record.
            Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2 = IIf(Me._intNumElementTechnique_2 = -1, 0, Me._intNumElementTechnique_2)
        End If

        ' Persists the passage numbers written above.
        If Me._oclaActiviteRessource.Valider Then
            Me._oclaActiviteRessource.Enregistrer()
        End If

        ' The range boxes are filled by now, so the highlight can compare them with the reference
        ' quantity.
        Me.Formulaire_Positionne_Quantite_Reference()

        'Verification s'il faut afficher la grille
        If Me._blnGestion1Element = True Or Me._blnGestion2Elements = True Then
            Me.Formulaire_Initialiser_Grille()
            Me.Formulaire_Charger_Grille()
            Me.Formulaire_Positionne_Reference()
        End If

        ' Applies the range and cadence lock rules now that _ModeSaisie and the values are set;
        ' Formulaire_Gestion_Affichage ran it earlier, before the mode was known.
        Me.Formulaire_Gestion_Controle()
        Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, _
                                         "_#1426", _
                                         "Cadences pour l'opération « %1 » sur la machine « %2 »", _
                                         Me._oclaActivite.Enregistrement.LIB_ACTIVITE, _
                                         Me._oclaRessource.Enregistrement.LIB_RESSOURCE)

    End Sub

    ''' <summary>
    ''' Saves each manager that validates, in the order activity, resource, cadences,
    ''' activity-resource, then drops the references. FormClosing still loads _oclaGestion_Cadences,
    ''' so this must run only after the form has closed; run earlier, it would leave FormClosing
    ''' with a null manager.
    ''' </summary>
    Public Sub Formulaire_Fermer()

        If Me._oclaActivite.Valider Then
            Me._oclaActivite.Enregistrer()
        End If

        If Me._oclaRessource.Valider Then
            Me._oclaRessource.Enregistrer()
        End If

        If Me._oclaGestion_Cadences.Valider Then
            Me._oclaGestion_Cadences.Enregistrer()
        End If

        If Me._oclaActiviteRessource.Valider Then
            Me._oclaActiviteRessource.Enregistrer()
        End If

        ' After this the form holds no managers, so no method that uses them may run again.
        Me._oclaActivite = Nothing
        Me._oclaActiviteRessource = Nothing
        Me._oclaGestion_Cadences = Nothing
        Me._oclaRessource = Nothing

    End Sub
#End Region

#Region " Initialisation du formulaire "
    ''' <summary>
    ''' Runs from the constructor and from each mode setter; only texts, panel visibility and height
    ''' change here.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        Me.Formulaire_Localiser()
        Me.Formulaire_Gestion_Affichage()
    End Sub
    ''' <summary>
    ''' Element labels and the information text depend on the mode, with the two-element texts
    ''' taking precedence. With neither mode set, those controls keep whatever text they had.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        Me.txt_Plage_1.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2876", "Plages de quantités")
        Me.txt_Cadence_1.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2877", "Cadences")


        Me.ts_btn_Effacer.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2923", "Tout effacer")
        Me.ts_btn_Effacer.ToolTipText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2923", "Tout effacer")

        If Me._blnGestion2Elements Then
            Me.txt_Element_Technique_1.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1427", "Premier élément technique")
            Me.txt_Element_Technique_2.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1428", "Second élément technique")
            Me.lbl_Informations.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1429", "Veuillez saisir ci-dessous les coefficients de réduction/majoration des cadences, en fonction des deux éléments techniques spécifiés. Si vous laissez le coefficient à blanc, la cadence ne sera pas altérée.")
        ElseIf Me._blnGestion1Element Then
            Me.txt_Element_Technique_1.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1430", "Element technique")
            Me.lbl_Informations.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1431", "Veuillez saisir ci-dessous les coefficients de réduction/majoration des cadences, en fonction de l'élément technique spécifié. Si vous laissez le coefficient à blanc, la cadence ne sera pas altérée.")
        End If

        Me.btn_Fermer.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
    End Sub

    ''' <summary>
    ''' Rebuilds the grid columns for the current mode. The table is built first because, in
    ''' two-element mode, the column count and headers come from the _TabCol and _TabColLibelle it
    ''' fills. The flag keeps the grid handlers idle during Rows.Clear and Columns.Clear.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Grille()

        Me._blnInitialisationGrille = True
        Me.f_Contruit_DataTable()

        Me.gri_Reglages.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.gri_Reglages.RowHeadersVisible = True

        Me.gri_Reglages.SuspendLayout()
        Me.gri_Reglages.Rows.Clear()
        Me.gri_Reglages.Columns.Clear()

        If Me._blnGestion2Elements Then
            Me.Formulaire_Initialiser_Grille_2_Elements()
        ElseIf Me._blnGestion1Element Then
            Me.Formulaire_Initialiser_Grille_1_Element()
        End If
        Me.gri_Reglages.ResumeLayout()

        Me._blnInitialisationGrille = False

    End Sub

    ''' <summary>
    ''' Three columns in table order: code, label and C1. Rows are added by position, so cell 0
    ''' receives the code and cell 1 the label whatever DataPropertyName says. Both are hidden, and
    ''' the label shows as row header instead.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Grille_1_Element()

        Me.gri_Reglages.ColumnCount = 3

        Me.gri_Reglages.Columns(0).ValueType = GetType(System.String)
        Me.gri_Reglages.Columns(0).DataPropertyName = "Lib_Element"
        Me.gri_Reglages.Columns(0).Width = Me.gri_Reglages.Columns(0).MinimumWidth
        Me.gri_Reglages.Columns(0).HeaderText = ""
        Me.gri_Reglages.Columns(0).ReadOnly = True
        Me.gri_Reglages.Columns(0).Visible = False

        Me.gri_Reglages.Columns(1).ValueType = GetType(System.String)
        Me.gri_Reglages.Columns(1).DataPropertyName = "Code_Element"
        Me.gri_Reglages.Columns(1).Width = Me.gri_Reglages.Columns(1).MinimumWidth
        Me.gri_Reglages.Columns(1).Visible = False
        Me.gri_Reglages.Columns(1).HeaderText = Me.txt_Element_Technique_1.BoxText
        Me.gri_Reglages.Columns(1).ReadOnly = True

        Me.gri_Reglages.Columns(2).ValueType = GetType(System.String)
        Me.gri_Reglages.Columns(2).DataPropertyName = "C1"
        ' Only the coefficient column is visible, and it fills the remaining width.
        Me.gri_Reglages.Columns(2).Width = 150
        Me.gri_Reglages.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.gri_Reglages.Columns(2).HeaderText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1432", "Coefficient de réduction/majoration de la cadence")
        Me.gri_Reglages.Columns(1).ReadOnly = False

    End Sub

    ''' <summary>
    ''' One column per second-element code, plus the two hidden key columns. Example: three elements
    ''' give C1 to C3 in grid columns 2 to 4, each headed by its element label.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Grille_2_Elements()

        Dim lintIndex As Integer
        Dim lblnStop As Boolean


        Me.gri_Reglages.ColumnCount = Me._TabCol.Count + 2

        Me.gri_Reglages.Columns(0).ValueType = GetType(System.String)
        Me.gri_Reglages.Columns(0).DataPropertyName = "Lib_Element"
        Me.gri_Reglages.Columns(0).Width = Me.gri_Reglages.Columns(0).MinimumWidth
        Me.gri_Reglages.Columns(0).HeaderText = ""
        Me.gri_Reglages.Columns(0).ReadOnly = True
        Me.gri_Reglages.Columns(0).Visible = False


        Me.gri_Reglages.Columns(1).ValueType = GetType(System.String)
        Me.gri_Reglages.Columns(1).DataPropertyName = "Code_Element"
        Me.gri_Reglages.Columns(1).Width = Me.gri_Reglages.Columns(1).MinimumWidth
        Me.gri_Reglages.Columns(1).Visible = False
        Me.gri_Reglages.Columns(1).HeaderText = Me.txt_Element_Technique_1.BoxText
        Me.gri_Reglages.Columns(1).ReadOnly = True


        lblnStop = False
        lintIndex = 1

        ' Walks C1, C2... until a name is missing from _TabCol. The names were numbered without
        ' gaps, so every coefficient column gets configured.
        While Not lblnStop
            If Me._TabCol.ContainsValue("C" & lintIndex) Then
                Me.gri_Reglages.Columns(lintIndex + 1).ValueType = GetType(System.String)
                Me.gri_Reglages.Columns(lintIndex + 1).DataPropertyName = "C" & lintIndex
                Me.gri_Reglages.Columns(lintIndex + 1).Width = 150
                Me.gri_Reglages.Columns(lintIndex + 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Me.gri_Reglages.Columns(lintIndex + 1).HeaderText = Me._TabColLibelle.Item("C" & lintIndex)
                Me.gri_Reglages.Columns(lintIndex + 1).ReadOnly = False

                ' Sets the edit mode of the whole grid, not of the column: cells then only enter
                ' editing through BeginEdit, which gri_Reglages_CellEnter calls.
                Me.gri_Reglages.Columns(lintIndex + 1).DataGridView.EditMode = DataGridViewEditMode.EditProgrammatically
                lintIndex = lintIndex + 1
            Else
                lblnStop = True

            End If
        End While


    End Sub


    ''' <summary>
    ''' Refills the table from the stored coefficients and copies it into the grid row by row. The
    ''' grid is not bound to the table, so later edits reach storage only through the grid handlers.
    ''' </summary>
    Private Sub Formulaire_Charger_Grille()

        Dim ldr As DataRow
        Dim ldgv As DataGridViewColumn

        Me.f_Charger_DataTable()

        Me._dv_Liste = New DataView
        Me._dv_Liste.Table = Me._dtReglages
        Me._dv_Liste.Sort = ""
        Me._dv_Liste.AllowEdit = True
        Me._dtReglages.DefaultView.AllowEdit = True

        Me.gri_Reglages.Rows.Clear()

        For Each ldr In Me._dtReglages.Rows
            ' ItemArray order is Code_Element, Lib_Element, C1...; each Add raises RowsAdded,
            ' which copies the label into the row header.
            Me.gri_Reglages.Rows.Add(ldr.ItemArray)
        Next


        ' Selects the first coefficient cell of the first row when the grid has rows.
        If Me.gri_Reglages.Rows.Count > 0 Then

            Me.gri_Reglages.Rows(0).Selected = True

            If Me.gri_Reglages.Rows(0).Cells.Count > 2 Then
                Me.gri_Reglages.Rows(0).Cells(2).Selected = True

            End If
        End If

        ' Programmatic sort mode keeps header clicks from sorting the rows.
        For Each ldgv In Me.gri_Reglages.Columns
            ldgv.SortMode = DataGridViewColumnSortMode.Programmatic
        Next

    End Sub
    ''' <summary>
    ''' Marks the highest range whose threshold is positive and does not exceed the reference
    ''' quantity. Scanning from 6 down, each range passed over gets the plain colour, and the scan
    ''' stops at the first hit. Example: ranges 2 = 100 and 3 = 500 with reference 300 leave 6 to 3
    ''' plain and mark cadence 2 yellow on red. Ranges below the hit keep their previous colours.
    ''' </summary>
    Private Sub Formulaire_Positionne_Quantite_Reference()

        ' No reference quantity set.
        If Me._intQuantite_Reference <= 0 Then Return

        For i As Integer = 6 To 1 Step -1
            If DirectCast(Me.pnl_Cadences.Controls("txt_plage_" & CType(i, String)), CalreVo.Controls.VSTextBox).Value > 0 _
                   AndAlso DirectCast(Me.pnl_Cadences.Controls("txt_plage_" & CType(i, String)), CalreVo.Controls.VSTextBox).Value <= Me._intQuantite_Reference Then

                DirectCast(Me.pnl_Cadences.Controls("txt_Cadence_" & CType(i, String)), CalreVo.Controls.VSTextBox).BoxRoBackColor = Color.Yellow
                DirectCast(Me.pnl_Cadences.Controls("txt_Cadence_" & CType(i, String)), CalreVo.Controls.VSTextBox).BoxRoForeColor = Color.Red

                Exit For
            Else
                DirectCast(Me.pnl_Cadences.Controls("txt_Cadence_" & CType(i, String)), CalreVo.Controls.VSTextBox).BoxRoBackColor = Color.LemonChiffon

            End If
        Next


    End Sub
    ''' <summary>
    ''' Finds the grid cell for the reference codes. Rows are matched on the first code, and columns
    ''' on the second code in two-element mode or the first coefficient column otherwise. It colours
    ''' that cell yellow on red and selects the cell after it. Runs at configuration and after every
    ''' grid click.
    ''' </summary>
    Private Sub Formulaire_Positionne_Reference()

        ' Without the needed codes there is nothing to highlight.
        If Me._strCodeElementTechnique_1.Trim.Length = 0 OrElse _
           (Me._blnGestion2Elements AndAlso Me._strCodeElementTechnique_2.Trim.Length = 0) Then Return

        Dim lbln_fait As Boolean
        Dim lint_ligne As Integer
        Dim lint_Colonne As Integer
        Dim lstr_Ref_Code_Element_1 As String
        Dim lstr_Ref_Code_Element_2 As String
        Dim ldr As DataRow

        lbln_fait = False

        ' The table rows are only counted: lint_ligne tracks the matching grid row, which holds
        ' because the grid was filled from this table in the same order.
        For Each ldr In Me._dtReglages.Rows

            ' Reads the code from grid cell 0, where Rows.Add placed Code_Element.
            lstr_Ref_Code_Element_1 = Me.f_Recupere_Code_ElementTech_1(lint_ligne)

            ' Column 2 is the first coefficient column; in one-element mode a matching row stops
            ' on it at once.
            For lint_Colonne = 2 To Me.gri_Reglages.Rows(lint_ligne).Cells.Count - 1

                If Me._blnGestion2Elements Then
                    ' Recuperation du code element du second elemnt techniqe
                    lstr_Ref_Code_Element_2 = Me.f_Recupere_Code_ElementTech_2(lint_Colonne)

                    ' Comparaison, pour se positionner sur le cellule
                    If lstr_Ref_Code_Element_1 = Me._strCodeElementTechnique_1 AndAlso _
                       lstr_Ref_Code_Element_2 = Me._strCodeElementTechnique_2 Then

                        Me.SelectNextCell(lint_ligne, lint_Colonne)
                        Me.gri_Reglages.Rows(lint_ligne).Cells(lint_Colonne).Style.BackColor = Color.Yellow
                        Me.gri_Reglages.Rows(lint_ligne).Cells(lint_Colonne).Style.ForeColor = Color.Red

                        lbln_fait = True
                        Exit For
                    End If

                Else
                    'elem ref

                    If lstr_Ref_Code_Element_1 = Me._strCodeElementTechnique_1 Then

                        Me.SelectNextCell(lint_ligne, lint_Colonne)
                        Me.gri_Reglages.Rows(lint_ligne).Cells(lint_Colonne).Style.BackColor = Color.Yellow
                        Me.gri_Reglages.Rows(lint_ligne).Cells(lint_Colonne).Style.ForeColor = Color.Red


                        lbln_fait = True
                        Exit For

                    End If
                End If

            Next

            ' Stops after the first highlighted cell.
            If lbln_fait Then Exit For

            lint_ligne += 1
        Next

    End Sub

    ''' <summary>
    ''' Selects the cell after the given one: the next column on the same row; else the first
    ''' coefficient column of the next row; else, on the last row, the first coefficient cell of row
    ''' 0 when the row index is above 1. Example: with 4 columns, cell (0,3) leads to (1,2).
    ''' </summary>
    Private Sub SelectNextCell(ByVal p_intLigne As Integer, ByVal p_intCol As Integer)

        If Me.gri_Reglages.ColumnCount > p_intCol + 1 Then
            Me.gri_Reglages.Rows(p_intLigne).Cells(p_intCol + 1).Selected = True

        ElseIf Me.gri_Reglages.RowCount > p_intLigne + 1 Then
            Me.gri_Reglages.Rows(p_intLigne + 1).Cells(2).Selected = True

        ElseIf p_intLigne > 1 Then
            Me.gri_Reglages.Rows(0).Cells(2).Selected = True

        End If

    End Sub

#End Region

#Region " Gestion des controles du formulaire "
    ''' <summary>
    ''' Shows the element panels, grid and information panel only in a grid mode, at height 652, or
    ''' hides them at height 180. Layout is suspended so the changes apply in one pass.
    ''' </summary>
    Private Sub Formulaire_Gestion_Affichage()
        Me.SuspendLayout()

        If Me._blnGestion1Element = True Or Me._blnGestion2Elements = True Then

            If Me._blnGestion2Elements = True Then
                Me.pnl_ComboElementTech1.Visible = True
                Me.pnl_ComboElementTech2.Visible = True
                Me.Height = 652

            ElseIf Me._blnGestion1Element = True Then
                Me.pnl_ComboElementTech1.Visible = True
                Me.pnl_ComboElementTech2.Visible = False
                Me.Height = 652
            End If


            Me.pnl_Grille.Visible = True
            Me.pnl_Information.Visible = True
        Else
            Me.pnl_ComboElementTech1.Visible = False
            Me.pnl_ComboElementTech2.Visible = False
            Me.pnl_Grille.Visible = False
            Me.pnl_Information.Visible = False
            Me.Height = 180
        End If

        Me.Formulaire_Gestion_Controle()

        Me.ResumeLayout(True)
    End Sub


    ''' <summary>
    ''' In visualisation mode, locks the cadences, the grid, the element boxes and the clear button.
    ''' Otherwise it builds a cascade: range 2 opens when cadence 1 is non-zero, range n when range
    ''' n-1 and cadence n-1 are, and cadence n when range n is. Example: cadence 1 = 50, range 2 =
    ''' 100 and cadence 2 blank open range 2 and cadence 2 but keep range 3 locked.
    ''' </summary>
    Private Sub Formulaire_Gestion_Controle()

        If Me._ModeSaisie = eModeSaisie.Visualisation Then

            Me.txt_Cadence_1.ReadOnly = True
            Me.txt_Cadence_2.ReadOnly = True
            Me.txt_Cadence_3.ReadOnly = True
            Me.txt_Cadence_4.ReadOnly = True
            Me.txt_Cadence_5.ReadOnly = True
            Me.txt_Cadence_6.ReadOnly = True
            Me.gri_Reglages.ReadOnly = True

            Me.txt_Element_Technique_1.ReadOnly = True
            Me.txt_Element_Technique_2.ReadOnly = True

            Me.ts_btn_Effacer.Enabled = False

        Else
            If Me.txt_Cadence_1.Value = 0 Then
                Me.txt_Plage_2.ReadOnly = True
            Else
                Me.txt_Plage_2.ReadOnly = False
            End If

            If Me.txt_Plage_2.Value = 0 Then
                Me.txt_Plage_3.ReadOnly = True
                Me.txt_Cadence_2.ReadOnly = True
            Else
                Me.txt_Cadence_2.ReadOnly = False
                If Me.txt_Cadence_2.Value = 0 Then
                    Me.txt_Plage_3.ReadOnly = True
                Else
                    Me.txt_Plage_3.ReadOnly = False
                End If

            End If


            If Me.txt_Plage_3.Value = 0 Then
                Me.txt_Plage_4.ReadOnly = True
                Me.txt_Cadence_3.ReadOnly = True
            Else
                Me.txt_Cadence_3.ReadOnly = False
                If Me.txt_Cadence_3.Value = 0 Then
                    Me.txt_Plage_4.ReadOnly = True
                Else
                    Me.txt_Plage_4.ReadOnly = False
                End If

            End If


            If Me.txt_Plage_4.Value = 0 Then
                Me.txt_Plage_5.ReadOnly = True
                Me.txt_Cadence_4.ReadOnly = True
            Else
                Me.txt_Cadence_4.ReadOnly = False
                If Me.txt_Cadence_4.Value = 0 Then
                    Me.txt_Plage_5.ReadOnly = True
                Else
                    Me.txt_Plage_5.ReadOnly = False
                End If

            End If

            If Me.txt_Plage_5.Value = 0 Then
                Me.txt_Plage_6.ReadOnly = True
                Me.txt_Cadence_5.ReadOnly = True
            Else
                Me.txt_Cadence_5.ReadOnly = False
                If Me.txt_Cadence_5.Value = 0 Then
                    Me.txt_Plage_6.ReadOnly = True
                Else
                    Me.txt_Plage_6.ReadOnly = False
                End If
            End If


            ' Cadence 6 has no following range, so only its own range controls it.
            If Me.txt_Plage_6.Value <> 0 Then
                Me.txt_Cadence_6.ReadOnly = False
            Else
                Me.txt_Cadence_6.ReadOnly = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a message and returns False for the first rule broken: cadence 1 must be non-zero, and
    ''' each range 2 to 6 with a positive threshold needs a non-zero cadence. When every rule holds,
    ''' it saves the cadence manager if it is loaded and valid. FormClosing cancels the close on
    ''' False.
    ''' </summary>
    Private Function formulaire_Valider() As Boolean

        Dim lstr_Err As String
        Dim lstr_Title As String
        Dim ltxt_Cadence As CalreVo.Controls.VSTextBox
        Dim ltxt_Plage As CalreVo.Controls.VSTextBox
        Dim lint_Cpt As Integer

        lstr_Title = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1433", "Contrôle de validation du formulaire")

        If Me.txt_Cadence_1.BoxText.Trim.Length = 0 OrElse Integer.Parse(Me.txt_Cadence_1.BoxText) = 0 Then
            lstr_Err = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1434", "La cadence par défaut doit être saisie")
            MessageBox.Show(Me, lstr_Err, lstr_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' The failing cadence box is coloured salmon; ranges left blank or at zero need no
        ' cadence. Example: range 4 = 250 with cadence 4 blank fails and names cadence 4.
        For lint_Cpt = 2 To 6
            ltxt_Plage = CType(Me.pnl_Cadences.Controls("txt_Plage_" & CType(lint_Cpt, String)), CalreVo.Controls.VSTextBox)
            ltxt_Cadence = CType(Me.pnl_Cadences.Controls("txt_Cadence_" & CType(lint_Cpt, String)), CalreVo.Controls.VSTextBox)
            ltxt_Plage.Validate()
            ltxt_Cadence.Validate()
            If ltxt_Plage.BoxText.Trim.Length > 0 AndAlso Integer.Parse(ltxt_Plage.BoxText) > 0 Then
                If ltxt_Cadence.BoxText.Trim.Length = 0 OrElse Integer.Parse(ltxt_Cadence.BoxText) = 0 Then
                    lstr_Err = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1435", "La cadence %1 doit être saisie", CType(lint_Cpt, String))
                    ltxt_Cadence.BoxBackColor = Color.Salmon
                    MessageBox.Show(Me, lstr_Err, lstr_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If
        Next

        ' Coefficient edits on existing rows change the manager without saving it; this is where
        ' they are written before closing.
        If Me._oclaGestion_Cadences.EstCharger Then
            If Me._oclaGestion_Cadences.Valider Then
                Me._oclaGestion_Cadences.Enregistrer()
            End If
        End If

        Return True
    End Function

#End Region

#Region "Gestion du clavier"

    ''' <summary>
    ''' Escape goes through Close, so the FormClosing validation can still keep the form open.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub


#End Region

#Region " Fonctions privés "

#Region " Fonctions de gestion de la grille "

    ''' <summary>
    ''' Builds an empty table for the current mode; two-element mode also rebuilds _TabCol and
    ''' _TabColLibelle.
    ''' </summary>
    Private Sub f_Contruit_DataTable()

        If Me._blnGestion2Elements Then
            Me.f_Contruit_DataTable_2_Element()
        ElseIf Me._blnGestion1Element Then
            Me.f_Contruit_DataTable_1_Element()
        End If
    End Sub

    ''' <summary>
    ''' Column order must match the grid columns, because rows are copied by ItemArray position.
    ''' </summary>
    Private Sub f_Contruit_DataTable_1_Element()

        Me._dtReglages = New DataTable("Reglages")

        Me._dtReglages.Columns.Add("Code_Element", GetType(System.String))
        Me._dtReglages.Columns.Add("Lib_Element", GetType(System.String))
        Me._dtReglages.Columns.Add("C1", GetType(System.String))

    End Sub

    ''' <summary>
    ''' Adds one string column per element of the second element number, in ORDRE order, and records
    ''' code-to-column and column-to-label. SortedList.Add throws on a duplicate key, so codes must
    ''' be unique within that element number.
    ''' </summary>
    Private Sub f_Contruit_DataTable_2_Element()


        Dim lintIndex As Integer = 1

        Me._dtReglages = New DataTable("Reglages")

        Me._dtReglages.Columns.Add("Code_Element", GetType(System.String))
        Me._dtReglages.Columns.Add("Lib_Element", GetType(System.String))

        Me._TabCol = New SortedList(Of String, String)
        Me._TabColLibelle = New SortedList(Of String, String)

        ' Filter text of the form NUM_ELEMENT_TECHNIQUE = n for DataTable.Select.
        Dim lst_rechercheElement = Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & CType(Me._intNumElementTechnique_2, String)

        For Each ldr_ElementTech As dsElementTechnique0.ELEMENT_TECHNIQUERow In CType(Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(lst_rechercheElement, "ORDRE"),  _
             dsElementTechnique0.ELEMENT_TECHNIQUERow())


            Me._dtReglages.Columns.Add("C" & lintIndex, GetType(System.String))
            Me._dtReglages.Columns("C" & lintIndex).ReadOnly = False

            ' Dictionnaire de correspondance Code <-> Colonne(C1,C2,C3...)
            Me._TabCol.Add(ldr_ElementTech.COD_ELEMENT_TECHNIQUE, "C" & lintIndex)
            Me._TabColLibelle.Add("C" & lintIndex, ldr_ElementTech.LIB_ELEMENT_TECHNIQUE)

            lintIndex += 1
        Next


    End Sub


    Private Sub f_Charger_DataTable()

        If Me._blnGestion2Elements Then
            Me.f_Charger_DataTable_2_Element()
        ElseIf Me._blnGestion1Element Then
            Me.f_Charger_DataTable_1_Element()
        End If

    End Sub

    ''' <summary>
    ''' One row per element of the first element number, in ORDRE order. Coefficients come from
    ''' cadence rows whose first code matches. The decimal is turned into text in the current
    ''' culture and normalised by Controle_Format, so 1,5 under a French culture becomes 1.5. When
    ''' several rows match the last one wins, and a value that fails the format leaves the cell
    ''' empty.
    ''' </summary>
    Private Sub f_Charger_DataTable_1_Element()

        Dim ldr As DataRow
        Dim larr_Cadences() As dsActiviteRessourceCadence0.ACTIVITE_RESSOURCE_CADENCERow
        Dim larr_ElementTech() As dsElementTechnique0.ELEMENT_TECHNIQUERow
        Dim ldr_Cadence As dsActiviteRessourceCadence0.ACTIVITE_RESSOURCE_CADENCERow
        Dim lstrSelect As String
        Dim lstr_Coeff As String

        lstrSelect = Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & CType(Me._intNumElementTechnique_1, String)
        larr_ElementTech = CType(Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(lstrSelect, "ORDRE"), dsElementTechnique0.ELEMENT_TECHNIQUERow())

        ' Charger with the activity and resource codes refreshes Enregistrements, the rows
        ' searched below.
        Me._oclaGestion_Cadences.Charger(Me._strCodeActivite, Me._strCodeRessource)
        larr_Cadences = Me._oclaGestion_Cadences.Enregistrements

        Me._dtReglages.Clear()

        For Each ldr_ElementTech1 As dsElementTechnique0.ELEMENT_TECHNIQUERow In larr_ElementTech

            ldr = Me._dtReglages.NewRow
            ldr.Item("Code_Element") = ldr_ElementTech1.COD_ELEMENT_TECHNIQUE
            ldr.Item("Lib_Element") = ldr_ElementTech1.LIB_ELEMENT_TECHNIQUE

            For Each ldr_Cadence In larr_Cadences
                If ldr_Cadence.COD_ELEMENT_TECHNIQUE_1 = ldr_ElementTech1.COD_ELEMENT_TECHNIQUE Then
                    lstr_Coeff = ldr_Cadence.COEFF_CADENCE

                    If Me.Controle_Format(lstr_Coeff) Then
                        ldr.Item("C1") = lstr_Coeff
                    End If
                End If
            Next


            Me._dtReglages.Rows.Add(ldr)
        Next


    End Sub

    ''' <summary>
    ''' Works like the one-element load but matches both codes. For each second element, a row takes
    ''' the coefficient of the cadence row holding this row's first code and that element's code,
    ''' placed in the column _TabCol names. Example: row A and cadence row (A, X, 0.8) put 0.8 in
    ''' the column mapped to X.
    ''' </summary>
    Private Sub f_Charger_DataTable_2_Element()

        Dim ldr As DataRow
        Dim larr_Cadences() As dsActiviteRessourceCadence0.ACTIVITE_RESSOURCE_CADENCERow
        Dim ldr_Cadence As dsActiviteRessourceCadence0.ACTIVITE_RESSOURCE_CADENCERow
        Dim lstrSelect As String
        Dim lstr_Coeff As String

        lstrSelect = Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & CType(Me._intNumElementTechnique_1, String)
        Dim larr_ElementTech1() As dsElementTechnique0.ELEMENT_TECHNIQUERow = CType(Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(lstrSelect, "ORDRE"), dsElementTechnique0.ELEMENT_TECHNIQUERow())


        lstrSelect = Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & CType(Me._intNumElementTechnique_2, String)
        Dim larr_ElementTech2() As dsElementTechnique0.ELEMENT_TECHNIQUERow = CType(Me._oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(lstrSelect, "ORDRE"), dsElementTechnique0.ELEMENT_TECHNIQUERow())

        Me._oclaGestion_Cadences.Charger(Me._strCodeActivite, Me._strCodeRessource)
        larr_Cadences = Me._oclaGestion_Cadences.Enregistrements

        Me._dtReglages.Clear()

        For Each ldr_ElementTech1 As dsElementTechnique0.ELEMENT_TECHNIQUERow In larr_ElementTech1

            ldr = Me._dtReglages.NewRow
            ldr.Item("Code_Element") = ldr_ElementTech1.COD_ELEMENT_TECHNIQUE
            ldr.Item("Lib_Element") = ldr_ElementTech1.LIB_ELEMENT_TECHNIQUE

            For Each ldr_ElementTech2 As dsElementTechnique0.ELEMENT_TECHNIQUERow In larr_ElementTech2
                For Each ldr_Cadence In larr_Cadences
                    If ldr_Cadence.COD_ELEMENT_TECHNIQUE_1 = ldr_ElementTech1.COD_ELEMENT_TECHNIQUE AndAlso _
                       ldr_Cadence.COD_ELEMENT_TECHNIQUE_2 = ldr_ElementTech2.COD_ELEMENT_TECHNIQUE Then
                        lstr_Coeff = ldr_Cadence.COEFF_CADENCE

                        If Me.Controle_Format(lstr_Coeff) Then

                            ldr.Item(Me._TabCol.Item(ldr_ElementTech2.COD_ELEMENT_TECHNIQUE)) = lstr_Coeff
                        End If
                    End If
                Next
            Next


            Me._dtReglages.Rows.Add(ldr)
        Next


    End Sub

#End Region

#Region " Gestion de l'etat du tableau "

    ''' <summary>
    ''' Deletes the stored coefficients for this activity and resource, then blanks every
    ''' coefficient cell. When p_blnMessage is True the user is asked first; the element pickers
    ''' pass False because they decide themselves whether to ask.
    ''' </summary>
    Private Sub f_Effacer_Tout(Optional ByVal p_blnMessage As Boolean = True)

        Dim lstrMsgTitle As String
        Dim lstrMsg As String
        Dim lrow1 As DataGridViewRow
        Dim lrow2 As DataGridViewRow
        Dim iColumn As Integer


        lstrMsgTitle = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1411", "Confirmation")
        lstrMsg = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1436", "Attention cette action effacera l'ensemble des informations saisies dans la grille.%/%/Etes-vous sûr de vouloir continuer ?")

        If p_blnMessage AndAlso MessageBox.Show(Me, lstrMsg, lstrMsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return

        'Sauvegarde de l'element de saisie en cours
        Me.gri_Reglages.EndEdit()

        If Not Me._oclaGestion_Cadences Is Nothing Then
            ' Supprimer runs only when Charger returns True for this activity and resource.
            If Me._oclaGestion_Cadences.Charger(Me._strCodeActivite, Me._strCodeRessource) Then
                Me._oclaGestion_Cadences.Supprimer()
            End If
        End If

        ' The flag is held while cells are blanked and the current cell reselected, so any grid
        ' handler raised meanwhile returns at once.
        Me._blnInitialisationGrille = True
        If Me._blnGestion2Elements Then
            For Each lrow1 In Me.gri_Reglages.Rows
                ' Two-element rows have coefficient columns from index 2 to the end; one-element
                ' rows use column 2 only.
                For iColumn = 2 To Me.gri_Reglages.ColumnCount - 1
                    lrow1.Cells(iColumn).Value = String.Empty
                Next
            Next
        Else
            For Each lrow2 In Me.gri_Reglages.Rows
                lrow2.Cells(2).Value = String.Empty
            Next
        End If

        If Not (Me.gri_Reglages.CurrentCell Is Nothing) Then
            Me.gri_Reglages.CurrentCell.Selected = True
        End If
        Me._blnInitialisationGrille = False
    End Sub

#End Region

#Region " Gestion des évènements de la grille "

    ''' <summary>
    ''' Rewrites an edited cell in normalised form, for example 2 becomes 2.000; text
    ''' Controle_Format refuses is left as it is.
    ''' </summary>
    Private Sub gri_Reglages_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_Reglages.CellEndEdit

        If Me._blnInitialisationGrille Then Return

        If Not IsDBNull(Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
            Dim lstr_Valeur As String = CType(Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, String)

            If Not lstr_Valeur Is Nothing AndAlso Me.Controle_Format(lstr_Valeur) Then
                Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = lstr_Valeur
            End If
        End If

    End Sub

    ''' <summary>
    ''' In two-element mode the grid's edit mode is EditProgrammatically, so this is what opens the
    ''' editor on each entered cell. EndEdit first closes the previous edit, and BeginEdit(False)
    ''' does not select the cell text.
    ''' </summary>
    Private Sub gri_Reglages_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_Reglages.CellEnter

        If Me._blnInitialisationGrille Then Return

        Me.gri_Reglages.EndEdit()
        Me.gri_Reglages.BeginEdit(False)

    End Sub

    ''' <summary>
    ''' Reapplies the reference highlight after every click.
    ''' </summary>
    Private Sub gri_Reglages_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles gri_Reglages.CellMouseClick
        Me.Formulaire_Positionne_Reference()
    End Sub

    ''' <summary>
    ''' Runs when a cell is left. The row code comes from cell 0 and, in two-element mode, the
    ''' column code from _TabCol. A value Controle_Format accepts is stored at once through
    ''' f_Enregistre_Valeur_Cadence and written back normalised. Anything else turns the cell salmon
    ''' and cancels, keeping focus in the cell. Example: 0,75 is saved as 0.75, while 1,2,3 is
    ''' refused.
    ''' </summary>
    Private Sub gri_Reglages_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles gri_Reglages.CellValidating

        If Me._blnInitialisationGrille Then Return

        Dim lstr_Code_Element_1 As String
        Dim lstr_Code_Element_2 As String = String.Empty

        If Me._blnGestion2Elements Then
            lstr_Code_Element_2 = Me.f_Recupere_Code_ElementTech_2(e.ColumnIndex)
        End If
        lstr_Code_Element_1 = Me.f_Recupere_Code_ElementTech_1(e.RowIndex)

        Dim lstr_Valeur As String = CType(e.FormattedValue, String)

        If Me.Controle_Format(lstr_Valeur) Then
            If Not Me.gri_Reglages.EditingControl Is Nothing Then
                Me.gri_Reglages.EditingControl.BackColor = Color.White
            End If
            Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.White

            ' The value is passed ByRef: when a new row is needed and the decimal cannot be
            ' parsed, for instance a digit string too long for Decimal, it comes back empty and
            ' the cell is cleared.
            Me.f_Enregistre_Valeur_Cadence(lstr_Code_Element_1, lstr_Code_Element_2, lstr_Valeur)
            Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = lstr_Valeur
        Else
            If Not Me.gri_Reglages.EditingControl Is Nothing Then
                Me.gri_Reglages.EditingControl.BackColor = Color.Salmon
            End If
            Me.gri_Reglages.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.Salmon
            Me.gri_Reglages.Refresh()
            e.Cancel = True
        End If

    End Sub

    Private Sub gri_Reglages_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles gri_Reglages.CellValueNeeded

    End Sub

    Private Sub gri_Reglages_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles gri_Reglages.RowHeaderMouseClick

    End Sub

    ''' <summary>
    ''' The row header shows cell 1, which holds the element label because rows are added by
    ''' ItemArray position.
    ''' </summary>
    Private Sub gri_Reglages_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles gri_Reglages.RowsAdded
        Me.gri_Reglages.Rows(e.RowIndex).HeaderCell.Value = Me.gri_Reglages(1, e.RowIndex).Value
    End Sub

#End Region

#Region " Gestion du format des cadences "

    ''' <summary>
    ''' Maps a grid column to a second-element code: grid column k holds table column C(k-1), whose
    ''' code is the _TabCol key with that value. Example: column 3 gives C2, then the code mapped to
    ''' C2. Returns empty while the grid is being built.
    ''' </summary>
    Private Function f_Recupere_Code_ElementTech_2(ByVal p_IndexColonne As Integer) As String
        Dim stcKey As String
        Dim lintpos As Integer
        stcKey = String.Empty

        If Not Me._blnInitialisationGrille Then
            lintpos = Me._TabCol.IndexOfValue("C" & CType(p_IndexColonne - 1, String))
            stcKey = Me._TabCol.Keys(lintpos)
        End If

        Return stcKey
    End Function

    ''' <summary>
    ''' Reads the first-element code from grid cell 0 of the row, where Code_Element lands; returns
    ''' empty while the grid is being built.
    ''' </summary>
    Private Function f_Recupere_Code_ElementTech_1(ByVal p_IndexLigne As Integer) As String
        Dim stcKey As String

        stcKey = String.Empty

        If Not Me._blnInitialisationGrille Then
            stcKey = CType(Me.gri_Reglages(0, p_IndexLigne).Value, String)
        End If

        Return stcKey
    End Function

    ''' <summary>
    ''' Writes one range or cadence box into the activity-resource record, choosing the field from
    ''' the box name and from its Tag, which must parse to the box number. A blank range or extra
    ''' cadence sets its field to null. A blank cadence 1 changes nothing, so the record keeps its
    ''' last cadence. Example: txt_Plage_3 with Tag 3 and text 250 sets QUANTITE_3 to 250.
    ''' </summary>
    Private Function f_Enregistre_Valeur_Plage_Cadence(ByVal p_txt As CalreVo.Controls.VSTextBox)

        Dim lintNum_Cadence As Integer

        lintNum_Cadence = Integer.Parse(p_txt.Tag)
        p_txt.Validate()

        ' Traitement des Plages de quantites
        If p_txt.Name.StartsWith("txt_Plage") Then
            If p_txt.BoxText.Trim.Length = 0 Then
                Select Case lintNum_Cadence
                    Case 2
                        Me._oclaActiviteRessource.Enregistrement.SetQUANTITE_2Null()
                    Case 3
                        Me._oclaActiviteRessource.Enregistrement.SetQUANTITE_3Null()
                    Case 4
                        Me._oclaActiviteRessource.Enregistrement.SetQUANTITE_4Null()
                    Case 5
                        Me._oclaActiviteRessource.Enregistrement.SetQUANTITE_5Null()
                    Case 6
                        Me._oclaActiviteRessource.Enregistrement.SetQUANTITE_6Null()
                    Case Else
                        MsgBox("Internal error : zone quantite non gérée", MsgBoxStyle.Critical, "Internal error")
                End Select
            Else
                ' A non-blank value goes into the field named by the number, for example
                ' QUANTITE_4.
                Me._oclaActiviteRessource.Enregistrement("QUANTITE_" & CType(lintNum_Cadence, String)) = Integer.Parse(p_txt.BoxText)
            End If

            ' Traitement des cadences
        Else
            If p_txt.BoxText.Trim.Length = 0 Then
                Select Case lintNum_Cadence
                    Case 1
                    Case 2
                        Me._oclaActiviteRessource.Enregistrement.SetCADENCE_2Null()
                    Case 3
                        Me._oclaActiviteRessource.Enregistrement.SetCADENCE_3Null()
                    Case 4
                        Me._oclaActiviteRessource.Enregistrement.SetCADENCE_4Null()
                    Case 5
                        Me._oclaActiviteRessource.Enregistrement.SetCADENCE_5Null()
                    Case 6
                        Me._oclaActiviteRessource.Enregistrement.SetCADENCE_6Null()
                    Case Else
                        MsgBox("Internal error : zone cadence non gérée", MsgBoxStyle.Critical, "Internal error")
                End Select
            Else

                If lintNum_Cadence = 1 Then
                    Me._oclaActiviteRessource.Enregistrement.CADENCE = Integer.Parse(p_txt.BoxText)
                Else
                    Me._oclaActiviteRessource.Enregistrement("CADENCE_" & CType(lintNum_Cadence, String)) = Integer.Parse(p_txt.BoxText)
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Stores one coefficient for a pair of element codes. A non-empty value updates every matching
    ''' loaded row, or else adds a row for this activity and resource and saves it when valid. An
    ''' empty value deletes the current row found for the pair. Updated rows are written later, when
    ''' formulaire_Valider or Formulaire_Fermer saves the manager. Returns False for Nothing, or for
    ''' a new row whose value cannot be parsed.
    ''' </summary>
    Private Function f_Enregistre_Valeur_Cadence(ByVal p_strCode1 As String, ByVal p_strCode2 As String, ByRef p_strValeur As String) As Boolean

        Dim lblnTrouve As Boolean
        Dim ldr_Cadence As dsActiviteRessourceCadence0.ACTIVITE_RESSOURCE_CADENCERow
        Dim ldblValeur As Decimal

        lblnTrouve = False

        If p_strValeur Is Nothing Then Return False

        ' In one-element mode the second number is forced to 0 in the form field itself, the same
        ' 0 given to new rows, so lookups and inserts agree.
        If Not Me._blnGestion2Elements Then
            Me._intNumElementTechnique_2 = 0
        End If

        If p_strValeur.Trim.Length > 0 Then
            ' After the keyed load, rows are still checked on both numbers and both codes.
            If (Me._oclaGestion_Cadences.Charger(p_strCode1, Me._intNumElementTechnique_1, p_strCode2, Me._intNumElementTechnique_2)) Then
                For Each ldr_Cadence In Me._oclaGestion_Cadences.Enregistrements
                    If ldr_Cadence.NUM_ELEMENT_TECHNIQUE_1 = Me._intNumElementTechnique_1 AndAlso _
                       ldr_Cadence.NUM_ELEMENT_TECHNIQUE_2 = Me._intNumElementTechnique_2 AndAlso _
                       ldr_Cadence.COD_ELEMENT_TECHNIQUE_1 = p_strCode1 AndAlso _
                       ldr_Cadence.COD_ELEMENT_TECHNIQUE_2 = p_strCode2 Then
                        lblnTrouve = True
                        ' Parsing uses the invariant culture, matching the dot separator
                        ' Controle_Format produces; an existing row whose value cannot be parsed
                        ' gets 0.
                        If Decimal.TryParse(p_strValeur, Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, ldblValeur) Then
                            ldr_Cadence.COEFF_CADENCE = ldblValeur
                        Else
                            ldr_Cadence.COEFF_CADENCE = 0D
                        End If

                    End If
                Next
            End If

            If Not lblnTrouve Then
                Me._oclaGestion_Cadences.Ajouter(Me._strCodeActivite, Me._strCodeRessource)
                Me._oclaGestion_Cadences.Enregistrement.NUM_ELEMENT_TECHNIQUE_1 = Me._intNumElementTechnique_1
                Me._oclaGestion_Cadences.Enregistrement.COD_ELEMENT_TECHNIQUE_1 = p_strCode1

                If Me._blnGestion2Elements Then
                    Me._oclaGestion_Cadences.Enregistrement.NUM_ELEMENT_TECHNIQUE_2 = Me._intNumElementTechnique_2
                    Me._oclaGestion_Cadences.Enregistrement.COD_ELEMENT_TECHNIQUE_2 = p_strCode2
                Else
                    Me._oclaGestion_Cadences.Enregistrement.NUM_ELEMENT_TECHNIQUE_2 = 0
                    Me._oclaGestion_Cadences.Enregistrement.COD_ELEMENT_TECHNIQUE_2 = String.Empty
                End If

                If Decimal.TryParse(p_strValeur, Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, ldblValeur) Then
                    Me._oclaGestion_Cadences.Enregistrement.COEFF_CADENCE = ldblValeur

                    If Me._oclaGestion_Cadences.Valider Then
                        Me._oclaGestion_Cadences.Enregistrer()
                    End If
                Else
                    p_strValeur = String.Empty
                    Return False
                End If
            End If

        Else
            ' Blank input removes the row found for the pair and then unloads the manager.
            If (Me._oclaGestion_Cadences.Charger(p_strCode1, Me._intNumElementTechnique_1, p_strCode2, Me._intNumElementTechnique_2)) Then
                Me._oclaGestion_Cadences.SupprimerCourant()
                Me._oclaGestion_Cadences.Decharger()
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Accepts blank input, or digits with at most one comma or dot and surrounding spaces, and
    ''' rewrites the ByRef value in invariant form with a dot. Examples: 12 becomes 12.000, 1,5
    ''' becomes 1.5 and ,5 becomes 0.5; a lone separator, letters or two separators return False.
    ''' Nothing or blank returns True unchanged, which the grid handlers treat as clearing the
    ''' coefficient.
    ''' </summary>
    Private Function Controle_Format(ByRef p_strValeur As String) As Boolean

        Dim lre_Match As System.Text.RegularExpressions.Match

        Dim lregex As New System.Text.RegularExpressions.Regex("^[\s]*(?:([0-9]*)[,\.]?([0-9]*))[\s]*$")

        'Controle si chaine vide
        If p_strValeur Is Nothing Then
            Return True

        ElseIf p_strValeur.Trim.Length = 0 Then
            Return True

        End If

        'Controle si le format décimal est correct
        lre_Match = lregex.Match(p_strValeur.Trim)

        ' A successful match has one capture and a failed one has none.
        If lre_Match.Captures.Count > 0 Then
            If lre_Match.Groups.Item(1).Value.Trim.Length > 0 Then
                p_strValeur = lre_Match.Groups.Item(1).Value.Trim

                If lre_Match.Groups.Item(2).Value.Trim.Length > 0 Then
                    p_strValeur = p_strValeur & System.Globalization.CultureInfo.InvariantCulture.NumberFormat.CurrencyDecimalSeparator & lre_Match.Groups.Item(2).Value.Trim
                Else
                    p_strValeur = p_strValeur & System.Globalization.CultureInfo.InvariantCulture.NumberFormat.CurrencyDecimalSeparator & "000"

                End If

            ElseIf lre_Match.Groups.Item(2).Value.Trim.Length > 0 Then
                p_strValeur = "0" & System.Globalization.CultureInfo.InvariantCulture.NumberFormat.CurrencyDecimalSeparator & lre_Match.Groups.Item(2).Value.Trim
            Else
                Return False
            End If

        Else
            Return False
        End If

        Return True


    End Function

    ''' <summary>
    ''' Closing is refused while formulaire_Valider fails. Otherwise the cadence manager is reloaded
    ''' for this activity and resource and purged. This handler needs _oclaGestion_Cadences, so
    ''' Formulaire_Fermer must not have run yet.
    ''' </summary>
    Private Sub frmSaisieReglage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Fermeture du formulaire : Controle s'il est possible de fermer


        If Not Me.formulaire_Valider Then
            e.Cancel = True
        Else
            If Me._oclaGestion_Cadences.Charger(Me._strCodeActivite, Me._strCodeRessource) Then
                Me._oclaGestion_Cadences.Purge()
            End If
        End If

    End Sub


#End Region

#End Region

#Region " Gestion des clics "
    ''' <summary>
    ''' Goes through Close so the FormClosing validation applies.
    ''' </summary>
    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Close()
    End Sub


#End Region

    ''' <summary>
    ''' Puts empty and null cells first. When both values are set, Handled stays false and the
    ''' grid's default comparison applies.
    ''' </summary>
    Private Sub gri_Reglages_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles gri_Reglages.SortCompare
        If (e.CellValue1 Is Nothing) Or (IsDBNull(e.CellValue1)) Then
            If (e.CellValue2 Is Nothing) Or (IsDBNull(e.CellValue2)) Then
                e.SortResult = 0
                e.Handled = True
            Else
                e.SortResult = -1
                e.Handled = True
            End If
        Else
            If (e.CellValue2 Is Nothing) Or (IsDBNull(e.CellValue2)) Then
                e.SortResult = 1
                e.Handled = True
            End If
        End If
    End Sub


#Region " Fonctions de gestion des plages "

    ''' <summary>
    ''' After a range box is validated, a 0 is cleared to blank and the lock cascade is reapplied.
    ''' If focus has already gone to the grid, or to the close button when the grid is hidden, it is
    ''' brought back to the next box of the panel when that box is editable. The value is then
    ''' written to the record unless the box is locked.
    ''' </summary>
    Private Sub txt_Plage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Plage_6.Validated, txt_Plage_5.Validated, txt_Plage_4.Validated, _
                                                                                                  txt_Plage_3.Validated, txt_Plage_2.Validated

        Dim ltxt_Sender As CalreVo.Controls.VSTextBox

        ltxt_Sender = DirectCast(sender, CalreVo.Controls.VSTextBox)

        ' Zero is shown as blank, so 0 and empty both mean the range is not set.
        If ltxt_Sender.BoxText.Trim.Length > 0 AndAlso CType(ltxt_Sender.BoxText, Integer) = 0 Then
            ltxt_Sender.BoxText = String.Empty
        End If

        Me.Formulaire_Gestion_Controle()

        'Passage à la ligne suivante dans le cas ou le focus provient de la grille
        If (Me.ActiveControl Is Me.gri_Reglages And Me.gri_Reglages.Visible) OrElse _
           (Not Me.gri_Reglages.Visible And Me.ActiveControl Is Me.btn_Fermer) Then
            If Not (Me.pnl_Cadences.GetNextControl(sender, True) Is Nothing) AndAlso _
                Not DirectCast(Me.pnl_Cadences.GetNextControl(sender, True), CalreVo.Controls.VSTextBox).ReadOnly Then
                Me.pnl_Cadences.GetNextControl(sender, True).Focus()
            End If
        End If


        If Not ltxt_Sender.ReadOnly Then
            Me.f_Enregistre_Valeur_Plage_Cadence(ltxt_Sender)
        End If

    End Sub
#End Region

#Region " Fonctions de gestion des cadences "
    ''' <summary>
    ''' Same sequence as for ranges. A 0 becomes blank, the salmon mark of a refused entry is
    ''' cleared, the cascade is reapplied, focus may be pulled back into the panel, and the value
    ''' goes into CADENCE or CADENCE_n.
    ''' </summary>
    Private Sub txt_Cadence_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cadence_6.Validated, txt_Cadence_5.Validated, txt_Cadence_4.Validated, _
                                                                                                    txt_Cadence_3.Validated, txt_Cadence_2.Validated, txt_Cadence_1.Validated

        Dim ltxt_Sender As CalreVo.Controls.VSTextBox


        ltxt_Sender = DirectCast(sender, CalreVo.Controls.VSTextBox)

        If ltxt_Sender.BoxText.Trim.Length > 0 AndAlso Integer.Parse(ltxt_Sender.BoxText) = 0 Then
            ltxt_Sender.BoxText = String.Empty
        End If

        ltxt_Sender.BoxBackColor = Color.White
        Me.Formulaire_Gestion_Controle()

        'Passage à la ligne suivante dans le cas ou le focus provient de la grille
        If (Me.ActiveControl Is Me.gri_Reglages And Me.gri_Reglages.Visible) OrElse _
           (Not Me.gri_Reglages.Visible And Me.ActiveControl Is Me.btn_Fermer) Then
            If Not (Me.pnl_Cadences.GetNextControl(sender, True) Is Nothing) AndAlso _
                Not DirectCast(Me.pnl_Cadences.GetNextControl(sender, True), CalreVo.Controls.VSTextBox).ReadOnly Then
                Me.pnl_Cadences.GetNextControl(sender, True).Focus()

            End If
        End If

        If Not ltxt_Sender.ReadOnly Then
            Me.f_Enregistre_Valeur_Plage_Cadence(ltxt_Sender)
        End If

    End Sub

    ''' <summary>
    ''' Refuses to leave a cadence blank while the next box in the panel's tab order has text, so no
    ''' gap sits before a later value; otherwise it clears the mark and reapplies the cascade.
    ''' </summary>
    Private Sub txt_Cadence_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) _
      Handles txt_Cadence_6.ValidatingValue, txt_Cadence_5.ValidatingValue, txt_Cadence_4.ValidatingValue, _
             txt_Cadence_3.ValidatingValue, txt_Cadence_2.ValidatingValue, txt_Cadence_1.ValidatingValue

        Dim ltxt_Sender As CalreVo.Controls.VSTextBox
        Dim ltxt_Next As CalreVo.Controls.VSTextBox

        ' Verification que la cadence suivante n'est pas à 0

        ltxt_Sender = DirectCast(sender, CalreVo.Controls.VSTextBox)
        ltxt_Next = CType(Me.pnl_Cadences.GetNextControl(sender, True), CalreVo.Controls.VSTextBox)

        If ltxt_Sender.Text.Trim.Length = 0 AndAlso Not ltxt_Next Is Nothing AndAlso ltxt_Next.BoxText.Trim.Length > 0 Then
            e.Cancel = True

            ltxt_Sender.BoxBackColor = Color.Salmon
        Else
            ltxt_Sender.BoxBackColor = Color.White
            Me.Formulaire_Gestion_Controle()
        End If

    End Sub


    ''' <summary>
    ''' Three checks in order, each cancelling and marking the box. First, when a next box exists,
    ''' text that is not an integer is refused. Second, a blank or 0 range is refused while the next
    ''' box holds a positive value. Third, a non-zero range must be strictly above the previous
    ''' range. Example: range 2 = 100 refuses 80 or 100 in range 3 and accepts 101.
    ''' </summary>
    Private Sub txt_Plage_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) _
      Handles txt_Plage_6.ValidatingValue, txt_Plage_5.ValidatingValue, txt_Plage_4.ValidatingValue, _
             txt_Plage_3.ValidatingValue, txt_Plage_2.ValidatingValue, txt_Plage_1.ValidatingValue

        Dim ltxt_Sender As CalreVo.Controls.VSTextBox
        Dim ltxt_Next As CalreVo.Controls.VSTextBox
        Dim lint_Valeur As Integer

        ' Verification que la cadence suivante n'est pas à 0

        ltxt_Sender = DirectCast(sender, CalreVo.Controls.VSTextBox)
        lint_Valeur = 0
        ltxt_Next = CType(Me.pnl_Cadences.GetNextControl(sender, True), CalreVo.Controls.VSTextBox)

        If ltxt_Sender.Text.Trim.Length > 0 AndAlso Not ltxt_Next Is Nothing AndAlso Not Integer.TryParse(ltxt_Sender.Text, lint_Valeur) Then
            e.Cancel = True
            ltxt_Sender.BoxBackColor = Color.LightSalmon

            Exit Sub
        End If

        If ltxt_Sender.Text.Trim.Length = 0 OrElse CType(ltxt_Sender.Text, Integer) = 0 Then
            If ltxt_Next.BoxText.Trim.Length > 0 AndAlso CType(ltxt_Next.BoxText, Integer) > 0 Then
                e.Cancel = True
                ltxt_Sender.BoxBackColor = Color.LightSalmon

                Exit Sub
            End If
        End If

        If ltxt_Sender.Text.Trim.Length <> 0 AndAlso CType(ltxt_Sender.Text, Integer) <> 0 AndAlso Not f_Controle_Valeur_Plage_Precedente(ltxt_Sender) Then
            e.Cancel = True
            ltxt_Sender.BoxBackColor = Color.LightSalmon
        Else
            ltxt_Sender.BoxBackColor = Color.White
        End If

        Me.Formulaire_Gestion_Controle()
    End Sub

    ''' <summary>
    ''' Looks up txt_Plage_(n-1) from the Tag number; when that box is not in pnl_Cadences the check
    ''' passes.
    ''' </summary>
    Private Function f_Controle_Valeur_Plage_Precedente(ByVal p_txt As CalreVo.Controls.VSTextBox) As Boolean
        Dim lint_Num_Plage As Integer
        Dim lstr_Ref_Control As String
        Dim ltxt_Plage_Precedente As CalreVo.Controls.VSTextBox


        lint_Num_Plage = p_txt.Tag
        lstr_Ref_Control = "txt_Plage_" & CType(lint_Num_Plage - 1, String)

        ltxt_Plage_Precedente = CType(Me.pnl_Cadences.Controls(lstr_Ref_Control), CalreVo.Controls.VSTextBox)

        If Not ltxt_Plage_Precedente Is Nothing Then
            If CType(ltxt_Plage_Precedente.BoxText, Integer) >= CType(p_txt.Text, Integer) Then
                ' Erreur la valeur en cours n'est pas derniere la precedente
                Return False
            End If
        End If

        Return True

    End Function

#End Region

    ''' <summary>
    ''' Opens the element picker for the first element over the resource's active elements, and
    ''' rebuilds the grid for a new choice. The grid resets without asking when it is empty, or when
    ''' the second element is -1 in two-element mode. Otherwise a different choice must be confirmed
    ''' by the user. Stored coefficients are deleted before the numbers change.
    ''' </summary>
    Private Sub txt_Element_Technique_1_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Element_Technique_1.RightButtonClick
        Dim lfrmPickerCodeLib As frmPickerCodeLib
        Dim lds_ListeCodes As New dsConfigElementTechnique0

        ' Création de la boite de dialogue
        lfrmPickerCodeLib = New frmPickerCodeLib(Me._oBag)
        ' In visualisation mode the picker is created and disposed without being shown.
        If Me._ModeSaisie = eModeSaisie.Visualisation Then
            lfrmPickerCodeLib.Dispose()
            Exit Sub
        End If

        With lfrmPickerCodeLib
            'Récupération de la liste des postes de charge affiliés à la machine

            For Each ldr_ElementTech As dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow In Me._oclaRessource.Elements_Techniques_Actifs
                ' Rows are copied into a separate dataset, so the picker works on its own list.
                lds_ListeCodes.CONFIG_ELEMENT_TECHNIQUE.LoadDataRow(ldr_ElementTech.ItemArray, True)
            Next

            .ds_ListeCodes = lds_ListeCodes

            .Nom_DataTable = Me._oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.TableName

            .Nom_Colonne_Code = Me._oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName
            .Nom_Colonne_Libelle = Me._oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.LABEL_ELEMENT_TECHNIQUEColumn.ColumnName
            .Largeur_Colonne_Code = 60
            .FiltreGrille = ""
            .Options_Visible = False
            .Titre = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1437", "Sélection d'un élément technique")
            .SelectionMultiplePermise = False


            Dim lrec_Position As Rectangle
            lrec_Position = Me.txt_Element_Technique_1.RectangleToScreen(Me.txt_Element_Technique_1.ClientRectangle)
            ' Opens the picker with its left edge 16 pixels inside the right end of the box.
            lrec_Position.X = lrec_Position.X + (Me.txt_Element_Technique_1.Width - 16)
            lfrmPickerCodeLib.Location = lrec_Position.Location

            ' Chargement du code machine initial
            lfrmPickerCodeLib.Code_Initial = Me._intNumElementTechnique_1

            'configurer le picker
            .Formulaire_Configurer()

            ' Ouverture de la boite de dialogue
            If .ShowDialog = Windows.Forms.DialogResult.OK Then

                Dim lstr_msg As String
                Dim lstr_Title As String

                lstr_msg = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1438", "La modification de l'élément technique va provoquer la réinitialisation du tableau.%/%/Etes-vous sûr de vouloir continuer ?")
                lstr_Title = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1411", "Confirmation")


                If Me.GrilleVide OrElse (Me._blnGestion2Elements And Me._intNumElementTechnique_2 = -1) OrElse _
                   (CType(lfrmPickerCodeLib._Code_Choisi(0), Integer) <> Me._intNumElementTechnique_1 AndAlso _
                    MessageBox.Show(Me, lstr_msg, lstr_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes) Then

                    Me.f_Effacer_Tout(False)

                    If Me._blnGestion2Elements Then
                        ' Choosing the element already used as second swaps them: the second takes
                        ' the old first number and label, so the two stay distinct.
                        If Integer.Parse(lfrmPickerCodeLib._Code_Choisi(0)) = Me._intNumElementTechnique_2 Then
                            Me._intNumElementTechnique_2 = Me._intNumElementTechnique_1
                            Me.txt_Element_Technique_2.BoxText = Me.txt_Element_Technique_1.BoxText
                        End If
                    End If

                    Me._intNumElementTechnique_1 = CType(lfrmPickerCodeLib._Code_Choisi(0), Integer)
                    Me.txt_Element_Technique_1.BoxText = lfrmPickerCodeLib._Libelle_Choisi(0)
                    Me.Select(True, True)
                    ' The record follows the new numbers, with a -1 second number stored as 0.
                    Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1 = Me._intNumElementTechnique_1
                    Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2 = IIf(Me._intNumElementTechnique_2 = -1, 0, Me._intNumElementTechnique_2)

                    ' Table, columns and rows are rebuilt for the new element numbers.
                    Me.Formulaire_Initialiser_Grille()
                    Me.Formulaire_Charger_Grille()
                Else
                    Me.txt_Element_Technique_1.Focus()
                End If

            Else
                Me.txt_Element_Technique_1.Focus()
            End If
        End With

        lfrmPickerCodeLib.Dispose()
        lfrmPickerCodeLib = Nothing
    End Sub

    ''' <summary>
    ''' Mirror of the first picker for the second element. The grid resets without asking when it is
    ''' empty or the second number is -1, and choosing the current first element swaps the two.
    ''' </summary>
    Private Sub txt_Element_Technique_2_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Element_Technique_2.RightButtonClick
        Dim lfrmPickerCodeLib As frmPickerCodeLib
        Dim lds_ListeCodes As New dsConfigElementTechnique0

        ' Création de la boite de dialogue
        lfrmPickerCodeLib = New frmPickerCodeLib(Me._oBag)
        If Me._ModeSaisie = eModeSaisie.Visualisation Then
            lfrmPickerCodeLib.Dispose()
            Exit Sub
        End If

        With lfrmPickerCodeLib
            'Récupération de la liste des postes de charge affiliés à la machine

            For Each ldr_ElementTech As dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow In Me._oclaRessource.Elements_Techniques_Actifs
                lds_ListeCodes.CONFIG_ELEMENT_TECHNIQUE.LoadDataRow(ldr_ElementTech.ItemArray, True)
            Next

            .ds_ListeCodes = lds_ListeCodes

            .Nom_DataTable = Me._oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.TableName

            .Nom_Colonne_Code = Me._oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName
            .Nom_Colonne_Libelle = Me._oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.LABEL_ELEMENT_TECHNIQUEColumn.ColumnName
            .Largeur_Colonne_Code = 60
            .FiltreGrille = ""
            .Titre = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1437", "Sélection d'un élément technique")
            .Options_Visible = False
            .SelectionMultiplePermise = False

            Dim lrec_Position As Rectangle
            lrec_Position = Me.txt_Element_Technique_2.RectangleToScreen(Me.txt_Element_Technique_2.ClientRectangle)
            lrec_Position.X = lrec_Position.X + (Me.txt_Element_Technique_2.Width - 16)
            lfrmPickerCodeLib.Location = lrec_Position.Location

            ' Chargement du code machine initial
            lfrmPickerCodeLib.Code_Initial = Me._intNumElementTechnique_2

            'configurer le picker
            .Formulaire_Configurer()

            ' Ouverture de la boite de dialogue
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim lstr_msg As String
                Dim lstr_Title As String

                lstr_msg = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1438", "La modification de l'élément technique va provoquer la réinitialisation du tableau.%/%/Etes-vous sûr de vouloir continuer ?")
                lstr_Title = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1411", "Confirmation")

                If Me.GrilleVide OrElse Me._intNumElementTechnique_2 = -1 OrElse _
                   (CType(lfrmPickerCodeLib._Code_Choisi(0), Integer) <> Me._intNumElementTechnique_2 AndAlso _
                    MessageBox.Show(Me, lstr_msg, lstr_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes) Then

                    Me.f_Effacer_Tout(False)

                    If Integer.Parse(lfrmPickerCodeLib._Code_Choisi(0)) = Me._intNumElementTechnique_1 Then
                        Me._intNumElementTechnique_1 = Me._intNumElementTechnique_2
                        Me.txt_Element_Technique_1.BoxText = Me.txt_Element_Technique_2.BoxText
                    End If

                    Me._intNumElementTechnique_2 = CType(lfrmPickerCodeLib._Code_Choisi(0), Integer)
                    Me.txt_Element_Technique_2.BoxText = lfrmPickerCodeLib._Libelle_Choisi(0)
                    Me.Select(True, True)
                    Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1 = Me._intNumElementTechnique_1
                    Me._oclaActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2 = IIf(Me._intNumElementTechnique_2 = -1, 0, Me._intNumElementTechnique_2)


                    Me.Formulaire_Initialiser_Grille()
                    Me.Formulaire_Charger_Grille()
                End If

            Else
                Me.txt_Element_Technique_2.Focus()
            End If
        End With

        lfrmPickerCodeLib.Dispose()
        lfrmPickerCodeLib = Nothing
    End Sub


    Private Sub ts_btn_Effacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_Effacer.Click
        Me.f_Effacer_Tout(True)
    End Sub

    ''' <summary>
    ''' True when every coefficient cell, from column 2 on, is blank once trimmed; the pickers use
    ''' it to reset without asking.
    ''' </summary>
    Private Function GrilleVide() As Boolean

        Dim lrow1 As DataGridViewRow
        Dim lrwj As Integer

        For Each lrow1 In Me.gri_Reglages.Rows
            For lrwj = 2 To Me.gri_Reglages.Columns.Count - 1
                If lrow1.Cells(lrwj).Value.ToString.Trim.Length > 0 Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Formulaire_Positionne_Reference()
        Formulaire_Positionne_Quantite_Reference()
    End Sub
End Class
