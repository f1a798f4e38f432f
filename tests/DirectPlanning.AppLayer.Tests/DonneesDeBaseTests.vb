Imports System.IO
Imports Xunit
Imports CalreVo.Kernel
Imports DirectPlanning
Imports DirectPlanning.AppLayer

''' <summary>
''' Données de base et configuration : les classes de gestion appelées comme les
''' appellent les écrans de liste et de détail (Ajouter / Charger, champs, Valider, Enregistrer,
''' Supprimer). Planning industriel vierge avec la section S1 créée par sa classe de gestion.
''' </summary>
Public Class DonneesDeBaseTests
    Inherits SacTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts from its own blank planning
    ''' and its own section S1.
    ''' </summary>
    Private _oPlanning As ClaAppPlanning
    ''' <summary>
    ''' 9 March 2026 falls on a Monday; every task start below is an offset from it.
    ''' </summary>
    Private _dteLundi As New Date(2026, 3, 9)

    Public Sub New()
        ' With no argument, the helper creates a planning of the industrial type.
        _oPlanning = f_Nouveau_Planning()
        ' The section is created through its management class because machines saved later name
        ' "S1" as their group and must pass validation against it.
        Dim l_oSection As New claAppGestionGroupeRessource(_oBag, _oPlanning)
        Assert.True(l_oSection.Ajouter("S1"))
        l_oSection.Enregistrement.LIB_GROUPE_RESSOURCE = "Atelier"
        ' AndAlso ensures Enregistrer runs only when Valider has accepted the record.
        Assert.True(l_oSection.Valider() AndAlso l_oSection.Enregistrer())
    End Sub

#Region "Outils"

    ' Machine saisie comme frmDetailRessource la saisit (Ajouter(""), zones, Valider, Enregistrer)
    Private Function f_Machine(ByVal p_strCode As String, ByVal p_strLibelle As String) As claAppGestionRessource
        Dim l_oRessource As New claAppGestionRessource(_oBag, _oPlanning)
        ' Adding with an empty code and filling COD_RESSOURCE afterwards follows the same order as
        ' the detail form.
        Assert.True(l_oRessource.Ajouter(""))
        l_oRessource.Enregistrement.COD_RESSOURCE = p_strCode
        l_oRessource.Enregistrement.LIB_RESSOURCE = p_strLibelle
        l_oRessource.Enregistrement.COD_GROUPE_RESSOURCE = "S1"
        Dim l_intErreur As Integer
        ' Dernier_Message is passed as the assertion text, so a refused validation reports its
        ' reason.
        Assert.True(l_oRessource.Valider(l_intErreur), l_oRessource.Dernier_Message)
        Assert.True(l_oRessource.Enregistrer())
        Return l_oRessource
    End Function

    ''' <summary>
    ''' Tasks are written straight into dsTache without a management class. The end is the start
    ''' plus p_intMinutes, so 8:00 with 60 gives 9:00.
    ''' </summary>
    Private Function f_Tache(ByVal p_intId As Integer, ByVal p_strRessource As String, ByVal p_dteDebut As Date, ByVal p_intMinutes As Integer) As dsTache.TACHERow
        Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.NewTACHERow
        l_oTache.ID_TACHE = p_intId
        l_oTache.LIB_TACHE = "Tâche " & p_intId
        l_oTache.COD_RESSOURCE = p_strRessource
        l_oTache.COD_GROUPE_RESSOURCE = "S1"
        l_oTache.DATE_DEBUT_TACHE = p_dteDebut
        l_oTache.DATE_FIN_TACHE = p_dteDebut.AddMinutes(p_intMinutes)
        l_oTache.DUREE_TACHE_PLANIFIEE = p_intMinutes
        ' A placed task: not waiting to be scheduled and at zero progress. Tests change these
        ' flags afterwards to exclude a task.
        l_oTache.FLAG_TACHE_A_PLANIFIER = False
        l_oTache.DEGRE_AVANCEMENT = 0
        _oPlanning.dsTache.TACHE.AddTACHERow(l_oTache)
        Return l_oTache
    End Function

#End Region

    ' J42 : frmDetailRessource (création, modification), frmListeRessources.Action_Supprimer
    <Fact>
    Public Sub Une_machine_creee_puis_renommee_ne_se_supprime_pas_tant_qu_une_tache_l_utilise()
        f_Machine("M1", "Presse")
        ' Saving the machine gives it a calendar code equal to its own code "M1".
        Assert.Equal("M1", _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M1").COD_CALENDRIER)
        ' SUP_LIB_GROUPE is filled from the label of section S1, "Atelier".
        Assert.Equal("Atelier", _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M1").SUP_LIB_GROUPE)

        ' Un second M1 est refusé sur le code (erreur 1)
        Dim l_oDoublon As New claAppGestionRessource(_oBag, _oPlanning)
        l_oDoublon.Ajouter("")
        l_oDoublon.Enregistrement.COD_RESSOURCE = "M1"
        l_oDoublon.Enregistrement.LIB_RESSOURCE = "Autre"
        l_oDoublon.Enregistrement.COD_GROUPE_RESSOURCE = "S1"
        Dim l_intErreur As Integer
        ' The duplicate code is caught at validation, before any save, and error number 1
        ' identifies the code clash.
        Assert.False(l_oDoublon.Valider(l_intErreur))
        Assert.Equal(1, l_intErreur)

        ' Renommée et changée de section : sa tâche suit la section et sera recalculée
        Dim l_oTache As dsTache.TACHERow = f_Tache(1, "M1", _dteLundi.AddHours(8), 60)
        Dim l_oSection As New claAppGestionGroupeRessource(_oBag, _oPlanning)
        l_oSection.Ajouter("S2")
        l_oSection.Enregistrement.LIB_GROUPE_RESSOURCE = "Finition"
        Assert.True(l_oSection.Valider() AndAlso l_oSection.Enregistrer())
        Dim l_oRessource As New claAppGestionRessource(_oBag, _oPlanning)
        Assert.True(l_oRessource.Charger("M1"))
        l_oRessource.Enregistrement.LIB_RESSOURCE = "Presse 200 t"
        l_oRessource.Enregistrement.COD_GROUPE_RESSOURCE = "S2"
        Assert.True(l_oRessource.Valider() AndAlso l_oRessource.Enregistrer())
        ' Changing the machine's section rewrites the task's COD_GROUPE_RESSOURCE and queues task
        ' 1 in ColModifTache for recalculation.
        Assert.Equal("S2", l_oTache.COD_GROUPE_RESSOURCE)
        Assert.Contains(_oPlanning.ColModifTache.Values, Function(m) m.Id_Tache = 1)

        ' Suppression refusée tant que la tâche y est, acceptée ensuite (liens d'opérations compris)
        Dim l_oListe As New claAppGestionRessource(_oBag, _oPlanning)
        Assert.True(l_oListe.Charger("M1"))
        ' Task 1 still uses M1, so deletion is refused and the machine row stays.
        Assert.False(l_oListe.Supprimer())
        Assert.NotNull(_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M1"))
        ' A link between an operation and M1 is added so that the accepted deletion must also
        ' remove it, as the last assertion checks.
        _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.AddACTIVITE_RESSOURCERow(f_Lien("DEC", "M1"))
        l_oTache.Delete()
        Assert.True(l_oListe.Charger("M1"))
        Assert.True(l_oListe.Supprimer())
        Assert.Null(_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M1"))
        Assert.Null(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE("DEC", "M1"))
    End Sub

    ''' <summary>
    ''' The row is created but not added to the table; the caller adds it.
    ''' </summary>
    Private Function f_Lien(ByVal p_strActivite As String, ByVal p_strRessource As String) As dsActiviteRessource.ACTIVITE_RESSOURCERow
        Dim l_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow = _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.NewACTIVITE_RESSOURCERow
        l_oLien.COD_ACTIVITE = p_strActivite
        l_oLien.COD_RESSOURCE = p_strRessource
        Return l_oLien
    End Function

    ' J42 -> frmCopieCalendrier : l'année du calendrier d'une machine copiée sur une autre
    <Fact>
    Public Sub L_annee_du_calendrier_d_une_machine_se_copie_sur_une_autre_mais_pas_sur_elle_meme()
        Dim l_oSource As claAppGestionRessource = f_Machine("M1", "Presse")
        f_Machine("M2", "Tour")
        ' The 2026 year is written under calendar code "M1" (the machine's own code) and uses the
        ' STANDARD week type, which the base records created with the planning must contain.
        _oPlanning.dsCalendrier.CALENDRIER_ANNEE.AddCALENDRIER_ANNEERow("M1", 2026, _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("STANDARD"))
        ' The machine is reloaded after the year is added so that its Calendrier sees that year.
        Assert.True(l_oSource.Charger("M1"))
        Assert.NotNull(l_oSource.Calendrier)

        Dim l_oCible As New claAppGestionRessource(_oBag, _oPlanning)
        Assert.True(l_oCible.Charger("M2"))
        ' M2 has no 2026 year yet, so it cannot be made the current year.
        Assert.False(l_oCible.Calendrier.Annees.SetAnneeCourante(2026))
        ' The copy only prepares the target; the CALENDRIER_ANNEE row for M2 is checked after
        ' Valider and Enregistrer.
        Assert.True(l_oCible.Copie_Calendrier(l_oSource.Calendrier, 2026))
        Assert.True(l_oCible.Valider() AndAlso l_oCible.Enregistrer())
        Assert.Equal("STANDARD", _oPlanning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE("M2", 2026).COD_SEMAINE_TYPE_ANNUELLE)
        ' A calendar copied onto itself is refused.
        Assert.False(l_oSource.Copie_Calendrier(l_oSource.Calendrier, 2026))
    End Sub

    ' J44 / J46 : frmDetailOperation, frmMachinesCompatibles (ajout d'une machine dans une
    ' famille, cadence et réglage imposés), puis le calcul de durée de la tâche sur la machine.
    <Fact>
    Public Sub La_cadence_et_le_reglage_d_une_operation_sur_une_machine_donnent_la_duree_de_la_tache()
        f_Machine("M1", "Presse")
        Dim l_oOperation As New claAppGestionActivite(_oBag, _oPlanning)
        Assert.True(l_oOperation.Ajouter("DEC"))
        l_oOperation.Enregistrement.LIB_ACTIVITE = "Découpe"
        Assert.True(l_oOperation.Valider() AndAlso l_oOperation.Enregistrer())
        ' The families must be loaded before getIdentifiantFamille can return the first family's
        ' identifier.
        l_oOperation.Charger_RessourceFamille(True)
        Dim l_intFamille As Integer = l_oOperation.ActiviteFamille.getIdentifiantFamille(1)
        Assert.True(l_intFamille > 0)

        Dim l_oLien As New claAppGestionActiviteRessource(_oBag, _oPlanning)
        ' The machine joins operation DEC within that family; this link is saved before the
        ' cadence and the setup time are imposed.
        Assert.True(l_oLien.Ajouter("DEC", "M1", l_intFamille))
        Assert.True(l_oLien.Valider())
        Assert.True(l_oLien.Enregistrer())
        Assert.True(l_oLien.Charger("DEC", "M1"))
        ' The imposition type is set to unique before CADENCE and DUREE_REGLAGE are written.
        l_oLien.Change_Imposition_Cadence(claAppGestionActiviteRessource.cntTypeImpositionCadence_Unique)
        l_oLien.Enregistrement.CADENCE = 50
        l_oLien.Change_Imposition_Reglage(claAppGestionActiviteRessource.cntTypeImpositionReglage_Unique)
        l_oLien.Enregistrement.DUREE_REGLAGE = 30
        Assert.True(l_oLien.Valider() AndAlso l_oLien.Enregistrer())
        ' The saved link is checked in dsActivite's ACTIVITE_RESSOURCE table.
        Assert.NotNull(_oPlanning.dsActivite.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE("DEC", "M1"))

        ' 100 pièces à 50 / h : 120 min de passage, plus 30 min de réglage
        Dim l_oTache As dsTache.TACHERow = f_Tache(1, "M1", _dteLundi.AddHours(8), 60)
        l_oTache.COD_ACTIVITE = "DEC"
        l_oTache.QTE_PREVUE = 100
        Dim l_oM1 As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M1")
        ' 100 pieces at 50 per hour take 2 hours, which is 120 minutes, plus 30 minutes of setup,
        ' giving 150. The 60 minutes the task was created with play no part.
        Assert.Equal(30 + 120, _oPlanning.IndusTache_CalculerDuree(l_oTache, Nothing, l_oM1))

        ' La machine ne quitte pas l'opération tant qu'une tâche de l'opération y est
        Assert.True(l_oLien.Charger("DEC", "M1"))
        ' Task 1 is on DEC and M1, so the link cannot be deleted.
        Assert.False(l_oLien.Supprimer())
    End Sub

    ' J47 : frmDetailEntite (valeur liée à une valeur d'une autre entité), frmListeEntites
    <Fact>
    Public Sub Une_valeur_d_entite_liee_reprend_le_libelle_de_sa_valeur_parente_et_la_protege()
        ' Two active entity configurations are declared, 1 "Client" and 2 "Commande", before any
        ' entity value is added.
        For Each l_intNum As Integer In New Integer() {1, 2}
            Dim l_oConfig As dsConfigEntite.CONFIG_ENTITERow = _oPlanning.dsConfigEntite.CONFIG_ENTITE.NewCONFIG_ENTITERow
            l_oConfig.NUM_ENTITE = l_intNum
            l_oConfig.LABEL_ENTITE = If(l_intNum = 1, "Client", "Commande")
            l_oConfig.FLAG_ACTIF = True
            _oPlanning.dsConfigEntite.CONFIG_ENTITE.AddCONFIG_ENTITERow(l_oConfig)
        Next
        Dim l_oClient As New claAppGestionEntite(_oBag, _oPlanning)
        Assert.True(l_oClient.Ajouter(1, "C1"))
        l_oClient.Enregistrement.LIB_ENTITE = "Dupont"
        Assert.True(l_oClient.Valider() AndAlso l_oClient.Enregistrer())

        Dim l_oCommande As New claAppGestionEntite(_oBag, _oPlanning)
        Assert.True(l_oCommande.Ajouter(2, "CDE1"))
        l_oCommande.Enregistrement.LIB_ENTITE = "Commande 1"
        ' The order points at client value "C9", which does not exist, so validation fails with
        ' error number 3.
        l_oCommande.Code_Entite_Liee(1) = "C9"
        Dim l_intErreur As Integer
        Assert.False(l_oCommande.Valider(l_intErreur))
        Assert.Equal(3, l_intErreur)
        l_oCommande.Code_Entite_Liee(1) = "C1"
        Assert.True(l_oCommande.Valider() AndAlso l_oCommande.Enregistrer())
        Dim l_oLigne As dsEntite.ENTITERow = _oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(2, "CDE1")
        ' The linked value's label is copied into SUP_LIB_ENTITE_1 of the order row.
        Assert.Equal("Dupont", l_oLigne.SUP_LIB_ENTITE_1)

        Assert.True(l_oClient.Charger(1, "C1"))
        l_oClient.Enregistrement.LIB_ENTITE = "Dupont SA"
        Assert.True(l_oClient.Valider() AndAlso l_oClient.Enregistrer())
        ' Renaming the parent updates the same order row object already held in l_oLigne.
        Assert.Equal("Dupont SA", l_oLigne.SUP_LIB_ENTITE_1)
        Assert.True(l_oClient.Charger(1, "C1"))
        ' The client value is still referenced by CDE1, so deletion is refused and the row
        ' remains.
        Assert.False(l_oClient.Supprimer())
        Assert.NotNull(_oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(1, "C1"))
    End Sub

    ' J59 / J65 : frmDetailUtilisateur interdit une liste ; le menu des listes (frmMain) ne la
    ' propose plus ; frmListeListesParametrables la supprime avec ses interdictions.
    <Fact>
    Public Sub Une_liste_interdite_a_un_utilisateur_sans_role_de_parametrage_disparait_de_ses_listes()
        Dim l_oListe As dsListeParametrable.LISTE_PARAMETRABLERow = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.InitNewRow
        l_oListe.LIB_LISTE_PARAMETRABLE = "Retards"
        _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.AddLISTE_PARAMETRABLERow(l_oListe)
        ' The ID is read only after InitNewRow and the add, once it has been assigned.
        Dim l_intIdListe As Integer = l_oListe.ID_LISTE_PARAMETRABLE

        Dim l_oGestion As New claAppGestionUtilisateur(_oBag, _oPlanning)
        Assert.True(l_oGestion.Ajouter())
        l_oGestion.Enregistrement.LOGIN = "operateur"
        ' Modification access without the Parametrage role, which is what lets the restriction
        ' take effect.
        l_oGestion.Enregistrement.NIVEAU_ACCES_PLANNING = eNiveauAccesUtilisateur.Modification
        ' The restriction is attached before Valider and Enregistrer so that it is saved with the
        ' user.
        l_oGestion.Ajouter_Liste_Param_Interdit(l_intIdListe)
        Assert.True(l_oGestion.Valider() AndAlso l_oGestion.Enregistrer())

        Dim l_oUser As New claUser(_oBag, l_oGestion.Enregistrement)
        ' EstCourant ties the user to this planning before its roles and lists are queried.
        l_oUser.EstCourant(_oPlanning)
        Assert.False(l_oUser.Test_Role(ePrivilegesUtilisateur.Parametrage))
        Assert.DoesNotContain(l_oUser.GetListeListeParamAutorisees(), Function(l) l.ID_LISTE_PARAMETRABLE = l_intIdListe)

        Dim l_oListes As New claAppListeParamTache(_oBag, _oPlanning)
        ' Deleting the list also removes its restriction rows; the Select on CurrentRows then
        ' finds none.
        Assert.True(l_oListes.SupprimerListe(l_intIdListe))
        Assert.Empty(_oPlanning.dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDIT.Select("", "", DataViewRowState.CurrentRows))
        ' A list that is already gone cannot be deleted again, and MessageRefus explains the
        ' refusal.
        Assert.False(l_oListes.SupprimerListe(l_intIdListe))
        Assert.NotEmpty(l_oListes.MessageRefus)
    End Sub

    ' J64 : frmDetailModeAffichage (zones des lignes de la barre), frmListeModesAffichage
    <Fact>
    Public Sub Un_mode_d_affichage_garde_ses_zones_et_ne_se_supprime_pas_s_il_est_standard_ou_par_defaut()
        Dim l_oStandard As dsModeAffichage.MODE_AFFICHAGERow = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(eTypeDefaultModeAffichage.eAffichageDefaut)
        Dim l_oMode As dsModeAffichage.MODE_AFFICHAGERow = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.NewMODE_AFFICHAGERow
        ' Copying the whole ItemArray from the default mode fills every column. The key, label and
        ' order are then changed so the copy is a distinct row placed after it.
        l_oMode.ItemArray = l_oStandard.ItemArray
        l_oMode.ID_MODE_AFFICHAGE = 2
        l_oMode.LIB_MODE_AFFICHAGE = "Commandes"
        l_oMode.ORDRE = l_oStandard.ORDRE + 1
        _oPlanning.dsModeAffichage.MODE_AFFICHAGE.AddMODE_AFFICHAGERow(l_oMode)
        ' ZONE_LAYER(4, 2) writes column ZONE_LAYER_2_D: the second index gives the number and the
        ' first gives the letter, with 4 giving D.
        l_oMode.ZONE_LAYER(4, 2) = "LIB_ENTITE_1"
        Assert.Equal("LIB_ENTITE_1", l_oMode("ZONE_LAYER_2_D"))
        Assert.Equal("LIB_ENTITE_1", l_oMode.ZONE_LAYER(4, 2))

        Dim l_oModes As New claAppModeAffichage(_oBag, _oPlanning)
        ' The standard mode is refused.
        Assert.False(l_oModes.SupprimerModeAffichage(eTypeDefaultModeAffichage.eAffichageDefaut))
        _oPlanning.dsSysUser.SYS_USER(0).ID_MODE_AFFICHAGE_DEFAUT = 2
        ' Mode 2 is refused while it is the first user's default mode.
        Assert.False(l_oModes.SupprimerModeAffichage(2))
        _oPlanning.dsSysUser.SYS_USER(0).ID_MODE_AFFICHAGE_DEFAUT = eTypeDefaultModeAffichage.eAffichageDefaut
        ' Once the default is set back to the standard mode, mode 2 can be deleted.
        Assert.True(l_oModes.SupprimerModeAffichage(2))
        Assert.Null(_oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(2))
    End Sub

    ' J65 / J21 : frmDetailListeParametrable enregistre la liste (SERIALIZE), la relit, puis la
    ' liste lit les tâches retenues par ses restrictions, ses options et ses filtres.
    <Fact>
    Public Sub Une_liste_enregistree_se_relit_et_ne_lit_que_les_taches_retenues()
        f_Machine("M1", "Presse")
        f_Machine("M2", "Tour")
        ' Only task 1 should pass every restriction. Task 2 is on M2, task 3 falls outside the
        ' week, task 4 is finished and task 5 is still to be scheduled.
        f_Tache(1, "M1", _dteLundi.AddHours(8), 60)
        f_Tache(2, "M2", _dteLundi.AddHours(8), 60)
        f_Tache(3, "M1", _dteLundi.AddDays(20), 60)
        f_Tache(4, "M1", _dteLundi.AddHours(10), 60).DEGRE_AVANCEMENT = 100
        Dim l_oAPlanifier As dsTache.TACHERow = f_Tache(5, "M1", _dteLundi.AddHours(9), 60)
        l_oAPlanifier.FLAG_TACHE_A_PLANIFIER = True

        Dim l_oListe As New claAppListeParamTache(_oBag, _oPlanning)
        ' Initialiser runs before Get_New_ListeParam and before dsListeConfig is used.
        l_oListe.Initialiser()
        Dim l_oXML As claXMLListeParamTache = l_oListe.Get_New_ListeParam
        Dim l_oFiltre As New claXMLListeParamFiltre
        l_oFiltre.FieldName = "COD_RESSOURCE"
        l_oFiltre.FilterText = "M1"
        l_oXML.Tableau_Filtres.Add(l_oFiltre)
        l_oXML.Options.Inclure_Termine = False
        Dim l_oLigne As dsListeParametrable.LISTE_PARAMETRABLERow = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.InitNewRow
        l_oLigne.LIB_LISTE_PARAMETRABLE = "Presse"
        ' The settings are stored as serialized text in the SERIALIZE column.
        l_oLigne.SERIALIZE = New claXmlStream().Serialiser(l_oXML)
        _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.AddLISTE_PARAMETRABLERow(l_oLigne)

        Dim l_oRelue As New claXMLListeParamTache
        Call New claXmlStream().Deserialiser(l_oLigne.SERIALIZE, l_oRelue)
        ' The fields are read back in the same order, not just as the same set.
        Assert.Equal(l_oXML.Tableau_Champs.Select(Function(c) c.FieldName), l_oRelue.Tableau_Champs.Select(Function(c) c.FieldName))
        Assert.Equal("M1", l_oRelue.Tableau_Filtres.Single.FilterText)
        Assert.False(l_oRelue.Options.Inclure_Termine)

        ' Colonnes relues cochées, filtre de la zone (requise) et options, comme Liste_Charger_Dataset
        Dim l_dtChamps As dsListeConfig.dtListeChampDataTable = l_oListe.dsListeConfig.dtListeChamp
        For Each l_oChamp As claXMLListeParamChamp In l_oRelue.Tableau_Champs
            ' Each field read back is checked in the field table used by Fill_Liste.
            l_dtChamps.FindByFieldName(l_oChamp.FieldName).Checked = True
        Next
        ' The filtered field is required so the filter's column is present even if it is not
        ' checked.
        l_dtChamps.RequireField(l_oRelue.Tableau_Filtres.Single.FieldName)
        l_oListe.Filtre_Secondaire = "COD_RESSOURCE = 'M1'"
        l_oListe.Options = l_oRelue.Options
        l_oListe.Flag_Inclure_Non_Planifie = False
        ' The window runs from Monday to the Monday after, which leaves out task 3, dated 20 days
        ' later.
        l_oListe.Restriction_Date_Debut = _dteLundi
        l_oListe.Restriction_Date_Fin = _dteLundi.AddDays(7)
        Dim l_ds As New DataSet
        l_ds.Tables.Add(New DataTable(claAppListeParamTache.NOM_TABLE_LISTE))
        ' Fill_Liste fills the table named NOM_TABLE_LISTE in the given dataset.
        l_oListe.Fill_Liste(l_ds, l_dtChamps, eDemandeRequeteSQL.Datas)

        Dim l_oTable As DataTable = l_ds.Tables(0)
        Assert.Equal(New Integer() {1}, l_oTable.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID_TACHE"))).ToArray)
        Assert.True(l_oTable.Columns.Contains("LIB_ACTIVITE"))
        Assert.Equal("Tâche 1", l_oTable.Rows(0)("LIB_TACHE"))

        ' Une tâche modifiée se relit dans sa ligne
        _oPlanning.dsTache.TACHE.FindByID_TACHE(1).LIB_TACHE = "Reprise"
        ' Refresh_Datarow_Liste rereads the task behind an existing list row, so the new label
        ' appears without refilling the list.
        l_oListe.Refresh_Datarow_Liste(l_oTable.Rows(0))
        Assert.Equal("Reprise", l_oTable.Rows(0)("LIB_TACHE"))
    End Sub

End Class
