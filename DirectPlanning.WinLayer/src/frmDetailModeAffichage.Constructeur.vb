' Builds the detail form's display-mode settings: it declares the shared lists and control arrays,
' and provides two constructors. The constructor that takes arguments passes the bag, planning and
' parent list form to the base form, creates the designer controls, and gathers them into indexed
' arrays. It then hands the planning to the resource tree. Other code can then reach each layer or
' marker control by number instead of by name.
Imports CalreVo.Controls
Imports DirectPlanning.ToolsCS
Imports DirectPlanning.DpAppData
Imports DirectPlanning.AppLayer
Imports System.EventArgs

Partial Public Class frmDetailModeAffichage
    Inherits frmDetailRoot

#Region "Varibles"
    Private _CombosCharges As Boolean = False
    Private _MarqueursActivables As Boolean = False
    Private _tab_source_Groupement As New ArrayList
    Private _tab_source_Groupement_Tri As New ArrayList
    Private _tab_source_Groupement_Affichage As New ArrayList
    Private _tab_source_Projection As New ArrayList
    Private _tab_source_Projection_Tri As New ArrayList
    Private _tab_source_Projection_Affichage As New ArrayList
    Private _tab_source_Couleur_Tache As New ArrayList
    ''' <summary>
    ''' In VB the number in parentheses is the upper bound, not the length, so each array declared
    ''' with (4) has five slots, 0 to 4. That matches the five layer controls numbered 1 to 5.
    ''' </summary>
    Private _tab_Taille_Texte(4) As Integer
    Private _tab_chk_VisuMarqueur(9) As VSCheckBox
    Private _tab_lbl_Layer(4) As Windows.Forms.Label
    Private _tab_lbl_Couleur_Layer(4) As Windows.Forms.Label
    ''' <summary>
    ''' A 5 by 3 grid: the first index is the layer (0 to 4) and the second is the zone A, B or C (0
    ''' to 2). It has the same shape as the textbox grid, so the same pair of indices selects
    ''' matching entries in both.
    ''' </summary>
    Private _tab_key_zone_Layer(4, 2) As String
    Private _tab_txt_Zone_Layer(4, 2) As VSTextBox
    Private _tab_cbo_Couleur_Layer(4) As Windows.Forms.ComboBox
    Private _tab_source_Couleur_Layer(4) As ArrayList
    Private _tab_chk_Couleur_Layer(4) As VSCheckBox
    Private _tabCoeff(5) As Double
#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Only creates the controls. The control arrays are never filled here and keep Nothing in
    ''' every slot.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    ''' <summary>
    ''' The order matters: base constructor first, then the controls, then grouping. The grouping
    ''' reads control fields that InitializeComponent assigns.
    ''' </summary>
    Public Sub New(ByVal p_oBag As CLABAG, ByVal p_oPlanning As ClaAppPlanning, ByVal p_frmListeParent As frmListeRoot)
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Calling this before InitializeComponent would copy Nothing into every array slot.
        Formulaire_Grouper_Controles()

        tvw_Ressource.oPlanning = _oPlanning

    End Sub

#End Region

    ''' <summary>
    ''' Copies references to designer controls into arrays, using index = control number minus 1.
    ''' Adding a sixth layer or an eleventh marker means enlarging the matching declaration as well.
    ''' </summary>
    Private Sub Formulaire_Grouper_Controles()

        _tab_lbl_Layer(0) = lbl_layer_1
        _tab_lbl_Layer(1) = lbl_layer_2
        _tab_lbl_Layer(2) = lbl_layer_3
        _tab_lbl_Layer(3) = lbl_layer_4
        _tab_lbl_Layer(4) = lbl_layer_5

        _tab_lbl_Couleur_Layer(0) = lbl_Couleur_Layer_1
        _tab_lbl_Couleur_Layer(1) = lbl_Couleur_Layer_2
        _tab_lbl_Couleur_Layer(2) = lbl_Couleur_Layer_3
        _tab_lbl_Couleur_Layer(3) = lbl_Couleur_Layer_4
        _tab_lbl_Couleur_Layer(4) = lbl_Couleur_Layer_5

        _tab_chk_Couleur_Layer(0) = chk_Couleur_Layer_1
        _tab_chk_Couleur_Layer(1) = chk_Couleur_Layer_2
        _tab_chk_Couleur_Layer(2) = chk_Couleur_Layer_3
        _tab_chk_Couleur_Layer(3) = chk_Couleur_Layer_4
        _tab_chk_Couleur_Layer(4) = chk_Couleur_Layer_5

        _tab_cbo_Couleur_Layer(0) = cbo_Couleur_Layer_1
        _tab_cbo_Couleur_Layer(1) = cbo_Couleur_Layer_2
        _tab_cbo_Couleur_Layer(2) = cbo_Couleur_Layer_3
        _tab_cbo_Couleur_Layer(3) = cbo_Couleur_Layer_4
        _tab_cbo_Couleur_Layer(4) = cbo_Couleur_Layer_5

        ' Row is layer minus 1 and column is A=0, B=1, C=2; for example, txt_Zone_Layer_3_B lands
        ' at (2, 1).
        _tab_txt_Zone_Layer(0, 0) = txt_Zone_Layer_1_A
        _tab_txt_Zone_Layer(0, 1) = txt_Zone_Layer_1_B
        _tab_txt_Zone_Layer(0, 2) = txt_Zone_Layer_1_C
        _tab_txt_Zone_Layer(1, 0) = txt_Zone_Layer_2_A
        _tab_txt_Zone_Layer(1, 1) = txt_Zone_Layer_2_B
        _tab_txt_Zone_Layer(1, 2) = txt_Zone_Layer_2_C
        _tab_txt_Zone_Layer(2, 0) = txt_Zone_Layer_3_A
        _tab_txt_Zone_Layer(2, 1) = txt_Zone_Layer_3_B
        _tab_txt_Zone_Layer(2, 2) = txt_Zone_Layer_3_C
        _tab_txt_Zone_Layer(3, 0) = txt_Zone_Layer_4_A
        _tab_txt_Zone_Layer(3, 1) = txt_Zone_Layer_4_B
        _tab_txt_Zone_Layer(3, 2) = txt_Zone_Layer_4_C
        _tab_txt_Zone_Layer(4, 0) = txt_Zone_Layer_5_A
        _tab_txt_Zone_Layer(4, 1) = txt_Zone_Layer_5_B
        _tab_txt_Zone_Layer(4, 2) = txt_Zone_Layer_5_C


        ' All ten marker checkboxes are stored, so slot 9 holds the tenth.
        _tab_chk_VisuMarqueur(0) = chk_VisuMarqueur_1
        _tab_chk_VisuMarqueur(1) = chk_VisuMarqueur_2
        _tab_chk_VisuMarqueur(2) = chk_VisuMarqueur_3
        _tab_chk_VisuMarqueur(3) = chk_VisuMarqueur_4
        _tab_chk_VisuMarqueur(4) = chk_VisuMarqueur_5
        _tab_chk_VisuMarqueur(5) = chk_VisuMarqueur_6
        _tab_chk_VisuMarqueur(6) = chk_VisuMarqueur_7
        _tab_chk_VisuMarqueur(7) = chk_VisuMarqueur_8
        _tab_chk_VisuMarqueur(8) = chk_VisuMarqueur_9
        _tab_chk_VisuMarqueur(9) = chk_VisuMarqueur_10

    End Sub

End Class
