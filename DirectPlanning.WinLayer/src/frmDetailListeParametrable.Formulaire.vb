' Supports the detail window of a parametrable list, holding its state flags, its sort, filter and
' marker controls grouped in indexable arrays, and the last windowed bounds. The constructor
' builds the designer controls, initialises the form and groups the controls, then loads a
' localised default list name. LocationChanged and Resize keep the _Last_* fields current through
' Formulaire_Sauver_Position. In search mode, closing writes those fields to user preferences and
' cancels the close, so the form is hidden and the instance stays alive. F5 reloads the grid.
Imports CalreVo.DirectPlanning.SupportLayer.ExcelWriter
Imports System.Threading
Imports CalreVo.DirectPlanning.AppLayer

Partial Public Class frmDetailListeParametrable
    Inherits frmDetailRoot

    Private _EventHandle(0) As EventWaitHandle

    Private _Code_Force As String = ""
    Private _Lib_Fenetre As String = ""
    Private _Serialize_Origine As String = ""
    Private _Id_Tableur As Integer = 0
    Private _Format_Date_Tableur As String = ""
    Private _Flag_ModeRecherche As Boolean = False
    Private _Flag_ModeConsultation As Boolean = False
    Private _Flag_RecalculerListe As Boolean = False
    Private _Flag_DatasetListeCharge As Boolean = False
    Private _Flag_MettreEnEvidence As Boolean = False
    Private _Flag_Filtrer As Boolean = False
    Private _Flag_Landscape As Boolean = False

    ''' <summary>
    ''' VB array bounds are upper indexes, so each sort array holds three slots (0 to 2), one per
    ''' sort level.
    ''' </summary>
    Private _tab_txt_Sort(2) As CalreVo.Controls.VSTextBox
    Private _tab_rad_SortAsc(2) As System.Windows.Forms.RadioButton
    Private _tab_rad_SortDesc(2) As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Formulaire_Grouper_Controles fills indexes 0 through 9, so _ctMaxFiltres must be at least 9.
    ''' </summary>
    Private _tab_txt_Filtre(_ctMaxFiltres) As CalreVo.Controls.VSFilterTextBox

    ''' <summary>
    ''' Ten slots: index i holds menu item Pop_Tache_Marqueur_(i+1).
    ''' </summary>
    Private _tab_pop_Tache_Marqueur(9) As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Defaults of 800 by 600 at 0,0 stand until the form is first saved in Normal state.
    ''' </summary>
    Private _Last_WindowState As System.Windows.Forms.FormWindowState = Windows.Forms.FormWindowState.Normal
    Private _Last_Left As Integer = 0
    Private _Last_Top As Integer = 0
    Private _Last_Height As Integer = 600
    Private _Last_Width As Integer = 800


    ''' <summary>
    ''' InitializeComponent has to run before the grouping calls, because they read designer-created
    ''' controls. Formulaire_Initialiser already groups them, so the second grouping call only
    ''' reassigns the same references.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning, ByVal p_frmListeParent As frmListeListesParametrables)
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)
        InitializeComponent()
        Formulaire_Initialiser()
        Formulaire_Grouper_Controles()
        ' Falls back to "Défaut" when the localised text for the resource key is not found.
        _strNomListe = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1950", "Défaut")
    End Sub

    ReadOnly Property Last_WindowState() As System.Windows.Forms.FormWindowState
        Get
            Return _Last_WindowState
        End Get
    End Property

    Public Property AffichageActif() As claGanttAffichage
        Get
            Return Me._oAffichageActif
        End Get
        Set(ByVal value As claGanttAffichage)
            Me._oAffichageActif = value
        End Set
    End Property

    Public Property Portee_Forcee() As ePorteeRessource
        Get
            Portee_Forcee = _Portee_Forcee
        End Get
        Set(ByVal Value As ePorteeRessource)
            _Portee_Forcee = Value
        End Set
    End Property

    Public Property ZoneDonnee_Forcee() As claZoneDonnee
        Get
            ZoneDonnee_Forcee = _ZoneDonnee_Forcee
        End Get
        Set(ByVal Value As claZoneDonnee)
            _ZoneDonnee_Forcee = Value
        End Set
    End Property

    Public Property Code_Force() As String
        Get
            Code_Force = _Code_Force
        End Get
        Set(ByVal Value As String)
            _Code_Force = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter refreshes the highlight buttons at once, so the toolbar always reflects the flag.
    ''' </summary>
    Public Property Mise_En_Evidence_Active() As Boolean
        Get
            Return _Flag_MettreEnEvidence
        End Get
        Set(ByVal Value As Boolean)
            _Flag_MettreEnEvidence = Value
            Me.f_Actualise_Boutons_Evidence()
        End Set
    End Property

    Public Property Mise_En_Evidence_Filter() As Boolean
        Get
            Return _Flag_Filtrer
        End Get
        Set(ByVal Value As Boolean)
            _Flag_Filtrer = Value
            Me.f_Actualise_Boutons_Evidence()
        End Set
    End Property

    Public ReadOnly Property Nom_Liste() As String
        Get
            Return _strNomListe
        End Get
    End Property

#Region "Formulaire"

    ''' <summary>
    ''' F5 moves focus to the form, reloads the grid with False, and exits so the base handler never
    ''' sees F5. Every other key goes to the base class.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.F5
                Me.Select(True, True)
                Me.Grille_Charger(False)
                Exit Sub
        End Select
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Form_Closing is raised before anything else, then the position is saved once more. In search
    ''' mode the close is cancelled and the form is only hidden, so the saved bounds are written on
    ''' each close attempt. In other modes the close proceeds normally.
    ''' </summary>
    Private Sub frmDetailListeParametrable_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RaiseEvent Form_Closing(Me, EventArgs.Empty)

        Me.Formulaire_Sauver_Position()

        ' Sauver les préférences utilisateur
        If _Flag_ModeRecherche Then
            _oPlanning.Utilisateur_Courant.SetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Principale.SYS_Registry_Économiseur_Ecran_Origine, _Last_WindowState)
            _oPlanning.Utilisateur_Courant.SetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Principale.SYS_Registry_Économiseur_Ecran_Left, _Last_Left)
            _oPlanning.Utilisateur_Courant.SetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Principale.SYS_Registry_Économiseur_Ecran_Top, _Last_Top)
            _oPlanning.Utilisateur_Courant.SetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Principale.SYS_Registry_Économiseur_Ecran_Width, _Last_Width)
            _oPlanning.Utilisateur_Courant.SetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Principale.SYS_Registry_Économiseur_Ecran_Height, _Last_Height)
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub

    Private Sub frmDetailListeParametrable_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        Me.Formulaire_Sauver_Position()
    End Sub

    Private Sub frmDetailListeParametrable_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Formulaire_Sauver_Position()
    End Sub

    ''' <summary>
    ''' A maximised window records only its state, and its bounds keep the last Normal values. For
    ''' example, a form at 100,50 sized 800x600 that is then maximised still stores 100,50,800,600,
    ''' which can be restored later. A minimised state is never recorded, so a reopened window is
    ''' not restored minimised.
    ''' </summary>
    Public Sub Formulaire_Sauver_Position()
        ' Sauver l'état fênetré ou maximisé
        If Me.WindowState = Windows.Forms.FormWindowState.Normal OrElse Me.WindowState = Windows.Forms.FormWindowState.Maximized Then
            Me._Last_WindowState = Me.WindowState
        End If
        If Me.WindowState = Windows.Forms.FormWindowState.Normal Then
            Me._Last_Left = Me.Left
            Me._Last_Top = Me.Top
            Me._Last_Height = Me.Height
            Me._Last_Width = Me.Width
        End If
    End Sub

#End Region

#Region "Manipulation des controles"

    ''' <summary>
    ''' Clears the input mode, groups the controls and loads fixed values. It then gives the
    ''' resource tree the planning, hides the tree's top panel and blanks the counter label.
    ''' </summary>
    Public Sub Formulaire_Initialiser()
        _ModeSaisie = eModeSaisie.SYS_Saisie_Aucune
        Me.Formulaire_Grouper_Controles()
        Me.Formulaire_Charger_Valeurs_Fixes()
        Me.tvw_Ressources.oPlanning = _oPlanning
        Me.tvw_Ressources.pan_Haut.Visible = False
        lbl_Compteur.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Maps designer controls into arrays so other code can address sort level i or filter i by
    ''' index. Row i pairs txt_Sort i with rad_SortAsc i and rad_SortDesc i.
    ''' </summary>
    Public Sub Formulaire_Grouper_Controles()
        _tab_txt_Sort(0) = Me.txt_Sort0
        _tab_txt_Sort(1) = Me.txt_Sort1
        _tab_txt_Sort(2) = Me.txt_Sort2

        _tab_rad_SortAsc(0) = Me.rad_SortAsc0
        _tab_rad_SortAsc(1) = Me.rad_SortAsc1
        _tab_rad_SortAsc(2) = Me.rad_SortAsc2

        _tab_rad_SortDesc(0) = Me.rad_SortDesc0
        _tab_rad_SortDesc(1) = Me.rad_SortDesc1
        _tab_rad_SortDesc(2) = Me.rad_SortDesc2

        _tab_txt_Filtre(0) = Me.txt_Filtre0
        _tab_txt_Filtre(1) = Me.txt_Filtre1
        _tab_txt_Filtre(2) = Me.txt_Filtre2
        _tab_txt_Filtre(3) = Me.txt_Filtre3
        _tab_txt_Filtre(4) = Me.txt_Filtre4
        _tab_txt_Filtre(5) = Me.txt_Filtre5
        _tab_txt_Filtre(6) = Me.txt_Filtre6
        _tab_txt_Filtre(7) = Me.txt_Filtre7
        _tab_txt_Filtre(8) = Me.txt_Filtre8
        _tab_txt_Filtre(9) = Me.txt_Filtre9

        _tab_pop_Tache_Marqueur(0) = Me.Pop_Tache_Marqueur_1
        _tab_pop_Tache_Marqueur(1) = Me.Pop_Tache_Marqueur_2
        _tab_pop_Tache_Marqueur(2) = Me.Pop_Tache_Marqueur_3
        _tab_pop_Tache_Marqueur(3) = Me.Pop_Tache_Marqueur_4
        _tab_pop_Tache_Marqueur(4) = Me.Pop_Tache_Marqueur_5
        _tab_pop_Tache_Marqueur(5) = Me.Pop_Tache_Marqueur_6
        _tab_pop_Tache_Marqueur(6) = Me.Pop_Tache_Marqueur_7
        _tab_pop_Tache_Marqueur(7) = Me.Pop_Tache_Marqueur_8
        _tab_pop_Tache_Marqueur(8) = Me.Pop_Tache_Marqueur_9
        _tab_pop_Tache_Marqueur(9) = Me.Pop_Tache_Marqueur_10
    End Sub


#End Region

End Class
