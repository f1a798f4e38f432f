' Provides a settings page where the user turns automatic CSV import and export on or off for a
' planning, chooses their folders and sets the import options, which are kept as keys in the
' planning's SysRegistre. Controle_Charger reads the stored keys into the controls,
' Controle_Valider checks them, and Controle_Sauvegarder writes them back and creates the import
' history folder. A folder that is typed or picked is converted to a share or UNC form. It must
' then exist, be writable and differ from the other folder before it is kept.
' _blnModificationEnCours is raised while the code itself changes controls, so the guarded change
' and validation handlers ignore those changes.
Imports System.IO
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports CalreVo.Tools
Imports System.ComponentModel

Public Class ctlConfigImportExport
    Inherits ctlConfigBase
    ''' <summary>
    ''' True while the code fills or rewrites controls (loading, folder picker). The import-switch,
    ''' load-export and folder-validation handlers exit at once while it is set. Loading stored
    ''' values therefore neither applies user defaults nor shows rejection messages.
    ''' </summary>
    Private _blnModificationEnCours As Boolean

    ''' <summary>
    ''' The flag starts False, so the first change the user makes is handled normally.
    ''' </summary>
    Public Sub New(ByRef p_oBag As DirectPlanning.claBag)
        MyBase.New(p_oBag)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _blnModificationEnCours = False
    End Sub

#Region "Procedures Controles"
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()
        ' _strTitre is also the caption of the error boxes shown by Controle_Valider and by the
        ' open-folder buttons.
        _strCode_Localisation = "_#2848"
        _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2848", "Configuration des imports / exports ")
    End Sub

    ''' <summary>
    ''' Each caption is fetched from Bag.Local by resource key, with the French text passed next to
    ''' the key. Both rights buttons share key _#1287.
    ''' </summary>
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()
        Me.lbl_Import.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1208", "Il est possible de produire avec une application tierce (ERP, GPAO, programme spécifique, macro Excel) des fichiers descriptifs de tâches devant être intégrés automatiquement au planning. Ces fichiers au format CSV devront être déposés par l'application tierce dans le répertoire ci-dessous. %/%/IMPORTANT : L'activation de l'import automatique sera nécessaire si vous souhaitez que des utilisateurs puissent se connecter en mode « modification restreinte ».")
        Me.chk_Activer_Import.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1209", "Activer l'import automatique")
        Me.txt_Repertoire_Import.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1210", "Répertoire d'import :")
        Me.chk_Tache_Plus_Tot_Import.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1211", "En import, positionner les tâches au plus tôt à la date du jour.")
        Me.chk_Desactiver_Sauve_Import.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1212", "Désactiver la sauvegarde du planning après un import sans erreur.  ")
        Me.chk_Epuration_Import.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1213", "Epuration automatique des imports historisés vieux de plus de :  ")
        Me.lbl_Export.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1214", "Lors de chaque sauvegarde du planning, DirectPlanning peut créer automatiquement des fichiers d'export (format CSV) descriptifs de l'état des tâches, des liens ou de la charge.")
        Me.chk_Activer_Export.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1215", "Activer l'export automatique")
        Me.txt_Repertoire_Export.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1216", "Répertoire d'export :")
        Me.chk_Activer_Charge_Export.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1217", "Activer l'export de la charge journalière et hebdomadaire")
        Me.grp_dateDebut.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1218", "Date de début de l'export de la charge")
        Me.grp_dateFin.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1219", "Date de fin de l'export de la charge")
        Me.rdo_Debut_Tache.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1220", "La date à laquelle débute la première tâche")
        Me.rdo_Debut_Annee.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1221", "Le début de l'année en cours")
        Me.rdo_Debut_Semaine.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1222", "Le début de la semaine en cours")
        Me.txt_Jalon_Debut_Export.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1223", "Faire débuter l'export :")
        Me.txt_Jalon_Debut_Export.LabelUnite = Bag.Local.GetText(My.Resources.ID_RES, "_#1224", "semaines avant cette date.")
        Me.rdo_Fin_Tache.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1225", "La date à laquelle se termine la dernière tâche")
        Me.rdo_Fin_Annee.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1226", "La fin de l'année en cours")
        Me.rdo_Fin_Semaine.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1227", "La fin de la semaine en cours")
        Me.txt_Jalon_Fin_Export.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1228", "Faire terminer l'export :")
        Me.txt_Jalon_Fin_Export.LabelUnite = Bag.Local.GetText(My.Resources.ID_RES, "_#1229", "semaines après cette date.")
        Me.lbl_erreur_export.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1230", "Vous devez avoir sauvegardé votre planning pour activer l'export")
        Me.lbl_erreur_import.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1231", "Vous devez avoir sauvegardé votre planning pour activer l'import")
        Me.btn_Droits_Import.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1287", "Vérifier les droits d'écriture dans ce répertoire")
        Me.btn_Droits_Export.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1287", "Vérifier les droits d'écriture dans ce répertoire")
        Me.lin_Import.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#2915", "Import automatique")
        Me.lin_Export.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#2916", "Export automatique")
    End Sub

    ''' <summary>
    ''' The flag stays up during every control write below. It is lowered only before the two enable
    ''' routines run, which decide what can be edited. The function always returns True.
    ''' </summary>
    Public Overrides Function Controle_Charger(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)
        _blnModificationEnCours = True
        ' A read-only session or a converted file cannot use automatic import or export. Both
        ' switches are cleared and locked, and the "save first" labels are shown. Clearing the
        ' import switch here applies no defaults because the flag is up.
        If (_oPlanning.ModeSaisie = eModeSaisie.SAISIE_LECTURE OrElse _oPlanning.FileInfo.IsConverted) Then ' Lecture seule
            Me.chk_Activer_Import.Checked = False
            Me.chk_Activer_Import.Enabled = False
            Me.chk_Activer_Export.Enabled = False
            Me.chk_Activer_Export.Checked = False
            lbl_erreur_import.Visible = True
            lbl_erreur_export.Visible = True
        Else
            lbl_erreur_import.Visible = False
            lbl_erreur_export.Visible = False
            'lire les propriétés voyager
            chk_Activer_Import.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_ACTIF))
            ' The folder text is loaded before f_Activer_Controle_Import runs, so that routine can
            ' use it to decide whether the open-folder and rights buttons are enabled.
            txt_Repertoire_Import.BoxText = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_DIRECTORY))
            txt_Epuration_Import.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.NBJOURS_ENTRE_2_IMPORT).ToString
            chk_Desactiver_Sauve_Import.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_DESACTIF_SAUVE_PLANNING))
            chk_Epuration_Import.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_EPURATION_ACTIF))
            chk_Tache_Plus_Tot_Import.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_PLUS_TOT))
            ' The export folder goes through f_Activer_Controle_Export below. That routine empties
            ' it again whenever the export switch is unchecked.
            txt_Repertoire_Export.BoxText = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_EXPORT, eCleSysRegistre_Export.EXPORT_DIRECTORY))
        End If
        ' Lowered before the enable routines, so the changes they make (such as unchecking load
        ' export) reach their handlers normally.
        _blnModificationEnCours = False
        f_Activer_Controle_Import()
        f_Activer_Controle_Export()
        Return True
    End Function

    ''' <summary>
    ''' The six import keys are written first. When import is on, the code then makes sure a histo
    ''' subfolder exists inside the import folder; for a folder X it creates X\histo\. Any exception
    ''' from that step, such as denied access or an unreachable share, returns False, but the keys
    ''' written above stay stored.
    ''' </summary>
    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)
        ' ajout des clés import / export
        'modifier les propriétés voyagers
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_ACTIF, chk_Activer_Import.Checked)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_DIRECTORY, txt_Repertoire_Import.BoxText)
        ' Valeur of the day box is saved, while Controle_Charger fills the box through BoxText
        ' from the same key.
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.NBJOURS_ENTRE_2_IMPORT, txt_Epuration_Import.Valeur)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_DESACTIF_SAUVE_PLANNING, chk_Desactiver_Sauve_Import.Checked)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_EPURATION_ACTIF, chk_Epuration_Import.Checked)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.CH_FICHIER, eSousChapitreSysRegistre_General.GEN_IMPORT_EXPORT, eCleSysRegistre_Import.IMPORT_PLUS_TOT, chk_Tache_Plus_Tot_Import.Checked)

        Try
            ' Controle_Valider rejects an active import with a blank folder, so when it runs first
            ' this path starts from real folder text.
            If chk_Activer_Import.Checked AndAlso Not Directory.Exists(txt_Repertoire_Import.BoxText & "\histo\") Then
                Directory.CreateDirectory(txt_Repertoire_Import.BoxText & "\histo\")
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns False only when import is on and the folder is blank or whitespace, after telling
    ''' the user. It also unchecks purging when the day box is empty, so purging is not stored as
    ''' active without a day count.
    ''' </summary>
    Public Overrides Function Controle_Valider(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        ' And is used rather than AndAlso, so the folder text is trimmed even when import is off.
        If _
            chk_Activer_Import.Checked And _
            Me.txt_Repertoire_Import.BoxText.Trim.Length = 0 Then
            MessageBox.Show( _
                ParentForm, _
                Bag.Local.GetText(My.Resources.ID_RES, "_#1232", "Le répertoire d'import n'est pas renseigné."), _
                _strTitre, _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
            Return False
        End If
        ' Repeats the empty-days rule of txt_Epuration_Import_Validating in case that box was
        ' never validated.
        If String.IsNullOrEmpty(Me.txt_Epuration_Import.Text.Trim) Then
            Me.chk_Epuration_Import.Checked = False
        End If
        Return True
    End Function
#End Region

#Region "Procedures Internes"

    ''' <summary>
    ''' Applies the import switch to its dependent controls. When it is on, the options and the
    ''' picker (right button) are unlocked, but the open-folder (left) button and the rights button
    ''' need a non-blank folder. The day count is editable only while purging is checked. When it is
    ''' off, everything is locked and the folder and day-count texts are emptied.
    ''' </summary>
    Private Sub f_Activer_Controle_Import()
        If Me.chk_Activer_Import.Checked Then
            Me.chk_Desactiver_Sauve_Import.ReadOnly = False
            Me.chk_Epuration_Import.ReadOnly = False
            Me.chk_Tache_Plus_Tot_Import.ReadOnly = False
            Me.txt_Repertoire_Import.RbtnEnabled = True
            Me.txt_Repertoire_Import.ReadOnly = False
            ' Trimmed first, so a folder of only spaces counts as no folder and keeps both buttons
            ' disabled.
            If Me.txt_Repertoire_Import.BoxText.Trim.Length > 0 Then
                Me.btn_Droits_Import.Enabled = True
                Me.txt_Repertoire_Import.LbtnEnabled = True
            Else
                Me.txt_Repertoire_Import.LbtnEnabled = False
                Me.btn_Droits_Import.Enabled = False
            End If
            Me.txt_Epuration_Import.ReadOnly = Not Me.chk_Epuration_Import.Checked

        Else
            Me.chk_Desactiver_Sauve_Import.ReadOnly = True
            Me.chk_Epuration_Import.ReadOnly = True
            Me.chk_Tache_Plus_Tot_Import.ReadOnly = True
            Me.txt_Repertoire_Import.ReadOnly = True
            Me.txt_Repertoire_Import.BoxText = String.Empty
            Me.txt_Repertoire_Import.RbtnEnabled = False
            Me.txt_Repertoire_Import.LbtnEnabled = False
            Me.btn_Droits_Import.Enabled = False
            Me.txt_Epuration_Import.BoxText = String.Empty
            Me.txt_Epuration_Import.ReadOnly = True

        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the import routine, plus the load export: both date groups
    ''' follow its checkbox. Turning export off also unchecks load export and empties the folder and
    ''' both week offsets.
    ''' </summary>
    Private Sub f_Activer_Controle_Export()
        If Me.chk_Activer_Export.Checked Then
            Me.chk_Activer_Charge_Export.ReadOnly = False
            Me.txt_Repertoire_Export.ReadOnly = False
            Me.txt_Repertoire_Export.RbtnEnabled = True
            If Me.txt_Repertoire_Export.BoxText.Trim.Length > 0 Then
                Me.btn_Droits_Export.Enabled = True
                Me.txt_Repertoire_Export.LbtnEnabled = True
            Else
                Me.txt_Repertoire_Export.LbtnEnabled = False
                Me.btn_Droits_Export.Enabled = False
            End If
            If Me.chk_Activer_Charge_Export.Checked Then
                Me.grp_dateDebut.Enabled = True
                Me.grp_dateFin.Enabled = True
            Else
                Me.grp_dateDebut.Enabled = False
                Me.grp_dateFin.Enabled = False
            End If
        Else
            Me.chk_Activer_Charge_Export.ReadOnly = True
            ' If the box was checked, this fires chk_Activer_Charge_Export_CheckedChanged, which
            ' runs unless the flag is up.
            Me.chk_Activer_Charge_Export.Checked = False

            Me.txt_Repertoire_Export.ReadOnly = True
            Me.txt_Repertoire_Export.RbtnEnabled = False
            Me.txt_Repertoire_Export.LbtnEnabled = False
            Me.txt_Repertoire_Export.BoxText = String.Empty

            Me.grp_dateDebut.Enabled = False
            Me.grp_dateFin.Enabled = False

            Me.txt_Jalon_Debut_Export.BoxText = String.Empty
            Me.txt_Jalon_Fin_Export.BoxText = String.Empty
        End If
    End Sub

    'contrôle et indique les droits d'accès que possède l'utilisateur actuellement connecté
    Private Function f_Controle_Droits_Lecture_Ecriture(ByRef p_CheminRepertoire As String, ByVal p_blnAfficheOk As Boolean) As Boolean
        ' A blank path is not checked and counts as success. Otherwise the folder must exist and
        ' Security must grant modification; on failure a message is shown, the path is emptied and
        ' False is returned. Because the path is ByRef, a caller that passes a property such as
        ' BoxText gets the value copied back, so a failed check started from a rights button
        ' clears the box.
        If p_CheminRepertoire.Trim.Length > 0 Then
            If Not My.Computer.FileSystem.DirectoryExists(p_CheminRepertoire) Then
                MessageBox.Show( _
                    Me.ParentForm, _
                    Bag.Local.GetText(My.Resources.ID_RES, "_#1156", "Le répertoire %1 n'existe pas.", p_CheminRepertoire), _
                    Bag.Local.GetText(My.Resources.ID_RES, "_#1235", "Contrôle des droits d'accès"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                p_CheminRepertoire = String.Empty
                Return False
            End If
            Dim oSecurity As Security = New Security()
            Dim oDirectory As DirectoryInfo = New DirectoryInfo(p_CheminRepertoire)
            ' When the check itself could not run (Error set), only a warning is shown. The path
            ' is kept and execution reaches Return True, so a folder that cannot be verified is
            ' accepted. When Error is empty, the user lacks write access and the path is rejected.
            If Not oSecurity.CheckAccesModification(oDirectory) Then
                If oSecurity.Error <> String.Empty Then
                    MessageBox.Show( _
                        Me.ParentForm, _
                        Bag.Local.GetText(My.Resources.ID_RES, "_#3310", "Le programme ne peut pas vérifier les droits d'accès à ce répertoire.%/Vous devez vous assurer que tous les utilisateurs ont les droits de lecture/écriture sur le répertoire.", oSecurity.NomUtilisateur), _
                        Bag.Local.GetText(My.Resources.ID_RES, "_#1235", "Contrôle des droits d'accès"), _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
                Else
                    MessageBox.Show( _
                        Me.ParentForm, _
                        Bag.Local.GetText(My.Resources.ID_RES, "_#1234", "Vous (%1) n'avez pas les droits d'accès en écriture sur ce dossier.", oSecurity.NomUtilisateur), _
                        Bag.Local.GetText(My.Resources.ID_RES, "_#1235", "Contrôle des droits d'accès"), _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
                    p_CheminRepertoire = String.Empty
                    Return False
                End If

            Else
                ' Success is reported only for explicit button checks. f_Valide_Repertoire passes
                ' False, so a typed folder that passes stays silent.
                If p_blnAfficheOk Then
                    MessageBox.Show( _
                        Me.ParentForm, _
                        Bag.Local.GetText(My.Resources.ID_RES, "_#1236", "Vous (%1) avez les droits d'accès en écriture sur ce dossier.", oSecurity.NomUtilisateur), _
                        Bag.Local.GetText(My.Resources.ID_RES, "_#1235", "Contrôle des droits d'accès"), _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)
                End If
            End If
        End If
        Return True
    End Function

    ' retourne un dossier partagé
    Private Sub f_Afficher_Picker_Dossier(ByRef p_TextBox As VSTextBox)
        ' Lets the user pick a folder and stores it in network form. A box with no Tag gets the
        ' export wording; any Tag gives the import wording. The flag is up while BoxText is
        ' rewritten, so the guarded validation handler does not act mid-change. Validate is called
        ' only after the flag is lowered, and also when the dialog is cancelled, so validation of
        ' the box is not suppressed.
        Dim oFolderBrowser As FolderBrowserDialog = New FolderBrowserDialog
        If IsNothing(p_TextBox.Tag) Then
            oFolderBrowser.Description = Bag.Local.GetText(My.Resources.ID_RES, "_#1237", "Veuillez sélectionner le répertoire de destination des exports.")
        Else
            oFolderBrowser.Description = Bag.Local.GetText(My.Resources.ID_RES, "_#1238", "Veuillez sélectionner le répertoire de destination des imports.")
        End If

        oFolderBrowser.RootFolder = Environment.SpecialFolder.Desktop

        ' Only an existing folder is preselected; otherwise the dialog starts from the desktop
        ' root.
        If Directory.Exists(p_TextBox.BoxText) Then
            oFolderBrowser.SelectedPath = p_TextBox.BoxText
        End If

        oFolderBrowser.ShowNewFolderButton = True

        If oFolderBrowser.ShowDialog(Me.ParentForm) = DialogResult.OK Then
            'si le chemin sélectionné est un chemin de réseau, modifier le contenu du champ
            _blnModificationEnCours = True
            ' For a path under a disk or device share, the share's local Path is replaced by the
            ' share's text. For example, D:\Data\Imp under a share whose Path is D:\Data becomes
            ' the share text followed by \Imp. String.Replace is case-sensitive, so a path whose
            ' case differs keeps its local form. A share with a blank Path yields the share text
            ' alone. Other share types are refused and the box is emptied. A path under no share
            ' goes through PathToUnc.
            Dim newShare As Share = ShareCollection.PathToShare(oFolderBrowser.SelectedPath)
            If Not newShare Is Nothing Then
                If ((newShare.ShareType = ShareType.DISKTREE) Or (newShare.ShareType = ShareType.DEVICE)) Then
                    If newShare.Path.Trim.Length > 0 Then
                        p_TextBox.BoxText = oFolderBrowser.SelectedPath.Replace(newShare.Path, newShare.ToString)
                    Else
                        p_TextBox.BoxText = newShare.ToString
                    End If
                Else
                    MessageBox.Show(Me.ParentForm, Bag.Local.GetText(My.Resources.ID_RES, "_#1239", "Ce dossier n'est pas accessible par un chemin réseau, vous ne pouvez pas le sélectionner."), Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    p_TextBox.BoxText = String.Empty
                End If
            Else
                Dim strUnc As String = ShareCollection.PathToUnc(oFolderBrowser.SelectedPath)
                p_TextBox.BoxText = strUnc
            End If
            _blnModificationEnCours = False
        End If
        p_TextBox.Validate()
        oFolderBrowser.Dispose()
    End Sub

    ''' <summary>
    ''' Normalises typed text the same way as the picker, then checks it and rewrites the ByRef
    ''' argument. Blank text is accepted as is. A non-disk share, a missing folder or a clash with
    ''' the other box empties the text and returns False. A failed rights check also empties it, yet
    ''' ends in True, because empty text skips the clash test.
    ''' </summary>
    Private Function f_Valide_Repertoire(ByRef p_strRepertoire As String) As Boolean
        If p_strRepertoire.Trim.Length = 0 Then Return True
        ' Keeps the text as typed, so the clash test can tell whether normalisation changed it.
        Dim strSaisie As String = p_strRepertoire

        'si le chemin sélectionné est un chemin de réseau, modifier le contenu du champ pour afficher le chemin réseau
        Dim newShare As Share = ShareCollection.PathToShare(p_strRepertoire)
        If Not newShare Is Nothing Then
            If ((newShare.ShareType = ShareType.DISKTREE) Or (newShare.ShareType = ShareType.DEVICE)) Then
                p_strRepertoire = p_strRepertoire.Replace(newShare.Path, newShare.ToString)
            Else
                MessageBox.Show(Me.ParentForm, Bag.Local.GetText(My.Resources.ID_RES, "_#1241", "Ce dossier n'est pas sélectionnable.%/%/Pour pouvoir être sélectionné, il doit être partagé et accessible par un chemin réseau."), Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                p_strRepertoire = String.Empty
                Return False
            End If
        Else
            Dim strUnc As String = ShareCollection.PathToUnc(p_strRepertoire)
            p_strRepertoire = strUnc
        End If

        ' The check runs after conversion, so the share or UNC form must be reachable, not only
        ' the typed local path.
        If Not Directory.Exists(p_strRepertoire) Then
            MessageBox.Show(Me.ParentForm, Bag.Local.GetText(My.Resources.ID_RES, "_#1242", "Ce dossier n'existe pas ou n'est pas accessible, vous ne pouvez pas le sélectionner."), Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            p_strRepertoire = String.Empty
            Return False
        End If

        If Not f_Controle_Droits_Lecture_Ecriture(p_strRepertoire, False) Then
            p_strRepertoire = String.Empty
        End If

        'teste si le chemin est le même que l'autre répertoire
        If p_strRepertoire.Length > 0 AndAlso _
            ((txt_Repertoire_Export.BoxText = p_strRepertoire AndAlso Me.txt_Repertoire_Import.BoxText = p_strRepertoire) OrElse _
             (strSaisie <> p_strRepertoire AndAlso (txt_Repertoire_Export.BoxText = p_strRepertoire OrElse Me.txt_Repertoire_Import.BoxText = p_strRepertoire))) Then
            ' Reached on a clash with the other box. If normalisation left the text unchanged, the
            ' box under validation may already hold it, so both boxes must match. If normalisation
            ' changed the text, a single match can only be the other box. For example, typing D:\X
            ' that converts to the text already in the export box triggers this with one match.
            MessageBox.Show(Me.ParentForm, Bag.Local.GetText(My.Resources.ID_RES, "_#1243", "Le répertoire d'import et le répertoire d'export doivent être différents."), Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            p_strRepertoire = String.Empty
            Return False
        End If

        Return True
    End Function

#End Region

#Region "Evènements"

    ''' <summary>
    ''' Opens the folder in Explorer through Shell. The path is wrapped in quotes so spaces do not
    ''' split it. A missing folder only shows an error. f_Activer_Controle_Import enables this
    ''' button only for a non-blank folder.
    ''' </summary>
    Private Sub txt_Repertoire_Import_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Import.LeftButtonClick
        If Not Directory.Exists(Me.txt_Repertoire_Import.BoxText) Then
            MessageBox.Show(Bag.Local.GetText(My.Resources.ID_RES, "_#1244", "Le répertoire n'existe pas"), _strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Shell("explorer """ & Me.txt_Repertoire_Import.BoxText & """", AppWinStyle.NormalFocus)
        End If
    End Sub

    ''' <summary>
    ''' The import box's Tag makes the picker show the import wording.
    ''' </summary>
    Private Sub txt_Repertoire_Import_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Import.RightButtonClick
        f_Afficher_Picker_Dossier(Me.txt_Repertoire_Import)
    End Sub

    Private Sub txt_Repertoire_Export_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Export.LeftButtonClick
        If Not Directory.Exists(Me.txt_Repertoire_Export.BoxText) Then
            MessageBox.Show(Bag.Local.GetText(My.Resources.ID_RES, "_#1244", "Le répertoire n'existe pas"), _strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Shell("explorer """ & Me.txt_Repertoire_Export.BoxText & """", AppWinStyle.NormalFocus)
        End If
    End Sub

    ''' <summary>
    ''' The export box has no Tag, so the picker shows the export wording.
    ''' </summary>
    Private Sub txt_Repertoire_Export_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Export.RightButtonClick
        f_Afficher_Picker_Dossier(Me.txt_Repertoire_Export)
    End Sub

    ''' <summary>
    ''' Not guarded by the flag, so this also runs when Controle_Charger changes the export switch.
    ''' </summary>
    Private Sub chk_Activer_Export_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Activer_Export.CheckedChanged
        f_Activer_Controle_Export()
    End Sub

    ''' <summary>
    ''' Ignored while the flag is up, so values loaded by Controle_Charger are not overwritten. On a
    ''' user check, the enable routine runs first and then the defaults apply: purging on at 60
    ''' days, earliest placement on, and the save after import left active. If purging was off,
    ''' checking it fires its own handler, which unlocks the day box that the routine had locked.
    ''' </summary>
    Private Sub chk_Activer_Import_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Activer_Import.CheckedChanged
        If _blnModificationEnCours Then Exit Sub
        f_Activer_Controle_Import()
        If chk_Activer_Import.Checked Then
            Me.chk_Epuration_Import.Checked = True
            Me.chk_Tache_Plus_Tot_Import.Checked = True
            Me.chk_Desactiver_Sauve_Import.Checked = False
            Me.txt_Epuration_Import.BoxText = "60"
        End If
    End Sub

    ''' <summary>
    ''' Not guarded: the day box stays editable only while purging is checked, also during loading.
    ''' </summary>
    Private Sub chk_Epuration_Import_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Epuration_Import.CheckedChanged
        Me.txt_Epuration_Import.ReadOnly = Not Me.chk_Epuration_Import.Checked
    End Sub

    ''' <summary>
    ''' When load export is switched on, both week offsets reset to 0. The export then starts and
    ''' ends on the chosen start and end dates themselves.
    ''' </summary>
    Private Sub chk_Activer_Charge_Export_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Activer_Charge_Export.CheckedChanged
        If _blnModificationEnCours Then Exit Sub
        Me.grp_dateDebut.Enabled = Me.chk_Activer_Charge_Export.Checked
        Me.grp_dateFin.Enabled = Me.chk_Activer_Charge_Export.Checked
        Me.txt_Jalon_Debut_Export.ReadOnly = Not Me.chk_Activer_Charge_Export.Checked
        Me.txt_Jalon_Fin_Export.ReadOnly = Not Me.chk_Activer_Charge_Export.Checked
        If Me.chk_Activer_Charge_Export.Checked Then
            Me.txt_Jalon_Debut_Export.BoxText = "0"
            Me.txt_Jalon_Fin_Export.BoxText = "0"
        End If
    End Sub

    ''' <summary>
    ''' After a value is accepted, the import button states are recomputed; for example, the rights
    ''' button becomes usable once the folder is non-blank.
    ''' </summary>
    Private Sub txt_Repertoire_Import_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Import.Validated
        f_Activer_Controle_Import()
    End Sub

    ''' <summary>
    ''' Text is passed ByRef, so the normalised path, or empty text, is copied back into the box. A
    ''' False result cancels the event. The check is skipped while the picker is setting the text.
    ''' </summary>
    Private Sub txt_Repertoire_Import_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles txt_Repertoire_Import.ValidatingValue
        If _blnModificationEnCours Then Exit Sub
        If Not Me.f_Valide_Repertoire(Me.txt_Repertoire_Import.Text) Then e.Cancel = True
    End Sub

    Private Sub txt_Repertoire_Export_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Export.Validated
        f_Activer_Controle_Export()
    End Sub

    Private Sub txt_Repertoire_Export_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles txt_Repertoire_Export.ValidatingValue
        ' Same as the import box: skipped while the picker sets the text, and the normalised path
        ' is copied back.
        If _blnModificationEnCours Then Exit Sub
        If Not Me.f_Valide_Repertoire(Me.txt_Repertoire_Export.Text) Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' The result is ignored: the message already informs the user, and a failed check empties the
    ''' box through the ByRef copy-back.
    ''' </summary>
    Private Sub btn_Droits_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Droits_Import.Click
        f_Controle_Droits_Lecture_Ecriture(Me.txt_Repertoire_Import.BoxText, True)
    End Sub

    Private Sub btn_Droits_Export_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Droits_Export.Click
        f_Controle_Droits_Lecture_Ecriture(Me.txt_Repertoire_Export.BoxText, True)
    End Sub

    ''' <summary>
    ''' Empty text turns purging off instead of failing. Otherwise an editable box must hold at
    ''' least 10: "9" is rejected and validation is cancelled, while "10" passes. AndAlso tests
    ''' ReadOnly first, so a locked box is never parsed. Integer.Parse throws for text that is not a
    ''' whole number.
    ''' </summary>
    Private Sub txt_Epuration_Import_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Epuration_Import.Validating
        If String.IsNullOrEmpty(Me.txt_Epuration_Import.Text.Trim) Then
            Me.chk_Epuration_Import.Checked = False
        ElseIf Not Me.txt_Epuration_Import.ReadOnly AndAlso Integer.Parse(Me.txt_Epuration_Import.Text) < 10 Then
            MessageBox.Show( _
                           ParentForm, _
                           Bag.Local.GetText(My.Resources.ID_RES, "_#1245", "Il n'est pas possible de saisir une valeur inférieure à 10 jours."), _
                           Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Error)
            e.Cancel = True
        End If
    End Sub
#End Region

End Class
