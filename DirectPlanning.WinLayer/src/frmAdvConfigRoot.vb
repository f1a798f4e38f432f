Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Base des fenêtres de configuration à rubriques : un menu (_oMenuListe) à gauche, et à droite le
''' contrôle de configuration (ctlConfigBase) de la rubrique choisie. Chaque contrôle est créé une
''' fois (f_Creation_Controle, f_AfficheControle), initialisé et chargé depuis le planning, puis
''' gardé : OK valide et sauvegarde tous les contrôles créés.
''' </summary>
Partial Public Class frmAdvConfigRoot

#Region "Déclarations"
    ' Contrôles de configuration créés, par clé de rubrique
    Protected _olstConfigControles As New SortedDictionary(Of Integer, ctlConfigBase)
    ' Vrai : les contrôles sont sauvegardés de la dernière clé à la première
    Protected _blnEnregistrementInverse As Boolean = False

    Private _strCodeLocalisation As String = String.Empty
    Private _strTitre As String = String.Empty
    Private _blnForceActualisation As Boolean = False
    Private _blnForceActualisationAlerte As Boolean = False
#End Region

#Region "Constructeurs"
    Public Sub New()
        MyBase.New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        _blnConfirmerEnregistrement = True
    End Sub

    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New(p_oBag)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        _blnConfirmerEnregistrement = True
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>Code de localisation du titre de la fenêtre.</summary>
    Public Property Code_Localisation() As String
        Get
            Return _strCodeLocalisation
        End Get
        Set(ByVal value As String)
            _strCodeLocalisation = value
        End Set
    End Property

    ''' <summary>Titre de la fenêtre (texte par défaut de Code_Localisation).</summary>
    Public Property Titre() As String
        Get
            Return _strTitre
        End Get
        Set(ByVal value As String)
            _strTitre = value
        End Set
    End Property

    ''' <summary>
    ''' Vrai quand une rubrique modifiée demande que le planning soit recalculé et réaffiché.
    ''' </summary>
    Public Property Force_Actualisation() As Boolean
        Get
            Return _blnForceActualisation
        End Get
        Set(ByVal value As Boolean)
            _blnForceActualisation = value
        End Set
    End Property

    ''' <summary>
    ''' Vrai quand une rubrique modifiée demande que les alertes des tâches soient recalculées.
    ''' </summary>
    Public Property Force_Actualisation_Alerte() As Boolean
        Get
            Return _blnForceActualisationAlerte
        End Get
        Set(ByVal value As Boolean)
            _blnForceActualisationAlerte = value
        End Set
    End Property
#End Region

#Region "Formulaire"
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        If Not MyBase.Formulaire_Configurer(p_Mode) Then Return False
        Formulaire_Localiser()
        _FormulaireCharge = True
        Return True
    End Function

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
        Me.Text = GetTitre()
    End Sub

    ''' <summary>Titre localisé de la fenêtre.</summary>
    Protected Overridable Function GetTitre() As String
        If _oLocal Is Nothing OrElse _strCodeLocalisation.Length = 0 Then Return _strTitre
        Return _oLocal.GetText(My.Resources.ID_RES, _strCodeLocalisation, _strTitre)
    End Function

    ''' <summary>
    ''' Vrai : le menu et le bouton OK sont utilisables ; Faux : la fenêtre est verrouillée sur
    ''' la rubrique affichée.
    ''' </summary>
    Public Overridable Sub verrouilleFormulaire(ByVal p_Actif As Boolean)
        _oMenuListe.Enabled = p_Actif
        btn_OK.Enabled = p_Actif
    End Sub
#End Region

#Region "Contrôles de configuration"
    ''' <summary>
    ''' Affiche le contrôle de la rubrique p_index (créé par une fenêtre dérivée).
    ''' </summary>
    Protected Overridable Function f_Creation_Controle(ByVal p_index As Integer) As Boolean
        Return f_AfficheControle(p_index, Nothing)
    End Function

    ''' <summary>
    ''' Affiche le contrôle de la clé p_index. p_ctlConfig est le contrôle à créer pour cette clé :
    ''' la première fois il est initialisé, chargé depuis le planning et gardé ; ensuite le contrôle
    ''' gardé est réaffiché (p_ctlConfig peut être Nothing). Faux si la clé n'a pas de contrôle.
    ''' </summary>
    Protected Function f_AfficheControle(ByVal p_index As Integer, ByVal p_ctlConfig As ctlConfigBase) As Boolean
        If p_ctlConfig IsNot Nothing Then
            If _olstConfigControles.ContainsKey(p_index) Then
                If _olstConfigControles(p_index) IsNot p_ctlConfig Then p_ctlConfig.Dispose()
            Else
                p_ctlConfig.Formulaire_Conteneur = Me
                p_ctlConfig.Controle_Initialiser()
                ' Une rubrique encore sans configuration (entité non configurée) garde son
                ' contrôle, vide, pour être activée
                p_ctlConfig.Controle_Charger(_oPlanning)
                _olstConfigControles.Add(p_index, p_ctlConfig)
            End If
        End If
        If Not _olstConfigControles.ContainsKey(p_index) Then Return False

        Dim l_ctlAffiche As ctlConfigBase = _olstConfigControles(p_index)
        For Each l_oControle As Control In splContenu.Panel1.Controls
            If l_oControle IsNot l_ctlAffiche Then l_oControle.Visible = False
        Next
        If Not splContenu.Panel1.Controls.Contains(l_ctlAffiche) Then
            l_ctlAffiche.Dock = DockStyle.Fill
            splContenu.Panel1.Controls.Add(l_ctlAffiche)
        End If
        l_ctlAffiche.Visible = True
        l_ctlAffiche.BringToFront()
        If l_ctlAffiche.Titre.Length > 0 Then
            Me.Text = GetTitre() & " - " & l_ctlAffiche.Titre
        Else
            Me.Text = GetTitre()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Valide puis sauvegarde chaque contrôle créé dans le planning ; s'arrête au premier refus.
    ''' </summary>
    Protected Overridable Function Formulaire_Sauvegarder(ByVal p_Planning As ClaAppPlanning) As Boolean
        Dim l_lstControles As New List(Of ctlConfigBase)(_olstConfigControles.Values)

        If _blnEnregistrementInverse Then l_lstControles.Reverse()
        For Each l_oControle As ctlConfigBase In l_lstControles
            If Not l_oControle.Controle_Valider(p_Planning) Then
                f_AfficheControle(f_Cle_Controle(l_oControle), Nothing)
                Return False
            End If
        Next
        For Each l_oControle As ctlConfigBase In l_lstControles
            If Not l_oControle.Controle_Sauvegarder(p_Planning) Then Return False
        Next
        Return True
    End Function

    ' Clé d'un contrôle créé
    Private Function f_Cle_Controle(ByVal p_oControle As ctlConfigBase) As Integer
        For Each l_oPaire As KeyValuePair(Of Integer, ctlConfigBase) In _olstConfigControles
            If l_oPaire.Value Is p_oControle Then Return l_oPaire.Key
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Enregistre la configuration (après confirmation si p_Confirmer) ; vrai si elle est
    ''' sauvegardée.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        If p_Confirmer AndAlso MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#1530", "Etes-vous sûr de vouloir enregistrer ces valeurs ?"), _
                                              GetTitre(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return False
        _SaisieEnregistree = Formulaire_Sauvegarder(_oPlanning)
        Return _SaisieEnregistree
    End Function

    ''' <summary>Abandon : chaque contrôle créé annule sa saisie.</summary>
    Protected Overrides Sub Formulaire_Saisie_Abandonner()
        MyBase.Formulaire_Saisie_Abandonner()
        For Each l_oControle As ctlConfigBase In _olstConfigControles.Values
            l_oControle.Controle_Annuler()
        Next
    End Sub
#End Region

#Region "Evènements"
    Private Sub _oMenuListe_ElementClick(ByVal p_intIndex As Integer) Handles _oMenuListe.ElementClick
        f_Creation_Controle(p_intIndex)
    End Sub
#End Region

End Class
