Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer
Imports CalreVo.Controls

''' <summary>
''' Les travaux de l'onglet Configuration et du menu (utilisateurs, configuration générale,
''' marqueurs, éléments techniques, entités, modes d'affichage, listes paramétrables, options,
''' documentation, à propos, mise à jour), conduits par leurs fenêtres depuis le ruban.
''' </summary>
Public Class ConfigurationTests
    Inherits ProgrammeTests

    ''' <summary>
    ''' Drives the user list and detail forms from the ribbon. The detail form is first submitted
    ''' with mismatched passwords and then with matching ones. The handler captures what it needs
    ''' while the forms are open, because the assertions run only after f_Repondre returns.
    ''' </summary>
    <Fact>
    Public Sub J59_Utilisateur_Cree_Avec_Son_Niveau_Et_Ses_Privileges()
        ' Kept as a reference to the live table, so rows added while the forms are open can be
        ' queried afterwards.
        Dim l_oUtilisateurs As dsSysUser.SYS_USERDataTable = _frmMain.Planning.dsSysUser.SYS_USER
        Dim l_colMessages As New List(Of String)
        Dim l_blnResteOuverte As Boolean = False
        Dim l_blnLoginSaisissable As Boolean = False
        Dim l_blnBoutonsAPortee As Boolean = False

        ' The handler is called for each form that appears. The list form, the detail form it
        ' opens, and any message box all pass through the same If chain, which is why it tests the
        ' form type rather than assuming an order.
        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Utilisateurs"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmListeUtilisateur Then
                           ' Clicking New on the list form is what brings up the detail form
                           ' handled by the next branch.
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Nouveau").PerformClick()
                       ElseIf TypeOf p_oForm Is frmDetailUtilisateur Then
                           ' Le login d'un nouvel utilisateur se saisit
                           l_blnLoginSaisissable = Not f_Membre(Of VSTextBox)(p_oForm, "txt_Login").ReadOnly
                           ' Read before any value is typed, so it reflects the layout of the
                           ' freshly opened form.
                           l_blnBoutonsAPortee = f_Boutons_A_Portee(p_oForm)
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Login").BoxText = "Durand"
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Nom").BoxText = "Durand"
                           ' Accès en modification, sans la gestion des données techniques
                           f_Membre(Of RadioButton)(p_oForm, "rdo_Niveau_2").Checked = True
                           f_Membre(Of VSCheckBox)(p_oForm, "chk_Privilege_3").Checked = False
                           ' Des mots de passe qui diffèrent : refusés, la fiche reste ouverte avec la saisie
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Password_Nouveau").BoxText = "secret"
                           ' The confirmation differs from the new password by two swapped
                           ' letters. That difference alone is enough for the first OK to be
                           ' refused.
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Password_Confirme").BoxText = "secrte"
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                           ' Checks two things after the refused OK: the form is still visible,
                           ' and the login typed with a capital letter now reads back in
                           ' lowercase. This shows the login is normalised before validation and
                           ' the input survives the refusal.
                           l_blnResteOuverte = p_oForm.Visible AndAlso f_Membre(Of VSTextBox)(p_oForm, "txt_Login").BoxText = "durand"
                           ' Corrects only the confirmation. Everything else typed earlier must
                           ' still be in place for the second OK to succeed.
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Password_Confirme").BoxText = "secret"
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           ' Message boxes are recorded through f_Texte here, while the other
                           ' tests read the msgbox_text member directly.
                           l_colMessages.Add(f_Texte(p_oForm))
                       End If
                   End Sub)

        ' Le nouvel utilisateur (login en minuscules, mot de passe chiffré), connu du planning
        ' avec son niveau et ses privilèges
        Assert.Empty(_colErreurs)
        ' Exactly one message is expected. The successful second OK must therefore raise no
        ' prompt, and the first OK must raise only the mismatch.
        Assert.Equal({"Les mots de passe ne correspondent pas."}, l_colMessages)
        Assert.True(l_blnResteOuverte)
        Assert.True(l_blnLoginSaisissable)
        ' Ses boutons OK et Annuler à portée de la souris, dans la fiche
        Assert.True(l_blnBoutonsAPortee)
        ' Confirms the detail form was really shown. Otherwise the flags captured inside its
        ' branch would still hold their default False.
        Assert.Contains("frmDetailUtilisateur", _colFenetres)
        ' The filter uses the lowercase login, so the row is found only if the stored value was
        ' lowercased. Single fails if the save created no row or more than one.
        Dim l_oLigne As dsSysUser.SYS_USERRow = l_oUtilisateurs.Select("LOGIN = 'durand'").Cast(Of dsSysUser.SYS_USERRow).Single
        Assert.True(l_oLigne.FLAG_ACTIF)
        ' A non-empty stored password that differs from the typed text shows the value is
        ' transformed before storage.
        Assert.True(l_oLigne.PASSWORD.Length > 0 AndAlso l_oLigne.PASSWORD <> "secret")
        ' Looks the user up through the planning's user collection by the row's key, so level and
        ' privileges are checked on the in-memory object rather than only on the table.
        Dim l_oUser As claUser = _frmMain.Planning.Collection_Utilisateur.Find(l_oLigne.ID_USER)
        ' Niveau_Acces is an Integer, so the enum is converted before comparing.
        Assert.Equal(CInt(eNiveauAccesUtilisateur.Modification), l_oUser.Niveau_Acces)
        ' The calendar privilege stays granted even though another privilege box was unchecked.
        ' Unchecking one box does not clear the rest.
        Assert.True(l_oUser.Test_Role(ePrivilegesUtilisateur.Calendriers))
        Assert.False(l_oUser.Test_Role(ePrivilegesUtilisateur.Saisie_Donnees_Techniques))
    End Sub

    ''' <summary>
    ''' Two refusals run in one visit to the user list. Deleting the first row is refused, and a new
    ''' user whose login matches an existing one, apart from case, is refused. Neither may change
    ''' the table.
    ''' </summary>
    <Fact>
    Public Sub J59_Login_Deja_Pris_Et_Desactivation_De_L_Admin_Refuses()
        Dim l_oUtilisateurs As dsSysUser.SYS_USERDataTable = _frmMain.Planning.dsSysUser.SYS_USER
        ' The row count is captured before the forms open, so it can be compared once both
        ' refusals have happened.
        Dim l_intUtilisateurs As Integer = l_oUtilisateurs.Rows.Count
        Dim l_colMessages As New List(Of String)

        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Utilisateurs"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmListeUtilisateur Then
                           ' L'administrateur (première ligne) désactivé, puis un nouvel utilisateur
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Supprimer").PerformClick()
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Nouveau").PerformClick()
                       ElseIf TypeOf p_oForm Is frmDetailUtilisateur Then
                           ' Le login de l'administrateur, en majuscules : refusé, la saisie abandonnée
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Login").BoxText = "ADMIN"
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Nom").BoxText = "Dupont"
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Password_Nouveau").BoxText = "secret"
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Password_Confirme").BoxText = "secret"
                           ' The login was typed in capitals, yet the expected refusal quotes it
                           ' in lowercase. The duplicate check therefore compares the lowercased
                           ' login.
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                           ' Cancel is needed to close the detail form after the refused OK,
                           ' because a refused save leaves it open.
                           f_Membre(Of Button)(p_oForm, "btn_Annuler").PerformClick()
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           l_colMessages.Add(f_Membre(Of String)(p_oForm, "msgbox_text"))
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' The order of the two messages follows the order of the actions in the list branch:
        ' Delete is clicked before New.
        Assert.Equal({"Il n'est pas possible de désactiver l'utilisateur < admin >.", "L'identifiant de connexion 'admin' est déjà utilisé."}, l_colMessages)
        ' An unchanged count shows that the refused delete removed nothing and the refused
        ' creation inserted nothing.
        Assert.Equal(l_intUtilisateurs, l_oUtilisateurs.Rows.Count)
        ' The row with key 0 is the one the delete was refused for. It must still be flagged
        ' active.
        Assert.True(l_oUtilisateurs.FindByID_USER(0).FLAG_ACTIF)
    End Sub

    ''' <summary>
    ''' Opens every section of the general configuration, changes one value in each of five section
    ''' types, and confirms a single save. The values are then read back from the planning's
    ''' registry.
    ''' </summary>
    <Fact>
    Public Sub J60_Configuration_Generale_Enregistree_Depuis_Chaque_Rubrique()
        Dim l_colRubriques As New List(Of String)
        ' Holds the planning's registry object, which the assertions read after the form has
        ' closed.
        Dim l_oRegistre As SysRegistre = _frmMain.Planning.SysRegistre

        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Generale"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmConfigGenerale Then
                           ' Chaque rubrique du menu, une valeur changée dans cinq d'entre elles
                           Dim l_colLibelles As List(Of Label) = f_Membre(Of List(Of Label))(f_Membre(Of ctlMenuListe)(p_oForm, "_oMenuListe"), "_lstLibelles")
                           For l_intRubrique As Integer = 0 To l_colLibelles.Count - 1
                               ' Raising the label's click selects the section. The section
                               ' control is read only after that click, by the same index.
                               f_Declencher(l_colLibelles(l_intRubrique), "OnClick")
                               Dim l_ctlRubrique As ctlConfigBase = f_Membre(Of SortedDictionary(Of Integer, ctlConfigBase))(p_oForm, "_olstConfigControles")(l_intRubrique)
                               ' Section type names are recorded so the test can count distinct
                               ' sections at the end.
                               l_colRubriques.Add(l_ctlRubrique.GetType.Name)
                               ' Select Case True runs the first branch whose TypeOf test holds.
                               ' Sections of any other type get no change.
                               Select Case True
                                   Case TypeOf l_ctlRubrique Is ctlConfigGeneral
                                       f_Membre(Of VSTextBox)(l_ctlRubrique, "txt_Nom_Planning").BoxText = "Atelier B"
                                   Case TypeOf l_ctlRubrique Is ctlConfigRessource
                                       f_Membre(Of VSTextBox)(l_ctlRubrique, "txt_Nom_Ressource").BoxText = "Poste"
                                   Case TypeOf l_ctlRubrique Is ctlConfigTaches
                                       ' The default task duration is typed as hours and minutes.
                                       ' Saved, 2:30 becomes 2 × 60 + 30 = 150, the number read
                                       ' back from the registry below.
                                       f_Membre(Of VSUniteTextBox)(l_ctlRubrique, "dte_Duree_Tache_Defaut").BoxText = "2:30"
                                   Case TypeOf l_ctlRubrique Is ctlConfigAlertes
                                       f_Membre(Of CheckBox)(l_ctlRubrique, "chk_Alerte_trop_tot").Checked = True
                                       ' Sets the numeric value directly rather than the text,
                                       ' unlike the duration above.
                                       f_Membre(Of VSUniteTextBox)(l_ctlRubrique, "tps_Delta_Trop_Tot").Valeur = 6
                                   Case TypeOf l_ctlRubrique Is ctlConfigOptions
                                       ' Inverts whatever the current state is, so the option
                                       ' changes whatever its initial value.
                                       f_Membre(Of VSCheckBox)(l_ctlRubrique, "chk_Memo_Nom").Checked = Not f_Membre(Of VSCheckBox)(l_ctlRubrique, "chk_Memo_Nom").Checked
                               End Select
                           Next
                           ' A single OK saves all sections together. The confirmation box that
                           ' follows is answered Yes in the next branch.
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           ' "Etes-vous sûr de vouloir enregistrer ces valeurs ?"
                           p_oForm.DialogResult = DialogResult.Yes
                       End If
                   End Sub)

        ' Les dix rubriques ouvertes, une seule question, les valeurs dans le registre du planning
        Assert.Empty(_colErreurs)
        ' Ten distinct type names mean each menu label brought up its own section control type.
        Assert.Equal(10, l_colRubriques.Distinct.Count)
        ' Exactly one message box across the whole visit. Changing five sections still asks for
        ' confirmation only once.
        Assert.Equal(1, _colFenetres.Where(Function(f) f = "MessageBoxForm").Count)
        Assert.Equal("Atelier B", CStr(l_oRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.Nom)))
        Assert.Equal("Poste", CStr(l_oRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Ressource, SysRegistre.eCleSysRegistre_Ressource.Nom_Ressource)))
        ' 150 is the 2:30 typed above, expressed in minutes.
        Assert.Equal(150, CInt(l_oRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.DUREE_TACHE_CREEE_DEFAUT)))
        Assert.True(l_oRegistre.Alerte_Trop_Tot)
        ' The registry property is converted with CInt because the comparison is against an
        ' Integer literal.
        Assert.Equal(6, CInt(l_oRegistre.Delta_Alerte_Trop_Tot))
        ' La fenêtre du Gantt prend le nouveau nom du planning
        Assert.StartsWith("Atelier B", f_Gantt().Text)
    End Sub

    ''' <summary>
    ''' Combines an invalid change (empty planning name) with a valid one (task duration). The
    ''' refusal must keep both out of the registry.
    ''' </summary>
    <Fact>
    Public Sub J60_Nom_De_Planning_Vide_Refuse_Rien_N_Est_Enregistre()
        Dim l_oRegistre As SysRegistre = _frmMain.Planning.SysRegistre
        Dim l_colMessages As New List(Of String)

        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Generale"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmConfigGenerale Then
                           ' Un nom vide et la durée des tâches changée : refusé, puis abandonné
                           Dim l_colControles As SortedDictionary(Of Integer, ctlConfigBase) = f_Membre(Of SortedDictionary(Of Integer, ctlConfigBase))(p_oForm, "_olstConfigControles")
                           Dim l_colLibelles As List(Of Label) = f_Membre(Of List(Of Label))(f_Membre(Of ctlMenuListe)(p_oForm, "_oMenuListe"), "_lstLibelles")
                           ' Label 2 is clicked so that section control 2 is available before its
                           ' duration field is set.
                           f_Declencher(l_colLibelles(2), "OnClick")
                           f_Membre(Of VSUniteTextBox)(l_colControles(2), "dte_Duree_Tache_Defaut").BoxText = "2:30"
                           f_Membre(Of VSTextBox)(l_colControles(0), "txt_Nom_Planning").BoxText = ""
                           ' Every message box is answered Yes, including the confirmation. The
                           ' empty-name refusal therefore comes after the user has already
                           ' accepted the save.
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                           ' Cancel closes the form, which stays open after the refused OK.
                           f_Membre(Of Button)(p_oForm, "btn_Annuler").PerformClick()
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           l_colMessages.Add(f_Membre(Of String)(p_oForm, "msgbox_text"))
                           p_oForm.DialogResult = DialogResult.Yes
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' The confirmation is listed before the refusal, so the empty name is checked only once
        ' the save has been confirmed.
        Assert.Equal({"Etes-vous sûr de vouloir enregistrer ces valeurs ?", "Le nom du planning ne peut pas être vide."}, l_colMessages)
        ' The name still holds the planning's starting value, so the empty name was not written.
        Assert.Equal("Atelier de mécanique", CStr(l_oRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.Nom)))
        ' The duration is also not 150, so the refusal discarded the valid change from the other
        ' section too.
        Assert.NotEqual(150, CInt(l_oRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.DUREE_TACHE_CREEE_DEFAUT)))
    End Sub

    ''' <summary>
    ''' Configures marker 1 as an active two-state marker through its own dialog. Marker 2 is opened
    ''' and cancelled. Both marker dialogs are opened from the Markers section of the general
    ''' configuration.
    ''' </summary>
    <Fact>
    Public Sub J61_Marqueur_Multi_Etat_Configure()
        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Generale"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmConfigGenerale Then
                           ' La rubrique des marqueurs, puis le marqueur 1
                           Dim l_oMenu As ctlMenuListe = f_Membre(Of ctlMenuListe)(p_oForm, "_oMenuListe")
                           ' The Markers section is located by its menu text rather than by a
                           ' fixed position, and the same index is used for the label and the
                           ' section control.
                           Dim l_intRubrique As Integer = l_oMenu.ListeElement.FindIndex(Function(m) m.Text = "Marqueurs")
                           f_Declencher(f_Membre(Of List(Of Label))(l_oMenu, "_lstLibelles")(l_intRubrique), "OnClick")
                           ' Clicking the marker picture opens the marker dialog, which comes back
                           ' through the handler while this branch is still running.
                           f_Declencher(f_Membre(Of PictureBox)(f_Membre(Of SortedDictionary(Of Integer, ctlConfigBase))(p_oForm, "_olstConfigControles")(l_intRubrique), "pic_Marqueur_1"), "OnClick")
                           ' Le marqueur 2 ouvert puis annulé
                           f_Declencher(f_Membre(Of PictureBox)(f_Membre(Of SortedDictionary(Of Integer, ctlConfigBase))(p_oForm, "_olstConfigControles")(l_intRubrique), "pic_Marqueur_2"), "OnClick")
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                           ' The general form's DialogResult is recorded in _colFenetres as text,
                           ' so the assertion below can check that OK actually closed it.
                           _colFenetres.Add("frmConfigGenerale:" & p_oForm.DialogResult.ToString)
                       ElseIf TypeOf p_oForm Is frmConfigMarqueur AndAlso f_Membre(Of Integer)(p_oForm, "_NumMarqueur") = 2 Then
                           f_Membre(Of Button)(p_oForm, "btn_Annuler").PerformClick()
                       ElseIf TypeOf p_oForm Is frmConfigMarqueur Then
                           f_Membre(Of VSCheckBox)(p_oForm, "chk_ActiveMarqueur").Checked = True
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Label_Marqueur").BoxText = "Contrôle"
                           ' Type option 2 is the one matching TYPE_MARQUEUR = 2 asserted below.
                           f_Membre(Of RadioButton)(p_oForm, "rad_TypeMarqueur_2").Checked = True
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Etat_Label_1").BoxText = "A faire"
                           ' Only states 1 and 2 get labels. State 3 is never touched, which is
                           ' why its label is expected to be empty.
                           f_Membre(Of CheckBox)(p_oForm, "chk_Active_Etat_2").Checked = True
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Etat_Label_2").BoxText = "Fait"
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           p_oForm.DialogResult = DialogResult.Yes
                       End If
                   End Sub)

        ' Le marqueur 1, actif, à deux états nommés (les autres vides)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmConfigMarqueur", _colFenetres)
        Dim l_oMarqueur As dsConfigMarqueur.CONFIG_MARQUEURRow = _frmMain.Planning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(1)
        Assert.NotNull(l_oMarqueur)
        Assert.True(l_oMarqueur.FLAG_ACTIF)
        Assert.Equal("Contrôle", l_oMarqueur.LABEL_MARQUEUR)
        Assert.Equal(2, l_oMarqueur.TYPE_MARQUEUR)
        ' State labels are read through the row's indexed LABEL_ETAT property, numbered from 1.
        Assert.Equal({"A faire", "Fait", ""}, {l_oMarqueur.LABEL_ETAT(1), l_oMarqueur.LABEL_ETAT(2), l_oMarqueur.LABEL_ETAT(3)})
        ' OK a fermé la configuration ; le marqueur 2, annulé, n'est pas créé
        Assert.Contains("frmConfigGenerale:OK", _colFenetres)
        ' No row for marker 2 shows that cancelling its dialog created nothing in the marker
        ' table.
        Assert.Null(_frmMain.Planning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(2))
    End Sub

    ''' <summary>
    ''' Activates and names technical element 1, then checks its stored labels and that the Data
    ''' ribbon menu now offers it.
    ''' </summary>
    <Fact>
    Public Sub J62_Element_Technique_Active_Et_Nomme()
        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Technique"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmConfigElementTechnique Then
                           ' L'élément 1 (affiché à l'ouverture) activé et nommé
                           Dim l_ctlElement As ctlConfigBase = f_Membre(Of SortedDictionary(Of Integer, ctlConfigBase))(p_oForm, "_olstConfigControles")(1)
                           f_Membre(Of VSCheckBox)(l_ctlElement, "chk_Actif").Checked = True
                           ' Le nom saisi, quitté : l'identifiant et la désignation en découlent
                           f_Membre(Of VSTextBox)(l_ctlElement, "txt_Element").BoxText = "Outil"
                           ' Validate runs the text box's validation. This is what derives the
                           ' code and description labels from the typed name before OK is pressed.
                           f_Membre(Of VSTextBox)(l_ctlElement, "txt_Element").Validate()
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           p_oForm.DialogResult = DialogResult.Yes
                       End If
                   End Sub)

        ' La configuration de l'élément 1 (la confirmation seule demandée), et le menu Données qui
        ' le propose
        Assert.Empty(_colErreurs)
        ' A single message box means the save was confirmed once and nothing was refused.
        Assert.Equal(1, _colFenetres.Where(Function(f) f = "MessageBoxForm").Count)
        Dim l_oConfig As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow = _frmMain.Planning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUE(1)
        Assert.NotNull(l_oConfig)
        ' The derived labels prefix the name, lowercased, with "Code " and "Libellé ". For
        ' example, the typed "Outil" becomes "Code outil" and "Libellé outil".
        Assert.Equal({"Outil", "Code outil", "Libellé outil"}, {l_oConfig.LABEL_ELEMENT_TECHNIQUE, l_oConfig.LABEL_COD_ELEMENT_TECHNIQUE, l_oConfig.LABEL_LIB_ELEMENT_TECHNIQUE})
        Dim l_oMenu As RibbonButton = f_Membre(Of RibbonButton)(_frmMain, "rbtDonnees_Technique")
        ' The Data ribbon button is checked for visibility as well as for the new entry in its
        ' drop-down.
        Assert.True(l_oMenu.Visible)
        Assert.Contains("Outil", l_oMenu.DropDownItems.Cast(Of RibbonItem).Select(Function(b) b.Text))
    End Sub

    ''' <summary>
    ''' Names entities 1 and 2, first with the same name, which is refused, then with distinct
    ''' names. It then colours the Gantt by entity 1 and checks that clicking a bar still selects
    ''' its task.
    ''' </summary>
    <Fact>
    Public Sub J63_Entite_Activee_Et_Nommee()
        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Entites"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmConfigEntites Then
                           ' L'entité 1 (affichée à l'ouverture) activée et nommée, l'entité 2
                           ' nommée comme elle : refusé, la fiche est rechargée ; puis l'entité 2
                           ' nommée autrement
                           For Each l_strNom As String In {"Client", "Commande"}
                               ' Outer pass one gives both entities "Client", which triggers the
                               ' refusal. Pass two keeps entity 1 as "Client" and gives entity 2
                               ' "Commande".
                               For Each l_intEntite As Integer In {1, 2}
                                   ' The control is fetched again on every iteration because the
                                   ' refusal reloads the form, and a control obtained earlier may
                                   ' no longer be the one shown.
                                   Dim l_ctlEntite As ctlConfigBase = f_Membre(Of SortedDictionary(Of Integer, ctlConfigBase))(p_oForm, "_olstConfigControles")(l_intEntite)
                                   f_Membre(Of VSCheckBox)(l_ctlEntite, "chk_Actif").Checked = True
                                   ' Le nom saisi, quitté : l'identifiant et la désignation en découlent
                                   f_Membre(Of VSTextBox)(l_ctlEntite, "txt_Nom").BoxText = If(l_intEntite = 1, "Client", l_strNom)
                                   ' As for technical elements, validation derives the code and
                                   ' description labels from the name.
                                   f_Membre(Of VSTextBox)(l_ctlEntite, "txt_Nom").Validate()
                               Next
                               ' One OK per outer pass: two saves, each confirmed, the first also
                               ' refused. That accounts for the three message boxes counted below.
                               f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                           Next
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           p_oForm.DialogResult = DialogResult.Yes
                       End If
                   End Sub)

        ' La configuration des entités 1 et 2 (confirmée deux fois, refusée une fois), et le menu
        ' des entités qui les propose
        Assert.Empty(_colErreurs)
        Assert.Equal(3, _colFenetres.Where(Function(f) f = "MessageBoxForm").Count)
        Dim l_oConfig As dsConfigEntite.CONFIG_ENTITERow = _frmMain.Planning.dsConfigEntite.CONFIG_ENTITE.FindByNUM_ENTITE(1)
        Assert.NotNull(l_oConfig)
        Assert.Equal({"Client", "Code client", "Libellé client"}, {l_oConfig.LABEL_ENTITE, l_oConfig.LABEL_COD_ENTITE, l_oConfig.LABEL_LIB_ENTITE})
        ' Entity 2 holds the second-pass name, so the refused first pass left nothing behind.
        Assert.Equal("Commande", _frmMain.Planning.dsConfigEntite.CONFIG_ENTITE.FindByNUM_ENTITE(2).LABEL_ENTITE)
        Assert.Contains("Client", f_Membre(Of RibbonButton)(_frmMain, "rbtEntites_Entites").DropDownItems.Cast(Of RibbonItem).Select(Function(b) b.Text))

        ' Les tâches colorées par client (aucune n'en a) : la barre de la tâche 2 cliquée la choisit
        Dim l_oCouleur As RibbonComboBox = f_Membre(Of RibbonComboBox)(_frmMain, "rcbAffichage_Couleur")
        ' The private f_Choisir is invoked by reflection, with the drop-down item whose Value is
        ' ENTITE_1, to switch the Gantt colouring to entity 1 as if chosen in the ribbon.
        l_oCouleur.GetType.GetMethod("f_Choisir", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oCouleur, {l_oCouleur.DropDownItems.First(Function(i) i.Value = "ENTITE_1")})
        ' Scrolls the Gantt so the task bars fall inside the visible area before a bar's rectangle
        ' is measured.
        f_Gantt().Action_Aller_UneDate(#1/5/2026#)
        ' The private Rectangle_Noeud returns node 2's bar in control coordinates, so a mouse
        ' position can be derived from it.
        Dim l_oBarre As Rectangle = f_Gantt().Gantt.GetType.GetMethod("Rectangle_Noeud", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f_Gantt().Gantt, {f_Gantt().Gantt.GetNodeByID(2)})
        ' Presses the left button 5 pixels inside the bar's left edge, halfway down its height, by
        ' calling the control's protected OnMouseDown directly.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f_Gantt().Gantt, {New MouseEventArgs(MouseButtons.Left, 1, l_oBarre.X + 5, l_oBarre.Y + l_oBarre.Height \ 2, 0)})
        ' Task 2 becoming current shows the click still hits its bar even though no task has an
        ' entity 1 value to colour by.
        Assert.Equal(2, _frmMain.Planning.Tache_Courante.ID_TACHE)
    End Sub

    ''' <summary>
    ''' Duplicates the standard display mode under a new name with the largest text size. It checks
    ''' the copy's fields and ribbon entry, then the bar and row heights once that mode is chosen.
    ''' </summary>
    <Fact>
    Public Sub J64_Mode_Affichage_Duplique_Et_Renomme()
        Dim l_oModes As dsModeAffichage.MODE_AFFICHAGEDataTable = _frmMain.Planning.dsModeAffichage.MODE_AFFICHAGE
        ' The row count before duplication, compared after the forms close to prove exactly one
        ' mode was added.
        Dim l_intModes As Integer = l_oModes.Rows.Count
        ' Filled inside the detail branch and asserted after f_Repondre returns.
        Dim l_intTailles As Integer

        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Affichage"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmListeModesAffichage Then
                           ' Le mode standard dupliqué, puis la liste fermée
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Dupliquer").PerformClick()
                           f_Membre(Of Button)(p_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf p_oForm Is frmDetailModeAffichage Then
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Lib").BoxText = "Vue atelier"
                           l_intTailles = f_Membre(Of ComboBox)(p_oForm, "cbo_Taille_Texte").Items.Count
                           ' Index 4 is the last of the five sizes counted above. Saved, it
                           ' becomes a TAILLE_TEXTE of 420.
                           f_Membre(Of ComboBox)(p_oForm, "cbo_Taille_Texte").SelectedIndex = 4
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                       End If
                   End Sub)

        ' Les cinq tailles de texte listées une fois ; un mode de plus, copie du standard sous son
        ' nouveau nom, proposé par le ruban
        Assert.Empty(_colErreurs)
        Assert.Equal(5, l_intTailles)
        Assert.Equal(l_intModes + 1, l_oModes.Rows.Count)
        ' Single fails unless exactly one mode carries the new name.
        Dim l_oCopie As dsModeAffichage.MODE_AFFICHAGERow = l_oModes.Select("LIB_MODE_AFFICHAGE = 'Vue atelier'").Cast(Of dsModeAffichage.MODE_AFFICHAGERow).Single
        ' The standard mode is found by the key given by
        ' eTypeDefaultModeAffichage.eAffichageDefaut, to compare the copied fields against it.
        Dim l_oStandard As dsModeAffichage.MODE_AFFICHAGERow = l_oModes.FindByID_MODE_AFFICHAGE(eTypeDefaultModeAffichage.eAffichageDefaut)
        ' The copy gets its own key rather than 1.
        Assert.NotEqual(1, l_oCopie.ID_MODE_AFFICHAGE)
        Assert.Equal(l_oStandard.NB_LIGNE_PAR_TACHE, l_oCopie.NB_LIGNE_PAR_TACHE)
        Assert.Equal(l_oStandard.ZONE_GROUPEMENT, l_oCopie.ZONE_GROUPEMENT)
        Assert.Contains("Vue atelier", f_Membre(Of RibbonComboBox)(_frmMain, "rcbAffichage_Affichage").DropDownItems.Cast(Of RibbonItem).Select(Function(b) b.Text))

        ' Choisie dans le ruban, la vue montre ses barres à la hauteur du texte « Très grand »
        ' (420 centièmes de millimètre, 16 points), et des lignes à peine plus hautes
        Dim l_oListe As RibbonComboBox = f_Membre(Of RibbonComboBox)(_frmMain, "rcbAffichage_Affichage")
        ' This f_Repondre call gets no handler and only performs the choice, through the private
        ' f_Choisir as in the entity test.
        f_Repondre(Sub() GetType(RibbonComboBox).GetMethod("f_Choisir", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oListe, New Object() {l_oListe.DropDownItems.First(Function(i) i.Text = "Vue atelier")}))
        Dim l_oGantt As NETRONIC.XGantt.VcGantt = _frmMain.MdiChildren.OfType(Of frmGanttIndus).First.Gantt
        Dim l_oNoeud As NETRONIC.XGantt.VcNode = l_oGantt.GetNodeByID(1)
        ' The private Rectangle_Noeud gives node 1's bar rectangle in the chosen mode.
        Dim l_rectBarre As Rectangle = CType(GetType(NETRONIC.XGantt.VcGantt).GetMethod("Rectangle_Noeud", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oGantt, New Object() {l_oNoeud}), Rectangle)
        ' The private Hauteur_Ligne gives the row height, which is compared to the bar height
        ' below.
        Dim l_intLigne As Integer = CInt(GetType(NETRONIC.XGantt.VcGantt).GetMethod("Hauteur_Ligne", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oGantt, Nothing))
        Assert.Empty(_colErreurs)
        Assert.Equal(420, l_oCopie.TAILLE_TEXTE)
        ' A one-pixel tolerance either side of 16 allows for rounding when the text size is
        ' converted to pixels.
        Assert.InRange(l_rectBarre.Height, 15, 17)
        ' The row is at least as tall as the bar but no more than three bars high.
        Assert.InRange(l_intLigne, l_rectBarre.Height, 3 * l_rectBarre.Height)
    End Sub

    ''' <summary>
    ''' Creates a parametrable list from an empty list form, then in a second visit duplicates it
    ''' twice, deletes the last copy, and opens the first row by click and double-click.
    ''' </summary>
    <Fact>
    Public Sub J65_Liste_Parametrable_Creee_Et_Proposee_A_L_Accueil()
        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Listes"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmListeListesParametrables Then
                           ' La liste encore vide : le double-clic, Modifier et Supprimer n'ouvrent rien
                           f_Declencher(f_Membre(Of DataGrid)(p_oForm, "gri_Liste"), "OnDoubleClick")
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Modifier").PerformClick()
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Supprimer").PerformClick()
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Nouveau").PerformClick()
                           f_Membre(Of Button)(p_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf p_oForm Is frmDetailListeParametrable Then
                           ' Une liste des tâches en retard, enregistrée par la barre d'outils, puis
                           ' la fenêtre fermée
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Nom_liste").BoxText = "En retard"
                           f_Membre(Of CheckBox)(p_oForm, "chk_Uniq_Alerte").Checked = True
                           f_Membre(Of CheckBox)(p_oForm, "chk_Uniq_Alerte_Retard").Checked = True
                           ' Saving goes through the detail form's toolbar button before Close, so
                           ' the new row exists when the list form closes.
                           f_Membre(Of ToolStripButton)(p_oForm, "btn_ts_Actions_Enregistrer").PerformClick()
                           f_Membre(Of Button)(p_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub)

        ' La liste enregistrée avec son critère, proposée par le menu des listes de l'accueil
        Assert.Empty(_colErreurs)
        Assert.Single(_colFenetres, "frmDetailListeParametrable")
        Dim l_oListe As dsListeParametrable.LISTE_PARAMETRABLERow = _frmMain.Planning.dsListeParametrable.LISTE_PARAMETRABLE.Select("LIB_LISTE_PARAMETRABLE = 'En retard'").Cast(Of dsListeParametrable.LISTE_PARAMETRABLERow).Single
        ' The criteria are stored as serialized XML, so the test searches the SERIALIZE column for
        ' the element set by the late-alert checkbox.
        Assert.Contains("<Uniq_Alerte_Retard>true</Uniq_Alerte_Retard>", l_oListe.SERIALIZE)
        Assert.Contains("En retard", f_Membre(Of RibbonButton)(_frmMain, "rbtAccueil_Recherche_Liste").DropDownItems.Cast(Of RibbonItem).Select(Function(b) b.Text))

        ' Dupliquée deux fois, puis la dernière des trois supprimée : un clic et un double-clic sur
        ' la première ligne ouvrent la première liste
        Dim l_colOuvertes As New List(Of String)
        ' The second visit runs with the planning in modification mode.
        _frmMain.Planning.ModeSaisie = eModeSaisie.Modification
        ' In this visit every detail form is recorded, saved and closed, and every message box is
        ' answered Yes, including the one raised by the delete.
        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Listes"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmListeListesParametrables Then
                           Dim l_oGrille As DataGrid = f_Membre(Of DataGrid)(p_oForm, "gri_Liste")
                           f_Cliquer_Bouton(p_oForm, "ts_btn_Liste_Dupliquer")
                           ' Each duplicate opens a detail form showing the copy's name. The first
                           ' copy gets the suffix " (2)" and the second " (3)", the first two
                           ' entries expected in l_colOuvertes.
                           f_Cliquer_Bouton(p_oForm, "ts_btn_Liste_Dupliquer")
                           ' The grid row index is zero-based, so 2 is the third row, the second
                           ' copy.
                           l_oGrille.CurrentRowIndex = 2
                           f_Cliquer_Bouton(p_oForm, "ts_btn_Liste_Supprimer")
                           ' The bounds of row 0, column 1, give a point inside the first list's
                           ' row.
                           Dim l_rect As Rectangle = l_oGrille.GetCellBounds(0, 1)
                           ' Presses the mouse 5 pixels into that cell through the protected
                           ' OnMouseDown, making row 0 the current row.
                           GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oGrille, New Object() {New MouseEventArgs(MouseButtons.Left, 1, l_rect.X + 5, l_rect.Y + 5, 0)})
                           ' The click and this double-click together open one detail form, so the
                           ' list ends with three opened names, not four.
                           f_Declencher(l_oGrille, "OnDoubleClick")
                           f_Cliquer_Bouton(p_oForm, "btn_Fermer")
                       ElseIf TypeOf p_oForm Is frmDetailListeParametrable Then
                           l_colOuvertes.Add(f_Membre(Of VSTextBox)(p_oForm, "txt_Nom_liste").BoxText)
                           f_Cliquer_Bouton(p_oForm, "btn_ts_Actions_Enregistrer")
                           f_Cliquer_Bouton(p_oForm, "btn_Fermer")
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           p_oForm.DialogResult = DialogResult.Yes
                       End If
                   End Sub)
        Assert.Empty(_colErreurs)
        ' Select with no filter returns every row: three lists minus the deleted copy leaves 2.
        Assert.Equal(2, _frmMain.Planning.dsListeParametrable.LISTE_PARAMETRABLE.Select.Length)
        ' The order matches the actions: the two duplicates first, then the first row opened by
        ' the click and double-click.
        Assert.Equal({"En retard (2)", "En retard (3)", "En retard"}, l_colOuvertes)
    End Sub

    ''' <summary>
    ''' Changes one option in each of the three sections of the user options form, then reads the
    ''' values back from the global settings file and from the current user's preferences.
    ''' </summary>
    <Fact>
    Public Sub J66_Options_Utilisateur_Enregistrees()
        f_Repondre(Sub() f_Cliquer("rbtMenu_Options"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmConfigOptionsUtilisateur Then
                           ' Une option dans chacune des trois rubriques
                           Dim l_colLibelles As List(Of Label) = f_Membre(Of List(Of Label))(f_Membre(Of ctlMenuListe)(p_oForm, "_oMenuListe"), "_lstLibelles")
                           Dim l_colControles As SortedDictionary(Of Integer, ctlConfigBase) = f_Membre(Of SortedDictionary(Of Integer, ctlConfigBase))(p_oForm, "_olstConfigControles")
                           ' Every section label is clicked first so that all section controls
                           ' exist before they are looked up by type.
                           For l_intRubrique As Integer = 0 To l_colLibelles.Count - 1
                               f_Declencher(l_colLibelles(l_intRubrique), "OnClick")
                           Next
                           ' Each lookup uses Single, which fails if the section control of that
                           ' type is missing or present twice.
                           f_Membre(Of VSCheckBox)(l_colControles.Values.OfType(Of ctlConfigOptionsGeneral).Single, "chk_Dernier_Planning").Checked = True
                           f_Membre(Of RadioButton)(l_colControles.Values.OfType(Of ctlConfigOptionsExcel).Single, "rad_OpenOffice").Checked = True
                           f_Membre(Of VSCheckBox)(l_colControles.Values.OfType(Of ctlConfigOptionsPlanning).Single, "chk_Actualisation_Automatique").Checked = True
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                       ElseIf p_oForm.GetType.Name = "MessageBoxForm" Then
                           p_oForm.DialogResult = DialogResult.Yes
                       End If
                   End Sub)

        ' Les réglages globaux relus depuis leur fichier, la préférence de l'utilisateur courant
        Assert.Empty(_colErreurs)
        ' A new settings object is loaded from the file in the test folder, so the assertions see
        ' what was written to disk rather than any value held in memory.
        Dim l_oReglages As New claUserGlobalSettings(Path.Combine(_strDossier, "reglages.xml"))
        Assert.True(CBool(l_oReglages.Get_Valeur(eUserGlobalSettings.OuvrirPlanningID)))
        ' The radio button chosen in the spreadsheet section is stored as the value 1 under
        ' US_ScrIn.
        Assert.Equal(1, CInt(l_oReglages.Get_Valeur(eUserGlobalSettings.US_ScrIn)))
        ' This option is stored as a preference of the current user rather than in the global
        ' settings file.
        Assert.True(CBool(_frmMain.Planning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.GENERAL, eSousChapitreSysRegistreUtilisateur.GENERAL, eCleSysRegistreUtilisateur_Preferences.AUTOMATIQUE_ACTUALISER_ECRAN_EN_CONSULTATION)))
    End Sub

    ''' <summary>
    ''' Opens the documentation window when no document is installed and checks its message and that
    ''' Open is disabled.
    ''' </summary>
    <Fact>
    Public Sub J67_Documentation_Montre_Les_Documents_Installes()
        Dim l_strTitre As String = Nothing
        ' Starts as True so that the False asserted below can only come from reading the button's
        ' Enabled state.
        Dim l_blnOuvrir As Boolean = True

        f_Repondre(Sub() f_Cliquer("rbtMenu_Documentation"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmOuvrirAide Then
                           l_strTitre = f_Membre(Of Label)(p_oForm, "lbl_Titre").Text
                           l_blnOuvrir = f_Membre(Of Button)(p_oForm, "btn_Ouvrir").Enabled
                           f_Membre(Of Button)(p_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub)

        ' Aucun document n'est livré à côté du programme : la fenêtre le dit, sans rien à ouvrir
        Assert.Empty(_colErreurs)
        ' Apart from progress windows, the documentation window is the only one shown.
        Assert.Equal({"frmOuvrirAide"}, _colFenetres.Where(Function(f) f <> "frmProgression"))
        Assert.Equal("Aucune documentation n'est installée.", l_strTitre)
        Assert.False(l_blnOuvrir)
    End Sub

    ''' <summary>
    ''' Opens the about window from the Help button and checks its version and licence texts. It
    ''' also checks that closing it with an invalid licence leaves the planning open and the main
    ''' form alive.
    ''' </summary>
    <Fact>
    Public Sub J68_A_Propos_Montre_La_Licence_Refusee_Et_Garde_Le_Planning()
        Dim l_colTextes As New List(Of String)

        f_Repondre(Sub() f_Cliquer("rbtMenu_Aide"),
                   Sub(p_oForm)
                       If p_oForm.GetType.Name = "frmLicence" Then
                           ' All label texts of the licence form are collected so the assertions
                           ' can look for whole strings among them.
                           l_colTextes.AddRange(p_oForm.Controls.OfType(Of Label).Select(Function(l) l.Text))
                       End If
                   End Sub)

        ' La version et l'absence de licence ; la licence n'a pas changé : le planning reste ouvert
        Assert.Empty(_colErreurs)
        Assert.Contains("frmLicence", _colFenetres)
        ' The expected line is built from the product version held by claGlobalInfo, so it follows
        ' that value.
        Assert.Contains("DirectPlanning 2 " & claGlobalInfo.Version_Produit, l_colTextes)
        Assert.Contains("Aucune licence n'est installée sur ce poste.", l_colTextes)
        ' The licence is still invalid, yet the next two assertions show that this did not close
        ' the planning or the main form.
        Assert.False(_oBag.Licence.Valide)
        Assert.True(_frmMain.Planning_Ouvert)
        Assert.False(_frmMain.IsDisposed)
    End Sub

    ''' <summary>
    ''' First checks the update search with no network reply, then shows the update offer directly
    ''' and refuses it with automatic checking switched off.
    ''' </summary>
    <Fact>
    Public Sub J69_Recherche_De_Mise_A_Jour_Sans_Reseau_Puis_Offre_Refusee()
        Dim l_colMessages As New List(Of String)
        Dim l_strDisponible As String = Nothing

        ' Sans réseau, le site de l'éditeur ne répond pas : la version est dite à jour
        f_Repondre(Sub() f_Cliquer("rbt_APropos_Recherche"),
                   Sub(p_oForm)
                       ' Only message texts are gathered. Any other form that appears is ignored.
                       If p_oForm.GetType.Name = "MessageBoxForm" Then l_colMessages.Add(f_Membre(Of String)(p_oForm, "msgbox_text"))
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Equal({"Votre version de DirectPlanning est à jour."}, l_colMessages)

        ' L'offre qui suit une version plus récente publiée : refusée, recherche automatique coupée
        _oBag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.AutoCheckUpdate, True)
        ' The private Action_Affiche_MiseAJour is invoked by reflection with a newer version,
        ' which shows the offer without any network access.
        f_Repondre(Sub() GetType(frmMain).GetMethod("Action_Affiche_MiseAJour", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(_frmMain, New Object() {New Version(9, 8, 7, 6)}),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmMiseAJourDisponible Then
                           l_strDisponible = f_Membre(Of Label)(p_oForm, "lbl_Version_Disponible").Text
                           f_Membre(Of CheckBox)(p_oForm, "chk_Desactive_MAJ").Checked = True
                           f_Membre(Of Button)(p_oForm, "btn_Annuler").PerformClick()
                       End If
                   End Sub)
        Assert.Empty(_colErreurs)
        ' The label shows all four parts of the Version object passed above, joined by dots.
        Assert.Equal("La mise à jour disponible est en version 9.8.7.6.", l_strDisponible)
        ' Cancelling the offer with the checkbox ticked still saves the choice and switches off
        ' automatic checking.
        Assert.False(CBool(_oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.AutoCheckUpdate)))
    End Sub


    ''' <summary>
    ''' Makes a copy of the standard display mode the active mode, then edits that active mode to
    ''' the largest text size. The open Gantt must show taller bars without the mode being chosen
    ''' again.
    ''' </summary>
    <Fact>
    Public Sub J64_Mode_Affichage_Actif_Modifie_Le_Gantt_Suit()
        ' Une copie du mode standard, choisie dans le ruban
        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Affichage"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmListeModesAffichage Then
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Dupliquer").PerformClick()
                           f_Membre(Of Button)(p_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf p_oForm Is frmDetailModeAffichage Then
                           f_Membre(Of VSTextBox)(p_oForm, "txt_Lib").BoxText = "Vue atelier"
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                       End If
                   End Sub)
        Dim l_oListe As RibbonComboBox = f_Membre(Of RibbonComboBox)(_frmMain, "rcbAffichage_Affichage")
        ' Choosing the copy in the ribbon makes it the mode being edited in the next step.
        f_Repondre(Sub() GetType(RibbonComboBox).GetMethod("f_Choisir", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oListe, New Object() {l_oListe.DropDownItems.First(Function(i) i.Text = "Vue atelier")}))

        ' Le mode actif modifié (texte « Très grand ») : le Gantt montre aussitôt ses barres plus hautes
        f_Repondre(Sub() f_Cliquer("rbtConfiguration_Affichage"),
                   Sub(p_oForm)
                       If TypeOf p_oForm Is frmListeModesAffichage Then
                           ' f_Selectionner_Ligne selects the list row whose LIB_MODE_AFFICHAGE is
                           ' the copy's name, so Modify opens that mode rather than the current
                           ' default row.
                           f_Selectionner_Ligne(p_oForm, "LIB_MODE_AFFICHAGE", "Vue atelier")
                           f_Membre(Of ToolStripButton)(p_oForm, "ts_btn_Liste_Modifier").PerformClick()
                           f_Membre(Of Button)(p_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf p_oForm Is frmDetailModeAffichage Then
                           ' Index 4, the largest of the five sizes, is stored as 420, as in the
                           ' duplication test.
                           f_Membre(Of ComboBox)(p_oForm, "cbo_Taille_Texte").SelectedIndex = 4
                           f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
                       End If
                   End Sub)
        Dim l_oGantt As NETRONIC.XGantt.VcGantt = _frmMain.MdiChildren.OfType(Of frmGanttIndus).First.Gantt
        ' Measured right after the edit, with no new choice in the ribbon, so the height shows the
        ' Gantt followed the change to its active mode.
        Dim l_rectBarre As Rectangle = CType(GetType(NETRONIC.XGantt.VcGantt).GetMethod("Rectangle_Noeud", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oGantt, New Object() {l_oGantt.GetNodeByID(1)}), Rectangle)
        Assert.Empty(_colErreurs)
        Assert.Equal(420, _frmMain.Planning.dsModeAffichage.MODE_AFFICHAGE.Select("LIB_MODE_AFFICHAGE = 'Vue atelier'").Cast(Of dsModeAffichage.MODE_AFFICHAGERow).Single.TAILLE_TEXTE)
        Assert.InRange(l_rectBarre.Height, 15, 17)
    End Sub

End Class
