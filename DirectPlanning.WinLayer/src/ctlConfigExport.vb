' Lets the user set up the automatic CSV export that runs on each planning save: whether it runs,
' which task export versions are produced, the destination directory and the date window for the
' daily and weekly load export. Controle_Charger copies values from the planning's SysRegistre
' into the controls, Controle_Valider refuses an enabled export with a blank directory, and
' Controle_Sauvegarder writes the controls back under the same Export keys.
' f_Activer_Controle_Export keeps the dependent controls in step with the main export checkbox and
' runs after loading and whenever that checkbox or the directory changes. While the code fills
' fields itself, _blnModificationEnCours is raised so the load checkbox and directory validation
' handlers skip their work. A typed or picked directory is rewritten to share or UNC form, then
' checked for existence, write rights and difference from the import directory.
Imports CalreVo.Tools
Imports CalreVo.Kernel
Imports CalreVo.Controls

Public Class ctlConfigExport
    Inherits DirectPlanning.WinLayer.ctlConfigBase

    ''' <summary>
    ''' True while the control fills its own fields, during Controle_Charger and after a folder is
    ''' picked, so the load checkbox handler and the directory validating handler do nothing; each
    ''' block that sets it True sets it back to False before leaving.
    ''' </summary>
    Private _blnModificationEnCours As Boolean
    ''' <summary>
    ''' Import directory read at load time; it is only read when export is allowed, so for
    ''' multi-user or converted plannings it stays Nothing, and the test in f_Valide_Repertoire
    ''' cannot match because it first requires a non-empty path.
    ''' </summary>
    Private _strRepertoire_Import As String

    ''' <summary>
    ''' Passes the bag to the base class and starts with the flag cleared, so the user's first edits
    ''' go through the validation handlers.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag)
        MyBase.New(p_oBag)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _blnModificationEnCours = False

    End Sub

    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()
        ' Titre du control de configuration (apparait dans la treeview)
        _strCode_Localisation = "_#2848"
        ' _strTitre is also the caption of the error boxes in Controle_Valider and in the left
        ' button handler.
        _strTitre = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#2848", "Configuration des imports / exports ")
    End Sub

    Protected Overrides Sub Controle_Localiser()
        ' Cette méthode traduit le control en cours
        MyBase.Controle_Localiser()

        ' Each text is looked up by key in the ID_RES resource set, and the French string is
        ' passed along with the key.
        Me.lbl_Export.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1214", "Lors de chaque sauvegarde du planning, DirectPlanning peut créer automatiquement des fichiers d'export (format CSV) descriptifs de l'état des tâches, des liens ou de la charge.")
        Me.chk_Activer_Export.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1215", "Activer l'export automatique")
        Me.chk_Version_1.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#2948", "Activer l'export des tâches en version 1 (compatibilité Direct Planning 1.2)")
        Me.chk_Version_2.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#2949", "Activer l'export des tâches en version 2")
        Me.txt_Repertoire_Export.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1216", "Répertoire d'export :")
        Me.chk_Activer_Charge_Export.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1217", "Activer l'export de la charge journalière et hebdomadaire")
        Me.grp_dateDebut.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1218", "Date de début de l'export de la charge")
        Me.grp_dateFin.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1219", "Date de fin de l'export de la charge")
        Me.rdo_Debut_Tache.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1220", "La date à laquelle débute la première tâche")
        Me.rdo_Debut_Annee.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1221", "Le début de l'année en cours")
        Me.rdo_Debut_Semaine.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1222", "Le début de la semaine en cours")
        Me.txt_Jalon_Debut_Export.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1223", "Faire débuter l'export :")
        Me.txt_Jalon_Debut_Export.LabelUnite = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1224", "semaines avant cette date.")
        Me.rdo_Fin_Tache.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1225", "La date à laquelle se termine la dernière tâche")
        Me.rdo_Fin_Annee.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1226", "La fin de l'année en cours")
        Me.rdo_Fin_Semaine.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1227", "La fin de la semaine en cours")
        Me.txt_Jalon_Fin_Export.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1228", "Faire terminer l'export :")
        Me.txt_Jalon_Fin_Export.LabelUnite = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1229", "semaines après cette date.")
        Me.lbl_erreur_export.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1230", "Vous devez avoir sauvegardé votre planning pour activer l'export")
        Me.btn_Droits_Export.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1287", "Vérifier les droits d'écriture dans ce répertoire")

        'Titre de group de lignes
        Me.lin_Export.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#2916", "Export automatique")

    End Sub

    ''' <summary>
    ''' Returns True in every case. Multi-user plannings and converted files get the export
    ''' unchecked and disabled with the warning label shown, and no registry value is read for them.
    ''' The flag stays True for the whole fill so that the load checkbox handler does not reset the
    ''' week offsets to "0" while they are being loaded.
    ''' </summary>
    Public Overrides Function Controle_Charger(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)

        _blnModificationEnCours = True

        If _oPlanning.ModeSaisie = eModeSaisie.Mode_MultiUsers OrElse _oPlanning.FileInfo.IsConverted Then
            Me.chk_Activer_Export.Enabled = False
            Me.chk_Activer_Export.Checked = False
            Me.lbl_erreur_export.Visible = True
        Else
            ' Chargement des différents champs du formulaire

            Me.lbl_erreur_export.Visible = False

            ' Récupération du répertoire d'import 
            _strRepertoire_Import = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.Repertoire_Import)

            Me.chk_Activer_Export.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer)
            Me.chk_Version_1.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer_Version_1)
            Me.chk_Version_2.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer_Version_2)
            Me.chk_Activer_Charge_Export.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer_Charge)
            Me.txt_Repertoire_Export.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Repertoire)
            ' The stored value is converted with CInt; a stored 0 is treated like Base_Tache, so
            ' rdo_Debut_Tache ends up checked, while a value matching none of the three bases
            ' leaves the radio buttons as they were.
            Select Case CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Base_Debut_Charge))
                Case eBaseCharge.Base_Tache, 0
                    Me.rdo_Debut_Tache.Checked = True
                Case eBaseCharge.Base_Annee
                    Me.rdo_Debut_Annee.Checked = True
                Case eBaseCharge.Base_Semaine
                    Me.rdo_Debut_Semaine.Checked = True
            End Select
            ' The offset is shown as text and counts weeks before the chosen start date, as the
            ' unit label says.
            Me.txt_Jalon_Debut_Export.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Decalage_Debut_Charge).ToString
            Select Case CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Base_Fin_Charge))
                Case eBaseCharge.Base_Tache, 0
                    Me.rdo_Fin_Tache.Checked = True
                Case eBaseCharge.Base_Annee
                    Me.rdo_Fin_Annee.Checked = True
                Case eBaseCharge.Base_Semaine
                    Me.rdo_Fin_Semaine.Checked = True
            End Select
            Me.txt_Jalon_Fin_Export.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Decalage_Fin_Charge).ToString
        End If
        ' The flag is cleared before the enabling pass, so the handlers that pass triggers run
        ' normally.
        _blnModificationEnCours = False
        ' This final call sets the enabled and read-only state from the loaded values; when export
        ' is off it also empties the directory and both offsets.
        f_Activer_Controle_Export()

        Return True
    End Function

    ''' <summary>
    ''' Writes every export key back, even when export is off; in that case
    ''' f_Activer_Controle_Export has already unchecked the load export and emptied the directory
    ''' and offsets, so those blank values are what gets stored.
    ''' </summary>
    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)

        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer_Version_1, Me.chk_Version_1.Checked)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer_Version_2, Me.chk_Version_2.Checked)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer, Me.chk_Activer_Export.Checked)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer_Charge, Me.chk_Activer_Charge_Export.Checked)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Repertoire, Me.txt_Repertoire_Export.BoxText)
        ' If no start radio button is checked, _i keeps its default 0, 0 is written, and
        ' Controle_Charger later maps that 0 back to rdo_Debut_Tache.
        Dim _i As Integer
        If Me.rdo_Debut_Tache.Checked Then
            _i = eBaseCharge.Base_Tache
        ElseIf Me.rdo_Debut_Annee.Checked Then
            _i = eBaseCharge.Base_Annee
        ElseIf Me.rdo_Debut_Semaine.Checked Then
            _i = eBaseCharge.Base_Semaine
        End If
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Base_Debut_Charge, _i)
        ' The box's Valeur is stored here, while Controle_Charger fills BoxText with the string
        ' form of the stored value.
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Decalage_Debut_Charge, Me.txt_Jalon_Debut_Export.Valeur)
        If Me.rdo_Fin_Tache.Checked Then
            _i = eBaseCharge.Base_Tache
        ElseIf Me.rdo_Fin_Annee.Checked Then
            _i = eBaseCharge.Base_Annee
        ElseIf Me.rdo_Fin_Semaine.Checked Then
            _i = eBaseCharge.Base_Semaine
        End If
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Base_Fin_Charge, _i)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Decalage_Fin_Charge, Me.txt_Jalon_Fin_Export.Valeur)
        Return True
    End Function

    ''' <summary>
    ''' The only rule is that an enabled export needs a directory; a directory made only of spaces
    ''' counts as blank, and the error box is owned by the parent form.
    ''' </summary>
    Public Overrides Function Controle_Valider(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        If Me.chk_Activer_Export.Checked And Me.txt_Repertoire_Export.BoxText.Trim.Length = 0 Then
            MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1233", "Le répertoire d'export n'est pas renseigné."), _strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' When export is on, the open-folder and rights buttons need a non-empty directory and the
    ''' date groups follow the load checkbox. When it is off, every dependent control becomes
    ''' read-only and the load checkbox, directory and both offsets are cleared, so turning export
    ''' off and on again does not bring the earlier directory back.
    ''' </summary>
    Private Sub f_Activer_Controle_Export()
        ''**************************************************************
        '' Description : Active ou désactive l'ensemble des contrôles
        ''               de repertoire d'export selon l'etat du
        ''               checkbox "Activer l'export automatique"
        ''**************************************************************

        If Me.chk_Activer_Export.Checked Then
            Me.chk_Activer_Charge_Export.ReadOnly = False
            Me.chk_Version_1.ReadOnly = False
            Me.chk_Version_2.ReadOnly = False
            Me.txt_Repertoire_Export.ReadOnly = False
            Me.txt_Repertoire_Export.RbtnEnabled = True
            ' A directory of only spaces trims to length 0 and keeps both buttons disabled.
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
            Me.chk_Version_1.ReadOnly = True
            Me.chk_Version_2.ReadOnly = True
            ' Unchecking here can itself run the load checkbox handler, which also sets the offset
            ' boxes read-only while the flag is clear.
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

    ''' <summary>
    ''' A blank path returns True with no check. The path is ByRef, and the button handler passes a
    ''' control property, which VB copies back after the call, so clearing the path here also
    ''' empties the directory box.
    ''' </summary>
    Private Function f_Controle_Droits_Lecture_Ecriture(ByRef p_CheminRepertoire As String, ByVal p_blnAfficheOk As Boolean) As Boolean
        ''**************************************************************
        '' Description : Controle le répertoire sélectionné par l'utilisateur
        ''               au niveau de la validation et vérifie les droits
        ''               d'accès sur ce répertoire
        ''**************************************************************

        'contrôle si le répertoire existe toujours et réinitialisation de la valeur du champ dans le cas ou l'utilisateur a saisi une valeur invalide
        If p_CheminRepertoire.Trim.Length > 0 Then

            If Not My.Computer.FileSystem.DirectoryExists(p_CheminRepertoire) Then
                MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1156", "Le répertoire %1 n'existe pas.", p_CheminRepertoire), Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1235", "Contrôle des droits d'accès"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                p_CheminRepertoire = String.Empty
                Return False
            End If

            ' CheckAccesModification reports whether the folder can be changed; after a failure, a
            ' non-empty Error separates a check that could not run from a plain refusal.
            Dim _oSecurity As New Security
            With _oSecurity
                'instanciation de DirectoryInfo nécaissaire pour tester les droits d'accès.
                Dim oDir As New System.IO.DirectoryInfo(p_CheminRepertoire)

                If Not .CheckAccesModification(oDir) Then
                    ' In this branch the message is shown but the path is kept and the method goes
                    ' on to return True, so a directory whose rights cannot be checked is
                    ' accepted.
                    If _oSecurity.Error <> String.Empty Then
                        'Il y a un litige manifeste au niveau des droits. 
                        MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#3310", "Le programme ne peut pas vérifier les droits d'accès à ce répertoire.%/Vous devez vous assurer que tous les utilisateurs ont les droits de lecture/écriture sur le répertoire.", .NomUtilisateur), Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1235", "Contrôle des droits d'accès"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1234", "Vous (%1) n'avez pas les droits d'accès en écriture sur ce dossier.", .NomUtilisateur), Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1235", "Contrôle des droits d'accès"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        p_CheminRepertoire = String.Empty
                        Return False
                    End If

                    'Affichage d'un message lorsqu'on vérifie les droits en cliquant sur le bouton 
                ElseIf p_blnAfficheOk Then
                    MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1236", "Vous (%1) avez les droits d'accès en écriture sur ce dossier.", .NomUtilisateur), Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1235", "Contrôle des droits d'accès"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With
        End If
        Return True
    End Function

    ''' <summary>
    ''' A Tag of Nothing gives the export wording, any other Tag the import wording; the chosen
    ''' folder is rewritten to share or UNC form before it goes into the box.
    ''' </summary>
    Private Sub f_Afficher_Picker_Dossier(ByRef p_TextBox As VSTextBox)
        Dim _oFbd As New FolderBrowserDialog
        If IsNothing(p_TextBox.Tag) Then
            _oFbd.Description = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1237", "Veuillez sélectionner le répertoire de destination des exports.")
        Else
            _oFbd.Description = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1238", "Veuillez sélectionner le répertoire de destination des imports.")
        End If
        _oFbd.RootFolder = Environment.SpecialFolder.Desktop
        ' Only an existing path is preselected; otherwise the dialog opens at its Desktop root.
        If System.IO.Directory.Exists(p_TextBox.BoxText) Then _oFbd.SelectedPath = p_TextBox.BoxText
        _oFbd.ShowNewFolderButton = True

        If _oFbd.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
            ' Raised so that setting BoxText below does not start directory validation halfway
            ' through the update.
            _blnModificationEnCours = True

            Dim _Share As Share = ShareCollection.PathToShare(_oFbd.SelectedPath)
            If Not _Share Is Nothing Then
                If _Share.ShareType = ShareType.FolderShareOnLocalComputer Or _Share.ShareType = ShareType.FolderShareOnOtherComputer Then
                    If _Share.Path.Trim.Length > 0 Then
                        ' For example, "D:\Data\Exports" with a share whose Path is "D:\Data"
                        ' becomes the share's text followed by "\Exports"; String.Replace is
                        ' case-sensitive, so a different casing leaves the path unchanged.
                        p_TextBox.BoxText = _oFbd.SelectedPath.Replace(_Share.Path, _Share.ToString)
                    Else
                        ' A share with an empty Path puts only the share's text in the box,
                        ' without the selected subfolder.
                        p_TextBox.BoxText = _Share.ToString
                    End If
                Else
                    MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1239", "Ce dossier n'est pas accessible par un chemin réseau, vous ne pouvez pas le sélectionner."), Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    p_TextBox.BoxText = String.Empty
                End If
            Else
                ' With no matching share, the PathToUnc result is stored as it is.
                Dim _strUnc As String = ShareCollection.PathToUnc(_oFbd.SelectedPath)
                p_TextBox.BoxText = _strUnc

            End If

            _blnModificationEnCours = False
        End If
        ' Validate runs on every exit, including after Cancel, and only after the flag has been
        ' cleared, so the validation handlers see the new value.
        p_TextBox.Validate()
        _oFbd.Dispose()
    End Sub

    ''' <summary>
    ''' Rewrites the path in place to share or UNC form and then checks it. It returns False with
    ''' the path emptied when the share is not a folder share, the folder does not exist, or it
    ''' equals the import directory. After a failed rights check the path is emptied but True is
    ''' still returned, because the import comparison is skipped for an empty path.
    ''' </summary>
    Private Function f_Valide_Repertoire(ByRef p_strRepertoire As String) As Boolean
        ''**************************************************************
        '' Description : Controle le répertoire sélectionné par l'utilisateur
        ''               au niveau de la validation.
        ''**************************************************************

        If p_strRepertoire.Trim.Length = 0 Then
            ' Repertoire de destination non renseigné
            Return True ' On sort sans traiter, càd : on accepte
        End If

        ' Effectue la meme transformation
        ' que celle proposer à l'utilisateur lors de
        ' la sélection du répertoire
        Dim _Share As Share = ShareCollection.PathToShare(p_strRepertoire)
        If Not _Share Is Nothing Then
            ' Same share-type rule as the folder picker: only local or remote folder shares are
            ' kept.
            If _Share.ShareType = ShareType.FolderShareOnLocalComputer Or _Share.ShareType = ShareType.FolderShareOnOtherComputer Then
                p_strRepertoire = p_strRepertoire.Replace(_Share.Path, _Share.ToString)
            Else
                MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1241", "Ce dossier n'est pas sélectionnable.%/%/Pour pouvoir être sélectionné, il doit être partagé et accessible par un chemin réseau."), Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                p_strRepertoire = String.Empty
                Return False
            End If
        Else
            Dim _strUnc As String = ShareCollection.PathToUnc(p_strRepertoire)
            p_strRepertoire = _strUnc
        End If

        ' Existence is checked after the rewrite, so the share or UNC form must be reachable, not
        ' only the local path.
        If Not System.IO.Directory.Exists(p_strRepertoire) Then
            MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1242", "Ce dossier n'existe pas ou n'est pas accessible, vous ne pouvez pas le sélectionner."), Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            p_strRepertoire = String.Empty
            Return False
        End If

        If Not f_Controle_Droits_Lecture_Ecriture(p_strRepertoire, False) Then 'false : ne pas afficher le message ok
            p_strRepertoire = String.Empty
        End If

        ' The rewritten path is compared with the import directory as it was loaded, so both must
        ' be written the same way to be caught.
        If p_strRepertoire.Length > 0 AndAlso p_strRepertoire = _strRepertoire_Import Then
            MessageBox.Show(Me.ParentForm, Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1243", "Le répertoire d'import et le répertoire d'export doivent être différents."), Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1240", "Sélection non valide"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            p_strRepertoire = String.Empty
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Opens the directory in Explorer; a missing folder only shows an error.
    ''' </summary>
    Private Sub txt_Repertoire_Export_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Export.LeftButtonClick
        '' Ouvrir le répertoire
        If Not System.IO.Directory.Exists(txt_Repertoire_Export.BoxText) Then
            MessageBox.Show(Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1244", "Le répertoire n'existe pas"), _strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' The path is quoted so that spaces survive, and Shell returns without waiting for
            ' Explorer.
            Shell("explorer """ & txt_Repertoire_Export.BoxText & """", AppWinStyle.NormalFocus, False, -1)
        End If
    End Sub

    Private Sub txt_Repertoire_Export_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Export.RightButtonClick
        Me.f_Afficher_Picker_Dossier(txt_Repertoire_Export)
    End Sub

    Private Sub chk_Activer_Export_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Activer_Export.CheckedChanged
        Me.f_Activer_Controle_Export()
    End Sub

    ''' <summary>
    ''' Skipped while the flag is raised. Checking the box enables both date groups and resets both
    ''' offsets to "0"; unchecking keeps their values but makes them read-only.
    ''' </summary>
    Private Sub chk_Activer_Charge_Export_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Activer_Charge_Export.CheckedChanged
        If Not _blnModificationEnCours Then
            Me.grp_dateDebut.Enabled = chk_Activer_Charge_Export.Checked
            Me.grp_dateFin.Enabled = chk_Activer_Charge_Export.Checked
            Me.txt_Jalon_Debut_Export.ReadOnly = Not chk_Activer_Charge_Export.Checked
            Me.txt_Jalon_Fin_Export.ReadOnly = Not chk_Activer_Charge_Export.Checked
            If chk_Activer_Charge_Export.Checked Then
                Me.txt_Jalon_Debut_Export.BoxText = "0"
                Me.txt_Jalon_Fin_Export.BoxText = "0"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs once the directory is accepted, so the open and rights buttons follow whether the box
    ''' now has text.
    ''' </summary>
    Private Sub txt_Repertoire_Export_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Repertoire_Export.Validated
        Me.f_Activer_Controle_Export()
    End Sub

    ''' <summary>
    ''' Hooked to the control's ValidatingValue event. Text is passed ByRef, so the rewritten or
    ''' emptied path is copied back into the control, and Cancel is set when f_Valide_Repertoire
    ''' rejects the path.
    ''' </summary>
    Private Sub txt_Repertoire_Export_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles txt_Repertoire_Export.ValidatingValue
        ''**************************************************************
        '' Description : Controle le répertoire sélectionné par l'utilisateur
        ''               au niveau de la validation et vérifie les droits
        ''               d'accès sur ce répertoire
        ''**************************************************************

        If Not _blnModificationEnCours Then
            If Not f_Valide_Repertoire(txt_Repertoire_Export.Text) Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the success box as well; an empty directory shows nothing and is not checked.
    ''' </summary>
    Private Sub btn_Droits_Export_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Droits_Export.Click
        ' controle des droits d'accès
        Me.f_Controle_Droits_Lecture_Ecriture(Me.txt_Repertoire_Export.BoxText, True) 'True:  Afficher le message ok si les droits sont bons
    End Sub


End Class
