Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Base des contrôles de configuration affichés par une frmAdvConfigRoot : la fenêtre les
''' initialise (Controle_Initialiser), les charge depuis le planning (Controle_Charger), puis les
''' valide et les sauvegarde (Controle_Valider, Controle_Sauvegarder) ou les annule. Une
''' confirmation demandée par le contrôle passe à la fenêtre par l'évènement Confirmation.
''' </summary>
Public Class ctlConfigBase
    Inherits UserControl

#Region "Déclarations"
    Private _oBag As claBag
    ' Fenêtre de configuration qui affiche le contrôle
    Protected _frmFormConteneur As frmAdvConfigRoot
    ' Titre du contrôle et son code de localisation
    Protected _strTitre As String = String.Empty
    Protected _strCode_Localisation As String = String.Empty

    Private _blnCharge As Boolean = False

    Public Event Confirmation(ByRef e As EventConfigConfirmation)
#End Region

#Region "Constructeurs"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByRef p_oBag As claBag)
        MyBase.New()
        _oBag = p_oBag
    End Sub
#End Region

#Region "Propriétés"
    Public ReadOnly Property Bag() As claBag
        Get
            Return _oBag
        End Get
    End Property

    Public Property Formulaire_Conteneur() As frmAdvConfigRoot
        Get
            Return _frmFormConteneur
        End Get
        Set(ByVal value As frmAdvConfigRoot)
            _frmFormConteneur = value
        End Set
    End Property

    Public ReadOnly Property Titre() As String
        Get
            Return _strTitre
        End Get
    End Property

    Public ReadOnly Property Code_Localisation() As String
        Get
            Return _strCode_Localisation
        End Get
    End Property
#End Region

#Region "Cycle du contrôle"
    ''' <summary>Initialise le contrôle : ses libellés sont localisés.</summary>
    Public Overridable Sub Controle_Initialiser()
        _blnCharge = False
        Controle_Localiser()
    End Sub

    ''' <summary>Libellés du contrôle : le titre localisé par son code s'il en a un.</summary>
    Protected Overridable Sub Controle_Localiser()
        If _oBag IsNot Nothing AndAlso _strCode_Localisation.Length > 0 Then
            _strTitre = _oBag.Local.GetText(My.Resources.ID_RES, _strCode_Localisation, _strTitre)
        End If
    End Sub

    ''' <summary>Chargement depuis le planning.</summary>
    Public Overridable Function Controle_Charger(ByRef p_oPlanning As ClaAppPlanning) As Boolean
        _blnCharge = True
        Return True
    End Function

    ''' <summary>Validation de la saisie : les contrôles de saisie valident leur contenu.</summary>
    Public Overridable Function Controle_Valider(ByRef p_oPlanning As ClaAppPlanning) As Boolean
        Return Me.ValidateChildren(ValidationConstraints.Enabled)
    End Function

    ''' <summary>Sauvegarde dans le planning.</summary>
    Public Overridable Function Controle_Sauvegarder(ByRef p_oPlanning As ClaAppPlanning) As Boolean
        Return _blnCharge
    End Function

    ''' <summary>Abandon de la saisie : le contrôle devra être rechargé.</summary>
    Public Overridable Function Controle_Annuler() As Boolean
        _blnCharge = False
        Return True
    End Function

    ''' <summary>
    ''' Demande une confirmation à la fenêtre de configuration (e.Cancel : refusée).
    ''' </summary>
    Protected Sub f_Confirmation(ByRef e As EventConfigConfirmation)
        RaiseEvent Confirmation(e)
    End Sub
#End Region

End Class

''' <summary>
''' Confirmation demandée par un contrôle de configuration : ce qui la demande (Objet, Numero), sa
''' nature, et la réponse (Cancel : refusée).
''' </summary>
Public Class EventConfigConfirmation
    Inherits EventArgs

    Private _oObjet As Object
    Private _eTypeConfirmation As eTypeConfirmation
    Private _intNumero As Integer
    Private _blnCancel As Boolean = False

    Public Property Objet() As Object
        Get
            Return _oObjet
        End Get
        Set(ByVal value As Object)
            _oObjet = value
        End Set
    End Property

    Public Property TypeConfirmation() As eTypeConfirmation
        Get
            Return _eTypeConfirmation
        End Get
        Set(ByVal value As eTypeConfirmation)
            _eTypeConfirmation = value
        End Set
    End Property

    Public Property Numero() As Integer
        Get
            Return _intNumero
        End Get
        Set(ByVal value As Integer)
            _intNumero = value
        End Set
    End Property

    Public Property Cancel() As Boolean
        Get
            Return _blnCancel
        End Get
        Set(ByVal value As Boolean)
            _blnCancel = value
        End Set
    End Property

End Class
