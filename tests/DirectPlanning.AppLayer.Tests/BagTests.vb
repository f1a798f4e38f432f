Imports System.IO
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer

''' <summary>
''' Services du sac et utilisateurs : rôles et niveaux d'accès, documents récents enregistrés
''' dans le fichier de l'utilisateur, licence qui refuse tout.
''' </summary>
Public Class BagTests
    Inherits SacTests

    ''' <summary>
    ''' Builds an entry marked as a plain file, with only its path set. The recent-document calls
    ''' below match file entries by that path, so a fresh instance can stand for one already stored.
    ''' </summary>
    Private Function f_Fichier(ByVal p_strChemin As String) As claFileInfo
        Dim l_oInfo As New claFileInfo
        l_oInfo.FilePath = p_strChemin
        l_oInfo.Est_Fichier = True
        Return l_oInfo
    End Function

    <Fact>
    Public Sub Les_roles_et_niveaux_d_acces_suivent_la_ligne_SYS_USER_de_l_utilisateur_courant()
        Dim l_oPlanning As ClaAppPlanning = f_Nouveau_Planning()
        ' Display mode 2 is the only mode added here. The authorised-mode list checked for the
        ' user later is expected to be exactly {2}.
        Dim l_oMode As dsModeAffichage.MODE_AFFICHAGERow = l_oPlanning.dsModeAffichage.MODE_AFFICHAGE.NewMODE_AFFICHAGERow
        l_oMode.ID_MODE_AFFICHAGE = 2 : l_oMode.LIB_MODE_AFFICHAGE = "Charge" : l_oMode.FLAG_ACTIF = True
        l_oPlanning.dsModeAffichage.MODE_AFFICHAGE.AddMODE_AFFICHAGERow(l_oMode)
        Dim l_oUser As dsSysUser.SYS_USERRow = l_oPlanning.dsSysUser.SYS_USER.NewSYS_USERRow
        l_oUser.ID_USER = 5 : l_oUser.LOGIN = "Durand" : l_oUser.FLAG_ACTIF = True
        ' This level is read back as Niveau_Acces 2. The checks below expect it to pass the
        ' Consultation test and fail the Modification test.
        l_oUser.NIVEAU_ACCES_PLANNING = eNiveauAccesUtilisateur.Modification_Restreinte
        ' PRIVILEGES is a set of flags combined with Or, so one user row can hold several roles at
        ' once.
        l_oUser.PRIVILEGES = ePrivilegesUtilisateur.Calendriers Or ePrivilegesUtilisateur.Personnalisations
        l_oPlanning.dsSysUser.SYS_USER.AddSYS_USERRow(l_oUser)
        ' Forbids the default display mode for this user row. After it is excluded, only mode 2
        ' remains in the user's authorised list.
        l_oPlanning.dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDIT.AddSYS_USER_MODE_AFFICHAGE_INTERDITRow(l_oUser, eTypeDefaultModeAffichage.eAffichageDefaut)

        ' Connexion sans identifiant : l'administrateur
        l_oPlanning.Initialisation_Memoire()
        ' With no login set in the bag, Initialisation_Memoire yields identifier 0. That user
        ' passes the system-administrator level and holds the administrator role.
        Assert.Equal(0, l_oPlanning.Utilisateur_Courant.Identifiant)
        Assert.True(l_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.AdministrateurSysteme))
        Assert.True(l_oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Administrateur))
        Assert.False(l_oPlanning.Acces_Restreint)

        ' Connexion de Durand (casse ignorée) : modification restreinte, deux rôles sur cinq
        _oBag.LoginUser = "DURAND"
        ' The login is given in upper case while the row holds mixed case, and user 5 is still
        ' found, so matching ignores case. The current user is only re-read when
        ' Initialisation_Memoire runs again, so it must follow the login change.
        l_oPlanning.Initialisation_Memoire()
        With l_oPlanning.Utilisateur_Courant
            Assert.Equal(5, .Identifiant)
            Assert.Equal(2, .Niveau_Acces)
            Assert.True(.Test_Niveau_Acces(eNiveauAccesUtilisateur.Consultation))
            Assert.False(.Test_Niveau_Acces(eNiveauAccesUtilisateur.Modification))
            Assert.True(.Test_Role(ePrivilegesUtilisateur.GestionCalendrier))
            Assert.False(.Test_Role(ePrivilegesUtilisateur.Administrateur))
            Assert.True(.Test_Acces_Restreint)
            ' The IDs are projected to an array so that the mode rows are compared by value.
            Assert.Equal(New Integer() {2}, .GetListeModeAffichageAuthorises.Select(Function(m) m.ID_MODE_AFFICHAGE).ToArray)
        End With
        ' The planning-level flag is expected to follow the restriction of the current user.
        Assert.True(l_oPlanning.Acces_Restreint)

        ' Un utilisateur désactivé ne se connecte plus ; l'administrateur ne peut pas être désactivé
        Dim l_oGestion As New claAppGestionUtilisateur(_oBag, l_oPlanning)
        l_oGestion.Active_Evenement_Message = False
        ' Charger, Supprimer, then Enregistrer, in that order: the user must be loaded before it
        ' can be removed, and the removal only counts once it is saved.
        Assert.True(l_oGestion.Charger(5))
        Assert.True(l_oGestion.Supprimer())
        Assert.True(l_oGestion.Enregistrer())
        ' LoginUser is still the same upper-case login, but the deactivated row no longer
        ' connects, so the current user falls back to identifier 0.
        l_oPlanning.Initialisation_Memoire()
        Assert.Equal(0, l_oPlanning.Utilisateur_Courant.Identifiant)
        Assert.True(l_oGestion.Charger(0))
        ' Removing user 0, the administrator, is refused with False.
        Assert.False(l_oGestion.Supprimer())
    End Sub

    <Fact>
    Public Sub Les_documents_recents_sont_uniques_le_dernier_en_tete_et_relus_au_demarrage()
        ' The settings file lives in the per-test folder. A second instance built on the same path
        ' then reads back exactly what Save wrote.
        Dim l_strReglages As String = Path.Combine(_strDossier, "reglages.xml")
        Dim l_oReglages As New claUserGlobalSettings(l_strReglages)
        Dim l_oBase As New claFileInfo
        ' A database entry is identified by host and database name and carries a display name.
        ' Est_Fichier is left unset, and it reads back False after a reload.
        l_oBase.HostName = "SRV\SQLEXPRESS_VSW" : l_oBase.FilePath = "directplanning3" : l_oBase.Nom_Courant = "Atelier"

        l_oReglages.AddDocRecent(f_Fichier("/plannings/a.dpl2"))
        l_oReglages.AddDocRecent(l_oBase)
        l_oReglages.AddDocRecent(f_Fichier("/plannings/b.dpl2"))
        ' This path differs from the first entry only in case. It replaces that entry and moves to
        ' the head instead of adding a duplicate.
        l_oReglages.AddDocRecent(f_Fichier("/PLANNINGS/A.DPL2"))

        ' DocsRecents holds file entries only, newest first. The database entry is absent from it.
        Assert.Equal(New String() {"/PLANNINGS/A.DPL2", "/plannings/b.dpl2"}, l_oReglages.DocsRecents.Select(Function(x) x.FilePath).ToArray)
        ' NbBasesRecentes counts every entry after duplicates are merged: the two files plus the
        ' database, 2 + 1 = 3.
        Assert.Equal(3, l_oReglages.NbBasesRecentes)
        Assert.Equal("/PLANNINGS/A.DPL2", l_oReglages.Dernier_Document_Ouvert.FilePath)

        ' These values are read back below under Derniere_Recherche_Fichier_Planning and
        ' AutoCheckUpdate. Each pair of enum members is therefore expected to address the same
        ' stored setting.
        l_oReglages.Set_Valeur(eUserGlobalSettings.Last_Paths, "/plannings")
        l_oReglages.Set_Valeur(eUserGlobalSettings.RechercherMAJ, True)
        ' Save must come before the second instance reads the file. Nothing set above is persisted
        ' otherwise.
        l_oReglages.Save()

        Dim l_oRelu As New claUserGlobalSettings(l_strReglages)
        ' Looking up a new instance with the same host and path returns the stored entry, with its
        ' display name restored.
        Dim l_oTrouve As claFileInfo = l_oRelu.FindDocRecent(l_oBase)
        Assert.Equal("Atelier", l_oTrouve.Nom_Courant)
        Assert.False(l_oTrouve.Est_Fichier)
        Assert.Equal("/plannings", l_oRelu.Get_Valeur(eUserGlobalSettings.Derniere_Recherche_Fichier_Planning))
        Assert.Equal(True, l_oRelu.Get_Valeur(eUserGlobalSettings.AutoCheckUpdate))
        ' Réglage jamais fixé : sa valeur par défaut
        Assert.Equal(String.Empty, l_oRelu.Get_Valeur(eUserGlobalSettings.Last_Server_Used))

        ' The entry is removed through a new object with an equal path. RemoveAllDatabasesRecents
        ' then drops database entries only, so file A is left alone.
        l_oRelu.RemoveDocRecent(f_Fichier("/plannings/b.dpl2"))
        l_oRelu.RemoveAllDatabasesRecents()
        Assert.Equal(New String() {"/PLANNINGS/A.DPL2"}, l_oRelu.BasesRecentes.Select(Function(x) x.FilePath).ToArray)
        ' A lookup that finds nothing returns Nothing rather than throwing.
        Assert.Null(l_oRelu.FindDocRecent(l_oBase))
    End Sub

    <Fact>
    Public Sub La_licence_n_est_jamais_valide_et_chaque_controle_refuse_en_disant_pourquoi()
        ' Initialiser is called before Valide and Message are read.
        _oBag.Licence.Initialiser()

        Assert.False(_oBag.Licence.Valide)
        Assert.NotEmpty(_oBag.Licence.Message)
        ' Every refusal leaves a non-empty Message. The check of an industrial planning with True
        ' sets a message that mentions transition times.
        Assert.False(_oBag.Licence.Charger_Nouveau())
        Assert.False(_oBag.Licence.Autoriser_TypePlanning(eTypePlanning.Industrie, True))
        Assert.Contains("temps de transition", _oBag.Licence.Message)
        Assert.False(_oBag.Licence.Autoriser_TypePlanning(eTypePlanning.Service, False))
        Assert.False(_oBag.Licence.Ordonnancement)
        ' Only the access mode that allows import and save-as is ruled out here.
        Assert.NotEqual(eModeAccesLicence.ModeImportEnregistrerSous, _oBag.Licence.Local.ModeAcces)
        Assert.False(_oBag.Licence.LicenceManager.LicenceModifiee)

        ' Le planning refuse l'enregistrement sous un autre nom et demande sa fermeture
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        l_oPlanning.Nouveau(eTypePlanning.Projet)
        ' The save-as check refuses and, as a side effect, sets ForcerFermeture so the planning
        ' asks to be closed.
        Assert.False(l_oPlanning.Controler_Licence_EnregistrerSous())
        Assert.True(l_oPlanning.ForcerFermeture)
    End Sub

End Class
