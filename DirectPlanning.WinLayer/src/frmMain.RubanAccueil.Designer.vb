Partial Class frmMain
    Inherits Global.System.Windows.Forms.RibbonForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        '
        'rbtAccueil_Selectionner
        '
        Me.rbtAccueil_Selectionner.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtAccueil_Selectionner.Tag = Nothing
        Me.rbtAccueil_Selectionner.Text = "Sélectionner"
        Me.rbtAccueil_Selectionner.ToolTip = "Sélectionne les tâches correspondant au critère sélectionné."
        Me.rbtAccueil_Selectionner.ToolTipImage = Nothing
        Me.rbtAccueil_Selectionner.ToolTipTitle = Nothing
        Me.rbtAccueil_Selectionner.Value = Nothing
        '
        'rbt_Selectionner
        '
        Me.rbt_Selectionner.AltKey = Nothing
        Me.rbt_Selectionner.Code_Localisation = "_#2557"
        Me.rbt_Selectionner.Code_Localisation_ToolTip = "_#0000"
        Me.rbt_Selectionner.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbt_Selectionner.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbt_Selectionner.Image = Nothing
        Me.rbt_Selectionner.PositionSectionMenu = 0
        Me.rbt_Selectionner.SmallImage = My.Resources.Images.select16
        Me.rbt_Selectionner.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbt_Selectionner.Tag = Nothing
        Me.rbt_Selectionner.Text = "Sélectionner les tâches"
        Me.rbt_Selectionner.ToolTip = Nothing
        Me.rbt_Selectionner.ToolTipImage = Nothing
        Me.rbt_Selectionner.ToolTipTitle = Nothing
        Me.rbt_Selectionner.Value = Nothing
        '
        'rbt_Planifier_Taches
        '
        Me.rbt_Planifier_Taches.AltKey = Nothing
        Me.rbt_Planifier_Taches.Code_Localisation = "_#2558"
        Me.rbt_Planifier_Taches.Code_Localisation_ToolTip = "_#0000"
        Me.rbt_Planifier_Taches.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbt_Planifier_Taches.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbt_Planifier_Taches.Image = Nothing
        Me.rbt_Planifier_Taches.PositionSectionMenu = 0
        Me.rbt_Planifier_Taches.SmallImage = My.Resources.Images.action_valider16
        Me.rbt_Planifier_Taches.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbt_Planifier_Taches.Tag = Nothing
        Me.rbt_Planifier_Taches.Text = "Planifier les tâches"
        Me.rbt_Planifier_Taches.ToolTip = Nothing
        Me.rbt_Planifier_Taches.ToolTipImage = Nothing
        Me.rbt_Planifier_Taches.ToolTipTitle = Nothing
        Me.rbt_Planifier_Taches.Value = Nothing
        '
        'rbt_Deplanifier_Taches
        '
        Me.rbt_Deplanifier_Taches.AltKey = Nothing
        Me.rbt_Deplanifier_Taches.Code_Localisation = "_#2559"
        Me.rbt_Deplanifier_Taches.Code_Localisation_ToolTip = "_#0000"
        Me.rbt_Deplanifier_Taches.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbt_Deplanifier_Taches.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbt_Deplanifier_Taches.Image = CType(resources.GetObject("rbt_Deplanifier_Taches.Image"), System.Drawing.Image)
        Me.rbt_Deplanifier_Taches.PositionSectionMenu = 0
        Me.rbt_Deplanifier_Taches.SmallImage = My.Resources.Images.action_annuler16
        Me.rbt_Deplanifier_Taches.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbt_Deplanifier_Taches.Tag = Nothing
        Me.rbt_Deplanifier_Taches.Text = "Déplanifier les tâches"
        Me.rbt_Deplanifier_Taches.ToolTip = Nothing
        Me.rbt_Deplanifier_Taches.ToolTipImage = Nothing
        Me.rbt_Deplanifier_Taches.ToolTipTitle = Nothing
        Me.rbt_Deplanifier_Taches.Value = Nothing
        '
        'rbt_Terminer_Taches
        '
        Me.rbt_Terminer_Taches.AltKey = Nothing
        Me.rbt_Terminer_Taches.Code_Localisation = "_#2560"
        Me.rbt_Terminer_Taches.Code_Localisation_ToolTip = "_#0000"
        Me.rbt_Terminer_Taches.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbt_Terminer_Taches.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbt_Terminer_Taches.Image = CType(resources.GetObject("rbt_Terminer_Taches.Image"), System.Drawing.Image)
        Me.rbt_Terminer_Taches.PositionSectionMenu = 0
        Me.rbt_Terminer_Taches.SmallImage = My.Resources.Images.progression_max_16
        Me.rbt_Terminer_Taches.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbt_Terminer_Taches.Tag = Nothing
        Me.rbt_Terminer_Taches.Text = "Terminer les tâches"
        Me.rbt_Terminer_Taches.ToolTip = Nothing
        Me.rbt_Terminer_Taches.ToolTipImage = Nothing
        Me.rbt_Terminer_Taches.ToolTipTitle = Nothing
        Me.rbt_Terminer_Taches.Value = Nothing
        '
        'rbtAccueil_Mise_Evidence
        '
        Me.rbtAccueil_Mise_Evidence.AltKey = Nothing
        Me.rbtAccueil_Mise_Evidence.CheckOnClick = True
        Me.rbtAccueil_Mise_Evidence.Code_Localisation = "_#1592"
        Me.rbtAccueil_Mise_Evidence.Code_Localisation_ToolTip = "_#2867"
        Me.rbtAccueil_Mise_Evidence.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Mise_Evidence.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Mise_Evidence.Image = Nothing
        Me.rbtAccueil_Mise_Evidence.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAccueil_Mise_Evidence.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Mise_Evidence.PositionSectionMenu = 0
        Me.rbtAccueil_Mise_Evidence.SmallImage = My.Resources.Images.couleur_remplir16
        Me.rbtAccueil_Mise_Evidence.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAccueil_Mise_Evidence.Tag = Nothing
        Me.rbtAccueil_Mise_Evidence.Text = "Mettre en évidence"
        Me.rbtAccueil_Mise_Evidence.ToolTip = "Mettre en évidence les tâches correspondant au critère sélectionné."
        Me.rbtAccueil_Mise_Evidence.ToolTipImage = Nothing
        Me.rbtAccueil_Mise_Evidence.ToolTipTitle = Nothing
        Me.rbtAccueil_Mise_Evidence.Value = Nothing
        '
        'rbtAccueil_Sous_Diagramme
        '
        Me.rbtAccueil_Sous_Diagramme.AltKey = Nothing
        Me.rbtAccueil_Sous_Diagramme.CheckOnClick = True
        Me.rbtAccueil_Sous_Diagramme.Code_Localisation = "_#1593"
        Me.rbtAccueil_Sous_Diagramme.Code_Localisation_ToolTip = "_#2868"
        Me.rbtAccueil_Sous_Diagramme.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Sous_Diagramme.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Sous_Diagramme.Image = Nothing
        Me.rbtAccueil_Sous_Diagramme.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAccueil_Sous_Diagramme.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Sous_Diagramme.PositionSectionMenu = 0
        Me.rbtAccueil_Sous_Diagramme.SmallImage = My.Resources.Images.edit_filter16
        Me.rbtAccueil_Sous_Diagramme.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAccueil_Sous_Diagramme.Tag = Nothing
        Me.rbtAccueil_Sous_Diagramme.Text = "Filtrer"
        Me.rbtAccueil_Sous_Diagramme.ToolTip = "N'afficher que les tâches correspondant au critère sélectionné."
        Me.rbtAccueil_Sous_Diagramme.ToolTipImage = Nothing
        Me.rbtAccueil_Sous_Diagramme.ToolTipTitle = Nothing
        Me.rbtAccueil_Sous_Diagramme.Value = Nothing
        '
        'rbgAccueil_Selectionner
        '
        Me.rbgAccueil_Selectionner.AltKey = Nothing
        Me.rbgAccueil_Selectionner.Code_Localisation = "_#0000"
        Me.rbgAccueil_Selectionner.Code_Localisation_ToolTip = "_#0000"
        Me.rbgAccueil_Selectionner.Image = Nothing
        Me.rbgAccueil_Selectionner.Items.Add(Me.rbtAccueil_Selection_Premier)
        Me.rbgAccueil_Selectionner.Items.Add(Me.rbtAccueil_Selectionner_Precedent)
        Me.rbgAccueil_Selectionner.Items.Add(Me.rbtAccueil_Selectionner_Suivant)
        Me.rbgAccueil_Selectionner.Items.Add(Me.rbtAccueil_Selectionner_Dernier)
        Me.rbgAccueil_Selectionner.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbgAccueil_Selectionner.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbgAccueil_Selectionner.PositionSectionMenu = 0
        Me.rbgAccueil_Selectionner.Tag = Nothing
        Me.rbgAccueil_Selectionner.Text = Nothing
        Me.rbgAccueil_Selectionner.ToolTip = Nothing
        Me.rbgAccueil_Selectionner.ToolTipImage = Nothing
        Me.rbgAccueil_Selectionner.ToolTipTitle = Nothing
        Me.rbgAccueil_Selectionner.Value = Nothing
        '
        'rbtAccueil_Selection_Premier
        '
        Me.rbtAccueil_Selection_Premier.AltKey = Nothing
        Me.rbtAccueil_Selection_Premier.Code_Localisation = "_#0000"
        Me.rbtAccueil_Selection_Premier.Code_Localisation_ToolTip = "_#2869"
        Me.rbtAccueil_Selection_Premier.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Selection_Premier.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Selection_Premier.Image = Nothing
        Me.rbtAccueil_Selection_Premier.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selection_Premier.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selection_Premier.PositionSectionMenu = 0
        Me.rbtAccueil_Selection_Premier.SmallImage = My.Resources.Images.fleche_set2_First16
        Me.rbtAccueil_Selection_Premier.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAccueil_Selection_Premier.Tag = Nothing
        Me.rbtAccueil_Selection_Premier.Text = Nothing
        Me.rbtAccueil_Selection_Premier.ToolTip = "Première tâche correspondant au critère sélectionné."
        Me.rbtAccueil_Selection_Premier.ToolTipImage = Nothing
        Me.rbtAccueil_Selection_Premier.ToolTipTitle = Nothing
        Me.rbtAccueil_Selection_Premier.Value = Nothing
        '
        'rbtAccueil_Selectionner_Precedent
        '
        Me.rbtAccueil_Selectionner_Precedent.AltKey = Nothing
        Me.rbtAccueil_Selectionner_Precedent.Code_Localisation = "_#0000"
        Me.rbtAccueil_Selectionner_Precedent.Code_Localisation_ToolTip = "_#2870"
        Me.rbtAccueil_Selectionner_Precedent.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Selectionner_Precedent.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Selectionner_Precedent.Image = Nothing
        Me.rbtAccueil_Selectionner_Precedent.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selectionner_Precedent.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selectionner_Precedent.PositionSectionMenu = 0
        Me.rbtAccueil_Selectionner_Precedent.SmallImage = My.Resources.Images.fleche_set2_Prev16
        Me.rbtAccueil_Selectionner_Precedent.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAccueil_Selectionner_Precedent.Tag = Nothing
        Me.rbtAccueil_Selectionner_Precedent.Text = Nothing
        Me.rbtAccueil_Selectionner_Precedent.ToolTip = "Tâche précédente correspondant au critère sélectionné."
        Me.rbtAccueil_Selectionner_Precedent.ToolTipImage = Nothing
        Me.rbtAccueil_Selectionner_Precedent.ToolTipTitle = Nothing
        Me.rbtAccueil_Selectionner_Precedent.Value = Nothing
        '
        'rbtAccueil_Selectionner_Suivant
        '
        Me.rbtAccueil_Selectionner_Suivant.AltKey = Nothing
        Me.rbtAccueil_Selectionner_Suivant.Code_Localisation = "_#0000"
        Me.rbtAccueil_Selectionner_Suivant.Code_Localisation_ToolTip = "_#2871"
        Me.rbtAccueil_Selectionner_Suivant.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Selectionner_Suivant.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Selectionner_Suivant.Image = Nothing
        Me.rbtAccueil_Selectionner_Suivant.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selectionner_Suivant.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selectionner_Suivant.PositionSectionMenu = 0
        Me.rbtAccueil_Selectionner_Suivant.SmallImage = My.Resources.Images.fleche_set2_Next16
        Me.rbtAccueil_Selectionner_Suivant.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAccueil_Selectionner_Suivant.Tag = Nothing
        Me.rbtAccueil_Selectionner_Suivant.Text = Nothing
        Me.rbtAccueil_Selectionner_Suivant.ToolTip = "Tâche suivante correspondant au critères sélectionné."
        Me.rbtAccueil_Selectionner_Suivant.ToolTipImage = Nothing
        Me.rbtAccueil_Selectionner_Suivant.ToolTipTitle = Nothing
        Me.rbtAccueil_Selectionner_Suivant.Value = Nothing
        '
        'rbtAccueil_Selectionner_Dernier
        '
        Me.rbtAccueil_Selectionner_Dernier.AltKey = Nothing
        Me.rbtAccueil_Selectionner_Dernier.Code_Localisation = "_#0000"
        Me.rbtAccueil_Selectionner_Dernier.Code_Localisation_ToolTip = "_#2872"
        Me.rbtAccueil_Selectionner_Dernier.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Selectionner_Dernier.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Selectionner_Dernier.Image = Nothing
        Me.rbtAccueil_Selectionner_Dernier.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selectionner_Dernier.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selectionner_Dernier.PositionSectionMenu = 0
        Me.rbtAccueil_Selectionner_Dernier.SmallImage = My.Resources.Images.fleche_set2_Last16
        Me.rbtAccueil_Selectionner_Dernier.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAccueil_Selectionner_Dernier.Tag = Nothing
        Me.rbtAccueil_Selectionner_Dernier.Text = Nothing
        Me.rbtAccueil_Selectionner_Dernier.ToolTip = "Dernière tâche correspondant au critère sélectionné."
        Me.rbtAccueil_Selectionner_Dernier.ToolTipImage = Nothing
        Me.rbtAccueil_Selectionner_Dernier.ToolTipTitle = Nothing
        Me.rbtAccueil_Selectionner_Dernier.Value = Nothing
        '
        'rpl_Accueil_Aller
        '
        Me.rpl_Accueil_Aller.ButtonMoreVisible = False
        Me.rpl_Accueil_Aller.Code_Localisation = "_#2561"
        Me.rpl_Accueil_Aller.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Accueil_Aller.DoNotChangeOrder = True
        Me.rpl_Accueil_Aller.Items.Add(Me.rbtAccueil_Aller_Debut)
        Me.rpl_Accueil_Aller.Items.Add(Me.rbtAccueil_Aller_A)
        Me.rpl_Accueil_Aller.Items.Add(Me.rbtAccueil_Aller_Fin)
        Me.rpl_Accueil_Aller.Items.Add(Me.rbtAccueil_Navigation)
        Me.rpl_Accueil_Aller.Tag = Nothing
        Me.rpl_Accueil_Aller.Text = "Navigation"
        '
        'rbtAccueil_Aller_Debut
        '
        Me.rbtAccueil_Aller_Debut.AltKey = Nothing
        Me.rbtAccueil_Aller_Debut.Code_Localisation = "_#0644"
        Me.rbtAccueil_Aller_Debut.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Aller_Debut.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Aller_Debut.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Aller_Debut.DropDownItems.Add(Me.rbtAller_Reculer)
        Me.rbtAccueil_Aller_Debut.DropDownItems.Add(Me.rbtAller_Debut_Planification)
        Me.rbtAccueil_Aller_Debut.DropDownItems.Add(Me.rbtAller_Premiere_Tache)
        Me.rbtAccueil_Aller_Debut.Image = My.Resources.Images.fleche_set1_Prev32
        Me.rbtAccueil_Aller_Debut.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Aller_Debut.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Aller_Debut.PositionSectionMenu = 0
        Me.rbtAccueil_Aller_Debut.SmallImage = My.Resources.Images.fleche_set1_Prev32
        Me.rbtAccueil_Aller_Debut.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtAccueil_Aller_Debut.Tag = Nothing
        Me.rbtAccueil_Aller_Debut.Text = "Début"
        Me.rbtAccueil_Aller_Debut.ToolTip = Nothing
        Me.rbtAccueil_Aller_Debut.ToolTipImage = Nothing
        Me.rbtAccueil_Aller_Debut.ToolTipTitle = Nothing
        Me.rbtAccueil_Aller_Debut.Value = Nothing
        '
        'rbtAller_Reculer
        '
        Me.rbtAller_Reculer.AltKey = Nothing
        Me.rbtAller_Reculer.Code_Localisation = "_#2562"
        Me.rbtAller_Reculer.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Reculer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Reculer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Reculer.Image = CType(resources.GetObject("rbtAller_Reculer.Image"), System.Drawing.Image)
        Me.rbtAller_Reculer.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Reculer.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Reculer.PositionSectionMenu = 0
        Me.rbtAller_Reculer.SmallImage = My.Resources.Images.fleche_set1_Prev16
        Me.rbtAller_Reculer.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Reculer.Tag = Nothing
        Me.rbtAller_Reculer.Text = "Reculer dans le planning"
        Me.rbtAller_Reculer.ToolTip = Nothing
        Me.rbtAller_Reculer.ToolTipImage = Nothing
        Me.rbtAller_Reculer.ToolTipTitle = Nothing
        Me.rbtAller_Reculer.Value = Nothing
        '
        'rbtAller_Debut_Planification
        '
        Me.rbtAller_Debut_Planification.AltKey = Nothing
        Me.rbtAller_Debut_Planification.Code_Localisation = "_#2563"
        Me.rbtAller_Debut_Planification.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Debut_Planification.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Debut_Planification.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Debut_Planification.Image = Nothing
        Me.rbtAller_Debut_Planification.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Debut_Planification.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Debut_Planification.PositionSectionMenu = 0
        Me.rbtAller_Debut_Planification.SmallImage = My.Resources.Images.fleche_set1_First16
        Me.rbtAller_Debut_Planification.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Debut_Planification.Tag = Nothing
        Me.rbtAller_Debut_Planification.Text = "Aller à la date de début de planification "
        Me.rbtAller_Debut_Planification.ToolTip = Nothing
        Me.rbtAller_Debut_Planification.ToolTipImage = Nothing
        Me.rbtAller_Debut_Planification.ToolTipTitle = Nothing
        Me.rbtAller_Debut_Planification.Value = Nothing
        '
        'rbtAller_Premiere_Tache
        '
        Me.rbtAller_Premiere_Tache.AltKey = Nothing
        Me.rbtAller_Premiere_Tache.Code_Localisation = "_#2564"
        Me.rbtAller_Premiere_Tache.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Premiere_Tache.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Premiere_Tache.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Premiere_Tache.Image = Nothing
        Me.rbtAller_Premiere_Tache.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Premiere_Tache.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Premiere_Tache.PositionSectionMenu = 0
        Me.rbtAller_Premiere_Tache.SmallImage = My.Resources.Images.fleche_set1_First2_16
        Me.rbtAller_Premiere_Tache.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Premiere_Tache.Tag = Nothing
        Me.rbtAller_Premiere_Tache.Text = "Aller à la première tâche"
        Me.rbtAller_Premiere_Tache.ToolTip = Nothing
        Me.rbtAller_Premiere_Tache.ToolTipImage = Nothing
        Me.rbtAller_Premiere_Tache.ToolTipTitle = Nothing
        Me.rbtAller_Premiere_Tache.Value = Nothing
        '
        'rbtAccueil_Aller_A
        '
        Me.rbtAccueil_Aller_A.AltKey = Nothing
        Me.rbtAccueil_Aller_A.Code_Localisation = "_#2565"
        Me.rbtAccueil_Aller_A.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Aller_A.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Aller_A.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Aller_A.DropDownItems.Add(Me.rbtAller_Aujourdhui)
        Me.rbtAccueil_Aller_A.DropDownItems.Add(Me.rbtAller_Date)
        Me.rbtAccueil_Aller_A.DropDownItems.Add(Me.rbtAller_Tache_Selectionnee)
        Me.rbtAccueil_Aller_A.Image = My.Resources.Images.fleche_set1_Down32
        Me.rbtAccueil_Aller_A.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Aller_A.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Aller_A.PositionSectionMenu = 0
        Me.rbtAccueil_Aller_A.SmallImage = My.Resources.Images.fleche_set1_Down32
        Me.rbtAccueil_Aller_A.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtAccueil_Aller_A.Tag = Nothing
        Me.rbtAccueil_Aller_A.Text = "Aller"
        Me.rbtAccueil_Aller_A.ToolTip = Nothing
        Me.rbtAccueil_Aller_A.ToolTipImage = Nothing
        Me.rbtAccueil_Aller_A.ToolTipTitle = Nothing
        Me.rbtAccueil_Aller_A.Value = Nothing
        '
        'rbtAller_Aujourdhui
        '
        Me.rbtAller_Aujourdhui.AltKey = Nothing
        Me.rbtAller_Aujourdhui.Code_Localisation = "_#2566"
        Me.rbtAller_Aujourdhui.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Aujourdhui.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Aujourdhui.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Aujourdhui.Image = Nothing
        Me.rbtAller_Aujourdhui.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Aujourdhui.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Aujourdhui.PositionSectionMenu = 0
        Me.rbtAller_Aujourdhui.SmallImage = My.Resources.Images.fleche_set1_Down16
        Me.rbtAller_Aujourdhui.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Aujourdhui.Tag = Nothing
        Me.rbtAller_Aujourdhui.Text = "Aller à la date du jour"
        Me.rbtAller_Aujourdhui.ToolTip = Nothing
        Me.rbtAller_Aujourdhui.ToolTipImage = Nothing
        Me.rbtAller_Aujourdhui.ToolTipTitle = Nothing
        Me.rbtAller_Aujourdhui.Value = Nothing
        '
        'rbtAller_Date
        '
        Me.rbtAller_Date.AltKey = Nothing
        Me.rbtAller_Date.Code_Localisation = "_#2567"
        Me.rbtAller_Date.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Date.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Date.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Date.Image = Nothing
        Me.rbtAller_Date.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Date.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Date.PositionSectionMenu = 0
        Me.rbtAller_Date.SmallImage = My.Resources.Images.cal_date16
        Me.rbtAller_Date.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Date.Tag = Nothing
        Me.rbtAller_Date.Text = "Aller à une date donnée…"
        Me.rbtAller_Date.ToolTip = Nothing
        Me.rbtAller_Date.ToolTipImage = Nothing
        Me.rbtAller_Date.ToolTipTitle = Nothing
        Me.rbtAller_Date.Value = Nothing
        '
        'rbtAller_Tache_Selectionnee
        '
        Me.rbtAller_Tache_Selectionnee.AltKey = Nothing
        Me.rbtAller_Tache_Selectionnee.Code_Localisation = "_#2568"
        Me.rbtAller_Tache_Selectionnee.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Tache_Selectionnee.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Tache_Selectionnee.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Tache_Selectionnee.Image = CType(resources.GetObject("rbtAller_Tache_Selectionnee.Image"), System.Drawing.Image)
        Me.rbtAller_Tache_Selectionnee.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Tache_Selectionnee.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Tache_Selectionnee.PositionSectionMenu = 0
        Me.rbtAller_Tache_Selectionnee.SmallImage = My.Resources.Images.select16
        Me.rbtAller_Tache_Selectionnee.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Tache_Selectionnee.Tag = Nothing
        Me.rbtAller_Tache_Selectionnee.Text = "Aller à la tâche sélectionnée"
        Me.rbtAller_Tache_Selectionnee.ToolTip = Nothing
        Me.rbtAller_Tache_Selectionnee.ToolTipImage = Nothing
        Me.rbtAller_Tache_Selectionnee.ToolTipTitle = Nothing
        Me.rbtAller_Tache_Selectionnee.Value = Nothing
        '
        'rbtAccueil_Aller_Fin
        '
        Me.rbtAccueil_Aller_Fin.AltKey = Nothing
        Me.rbtAccueil_Aller_Fin.Code_Localisation = "_#0645"
        Me.rbtAccueil_Aller_Fin.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Aller_Fin.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Aller_Fin.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Aller_Fin.DropDownItems.Add(Me.rbtAller_Avancer)
        Me.rbtAccueil_Aller_Fin.DropDownItems.Add(Me.rbtAller_Fin_Planification)
        Me.rbtAccueil_Aller_Fin.DropDownItems.Add(Me.rbtAller_Derniere_Tache)
        Me.rbtAccueil_Aller_Fin.Image = My.Resources.Images.fleche_set1_Next32
        Me.rbtAccueil_Aller_Fin.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Aller_Fin.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Aller_Fin.PositionSectionMenu = 0
        Me.rbtAccueil_Aller_Fin.SmallImage = My.Resources.Images.fleche_set1_Next32
        Me.rbtAccueil_Aller_Fin.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtAccueil_Aller_Fin.Tag = Nothing
        Me.rbtAccueil_Aller_Fin.Text = "Fin"
        Me.rbtAccueil_Aller_Fin.ToolTip = Nothing
        Me.rbtAccueil_Aller_Fin.ToolTipImage = Nothing
        Me.rbtAccueil_Aller_Fin.ToolTipTitle = Nothing
        Me.rbtAccueil_Aller_Fin.Value = Nothing
        '
        'rbtAller_Avancer
        '
        Me.rbtAller_Avancer.AltKey = Nothing
        Me.rbtAller_Avancer.Code_Localisation = "_#2569"
        Me.rbtAller_Avancer.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Avancer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Avancer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Avancer.Image = Nothing
        Me.rbtAller_Avancer.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Avancer.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Avancer.PositionSectionMenu = 0
        Me.rbtAller_Avancer.SmallImage = My.Resources.Images.fleche_set1_Next16
        Me.rbtAller_Avancer.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Avancer.Tag = Nothing
        Me.rbtAller_Avancer.Text = "Avancer dans le planning"
        Me.rbtAller_Avancer.ToolTip = Nothing
        Me.rbtAller_Avancer.ToolTipImage = Nothing
        Me.rbtAller_Avancer.ToolTipTitle = Nothing
        Me.rbtAller_Avancer.Value = Nothing
        '
        'rbtAller_Fin_Planification
        '
        Me.rbtAller_Fin_Planification.AltKey = Nothing
        Me.rbtAller_Fin_Planification.Code_Localisation = "_#2570"
        Me.rbtAller_Fin_Planification.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Fin_Planification.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Fin_Planification.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Fin_Planification.Image = Nothing
        Me.rbtAller_Fin_Planification.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Fin_Planification.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Fin_Planification.PositionSectionMenu = 0
        Me.rbtAller_Fin_Planification.SmallImage = My.Resources.Images.fleche_set1_Last16
        Me.rbtAller_Fin_Planification.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Fin_Planification.Tag = Nothing
        Me.rbtAller_Fin_Planification.Text = "Aller à la date de fin de planification"
        Me.rbtAller_Fin_Planification.ToolTip = Nothing
        Me.rbtAller_Fin_Planification.ToolTipImage = Nothing
        Me.rbtAller_Fin_Planification.ToolTipTitle = Nothing
        Me.rbtAller_Fin_Planification.Value = Nothing
        '
        'rbtAller_Derniere_Tache
        '
        Me.rbtAller_Derniere_Tache.AltKey = Nothing
        Me.rbtAller_Derniere_Tache.Code_Localisation = "_#2571"
        Me.rbtAller_Derniere_Tache.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_Derniere_Tache.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_Derniere_Tache.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_Derniere_Tache.Image = Nothing
        Me.rbtAller_Derniere_Tache.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Derniere_Tache.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAller_Derniere_Tache.PositionSectionMenu = 0
        Me.rbtAller_Derniere_Tache.SmallImage = My.Resources.Images.fleche_set1_Last2_16
        Me.rbtAller_Derniere_Tache.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_Derniere_Tache.Tag = Nothing
        Me.rbtAller_Derniere_Tache.Text = "Aller à la dernière tâche"
        Me.rbtAller_Derniere_Tache.ToolTip = Nothing
        Me.rbtAller_Derniere_Tache.ToolTipImage = Nothing
        Me.rbtAller_Derniere_Tache.ToolTipTitle = Nothing
        Me.rbtAller_Derniere_Tache.Value = Nothing
        '
        'rbtAccueil_Navigation
        '
        Me.rbtAccueil_Navigation.AltKey = Nothing
        Me.rbtAccueil_Navigation.Code_Localisation = "_#2227"
        Me.rbtAccueil_Navigation.Code_Localisation_ToolTip = "_#2873"
        Me.rbtAccueil_Navigation.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Navigation.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Navigation.DropDownItems.Add(Me.rbtAller_navigation)
        Me.rbtAccueil_Navigation.DropDownItems.Add(Me.rbtAller_vue_globale)
        Me.rbtAccueil_Navigation.Image = My.Resources.Images.fleche_set1_move
        Me.rbtAccueil_Navigation.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Navigation.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Navigation.PositionSectionMenu = 0
        Me.rbtAccueil_Navigation.SmallImage = My.Resources.Images.fleche_set1_move
        Me.rbtAccueil_Navigation.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtAccueil_Navigation.Tag = Nothing
        Me.rbtAccueil_Navigation.Text = "Naviguer"
        Me.rbtAccueil_Navigation.ToolTip = "Active un mode permettant un déplacement dans le planning par simple déplacement " & _
            "de la souris (équivalent au clic molette souris)"
        Me.rbtAccueil_Navigation.ToolTipImage = Nothing
        Me.rbtAccueil_Navigation.ToolTipTitle = Nothing
        Me.rbtAccueil_Navigation.Value = Nothing
        '
        'rbtAller_navigation
        '
        Me.rbtAller_navigation.AltKey = Nothing
        Me.rbtAller_navigation.Code_Localisation = "_#2572"
        Me.rbtAller_navigation.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_navigation.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_navigation.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_navigation.Image = CType(resources.GetObject("rbtAller_navigation.Image"), System.Drawing.Image)
        Me.rbtAller_navigation.PositionSectionMenu = 0
        Me.rbtAller_navigation.SmallImage = My.Resources.Images.fleche_set1_move16
        Me.rbtAller_navigation.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_navigation.Tag = Nothing
        Me.rbtAller_navigation.Text = "Naviguer dans le planning"
        Me.rbtAller_navigation.ToolTip = Nothing
        Me.rbtAller_navigation.ToolTipImage = Nothing
        Me.rbtAller_navigation.ToolTipTitle = Nothing
        Me.rbtAller_navigation.Value = Nothing
        '
        'rbtAller_vue_globale
        '
        Me.rbtAller_vue_globale.AltKey = Nothing
        Me.rbtAller_vue_globale.Code_Localisation = "_#2228"
        Me.rbtAller_vue_globale.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAller_vue_globale.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtAller_vue_globale.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAller_vue_globale.Image = CType(resources.GetObject("rbtAller_vue_globale.Image"), System.Drawing.Image)
        Me.rbtAller_vue_globale.PositionSectionMenu = 0
        Me.rbtAller_vue_globale.SmallImage = CType(resources.GetObject("rbtAller_vue_globale.SmallImage"), System.Drawing.Image)
        Me.rbtAller_vue_globale.Style = System.Windows.Forms.RibbonButtonStyle.Standard
        Me.rbtAller_vue_globale.Tag = Nothing
        Me.rbtAller_vue_globale.Text = "Naviguer avec la vue globale"
        Me.rbtAller_vue_globale.ToolTip = Nothing
        Me.rbtAller_vue_globale.ToolTipImage = Nothing
        Me.rbtAller_vue_globale.ToolTipTitle = Nothing
        Me.rbtAller_vue_globale.Value = Nothing
        '
        'rpl_Accueil_Echelle
        '
        Me.rpl_Accueil_Echelle.ButtonMoreVisible = False
        Me.rpl_Accueil_Echelle.Code_Localisation = "_#2573"
        Me.rpl_Accueil_Echelle.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Accueil_Echelle.Items.Add(Me.rbtAccueil_Echelle_1)
        Me.rpl_Accueil_Echelle.Items.Add(Me.rbtAccueil_Echelle_2)
        Me.rpl_Accueil_Echelle.Items.Add(Me.rbtAccueil_Echelle_3)
        Me.rpl_Accueil_Echelle.Items.Add(Me.rbtAccueil_Echelle_4)
        Me.rpl_Accueil_Echelle.Items.Add(Me.rbtAccueil_Echelle_5)
        Me.rpl_Accueil_Echelle.Tag = Nothing
        Me.rpl_Accueil_Echelle.Text = "Echelles de temps"
        '
        'rbtAccueil_Echelle_1
        '
        Me.rbtAccueil_Echelle_1.AltKey = Nothing
        Me.rbtAccueil_Echelle_1.CheckOnClick = True
        Me.rbtAccueil_Echelle_1.Code_Localisation = "_#0000"
        Me.rbtAccueil_Echelle_1.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Echelle_1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Echelle_1.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Echelle_1.Image = My.Resources.Images.echelle1_32
        Me.rbtAccueil_Echelle_1.IsGrouped = True
        Me.rbtAccueil_Echelle_1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_1.PositionSectionMenu = 0
        Me.rbtAccueil_Echelle_1.SmallImage = CType(resources.GetObject("rbtAccueil_Echelle_1.SmallImage"), System.Drawing.Image)
        Me.rbtAccueil_Echelle_1.Style = System.Windows.Forms.RibbonButtonStyle.SplitCheckBox
        Me.rbtAccueil_Echelle_1.Tag = Nothing
        Me.rbtAccueil_Echelle_1.Text = Nothing
        Me.rbtAccueil_Echelle_1.ToolTip = Nothing
        Me.rbtAccueil_Echelle_1.ToolTipImage = Nothing
        Me.rbtAccueil_Echelle_1.ToolTipTitle = Nothing
        Me.rbtAccueil_Echelle_1.Value = Nothing
        '
        'rbtAccueil_Echelle_2
        '
        Me.rbtAccueil_Echelle_2.AltKey = Nothing
        Me.rbtAccueil_Echelle_2.CheckOnClick = True
        Me.rbtAccueil_Echelle_2.Code_Localisation = "_#0000"
        Me.rbtAccueil_Echelle_2.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Echelle_2.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Echelle_2.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Echelle_2.Image = My.Resources.Images.echelle2_32
        Me.rbtAccueil_Echelle_2.IsGrouped = True
        Me.rbtAccueil_Echelle_2.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_2.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_2.PositionSectionMenu = 0
        Me.rbtAccueil_Echelle_2.SmallImage = CType(resources.GetObject("rbtAccueil_Echelle_2.SmallImage"), System.Drawing.Image)
        Me.rbtAccueil_Echelle_2.Style = System.Windows.Forms.RibbonButtonStyle.SplitCheckBox
        Me.rbtAccueil_Echelle_2.Tag = Nothing
        Me.rbtAccueil_Echelle_2.Text = Nothing
        Me.rbtAccueil_Echelle_2.ToolTip = Nothing
        Me.rbtAccueil_Echelle_2.ToolTipImage = Nothing
        Me.rbtAccueil_Echelle_2.ToolTipTitle = Nothing
        Me.rbtAccueil_Echelle_2.Value = Nothing
        '
        'rbtAccueil_Echelle_3
        '
        Me.rbtAccueil_Echelle_3.AltKey = Nothing
        Me.rbtAccueil_Echelle_3.Checked = True
        Me.rbtAccueil_Echelle_3.CheckOnClick = True
        Me.rbtAccueil_Echelle_3.Code_Localisation = "_#0000"
        Me.rbtAccueil_Echelle_3.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Echelle_3.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Echelle_3.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Echelle_3.Image = My.Resources.Images.echelle3_32
        Me.rbtAccueil_Echelle_3.IsGrouped = True
        Me.rbtAccueil_Echelle_3.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_3.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_3.PositionSectionMenu = 0
        Me.rbtAccueil_Echelle_3.SmallImage = CType(resources.GetObject("rbtAccueil_Echelle_3.SmallImage"), System.Drawing.Image)
        Me.rbtAccueil_Echelle_3.Style = System.Windows.Forms.RibbonButtonStyle.SplitCheckBox
        Me.rbtAccueil_Echelle_3.Tag = Nothing
        Me.rbtAccueil_Echelle_3.Text = Nothing
        Me.rbtAccueil_Echelle_3.ToolTip = Nothing
        Me.rbtAccueil_Echelle_3.ToolTipImage = Nothing
        Me.rbtAccueil_Echelle_3.ToolTipTitle = Nothing
        Me.rbtAccueil_Echelle_3.Value = Nothing
        '
        'rbtAccueil_Echelle_4
        '
        Me.rbtAccueil_Echelle_4.AltKey = Nothing
        Me.rbtAccueil_Echelle_4.CheckOnClick = True
        Me.rbtAccueil_Echelle_4.Code_Localisation = "_#0000"
        Me.rbtAccueil_Echelle_4.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Echelle_4.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
    End Sub

End Class
