Imports System.Runtime.InteropServices.Marshal
Imports System.Management
Imports DirectPlanning.WinLayer.ToolsCS
Imports DirectPlanning.Config
Imports DirectPlanning.Kernel
Imports DirectPlanning.Common

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))

        '
        'rbsDonness_JF
        '
        rbsDonness_JF.ToolTipImage = Nothing
        rbsDonness_JF.ToolTipTitle = Nothing
        rbsDonness_JF.Value = Nothing
        '
        'rbtCalendriers_JF
        '
        rbtCalendriers_JF.AltKey = Nothing
        rbtCalendriers_JF.Code_Localisation = "_#3018"
        rbtCalendriers_JF.Code_Localisation_ToolTip = "_#0000"
        rbtCalendriers_JF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        rbtCalendriers_JF.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtCalendriers_JF.Image = My.Resources.Images.calendrier_jour_ferie32
        rbtCalendriers_JF.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        rbtCalendriers_JF.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        rbtCalendriers_JF.PositionSectionMenu = 0
        rbtCalendriers_JF.SmallImage = CType(resources.GetObject("rbtCalendriers_JF.SmallImage"), System.Drawing.Image)
        rbtCalendriers_JF.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtCalendriers_JF.Tag = Nothing
        rbtCalendriers_JF.Text = "Gestion des jours fériés"
        rbtCalendriers_JF.ToolTip = Nothing
        rbtCalendriers_JF.ToolTipImage = Nothing
        rbtCalendriers_JF.ToolTipTitle = Nothing
        rbtCalendriers_JF.Value = Nothing
        '
        'RibbonSeparator6
        '
        RibbonSeparator6.AltKey = Nothing
        RibbonSeparator6.Code_Localisation = "_#0000"
        RibbonSeparator6.Code_Localisation_ToolTip = "_#0000"
        RibbonSeparator6.Image = Nothing
        RibbonSeparator6.PositionSectionMenu = 0
        RibbonSeparator6.Tag = Nothing
        RibbonSeparator6.Text = Nothing
        RibbonSeparator6.ToolTip = Nothing
        RibbonSeparator6.ToolTipImage = Nothing
        RibbonSeparator6.ToolTipTitle = Nothing
        RibbonSeparator6.Value = Nothing
        '
        'rbtCalendriers_Divers
        '
        rbtCalendriers_Divers.AltKey = Nothing
        rbtCalendriers_Divers.Code_Localisation = "_#2633"
        rbtCalendriers_Divers.Code_Localisation_ToolTip = "_#0000"
        rbtCalendriers_Divers.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        rbtCalendriers_Divers.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtCalendriers_Divers.DropDownItems.Add(rbtCalendriers_Lots)
        rbtCalendriers_Divers.DropDownItems.Add(rbtCalendriers_Sep)
        rbtCalendriers_Divers.DropDownItems.Add(rbtCalendrier_Echelle)
        rbtCalendriers_Divers.Image = My.Resources.Images.calendrier_outils32
        rbtCalendriers_Divers.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        rbtCalendriers_Divers.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        rbtCalendriers_Divers.PositionSectionMenu = 0
        rbtCalendriers_Divers.SmallImage = CType(resources.GetObject("rbtCalendriers_Divers.SmallImage"), System.Drawing.Image)
        rbtCalendriers_Divers.Style = System.Windows.Forms.RibbonButtonStyle.DropDownListItem
        rbtCalendriers_Divers.Tag = Nothing
        rbtCalendriers_Divers.Text = "Outils"
        rbtCalendriers_Divers.ToolTip = Nothing
        rbtCalendriers_Divers.ToolTipImage = Nothing
        rbtCalendriers_Divers.ToolTipTitle = Nothing
        rbtCalendriers_Divers.Value = Nothing
        '
        'rbtCalendriers_Lots
        '
        rbtCalendriers_Lots.AltKey = Nothing
        rbtCalendriers_Lots.Code_Localisation = "_#3149"
        rbtCalendriers_Lots.Code_Localisation_ToolTip = "_#0000"
        rbtCalendriers_Lots.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtCalendriers_Lots.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtCalendriers_Lots.Image = CType(resources.GetObject("rbtCalendriers_Lots.Image"), System.Drawing.Image)
        rbtCalendriers_Lots.PositionSectionMenu = 0
        rbtCalendriers_Lots.SmallImage = CType(resources.GetObject("rbtCalendriers_Lots.SmallImage"), System.Drawing.Image)
        rbtCalendriers_Lots.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtCalendriers_Lots.Tag = Nothing
        rbtCalendriers_Lots.Text = "Traitements par lot"
        rbtCalendriers_Lots.ToolTip = Nothing
        rbtCalendriers_Lots.ToolTipImage = Nothing
        rbtCalendriers_Lots.ToolTipTitle = Nothing
        rbtCalendriers_Lots.Value = Nothing
        '
        'rbtCalendriers_Sep
        '
        rbtCalendriers_Sep.AltKey = Nothing
        rbtCalendriers_Sep.Code_Localisation = "_#0000"
        rbtCalendriers_Sep.Code_Localisation_ToolTip = "_#0000"
        rbtCalendriers_Sep.Image = Nothing
        rbtCalendriers_Sep.PositionSectionMenu = 0
        rbtCalendriers_Sep.Tag = Nothing
        rbtCalendriers_Sep.Text = Nothing
        rbtCalendriers_Sep.ToolTip = Nothing
        rbtCalendriers_Sep.ToolTipImage = Nothing
        rbtCalendriers_Sep.ToolTipTitle = Nothing
        rbtCalendriers_Sep.Value = Nothing
        '
        'rbtCalendrier_Echelle
        '
        rbtCalendrier_Echelle.AltKey = Nothing
        rbtCalendrier_Echelle.Code_Localisation = "_#3148"
        rbtCalendrier_Echelle.Code_Localisation_ToolTip = "_#0000"
        rbtCalendrier_Echelle.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtCalendrier_Echelle.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtCalendrier_Echelle.Image = CType(resources.GetObject("rbtCalendrier_Echelle.Image"), System.Drawing.Image)
        rbtCalendrier_Echelle.PositionSectionMenu = 0
        rbtCalendrier_Echelle.SmallImage = CType(resources.GetObject("rbtCalendrier_Echelle.SmallImage"), System.Drawing.Image)
        rbtCalendrier_Echelle.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtCalendrier_Echelle.Tag = Nothing
        rbtCalendrier_Echelle.Text = "Vue du calendrier définissant l'échelle des temps condensée"
        rbtCalendrier_Echelle.ToolTip = Nothing
        rbtCalendrier_Echelle.ToolTipImage = Nothing
        rbtCalendrier_Echelle.ToolTipTitle = Nothing
        rbtCalendrier_Echelle.Value = Nothing
        '
        'rtb_Configuration
        '
        rtb_Configuration.Code_Localisation = "_#2469"
        rtb_Configuration.Code_Localisation_ToolTip = "_#0000"
        rtb_Configuration.Panels.Add(rpl_Configuration_Administration)
        rtb_Configuration.Panels.Add(rpl_Condiguration_Donnees)
        rtb_Configuration.Panels.Add(rpl_Configuration_Affichage)
        rtb_Configuration.Tag = Nothing
        rtb_Configuration.Text = "Configuration"
        rtb_Configuration.ToolTipText = Nothing
        '
        'rpl_Configuration_Administration
        '
        rpl_Configuration_Administration.ButtonMoreVisible = False
        rpl_Configuration_Administration.Code_Localisation = "_#2635"
        rpl_Configuration_Administration.Code_Localisation_ToolTip = "_#0000"
        rpl_Configuration_Administration.Items.Add(rbtConfiguration_Utilisateurs)
        rpl_Configuration_Administration.Tag = Nothing
        rpl_Configuration_Administration.Text = " Accès"
        '
        'rbtConfiguration_Utilisateurs
        '
        rbtConfiguration_Utilisateurs.AltKey = Nothing
        rbtConfiguration_Utilisateurs.Code_Localisation = "_#2294"
        rbtConfiguration_Utilisateurs.Code_Localisation_ToolTip = "_#0000"
        rbtConfiguration_Utilisateurs.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        rbtConfiguration_Utilisateurs.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtConfiguration_Utilisateurs.Image = My.Resources.Images.User32
        rbtConfiguration_Utilisateurs.PositionSectionMenu = 0
        rbtConfiguration_Utilisateurs.SmallImage = CType(resources.GetObject("rbtConfiguration_Utilisateurs.SmallImage"), System.Drawing.Image)
        rbtConfiguration_Utilisateurs.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtConfiguration_Utilisateurs.Tag = Nothing
        rbtConfiguration_Utilisateurs.Text = "Utilisateurs"
        rbtConfiguration_Utilisateurs.ToolTip = Nothing
        rbtConfiguration_Utilisateurs.ToolTipImage = Nothing
        rbtConfiguration_Utilisateurs.ToolTipTitle = Nothing
        rbtConfiguration_Utilisateurs.Value = Nothing
        '
        'rpl_Condiguration_Donnees
        '
        rpl_Condiguration_Donnees.ButtonMoreVisible = False
        rpl_Condiguration_Donnees.Code_Localisation = "_#2636"
        rpl_Condiguration_Donnees.Code_Localisation_ToolTip = "_#0000"
        rpl_Condiguration_Donnees.Items.Add(rbtConfiguration_Generale)
        rpl_Condiguration_Donnees.Items.Add(rbtConfiguration_Technique)
        rpl_Condiguration_Donnees.Items.Add(rbtConfiguration_Entites)
        rpl_Condiguration_Donnees.Tag = Nothing
        rpl_Condiguration_Donnees.Text = "Configuration des données"
        '
        'rbtConfiguration_Generale
        '
        rbtConfiguration_Generale.AltKey = Nothing
        rbtConfiguration_Generale.Code_Localisation = "_#1547"
        rbtConfiguration_Generale.Code_Localisation_ToolTip = "_#0000"
        rbtConfiguration_Generale.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        rbtConfiguration_Generale.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtConfiguration_Generale.Image = My.Resources.Images.configure32
        rbtConfiguration_Generale.PositionSectionMenu = 0
        rbtConfiguration_Generale.SmallImage = CType(resources.GetObject("rbtConfiguration_Generale.SmallImage"), System.Drawing.Image)
        rbtConfiguration_Generale.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtConfiguration_Generale.Tag = Nothing
        rbtConfiguration_Generale.Text = "Configuration Générale"
        rbtConfiguration_Generale.ToolTip = Nothing
        rbtConfiguration_Generale.ToolTipImage = Nothing
        rbtConfiguration_Generale.ToolTipTitle = Nothing
        rbtConfiguration_Generale.Value = Nothing
        '
        'rbtConfiguration_Technique
        '
        rbtConfiguration_Technique.AltKey = Nothing
        rbtConfiguration_Technique.Code_Localisation = "_#1062"
        rbtConfiguration_Technique.Code_Localisation_ToolTip = "_#0000"
        rbtConfiguration_Technique.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        rbtConfiguration_Technique.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtConfiguration_Technique.Image = My.Resources.Images.Configure_Box_Orange32
        rbtConfiguration_Technique.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        rbtConfiguration_Technique.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        rbtConfiguration_Technique.PositionSectionMenu = 0
        rbtConfiguration_Technique.SmallImage = CType(resources.GetObject("rbtConfiguration_Technique.SmallImage"), System.Drawing.Image)
        rbtConfiguration_Technique.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtConfiguration_Technique.Tag = Nothing
        rbtConfiguration_Technique.Text = "Eléments techniques"
        rbtConfiguration_Technique.ToolTip = Nothing
        rbtConfiguration_Technique.ToolTipImage = Nothing
        rbtConfiguration_Technique.ToolTipTitle = Nothing
        rbtConfiguration_Technique.Value = Nothing
        '
        'rbtConfiguration_Entites
        '
        rbtConfiguration_Entites.AltKey = Nothing
        rbtConfiguration_Entites.Code_Localisation = "_#1567"
        rbtConfiguration_Entites.Code_Localisation_ToolTip = "_#0000"
        rbtConfiguration_Entites.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        rbtConfiguration_Entites.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtConfiguration_Entites.Image = My.Resources.Images.configure_Box_Green2_32
        rbtConfiguration_Entites.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        rbtConfiguration_Entites.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        rbtConfiguration_Entites.PositionSectionMenu = 0
        rbtConfiguration_Entites.SmallImage = CType(resources.GetObject("rbtConfiguration_Entites.SmallImage"), System.Drawing.Image)
        rbtConfiguration_Entites.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtConfiguration_Entites.Tag = Nothing
        rbtConfiguration_Entites.Text = "Entités"
        rbtConfiguration_Entites.ToolTip = Nothing
        rbtConfiguration_Entites.ToolTipImage = Nothing
        rbtConfiguration_Entites.ToolTipTitle = Nothing
        rbtConfiguration_Entites.Value = Nothing
        '
        'rpl_Configuration_Affichage
        '
        rpl_Configuration_Affichage.ButtonMoreVisible = False
        rpl_Configuration_Affichage.Code_Localisation = "_#2637"
        rpl_Configuration_Affichage.Code_Localisation_ToolTip = "_#0000"
        rpl_Configuration_Affichage.Items.Add(rbtConfiguration_Affichage)
        rpl_Configuration_Affichage.Items.Add(rbtConfiguration_Listes)
        rpl_Configuration_Affichage.Tag = Nothing
        rpl_Configuration_Affichage.Text = "Configuration des affichages"
        '
        'rbtConfiguration_Affichage
        '
        rbtConfiguration_Affichage.AltKey = Nothing
        rbtConfiguration_Affichage.Code_Localisation = "_#2638"
        rbtConfiguration_Affichage.Code_Localisation_ToolTip = "_#0000"
        rbtConfiguration_Affichage.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        rbtConfiguration_Affichage.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtConfiguration_Affichage.Image = My.Resources.Images.mode_affichage32
        rbtConfiguration_Affichage.PositionSectionMenu = 0
        rbtConfiguration_Affichage.SmallImage = CType(resources.GetObject("rbtConfiguration_Affichage.SmallImage"), System.Drawing.Image)
        rbtConfiguration_Affichage.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtConfiguration_Affichage.Tag = Nothing
        rbtConfiguration_Affichage.Text = "Modes d'affichage"
        rbtConfiguration_Affichage.ToolTip = Nothing
        rbtConfiguration_Affichage.ToolTipImage = Nothing
        rbtConfiguration_Affichage.ToolTipTitle = Nothing
        rbtConfiguration_Affichage.Value = Nothing
        '
        'rbtConfiguration_Listes
        '
        rbtConfiguration_Listes.AltKey = Nothing
        rbtConfiguration_Listes.Code_Localisation = "_#2639"
        rbtConfiguration_Listes.Code_Localisation_ToolTip = "_#0000"
        rbtConfiguration_Listes.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        rbtConfiguration_Listes.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtConfiguration_Listes.Image = My.Resources.Images.liste32
        rbtConfiguration_Listes.PositionSectionMenu = 0
        rbtConfiguration_Listes.SmallImage = CType(resources.GetObject("rbtConfiguration_Listes.SmallImage"), System.Drawing.Image)
        rbtConfiguration_Listes.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtConfiguration_Listes.Tag = Nothing
        rbtConfiguration_Listes.Text = "Listes paramétrables"
        rbtConfiguration_Listes.ToolTip = Nothing
        rbtConfiguration_Listes.ToolTipImage = Nothing
        rbtConfiguration_Listes.ToolTipTitle = Nothing
        rbtConfiguration_Listes.Value = Nothing
        '
        'ribMain
        '
        ribMain.BorderMode = System.Windows.Forms.RibbonWindowMode.NonClientAreaCustomDrawn
        ribMain.DisplayHelpButton = True
        ribMain.DisplayHideButton = True
        ribMain.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        ribMain.HelpImage = My.Resources.Images.Help16
        ribMain.HelpImageBound = New System.Drawing.Rectangle(1180, 27, 16, 16)
        ribMain.Location = New System.Drawing.Point(0, 0)
        ribMain.Minimized = False
        ribMain.Name = "ribMain"
        ribMain.OrbCustomRenderer = True
        '
        '
        '
        ribMain.OrbDropDown.BorderRoundness = 8
        ribMain.OrbDropDown.Location = New System.Drawing.Point(0, 0)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Enregistrer)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Enregistrer_Sous)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Basculer)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Importer)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Actualiser)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Signaler)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Ouvrir)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Recents)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Nouveau)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Raccourci)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Fermer)
        ribMain.OrbDropDown.MenuItems.Add(RibbonSeparator3)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Impression_Configuration)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Impression_Apercu)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Imprimer)
        ribMain.OrbDropDown.MenuItems.Add(RibbonSeparator4)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Proprietes_Planning)
        ribMain.OrbDropDown.MenuItems.Add(RibbonSeparator5)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Options)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Documentation)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Administrer)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Aide)
        ribMain.OrbDropDown.MenuItems.Add(rbtMenu_Quitter)
        ribMain.OrbDropDown.Name = ""
        ribMain.OrbDropDown.Size = New System.Drawing.Size(260, 641)
        ribMain.OrbDropDown.TabIndex = 0
        ribMain.OrbDropDown.Visible = False
        ribMain.OrbImage = Nothing
        ribMain.OrbText = "Fichier"
        '
        '
        '
        ribMain.QuickAcessToolbar.AltKey = Nothing
        ribMain.QuickAcessToolbar.Code_Localisation = "_#0000"
        ribMain.QuickAcessToolbar.Code_Localisation_ToolTip = "_#0000"
        ribMain.QuickAcessToolbar.DropDownButtonVisible = False
        ribMain.QuickAcessToolbar.Image = Nothing
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Ouvrir)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Recent)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Importer)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Rafraichir)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Signaler)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Sauver)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Annuler)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Retablir)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Apercu)
        ribMain.QuickAcessToolbar.Items.Add(rbtQuick_Impression)
        ribMain.QuickAcessToolbar.PositionSectionMenu = 0
        ribMain.QuickAcessToolbar.Tag = Nothing
        ribMain.QuickAcessToolbar.Text = Nothing
        ribMain.QuickAcessToolbar.ToolTip = Nothing
        ribMain.QuickAcessToolbar.ToolTipImage = Nothing
        ribMain.QuickAcessToolbar.ToolTipTitle = Nothing
        ribMain.QuickAcessToolbar.Value = Nothing
        ribMain.Size = New System.Drawing.Size(1204, 143)
        ribMain.StyleOrb = System.Windows.Forms.eStyleOrb.Circle
        ribMain.TabIndex = 5
        ribMain.Tabs.Add(rtb_Accueil)
        ribMain.Tabs.Add(rtb_Edition)
        ribMain.Tabs.Add(rtb_Affichage)
        ribMain.Tabs.Add(rtb_Planification)
        ribMain.Tabs.Add(rtb_Statut)
        ribMain.Tabs.Add(rtb_Donnees)
        ribMain.Tabs.Add(rtb_Calendrier)
        ribMain.Tabs.Add(rtb_Configuration)
        ribMain.Tabs.Add(rbtAPropos)
        ribMain.TabSpacing = 6
        ribMain.Text = "Menu Général"
        '
        'rbtMenu_Enregistrer
        '
        rbtMenu_Enregistrer.AltKey = Nothing
        rbtMenu_Enregistrer.Code_Localisation = "_#1081"
        rbtMenu_Enregistrer.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Enregistrer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Enregistrer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Enregistrer.Image = My.Resources.Images.fichier_enregistrer16
        rbtMenu_Enregistrer.PositionSectionMenu = 0
        rbtMenu_Enregistrer.SmallImage = My.Resources.Images.fichier_enregistrer16
        rbtMenu_Enregistrer.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Enregistrer.Tag = Nothing
        rbtMenu_Enregistrer.Text = "Enregistrer"
        rbtMenu_Enregistrer.ToolTip = Nothing
        rbtMenu_Enregistrer.ToolTipImage = Nothing
        rbtMenu_Enregistrer.ToolTipTitle = Nothing
        rbtMenu_Enregistrer.Value = Nothing
        '
        'rbtMenu_Enregistrer_Sous
        '
        rbtMenu_Enregistrer_Sous.AltKey = Nothing
        rbtMenu_Enregistrer_Sous.Code_Localisation = "_#1956"
        rbtMenu_Enregistrer_Sous.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Enregistrer_Sous.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Enregistrer_Sous.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Enregistrer_Sous.Image = CType(resources.GetObject("rbtMenu_Enregistrer_Sous.Image"), System.Drawing.Image)
        rbtMenu_Enregistrer_Sous.PositionSectionMenu = 0
        rbtMenu_Enregistrer_Sous.SmallImage = CType(resources.GetObject("rbtMenu_Enregistrer_Sous.SmallImage"), System.Drawing.Image)
        rbtMenu_Enregistrer_Sous.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Enregistrer_Sous.Tag = Nothing
        rbtMenu_Enregistrer_Sous.Text = "Enregistrer sous"
        rbtMenu_Enregistrer_Sous.ToolTip = Nothing
        rbtMenu_Enregistrer_Sous.ToolTipImage = Nothing
        rbtMenu_Enregistrer_Sous.ToolTipTitle = Nothing
        rbtMenu_Enregistrer_Sous.Value = Nothing
        '
        'rbtMenu_Basculer
        '
        rbtMenu_Basculer.AltKey = Nothing
        rbtMenu_Basculer.Code_Localisation = "_#2640"
        rbtMenu_Basculer.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Basculer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Basculer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Basculer.Image = CType(resources.GetObject("rbtMenu_Basculer.Image"), System.Drawing.Image)
        rbtMenu_Basculer.PositionSectionMenu = 0
        rbtMenu_Basculer.SmallImage = CType(resources.GetObject("rbtMenu_Basculer.SmallImage"), System.Drawing.Image)
        rbtMenu_Basculer.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Basculer.Tag = Nothing
        rbtMenu_Basculer.Text = "Basculer en consultation"
        rbtMenu_Basculer.ToolTip = Nothing
        rbtMenu_Basculer.ToolTipImage = Nothing
        rbtMenu_Basculer.ToolTipTitle = Nothing
        rbtMenu_Basculer.Value = Nothing
        '
        'rbtMenu_Importer
        '
        rbtMenu_Importer.AltKey = Nothing
        rbtMenu_Importer.Code_Localisation = "_#2641"
        rbtMenu_Importer.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Importer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Importer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Importer.Image = My.Resources.Images.fichier_importer16
        rbtMenu_Importer.PositionSectionMenu = 0
        rbtMenu_Importer.SmallImage = My.Resources.Images.fichier_importer16
        rbtMenu_Importer.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Importer.Tag = Nothing
        rbtMenu_Importer.Text = "Importer de nouveaux éléments"
        rbtMenu_Importer.ToolTip = Nothing
        rbtMenu_Importer.ToolTipImage = Nothing
        rbtMenu_Importer.ToolTipTitle = Nothing
        rbtMenu_Importer.Value = Nothing
        '
        'rbtMenu_Actualiser
        '
        rbtMenu_Actualiser.AltKey = Nothing
        rbtMenu_Actualiser.Code_Localisation = "_#2076"
        rbtMenu_Actualiser.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Actualiser.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Actualiser.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Actualiser.Image = My.Resources.Images.fichier_actualiser16
        rbtMenu_Actualiser.PositionSectionMenu = 0
        rbtMenu_Actualiser.SmallImage = My.Resources.Images.fichier_actualiser16
        rbtMenu_Actualiser.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Actualiser.Tag = Nothing
        rbtMenu_Actualiser.Text = "Actualiser"
        rbtMenu_Actualiser.ToolTip = Nothing
        rbtMenu_Actualiser.ToolTipImage = Nothing
        rbtMenu_Actualiser.ToolTipTitle = Nothing
        rbtMenu_Actualiser.Value = Nothing
        '
        'rbtMenu_Signaler
        '
        rbtMenu_Signaler.AltKey = Nothing
        rbtMenu_Signaler.Code_Localisation = "_#2642"
        rbtMenu_Signaler.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Signaler.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Signaler.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Signaler.Image = My.Resources.Images.fichier_signaler16
        rbtMenu_Signaler.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        rbtMenu_Signaler.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        rbtMenu_Signaler.PositionSectionMenu = 0
        rbtMenu_Signaler.SmallImage = My.Resources.Images.fichier_signaler16
        rbtMenu_Signaler.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Signaler.Tag = Nothing
        rbtMenu_Signaler.Text = "Signaler les modifications"
        rbtMenu_Signaler.ToolTip = Nothing
        rbtMenu_Signaler.ToolTipImage = Nothing
        rbtMenu_Signaler.ToolTipTitle = Nothing
        rbtMenu_Signaler.Value = Nothing
        '
        'rbtMenu_Ouvrir
        '
        rbtMenu_Ouvrir.AltKey = Nothing
        rbtMenu_Ouvrir.Code_Localisation = "_#2064"
        rbtMenu_Ouvrir.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Ouvrir.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Ouvrir.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Ouvrir.Image = My.Resources.Images.fichier_ouvrir16
        rbtMenu_Ouvrir.PositionSectionMenu = 0
        rbtMenu_Ouvrir.SmallImage = My.Resources.Images.fichier_ouvrir16
        rbtMenu_Ouvrir.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Ouvrir.Tag = Nothing
        rbtMenu_Ouvrir.Text = "Ouvrir"
        rbtMenu_Ouvrir.ToolTip = Nothing
        rbtMenu_Ouvrir.ToolTipImage = Nothing
        rbtMenu_Ouvrir.ToolTipTitle = Nothing
        rbtMenu_Ouvrir.Value = Nothing
        '
        'rbtMenu_Recents
        '
        rbtMenu_Recents.AltKey = Nothing
        rbtMenu_Recents.Code_Localisation = "_#2643"
        rbtMenu_Recents.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Recents.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Recents.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Recents.Image = My.Resources.Images.fichier_ouvrir_recent16
        rbtMenu_Recents.PositionSectionMenu = 0
        rbtMenu_Recents.SmallImage = My.Resources.Images.fichier_ouvrir_recent16
        rbtMenu_Recents.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Recents.Tag = Nothing
        rbtMenu_Recents.Text = "Récents"
        rbtMenu_Recents.ToolTip = Nothing
        rbtMenu_Recents.ToolTipImage = Nothing
        rbtMenu_Recents.ToolTipTitle = Nothing
        rbtMenu_Recents.Value = Nothing
        '
        'rbtMenu_Nouveau
        '
        rbtMenu_Nouveau.AltKey = Nothing
        rbtMenu_Nouveau.Code_Localisation = "_#0606"
        rbtMenu_Nouveau.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Nouveau.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Nouveau.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Nouveau.Image = My.Resources.Images.fichier_nouveau16
        rbtMenu_Nouveau.PositionSectionMenu = 0
        rbtMenu_Nouveau.SmallImage = My.Resources.Images.fichier_nouveau16
        rbtMenu_Nouveau.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Nouveau.Tag = Nothing
        rbtMenu_Nouveau.Text = "Nouveau"
        rbtMenu_Nouveau.ToolTip = Nothing
        rbtMenu_Nouveau.ToolTipImage = Nothing
        rbtMenu_Nouveau.ToolTipTitle = Nothing
        rbtMenu_Nouveau.Value = Nothing
        '
        'rbtMenu_Raccourci
        '
        rbtMenu_Raccourci.AltKey = Nothing
        rbtMenu_Raccourci.Code_Localisation = "_#2644"
        rbtMenu_Raccourci.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Raccourci.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Raccourci.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Raccourci.Image = CType(resources.GetObject("rbtMenu_Raccourci.Image"), System.Drawing.Image)
        rbtMenu_Raccourci.PositionSectionMenu = 0
        rbtMenu_Raccourci.SmallImage = CType(resources.GetObject("rbtMenu_Raccourci.SmallImage"), System.Drawing.Image)
        rbtMenu_Raccourci.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Raccourci.Tag = Nothing
        rbtMenu_Raccourci.Text = "Créer un raccourci vers ce planning"
        rbtMenu_Raccourci.ToolTip = Nothing
        rbtMenu_Raccourci.ToolTipImage = Nothing
        rbtMenu_Raccourci.ToolTipTitle = Nothing
        rbtMenu_Raccourci.Value = Nothing
        '
        'rbtMenu_Fermer
        '
        rbtMenu_Fermer.AltKey = Nothing
        rbtMenu_Fermer.Code_Localisation = "_#0684"
        rbtMenu_Fermer.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Fermer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Fermer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Fermer.Image = CType(resources.GetObject("rbtMenu_Fermer.Image"), System.Drawing.Image)
        rbtMenu_Fermer.PositionSectionMenu = 0
        rbtMenu_Fermer.SmallImage = CType(resources.GetObject("rbtMenu_Fermer.SmallImage"), System.Drawing.Image)
        rbtMenu_Fermer.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Fermer.Tag = Nothing
        rbtMenu_Fermer.Text = "Fermer"
        rbtMenu_Fermer.ToolTip = Nothing
        rbtMenu_Fermer.ToolTipImage = Nothing
        rbtMenu_Fermer.ToolTipTitle = Nothing
        rbtMenu_Fermer.Value = Nothing
        '
        'RibbonSeparator3
        '
        RibbonSeparator3.AltKey = Nothing
        RibbonSeparator3.Code_Localisation = "_#0000"
        RibbonSeparator3.Code_Localisation_ToolTip = "_#0000"
        RibbonSeparator3.Image = Nothing
        RibbonSeparator3.PositionSectionMenu = 0
        RibbonSeparator3.Tag = Nothing
        RibbonSeparator3.Text = Nothing
        RibbonSeparator3.ToolTip = Nothing
        RibbonSeparator3.ToolTipImage = Nothing
        RibbonSeparator3.ToolTipTitle = Nothing
        RibbonSeparator3.Value = Nothing
        '
        'rbtMenu_Impression_Configuration
        '
        rbtMenu_Impression_Configuration.AltKey = Nothing
        rbtMenu_Impression_Configuration.Code_Localisation = "_#0654"
        rbtMenu_Impression_Configuration.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Impression_Configuration.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Impression_Configuration.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Impression_Configuration.Image = My.Resources.Images.fichier_configurer_impression16
        rbtMenu_Impression_Configuration.PositionSectionMenu = 0
        rbtMenu_Impression_Configuration.SmallImage = My.Resources.Images.fichier_configurer_impression16
        rbtMenu_Impression_Configuration.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Impression_Configuration.Tag = Nothing
        rbtMenu_Impression_Configuration.Text = "Configuration de l'impression"
        rbtMenu_Impression_Configuration.ToolTip = Nothing
        rbtMenu_Impression_Configuration.ToolTipImage = Nothing
        rbtMenu_Impression_Configuration.ToolTipTitle = Nothing
        rbtMenu_Impression_Configuration.Value = Nothing
        '
        'rbtMenu_Impression_Apercu
        '
        rbtMenu_Impression_Apercu.AltKey = Nothing
        rbtMenu_Impression_Apercu.Code_Localisation = "_#0286"
        rbtMenu_Impression_Apercu.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Impression_Apercu.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Impression_Apercu.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Impression_Apercu.Image = My.Resources.Images.fichier_apercu16
        rbtMenu_Impression_Apercu.PositionSectionMenu = 0
        rbtMenu_Impression_Apercu.SmallImage = My.Resources.Images.fichier_apercu16
        rbtMenu_Impression_Apercu.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Impression_Apercu.Tag = Nothing
        rbtMenu_Impression_Apercu.Text = "Aperçu avant impression"
        rbtMenu_Impression_Apercu.ToolTip = Nothing
        rbtMenu_Impression_Apercu.ToolTipImage = Nothing
        rbtMenu_Impression_Apercu.ToolTipTitle = Nothing
        rbtMenu_Impression_Apercu.Value = Nothing
        '
        'rbtMenu_Imprimer
        '
        rbtMenu_Imprimer.AltKey = Nothing
        rbtMenu_Imprimer.Code_Localisation = "_#0691"
        rbtMenu_Imprimer.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Imprimer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Imprimer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Imprimer.Image = My.Resources.Images.fichier_imprimer16
        rbtMenu_Imprimer.PositionSectionMenu = 0
        rbtMenu_Imprimer.SmallImage = My.Resources.Images.fichier_imprimer16
        rbtMenu_Imprimer.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Imprimer.Tag = Nothing
        rbtMenu_Imprimer.Text = "Imprimer"
        rbtMenu_Imprimer.ToolTip = Nothing
        rbtMenu_Imprimer.ToolTipImage = Nothing
        rbtMenu_Imprimer.ToolTipTitle = Nothing
        rbtMenu_Imprimer.Value = Nothing
        '
        'RibbonSeparator4
        '
        RibbonSeparator4.AltKey = Nothing
        RibbonSeparator4.Code_Localisation = "_#0000"
        RibbonSeparator4.Code_Localisation_ToolTip = "_#0000"
        RibbonSeparator4.Image = Nothing
        RibbonSeparator4.PositionSectionMenu = 0
        RibbonSeparator4.Tag = Nothing
        RibbonSeparator4.Text = Nothing
        RibbonSeparator4.ToolTip = Nothing
        RibbonSeparator4.ToolTipImage = Nothing
        RibbonSeparator4.ToolTipTitle = Nothing
        RibbonSeparator4.Value = Nothing
        '
        'rbtMenu_Proprietes_Planning
        '
        rbtMenu_Proprietes_Planning.AltKey = Nothing
        rbtMenu_Proprietes_Planning.Code_Localisation = "_#2097"
        rbtMenu_Proprietes_Planning.Code_Localisation_ToolTip = "_#0000"
        rbtMenu_Proprietes_Planning.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        rbtMenu_Proprietes_Planning.DropDownArrowSize = New System.Drawing.Size(5, 3)
        rbtMenu_Proprietes_Planning.Image = My.Resources.Images.Information16
        rbtMenu_Proprietes_Planning.PositionSectionMenu = 0
        rbtMenu_Proprietes_Planning.SmallImage = My.Resources.Images.Information16
        rbtMenu_Proprietes_Planning.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        rbtMenu_Proprietes_Planning.Tag = Nothing
        rbtMenu_Proprietes_Planning.Text = "Propriétés du planning"
        rbtMenu_Proprietes_Planning.ToolTip = Nothing
        rbtMenu_Proprietes_Planning.ToolTipImage = Nothing
        rbtMenu_Proprietes_Planning.ToolTipTitle = Nothing
        rbtMenu_Proprietes_Planning.Value = Nothing
        '
        'RibbonSeparator5
        '
        RibbonSeparator5.AltKey = Nothing
        RibbonSeparator5.Code_Localisation = "_#0000"
        RibbonSeparator5.Code_Localisation_ToolTip = "_#0000"
        RibbonSeparator5.Image = Nothing
        RibbonSeparator5.PositionSectionMenu = 0
        RibbonSeparator5.Tag = Nothing
        RibbonSeparator5.Text = Nothing
        RibbonSeparator5.ToolTip = Nothing
        RibbonSeparator5.ToolTipImage = Nothing

    End Sub

End Class
