#Region " Imports "

Imports CalreVo.Controls
Imports CalreVo.Kernel

#End Region

Public Class frmAdminLogin

#Region " Attributes "

    Private _oBag As claBag 'Variable permettant la gestion des variables de session
    Private _oLocal As ClaLocalisation 'Gestionnaire de langues
    Private _Login As String = "" 'Login de l'administrateur
    Private _Password As String = "" 'Mot de passe
    Private _ModeSaisie As eModeSaisie 'Mode de saisie
    Private _Btn_OK_clic As Boolean = False 'Indicateur de clic sur le bouton Ok
    Private _Btn_Escape_clic As Boolean = False 'Indicateur de clic sur le bouton Echap
    Private _XScaleFactor As Single = 0.0F
    Private _YScaleFactor As Single = 0.0F

#End Region

#Region " Properties "

    Public Property Login() As String
        Get
            Return Me._Login
        End Get
        Set(ByVal Value As String)
            Me._Login = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return Me._Password
        End Get
        Set(ByVal Value As String)
            Me._Password = Value
        End Set
    End Property

#End Region

#Region " Constructors "

    ''' <summary>
    ''' With this constructor _oBag and _oLocal stay Nothing, and Formulaire_Localiser needs
    ''' _oLocal.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal p_oBag As claBag)
        Me._oBag = p_oBag 'Mise à jour des variables de session
        ' p_oBag is dereferenced here, so it must not be Nothing.
        Me._oLocal = p_oBag.Local 'Mise à jour du gestionnaire de langue

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Formulaire_Localiser() 'Localisation de la fenêtre
        Call SystemTools.SetScaleFactor(Me, Me._XScaleFactor, Me._YScaleFactor)
    End Sub

#End Region

#Region " Form load "

    Private Sub frmAdminLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Localisation de la fenêtre
        Call Me.Formulaire_Localiser()
    End Sub

    Private Sub frmAdminLogin_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'Initialisation de la saisie
        Me.txt_Password.Select()
        ' Activated fires each time the dialog regains focus, so the password box gets focus back
        ' each time, for instance after an error message.
        Me.txt_Password.Focus()
    End Sub

#End Region

#Region " Keyboard Management "

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then 'Touche Entrée
            ' KeyPreview is set in the designer, so Enter reaches the form even when a text box
            ' has focus, and goes through the same OK path as the button.
            Call btn_Ok_Click(Me, New System.EventArgs) 'Validation de l'identification
        ElseIf e.KeyCode = Keys.Escape Then 'Touche Echap
            'Forçage de la sortie sans enregistrer
            Me.Close() 'Fermeture de la fenêtre
        End If
    End Sub

#End Region

#Region " Fermeture de la fenêtre "

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Every close that does not come through btn_Ok_Click, including Annuler and Escape, ends
        ' with Cancel.
        If Me._Btn_OK_clic = False Then 'Clic sur le bouton Annuler ou Echap
            Me.DialogResult = DialogResult.Cancel 'Annulation de la saisie
        Else 'Clic sur le bouton OK
            'Test de la validité du formulaire
            If Me.Formulaire_Saisie_Valider Then 'Saisie correcte
                Me.DialogResult = DialogResult.OK 'Validation de la saisie
            Else
                ' Clearing the flag makes a later Annuler or Escape close count as a cancel
                ' instead of validating again.
                Me._Btn_OK_clic = False 'Saisie invalidée
                ' Cancelling the close keeps the dialog open so the user can correct the entry
                ' shown in the error box.
                e.Cancel = True 'Maintien l'affichage de la fenêtre
            End If
        End If
    End Sub

#End Region

#Region " Localisation de la fenêtre "

    Private Sub Formulaire_Localiser()
        'Libellés
        Me.txt_Password.LabelText = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2390", "Mot de passe d'administration des bases", New String() {}) 'Mot de passe d'administration des bases
        Me.txt_Confirm.LabelText = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2391", "Confirmation de ce mot de passe", New String() {}) 'Confirmation de ce mot de passe
        Me.btn_Annuler.Text = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#0681", "Annuler", New String() {}) 'Annuler
    End Sub

#End Region

#Region " Configuration de la fenêtre "

    'Configuration de la fenêtre
    Public Function Formulaire_Configurer(ByVal p_ModeSaisie As eModeSaisie) As Boolean
        'Mémorisation du mode de saisie
        Me._ModeSaisie = p_ModeSaisie

        'Configuration de la fenêtre
        If Me._ModeSaisie = eModeSaisie.Saisie Then 'Accès à l'administration des bases
            Me.Text = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2808", "Contrôle d'accès", New String() {}) 'Contrôle d'accès
            Me.lbl_Acces.Visible = False
            Me.txt_Confirm.Visible = False
            Me.btn_Ok.Text = "OK"
            ' _YScaleFactor starts at 0 and is only passed to SetScaleFactor in the bag
            ' constructor. A factor of 1.25 gives a height of 275.
            Me.Height = CInt(220 * Me._YScaleFactor)
            Me.btn_Ok.Top = 140
            Me.btn_Annuler.Top = Me.btn_Ok.Top
            Me.txt_Password.Top = 90
            Me.btn_Ok.Width = Me.btn_Annuler.Width
            ' The OK button sits left of Annuler with a 6 pixel gap. With Annuler at 349, width 75
            ' and factors of 1, OK gets width 75 and Left 268.
            Me.btn_Ok.Left = CInt(Me.btn_Annuler.Left - Me.btn_Ok.Width - (6 * Me._XScaleFactor))
            ' Password must be set before Formulaire_Configurer for this pre-fill to show it.
            Me.txt_Password.BoxText = Me._Password
        Else 'Définition du mot de passe
            Me.Text = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2809", "Accès à l'administration des bases", New String() {}) 'Accès à l'administration des bases
            Me.lbl_Acces.Text = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2810", "L'administration des bases permet de gérer l'intégralité des bases DirectPlanning locales à cet ordinateur.", New String() {}) 'L'administration des bases permet de gérer l'intégralité des bases DirectPlanning locales à cet ordinateur.
            ' Only FirstConnexion adds the first-access text. Any other non-Saisie mode is treated
            ' as a reset.
            If Me._ModeSaisie = eModeSaisie.FirstConnexion Then 'Premier accès
                Me.lbl_Acces.Text &= Environment.NewLine & Environment.NewLine & Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2811", "C'est votre premier accès à cette administration des bases.", New String() {}) 'C'est votre premier accès à cette administration des bases.
                Me.lbl_Acces.Text &= " " & Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2812", "Vous devez définir un mot de passe d'administration.", New String() {}) 'Vous devez définir un mot de passe d'administration.
            Else
                Me.lbl_Acces.Text &= Environment.NewLine & Environment.NewLine & Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2813", "Vous avez demandé à re-définir le mot de passe d'accès à l'administration des bases.", New String() {}) 'Vous avez demandé à re-définir le mot de passe d'accès à l'administration des bases.
            End If
            Me.lbl_Acces.Text &= Environment.NewLine & Environment.NewLine & Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2814", "Ce mot de passe vous sera demandé lors des futurs accès à cette administration des bases.", New String() {}) 'Ce mot de passe vous sera demandé lors des futurs accès à cette administration des bases.
            Me.btn_Ok.Text = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#1839", "Définir le mot de passe", New String() {}) 'Définir le mot de passe
        End If

        'Retour de fonction
        Formulaire_Configurer = True
    End Function

#End Region

#Region " Contrôles de la saisie "

    ''' <summary>
    ''' The checks run in order, length, then mode, empty confirmation, mismatch, same as old. The
    ''' first failure shows its message, focuses the offending box and returns False.
    ''' </summary>
    Private Function Formulaire_Saisie_Valider() As Boolean
        Dim v_Message As String = ""
        Dim v_Titre As String = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#1371", "Erreur de saisie", New String() {}) 'Erreur de saisie

        'Test du mot de passe 1
        If Me.txt_Password.Text.Length < 3 OrElse Me.txt_Password.Text.Length > 10 Then 'Erreur de mot de passe
            ' An empty entry has length 0 and fails here too. Lengths 3 to 10 inclusive pass.
            v_Message = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2815", "Le mot de passe doit être renseigné et comporter de 3 à 10 caractères.", New String() {}) 'Le mot de passe doit être renseigné et comporter de 3 à 10 caractères.
            MessageBox.Show(Me, v_Message, v_Titre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txt_Password.Select()
            Me.txt_Password.Focus()
            Return False
        ElseIf Me._ModeSaisie = eModeSaisie.Saisie Then 'Mode de contrôle d'accès
            ' In access-control mode this form compares the entry with no stored value. It only
            ' hands the entry back through Password.
            Me._Password = Me.txt_Password.BoxText
            Return True
        ElseIf Me.txt_Confirm.Text.Length = 0 Then 'Confirmation non saisie
            v_Message = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2392", "Vous devez confirmer le mot de passe saisi.", New String() {}) 'Vous devez confirmer le mot de passe saisi.
            MessageBox.Show(Me, v_Message, v_Titre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txt_Confirm.Select()
            Me.txt_Confirm.Focus()
            Return False
        ElseIf Not Me.txt_Password.Text = Me.txt_Confirm.Text Then 'Erreur de confirmation
            v_Message = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2393", "Erreur dans la confirmation du mot de passe.", New String() {}) 'Erreur dans la confirmation du mot de passe.
            MessageBox.Show(Me, v_Message, v_Titre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txt_Confirm.Select()
            Me.txt_Confirm.Focus()
            Return False
        ElseIf Me.txt_Password.BoxText = Me._Password Then
            v_Message = Me._oLocal.GetText(CInt(My.Resources.ID_RES), "_#2816", "Le nouveau mot de passe doit être différent de l'ancien.", New String() {}) 'Le nouveau mot de passe doit être différent de l'ancien.
            MessageBox.Show(Me, v_Message, v_Titre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txt_Password.Select()
            Me.txt_Password.Focus()
            Return False
        Else 'Mot de passe correct
            Me._Password = Me.txt_Password.BoxText
            Return True
        End If
    End Function

#End Region

#Region " Boutons OK & Annuler "

    Private Sub btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ok.Click
        ' The flag must be set before Close, because OnClosing reads it to decide whether to
        ' validate.
        Me._Btn_OK_clic = True 'Clic sur le bouton Ok
        Me.Close() 'Fermeture de la fenêtre
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        'Forçage de la sortie sans enregistrer
        Me.Close() 'Fermeture de la fenêtre
    End Sub

#End Region

End Class
