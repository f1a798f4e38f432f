Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim size_rbtAffichage_Actualise As System.Drawing.Size
        '
        'rcbAffichage_Couleur
        '
        Me.rcbAffichage_Couleur.AllowTextEdit = False
        Me.rcbAffichage_Couleur.AltKey = Nothing
        Me.rcbAffichage_Couleur.Code_Localisation = "_#2617"
        Me.rcbAffichage_Couleur.Code_Localisation_ToolTip = "_#0000"
        Me.rcbAffichage_Couleur.Image = Nothing
        Me.rcbAffichage_Couleur.LabelWidth = 75
        Me.rcbAffichage_Couleur.PositionSectionMenu = 0
        Me.rcbAffichage_Couleur.Selected_Value = ""
        Me.rcbAffichage_Couleur.Tag = Nothing
        Me.rcbAffichage_Couleur.Text = "Couleur par :"
        Me.rcbAffichage_Couleur.TextBoxText = Nothing
        Me.rcbAffichage_Couleur.TextBoxWidth = 300
        Me.rcbAffichage_Couleur.ToolTip = Nothing
        Me.rcbAffichage_Couleur.ToolTipImage = Nothing
        Me.rcbAffichage_Couleur.ToolTipTitle = Nothing
        Me.rcbAffichage_Couleur.Value = Nothing
        '
        'rpl_Affichage_Options
        '
        Me.rpl_Affichage_Options.ButtonMoreVisible = False
        Me.rpl_Affichage_Options.Code_Localisation = "_#0661"
        Me.rpl_Affichage_Options.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Affichage_Options.Items.Add(Me.rckAffichage_Temps_Condenser)
        Me.rpl_Affichage_Options.Items.Add(Me.rckAffichage_Liens_Directs)
        Me.rpl_Affichage_Options.Items.Add(Me.rckAffichage_Messages_Alerte)
        Me.rpl_Affichage_Options.Tag = Nothing
        Me.rpl_Affichage_Options.Text = "Options"
        '
        'rckAffichage_Temps_Condenser
        '
        Me.rckAffichage_Temps_Condenser.AltKey = Nothing
        Me.rckAffichage_Temps_Condenser.Code_Localisation = "_#2618"
        Me.rckAffichage_Temps_Condenser.Code_Localisation_ToolTip = "_#0000"
        Me.rckAffichage_Temps_Condenser.Image = Nothing
        Me.rckAffichage_Temps_Condenser.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rckAffichage_Temps_Condenser.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rckAffichage_Temps_Condenser.PositionSectionMenu = 0
        Me.rckAffichage_Temps_Condenser.Tag = Nothing
        Me.rckAffichage_Temps_Condenser.Text = "Condenser l'échelle des temps"
        Me.rckAffichage_Temps_Condenser.ToolTip = Nothing
        Me.rckAffichage_Temps_Condenser.ToolTipImage = Nothing
        Me.rckAffichage_Temps_Condenser.ToolTipTitle = Nothing
        Me.rckAffichage_Temps_Condenser.Value = Nothing
        '
        'rckAffichage_Liens_Directs
        '
        Me.rckAffichage_Liens_Directs.AltKey = Nothing
        Me.rckAffichage_Liens_Directs.Code_Localisation = "_#2619"
        Me.rckAffichage_Liens_Directs.Code_Localisation_ToolTip = "_#0000"
        Me.rckAffichage_Liens_Directs.Image = Nothing
        Me.rckAffichage_Liens_Directs.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rckAffichage_Liens_Directs.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rckAffichage_Liens_Directs.PositionSectionMenu = 0
        Me.rckAffichage_Liens_Directs.Tag = Nothing
        Me.rckAffichage_Liens_Directs.Text = "Afficher uniquement les liens directs"
        Me.rckAffichage_Liens_Directs.ToolTip = Nothing
        Me.rckAffichage_Liens_Directs.ToolTipImage = Nothing
        Me.rckAffichage_Liens_Directs.ToolTipTitle = Nothing
        Me.rckAffichage_Liens_Directs.Value = Nothing
        '
        'rckAffichage_Messages_Alerte
        '
        Me.rckAffichage_Messages_Alerte.AltKey = Nothing
        Me.rckAffichage_Messages_Alerte.Code_Localisation = "_#2620"
        Me.rckAffichage_Messages_Alerte.Code_Localisation_ToolTip = "_#0000"
        Me.rckAffichage_Messages_Alerte.Image = Nothing
        Me.rckAffichage_Messages_Alerte.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rckAffichage_Messages_Alerte.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rckAffichage_Messages_Alerte.PositionSectionMenu = 0
        Me.rckAffichage_Messages_Alerte.Tag = Nothing
        Me.rckAffichage_Messages_Alerte.Text = "Afficher les messages d'alerte"
        Me.rckAffichage_Messages_Alerte.ToolTip = Nothing
        Me.rckAffichage_Messages_Alerte.ToolTipImage = Nothing
        Me.rckAffichage_Messages_Alerte.ToolTipTitle = Nothing
        Me.rckAffichage_Messages_Alerte.Value = Nothing
        '
        'rpl_Affichage_Affichage
        '
        Me.rpl_Affichage_Affichage.ButtonMoreVisible = False
        Me.rpl_Affichage_Affichage.Code_Localisation = "_#2615"
        Me.rpl_Affichage_Affichage.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Affichage_Affichage.DoNotChangeOrder = True
        Me.rpl_Affichage_Affichage.Items.Add(Me.rbtAffichage_Actualise)
        Me.rpl_Affichage_Affichage.Tag = Nothing
        Me.rpl_Affichage_Affichage.Text = "Affichage"
        '
        'rbtAffichage_Actualise
        '
        Me.rbtAffichage_Actualise.AltKey = Nothing
        Me.rbtAffichage_Actualise.Code_Localisation = "_#2717"
        Me.rbtAffichage_Actualise.Code_Localisation_ToolTip = "_#0000"
        Me.rbtAffichage_Actualise.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtAffichage_Actualise.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtAffichage_Actualise.Image = My.Resources.Images.actualiser32
        Me.rbtAffichage_Actualise.PositionSectionMenu = 0
        Me.rbtAffichage_Actualise.SmallImage = CType(resources.GetObject("rbtAffichage_Actualise.SmallImage"), System.Drawing.Image)
        Me.rbtAffichage_Actualise.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtAffichage_Actualise.Tag = Nothing
        Me.rbtAffichage_Actualise.Text = "Actualiser"
        Me.rbtAffichage_Actualise.ToolTip = Nothing
        Me.rbtAffichage_Actualise.ToolTipImage = Nothing
        Me.rbtAffichage_Actualise.ToolTipTitle = Nothing
        Me.rbtAffichage_Actualise.Value = Nothing
        '
        'rckAffichage_Vue_Globale
        '
        Me.rckAffichage_Vue_Globale.AltKey = Nothing
        Me.rckAffichage_Vue_Globale.Code_Localisation = "_#2621"
        Me.rckAffichage_Vue_Globale.Code_Localisation_ToolTip = "_#0000"
        Me.rckAffichage_Vue_Globale.Image = Nothing
        Me.rckAffichage_Vue_Globale.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rckAffichage_Vue_Globale.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rckAffichage_Vue_Globale.PositionSectionMenu = 0
        Me.rckAffichage_Vue_Globale.Tag = Nothing
        Me.rckAffichage_Vue_Globale.Text = "Afficher la vue globale du planning"
        Me.rckAffichage_Vue_Globale.ToolTip = Nothing
        Me.rckAffichage_Vue_Globale.ToolTipImage = Nothing
        Me.rckAffichage_Vue_Globale.ToolTipTitle = Nothing
        Me.rckAffichage_Vue_Globale.Value = Nothing
        '
        'rtb_Planification
        '
        Me.rtb_Planification.Code_Localisation = "_#2622"
        Me.rtb_Planification.Code_Localisation_ToolTip = "_#0000"
        Me.rtb_Planification.Panels.Add(Me.rpl_Planification_Aide)
        Me.rtb_Planification.Panels.Add(Me.rpl_Planification_Ordonnancement)
        Me.rtb_Planification.Panels.Add(Me.rpl_Planification_Histogramme)
        Me.rtb_Planification.Tag = Nothing
        Me.rtb_Planification.Text = "Aide à la planification"
        Me.rtb_Planification.ToolTipText = Nothing
        '
        'rpl_Planification_Aide
        '
        Me.rpl_Planification_Aide.ButtonMoreVisible = False
        Me.rpl_Planification_Aide.Code_Localisation = "_#2622"
        Me.rpl_Planification_Aide.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Planification_Aide.Items.Add(Me.rbtPlanification_Aide_Planification)
        Me.rpl_Planification_Aide.Items.Add(Me.RibbonSeparator2)
        Me.rpl_Planification_Aide.Items.Add(Me.rbtPlanification_Sans_Calage)
        Me.rpl_Planification_Aide.Items.Add(Me.rbtPlanification_Calage_Gauche)
        Me.rpl_Planification_Aide.Items.Add(Me.rbtPlanification_Calage_Droite)
        Me.rpl_Planification_Aide.Items.Add(Me.RibbonSeparator21)
        Me.rpl_Planification_Aide.Items.Add(Me.rbtPlanification_Configurer_Dates)
        Me.rpl_Planification_Aide.Tag = Nothing
        Me.rpl_Planification_Aide.Text = "Aide à la planification"
        '
        'rbtPlanification_Aide_Planification
        '
        Me.rbtPlanification_Aide_Planification.AltKey = Nothing
        Me.rbtPlanification_Aide_Planification.CheckOnClick = True
        Me.rbtPlanification_Aide_Planification.Code_Localisation = "_#2622"
        Me.rbtPlanification_Aide_Planification.Code_Localisation_ToolTip = "_#2874"
        Me.rbtPlanification_Aide_Planification.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtPlanification_Aide_Planification.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtPlanification_Aide_Planification.Image = My.Resources.Images.planification_aide32
        Me.rbtPlanification_Aide_Planification.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtPlanification_Aide_Planification.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtPlanification_Aide_Planification.PositionSectionMenu = 0
        Me.rbtPlanification_Aide_Planification.SmallImage = CType(resources.GetObject("rbtPlanification_Aide_Planification.SmallImage"), System.Drawing.Image)
        Me.rbtPlanification_Aide_Planification.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtPlanification_Aide_Planification.Tag = Nothing
        Me.rbtPlanification_Aide_Planification.Text = "Aide à la planification"
        Me.rbtPlanification_Aide_Planification.ToolTip = "Activer l'aide à la planification"
        Me.rbtPlanification_Aide_Planification.ToolTipImage = Nothing
        Me.rbtPlanification_Aide_Planification.ToolTipTitle = Nothing
        Me.rbtPlanification_Aide_Planification.Value = Nothing
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.AltKey = Nothing
        Me.RibbonSeparator2.Code_Localisation = "_#0000"
        Me.RibbonSeparator2.Code_Localisation_ToolTip = "_#0000"
        Me.RibbonSeparator2.Image = Nothing
        Me.RibbonSeparator2.PositionSectionMenu = 0
        Me.RibbonSeparator2.Tag = Nothing
        Me.RibbonSeparator2.Text = Nothing
        Me.RibbonSeparator2.ToolTip = Nothing
        Me.RibbonSeparator2.ToolTipImage = Nothing
        Me.RibbonSeparator2.ToolTipTitle = Nothing
        Me.RibbonSeparator2.Value = Nothing
        '
        'rbtPlanification_Sans_Calage
        '
        Me.rbtPlanification_Sans_Calage.AltKey = Nothing
        Me.rbtPlanification_Sans_Calage.CheckOnClick = True
        Me.rbtPlanification_Sans_Calage.Code_Localisation = "_#2623"
        Me.rbtPlanification_Sans_Calage.Code_Localisation_ToolTip = "_#0000"
        Me.rbtPlanification_Sans_Calage.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtPlanification_Sans_Calage.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtPlanification_Sans_Calage.Image = CType(resources.GetObject("rbtPlanification_Sans_Calage.Image"), System.Drawing.Image)
        Me.rbtPlanification_Sans_Calage.IsGrouped = True
        Me.rbtPlanification_Sans_Calage.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtPlanification_Sans_Calage.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtPlanification_Sans_Calage.PositionSectionMenu = 0
        Me.rbtPlanification_Sans_Calage.SmallImage = My.Resources.Images.planification_calage_sans16
        Me.rbtPlanification_Sans_Calage.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtPlanification_Sans_Calage.Tag = Nothing
        Me.rbtPlanification_Sans_Calage.Text = "Sans calage"
        Me.rbtPlanification_Sans_Calage.ToolTip = Nothing
        Me.rbtPlanification_Sans_Calage.ToolTipImage = Nothing
        Me.rbtPlanification_Sans_Calage.ToolTipTitle = Nothing
        Me.rbtPlanification_Sans_Calage.Value = Nothing
        '
        'rbtPlanification_Calage_Gauche
        '
        Me.rbtPlanification_Calage_Gauche.AltKey = Nothing
        Me.rbtPlanification_Calage_Gauche.CheckOnClick = True
        Me.rbtPlanification_Calage_Gauche.Code_Localisation = "_#2624"
        Me.rbtPlanification_Calage_Gauche.Code_Localisation_ToolTip = "_#0000"
        Me.rbtPlanification_Calage_Gauche.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtPlanification_Calage_Gauche.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtPlanification_Calage_Gauche.Image = Nothing
        Me.rbtPlanification_Calage_Gauche.IsGrouped = True
        Me.rbtPlanification_Calage_Gauche.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtPlanification_Calage_Gauche.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtPlanification_Calage_Gauche.PositionSectionMenu = 0
        Me.rbtPlanification_Calage_Gauche.SmallImage = My.Resources.Images.planification_calage_gauche16
        Me.rbtPlanification_Calage_Gauche.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtPlanification_Calage_Gauche.Tag = Nothing
        Me.rbtPlanification_Calage_Gauche.Text = "Calage au plus tôt (à gauche)"
        Me.rbtPlanification_Calage_Gauche.ToolTip = Nothing
        Me.rbtPlanification_Calage_Gauche.ToolTipImage = Nothing
        Me.rbtPlanification_Calage_Gauche.ToolTipTitle = Nothing
        Me.rbtPlanification_Calage_Gauche.Value = Nothing
        '
        'rbtPlanification_Calage_Droite
        '
        Me.rbtPlanification_Calage_Droite.AltKey = Nothing
        Me.rbtPlanification_Calage_Droite.CheckOnClick = True
        Me.rbtPlanification_Calage_Droite.Code_Localisation = "_#2625"
        Me.rbtPlanification_Calage_Droite.Code_Localisation_ToolTip = "_#0000"
        Me.rbtPlanification_Calage_Droite.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtPlanification_Calage_Droite.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtPlanification_Calage_Droite.Image = Nothing
        Me.rbtPlanification_Calage_Droite.IsGrouped = True
        Me.rbtPlanification_Calage_Droite.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtPlanification_Calage_Droite.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtPlanification_Calage_Droite.PositionSectionMenu = 0
        Me.rbtPlanification_Calage_Droite.SmallImage = My.Resources.Images.planification_calage_droite16
        Me.rbtPlanification_Calage_Droite.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtPlanification_Calage_Droite.Tag = Nothing
        Me.rbtPlanification_Calage_Droite.Text = "Calage au plus tard (à droite)"
        Me.rbtPlanification_Calage_Droite.ToolTip = Nothing
        Me.rbtPlanification_Calage_Droite.ToolTipImage = Nothing
        Me.rbtPlanification_Calage_Droite.ToolTipTitle = Nothing
        Me.rbtPlanification_Calage_Droite.Value = Nothing
        '
        'RibbonSeparator21
        '
        Me.RibbonSeparator21.AltKey = Nothing
        Me.RibbonSeparator21.Code_Localisation = "_#0000"
        Me.RibbonSeparator21.Code_Localisation_ToolTip = "_#0000"
        Me.RibbonSeparator21.Image = Nothing
        Me.RibbonSeparator21.PositionSectionMenu = 0
        Me.RibbonSeparator21.Tag = Nothing
        Me.RibbonSeparator21.Text = Nothing
        Me.RibbonSeparator21.ToolTip = Nothing
        Me.RibbonSeparator21.ToolTipImage = Nothing
        Me.RibbonSeparator21.ToolTipTitle = Nothing
        Me.RibbonSeparator21.Value = Nothing
        '
        'rbtPlanification_Configurer_Dates
        '
        Me.rbtPlanification_Configurer_Dates.AltKey = Nothing
        Me.rbtPlanification_Configurer_Dates.Code_Localisation = "_#2626"
        Me.rbtPlanification_Configurer_Dates.Code_Localisation_ToolTip = "_#0000"
        Me.rbtPlanification_Configurer_Dates.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtPlanification_Configurer_Dates.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtPlanification_Configurer_Dates.Image = My.Resources.Images.planification_config_date32
        Me.rbtPlanification_Configurer_Dates.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtPlanification_Configurer_Dates.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtPlanification_Configurer_Dates.PositionSectionMenu = 0
        Me.rbtPlanification_Configurer_Dates.SmallImage = My.Resources.Images.planification_config_dates16
        Me.rbtPlanification_Configurer_Dates.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtPlanification_Configurer_Dates.Tag = Nothing
        Me.rbtPlanification_Configurer_Dates.Text = "Définir les dates limites"
        Me.rbtPlanification_Configurer_Dates.ToolTip = Nothing
        Me.rbtPlanification_Configurer_Dates.ToolTipImage = Nothing
        Me.rbtPlanification_Configurer_Dates.ToolTipTitle = Nothing
        Me.rbtPlanification_Configurer_Dates.Value = Nothing
        '
        'rpl_Planification_Ordonnancement
        '
        Me.rpl_Planification_Ordonnancement.ButtonMoreVisible = False
        Me.rpl_Planification_Ordonnancement.Code_Localisation = "_#1064"
        Me.rpl_Planification_Ordonnancement.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Planification_Ordonnancement.Items.Add(Me.rbtPlanification_Ordonnancement)
        Me.rpl_Planification_Ordonnancement.Tag = Nothing
        Me.rpl_Planification_Ordonnancement.Text = "Ordonnancement"
        '
        'rbtPlanification_Ordonnancement
        '
        Me.rbtPlanification_Ordonnancement.AltKey = Nothing
        Me.rbtPlanification_Ordonnancement.Code_Localisation = "_#1064"
        Me.rbtPlanification_Ordonnancement.Code_Localisation_ToolTip = "_#0000"
        Me.rbtPlanification_Ordonnancement.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtPlanification_Ordonnancement.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtPlanification_Ordonnancement.Image = My.Resources.Images.planification_ordo32
        Me.rbtPlanification_Ordonnancement.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtPlanification_Ordonnancement.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtPlanification_Ordonnancement.PositionSectionMenu = 0
        Me.rbtPlanification_Ordonnancement.SmallImage = CType(resources.GetObject("rbtPlanification_Ordonnancement.SmallImage"), System.Drawing.Image)
        Me.rbtPlanification_Ordonnancement.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtPlanification_Ordonnancement.Tag = Nothing
        Me.rbtPlanification_Ordonnancement.Text = "Ordonnancement"
        Me.rbtPlanification_Ordonnancement.ToolTip = Nothing
        Me.rbtPlanification_Ordonnancement.ToolTipImage = Nothing
        Me.rbtPlanification_Ordonnancement.ToolTipTitle = Nothing
        Me.rbtPlanification_Ordonnancement.Value = Nothing
        '
        'rpl_Planification_Histogramme
        '
        Me.rpl_Planification_Histogramme.ButtonMoreVisible = False
        Me.rpl_Planification_Histogramme.Code_Localisation = "_#2627"
        Me.rpl_Planification_Histogramme.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Planification_Histogramme.Items.Add(Me.rbtPlanification_Histogramme)
        Me.rpl_Planification_Histogramme.Tag = Nothing
        Me.rpl_Planification_Histogramme.Text = "Histogramme"
        '
        'rbtPlanification_Histogramme
        '
        Me.rbtPlanification_Histogramme.AltKey = Nothing
        Me.rbtPlanification_Histogramme.Code_Localisation = "_#0940"
        Me.rbtPlanification_Histogramme.Code_Localisation_ToolTip = "_#0000"
        Me.rbtPlanification_Histogramme.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtPlanification_Histogramme.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtPlanification_Histogramme.Image = My.Resources.Images.graphique32
        Me.rbtPlanification_Histogramme.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtPlanification_Histogramme.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtPlanification_Histogramme.PositionSectionMenu = 0
        Me.rbtPlanification_Histogramme.SmallImage = CType(resources.GetObject("rbtPlanification_Histogramme.SmallImage"), System.Drawing.Image)
        Me.rbtPlanification_Histogramme.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtPlanification_Histogramme.Tag = Nothing
        Me.rbtPlanification_Histogramme.Text = "Histogramme de charge"
        Me.rbtPlanification_Histogramme.ToolTip = Nothing
        Me.rbtPlanification_Histogramme.ToolTipImage = Nothing
        Me.rbtPlanification_Histogramme.ToolTipTitle = Nothing
        Me.rbtPlanification_Histogramme.Value = Nothing
        '
        'rtb_Donnees
        '
        Me.rtb_Donnees.Code_Localisation = "_#2341"
        Me.rtb_Donnees.Code_Localisation_ToolTip = "_#0000"
        Me.rtb_Donnees.Panels.Add(Me.rpl_Donnees_Principales)
        Me.rtb_Donnees.Panels.Add(Me.rpl_Donnees_Entites)
        Me.rtb_Donnees.Panels.Add(Me.rpl_Donnees_Outils)
        Me.rtb_Donnees.Tag = Nothing
        Me.rtb_Donnees.Text = "Données"
        Me.rtb_Donnees.ToolTipText = Nothing
        '
        'rpl_Donnees_Principales
        '
        Me.rpl_Donnees_Principales.ButtonMoreVisible = False
        Me.rpl_Donnees_Principales.Code_Localisation = "_#2628"
        Me.rpl_Donnees_Principales.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Donnees_Principales.Items.Add(Me.rbtDonnees_GroupeRessource)
        Me.rpl_Donnees_Principales.Items.Add(Me.rbtDonnees_Ressources)
        Me.rpl_Donnees_Principales.Items.Add(Me.rbtDonnees_UniteOeuvres)
        Me.rpl_Donnees_Principales.Items.Add(Me.rbtDonnees_Operations)
        Me.rpl_Donnees_Principales.Items.Add(Me.rbtDonnees_Compatible)
        Me.rpl_Donnees_Principales.Items.Add(Me.rbtDonnees_Technique)
        Me.rpl_Donnees_Principales.Items.Add(Me.rbtDonnees_Transition)
        Me.rpl_Donnees_Principales.Tag = Nothing
        Me.rpl_Donnees_Principales.Text = "Données principales"
        '
        'rbtDonnees_GroupeRessource
        '
        Me.rbtDonnees_GroupeRessource.AltKey = Nothing
        Me.rbtDonnees_GroupeRessource.Code_Localisation = "_#2629"
        Me.rbtDonnees_GroupeRessource.Code_Localisation_ToolTip = "_#0000"
        Me.rbtDonnees_GroupeRessource.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtDonnees_GroupeRessource.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtDonnees_GroupeRessource.Image = My.Resources.Images.Box_Blue32
        Me.rbtDonnees_GroupeRessource.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtDonnees_GroupeRessource.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtDonnees_GroupeRessource.PositionSectionMenu = 0
        Me.rbtDonnees_GroupeRessource.SmallImage = CType(resources.GetObject("rbtDonnees_GroupeRessource.SmallImage"), System.Drawing.Image)
        Me.rbtDonnees_GroupeRessource.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtDonnees_GroupeRessource.Tag = Nothing
        Me.rbtDonnees_GroupeRessource.Text = "Groupes Ressources"
        Me.rbtDonnees_GroupeRessource.ToolTip = Nothing
        Me.rbtDonnees_GroupeRessource.ToolTipImage = Nothing
        Me.rbtDonnees_GroupeRessource.ToolTipTitle = Nothing
        Me.rbtDonnees_GroupeRessource.Value = Nothing
        '
        'rbtDonnees_Ressources
        '
        Me.rbtDonnees_Ressources.AltKey = Nothing
        Me.rbtDonnees_Ressources.Code_Localisation = "_#1061"
        Me.rbtDonnees_Ressources.Code_Localisation_ToolTip = "_#0000"
        Me.rbtDonnees_Ressources.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtDonnees_Ressources.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtDonnees_Ressources.Image = My.Resources.Images.Box_Blue2_32
        Me.rbtDonnees_Ressources.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtDonnees_Ressources.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtDonnees_Ressources.PositionSectionMenu = 0
        Me.rbtDonnees_Ressources.SmallImage = CType(resources.GetObject("rbtDonnees_Ressources.SmallImage"), System.Drawing.Image)
        Me.rbtDonnees_Ressources.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtDonnees_Ressources.Tag = Nothing
        Me.rbtDonnees_Ressources.Text = "Ressources"
        Me.rbtDonnees_Ressources.ToolTip = Nothing
        Me.rbtDonnees_Ressources.ToolTipImage = Nothing
        Me.rbtDonnees_Ressources.ToolTipTitle = Nothing
        Me.rbtDonnees_Ressources.Value = Nothing
        '
        'rbtDonnees_UniteOeuvres
        '
        Me.rbtDonnees_UniteOeuvres.AltKey = Nothing
        Me.rbtDonnees_UniteOeuvres.Code_Localisation = "_#2291"
        Me.rbtDonnees_UniteOeuvres.Code_Localisation_ToolTip = "_#0000"
        Me.rbtDonnees_UniteOeuvres.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtDonnees_UniteOeuvres.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtDonnees_UniteOeuvres.Image = My.Resources.Images.Box_Grey32
        Me.rbtDonnees_UniteOeuvres.PositionSectionMenu = 0
        Me.rbtDonnees_UniteOeuvres.SmallImage = CType(resources.GetObject("rbtDonnees_UniteOeuvres.SmallImage"), System.Drawing.Image)
        Me.rbtDonnees_UniteOeuvres.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtDonnees_UniteOeuvres.Tag = Nothing
        Me.rbtDonnees_UniteOeuvres.Text = "Unités d'œuvre"
        Me.rbtDonnees_UniteOeuvres.ToolTip = Nothing
        Me.rbtDonnees_UniteOeuvres.ToolTipImage = Nothing
        Me.rbtDonnees_UniteOeuvres.ToolTipTitle = Nothing
        Me.rbtDonnees_UniteOeuvres.Value = Nothing
        '
        'rbtDonnees_Operations
        '
        Me.rbtDonnees_Operations.AltKey = Nothing
        Me.rbtDonnees_Operations.Code_Localisation = "_#1406"
        Me.rbtDonnees_Operations.Code_Localisation_ToolTip = "_#0000"
        Me.rbtDonnees_Operations.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtDonnees_Operations.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtDonnees_Operations.Image = My.Resources.Images.Box_Yellow32
        Me.rbtDonnees_Operations.PositionSectionMenu = 0
        Me.rbtDonnees_Operations.SmallImage = CType(resources.GetObject("rbtDonnees_Operations.SmallImage"), System.Drawing.Image)
        Me.rbtDonnees_Operations.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtDonnees_Operations.Tag = Nothing
        Me.rbtDonnees_Operations.Text = "Opérations"
        Me.rbtDonnees_Operations.ToolTip = Nothing
        Me.rbtDonnees_Operations.ToolTipImage = Nothing
        Me.rbtDonnees_Operations.ToolTipTitle = Nothing
        Me.rbtDonnees_Operations.Value = Nothing
        '
        'rbtDonnees_Compatible
        '
        Me.rbtDonnees_Compatible.AltKey = Nothing
        Me.rbtDonnees_Compatible.Code_Localisation = "_#2630"
        Me.rbtDonnees_Compatible.Code_Localisation_ToolTip = "_#0000"
        Me.rbtDonnees_Compatible.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtDonnees_Compatible.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtDonnees_Compatible.Image = My.Resources.Images.Box_Violet32
        Me.rbtDonnees_Compatible.PositionSectionMenu = 0
        Me.rbtDonnees_Compatible.SmallImage = CType(resources.GetObject("rbtDonnees_Compatible.SmallImage"), System.Drawing.Image)
        Me.rbtDonnees_Compatible.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtDonnees_Compatible.Tag = Nothing
        Me.rbtDonnees_Compatible.Text = "Opérations et machines"
        Me.rbtDonnees_Compatible.ToolTip = Nothing
        Me.rbtDonnees_Compatible.ToolTipImage = Nothing
        Me.rbtDonnees_Compatible.ToolTipTitle = Nothing
        Me.rbtDonnees_Compatible.Value = Nothing
        '
        'rbtDonnees_Technique
        '
        Me.rbtDonnees_Technique.AltKey = Nothing
        Me.rbtDonnees_Technique.Code_Localisation = "_#1062"
        Me.rbtDonnees_Technique.Code_Localisation_ToolTip = "_#0000"
        Me.rbtDonnees_Technique.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtDonnees_Technique.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtDonnees_Technique.Image = My.Resources.Images.Box_Orange32
        Me.rbtDonnees_Technique.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtDonnees_Technique.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtDonnees_Technique.PositionSectionMenu = 0
        Me.rbtDonnees_Technique.SmallImage = CType(resources.GetObject("rbtDonnees_Technique.SmallImage"), System.Drawing.Image)
        Me.rbtDonnees_Technique.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.rbtDonnees_Technique.Tag = Nothing
        Me.rbtDonnees_Technique.Text = "Eléments techniques"
        Me.rbtDonnees_Technique.ToolTip = Nothing
        Me.rbtDonnees_Technique.ToolTipImage = Nothing
        Me.rbtDonnees_Technique.ToolTipTitle = Nothing
        Me.rbtDonnees_Technique.Value = Nothing
        '
        'rbtDonnees_Transition
        '
        Me.rbtDonnees_Transition.AltKey = Nothing
        Me.rbtDonnees_Transition.Code_Localisation = "_#2287"
        Me.rbtDonnees_Transition.Code_Localisation_ToolTip = "_#0000"
        Me.rbtDonnees_Transition.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtDonnees_Transition.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtDonnees_Transition.Image = My.Resources.Images.temps_transition32
        Me.rbtDonnees_Transition.PositionSectionMenu = 0
        Me.rbtDonnees_Transition.SmallImage = CType(resources.GetObject("rbtDonnees_Transition.SmallImage"), System.Drawing.Image)
        Me.rbtDonnees_Transition.Style = System.Windows.Forms.RibbonButtonStyle.CheckButtonOnly
        Me.rbtDonnees_Transition.Tag = Nothing
        Me.rbtDonnees_Transition.Text = "Temps de Transition"
        Me.rbtDonnees_Transition.ToolTip = Nothing
        Me.rbtDonnees_Transition.ToolTipImage = Nothing
        Me.rbtDonnees_Transition.ToolTipTitle = Nothing
        Me.rbtDonnees_Transition.Value = Nothing
        '
        'rpl_Donnees_Entites
        '
        Me.rpl_Donnees_Entites.ButtonMoreVisible = False
        Me.rpl_Donnees_Entites.Code_Localisation = "_#1567"
        Me.rpl_Donnees_Entites.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Donnees_Entites.Items.Add(Me.rbtEntites_Entites)
        Me.rpl_Donnees_Entites.Tag = Nothing
        Me.rpl_Donnees_Entites.Text = "Entités"
        '
        'rbtEntites_Entites
        '
        Me.rbtEntites_Entites.AltKey = Nothing
        Me.rbtEntites_Entites.Code_Localisation = "_#1567"
        Me.rbtEntites_Entites.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEntites_Entites.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtEntites_Entites.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtEntites_Entites.Image = My.Resources.Images.Box_Green2_32
        Me.rbtEntites_Entites.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtEntites_Entites.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtEntites_Entites.PositionSectionMenu = 0
        Me.rbtEntites_Entites.SmallImage = CType(resources.GetObject("rbtEntites_Entites.SmallImage"), System.Drawing.Image)
        Me.rbtEntites_Entites.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.rbtEntites_Entites.Tag = Nothing
        Me.rbtEntites_Entites.Text = "Entités"
        Me.rbtEntites_Entites.ToolTip = Nothing
        Me.rbtEntites_Entites.ToolTipImage = Nothing
        Me.rbtEntites_Entites.ToolTipTitle = Nothing
        Me.rbtEntites_Entites.Value = Nothing
        '
        'rpl_Donnees_Outils
        '
        Me.rpl_Donnees_Outils.ButtonMoreVisible = False
        Me.rpl_Donnees_Outils.Code_Localisation = "_#2633"
        Me.rpl_Donnees_Outils.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Donnees_Outils.Items.Add(Me.rbtDonnees_Epuration)
        Me.rpl_Donnees_Outils.Tag = Nothing
        Me.rpl_Donnees_Outils.Text = "Outils"
        '
        'rbtDonnees_Epuration
        '
        Me.rbtDonnees_Epuration.AltKey = Nothing
        Me.rbtDonnees_Epuration.Code_Localisation = "_#2634"
        Me.rbtDonnees_Epuration.Code_Localisation_ToolTip = "_#0000"
        Me.rbtDonnees_Epuration.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtDonnees_Epuration.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtDonnees_Epuration.Image = My.Resources.Images.epurer32
        Me.rbtDonnees_Epuration.PositionSectionMenu = 0
        Me.rbtDonnees_Epuration.SmallImage = CType(resources.GetObject("rbtDonnees_Epuration.SmallImage"), System.Drawing.Image)
        Me.rbtDonnees_Epuration.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtDonnees_Epuration.Tag = Nothing
        Me.rbtDonnees_Epuration.Text = "Epuration"
        Me.rbtDonnees_Epuration.ToolTip = Nothing
        Me.rbtDonnees_Epuration.ToolTipImage = Nothing
        Me.rbtDonnees_Epuration.ToolTipTitle = Nothing
        Me.rbtDonnees_Epuration.Value = Nothing
        '
        'rpl_Calendrier
        '
        Me.rpl_Calendrier.ButtonMoreVisible = False
        Me.rpl_Calendrier.Code_Localisation = "_#0599"
        Me.rpl_Calendrier.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Calendrier.Items.Add(Me.rbtCalendriers_Calendrier_Generale)
        Me.rpl_Calendrier.Items.Add(Me.rbtCalendriers_Calendrier_Detail)
        Me.rpl_Calendrier.Items.Add(Me.RibbonSeparator1)
        Me.rpl_Calendrier.Items.Add(Me.rbtCalendriers_Jour_Type)
        Me.rpl_Calendrier.Items.Add(Me.rbtCalendriers_Semaines_Type)
        Me.rpl_Calendrier.Items.Add(Me.rbsDonness_JF)
        Me.rpl_Calendrier.Items.Add(Me.rbtCalendriers_JF)
        Me.rpl_Calendrier.Items.Add(Me.RibbonSeparator6)
        Me.rpl_Calendrier.Items.Add(Me.rbtCalendriers_Divers)
        Me.rpl_Calendrier.Tag = Nothing
        Me.rpl_Calendrier.Text = "Calendriers"
        '
        'rbtCalendriers_Calendrier_Generale
        '
        Me.rbtCalendriers_Calendrier_Generale.AltKey = Nothing
        Me.rbtCalendriers_Calendrier_Generale.Code_Localisation = "_#3185"
        Me.rbtCalendriers_Calendrier_Generale.Code_Localisation_ToolTip = "_#0000"
        Me.rbtCalendriers_Calendrier_Generale.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtCalendriers_Calendrier_Generale.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtCalendriers_Calendrier_Generale.Image = My.Resources.Images.calendrier_liste32
        Me.rbtCalendriers_Calendrier_Generale.PositionSectionMenu = 0
        Me.rbtCalendriers_Calendrier_Generale.SmallImage = CType(resources.GetObject("rbtCalendriers_Calendrier_Generale.SmallImage"), System.Drawing.Image)
        Me.rbtCalendriers_Calendrier_Generale.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtCalendriers_Calendrier_Generale.Tag = Nothing
        Me.rbtCalendriers_Calendrier_Generale.Text = "Calendriers vue générale"
        Me.rbtCalendriers_Calendrier_Generale.ToolTip = Nothing
        Me.rbtCalendriers_Calendrier_Generale.ToolTipImage = Nothing
        Me.rbtCalendriers_Calendrier_Generale.ToolTipTitle = Nothing
        Me.rbtCalendriers_Calendrier_Generale.Value = Nothing
        '
        'rbtCalendriers_Calendrier_Detail
        '
        Me.rbtCalendriers_Calendrier_Detail.AltKey = Nothing
        Me.rbtCalendriers_Calendrier_Detail.Code_Localisation = "_#3130"
        Me.rbtCalendriers_Calendrier_Detail.Code_Localisation_ToolTip = "_#0000"
        Me.rbtCalendriers_Calendrier_Detail.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtCalendriers_Calendrier_Detail.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtCalendriers_Calendrier_Detail.Image = My.Resources.Images.liste_calendriers32
        Me.rbtCalendriers_Calendrier_Detail.PositionSectionMenu = 0
        Me.rbtCalendriers_Calendrier_Detail.SmallImage = CType(resources.GetObject("rbtCalendriers_Calendrier_Detail.SmallImage"), System.Drawing.Image)
        Me.rbtCalendriers_Calendrier_Detail.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtCalendriers_Calendrier_Detail.Tag = Nothing
        Me.rbtCalendriers_Calendrier_Detail.Text = "Liste des calendriers"
        Me.rbtCalendriers_Calendrier_Detail.ToolTip = Nothing
        Me.rbtCalendriers_Calendrier_Detail.ToolTipImage = Nothing
        Me.rbtCalendriers_Calendrier_Detail.ToolTipTitle = Nothing
        Me.rbtCalendriers_Calendrier_Detail.Value = Nothing
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.AltKey = Nothing
        Me.RibbonSeparator1.Code_Localisation = "_#0000"
        Me.RibbonSeparator1.Code_Localisation_ToolTip = "_#0000"
        Me.RibbonSeparator1.Image = Nothing
        Me.RibbonSeparator1.PositionSectionMenu = 0
        Me.RibbonSeparator1.Tag = Nothing
        Me.RibbonSeparator1.Text = Nothing
        Me.RibbonSeparator1.ToolTip = Nothing
        Me.RibbonSeparator1.ToolTipImage = Nothing
        Me.RibbonSeparator1.ToolTipTitle = Nothing
        Me.RibbonSeparator1.Value = Nothing
        '
        'rbtCalendriers_Jour_Type
        '
        Me.rbtCalendriers_Jour_Type.AltKey = Nothing
        Me.rbtCalendriers_Jour_Type.Code_Localisation = "_#2631"
        Me.rbtCalendriers_Jour_Type.Code_Localisation_ToolTip = "_#0000"
        Me.rbtCalendriers_Jour_Type.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtCalendriers_Jour_Type.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtCalendriers_Jour_Type.Image = My.Resources.Images.cal_jour_type32
        Me.rbtCalendriers_Jour_Type.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtCalendriers_Jour_Type.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtCalendriers_Jour_Type.PositionSectionMenu = 0
        Me.rbtCalendriers_Jour_Type.SmallImage = CType(resources.GetObject("rbtCalendriers_Jour_Type.SmallImage"), System.Drawing.Image)
        Me.rbtCalendriers_Jour_Type.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtCalendriers_Jour_Type.Tag = Nothing
        Me.rbtCalendriers_Jour_Type.Text = "Jours types "
        Me.rbtCalendriers_Jour_Type.ToolTip = Nothing
        Me.rbtCalendriers_Jour_Type.ToolTipImage = Nothing
        Me.rbtCalendriers_Jour_Type.ToolTipTitle = Nothing
        Me.rbtCalendriers_Jour_Type.Value = Nothing
        '
        'rbtCalendriers_Semaines_Type
        '
        Me.rbtCalendriers_Semaines_Type.AltKey = Nothing
        Me.rbtCalendriers_Semaines_Type.Code_Localisation = "_#2632"
        Me.rbtCalendriers_Semaines_Type.Code_Localisation_ToolTip = "_#0000"
        Me.rbtCalendriers_Semaines_Type.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        size_rbtAffichage_Actualise.Height = 3
        size_rbtAffichage_Actualise.Width = 5
        Me.rbtCalendriers_Semaines_Type.DropDownArrowSize = size_rbtAffichage_Actualise
        Me.rbtCalendriers_Semaines_Type.Image = My.Resources.Images.cal_semaine_type32
        Me.rbtCalendriers_Semaines_Type.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtCalendriers_Semaines_Type.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.rbtCalendriers_Semaines_Type.PositionSectionMenu = 0
        Me.rbtCalendriers_Semaines_Type.SmallImage = CType(resources.GetObject("rbtCalendriers_Semaines_Type.SmallImage"), System.Drawing.Image)
        Me.rbtCalendriers_Semaines_Type.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtCalendriers_Semaines_Type.Tag = Nothing
        Me.rbtCalendriers_Semaines_Type.Text = "Semaines types"
        Me.rbtCalendriers_Semaines_Type.ToolTip = Nothing
        Me.rbtCalendriers_Semaines_Type.ToolTipImage = Nothing
        Me.rbtCalendriers_Semaines_Type.ToolTipTitle = Nothing
        Me.rbtCalendriers_Semaines_Type.Value = Nothing
        '
        'rbsDonness_JF
        '
        Me.rbsDonness_JF.AltKey = Nothing
        Me.rbsDonness_JF.Code_Localisation = "_#0000"
        Me.rbsDonness_JF.Code_Localisation_ToolTip = "_#0000"
        Me.rbsDonness_JF.Image = Nothing
        Me.rbsDonness_JF.PositionSectionMenu = 0
        Me.rbsDonness_JF.Tag = Nothing
        Me.rbsDonness_JF.Text = Nothing
        Me.rbsDonness_JF.ToolTip = Nothing
    End Sub

End Class
