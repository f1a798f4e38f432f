' Resource picker dialog that shows resources in a tree, grouped either by resource group or by
' the families of one activity, and returns the chosen code and label through the Code_Choisi and
' Libelle_Choisi arrays. The caller builds it with a bag and a planning object, sets properties,
' may add radio options, labels and code/label filter controls to pnl_Options, then calls
' Formulaire_Configurer and ShowDialog. The tree is filled only by Codes_Filtrer_Liste, which the
' caller can run and which also runs when an option is clicked or a filter control changes. In
' multiple-selection mode the choice is also written into the linked _TextBox as a ";"-joined
' list, limited to 256 characters.
Imports System.Windows.Forms

Imports DirectPlanning.AppLayer
Imports DirectPlanning.DALLayer
Imports CalreVo.Kernel

Imports CalreVo.Controls

Public Class frmPickerRessource
    Implements CalreVo.Controls.IfrmPickerCodeLib

#Region "Déclaration des variables"

#Region "V - Privé"

    ''' <summary>
    ''' DataSet exposed through ds_ListeCodes; the tree-filling code reads from _oPlanning instead.
    ''' </summary>
    Private _ds_ListeCodes As DataSet

    Private _Nom_DataTable As String = ""
    Private _FiltreGrille As String = ""
    ''' <summary>
    ''' Chooses the button captions, the visibility of btn_Ajouter, and whether validation writes
    ''' into _TextBox.
    ''' </summary>
    Private _SelectionMultiplePermise As Boolean = False
    ''' <summary>
    ''' When True, Codes_Remplir_FilterTextBox writes the labels into the text box instead of the
    ''' codes.
    ''' </summary>
    Private _SelectionLibelle As Boolean = False

    Private _Titre_Colonne_Code As String = ""
    Private _Titre_Colonne_Libelle As String = ""

    Private _Nom_Colonne_Code As String = ""
    Private _Nom_Colonne_Libelle As String = ""

    Private _Largeur_Colonne_Code As Integer = 70

#End Region

#Region "V - Public"
    ''' <summary>
    ''' Text box that receives the ";"-joined selection in multiple mode; when Nothing, filling it
    ''' is skipped and counts as success.
    ''' </summary>
    Public _TextBox As CalreVo.Controls.VSTextBox

    ''' <summary>
    ''' Parallel result arrays: index i of _Code_Choisi and _Libelle_Choisi describe the same pick,
    ''' and both are empty (upper bound -1) when nothing valid is chosen.
    ''' </summary>
    Public _Code_Choisi() As String
    Public _Libelle_Choisi() As String

    ''' <summary>
    ''' Once btn_Ajouter sets this to True, nothing shown resets it, so later fills of _TextBox
    ''' append rather than replace.
    ''' </summary>
    Public _Ajouter As Boolean = False
#End Region

    Private _oBag As claBag
    Private _oPlanning As ClaAppPlanning

    Private dv_ListeCodes As DataView

    Private _FormulaireCharge As Boolean = False

    Private _ToolTip As ToolTip = New ToolTip()

    ''' <summary>
    ''' Resource code that gets its node preselected when the tree is filled; it is compared by
    ''' exact string equality.
    ''' </summary>
    Private _strCodeInitial As String
    ''' <summary>
    ''' Stays at -1 until Ajoute_Option adds a checked option or the user clicks an option.
    ''' </summary>
    Private _intOptionCourante As Integer
    ''' <summary>
    ''' Set by any Ajoute_* call that adds an option or a filter; while False, Codes_Filtrer_Liste
    ''' skips the panel scan and shows the machine tree.
    ''' </summary>
    Private _blnGestionFiltreSupplementaire As Boolean
    ''' <summary>
    ''' Keyed by the option code that is also stored in the radio button's Tag, which lets
    ''' Codes_Filtrer_Liste find the filter of the checked button.
    ''' </summary>
    Private _tabFiltreOption As SortedList(Of Integer, sOptionFiltre) = New SortedList(Of Integer, sOptionFiltre)
    Private _intNbColonneSupplementaires As Integer
    Private _blnAjoutAutoriser As Boolean
#End Region

#Region "Structure"

    ''' <summary>
    ''' Filter data stored for each radio option; Codes_Filtrer_Liste reads Fitre and RelationLier.
    ''' </summary>
    Private Structure sOptionFiltre
        Dim Fitre As String
        Dim RelationLier As String
        Dim ColonneLier As String
        Dim FiltreLier As String
    End Structure

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Leaves _oBag and _oPlanning as Nothing, while Formulaire_Localiser and both tree fillers
    ''' dereference them.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    ''' <summary>
    ''' Constructeur après passage des 
    ''' </summary>
    ''' <param name="p_oBag"></param>
    ''' <param name="p_oPlanning"></param>
    ''' <remarks></remarks>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        ' Cet appel est requis par le concepteur.
        _oBag = p_oBag
        ' Both references are stored before InitializeComponent, so the bag and the planning
        ' object are in place before any later call that needs them.
        _oPlanning = p_oPlanning
        InitializeComponent()

        ' Tooltip timings in milliseconds: visible for 2 s, appears after 1 s, and 0.5 s between
        ' tooltips.
        _ToolTip.AutoPopDelay = 2000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500

        _ToolTip.ShowAlways = True

        _strCodeInitial = String.Empty

        ' -1 means that no option is selected yet.
        _intOptionCourante = -1
        _intNbColonneSupplementaires = 0
        _blnAjoutAutoriser = False
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#End Region

    ''' <summary>
    ''' Code of the last option checked at creation or clicked, read from the radio button's Tag.
    ''' </summary>
    Public ReadOnly Property Option_Courante As Integer
        Get
            Return _intOptionCourante
        End Get
    End Property

#Region "Evénement du Formulaire"
    ''' <summary>
    ''' Pulls the form back inside the primary screen's working area at its right and bottom edges,
    ''' for example a 300-pixel-wide form at Left 1800 on a 1920-pixel-wide area moves to Left 1620.
    ''' </summary>
    Private Sub frmPickerCodeLib_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Me.Left + Me.Width > Screen.PrimaryScreen.WorkingArea.Width Then
            Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        End If

        If Me.Top + Me.Height > Screen.PrimaryScreen.WorkingArea.Height Then
            Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        End If

    End Sub
#End Region

#Region "Formulaire"

    ''' <summary>
    ''' Affiche le formulaire dans une certaine position à l'écran
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Formulaire_Configurer() Implements CalreVo.Controls.IfrmPickerCodeLib.Formulaire_Configurer
        ' Runs first so that column titles the caller already set are kept and only empty ones get
        ' localized defaults, and the button captions follow SelectionMultiplePermise, which must
        ' therefore be set before this call.
        Formulaire_Localiser()
        Selection_LigneInitial()
        btn_Ajouter.Visible = _SelectionMultiplePermise
        'Initialiser le tableau de code et de libellé
        ReDim _Code_Choisi(-1)
        ' Empty arrays make a dialog closed without a choice read as no selection;
        ' Codes_Remplir_FilterTextBox also reads these arrays.
        ReDim _Libelle_Choisi(-1)

    End Sub

    ''' <summary>
    ''' Applique le multi-langue au formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()

        ' Each GetText call passes the resource set, a text key and the French text together.
        Me.Text = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#2490", "Recherche d'un code")

        If _Titre_Colonne_Code.Length = 0 Then
            _Titre_Colonne_Code = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#2292", "Code")
        End If

        If _Titre_Colonne_Libelle.Length = 0 Then
            _Titre_Colonne_Libelle = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#2491", "Libellé")
        End If


        btn_Ajouter.Text = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#2828", "Ajouter à la sélection")

        ' Multiple mode changes the captions because OK ends a run of additions and Annuler only
        ' closes the form.
        If _SelectionMultiplePermise Then
            btn_OK.Text = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#2829", "Finir la sélection")
            btn_Annuler.Text = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#0684", "Fermer")
        Else
            btn_OK.Text = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#1026", "OK")
            btn_Annuler.Text = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#0681", "Annuler")
        End If

        lbl_Vide.Text = _oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#2794", "Aucun élément trouvé")

    End Sub

#End Region


#Region "Traitement Grille des Codes"

    ''' <summary>
    ''' Escape gives Abort, the same result as btn_Annuler, so a caller tells cancellation apart
    ''' from OK by testing for Abort.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Abort
        End If
    End Sub

    Private Sub Codes_InitGrille()

    End Sub

    Private Sub Codes_ChargerListe()

    End Sub

    Private Sub Codes_SelectLigneActuelle()

    End Sub

    Private Sub Codes_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

    End Sub

    ''' <summary>
    ''' Goes through btn_OK_Click so the grid double-click follows the same validation path as the
    ''' OK button.
    ''' </summary>
    Private Sub gri_ListeCodes_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs)
        btn_OK_Click(sender, New System.EventArgs())
    End Sub

    Private Sub gri_ListeCodes_LeftClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs)

    End Sub

    ''' <summary>
    ''' Enter validates like the OK button.
    ''' </summary>
    Private Sub gri_ListeCodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            btn_OK_Click(sender, New System.EventArgs())
        End If
    End Sub

#End Region

#Region "Actions clavier et souris sur la grille"

    ''' <summary>
    ''' Any filter change in grf_ListeCodes rebuilds the tree through the same path as the option
    ''' and filter controls.
    ''' </summary>
    Private Sub grf_ListeCodes_FilterChanged() Handles grf_ListeCodes.FilterChanged
        Codes_Filtrer_Liste()
    End Sub

#End Region

#Region "Exécuter la recherche"

    ''' <summary>
    ''' Scans pnl_Options in its Controls order, builds a condition string from the filter controls
    ''' and the checked radio button, and then chooses which tree to build from the checked option's
    ''' code.
    ''' </summary>
    Public Sub Codes_Filtrer_Liste() Implements CalreVo.Controls.IfrmPickerCodeLib.Codes_Filtrer_Liste

        Dim strFiltreSupplementaire As String = String.Empty
        Dim blnRelationLier As Boolean = False
        ' Stays 0 when options are not in use or none is checked, which leads to the machine tree.
        Dim intOptionChoisit As Integer = 0


        If _blnGestionFiltreSupplementaire Then
            For Each ctlCouranf As Control In pnl_Options.Controls
                ' The exact-type test with GetType() Is leaves out subclasses of
                ' ctlFiltreCodeLibelle and of RadioButton.
                If ctlCouranf.GetType() Is GetType(DirectPlanning.WinLayer.ctlFiltreCodeLibelle) Then
                    If CType(ctlCouranf, DirectPlanning.WinLayer.ctlFiltreCodeLibelle).Filtre.Trim().Length > 0 Then
                        If strFiltreSupplementaire.Trim().Length > 0 Then
                            strFiltreSupplementaire &= " AND "
                        End If
                        ' Non-empty filters are wrapped in parentheses and joined with AND, for
                        ' example "A" and "B" give " (A)  AND  (B) ".
                        strFiltreSupplementaire &= " (" & CType(ctlCouranf, DirectPlanning.WinLayer.ctlFiltreCodeLibelle).Filtre & ") "
                    End If

                ElseIf ctlCouranf.GetType() Is GetType(System.Windows.Forms.RadioButton) AndAlso CType(ctlCouranf, System.Windows.Forms.RadioButton).Checked Then
                    ' The Tag holds the option code that Ajoute_Option stored, which is also the
                    ' key into _tabFiltreOption, so the lookups below find the entry for buttons
                    ' made there.
                    intOptionChoisit = Convert.ToInt32(ctlCouranf.Tag)

                    If _tabFiltreOption.Item(CInt(ctlCouranf.Tag)).Fitre.Trim().Length > 0 Then
                        If strFiltreSupplementaire.Trim().Length > 0 Then
                            strFiltreSupplementaire &= " AND "
                        End If
                        strFiltreSupplementaire = _tabFiltreOption.Item(CInt(ctlCouranf.Tag)).Fitre
                    End If
                    If _tabFiltreOption.Item(CInt(ctlCouranf.Tag)).RelationLier.Trim().Length > 0 Then
                        blnRelationLier = True
                    End If
                End If
            Next
        End If

        ' Codes 0 and 2 show all resources by group; code 1 hands the built string to
        ' Remplit_TreeView_Activite, which loads the activity with it as the code; for any other
        ' code the tree is left as it was.
        Select Case intOptionChoisit
            Case 0, 2
                Remplit_TreeView_Machine()
                Return
            Case 1
                Remplit_TreeView_Activite(strFiltreSupplementaire)
                Return
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the tree as resource groups sorted by ORDRE, each holding its resources sorted by
    ''' ORDRE, and selects the node whose code equals _strCodeInitial.
    ''' </summary>
    Private Sub Remplit_TreeView_Machine()
        Dim nodeGroupe As TreeNode
        Dim nodeRess As TreeNode
        Dim rowGroupe As dsRessource0.GROUPE_RESSOURCERow
        Dim rowRessource As dsRessource0.RESSOURCERow

        Me.trv_List.Nodes.Clear()
        Dim currentRowList As DataRow()
        ' An empty filter returns every group; CurrentRows leaves out deleted rows.
        currentRowList = _oPlanning.dsRessource.GROUPE_RESSOURCE.Select("", "ORDRE ASC", DataViewRowState.CurrentRows)
        'Boucler sur tous les groupes
        For Each rowGroupe In currentRowList
            nodeGroupe = New TreeNode(rowGroupe.LIB_GROUPE_RESSOURCE)
            ' A Tag of Nothing marks a group node, which the validation code treats as no
            ' selection and the tree double-click ignores.
            nodeGroupe.Tag = Nothing
            Me.trv_List.Nodes.Add(nodeGroupe)
            'Boucler sur toutes les resss

            Dim currentRowListRess As DataRow()
            ' The group code passes through SqlTools.PrepareString before it is put into the
            ' Select expression on COD_GROUPE_RESSOURCE.
            currentRowListRess = _oPlanning.dsRessource.RESSOURCE.Select("COD_GROUPE_RESSOURCE = " & SqlTools.PrepareString(rowGroupe.COD_GROUPE_RESSOURCE), "ORDRE ASC", DataViewRowState.CurrentRows)
            For Each rowRessource In currentRowListRess
                ' Node text is the label followed by the code in brackets, for example "Presse A
                ' [P01]", and the Tag holds the bare code that becomes the result.
                nodeRess = New TreeNode(rowRessource.LIB_RESSOURCE & "   [" & rowRessource.COD_RESSOURCE & "]")
                nodeRess.Tag = rowRessource.COD_RESSOURCE
                nodeGroupe.Nodes.Add(nodeRess)

                ' If the same code appears more than once, the last matching node ends up
                ' selected.
                If _strCodeInitial = rowRessource.COD_RESSOURCE Then
                    Me.trv_List.SelectedNode = nodeRess
                End If
            Next rowRessource
        Next rowGroupe
    End Sub

    ''' <summary>
    ''' Builds the tree from the resource families of one activity; when the activity cannot be
    ''' loaded by p_CodeActivite the tree stays empty.
    ''' </summary>
    Private Sub Remplit_TreeView_Activite(ByVal p_CodeActivite As String)
        Dim nodeFamille As TreeNode
        Dim nodeRess As TreeNode
        Dim rowActiviteFamille As dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow
        Dim rowActivite As dsActiviteRessource0.ACTIVITE_RESSOURCERow

        Dim intIdFamille As Integer

        '********************
        'Application
        '********************
        Dim oActivite As claAppGestionActivite = New claAppGestionActivite(_oBag, _oPlanning)

        Dim oRessoure As claAppGestionRessource

        ' The key is (ORDRE, position of arrival); for ORDRE values 3, 1, 3 the keys (3,0), (1,1),
        ' (3,2) sort the resources as 1, then the first 3, then the second 3.
        Dim tabRessourceTrier As SortedList(Of Tuple(Of Integer, Integer), claAppGestionRessource) = New SortedList(Of Tuple(Of Integer, Integer), claAppGestionRessource)


        Me.trv_List.Nodes.Clear()

        ' Charge l'activite par son code
        If oActivite.Charger(p_CodeActivite) Then

            ' Loads the families and resource links that the two loops below read; it must run
            ' after Charger succeeds.
            oActivite.Charger_RessourceFamille(True)

            For Each rowActiviteFamille In oActivite.ActiviteFamille.Enregistrements
                'Boucler sur toutes les familles
                nodeFamille = New TreeNode(rowActiviteFamille.LIB_ACTIVITE_FAMILLE_RESSOURCE)
                nodeFamille.Tag = Nothing
                Me.trv_List.Nodes.Add(nodeFamille)
                ' Resources are matched to this family by this ID in the inner loop.
                intIdFamille = rowActiviteFamille.ID_ACTIVITE_FAMILLE_RESSOURCE

                ' Pour chaque famille on va rechercher les ressources de l'activité

                ' on vide le tableau contenant les ressources
                ' Créer un tableau de ressource trié sur ordre
                tabRessourceTrier.Clear()

                ' Each family scans every resource link of the activity, so the work grows with
                ' the number of families times the number of links.
                For Each rowActiviteRessource As dsActiviteRessource0.ACTIVITE_RESSOURCERow In oActivite.ActiviteRessource.Enregistrements
                    If intIdFamille = rowActiviteRessource.ID_ACTIVITE_FAMILLE_RESSOURCE Then

                        ' A new gestion object per link, because each loaded one is kept in
                        ' tabRessourceTrier until the node is built.
                        oRessoure = New claAppGestionRessource(_oBag, _oPlanning)
                        If oRessoure.Charger(rowActiviteRessource.COD_RESSOURCE) Then
                            ' ORDRE and the arrival position form the key of tabRessourceTrier, so
                            ' resources of one family with the same ORDRE keep their reading order. A
                            ' resource whose Charger fails is left out of the tree without any
                            ' message.
                            tabRessourceTrier.Add(Tuple.Create(oRessoure.Enregistrement.ORDRE, tabRessourceTrier.Count), oRessoure)
                        End If

                    End If
                Next

                ' trier tabRessource par ordre et le mettre dans l'arbre
                For Each oRessoure In tabRessourceTrier.Values
                    ' Same text and Tag format as the machine tree, so validation works the same
                    ' for both views.
                    nodeRess = New TreeNode(oRessoure.Enregistrement.LIB_RESSOURCE & "   [" & oRessoure.Enregistrement.COD_RESSOURCE & "]")
                    nodeRess.Tag = oRessoure.Enregistrement.COD_RESSOURCE
                    nodeFamille.Nodes.Add(nodeRess)

                    If _strCodeInitial = oRessoure.Enregistrement.COD_RESSOURCE Then
                        Me.trv_List.SelectedNode = nodeRess
                    End If

                    ' Décharger
                    oRessoure.Decharger()
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Gives a one-element result from the selected node, or empty arrays when nothing is selected
    ''' or a group or family node is selected.
    ''' </summary>
    Private Sub Codes_Valider_Selection_Simple()
        If Me.trv_List.SelectedNode IsNot Nothing Then
            If Me.trv_List.SelectedNode.Tag Is Nothing Then
                ReDim _Code_Choisi(-1)
                ReDim _Libelle_Choisi(-1)

                Exit Sub
            End If
        Else
            ReDim _Code_Choisi(-1)
            ReDim _Libelle_Choisi(-1)
            Exit Sub
        End If

        ReDim _Code_Choisi(0)
        ReDim _Libelle_Choisi(0)

        ' The code comes from the Tag, while the label is the full node text including the "
        ' [code]" suffix.
        _Code_Choisi(0) = CType(Me.trv_List.SelectedNode.Tag, String)
        _Libelle_Choisi(0) = Me.trv_List.SelectedNode.Text

    End Sub

    Private Sub Codes_Valider_Selection_Multiple()

    End Sub

    ''' <summary>
    ''' Writes the chosen codes or labels into _TextBox and returns False, after putting the old
    ''' text back, when the result would be longer than 256 characters.
    ''' </summary>
    Private Function Codes_Remplir_FilterTextBox() As Boolean
        Dim strValeurBefore As String
        Dim intAppendOrReplace As Integer = 1
        Dim strCode As String
        Dim intIndex As Integer
        Dim strTab As String()

        If _TextBox Is Nothing Then
            Return True
        End If

        ' Kept so the text box can be restored if the new text is too long.
        strValeurBefore = _TextBox.BoxText

        If _SelectionLibelle Then
            strTab = _Libelle_Choisi
        Else
            strTab = _Code_Choisi
        End If

        ' Appends only when btn_Ajouter has set _Ajouter and the box already has text; otherwise
        ' the box is replaced.
        If _Ajouter AndAlso (Not String.IsNullOrEmpty(_TextBox.BoxText)) Then
            If intAppendOrReplace > 0 Then

                ' Each entry is trimmed; box "A;B" with entries {"B","C"} becomes "A;B;C".
                For intIndex = 0 To strTab.GetUpperBound(0)
                    strCode = strTab(intIndex).Trim()
                    'Ajouter uniquement si pas déjà présent dans la textbox !
                    If (";" + _TextBox.BoxText + ";").Contains(";" + strCode + ";") Then
                    Else
                        ' A code counts as present when it equals one of the entries of the
                        ' text. Codes are joined with ";".
                        _TextBox.BoxText += ";" + strCode
                    End If

                Next

            End If

        Else

            ' With intAppendOrReplace at 1, the else branch runs and the box is replaced by the
            ' trimmed entries joined with ";", for example {"P01"," P02"} gives "P01;P02".
            If intAppendOrReplace = 0 Then
                _TextBox.BoxText = ""
            Else

                _TextBox.BoxText = strTab(0).Trim()
                For intIndex = 1 To strTab.GetUpperBound(0)
                    _TextBox.BoxText += ";" + strTab(intIndex).Trim()
                Next

            End If

        End If

        ' Checks the limit after the change, for example 250 characters plus ";ABCDEFG" gives 258,
        ' so the old text is restored and the message passes 256 as its parameter.
        If _TextBox.BoxText.Length > 256 Then
            _TextBox.BoxText = strValeurBefore

            MsgBox(_oBag.Local.GetText(Global.DirectPlanning.WinLayer.My.Resources.Resources.ID_RES, "_#2833", "Le champ ne peut pas contenir plus de %1 caractéres", 256))

            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' In multiple mode the dialog is confirmed only when the text box accepted the result; in
    ''' single mode it is always confirmed, even with empty arrays.
    ''' </summary>
    Private Sub Codes_Valider_Selection()
        If _SelectionMultiplePermise Then
            Codes_Valider_Selection_Multiple()
            If Codes_Remplir_FilterTextBox() Then
                ' On a modal form, setting DialogResult closes the dialog and makes ShowDialog
                ' return OK.
                Me.DialogResult = DialogResult.OK
            End If
        Else
            Codes_Valider_Selection_Simple()
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Codes_Valider_Selection()
    End Sub

    ''' <summary>
    ''' Adds to the text box without closing the dialog; the False returned for an over-long text is
    ''' not checked here because the message has already been shown and the text restored.
    ''' </summary>
    Private Sub btn_Ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajouter.Click

        _Ajouter = True
        Codes_Valider_Selection_Multiple()
        Codes_Remplir_FilterTextBox()
    End Sub

#End Region

#Region "Sortir du formulaire"

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' Returns Abort rather than Cancel, matching the Escape key.
        Me.DialogResult = DialogResult.Abort
        Me.Close()

    End Sub

#End Region

#Region "Options de l'arbre"

    ''' <summary>
    ''' p_intCode is the key in _tabFiltreOption and the Tag of the radio button, so a repeated code
    ''' makes Add throw. Any added option turns on _blnGestionFiltreSupplementaire.
    ''' </summary>
    Public Function Ajoute_Option(p_intCode As Integer, p_strLabel As String, p_blnEtat As Boolean, Optional p_strFiltre As String = "", Optional p_strRelationFiltreLier As String = "", Optional p_strColonneLier As String = "", Optional p_strFiltreLier As String = "") As Boolean Implements IfrmPickerCodeLib.Ajoute_Option
        ' Adds a radio option with its stored filter data to the top of the options panel, in call
        ' order.
        Dim newOption As Control
        Dim sOptionCourante As sOptionFiltre = New sOptionFiltre()

        'Créer un nouveau contrôle radio
        newOption = New System.Windows.Forms.RadioButton()
        newOption.Text = p_strLabel
        newOption.Tag = p_intCode
        newOption.Dock = DockStyle.Top

        ' Ajout du filtre associer
        sOptionCourante.Fitre = p_strFiltre
        sOptionCourante.RelationLier = p_strRelationFiltreLier
        sOptionCourante.ColonneLier = p_strColonneLier
        sOptionCourante.FiltreLier = p_strFiltreLier

        ' Added before the button is checked, so the dictionary entry exists for any filtering
        ' that the check or a later click triggers.
        _tabFiltreOption.Add(p_intCode, sOptionCourante)
        'Ajouter le contrôle au panel
        pnl_Options.Controls.Add(newOption)
        newOption.Padding = New Padding(4, 0, 0, 0)
        _blnGestionFiltreSupplementaire = True
        If p_blnEtat Then
            _intOptionCourante = p_intCode
        End If
        ' Checking a RadioButton unchecks the other radio buttons in pnl_Options.
        CType(newOption, System.Windows.Forms.RadioButton).Checked = p_blnEtat
        ' A click records the option code in _intOptionCourante and rebuilds the tree.
        AddHandler newOption.Click, AddressOf Click_Controle
        newOption.Visible = True
        ' With Dock Top, the control brought to the front is docked last, so each new control sits
        ' below the ones added before it.
        newOption.BringToFront()
        ' Resizes the panel so it fits the new control.
        Calcul_Hauteur_Panel(pnl_Options)

        Return True
    End Function

    ''' <summary>
    ''' Adds a text line to the options panel, stacked in call order like the options, without any
    ''' filter role.
    ''' </summary>
    Public Function Ajoute_Label(p_strLabel As String) As Boolean Implements IfrmPickerCodeLib.Ajoute_Label
        Dim newOption As Control
        'Créer un nouveau contrôle radio
        newOption = New System.Windows.Forms.Label()
        newOption.Text = p_strLabel
        newOption.Dock = DockStyle.Top
        CType(newOption, System.Windows.Forms.Label).TextAlign = ContentAlignment.MiddleLeft

        'Ajouter le contrôle au panel
        pnl_Options.Controls.Add(newOption)
        newOption.Visible = True
        newOption.BringToFront()
        Calcul_Hauteur_Panel(pnl_Options)
        Return True

    End Function

    ''' <summary>
    ''' Adds a code/label filter control whose Filtre text Codes_Filtrer_Liste joins with AND, and
    ''' whose Changement_Filtre event rebuilds the tree.
    ''' </summary>
    Public Function Ajoute_Filtre_Code_Libelle(p_intCode As Integer, p_strLabel As String, p_strNomChampCodeFiltrage As String, _
                                                p_strNomChampLibFiltrage As String, p_strLibelleChampCode As String, _
                                                p_strLibelleChampLibelle As String, Optional p_strFiltreCodeDefaut As String = "", _
                                                Optional p_strFiltreLibelleDefaut As String = "", Optional p_strFiltreOptionnel As String = "") As Boolean Implements IfrmPickerCodeLib.Ajoute_Filtre_Code_Libelle
        Dim ctlFiltre As ctlFiltreCodeLibelle
        ctlFiltre = New ctlFiltreCodeLibelle(p_intCode, p_strLabel, p_strNomChampCodeFiltrage, p_strNomChampLibFiltrage)
        ctlFiltre.Dock = DockStyle.Top

        ctlFiltre.Code_Filtre = p_strFiltreCodeDefaut
        ctlFiltre.Libelle_Filtre = p_strFiltreLibelleDefaut
        ctlFiltre.Filtre_Supplementaire = p_strFiltreOptionnel
        ctlFiltre.LibelleChampCode = p_strLibelleChampCode
        ctlFiltre.LibelleChampLibelle = p_strLibelleChampLibelle

        pnl_Options.Controls.Add(ctlFiltre)

        AddHandler ctlFiltre.Changement_Filtre, AddressOf Change_Filtre

        ctlFiltre.Visible = True
        ctlFiltre.BringToFront()

        Calcul_Hauteur_Panel(pnl_Options)
        ' Counts the filter controls added; it is not read in the code shown here.
        _intNbColonneSupplementaires += 1
        _blnGestionFiltreSupplementaire = True

        Return True
    End Function

    ''' <summary>
    ''' Sets the panel height to the lowest control bottom plus a 3-pixel margin, for example
    ''' bottoms 23, 46 and 70 give 73; an empty panel gets 3.
    ''' </summary>
    Private Sub Calcul_Hauteur_Panel(ByRef p_Panel As Panel)
        ' Calcul de la hauteur du panel 
        Dim intHeight As Integer = 0
        For Each ctlCourant As Control In p_Panel.Controls
            If (intHeight < ctlCourant.Bottom) Then
                intHeight = ctlCourant.Bottom
            End If
        Next
        p_Panel.Height = intHeight + 3
    End Sub

    Private Sub Click_Controle(sender As Object, e As System.EventArgs)
        ' Casts the sender to Control and reads the option code from its Tag, as Ajoute_Option
        ' stored it.
        _intOptionCourante = CInt(CType(sender, System.Windows.Forms.Control).Tag)
        Codes_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' The filter code is not used; any filter change rebuilds the whole tree.
    ''' </summary>
    Private Sub Change_Filtre(p_intCode As Integer)
        Codes_Filtrer_Liste()
    End Sub

#End Region

    Private Sub Selection_LigneInitial()

    End Sub

    Property Code_Choisi() As String() Implements CalreVo.Controls.IfrmPickerCodeLib.Code_Choisi
        Get
            Return _Code_Choisi
        End Get
        Set(value As String())
            _Code_Choisi = value
        End Set
    End Property

    Property ds_ListeCodes() As System.Data.DataSet Implements CalreVo.Controls.IfrmPickerCodeLib.ds_ListeCodes
        Get
            Return _ds_ListeCodes
        End Get
        Set(value As System.Data.DataSet)
            _ds_ListeCodes = value
        End Set
    End Property

    Property FiltreGrille() As String Implements CalreVo.Controls.IfrmPickerCodeLib.FiltreGrille
        Get
            Return _FiltreGrille
        End Get
        Set(value As String)
            _FiltreGrille = value
        End Set
    End Property


    Property Libelle_Choisi() As String() Implements CalreVo.Controls.IfrmPickerCodeLib.Libelle_Choisi
        Get
            Return _Libelle_Choisi
        End Get
        Set(value As String())
            _Libelle_Choisi = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the form's Location so the interface member reaches the base property unchanged.
    ''' </summary>
    Public Shadows Property Location() As Point Implements CalreVo.Controls.IfrmPickerCodeLib.Location
        Get
            Return MyBase.Location
        End Get
        Set(value As Point)
            MyBase.Location = value
        End Set
    End Property

    Property Nom_Colonne_Code() As String Implements CalreVo.Controls.IfrmPickerCodeLib.Nom_Colonne_Code
        Get
            Return _Nom_Colonne_Code
        End Get
        Set(value As String)
            _Nom_Colonne_Code = value
        End Set
    End Property


    Property Nom_Colonne_Libelle() As String Implements CalreVo.Controls.IfrmPickerCodeLib.Nom_Colonne_Libelle
        Get
            Return _Nom_Colonne_Libelle
        End Get
        Set(value As String)
            _Nom_Colonne_Libelle = value
        End Set
    End Property

    Property Nom_DataTable() As String Implements CalreVo.Controls.IfrmPickerCodeLib.Nom_DataTable
        Get
            Return _Nom_DataTable
        End Get
        Set(value As String)
            _Nom_DataTable = value
        End Set
    End Property

    Property Options_Visible() As Boolean Implements CalreVo.Controls.IfrmPickerCodeLib.Options_Visible
        Get
            ' Shows or hides the whole options panel directly; hiding it does not change the
            ' filtering, since Codes_Filtrer_Liste reads the panel's controls either way.
            Return Me.pnl_Options.Visible
        End Get
        Set(value As Boolean)
            Me.pnl_Options.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Casts the owner to IWin32Window and calls the standard ShowDialog; an owner that is not a
    ''' window throws InvalidCastException.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef Owner As Object) As System.Windows.Forms.DialogResult Implements CalreVo.Controls.IfrmPickerCodeLib.ShowDialog
        Return ShowDialog(CType(Owner, IWin32Window))
    End Function

    ''' <summary>
    ''' Sets the label lbl_Titre, not the window caption, which Formulaire_Localiser sets.
    ''' </summary>
    Property Titre() As String Implements CalreVo.Controls.IfrmPickerCodeLib.Titre
        Get
            Return Me.lbl_Titre.Text
        End Get
        Set(value As String)
            Me.lbl_Titre.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the tree is built for the preselection to apply.
    ''' </summary>
    Property Code_Initial() As String Implements CalreVo.Controls.IfrmPickerCodeLib.Code_Initial
        Get
            Return _strCodeInitial
        End Get
        Set(value As String)
            _strCodeInitial = value
        End Set
    End Property

    Public Property Largeur_Colonne_Code As Integer Implements CalreVo.Controls.IfrmPickerCodeLib.Largeur_Colonne_Code
        Get
            Return _Largeur_Colonne_Code
        End Get
        Set(value As Integer)
            _Largeur_Colonne_Code = value
        End Set
    End Property

    Public Property SelectionMultiplePermise As Boolean Implements CalreVo.Controls.IfrmPickerCodeLib.SelectionMultiplePermise
        Get
            Return _SelectionMultiplePermise
        End Get
        Set(value As Boolean)
            _SelectionMultiplePermise = value
        End Set
    End Property

    Public Property Titre_Colonne_Code As String Implements CalreVo.Controls.IfrmPickerCodeLib.Titre_Colonne_Code
        Get
            Return _Titre_Colonne_Code
        End Get
        Set(value As String)
            _Titre_Colonne_Code = value
        End Set
    End Property

    Public Property Titre_Colonne_Libelle As String Implements CalreVo.Controls.IfrmPickerCodeLib.Titre_Colonne_Libelle
        Get
            Return _Titre_Colonne_Libelle
        End Get
        Set(value As String)
            _Titre_Colonne_Libelle = value
        End Set
    End Property

    Public Property SelectionLibelle As Boolean Implements CalreVo.Controls.IfrmPickerCodeLib.SelectionLibelle
        Get
            Return _SelectionLibelle
        End Get
        Set(value As Boolean)
            _SelectionLibelle = value
        End Set
    End Property


    ''' <summary>
    ''' Double-clicking a group or family node, or empty space, does nothing; only resource nodes
    ''' trigger validation.
    ''' </summary>
    Private Sub trv_List_DoubleClick(sender As Object, e As EventArgs) Handles trv_List.DoubleClick
        If trv_List.SelectedNode IsNot Nothing AndAlso trv_List.SelectedNode.Tag IsNot Nothing Then
            Codes_Valider_Selection()
        End If

    End Sub

    Public Event Ajoute_Element As IfrmPickerCodeLib.Ajoute_ElementEventHandler Implements IfrmPickerCodeLib.Ajoute_Element

    Private Event duplique_Element As IfrmPickerCodeLib.Duplique_ElementEventHandler Implements IfrmPickerCodeLib.Duplique_Element

    Public Property Autorise_Ajout As Boolean Implements IfrmPickerCodeLib.Autorise_Ajout
        Get
            Return _blnAjoutAutoriser
        End Get
        Set(value As Boolean)
            _blnAjoutAutoriser = value
        End Set
    End Property

    ''' <summary>
    ''' Sets a one-element result directly, bypassing the tree, then confirms with OK and hides the
    ''' form without disposing it, so the caller can still read Code_Choisi and Libelle_Choisi.
    ''' </summary>
    Public Function Nouvel_Element(p_strLabel As String, p_strCode As String) As Boolean Implements IfrmPickerCodeLib.Nouvel_Element
        ReDim _Code_Choisi(0)
        ReDim _Libelle_Choisi(0)
        _Code_Choisi(0) = p_strCode
        _Libelle_Choisi(0) = p_strLabel
        Me.DialogResult = DialogResult.OK
        Me.Hide()
        Return True

    End Function
End Class
