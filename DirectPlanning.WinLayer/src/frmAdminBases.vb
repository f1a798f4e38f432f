' A Windows Forms administration window for the planning databases held on a SQL Server instance,
' either local or on a remote server. Formulaire_Configurer must run before the form is used. It
' asks for a server, checks or creates the administration password through claAppBaseMaster, then
' fills the base list through claAppAdminBase. Each selection change reopens the chosen base in
' the shared _oAppBaseAdmin object and shows its name, description, version and lock. The detail,
' delete and unlock actions all act on that open base. _ChargementListeEnCours keeps the selection
' event quiet while the list is being rebuilt in code.
Option Explicit On
Option Infer On

Imports CalreVo.Kernel
Imports DirectPlanning.DataLayer
Imports DirectPlanning.AppLayer
Imports CalreVo.Tools

Public Class frmAdminBases

    ''' <summary>
    ''' Supplies the localisation and the progress window, and is handed to every dialog and
    ''' business object this form creates.
    ''' </summary>
    Private _oBag As claBag
    Private _oLocal As ClaLocalisation
    Private _oPlanning As ClaAppPlanning
    ''' <summary>
    ''' Lives only for one password check or change: it is created, connected, used, then terminated
    ''' and set to Nothing.
    ''' </summary>
    Private _oAppBaseMaster As claAppBaseMaster
    ''' <summary>
    ''' Rebuilt on each list refresh; afterwards it holds the base last opened by
    ''' Bases_Afficher_Info, and the administer, delete and unlock actions work on that open base
    ''' rather than re-reading the list.
    ''' </summary>
    Private _oAppBaseAdmin As claAppAdminBase

    ''' <summary>
    ''' Last password typed or saved, reused to prefill the login and change-password dialogs.
    ''' </summary>
    Private _SaisieLogin_Password As String = ""
    ''' <summary>
    ''' Whether the last password entered was accepted, kept apart from whether the dialog itself
    ''' was confirmed with OK.
    ''' </summary>
    Private _LoginPasswordValide As Boolean = False

    ''' <summary>
    ''' True when the selected base is the same host and file as the planning currently open in the
    ''' application; set in Bases_Afficher_Info.
    ''' </summary>
    Private _flag_Base_ouverte As Boolean = False

    ''' <summary>
    ''' Raised while the list's DataSource or selection is changed in code, so SelectedIndexChanged
    ''' does not reopen bases in the middle of a reload.
    ''' </summary>
    Private _ChargementListeEnCours As Boolean = False

    'Indique que le formulaire à charger des informations
    Private _FormulaireCharge As Boolean = False

    ''' <summary>
    ''' Once set to True because the local service test failed, it stays True for later checks made
    ''' by this form.
    ''' </summary>
    Private _blnForceServeurDistant As Boolean
    ''' <summary>
    ''' Server used for all later connections: the name chosen in the server dialog, or Localhost
    ''' when the local server was selected.
    ''' </summary>
    Private _strServeur As String

#Region " Constructeur "
    ''' <summary>
    ''' Leaves the bag, localisation and planning unset and skips Formulaire_Localiser, so the
    ''' methods that use them need the other constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Valeurs de Base
        Me._blnForceServeurDistant = False

        Me.Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' The bag and planning are stored before InitializeComponent so that Formulaire_Localiser can
    ''' use _oLocal. p_oPlanning may be Nothing, and then no base is ever treated as open.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        MyBase.New()
        Me._oBag = p_oBag
        Me._oLocal = p_oBag.Local
        Me._oPlanning = p_oPlanning

        'Valeurs de Base
        Me._blnForceServeurDistant = False

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Initialiser les éléments du formulaire
        Me.Formulaire_Initialiser()
        Me.Formulaire_Localiser()
    End Sub
#End Region

#Region " Construction de la fenêtre "
    Public Sub Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' Each caption is fetched from the localisation object by key, with a French text given
    ''' alongside the key. %1 in that text is filled from the string array, as in the window title.
    ''' </summary>
    Public Sub Formulaire_Localiser()

        Me.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2301", "Administration des bases %1", New String() {"DirectPlanning 2"})
        Me.tab_Informations.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2302", "Administration des bases")
        Me.Lbl_ListBases.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2016", "Liste des bases") & " :"
        Me.grp_InfoBase.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2303", "Informations sur la base")
        Me.grp_ActionBase.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2304", "Actions sur la base")
        Me.txt_NomBase.LabelText = Me._oLocal.GetText(My.Resources.ID_RES, "_#2305", "Nom de la base")
        Me.txt_DescriptionBase.LabelText = Me._oLocal.GetText(My.Resources.ID_RES, "_#2306", "Description la base")
        Me.txt_VersionBase.LabelText = Me._oLocal.GetText(My.Resources.ID_RES, "_#2307", "Version de la base")
        Me.txt_Verrou.LabelText = Me._oLocal.GetText(My.Resources.ID_RES, "_#2308", "Verrou d'accès")
        Me.btn_AdminBase.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2309", "Administrer la base")
        Me.btn_SupprimerBase.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2310", "Supprimer la base")
        Me.btn_SupprimerVerrou.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2311", "Supprimer le verrou")
        Me.btn_RedefinirMotPasse.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#2312", "Redéfinir le mot de passe d'administration des bases")

        Me.btn_Fermer.Text = Me._oLocal.GetText(My.Resources.ID_RES, "_#0684", "Fermer")

    End Sub

    ''' <summary>
    ''' Escape sets DialogResult to Abort, which closes the form when it is shown as a modal dialog.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub

    ''' <summary>
    ''' Returns False and loads no list if the server choice or password step is cancelled or fails.
    ''' On success the list is filled and focused, and the form is marked as loaded.
    ''' </summary>
    Public Function Formulaire_Configurer() As Boolean

        Me.SetWaitCursor()

        If Not Me.Admin_Controler_LoginPassword() Then Return False

        Me.Bases_Actualiser_Liste()

        'Mise au focus de la liste des bases
        Me.lst_BasesLocales.Focus()

        Me._FormulaireCharge = True

        Me.SetDefaultCursor()
        Return True


    End Function

    Private Sub SetWaitCursor()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Private Sub SetDefaultCursor()
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Three steps: choose a server, connect to its master database, then either check the existing
    ''' administration password or create one when none is stored. The master object is terminated
    ''' on every failure after a successful connection, and also at the end.
    ''' </summary>
    Private Function Admin_Controler_LoginPassword() As Boolean

        Dim frmServeur As New frmAdminSelectionServeur(Me._oBag)

        'Réinitialiser la variable de saisie du mot de passe
        Me._SaisieLogin_Password = ""

        'Test du service
        If Not claDataBasePlanning.TestServiceIsLaunch Then Me._blnForceServeurDistant = True

        ' If the service test failed, the server dialog is opened with remote-server mode forced.
        frmServeur.Formulaire_Configurer(Me._blnForceServeurDistant)
        ' Cancel ends the check at once; the dialog is disposed before returning.
        If frmServeur.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            'Cancel de Saisie Login Password
            Me.Cursor = Windows.Forms.Cursors.Default
            frmServeur.Dispose()
            Return False
        End If

        Me._oAppBaseMaster = New claAppBaseMaster(Me._oBag)

        ' A remote choice needs a server name; an empty name ends the check with False.
        If Not frmServeur.Selection_Local Then
            'Déterminer le nom du serveur distant 
            If frmServeur.Serveur = String.Empty Then
                Me.Cursor = Windows.Forms.Cursors.Default
                frmServeur.Dispose()
                Return False
            End If
            ' The host name is the chosen server plus the SQLEXPRESS_VSW suffix. For a local
            ' choice HostName is left as claAppBaseMaster sets it.
            Me._oAppBaseMaster.HostName = frmServeur.Serveur & "\SQLEXPRESS_VSW"
            Me._strServeur = frmServeur.Serveur
        Else
            Me._strServeur = "Localhost"
        End If
        frmServeur.Dispose()

        ' A failed connection shows the error text supplied by claAppBaseMaster under a Connexion
        ' title.
        If Not Me._oAppBaseMaster.Connexion Then
            Dim strTitre As String = Me._oLocal.GetText(My.Resources.ID_RES, "_#1951", "Connexion")
            MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If


        'Lecture du mot de passe 
        If Not Me._oAppBaseMaster.Lire_Admin_Password Then
            Dim strTitre As String = Me._oLocal.GetText(My.Resources.ID_RES, "_#1951", "Connexion")
            MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me._oAppBaseMaster.Terminer()
            Return False
        End If

        ' Existe_Admin_Password depends on the previous Lire_Admin_Password call and chooses
        ' between logging in and defining a first password.
        If Me._oAppBaseMaster.Existe_Admin_Password Then
            If Not Me.Admin_Saisie_LoginPassword() Then
                Me._oAppBaseMaster.Terminer()
                Return False
            End If
        Else
            If Not Me.Admin_Creer_LoginPassword Then
                Me._oAppBaseMaster.Terminer()
                Return False
            End If
        End If

        Me._oAppBaseMaster.Terminer()
        Me._oAppBaseMaster = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Opens the login dialog up to three times. It stops with True on a valid password, and with
    ''' False on cancel or after the third wrong password. Example: two wrong entries take iTry to
    ''' 2, and a correct third entry sets blnAccesOK. Three wrong entries take iTry to 3 and end the
    ''' loop.
    ''' </summary>
    Private Function Admin_Saisie_LoginPassword() As Boolean

        Dim blnTryLogin As Boolean = True
        Dim iTry As Int16 = 0
        Dim blnAccesOK As Boolean = False

        While blnTryLogin
            If Not Me.Admin_Ouvrir_Fenetre_Login() Then
                Exit While
            Else
                If Not Me._LoginPasswordValide Then
                    iTry += 1
                    If iTry = 3 Then
                        blnTryLogin = False
                    End If
                Else
                    blnAccesOK = True
                    blnTryLogin = False
                End If
            End If
        End While

        Return blnAccesOK

    End Function

    ''' <summary>
    ''' Returns True only when the dialog was confirmed with OK. The separate verdict on the
    ''' password goes into _LoginPasswordValide, which is reset to False first so that a cancel
    ''' never leaves an earlier success in place.
    ''' </summary>
    Private Function Admin_Ouvrir_Fenetre_Login() As Boolean

        Dim frmLoginPassword As New frmAdminLogin(Me._oBag)
        Dim blnLoginPassword As Boolean = False
        Me._LoginPasswordValide = False
        Dim strTitre As String

        With frmLoginPassword
            'Reinjecter le Password saisi
            .Password = Me._SaisieLogin_Password
            .Formulaire_Configurer(eModeSaisie.eSaisieLogin)
            ' The typed password is kept even when it is rejected, so the next attempt opens
            ' prefilled with it.
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                blnLoginPassword = True
                Me._SaisieLogin_Password = .Password
                'Contrôle
                If Not Me._oAppBaseMaster.Controler_Admin_Password(frmLoginPassword.Password) Then
                    strTitre = Me._oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur")
                    MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me._LoginPasswordValide = False
                Else
                    Me._LoginPasswordValide = True
                End If
            End If
        End With
        frmLoginPassword.Dispose()
        Application.DoEvents()
        frmLoginPassword = Nothing

        Return blnLoginPassword

    End Function

    ''' <summary>
    ''' Shows the dialog in creation mode and stores the new password through Sauver_Admin_Password.
    ''' The result is _LoginPasswordValide: False on cancel or on a save error, True only after a
    ''' successful save, which also remembers the password.
    ''' </summary>
    Private Function Admin_Creer_LoginPassword() As Boolean

        'Créer le mot de passe 
        Dim frmLoginPassword As New frmAdminLogin(Me._oBag)
        Me._LoginPasswordValide = False
        Dim strMsg As String
        Dim strTitre As String
        With frmLoginPassword
            .Formulaire_Configurer(eModeSaisie.eSaisieCreation)
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                'Mettre à jour la table 
                If Not Me._oAppBaseMaster.Sauver_Admin_Password(frmLoginPassword.Password) Then
                    strTitre = Me._oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur")
                    MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me._LoginPasswordValide = False
                Else
                    Me._LoginPasswordValide = True
                    With frmLoginPassword
                        strTitre = Me.Text
                        strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2313", "Le mot de passe a été enregistré aves succès.")
                        MessageBox.Show(Me, strMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me._SaisieLogin_Password = .Password
                    End With
                End If
            End If

        End With
        frmLoginPassword.Dispose()
        Application.DoEvents()
        frmLoginPassword = Nothing

        Return Me._LoginPasswordValide

    End Function

    ''' <summary>
    ''' Runs outside Formulaire_Configurer, so it opens its own master connection to the server
    ''' chosen earlier, always with the SQLEXPRESS_VSW suffix. This holds even for Localhost.
    ''' </summary>
    Private Sub Admin_Modifier_LoginPassword()
        'Créer le mot de passe 
        Dim frmLoginPassword As New frmAdminLogin(Me._oBag)
        Dim strMsg As String
        Dim strTitre As String

        Me._oAppBaseMaster = New claAppBaseMaster(Me._oBag)
        ' Requires _strServeur, so it only works after a successful Formulaire_Configurer.
        Me._oAppBaseMaster.HostName = Me._strServeur & "\SQLEXPRESS_VSW"
        'Connexion à la base de Master
        If Not Me._oAppBaseMaster.Connexion Then
            strTitre = Me._oLocal.GetText(My.Resources.ID_RES, "_#1951", "Connexion")
            MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            frmLoginPassword.Dispose()
            Exit Sub
        End If

        With frmLoginPassword
            .Password = Me._SaisieLogin_Password
            ' The dialog opens in modification mode, prefilled with the current password.
            .Formulaire_Configurer(eModeSaisie.eModificationMotPassword)
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                If Not Me._oAppBaseMaster.Sauver_Admin_Password(frmLoginPassword.Password) Then
                    strTitre = Me._oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur")
                    MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    strTitre = Me.Text
                    strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2313", "Le mot de passe a été enregistré aves succès.")
                    MessageBox.Show(Me, strMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Only a successful save replaces the remembered password; a cancel or error
                    ' keeps the old one.
                    Me._SaisieLogin_Password = .Password
                End If
            End If

        End With
        frmLoginPassword.Dispose()
        Application.DoEvents()
        frmLoginPassword = Nothing

        Me._oAppBaseMaster.Terminer()
        Me._oAppBaseMaster = Nothing

    End Sub
#End Region


#Region " Bases Locales "
    ''' <summary>
    ''' Rebuilds the base list from the server while a progress window is shown. The current
    ''' selection is restored when that base still exists; otherwise the first base is selected. The
    ''' info panel is then refreshed. The panel stays hidden if the master connection or the list
    ''' fill fails.
    ''' </summary>
    Private Sub Bases_Actualiser_Liste()

        Dim strBase As String = ""
        Dim iPos As Integer
        Dim strMsg As String = ""

        Me.SetWaitCursor()

        Me.pan_InfoBase.Visible = False

        Me._oBag.Progression.Titre = Me.Text
        Me._oBag.Progression.Start()
        Me._oBag.Progression.ModifierProgression1(0, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2314", "Actualisation de la liste des bases."))
        Application.DoEvents()

        'Récupérer la base sélectionnée
        If Me.lst_BasesLocales.SelectedIndex > -1 Then
            ' The selected text is read before the DataSource is replaced, because the new binding
            ' drops the old selection.
            strBase = CStr(Me.lst_BasesLocales.SelectedItem)
        End If

        'Administration des bases
        Me._oAppBaseAdmin = New claAppAdminBase(Me._oBag)

        ' A new admin object is created on each refresh, so any base opened by the previous one is
        ' no longer referenced by this form.
        Me._oAppBaseAdmin.Serveur = Me._strServeur

        If Not Me._oAppBaseAdmin.Ouvrir_Master() Then
            Dim strTitre As String
            Me.SetDefaultCursor()
            Me._oBag.Progression.Stop()
            strTitre = Me._oLocal.GetText(My.Resources.ID_RES, "_#1951", "Connexion")
            strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2315", "La connexion à la base de données a échoué.")
            MessageBox.Show(Me, strMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        'Actualiser la liste 
        If Not Me._oAppBaseAdmin.Fill_Liste_SQLServer_Bases Then
            'Terminer les traitements
            Me.SetDefaultCursor()
            Me._oBag.Progression.Stop()
            Exit Sub
        End If

        ' The flag is raised only after the fill succeeds, so that binding the DataSource and
        ' setting SelectedIndex below do not each call Bases_Afficher_Info. It is lowered at the
        ' end, after a single explicit call.
        Me._ChargementListeEnCours = True

        'Charger la liste
        Me.lst_BasesLocales.DataSource = Me._oAppBaseAdmin.ArrayBases

        'Repositionner la Base
        If strBase.Length > 0 AndAlso Me.lst_BasesLocales.Items.Contains(strBase) Then
            Me.lst_BasesLocales.SelectedItem = strBase
        Else
            'Sélectionner la 1ère base de la liste
            If Me.lst_BasesLocales.Items.Count > 0 Then
                'Sélectionner la 1ère base 
                Me.lst_BasesLocales.SelectedIndex = 0
            Else
                ' With an empty list the selection is -1, and Bases_Afficher_Info then just hides
                ' the panel.
                Me.lst_BasesLocales.SelectedIndex = -1
            End If
        End If

        Me.lst_BasesLocales.Refresh()

        'Afficher les informations sur la base
        Me.Bases_Afficher_Info()

        'Terminer les traitements
        Me.SetDefaultCursor()
        Me._oBag.Progression.Stop()
        Application.DoEvents()
        Me._ChargementListeEnCours = False
    End Sub

    ''' <summary>
    ''' Opens the selected base through _oAppBaseAdmin and fills the panel from it. It also works
    ''' out whether that base is the open planning, sets the lock colour and button, and enables
    ''' administration only for a matching version.
    ''' </summary>
    Private Sub Bases_Afficher_Info()

        Dim strBase As String
        Dim oVerBase As claVersion
        Dim iPos As Integer
        Dim strMsg As String

        ' With no bases or no selection, the panel is hidden and the previously opened base stays
        ' in _oAppBaseAdmin.
        If Me._oAppBaseAdmin.ArrayBases.Count = 0 OrElse Me.lst_BasesLocales.SelectedIndex = -1 Then
            Me.pan_InfoBase.Visible = False
            Exit Sub
        End If

        Me.SetWaitCursor()

        strBase = CStr(Me.lst_BasesLocales.SelectedItem)

        iPos = strBase.IndexOf("]")
        If iPos > -1 Then
            ' When the list text contains "]", the characters between the first character and that
            ' bracket are trimmed and prefixed with directplanning. Example: "[Demo] text" gives
            ' iPos 5 and Substring(1, 4) "Demo", so the base name is "directplanningDemo". Text
            ' with no bracket is used unchanged.
            strBase = "directplanning" & strBase.Substring(1, iPos - 1).Trim
        End If

        'Ouvrir la base 
        If Not Me._oAppBaseAdmin.Ouvrir(strBase) Then
            Me.pan_InfoBase.Visible = False
            Me.SetDefaultCursor()
            strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2316", "Erreur dans la connexion sur la base : %1", New String() {strBase})
            MessageBox.Show(Me, strMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        'Tester si la base est ouverte 
        If Me._oPlanning Is Nothing Then
            Me._flag_Base_ouverte = False
        Else
            ' The host comparison ignores case through ToUpper, but the file path comparison is
            ' case-sensitive.
            Me._flag_Base_ouverte = Me._oPlanning.FileInfo.HostName.ToUpper = Me._oAppBaseAdmin.FileInfo.HostName.ToUpper _
                        AndAlso Me._oPlanning.FileInfo.FilePath = Me._oAppBaseAdmin.FileInfo.FilePath
        End If


        With Me.txt_NomBase
            .BoxText = strBase
        End With

        With Me.txt_DescriptionBase
            .BoxText = Me._oAppBaseAdmin.FileInfo.Nom_Courant
        End With

        With Me.txt_VersionBase
            .BoxText = Me._oAppBaseAdmin.Version_Base
        End With

        With Me.txt_Verrou
            .BoxText = Me._oAppBaseAdmin.Lib_Lock
        End With


        ' The delete box is unticked on every display, so deleting always needs a fresh tick for
        ' the base being shown.
        Me.chk_Supprimer.Checked = False
        Me.btn_SupprimerBase.Enabled = False

        ' A removable lock is shown on a red background. The unlock button appears only when this
        ' base is not the open planning.
        If Me._oAppBaseAdmin.SupprLock_Possible Then
            Me.txt_Verrou.BoxRoBackColor = Drawing.Color.FromArgb(255, 117, 117)
            Me.btn_SupprimerVerrou.Visible = Not Me._flag_Base_ouverte
        Else
            Me.txt_Verrou.BoxRoBackColor = Me.txt_VersionBase.BoxRoBackColor
            Me.btn_SupprimerVerrou.Visible = False
        End If

        oVerBase = New claVersion(Me._oAppBaseAdmin.Version_Base)
        ' Administration is enabled only when the base version equals claGlobalInfo.VersionBase
        ' exactly. Both older and newer bases get the incompatibility label.
        Me.btn_AdminBase.Enabled = oVerBase.CompareTo(claGlobalInfo.VersionBase) = 0

        'Agir en fonction de la version de la base 
        If Not Me.btn_AdminBase.Enabled Then
            'Version Non Compatible  
            Me.lbl_BaseNonAdministrable.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3282", "La version de la base n'est pas compatible avec la version du logiciel%/Veuillez mettre à jour.")
            Me.lbl_BaseNonAdministrable.BackColor = Drawing.Color.FromArgb(255, 117, 117)
            Me.lbl_BaseNonAdministrable.Visible = True
        Else
            'Version testée et conforme 
            Me.lbl_BaseNonAdministrable.Visible = False
        End If

        ' The panel is shown only on this path; every early exit above leaves it hidden.
        Me.pan_InfoBase.Visible = True
        Me.SetDefaultCursor()
    End Sub

    ''' <summary>
    ''' Warns, without blocking, when the base is the open planning. It then passes the admin object
    ''' and the open flag to the detail dialog and refreshes this panel after the dialog closes,
    ''' since the dialog may have changed the base.
    ''' </summary>
    Private Sub Bases_Administrer()

        Dim frmAdminBase As frmAdminDetailBase
        Dim strMsg As String

        If Me._oAppBaseAdmin.ArrayBases.Count = 0 OrElse Me.lst_BasesLocales.SelectedIndex = -1 Then
            Exit Sub
        End If

        'Si la base est ouverte, on déclenche un warning 
        If Me._flag_Base_ouverte Then
            strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2317", "Attention, vous accédez à l'administration d'une base ouverte;") & " " & _
                     Me._oLocal.GetText(My.Resources.ID_RES, "_#2318", "Les fonctions de maintenance sont désactivées.") & " " & _
                     Me._oLocal.GetText(My.Resources.ID_RES, "_#2319", "Veuillez fermer votre planning courant pour accéder aux fonctions de maintenance.")
            MessageBox.Show(Me, strMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        Me.SetWaitCursor()
        'Instancier le formulaire 
        frmAdminBase = New frmAdminDetailBase(Me._oBag)

        With frmAdminBase
            .Icon = Me.Icon
            ' When the detail form fails to configure, nothing is shown and only the cursor is
            ' restored.
            If .Formulaire_Configurer(Me._oAppBaseAdmin, Me._flag_Base_ouverte) Then
                Me.SetDefaultCursor()

                'Ouvrir la boite de dialogue 
                .ShowDialog()

                'Restaurer le formulaire
                Me.Refresh()

                'Actualiser l'info sur les bases 
                Me.Bases_Afficher_Info()
            Else
                'Erreur au chargement 
                Me.SetDefaultCursor()
            End If
        End With
        frmAdminBase.Dispose()
        frmAdminBase = Nothing

    End Sub

    Private Sub Bases_Supprimer()

        Dim frmAdminDelete As frmDialogBaseSupprimer
        Dim strMsg As String
        ' The path comes from the base last opened in _oAppBaseAdmin, which is the one shown in
        ' the panel.
        Dim strBase As String = Me._oAppBaseAdmin.FileInfo.FilePath
        Dim strTitre As String
        'Si la base est ouverte, on déclenche un warning 
        If Me._flag_Base_ouverte Then
            ' The open planning's base cannot be deleted: the error is shown and nothing else
            ' happens.
            strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2320", "La base %1 est ouverte.", New String() {strBase}) & " " & _
                     Me._oLocal.GetText(My.Resources.ID_RES, "_#2321", "Veuillez fermer votre planning courant pour pouvoir le supprimer.")
            MessageBox.Show(Me, strMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        Else
            'Vérification du flag clé 
            frmAdminDelete = New frmDialogBaseSupprimer(Me._oBag)

            With frmAdminDelete
                .Formulaire_Configurer(strBase)
                ' The dialog is disposed on both branches; only OK continues to the final Yes/No
                ' confirmation.
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    .Dispose()
                    frmAdminDelete = Nothing
                Else
                    .Dispose()
                    frmAdminDelete = Nothing
                    Exit Sub
                End If
            End With

            'Le flag a été validé, nous devons confirmer une nouvelle fois l'opération
            strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#0211", "ATTENTION ! Etes-vous certain de vouloir DETRUIRE la base %1 ?", New String() {strBase})
            ' Any answer other than No, which with YesNo buttons means Yes, goes on to the
            ' deletion.
            If MessageBox.Show(Me, strMsg, "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

            Me.SetWaitCursor()

            ' Raised before the master reconnection and the delete, and lowered on each exit path
            ' below, so list events stay quiet during the delete and the reload.
            Me._ChargementListeEnCours = True

            'Ouvrir la base Master 
            If Not Me._oAppBaseAdmin.Ouvrir_Master Then
                Me.SetDefaultCursor()
                Me._ChargementListeEnCours = False
                strTitre = Me._oLocal.GetText(My.Resources.ID_RES, "_#1951", "Connexion")
                strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2315", "La connexion à la base de données a échouée.")
                MessageBox.Show(Me, strMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'Supprimer la base 
            If Not Me._oAppBaseAdmin.Supprimer_Base(strBase) Then
                Me.SetDefaultCursor()
                Me._ChargementListeEnCours = False
                strTitre = Me._oLocal.GetText(My.Resources.ID_RES, "_#2322", "Suppression de base")
                MessageBox.Show(Me, Me._oAppBaseAdmin.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'Fermer la base 
            Me._oAppBaseAdmin.Fermer()

            ' Clearing the selection makes the refresh select the first base instead of looking
            ' for the deleted one.
            Me.lst_BasesLocales.SelectedIndex = -1
            Me.Bases_Actualiser_Liste()
            Me._ChargementListeEnCours = False

            strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2323", "La base %1 a été détruite avec succès.", New String() {strBase})
            MessageBox.Show(Me, strMsg, "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' After confirmation, asks _oAppBaseAdmin to remove the lock on the open base. On success the
    ''' panel is redisplayed so the lock text and button update before the success message. A
    ''' failure shows nothing.
    ''' </summary>
    Private Sub Base_Supprimer_Verrou()

        Dim strMsg As String
        strMsg = Me._oLocal.GetText(My.Resources.ID_RES, "_#2324", "ATTENTION ! Etes-vous certain de vouloir supprimer le verrou sur cette base ?!")
        If MessageBox.Show(Me, strMsg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        If Me._oAppBaseAdmin.Supprimer_Verrou() Then
            Me.Bases_Afficher_Info()
            MessageBox.Show(Me, Me._oLocal.GetText(My.Resources.ID_RES, "_#2325", "Le verrou a été supprimé avec succès."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

#End Region

#Region " Procédures d'évènements "
    ''' <summary>
    ''' The delete button follows the checkbox, a second step before the confirmation dialogs in
    ''' Bases_Supprimer.
    ''' </summary>
    Private Sub chk_Supprimer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Supprimer.CheckedChanged
        Me.btn_SupprimerBase.Enabled = Me.chk_Supprimer.Checked
    End Sub
    Private Sub lst_BasesLocales_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_BasesLocales.DoubleClick
        ' A double click administers only when the version check in Bases_Afficher_Info enabled
        ' the button.
        If Not Me.btn_AdminBase.Enabled Then Exit Sub
        Me.Bases_Administrer()
    End Sub

    Private Sub lst_BasesLocales_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_BasesLocales.SelectedIndexChanged
        ' Selections made in code during a list reload or a delete are ignored here; the code
        ' doing them calls Bases_Afficher_Info itself.
        If Me._ChargementListeEnCours Then Exit Sub
        Me.Bases_Afficher_Info()
    End Sub
    Private Sub btn_AdminBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AdminBase.Click
        Me.Bases_Administrer()
    End Sub
    Private Sub btn_SupprimerBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SupprimerBase.Click
        Me.Bases_Supprimer()
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Close()
    End Sub
    Private Sub btn_RedefinirMotPasse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_RedefinirMotPasse.Click
        Me.Admin_Modifier_LoginPassword()
    End Sub
    Private Sub btn_SupprimerVerrou_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SupprimerVerrou.Click
        Me.Base_Supprimer_Verrou()
    End Sub

#End Region

End Class
