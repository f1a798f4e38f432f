Imports System.IO
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.SysRegistre

''' <summary>
''' Tâches, liens, marqueurs, mise en évidence et import : les règles sur lesquelles reposent les
''' travaux de l'éditeur de tâches, appelées comme les écrans du Gantt les appellent.
''' </summary>
Public Class TachesTests
    Inherits SacTests

    ' Lundi d'une semaine de l'année (le calendrier STANDARD couvre l'année courante)
    Private _dteLundi As Date = f_Lundi()

    ' Planning industriel (calendrier STANDARD) : machine M1 en pièces, opération DEC faite sur
    ' M1 à 30 pièces/h avec 45 min de réglage, machine M2 sans unité d'oeuvre.
    Private Function f_Planning() As ClaAppPlanning
        ' Builds the fixture shared by every test: the STANDARD calendar, resources M1 and M2,
        ' operation DEC, and a cadence of 30 pieces per hour with 45 minutes of setup for DEC on
        ' M1.
        Dim l_oPlanning As ClaAppPlanning = f_Nouveau_Planning()
        ' The PCE unit is added both to dsUniteOeuvre and to dsRessource, because each dataset
        ' carries its own UNITE_OEUVRE table and M1 refers to the code in the latter.
        l_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.AddUNITE_OEUVRERow("PCE", "Pièces", 0, 1)
        l_oPlanning.dsRessource.UNITE_OEUVRE.AddUNITE_OEUVRERow("PCE", "Pièces", 0, 1)
        For Each l_strCode As String In New String() {"M1", "M2"}
            Dim l_oRessource As dsRessource.RESSOURCERow = l_oPlanning.dsRessource.RESSOURCE.NewRESSOURCERow
            l_oRessource.COD_RESSOURCE = l_strCode
            l_oRessource.COD_CALENDRIER = "STANDARD"
            ' M1 gets ORDRE 1 and M2 gets ORDRE 2; the creation test then checks that a freshly
            ' added task lands on M1.
            l_oRessource.ORDRE = If(l_strCode = "M1", 1, 2)
            ' Only M1 gets a work unit, so M2 stays without one; the resource-change test relies
            ' on this to see quantity and operation dropped.
            If l_strCode = "M1" Then l_oRessource.COD_UNITE_OEUVRE = "PCE"
            l_oPlanning.dsRessource.RESSOURCE.AddRESSOURCERow(l_oRessource)
        Next
        Dim l_oActivite As dsActivite.ACTIVITERow = l_oPlanning.dsActivite.ACTIVITE.NewACTIVITERow
        l_oActivite.COD_ACTIVITE = "DEC" : l_oActivite.LIB_ACTIVITE = "Découpe"
        l_oPlanning.dsActivite.ACTIVITE.AddACTIVITERow(l_oActivite)
        Dim l_oActiviteRessource As dsActiviteRessource.ACTIVITE_RESSOURCERow = l_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.NewACTIVITE_RESSOURCERow
        l_oActiviteRessource.COD_ACTIVITE = "DEC"
        l_oActiviteRessource.COD_RESSOURCE = "M1"
        ' CADENCE is in pieces per hour: 90 pieces at 30 per hour give 180 minutes of run time.
        l_oActiviteRessource.CADENCE = 30
        ' The 45 minutes of setup come on top of the run time, so 180 plus 45 gives the 225
        ' planned minutes checked after saving.
        l_oActiviteRessource.DUREE_REGLAGE = 45
        l_oActiviteRessource.TYPE_IMPOSITION_CADENCE = claAppGestionActiviteRessource.cntTypeImpositionCadence_Unique
        l_oActiviteRessource.TYPE_IMPOSITION_DUREE_REGLAGE = claAppGestionActiviteRessource.cntTypeImpositionReglage_Unique
        l_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.AddACTIVITE_RESSOURCERow(l_oActiviteRessource)
        Return l_oPlanning
    End Function

    ' Tâche créée comme le détail de tâche la crée (Ajouter, Valider, Enregistrer).
    Private Function f_Creer(ByVal p_oPlanning As ClaAppPlanning, ByVal p_strRessource As String, ByVal p_dteDebut As Date, _
                             Optional ByVal p_strErp As String = "") As Integer
        ' Each call uses its own manager and follows the screen order Ajouter, resource, date,
        ' Valider, Enregistrer; any step returning False fails the test at that step.
        Dim l_oTache As New claAppGestionTache(_oBag, p_oPlanning)
        Assert.True(l_oTache.Ajouter())
        Assert.True(l_oTache.ChangeCodeRessource(p_strRessource, True, DialogResult.No))
        l_oTache.Date_Debut_Tache = p_dteDebut
        ' An empty ERP identifier is the default; the subdivision, import and export tests pass
        ' OF12 or OF1 because their results are keyed on it.
        l_oTache.Identifiant_ERP = p_strErp
        Assert.True(l_oTache.Valider())
        Assert.True(l_oTache.Enregistrer())
        ' The identifier is read after Enregistrer, and callers use it as the ID_TACHE key for
        ' FindByID_TACHE.
        Return l_oTache.Identifiant
    End Function

    <Fact>
    Public Sub Une_tache_creee_prend_sa_duree_de_son_operation_et_de_sa_machine()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_oTache As New claAppGestionTache(_oBag, l_oPlanning)
        Assert.True(l_oTache.Ajouter())
        Assert.Equal("M1", l_oTache.Code_Ressource)
        Assert.True(l_oTache.ChangeCodeActivite("DEC"))
        l_oTache.Quantite_Prevue = 90
        l_oTache.Date_Debut_Tache = _dteLundi.AddHours(10)

        ' The mode switches to Unite_Oeuvre_Set once an operation with a cadence and a quantity
        ' are both present.
        Assert.Equal(eTachePassageMode.Unite_Oeuvre_Set, l_oTache.Mode)
        ' 90 pieces divided by 30 per hour is 3 hours, which is 180 minutes.
        Assert.Equal(180, l_oTache.Duree_Passage_Prevue)
        Assert.Equal(45, l_oTache.Duree_Reglage_Prevue)
        ' 3 h 45 de travail depuis lundi 10 h, pause de midi (12 h - 13 h) sautée : fin à 14 h 45
        Assert.Equal(_dteLundi.AddHours(14).AddMinutes(45), l_oTache.Date_Fin_Tache)
        Assert.True(l_oTache.Valider())
        Assert.True(l_oTache.Enregistrer())
        ' The stored row holds the total planned duration, 180 run plus 45 setup, which is 225.
        Assert.Equal(225, l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_oTache.Identifiant).DUREE_TACHE_PLANIFIEE)

        ' Une durée imposée résiste à un changement de quantité ; sans imposition elle suit.
        l_oTache.Imposer_Duree_Passage_Prevue = True
        ' With the imposition flag on, the entered 100 minutes must survive the quantity change on
        ' the next line.
        l_oTache.Duree_Passage_Prevue = 100
        l_oTache.Quantite_Prevue = 60
        Assert.Equal(100, l_oTache.Duree_Passage_Prevue)
        l_oTache.Imposer_Duree_Passage_Prevue = False
        ' Releasing the imposition recomputes the run time from the current quantity: 60 pieces at
        ' 30 per hour is 120 minutes.
        Assert.Equal(120, l_oTache.Duree_Passage_Prevue)

        ' Sur une machine sans unité d'oeuvre, quantité et opération sont perdues (avertissements 2 et 3).
        Dim l_tabAvertissements() As Boolean = Nothing
        ' The check returns False and fills the flag array; indexes 1 and 2 are zero-based, so
        ' they are the second and third warnings.
        Assert.False(l_oTache.Message_Change_Ressource("M2", l_tabAvertissements))
        Assert.True(l_tabAvertissements(1) AndAlso l_tabAvertissements(2))
        Assert.True(l_oTache.ChangeCodeRessource("M2", False, DialogResult.No))
        ' Once M2 is applied, the quantity is reset to 0 and the operation code is emptied, as the
        ' warnings announced.
        Assert.Equal(0.0, l_oTache.Quantite_Prevue)
        Assert.Equal(String.Empty, l_oTache.Code_Activite)

        ' Sans machine, la tâche est refusée, planifiée comme à planifier
        Assert.True(l_oTache.ChangeCodeRessource(""))
        ' With an empty resource, validation fails; setting the task to be planned still leaves
        ' Valider refusing it.
        Assert.False(l_oTache.Valider())
        Assert.True(l_oTache.Non_Planifier())
        Assert.False(l_oTache.Valider())
    End Sub

    <Fact>
    Public Sub Supprimer_puis_defaire_rend_la_tache_ses_liens_et_ses_marqueurs()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        ' Marker number 1 is created from InitNewRow and set as an active simple marker, so the
        ' toggle below has a configuration to use.
        l_oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.AddCONFIG_MARQUEURRow(l_oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.InitNewRow(1))
        With l_oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(1)
            .LABEL_MARQUEUR = "Matière" : .TYPE_MARQUEUR = eTypeMarqueur.marqueur_simple : .FLAG_ACTIF = True
        End With
        Dim l_intA As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(8))
        Dim l_intB As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(14))
        Dim l_oLien As New claAppGestionLien(_oBag, l_oPlanning)
        Assert.True(l_oLien.Ajouter(l_intA, l_intB, eTypeLien.FIN_DEBUT))
        ' The 30-minute link duration is checked again after undo, to prove that the restored link
        ' keeps its data and not only its key.
        l_oLien.Enregistrement.DUREE_LIEN = 30
        Assert.True(l_oLien.Valider() AndAlso l_oLien.Enregistrer())
        ' Marqueur simple posé comme le Gantt le bascule
        Dim l_oTache As New claAppGestionTache(_oBag, l_oPlanning)
        Assert.True(l_oTache.Charger(l_intB))
        ' The toggle works on the loaded task only; it reaches TACHE_MARQUEUR once Valider and
        ' Enregistrer succeed.
        l_oTache.ColGestionMarqueurs.GetObjetGestionMarqueur(1).Basculer_Activation_Marqueur_Simple()
        Assert.True(l_oTache.Valider() AndAlso l_oTache.Enregistrer())
        ' Unloading releases the task so the same manager can load B again for the deletion.
        l_oTache.Decharger()
        Assert.True(l_oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(l_intB, 1))
        ' The history is cleared so that the later Defaire undoes only the deletion group and not
        ' the creations above.
        l_oPlanning.Historique.Effacer_Tout()

        ' Comme frmGantt.Action_Nodes_Supprimer : un groupe, la tâche et ses liens historisés
        l_oPlanning.Historique.Ajouter_Groupe("Suppression")
        Assert.True(l_oTache.Charger(l_intB, False))
        Dim l_oElement As New claAppHistorique
        l_oElement.Initialiser(eTypeActionModification.Suppression, eTypeElementModification.Tache, l_oTache.Enregistrement)
        l_oPlanning.Historique.Ajouter_Element(l_oElement)
        ' Each incoming link of B is recorded in the group before its row is deleted, so undo can
        ' rebuild it with its type and duration.
        For Each l_oLigne As dsLien.LIENRow In l_oPlanning.dsLien.LIEN.FindByID_TACHE_DESTINATION(l_intB)
            l_oElement = New claAppHistorique
            l_oElement.Initialiser(eTypeActionModification.Suppression, eTypeElementModification.Lien, l_oLigne)
            l_oPlanning.Historique.Ajouter_Element(l_oElement)
            l_oLigne.Delete()
        Next
        ' Supprimer only marks the task; Valider and Enregistrer commit it, and the check below
        ' expects B's marker rows to be gone with it.
        Assert.True(l_oTache.Supprimer() AndAlso l_oTache.Valider() AndAlso l_oTache.Enregistrer())
        ' Closing the group makes the single Defaire below restore the task, the link and the
        ' marker together.
        l_oPlanning.Historique.Valider_Groupe()
        Assert.Null(l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_intB))
        Assert.Empty(l_oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHE(l_intB))

        ' One undo must bring back all three kinds of data removed in the group.
        l_oPlanning.Historique.Defaire(_oBag)
        Assert.NotNull(l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_intB))
        Assert.Equal(30, l_oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(l_intA, l_intB, eTypeLien.FIN_DEBUT).DUREE_LIEN)
        Assert.True(l_oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(l_intB, 1))
    End Sub

    <Fact>
    Public Sub Reporter_de_deux_semaines_decale_les_dates_et_les_contraintes()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_intId As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(9))
        Dim l_oTache As New claAppGestionTache(_oBag, l_oPlanning)
        Assert.True(l_oTache.Charger(l_intId))
        ' The two constraint dates are set before the shift to check that Reporter moves them
        ' along with the task dates.
        l_oTache.Date_Debut_Plus_Tot_Saisie = _dteLundi.AddHours(8)
        l_oTache.Date_Fin_Plus_Tard_Saisie = _dteLundi.AddDays(2)
        ' The end date is captured before the shift so the expected end is computed without
        ' depending on the task's duration.
        Dim l_dteFin As Date = l_oTache.Date_Fin_Tache

        ' Comme frmGantt.Action_Nodes_DupliquerReporter_Taches (eTypeReport.SEMAINE, 2)
        l_oTache.Reporter(eTypeReport.SEMAINE, 2)
        Assert.True(l_oTache.Valider() AndAlso l_oTache.Enregistrer())
        ' Two weeks is 14 days: Monday 9 h moves to Monday plus 14 days, 9 h, and the latest end
        ' moves from plus 2 days to plus 16.
        Assert.Equal(_dteLundi.AddDays(14).AddHours(9), l_oTache.Date_Debut_Tache)
        Assert.Equal(l_dteFin.AddDays(14), l_oTache.Date_Fin_Tache)
        Assert.Equal(_dteLundi.AddDays(14).AddHours(8), l_oTache.Date_Debut_Plus_Tot_Saisie)
        Assert.Equal(_dteLundi.AddDays(16), l_oTache.Date_Fin_Plus_Tard_Saisie)

        ' Dupliquer + reporter de 24 h : une copie le lendemain, l'original reste en place
        Dim l_oCopie As New claAppGestionTache(_oBag, l_oPlanning)
        ' The copy is taken from the task already shifted by 14 days, so 24 hours later puts it at
        ' day 15, 9 h.
        Assert.True(l_oCopie.Dupliquer(l_intId))
        l_oCopie.Reporter(eTypeReport.HEURE, 24)
        Assert.True(l_oCopie.Valider() AndAlso l_oCopie.Enregistrer())
        Assert.NotEqual(l_intId, l_oCopie.Identifiant)
        Assert.Equal(_dteLundi.AddDays(15).AddHours(9), l_oCopie.Date_Debut_Tache)
        ' The original row keeps its day-14 start, which shows that the shift applied to the copy
        ' only.
        Assert.Equal(_dteLundi.AddDays(14).AddHours(9), l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_intId).DATE_DEBUT_TACHE)
    End Sub

    <Fact>
    Public Sub Les_etats_et_les_liens_refusent_ce_qui_est_impossible()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_intA As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(8))
        Dim l_intB As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(12))
        Dim l_oTache As New claAppGestionTache(_oBag, l_oPlanning)
        l_oTache.Active_Evenement_Message = False

        ' Une tâche à planifier ne se verrouille pas ; verrouillée, elle ne change plus de mode.
        Assert.True(l_oTache.Charger(l_intA))
        ' While the task is set to be planned, the lock request is ignored and the property reads
        ' back False.
        Assert.True(l_oTache.Non_Planifier())
        l_oTache.Verrouiller = True
        Assert.False(l_oTache.Verrouiller)
        Assert.True(l_oTache.Planifier())
        l_oTache.Verrouiller = True
        Assert.True(l_oTache.Verrouiller)
        ' Once the task is locked, switching it back to unplanned is refused.
        Assert.False(l_oTache.Non_Planifier())
        ' Ce qui n'est pas enregistré est abandonné au déchargement (glisser refusé du Gantt).
        l_oTache.Decharger()
        ' The lock was never saved, so unloading discards it and the stored row still shows the
        ' task unlocked.
        Assert.False(l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_intA).FLAG_TACHE_VERROUILLEE)

        ' Terminer met l'avancement à 100 et le restant à 0 ; Non_Terminer le rend.
        Assert.True(l_oTache.Charger(l_intB))
        ' Terminer sets progress to 100 and the remaining time to 0; Non_Terminer puts progress
        ' back to 0.
        l_oTache.Terminer()
        Assert.Equal(100S, l_oTache.Etat_Avancement)
        Assert.Equal(0, l_oTache.Calcul_Temps_Restant())
        l_oTache.Non_Terminer()
        Assert.Equal(0S, l_oTache.Etat_Avancement)
        l_oTache.Decharger()

        ' Un lien ne boucle pas et n'existe qu'une fois.
        Dim l_oLien As New claAppGestionLien(_oBag, l_oPlanning)
        l_oLien.Active_Evenement_Message = False
        ' A link from a task to itself is refused.
        Assert.False(l_oLien.Ajouter(l_intA, l_intA, eTypeLien.FIN_DEBUT))
        Assert.True(l_oLien.Ajouter(l_intA, l_intB, eTypeLien.FIN_DEBUT))
        Assert.True(l_oLien.Valider() AndAlso l_oLien.Enregistrer())
        ' The same source, destination and type can exist only once, so the second identical link
        ' is refused.
        Assert.False(l_oLien.Ajouter(l_intA, l_intB, eTypeLien.FIN_DEBUT))
        ' B to A would close a loop with the saved A to B link, so it is refused and the last
        ' message mentions the cycle.
        Assert.False(l_oLien.Ajouter(l_intB, l_intA, eTypeLien.FIN_DEBUT))
        Assert.Contains("cycle", l_oLien.Dernier_Message)
    End Sub

    <Fact>
    Public Sub Subdiviser_cree_la_suite_avec_les_identifiants_ERP_suivants()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_intId As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(8), "OF12")
        Dim l_oOrigine As New claAppGestionTache(_oBag, l_oPlanning)
        ' Loading by the identifier's string form is expected to find the same task as loading by
        ' the integer.
        Assert.True(l_oOrigine.Charger(l_intId.ToString))
        Dim l_oSuite As New claAppGestionTache(_oBag, l_oPlanning)
        Dim l_strErp As String = String.Empty
        ' Subdividing renames the origin's ERP identifier through the ByRef argument, OF12
        ' becoming OF12-1, and gives the new part OF12-2.
        Assert.True(l_oSuite.Subdiviser(l_oOrigine.Identifiant, l_strErp))
        Assert.Equal("OF12-1", l_strErp)
        Assert.Equal("OF12-2", l_oSuite.Identifiant_ERP)
        ' The second part is only prepared and is not saved; EstNouveau stays True until it is
        ' recorded.
        Assert.True(l_oSuite.EstNouveau)

        ' Une tâche terminée ne se subdivise pas.
        l_oOrigine.Terminer()
        Assert.True(l_oOrigine.Valider() AndAlso l_oOrigine.Enregistrer())
        Dim l_oAutre As New claAppGestionTache(_oBag, l_oPlanning)
        l_oAutre.Active_Evenement_Message = False
        ' Once the origin is finished and saved, subdividing it is refused and Subdiviser returns
        ' False.
        Assert.False(l_oAutre.Subdiviser(l_intId, l_strErp))
    End Sub

    <Fact>
    Public Sub La_mise_en_evidence_par_critere_retient_exactement_les_taches_qui_y_repondent()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_intA As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(8))
        Dim l_intB As Integer = f_Creer(l_oPlanning, "M2", _dteLundi.AddHours(8))
        Dim l_intC As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddDays(3).AddHours(8))
        ' B is flagged for control, which makes it the only task in the error list further down.
        l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_intB).SUP_A_CONTROLER = 1
        ' D finit le lundi à 0 h : elle n'est pas du même jour que A
        Dim l_intD As Integer = f_Creer(l_oPlanning, "M2", _dteLundi.AddDays(-3).AddHours(8))
        ' D's end is forced to exactly midnight on Monday; the same-day criterion must not count
        ' it as touching Monday.
        l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_intD).DATE_FIN_TACHE = _dteLundi

        ' The test window only counts the redraws that the highlighting requests.
        Dim l_oFenetre As New FenetreTest
        Dim l_oEvidence As New claAppEvidence(l_oPlanning, _oBag, l_oFenetre)
        l_oPlanning.Selectionner_Tache(l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_intA))
        l_oEvidence.SelectionChange(ClaAppPlanning.eSelectionTache.Unique)
        l_oEvidence.ContexteChange(eCleCriteresRapides.Même_Ressource_Créneau_time)
        ' Activation computes the list for task A under the same-resource criterion and asks for
        ' one refresh.
        l_oEvidence.Actif = True
        ' Only A and C are on M1; B and D are on M2 and are left out.
        Assert.Equal(New Integer() {l_intA, l_intC}, l_oEvidence.Liste_Courante.Select(Function(i) i.Id_Tache).ToArray)
        Assert.Equal(1, l_oFenetre.Actualisations)

        ' Même jours que la tâche courante, puis tâches à contrôler
        l_oEvidence.ContexteChange(eCleCriteresRapides.JourDeA)
        ' A and B both start Monday at 8 h; C is on Thursday, and D ends at midnight. The ids are
        ' sorted because the order is not part of the rule.
        Assert.Equal(New Integer() {l_intA, l_intB}, l_oEvidence.Liste_Courante.Select(Function(i) i.Id_Tache).OrderBy(Function(i) i).ToArray)
        l_oEvidence.ContexteChange(eCleCriteresRapides.Liste_erreurs)
        Assert.Equal(New Integer() {l_intB}, l_oEvidence.Liste_Courante.Select(Function(i) i.Id_Tache).ToArray)

        ' Parcours de la liste, puis sous-diagramme et fin de la mise en évidence
        l_oEvidence.ContexteChange(eCleCriteresRapides.Même_Ressource_Créneau_time)
        ' Navigation walks the list in order: first A, then C, after which the position is at the
        ' end.
        Assert.Equal(l_intA, l_oEvidence.Positionne_Premier_Element())
        Assert.True(l_oEvidence.PositionSuivante)
        Assert.Equal(l_intC, l_oEvidence.Positionne_Element_Suivant())
        Assert.True(l_oEvidence.PositionFin)
        ' Turning on the filter requests one filtered redraw from the window.
        l_oEvidence.Filter = True
        Assert.Equal(1, l_oFenetre.Filtrages)
        ' Deactivating requests one erase, while the status stays on the selective list.
        l_oEvidence.Actif = False
        Assert.Equal(1, l_oFenetre.Effacements)
        Assert.Equal(eStatutEvidence.Liste_Selective, l_oEvidence.Statut)
    End Sub

    <Fact>
    Public Sub Un_fichier_d_import_cree_et_met_a_jour_des_taches_et_ecrit_son_journal()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_intExistante As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(8), "OF1")
        Dim l_strImport As String = Path.Combine(_strDossier, "import")
        Directory.CreateDirectory(l_strImport)
        ' The import folder, the log switch and the log folder are all read from the registry
        ' under General and Import.
        l_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.IMPORT_DIRECTORY, l_strImport)
        l_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.ExportLog_Actif, True)
        l_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.ExportLog_Chemin, _strDossier)
        ' The file has a header and four rows: OF1 updates the existing task, OF2 is new, OF3
        ' names the unknown machine M9, and the last row has no ERP identifier.
        File.WriteAllLines(Path.Combine(l_strImport, "import_1.csv"), New String() { _
            "ID_TACHE_ERP;LIB_TACHE;COD_RESSOURCE;COD_ACTIVITE;QTE_PREVUE;COULEUR", _
            "OF1;Découpe modifiée;M1;DEC;60;", _
            "OF2;Nouvelle;M1;DEC;30;", _
            "OF3;Machine inconnue;M9;;;", _
            ";Sans identifiant;M1;;;"})

        ' Comme frmMain.Action_Importer_Nouveau_Elements
        Dim l_oImport As New claImportExportFichier(_oBag, l_oPlanning)
        Assert.True(l_oImport.lanceImport(True))
        l_oImport.Maj_Liste_Mise_En_Evidence()

        ' The journal checked below names the COULEUR column and the missing ERP identifier,
        ' matching the error and warning flags set here.
        Assert.True(l_oImport.FichierTrouver)
        Assert.True(l_oImport.ErreurRencontre)
        Assert.True(l_oImport.WarningRencontre)
        Dim l_oModifiee As dsTache.TACHERow = l_oPlanning.dsTache.TACHE.FindByID_TACHE(l_intExistante)
        Assert.Equal("Découpe modifiée", l_oModifiee.LIB_TACHE)
        ' The updated quantity drives the duration: 60 pieces at 30 per hour is 120 minutes.
        Assert.Equal(120, l_oModifiee.DUREE_PASSAGE_PREVUE)
        Dim l_oNouvelle As dsTache.TACHERow = CType(l_oPlanning.dsTache.TACHE.Select("ID_TACHE_ERP = 'OF2'")(0), dsTache.TACHERow)
        ' The new task gets 30 pieces at 30 per hour, which is 60 minutes, and since M1 is known
        ' it is planned.
        Assert.Equal(60, l_oNouvelle.DUREE_PASSAGE_PREVUE)
        Assert.False(l_oNouvelle.FLAG_TACHE_A_PLANIFIER)
        Dim l_oInconnue As dsTache.TACHERow = CType(l_oPlanning.dsTache.TACHE.Select("ID_TACHE_ERP = 'OF3'")(0), dsTache.TACHERow)
        ' With unknown machine M9 the task is still created, but it is set to be planned and
        ' flagged for control.
        Assert.True(l_oInconnue.FLAG_TACHE_A_PLANIFIER)
        Assert.Equal(1, l_oInconnue.SUP_A_CONTROLER)
        ' OF1, OF2 and OF3 make three tasks; the row without an identifier creates none.
        Assert.Equal(3, l_oImport.ListeTaches_DernierImport.Count)

        ' After processing, no import file is left in the folder; it is moved under the histo
        ' subfolder, at whatever depth.
        Assert.Empty(Directory.GetFiles(l_strImport, "import_*.csv"))
        Assert.Single(Directory.GetFiles(Path.Combine(l_strImport, "histo"), "import_1.csv", SearchOption.AllDirectories))
        Dim l_strJournal As String = File.ReadAllText(Path.Combine(_strDossier, claImportExportFichier.FICHIER_JOURNAL))
        Assert.Contains("COULEUR", l_strJournal)
        Assert.Contains("identifiant ERP absent", l_strJournal)

        ' L'import se défait en un groupe.
        l_oPlanning.Historique.Defaire(_oBag)
        ' Undo removes the two created tasks, leaving among current rows only the task that
        ' existed before the import.
        Assert.Equal(1, l_oPlanning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows).Length)
    End Sub

    <Fact>
    Public Sub L_export_automatique_ecrit_les_fichiers_choisis_dans_la_configuration()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_intTache As Integer = f_Creer(l_oPlanning, "M1", _dteLundi.AddHours(8), "OF1")
        Dim l_strExport As String = Path.Combine(_strDossier, "export")
        ' Comme ctlConfigExport.Controle_Sauvegarder
        For Each l_oCle As Object() In New Object() { _
                New Object() {eCleSysRegistre_Export.Activer, True}, New Object() {eCleSysRegistre_Export.Activer_Version_1, True}, _
                New Object() {eCleSysRegistre_Export.Activer_Version_2, False}, New Object() {eCleSysRegistre_Export.Activer_Charge, True}, _
                New Object() {eCleSysRegistre_Export.Repertoire, l_strExport}, New Object() {eCleSysRegistre_Export.Base_Debut_Charge, eBaseCharge.Base_Tache}, _
                New Object() {eCleSysRegistre_Export.Decalage_Debut_Charge, 0}, New Object() {eCleSysRegistre_Export.Base_Fin_Charge, eBaseCharge.Base_Tache}, _
                New Object() {eCleSysRegistre_Export.Decalage_Fin_Charge, 0}}
            ' Every key is written under Chap_Specif and Export; the key is cast back to its enum
            ' because the array holds Object values.
            l_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, CType(l_oCle(0), eCleSysRegistre_Export), l_oCle(1))
        Next

        Assert.True(New claImportExportFichier(_oBag, l_oPlanning).lanceExport())

        ' The task file has a header and one line, which begins with the ERP identifier, the
        ' internal identifier and the resource.
        Dim l_tabTaches() As String = File.ReadAllLines(Path.Combine(l_strExport, "export_taches.csv"))
        Assert.Equal(2, l_tabTaches.Length)
        Assert.StartsWith("OF1;" & l_intTache.ToString & ";M1;", l_tabTaches(1))
        ' With version 2 turned off, the test expects no detail file to be written.
        Assert.False(File.Exists(Path.Combine(l_strExport, "export_taches_detail.csv")))
        Dim l_tabCharge() As String = File.ReadAllLines(Path.Combine(l_strExport, "export_charge.csv"))
        ' Load lines read resource, day and minutes: M1 carries 60 minutes on Monday, and M2,
        ' which has no task, still gets a line with 0.
        Assert.Contains("M1;" & _dteLundi.ToString("yyyy-MM-dd") & ";60", l_tabCharge)
        Assert.Contains("M2;" & _dteLundi.ToString("yyyy-MM-dd") & ";0", l_tabCharge)
        Assert.Contains("M1;" & _dteLundi.ToString("yyyy-MM-dd") & ";60", File.ReadAllLines(Path.Combine(l_strExport, "export_charge_hebdo.csv")))

        ' Export désactivé : rien n'est écrit.
        l_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Chap_Specif, eSousChapitreSysRegistre_General.Export, eCleSysRegistre_Export.Activer, False)
        ' With Activer off, the export returns False and the test expects nothing to be written.
        Assert.False(New claImportExportFichier(_oBag, l_oPlanning).lanceExport())
    End Sub

    ''' <summary>
    ''' Fenêtre principale vue par la mise en évidence : compte les redessins demandés.
    ''' </summary>
    Public Class FenetreTest
        ''' <summary>
        ''' Each counter counts how many times the matching redraw method below has been called.
        ''' </summary>
        Public Actualisations As Integer
        Public Effacements As Integer
        Public Filtrages As Integer

        ''' <summary>
        ''' Called when the highlighted list is refreshed; after activation the test expects exactly
        ''' one call.
        ''' </summary>
        Public Sub Mise_En_Evidence_Actualise()
            Actualisations += 1
        End Sub

        ''' <summary>
        ''' Called when the highlighting is erased; the test expects one call once Actif goes back
        ''' to False.
        ''' </summary>
        Public Sub Mise_En_Evidence_Efface()
            Effacements += 1
        End Sub

        ''' <summary>
        ''' Called when the filtered sub-diagram is requested; setting Filter to True is expected to
        ''' cause one call.
        ''' </summary>
        Public Sub Mise_En_Evidence_Actualise_Filtrage()
            Filtrages += 1
        End Sub
    End Class

End Class
