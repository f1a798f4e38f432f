Imports System.IO
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer

''' <summary>
''' Calcul du planning : temps de travail des calendriers, automate de planification (non-
''' chevauchement, tâches verrouillées, liens, calages), alertes, durées d'une tâche sur une
''' ressource, appelés comme les écrans les appellent.
''' </summary>
Public Class CalculPlanningTests
    Inherits SacTests

    ' Lundi d'une semaine de l'année (le calendrier STANDARD couvre l'année courante)
    Private _dteLundi As Date = f_Lundi()

    ' Planning industriel avec le calendrier STANDARD (8 h - 17 h, pause 12 h - 13 h, lundi à
    ' vendredi) et deux machines M1, M2 qui le suivent.
    Private Function f_Planning() As ClaAppPlanning
        ' Both machines follow STANDARD. The order window runs 14 days from Monday, and right
        ' alignment later packs tasks up to that end. Monday + 14 days is a Monday at midnight, so
        ' the last working hour before it is the following week's Friday at 17 h, i.e. Monday + 11
        ' days + 17 h.
        Dim l_oPlanning As ClaAppPlanning = f_Nouveau_Planning()
        For Each l_strCode As String In New String() {"M1", "M2"}
            Dim l_oRessource As dsRessource.RESSOURCERow = l_oPlanning.dsRessource.RESSOURCE.NewRESSOURCERow
            l_oRessource.COD_RESSOURCE = l_strCode
            l_oRessource.COD_CALENDRIER = "STANDARD"
            l_oPlanning.dsRessource.RESSOURCE.AddRESSOURCERow(l_oRessource)
        Next
        l_oPlanning.SysRegistre.Date_Debut_Ordonnancement = _dteLundi
        l_oPlanning.SysRegistre.Date_Fin_Ordonnancement = _dteLundi.AddDays(14)
        Return l_oPlanning
    End Function

    ' Tâche planifiée sur la machine, placée au début donné, de la durée donnée (minutes).
    Private Function f_Tache(ByVal p_oPlanning As ClaAppPlanning, ByVal p_intId As Integer, ByVal p_strRessource As String, _
                             ByVal p_dteDebut As Date, ByVal p_intDuree As Integer) As dsTache.TACHERow
        ' The row is added before Tache_Modifier_DateDebut is called, so the start goes through
        ' Chrono and the end follows from the calendar, e.g. 9 h + 60 min gives 10 h. A zero
        ' transition makes the transition start equal the task start.
        Dim l_oTache As dsTache.TACHERow = p_oPlanning.dsTache.TACHE.NewTACHERow
        l_oTache.ID_TACHE = p_intId
        l_oTache.COD_RESSOURCE = p_strRessource
        l_oTache.FLAG_TACHE_A_PLANIFIER = False
        l_oTache.DUREE_TACHE_PLANIFIEE = p_intDuree
        l_oTache.DUREE_TRANSITION = 0
        p_oPlanning.dsTache.TACHE.AddTACHERow(l_oTache)
        p_oPlanning.Chrono.Tache_Modifier_DateDebut(l_oTache, p_dteDebut)
        Return l_oTache
    End Function

    <Fact>
    Public Sub Une_duree_ajoutee_saute_la_pause_la_nuit_et_un_jour_ferie()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_dteMardi As Date = _dteLundi.AddDays(1)
        ' Sans férié : mardi 16 h + 3 h -> mercredi 10 h
        Assert.Equal(l_dteMardi.AddDays(1).AddHours(10), l_oPlanning.Chrono.Calendrier_AddDuration(l_dteMardi.AddHours(16), 180, "STANDARD"))

        ' Le mercredi devient férié (semaine exceptionnelle de la semaine, comme la gestion des
        ' jours fériés l'écrit) : mardi 16 h + 3 h -> jeudi 10 h ; en arrière aussi.
        With l_oPlanning.dsCalendrier
            ' Only the day-3 type is set in this exceptional week, marking that day, the Wednesday
            ' here, as a holiday. The CALENDRIER_SEMAINE row applies the week to STANDARD from
            ' _dteLundi.
            Dim l_oFerie As dsCalendrier.SEMAINE_TYPERow = .SEMAINE_TYPE.NewSEMAINE_TYPERow
            l_oFerie.COD_SEMAINE_TYPE = "FERIES"
            l_oFerie.J3_COD_JOUR_TYPE = claAppGestionJour.JOUR_FERIE
            l_oFerie.FLAG_J3_JOUR_TYPE_ACTIF = True
            .SEMAINE_TYPE.AddSEMAINE_TYPERow(l_oFerie)
            Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = .CALENDRIER_SEMAINE.NewCALENDRIER_SEMAINERow
            l_oSemaine.COD_CALENDRIER = "STANDARD" : l_oSemaine.DATE_DEBUT_SEMAINE = _dteLundi
            l_oSemaine.COD_SEMAINE_EXCEPTIONNELLE = "FERIES" : l_oSemaine.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True
            .CALENDRIER_SEMAINE.AddCALENDRIER_SEMAINERow(l_oSemaine)
        End With
        ' 60 min on Tuesday, Wednesday skipped, then 120 min on Thursday, giving Thursday 10 h.
        Assert.Equal(l_dteMardi.AddDays(2).AddHours(10), l_oPlanning.Chrono.Calendrier_AddDuration(l_dteMardi.AddHours(16), 180, "STANDARD"))
        ' A negative duration walks backwards the same way: Thursday 10 h to 8 h, Wednesday
        ' skipped, then Tuesday 17 h to 16 h.
        Assert.Equal(l_dteMardi.AddHours(16), l_oPlanning.Chrono.Calendrier_AddDuration(l_dteMardi.AddDays(2).AddHours(10), -180, "STANDARD"))
        Assert.False(l_oPlanning.Chrono.Calendrier_IsWorktime(l_dteMardi.AddDays(1).AddHours(10), "STANDARD"))
        ' 12 h 30 lies in the lunch break, so the next working time starts at 13 h.
        Assert.Equal(l_dteMardi.AddHours(13), l_oPlanning.Chrono.Calendrier_GetStartOfNextWorktime(l_dteMardi.AddHours(12.5), "STANDARD"))
    End Sub

    <Fact>
    Public Sub Deux_taches_d_une_machine_ne_se_chevauchent_plus_et_une_tache_verrouillee_garde_ses_dates()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_oVerrouillee As dsTache.TACHERow = f_Tache(l_oPlanning, 1, "M1", _dteLundi.AddHours(9), 60)
        l_oVerrouillee.FLAG_TACHE_VERROUILLEE = True
        Dim l_oA As dsTache.TACHERow = f_Tache(l_oPlanning, 2, "M1", _dteLundi.AddHours(8.5), 60)
        ' The locked task runs 9 h to 10 h on M1. A (8 h 30, 60 min) and B (9 h 30, 120 min) both
        ' overlap it.
        Dim l_oB As dsTache.TACHERow = f_Tache(l_oPlanning, 3, "M1", _dteLundi.AddHours(9.5), 120)

        ' With no arguments, every task is run through the automate.
        l_oPlanning.IndusTache_AutomatePlanification()

        Assert.Equal(_dteLundi.AddHours(9), l_oVerrouillee.DATE_DEBUT_TACHE)
        Assert.Equal(_dteLundi.AddHours(10), l_oVerrouillee.DATE_FIN_TACHE)
        ' A ne tient pas avant la tâche verrouillée : elle passe après, B la suit (pause comprise).
        Assert.Equal(_dteLundi.AddHours(10), l_oA.DATE_DEBUT_TACHE)
        Assert.Equal(_dteLundi.AddHours(11), l_oB.DATE_DEBUT_TACHE)
        ' B takes 11 h to 12 h, skips the break, then 13 h to 14 h, for 120 min in total.
        Assert.Equal(_dteLundi.AddHours(14), l_oB.DATE_FIN_TACHE)

        ' Deux tâches verrouillées qui se chevauchent : l'automate refuse quand on le lui demande.
        l_oA.FLAG_TACHE_VERROUILLEE = True
        ' With A also locked, its transition start at 9 h 30 overlaps the other locked task. The
        ' check of locked tasks requested below then throws claException.
        l_oA.DATE_DEBUT_TRANSITION = _dteLundi.AddHours(9.5)
        Assert.Throws(Of CalreVo.Kernel.claException)(Sub() l_oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, ClaAppPlanning.ePlanif_MajAlertes.Oui, _
                                                          ClaAppPlanning.ePlanif_Historisation.Non, ClaAppPlanning.ePlanif_ActivationManuelle.Non, ClaAppPlanning.ePlanif_VerifVerrouillees.Oui))
    End Sub

    <Fact>
    Public Sub Un_lien_fin_debut_avec_delai_repousse_le_successeur_avec_l_aide_a_la_planification()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_oPredecesseur As dsTache.TACHERow = f_Tache(l_oPlanning, 1, "M1", _dteLundi.AddHours(8), 120)
        Dim l_oSuccesseur As dsTache.TACHERow = f_Tache(l_oPlanning, 2, "M2", _dteLundi.AddHours(8), 60)
        ' The link row gives predecessor 1, successor 2, finish-to-start, and a delay of 60 min.
        l_oPlanning.dsLien.LIEN.AddLIENRow(1, 2, eTypeLien.FIN_DEBUT, 60)

        ' Sans l'aide, le lien ne déplace rien : le successeur commence trop tôt.
        l_oPlanning.IndusTache_PropagerContraintes(l_oPredecesseur.ID_TACHE)
        l_oPlanning.IndusTache_AutomatePlanification(l_oSuccesseur)
        Assert.Equal(_dteLundi.AddHours(8), l_oSuccesseur.DATE_DEBUT_TACHE)
        Assert.Equal(_dteLundi.AddHours(11), l_oSuccesseur.DATE_DEBUT_PLUS_TOT_REELLE)
        ' Without the help mode the automate keeps the 8 h start and only flags the task TropTot.
        Assert.Equal(CInt(eAlerteTache.TropTot), l_oSuccesseur.NUM_ALERTE_TACHE)

        l_oPlanning.SysRegistre.Mode_Aide_Planification = True
        ' With the help mode on, the successor moves to its earliest start and the alert clears.
        l_oPlanning.IndusTache_AutomatePlanification(l_oSuccesseur)
        Assert.Equal(_dteLundi.AddHours(11), l_oSuccesseur.DATE_DEBUT_TACHE)
        Assert.Equal(CInt(eAlerteTache.Aucune), l_oSuccesseur.NUM_ALERTE_TACHE)

        ' Les deux tâches liées forment une gamme.
        Dim l_colGamme As New Hashtable
        ' The hashtable is filled with every task reached through links, so both tasks appear.
        l_oPlanning.IndusTache_trouverGamme(l_oSuccesseur, l_colGamme)
        Assert.Equal(2, l_colGamme.Count)

        ' Le prédécesseur s'allonge : le successeur suit, sur l'autre machine.
        l_oPredecesseur.DUREE_TACHE_PLANIFIEE = 300
        ' 300 min from 8 h: 8 h to 12 h, break, 13 h to 14 h. Running the automate on the
        ' predecessor alone also moves the linked successor on M2, to 14 h + 60 min = 15 h.
        l_oPlanning.IndusTache_AutomatePlanification(l_oPredecesseur)
        Assert.Equal(_dteLundi.AddHours(14), l_oPredecesseur.DATE_FIN_TACHE)
        Assert.Equal(_dteLundi.AddHours(15), l_oSuccesseur.DATE_DEBUT_TACHE)

        ' Le prédécesseur placé mardi, après le successeur passé sur sa machine : le successeur
        ' repasse après lui, et ils n'en bougent plus.
        l_oSuccesseur.COD_RESSOURCE = "M1"
        l_oPlanning.Chrono.Tache_Modifier_DateDebut(l_oPredecesseur, _dteLundi.AddDays(1).AddHours(8))
        ' The second pass checks that the dates are stable. Tuesday 8 h + 300 min = 14 h, plus the
        ' 60 min delay gives 15 h.
        For l_intClic As Integer = 1 To 2
            l_oPlanning.IndusTache_AutomatePlanification()
            Assert.Equal(_dteLundi.AddDays(1).AddHours(8), l_oPredecesseur.DATE_DEBUT_TACHE)
            Assert.Equal(_dteLundi.AddDays(1).AddHours(15), l_oSuccesseur.DATE_DEBUT_TACHE)
        Next
    End Sub

    <Fact>
    Public Sub Le_calage_a_gauche_rapproche_les_taches_et_le_calage_a_droite_les_pousse_vers_la_date_de_fin()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_oA As dsTache.TACHERow = f_Tache(l_oPlanning, 1, "M1", _dteLundi.AddHours(8), 60)
        ' A runs Monday 8 h to 9 h and B runs Wednesday from 8 h, leaving a gap of a day and more
        ' on M1.
        Dim l_oB As dsTache.TACHERow = f_Tache(l_oPlanning, 2, "M1", _dteLundi.AddDays(2).AddHours(8), 60)
        l_oPlanning.SysRegistre.Mode_Aide_Planification = True

        ' Sans calage, le trou reste.
        l_oPlanning.IndusTache_AutomatePlanification()
        Assert.Equal(_dteLundi.AddDays(2).AddHours(8), l_oB.DATE_DEBUT_TACHE)

        l_oPlanning.SysRegistre.Mode_Calage_Gauche = True
        l_oPlanning.IndusTache_AutomatePlanification()
        ' Left alignment closes the gap, and B starts when A ends.
        Assert.Equal(_dteLundi.AddHours(9), l_oB.DATE_DEBUT_TACHE)

        ' Calage à droite jusqu'à la date de fin de l'aide (vendredi 17 h de la semaine suivante).
        l_oPlanning.SysRegistre.Mode_Calage_Gauche = False
        l_oPlanning.SysRegistre.Mode_Calage_Droite = True
        ' Right alignment needs both the registry mode and CalageDroite set. B ends at the last
        ' working hour of the window, Monday + 11 days 17 h, and A ends just before B starts, at
        ' 16 h.
        l_oPlanning.CalageDroite = 1
        l_oPlanning.IndusTache_AutomatePlanification()
        Assert.Equal(_dteLundi.AddDays(11).AddHours(17), l_oB.DATE_FIN_TACHE)
        Assert.Equal(_dteLundi.AddDays(11).AddHours(16), l_oA.DATE_FIN_TACHE)

        ' Désactivé après un échec : plus aucun calage.
        l_oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
        Assert.False(l_oPlanning.SysRegistre.Mode_Aide_Planification OrElse l_oPlanning.SysRegistre.Mode_Calage_Droite)
    End Sub

    <Fact>
    Public Sub Une_tache_finissant_apres_sa_date_au_plus_tard_est_en_alerte_et_une_autre_trop_proche_en_risque()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        ' 8 h + 120 min ends at 10 h, past the latest allowed end of 9 h.
        Dim l_oEnRetard As dsTache.TACHERow = f_Tache(l_oPlanning, 1, "M1", _dteLundi.AddHours(8), 120)
        l_oEnRetard.DATE_FIN_PLUS_TARD_SAISIE = _dteLundi.AddHours(9)
        ' This task ends at 9 h, one hour before its deadline, close enough to count as a risk.
        Dim l_oJuste As dsTache.TACHERow = f_Tache(l_oPlanning, 2, "M2", _dteLundi.AddHours(8), 60)
        l_oJuste.DATE_FIN_PLUS_TARD_SAISIE = _dteLundi.AddHours(10)
        ' This task ends at 11 h on Monday, days before its deadline, so it gets no alert.
        Dim l_oLarge As dsTache.TACHERow = f_Tache(l_oPlanning, 3, "M2", _dteLundi.AddHours(10), 60)
        l_oLarge.DATE_FIN_PLUS_TARD_SAISIE = _dteLundi.AddDays(3)

        l_oPlanning.IndusTache_Actualise_Alertes()

        Assert.Equal(CInt(eAlerteTache.TropTard), l_oEnRetard.NUM_ALERTE_TACHE)
        Assert.Equal(CInt(eAlerteTache.RisqueTropTard), l_oJuste.NUM_ALERTE_TACHE)
        Assert.Equal(CInt(eAlerteTache.Aucune), l_oLarge.NUM_ALERTE_TACHE)

        ' Alerte désactivée dans le registre : plus d'alerte.
        l_oPlanning.SysRegistre.Alerte_Trop_Tard = False
        ' With the late alert off in the registry, even the late task is cleared.
        l_oPlanning.IndusTache_Actualise_Alertes()
        Assert.Equal(CInt(eAlerteTache.Aucune), l_oEnRetard.NUM_ALERTE_TACHE)
    End Sub

    <Fact>
    Public Sub Les_deplacements_de_l_automate_se_defont_en_une_fois()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        f_Tache(l_oPlanning, 1, "M1", _dteLundi.AddHours(8), 120)
        Dim l_oB As dsTache.TACHERow = f_Tache(l_oPlanning, 2, "M1", _dteLundi.AddHours(8), 60)
        Dim l_oC As dsTache.TACHERow = f_Tache(l_oPlanning, 3, "M1", _dteLundi.AddHours(8.5), 60)

        ' Historisation.Oui records the moves. The tasks are packed in a row: 120 + 60 min after 8
        ' h puts C at 11 h.
        l_oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, ClaAppPlanning.ePlanif_MajAlertes.Oui, ClaAppPlanning.ePlanif_Historisation.Oui, _
                                                     ClaAppPlanning.ePlanif_ActivationManuelle.Non, ClaAppPlanning.ePlanif_VerifVerrouillees.Non)
        Assert.Equal(_dteLundi.AddHours(11), l_oC.DATE_DEBUT_TACHE)
        Assert.True(l_oPlanning.Historique.Defaire_Possible)

        ' A single undo restores B and C together and empties the undo stack, so one automate run
        ' forms one history entry.
        l_oPlanning.Historique.Defaire(_oBag)
        Assert.Equal(_dteLundi.AddHours(8), l_oB.DATE_DEBUT_TACHE)
        Assert.Equal(_dteLundi.AddHours(8.5), l_oC.DATE_DEBUT_TACHE)
        Assert.False(l_oPlanning.Historique.Defaire_Possible)
    End Sub

    <Fact>
    Public Sub Durees_d_une_tache_sur_une_autre_machine_et_transition_de_la_matrice()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_oM1 As dsRessource.RESSOURCERow = l_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M1")
        Dim l_oM2 As dsRessource.RESSOURCERow = l_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M2")
        ' Découpe : 50 pièces / h et 30 min de réglage imposés sur M2 ; sur M1 rien d'imposé, les
        ' valeurs par défaut de la machine (100 pièces / h, 10 min) valent, pas celles saisies.
        With l_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE
            Dim l_oSurM2 As dsActiviteRessource.ACTIVITE_RESSOURCERow = .NewACTIVITE_RESSOURCERow
            ' The two imposition constants make M2's own cadence and setup time apply.
            l_oSurM2.COD_ACTIVITE = "DECOUPE" : l_oSurM2.COD_RESSOURCE = "M2" : l_oSurM2.CADENCE = 50 : l_oSurM2.DUREE_REGLAGE = 30
            l_oSurM2.TYPE_IMPOSITION_CADENCE = claAppGestionActiviteRessource.cntTypeImpositionCadence_Unique
            l_oSurM2.TYPE_IMPOSITION_DUREE_REGLAGE = claAppGestionActiviteRessource.cntTypeImpositionReglage_Unique
            .AddACTIVITE_RESSOURCERow(l_oSurM2)
            Dim l_oSurM1 As dsActiviteRessource.ACTIVITE_RESSOURCERow = .NewACTIVITE_RESSOURCERow
            ' Nothing is imposed on this row, so its values of 20 pieces per hour and 99 min are
            ' ignored in favour of M1's machine defaults.
            l_oSurM1.COD_ACTIVITE = "DECOUPE" : l_oSurM1.COD_RESSOURCE = "M1" : l_oSurM1.CADENCE = 20 : l_oSurM1.DUREE_REGLAGE = 99
            .AddACTIVITE_RESSOURCERow(l_oSurM1)
        End With
        l_oM1.CADENCE_MOYENNE = 100 : l_oM1.DUREE_REGLAGE = 10
        Dim l_oTache As dsTache.TACHERow = f_Tache(l_oPlanning, 1, "M1", _dteLundi.AddHours(8), 70)
        l_oTache.COD_ACTIVITE = "DECOUPE" : l_oTache.QTE_PREVUE = 100 : l_oTache.DUREE_REGLAGE_PLANIFIEE = 10

        Assert.True(l_oPlanning.IndusTache_isRessourceCompatible(l_oTache, l_oM2))
        Assert.Equal(30, l_oPlanning.IndusTache_getDureeReglage(l_oTache, l_oM1, l_oM2))
        ' On M2: 30 min of setup plus 100 pieces at 50 per hour, i.e. 120 min, for 150 in all.
        Assert.Equal(30 + 120, l_oPlanning.IndusTache_CalculerDuree(l_oTache, l_oM1, l_oM2))
        ' On M1: 10 min of setup plus 100 pieces at 100 per hour, i.e. 60 min. The row values
        ' would have given 99 + 300.
        Assert.Equal(10 + 60, l_oPlanning.IndusTache_CalculerDuree(l_oTache, l_oM2, l_oM1))

        ' Transition entre deux tâches de M1 : la matrice de l'élément technique 1 (couleur).
        l_oPlanning.SysRegistre.Mode_Temps_Transition = True
        ' Transitions depend on both the registry mode and a technical element attached to the
        ' machine. The matrix row for M1, element 1, gives 45 min to go from ROUGE to BLEU.
        l_oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.AddRESSOURCE_ELEMENT_TECHNIQUERow(l_oM1, 1, True, False, 0, True)
        l_oPlanning.dsMatriceTransition.MATRICE_TRANSITION.AddMATRICE_TRANSITIONRow("M1", 1, "ROUGE", "BLEU", 45)
        ' The earlier task ends at 9 h 10, so this one has free time from 10 h.
        Dim l_oSuivante As dsTache.TACHERow = f_Tache(l_oPlanning, 2, "M1", _dteLundi.AddHours(10), 60)
        l_oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE.AddTACHE_ELEMENT_TECHNIQUERow(l_oTache, 1, "ROUGE")
        l_oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE.AddTACHE_ELEMENT_TECHNIQUERow(l_oSuivante, 1, "BLEU")

        l_oPlanning.IndusTache_AutomatePlanification(l_oSuivante)
        Assert.Equal(45, l_oSuivante.DUREE_TRANSITION)
        Assert.Equal(_dteLundi.AddHours(10), l_oSuivante.DATE_DEBUT_TRANSITION)
        Assert.Equal(_dteLundi.AddHours(10.75), l_oSuivante.DATE_DEBUT_TACHE)
        ' The transition fills 10 h to 10 h 45 before the task, and the padded duration is 60 + 45
        ' = 105.
        Assert.Equal(105, l_oSuivante.DUREE_TACHE_PLANIFIEE_MAJOREE)
    End Sub

    <Fact>
    Public Sub La_solution_choisie_de_l_ordonnancement_se_reporte_sur_les_taches_et_se_defait_en_une_fois()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        ' A occupe la matinée, B (à rendre lundi 10 h) passe après, puis C : B est en retard.
        Dim l_oA As dsTache.TACHERow = f_Tache(l_oPlanning, 1, "M1", _dteLundi.AddHours(8), 240)
        ' A fills 8 h to 12 h, so B lands at 13 h, after its 10 h deadline.
        Dim l_oB As dsTache.TACHERow = f_Tache(l_oPlanning, 2, "M1", _dteLundi.AddHours(13), 60)
        Dim l_oC As dsTache.TACHERow = f_Tache(l_oPlanning, 3, "M1", _dteLundi.AddHours(14), 60)
        l_oB.DATE_FIN_PLUS_TARD_SAISIE = _dteLundi.AddHours(10)

        Dim l_oParam As New obvalio.vsordo3.cla_interface
        ' Counts are set between init() and allocation(), and the per-criterion arrays are filled
        ' only after allocation(). Four criteria are active with equal weights for the single
        ' launch.
        l_oParam.init()
        l_oParam.ts_nbLaunch = 1
        l_oParam.ts_nbCriteres = 4
        l_oParam.allocation()
        For i As Integer = 0 To 3
            l_oParam.critereActif(i) = True
        Next
        l_oParam.ts_alphas(0) = New Double() {1, 1, 1, 1}
        l_oParam.ts_nbIterMax = 100
        l_oParam.ts_nbIterSansAmelMax = 30
        l_oParam.ts_tailleListe = -1

        ' Comme frmMain : un groupe d'historique ouvert pour toute la séance d'ordonnancement.
        l_oPlanning.Historique.Ajouter_Groupe("Ordonnancement", eTypeGroupeHistorique.Ordonnancement, eTypeActionGroupeHistorique.Aucune, Nothing, Nothing)
        Dim l_oOrdo As New claAppOrdonnancement(_oBag, l_oPlanning)
        Assert.True(l_oOrdo.ordonnancer(l_oParam, False), l_oOrdo.Last_Error)
        Dim l_tabQualite() As Double = Nothing
        ' Solutions are returned as indices, best first, under equal weights. Qualities come back
        ' through the ByRef array, and with Integer.MaxValue as the third argument all solutions
        ' are listed.
        Dim l_tabOrdre() As Integer = l_oOrdo.trierSolutions(New Double() {1, 1, 1, 1}, l_tabQualite, Integer.MaxValue)
        Assert.Equal(l_oParam.nbSolutions, l_tabOrdre.Length)
        Assert.False(l_oOrdo.isSolutionInitiale(l_tabOrdre(0)))
        ' The initial plan sorts last, so scheduling improved on it.
        Assert.True(l_oOrdo.isSolutionInitiale(l_tabOrdre(l_tabOrdre.Length - 1)))

        ' La meilleure solution passe B en premier ; les dates suivent le calendrier (pause de midi).
        Assert.True(l_oOrdo.afficherSolution(l_tabOrdre(0)))
        Assert.Equal(_dteLundi.AddHours(8), l_oB.DATE_DEBUT_TACHE)
        Assert.Equal(_dteLundi.AddHours(9), l_oA.DATE_DEBUT_TACHE)
        ' B 8 h to 9 h, then A's 240 min run 9 h to 12 h and 13 h to 14 h, and C 14 h to 15 h.
        Assert.Equal(_dteLundi.AddHours(14), l_oA.DATE_FIN_TACHE)
        Assert.Equal(_dteLundi.AddHours(15), l_oC.DATE_FIN_TACHE)
        ' The best solution's Cmax, converted to a date, is C's end at 15 h.
        Assert.Equal(_dteLundi.AddHours(15), l_oOrdo.f_OrdoFlexibleInteger2Date(CInt(l_oParam.Cmax(l_tabOrdre(0)))))
        l_oPlanning.Historique.Valider_Groupe()

        ' Une seule annulation rend le planning d'avant.
        l_oPlanning.Historique.Defaire(_oBag)
        Assert.Equal(_dteLundi.AddHours(8), l_oA.DATE_DEBUT_TACHE)
        Assert.Equal(_dteLundi.AddHours(13), l_oB.DATE_DEBUT_TACHE)
        Assert.False(l_oPlanning.Historique.Defaire_Possible)
    End Sub

    <Fact>
    Public Sub Les_dates_limites_de_l_aide_refusent_un_ecart_trop_court_et_replanifient()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_oAvant As dsTache.TACHERow = f_Tache(l_oPlanning, 1, "M1", _dteLundi.AddHours(8), 60)
        Dim l_oTache As dsTache.TACHERow = f_Tache(l_oPlanning, 2, "M1", _dteLundi.AddDays(2).AddHours(8), 60)
        l_oPlanning.SysRegistre.Mode_Aide_Planification = True
        l_oPlanning.SysRegistre.Mode_Calage_Gauche = True
        ' A new window is refused when its start falls less than 7 days before its end.
        l_oPlanning.SysRegistre.Delta_Jours_Ordonancement = 7

        ' Début à 3 jours de la fin : refusé, rien ne change.
        Assert.False(l_oPlanning.IndusTache_ChangeDates(_dteLundi.AddDays(11), True))
        Assert.Equal(_dteLundi, l_oPlanning.IndusTache_GetDatesPlanification(True))

        ' Début mardi : accepté ; la tâche calée à gauche ne remonte pas avant, celle de lundi
        ' (commencée avant le début de l'aide) ne bouge pas.
        Assert.True(l_oPlanning.IndusTache_ChangeDates(_dteLundi.AddDays(1), True))
        Assert.Equal(_dteLundi.AddDays(1), l_oPlanning.IndusTache_GetDatesPlanification(True))
        Assert.Equal(_dteLundi.AddDays(14), l_oPlanning.IndusTache_GetDatesPlanification(False))
        Assert.Equal(_dteLundi.AddDays(1).AddHours(8), l_oTache.DATE_DEBUT_TACHE)
        Assert.Equal(_dteLundi.AddHours(8), l_oAvant.DATE_DEBUT_TACHE)
    End Sub

    <Fact>
    Public Sub Les_coefficients_de_l_ordonnancement_se_rangent_par_niveau_de_qualite()
        Dim l_oPlanning As ClaAppPlanning = f_Planning()
        Dim l_colCoeff As New DirectPlanning.VSOrdo3.COL_COEFF_ORDO_V3
        For i As Integer = 0 To 2
            Dim l_oCoeff As New DirectPlanning.VSOrdo3.COEFF_ORDO_V3
            ' COEFF_CMAX runs 0, 0.25, 0.5 across the three lines. The D suffix keeps the values
            ' decimal so the equality checks below are exact.
            l_oCoeff.ID_LIGNE = i : l_oCoeff.COEFF_CMAX = 0.25D * i : l_oCoeff.COEFF_LMAX = 1 : l_oCoeff.COEFF_ETI = 0.33D : l_oCoeff.COEFF_EUI = 0
            l_colCoeff.Add(l_oCoeff)
        Next
        ' The lines are stored under key 2. They are read back in full, one line can be fetched by
        ' key and line number, and an unused key such as 3 yields an empty list.
        l_oPlanning.SysRegistre.Set_Tous_Coefficient_Ordo_V3(2, l_colCoeff)
        Dim l_colRelue As DirectPlanning.VSOrdo3.COL_COEFF_ORDO_V3 = l_oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(2)
        Assert.Equal(3, l_colRelue.Count)
        Assert.Equal(0.5D, l_colRelue(2).COEFF_CMAX)
        Assert.Equal(0.33D, l_oPlanning.SysRegistre.Get_Coefficient_Ordo_V3(2, 1).COEFF_ETI)
        Assert.Empty(l_oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(3))

        ' Une liste plus courte remplace la précédente en entier.
        l_colCoeff.RemoveAt(2)
        ' Saving two lines under the same key replaces the three stored earlier rather than
        ' merging with them.
        l_oPlanning.SysRegistre.Set_Tous_Coefficient_Ordo_V3(2, l_colCoeff)
        Assert.Equal(2, l_oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(2).Count)
    End Sub

End Class
