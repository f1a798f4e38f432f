Partial Class frmMain
    Inherits System.Windows.Forms.RibbonForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        '
        'rbtAccueil_Echelle_4
        '
        Me.rbtAccueil_Echelle_4.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Echelle_4.Image = My.Resources.Images.echelle4_32
        Me.rbtAccueil_Echelle_4.IsGrouped = True
        Me.rbtAccueil_Echelle_4.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_4.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_4.PositionSectionMenu = 0
        Me.rbtAccueil_Echelle_4.SmallImage = CType(resources.GetObject("rbtAccueil_Echelle_4.SmallImage"), System.Drawing.Image)
        Me.rbtAccueil_Echelle_4.Style = System.Windows.Forms.RibbonButtonStyle.FlipText
        Me.rbtAccueil_Echelle_4.Tag = Nothing
        Me.rbtAccueil_Echelle_4.Text = Nothing
        Me.rbtAccueil_Echelle_4.ToolTip = Nothing
        Me.rbtAccueil_Echelle_4.ToolTipImage = Nothing
        Me.rbtAccueil_Echelle_4.ToolTipTitle = Nothing
        Me.rbtAccueil_Echelle_4.Value = Nothing
        '
        'rbtAccueil_Echelle_5
        '
        Me.rbtAccueil_Echelle_5.AltKey = Nothing
        Me.rbtAccueil_Echelle_5.CheckOnClick = True
        Me.rbtAccueil_Echelle_5.Code_Localisation = "_#0000"
        Me.rbtAccueil_Echelle_5.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAccueil_Echelle_5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Echelle_5.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Echelle_5.Image = My.Resources.Images.echelle5_32
        Me.rbtAccueil_Echelle_5.IsGrouped = True
        Me.rbtAccueil_Echelle_5.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_5.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtAccueil_Echelle_5.PositionSectionMenu = 0
        Me.rbtAccueil_Echelle_5.SmallImage = CType(resources.GetObject("rbtAccueil_Echelle_5.SmallImage"), System.Drawing.Image)
        Me.rbtAccueil_Echelle_5.Style = System.Windows.Forms.RibbonButtonStyle.FlipText
        Me.rbtAccueil_Echelle_5.Tag = Nothing
        Me.rbtAccueil_Echelle_5.Text = Nothing
        Me.rbtAccueil_Echelle_5.ToolTip = Nothing
        Me.rbtAccueil_Echelle_5.ToolTipImage = Nothing
        Me.rbtAccueil_Echelle_5.ToolTipTitle = Nothing
        Me.rbtAccueil_Echelle_5.Value = Nothing
        '
        'rtb_Edition
        '
        Me.rtb_Edition.Code_Localisation = "_#2574"
        Me.rtb_Edition.Code_Localisation_ToolTip = "_#2575"
        Me.rtb_Edition.Panels.Add(Me.rpl_Edition_Edition)
        Me.rtb_Edition.Panels.Add(Me.rpl_Edition_Action_Tache)
        Me.rtb_Edition.Panels.Add(Me.rpl_Edition_Selection_Deplacement)
        Me.rtb_Edition.Tag = Nothing
        Me.rtb_Edition.Text = "Edition"
        Me.rtb_Edition.ToolTipText = "Fonctions d'édition."
        '
        'rpl_Edition_Edition
        '
        Me.rpl_Edition_Edition.ButtonMoreVisible = False
        Me.rpl_Edition_Edition.Code_Localisation = "_#2574"
        Me.rpl_Edition_Edition.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Edition_Edition.DoNotChangeOrder = True
        Me.rpl_Edition_Edition.Items.Add(Me.rbtEdition_Couper)
        Me.rpl_Edition_Edition.Items.Add(Me.rbtEdition_Copier)
        Me.rpl_Edition_Edition.Items.Add(Me.rbtEdition_Coller)
        Me.rpl_Edition_Edition.Tag = Nothing
        Me.rpl_Edition_Edition.Text = "Edition"
        '
        'rbtEdition_Couper
        '
        Me.rbtEdition_Couper.AltKey = Nothing
        Me.rbtEdition_Couper.Code_Localisation = "_#0564"
        Me.rbtEdition_Couper.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Couper.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Couper.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Couper.Image = Nothing
        Me.rbtEdition_Couper.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Couper.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Couper.PositionSectionMenu = 0
        Me.rbtEdition_Couper.SmallImage = My.Resources.Images.edit_couper16
        Me.rbtEdition_Couper.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Couper.Tag = Nothing
        Me.rbtEdition_Couper.Text = "Couper"
        Me.rbtEdition_Couper.ToolTip = Nothing
        Me.rbtEdition_Couper.ToolTipImage = Nothing
        Me.rbtEdition_Couper.ToolTipTitle = Nothing
        Me.rbtEdition_Couper.Value = Nothing
        '
        'rbtEdition_Copier
        '
        Me.rbtEdition_Copier.AltKey = Nothing
        Me.rbtEdition_Copier.Code_Localisation = "_#1048"
        Me.rbtEdition_Copier.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Copier.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Copier.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Copier.Enabled = False
        Me.rbtEdition_Copier.Image = Nothing
        Me.rbtEdition_Copier.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Copier.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Copier.PositionSectionMenu = 0
        Me.rbtEdition_Copier.SmallImage = My.Resources.Images.edit_copier16
        Me.rbtEdition_Copier.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Copier.Tag = Nothing
        Me.rbtEdition_Copier.Text = "Copier"
        Me.rbtEdition_Copier.ToolTip = Nothing
        Me.rbtEdition_Copier.ToolTipImage = Nothing
        Me.rbtEdition_Copier.ToolTipTitle = Nothing
        Me.rbtEdition_Copier.Value = Nothing
        '
        'rbtEdition_Coller
        '
        Me.rbtEdition_Coller.AltKey = Nothing
        Me.rbtEdition_Coller.Code_Localisation = "_#1168"
        Me.rbtEdition_Coller.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Coller.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Coller.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Coller.Enabled = False
        Me.rbtEdition_Coller.Image = Nothing
        Me.rbtEdition_Coller.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Coller.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Coller.PositionSectionMenu = 0
        Me.rbtEdition_Coller.SmallImage = My.Resources.Images.edit_coller16
        Me.rbtEdition_Coller.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Coller.Tag = Nothing
        Me.rbtEdition_Coller.Text = "Coller"
        Me.rbtEdition_Coller.ToolTip = Nothing
        Me.rbtEdition_Coller.ToolTipImage = Nothing
        Me.rbtEdition_Coller.ToolTipTitle = Nothing
        Me.rbtEdition_Coller.Value = Nothing
        '
        'rpl_Edition_Action_Tache
        '
        Me.rpl_Edition_Action_Tache.ButtonMoreVisible = False
        Me.rpl_Edition_Action_Tache.Code_Localisation = "_#2576"
        Me.rpl_Edition_Action_Tache.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Creer_Tache)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Detail_Tache)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Supprimer)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbsEdition_Action_Tache_Separator_1)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Planifier_Liste)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Terminer_Liste)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Verrouiller_Liste)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbsEdition_Action_Tache_Separator_2)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Marqueurs)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Subdiviser)
        Me.rpl_Edition_Action_Tache.Items.Add(Me.rbtEdition_Autres_Actions_Liste)
        Me.rpl_Edition_Action_Tache.Tag = Nothing
        Me.rpl_Edition_Action_Tache.Text = "Actions sur les tâches"
        '
        'rbtEdition_Creer_Tache
        '
        Me.rbtEdition_Creer_Tache.AltKey = Nothing
        Me.rbtEdition_Creer_Tache.Code_Localisation = "_#2577"
        Me.rbtEdition_Creer_Tache.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Creer_Tache.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Creer_Tache.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Creer_Tache.Image = CType(resources.GetObject("rbtEdition_Creer_Tache.Image"), System.Drawing.Image)
        Me.rbtEdition_Creer_Tache.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Creer_Tache.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Creer_Tache.PositionSectionMenu = 0
        Me.rbtEdition_Creer_Tache.SmallImage = My.Resources.Images.data_creer16
        Me.rbtEdition_Creer_Tache.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Creer_Tache.Tag = Nothing
        Me.rbtEdition_Creer_Tache.Text = "Créer une tâche"
        Me.rbtEdition_Creer_Tache.ToolTip = Nothing
        Me.rbtEdition_Creer_Tache.ToolTipImage = Nothing
        Me.rbtEdition_Creer_Tache.ToolTipTitle = Nothing
        Me.rbtEdition_Creer_Tache.Value = Nothing
        '
        'rbtEdition_Detail_Tache
        '
        Me.rbtEdition_Detail_Tache.AltKey = Nothing
        Me.rbtEdition_Detail_Tache.Code_Localisation = "_#1401"
        Me.rbtEdition_Detail_Tache.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Detail_Tache.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Detail_Tache.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Detail_Tache.Image = Nothing
        Me.rbtEdition_Detail_Tache.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Detail_Tache.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Detail_Tache.PositionSectionMenu = 0
        Me.rbtEdition_Detail_Tache.SmallImage = My.Resources.Images.data_modifier16
        Me.rbtEdition_Detail_Tache.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Detail_Tache.Tag = Nothing
        Me.rbtEdition_Detail_Tache.Text = "Modifier"
        Me.rbtEdition_Detail_Tache.ToolTip = Nothing
        Me.rbtEdition_Detail_Tache.ToolTipImage = Nothing
        Me.rbtEdition_Detail_Tache.ToolTipTitle = Nothing
        Me.rbtEdition_Detail_Tache.Value = Nothing
        '
        'rbtEdition_Supprimer
        '
        Me.rbtEdition_Supprimer.AltKey = Nothing
        Me.rbtEdition_Supprimer.Code_Localisation = "_#1169"
        Me.rbtEdition_Supprimer.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Supprimer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Supprimer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Supprimer.Image = Nothing
        Me.rbtEdition_Supprimer.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Supprimer.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Supprimer.PositionSectionMenu = 0
        Me.rbtEdition_Supprimer.SmallImage = My.Resources.Images.data_supprimer16
        Me.rbtEdition_Supprimer.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Supprimer.Tag = Nothing
        Me.rbtEdition_Supprimer.Text = "Supprimer"
        Me.rbtEdition_Supprimer.ToolTip = Nothing
        Me.rbtEdition_Supprimer.ToolTipImage = Nothing
        Me.rbtEdition_Supprimer.ToolTipTitle = Nothing
        Me.rbtEdition_Supprimer.Value = Nothing
        '
        'rbsEdition_Action_Tache_Separator_1
        '
        Me.rbsEdition_Action_Tache_Separator_1.AltKey = Nothing
        Me.rbsEdition_Action_Tache_Separator_1.Code_Localisation = "_#0000"
        Me.rbsEdition_Action_Tache_Separator_1.Code_Localisation_ToolTip = "_#0000"
        Me.rbsEdition_Action_Tache_Separator_1.Image = Nothing
        Me.rbsEdition_Action_Tache_Separator_1.PositionSectionMenu = 0
        Me.rbsEdition_Action_Tache_Separator_1.Tag = Nothing
        Me.rbsEdition_Action_Tache_Separator_1.Text = Nothing
        Me.rbsEdition_Action_Tache_Separator_1.ToolTip = Nothing
        Me.rbsEdition_Action_Tache_Separator_1.ToolTipImage = Nothing
        Me.rbsEdition_Action_Tache_Separator_1.ToolTipTitle = Nothing
        Me.rbsEdition_Action_Tache_Separator_1.Value = Nothing
        '
        'rbtEdition_Planifier_Liste
        '
        Me.rbtEdition_Planifier_Liste.AltKey = Nothing
        Me.rbtEdition_Planifier_Liste.Code_Localisation = "_#1620"
        Me.rbtEdition_Planifier_Liste.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Planifier_Liste.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Planifier_Liste.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Planifier_Liste.DropDownItems.Add(Me.rbtEdition_Planifier)
        Me.rbtEdition_Planifier_Liste.DropDownItems.Add(Me.rbtEdition_A_Planifier)
        Me.rbtEdition_Planifier_Liste.Image = Nothing
        Me.rbtEdition_Planifier_Liste.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Planifier_Liste.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Planifier_Liste.PositionSectionMenu = 0
        Me.rbtEdition_Planifier_Liste.SmallImage = My.Resources.Images.action_valider16
        Me.rbtEdition_Planifier_Liste.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtEdition_Planifier_Liste.Tag = Nothing
        Me.rbtEdition_Planifier_Liste.Text = "Planifier"
        Me.rbtEdition_Planifier_Liste.ToolTip = Nothing
        Me.rbtEdition_Planifier_Liste.ToolTipImage = Nothing
        Me.rbtEdition_Planifier_Liste.ToolTipTitle = Nothing
        Me.rbtEdition_Planifier_Liste.Value = Nothing
        '
        'rbtEdition_Planifier
        '
        Me.rbtEdition_Planifier.AltKey = Nothing
        Me.rbtEdition_Planifier.Code_Localisation = "_#2558"
        Me.rbtEdition_Planifier.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Planifier.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Planifier.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Planifier.Image = Nothing
        Me.rbtEdition_Planifier.PositionSectionMenu = 0
        Me.rbtEdition_Planifier.SmallImage = My.Resources.Images.action_valider16
        Me.rbtEdition_Planifier.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Planifier.Tag = Nothing
        Me.rbtEdition_Planifier.Text = "Planifier les tâches"
        Me.rbtEdition_Planifier.ToolTip = Nothing
        Me.rbtEdition_Planifier.ToolTipImage = Nothing
        Me.rbtEdition_Planifier.ToolTipTitle = Nothing
        Me.rbtEdition_Planifier.Value = Nothing
        '
        'rbtEdition_A_Planifier
        '
        Me.rbtEdition_A_Planifier.AltKey = Nothing
        Me.rbtEdition_A_Planifier.Code_Localisation = "_#2559"
        Me.rbtEdition_A_Planifier.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_A_Planifier.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_A_Planifier.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_A_Planifier.Image = Nothing
        Me.rbtEdition_A_Planifier.PositionSectionMenu = 0
        Me.rbtEdition_A_Planifier.SmallImage = My.Resources.Images.action_annuler16
        Me.rbtEdition_A_Planifier.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_A_Planifier.Tag = Nothing
        Me.rbtEdition_A_Planifier.Text = "Déplanifier les tâches"
        Me.rbtEdition_A_Planifier.ToolTip = Nothing
        Me.rbtEdition_A_Planifier.ToolTipImage = Nothing
        Me.rbtEdition_A_Planifier.ToolTipTitle = Nothing
        Me.rbtEdition_A_Planifier.Value = Nothing
        '
        'rbtEdition_Terminer_Liste
        '
        Me.rbtEdition_Terminer_Liste.AltKey = Nothing
        Me.rbtEdition_Terminer_Liste.Code_Localisation = "_#1058"
        Me.rbtEdition_Terminer_Liste.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Terminer_Liste.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Terminer_Liste.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Terminer_Liste.DropDownItems.Add(Me.rbtEdition_Terminer)
        Me.rbtEdition_Terminer_Liste.DropDownItems.Add(Me.rbtEdition_Non_Commencer)
        Me.rbtEdition_Terminer_Liste.Image = Nothing
        Me.rbtEdition_Terminer_Liste.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Terminer_Liste.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Terminer_Liste.PositionSectionMenu = 0
        Me.rbtEdition_Terminer_Liste.SmallImage = My.Resources.Images.progression_max_16
        Me.rbtEdition_Terminer_Liste.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtEdition_Terminer_Liste.Tag = Nothing
        Me.rbtEdition_Terminer_Liste.Text = "Terminer"
        Me.rbtEdition_Terminer_Liste.ToolTip = Nothing
        Me.rbtEdition_Terminer_Liste.ToolTipImage = Nothing
        Me.rbtEdition_Terminer_Liste.ToolTipTitle = Nothing
        Me.rbtEdition_Terminer_Liste.Value = Nothing
        '
        'rbtEdition_Terminer
        '
        Me.rbtEdition_Terminer.AltKey = Nothing
        Me.rbtEdition_Terminer.Code_Localisation = "_#2560"
        Me.rbtEdition_Terminer.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Terminer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Terminer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Terminer.Image = Nothing
        Me.rbtEdition_Terminer.PositionSectionMenu = 0
        Me.rbtEdition_Terminer.SmallImage = My.Resources.Images.progression_max_16
        Me.rbtEdition_Terminer.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Terminer.Tag = Nothing
        Me.rbtEdition_Terminer.Text = "Terminer les tâches"
        Me.rbtEdition_Terminer.ToolTip = Nothing
        Me.rbtEdition_Terminer.ToolTipImage = Nothing
        Me.rbtEdition_Terminer.ToolTipTitle = Nothing
        Me.rbtEdition_Terminer.Value = Nothing
        '
        'rbtEdition_Non_Commencer
        '
        Me.rbtEdition_Non_Commencer.AltKey = Nothing
        Me.rbtEdition_Non_Commencer.Code_Localisation = "_#2578"
        Me.rbtEdition_Non_Commencer.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Non_Commencer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Non_Commencer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Non_Commencer.Image = Nothing
        Me.rbtEdition_Non_Commencer.PositionSectionMenu = 0
        Me.rbtEdition_Non_Commencer.SmallImage = My.Resources.Images.progression_min_16
        Me.rbtEdition_Non_Commencer.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Non_Commencer.Tag = Nothing
        Me.rbtEdition_Non_Commencer.Text = "Tâches non commencées"
        Me.rbtEdition_Non_Commencer.ToolTip = Nothing
        Me.rbtEdition_Non_Commencer.ToolTipImage = Nothing
        Me.rbtEdition_Non_Commencer.ToolTipTitle = Nothing
        Me.rbtEdition_Non_Commencer.Value = Nothing
        '
        'rbtEdition_Verrouiller_Liste
        '
        Me.rbtEdition_Verrouiller_Liste.AltKey = Nothing
        Me.rbtEdition_Verrouiller_Liste.Code_Localisation = "_#1625"
        Me.rbtEdition_Verrouiller_Liste.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Verrouiller_Liste.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Verrouiller_Liste.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Verrouiller_Liste.DropDownItems.Add(Me.rbtEdition_Verrrouiller)
        Me.rbtEdition_Verrouiller_Liste.DropDownItems.Add(Me.rbtEdition_Non_Verrouiller)
        Me.rbtEdition_Verrouiller_Liste.Image = Nothing
        Me.rbtEdition_Verrouiller_Liste.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Verrouiller_Liste.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Verrouiller_Liste.PositionSectionMenu = 0
        Me.rbtEdition_Verrouiller_Liste.SmallImage = My.Resources.Images.cadenas_ferme16
        Me.rbtEdition_Verrouiller_Liste.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtEdition_Verrouiller_Liste.Tag = Nothing
        Me.rbtEdition_Verrouiller_Liste.Text = "Verrouiller"
        Me.rbtEdition_Verrouiller_Liste.ToolTip = Nothing
        Me.rbtEdition_Verrouiller_Liste.ToolTipImage = Nothing
        Me.rbtEdition_Verrouiller_Liste.ToolTipTitle = Nothing
        Me.rbtEdition_Verrouiller_Liste.Value = Nothing
        '
        'rbtEdition_Verrrouiller
        '
        Me.rbtEdition_Verrrouiller.AltKey = Nothing
        Me.rbtEdition_Verrrouiller.Code_Localisation = "_#2579"
        Me.rbtEdition_Verrrouiller.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Verrrouiller.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Verrrouiller.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Verrrouiller.Image = Nothing
        Me.rbtEdition_Verrrouiller.PositionSectionMenu = 0
        Me.rbtEdition_Verrrouiller.SmallImage = My.Resources.Images.cadenas_ferme16
        Me.rbtEdition_Verrrouiller.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Verrrouiller.Tag = Nothing
        Me.rbtEdition_Verrrouiller.Text = "Verrouiller les tâches"
        Me.rbtEdition_Verrrouiller.ToolTip = Nothing
        Me.rbtEdition_Verrrouiller.ToolTipImage = Nothing
        Me.rbtEdition_Verrrouiller.ToolTipTitle = Nothing
        Me.rbtEdition_Verrrouiller.Value = Nothing
        '
        'rbtEdition_Non_Verrouiller
        '
        Me.rbtEdition_Non_Verrouiller.AltKey = Nothing
        Me.rbtEdition_Non_Verrouiller.Code_Localisation = "_#2580"
        Me.rbtEdition_Non_Verrouiller.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Non_Verrouiller.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Non_Verrouiller.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Non_Verrouiller.Image = Nothing
        Me.rbtEdition_Non_Verrouiller.PositionSectionMenu = 0
        Me.rbtEdition_Non_Verrouiller.SmallImage = My.Resources.Images.cadenas_ouvert16
        Me.rbtEdition_Non_Verrouiller.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Non_Verrouiller.Tag = Nothing
        Me.rbtEdition_Non_Verrouiller.Text = "Déverrouiller les tâches"
        Me.rbtEdition_Non_Verrouiller.ToolTip = Nothing
        Me.rbtEdition_Non_Verrouiller.ToolTipImage = Nothing
        Me.rbtEdition_Non_Verrouiller.ToolTipTitle = Nothing
        Me.rbtEdition_Non_Verrouiller.Value = Nothing
        '
        'rbsEdition_Action_Tache_Separator_2
        '
        Me.rbsEdition_Action_Tache_Separator_2.AltKey = Nothing
        Me.rbsEdition_Action_Tache_Separator_2.Code_Localisation = "_#0000"
        Me.rbsEdition_Action_Tache_Separator_2.Code_Localisation_ToolTip = "_#0000"
        Me.rbsEdition_Action_Tache_Separator_2.Image = Nothing
        Me.rbsEdition_Action_Tache_Separator_2.PositionSectionMenu = 0
        Me.rbsEdition_Action_Tache_Separator_2.Tag = Nothing
        Me.rbsEdition_Action_Tache_Separator_2.Text = Nothing
        Me.rbsEdition_Action_Tache_Separator_2.ToolTip = Nothing
        Me.rbsEdition_Action_Tache_Separator_2.ToolTipImage = Nothing
        Me.rbsEdition_Action_Tache_Separator_2.ToolTipTitle = Nothing
        Me.rbsEdition_Action_Tache_Separator_2.Value = Nothing
        '
        'rbtEdition_Marqueurs
        '
        Me.rbtEdition_Marqueurs.AltKey = Nothing
        Me.rbtEdition_Marqueurs.Code_Localisation = "_#1542"
        Me.rbtEdition_Marqueurs.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Marqueurs.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Marqueurs.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Marqueurs.Image = Nothing
        Me.rbtEdition_Marqueurs.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Marqueurs.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Marqueurs.PositionSectionMenu = 0
        Me.rbtEdition_Marqueurs.SmallImage = My.Resources.Images.marqueur_tricolore16
        Me.rbtEdition_Marqueurs.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtEdition_Marqueurs.Tag = Nothing
        Me.rbtEdition_Marqueurs.Text = "Marqueurs"
        Me.rbtEdition_Marqueurs.ToolTip = Nothing
        Me.rbtEdition_Marqueurs.ToolTipImage = Nothing
        Me.rbtEdition_Marqueurs.ToolTipTitle = Nothing
        Me.rbtEdition_Marqueurs.Value = Nothing
        '
        'rbtEdition_Subdiviser
        '
        Me.rbtEdition_Subdiviser.AltKey = Nothing
        Me.rbtEdition_Subdiviser.Code_Localisation = "_#2581"
        Me.rbtEdition_Subdiviser.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Subdiviser.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Subdiviser.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Subdiviser.Image = Nothing
        Me.rbtEdition_Subdiviser.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Subdiviser.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Subdiviser.PositionSectionMenu = 0
        Me.rbtEdition_Subdiviser.SmallImage = My.Resources.Images.diviser16
        Me.rbtEdition_Subdiviser.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Subdiviser.Tag = Nothing
        Me.rbtEdition_Subdiviser.Text = "Subdiviser "
        Me.rbtEdition_Subdiviser.ToolTip = Nothing
        Me.rbtEdition_Subdiviser.ToolTipImage = Nothing
        Me.rbtEdition_Subdiviser.ToolTipTitle = Nothing
        Me.rbtEdition_Subdiviser.Value = Nothing
        '
        'rbtEdition_Autres_Actions_Liste
        '
        Me.rbtEdition_Autres_Actions_Liste.AltKey = Nothing
        Me.rbtEdition_Autres_Actions_Liste.Code_Localisation = "_#2226"
        Me.rbtEdition_Autres_Actions_Liste.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Autres_Actions_Liste.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Autres_Actions_Liste.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Autres_Actions_Liste.DropDownItems.Add(Me.rbtEdition_Caler_A_Gauche)
        Me.rbtEdition_Autres_Actions_Liste.DropDownItems.Add(Me.rbtEdition_Caler_A_Droite)
        Me.rbtEdition_Autres_Actions_Liste.Image = CType(resources.GetObject("rbtEdition_Autres_Actions_Liste.Image"), System.Drawing.Image)
        Me.rbtEdition_Autres_Actions_Liste.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Autres_Actions_Liste.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Autres_Actions_Liste.PositionSectionMenu = 0
        Me.rbtEdition_Autres_Actions_Liste.SmallImage = My.Resources.Images.engrenage16
        Me.rbtEdition_Autres_Actions_Liste.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtEdition_Autres_Actions_Liste.Tag = Nothing
        Me.rbtEdition_Autres_Actions_Liste.Text = "Autres actions"
        Me.rbtEdition_Autres_Actions_Liste.ToolTip = Nothing
        Me.rbtEdition_Autres_Actions_Liste.ToolTipImage = Nothing
        Me.rbtEdition_Autres_Actions_Liste.ToolTipTitle = Nothing
        Me.rbtEdition_Autres_Actions_Liste.Value = Nothing
        '
        'rbtEdition_Caler_A_Gauche
        '
        Me.rbtEdition_Caler_A_Gauche.AltKey = Nothing
        Me.rbtEdition_Caler_A_Gauche.Code_Localisation = "_#2582"
        Me.rbtEdition_Caler_A_Gauche.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Caler_A_Gauche.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Caler_A_Gauche.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Caler_A_Gauche.Image = Nothing
        Me.rbtEdition_Caler_A_Gauche.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Caler_A_Gauche.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Caler_A_Gauche.PositionSectionMenu = 0
        Me.rbtEdition_Caler_A_Gauche.SmallImage = My.Resources.Images.planification_calage_gauche16
        Me.rbtEdition_Caler_A_Gauche.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Caler_A_Gauche.Tag = Nothing
        Me.rbtEdition_Caler_A_Gauche.Text = "Caler cette gamme au plus tôt (à gauche)"
        Me.rbtEdition_Caler_A_Gauche.ToolTip = Nothing
        Me.rbtEdition_Caler_A_Gauche.ToolTipImage = Nothing
        Me.rbtEdition_Caler_A_Gauche.ToolTipTitle = Nothing
        Me.rbtEdition_Caler_A_Gauche.Value = Nothing
        '
        'rbtEdition_Caler_A_Droite
        '
        Me.rbtEdition_Caler_A_Droite.AltKey = Nothing
        Me.rbtEdition_Caler_A_Droite.Code_Localisation = "_#2583"
        Me.rbtEdition_Caler_A_Droite.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Caler_A_Droite.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Caler_A_Droite.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Caler_A_Droite.Image = Nothing
        Me.rbtEdition_Caler_A_Droite.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.CompactOnly
        Me.rbtEdition_Caler_A_Droite.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.DropDownOnly
        Me.rbtEdition_Caler_A_Droite.PositionSectionMenu = 0
        Me.rbtEdition_Caler_A_Droite.SmallImage = My.Resources.Images.planification_calage_droite16
        Me.rbtEdition_Caler_A_Droite.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Caler_A_Droite.Tag = Nothing
        Me.rbtEdition_Caler_A_Droite.Text = "Caler cette gamme au plus tard (à droite)"
        Me.rbtEdition_Caler_A_Droite.ToolTip = Nothing
        Me.rbtEdition_Caler_A_Droite.ToolTipImage = Nothing
        Me.rbtEdition_Caler_A_Droite.ToolTipTitle = Nothing
        Me.rbtEdition_Caler_A_Droite.Value = Nothing
        '
        'rpl_Edition_Selection_Deplacement
        '
        Me.rpl_Edition_Selection_Deplacement.ButtonMoreVisible = False
        Me.rpl_Edition_Selection_Deplacement.Code_Localisation = "_#2584"
        Me.rpl_Edition_Selection_Deplacement.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Edition_Selection_Deplacement.Items.Add(Me.rbtEdition_Etendre_selection)
        Me.rpl_Edition_Selection_Deplacement.Items.Add(Me.rbsEdition_Selection_Deplacement_Separator_1)
        Me.rpl_Edition_Selection_Deplacement.Items.Add(Me.rbtEdition_Deplacer_Vers_Machine)
        Me.rpl_Edition_Selection_Deplacement.Items.Add(Me.rbtEdition_Reporter_A)
        Me.rpl_Edition_Selection_Deplacement.Items.Add(Me.rbtEdition_Dupliquer)
        Me.rpl_Edition_Selection_Deplacement.Tag = Nothing
        Me.rpl_Edition_Selection_Deplacement.Text = "Sélection et déplacement"
        '
        'rbtEdition_Etendre_selection
        '
        Me.rbtEdition_Etendre_selection.AltKey = Nothing
        Me.rbtEdition_Etendre_selection.Code_Localisation = "_#2585"
        Me.rbtEdition_Etendre_selection.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_selection.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Etendre_selection.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_selection.Image = My.Resources.Images.select_add32
        Me.rbtEdition_Etendre_selection.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtEdition_Etendre_selection.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtEdition_Etendre_selection.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_selection.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_selection.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_selection.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.rbtEdition_Etendre_selection.Tag = Nothing
        Me.rbtEdition_Etendre_selection.Text = "Etendre la sélection"
        Me.rbtEdition_Etendre_selection.ToolTip = Nothing
        Me.rbtEdition_Etendre_selection.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_selection.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_selection.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Gamme
        '
        Me.rbtEdition_Etendre_Selection_Gamme.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Gamme.Code_Localisation = "_#2586"
        Me.rbtEdition_Etendre_Selection_Gamme.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Gamme.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Etendre_Selection_Gamme.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Gamme.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Gamme.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Gamme.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Gamme.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Gamme.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Gamme.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Gamme.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Gamme.Text = "Aux tâches de la gamme"
        Me.rbtEdition_Etendre_Selection_Gamme.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Gamme.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Gamme.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Gamme.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_1
        '
        Me.rbtEdition_Etendre_Selection_Entite_1.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_1.Code_Localisation = "_#2587"
        Me.rbtEdition_Etendre_Selection_Entite_1.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Etendre_Selection_Entite_1.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_1.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_1.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_1.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_1.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_1.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_1.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_1.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_1.Text = "Aux tâches ayant la même entité 1"
        Me.rbtEdition_Etendre_Selection_Entite_1.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_1.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_1.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_1.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_2
        '
        Me.rbtEdition_Etendre_Selection_Entite_2.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_2.Code_Localisation = "_#2588"
        Me.rbtEdition_Etendre_Selection_Entite_2.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_2.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Etendre_Selection_Entite_2.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_2.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_2.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_2.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_2.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_2.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_2.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_2.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_2.Text = "Aux tâches ayant la même entité 2"
        Me.rbtEdition_Etendre_Selection_Entite_2.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_2.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_2.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_2.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_3
        '
        Me.rbtEdition_Etendre_Selection_Entite_3.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_3.Code_Localisation = "_#2589"
        Me.rbtEdition_Etendre_Selection_Entite_3.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_3.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Etendre_Selection_Entite_3.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_3.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_3.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_3.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_3.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_3.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_3.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_3.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_3.Text = "Aux tâches ayant la même entité 3"
        Me.rbtEdition_Etendre_Selection_Entite_3.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_3.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_3.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_3.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_4
        '
        Me.rbtEdition_Etendre_Selection_Entite_4.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_4.Code_Localisation = "_#2590"
        Me.rbtEdition_Etendre_Selection_Entite_4.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_4.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Right
        Me.rbtEdition_Etendre_Selection_Entite_4.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_4.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_4.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_4.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_4.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_4.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_4.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_4.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_4.Text = "Aux tâches ayant la même entité 4"
        Me.rbtEdition_Etendre_Selection_Entite_4.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_4.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_4.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_4.Value = Nothing
    End Sub

End Class
