Partial Class frmGanttIndus
    Inherits DirectPlanning.WinLayer.frmGantt

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGanttIndus))
        Me.popr_Tache = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_Tache_Couper = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Copier = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Coller = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_sep_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Tache_Detail = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Marqueurs = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Marqueurs_sep_vertical = New System.Windows.Forms.ToolStripSeparator()
        Me.Pop_Tache_Marqueur_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pop_Tache_Marqueur_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_sep_Marqueurs = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Tache_Planifier_Liste = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Planifier = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Non_Planifier = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Terminer_Liste = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Terminer = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Non_Terminer = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Verrouiller_Liste = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Verrouiller = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Non_Verrouiller = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Sep_2 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Tache_Etendre_Selection = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter_24h00 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter_48h00 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter_1_Semaine = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter_2_Semaines = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter_Sep_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Tache_Reporter_Date = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter_Plusieurs_Heures = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter_Plusieurs_Jours = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Reporter_Plusieurs_Semaines = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_Immediat = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_24h00 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_48h00 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_1_Semaine = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_2_Semaines = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_Sep_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Tache_Dupliquer_Date = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_Plusieurs_Heures = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_Plusieurs_Jours = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Dupliquer_Plusieurs_Semaines = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Deplacer_Vers_Machine_Compatible = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Lier = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_sep_SousDiagramme = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Tache_Supprimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Diviser = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Autres_Actions = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Caler_Gamme_A_Gauche = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Caler_Gamme_A_Droite = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Tache_Autres_Actions_Sep_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Tache_Detail_XGantt = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_Lien = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_Lien_Modifier = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Lien_Supprimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_Diagramme = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_Diagramme_Coller = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Diagramme_Naviguer = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Diagramme_NaviguerVueGlobale = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Diagramme_sep_tache = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Diagramme_Creer_Tache = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Diagramme_sep_Rechercher = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Diagramme_Rechercher = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Diagramme_Calendrier = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Diagramme_sep_TempsTransition = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Diagramme_ModeSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Diagramme_ModeCreationTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Diagramme_ModeCreationLien = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_Projection = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_Projection_Autres = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_Groupement = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_Liste_Groupement = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_Projection = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_Liste_Projections = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_sep_Recherche = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Projection_Rechercher = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_Charge = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_Calendrier = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_Liste_Operations = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Projection_TempsTransition = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_Echelle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_Echelle_Aller = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_AllerDateJour = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_AllerDebutPlanif = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_AllerFinPlanif = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_sep_Aller = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Echelle_Editer = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_DebutOrdo = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_FinOrdo = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_sep_FinOrdo = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_Echelle_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_Echelle_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.popCalendrierEchelle = New System.Windows.Forms.ToolStripMenuItem()
        Me.pic_bidon = New System.Windows.Forms.PictureBox()
        Me.pic_logo = New System.Windows.Forms.PictureBox()
        Me.obj_gantt = New NETRONIC.XGantt.VcGantt()
        Me.popr_Tache.SuspendLayout()
        Me.popr_Lien.SuspendLayout()
        Me.popr_Diagramme.SuspendLayout()
        Me.popr_Projection.SuspendLayout()
        Me.popr_Echelle.SuspendLayout()
        CType(Me.pic_bidon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'popr_Tache
        '
        Me.popr_Tache.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Tache_Couper, Me.pop_Tache_Copier, Me.pop_Tache_Coller, Me.pop_Tache_sep_1, Me.pop_Tache_Detail, Me.pop_Tache_Marqueurs, Me.pop_Tache_sep_Marqueurs, Me.pop_Tache_Planifier_Liste, Me.pop_Tache_Terminer_Liste, Me.pop_Tache_Verrouiller_Liste, Me.pop_Tache_Sep_2, Me.pop_Tache_Etendre_Selection, Me.pop_Tache_Reporter, Me.pop_Tache_Dupliquer, Me.pop_Tache_Deplacer_Vers_Machine_Compatible, Me.pop_Tache_Lier, Me.pop_Tache_sep_SousDiagramme, Me.pop_Tache_Supprimer, Me.pop_Tache_Diviser, Me.pop_Tache_Autres_Actions})
        Me.popr_Tache.Name = "popr_Tache"
        Me.popr_Tache.Size = New System.Drawing.Size(257, 380)
        '
        'pop_Tache_Couper
        '
        Me.pop_Tache_Couper.Image = My.Resources.Images.edit_couper16
        Me.pop_Tache_Couper.Name = "pop_Tache_Couper"
        Me.pop_Tache_Couper.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Couper.Text = "Couper"
        '
        'pop_Tache_Copier
        '
        Me.pop_Tache_Copier.Image = My.Resources.Images.edit_copier16
        Me.pop_Tache_Copier.Name = "pop_Tache_Copier"
        Me.pop_Tache_Copier.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Copier.Text = "Copier"
        '
        'pop_Tache_Coller
        '
        Me.pop_Tache_Coller.Image = My.Resources.Images.edit_coller16
        Me.pop_Tache_Coller.Name = "pop_Tache_Coller"
        Me.pop_Tache_Coller.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Coller.Text = "Coller"
        '
        'pop_Tache_sep_1
        '
        Me.pop_Tache_sep_1.Name = "pop_Tache_sep_1"
        Me.pop_Tache_sep_1.Size = New System.Drawing.Size(253, 6)
        '
        'pop_Tache_Detail
        '
        Me.pop_Tache_Detail.Image = My.Resources.Images.data_modifier16
        Me.pop_Tache_Detail.Name = "pop_Tache_Detail"
        Me.pop_Tache_Detail.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Detail.Text = "Detail de la tâche…"
        '
        'pop_Tache_Marqueurs
        '
        Me.pop_Tache_Marqueurs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Pop_Tache_Marqueur_1, Me.Pop_Tache_Marqueur_2, Me.Pop_Tache_Marqueur_3, Me.Pop_Tache_Marqueur_4, Me.Pop_Tache_Marqueur_5, Me.pop_Tache_Marqueurs_sep_vertical, Me.Pop_Tache_Marqueur_6, Me.Pop_Tache_Marqueur_7, Me.Pop_Tache_Marqueur_8, Me.Pop_Tache_Marqueur_9, Me.Pop_Tache_Marqueur_10})
        Me.pop_Tache_Marqueurs.Image = My.Resources.Images.marqueur_tricolore16
        Me.pop_Tache_Marqueurs.Name = "pop_Tache_Marqueurs"
        Me.pop_Tache_Marqueurs.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Marqueurs.Text = "Marqueurs"
        '
        'Pop_Tache_Marqueur_1
        '
        Me.Pop_Tache_Marqueur_1.Name = "Pop_Tache_Marqueur_1"
        Me.Pop_Tache_Marqueur_1.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_1.Text = "Marqueur 1"
        '
        'Pop_Tache_Marqueur_2
        '
        Me.Pop_Tache_Marqueur_2.Name = "Pop_Tache_Marqueur_2"
        Me.Pop_Tache_Marqueur_2.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_2.Text = "Marqueur 2"
        '
        'Pop_Tache_Marqueur_3
        '
        Me.Pop_Tache_Marqueur_3.Name = "Pop_Tache_Marqueur_3"
        Me.Pop_Tache_Marqueur_3.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_3.Text = "Marqueur 3"
        '
        'Pop_Tache_Marqueur_4
        '
        Me.Pop_Tache_Marqueur_4.Name = "Pop_Tache_Marqueur_4"
        Me.Pop_Tache_Marqueur_4.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_4.Text = "Marqueur 4"
        '
        'Pop_Tache_Marqueur_5
        '
        Me.Pop_Tache_Marqueur_5.Name = "Pop_Tache_Marqueur_5"
        Me.Pop_Tache_Marqueur_5.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_5.Text = "Marqueur 5"
        '
        'pop_Tache_Marqueurs_sep_vertical
        '
        Me.pop_Tache_Marqueurs_sep_vertical.Name = "pop_Tache_Marqueurs_sep_vertical"
        Me.pop_Tache_Marqueurs_sep_vertical.Size = New System.Drawing.Size(138, 6)
        '
        'Pop_Tache_Marqueur_6
        '
        Me.Pop_Tache_Marqueur_6.Name = "Pop_Tache_Marqueur_6"
        Me.Pop_Tache_Marqueur_6.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_6.Text = "Marqueur 6"
        '
        'Pop_Tache_Marqueur_7
        '
        Me.Pop_Tache_Marqueur_7.Name = "Pop_Tache_Marqueur_7"
        Me.Pop_Tache_Marqueur_7.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_7.Text = "Marqueur 7"
        '
        'Pop_Tache_Marqueur_8
        '
        Me.Pop_Tache_Marqueur_8.Name = "Pop_Tache_Marqueur_8"
        Me.Pop_Tache_Marqueur_8.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_8.Text = "Marqueur 8"
        '
        'Pop_Tache_Marqueur_9
        '
        Me.Pop_Tache_Marqueur_9.Name = "Pop_Tache_Marqueur_9"
        Me.Pop_Tache_Marqueur_9.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_9.Text = "Marqueur 9"
        '
        'Pop_Tache_Marqueur_10
        '
        Me.Pop_Tache_Marqueur_10.Name = "Pop_Tache_Marqueur_10"
        Me.Pop_Tache_Marqueur_10.Size = New System.Drawing.Size(141, 22)
        Me.Pop_Tache_Marqueur_10.Text = "Marqueur 10"
        '
        'pop_Tache_sep_Marqueurs
        '
        Me.pop_Tache_sep_Marqueurs.Name = "pop_Tache_sep_Marqueurs"
        Me.pop_Tache_sep_Marqueurs.Size = New System.Drawing.Size(253, 6)
        '
        'pop_Tache_Planifier_Liste
        '
        Me.pop_Tache_Planifier_Liste.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Tache_Planifier, Me.pop_Tache_Non_Planifier})
        Me.pop_Tache_Planifier_Liste.Image = My.Resources.Images.action_valider16
        Me.pop_Tache_Planifier_Liste.Name = "pop_Tache_Planifier_Liste"
        Me.pop_Tache_Planifier_Liste.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Planifier_Liste.Text = "Planifier"
        '
        'pop_Tache_Planifier
        '
        Me.pop_Tache_Planifier.Image = My.Resources.Images.action_valider16
        Me.pop_Tache_Planifier.Name = "pop_Tache_Planifier"
        Me.pop_Tache_Planifier.Size = New System.Drawing.Size(185, 22)
        Me.pop_Tache_Planifier.Text = "Planifier les tâches"
        '
        'pop_Tache_Non_Planifier
        '
        Me.pop_Tache_Non_Planifier.Image = My.Resources.Images.action_annuler16
        Me.pop_Tache_Non_Planifier.Name = "pop_Tache_Non_Planifier"
        Me.pop_Tache_Non_Planifier.Size = New System.Drawing.Size(185, 22)
        Me.pop_Tache_Non_Planifier.Text = "Déplanifier les tâches"
        '
        'pop_Tache_Terminer_Liste
        '
        Me.pop_Tache_Terminer_Liste.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Tache_Terminer, Me.pop_Tache_Non_Terminer})
        Me.pop_Tache_Terminer_Liste.Image = My.Resources.Images.progression_max_16
        Me.pop_Tache_Terminer_Liste.Name = "pop_Tache_Terminer_Liste"
        Me.pop_Tache_Terminer_Liste.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Terminer_Liste.Text = "Terminer"
        '
        'pop_Tache_Terminer
        '
        Me.pop_Tache_Terminer.Image = My.Resources.Images.progression_max_16
        Me.pop_Tache_Terminer.Name = "pop_Tache_Terminer"
        Me.pop_Tache_Terminer.Size = New System.Drawing.Size(209, 22)
        Me.pop_Tache_Terminer.Text = "Terminer les tâches"
        '
        'pop_Tache_Non_Terminer
        '
        Me.pop_Tache_Non_Terminer.Image = My.Resources.Images.progression_min_16
        Me.pop_Tache_Non_Terminer.Name = "pop_Tache_Non_Terminer"
        Me.pop_Tache_Non_Terminer.Size = New System.Drawing.Size(209, 22)
        Me.pop_Tache_Non_Terminer.Text = "Tâches non commencées"
        '
        'pop_Tache_Verrouiller_Liste
        '
        Me.pop_Tache_Verrouiller_Liste.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Tache_Verrouiller, Me.pop_Tache_Non_Verrouiller})
        Me.pop_Tache_Verrouiller_Liste.Image = My.Resources.Images.cadenas_ferme16
        Me.pop_Tache_Verrouiller_Liste.Name = "pop_Tache_Verrouiller_Liste"
        Me.pop_Tache_Verrouiller_Liste.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Verrouiller_Liste.Text = "Verrouiller"
        '
        'pop_Tache_Verrouiller
        '
        Me.pop_Tache_Verrouiller.Image = My.Resources.Images.cadenas_ferme16
        Me.pop_Tache_Verrouiller.Name = "pop_Tache_Verrouiller"
        Me.pop_Tache_Verrouiller.Size = New System.Drawing.Size(195, 22)
        Me.pop_Tache_Verrouiller.Text = "Verrouiller les tâches"
        '
        'pop_Tache_Non_Verrouiller
        '
        Me.pop_Tache_Non_Verrouiller.Image = My.Resources.Images.cadenas_ouvert16
        Me.pop_Tache_Non_Verrouiller.Name = "pop_Tache_Non_Verrouiller"
        Me.pop_Tache_Non_Verrouiller.Size = New System.Drawing.Size(195, 22)
        Me.pop_Tache_Non_Verrouiller.Text = "Déverrouiller les tâches"
        '
        'pop_Tache_Sep_2
        '
        Me.pop_Tache_Sep_2.Name = "pop_Tache_Sep_2"
        Me.pop_Tache_Sep_2.Size = New System.Drawing.Size(253, 6)
        '
        'pop_Tache_Etendre_Selection
        '
        Me.pop_Tache_Etendre_Selection.Image = My.Resources.Images.select_add16
        Me.pop_Tache_Etendre_Selection.Name = "pop_Tache_Etendre_Selection"
        Me.pop_Tache_Etendre_Selection.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Etendre_Selection.Text = "Etendre la sélection"
        '
        'pop_Tache_Reporter
        '
        Me.pop_Tache_Reporter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Tache_Reporter_24h00, Me.pop_Tache_Reporter_48h00, Me.pop_Tache_Reporter_1_Semaine, Me.pop_Tache_Reporter_2_Semaines, Me.pop_Tache_Reporter_Sep_1, Me.pop_Tache_Reporter_Date, Me.pop_Tache_Reporter_Plusieurs_Heures, Me.pop_Tache_Reporter_Plusieurs_Jours, Me.pop_Tache_Reporter_Plusieurs_Semaines})
        Me.pop_Tache_Reporter.Image = My.Resources.Images.move_reporter16
        Me.pop_Tache_Reporter.Name = "pop_Tache_Reporter"
        Me.pop_Tache_Reporter.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Reporter.Text = "Reporter"
        '
        'pop_Tache_Reporter_24h00
        '
        Me.pop_Tache_Reporter_24h00.Name = "pop_Tache_Reporter_24h00"
        Me.pop_Tache_Reporter_24h00.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Reporter_24h00.Text = "dans 24h00"
        '
        'pop_Tache_Reporter_48h00
        '
        Me.pop_Tache_Reporter_48h00.Name = "pop_Tache_Reporter_48h00"
        Me.pop_Tache_Reporter_48h00.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Reporter_48h00.Text = "dans 48h00"
        '
        'pop_Tache_Reporter_1_Semaine
        '
        Me.pop_Tache_Reporter_1_Semaine.Name = "pop_Tache_Reporter_1_Semaine"
        Me.pop_Tache_Reporter_1_Semaine.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Reporter_1_Semaine.Text = "dans une semaine"
        '
        'pop_Tache_Reporter_2_Semaines
        '
        Me.pop_Tache_Reporter_2_Semaines.Name = "pop_Tache_Reporter_2_Semaines"
        Me.pop_Tache_Reporter_2_Semaines.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Reporter_2_Semaines.Text = "dans deux semaines"
        '
        'pop_Tache_Reporter_Sep_1
        '
        Me.pop_Tache_Reporter_Sep_1.Name = "pop_Tache_Reporter_Sep_1"
        Me.pop_Tache_Reporter_Sep_1.Size = New System.Drawing.Size(207, 6)
        '
        'pop_Tache_Reporter_Date
        '
        Me.pop_Tache_Reporter_Date.Name = "pop_Tache_Reporter_Date"
        Me.pop_Tache_Reporter_Date.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Reporter_Date.Text = "à une date donnée..."
        '
        'pop_Tache_Reporter_Plusieurs_Heures
        '
        Me.pop_Tache_Reporter_Plusieurs_Heures.Name = "pop_Tache_Reporter_Plusieurs_Heures"
        Me.pop_Tache_Reporter_Plusieurs_Heures.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Reporter_Plusieurs_Heures.Text = "dans plusieurs heures..."
        '
        'pop_Tache_Reporter_Plusieurs_Jours
        '
        Me.pop_Tache_Reporter_Plusieurs_Jours.Name = "pop_Tache_Reporter_Plusieurs_Jours"
        Me.pop_Tache_Reporter_Plusieurs_Jours.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Reporter_Plusieurs_Jours.Text = "dans plusieurs jours..."
        '
        'pop_Tache_Reporter_Plusieurs_Semaines
        '
        Me.pop_Tache_Reporter_Plusieurs_Semaines.Name = "pop_Tache_Reporter_Plusieurs_Semaines"
        Me.pop_Tache_Reporter_Plusieurs_Semaines.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Reporter_Plusieurs_Semaines.Text = "dans plusieurs semaines..."
        '
        'pop_Tache_Dupliquer
        '
        Me.pop_Tache_Dupliquer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Tache_Dupliquer_Immediat, Me.pop_Tache_Dupliquer_24h00, Me.pop_Tache_Dupliquer_48h00, Me.pop_Tache_Dupliquer_1_Semaine, Me.pop_Tache_Dupliquer_2_Semaines, Me.pop_Tache_Dupliquer_Sep_1, Me.pop_Tache_Dupliquer_Date, Me.pop_Tache_Dupliquer_Plusieurs_Heures, Me.pop_Tache_Dupliquer_Plusieurs_Jours, Me.pop_Tache_Dupliquer_Plusieurs_Semaines})
        Me.pop_Tache_Dupliquer.Image = My.Resources.Images.move_dupliquer16
        Me.pop_Tache_Dupliquer.Name = "pop_Tache_Dupliquer"
        Me.pop_Tache_Dupliquer.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Dupliquer.Text = "Dupliquer"
        '
        'pop_Tache_Dupliquer_Immediat
        '
        Me.pop_Tache_Dupliquer_Immediat.Name = "pop_Tache_Dupliquer_Immediat"
        Me.pop_Tache_Dupliquer_Immediat.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_Immediat.Text = "Dupliquer à cet endroit"
        '
        'pop_Tache_Dupliquer_24h00
        '
        Me.pop_Tache_Dupliquer_24h00.Name = "pop_Tache_Dupliquer_24h00"
        Me.pop_Tache_Dupliquer_24h00.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_24h00.Text = "dans 24h00"
        '
        'pop_Tache_Dupliquer_48h00
        '
        Me.pop_Tache_Dupliquer_48h00.Name = "pop_Tache_Dupliquer_48h00"
        Me.pop_Tache_Dupliquer_48h00.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_48h00.Text = "dans 48h00"
        '
        'pop_Tache_Dupliquer_1_Semaine
        '
        Me.pop_Tache_Dupliquer_1_Semaine.Name = "pop_Tache_Dupliquer_1_Semaine"
        Me.pop_Tache_Dupliquer_1_Semaine.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_1_Semaine.Text = "dans une semaine"
        '
        'pop_Tache_Dupliquer_2_Semaines
        '
        Me.pop_Tache_Dupliquer_2_Semaines.Name = "pop_Tache_Dupliquer_2_Semaines"
        Me.pop_Tache_Dupliquer_2_Semaines.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_2_Semaines.Text = "dans deux semaines"
        '
        'pop_Tache_Dupliquer_Sep_1
        '
        Me.pop_Tache_Dupliquer_Sep_1.Name = "pop_Tache_Dupliquer_Sep_1"
        Me.pop_Tache_Dupliquer_Sep_1.Size = New System.Drawing.Size(207, 6)
        '
        'pop_Tache_Dupliquer_Date
        '
        Me.pop_Tache_Dupliquer_Date.Name = "pop_Tache_Dupliquer_Date"
        Me.pop_Tache_Dupliquer_Date.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_Date.Text = "à une date donnée..."
        '
        'pop_Tache_Dupliquer_Plusieurs_Heures
        '
        Me.pop_Tache_Dupliquer_Plusieurs_Heures.Name = "pop_Tache_Dupliquer_Plusieurs_Heures"
        Me.pop_Tache_Dupliquer_Plusieurs_Heures.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_Plusieurs_Heures.Text = "dans plusieurs heures..."
        '
        'pop_Tache_Dupliquer_Plusieurs_Jours
        '
        Me.pop_Tache_Dupliquer_Plusieurs_Jours.Name = "pop_Tache_Dupliquer_Plusieurs_Jours"
        Me.pop_Tache_Dupliquer_Plusieurs_Jours.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_Plusieurs_Jours.Text = "dans plusieurs jours..."
        '
        'pop_Tache_Dupliquer_Plusieurs_Semaines
        '
        Me.pop_Tache_Dupliquer_Plusieurs_Semaines.Name = "pop_Tache_Dupliquer_Plusieurs_Semaines"
        Me.pop_Tache_Dupliquer_Plusieurs_Semaines.Size = New System.Drawing.Size(210, 22)
        Me.pop_Tache_Dupliquer_Plusieurs_Semaines.Text = "dans plusieurs semaines..."
        '
        'pop_Tache_Deplacer_Vers_Machine_Compatible
        '
        Me.pop_Tache_Deplacer_Vers_Machine_Compatible.Image = My.Resources.Images.move_ressource16
        Me.pop_Tache_Deplacer_Vers_Machine_Compatible.Name = "pop_Tache_Deplacer_Vers_Machine_Compatible"
        Me.pop_Tache_Deplacer_Vers_Machine_Compatible.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Deplacer_Vers_Machine_Compatible.Text = "Déplacer vers machine compatible"
        '
        'pop_Tache_Lier
        '
        Me.pop_Tache_Lier.Enabled = False
        Me.pop_Tache_Lier.Name = "pop_Tache_Lier"
        Me.pop_Tache_Lier.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Lier.Text = "Lier ces tâches entres-elles"
        '
        'pop_Tache_sep_SousDiagramme
        '
        Me.pop_Tache_sep_SousDiagramme.Name = "pop_Tache_sep_SousDiagramme"
        Me.pop_Tache_sep_SousDiagramme.Size = New System.Drawing.Size(253, 6)
        '
        'pop_Tache_Supprimer
        '
        Me.pop_Tache_Supprimer.Image = My.Resources.Images.edit_supprimer16
        Me.pop_Tache_Supprimer.Name = "pop_Tache_Supprimer"
        Me.pop_Tache_Supprimer.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Supprimer.Text = "Supprimer..."
        '
        'pop_Tache_Diviser
        '
        Me.pop_Tache_Diviser.Image = My.Resources.Images.diviser16
        Me.pop_Tache_Diviser.Name = "pop_Tache_Diviser"
        Me.pop_Tache_Diviser.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Diviser.Text = "Subdiviser..."
        '
        'pop_Tache_Autres_Actions
        '
        Me.pop_Tache_Autres_Actions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Tache_Caler_Gamme_A_Gauche, Me.pop_Tache_Caler_Gamme_A_Droite, Me.pop_Tache_Autres_Actions_Sep_1, Me.pop_Tache_Detail_XGantt})
        Me.pop_Tache_Autres_Actions.Image = My.Resources.Images.engrenage16
        Me.pop_Tache_Autres_Actions.Name = "pop_Tache_Autres_Actions"
        Me.pop_Tache_Autres_Actions.Size = New System.Drawing.Size(256, 22)
        Me.pop_Tache_Autres_Actions.Text = "Autres actions…"
        '
        'pop_Tache_Caler_Gamme_A_Gauche
        '
        Me.pop_Tache_Caler_Gamme_A_Gauche.Image = My.Resources.Images.planification_calage_gauche16
        Me.pop_Tache_Caler_Gamme_A_Gauche.Name = "pop_Tache_Caler_Gamme_A_Gauche"
        Me.pop_Tache_Caler_Gamme_A_Gauche.Size = New System.Drawing.Size(292, 22)
        Me.pop_Tache_Caler_Gamme_A_Gauche.Text = "Caler cette gamme au plus tôt (à gauche)"
        '
        'pop_Tache_Caler_Gamme_A_Droite
        '
        Me.pop_Tache_Caler_Gamme_A_Droite.Image = My.Resources.Images.planification_calage_droite16
        Me.pop_Tache_Caler_Gamme_A_Droite.Name = "pop_Tache_Caler_Gamme_A_Droite"
        Me.pop_Tache_Caler_Gamme_A_Droite.Size = New System.Drawing.Size(292, 22)
        Me.pop_Tache_Caler_Gamme_A_Droite.Text = "Caler cette gamme au plus tard (à droite)"
        '
        'pop_Tache_Autres_Actions_Sep_1
        '
        Me.pop_Tache_Autres_Actions_Sep_1.Name = "pop_Tache_Autres_Actions_Sep_1"
        Me.pop_Tache_Autres_Actions_Sep_1.Size = New System.Drawing.Size(289, 6)
        '
        'pop_Tache_Detail_XGantt
        '
        Me.pop_Tache_Detail_XGantt.Name = "pop_Tache_Detail_XGantt"
        Me.pop_Tache_Detail_XGantt.Size = New System.Drawing.Size(292, 22)
        Me.pop_Tache_Detail_XGantt.Text = "Detail Xgantt"
        '
        'popr_Lien
        '
        Me.popr_Lien.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Lien_Modifier, Me.pop_Lien_Supprimer})
        Me.popr_Lien.Name = "popr_Lien"
        Me.popr_Lien.Size = New System.Drawing.Size(130, 48)
        '
        'pop_Lien_Modifier
        '
        Me.pop_Lien_Modifier.Image = My.Resources.Images.data_modifier16
        Me.pop_Lien_Modifier.Name = "pop_Lien_Modifier"
        Me.pop_Lien_Modifier.Size = New System.Drawing.Size(129, 22)
        Me.pop_Lien_Modifier.Text = "Modifier"
        '
        'pop_Lien_Supprimer
        '
        Me.pop_Lien_Supprimer.Image = My.Resources.Images.edit_supprimer16
        Me.pop_Lien_Supprimer.Name = "pop_Lien_Supprimer"
        Me.pop_Lien_Supprimer.Size = New System.Drawing.Size(129, 22)
        Me.pop_Lien_Supprimer.Text = "Supprimer"
        '
        'popr_Diagramme
        '
        Me.popr_Diagramme.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Diagramme_Coller, Me.pop_Diagramme_Naviguer, Me.pop_Diagramme_NaviguerVueGlobale, Me.pop_Diagramme_sep_tache, Me.pop_Diagramme_Creer_Tache, Me.pop_Diagramme_sep_Rechercher, Me.pop_Diagramme_Rechercher, Me.pop_Diagramme_Calendrier, Me.pop_Diagramme_sep_TempsTransition, Me.pop_Diagramme_ModeSelection, Me.pop_Diagramme_ModeCreationTache, Me.pop_Diagramme_ModeCreationLien})
        Me.popr_Diagramme.Name = "popr_Diagramme"
        Me.popr_Diagramme.Size = New System.Drawing.Size(226, 220)
        '
        'pop_Diagramme_Coller
        '
        Me.pop_Diagramme_Coller.Image = My.Resources.Images.edit_coller16
        Me.pop_Diagramme_Coller.Name = "pop_Diagramme_Coller"
        Me.pop_Diagramme_Coller.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_Coller.Text = "Coller"
        '
        'pop_Diagramme_Naviguer
        '
        Me.pop_Diagramme_Naviguer.Image = My.Resources.Images.fleche_set1_move16
        Me.pop_Diagramme_Naviguer.Name = "pop_Diagramme_Naviguer"
        Me.pop_Diagramme_Naviguer.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_Naviguer.Text = "Naviguer"
        '
        'pop_Diagramme_NaviguerVueGlobale
        '
        Me.pop_Diagramme_NaviguerVueGlobale.Name = "pop_Diagramme_NaviguerVueGlobale"
        Me.pop_Diagramme_NaviguerVueGlobale.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_NaviguerVueGlobale.Text = "Naviguer avec la vue globale"
        '
        'pop_Diagramme_sep_tache
        '
        Me.pop_Diagramme_sep_tache.Name = "pop_Diagramme_sep_tache"
        Me.pop_Diagramme_sep_tache.Size = New System.Drawing.Size(222, 6)
        '
        'pop_Diagramme_Creer_Tache
        '
        Me.pop_Diagramme_Creer_Tache.Image = My.Resources.Images.creer_tache16
        Me.pop_Diagramme_Creer_Tache.Name = "pop_Diagramme_Creer_Tache"
        Me.pop_Diagramme_Creer_Tache.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_Creer_Tache.Text = "Créer une tâche..."
        '
        'pop_Diagramme_sep_Rechercher
        '
        Me.pop_Diagramme_sep_Rechercher.Name = "pop_Diagramme_sep_Rechercher"
        Me.pop_Diagramme_sep_Rechercher.Size = New System.Drawing.Size(222, 6)
        '
        'pop_Diagramme_Rechercher
        '
        Me.pop_Diagramme_Rechercher.Image = My.Resources.Images.edit_rechercher16
        Me.pop_Diagramme_Rechercher.Name = "pop_Diagramme_Rechercher"
        Me.pop_Diagramme_Rechercher.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_Rechercher.Text = "Rechercher..."
        '
        'pop_Diagramme_Calendrier
        '
        Me.pop_Diagramme_Calendrier.Image = My.Resources.Images.cal_calendrier16
        Me.pop_Diagramme_Calendrier.Name = "pop_Diagramme_Calendrier"
        Me.pop_Diagramme_Calendrier.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_Calendrier.Text = "Calendrier..."
        '
        'pop_Diagramme_sep_TempsTransition
        '
        Me.pop_Diagramme_sep_TempsTransition.Name = "pop_Diagramme_sep_TempsTransition"
        Me.pop_Diagramme_sep_TempsTransition.Size = New System.Drawing.Size(222, 6)
        '
        'pop_Diagramme_ModeSelection
        '
        Me.pop_Diagramme_ModeSelection.Image = My.Resources.Images.mode_select16
        Me.pop_Diagramme_ModeSelection.Name = "pop_Diagramme_ModeSelection"
        Me.pop_Diagramme_ModeSelection.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_ModeSelection.Text = "Mode sélection"
        '
        'pop_Diagramme_ModeCreationTache
        '
        Me.pop_Diagramme_ModeCreationTache.Image = My.Resources.Images.mode_tache16
        Me.pop_Diagramme_ModeCreationTache.Name = "pop_Diagramme_ModeCreationTache"
        Me.pop_Diagramme_ModeCreationTache.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_ModeCreationTache.Text = "Mode création de tâche"
        '
        'pop_Diagramme_ModeCreationLien
        '
        Me.pop_Diagramme_ModeCreationLien.Image = My.Resources.Images.mode_lien16
        Me.pop_Diagramme_ModeCreationLien.Name = "pop_Diagramme_ModeCreationLien"
        Me.pop_Diagramme_ModeCreationLien.Size = New System.Drawing.Size(225, 22)
        Me.pop_Diagramme_ModeCreationLien.Text = "Mode création de lien"
        '
        'popr_Projection
        '
        Me.popr_Projection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Projection_Autres, Me.pop_Projection_Groupement, Me.pop_Projection_Liste_Groupement, Me.pop_Projection_Projection, Me.pop_Projection_Liste_Projections, Me.pop_Projection_sep_Recherche, Me.pop_Projection_Rechercher, Me.pop_Projection_Charge, Me.pop_Projection_Calendrier, Me.pop_Projection_Liste_Operations, Me.pop_Projection_TempsTransition})
        Me.popr_Projection.Name = "popr_Projection"
        Me.popr_Projection.Size = New System.Drawing.Size(203, 230)
        '
        'pop_Projection_Autres
        '
        Me.pop_Projection_Autres.Name = "pop_Projection_Autres"
        Me.pop_Projection_Autres.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Autres.Text = "Autres"
        '
        'pop_Projection_Groupement
        '
        Me.pop_Projection_Groupement.Name = "pop_Projection_Groupement"
        Me.pop_Projection_Groupement.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Groupement.Text = "Groupement"
        '
        'pop_Projection_Liste_Groupement
        '
        Me.pop_Projection_Liste_Groupement.Name = "pop_Projection_Liste_Groupement"
        Me.pop_Projection_Liste_Groupement.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Liste_Groupement.Text = "Liste des groupements"
        '
        'pop_Projection_Projection
        '
        Me.pop_Projection_Projection.Name = "pop_Projection_Projection"
        Me.pop_Projection_Projection.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Projection.Text = "Projection"
        '
        'pop_Projection_Liste_Projections
        '
        Me.pop_Projection_Liste_Projections.Name = "pop_Projection_Liste_Projections"
        Me.pop_Projection_Liste_Projections.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Liste_Projections.Text = "Liste des projections"
        '
        'pop_Projection_sep_Recherche
        '
        Me.pop_Projection_sep_Recherche.Name = "pop_Projection_sep_Recherche"
        Me.pop_Projection_sep_Recherche.Size = New System.Drawing.Size(199, 6)
        '
        'pop_Projection_Rechercher
        '
        Me.pop_Projection_Rechercher.Image = My.Resources.Images.edit_rechercher16
        Me.pop_Projection_Rechercher.Name = "pop_Projection_Rechercher"
        Me.pop_Projection_Rechercher.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Rechercher.Text = "Rechercher"
        '
        'pop_Projection_Charge
        '
        Me.pop_Projection_Charge.Image = My.Resources.Images.graphique16
        Me.pop_Projection_Charge.Name = "pop_Projection_Charge"
        Me.pop_Projection_Charge.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Charge.Text = "Histogramme de charge"
        '
        'pop_Projection_Calendrier
        '
        Me.pop_Projection_Calendrier.Image = My.Resources.Images.cal_calendrier16
        Me.pop_Projection_Calendrier.Name = "pop_Projection_Calendrier"
        Me.pop_Projection_Calendrier.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Calendrier.Text = "Calendrier"
        '
        'pop_Projection_Liste_Operations
        '
        Me.pop_Projection_Liste_Operations.Image = My.Resources.Images.Box_Yellow16
        Me.pop_Projection_Liste_Operations.Name = "pop_Projection_Liste_Operations"
        Me.pop_Projection_Liste_Operations.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_Liste_Operations.Text = "Liste des opérations"
        '
        'pop_Projection_TempsTransition
        '
        Me.pop_Projection_TempsTransition.Image = My.Resources.Images.temps_transition16
        Me.pop_Projection_TempsTransition.Name = "pop_Projection_TempsTransition"
        Me.pop_Projection_TempsTransition.Size = New System.Drawing.Size(202, 22)
        Me.pop_Projection_TempsTransition.Text = "Temps transition"
        '
        'popr_Echelle
        '
        Me.popr_Echelle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_Echelle_Aller, Me.pop_Echelle_AllerDateJour, Me.pop_Echelle_AllerDebutPlanif, Me.pop_Echelle_AllerFinPlanif, Me.pop_Echelle_sep_Aller, Me.pop_Echelle_Editer, Me.pop_Echelle_DebutOrdo, Me.pop_Echelle_FinOrdo, Me.pop_Echelle_sep_FinOrdo, Me.pop_Echelle_1, Me.pop_Echelle_2, Me.pop_Echelle_3, Me.pop_Echelle_4, Me.pop_Echelle_5, Me.ToolStripMenuItem1, Me.popCalendrierEchelle})
        Me.popr_Echelle.Name = "popr_Echelle"
        Me.popr_Echelle.Size = New System.Drawing.Size(169, 308)
        '
        'pop_Echelle_Aller
        '
        Me.pop_Echelle_Aller.Image = My.Resources.Images.cal_date16
        Me.pop_Echelle_Aller.Name = "pop_Echelle_Aller"
        Me.pop_Echelle_Aller.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_Aller.Text = "Aller date…"
        '
        'pop_Echelle_AllerDateJour
        '
        Me.pop_Echelle_AllerDateJour.Image = My.Resources.Images.fleche_set1_Down16
        Me.pop_Echelle_AllerDateJour.Name = "pop_Echelle_AllerDateJour"
        Me.pop_Echelle_AllerDateJour.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_AllerDateJour.Text = "Aller date jour"
        '
        'pop_Echelle_AllerDebutPlanif
        '
        Me.pop_Echelle_AllerDebutPlanif.Image = My.Resources.Images.fleche_set1_First16
        Me.pop_Echelle_AllerDebutPlanif.Name = "pop_Echelle_AllerDebutPlanif"
        Me.pop_Echelle_AllerDebutPlanif.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_AllerDebutPlanif.Text = "Aller debut planif"
        '
        'pop_Echelle_AllerFinPlanif
        '
        Me.pop_Echelle_AllerFinPlanif.Image = My.Resources.Images.fleche_set1_Last16
        Me.pop_Echelle_AllerFinPlanif.Name = "pop_Echelle_AllerFinPlanif"
        Me.pop_Echelle_AllerFinPlanif.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_AllerFinPlanif.Text = "Aller fin planif"
        '
        'pop_Echelle_sep_Aller
        '
        Me.pop_Echelle_sep_Aller.Name = "pop_Echelle_sep_Aller"
        Me.pop_Echelle_sep_Aller.Size = New System.Drawing.Size(165, 6)
        '
        'pop_Echelle_Editer
        '
        Me.pop_Echelle_Editer.Image = My.Resources.Images.planification_config_dates16
        Me.pop_Echelle_Editer.Name = "pop_Echelle_Editer"
        Me.pop_Echelle_Editer.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_Editer.Text = "Editer"
        '
        'pop_Echelle_DebutOrdo
        '
        Me.pop_Echelle_DebutOrdo.Name = "pop_Echelle_DebutOrdo"
        Me.pop_Echelle_DebutOrdo.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_DebutOrdo.Text = "début ordo"
        '
        'pop_Echelle_FinOrdo
        '
        Me.pop_Echelle_FinOrdo.Name = "pop_Echelle_FinOrdo"
        Me.pop_Echelle_FinOrdo.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_FinOrdo.Text = "fin ordo"
        '
        'pop_Echelle_sep_FinOrdo
        '
        Me.pop_Echelle_sep_FinOrdo.Name = "pop_Echelle_sep_FinOrdo"
        Me.pop_Echelle_sep_FinOrdo.Size = New System.Drawing.Size(165, 6)
        '
        'pop_Echelle_1
        '
        Me.pop_Echelle_1.Image = My.Resources.Images.echelle1_32
        Me.pop_Echelle_1.Name = "pop_Echelle_1"
        Me.pop_Echelle_1.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_1.Text = "echelle 1"
        '
        'pop_Echelle_2
        '
        Me.pop_Echelle_2.Image = My.Resources.Images.echelle2_32
        Me.pop_Echelle_2.Name = "pop_Echelle_2"
        Me.pop_Echelle_2.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_2.Text = "echelle 2"
        '
        'pop_Echelle_3
        '
        Me.pop_Echelle_3.Image = My.Resources.Images.echelle3_32
        Me.pop_Echelle_3.Name = "pop_Echelle_3"
        Me.pop_Echelle_3.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_3.Text = "echelle 3"
        '
        'pop_Echelle_4
        '
        Me.pop_Echelle_4.Image = My.Resources.Images.echelle4_32
        Me.pop_Echelle_4.Name = "pop_Echelle_4"
        Me.pop_Echelle_4.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_4.Text = "echelle 4"
        '
        'pop_Echelle_5
        '
        Me.pop_Echelle_5.Image = My.Resources.Images.echelle5_32
        Me.pop_Echelle_5.Name = "pop_Echelle_5"
        Me.pop_Echelle_5.Size = New System.Drawing.Size(168, 22)
        Me.pop_Echelle_5.Text = "echelle 5"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(165, 6)
        '
        'popCalendrierEchelle
        '
        Me.popCalendrierEchelle.Name = "popCalendrierEchelle"
        Me.popCalendrierEchelle.Size = New System.Drawing.Size(168, 22)
        Me.popCalendrierEchelle.Text = "Calendrier Echelle"
        '
        'pic_bidon
        '
        Me.pic_bidon.Location = New System.Drawing.Point(323, 444)
        Me.pic_bidon.Name = "pic_bidon"
        Me.pic_bidon.Size = New System.Drawing.Size(1, 1)
        Me.pic_bidon.TabIndex = 6
        Me.pic_bidon.TabStop = False
        '
        'pic_logo
        '
        Me.pic_logo.BackColor = System.Drawing.Color.White
        Me.pic_logo.Image = CType(resources.GetObject("pic_logo.Image"), System.Drawing.Image)
        Me.pic_logo.Location = New System.Drawing.Point(92, 419)
        Me.pic_logo.Name = "pic_logo"
        Me.pic_logo.Size = New System.Drawing.Size(144, 48)
        Me.pic_logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_logo.TabIndex = 5
        Me.pic_logo.TabStop = False
        '
        'obj_gantt
        '
        Me.obj_gantt.AllowDrop = True
        Me.obj_gantt.ConfigurationStorage = CType(resources.GetObject("obj_gantt.ConfigurationStorage"), NETRONIC.XGantt.VcConfigurationStorage)
        Me.obj_gantt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.obj_gantt.Location = New System.Drawing.Point(0, 0)
        Me.obj_gantt.Name = "obj_gantt"
        Me.obj_gantt.Size = New System.Drawing.Size(891, 580)
        Me.obj_gantt.TabIndex = 1
        '
        'frmGanttIndus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(891, 580)
        Me.Controls.Add(Me.pic_bidon)
        Me.Controls.Add(Me.pic_logo)
        Me.Controls.Add(Me.obj_gantt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmGanttIndus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = ""
        Me.popr_Tache.ResumeLayout(False)
        Me.popr_Lien.ResumeLayout(False)
        Me.popr_Diagramme.ResumeLayout(False)
        Me.popr_Projection.ResumeLayout(False)
        Me.popr_Echelle.ResumeLayout(False)
        CType(Me.pic_bidon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
