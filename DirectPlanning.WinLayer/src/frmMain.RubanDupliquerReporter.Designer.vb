Partial Class frmMain
    Inherits System.Windows.Forms.RibbonForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        '
        'rbtEdition_Etendre_Selection_Entite_5
        '
        Me.rbtEdition_Etendre_Selection_Entite_5.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_5.Code_Localisation = "_#2591"
        Me.rbtEdition_Etendre_Selection_Entite_5.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Etendre_Selection_Entite_5.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_5.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_5.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_5.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_5.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_5.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_5.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_5.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_5.Text = "Aux tâches ayant la même entité 5"
        Me.rbtEdition_Etendre_Selection_Entite_5.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_5.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_5.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_5.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_6
        '
        Me.rbtEdition_Etendre_Selection_Entite_6.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_6.Code_Localisation = "_#2592"
        Me.rbtEdition_Etendre_Selection_Entite_6.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_6.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Etendre_Selection_Entite_6.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_6.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_6.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_6.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_6.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_6.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_6.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_6.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_6.Text = "Aux tâches ayant la même entité 6"
        Me.rbtEdition_Etendre_Selection_Entite_6.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_6.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_6.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_6.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_7
        '
        Me.rbtEdition_Etendre_Selection_Entite_7.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_7.Code_Localisation = "_#2593"
        Me.rbtEdition_Etendre_Selection_Entite_7.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_7.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Etendre_Selection_Entite_7.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_7.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_7.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_7.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_7.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_7.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_7.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_7.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_7.Text = "Aux tâches ayant la même entité 7"
        Me.rbtEdition_Etendre_Selection_Entite_7.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_7.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_7.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_7.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_8
        '
        Me.rbtEdition_Etendre_Selection_Entite_8.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_8.Code_Localisation = "_#2594"
        Me.rbtEdition_Etendre_Selection_Entite_8.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_8.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Etendre_Selection_Entite_8.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_8.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_8.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_8.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_8.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_8.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_8.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_8.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_8.Text = "Aux tâches ayant la même entité 8"
        Me.rbtEdition_Etendre_Selection_Entite_8.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_8.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_8.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_8.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_9
        '
        Me.rbtEdition_Etendre_Selection_Entite_9.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_9.Code_Localisation = "_#2595"
        Me.rbtEdition_Etendre_Selection_Entite_9.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_9.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Etendre_Selection_Entite_9.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_9.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_9.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_9.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_9.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_9.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_9.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_9.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_9.Text = "Aux tâches ayant la même entité 9"
        Me.rbtEdition_Etendre_Selection_Entite_9.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_9.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_9.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_9.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Entite_10
        '
        Me.rbtEdition_Etendre_Selection_Entite_10.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_10.Code_Localisation = "_#2596"
        Me.rbtEdition_Etendre_Selection_Entite_10.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Entite_10.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Etendre_Selection_Entite_10.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Entite_10.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_10.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_10.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Entite_10.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Entite_10.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Entite_10.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Entite_10.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_10.Text = "Aux tâches ayant la même entité 10"
        Me.rbtEdition_Etendre_Selection_Entite_10.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_10.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_10.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Entite_10.Value = Nothing
        '
        'rbtEdition_Etendre_Selection_Ressource_Apres
        '
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.AltKey = Nothing
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.Code_Localisation = "_#2597"
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.Image = CType(resources.GetObject("rbtEdition_Etendre_Selection_Ressource_Apres.Image"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.PositionSectionMenu = 0
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.SmallImage = CType(resources.GetObject("rbtEdition_Etendre_Selection_Ressource_Apres.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.Tag = Nothing
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.Text = "Aux tâches sur la même machine après la tâche sélectionnée"
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.ToolTip = Nothing
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.ToolTipImage = Nothing
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.ToolTipTitle = Nothing
        Me.rbtEdition_Etendre_Selection_Ressource_Apres.Value = Nothing
        '
        'rbsEdition_Selection_Deplacement_Separator_1
        '
        Me.rbsEdition_Selection_Deplacement_Separator_1.AltKey = Nothing
        Me.rbsEdition_Selection_Deplacement_Separator_1.Code_Localisation = "_#0000"
        Me.rbsEdition_Selection_Deplacement_Separator_1.Code_Localisation_ToolTip = "_#0000"
        Me.rbsEdition_Selection_Deplacement_Separator_1.Image = Nothing
        Me.rbsEdition_Selection_Deplacement_Separator_1.PositionSectionMenu = 0
        Me.rbsEdition_Selection_Deplacement_Separator_1.Tag = Nothing
        Me.rbsEdition_Selection_Deplacement_Separator_1.Text = Nothing
        Me.rbsEdition_Selection_Deplacement_Separator_1.ToolTip = Nothing
        Me.rbsEdition_Selection_Deplacement_Separator_1.ToolTipImage = Nothing
        Me.rbsEdition_Selection_Deplacement_Separator_1.ToolTipTitle = Nothing
        Me.rbsEdition_Selection_Deplacement_Separator_1.Value = Nothing
        '
        'rbtEdition_Deplacer_Vers_Machine
        '
        Me.rbtEdition_Deplacer_Vers_Machine.AltKey = Nothing
        Me.rbtEdition_Deplacer_Vers_Machine.Code_Localisation = "_#2109"
        Me.rbtEdition_Deplacer_Vers_Machine.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Deplacer_Vers_Machine.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Deplacer_Vers_Machine.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Deplacer_Vers_Machine.Image = CType(resources.GetObject("rbtEdition_Deplacer_Vers_Machine.Image"), System.Drawing.Image)
        Me.rbtEdition_Deplacer_Vers_Machine.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtEdition_Deplacer_Vers_Machine.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtEdition_Deplacer_Vers_Machine.PositionSectionMenu = 0
        Me.rbtEdition_Deplacer_Vers_Machine.SmallImage = My.Resources.Images.move_ressource16
        Me.rbtEdition_Deplacer_Vers_Machine.Style = System.Windows.Forms.RibbonButtonStyle.DropDownListItem
        Me.rbtEdition_Deplacer_Vers_Machine.Tag = Nothing
        Me.rbtEdition_Deplacer_Vers_Machine.Text = "Déplacer vers machine"
        Me.rbtEdition_Deplacer_Vers_Machine.ToolTip = Nothing
        Me.rbtEdition_Deplacer_Vers_Machine.ToolTipImage = Nothing
        Me.rbtEdition_Deplacer_Vers_Machine.ToolTipTitle = Nothing
        Me.rbtEdition_Deplacer_Vers_Machine.Value = Nothing
        '
        'rbtEdition_Reporter_A
        '
        Me.rbtEdition_Reporter_A.AltKey = Nothing
        Me.rbtEdition_Reporter_A.Code_Localisation = "_#1630"
        Me.rbtEdition_Reporter_A.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Reporter_A.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbtEdition_Reporter_A_24h)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbtEdition_Reporter_A_48h)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbtEdition_Reporter_A_1_Sem)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbtEdition_Reporter_A_2_Sem)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbsEdition_Reporter_A_Sepataror1)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbtEdition_Reporter_A_Une_date)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbtEdition_Reporter_A_Plusieurs_heures)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbtEdition_Reporter_A_Plusieurs_Jours)
        Me.rbtEdition_Reporter_A.DropDownItems.Add(Me.rbtEdition_Reporter_A_Plusieurs_Semaines)
        Me.rbtEdition_Reporter_A.Image = CType(resources.GetObject("rbtEdition_Reporter_A.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtEdition_Reporter_A.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtEdition_Reporter_A.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A.SmallImage = My.Resources.Images.move_reporter16
        Me.rbtEdition_Reporter_A.Style = System.Windows.Forms.RibbonButtonStyle.DropDownListItem
        Me.rbtEdition_Reporter_A.Tag = Nothing
        Me.rbtEdition_Reporter_A.Text = "Reporter"
        Me.rbtEdition_Reporter_A.ToolTip = Nothing
        Me.rbtEdition_Reporter_A.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A.Value = Nothing
        '
        'rbtEdition_Reporter_A_24h
        '
        Me.rbtEdition_Reporter_A_24h.AltKey = Nothing
        Me.rbtEdition_Reporter_A_24h.Code_Localisation = "_#2598"
        Me.rbtEdition_Reporter_A_24h.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A_24h.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Reporter_A_24h.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A_24h.Image = CType(resources.GetObject("rbtEdition_Reporter_A_24h.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_24h.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A_24h.SmallImage = CType(resources.GetObject("rbtEdition_Reporter_A_24h.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_24h.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Reporter_A_24h.Tag = Nothing
        Me.rbtEdition_Reporter_A_24h.Text = "Reporter dans 24h00"
        Me.rbtEdition_Reporter_A_24h.ToolTip = Nothing
        Me.rbtEdition_Reporter_A_24h.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A_24h.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A_24h.Value = Nothing
        '
        'rbtEdition_Reporter_A_48h
        '
        Me.rbtEdition_Reporter_A_48h.AltKey = Nothing
        Me.rbtEdition_Reporter_A_48h.Code_Localisation = "_#2599"
        Me.rbtEdition_Reporter_A_48h.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A_48h.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Reporter_A_48h.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A_48h.Image = CType(resources.GetObject("rbtEdition_Reporter_A_48h.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_48h.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A_48h.SmallImage = CType(resources.GetObject("rbtEdition_Reporter_A_48h.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_48h.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Reporter_A_48h.Tag = Nothing
        Me.rbtEdition_Reporter_A_48h.Text = "Reporter dans 48h00"
        Me.rbtEdition_Reporter_A_48h.ToolTip = Nothing
        Me.rbtEdition_Reporter_A_48h.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A_48h.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A_48h.Value = Nothing
        '
        'rbtEdition_Reporter_A_1_Sem
        '
        Me.rbtEdition_Reporter_A_1_Sem.AltKey = Nothing
        Me.rbtEdition_Reporter_A_1_Sem.Code_Localisation = "_#2600"
        Me.rbtEdition_Reporter_A_1_Sem.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A_1_Sem.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Reporter_A_1_Sem.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A_1_Sem.Image = CType(resources.GetObject("rbtEdition_Reporter_A_1_Sem.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_1_Sem.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A_1_Sem.SmallImage = CType(resources.GetObject("rbtEdition_Reporter_A_1_Sem.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_1_Sem.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Reporter_A_1_Sem.Tag = Nothing
        Me.rbtEdition_Reporter_A_1_Sem.Text = "Reporter dans une semaine"
        Me.rbtEdition_Reporter_A_1_Sem.ToolTip = Nothing
        Me.rbtEdition_Reporter_A_1_Sem.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A_1_Sem.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A_1_Sem.Value = Nothing
        '
        'rbtEdition_Reporter_A_2_Sem
        '
        Me.rbtEdition_Reporter_A_2_Sem.AltKey = Nothing
        Me.rbtEdition_Reporter_A_2_Sem.Code_Localisation = "_#2601"
        Me.rbtEdition_Reporter_A_2_Sem.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A_2_Sem.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Reporter_A_2_Sem.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A_2_Sem.Image = CType(resources.GetObject("rbtEdition_Reporter_A_2_Sem.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_2_Sem.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A_2_Sem.SmallImage = CType(resources.GetObject("rbtEdition_Reporter_A_2_Sem.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_2_Sem.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Reporter_A_2_Sem.Tag = Nothing
        Me.rbtEdition_Reporter_A_2_Sem.Text = "Reporter dans deux semaines"
        Me.rbtEdition_Reporter_A_2_Sem.ToolTip = Nothing
        Me.rbtEdition_Reporter_A_2_Sem.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A_2_Sem.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A_2_Sem.Value = Nothing
        '
        'rbsEdition_Reporter_A_Sepataror1
        '
        Me.rbsEdition_Reporter_A_Sepataror1.AltKey = Nothing
        Me.rbsEdition_Reporter_A_Sepataror1.Code_Localisation = "_#0000"
        Me.rbsEdition_Reporter_A_Sepataror1.Code_Localisation_ToolTip = "_#0000"
        Me.rbsEdition_Reporter_A_Sepataror1.Image = Nothing
        Me.rbsEdition_Reporter_A_Sepataror1.PositionSectionMenu = 0
        Me.rbsEdition_Reporter_A_Sepataror1.Tag = Nothing
        Me.rbsEdition_Reporter_A_Sepataror1.Text = Nothing
        Me.rbsEdition_Reporter_A_Sepataror1.ToolTip = Nothing
        Me.rbsEdition_Reporter_A_Sepataror1.ToolTipImage = Nothing
        Me.rbsEdition_Reporter_A_Sepataror1.ToolTipTitle = Nothing
        Me.rbsEdition_Reporter_A_Sepataror1.Value = Nothing
        '
        'rbtEdition_Reporter_A_Une_date
        '
        Me.rbtEdition_Reporter_A_Une_date.AltKey = Nothing
        Me.rbtEdition_Reporter_A_Une_date.Code_Localisation = "_#2602"
        Me.rbtEdition_Reporter_A_Une_date.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A_Une_date.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Reporter_A_Une_date.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A_Une_date.Image = CType(resources.GetObject("rbtEdition_Reporter_A_Une_date.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_Une_date.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A_Une_date.SmallImage = CType(resources.GetObject("rbtEdition_Reporter_A_Une_date.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_Une_date.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Reporter_A_Une_date.Tag = Nothing
        Me.rbtEdition_Reporter_A_Une_date.Text = "Reporter à une date…"
        Me.rbtEdition_Reporter_A_Une_date.ToolTip = Nothing
        Me.rbtEdition_Reporter_A_Une_date.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A_Une_date.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A_Une_date.Value = Nothing
        '
        'rbtEdition_Reporter_A_Plusieurs_heures
        '
        Me.rbtEdition_Reporter_A_Plusieurs_heures.AltKey = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_heures.Code_Localisation = "_#2603"
        Me.rbtEdition_Reporter_A_Plusieurs_heures.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A_Plusieurs_heures.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Reporter_A_Plusieurs_heures.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A_Plusieurs_heures.Image = CType(resources.GetObject("rbtEdition_Reporter_A_Plusieurs_heures.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_Plusieurs_heures.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A_Plusieurs_heures.SmallImage = CType(resources.GetObject("rbtEdition_Reporter_A_Plusieurs_heures.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_Plusieurs_heures.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Reporter_A_Plusieurs_heures.Tag = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_heures.Text = "Reporter dans plusieurs heures…"
        Me.rbtEdition_Reporter_A_Plusieurs_heures.ToolTip = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_heures.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_heures.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_heures.Value = Nothing
        '
        'rbtEdition_Reporter_A_Plusieurs_Jours
        '
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.AltKey = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.Code_Localisation = "_#2604"
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.Image = CType(resources.GetObject("rbtEdition_Reporter_A_Plusieurs_Jours.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.SmallImage = CType(resources.GetObject("rbtEdition_Reporter_A_Plusieurs_Jours.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.Tag = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.Text = "Reporter dans plusieurs jours…"
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.ToolTip = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Jours.Value = Nothing
        '
        'rbtEdition_Reporter_A_Plusieurs_Semaines
        '
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.AltKey = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.Code_Localisation = "_#2605"
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.Image = CType(resources.GetObject("rbtEdition_Reporter_A_Plusieurs_Semaines.Image"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.PositionSectionMenu = 0
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.SmallImage = CType(resources.GetObject("rbtEdition_Reporter_A_Plusieurs_Semaines.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.Tag = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.Text = "Reporter dans plusieurs semaines…"
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.ToolTip = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.ToolTipImage = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.ToolTipTitle = Nothing
        Me.rbtEdition_Reporter_A_Plusieurs_Semaines.Value = Nothing
        '
        'rbtEdition_Dupliquer
        '
        Me.rbtEdition_Dupliquer.AltKey = Nothing
        Me.rbtEdition_Dupliquer.Code_Localisation = "_#1640"
        Me.rbtEdition_Dupliquer.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtEdition_Dupliquer.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_Endroit)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_24h00)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_48h00)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_1_Sem)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_2_Sem)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rspEdition_Dupliquer_Separator_1)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_Une_Date)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_Plusieurs_Heures)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_Plusieurs_Jours)
        Me.rbtEdition_Dupliquer.DropDownItems.Add(Me.rbtEdition_Dupliquer_Plusieurs_Semaines)
        Me.rbtEdition_Dupliquer.Image = CType(resources.GetObject("rbtEdition_Dupliquer.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtEdition_Dupliquer.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtEdition_Dupliquer.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer.SmallImage = My.Resources.Images.move_dupliquer16
        Me.rbtEdition_Dupliquer.Style = System.Windows.Forms.RibbonButtonStyle.DropDownListItem
        Me.rbtEdition_Dupliquer.Tag = Nothing
        Me.rbtEdition_Dupliquer.Text = "Dupliquer"
        Me.rbtEdition_Dupliquer.ToolTip = Nothing
        Me.rbtEdition_Dupliquer.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer.Value = Nothing
        '
        'rbtEdition_Dupliquer_Endroit
        '
        Me.rbtEdition_Dupliquer_Endroit.AltKey = Nothing
        Me.rbtEdition_Dupliquer_Endroit.Code_Localisation = "_#2606"
        Me.rbtEdition_Dupliquer_Endroit.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_Endroit.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_Endroit.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_Endroit.Image = CType(resources.GetObject("rbtEdition_Dupliquer_Endroit.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Endroit.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_Endroit.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_Endroit.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Endroit.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_Endroit.Tag = Nothing
        Me.rbtEdition_Dupliquer_Endroit.Text = "A cet endroit"
        Me.rbtEdition_Dupliquer_Endroit.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_Endroit.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_Endroit.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_Endroit.Value = Nothing
        '
        'rbtEdition_Dupliquer_24h00
        '
        Me.rbtEdition_Dupliquer_24h00.AltKey = Nothing
        Me.rbtEdition_Dupliquer_24h00.Code_Localisation = "_#2607"
        Me.rbtEdition_Dupliquer_24h00.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_24h00.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_24h00.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_24h00.Image = CType(resources.GetObject("rbtEdition_Dupliquer_24h00.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_24h00.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_24h00.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_24h00.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_24h00.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_24h00.Tag = Nothing
        Me.rbtEdition_Dupliquer_24h00.Text = "Dupliquer dans 24h00"
        Me.rbtEdition_Dupliquer_24h00.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_24h00.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_24h00.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_24h00.Value = Nothing
        '
        'rbtEdition_Dupliquer_48h00
        '
        Me.rbtEdition_Dupliquer_48h00.AltKey = Nothing
        Me.rbtEdition_Dupliquer_48h00.Code_Localisation = "_#2608"
        Me.rbtEdition_Dupliquer_48h00.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_48h00.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_48h00.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_48h00.Image = CType(resources.GetObject("rbtEdition_Dupliquer_48h00.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_48h00.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_48h00.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_48h00.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_48h00.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_48h00.Tag = Nothing
        Me.rbtEdition_Dupliquer_48h00.Text = "Dupliquer dans 48h00"
        Me.rbtEdition_Dupliquer_48h00.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_48h00.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_48h00.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_48h00.Value = Nothing
        '
        'rbtEdition_Dupliquer_1_Sem
        '
        Me.rbtEdition_Dupliquer_1_Sem.AltKey = Nothing
        Me.rbtEdition_Dupliquer_1_Sem.Code_Localisation = "_#2609"
        Me.rbtEdition_Dupliquer_1_Sem.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_1_Sem.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_1_Sem.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_1_Sem.Image = CType(resources.GetObject("rbtEdition_Dupliquer_1_Sem.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_1_Sem.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_1_Sem.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_1_Sem.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_1_Sem.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_1_Sem.Tag = Nothing
        Me.rbtEdition_Dupliquer_1_Sem.Text = "Dupliquer dans une semaine"
        Me.rbtEdition_Dupliquer_1_Sem.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_1_Sem.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_1_Sem.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_1_Sem.Value = Nothing
        '
        'rbtEdition_Dupliquer_2_Sem
        '
        Me.rbtEdition_Dupliquer_2_Sem.AltKey = Nothing
        Me.rbtEdition_Dupliquer_2_Sem.Code_Localisation = "_#2610"
        Me.rbtEdition_Dupliquer_2_Sem.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_2_Sem.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_2_Sem.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_2_Sem.Image = CType(resources.GetObject("rbtEdition_Dupliquer_2_Sem.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_2_Sem.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_2_Sem.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_2_Sem.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_2_Sem.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_2_Sem.Tag = Nothing
        Me.rbtEdition_Dupliquer_2_Sem.Text = "Dupliquer dans deux semaines"
        Me.rbtEdition_Dupliquer_2_Sem.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_2_Sem.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_2_Sem.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_2_Sem.Value = Nothing
        '
        'rspEdition_Dupliquer_Separator_1
        '
        Me.rspEdition_Dupliquer_Separator_1.AltKey = Nothing
        Me.rspEdition_Dupliquer_Separator_1.Code_Localisation = "_#0000"
        Me.rspEdition_Dupliquer_Separator_1.Code_Localisation_ToolTip = "_#0000"
        Me.rspEdition_Dupliquer_Separator_1.Image = Nothing
        Me.rspEdition_Dupliquer_Separator_1.PositionSectionMenu = 0
        Me.rspEdition_Dupliquer_Separator_1.Tag = Nothing
        Me.rspEdition_Dupliquer_Separator_1.Text = Nothing
        Me.rspEdition_Dupliquer_Separator_1.ToolTip = Nothing
        Me.rspEdition_Dupliquer_Separator_1.ToolTipImage = Nothing
        Me.rspEdition_Dupliquer_Separator_1.ToolTipTitle = Nothing
        Me.rspEdition_Dupliquer_Separator_1.Value = Nothing
        '
        'rbtEdition_Dupliquer_Une_Date
        '
        Me.rbtEdition_Dupliquer_Une_Date.AltKey = Nothing
        Me.rbtEdition_Dupliquer_Une_Date.Code_Localisation = "_#2611"
        Me.rbtEdition_Dupliquer_Une_Date.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_Une_Date.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_Une_Date.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_Une_Date.Image = CType(resources.GetObject("rbtEdition_Dupliquer_Une_Date.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Une_Date.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_Une_Date.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_Une_Date.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Une_Date.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_Une_Date.Tag = Nothing
        Me.rbtEdition_Dupliquer_Une_Date.Text = "Dupliquer à une date…"
        Me.rbtEdition_Dupliquer_Une_Date.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_Une_Date.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_Une_Date.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_Une_Date.Value = Nothing
        '
        'rbtEdition_Dupliquer_Plusieurs_Heures
        '
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.AltKey = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.Code_Localisation = "_#2612"
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.Image = CType(resources.GetObject("rbtEdition_Dupliquer_Plusieurs_Heures.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_Plusieurs_Heures.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.Tag = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.Text = "Dupliquer dans plusieurs heures…"
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Heures.Value = Nothing
        '
        'rbtEdition_Dupliquer_Plusieurs_Jours
        '
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.AltKey = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.Code_Localisation = "_#2613"
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.Image = CType(resources.GetObject("rbtEdition_Dupliquer_Plusieurs_Jours.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_Plusieurs_Jours.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.Tag = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.Text = "Dupliquer dans plusieurs jours…"
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Jours.Value = Nothing
        '
        'rbtEdition_Dupliquer_Plusieurs_Semaines
        '
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.AltKey = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.Code_Localisation = "_#2614"
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.Code_Localisation_ToolTip = "_#0000"
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.Image = CType(resources.GetObject("rbtEdition_Dupliquer_Plusieurs_Semaines.Image"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.PositionSectionMenu = 0
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.SmallImage = CType(resources.GetObject("rbtEdition_Dupliquer_Plusieurs_Semaines.SmallImage"), System.Drawing.Image)
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.Tag = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.Text = "Dupliquer dans plusieurs semaines…"
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.ToolTip = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.ToolTipImage = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.ToolTipTitle = Nothing
        Me.rbtEdition_Dupliquer_Plusieurs_Semaines.Value = Nothing
        '
        'rtb_Affichage
        '
        Me.rtb_Affichage.Code_Localisation = "_#2615"
        Me.rtb_Affichage.Code_Localisation_ToolTip = "_#2616"
        Me.rtb_Affichage.Panels.Add(Me.rpl_Affichage_Modes)
        Me.rtb_Affichage.Panels.Add(Me.rpl_Affichage_Options)
        Me.rtb_Affichage.Panels.Add(Me.rpl_Affichage_Affichage)
        Me.rtb_Affichage.Tag = Nothing
        Me.rtb_Affichage.Text = "Affichage"
        Me.rtb_Affichage.ToolTipText = "Fonctions de gestion des modes d'affichage."
        '
        'rpl_Affichage_Modes
        '
        Me.rpl_Affichage_Modes.ButtonMoreVisible = False
        Me.rpl_Affichage_Modes.Code_Localisation = "_#1727"
        Me.rpl_Affichage_Modes.Code_Localisation_ToolTip = "_#0000"
        Me.rpl_Affichage_Modes.DoNotChangeOrder = True
        Me.rpl_Affichage_Modes.Items.Add(Me.rcbAffichage_Affichage)
        Me.rpl_Affichage_Modes.Items.Add(Me.rcbAffichage_Couleur)
        Me.rpl_Affichage_Modes.Tag = Nothing
        Me.rpl_Affichage_Modes.Text = "Mode d'affichage"
        '
        'rcbAffichage_Affichage
        '
        Me.rcbAffichage_Affichage.AllowTextEdit = False
        Me.rcbAffichage_Affichage.AltKey = Nothing
        Me.rcbAffichage_Affichage.Code_Localisation = "_#2615"
        Me.rcbAffichage_Affichage.Code_Localisation_ToolTip = "_#0000"
        Me.rcbAffichage_Affichage.Image = Nothing
        Me.rcbAffichage_Affichage.LabelWidth = 75
        Me.rcbAffichage_Affichage.PositionSectionMenu = 0
        Me.rcbAffichage_Affichage.Selected_Value = ""
        Me.rcbAffichage_Affichage.Tag = Nothing
        Me.rcbAffichage_Affichage.Text = "Affichage :"
        Me.rcbAffichage_Affichage.TextBoxText = Nothing
        Me.rcbAffichage_Affichage.TextBoxWidth = 400
        Me.rcbAffichage_Affichage.ToolTip = Nothing
        Me.rcbAffichage_Affichage.ToolTipImage = Nothing
        Me.rcbAffichage_Affichage.ToolTipTitle = Nothing
        Me.rcbAffichage_Affichage.Value = Nothing
    End Sub
End Class
