Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Base commune des fiches de saisie (frmDetailRoot, frmAdvDetailRoot) : boutons Suivant / OK /
''' Annuler du panneau du bas et fermeture de la fiche. OK enregistre et ferme ; Suivant
''' enregistre et ouvre une nouvelle saisie ; Annuler abandonne ; la croix propose d'enregistrer
''' une saisie modifiée. La fiche se ferme sur OK quand une saisie a été enregistrée.
''' </summary>
Partial Public MustInherit Class frmSaisieRoot

#Region "Déclarations"
    Protected _oBag As claBag
    Protected _oLocal As ClaLocalisation
    Protected _oPlanning As ClaAppPlanning
    ' Mode de saisie (propriété : des fiches le lisent sous la forme _ModeSaisie())
    Protected Property _ModeSaisie As eModeSaisie = eModeSaisie.Consultation
    ' Vrai une fois la fiche configurée et remplie
    Protected _FormulaireCharge As Boolean = False
    ' Vrai dès qu'une saisie a été enregistrée
    Protected _SaisieEnregistree As Boolean = False
    ' Bouton par lequel la fiche est quittée
    Protected _Btn_OK_clic As Boolean = False
    Protected _Btn_Escape_clic As Boolean = False

    Private _blnMasqueSuivant As Boolean = False
#End Region

#Region "Constructeurs"
    Public Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' CancelButton a donné le résultat Cancel au bouton Annuler : Mono fermerait la fiche dès
        ' son clic, avant btn_Annuler_Click qui note l'abandon
        btn_Annuler.DialogResult = DialogResult.None
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        Me.New()
        _oBag = p_oBag
        If p_oBag IsNot Nothing Then _oLocal = p_oBag.Local
        _oPlanning = p_oPlanning
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Vrai : le bouton Suivant n'est jamais proposé.
    ''' </summary>
    Public Property Masque_Suivant() As Boolean
        Get
            Return _blnMasqueSuivant
        End Get
        Set(ByVal value As Boolean)
            _blnMasqueSuivant = value
            If value Then btn_Suivant.Visible = False
        End Set
    End Property

    ''' <summary>Fiche en lecture seule.</summary>
    Protected ReadOnly Property Mode_Consultation() As Boolean
        Get
            Return _ModeSaisie = eModeSaisie.Consultation
        End Get
    End Property
#End Region

#Region "Saisie"
    ''' <summary>
    ''' Enregistre la saisie ; p_Confirmer : demande d'abord à l'utilisateur. Vrai si la fiche
    ''' peut se fermer (saisie enregistrée ou enregistrement refusé par l'utilisateur).
    ''' </summary>
    Protected MustOverride Function f_Enregistrer_Saisie(ByVal p_Confirmer As Boolean) As Boolean

    ''' <summary>Abandonne la saisie en cours.</summary>
    Protected MustOverride Sub f_Abandonner_Saisie()

    ''' <summary>Ouvre une nouvelle saisie après un enregistrement par Suivant.</summary>
    Protected MustOverride Sub f_Saisie_Suivante()

    ''' <summary>
    ''' Boutons selon le mode : pas d'OK en consultation, Suivant en création et en duplication.
    ''' </summary>
    Protected Sub f_Agencer_Boutons()
        btn_OK.Visible = Not Mode_Consultation
        btn_Suivant.Visible = Not _blnMasqueSuivant AndAlso _
                              (_ModeSaisie = eModeSaisie.Creation OrElse _ModeSaisie = eModeSaisie.Duplication)
        If _oLocal Is Nothing Then Exit Sub
        btn_OK.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1026", "OK")
        btn_Suivant.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Enregistrer et suivant")
        If Mode_Consultation Then
            btn_Annuler.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
        Else
            btn_Annuler.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        End If
    End Sub

    ''' <summary>
    ''' Valide le contrôle actif : une saisie en cours de frappe est prise en compte.
    ''' </summary>
    Protected Sub f_ValidateActiveControl()
        If Me.ActiveControl IsNot Nothing Then Me.ValidateChildren(ValidationConstraints.Enabled)
    End Sub
#End Region

#Region "Fermeture"
    ''' <summary>
    ''' OK : la saisie est enregistrée, la fiche reste ouverte si l'enregistrement échoue.
    ''' Annuler : la saisie est abandonnée. Croix : l'enregistrement d'une saisie modifiée est
    ''' proposé.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If e.Cancel Then
            ' Fermeture déjà refusée (Mono : une zone refuse sa saisie) : rien n'est enregistré
            _Btn_OK_clic = False
        ElseIf _Btn_OK_clic Then
            f_ValidateActiveControl()
            If Not f_Enregistrer_Saisie(False) Then
                _Btn_OK_clic = False
                e.Cancel = True
            End If
        ElseIf _Btn_Escape_clic OrElse Not _FormulaireCharge OrElse Mode_Consultation Then
            f_Abandonner_Saisie()
        ElseIf Not f_Enregistrer_Saisie(True) Then
            e.Cancel = True
        End If

        If Not e.Cancel Then
            If _SaisieEnregistree Then
                Me.DialogResult = DialogResult.OK
            Else
                Me.DialogResult = DialogResult.Cancel
            End If
        End If
        MyBase.OnClosing(e)
    End Sub
#End Region

#Region "Evènements"
    ' Mono ne place pas les contrôles d'une fiche AutoSize qui ne grandit pas (fiche réduite par
    ' son code) : le panneau du bas resterait sous la fiche
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        If Me.AutoSize Then Me.LayoutEngine.Layout(Me, e)
    End Sub

    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_clic = True
        ' Une fiche modale se ferme par son résultat, sans la validation de tous ses champs que
        ' fait Mono à Close : la saisie est abandonnée
        If Me.Modal Then
            Me.DialogResult = DialogResult.Cancel
        Else
            Me.Close()
        End If
    End Sub

    Private Sub btn_Suivant_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Suivant.Click
        f_ValidateActiveControl()
        If f_Enregistrer_Saisie(False) Then f_Saisie_Suivante()
    End Sub
#End Region

End Class
