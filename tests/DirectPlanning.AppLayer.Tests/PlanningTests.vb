Imports System.IO
Imports Xunit
Imports CalreVo.Kernel
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.SysRegistre

''' <summary>
''' Planning en mémoire et fichiers : un planning créé par Nouveau et Creation_Enregistrements_Base,
''' exporté par claFichierDP, se relit à l'identique ; un fichier qui n'est pas un planning est
''' refusé ; l'historique défait et refait les changements.
''' </summary>
Public Class PlanningTests
    Inherits SacTests

    ' Planning vierge de type Projet : nom "Atelier", deux tâches liées.
    Private Function f_Planning() As ClaAppPlanning
        ' A Projet planning is used so the reopened file can be checked against that type.
        Dim l_oPlanning As ClaAppPlanning = f_Nouveau_Planning(eTypePlanning.Projet)
        ' The title stored in the registry is what the reopened planning exposes as
        ' FileInfo.Nom_Courant.
        l_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Titre, "Atelier")
        With l_oPlanning.dsTache.TACHE
            Dim l_oTache As dsTache.TACHERow = .NewTACHERow
            ' The date literal is in month/day order, so task 1 starts on 2 March 2026 at 8:00
            ' with 120 planned minutes. Task 2 has only an ID and a label.
            l_oTache.ID_TACHE = 1 : l_oTache.LIB_TACHE = "Découpe" : l_oTache.DATE_DEBUT_TACHE = #3/2/2026 8:00:00 AM# : l_oTache.DUREE_TACHE_PLANIFIEE = 120
            .AddTACHERow(l_oTache)
            l_oTache = .NewTACHERow
            l_oTache.ID_TACHE = 2 : l_oTache.LIB_TACHE = "Pliage"
            .AddTACHERow(l_oTache)
        End With
        ' Finish-to-start link from task 1 to task 2 with a duration of 30; it is looked up by
        ' these three key values after reopening.
        l_oPlanning.dsLien.LIEN.AddLIENRow(1, 2, eTypeLien.FIN_DEBUT, 30)
        Return l_oPlanning
    End Function

    Private Function f_Exporter(ByVal p_oPlanning As ClaAppPlanning, ByVal p_strNom As String) As String
        Dim l_strFichier As String = Path.Combine(_strDossier, p_strNom)
        Dim l_oFichier As New claFichierDP(p_oPlanning)
        ' Type_Fichier holds the enum's number as text, which is read back as "2" after export.
        l_oFichier.Type_Fichier = CInt(eTypeFichier.Export).ToString
        l_oFichier.Titre_Document = "Atelier"
        l_oFichier.Version_Base = claGlobalInfo.VersionBase
        ' The creation date is plain text and comes back unchanged.
        l_oFichier.Date_Creation_Fichier = "02/03/2026 08:00"
        Assert.True(l_oFichier.Sauvegarde(l_strFichier), l_oFichier.Message_Erreur)
        Return l_strFichier
    End Function

    Private Function f_Ouvrir(ByVal p_strFichier As String) As ClaAppPlanning
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        Dim l_oInfo As New claFileInfo
        l_oInfo.FilePath = p_strFichier
        ' Est_Fichier makes Ouvrir read from FilePath.
        l_oInfo.Est_Fichier = True
        Assert.True(l_oPlanning.Ouvrir(l_oInfo))
        Return l_oPlanning
    End Function

    <Fact>
    Public Sub Un_dpl2_ecrit_par_claFichierDP_se_relit_avec_le_meme_entete_et_les_memes_lignes()
        Dim l_oSource As ClaAppPlanning = f_Planning()
        Dim l_oRelu As ClaAppPlanning = f_Ouvrir(f_Exporter(l_oSource, "atelier.dpl2"))

        Assert.Equal("2", l_oRelu.FichierExport.Type_Fichier)
        Assert.Equal("Atelier", l_oRelu.FichierExport.Titre_Document)
        Assert.Equal("02/03/2026 08:00", l_oRelu.FichierExport.Date_Creation_Fichier)
        Assert.False(l_oRelu.Est_Modele)
        Assert.Equal(eTypePlanning.Projet, l_oRelu.Type_Planning)
        Assert.Equal("Atelier", l_oRelu.FileInfo.Nom_Courant)
        ' Un fichier s'ouvre en consultation, sans modification en attente
        Assert.Equal(eModeSaisie.LectureSeule, l_oRelu.ModeSaisie)
        ' The reopened planning must be read-only and have no pending changes.
        Assert.False(l_oRelu.HasChanges)

        For Each l_oPropriete As Reflection.PropertyInfo In GetType(ClaAppPlanning).GetProperties
            ' Only properties whose direct base type is DataSet are compared, which means the
            ' typed datasets.
            If l_oPropriete.PropertyType.BaseType IsNot GetType(DataSet) Then Continue For
            Dim l_oAvant As DataSet = CType(l_oPropriete.GetValue(l_oSource, Nothing), DataSet)
            Dim l_oApres As DataSet = CType(l_oPropriete.GetValue(l_oRelu, Nothing), DataSet)
            For Each l_oTable As DataTable In l_oAvant.Tables
                ' Tables are matched by name, and the assertion text names the property and table
                ' that differ.
                Assert.True(l_oTable.Rows.Count = l_oApres.Tables(l_oTable.TableName).Rows.Count, l_oPropriete.Name & "." & l_oTable.TableName)
            Next
        Next
        Dim l_oTache As dsTache.TACHERow = l_oRelu.dsTache.TACHE.FindByID_TACHE(1)
        Assert.Equal("Découpe", l_oTache.LIB_TACHE)
        Assert.Equal(#3/2/2026 8:00:00 AM#, l_oTache.DATE_DEBUT_TACHE)
        Assert.Equal(30, l_oRelu.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(1, 2, eTypeLien.FIN_DEBUT).DUREE_LIEN)
        ' L'administrateur du planning vierge est l'utilisateur courant du fichier ouvert sans connexion
        Assert.Equal(0, l_oRelu.Utilisateur_Courant.Identifiant)
    End Sub

    <Fact>
    Public Sub Un_fichier_qui_n_est_pas_un_planning_est_refuse_et_le_planning_reste_ferme()
        Dim l_strFichier As String = Path.Combine(_strDossier, "notes.dpl2")
        ' The file is well-formed XML but is not a planning.
        File.WriteAllText(l_strFichier, "<liste><course>pain</course></liste>")
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        Dim l_oInfo As New claFileInfo
        l_oInfo.FilePath = l_strFichier
        l_oInfo.Est_Fichier = True

        ' Ouvrir throws claException and also leaves a negative return code, an error text and a
        ' closed planning.
        Assert.Throws(Of claException)(Function() l_oPlanning.Ouvrir(l_oInfo))
        Assert.True(l_oPlanning.CodeRetourOuverture < 0)
        Assert.Contains("n'est pas un planning", l_oPlanning.DerniereErreur)
        Assert.False(l_oPlanning.Est_Ouvert)

        ' Un fichier texte quelconque (XML illisible) aussi
        File.WriteAllText(l_strFichier, "pas du XML")
        ' Unreadable XML throws as well, and no task is loaded.
        Assert.Throws(Of claException)(Function() l_oPlanning.Ouvrir(l_oInfo))
        Assert.Equal(0, l_oPlanning.dsTache.TACHE.Rows.Count)
    End Sub

    <Fact>
    Public Sub Un_modele_charge_dans_un_nouveau_planning_garde_l_administrateur_saisi_et_devient_a_enregistrer()
        Dim l_oModele As ClaAppPlanning = f_Planning()
        Dim l_oFichier As New claFichierDP(l_oModele)
        ' The source is saved as a model rather than an export.
        l_oFichier.Type_Fichier = CInt(eTypeFichier.Modele).ToString
        Dim l_strModele As String = Path.Combine(_strDossier, "atelier.mdpl2")
        Assert.True(l_oFichier.Sauvegarde(l_strModele))

        ' Comme l'assistant de création : nouveau planning, mot de passe de l'administrateur, modèle
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        ' The administrator with ID 0 is added before Chargement, as the creation wizard does, so
        ' the model must not overwrite that password.
        l_oPlanning.Nouveau(eTypePlanning.Service)
        Dim l_oAdmin As dsSysUser.SYS_USERRow = l_oPlanning.dsSysUser.SYS_USER.NewSYS_USERRow
        l_oAdmin.ID_USER = 0 : l_oAdmin.LOGIN = "admin" : l_oAdmin.PASSWORD = "secret"
        l_oPlanning.dsSysUser.SYS_USER.AddSYS_USERRow(l_oAdmin)
        l_oFichier = New claFichierDP(l_oPlanning)
        Assert.True(l_oFichier.Chargement(l_strModele))
        ' Recopie_Datasets follows Chargement. Rows then arrive as Added, so the planning has
        ' changes to save.
        l_oPlanning.Recopie_Datasets()

        Assert.Equal(CInt(eTypeFichier.Modele).ToString, l_oFichier.Type_Fichier)
        Assert.Equal("secret", l_oPlanning.dsSysUser.SYS_USER.FindByID_USER(0).PASSWORD)
        ' The planning keeps the Service type given to Nouveau and does not take the Projet type
        ' of the model.
        Assert.Equal(eTypePlanning.Service, l_oPlanning.Type_Planning)
        Assert.Equal(2, l_oPlanning.dsTache.TACHE.Rows.Count)
        Assert.Equal(DataRowState.Added, l_oPlanning.dsTache.TACHE.FindByID_TACHE(1).RowState)
        Assert.True(l_oPlanning.HasChanges)
    End Sub

    <Fact>
    Public Sub Les_modeles_et_plannings_de_demonstration_livres_s_ouvrent_avec_leur_type()
        ' The path climbs five folders from the test assembly to reach the application sources, so
        ' it depends on the build output layout.
        Dim l_strProgramme As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(PlanningTests).Assembly.Location), "..", "..", "..", "..", "..", "DirectPlanning.WinLayer", "src"))
        Dim l_colFichiers As New List(Of String)(Directory.GetFiles(Path.Combine(l_strProgramme, "DataInitServer", "Model"), "*.mdpl2", SearchOption.AllDirectories))
        For Each l_strDossier As String In {"Exemples en Francais", "Examples in English"}
            l_colFichiers.AddRange(Directory.GetFiles(Path.Combine(l_strProgramme, l_strDossier), "*.dpl2", SearchOption.AllDirectories))
        Next
        ' Exactly 12 files are expected; adding or removing one changes this count.
        Assert.Equal(12, l_colFichiers.Count)
        For Each l_strFichier As String In l_colFichiers
            Dim l_oPlanning As ClaAppPlanning = f_Ouvrir(l_strFichier)
            Dim l_strType As String = Path.GetFileName(Path.GetDirectoryName(l_strFichier))
            ' The parent folder name gives the type by its position in this array, so "industrie"
            ' maps to 1. A name not in the array gives -1 and fails.
            Assert.Equal(Array.IndexOf({"", "industrie", "projet", "service"}, l_strType), CInt(l_oPlanning.Type_Planning))
            Assert.Equal(l_strFichier.EndsWith(".mdpl2"), l_oPlanning.Est_Modele)
            ' A file is a demonstration planning exactly when it is not a model.
            Assert.Equal(Not l_oPlanning.Est_Modele, l_oPlanning.Planning_Demonstration)
            Assert.True(l_oPlanning.dsTache.TACHE.Rows.Count > 0, l_strFichier)
        Next
    End Sub

    <Fact>
    Public Sub Defaire_remet_les_lignes_comme_avant_et_refaire_reapplique_le_changement()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        ' Memory is initialised before the history is used.
        l_oPlanning.Initialisation_Memoire()
        Dim l_oTache As dsTache.TACHERow = l_oPlanning.dsTache.TACHE.FindByID_TACHE(1)
        Dim l_oLien As dsLien.LIENRow = l_oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(1, 2, eTypeLien.FIN_DEBUT)

        ' Un groupe : la tâche 1 renommée, la tâche 2 et son lien supprimés
        l_oPlanning.Historique.Ajouter_Groupe("Modification", eTypeGroupeHistorique.Standard, eTypeActionGroupeHistorique.Aucune, #3/1/2026#, New List(Of Integer)({1}))
        ' Each element is initialised before its row changes, so it records the prior state: the
        ' task before the rename, and the link and task 2 before their deletion.
        Dim l_oElement As New claAppHistorique
        l_oElement.Initialiser(eTypeActionModification.Modification, eTypeElementModification.Tache, l_oTache)
        l_oPlanning.Historique.Ajouter_Element(l_oElement)
        l_oTache.LIB_TACHE = "Découpe laser"
        l_oElement = New claAppHistorique
        l_oElement.Initialiser(eTypeActionModification.Suppression, eTypeElementModification.Lien, l_oLien)
        l_oPlanning.Historique.Ajouter_Element(l_oElement)
        ' The link is deleted before task 2, the task it points at.
        l_oLien.Delete()
        l_oElement = New claAppHistorique
        l_oElement.Initialiser(eTypeActionModification.Suppression, eTypeElementModification.Tache, l_oPlanning.dsTache.TACHE.FindByID_TACHE(2))
        l_oPlanning.Historique.Ajouter_Element(l_oElement)
        l_oPlanning.dsTache.TACHE.FindByID_TACHE(2).Delete()
        ' The date and selection passed here describe the state after the group; the ones given to
        ' Ajouter_Groupe describe the state before it, and each is restored by Refaire and Defaire
        ' respectively.
        l_oPlanning.Historique.Valider_Groupe(#3/9/2026#, New List(Of Integer)({2}))

        Assert.True(l_oPlanning.Historique.Defaire_Possible)
        Assert.Equal("Modification", l_oPlanning.Historique.Designation_Defaire)
        ' Undo restores the rename and both deletions in a single step.
        l_oPlanning.Historique.Defaire(_oBag)

        Assert.Equal("Découpe", l_oPlanning.dsTache.TACHE.FindByID_TACHE(1).LIB_TACHE)
        Assert.Equal("Pliage", l_oPlanning.dsTache.TACHE.FindByID_TACHE(2).LIB_TACHE)
        Assert.Equal(30, l_oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(1, 2, eTypeLien.FIN_DEBUT).DUREE_LIEN)
        Assert.Equal(#3/1/2026#, l_oPlanning.Historique.DateDebutGauche)
        Assert.Equal(New List(Of Integer)({1}), l_oPlanning.Historique.TacheSelectionnee)
        ' The current group lists tasks 1 and 2 as modified.
        Assert.Equal(2, l_oPlanning.Historique.Groupe_Courant.TacheModifiees.Count)
        Assert.True(l_oPlanning.Historique.Refaire_Possible)

        l_oPlanning.Historique.Refaire(_oBag)

        Assert.Equal("Découpe laser", l_oPlanning.dsTache.TACHE.FindByID_TACHE(1).LIB_TACHE)
        Assert.Null(l_oPlanning.dsTache.TACHE.FindByID_TACHE(2))
        ' Redo deletes the link again along with task 2.
        Assert.Null(l_oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(1, 2, eTypeLien.FIN_DEBUT))
        Assert.Equal(#3/9/2026#, l_oPlanning.Historique.DateDebutGauche)
        ' After the only undone group is redone, there is nothing left to redo.
        Assert.False(l_oPlanning.Historique.Refaire_Possible)
    End Sub

    <Fact>
    Public Sub Defaire_une_creation_la_retire_et_annuler_un_groupe_ouvert_defait_ce_qu_il_contient()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        l_oPlanning.Historique.Ajouter_Groupe("Ajout d'une tache")
        Dim l_oTache As dsTache.TACHERow = l_oPlanning.dsTache.TACHE.NewTACHERow
        l_oTache.ID_TACHE = 3 : l_oTache.LIB_TACHE = "Soudure"
        l_oPlanning.dsTache.TACHE.AddTACHERow(l_oTache)
        Dim l_oElement As New claAppHistorique
        ' A creation is recorded after the row is added, unlike modifications and deletions.
        l_oElement.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Tache, l_oTache)
        l_oPlanning.Historique.Ajouter_Element(l_oElement)
        l_oPlanning.Historique.Valider_Groupe()

        ' Undoing a creation removes the row entirely, and redo brings it back with its label.
        l_oPlanning.Historique.Defaire(_oBag)
        Assert.Null(l_oPlanning.dsTache.TACHE.FindByID_TACHE(3))
        l_oPlanning.Historique.Refaire(_oBag)
        Assert.Equal("Soudure", l_oPlanning.dsTache.TACHE.FindByID_TACHE(3).LIB_TACHE)

        ' Groupe abandonné : le changement noté est défait et rien ne s'ajoute à l'historique
        l_oPlanning.Historique.Ajouter_Groupe("Renommer")
        l_oElement = New claAppHistorique
        l_oElement.Initialiser(eTypeActionModification.Modification, eTypeElementModification.Tache, l_oPlanning.dsTache.TACHE.FindByID_TACHE(3))
        l_oPlanning.Historique.Ajouter_Element(l_oElement)
        l_oPlanning.dsTache.TACHE.FindByID_TACHE(3).LIB_TACHE = "Brasure"
        ' Abandoning the open group undoes the rename and pushes nothing, so the next undo is
        ' still the earlier creation.
        l_oPlanning.Historique.Annuler_Groupe()
        Assert.Equal("Soudure", l_oPlanning.dsTache.TACHE.FindByID_TACHE(3).LIB_TACHE)
        Assert.Equal("Ajout d'une tache", l_oPlanning.Historique.Designation_Defaire)
    End Sub

End Class
