Partial Class frmMain
    Inherits System.Windows.Forms.RibbonForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnu_Ouvrir = New System.Windows.Forms.ToolStripMenuItem()
        Me.bar_Status = New System.Windows.Forms.StatusStrip()
        Me.tss_Base = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tss_Utilisateur = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tss_Mode = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tss_Affichage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tss_Message = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tss_Indicateurs = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tss_Version = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.rtb_Accueil = New System.Windows.Forms.RibbonTab()
        Me.rpl_Accueil_Modes = New System.Windows.Forms.RibbonPanel()
        Me.rbtAccueil_ModeSelection = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_ModeCreation_Tache = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_ModeCreation_Lien = New System.Windows.Forms.RibbonButton()
        Me.rpl_Accueil_Recherche = New System.Windows.Forms.RibbonPanel()
        Me.rbtAccueil_Recherche_Liste = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Recherche = New System.Windows.Forms.RibbonButton()
        Me.rbsRecherche1 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtAccueil_Liste1 = New System.Windows.Forms.RibbonButton()
        Me.rbsRecherche2 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtAccueil_Gestion_Listes = New System.Windows.Forms.RibbonButton()
        Me.rpl_Accueil_Criteres_Rapides = New System.Windows.Forms.RibbonPanel()
        Me.rbgAccueil_Ligne1 = New System.Windows.Forms.RibbonItemGroup()
        Me.rbcAccueil_Contexte = New System.Windows.Forms.RibbonComboBox()
        Me.rbtContexte_Gamme = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_1 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_2 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_3 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_4 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_5 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_6 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_7 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_8 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_9 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Entite_10 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_1 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_2 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_3 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_4 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_5 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_6 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_7 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_8 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_9 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_10 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_11 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_12 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_13 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_14 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_15 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_16 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_17 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_18 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_19 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Element_20 = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Operation = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Unite_Oeuvre = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Ressource = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Ressource_Apres_Tache_Courante = New System.Windows.Forms.RibbonButton()
        Me.rspContexte_1 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtContexte_Recherche = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Alerte = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Retard = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Risque_Retard = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Alerte_Cycle = New System.Windows.Forms.RibbonButton()
        Me.rbtContexte_Toutes_Tache = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Selectionner = New System.Windows.Forms.RibbonButton()
        Me.rbt_Selectionner = New System.Windows.Forms.RibbonButton()
        Me.rbt_Planifier_Taches = New System.Windows.Forms.RibbonButton()
        Me.rbt_Deplanifier_Taches = New System.Windows.Forms.RibbonButton()
        Me.rbt_Terminer_Taches = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Mise_Evidence = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Sous_Diagramme = New System.Windows.Forms.RibbonButton()
        Me.rbgAccueil_Selectionner = New System.Windows.Forms.RibbonItemGroup()
        Me.rbtAccueil_Selection_Premier = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Selectionner_Precedent = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Selectionner_Suivant = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Selectionner_Dernier = New System.Windows.Forms.RibbonButton()
        Me.rpl_Accueil_Aller = New System.Windows.Forms.RibbonPanel()
        Me.rbtAccueil_Aller_Debut = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Reculer = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Debut_Planification = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Premiere_Tache = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Aller_A = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Aujourdhui = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Date = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Tache_Selectionnee = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Aller_Fin = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Avancer = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Fin_Planification = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_Derniere_Tache = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Navigation = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_navigation = New System.Windows.Forms.RibbonButton()
        Me.rbtAller_vue_globale = New System.Windows.Forms.RibbonButton()
        Me.rpl_Accueil_Echelle = New System.Windows.Forms.RibbonPanel()
        Me.rbtAccueil_Echelle_1 = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Echelle_2 = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Echelle_3 = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Echelle_4 = New System.Windows.Forms.RibbonButton()
        Me.rbtAccueil_Echelle_5 = New System.Windows.Forms.RibbonButton()
        Me.rtb_Edition = New System.Windows.Forms.RibbonTab()
        Me.rpl_Edition_Edition = New System.Windows.Forms.RibbonPanel()
        Me.rbtEdition_Couper = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Copier = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Coller = New System.Windows.Forms.RibbonButton()
        Me.rpl_Edition_Action_Tache = New System.Windows.Forms.RibbonPanel()
        Me.rbtEdition_Creer_Tache = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Detail_Tache = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Supprimer = New System.Windows.Forms.RibbonButton()
        Me.rbsEdition_Action_Tache_Separator_1 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtEdition_Planifier_Liste = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Planifier = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_A_Planifier = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Terminer_Liste = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Terminer = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Non_Commencer = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Verrouiller_Liste = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Verrrouiller = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Non_Verrouiller = New System.Windows.Forms.RibbonButton()
        Me.rbsEdition_Action_Tache_Separator_2 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtEdition_Marqueurs = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Subdiviser = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Autres_Actions_Liste = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Caler_A_Gauche = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Caler_A_Droite = New System.Windows.Forms.RibbonButton()
        Me.rpl_Edition_Selection_Deplacement = New System.Windows.Forms.RibbonPanel()
        Me.rbtEdition_Etendre_selection = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Gamme = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_1 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_2 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_3 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_4 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_5 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_6 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_7 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_8 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_9 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Entite_10 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Etendre_Selection_Ressource_Apres = New System.Windows.Forms.RibbonButton()
        Me.rbsEdition_Selection_Deplacement_Separator_1 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtEdition_Deplacer_Vers_Machine = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Reporter_A = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Reporter_A_24h = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Reporter_A_48h = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Reporter_A_1_Sem = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Reporter_A_2_Sem = New System.Windows.Forms.RibbonButton()
        Me.rbsEdition_Reporter_A_Sepataror1 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtEdition_Reporter_A_Une_date = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Reporter_A_Plusieurs_heures = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Reporter_A_Plusieurs_Jours = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer_Endroit = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer_24h00 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer_48h00 = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer_1_Sem = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer_2_Sem = New System.Windows.Forms.RibbonButton()
        Me.rspEdition_Dupliquer_Separator_1 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtEdition_Dupliquer_Une_Date = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer_Plusieurs_Heures = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer_Plusieurs_Jours = New System.Windows.Forms.RibbonButton()
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines = New System.Windows.Forms.RibbonButton()
        Me.rtb_Affichage = New System.Windows.Forms.RibbonTab()
        Me.rpl_Affichage_Modes = New System.Windows.Forms.RibbonPanel()
        Me.rcbAffichage_Affichage = New System.Windows.Forms.RibbonComboBox()
        Me.rcbAffichage_Couleur = New System.Windows.Forms.RibbonComboBox()
        Me.rpl_Affichage_Options = New System.Windows.Forms.RibbonPanel()
        Me.rckAffichage_Temps_Condenser = New System.Windows.Forms.RibbonCheckBox()
        Me.rckAffichage_Liens_Directs = New System.Windows.Forms.RibbonCheckBox()
        Me.rckAffichage_Messages_Alerte = New System.Windows.Forms.RibbonCheckBox()
        Me.rpl_Affichage_Affichage = New System.Windows.Forms.RibbonPanel()
        Me.rbtAffichage_Actualise = New System.Windows.Forms.RibbonButton()
        Me.rckAffichage_Vue_Globale = New System.Windows.Forms.RibbonCheckBox()
        Me.rtb_Planification = New System.Windows.Forms.RibbonTab()
        Me.rpl_Planification_Aide = New System.Windows.Forms.RibbonPanel()
        Me.rbtPlanification_Aide_Planification = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator2 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtPlanification_Sans_Calage = New System.Windows.Forms.RibbonButton()
        Me.rbtPlanification_Calage_Gauche = New System.Windows.Forms.RibbonButton()
        Me.rbtPlanification_Calage_Droite = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator21 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtPlanification_Configurer_Dates = New System.Windows.Forms.RibbonButton()
        Me.rpl_Planification_Ordonnancement = New System.Windows.Forms.RibbonPanel()
        Me.rbtPlanification_Ordonnancement = New System.Windows.Forms.RibbonButton()
        Me.rpl_Planification_Histogramme = New System.Windows.Forms.RibbonPanel()
        Me.rbtPlanification_Histogramme = New System.Windows.Forms.RibbonButton()
        Me.rtb_Donnees = New System.Windows.Forms.RibbonTab()
        Me.rpl_Donnees_Principales = New System.Windows.Forms.RibbonPanel()
        Me.rbtDonnees_GroupeRessource = New System.Windows.Forms.RibbonButton()
        Me.rbtDonnees_Ressources = New System.Windows.Forms.RibbonButton()
        Me.rbtDonnees_UniteOeuvres = New System.Windows.Forms.RibbonButton()
        Me.rbtDonnees_Operations = New System.Windows.Forms.RibbonButton()
        Me.rbtDonnees_Compatible = New System.Windows.Forms.RibbonButton()
        Me.rbtDonnees_Technique = New System.Windows.Forms.RibbonButton()
        Me.rbtDonnees_Transition = New System.Windows.Forms.RibbonButton()
        Me.rpl_Donnees_Entites = New System.Windows.Forms.RibbonPanel()
        Me.rbtEntites_Entites = New System.Windows.Forms.RibbonButton()
        Me.rpl_Donnees_Outils = New System.Windows.Forms.RibbonPanel()
        Me.rbtDonnees_Epuration = New System.Windows.Forms.RibbonButton()
        Me.rpl_Calendrier = New System.Windows.Forms.RibbonPanel()
        Me.rbtCalendriers_Calendrier_Generale = New System.Windows.Forms.RibbonButton()
        Me.rbtCalendriers_Calendrier_Detail = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator1 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtCalendriers_Jour_Type = New System.Windows.Forms.RibbonButton()
        Me.rbtCalendriers_Semaines_Type = New System.Windows.Forms.RibbonButton()
        Me.rbsDonness_JF = New System.Windows.Forms.RibbonSeparator()
        Me.rbtCalendriers_JF = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator6 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtCalendriers_Divers = New System.Windows.Forms.RibbonButton()
        Me.rbtCalendriers_Lots = New System.Windows.Forms.RibbonButton()
        Me.rbtCalendriers_Sep = New System.Windows.Forms.RibbonSeparator()
        Me.rbtCalendrier_Echelle = New System.Windows.Forms.RibbonButton()
        Me.rtb_Configuration = New System.Windows.Forms.RibbonTab()
        Me.rpl_Configuration_Administration = New System.Windows.Forms.RibbonPanel()
        Me.rbtConfiguration_Utilisateurs = New System.Windows.Forms.RibbonButton()
        Me.rpl_Condiguration_Donnees = New System.Windows.Forms.RibbonPanel()
        Me.rbtConfiguration_Generale = New System.Windows.Forms.RibbonButton()
        Me.rbtConfiguration_Technique = New System.Windows.Forms.RibbonButton()
        Me.rbtConfiguration_Entites = New System.Windows.Forms.RibbonButton()
        Me.rpl_Configuration_Affichage = New System.Windows.Forms.RibbonPanel()
        Me.rbtConfiguration_Affichage = New System.Windows.Forms.RibbonButton()
        Me.rbtConfiguration_Listes = New System.Windows.Forms.RibbonButton()
        Me.ribMain = New System.Windows.Forms.Ribbon()
        Me.rbtMenu_Enregistrer = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Enregistrer_Sous = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Basculer = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Importer = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Actualiser = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Signaler = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Ouvrir = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Recents = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Nouveau = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Raccourci = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Fermer = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonSeparator3 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtMenu_Impression_Configuration = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Impression_Apercu = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Imprimer = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonSeparator4 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtMenu_Proprietes_Planning = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonSeparator5 = New System.Windows.Forms.RibbonSeparator()
        Me.rbtMenu_Options = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Documentation = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Administrer = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Aide = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtMenu_Quitter = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.rbtQuick_Ouvrir = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Recent = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Importer = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Rafraichir = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Signaler = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Sauver = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Annuler = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Retablir = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Apercu = New System.Windows.Forms.RibbonButton()
        Me.rbtQuick_Impression = New System.Windows.Forms.RibbonButton()
        Me.rtb_Statut = New System.Windows.Forms.RibbonTab()
        Me.rpl_Statut_Statut = New System.Windows.Forms.RibbonPanel()
        Me.rig_Statut_Acces = New System.Windows.Forms.RibbonItemGroup()
        Me.rtxt_Statut_Acces = New System.Windows.Forms.RibbonTextBox()
        Me.rbt_Statut_Acces = New System.Windows.Forms.RibbonButton()
        Me.rig_Statut_Planning = New System.Windows.Forms.RibbonItemGroup()
        Me.rtxt_Statut_Planning = New System.Windows.Forms.RibbonTextBox()
        Me.rig_Statut_Notification = New System.Windows.Forms.RibbonItemGroup()
        Me.rtxt_Statut_Notification = New System.Windows.Forms.RibbonTextBox()
        Me.rbt_Statut_Notification = New System.Windows.Forms.RibbonButton()
        Me.rpl_Statut_Actions = New System.Windows.Forms.RibbonPanel()
        Me.rbt_Statut_Importer = New System.Windows.Forms.RibbonButton()
        Me.rbt_Statut_Journal = New System.Windows.Forms.RibbonButton()
        Me.rbt_Statut_Signaler = New System.Windows.Forms.RibbonButton()
        Me.rbt_Statut_Basculer = New System.Windows.Forms.RibbonButton()
        Me.rtb_Calendrier = New System.Windows.Forms.RibbonTab()
        Me.rbtAPropos = New System.Windows.Forms.RibbonTab()
        Me.rbp_APropos = New System.Windows.Forms.RibbonPanel()
        Me.rbt_APropos_Utilisateur = New System.Windows.Forms.RibbonButton()
        Me.rbt_APropos_Documentation = New System.Windows.Forms.RibbonButton()
        Me.rbt_APropos_APropos = New System.Windows.Forms.RibbonButton()
        Me.rbt_APropos_Recherche = New System.Windows.Forms.RibbonButton()
        Me.RibbonTab7 = New System.Windows.Forms.RibbonTab()
        Me.ApplicationIdle1 = New Winforms.Components.ApplicationIdle()
        Me.bar_Status.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu_Ouvrir
        '
        Me.mnu_Ouvrir.Name = "mnu_Ouvrir"
        Me.mnu_Ouvrir.Size = New System.Drawing.Size(32, 19)
        '
        'bar_Status
        '
        Me.bar_Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tss_Base, Me.tss_Utilisateur, Me.tss_Mode, Me.tss_Affichage, Me.tss_Message, Me.tss_Indicateurs, Me.tss_Version})
        Me.bar_Status.Location = New System.Drawing.Point(0, 648)
        Me.bar_Status.Name = "bar_Status"
        Me.bar_Status.Size = New System.Drawing.Size(1204, 22)
        Me.bar_Status.TabIndex = 3
        '
        'tss_Base
        '
        Me.tss_Base.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.tss_Base.Name = "tss_Base"
        Me.tss_Base.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tss_Base.Size = New System.Drawing.Size(16, 17)
        '
        'tss_Utilisateur
        '
        Me.tss_Utilisateur.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.tss_Utilisateur.Name = "tss_Utilisateur"
        Me.tss_Utilisateur.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tss_Utilisateur.Size = New System.Drawing.Size(16, 17)
        '
        'tss_Mode
        '
        Me.tss_Mode.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.tss_Mode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tss_Mode.Name = "tss_Mode"
        Me.tss_Mode.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tss_Mode.Size = New System.Drawing.Size(16, 17)
        '
        'tss_Affichage
        '
        Me.tss_Affichage.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.tss_Affichage.Name = "tss_Affichage"
        Me.tss_Affichage.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tss_Affichage.Size = New System.Drawing.Size(16, 17)
        Me.tss_Affichage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tss_Message
        '
        Me.tss_Message.Name = "tss_Message"
        Me.tss_Message.Size = New System.Drawing.Size(1105, 17)
        Me.tss_Message.Spring = True
        Me.tss_Message.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tss_Indicateurs
        '
        Me.tss_Indicateurs.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.tss_Indicateurs.ForeColor = System.Drawing.Color.Blue
        Me.tss_Indicateurs.Name = "tss_Indicateurs"
        Me.tss_Indicateurs.Size = New System.Drawing.Size(4, 17)
        '
        'tss_Version
        '
        Me.tss_Version.Name = "tss_Version"
        Me.tss_Version.Size = New System.Drawing.Size(16, 17)
        Me.tss_Version.Text = "v."
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        Me.ToolStripProgressBar1.Visible = False
        '
        'rtb_Accueil
        '
        Me.rtb_Accueil.Code_Localisation = "_#2509"
        Me.rtb_Accueil.Code_Localisation_ToolTip = "_#2510"
        Me.rtb_Accueil.Panels.Add(Me.rpl_Accueil_Modes)
        Me.rtb_Accueil.Panels.Add(Me.rpl_Accueil_Recherche)
        Me.rtb_Accueil.Panels.Add(Me.rpl_Accueil_Criteres_Rapides)
        Me.rtb_Accueil.Panels.Add(Me.rpl_Accueil_Aller)
        Me.rtb_Accueil.Panels.Add(Me.rpl_Accueil_Echelle)
        Me.rtb_Accueil.Tag = Nothing
        Me.rtb_Accueil.Text = "Accueil"
        Me.rtb_Accueil.ToolTipText = "Fonctionnalités principales de l'application."
        '
        'rpl_Accueil_Modes
        '
        Me.rpl_Accueil_Modes.ButtonMoreVisible = False
        Me.rpl_Accueil_Modes.Code_Localisation = "_#2511"
        Me.rpl_Accueil_Modes.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Accueil_Modes.DoNotChangeOrder = True
        Me.rpl_Accueil_Modes.Items.Add(Me.rbtAccueil_ModeSelection)
        Me.rpl_Accueil_Modes.Items.Add(Me.rbtAccueil_ModeCreation_Tache)
        Me.rpl_Accueil_Modes.Items.Add(Me.rbtAccueil_ModeCreation_Lien)
        Me.rpl_Accueil_Modes.Tag = Nothing
        Me.rpl_Accueil_Modes.Text = "Modes"
        '
        'rbtAccueil_ModeSelection
        '
        Me.rbtAccueil_ModeSelection.AltKey = Nothing
        Me.rbtAccueil_ModeSelection.Checked = True
        Me.rbtAccueil_ModeSelection.CheckOnClick = True
        Me.rbtAccueil_ModeSelection.Code_Localisation = "_#2512"
        Me.rbtAccueil_ModeSelection.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_ModeSelection.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAccueil_ModeSelection.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_ModeSelection.Image = Nothing
        Me.rbtAccueil_ModeSelection.IsGrouped = True
        Me.rbtAccueil_ModeSelection.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAccueil_ModeSelection.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_ModeSelection.PositionSectionMenu = 0
        Me.rbtAccueil_ModeSelection.SmallImage = My.Resources.Images.mode_select16
        Me.rbtAccueil_ModeSelection.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtAccueil_ModeSelection.Tag = Nothing
        Me.rbtAccueil_ModeSelection.Text = "Sélection"
        Me.rbtAccueil_ModeSelection.ToolTip = Nothing
        Me.rbtAccueil_ModeSelection.ToolTipImage = Nothing
        Me.rbtAccueil_ModeSelection.ToolTipTitle = Nothing
        Me.rbtAccueil_ModeSelection.Value = Nothing
        '
        'rbtAccueil_ModeCreation_Tache
        '
        Me.rbtAccueil_ModeCreation_Tache.AltKey = Nothing
        Me.rbtAccueil_ModeCreation_Tache.CheckOnClick = True
        Me.rbtAccueil_ModeCreation_Tache.Code_Localisation = "_#2513"
        Me.rbtAccueil_ModeCreation_Tache.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_ModeCreation_Tache.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_ModeCreation_Tache.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_ModeCreation_Tache.Image = Nothing
        Me.rbtAccueil_ModeCreation_Tache.IsGrouped = True
        Me.rbtAccueil_ModeCreation_Tache.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAccueil_ModeCreation_Tache.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_ModeCreation_Tache.PositionSectionMenu = 0
        Me.rbtAccueil_ModeCreation_Tache.SmallImage = My.Resources.Images.mode_tache16
        Me.rbtAccueil_ModeCreation_Tache.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtAccueil_ModeCreation_Tache.Tag = Nothing
        Me.rbtAccueil_ModeCreation_Tache.Text = "Création de tâches"
        Me.rbtAccueil_ModeCreation_Tache.ToolTip = Nothing
        Me.rbtAccueil_ModeCreation_Tache.ToolTipImage = Nothing
        Me.rbtAccueil_ModeCreation_Tache.ToolTipTitle = Nothing
        Me.rbtAccueil_ModeCreation_Tache.Value = Nothing
        '
        'rbtAccueil_ModeCreation_Lien
        '
        Me.rbtAccueil_ModeCreation_Lien.AltKey = Nothing
        Me.rbtAccueil_ModeCreation_Lien.CheckOnClick = True
        Me.rbtAccueil_ModeCreation_Lien.Code_Localisation = "_#2514"
        Me.rbtAccueil_ModeCreation_Lien.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_ModeCreation_Lien.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_ModeCreation_Lien.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_ModeCreation_Lien.Image = Nothing
        Me.rbtAccueil_ModeCreation_Lien.IsGrouped = True
        Me.rbtAccueil_ModeCreation_Lien.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAccueil_ModeCreation_Lien.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_ModeCreation_Lien.PositionSectionMenu = 0
        Me.rbtAccueil_ModeCreation_Lien.SmallImage = My.Resources.Images.mode_lien16
        Me.rbtAccueil_ModeCreation_Lien.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtAccueil_ModeCreation_Lien.Tag = Nothing
        Me.rbtAccueil_ModeCreation_Lien.Text = "Création de liens"
        Me.rbtAccueil_ModeCreation_Lien.ToolTip = Nothing
        Me.rbtAccueil_ModeCreation_Lien.ToolTipImage = Nothing
        Me.rbtAccueil_ModeCreation_Lien.ToolTipTitle = Nothing
        Me.rbtAccueil_ModeCreation_Lien.Value = Nothing
        '
        'rpl_Accueil_Recherche
        '
        Me.rpl_Accueil_Recherche.ButtonMoreVisible = False
        Me.rpl_Accueil_Recherche.Code_Localisation = "_#2110"
        Me.rpl_Accueil_Recherche.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Accueil_Recherche.Items.Add(Me.rbtAccueil_Recherche_Liste)
        Me.rpl_Accueil_Recherche.Tag = Nothing
        Me.rpl_Accueil_Recherche.Text = "Recherche"
        '
        'rbtAccueil_Recherche_Liste
        '
        Me.rbtAccueil_Recherche_Liste.AltKey = Nothing
        Me.rbtAccueil_Recherche_Liste.Code_Localisation = "_#2515"
        Me.rbtAccueil_Recherche_Liste.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Recherche_Liste.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Recherche_Liste.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Recherche_Liste.DropDownItems.Add(Me.rbtAccueil_Recherche)
        Me.rbtAccueil_Recherche_Liste.DropDownItems.Add(Me.rbsRecherche1)
        Me.rbtAccueil_Recherche_Liste.DropDownItems.Add(Me.rbtAccueil_Liste1)
        Me.rbtAccueil_Recherche_Liste.DropDownItems.Add(Me.rbsRecherche2)
        Me.rbtAccueil_Recherche_Liste.DropDownItems.Add(Me.rbtAccueil_Gestion_Listes)
        Me.rbtAccueil_Recherche_Liste.Image = My.Resources.Images.edit_rechercher32
        Me.rbtAccueil_Recherche_Liste.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Recherche_Liste.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Recherche_Liste.PositionSectionMenu = 0
        Me.rbtAccueil_Recherche_Liste.SmallImage = CType(resources.GetObject("rbtAccueil_Recherche_Liste.SmallImage"), System.Drawing.Image)
        Me.rbtAccueil_Recherche_Liste.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtAccueil_Recherche_Liste.Tag = Nothing
        Me.rbtAccueil_Recherche_Liste.Text = "Recherche et listes"
        Me.rbtAccueil_Recherche_Liste.ToolTip = Nothing
        Me.rbtAccueil_Recherche_Liste.ToolTipImage = Nothing
        Me.rbtAccueil_Recherche_Liste.ToolTipTitle = Nothing
        Me.rbtAccueil_Recherche_Liste.Value = Nothing
        '
        'rbtAccueil_Recherche
        '
        Me.rbtAccueil_Recherche.AltKey = Nothing
        Me.rbtAccueil_Recherche.Code_Localisation = "_#2110"
        Me.rbtAccueil_Recherche.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Recherche.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAccueil_Recherche.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Recherche.Image = Nothing
        Me.rbtAccueil_Recherche.PositionSectionMenu = 0
        Me.rbtAccueil_Recherche.SmallImage = My.Resources.Images.edit_rechercher16
        Me.rbtAccueil_Recherche.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtAccueil_Recherche.Tag = Nothing
        Me.rbtAccueil_Recherche.Text = "Recherche"
        Me.rbtAccueil_Recherche.ToolTip = Nothing
        Me.rbtAccueil_Recherche.ToolTipImage = Nothing
        Me.rbtAccueil_Recherche.ToolTipTitle = Nothing
        Me.rbtAccueil_Recherche.Value = Nothing
        '
        'rbsRecherche1
        '
        Me.rbsRecherche1.AltKey = Nothing
        Me.rbsRecherche1.Code_Localisation = "_#0000"
        Me.rbsRecherche1.Code_Localisation_ToolTip = "_#0000"
        Me.rbsRecherche1.Image = Nothing
        Me.rbsRecherche1.PositionSectionMenu = 0
        Me.rbsRecherche1.Tag = Nothing
        Me.rbsRecherche1.Text = Nothing
        Me.rbsRecherche1.ToolTip = Nothing
        Me.rbsRecherche1.ToolTipImage = Nothing
        Me.rbsRecherche1.ToolTipTitle = Nothing
        Me.rbsRecherche1.Value = Nothing
        '
        'rbtAccueil_Liste1
        '
        Me.rbtAccueil_Liste1.AltKey = Nothing
        Me.rbtAccueil_Liste1.Code_Localisation = "_#2516"
        Me.rbtAccueil_Liste1.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Liste1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAccueil_Liste1.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Liste1.Image = Nothing
        Me.rbtAccueil_Liste1.PositionSectionMenu = 0
        Me.rbtAccueil_Liste1.SmallImage = CType(resources.GetObject("rbtAccueil_Liste1.SmallImage"), System.Drawing.Image)
        Me.rbtAccueil_Liste1.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtAccueil_Liste1.Tag = Nothing
        Me.rbtAccueil_Liste1.Text = "Liste1"
        Me.rbtAccueil_Liste1.ToolTip = Nothing
        Me.rbtAccueil_Liste1.ToolTipImage = Nothing
        Me.rbtAccueil_Liste1.ToolTipTitle = Nothing
        Me.rbtAccueil_Liste1.Value = Nothing
        '
        'rbsRecherche2
        '
        Me.rbsRecherche2.AltKey = Nothing
        Me.rbsRecherche2.Code_Localisation = "_#0000"
        Me.rbsRecherche2.Code_Localisation_ToolTip = "_#0000"
        Me.rbsRecherche2.Image = Nothing
        Me.rbsRecherche2.PositionSectionMenu = 0
        Me.rbsRecherche2.Tag = Nothing
        Me.rbsRecherche2.Text = Nothing
        Me.rbsRecherche2.ToolTip = Nothing
        Me.rbsRecherche2.ToolTipImage = Nothing
        Me.rbsRecherche2.ToolTipTitle = Nothing
        Me.rbsRecherche2.Value = Nothing
        '
        'rbtAccueil_Gestion_Listes
        '
        Me.rbtAccueil_Gestion_Listes.AltKey = Nothing
        Me.rbtAccueil_Gestion_Listes.Code_Localisation = "_#2111"
        Me.rbtAccueil_Gestion_Listes.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Gestion_Listes.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAccueil_Gestion_Listes.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Gestion_Listes.Image = Nothing
        Me.rbtAccueil_Gestion_Listes.PositionSectionMenu = 0
        Me.rbtAccueil_Gestion_Listes.SmallImage = My.Resources.Images.liste16
        Me.rbtAccueil_Gestion_Listes.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtAccueil_Gestion_Listes.Tag = Nothing
        Me.rbtAccueil_Gestion_Listes.Text = "Configurer les listes paramétrables"
        Me.rbtAccueil_Gestion_Listes.ToolTip = Nothing
        Me.rbtAccueil_Gestion_Listes.ToolTipImage = Nothing
        Me.rbtAccueil_Gestion_Listes.ToolTipTitle = Nothing
        Me.rbtAccueil_Gestion_Listes.Value = Nothing
        '
        'rpl_Accueil_Criteres_Rapides
        '
        Me.rpl_Accueil_Criteres_Rapides.ButtonMoreVisible = False
        Me.rpl_Accueil_Criteres_Rapides.Code_Localisation = "_#2517"
        Me.rpl_Accueil_Criteres_Rapides.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Accueil_Criteres_Rapides.DoNotChangeOrder = True
        Me.rpl_Accueil_Criteres_Rapides.FlowsTo = System.Windows.Forms.RibbonPanelFlowDirection.Right
        Me.rpl_Accueil_Criteres_Rapides.Items.Add(Me.rbgAccueil_Ligne1)
        Me.rpl_Accueil_Criteres_Rapides.Items.Add(Me.rbtAccueil_Mise_Evidence)
        Me.rpl_Accueil_Criteres_Rapides.Items.Add(Me.rbtAccueil_Sous_Diagramme)
        Me.rpl_Accueil_Criteres_Rapides.Items.Add(Me.rbgAccueil_Selectionner)
        Me.rpl_Accueil_Criteres_Rapides.SizeModeForce = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rpl_Accueil_Criteres_Rapides.Tag = Nothing
        Me.rpl_Accueil_Criteres_Rapides.Text = "Identification de tâches selon un critère"
        '
        'rbgAccueil_Ligne1
        '
        Me.rbgAccueil_Ligne1.AltKey = Nothing
        Me.rbgAccueil_Ligne1.Code_Localisation = "_#0000"
        Me.rbgAccueil_Ligne1.Code_Localisation_ToolTip = "_#0000"
        Me.rbgAccueil_Ligne1.DrawBackground = False
        Me.rbgAccueil_Ligne1.Image = Nothing
        Me.rbgAccueil_Ligne1.Items.Add(Me.rbcAccueil_Contexte)
        Me.rbgAccueil_Ligne1.Items.Add(Me.rbtAccueil_Selectionner)
        Me.rbgAccueil_Ligne1.PositionSectionMenu = 0
        Me.rbgAccueil_Ligne1.Tag = Nothing
        Me.rbgAccueil_Ligne1.Text = Nothing
        Me.rbgAccueil_Ligne1.ToolTip = Nothing
        Me.rbgAccueil_Ligne1.ToolTipImage = Nothing
        Me.rbgAccueil_Ligne1.ToolTipTitle = Nothing
        Me.rbgAccueil_Ligne1.Value = Nothing
        '
        'rbcAccueil_Contexte
        '
        Me.rbcAccueil_Contexte.AllowTextEdit = False
        Me.rbcAccueil_Contexte.AltKey = Nothing
        Me.rbcAccueil_Contexte.Code_Localisation = "_#0000"
        Me.rbcAccueil_Contexte.Code_Localisation_ToolTip = "_#0000"
        Me.rbcAccueil_Contexte.Image = Nothing
        Me.rbcAccueil_Contexte.PositionSectionMenu = 0
        Me.rbcAccueil_Contexte.Selected_Value = ""
        Me.rbcAccueil_Contexte.Tag = Nothing
        Me.rbcAccueil_Contexte.Text = Nothing
        Me.rbcAccueil_Contexte.TextBoxText = Nothing
        Me.rbcAccueil_Contexte.TextBoxWidth = 220
        Me.rbcAccueil_Contexte.ToolTip = Nothing
        Me.rbcAccueil_Contexte.ToolTipImage = Nothing
        Me.rbcAccueil_Contexte.ToolTipTitle = Nothing
        Me.rbcAccueil_Contexte.Value = Nothing
        '
        'rbtContexte_Gamme
        '
        Me.rbtContexte_Gamme.AltKey = Nothing
        Me.rbtContexte_Gamme.Code_Localisation = "_#2518"
        Me.rbtContexte_Gamme.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Gamme.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Gamme.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Gamme.Image = Nothing
        Me.rbtContexte_Gamme.PositionSectionMenu = 0
        Me.rbtContexte_Gamme.SmallImage = CType(resources.GetObject("rbtContexte_Gamme.SmallImage"), System.Drawing.Image)
        Me.rbtContexte_Gamme.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Gamme.Tag = Nothing
        Me.rbtContexte_Gamme.Text = "Même gamme (ensemble de tâches liées)"
        Me.rbtContexte_Gamme.ToolTip = Nothing
        Me.rbtContexte_Gamme.ToolTipImage = Nothing
        Me.rbtContexte_Gamme.ToolTipTitle = Nothing
        Me.rbtContexte_Gamme.Value = "31"
        '
        'rbtContexte_Entite_1
        '
        Me.rbtContexte_Entite_1.AltKey = Nothing
        Me.rbtContexte_Entite_1.Code_Localisation = "_#2519"
        Me.rbtContexte_Entite_1.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_1.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_1.Image = Nothing
        Me.rbtContexte_Entite_1.PositionSectionMenu = 0
        Me.rbtContexte_Entite_1.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_1.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_1.Tag = Nothing
        Me.rbtContexte_Entite_1.Text = "Même entité 1"
        Me.rbtContexte_Entite_1.ToolTip = Nothing
        Me.rbtContexte_Entite_1.ToolTipImage = Nothing
        Me.rbtContexte_Entite_1.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_1.Value = "1"
        '
        'rbtContexte_Entite_2
        '
        Me.rbtContexte_Entite_2.AltKey = Nothing
        Me.rbtContexte_Entite_2.Code_Localisation = "_#2520"
        Me.rbtContexte_Entite_2.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_2.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_2.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_2.Image = Nothing
        Me.rbtContexte_Entite_2.PositionSectionMenu = 0
        Me.rbtContexte_Entite_2.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_2.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_2.Tag = Nothing
        Me.rbtContexte_Entite_2.Text = "Même entité 2"
        Me.rbtContexte_Entite_2.ToolTip = Nothing
        Me.rbtContexte_Entite_2.ToolTipImage = Nothing
        Me.rbtContexte_Entite_2.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_2.Value = "2"
        '
        'rbtContexte_Entite_3
        '
        Me.rbtContexte_Entite_3.AltKey = Nothing
        Me.rbtContexte_Entite_3.Code_Localisation = "_#2521"
        Me.rbtContexte_Entite_3.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_3.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_3.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_3.Enabled = False
        Me.rbtContexte_Entite_3.Image = Nothing
        Me.rbtContexte_Entite_3.PositionSectionMenu = 0
        Me.rbtContexte_Entite_3.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_3.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_3.Tag = Nothing
        Me.rbtContexte_Entite_3.Text = "Même entité 3"
        Me.rbtContexte_Entite_3.ToolTip = Nothing
        Me.rbtContexte_Entite_3.ToolTipImage = Nothing
        Me.rbtContexte_Entite_3.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_3.Value = "3"
        '
        'rbtContexte_Entite_4
        '
        Me.rbtContexte_Entite_4.AltKey = Nothing
        Me.rbtContexte_Entite_4.Code_Localisation = "_#2522"
        Me.rbtContexte_Entite_4.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_4.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_4.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_4.Enabled = False
        Me.rbtContexte_Entite_4.Image = Nothing
        Me.rbtContexte_Entite_4.PositionSectionMenu = 0
        Me.rbtContexte_Entite_4.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_4.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_4.Tag = Nothing
        Me.rbtContexte_Entite_4.Text = "Même entité 4"
        Me.rbtContexte_Entite_4.ToolTip = Nothing
        Me.rbtContexte_Entite_4.ToolTipImage = Nothing
        Me.rbtContexte_Entite_4.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_4.Value = "4"
        '
        'rbtContexte_Entite_5
        '
        Me.rbtContexte_Entite_5.AltKey = Nothing
        Me.rbtContexte_Entite_5.Code_Localisation = "_#2523"
        Me.rbtContexte_Entite_5.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_5.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_5.Image = Nothing
        Me.rbtContexte_Entite_5.PositionSectionMenu = 0
        Me.rbtContexte_Entite_5.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_5.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_5.Tag = Nothing
        Me.rbtContexte_Entite_5.Text = "Même entité 5"
        Me.rbtContexte_Entite_5.ToolTip = Nothing
        Me.rbtContexte_Entite_5.ToolTipImage = Nothing
        Me.rbtContexte_Entite_5.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_5.Value = "5"
        '
        'rbtContexte_Entite_6
        '
        Me.rbtContexte_Entite_6.AltKey = Nothing
        Me.rbtContexte_Entite_6.Code_Localisation = "_#2524"
        Me.rbtContexte_Entite_6.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_6.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_6.DropDownArrowSize = New System.Drawing.Size(5, 3)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
        InitializeComponentPart7()
        InitializeComponentPart8()
    End Sub

End Class
