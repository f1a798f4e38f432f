' Enumérations du programme (hors registre système, voir SysRegistre.Enumerations.vb).
' Chaque énumération est définie une seule fois avec ses vraies valeurs ; les autres
' orthographes employées par les appelants sont des alias de la valeur qu'elles désignent.
Imports System.ComponentModel
Imports DirectPlanning.AppLayer

Namespace DirectPlanning

#Region "Constantes"

    ''' <summary>
    ''' Constantes de l'application (les membres d'un module sont visibles sans qualification ;
    ''' les appelants la nomment aussi DP_Constantes).
    ''' </summary>
    Public Module Constantes

        ''' <summary>Minutes d'une journée entière (fin de journée à 24:00).</summary>
        Public Const MINUTES_24H00 As Integer = 1440

        ''' <summary>Nombre de marqueurs privés (1 à 5) ; les marqueurs de numéro supérieur sont publics.</summary>
        Public Const nb_Marq As Integer = 5

        ''' <summary>
        ''' Mode de saisie d'un formulaire ou d'un planning. Un planning est en consultation ou en
        ''' modification ; un formulaire de détail y ajoute création, duplication, suppression et
        ''' sélection (liste ouverte comme sélecteur).
        ''' </summary>
        Public Enum eModeSaisie
            Aucun = 0
            Consultation = 1
            Modification = 2
            Creation = 3
            Duplication = 4
            Suppression = 5
            ' Modes propres à leurs appelants : planning ouvert pour une sélection, où le Gantt ne
            ' crée pas de tâche (frmGantt) ; détail d'une tâche existante ouvert depuis le Gantt hors
            ' consultation (frmGantt, frmDetailTache) ; planning d'une base (frmInformationsPlanning)
            eSelection = 6
            eContraintes_Manuel_MFE = 7
            VSP_MODE_SANS_PROJET = 8
            VSP_MODE_BASE_DEMO = 9
            ' Liste ouverte comme sélecteur : les sélecteurs sont configurés en consultation et y
            ' reconnaissent la sélection (frmListeJoursTypeV2, frmListeJoursType)
            Selection = Consultation
            ' Autres orthographes des appelants
            msAucun = Aucun
            SYS_Saisie_Aucune = Aucun
            EnConsultation = Consultation
            Consulter = Consultation
            NormalConsultation = Consultation
            Lecture = Consultation
            [ReadOnly] = Consultation
            Read = Consultation
            LectureSeule = Consultation
            Lecture_Seule = Consultation
            en_Lecture = Consultation
            intConsultation = Consultation
            eCONSULTATION = Consultation
            INTER_CONSULT = Consultation
            PER_SAI_Consulter = Consultation
            intModeSaisie_Consultation = Consultation
            Visualisation = Consultation
            Visu = Consultation
            Visualiser = Consultation
            Consulting = Consultation
            en_consultation = Consultation
            SAISIE_LECTURE = Consultation
            OUVERTURE_RECHERCHE = Consultation
            STANDARD = Consultation
            msRestreint = Consultation
            Agenda = Consultation
            Saisie_De_Mission = Consultation
            MoveSlot = Consultation
            Frequentille = Consultation
            eAffichage = Consultation
            Mode_MultiUsers = Consultation
            ModeGestion = Consultation
            eContraintes_Automatique = Consultation
            InitialAvantMatu = Consultation
            SansDependance = Consultation
            Saisie = Consultation
            eSaisieLogin = Consultation
            Password_Lecture = Consultation
            Modifier = Modification
            NormalLectureSeule = Modification ' fiche d'entité modifiable du détail d'une tâche
            en_Modification = Modification
            intModification = Modification
            eMODIFICATION = Modification
            eModeModification = Modification
            PER_SAI_Modifier = Modification
            intModeSaisie_Modification = Modification
            Modif = Modification
            Modif_Simple = Modification
            Editing = Modification
            Edition = Modification
            Updating = Modification
            Ecriture = Modification
            Verrouille = Modification
            Planification = Modification
            Planning = Modification
            MSA_MODIF = Modification
            MODIF_MODELE = Modification
            Transactionnel = Modification
            V8_1 = Modification
            AvecDependance = Modification
            Indetermine = Modification
            Multiple = Modification
            eModificationMotPassword = Modification
            Creer = Creation
            Creating = Creation
            en_Creation = Creation
            intCreation = Creation
            eCreation = Creation
            eModeSaisie_Creation = Creation
            PER_SAI_Creation = Creation
            INTER_CREE = Creation
            Ajout = Creation
            eModeAjout = Creation
            eModeAjoutEtDupliquer = Creation
            Nouveau = Creation
            eNouvelElement = Creation
            Insertion = Creation
            Initialiser = Creation
            CreationTransactionnelle = Creation
            EnCours = Creation
            Demonstration = Creation ' planning jamais enregistré : sa fermeture l'enregistre sous
            MSA_INIT = Creation
            FirstConnexion = Creation
            eSaisieCreation = Creation
            Dupliquer = Duplication
            Duplicating = Duplication
            en_Duplication = Duplication
            intDuplication = Duplication
            eDuplication = Duplication
            eModeSaisie_Duplication = Duplication
            PER_SAI_Dupliquer = Duplication
            INTER_DUPLIC = Duplication
            eModeDuplication = Duplication
            DupliquerEnregistrer = Duplication
            DuplicationTransactionnelle = Duplication
            Supression = Suppression
            eModeSaisie_Supprimer = Suppression
        End Enum

    End Module

#End Region

#Region "Planning, utilisateurs, fichiers"

    ''' <summary>
    ''' Type de planning. Les valeurs sont ordonnées du plus complet au plus simple : une licence
    ''' ou un critère valable pour un type l'est pour les types de valeur supérieure.
    ''' </summary>
    Public Enum eTypePlanning
        Industrie = 1
        Projet = 2
        Service = 3
        ' Autres orthographes des appelants
        Industriel = Industrie
        VSP_TP_INDUSTRIE = Industrie
        ModeIndustrie = Industrie
        Planning_Industrie = Industrie
        Planning_d_ordonnancement = Industrie
        Production = Industrie
        DPPLANV2 = Industrie
        GANTT_CHARGE = Industrie
        Technique = Industrie
        Multiprojet = Industrie
        Planning = Industrie
        GANTT_COMBINE = Industrie
        Machine = Industrie
        PLANNING_MACHINE = Industrie
        Capa = Industrie
        e_Global = Industrie
        PlanningLineaire = Industrie
        PLANNING_USINES = Industrie
        CalendrierMachines = Industrie
        eTypePlanningRessource = Industrie
        Individu = Industrie
        PJ = Industrie
        Planning_Type = Industrie
        Construction = Industrie
        Reglage = Industrie
        Flexible = Industrie
        Maintenance = Industrie
        ttLot = Industrie
        InTemps = Industrie
        Defini = Industrie
        PlanningOperationnel = Industrie
        PlanningReference = Industrie
        Previsionnel = Industrie
        Cycle = Industrie
        VSP_TP_PROJET = Projet
        ModeProjet = Projet
        Planning_Projet = Projet
        PPPLUS = Projet
        RESSOURCEATELIER = Projet
        Planning_Accessoire = Projet
        PlanningSuivi = Projet
        Gantt = Projet
        eTypeTemporaire = Projet
        VSP_TP_SERVICE = Service
        ModeService = Service
        Planning_Service = Service
        PSE = Service
        RESSOURCEHUMAINE = Service
        CalendrierTaches = Service
        CapacityPlanning = Service
        TYPE_PLANNING_COMMANDE = Service
        PlanningDetailleProduit = Service
        MonoTache_non_ressource = Service
        Specifique = Service
        SUIVI_TACHE = Service
        Agenda = Service
        PlanningJalon = Service
        eTypeDefinitif = Service
        Organisationnel = Service
        ePlanningMulti = Service
        Reel = Service
        ORDONANCEMENT_PURE = Service
        Planning_de_lancement = Service
        Consultation = Service
        TiersDuTemps = Service
        BudgetTravail = Service
        ApplicationDefaut = Service
        eTypePlanningMarqueur = Service
    End Enum

    ''' <summary>
    ''' Niveau d'accès d'un utilisateur au planning (SYS_USER.NIVEAU_ACCES_PLANNING), croissant :
    ''' un test de niveau vaut pour tous les niveaux supérieurs.
    ''' </summary>
    Public Enum eNiveauAccesUtilisateur
        Consultation = 1
        Modification_Restreinte = 2
        Modification = 3
        Super_Utilisateur = 4
        ' Autres orthographes des appelants (dont eNiveauAcces)
        NAU_CONSULTATION = Consultation
        Reader = Consultation
        LectureSeule = Consultation
        Ordonnancement = Modification_Restreinte
        Avancé = Modification
        NAU_GESTION_AVANCEE = Modification
        Moyen = Modification
        Superviseur = Modification
        Cabinet = Modification
        ModificationOccurrence = Modification
        Utilisateur_Planning = Modification
        Writer = Modification
        naResponsable_Sous_Eligne = Modification
        Expert = Super_Utilisateur
        ADMIN = Super_Utilisateur
        Administrateur = Super_Utilisateur
        AdministrateurSysteme = Super_Utilisateur
        NAU_PUBLICATION = Super_Utilisateur
        Utilisateur_Visu = Super_Utilisateur
        naAdministrateur = Super_Utilisateur
        SuperAdmin = Super_Utilisateur
    End Enum

    ''' <summary>
    ''' Privilèges d'un utilisateur, cumulables (SYS_USER.PRIVILEGES est la somme des drapeaux).
    ''' </summary>
    <Flags()> _
    Public Enum ePrivilegesUtilisateur
        Personnalisations = 1
        OrdonnancementPlanning = 2
        Saisie_Donnees_Techniques = 4
        Calendriers = 8
        Entites = 16
        ' Autres orthographes des appelants
        Listes_paramétrables = Personnalisations
        DirectPlanning = Personnalisations
        ManipulationLigneOrdo = OrdonnancementPlanning
        GroupeRessources = Saisie_Donnees_Techniques
        Co_Admin = Saisie_Donnees_Techniques
        AdminDP = Saisie_Donnees_Techniques
        Privilege_Administrateur_Table_Reference = Saisie_Donnees_Techniques
        Modifie = Saisie_Donnees_Techniques
        GestionParametrage = Saisie_Donnees_Techniques
        MODIF_RESSSOURCES = Saisie_Donnees_Techniques
        Planificateur = Calendriers
        GestionCalendrier = Calendriers
        ModificationPlanning = Calendriers
        Parametrage = Calendriers
        Administrateur = Entites
        CONFIGURATION = Entites
        Responsable = Entites
        Gestionnaire_Planning = Entites
        Administrateur_DirectPlanning_OrganisationCentrale = Entites
    End Enum

    ''' <summary>Nature d'un fichier planning (en-tête Type_Fichier de claFichierDP).</summary>
    Public Enum eTypeFichier
        Modele = 1
        Export = 2
    End Enum

    ''' <summary>
    ''' Réglages de l'utilisateur sur ce poste (claBag.UserGlobalSettings), rangés par valeur.
    ''' </summary>
    Public Enum eUserGlobalSettings
        LangueID = 0
        LastPlanning = 1
        RechercherMAJ = 2
        Last_Server_Used = 3
        Last_Paths = 4
        TypeTableur = 5
        US_ScrInDtFmtd = 6
        US_ScrInOoDtFmtd = 7
        IsTaskDetailXGanttAllowedInDirectPlaningGantt = 8
        User_ActiveFonctionSpecifique = 9
        TYPE_RESSOURCE_EXPORT_DEFAUT = 10
        ParametreExportCourant = 11
        ' Autres orthographes des appelants
        OuvrirPlanningID = LastPlanning
        seekUpdate = RechercherMAJ
        AutoCheckUpdate = RechercherMAJ
        Derniere_Recherche_Fichier_Planning = Last_Paths
        User_DossierDerniereOuvertue = Last_Paths
        US_ScrIn = TypeTableur
        TypeExportFichier = TypeTableur
        OuvrirLeDocumentExportApplication = TypeTableur
        Export_Format_Date_xls = US_ScrInDtFmtd
        Export_Format_Date_Oo = US_ScrInOoDtFmtd
    End Enum

    ''' <summary>Tableur choisi pour les exports (réglage TypeTableur : 1 = OpenOffice, sinon Excel).</summary>
    Public Enum eTypeTableurExport
        OpenOffice = 1
    End Enum

#End Region

#Region "Historique des modifications"

    ''' <summary>Nature d'un groupe de l'historique (annuler / refaire).</summary>
    Public Enum eTypeGroupeHistorique
        Standard = 0
        Parametre = 1
        Ordonnancement = 2
        ' Autres orthographes des appelants
        GRP_IHM = Standard
        Instantane = Standard
        PasDId = Standard
        Manuel = Standard
        Action = Standard
        AUTOMATIQUE = Standard
        Tache_Deplacement_Intertache = Parametre
    End Enum

    ''' <summary>Changement de réglage qu'un groupe Parametre de l'historique enregistre.</summary>
    Public Enum eTypeActionGroupeHistorique
        Aucune = 0
        ActiverAidePlanification = 1
        DesactiverAidePlanification = 2
        DesactiverAidePlanificationAvecCalageGauche = 3
        DesactiverAidePlanificationAvecCalageDroite = 4
        ActiverCalageGauche = 5
        DesactiverCalageGauche = 6
        ActiverCalageDroite = 7
        DesactiverCalageDroite = 8
        ' Autres orthographes des appelants
        GRP_ACT_SAISIE = Aucune
        PasdId = Aucune
        Ajout = Aucune
        DETAIL = Aucune
        LIEN_SUPPRIMER = Aucune
        Standard = Aucune
        Action_Direct = ActiverCalageDroite
        Action_Annuler = DesactiverCalageGauche
    End Enum

    ''' <summary>Action portée par un élément de l'historique ou une modification de tâche.</summary>
    Public Enum eTypeActionModification
        Creation = 1
        Modification = 2
        Suppression = 3
        ' Autres orthographes des appelants
        CreationElement = Creation
        eTacheCreer = Creation
        MODIF = Modification
        MODIF_ELEMENT = Modification
        ModificationElement = Modification
        eTacheModifier = Modification
        Action = Modification
        DELETE_ELEMENT = Suppression
        eTacheSupprimer = Suppression
    End Enum

    ''' <summary>Table de l'enregistrement porté par un élément de l'historique.</summary>
    Public Enum eTypeElementModification
        Tache = 1
        Lien = 2
        ElementTechnique = 3
        Marqueur = 4
        ' Autres orthographes des appelants
        ELEM_TAC = Tache
        TACHE_MODIFICATION = Tache
        TACHE_MARQUEUR_MODIFICATION = Marqueur
    End Enum

#End Region

#Region "Calendriers"

    ''' <summary>
    ''' Faction (plage de travail) d'un jour type : la journée entière ou l'une des trois équipes.
    ''' </summary>
    Public Enum eFaction
        Jour = 0
        Matin = 1
        ApresMidi = 2
        Nuit = 3
        ' Autres orthographes des appelants
        Tous = Jour
        Journée = Jour
        Journee = Jour
        Jour_Id = Jour
        instant = Jour
        Matin_Id = Matin
        Changement1 = Matin
        AprèsMidi = ApresMidi
        ApresMidi_Id = ApresMidi
        Changement2 = ApresMidi
        Nuit_Id = Nuit
        Changement3 = Nuit
        soir = Nuit
    End Enum

    ''' <summary>Catégorie d'un jour type (JOUR_TYPE.CATEGORIE_JOUR_TYPE).</summary>
    Public Enum eJourType
        Standard = 1
        Exceptionnel = 2
        Specifique = Exceptionnel
        ' Autres orthographes des appelants (dont eCategorieJour)
        JourReference = Standard
        CAP = Standard
        Chantier = Standard
        Flexible = Standard
        Horaire = Exceptionnel
        Deplacement = Exceptionnel
        Individuel = Specifique
    End Enum

    ''' <summary>Nature d'une semaine type (hebdomadaire ou exceptionnelle).</summary>
    Public Enum eSemaineType
        Hebdo = 1
        Exceptionnelle = 2
        ' Autres orthographes des appelants (dont eCategorieSemaine)
        Ouvee = Hebdo
        eSemaineException = Exceptionnelle
    End Enum

    ''' <summary>Premier et dernier jours de la semaine (lundi = 1, dimanche = 7).</summary>
    Public Enum eJOUR
        LUNDI_id = 1
        DIMANCHE_id = 7
    End Enum

#End Region

#Region "Gantt"

    ''' <summary>
    ''' Indices des champs d'un noeud du Gantt (tableau de 56 valeurs passé à InsertNodeRecord et
    ''' lu par DataField). Les noms d'eColonneIdNode et d'eDataFieldNode désignent les mêmes champs.
    ''' </summary>
    Public Enum eVCHierarchyCol
        Id_Tache = 0
        StartTime = 1
        StartTimeConstraint = 2
        Duration = 3
        TwinDuration = 4
        EndTime = 5
        CodeCalendar = 6
        LeftSideColumn1 = 7
        LeftSideColumn2 = 8
        LeftSideColumn3 = 9
        LeftSideColumn4 = 10
        Line1 = 11
        MainFillColor = 16
        LineColor1 = 17
        SideTransitionFillColor = 22
        NonPlanned = 26
        FirstMarkerDate = 28
        SecondMarkerDate = 29
        ThirdMarkerDate = 30
        FourthMarkerDate = 31
        FifthMarkerDate = 32
        DurationFirstMarker = 33
        DurationSecondMarker = 34
        FirstMarkerFillColor = 35
        SecondMarkerFillColor = 36
        ThirdMarkerFillColor = 37
        FourthMarkerFillColor = 38
        FifthMarkerFillColor = 39
        SixthMarkerFillColor = 40
        SeventhMarkerFillColor = 41
        EightMarkerFillColor = 42
        NinethMarkerFillColor = 43
        TenthMarkerFillColor = 44
        FirstMarkerImage = 45
        ' Autres orthographes des appelants (dont eColonneIdNode et eDataFieldNode)
        Date_Debut = StartTimeConstraint
        ID_Groupe1 = LeftSideColumn1
        ID_Groupe2 = LeftSideColumn3
        IsActualEnabled = MainFillColor
        IsPlannedEnabled = SideTransitionFillColor
        CouleurLayer0 = MainFillColor
        CouleurLayer6 = SideTransitionFillColor
        Marqueur0 = FirstMarkerFillColor
        Marqueur1 = SecondMarkerFillColor
        Marqueur2 = ThirdMarkerFillColor
        Marqueur3 = FourthMarkerFillColor
        Marqueur4 = FifthMarkerFillColor
        Marqueur5 = SixthMarkerFillColor
        Marqueur6 = SeventhMarkerFillColor
        Marqueur7 = EightMarkerFillColor
        Marqueur8 = NinethMarkerFillColor
        Marqueur9 = TenthMarkerFillColor
        ' ColonneNode (frmGantt.NavigationSelection)
        identifiant = Id_Tache
        dateDebut = StartTime
        dateFin = EndTime
    End Enum

    ''' <summary>Indices des champs d'un lien du Gantt (tableau de 6 valeurs d'InsertLinkRecord).</summary>
    Public Enum eDataFieldLink
        Informations_De_Tri = 4
        Visibite = 5
    End Enum

    ''' <summary>Déplacements de l'affichage du Gantt (Action_Aller).</summary>
    Public Enum eNavigationXgantt
        Debut_Horizon = 0
        Debut_Planning = 1
        Ecran_Precedent = 2
        Date_Actuelle = 3
        Ecran_Suivant = 4
        Fin_Planning = 5
        Fin_Horizon = 6
        Selection = 7
        Debut_Aide_Planification = 8
        Fin_Aide_Planification = 9
        Scroll_Precedent = 10
        Scroll_Suivant = 11
        ' Autres orthographes des appelants
        nxHome = Debut_Horizon
        Start = Debut_Planning
        DebutProjet = Debut_Planning
        PremiereTache = Debut_Planning
        nxMainActivityFirst = Debut_Planning
        Reculer = Ecran_Precedent
        nxMainActivityPrevious = Ecran_Precedent
        Aujourdhui = Date_Actuelle
        DateCourante = Date_Actuelle
        Today = Date_Actuelle
        Avancer = Ecran_Suivant
        nxMainActivityNext = Ecran_Suivant
        DerniereTache = Fin_Planning
        nxMainActivityLast = Fin_Planning
        nxEnd = Fin_Horizon
        TacheSelectionnee = Selection
        nxMainActivitySelected = Selection
        nxGoTo = Selection
        DebutPlanification = Debut_Aide_Planification
        FinPlanification = Fin_Aide_Planification
        nxPrevious = Scroll_Precedent
        Gauche = Scroll_Precedent
        Haut = Scroll_Precedent
        ZOOM_ARRIERE = Scroll_Precedent
        nxNext = Scroll_Suivant
        Droite = Scroll_Suivant
        Bas = Scroll_Suivant
        DEZOOM_AVANT = Scroll_Suivant
    End Enum

    ''' <summary>Echelles de temps du Gantt (numéro d'échelle 1 à 5).</summary>
    Public Enum eDimensionsXgantt
        PartialMonth = 5
    End Enum

    ''' <summary>Couleurs particulières des cartes de couleurs du Gantt (valeurs ARGB).</summary>
    Public Enum eCouleurs
        aucune = -99999999
        Default_Tache = -7876870
    End Enum

    ''' <summary>Etat de la mise en évidence (critères rapides) du Gantt.</summary>
    Public Enum eStatutEvidence
        Aucun = 0
        Chargement = 1
        Liste_Selective = 2
    End Enum

#End Region

#Region "Tâches, liens, marqueurs"

    ''' <summary>Type d'un lien entre deux tâches (LIEN.TYPE_LIEN).</summary>
    Public Enum eTypeLien
        Aucun = 0
        FIN_DEBUT = 1
    End Enum

    ''' <summary>Type d'un marqueur (CONFIG_MARQUEUR.TYPE_MARQUEUR).</summary>
    Public Enum eTypeMarqueur
        marqueur_simple = 1
        MarqueurON_OFF = 1
        ' Autres orthographes des appelants (dont eType_Marqueur, enuTypeMarqueur, TypeMarqueur)
        Simple = marqueur_simple
        MarqueurNomme = MarqueurON_OFF
    End Enum

    ''' <summary>Date de contrainte d'une tâche (GetDateContrainte).</summary>
    Public Enum eTypeContrainte
        DebutManuelle = 1
        FinManuelle = 2
        DebutMarqueur = 3
        DebutPredecesseur = 4
        DebutReelle = 5
        FinReelle = 6
        FinSuccesseur = 7
        DebutGamme = 8
        FinGamme = 9
        ' Autres orthographes des appelants
        DateDebutPlusTot = DebutReelle
        DateFinPlusTard = FinReelle
        FE = FinReelle
        DATE_REA = FinReelle
        DateDebutPlusTotGamme = DebutGamme
        DateFinPlusTardGamme = FinGamme
    End Enum

    ''' <summary>Erreur relevée par la validation du détail d'une tâche.</summary>
    Public Enum eTypeErreur
        aucune = 0
        Contrainte = 1
        DureeRestante = 2
    End Enum

    ''' <summary>Méthode de calcul de la durée restante d'une tâche.</summary>
    Public Enum eMeth_Calcul_Restant
        DureeRealiseePourcent = 1
        DureePrevueDifference = 2
    End Enum

    ''' <summary>Saisie de la fin d'une tâche : par la date de fin ou par la durée.</summary>
    Public Enum eModeTypeSaisieDebutFin
        SaisieFin = 0
        SaisieDuree = 1
    End Enum

    ''' <summary>Répartition d'une tâche en passages ou en unités d'oeuvre.</summary>
    Public Enum eTachePassageMode
        Passage_Unique = 0
        Passages_Multiple = 1
        Unite_Oeuvre = 2
        Unite_Oeuvre_Quantite_Variable = 3
        Unite_Oeuvre_Set = 4
    End Enum

    ''' <summary>Présentation du détail des quantités d'une tâche.</summary>
    Public Enum eModeAffichageDetailTache
        Standard = 0
        Chantier = 1
        Recettage = 2
        Industrie = 3
    End Enum

    ''' <summary>Unité d'un report ou d'une duplication de tâches.</summary>
    Public Enum eTypeReport
        AUCUN = 0
        HEURE = 1
        JOUR = 2
        SEMAINE = 3
        DATE_HEURE = 4
        ' Autres orthographes des appelants
        Heures = HEURE
        ReportEnDate = HEURE
        Duplicer = HEURE
        ReportEnDateHeure = DATE_HEURE
        DateDirecte = DATE_HEURE
        DATE_AAAAMMJJ = DATE_HEURE
    End Enum

    ''' <summary>Réponse retenue dans l'avertissement de déplacement de tâches.</summary>
    Public Enum eChar
        Y = 6
    End Enum

    ''' <summary>Modification d'un lien faite sans message de confirmation.</summary>
    Public Enum eTypeModif
        SILENCIEUSE = 1
    End Enum

    ''' <summary>
    ''' Parties du détail d'une tâche à rafraîchir : drapeaux cumulables, All = tout. Les noms
    ''' propres à chaque contrôle de détail sont des alias des drapeaux de même sens.
    ''' </summary>
    <Flags()> _
    Public Enum eTypeActualisation
        InfosTache = 1
        DatesTache = 2
        Cycle = 4
        Prevu = 8
        Realise = 16
        EtatAvancement = 32
        Marqueur = 64
        Notes = 128
        ElementTechnique = 256
        Agencer = 512
        Planifie = 1024
        Ressource = 2048
        Activite = 4096
        Affectation = 8192
        ChargerTout = 16384
        All = -1
        ' Autres orthographes des appelants
        TypeActuGeneral = InfosTache
        Libele_Tache = InfosTache
        TypeActuLib_Processus = InfosTache
        TypeActuLib_Fonction = InfosTache
        TypeActuLib_Ouvrage = InfosTache
        TypeActu_Autre = InfosTache
        eTypeActu_GenerationInit = InfosTache
        Type_Fiche = InfosTache
        Type_Niveau = InfosTache
        Type_Statut = InfosTache
        Type_Structure = InfosTache
        InfosSupplementaire = InfosTache
        Dates = DatesTache
        TypeActuDate = DatesTache
        eTypeActu_Date = DatesTache
        Quantite = Prevu
        eTypeActu_Quantite = Prevu
        Type_Prevu = Prevu
        onDureePrevue = Prevu
        TypeActuTps_Prevue = Prevu
        Duree = Prevu
        Type_Actualise = Realise
        TypeActuTps_Actualise = Realise
        eTypeActu_Temps_Passage = Realise
        SuiviQuantiteEntree = Realise
        SuiviQuantiteSortie = Realise
        SuiviQuantiteFin = Realise
        SuiviQuantiteRebuts = Realise
        onEtatAvancement = EtatAvancement
        TypeActuAvancement = EtatAvancement
        eTypeActu_Avancement = EtatAvancement
        onMethodeDureeRestante = EtatAvancement
        Marqueurs = Marqueur
        TypeActuMarqueur = Marqueur
        SaisieMode = Agencer
        SaisieIndustrie = Agencer
        SaisieChantier = Agencer
        ModeAffichageDetailTache = Agencer
        onDureePlanifiee = Planifie
        AffichageSynoptique = Planifie
        eTypeActu_Ressource = Ressource
        GroupeRessource = Ressource
        eTypeActu_Activite = Activite
        eTypeActu_Affectation = Affectation
        APlanifier = Affectation
        Verrou = Affectation
        eTypeActu_ChargerTout = ChargerTout
        Invalidate = ChargerTout
    End Enum

#End Region

#Region "Ressources, zones paramétrables, listes"

    ''' <summary>
    ''' Portée d'une sélection de ressources ; sert aussi de type de groupe ou de ressource
    ''' (MODE_AFFICHAGE_RESSOURCE.TYPE_GROUPE_OU_RESSOURCE).
    ''' </summary>
    Public Enum ePorteeRessource
        Globale = 0
        Groupe = 1
        Ressource = 2
        ' Autres orthographes des appelants (dont eTypeGroupeOuRessource) ; aucune restriction :
        ' toutes les ressources
        Aucune = Globale
        Aucun = Aucune
        TAUCUNE = Aucune
        Tous = Globale
        TOUT = Globale
        Toutes = Globale
        ALL_RES = Globale
        GlobalGroupe = Globale
        Groupe_Ressource = Groupe
        Individu = Ressource
    End Enum

    ''' <summary>Type d'une zone paramétrable (TYPE_PARAM).</summary>
    Public Enum eNumTypeZone
        TEXTE = 0
        ' Autres orthographes des appelants
        Saisie_Texte = TEXTE
    End Enum

    ''' <summary>Numéro d'une zone paramétrable (1 à 10).</summary>
    Public Enum eNumZone
        Zone_1 = 1
        Zone_2 = 2
        Zone_3 = 3
        Zone_4 = 4
        Zone_5 = 5
        Zone_6 = 6
        Zone_7 = 7
        Zone_8 = 8
        Zone_9 = 9
        Zone_10 = 10
    End Enum

    ''' <summary>Style d'un champ de liste paramétrable (dtListeChamp.id_Style).</summary>
    Public Enum eSchemaStyleChampListe
        SmallDateTime = 1
        Seconde = 2
        Nbr = 3
        Numeric2dec = 4
        Numeric3dec = 5
        Numeric5dec = 6
        Money = 7
        Percent = 8
        [Integer] = 9
        [Boolean] = 10
        Combo = 11
        Repere = 12
        CodeTemps = 13
        IdTiers = 14
        ' Autres orthographes des appelants
        Numerique = Nbr
        Numerique_decimal = Numeric2dec
        Volume = Numeric3dec
        Poids = Numeric5dec
        Surface = Money
        Pourcentage = Percent
        Numerique_Entier = [Integer]
        PickerGeneriqueRepere = 15 ' code/libellé choisi dans une table jointe (texte), distinct de Repere (numérique)
        Jour = CodeTemps
    End Enum

    ''' <summary>Origine d'une liste de critères rapides à construire.</summary>
    Public Enum eTypeChargementListe
        Edition = 0
        Criteres_Rapides = 1
        Gantt = 2
    End Enum

    ''' <summary>Nature d'un critère rapide.</summary>
    Public Enum eTypesCriteresRapides
        Aucun = 0
        Filtre = 1
        Diagramme = 2
        Liste_multiple = 3
        Utilisateur = 4
        Filtre_avec_saisie = 5
        Liste_multiple_changeable = 6
        Séparateur = 7
    End Enum

    ''' <summary>
    ''' Critères rapides de mise en évidence, dans l'ordre des boutons (les valeurs fixent l'ordre).
    ''' </summary>
    Public Enum eCleCriteresRapides
        <Description("Aucun critère"), AttributLocalisation("_#2110"), AttributImage("mise_evidence_aucune16"), _
         AttributCritereRapide(eTypesCriteresRapides.Filtre_avec_saisie, eTypePlanning.Service, False)> _
        Aucun_critere = 0
        <Description("Vue de recherche"), AttributLocalisation("_#2111"), AttributImage("mise_evidence_liste16"), _
         AttributCritereRapide(eTypesCriteresRapides.Filtre_avec_saisie, eTypePlanning.Service, True)> _
        VueRecherche_Evidence = 100
        <Description("Jour de ... à ..."), AttributLocalisation("_#2114"), AttributImage("mise_evidence_jour16"), _
         AttributCritereRapide(eTypesCriteresRapides.Filtre_avec_saisie, eTypePlanning.Service, True)> _
        JourDeA = 2
        <Description("Même ressource"), AttributLocalisation("_#2112"), AttributImage("mise_evidence_ressource16"), _
         AttributCritereRapide(eTypesCriteresRapides.Utilisateur, eTypePlanning.Service, True), _
         AttributDataSelect(GetType(dsRessource), "RESSOURCE", "COD_RESSOURCE")> _
        Même_Ressource_Créneau_time = 3
        <Description("Même ressource après la tâche courante"), AttributLocalisation("_#2113"), AttributImage("mise_evidence_ressource16"), _
         AttributCritereRapide(eTypesCriteresRapides.Utilisateur, eTypePlanning.Service, True), _
         AttributDataSelect(GetType(dsRessource), "RESSOURCE", "COD_RESSOURCE")> _
        Même_Ressource_Créneau_time_après_tâche_courante = 4
        <Description("Dernière liste de recherche"), AttributLocalisation("_#2115"), AttributImage("mise_evidence_liste16"), _
         AttributCritereRapide(eTypesCriteresRapides.Filtre_avec_saisie, eTypePlanning.Service, True)> _
        Dernière_Liste_Recherche = 5
        <Description("Dernier import"), AttributLocalisation("_#2116"), AttributImage("mise_evidence_import16"), _
         AttributCritereRapide(eTypesCriteresRapides.Filtre_avec_saisie, eTypePlanning.Industrie, True)> _
        Dernier_import = 101
        <Description("Liste des erreurs"), AttributLocalisation("_#2117"), AttributImage("mise_evidence_erreur16"), _
         AttributCritereRapide(eTypesCriteresRapides.Filtre_avec_saisie, eTypePlanning.Industrie, True)> _
        Liste_erreurs = 7
    End Enum

    ''' <summary>Chargement d'une liste paramétrable : données lues ou structure seule.</summary>
    Public Enum eDemandeRequeteSQL
        Non = 0
        Datas = 1
    End Enum

    ''' <summary>Période d'une restriction de recherche (1 + index de la liste des périodes ; 4 = année).</summary>
    Public Enum eTypePeriode
        Annee = 4
    End Enum

    ''' <summary>Identifiant du mode d'affichage standard, qui ne se supprime pas.</summary>
    Public Enum eTypeDefaultModeAffichage
        eAffichageDefaut = 1
    End Enum

    ''' <summary>Confirmation demandée par un panneau de configuration à son formulaire.</summary>
    Public Enum eTypeConfirmation
        Desactiver_Entite = 0
        Supprimer_Zone_Parametrable = 1
        Lieson = 2
        ' Autres orthographes des appelants
        Suppression = Desactiver_Entite
        OBJET = Desactiver_Entite
        Effacer = Desactiver_Entite
    End Enum

    ''' <summary>Table dont on saisit les libellés.</summary>
    Public Enum eTableLibelles
        UniteOeuvre = 0
    End Enum

    ''' <summary>Contrôle de saisie d'une unité d'oeuvre : radical ou libellé long.</summary>
    Public Enum eLotControle
        Radical = 0
        Lib_Long = 1
    End Enum

    ''' <summary>Début et fin de la période exportée de la charge.</summary>
    Public Enum eBaseCharge
        Base_Tache = 1
        Base_Annee = 2
        Base_Semaine = 3
    End Enum

    ''' <summary>Echelle de l'histogramme de charge.</summary>
    Public Enum eTVPZoom
        Jour = 1
        Semaine = 2
        Mois = 3
    End Enum

    ''' <summary>
    ''' Formats d'export d'une grille. La première valeur (Tableur) est l'export vers le tableur
    ''' choisi par l'utilisateur ; les autres écrivent un fichier de l'extension Source.
    ''' </summary>
    Public Enum eTypeExportFichier
        <Description("Tableur"), AttributLocalisation("_#1648"), AttributImage("fichier_Excel16")> _
        Tableur = 0
        <Description("Excel 2007 (xlsx)"), AttributImage("fichier_Excel16"), AttributSource("xlsx")> _
        XLSX = 1
        <Description("Excel 2003 (xls)"), AttributImage("fichier_Excel16"), AttributSource("xls")> _
        XLS = 2
        <Description("CSV (point-virgule)"), AttributImage("fichier_csv16"), AttributSource("csv")> _
        CSV_PointVirgule = 3
        <Description("CSV (virgule)"), AttributImage("fichier_csv16"), AttributSource("csv")> _
        CSV_Virgule = 4
        <Description("Texte (tabulation)"), AttributImage("fichier_csv16"), AttributSource("txt")> _
        CSV_Tabulation = 5
        <Description("CSV (barre verticale)"), AttributImage("fichier_csv16"), AttributSource("csv")> _
        CSV_barre = 6
        ' Autres orthographes des appelants
        Excel = Tableur
        eExportTableur = Tableur
        Concoct_table = Tableur
        ' Réglage du tableur qui désigne OpenOffice (frmHistogrammeCharge : non fixé, c'est Excel)
        OPENOFFICE = eTypeTableurExport.OpenOffice
        Excel2007 = XLSX
        Excel_Xlsx = XLSX
        Excel2003 = XLS
        Csv = CSV_PointVirgule
        CSV_export = CSV_PointVirgule
        Csv_Histo_virgule_Excel = CSV_PointVirgule
        Csv2 = CSV_Virgule
        TSV = CSV_Tabulation
        CCV_Histo_pipe = CSV_barre
    End Enum

#End Region

End Namespace

Namespace DirectPlanning.AppLayer

    ''' <summary>Etat de fonctionnement du planning ouvert.</summary>
    Public Enum eStatutPlanning
        Aucun = 0
        ChargementPlanning = 1
        FonctionnementNormal = 0
        Import = 3
        Rotation_Curseur = 4
        Fin = 5
        ' Autres orthographes des appelants
        NORMAL = FonctionnementNormal
        OPERATOIRE_HORS_LIGNE = Import
    End Enum

    ''' <summary>
    ''' Offre couverte par la licence : elle donne accès aux types de planning de valeur
    ''' supérieure ou égale (Global = tous).
    ''' </summary>
    Public Enum eTypeOffre
        [GLOBAL] = 1
        Projet = 2
        Service = 3
        ' Autres orthographes des appelants
        TPE = Projet
        DirectPlanning = Projet
    End Enum

End Namespace

Namespace DirectPlanning.DataLayer

    ''' <summary>Type du verrou posé sur un planning en base.</summary>
    Public Enum eTypeLock
        Libre = 0
        Utilisation = 1
        Maintenance = 2
        ' Autres orthographes des appelants
        Serveur = Utilisation
    End Enum

    ''' <summary>Type d'une session de travail sur un planning en base (SYS_SESSION).</summary>
    Public Enum eTypeSession
        Consultation = 1
        Modification = 2
    End Enum

End Namespace
