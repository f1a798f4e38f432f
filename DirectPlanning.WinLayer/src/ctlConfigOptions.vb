' Provides the advanced options page that edits two per-user permissions kept in the planning's
' system registry: whether a user may store their login name, and their password, in their Windows
' profile. Controle_Initialiser sets the page title and its localisation key, and
' Controle_Localiser fills in the label texts. Controle_Charger and Controle_Sauvegarder read and
' write the same chapter, subchapter and key pair, so saved values load back unchanged. The
' CheckedChanged handler makes the password option depend on the name option.
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel

Public Class ctlConfigOptions

    Public Sub New(ByRef p_obag As clabag)
        MyBase.new(p_obag)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel de InitializeComponent().
    End Sub

    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()
        ' The localisation key and the title lookup below share the same key, _#2850.
        _strCode_Localisation = "_#2850"
        _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2850", "Configuration des options avancées")
    End Sub

    
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()
        ln_Securite.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1253", "Sécurité et droits d'accès")
        chk_Memo_Nom.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1254", "Autoriser chaque utilisateur à mémoriser son nom d'utilisateur (login) dans son profil Windows.")
        chk_Memo_Pwd.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1255", "Autoriser chaque utilisateur à mémoriser son mot de passe dans son profil Windows.")
    End Sub

    Public Overrides Function Controle_Charger(ByRef _oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)
        ' CBool requires the stored value to convert to Boolean. If setting Checked here changes
        ' its value, chk_Memo_Nom_CheckedChanged runs before the next line assigns the password
        ' box.
        chk_Memo_Nom.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eUtilisateur, eSousChapitreSysRegistre_General.SousChapitre_AVANCE, ecleSysRegistre_Avance.eAutorisation_Memo_Nom))
        chk_Memo_Pwd.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eUtilisateur, eSousChapitreSysRegistre_General.SousChapitre_AVANCE, ecleSysRegistre_Avance.eAutorisation_Memo_Pwd))
        Return True
    End Function

    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)
        ' The Boolean Checked state is written under the same keys that Controle_Charger reads.
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eUtilisateur, eSousChapitreSysRegistre_General.SousChapitre_AVANCE, ecleSysRegistre_Avance.eAutorisation_Memo_Nom, chk_Memo_Nom.Checked)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eUtilisateur, eSousChapitreSysRegistre_General.SousChapitre_AVANCE, ecleSysRegistre_Avance.eAutorisation_Memo_Pwd, chk_Memo_Pwd.Checked)
        Return True
    End Function

    Private Sub chk_Memo_Nom_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Memo_Nom.CheckedChanged
        ' A stored password requires a stored name. Unchecking the name clears and disables the
        ' password box. Checking the name only re-enables the password box and leaves it
        ' unchecked.
        If chk_Memo_Nom.Checked Then
            chk_Memo_Pwd.Enabled = True
        Else
            chk_Memo_Pwd.Checked = False
            chk_Memo_Pwd.Enabled = False
        End If

    End Sub
End Class
