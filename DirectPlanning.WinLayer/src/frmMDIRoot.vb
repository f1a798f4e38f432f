' Base class for the MDI child windows of the planning application. The parameterized constructor
' stores the shared bag, its localisation object and the planning. It then builds a claAppDonnee
' data helper over the bag and the planning, and records a type string. Derived forms override the
' configuration and task-update hooks.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.BusinessLayer
Imports user_DirectPlanning.BusinessLayer
Imports CalreVo.DirectPlanning.BusinessLayer
Imports CalreVo.DirectPlanning.GanttLayer
Imports CalreVo.Kernel
Partial Public Class frmMDIRoot

#Region "Déclarations"
    Protected _oBag As claBag
    Protected _oLocal As ClaLocalisation
    Protected _oPlanning As ClaAppPlanning
    'Classe de gestion des données
    Protected _oAppDonnee As claAppDonnee
    'Fenetre principal pour avoir acces aux cal
    Protected _frmMain As frmMain
    Protected _MDIType As String = ""
#End Region
#Region "XXXX Initialization de la fenetre "

    Public ReadOnly Property MDIType() As String
        Get
            Return _MDIType
        End Get
    End Property
    Public Sub New()
        'App design
        InitializeComponent()
    End Sub
    Public Sub New(ByRef p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_MDIType As String)
        'App design
        InitializeComponent()

        '----------------
        'Recup des donnees
        '----------------
        _oBag = p_oBag
        _oLocal = p_oBag.Local

        Me._oPlanning = p_oPlanning
        '----------------
        'Classe de récuperation des donnéess
        '----------------
        _oAppDonnee = New claAppDonnee(_oBag, _oPlanning)
        _MDIType = p_MDIType
    End Sub
    Public Overloads Sub Dispose()

    End Sub

    ''' <summary>
    ''' Must run after the form has been given its MDI parent; if it runs earlier, _frmMain stays
    ''' Nothing. The parent is converted to frmMain at run time. The base version always returns
    ''' True.
    ''' </summary>
    Public Overridable Function Formulaire_Configurer() As Boolean
        'Recup du frmMain
        _frmMain = Me.MdiParent

        Return True
    End Function
#End Region

#Region "XXXX Fonctions standard pour fiche tache "

    ''' <summary>
    ''' These base hooks do nothing, so a derived form that does not override them ignores
    ''' task-change notifications.
    ''' </summary>
    Public Overridable Sub Formulaire_Mettre_A_Jour_Taches_Modifiees()

    End Sub

    Public Overridable Sub Formulaire_Mettre_A_jour_Ensemble_Taches(ByVal p_ModifTache As claModifTache)

    End Sub
#End Region
#Region "XXXXX  Accessors"
    Public ReadOnly Property Donnees() As claAppDonnee
        Get
            Return _oAppDonnee
        End Get
    End Property
#End Region

End Class
