' Builds the scheduling window and puts its visible text into the user's language. The constructor
' registers the form as the shared default instance and keeps the bag, its localization object and
' the planning. It clears the scheduler, reduced-form and parameter references, marks the
' solutions as invalid, and creates and configures the expert configuration form. Only then does
' the designer build the controls, after which every caption and column header is filled through
' GetText. DefInstance hides a disposed instance, and UnloadDefInstance disposes the instance and
' clears it.
Option Strict Off
Option Explicit On
Imports DirectPlanning.ClassLayer
Imports PLANNING.ORDONNANCEMENT.ALGO
Imports PLANNING.ORDONNANCEMENT.INPUT
Imports PLANNING.ORDONNANCEMENT.OUTPUT
Imports PLANNING.ORDONNANCEMENT.MISERECORDE
Imports PLANNING.ORDONNANCEMENT.RESOLUTION
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmOrdonnancementV3
    Inherits System.Windows.Forms.Form

#Region "Membres privés"

    ''' <summary>
    ''' Starts True and is set True again in the constructor, so a new form reports its solutions as
    ''' invalid until other code clears the flag; read from outside through estInvalide.
    ''' </summary>
    Private _invalide As Boolean = True
    ''' <summary>
    ''' Declared with upper bound 3, so it holds four Double values at indexes 0 to 3; Friend, so
    ''' other code in the same assembly can write it.
    ''' </summary>
    Friend _alphasUtilisateur(3) As Double
    Private _ordoSucces As Boolean = False

    ''' <summary>
    ''' Upper bound 1 gives two wait handles, at indexes 0 and 1.
    ''' </summary>
    Private _eventHandle(1) As System.Threading.EventWaitHandle
    ''' <summary>
    ''' Defaults to True and is forced to True again by the constructor.
    ''' </summary>
    Friend _batch As Boolean = True
    ''' <summary>
    ''' Grid colours come in pairs: a plain colour and a selected colour for unchosen rows, the same
    ''' for chosen rows, plus one separate initial colour.
    ''' </summary>
    Private _couleurNonChoisie As Color = Color.LightGray
    Private _couleurNonChoisieSelect As Color = Color.Gray
    Private _couleurChoisie As Color = Color.LightYellow
    Private _couleurChoisieSelect As Color = SystemColors.Highlight
    Private _couleurInitiale As Color = Color.Goldenrod

#End Region

#Region "Accesseur"

    Public Property frmMain As frmMain
        Get
            Return _oMain
        End Get
        Set(ByVal Value As frmMain)
            _oMain = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, and Option Strict is Off, so callers receive the Boolean boxed as
    ''' an Object.
    ''' </summary>
    Public ReadOnly Property estInvalide
        Get
            Return _invalide
        End Get
    End Property

    ''' <summary>
    ''' Neither the property nor the setter parameter has a type, so any value is accepted and
    ''' converted late-bound to the field's type when it is assigned.
    ''' </summary>
    Public Property numeroSolutionEnCours
        Get
            Return _numeroSolutionEnCours
        End Get
        Set(ByVal newValue)
            _numeroSolutionEnCours = newValue
        End Set
    End Property

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Does nothing when no instance is registered; otherwise it disposes the form and drops the
    ''' shared reference, so the next DefInstance call returns Nothing.
    ''' </summary>
    Public Shared Sub UnloadDefInstance()
        If Not (s_DefInstance Is Nothing) Then
            s_DefInstance.Dispose()
            s_DefInstance = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A disposed form still sits in s_DefInstance but is reported as Nothing, so callers must test
    ''' for Nothing instead of touching a closed window.
    ''' </summary>
    Public Shared ReadOnly Property DefInstance() As frmOrdonnancementV3
        Get
            If s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed = True Then
                Return Nothing
            End If
            Return s_DefInstance
        End Get
    End Property

    ''' <summary>
    ''' The order of steps matters: fields used by the expert form and by localization must be set
    ''' before those calls, and control-related calls must come after InitializeComponent.
    ''' </summary>
    Sub New(ByRef p_bag As claBag, ByRef p_planning As AppLayer.ClaAppPlanning)

        MyBase.New()
        ' Registered first, so DefInstance already returns this form while the rest of
        ' construction runs, because IsDisposed is False at that point.
        s_DefInstance = Me
        _batch = True

        _oBag = p_bag
        ' Formulaire_Localiser reads every string through _oLocal, so this must be set before the
        ' call at the end of the constructor.
        _oLocal = _oBag.Local
        _oPlanning = p_planning
        _oOrdo = Nothing
        _frmReduit = Nothing
        _param = Nothing
        _invalide = True
        'Récupération des paramètres d'affectation
        _frmConfigExpert = New frmOrdonnancementExpert(_oBag, _oPlanning, Me)
        ' Runs before InitializeComponent, so the expert form is configured while this form's
        ' designer controls do not exist yet; it receives Me as its owner reference.
        _frmConfigExpert.Formulaire_Configurer()


        'REQUIS POUR CONCEPTEUR WINFORMS
        InitializeComponent()

        ' Both calls touch designer controls, so they must follow InitializeComponent, or the
        ' control fields would still be Nothing.
        Formulaire_Grouper_Controles()
        Formulaire_Localiser()
    End Sub

#End Region

#Region "Procédures privées"

    Private Sub Formulaire_Grouper_Controles()

    End Sub

    Private Sub Formulaire_Localiser()
        ' Each call passes the resource ID, a text key and a French text. One key can serve
        ' several controls, for example _#0994 labels every quality column.
        tab_normal.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1008", "Résultats")
        lbl_EUi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1003", "Nombre d'OF en retard")
        lbl_ETi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1002", "Somme des retards")
        lbl_Cmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1000", "Date de fin de la dernière tâche")
        lbl_Lmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0999", "Plus grand retard")
        lbl_qualite.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0994", "Qualité")
        btn_voirSolution.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2439", "Sélectionner cette solution")
        EUi_Solution.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1019", "Sol.")
        EUi_qualite.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0994", "Qualité")
        EUi_nombre.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1021", "Nombre")
        ETi_solution.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1019", "Sol.")
        ETi_Qualite.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0994", "Qualité")
        ETi_Duree.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0650", "Durée")
        Cmax_Solution.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1019", "Sol.")
        Cmax_qualite.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0994", "Qualité")
        Cmax_date.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0932", "Date")
        Tmax_Solution.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1019", "Sol.")
        Tmax_qualite.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0994", "Qualité")
        Tmax_duree.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0650", "Durée")
        qual_Solution.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0993", "Solution")
        qual_Qualite.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0994", "Qualité")

        'Graphiques
        tab_graphique.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2440", "Graphiques")
        ' These items use the same lookup; they belong to the chart tab's context menu (copy, save
        ' image, reset zoom).
        mnu_copier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1048", "Copier")
        mnu_enregistrer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2441", "Enregistrer l'image sous…")
        mnu_unzoom.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2442", "Recadrer")

        tab_resultatsExpert.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2443", "Résultats expert")
        btn_voirSolution2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2439", "Sélectionner cette solution")
        exp_Solution.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0993", "Solution")
        exp_Lmax.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0999", "Plus grand retard")
        exp_Cmax.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1000", "Date de fin de la dernière tâche")
        exp_ETi.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1002", "Somme des retards")
        exp_EUi.HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2444", "Nombre d'OF en retard")

        tab_parametre.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2445", "Paramètres")
        GroupBox1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2446", "Paramètres de l'ordonnancement")
        lbl_nombreSolution.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2447", "Nombre de solutions")
        chk_limiterSolutions.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2448", "Limiter le nombre de solutions proposées")
        gpr_choixCritere.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2449", "Importance relative des critères de recherche")
        lbl_plusimportant.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2450", "Plus important")
        lbl_moinsimportant.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2451", "Moins important")
        lbl_chk_TSEUi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1003", "Nombre d'OF en retard")
        lbl_chk_TSETi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1002", "Somme des retards")
        lbl_chk_Cmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1000", "Date de fin de la dernière tâche")
        lbl_chk_Lmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0999", "Plus grand retard")

        ' Two separate lookups are joined with Environment.NewLine, so the check box caption shows
        ' on two lines: the option, then the algorithm name.
        chk_activerAG.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2452", "Activer la diversification ") & System.Environment.NewLine & _oLocal.GetText(My.Resources.ID_RES, "_#2453", "(Algorithme Génétique)")
        ' A separator " : " is added after the translated text, so the label reads as a prefix for
        ' the value shown next to it.
        lbl_rapide.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2454", "Qualité de l'ordonnancement") & " : "

        btn_ordonnancer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2455", "Ordonnancer")
        btn_fermer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
        lbl_invalide.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2456", "Les solutions ne sont plus valides. Veuillez relancer l'ordonnancement.")

        ' Sets the window title; it is localized like the controls, not taken from the designer.
        Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2457", "Ordonnancement v3")
        ' Both result tabs have their own red-solution notice, so the same key _#2458 fills two
        ' labels.
        lbl_rouge.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2458", "La solution actuellement projetée est affichée en rouge")
        lbl_rouge2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2458", "La solution actuellement projetée est affichée en rouge")
        btn_rafraichir.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2459", "Rafraîchir le classement")
        rdb_contribution.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2460", "Qualité des solutions")
        rdb_projection.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2461", "Nuage des solutions")
        grp_type.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2462", "Type de graphique")
        grp_analyse.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1596", "Critères")
        grp_projection.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2463", "Nuage")
        ' The criterion check boxes reuse the keys of the result labels (_#0999, _#1000, _#1002,
        ' _#1003), so each criterion carries the same wording everywhere.
        chk_analyseLmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0999", "Plus grand retard")
        chk_analyseCmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1000", "Date de fin de la dernière tâche")
        chk_analyseETi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1002", "Somme des retards")
        chk_analyseEUi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1003", "Nombre d'OF en retard")
        lbl_projAxeX.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2464", "Axe X")
        lbl_projAxeY.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2465", "Axe Y")

        chk_uniforme.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2466", "Considérer que tous les critères ont la même importance")

        chk_affNumero.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2467", "Afficher les numéros")
        chk_affectation.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2468", "Activer l'affectation automatique des machines")
        btn_configuration.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2469", "Configuration")
        ' The reset button takes its caption from key _#2429, which lies outside the _#24xx run
        ' used by the surrounding parameter controls.
        btn_RAZ_Configuration.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2429", "Valeur par défaut")
    End Sub

#End Region

End Class
