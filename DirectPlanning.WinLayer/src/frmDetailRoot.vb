Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Base des fiches de détail ouvertes depuis une liste simple (frmListeRoot) : la fiche dérivée
''' lit et écrit elle-même ses données ; la base enchaîne la configuration, le chargement de
''' l'élément, l'enregistrement et le rafraîchissement de la liste parente.
''' </summary>
Public Class frmDetailRoot
    Inherits frmSaisieRoot

#Region "Déclarations"
    ' Liste qui a ouvert la fiche, rafraîchie après chaque enregistrement
    Protected _frmListeParent As frmListeRoot
    ' Identifiant de l'élément ouvert (Formulaire_Configurer_Identifiant / _Libelle)
    Protected _IdModif As Integer
    ' Table de libellés de la fiche ouverte par Formulaire_Configurer_Libelle
    Protected _TableLibelles As eTableLibelles
    ' Élément de Formulaire_Configurer_Identifiant à charger à l'ouverture de la fiche
    Private _blnChargementEnAttente As Boolean = False
#End Region

#Region "Constructeurs"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_frmListeParent As frmListeRoot)
        MyBase.New(p_oBag, p_oPlanning)
        _frmListeParent = p_frmListeParent
    End Sub
#End Region

#Region "Configuration"
    ''' <summary>
    ''' Mode de saisie de la fiche.
    ''' </summary>
    Public Overridable Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        _ModeSaisie = p_Mode
        _FormulaireCharge = False
        _Btn_OK_clic = False
        _Btn_Escape_clic = False
        f_Agencer_Boutons()
        Return True
    End Function

    ''' <summary>
    ''' Configure la fiche pour l'élément p_Identifiant, sans toucher à ses champs ; elle s'ouvre
    ''' sur lui (nouvelle saisie en création, copie en duplication, chargement sinon), sauf si la
    ''' fiche dérivée l'a chargé elle-même entre-temps (frmDetailListeParametrable).
    ''' </summary>
    Public Overridable Function Formulaire_Configurer_Identifiant(ByVal p_Mode As eModeSaisie, ByVal p_Identifiant As Integer) As Boolean
        If Not Formulaire_Configurer(p_Mode) Then Return False
        _IdModif = p_Identifiant
        _blnChargementEnAttente = True
        Return True
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If _blnChargementEnAttente AndAlso Not _FormulaireCharge Then
            Select Case _ModeSaisie
                Case eModeSaisie.Creation
                    Formulaire_Saisie_Initialiser()
                Case eModeSaisie.Duplication
                    Formulaire_Saisie_Dupliquer(_IdModif)
                Case Else
                    Formulaire_Saisie_Charger(_IdModif)
            End Select
            _FormulaireCharge = True
        End If
        _blnChargementEnAttente = False
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Fiche de saisie du libellé d'un élément d'une table : ouverte sur l'élément p_Id.
    ''' </summary>
    Public Overridable Function Formulaire_Configurer_Libelle(ByVal p_Mode As eModeSaisie, _
                                                              ByVal p_TableLibelles As eTableLibelles, _
                                                              ByVal p_Id As Integer) As Boolean
        _TableLibelles = p_TableLibelles
        Return Formulaire_Configurer_Identifiant(p_Mode, p_Id)
    End Function

    ''' <summary>Libellés des boutons.</summary>
    Protected Overridable Sub Formulaire_Localiser()
        f_Agencer_Boutons()
    End Sub

    ''' <summary>Disposition de la fiche selon le mode de saisie.</summary>
    Protected Overridable Sub Formulaire_Agencer()
        f_Agencer_Boutons()
    End Sub
#End Region

#Region "Saisie"
    ''' <summary>
    ''' Nouvelle saisie : le premier champ de la fiche prend le focus.
    ''' </summary>
    Protected Overridable Sub Formulaire_Saisie_Initialiser()
        Me.SelectNextControl(Me, True, True, True, True)
    End Sub

    ''' <summary>Élément p_Code chargé dans la fiche : la fiche dérivée lit elle-même ses données.</summary>
    Protected Overridable Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)
    End Sub

    ''' <summary>
    ''' Copie de l'élément p_Code : chargé puis saisi comme un nouvel élément.
    ''' </summary>
    Protected Overridable Sub Formulaire_Saisie_Dupliquer(ByVal p_Code As Object)
        Formulaire_Saisie_Charger(p_Code)
        _ModeSaisie = eModeSaisie.Duplication
    End Sub

    ''' <summary>
    ''' Enregistre la saisie (après confirmation si p_Confirmer) et rafraîchit la liste parente.
    ''' Vrai si la fiche peut se fermer ; l'utilisateur qui refuse l'enregistrement la ferme sans
    ''' enregistrer.
    ''' </summary>
    Protected Overridable Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        If p_Confirmer Then
            Select Case MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#1560", "Voulez-vous enregistrer les modifications apportées ?"), _
                                        Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.No
                    Return True
                Case DialogResult.Cancel
                    Return False
            End Select
        End If
        _SaisieEnregistree = True
        If _frmListeParent IsNot Nothing Then _frmListeParent.Formulaire_Raffraichir_Liste()
        Return True
    End Function

    ''' <summary>
    ''' Enregistrement demandé par l'utilisateur (bouton, menu de la fiche) : sans confirmation.
    ''' </summary>
    Protected Function Formulaire_Saisie_Enregistrer() As Boolean
        Return Formulaire_Saisie_Enregistrer(False)
    End Function

    ''' <summary>Abandon de la saisie en cours.</summary>
    Protected Overridable Sub Formulaire_Saisie_Abandonner()
        _FormulaireCharge = False
    End Sub
#End Region

#Region "Fermeture"
    Protected Overrides Function f_Enregistrer_Saisie(ByVal p_Confirmer As Boolean) As Boolean
        Return Formulaire_Saisie_Enregistrer(p_Confirmer)
    End Function

    Protected Overrides Sub f_Abandonner_Saisie()
        Formulaire_Saisie_Abandonner()
    End Sub

    Protected Overrides Sub f_Saisie_Suivante()
        _ModeSaisie = eModeSaisie.Creation
        Formulaire_Agencer()
        Formulaire_Saisie_Initialiser()
    End Sub
#End Region

End Class
