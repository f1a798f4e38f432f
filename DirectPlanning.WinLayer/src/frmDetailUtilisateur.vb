#Region " Imports "

Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports vsRes = DirectPlanning.WinLayer.My.Resources.Resources

#End Region

''' <summary>
''' Detail form for creating, duplicating or editing one planning user. It moves the form's fields
''' into ClasseGestion.Enregistrement and back, and keeps two check trees of allowed display modes
''' and parametrable lists. Every unchecked node is stored as a forbidden entry. On save it also
''' refreshes the matching in-memory claUser and its options control. Access level lives in the
''' radio Tags, and privileges are bit flags held in the checkbox Tags.
''' </summary>
Public Class frmDetailUtilisateur

#Region " Déclaration des variables "

    Private _oDsSource As dsSysUser
    Private _oRowUtilisateur As dsSysUser.SYS_USERRow
    Private _oDsModeAffichage As dsModeAffichage0
    Private _odsListeParam As dsListeParametrable0
    ''' <summary>
    ''' Key of the last default display mode that was accepted. It is used to put the combo back
    ''' when the user picks a mode that is not allowed.
    ''' </summary>
    Private _prevKey As Integer
    Private _strTitre As String

    ''' <summary>
    ''' Created in Formulaire_Configurer rather than in the constructor, and hosted in the
    ''' pag_Options tab page.
    ''' </summary>
    Private _ctlOptions As ctlConfigOptionsPlanning

    ''' <summary>
    ''' Stored in NIVEAU_ACCES_PLANNING through the radio Tags. Note that the order is reversed:
    ''' rdo_Niveau_1 holds 4, and rdo_Niveau_4 holds 1.
    ''' </summary>
    Private Const CONST_SUPER_UTILISATEUR As Integer = 4
    Private Const CONST_ACCESS_MODIFICATION As Integer = 3
    Private Const CONST_ACCESS_MODIFICATION_RESTREINTE As Integer = 2
    Private Const CONST_ACCESS_CONSULTATION As Integer = 1

#End Region

#Region " Constructeurs "

    ''' <summary>
    ''' Caches the display-mode and parametrable-list datasets from the planning, since the check
    ''' trees are built from them. It sets the window title and creates the management class. It
    ''' also names LOGIN as the code field for the base form.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, _
                      ByRef p_dsSource As dsSysUser, _
                      ByRef p_oPlanning As AppLayer.ClaAppPlanning, _
                      ByRef p_frmListeParent As frmAdvListeRoot)

        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Configuration des variables
        _oDsSource = p_dsSource

        _oDsModeAffichage = p_oPlanning.dsModeAffichage
        _odsListeParam = p_oPlanning.dsListeParametrable

        _strTitreFenetre = _oBag.Local.GetText(vsRes.ID_RES, "_#1817", "Utilisateur")
        _oClassGestion = New claAppGestionUtilisateur(_oBag, _oPlanning)
        _strNomChampCode = "LOGIN"

        _strTitre = _oBag.Local.GetText(vsRes.ID_RES, "_#1818", "Gestion des utilisateurs")

        ' Must run after InitializeComponent, because it writes Tags on controls that the designer
        ' creates.
        f_Configuration_Controles()

    End Sub

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Typed view of the base field _oClassGestion, which the constructor always sets to a
    ''' claAppGestionUtilisateur.
    ''' </summary>
    Public ReadOnly Property ClasseGestion() As claAppGestionUtilisateur
        Get
            Return CType(_oClassGestion, claAppGestionUtilisateur)
        End Get
    End Property

#End Region

#Region " Commandes du formulaire "

    ' Configure le formulaire en mode ajout ou modification
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_Code As Object = Nothing) As Boolean

        ' si pas bonne config : exit
        If Not MyBase.Formulaire_Configurer(p_Mode, p_Code) Then Return False

        _ctlOptions = New ctlConfigOptionsPlanning(_oBag)
        pag_Options.Controls.Add(_ctlOptions)
        _ctlOptions.Visible = True
        _ctlOptions.Dock = System.Windows.Forms.DockStyle.Fill

        If p_Mode = eModeSaisie.Ajout Then

            Formulaire_Saisie_Initialiser()

        ElseIf p_Mode = eModeSaisie.Duplication Then

            Formulaire_Saisie_Dupliquer(CStr(p_Code))

        Else

            Formulaire_Saisie_Charger(p_Code)

        End If

        Formulaire_Agencer()
        Formulaire_Localiser()
        ' Called with no code here, so in Duplication mode it returns at once and keeps the trees
        ' already filled from the duplicated user.
        f_Chargement_Affichage_Autoriser()
        ' From here on, the BeforeCheck handlers stop ignoring events and start raising
        ' _blnModification.
        _FormulaireCharge = True

        If Me.txt_Login.CanFocus Then
            Me.ActiveControl = Me.txt_Login
        End If

        Return True

    End Function

    ' Localise les chaînes du formulaire
    Protected Overrides Sub Formulaire_Localiser()

        ' The base localisation runs first, then the labels of this form are overwritten. The last
        ' step is to initialise the options control.
        MyBase.Formulaire_Localiser()

        Me.txt_Email.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1819", "Email")
        Me.txt_Identifiant.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1661", "Identifiant")
        Me.txt_Login.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1820", "Login")
        Me.txt_Nom.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1821", "Nom")
        Me.txt_Password_Confirme.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1822", "Confirmer le mot de passe")
        Me.txt_Password_Nouveau.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1823", "Nouveau mot de passe")
        Me.txt_Prenom.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1824", "Prénom")
        Me.chk_Actif.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_0000", "Utilisateur actif")
        Me.chk_Privilege_1.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1825", "Configurer le planning")
        Me.chk_Privilege_2.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1826", "Utiliser l'ordonnancement (si licence active)")
        Me.chk_Privilege_3.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1827", "Gérer les données techniques")
        Me.chk_Privilege_4.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1828", "Gérer les calendriers")
        Me.chk_Privilege_5.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1829", "Gérer les entités")
        Me.rdo_Niveau_4.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1830", "Accès en consultation")
        Me.rdo_Niveau_3.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1831", "Accès en modification restreinte")
        Me.rdo_Niveau_2.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1832", "Accès en modification")
        Me.rdo_Niveau_1.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1833", "Super - utilisateur")
        Me.cbo_Mode_Affichage_Defaut.LabelText = _oBag.Local.GetText(vsRes.ID_RES, "_#1834", "Sélectionnez le mode d'affichage par défaut de l'utilisateur :")
        Me.pag_Affichage.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1835", "Modes d'affichage autorisés")
        Me.pag_General.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1817", "Utilisateur")
        Me.pag_Liste.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1836", "Listes paramétrables utilisateur")
        Me.grp_Identification.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1837", "Identification")
        Me.grp_Niveau_Acces.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1838", "Niveau d'accès planning")
        Me.grp_Password.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1839", "Définir le mot de passe")
        Me.grp_Privileges.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1840", "Privilèges")
        Me.lbl_Titre_Affichages.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1841", "Sélectionnez les modes d'affichages auxquels cet utilisateur aura accès :")
        Me.lbl_Titre_Liste.Text = _oBag.Local.GetText(vsRes.ID_RES, "_#1842", "Sélectionnez les listes paramétrables auxquelles cet utilisateur aura accès :")


        _ctlOptions.Controle_Initialiser()

    End Sub

    ' Sauvegarde l'enregistrement
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Microsoft.VisualBasic.MsgBoxResult

        Dim blnRetour As MsgBoxResult

        ' The base result decides the path. Ok goes on to save, Cancel stops the save, and any
        ' other result is turned into No.
        blnRetour = MyBase.Formulaire_Saisie_Enregistrer(p_Confirmer)
        If blnRetour = Microsoft.VisualBasic.MsgBoxResult.Ok Then

            ' Enregistre les cases à cocher
            Dim nod As TreeNode
            ' Each node's Tag is a display-mode id. A checked node is removed from the forbidden
            ' list and an unchecked one is added, so the list ends up matching the tree exactly.
            For Each nod In Me.trv_Affichages.Nodes
                If trv_Affichages.IsNodeChecked(nod) Then
                    ClasseGestion.Supprime_Mode_Affichage_Interdit(CInt(nod.Tag))
                Else
                    ClasseGestion.Ajoute_Mode_Affichage_Interdit(CInt(nod.Tag))
                End If
            Next

            ' Same rule for parametrable lists: an unchecked node means the list is forbidden for
            ' this user.
            For Each nod In Me.trv_Listes_Param.Nodes
                If trv_Listes_Param.IsNodeChecked(nod) Then
                    ClasseGestion.Supprimer_Liste_Param_Interdit(CInt(nod.Tag))
                Else
                    ClasseGestion.Ajouter_Liste_Param_Interdit(CInt(nod.Tag))
                End If
            Next
        Else
            If blnRetour = MsgBoxResult.Cancel Then
                ' On arrete le traitement
                Return MsgBoxResult.Cancel
            Else
                ' on abandonne
                Return MsgBoxResult.No
            End If
        End If

        ' enregistre les données et recharge
        If Not ClasseGestion.Valider() Then
            ' msg erreur géré par la classe applicative
            Return MsgBoxResult.Cancel
        End If

        ' The record is saved only after Valider succeeds. On failure, Cancel is returned and the
        ' class shows its own message.
        ClasseGestion.Enregistrer()

        ' New and duplicated users get a claUser added to the planning collection. This lets the
        ' Find below return them just as it returns existing users.
        If _ModeSaisie = eModeSaisie.Ajout Or _ModeSaisie = eModeSaisie.Duplication Then
            ' On crée aussi directement la classe métier en mémoire
            Dim oUser As New claUser(_oBag, ClasseGestion.Enregistrement)
            _oPlanning.Collection_Utilisateur.Add(oUser)
        End If

        Dim oU As claUser = _oPlanning.Collection_Utilisateur.Find(ClasseGestion.Enregistrement.ID_USER)

        ' The in-memory user is reloaded from the saved record before the options control writes
        ' into it.
        oU.Charger(ClasseGestion.Enregistrement)

        oU.EstCourant(_oPlanning)

        _ctlOptions.Controle_Sauvegarder(_oPlanning, oU)

        ' StatiqueExport : recopie les données du DS local dans le dsSYsuser
        If oU.ClasseGestion.Valider() Then
            ' The user's own management class is validated and saved first. Then Sauvegarder
            ' copies the data into the planning's dsSysUser.
            oU.ClasseGestion.Enregistrer()
            oU.Sauvegarder(ClasseGestion.Enregistrement, _oPlanning.dsSysUser)
        Else
            ' msg erreur géré par la classe applicative
            Return MsgBoxResult.Cancel
        End If

        ' mode de connexion modification restreinte : l'import automatique doit être activé
        If _Btn_OK_clic And Me.rdo_Niveau_3.Checked And Not _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre._SYS_GENERAL, eSousChapitreSysRegistre_General.SYS_General_Import_Export_Poste, eCleSysRegistre_Import.SYS_General_Import_Export_IMPORT) Then
            ' Information only: it appears when OK was clicked with restricted modification and
            ' automatic import is off, and the save still returns blnRetour.
            MessageBox.Show(_oLocal.GetText(vsRes.ID_RES, "_#1843", "La connexion en mode modification restreinte nécessite l'activation de l'import automatique.%1L'activation se fait dans la configuration générale du planning / Import Export automatique.", Environment.NewLine), _oLocal.GetText(vsRes.ID_RES, "_#2840", "L'import automatique n'est pas activé"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return blnRetour

    End Function

    ' Classe et configure le controle _oClassGestion en fonction du paramètre en entrée
    ' Principe de cette fonction pour un enregistrement simple = 1 seul écran :
    ' 1) on classe le fichier de gestion de la classe en fonction du paramètre reçu
    ' 2) On positionne les données de la classe de gestion en propriété de formule
    ' On cale aussi _ModeSaisie en fct du Mode de fct de la classe de gestion
    Public Overrides Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)

        ' After the base load, the matching in-memory claUser is made current so that the options
        ' control can show its settings.
        MyBase.Formulaire_Saisie_Charger(p_Code)

        Dim oU As claUser = _oPlanning.Collection_Utilisateur.Find(p_Code)
        oU.EstCourant(_oPlanning)
        _ctlOptions.Controle_Charger(_oPlanning, oU)

        Me.txt_Login.Focus()

        ' User id 0 is the super user, whose access level cannot be changed. Its four level radios
        ' are disabled, and re-enabled for any other loaded user.
        If CType(ClasseGestion, claAppGestionRoot).EstCharger AndAlso ClasseGestion.Enregistrement.ID_USER = 0 Then
            ' Super user
            Me.rdo_Niveau_1.Enabled = False
            Me.rdo_Niveau_2.Enabled = False
            Me.rdo_Niveau_3.Enabled = False
            Me.rdo_Niveau_4.Enabled = False
        Else
            Me.rdo_Niveau_1.Enabled = True
            Me.rdo_Niveau_2.Enabled = True
            Me.rdo_Niveau_3.Enabled = True
            Me.rdo_Niveau_4.Enabled = True
        End If

    End Sub

    ' Retourne True si le formulaire est modifié
    Protected Overrides Function f_Controle_Modification() As Boolean

        ' Force la validation de l'enregistrement courant
        Me.txt_Identifiant.Validate()
        ' Forcing Validate commits pending text edits, so the comparisons below read current
        ' values.
        Me.txt_Login.Validate()
        Me.txt_Nom.Validate()
        Me.txt_Prenom.Validate()
        Me.txt_Email.Validate()

        ' With no record yet, the form counts as modified as soon as any identification field
        ' holds non-blank text.
        If ClasseGestion.Enregistrement Is Nothing Then

            ' Enregistrement à créer
            If txt_Identifiant.BoxText.Trim.Length > 0 Then Return True
            If txt_Login.BoxText.Trim.Length > 0 Then Return True
            If txt_Nom.BoxText.Trim.Length > 0 Then Return True
            If txt_Prenom.BoxText.Trim.Length > 0 Then Return True
            If txt_Email.BoxText.Trim.Length > 0 Then Return True

            Return False

        End If

        ' A change flagged by the management class, or by the tree handlers through
        ' _blnModification, ends the check early.
        If CType(ClasseGestion, claAppGestionRoot).EstModifie Or _blnModification Then Return True

        ' Controle la modification des informations de l'utilisateur

        If chk_Actif.Checked <> ClasseGestion.Enregistrement.FLAG_ACTIF Then Return True

        If txt_Identifiant.BoxText <> ClasseGestion.Enregistrement.ID_USER.ToString Then Return True

        If txt_Login.BoxText <> ClasseGestion.Enregistrement.LOGIN Then Return True

        If txt_Nom.BoxText <> ClasseGestion.Enregistrement.NOM Then Return True

        If txt_Prenom.BoxText <> ClasseGestion.Enregistrement.PRENOM Then Return True

        If txt_Email.BoxText <> ClasseGestion.Enregistrement.EMAIL Then Return True

        ' A privilege differs when the box state does not match its bit in PRIVILEGES. For
        ' example, with PRIVILEGES = 5 and Tag 2, 5 And 2 = 0, so chk_Privilege_2 is expected
        ' unchecked.
        If chk_Privilege_1.Checked <> ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_1.Tag) > 0) Then Return True

        If chk_Privilege_2.Checked <> ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_2.Tag) > 0) Then Return True

        If chk_Privilege_4.Checked <> ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_4.Tag) > 0) Then Return True

        If chk_Privilege_5.Checked <> ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_5.Tag) > 0) Then Return True

        If chk_Privilege_3.Checked <> ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_3.Tag) > 0) Then Return True

        ' Any typed new password counts as a change, since the stored value is encrypted and
        ' cannot be compared.
        If txt_Password_Nouveau.BoxText.Trim.Length > 0 Then Return True

        ' Controle le niveau d'accès
        If ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = rdo_Niveau_1.Tag And Not rdo_Niveau_1.Checked Then Return True
        ' Each test only fires when the stored level's radio is no longer checked. That is enough,
        ' because exactly one radio is checked.
        If ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = rdo_Niveau_2.Tag And Not rdo_Niveau_2.Checked Then Return True
        If ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = rdo_Niveau_3.Tag And Not rdo_Niveau_3.Checked Then Return True
        If ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = rdo_Niveau_4.Tag And Not rdo_Niveau_4.Checked Then Return True

        If ClasseGestion.Enregistrement.ID_MODE_AFFICHAGE_DEFAUT <> cbo_Mode_Affichage_Defaut.SelectedKey Then Return True

        ' Controle_Valider must run before EstModifier is read, so that the options control has
        ' compared its own values.
        _ctlOptions.Controle_Valider(_oPlanning)
        If _ctlOptions.EstModifier Then Return True

        Return _blnModification

    End Function

    ' Valide les données du formulaire
    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean

        ' Valide l'enregistrement
        Call f_Positionne_Donnees_Enregistrement()

        ' Valider returns the index of the failing field in intIndice: 1 focuses the login and 2
        ' focuses the name. Any other value moves no focus.
        Dim intIndice As Integer = -1
        ' Message events are switched off so the failure text is not shown by the class. The text
        ' is instead read from Dernier_Message into p_strMessage, and events are switched back on
        ' in both paths.
        CType(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = False
        If Not ClasseGestion.Valider(intIndice) Then

            Select Case intIndice

                Case 1
                    txt_Login.Focus()

                Case 2
                    txt_Nom.Focus()

            End Select

            CType(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = True
            p_strMessage = _oClassGestion.Dernier_Message
            Return False

        End If
        CType(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = True

        ' New and duplicated users must have a password. Checks run in order: new password filled,
        ' at least 3 non-blank characters, confirmation filled, then both strings equal.
        If _ModeSaisie = eModeSaisie.Ajout Or _ModeSaisie = eModeSaisie.Duplication Then

            ' Controle le mot de passe en saisie et nouveau
            If txt_Password_Nouveau.BoxText.Trim.Length = 0 Then
                p_strMessage = _oBag.Local.GetText(vsRes.ID_RES, "_#1844", "Le mot de passe n'est pas renseigné.")
                Return False
            End If

            If txt_Password_Nouveau.BoxText.Trim.Length < 3 Then
                p_strMessage = _oBag.Local.GetText(vsRes.ID_RES, "_#1850", "Le mot de passe doit avoir un minimum de 3 caractères.")
                Return False
            End If

            If txt_Password_Confirme.BoxText.Trim.Length = 0 Then
                p_strMessage = _oBag.Local.GetText(vsRes.ID_RES, "_#1845", "Le champ de controle de saisie du mot de passe n'est pas renseigné.")
                Return False
            End If

            If txt_Password_Nouveau.BoxText.Trim.Length > 0 Then
                If txt_Password_Nouveau.BoxText <> txt_Password_Confirme.BoxText Then
                    p_strMessage = _oBag.Local.GetText(vsRes.ID_RES, "_#1846", "Les mots de passe ne correspondent pas.")
                    Return False
                End If
            End If

        ElseIf (txt_Password_Nouveau.BoxText.Trim.Length > 0 Or txt_Password_Confirme.BoxText.Trim.Length > 0) And _ModeSaisie = eModeSaisie.Modification Then
            ' Controle le mot de passe en modification
            If txt_Password_Nouveau.BoxText.Trim.Length > 0 Or txt_Password_Confirme.BoxText.Trim.Length > 0 Then
                ' In modification, a password is only checked when either field is filled. A
                ' mismatch is reported before length, so new "" with confirmation "abc" reports a
                ' mismatch.
                If txt_Password_Nouveau.BoxText <> txt_Password_Confirme.BoxText Then
                    p_strMessage = _oBag.Local.GetText(vsRes.ID_RES, "_#1846", "Les mots de passe ne correspondent pas.")
                    Return False
                End If
            End If

            ' Length is measured after trimming. For example, " ab " trims to 2 characters and is
            ' rejected.
            If txt_Password_Nouveau.BoxText.Trim.Length < 3 Then
                p_strMessage = _oBag.Local.GetText(vsRes.ID_RES, "_#1850", "Le mot de passe doit avoir un minimum de 3 caractères.")
                Return False
            End If

        End If

        Return True

    End Function


    ''' <summary>
    ''' Overridden with an empty body, so abandoning input runs no step specific to this form.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Abandonner()

    End Sub

    ' Initialise le formulaire en mode Duplication de l'enregistrement p_Code
    Protected Overrides Sub Formulaire_Saisie_Dupliquer(ByVal p_Code As String)

        ' The code goes through CInt and back to a string, so it must be numeric. For example, "
        ' 12" becomes "12".
        MyBase.Formulaire_Saisie_Dupliquer(CStr(CInt(p_Code)))

        ' Charge les niveaux d'acees autorisés depuis la classe de gestion ou depuis le dataset
        f_Chargement_Affichage_Autoriser(CInt(p_Code))

        ' Charge les listes parametrables autorisés depuis la classe de gestion ou depuis le dataset
        f_Chargement_Listes_Parametrables_Autorisees(CInt(p_Code))

        ' Passage en mode dupli : réactive tous les champs
        txt_Login.ReadOnly = False
        txt_Nom.ReadOnly = False
        txt_Prenom.ReadOnly = False
        txt_Email.ReadOnly = False
        ' A duplicated user always starts active and cannot be set inactive on this form.
        chk_Actif.Checked = True

        chk_Actif.ReadOnly = True

    End Sub

    ' Agence le formulaire
    Protected Overrides Sub Formulaire_Agencer()

        ' Verrouille le formulaire si l'utilisateur est l'admin
        Verrouillage_Administrateur(ClasseGestion.Enregistrement.ID_USER = 0 And Not _ModeSaisie = eModeSaisie.Duplication)

        ' Configure le bouton valider / suivant
        If _ModeSaisie = eModeSaisie.Ajout Or _ModeSaisie = eModeSaisie.Duplication Then

            txt_Login.ReadOnly = False
            ' The active box is disabled for new users, which are created active.
            chk_Actif.Enabled = False

        End If

        ' There is no next-record navigation on this form in any mode.
        btn_Suivant.Visible = False

    End Sub

#End Region

#Region " Procedures privées "

    Private Sub f_Configuration_Controles()

        ' These radio Tags are what f_Positionne_Donnees_Enregistrement writes to
        ' NIVEAU_ACCES_PLANNING, and what loading and change detection compare against.
        rdo_Niveau_1.Tag = CONST_SUPER_UTILISATEUR
        rdo_Niveau_2.Tag = CONST_ACCESS_MODIFICATION
        rdo_Niveau_3.Tag = CONST_ACCESS_MODIFICATION_RESTREINTE
        rdo_Niveau_4.Tag = CONST_ACCESS_CONSULTATION

        Dim lngTag As Int64
        ' Configure les tags permettant de stocker les valeurs du registre de gestion des accès autorisés
        lngTag = 1
        ' Each privilege box holds a distinct power-of-two bit, so the five flags combine into one
        ' integer with Or and are read back with And.
        chk_Privilege_1.Tag = lngTag
        lngTag = 2
        chk_Privilege_2.Tag = lngTag
        lngTag = 4
        chk_Privilege_3.Tag = lngTag
        lngTag = 8
        chk_Privilege_4.Tag = lngTag
        lngTag = 16
        chk_Privilege_5.Tag = lngTag

        ' selectionne le mode affichage par défaut
        cbo_Mode_Affichage_Defaut.SelectedValue = 1

    End Sub

    Protected Overrides Sub f_Positionne_Donnees_Formulaire()

        ' Setting the radios below raises rdo_Niveau_CheckedChanged, which overwrites the
        ' privilege boxes. The privileges are therefore loaded after the level so that the stored
        ' bits win.
        chk_Actif.Checked = ClasseGestion.Enregistrement.FLAG_ACTIF
        txt_Identifiant.BoxText = ClasseGestion.Enregistrement.ID_USER.ToString
        txt_Login.BoxText = ClasseGestion.Enregistrement.LOGIN
        txt_Nom.BoxText = ClasseGestion.Enregistrement.NOM
        txt_Prenom.BoxText = ClasseGestion.Enregistrement.PRENOM
        txt_Email.BoxText = ClasseGestion.Enregistrement.EMAIL

        rdo_Niveau_3.Checked = False
        rdo_Niveau_2.Checked = False
        rdo_Niveau_1.Checked = False
        ' Consultation is preselected, so one level is checked even before the stored value is
        ' matched.
        rdo_Niveau_4.Checked = True

        If rdo_Niveau_1.Tag = ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING Then
            rdo_Niveau_1.Checked = True
        ElseIf rdo_Niveau_2.Tag = ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING Then
            rdo_Niveau_2.Checked = True
        ElseIf rdo_Niveau_3.Tag = ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING Then
            rdo_Niveau_3.Checked = True
        ElseIf rdo_Niveau_4.Tag = ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING Then
            rdo_Niveau_4.Checked = True
        Else
            Dim strTitre, strMessage As String
            strTitre = _oBag.Local.GetText(vsRes.ID_RES, "_#1818", "Gestion des utilisateurs")
            strMessage = _oBag.Local.GetText(vsRes.ID_RES, "_#1847", "Le niveau d'accès est inconnu.")
            MsgBox(strMessage, MsgBoxStyle.Critical, strTitre)
            ' par défaut, on sélectionne l'accès en mode consultation
            rdo_Niveau_4.Checked = True
            ' This early Return also skips loading the privileges and both trees for a record
            ' whose level matches no radio.
            Return
        End If

        ' Charge les privilèges de l'utilisateur
        chk_Privilege_1.Checked = ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_1.Tag))
        chk_Privilege_2.Checked = ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_2.Tag))
        chk_Privilege_4.Checked = ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_4.Tag))
        chk_Privilege_5.Checked = ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_5.Tag))
        chk_Privilege_3.Checked = ((ClasseGestion.Enregistrement.PRIVILEGES And chk_Privilege_3.Tag))

        ' Charge les niveaux d'acees autorisés depuis la classe de gestion ou depuis le dataset
        f_Chargement_Affichage_Autoriser()

        ' Charge les listes parametrables autorisés depuis la classe de gestion ou depuis le dataset
        f_Chargement_Listes_Parametrables_Autorisees()

    End Sub

    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()

        Dim oCrypto As New ClaCryptographie("<ENCRYPTION_KEY>", "<ENCRYPTION_IV>")

        txt_Login.Validate()
        txt_Nom.Validate()
        txt_Prenom.Validate()
        txt_Email.Validate()

        If _ModeSaisie = eModeSaisie.Ajout Or _ModeSaisie = eModeSaisie.Duplication Then
            ' L'identifiant automatique ne peut pas être modifié par l'utilisateur.
            ' Il ne faut surtout pas le modifier en dupli car le champ est non unique
            ' C'est MYSQL qui renvoi l'identifiant automatique (Just Identity WHERE)
            ClasseGestion.Enregistrement.LOGIN = txt_Login.BoxText.ToLower
        End If
        ' In modification the login is not written back, so only name, first name, e-mail and
        ' active flag change.
        ClasseGestion.Enregistrement.NOM = txt_Nom.BoxText
        ClasseGestion.Enregistrement.PRENOM = txt_Prenom.BoxText
        ClasseGestion.Enregistrement.EMAIL = txt_Email.BoxText
        ClasseGestion.Enregistrement.FLAG_ACTIF = chk_Actif.Checked

        ' Reset to 0 first, so the value stays 0 if no radio is checked.
        ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = 0
        If rdo_Niveau_4.Checked Then
            ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = rdo_Niveau_4.Tag
        ElseIf rdo_Niveau_1.Checked Then
            ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = rdo_Niveau_1.Tag
        ElseIf rdo_Niveau_2.Checked Then
            ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = rdo_Niveau_2.Tag
        ElseIf rdo_Niveau_3.Checked Then
            ClasseGestion.Enregistrement.NIVEAU_ACCES_PLANNING = rdo_Niveau_3.Tag
        End If

        ' Enregistre les privilèges de l'utilisateur
        ClasseGestion.Enregistrement.PRIVILEGES = 0
        If chk_Privilege_4.Checked Then ClasseGestion.Enregistrement.PRIVILEGES = ClasseGestion.Enregistrement.PRIVILEGES Or chk_Privilege_4.Tag
        If chk_Privilege_5.Checked Then ClasseGestion.Enregistrement.PRIVILEGES = ClasseGestion.Enregistrement.PRIVILEGES Or chk_Privilege_5.Tag
        If chk_Privilege_2.Checked Then ClasseGestion.Enregistrement.PRIVILEGES = ClasseGestion.Enregistrement.PRIVILEGES Or chk_Privilege_2.Tag
        If chk_Privilege_3.Checked Then ClasseGestion.Enregistrement.PRIVILEGES = ClasseGestion.Enregistrement.PRIVILEGES Or chk_Privilege_3.Tag
        If chk_Privilege_1.Checked Then ClasseGestion.Enregistrement.PRIVILEGES = ClasseGestion.Enregistrement.PRIVILEGES Or chk_Privilege_1.Tag

        ' The encrypted confirmation text is stored only when it is non-blank. Otherwise the
        ' existing PASSWORD is left untouched, and a failed encryption raises an exception.
        If txt_Password_Confirme.BoxText.Trim.Length > 0 Then
            If oCrypto.EncrypteChaine(txt_Password_Confirme.BoxText) Then
                ClasseGestion.Enregistrement.PASSWORD = oCrypto.ChaineEncryptee
            Else
                Throw New Exception("Error While Cripting password")
            End If
        End If
        ' The default display mode is taken from the combo key. f_Chargement_Affichage_Autoriser
        ' filled that key from the MODE_AFFICHAGE ids.
        ClasseGestion.Enregistrement.ID_MODE_AFFICHAGE_DEFAUT = cbo_Mode_Affichage_Defaut.SelectedKey


    End Sub

#End Region

#Region " Evènements des composants "

    Private Sub txt_Email_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Email.LeftButtonClick

    End Sub

    ''' <summary>
    ''' True locks the identity fields, the active flag and both trees. The login and the access
    ''' levels are handled elsewhere.
    ''' </summary>
    Private Sub Verrouillage_Administrateur(ByVal p_Verrou As Boolean)

        Me.txt_Nom.ReadOnly = p_Verrou
        Me.txt_Prenom.ReadOnly = p_Verrou
        Me.txt_Email.ReadOnly = p_Verrou
        Me.chk_Actif.ReadOnly = p_Verrou
        Me.trv_Affichages.Enabled = Not p_Verrou
        Me.trv_Listes_Param.Enabled = Not p_Verrou

    End Sub

#End Region

#Region " Gestion des affichages autorisés "

    ' Charge tous les treeview des affichages autorisés
    Private Sub f_Chargement_Affichage_Autoriser(Optional ByVal p_IntCode As Integer = -1)
        ' With no code, duplication returns here, so later calls without a code do not clear trees
        ' already filled from the source user.
        If _ModeSaisie = eModeSaisie.Duplication And p_IntCode = -1 Then Return

        ' Effacement de la liste
        trv_Affichages.Nodes.Clear()
        cbo_Mode_Affichage_Defaut.ClearKeys()
        ' Charge la liste des affichages autorisés
        Dim drw() As Data.DataRow
        Dim oMdAff As dsModeAffichage0.MODE_AFFICHAGERow
        Dim oAffINT As dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDITRow
        Dim intIndice As Integer
        Dim nod As TreeNode
        ' An empty filter selects every row, sorted by ORDRE. The tree and the combo are filled in
        ' the same order.
        drw = _oDsModeAffichage.MODE_AFFICHAGE.Select("", "ORDRE")
        For intIndice = 0 To drw.Length - 1
            oMdAff = drw(intIndice)
            ' Ajoute le noeud au treeview    
            nod = trv_Affichages.Nodes.Add(oMdAff.LIB_MODE_AFFICHAGE)
            ' Paramètre le noeud au treeview    
            nod.Tag = oMdAff.ID_MODE_AFFICHAGE
            ' Every mode starts allowed, and only the forbidden entries of the chosen user are
            ' unchecked below.
            trv_Affichages.CheckNode(nod)
            cbo_Mode_Affichage_Defaut.AddKey(oMdAff.LIB_MODE_AFFICHAGE, oMdAff.ID_MODE_AFFICHAGE)
        Next

        Dim oU, oU0 As claAppGestionUtilisateur
        oU = Me.ClasseGestion
        ' With a code, the list comes from a freshly loaded copy of that user. If Charger fails,
        ' it falls back to this form's own record.
        If p_IntCode <> -1 Then
            oU0 = New claAppGestionUtilisateur(_oBag, _oPlanning)
            If oU0.Charger(p_IntCode) Then oU = oU0
        End If
        If Not oU.Enregistrement Is Nothing Then
            ' Controle l'état de la ligne pour décocher ou cocher la case à cocher
            If oU.Enregistrement.RowState <> DataRowState.Deleted And oU.Enregistrement.RowState <> DataRowState.Detached Then
                For Each oAffINT In oU.GetListeModeAffichagesInterdit
                    ' Recherche le noeud correspondant a l'affichaes interdit avec son tag
                    For Each nod In trv_Affichages.Nodes
                        If nod.Tag = oAffINT.ID_MODE_AFFICHAGE Then
                            ' Enregistre le noeud selectionner
                            trv_Affichages.UncheckNode(nod)
                        End If
                    Next
                Next
            End If
            ' charge le mode d'affichage par défaut
            cbo_Mode_Affichage_Defaut.SelectedKey = oU.Enregistrement.ID_MODE_AFFICHAGE_DEFAUT
            ' _prevKey starts equal to the loaded default, so a rejected choice in the combo
            ' reverts to it.
            _prevKey = oU.Enregistrement.ID_MODE_AFFICHAGE_DEFAUT
        Else
            ' mode d'affichage par défaut
            cbo_Mode_Affichage_Defaut.SelectedKey = CStr(1)
            ' With no record, display mode 1 becomes the default.
            _prevKey = 1
        End If

    End Sub

#End Region

#Region " Gestion des listes parametrables autorisées "

    ' Charge tous les treeview des listes autorisés
    Private Sub f_Chargement_Listes_Parametrables_Autorisees(Optional ByVal p_IntCode As Integer = -1)
        ' Same early return as for display modes, so the list filled during duplication is kept.
        If _ModeSaisie = eModeSaisie.Duplication And p_IntCode = -1 Then Return

        ' Effacement de la liste
        trv_Listes_Param.Nodes.Clear()

        ' Charge la liste des listes parametrables autorisés
        Dim drw() As Data.DataRow
        Dim oLstParam As dsListeParametrable0.LISTE_PARAMETRABLERow
        Dim oAffINT As dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDITRow
        Dim intIndice As Integer
        Dim nod As TreeNode
        drw = _odsListeParam.LISTE_PARAMETRABLE.Select("", "ORDRE")
        For intIndice = 0 To drw.Length - 1
            oLstParam = drw(intIndice)
            ' Ajoute le noeud au treeview    
            nod = trv_Listes_Param.Nodes.Add(oLstParam.LIB_LISTE_PARAMETRABLE)
            ' Parametre le noeud au treeview    
            nod.Tag = oLstParam.ID_LISTE_PARAMETRABLE
            ' Every list starts allowed, then the user's forbidden lists are unchecked. Row state
            ' is not tested here.
            trv_Listes_Param.CheckNode(nod)

        Next

        Dim oU, oU0 As claAppGestionUtilisateur
        oU = Me.ClasseGestion
        If p_IntCode <> -1 Then
            oU0 = New claAppGestionUtilisateur(_oBag, _oPlanning)
            If oU0.Charger(p_IntCode) Then oU = oU0
        End If
        If Not oU.Enregistrement Is Nothing Then
            ' Controle l'état de la ligne pour décocher ou cocher la case à cocher
            For Each oAffINT In oU.GetListeListeParamInterdits
                ' Recherche le noeud correspondant a l'affichaes interdit avec son tag
                For Each nod In trv_Listes_Param.Nodes
                    If nod.Tag = oAffINT.ID_LISTE_PARAMETRABLE Then
                        ' Enregistre le noeud selectionner
                        trv_Listes_Param.UncheckNode(nod)
                    End If
                Next
            Next
        End If

    End Sub

#End Region

    Private Sub cbo_Mode_Affichage_Defaut_SelectedIndexChang(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Mode_Affichage_Defaut.SelectedIndexChanged

        ' controle si la vue par défaut est coche.
        Dim nod As TreeNode
        For Each nod In Me.trv_Affichages.Nodes
            ' Node Tags and the combo key are compared through late binding, which matches the ids
            ' across types.
            If nod.Tag = cbo_Mode_Affichage_Defaut.SelectedKey Then
                If Not trv_Affichages.IsNodeChecked(nod) Then
                    MessageBox.Show(Me, _oBag.Local.GetText(vsRes.ID_RES, "_#1848", "Ce mode d'affichage n'est pas autorisé pour cet utilisateur ; il ne peut pas être choisi comme mode d'affichage par défaut."), _oBag.Local.GetText(vsRes.ID_RES, "_#1818", "Gestion des utilisateurs"), MessageBoxButtons.OK)
                    ' Reverting to _prevKey keeps a forbidden mode from becoming the default.
                    cbo_Mode_Affichage_Defaut.SelectedKey = _prevKey
                Else
                    _prevKey = CInt(cbo_Mode_Affichage_Defaut.SelectedKey)
                End If
                Exit For
            End If
        Next

    End Sub

    Private Sub trv_Affichages_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trv_Affichages.BeforeCheck
        ' Events raised while loading are ignored, so filling the tree is not taken as a user
        ' change.
        If Not _FormulaireCharge Then Exit Sub
        If ClasseGestion.Enregistrement Is Nothing Then
            ' Le controle existe juste les propriétés ne sont pas encore initialisées.
            Exit Sub
        End If
        ' For the administrator outside duplication, every check change is cancelled.
        If ClasseGestion.Enregistrement.ID_USER = 0 And Not _ModeSaisie = eModeSaisie.Duplication Then
            If _FormulaireCharge Then
                e.Cancel = True
            End If
            Exit Sub
        ElseIf e.Node.Tag = cbo_Mode_Affichage_Defaut.SelectedKey AndAlso trv_Affichages.IsNodeChecked(e.Node) Then
            MessageBox.Show(Me, _oBag.Local.GetText(vsRes.ID_RES, "_#1849", "Vous ne pouvez pas désélectionner le mode d'affichage par défaut de cet utilisateur."), _strTitre, MessageBoxButtons.OK)
            e.Cancel = True
        Else
            If Not e.Cancel And _FormulaireCharge Then
                ' Any accepted check change marks the form modified for f_Controle_Modification.
                _blnModification = True
            End If
        End If

    End Sub

    Private Sub trv_Listes_Param_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trv_Listes_Param.BeforeCheck
        If Not _FormulaireCharge Then Exit Sub
        If ClasseGestion.Enregistrement Is Nothing Then
            ' Le controle existe juste les propriétés ne sont pas encore initialisées.
            Exit Sub
        End If
        ' Lists have no default-mode rule, so only the administrator lock applies. Every change
        ' that is not cancelled marks the form modified.
        If ClasseGestion.Enregistrement.ID_USER = 0 And Not _ModeSaisie = eModeSaisie.Duplication Then
            If _FormulaireCharge Then
                e.Cancel = True
            End If
        End If

        If Not e.Cancel And _FormulaireCharge Then
            _blnModification = True
        End If
    End Sub

    Private Sub txt_Password_Nouveau_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Password_Nouveau.Validated
        ' An empty field is accepted here, since a blank password in modification keeps the old
        ' one. The same 3-character minimum is enforced again in Formulaire_Saisie_Valider.
        If txt_Password_Nouveau.BoxText.Trim.Length > 0 Then
            If txt_Password_Nouveau.BoxText.Trim.Length < 3 Then
                MessageBox.Show(Me, _oBag.Local.GetText(vsRes.ID_RES, "_#1850", "Le mot de passe doit avoir un minimum de 3 caractères."), _strTitre, MessageBoxButtons.OK)
                txt_Password_Nouveau.Focus()
                Exit Sub
            End If

        End If
    End Sub

    Private Sub txt_Login_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Login.KeyDown

        ' Keys are checked against allowed groups: letters, numpad digits, Shift with a top-row
        ' digit, editing and caret keys, and numpad minus or plus. Unshifted D6 and D8 are also
        ' allowed. Which characters these produce depends on the keyboard layout.
        If e.KeyCode >= Keys.A And e.KeyCode <= Keys.Z Then
            Exit Sub
        End If
        If e.KeyCode >= Keys.NumPad0 And e.KeyCode <= Keys.NumPad9 Then
            Exit Sub
        End If
        If e.KeyCode >= Keys.D0 And e.KeyCode <= Keys.D9 And e.Shift Then
            ' tiret bas (_), arobase...
            Exit Sub
        End If
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Left Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Right Then
            Exit Sub
        End If
        If e.KeyCode = Keys.End Or e.KeyCode = Keys.Home Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Delete Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.Add Then
            Exit Sub
        End If
        If e.KeyCode = Keys.D6 And Not e.Shift And Not e.Alt Then
            Exit Sub
        End If
        If e.KeyCode = Keys.D8 And Not e.Shift And Not e.Alt Then
            Exit Sub
        End If
        ' Any key not matched above is swallowed before it reaches the text box.
        e.SuppressKeyPress = True

    End Sub

    Private Sub rdo_Niveau_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Niveau_4.CheckedChanged, rdo_Niveau_3.CheckedChanged, rdo_Niveau_2.CheckedChanged, rdo_Niveau_1.CheckedChanged
        ' si super utilisateur, on verrouille les options
        Dim strNiveau As Object = CType(sender, RadioButton).Tag
        ' The rule depends only on the sender's Tag, not on whether that radio was checked or
        ' cleared. Super user checks and locks all five privileges, and modification checks them
        ' but leaves them editable. Consultation and restricted modification clear and lock all
        ' five.
        If strNiveau = CONST_SUPER_UTILISATEUR Then
            Me.chk_Privilege_1.Checked = True
            Me.chk_Privilege_2.Checked = True
            Me.chk_Privilege_3.Checked = True
            Me.chk_Privilege_4.Checked = True
            Me.chk_Privilege_5.Checked = True
            chk_Privilege_1.Enabled = False
            chk_Privilege_2.Enabled = False
            chk_Privilege_3.Enabled = False
            chk_Privilege_4.Enabled = False
            chk_Privilege_5.Enabled = False
        ElseIf strNiveau = CONST_ACCESS_MODIFICATION Then
            Me.chk_Privilege_1.Checked = True
            Me.chk_Privilege_2.Checked = True
            Me.chk_Privilege_3.Checked = True
            Me.chk_Privilege_4.Checked = True
            Me.chk_Privilege_5.Checked = True
            chk_Privilege_1.Enabled = True
            chk_Privilege_2.Enabled = True
            chk_Privilege_3.Enabled = True
            chk_Privilege_4.Enabled = True
            chk_Privilege_5.Enabled = True
        ElseIf strNiveau = CONST_ACCESS_CONSULTATION OrElse strNiveau = CONST_ACCESS_MODIFICATION_RESTREINTE Then
            ' consultation ou modification restreinte
            Me.chk_Privilege_1.Checked = False
            Me.chk_Privilege_2.Checked = False
            Me.chk_Privilege_3.Checked = False
            Me.chk_Privilege_4.Checked = False
            Me.chk_Privilege_5.Checked = False
            chk_Privilege_1.Enabled = False
            chk_Privilege_2.Enabled = False
            chk_Privilege_3.Enabled = False
            chk_Privilege_4.Enabled = False
            chk_Privilege_5.Enabled = False
        End If
    End Sub

    Private Sub txt_Password_Nouveau_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Password_Nouveau.KeyPress

    End Sub

    Private Sub txt_Login_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Login.Validated
        ' The login is kept in lower case on screen. It is also lower-cased again when written to
        ' the record.
        txt_Login.BoxText = txt_Login.BoxText.ToLower
    End Sub

    Private Sub trv_Affichages_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trv_Affichages.AfterCheck

    End Sub
End Class
