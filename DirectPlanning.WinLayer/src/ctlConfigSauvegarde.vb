' Settings page for backup copies: it explains the local automatic backups, lets the user turn on
' copying of those backups to a central directory, and sets an automatic purge age in days.
' Controle_Charger reads these values from the planning's SysRegistre, Controle_Valider refuses
' centralisation with an empty directory, and Controle_Sauvegarder writes them back. A directory,
' whether chosen in the folder picker or typed in, is rewritten to its share or UNC form and
' checked for existence and write access. f_Activer_Controles_Centralisation then works out which
' controls are editable. The _blnModificationEnCours flag marks changes made by code, so the path
' box's validation handler skips them.
Imports CalreVo.Controls
Imports CalreVo.Tools
Imports DirectPlanning.AppLayer

Public Class ctlConfigSauvegarde
    Inherits ctlConfigBase

    ''' <summary>
    ''' True while code, not the user, is writing into the controls (loading, or applying a picker
    ''' result); txt_Centralisation_Validating returns at once while it is set.
    ''' </summary>
    Dim _blnModificationEnCours As Boolean

    Public Sub New(ByRef p_obag As claBag)
        ' The bag goes to the base class before the designer creates the child controls, so Bag is
        ' available to later overrides.
        MyBase.New(p_obag)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Contrôle_Initialiser: Procedure d'initialisation de la classe.
    ''' - Initialisation des code et libellé localisation
    ''' - Initialisation objets
    ''' </summary>
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()

        ' The title is also used as the caption of this page's error boxes (empty directory,
        ' missing directory).
        _strCode_Localisation = "_#2854"
        _strTitre = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#2854", "Configuration des copies de sauvegarde")

        ' Starts cleared so user edits are validated from the first keystroke.
        _blnModificationEnCours = False
    End Sub
    ''' <summary>
    ''' Controle_Localiser: Procedure de localisation du controle
    ''' </summary>
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()

        ' Two localized texts are joined into a single label.
        lbl_Automatique.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1279", "Toutes les heures, en tâche de fond, de manière transparente, DirectPlanning réalise automatiquement une copie de sauvegarde locale de votre planning (dans un fichier .autosave.dpl2), et ce même si vous n'avez pas pensé à sauvegarder.%/%/") _
                                 & Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1280", "De plus, lors de chaque sauvegarde manuelle, DirectPlanning réalise également une copie de sauvegarde locale de votre planning (dans un fichier .backup.dpl2).")
        lbl_Centralisation.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1281", "Chaque copie de sauvegarde automatique créée localement peut automatiquement être copiée vers un répertoire de centralisation (sur un serveur par exemple). A l'occasion de cette copie, l'archive de sauvegarde est horodatée.")

        ln_Automatique.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1282", "Copie de sauvegarde automatique locale")
        ln_Centralisation.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1283", "Centralisation et historisation des copies de sauvegarde automatique")

        chk_Centralisation.LabelText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1284", "Activer la centralisation des copies de sauvegarde automatique")
        chk_Epuration.LabelText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1285", "Epuration automatique des copies de sauvegarde vieilles de plus de :")
        txt_Epuration.LabelUnite = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#0419", "Jours")

        txt_Centralisation.LabelText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1286", "Répertoire des copies de sauvegarde :")
        btn_Centralisation.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1287", "Vérifier les droits d'écriture dans ce répertoire")
        btn_Automatique.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1288", "Accéder au répertoire local de sauvegarde")
    End Sub
    Public Overrides Function Controle_Charger(ByRef _oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)
        ' Assigning Checked below raises chk_Centralisation_CheckChanged, which can clear the path
        ' box and force chk_Epuration on; the flag keeps path validation out of this programmatic
        ' load.
        _blnModificationEnCours = True
        ' The stored value is assigned straight to Checked and converted implicitly.
        chk_Centralisation.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Centralisation)
        If chk_Centralisation.Checked Then
            ' The directory is only loaded when centralisation is on; otherwise the box is
            ' blanked.
            txt_Centralisation.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Repertoire)
        Else
            txt_Centralisation.BoxText = String.Empty
        End If

        ' Read after chk_Centralisation on purpose: checking centralisation forces chk_Epuration
        ' to True, and this line then restores the stored value.
        chk_Epuration.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Epuration)
        txt_Epuration.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Nombre_Jours_Archives)
        ' An empty stored purge age falls back to 60 days.
        If txt_Epuration.BoxText.Trim.Length = 0 Then txt_Epuration.BoxText = "60"

        _blnModificationEnCours = False
        ' Runs after the flag is cleared; with centralisation off it resets chk_Epuration to
        ' unchecked and the age to 60, whatever was stored.
        f_Activer_Controles_Centralisation()
        Return True
    End Function
    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)

        ' Persists the controls as they stand; no range or path check is done here.
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Centralisation, chk_Centralisation.Checked)
        If chk_Centralisation.Checked Then
            _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Repertoire, txt_Centralisation.BoxText)
        Else
            _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Repertoire, txt_Centralisation.BoxText)
        End If

        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Epuration, chk_Epuration.Checked)
        ' The purge age is stored as the text in the box, e.g. "60".
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.SYS_REGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYS_REGISTRE_BACKUP, eCleSysRegistre_Backup.Nombre_Jours_Archives, txt_Epuration.BoxText)

        Return True
    End Function
    Public Overrides Function Controle_Valider(ByRef _oPlanning As ClaAppPlanning) As Boolean
        ' The only rule checked here: centralisation on needs a non-blank directory (spaces only
        ' count as blank). Returning False shows the error and reports failure to the caller.
        If chk_Centralisation.Checked And txt_Centralisation.BoxText.Trim.Length = 0 Then
            MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1289", "Le répertoire des copies de sauvegarde n'est pas renseigné."), _strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Affichage du dossier ou sélectionner le répertoire des sauvegardes
    ''' </summary>
    Private Sub f_Afficher_Picker_Dossier()
        ' Lets the user browse for the central directory and converts the choice to a
        ' network-reachable form.
        Dim l_FolderBrowser As New FolderBrowserDialog
        Dim l_Share As Share

        l_FolderBrowser.Description = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1290", "Veuillez sélectionner le répertoire de destination des sauvegardes.")
        l_FolderBrowser.RootFolder = Environment.SpecialFolder.Desktop
        ' The dialog opens on the directory currently in the box.
        l_FolderBrowser.SelectedPath = txt_Centralisation.BoxText
        l_FolderBrowser.ShowNewFolderButton = True

        If l_FolderBrowser.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
            ' Raised so the box writes below are not validated again by
            ' txt_Centralisation_Validating.
            _blnModificationEnCours = True
            ' Looks for a share that covers the selected path.
            l_Share = ShareCollection.PathToShare(l_FolderBrowser.SelectedPath)
            If l_Share IsNot Nothing Then
                ' Only DISK or SERVER shares are accepted. For a share with Path "D:\Backups", the
                ' selection "D:\Backups\Plan" becomes the share's string form followed by "\Plan".
                If l_Share.ShareType = ShareType.DISK Or l_Share.ShareType = ShareType.SERVER Then
                    txt_Centralisation.BoxText = l_FolderBrowser.SelectedPath.Replace(l_Share.Path, l_Share.ToString)
                Else
                    MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1241", "Ce dossier n'est pas sélectionnable.%/%/Pour pouvoir être sélectionné, il doit être partagé et accessible par un chemin réseau."), Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Any other share type is rejected and the box is emptied.
                    txt_Centralisation.BoxText = String.Empty
                End If
            Else
                ' When no share covers the path, it is converted with PathToUnc instead.
                Dim l_strPathUnc As String = ShareCollection.PathToUnc(l_FolderBrowser.SelectedPath)
                txt_Centralisation.BoxText = l_strPathUnc
            End If
            _blnModificationEnCours = False
        End If
        ' Runs the box's own validation whether or not the dialog was confirmed; by now the guard
        ' flag is False again.
        txt_Centralisation.Validate()
        l_FolderBrowser.Dispose()
        l_FolderBrowser = Nothing
    End Sub
    ''' <summary>
    ''' Contrôle des droits de lecture ecriture sur le répertoire
    ''' </summary>
    ''' <param name="p_blnAfficheOk">Indique a la fonction si elle doit afficher un message quand tout est ok</param>
    ''' <returns>boolean success</returns>
    Private Function f_Controle_Droits_Lecture_Ecriture(ByVal p_blnAfficheOk As Boolean) As Boolean
        ' Checks the central directory in the box for existence and write access. It returns False
        ' only when the directory is missing or access is denied; in both cases the box is
        ' cleared.
        Dim l_Security As Security
        Dim l_Folder As IO.DirectoryInfo

        If txt_Centralisation.BoxText.Trim.Length > 0 Then
            ' A missing directory clears the box and stops before any rights check.
            If My.Computer.FileSystem.DirectoryExists(txt_Centralisation.BoxText) = False Then
                MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1156", "Le répertoire %1 n'existe pas.", txt_Centralisation.BoxText), Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1235", "Contrôle des droits d'accès"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                txt_Centralisation.BoxText = String.Empty
                Return False
            End If
            l_Security = New Security
            l_Folder = New IO.DirectoryInfo(txt_Centralisation.BoxText)
            ' A False result is split in two: an error during the check itself, or access that was
            ' really refused.
            If l_Security.CheckAccesModification(l_Folder) = False Then
                ' When the check itself failed, the user is only warned, the path is kept and the
                ' function falls through to True.
                If l_Security.Error <> String.Empty Then
                    MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#3310", "Le programme ne peut pas vérifier les droits d'accès à ce répertoire.%/Vous devez vous assurer que tous les utilisateurs ont les droits de lecture/écriture sur le répertoire.", l_Security.NomUtilisateur), Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1235", "Contrôle des droits d'accès"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1234", "Vous (%1) n'avez pas les droits d'accès en écriture sur ce dossier.", l_Security.NomUtilisateur), Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1235", "Contrôle des droits d'accès"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txt_Centralisation.BoxText = String.Empty
                    ' Refreshes the buttons after the box is cleared, since they depend on a
                    ' non-blank path.
                    f_Activer_Controles_Centralisation()
                    Return False
                End If
            Else
                ' Success is only announced when asked, i.e. from the explicit check button; the
                ' silent call comes from f_Valide_Repertoire.
                If p_blnAfficheOk = True Then
                    MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1236", "Vous (%1) avez les droits d'accès en écriture sur ce dossier.", l_Security.NomUtilisateur), Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1235", "Contrôle des droits d'accès"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
        ' A blank box is not checked at all and counts as success.
        Return True
    End Function

    ''' <summary>
    ''' Activer ou désactiver les controles de centralisation en fonction de la valeur de chk_Centralisation
    ''' </summary>
    Private Sub f_Activer_Controles_Centralisation()
        ' With centralisation on, the path and purge checkbox become editable, and the day count
        ' is editable only while purge is checked.
        If chk_Centralisation.Checked Then
            txt_Centralisation.RbtnEnabled = True
            txt_Centralisation.ReadOnly = False
            chk_Epuration.ReadOnly = False
            If chk_Epuration.Checked Then
                txt_Epuration.ReadOnly = False
            Else
                txt_Epuration.ReadOnly = True
            End If
            ' The open-folder (left) button and the rights-check button need a non-blank path.
            If txt_Centralisation.BoxText.Trim.Length > 0 Then
                txt_Centralisation.LbtnEnabled = True
                btn_Centralisation.Enabled = True
            Else
                txt_Centralisation.LbtnEnabled = False
                btn_Centralisation.Enabled = False
            End If
        Else
            ' With centralisation off, every dependent control is locked and reset: purge
            ' unchecked, 60 days, path emptied.
            chk_Epuration.ReadOnly = True
            chk_Epuration.Checked = False
            txt_Epuration.ReadOnly = True
            txt_Epuration.BoxText = "60"
            txt_Centralisation.ReadOnly = True
            txt_Centralisation.RbtnEnabled = False
            txt_Centralisation.LbtnEnabled = False
            txt_Centralisation.BoxText = String.Empty
            btn_Centralisation.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Valide la valeur saisie dans BoxText
    ''' </summary>
    ''' <param name="p_strRepertoire">Valeur saisie dans p_strRepertoire</param>
    ''' <returns>True or False</returns>
    Private Function f_Valide_Repertoire(ByRef p_strRepertoire As String) As Boolean
        ' Normalizes a typed directory the same way as the picker, then checks that it exists and
        ' is writable. Because the parameter is ByRef, the caller receives the rewritten path, or
        ' an empty string when it is rejected.
        Dim l_Share As Share
        ' A blank entry is allowed here; Controle_Valider handles the "enabled but blank" case.
        If p_strRepertoire.Trim.Length = 0 Then Return True

        l_Share = ShareCollection.PathToShare(p_strRepertoire)
        If l_Share IsNot Nothing Then
            If l_Share.ShareType = ShareType.DISK Or l_Share.ShareType = ShareType.SERVER Then
                ' Replaces the share's local path prefix with the share's string form, as in
                ' f_Afficher_Picker_Dossier.
                p_strRepertoire = p_strRepertoire.Replace(l_Share.Path, l_Share.ToString)
            Else
                MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1241", "Ce dossier n'est pas sélectionnable.%/%/Pour pouvoir être sélectionné, il doit être partagé et accessible par un chemin réseau."), Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                p_strRepertoire = String.Empty
                Return False
            End If
        Else
            Dim l_strPathUnc As String = ShareCollection.PathToUnc(p_strRepertoire)
            p_strRepertoire = l_strPathUnc
        End If


        ' Existence is tested on the rewritten path. A path that is not shared or cannot be
        ' reached fails here.
        If System.IO.Directory.Exists(p_strRepertoire) = False Then
            MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1242", "Ce dossier n'existe pas ou n'est pas accessible, vous ne pouvez pas le sélectionner."), Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            p_strRepertoire = String.Empty
            Return False
        Else
            ' The rights check reads txt_Centralisation.BoxText, not the parameter. On denial the
            ' path is blanked, but the function still returns True, so focus is not held.
            If f_Controle_Droits_Lecture_Ecriture(False) = False Then p_strRepertoire = String.Empty

            Return True
        End If
    End Function

#Region "Evenements"

#Region "Evenements Controles "
    Private Sub btn_Automatique_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Automatique.Click
        ' The local backup folder under the user's application data is created if needed before
        ' Explorer opens it. Any failure to start Explorer is ignored.
        If System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fabrikam Labs\DirectPlanning 2\backup\") = False Then
            System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fabrikam Labs\DirectPlanning 2\backup\")
        End If
        Try
            Shell("explorer """ & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fabrikam Labs\DirectPlanning 2\backup\""", AppWinStyle.NormalFocus)
        Catch
        End Try


    End Sub
    Private Sub chk_Centralisation_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Centralisation.CheckedChanged
        f_Activer_Controles_Centralisation()
        ' Turning centralisation on also turns purge on. This comes after
        ' f_Activer_Controles_Centralisation, so the checkbox is already editable, and its
        ' CheckedChanged handler unlocks the day count.
        If chk_Centralisation.Checked Then
            chk_Epuration.Checked = True
        End If
    End Sub
    Private Sub txt_Centralisation_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Centralisation.RightButtonClick
        f_Afficher_Picker_Dossier()
    End Sub
    Private Sub txt_Centralisation_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Centralisation.LeftButtonClick
        ' Opens the central directory in Explorer, or reports that it does not exist.
        If System.IO.Directory.Exists(txt_Centralisation.BoxText) = False Then
            MessageBox.Show(Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1244", "Le répertoire n'existe pas"), _strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Shell("explorer """ & txt_Centralisation.BoxText & """", AppWinStyle.NormalFocus)
        End If
    End Sub
    Private Sub btn_Centralisation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Centralisation.Click
        ' The explicit check shows a message even when access is granted.
        f_Controle_Droits_Lecture_Ecriture(True)
    End Sub
    Private Sub chk_Epuration_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Epuration.CheckedChanged
        ' The comparison binds first: the day box is read-only exactly when purge is unchecked.
        txt_Epuration.ReadOnly = chk_Epuration.Checked = False
    End Sub
    Private Sub txt_Epuration_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Epuration.Validated
    End Sub
    ''' <summary>
    ''' Rejects purge ages under 10 days and keeps focus in the box.
    ''' </summary>
    Private Sub txt_Epuration_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Epuration.Validating
        Dim l_lngNombre_Jours As Integer = 0

        ' A failed parse leaves 0, so non-numeric text such as "abc" is rejected the same way as
        ' "9", while "10" passes.
        Integer.TryParse(txt_Epuration.Text, l_lngNombre_Jours)
        If l_lngNombre_Jours < 10 Then
            MessageBox.Show(Me.ParentForm, Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1245", "Il n'est pas possible de saisir une valeur inférieure à 10 jours."), Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

    End Sub
    Private Sub txt_Centralisation_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Centralisation.Validated
        ' After a path is accepted, the button states are recomputed from the new content.
        f_Activer_Controles_Centralisation()
    End Sub
    Private Sub txt_Centralisation_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles txt_Centralisation.ValidatingValue
        ' Skips validation while the page itself is writing the path (load or picker).
        If _blnModificationEnCours Then Exit Sub
        ' The property is passed ByRef, so Visual Basic writes the normalized or emptied path back
        ' into Text after the call. Cancel keeps focus when the directory is unusable.
        If Not f_Valide_Repertoire(txt_Centralisation.Text) Then e.Cancel = True
    End Sub

#End Region

#End Region

End Class
