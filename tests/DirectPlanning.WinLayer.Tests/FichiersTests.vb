Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer

''' <summary>
''' Les travaux sur les plannings (menu principal, barre d'accès rapide, onglet Statut) : créer,
''' ouvrir, récents, enregistrer, exporter, fermer, raccourci, propriétés, impression, annuler et
''' rétablir, choix du type et du mode d'affichage à l'ouverture, et les travaux du système (rapport
''' d'erreur, fermeture forcée par la licence, mise en veille). La licence refuse toujours : ce qui
''' se passe derrière un de ses contrôles est conduit depuis la fenêtre que le programme ouvrirait.
''' </summary>
Public Class FichiersTests
    Inherits ProgrammeTests

#Region "Outils"

    ''' <summary>
    ''' Checks a radio button found by name on the form. In WinForms, checking one button unchecks
    ''' the others in its group, so this picks a single option in a wizard step.
    ''' </summary>
    Private Shared Sub f_Cocher(ByVal p_oForm As Form, ByVal p_strBouton As String)
        f_Membre(Of RadioButton)(p_oForm, p_strBouton).Checked = True
    End Sub

    ''' <summary>Copie, dans le dossier du test, du planning de démonstration d'un type.</summary>
    Private Function f_Copie_Demonstration(ByVal p_strNom As String, Optional ByVal p_strType As String = "industrie") As String
        ' The copy goes into the test's own folder. Passing True to File.Copy overwrites a file
        ' left by an earlier run of the same test.
        Dim l_strFichier As String = Path.Combine(_strDossier, p_strNom)
        File.Copy(f_Demonstration(p_strType), l_strFichier, True)
        Return l_strFichier
    End Function

#End Region

#Region "J14 Propriétés du planning"

    ''' <summary>
    ''' Opens the properties window from the menu and checks that each field agrees with the open
    ''' planning and its file on disk.
    ''' </summary>
    <Fact>
    Public Sub Proprietes_Montre_Le_Fichier_Le_Type_Et_Les_Volumes()
        Dim l_frm As frmInformationsPlanning = Nothing
        ' Counted before the click, so the window must report the task table's row count as it
        ' stood when it opened.
        Dim l_intTaches As Integer = Planning.dsTache.TACHE.Rows.Count

        ' Only the properties window is kept from the windows raised by the click. Any other
        ' window is ignored, and l_frm stays Nothing if that window never appears.
        f_Repondre(Sub() f_Cliquer("rbtMenu_Proprietes_Planning"),
                   Sub(f) If TypeOf f Is frmInformationsPlanning Then l_frm = CType(f, frmInformationsPlanning))

        Assert.Empty(_colErreurs)
        Assert.NotNull(l_frm)
        ' Val reads the leading number of the box text, so a unit after the count does not break
        ' the comparison.
        Assert.Equal(l_intTaches, CInt(Val(f_Membre(Of Object)(l_frm, "txt_NbTaches").BoxText)))
        Assert.Equal("Industrie", f_Membre(Of Object)(l_frm, "txt_TypePlanning").BoxText)
        ' The window must show the size in whole kilobytes. Integer division truncates: a
        ' 5000-byte file gives 5000 \ 1024 = 4.
        Assert.Equal(New FileInfo(_oWin.Argument_Fichier).Length \ 1024, CLng(Val(f_Membre(Of Object)(l_frm, "txt_Taille").BoxText)))
        ' The window title must carry the planning name stored in the planning's own registry,
        ' under Information/Base/NomPlanning.
        Assert.Contains(CStr(Planning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.NomPlanning)), l_frm.Text)
        ' Le fichier source, ouvert en consultation, n'est pas montré comme une base
        Assert.Equal("Fichier source", f_Membre(Of Label)(l_frm, "lib_BaseDonnees").Text)
        ' For a file planning, the database box shows the file path itself.
        Assert.Equal(Planning.FileInfo.FilePath, f_Membre(Of Object)(l_frm, "txt_BaseDonnees").BoxText)
    End Sub

#End Region

#Region "J02 Ouvrir un planning"

    ''' <summary>
    ''' Drives the open wizard twice. The first run opens a demonstration planning of the Project
    ''' type. The second picks a template file, which the licence refuses.
    ''' </summary>
    <Fact>
    Public Sub Ouvrir_Un_Planning_De_Demonstration_Ou_Un_Modele_Par_L_Assistant()
        Dim l_colMessages As New List(Of String)
        ' Takes the first .mdpl2 file from the industry template folder next to the test assembly.
        ' Indexing with (0) throws if that folder holds none.
        Dim l_strModele As String = Directory.GetFiles(Path.Combine(Path.GetDirectoryName(GetType(FichiersTests).Assembly.Location), "DataInitServer", "Model", "fr", "industrie"), "*.mdpl2")(0)

        ' Démonstration de type Projet : type, puis fichier de la liste
        f_Avec_Dossier_Programme("Exemples en Francais",
            Sub() f_Repondre(Sub() f_Cliquer("rbtMenu_Ouvrir"),
                             Sub(f)
                                 ' Wizard path: the demonstration option, Next, the Project type,
                                 ' Next, then Open. The planning opens from the file chosen in the
                                 ' list.
                                 If TypeOf f Is frmDialogAssistantOuvrir Then
                                     f_Cocher(f, "rdo_Ouvrir_Demo")
                                     f_Cliquer_Bouton(f, "btnSuivant")
                                     f_Cocher(f, "rdo_Option_Type_Projet")
                                     f_Cliquer_Bouton(f, "btnSuivant")
                                     f_Cliquer_Bouton(f, "btnOuvrir")
                                 End If
                             End Sub))
        Assert.Empty(_colErreurs)
        Assert.True(_frmMain.Planning_Ouvert)
        ' Only the file names are compared, not the full paths.
        Assert.Equal(Path.GetFileName(f_Demonstration("projet")), Path.GetFileName(Planning.FileInfo.FilePath))
        Assert.Equal(eTypePlanning.Projet, Planning.Type_Planning)
        Assert.True(f_Nb_Taches(Planning) > 0)
        ' After all nodes are selected, the Gantt must hold exactly one node per task of the
        ' planning.
        f_Gantt().Gantt.NodeCollection.SelectNodes(NETRONIC.XGantt.VcSelectionType.vcAll)
        Assert.Equal(f_Nb_Taches(Planning), f_Gantt().Gantt.NodeCollection.Count)

        ' Un modèle (.mdpl2) choisi comme fichier : la licence refuse de le charger
        f_Repondre(Sub() f_Cliquer("rbtMenu_Ouvrir"),
                   Sub(f)
                       ' In this run the wizard goes to the export/file option. The next window is
                       ' the file chooser, which f_Choisir_Fichier handles by selecting the
                       ' template.
                       If TypeOf f Is frmDialogAssistantOuvrir Then
                           f_Cocher(f, "rdo_Ouvrir_Export")
                           f_Cliquer_Bouton(f, "btnSuivant")
                       ElseIf Not f_Choisir_Fichier(f, l_strModele) Then
                           l_colMessages.Add(f_Texte(f))
                       End If
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.False(_frmMain.Planning_Ouvert)
        Assert.Contains("Votre licence ne vous permet pas de charger ce planning.", l_colMessages)
        ' The refused load must leave no child window behind in the main form.
        Assert.Empty(_frmMain.MdiChildren)
    End Sub

#End Region

#Region "J03 Documents récents"

    ''' <summary>
    ''' Puts two recent documents in the user settings: a copied service demonstration that exists,
    ''' and a path that is never created.
    ''' </summary>
    <Fact>
    Public Sub Recents_Retire_Un_Document_Disparu_Et_Ouvre_Un_Document_Present()
        Dim l_colMessages As New List(Of String)
        Dim l_oPresent As New claFileInfo
        Dim l_oDisparu As New claFileInfo
        l_oPresent.Est_Fichier = True
        ' A Service planning is used, so the type check below proves that the recent entry's file
        ' was opened.
        l_oPresent.FilePath = f_Copie_Demonstration("recent.dpl2", "service")
        l_oDisparu.Est_Fichier = True
        l_oDisparu.FilePath = Path.Combine(_strDossier, "disparu.dpl2")
        _oBag.UserGlobalSettings.AddDocRecent(l_oPresent)
        _oBag.UserGlobalSettings.AddDocRecent(l_oDisparu)

        ' Double-clic sur le document disparu, puis sur le présent
        f_Repondre(Sub() f_Cliquer("rbtMenu_Recents"),
                   Sub(f)
                       If TypeOf f Is frmFichiersRecents Then
                           Dim l_colElements As List(Of ctlElementRecent) = f_Membre(Of FlowLayoutPanel)(f, "flp_Documents_Recents").Controls.OfType(Of ctlElementRecent).ToList
                           Assert.Equal(2, l_colElements.Count)
                           ' Sort key 0 puts the missing document first. Its double-click must
                           ' raise the "no longer exists" message before the present document
                           ' opens and replaces the view.
                           For Each l_oElement As ctlElementRecent In l_colElements.OrderBy(Function(c) If(c.Tag Is l_oDisparu, 0, 1))
                               f_Declencher(f_Membre(Of Label)(l_oElement, "lbl_Ligne1"), "OnDoubleClick")
                           Next
                       Else
                           l_colMessages.Add(f_Texte(f))
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.Contains("Ce document n'existe plus, il ne peut être ouvert.", l_colMessages)
        ' Opening a missing entry also removes it from the recent list held in the user settings.
        Assert.DoesNotContain(l_oDisparu, _oBag.UserGlobalSettings.DocsRecents)
        Assert.True(_frmMain.Planning_Ouvert)
        ' The path comparison ignores case, so any case change on the way through the recent list
        ' still matches.
        Assert.Equal(l_oPresent.FilePath, Planning.FileInfo.FilePath, ignoreCase:=True)
        Assert.Equal(eTypePlanning.Service, Planning.Type_Planning)
    End Sub

#End Region

#Region "J07 Fermer le planning, quitter"

    ''' <summary>
    ''' Covers the save prompt on closing a modified planning: Cancel, No, then Yes for a planning
    ''' never saved. It ends with Quit.
    ''' </summary>
    <Fact>
    Public Sub Fermer_Demande_D_Enregistrer_Les_Modifications_Puis_Quitter()
        Dim l_colMessages As New List(Of String)

        ' Un planning pris en modification et modifié
        Planning.ModeSaisie = eModeSaisie.Modification
        ' Editing a task label while in Modification mode is enough to make HasChanges true, which
        ' the close prompt depends on.
        Planning.dsTache.TACHE(0).LIB_TACHE &= " (modifiée)"
        Assert.True(Planning.HasChanges)

        ' Annuler garde le planning ouvert, Non le ferme sans l'enregistrer
        For Each l_strReponse As String In New String() {"Cancel", "No"}
            Dim l_strBouton As String = l_strReponse
            f_Repondre(Sub() f_Cliquer("rbtMenu_Fermer"),
                       Sub(f)
                           l_colMessages.Add(f_Texte(f))
                           f_Repondre_Message(f, l_strBouton)
                       End Sub)
            ' The planning stays open only when the answer was Cancel.
            Assert.Equal(l_strBouton = "Cancel", _frmMain.Planning_Ouvert)
        Next
        Assert.Empty(_colErreurs)
        Assert.Equal(2, l_colMessages.Count)
        Assert.All(l_colMessages, Sub(m) Assert.Equal("Voulez-vous enregistrer les modifications apportées au planning courant ?", m))
        Assert.Empty(_frmMain.MdiChildren)
        ' Closing leaves a reglages.xml file in the test folder.
        Assert.True(File.Exists(Path.Combine(_strDossier, "reglages.xml")))

        ' Un nouveau planning jamais enregistré, comme le laisse l'assistant : Oui mène à
        ' « Enregistrer sous », que la licence arrête
        f_Repondre(Sub() _frmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande())
        Planning.ModeSaisie = eModeSaisie.EnCours
        Planning.dsTache.TACHE(0).LIB_TACHE &= " (modifiée)"
        l_colMessages.Clear()
        f_Repondre(Sub() f_Cliquer("rbtMenu_Fermer"),
                   Sub(f)
                       l_colMessages.Add(f_Texte(f))
                       ' The first prompt, the save question, is answered Yes. That leads to Save
                       ' As, which the licence stops with a second message, answered No.
                       f_Repondre_Message(f, If(l_colMessages.Count = 1, "Yes", "No"))
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Equal(2, l_colMessages.Count)
        ' The second collected message is the licence refusal. It ends with the offer to show
        ' licence information.
        Assert.EndsWith("Voulez-vous afficher les informations de licence ?", l_colMessages(1))

        ' Quitter ferme la fenêtre principale
        f_Repondre(Sub() f_Cliquer("rbtMenu_Quitter"))
        ' Quitting may either dispose the main form or only hide it, and both count as closed.
        Assert.True(_frmMain.IsDisposed OrElse Not _frmMain.Visible)
    End Sub

#End Region

#Region "J11 Raccourci sur le bureau"

    <Fact>
    Public Sub Raccourci_Ecrit_Un_Lien_Vers_Le_Fichier_Sur_Le_Bureau()
        Dim l_strBureau As String = Path.Combine(_strDossier, "Bureau")
        Dim l_colMessages As New List(Of String)
        Directory.CreateDirectory(l_strBureau)
        ' Points the desktop folder variable at a folder inside the test folder, so the shortcut
        ' is written there and nowhere else. The Finally block clears it even if the click throws.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", l_strBureau)
        Try
            f_Repondre(Sub() f_Cliquer("rbtMenu_Raccourci"), Sub(f) l_colMessages.Add(f_Texte(f)))
        Finally
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Nothing)
        End Try

        ' The link is expected on that desktop, named after the planning's current name with the
        ' .lnk extension.
        Dim l_strLien As String = Path.Combine(l_strBureau, Planning.FileInfo.Nom_Courant & ".lnk")
        Assert.Empty(_colErreurs)
        Assert.True(File.Exists(l_strLien))
        ' Both sides are turned into dash-separated hex strings. The text search then finds the
        ' UTF-16 bytes of the argument /P:"path" inside the link file's raw bytes.
        Assert.Contains(BitConverter.ToString(Text.Encoding.Unicode.GetBytes("/P:""" & Planning.FileInfo.FilePath & """")), BitConverter.ToString(File.ReadAllBytes(l_strLien)))
        ' Exactly one window appears after the shortcut is created, and its text names the
        ' planning.
        Assert.Contains(Planning.FileInfo.Nom_Courant, l_colMessages.Single)
    End Sub

#End Region

#Region "J17 Annuler, rétablir"

    ''' <summary>
    ''' Flips the lock flag of a planned task from the ribbon, then checks that Undo restores the
    ''' flag and Redo flips it again.
    ''' </summary>
    <Fact>
    Public Sub Annuler_Puis_Retablir_Le_Verrouillage_D_Une_Tache()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        ' Takes the first task that f_Planifiee reports as planned. First throws if the planning
        ' has none.
        Dim l_oTache As dsTache.TACHERow = Planning.dsTache.TACHE.Select().Cast(Of dsTache.TACHERow).First(Function(t) f_Planifiee(t.ID_TACHE))
        Dim l_blnAvant As Boolean = l_oTache.FLAG_TACHE_VERROUILLEE

        ' Une tâche planifiée, sélectionnée, verrouillée (ou déverrouillée) depuis le ruban
        Planning.ModeSaisie = eModeSaisie.Modification
        l_frmGantt.Action_SelectionnerNoeud(l_oTache.ID_TACHE, False)
        ' The button is chosen from the current flag, so the click always inverts it: an unlocked
        ' task is locked, and a locked one is unlocked.
        f_Repondre(Sub() f_Cliquer(If(l_blnAvant, "rbtEdition_Non_Verrouiller", "rbtEdition_Verrrouiller")))
        Assert.Equal(Not l_blnAvant, l_oTache.FLAG_TACHE_VERROUILLEE)

        f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
        ' The row is looked up again by its ID in the task table rather than read from the
        ' reference taken before the click.
        Assert.Equal(l_blnAvant, Planning.dsTache.TACHE.FindByID_TACHE(l_oTache.ID_TACHE).FLAG_TACHE_VERROUILLEE)

        f_Repondre(Sub() f_Cliquer("rbtQuick_Retablir"))
        Assert.Equal(Not l_blnAvant, Planning.dsTache.TACHE.FindByID_TACHE(l_oTache.ID_TACHE).FLAG_TACHE_VERROUILLEE)
        Assert.Empty(_colErreurs)
    End Sub

    ''' <summary>
    ''' True only for a task that loads and is not marked as still to be planned.
    ''' </summary>
    Private Function f_Planifiee(ByVal p_intTache As Integer) As Boolean
        Dim l_oTache As New claAppGestionTache(_oBag, Planning)
        ' AndAlso means A_Planifier is read only when Charger succeeded. A task that fails to load
        ' counts as not planned.
        Return l_oTache.Charger(p_intTache) AndAlso Not l_oTache.A_Planifier
    End Function

#End Region

#Region "J01 Nouveau planning"

    ''' <summary>
    ''' The menu's New is refused by the licence. The creation wizard is then opened directly and
    ''' must build a Service planning from the second template.
    ''' </summary>
    <Fact>
    Public Sub Nouveau_Refuse_Par_La_Licence_Puis_L_Assistant_Cree_Le_Planning_Du_Modele()
        Dim l_colMessages As New List(Of String)
        Dim l_frm As frmDialogAssistantCreation = Nothing

        ' Le bouton du menu ferme le planning ouvert, puis la licence refuse un nouveau planning
        f_Repondre(Sub() f_Cliquer("rbtMenu_Nouveau"), Sub(f) l_colMessages.Add(f_Texte(f)))
        Assert.Empty(_colErreurs)
        Assert.False(_frmMain.Planning_Ouvert)
        ' The refusal comes before the wizard, so that window is never shown.
        Assert.DoesNotContain("frmDialogAssistantCreation", _colFenetres)
        Assert.Contains("Votre licence ne permet pas de créer un nouveau planning", l_colMessages.Single)

        ' Derrière la licence, l'assistant : type (Service, seul permis par l'offre), modèle, nom,
        ' mot de passe de l'administrateur, création
        f_Avec_Dossier_Programme("DataInitServer",
            Sub() f_Repondre(Sub()
                                 l_frm = New frmDialogAssistantCreation(_oBag)
                                 l_frm.Show()
                                 ' Service is preselected and Industry is disabled. This wizard
                                 ' offers the Service type alone.
                                 Assert.True(f_Membre(Of RadioButton)(l_frm, "rdo_Option_Type_Service").Checked)
                                 Assert.False(f_Membre(Of RadioButton)(l_frm, "rdo_Option_Type_Industrie").Enabled)
                                 f_Cliquer_Bouton(l_frm, "btnSuivant")
                                 Dim l_lstModeles As ListBox = f_Membre(Of ListBox)(l_frm, "lst_Etape2")
                                 ' Step 2 lists two templates. Index 1 selects the second one.
                                 Assert.Equal(2, l_lstModeles.Items.Count)
                                 l_lstModeles.SelectedIndex = 1
                                 f_Cliquer_Bouton(l_frm, "btnSuivant")
                                 f_Membre(Of Object)(l_frm, "txt_Nom_Planning").BoxText = "Interventions de la semaine"
                                 f_Cliquer_Bouton(l_frm, "btnSuivant")
                                 ' The administrator password and its confirmation must match for
                                 ' the wizard to move on.
                                 f_Membre(Of Object)(l_frm, "txt_Definir_Pwd").BoxText = "secret"
                                 f_Membre(Of Object)(l_frm, "txt_Confirmer_Pwd").BoxText = "secret"
                                 f_Cliquer_Bouton(l_frm, "btnSuivant")
                                 ' On the last step this button closes the wizard. DialogResult is
                                 ' still OK there, as the assertion below shows.
                                 f_Cliquer_Bouton(l_frm, "btnAnnuler")
                             End Sub))

        ' The planning built by the wizard is read from the form after it is closed.
        Dim l_oPlanning As ClaAppPlanning = l_frm.Planning
        Dim l_oModele As New ClaAppPlanning(_oBag)
        Dim l_oInfo As New claFileInfo
        l_oInfo.Est_Fichier = True
        ' Rebuilds the path of the template that was used from the file name of the newest recent
        ' entry. The test therefore depends on that entry carrying the template's file name. The
        ' template is opened as a reference for the task count.
        l_oInfo.FilePath = Path.Combine(Path.GetDirectoryName(GetType(FichiersTests).Assembly.Location), "DataInitServer", "Model", "fr", "service", Path.GetFileName(_oBag.UserGlobalSettings.DocsRecents(0).FilePath))
        l_oModele.Ouvrir(l_oInfo)
        Assert.Empty(_colErreurs)
        Assert.Equal(DialogResult.OK, l_frm.DialogResult)
        Assert.True(l_oPlanning.Est_Modele)
        Assert.Equal(eTypePlanning.Service, l_oPlanning.Type_Planning)
        Assert.Equal("Interventions de la semaine", CStr(l_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.NOM_DESCRIPTION)))
        Assert.True(f_Nb_Taches(l_oPlanning) > 0)
        Assert.Equal(f_Nb_Taches(l_oModele), f_Nb_Taches(l_oPlanning))
        ' User 0 of the new planning logs in as admin. The stored password is not the typed text
        ' "secret".
        Assert.Equal("admin", l_oPlanning.dsSysUser.SYS_USER.FindByID_USER(0).LOGIN)
        Assert.NotEqual("secret", l_oPlanning.dsSysUser.SYS_USER.FindByID_USER(0).PASSWORD)
    End Sub

#End Region

#Region "J04 à J06 Enregistrer, enregistrer sous, exporter"

    ''' <summary>
    ''' Runs the save wizard twice, writing an export file and a template file. It then reopens
    ''' both, and checks that Save and Save As are refused on a file planning.
    ''' </summary>
    <Fact>
    Public Sub Exporter_Par_L_Assistant_Puis_Enregistrer_Et_Enregistrer_Sous_Refuses()
        Dim l_colMessages As New List(Of String)
        Dim l_strExport As String = Path.Combine(_strDossier, "export.dpl2")
        Dim l_strModele As String = Path.Combine(_strDossier, "modele.mdpl2")
        Dim l_intTaches As Integer = f_Nb_Taches(Planning)

        ' Derrière la licence, l'assistant d'enregistrement : un export .dpl2, puis un modèle .mdpl2
        For Each l_strFichier As String In New String() {l_strExport, l_strModele}
            ' Copied into a local variable that the lambdas capture, so each pass sees its own
            ' target.
            Dim l_strCible As String = l_strFichier
            f_Avec_Dossier_Programme("DataInitServer", Sub() f_Repondre(Sub()
                           Dim l_frm As New frmDialogAssistantEnregistrer(_oBag, Planning)
                           l_frm.Show()
                           ' The extension selects the wizard branch. A .dpl2 target fills the
                           ' step 2 export box, and anything else fills the step 3 template box.
                           If l_strCible.EndsWith(".dpl2") Then
                               f_Cocher(l_frm, "rdo_Option_Export_DPL")
                               f_Membre(Of Object)(l_frm, "txt_Fichier_Export_Etape_2").BoxText = l_strCible
                           Else
                               f_Cocher(l_frm, "rdo_Option_Export_MDPL")
                               f_Membre(Of Object)(l_frm, "txt_Fichier_Export_Etape_3").BoxText = l_strCible
                           End If
                           ' Two Next clicks write the file. The closing button then ends the
                           ' wizard with DialogResult OK.
                           f_Cliquer_Bouton(l_frm, "btnSuivant")
                           f_Cliquer_Bouton(l_frm, "btnSuivant")
                           f_Cliquer_Bouton(l_frm, "btnAnnuler")
                           Assert.Equal(DialogResult.OK, l_frm.DialogResult)
                       End Sub))
        Next
        Assert.Empty(_colErreurs)
        Assert.True(File.Exists(l_strExport))
        Assert.True(File.Exists(l_strModele))
        ' Each save goes to the front of the recent list. After the export then the template, the
        ' template is at index 0 and the export at index 1.
        Assert.Equal(l_strModele, _oBag.UserGlobalSettings.DocsRecents(0).FilePath)
        Assert.Equal(l_strExport, _oBag.UserGlobalSettings.DocsRecents(1).FilePath)

        ' Le modèle se relit comme modèle, avec les tâches du planning
        Dim l_oModele As New ClaAppPlanning(_oBag)
        Dim l_oInfo As New claFileInfo
        l_oInfo.Est_Fichier = True
        l_oInfo.FilePath = l_strModele
        ' The template file opens as a template and carries as many tasks as the planning it was
        ' saved from.
        Assert.True(l_oModele.Ouvrir(l_oInfo))
        Assert.True(l_oModele.Est_Modele)
        Assert.Equal(l_intTaches, f_Nb_Taches(l_oModele))

        ' L'export se rouvre dans le programme
        _oWin.Argument_Fichier = l_strExport
        ' The export is opened as the command-line argument. It must come back as an ordinary
        ' planning, not a template, with the same task count.
        f_Repondre(Sub() _frmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande())
        Assert.True(_frmMain.Planning_Ouvert)
        Assert.Equal(l_strExport, Planning.FileInfo.FilePath, ignoreCase:=True)
        Assert.False(Planning.Est_Modele)
        Assert.Equal(l_intTaches, f_Nb_Taches(Planning))

        ' Enregistrer : un fichier n'est pas dans une base
        f_Repondre(Sub() f_Cliquer("rbtMenu_Enregistrer"), Sub(f) l_colMessages.Add(f_Texte(f)))
        Assert.True(_frmMain.Planning_Ouvert)
        ' Save on a file planning shows a single message pointing to Save As, and the planning
        ' stays open.
        Assert.Contains("utilisez « Enregistrer sous »", l_colMessages.Single)

        ' Enregistrer sous : la licence refuse, le planning est fermé
        l_colMessages.Clear()
        f_Repondre(Sub() f_Cliquer("rbtMenu_Enregistrer_Sous"),
                   Sub(f)
                       l_colMessages.Add(f_Texte(f))
                       ' No declines the offer to show licence information. The save wizard never
                       ' opens, and the planning ends up closed.
                       f_Repondre_Message(f, "No")
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("Voulez-vous afficher les informations de licence ?", l_colMessages.Single)
        Assert.DoesNotContain("frmDialogAssistantEnregistrer", _colFenetres)
        Assert.False(_frmMain.Planning_Ouvert)
    End Sub

    ''' <summary>
    ''' Exports a template and checks that the administrator password changes only in the written
    ''' file.
    ''' </summary>
    <Fact>
    Public Sub Exporter_Un_Modele_Laisse_Le_Mot_De_Passe_Administrateur_Du_Planning()
        Dim l_strModele As String = Path.Combine(_strDossier, "modele.mdpl2")
        ' The administrator's password is read before the export, so it can be compared both in
        ' the file and in memory.
        Dim l_strMotDePasse As String = Planning.dsSysUser.SYS_USER.FindByID_USER(0).PASSWORD

        f_Avec_Dossier_Programme("DataInitServer", Sub() f_Repondre(Sub()
                       Dim l_frm As New frmDialogAssistantEnregistrer(_oBag, Planning)
                       l_frm.Show()
                       f_Cocher(l_frm, "rdo_Option_Export_MDPL")
                       f_Membre(Of Object)(l_frm, "txt_Fichier_Export_Etape_3").BoxText = l_strModele
                       f_Cliquer_Bouton(l_frm, "btnSuivant")
                       f_Cliquer_Bouton(l_frm, "btnSuivant")
                       f_Cliquer_Bouton(l_frm, "btnAnnuler")
                   End Sub))
        Assert.Empty(_colErreurs)

        ' Le modèle porte le mot de passe par défaut, le planning ouvert garde le sien
        Dim l_oModele As New ClaAppPlanning(_oBag)
        Dim l_oInfo As New claFileInfo
        l_oInfo.Est_Fichier = True
        l_oInfo.FilePath = l_strModele
        Assert.True(l_oModele.Ouvrir(l_oInfo))
        ' The template carries a different administrator password from the planning it came from.
        Assert.NotEqual(l_strMotDePasse, l_oModele.dsSysUser.SYS_USER.FindByID_USER(0).PASSWORD)
        ' The open planning keeps its password, both in the user table and in the loaded user
        ' collection.
        Assert.Equal(l_strMotDePasse, Planning.dsSysUser.SYS_USER.FindByID_USER(0).PASSWORD)
        Assert.Equal(l_strMotDePasse, Planning.Collection_Utilisateur.Find(0).Password)
    End Sub

#End Region

#Region "J15 Impression"

    ''' <summary>
    ''' Prints the Gantt and then previews it. The check is that only the preview reaches page
    ''' drawing, and that the view is back to its earlier dates afterwards.
    ''' </summary>
    <Fact>
    Public Sub Apercu_Avant_Impression_Du_Gantt()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        Dim l_dteDebut As Date = l_frmGantt.Gantt.TimeScaleStart
        Dim l_colFenetres As New List(Of String)
        ' The Gantt printer's PrintDocument is reached by reflection, so its events can be
        ' observed.
        Dim l_oDocument As Printing.PrintDocument = f_Membre(Of Printing.PrintDocument)(l_frmGantt.Gantt.Printer, "Document")
        Dim l_colApercus As New List(Of Boolean)
        ' Starts at -1. The final check of 0 can only pass if the preview branch really drew a
        ' page.
        Dim l_intSousLaPeriode As Integer = -1
        Dim l_dteVue As Date, l_dteVueApres As Date, l_dteFin As Date
        ' The visible date range before printing. Its start is compared again at the end.
        l_frmGantt.Gantt.GetCurrentViewDates(l_dteVue, l_dteFin)

        ' Une impression (arrêtée à son début : aucune imprimante), puis l'aperçu, qui dessine pour
        ' l'aperçu
        AddHandler l_oDocument.BeginPrint, Sub(s, e)
                                               ' Records whether each print run goes to a preview.
                                               ' Runs that are not previews are cancelled in
                                               ' BeginPrint, so no printer is needed.
                                               l_colApercus.Add(l_oDocument.PrintController.IsPreview)
                                               e.Cancel = Not l_colApercus.Last
                                           End Sub
        ' The Gantt print dialog is confirmed with OK. Any other window, the system print dialog,
        ' is accepted through its owner's accept button, reached by reflection.
        f_Repondre(Sub() f_Cliquer("rbtMenu_Imprimer"), Sub(f) If TypeOf f Is frmDialogImpGantt Then f_Cliquer_Bouton(f, "btn_OK") Else f_Membre(Of Button)(f_Membre(Of Object)(f, "owner"), "accept_button").PerformClick())
        ' L'aperçu d'un mois : sa page le tient dans sa largeur (une bande basse), pas la vue de l'écran
        f_Repondre(Sub() f_Cliquer("rbtMenu_Impression_Apercu"),
                   Sub(f)
                       l_colFenetres.Add(f.GetType.Name & ":" & f_Texte(f))
                       If TypeOf f Is frmDialogImpGantt Then
                           ' Sets the preview period to exactly one month after the chosen start
                           ' date.
                           f_Membre(Of Object)(f, "dat_DateFIn").BoxDate = f_Membre(Of Object)(f, "dat_DateDebut").BoxDate.AddMonths(1)
                           f_Cliquer_Bouton(f, "btn_OK")
                       ElseIf TypeOf f Is PrintPreviewDialog Then
                           Using l_oPage As New Bitmap(1100, 850), l_g As Graphics = Graphics.FromImage(l_oPage)
                               ' Calls the protected OnPrintPage with a 1100 by 850 bitmap and a
                               ' margin rectangle starting at (50, 50). This draws one page the
                               ' way the preview would.
                               GetType(Printing.PrintDocument).GetMethod("OnPrintPage", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oDocument, New Object() {New Printing.PrintPageEventArgs(l_g, New Rectangle(50, 50, 1000, 750), New Rectangle(0, 0, 1100, 850), Nothing)})
                               ' A new Bitmap starts fully transparent. An alpha of 0 at (60,
                               ' 250), which is 10 px into the margin box and 200 px below its
                               ' top, means nothing was drawn at that point.
                               l_intSousLaPeriode = l_oPage.GetPixel(60, 250).A
                           End Using
                       End If
                   End Sub)
        Assert.Empty(_colErreurs)
        ' The first window of the preview is the Gantt print dialog, titled for the preview.
        Assert.Equal("frmDialogImpGantt:Aperçu avant impression", l_colFenetres.First)
        Assert.Contains(l_frmGantt.FormStatus.AffichageActif.Enregistrement.LIB_MODE_AFFICHAGE, l_frmGantt.Gantt.BorderArea.BorderBox(NETRONIC.XGantt.VcBorderBoxPosition.vcCenter).Text(1))
        Assert.Equal("PrintPreviewDialog", l_colFenetres(1).Split(":"c)(0))
        ' The time scale start is the same as before printing and previewing.
        Assert.Equal(l_dteDebut, l_frmGantt.Gantt.TimeScaleStart)
        ' La vue revient à son début d'avant l'impression et l'aperçu
        l_frmGantt.Gantt.GetCurrentViewDates(l_dteVueApres, l_dteFin)
        Assert.Equal(l_dteVue, l_dteVueApres)
        ' Distinct keeps the first-seen order, so this checks that the print run came first
        ' (False) and the preview after it (True).
        Assert.Equal(New Boolean() {False, True}, l_colApercus.Distinct)
        Assert.Equal(0, l_intSousLaPeriode)
        ' L'impression qui suit va à l'imprimante, pas à l'aperçu
        Assert.False(l_oDocument.PrintController.IsPreview)
    End Sub

#End Region

#Region "J16 Administration des bases"

    <Fact>
    Public Sub Administrer_Les_Bases_Demande_D_Abord_Le_Serveur()
        ' The database administration menu opens the server selection window before anything else.
        f_Repondre(Sub() f_Cliquer("rbtMenu_Administrer"))
        Assert.Empty(_colErreurs)
        ' Apart from the progress window, no other window may appear.
        Assert.Equal(New String() {"frmAdminSelectionServeur"}, _colFenetres.Where(Function(n) n <> "frmProgression").ToArray)
    End Sub

#End Region

#Region "S14 Type d'un planning DirectPlanning 1.2 (.dpl)"

    ''' <summary>
    ''' Opens a converted old-format planning. The licence refuses it, and the type window disables
    ''' every type; the test then drives that window's Open handler directly.
    ''' </summary>
    <Fact>
    Public Sub Type_D_Un_Planning_Converti()
        Dim l_colMessages As New List(Of String)
        Dim l_oInfo As New claFileInfo
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        Dim l_strMessage As String = String.Empty

        ' A l'ouverture d'un .dpl, la licence refuse le planning avant le choix du type
        _oWin.Argument_Fichier = f_Copie_Demonstration("ancien.dpl")
        f_Repondre(Sub() _frmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande(), Sub(f) l_colMessages.Add(f_Texte(f)))
        Assert.Empty(_colErreurs)
        Assert.False(_frmMain.Planning_Ouvert)
        Assert.DoesNotContain("frmDialogAssistantTypePlanning", _colFenetres)
        Assert.Contains("Votre licence ne vous permet pas de charger ce planning.", l_colMessages)

        ' La fenêtre du choix sur ce planning : la licence y interdit chaque type
        l_oInfo.Est_Fichier = True
        ' The file info is marked as converted before opening, as for an old-format planning.
        l_oInfo.IsConverted = True
        l_oInfo.FilePath = _oWin.Argument_Fichier
        l_oPlanning.Ouvrir(l_oInfo)
        ' Controle_Type_Courant returns the type the planning's data require. The test requires
        ' that this is not Service.
        Dim l_eMinimal As eTypePlanning = l_oPlanning.Controle_Type_Courant(l_strMessage)
        ' Any required type other than Industry maps to the Project button.
        Dim l_strMinimal As String = If(l_eMinimal = eTypePlanning.Industrie, "rdo_Option_Type_Industrie", "rdo_Option_Type_Projet")
        Assert.NotEqual(eTypePlanning.Service, l_eMinimal)
        Using l_frm As New frmDialogAssistantTypePlanning(_oBag, l_oPlanning)
            l_frm.Show()
            For Each l_strOption As String In New String() {"rdo_Option_Type_Industrie", "rdo_Option_Type_Projet", "rdo_Option_Type_Service"}
                Assert.False(f_Membre(Of RadioButton)(l_frm, l_strOption).Enabled)
            Next
            ' With every type disabled, the Open button is disabled as well.
            Assert.False(f_Membre(Of Button)(l_frm, "btnOuvrir").Enabled)

            ' Derrière la licence : Service ne peut pas porter ses données, le type qu'elles
            ' demandent est retenu
            f_Cocher(l_frm, "rdo_Option_Type_Service")
            ' The click handler is invoked through reflection because the button is disabled. With
            ' Service checked the window refuses, and DialogResult stays None.
            GetType(frmDialogAssistantTypePlanning).GetMethod("btnOuvrir_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_frm, New Object() {Nothing, EventArgs.Empty})
            Assert.Equal(DialogResult.None, l_frm.DialogResult)
            f_Cocher(l_frm, l_strMinimal)
            ' With the required type checked, the same handler accepts: DialogResult becomes OK
            ' and the planning takes that type.
            GetType(frmDialogAssistantTypePlanning).GetMethod("btnOuvrir_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_frm, New Object() {Nothing, EventArgs.Empty})
            Assert.Equal(DialogResult.OK, l_frm.DialogResult)
            Assert.Equal(l_eMinimal, l_oPlanning.Type_Planning)
        End Using
    End Sub

#End Region

#Region "S15 Mode d'affichage par défaut à l'ouverture"

    ''' <summary>
    ''' Builds a copy of the planning with a second display mode and no default mode for the
    ''' administrator. Opening that copy must raise the mode choice window, and its answer becomes
    ''' the default.
    ''' </summary>
    <Fact>
    Public Sub Ouvrir_Demande_Le_Mode_D_Affichage_Par_Defaut_Qui_Manque()
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        Dim l_oInfo As New claFileInfo
        Dim l_intMode As Integer
        Dim l_strCopie As String = Path.Combine(_strDossier, "sans-affichage.dpl2")

        ' Une copie du planning où l'administrateur n'a plus de mode d'affichage par défaut
        l_oInfo.Est_Fichier = True
        l_oInfo.FilePath = _oWin.Argument_Fichier
        l_oPlanning.Ouvrir(l_oInfo)
        With l_oPlanning.dsModeAffichage.MODE_AFFICHAGE
            Dim l_oSeconde As dsModeAffichage.MODE_AFFICHAGERow = .NewMODE_AFFICHAGERow
            ' Copies every column of the first mode, then gives the copy ID + 1 and its own label.
            ' It is a valid second row that can be told apart from the first.
            l_oSeconde.ItemArray = .Item(0).ItemArray
            l_oSeconde.ID_MODE_AFFICHAGE = .Item(0).ID_MODE_AFFICHAGE + 1
            l_oSeconde.LIB_MODE_AFFICHAGE = "Seconde vue"
            .AddMODE_AFFICHAGERow(l_oSeconde)
            l_intMode = l_oSeconde.ID_MODE_AFFICHAGE
        End With
        ' Clears the default display mode of user 0, which is what makes the opening ask for one.
        l_oPlanning.dsSysUser.SYS_USER.FindByID_USER(0).SetID_MODE_AFFICHAGE_DEFAUTNull()
        ' Writes the modified planning to a new file, leaving the test's main file untouched.
        l_oPlanning.FichierExport.Sauvegarde(l_strCopie)

        ' A l'ouverture, le choix du mode : le second de la liste
        _oWin.Argument_Fichier = l_strCopie
        f_Repondre(Sub() _frmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande(),
                   Sub(f)
                       If TypeOf f Is frmDialogAssitantSelectionModeAfficheDefaut Then
                           ' Index 1 is the second mode in the list, the one added above.
                           f_Membre(Of Object)(f, "cbo_Affichages").SelectedIndex = 1
                           f_Cliquer_Bouton(f, "btnOuvrir")
                       End If
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDialogAssitantSelectionModeAfficheDefaut", _colFenetres)
        ' The choice is stored as the current user's default, and the Gantt opens with that mode
        ' active.
        Assert.Equal(l_intMode, Planning.Utilisateur_Courant.ClasseGestion.Enregistrement.ID_MODE_AFFICHAGE_DEFAUT)
        Assert.Equal(l_intMode, f_Gantt().FormStatus.AffichageActif.Enregistrement.ID_MODE_AFFICHAGE)
    End Sub

#End Region

#Region "Travaux du système"

    ''' <summary>
    ''' Unloading the licence while a planning has unsaved changes must close it, and the prompt
    ''' must offer no Cancel.
    ''' </summary>
    <Fact>
    Public Sub Session_De_Licence_Arretee_Ferme_Le_Planning_Sans_Permettre_D_Annuler()
        Dim l_colBoutons As New List(Of String)

        Planning.ModeSaisie = eModeSaisie.Modification
        Planning.dsTache.TACHE(0).LIB_TACHE &= " (modifiée)"
        f_Repondre(Sub() _oBag.Licence.Decharger(),
                   Sub(f)
                       ' Keeps the text of every button on the prompt, in control order. The
                       ' assertion below then shows that only Yes and No exist.
                       l_colBoutons.AddRange(f.Controls.OfType(Of Button).Select(Function(b) b.Text))
                       f_Repondre_Message(f, "No")
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Equal(New String() {"Yes", "No"}, l_colBoutons.ToArray)
        Assert.False(_frmMain.Planning_Ouvert)
        Assert.Empty(_frmMain.MdiChildren)
    End Sub

    <Fact>
    Public Sub Recherche_Des_Mises_A_Jour_Au_Demarrage_Sans_Reseau()
        Dim l_oRecherche As Task(Of Boolean)

        ' Option de recherche automatique : la configuration du démarrage lance la recherche,
        ' qui attend dix secondes puis ne trouve pas le site (aucune mise à jour signalée)
        _oBag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.AutoCheckUpdate, True)
        _frmMain.Formulaire_Configurer()
        l_oRecherche = f_Membre(Of Task(Of Boolean))(_frmMain, "_trhMAJ")
        Assert.NotNull(l_oRecherche)
        ' The task is still running right after configuration, so the check runs in the
        ' background.
        Assert.False(l_oRecherche.IsCompleted)
        ' Waits up to sixty seconds. Wait returns False on timeout, which would fail here.
        Assert.True(l_oRecherche.Wait(TimeSpan.FromSeconds(60)))
        ' A Result of False means no update was reported.
        Assert.False(l_oRecherche.Result)
        Assert.True(_oBag.Licence.RechercheMAJActivee)
    End Sub

    <Fact>
    Public Sub Mise_En_Veille_Suspend_Le_Traitement_De_Fond()
        ' The form's background processing object is taken by reflection, so its Systeme_Suspendu
        ' flag can be read.
        Dim l_oTraitement As claTraitement = f_Membre(Of claTraitement)(_frmMain, "_claTraitement")
        ' WndProc is protected, so it is invoked through reflection with messages built directly.
        Dim l_oWndProc As MethodInfo = GetType(frmMain).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)

        ' WM_POWERBROADCAST : mise en veille (4), reprise (7)
        l_oWndProc.Invoke(_frmMain, New Object() {System.Windows.Forms.Message.Create(_frmMain.Handle, &H218, New IntPtr(4), IntPtr.Zero)})
        ' Suspend sets the flag and resume clears it, so the background work stays paused only
        ' between the two messages.
        Assert.True(l_oTraitement.Systeme_Suspendu)
        l_oWndProc.Invoke(_frmMain, New Object() {System.Windows.Forms.Message.Create(_frmMain.Handle, &H218, New IntPtr(7), IntPtr.Zero)})
        Assert.False(l_oTraitement.Systeme_Suspendu)

        ' Sauvegarde automatique d'un planning en base (FilePath porte le nom de la base), une
        ' heure passée, sur un profil neuf (sous Mono, les données d'application suivent
        ' XDG_CONFIG_HOME : ici le dossier du test, sans dossier de sauvegarde)
        Dim l_strConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        ' The real path is kept so the Finally block can restore it. That block also restores the
        ' original configuration folder variable.
        Dim l_strFichier As String = Planning.FileInfo.FilePath
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _strDossier)
        Try
            ' A database name instead of a file path makes the planning count as a database
            ' planning, the case that the automatic save handles.
            Planning.FileInfo.FilePath = "atelier_directplanning"
            Planning.ModeSaisie = eModeSaisie.Planification
            For Each l_oChamp As FieldInfo In GetType(claTraitement).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                ' The method's Static variable _dteBackup is held in fields whose names end with
                ' this suffix. Setting it to two hours ago makes an hour look already past.
                If l_oChamp.Name.EndsWith("$_dteBackup") Then l_oChamp.SetValue(l_oTraitement, Now.AddHours(-2))
                ' Setting State to 1 marks the Static variable as already initialised. Without it,
                ' the method would reset _dteBackup on its next call and drop the value set above.
                If l_oChamp.Name.EndsWith("$_dteBackup$Init") Then l_oChamp.SetValue(l_oTraitement, New CompilerServices.StaticLocalInitFlag With {.State = 1})
            Next
            ' Runs the clean-up step of the background processing once. With the backup time more
            ' than an hour old, it writes an automatic save.
            f_Repondre(Sub() GetType(claTraitement).GetMethod("f_ProcessusTraitement_Epurations", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oTraitement, Nothing))
            ' Puis le bouton de la page "Copies de sauvegarde" de la configuration, qui ouvre son dossier
            f_Repondre(Sub() f_Cliquer("rbtConfiguration_Generale"),
                       Sub(p_oForm)
                           If TypeOf p_oForm Is frmConfigGenerale Then
                               Dim l_oMenu As ctlMenuListe = f_Membre(Of ctlMenuListe)(p_oForm, "_oMenuListe")
                               ' Finds the page by its label. FindIndex returns -1 if the label is
                               ' missing, and the indexing below would then throw.
                               Dim l_intRubrique As Integer = l_oMenu.ListeElement.FindIndex(Function(m) m.Text = "Copies de sauvegarde")
                               ' Clicking the page's label shows that page. Its button is found in
                               ' the settings controls dictionary under the same index.
                               f_Declencher(f_Membre(Of List(Of Label))(l_oMenu, "_lstLibelles")(l_intRubrique), "OnClick")
                               f_Membre(Of Button)(f_Membre(Of SortedDictionary(Of Integer, ctlConfigBase))(p_oForm, "_olstConfigControles")(l_intRubrique), "btn_Automatique").PerformClick()
                               ' The settings window is closed with Cancel, so no setting changes.
                               f_Membre(Of Button)(p_oForm, "btn_Annuler").PerformClick()
                           End If
                       End Sub)
            ' Un seul dossier de sauvegarde locale : la sauvegarde automatique est dans celui du bouton
            Assert.Equal({Path.Combine(_strDossier, "Fabrikam Labs")}, Directory.GetDirectories(_strDossier))
            ' That folder's backup subfolder holds exactly one *.autosave.dpl2 file.
            Assert.Single(Directory.GetFiles(Path.Combine(_strDossier, "Fabrikam Labs", "DirectPlanning 2", "backup"), "*.autosave.dpl2"))
            ' No message box was shown at any point.
            Assert.DoesNotContain("MessageBoxForm", _colFenetres)
        Finally
            Planning.FileInfo.FilePath = l_strFichier
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", l_strConfig)
        End Try
    End Sub

    <Fact>
    Public Sub Rapport_D_Erreur_Joint_La_Sauvegarde_Du_Planning_Au_Message()
        ' Sent mail is expected as .eml files in a folder under the temporary directory.
        Dim l_strBoite As String = Path.Combine(Path.GetTempPath(), "CalreVo.Mail")
        ' Files already present are remembered, so the message sent by this test can be found as
        ' the single new one.
        Dim l_colAvant As New HashSet(Of String)(If(Directory.Exists(l_strBoite), Directory.GetFiles(l_strBoite, "*.eml"), New String() {}))
        ' The error backup of the planning is written first. It must reopen with the same task
        ' count before it is attached.
        Dim l_strSauvegarde As String = Planning.Enregistrer_BackupErreur()

        ' La sauvegarde du planning se relit
        Dim l_oSauvegarde As New ClaAppPlanning(_oBag)
        Dim l_oInfo As New claFileInfo
        l_oInfo.Est_Fichier = True
        l_oInfo.FilePath = l_strSauvegarde
        Assert.True(l_oSauvegarde.Ouvrir(l_oInfo))
        Assert.Equal(f_Nb_Taches(Planning), f_Nb_Taches(l_oSauvegarde))

        ' Le rapport d'erreur, comme le gestionnaire d'erreurs de claWinMain le montre, envoyé
        Dim l_frmErreur As New frmErreur(_oBag)
        l_frmErreur.AppName = "DirectPlanning 2"
        l_frmErreur.SupportEmail = "support@vendor.example"
        ' The error window is configured with a test exception, and the backup file is added as an
        ' attachment.
        l_frmErreur.Formulaire_Configurer(New InvalidOperationException("Panne de test"))
        l_frmErreur.AddFile(l_strSauvegarde)
        f_Repondre(Sub() l_frmErreur.ShowDialog(),
                   Sub(f)
                       If TypeOf f Is frmErreur Then
                           ' The error window and then the message preview are both sent with
                           ' their Send buttons.
                           f_Cliquer_Bouton(f, "btn_Envoyer")
                       ElseIf f.GetType.Name = "frmApercuMessage" Then
                           f_Cliquer_Bouton(f, "btn_Envoyer")
                       End If
                   End Sub)
        l_frmErreur.Dispose()
        Assert.Empty(_colErreurs)

        ' Single throws unless exactly one new message appeared.
        Dim l_strMessage As String = Directory.GetFiles(l_strBoite, "*.eml").Single(Function(m) Not l_colAvant.Contains(m))
        Dim l_strTexte As String = File.ReadAllText(l_strMessage)
        Assert.Contains("To: support@vendor.example", l_strTexte)
        Assert.Contains("Subject: Anomalie DirectPlanning 2", l_strTexte)
        ' Attachments go in a folder named after the message file without its extension. The
        ' header lists the backup's path in that folder.
        Assert.Contains("X-Attachment: " & Path.Combine(Path.ChangeExtension(l_strMessage, Nothing), Path.GetFileName(l_strSauvegarde)), l_strTexte)
        Assert.True(File.Exists(Path.Combine(Path.ChangeExtension(l_strMessage, Nothing), Path.GetFileName(l_strSauvegarde))))
        ' The same folder holds a text file with the error details, which include the exception's
        ' message.
        Assert.True(File.ReadAllText(Path.Combine(Path.ChangeExtension(l_strMessage, Nothing), "DirectPlanning 2.error.email.txt")).Contains("Panne de test"))
    End Sub

#End Region

#Region "J01 Fin de l'assistant de création"

    ''' <summary>
    ''' Pressing Enter on the creation wizard's last step, with focus on the closing button, must
    ''' finish the creation.
    ''' </summary>
    <Fact>
    Public Sub Entree_Sur_La_Derniere_Etape_De_L_Assistant_De_Creation()
        Dim l_frm As frmDialogAssistantCreation = Nothing

        ' Un planning vierge créé par l'assistant, puis la touche Entrée, le focus sur Terminer
        f_Avec_Dossier_Programme("DataInitServer",
            Sub() f_Repondre(Sub()
                                 l_frm = New frmDialogAssistantCreation(_oBag)
                                 l_frm.Show()
                                 ' The two first Next clicks keep the defaults: the preselected
                                 ' type, then the template step.
                                 f_Cliquer_Bouton(l_frm, "btnSuivant")
                                 f_Cliquer_Bouton(l_frm, "btnSuivant")
                                 f_Membre(Of Object)(l_frm, "txt_Nom_Planning").BoxText = "Planning vierge"
                                 f_Cliquer_Bouton(l_frm, "btnSuivant")
                                 f_Membre(Of Object)(l_frm, "txt_Definir_Pwd").BoxText = "secret"
                                 f_Membre(Of Object)(l_frm, "txt_Confirmer_Pwd").BoxText = "secret"
                                 f_Cliquer_Bouton(l_frm, "btnSuivant")
                                 l_frm.ActiveControl = f_Membre(Of Button)(l_frm, "btnAnnuler")
                                 ' OnKeyDown is invoked on the form through reflection with an
                                 ' Enter key event. The focus was placed on the closing button
                                 ' just before.
                                 GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_frm, New Object() {New KeyEventArgs(Keys.Enter)})
                                 ' La création terminée s'annonce dans le titre de l'étape
                                 Assert.Equal("Création terminée avec succès", f_Membre(Of Label)(l_frm, "lbl_Titre_Etape").Text)
                                 ' After the title check, the closing button ends the wizard with
                                 ' DialogResult OK and a created planning.
                                 f_Cliquer_Bouton(l_frm, "btnAnnuler")
                             End Sub))

        Assert.Empty(_colErreurs)
        Assert.Equal(DialogResult.OK, l_frm.DialogResult)
        Assert.NotNull(l_frm.Planning)
    End Sub

#End Region

End Class
