Partial Class frmMain
    Inherits System.Windows.Forms.RibbonForm

	<System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))

        '
        'rbtContexte_Entite_6
        '
        Me.rbtContexte_Entite_6.Image = Nothing
        Me.rbtContexte_Entite_6.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Entite_6.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_6.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_6.Tag = Nothing
        Me.rbtContexte_Entite_6.Text = "Même entité 6"
        Me.rbtContexte_Entite_6.ToolTip = Nothing
        Me.rbtContexte_Entite_6.ToolTipImage = Nothing
        Me.rbtContexte_Entite_6.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_6.Value = "6"
        '
        'rbtContexte_Entite_7
        '
        Me.rbtContexte_Entite_7.AltKey = Nothing
        Me.rbtContexte_Entite_7.Code_Localisation = "_#2525"
        Me.rbtContexte_Entite_7.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_7.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_7.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_7.Image = Nothing
        Me.rbtContexte_Entite_7.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Entite_7.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_7.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_7.Tag = Nothing
        Me.rbtContexte_Entite_7.Text = "Même entité 7"
        Me.rbtContexte_Entite_7.ToolTip = Nothing
        Me.rbtContexte_Entite_7.ToolTipImage = Nothing
        Me.rbtContexte_Entite_7.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_7.Value = "7"
        '
        'rbtContexte_Entite_8
        '
        Me.rbtContexte_Entite_8.AltKey = Nothing
        Me.rbtContexte_Entite_8.Code_Localisation = "_#2526"
        Me.rbtContexte_Entite_8.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_8.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_8.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_8.Image = Nothing
        Me.rbtContexte_Entite_8.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Entite_8.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_8.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_8.Tag = Nothing
        Me.rbtContexte_Entite_8.Text = "Même entité 8"
        Me.rbtContexte_Entite_8.ToolTip = Nothing
        Me.rbtContexte_Entite_8.ToolTipImage = Nothing
        Me.rbtContexte_Entite_8.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_8.Value = "8"
        '
        'rbtContexte_Entite_9
        '
        Me.rbtContexte_Entite_9.AltKey = Nothing
        Me.rbtContexte_Entite_9.Code_Localisation = "_#2527"
        Me.rbtContexte_Entite_9.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_9.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_9.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_9.Image = Nothing
        Me.rbtContexte_Entite_9.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Entite_9.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_9.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_9.Tag = Nothing
        Me.rbtContexte_Entite_9.Text = "Même entité 9"
        Me.rbtContexte_Entite_9.ToolTip = Nothing
        Me.rbtContexte_Entite_9.ToolTipImage = Nothing
        Me.rbtContexte_Entite_9.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_9.Value = "9"
        '
        'rbtContexte_Entite_10
        '
        Me.rbtContexte_Entite_10.AltKey = Nothing
        Me.rbtContexte_Entite_10.Code_Localisation = "_#2528"
        Me.rbtContexte_Entite_10.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Entite_10.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Entite_10.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Entite_10.Image = Nothing
        Me.rbtContexte_Entite_10.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Entite_10.SmallImage = My.Resources.Images.Box_Green2_16
        Me.rbtContexte_Entite_10.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Entite_10.Tag = Nothing
        Me.rbtContexte_Entite_10.Text = "Même entité 10"
        Me.rbtContexte_Entite_10.ToolTip = Nothing
        Me.rbtContexte_Entite_10.ToolTipImage = Nothing
        Me.rbtContexte_Entite_10.ToolTipTitle = Nothing
        Me.rbtContexte_Entite_10.Value = "10"
        '
        'rbtContexte_Element_1
        '
        Me.rbtContexte_Element_1.AltKey = Nothing
        Me.rbtContexte_Element_1.Code_Localisation = "_#2529"
        Me.rbtContexte_Element_1.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_1.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_1.Image = Nothing
        Me.rbtContexte_Element_1.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_1.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_1.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_1.Tag = Nothing
        Me.rbtContexte_Element_1.Text = "Même élément technique 1"
        Me.rbtContexte_Element_1.ToolTip = Nothing
        Me.rbtContexte_Element_1.ToolTipImage = Nothing
        Me.rbtContexte_Element_1.ToolTipTitle = Nothing
        Me.rbtContexte_Element_1.Value = "11"
        '
        'rbtContexte_Element_2
        '
        Me.rbtContexte_Element_2.AltKey = Nothing
        Me.rbtContexte_Element_2.Code_Localisation = "_#2530"
        Me.rbtContexte_Element_2.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_2.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_2.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_2.Image = Nothing
        Me.rbtContexte_Element_2.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_2.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_2.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_2.Tag = Nothing
        Me.rbtContexte_Element_2.Text = "Même élément technique 2"
        Me.rbtContexte_Element_2.ToolTip = Nothing
        Me.rbtContexte_Element_2.ToolTipImage = Nothing
        Me.rbtContexte_Element_2.ToolTipTitle = Nothing
        Me.rbtContexte_Element_2.Value = "12"
        '
        'rbtContexte_Element_3
        '
        Me.rbtContexte_Element_3.AltKey = Nothing
        Me.rbtContexte_Element_3.Code_Localisation = "_#2531"
        Me.rbtContexte_Element_3.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_3.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_3.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_3.Image = Nothing
        Me.rbtContexte_Element_3.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_3.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_3.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_3.Tag = Nothing
        Me.rbtContexte_Element_3.Text = "Même élément technique 3"
        Me.rbtContexte_Element_3.ToolTip = Nothing
        Me.rbtContexte_Element_3.ToolTipImage = Nothing
        Me.rbtContexte_Element_3.ToolTipTitle = Nothing
        Me.rbtContexte_Element_3.Value = "13"
        '
        'rbtContexte_Element_4
        '
        Me.rbtContexte_Element_4.AltKey = Nothing
        Me.rbtContexte_Element_4.Code_Localisation = "_#2532"
        Me.rbtContexte_Element_4.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_4.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_4.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_4.Image = Nothing
        Me.rbtContexte_Element_4.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_4.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_4.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_4.Tag = Nothing
        Me.rbtContexte_Element_4.Text = "Même élément technique 4"
        Me.rbtContexte_Element_4.ToolTip = Nothing
        Me.rbtContexte_Element_4.ToolTipImage = Nothing
        Me.rbtContexte_Element_4.ToolTipTitle = Nothing
        Me.rbtContexte_Element_4.Value = "14"
        '
        'rbtContexte_Element_5
        '
        Me.rbtContexte_Element_5.AltKey = Nothing
        Me.rbtContexte_Element_5.Code_Localisation = "_#2533"
        Me.rbtContexte_Element_5.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_5.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_5.Image = Nothing
        Me.rbtContexte_Element_5.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_5.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_5.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_5.Tag = Nothing
        Me.rbtContexte_Element_5.Text = "Même élément technique 5"
        Me.rbtContexte_Element_5.ToolTip = Nothing
        Me.rbtContexte_Element_5.ToolTipImage = Nothing
        Me.rbtContexte_Element_5.ToolTipTitle = Nothing
        Me.rbtContexte_Element_5.Value = "15"
        '
        'rbtContexte_Element_6
        '
        Me.rbtContexte_Element_6.AltKey = Nothing
        Me.rbtContexte_Element_6.Code_Localisation = "_#2534"
        Me.rbtContexte_Element_6.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_6.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_6.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_6.Image = Nothing
        Me.rbtContexte_Element_6.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_6.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_6.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_6.Tag = Nothing
        Me.rbtContexte_Element_6.Text = "Même élément technique 6"
        Me.rbtContexte_Element_6.ToolTip = Nothing
        Me.rbtContexte_Element_6.ToolTipImage = Nothing
        Me.rbtContexte_Element_6.ToolTipTitle = Nothing
        Me.rbtContexte_Element_6.Value = "16"
        '
        'rbtContexte_Element_7
        '
        Me.rbtContexte_Element_7.AltKey = Nothing
        Me.rbtContexte_Element_7.Code_Localisation = "_#2535"
        Me.rbtContexte_Element_7.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_7.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_7.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_7.Image = Nothing
        Me.rbtContexte_Element_7.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_7.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_7.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_7.Tag = Nothing
        Me.rbtContexte_Element_7.Text = "Même élément technique 7"
        Me.rbtContexte_Element_7.ToolTip = Nothing
        Me.rbtContexte_Element_7.ToolTipImage = Nothing
        Me.rbtContexte_Element_7.ToolTipTitle = Nothing
        Me.rbtContexte_Element_7.Value = "17"
        '
        'rbtContexte_Element_8
        '
        Me.rbtContexte_Element_8.AltKey = Nothing
        Me.rbtContexte_Element_8.Code_Localisation = "_#2536"
        Me.rbtContexte_Element_8.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_8.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_8.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_8.Image = Nothing
        Me.rbtContexte_Element_8.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_8.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_8.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_8.Tag = Nothing
        Me.rbtContexte_Element_8.Text = "Même élément technique 8"
        Me.rbtContexte_Element_8.ToolTip = Nothing
        Me.rbtContexte_Element_8.ToolTipImage = Nothing
        Me.rbtContexte_Element_8.ToolTipTitle = Nothing
        Me.rbtContexte_Element_8.Value = "18"
        '
        'rbtContexte_Element_9
        '
        Me.rbtContexte_Element_9.AltKey = Nothing
        Me.rbtContexte_Element_9.Code_Localisation = "_#2537"
        Me.rbtContexte_Element_9.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_9.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_9.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_9.Image = Nothing
        Me.rbtContexte_Element_9.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_9.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_9.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_9.Tag = Nothing
        Me.rbtContexte_Element_9.Text = "Même élément technique 9"
        Me.rbtContexte_Element_9.ToolTip = Nothing
        Me.rbtContexte_Element_9.ToolTipImage = Nothing
        Me.rbtContexte_Element_9.ToolTipTitle = Nothing
        Me.rbtContexte_Element_9.Value = "19"
        '
        'rbtContexte_Element_10
        '
        Me.rbtContexte_Element_10.AltKey = Nothing
        Me.rbtContexte_Element_10.Code_Localisation = "_#2538"
        Me.rbtContexte_Element_10.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_10.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_10.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_10.Image = Nothing
        Me.rbtContexte_Element_10.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_10.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_10.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_10.Tag = Nothing
        Me.rbtContexte_Element_10.Text = "Même élément technique 10"
        Me.rbtContexte_Element_10.ToolTip = Nothing
        Me.rbtContexte_Element_10.ToolTipImage = Nothing
        Me.rbtContexte_Element_10.ToolTipTitle = Nothing
        Me.rbtContexte_Element_10.Value = "20"
        '
        'rbtContexte_Element_11
        '
        Me.rbtContexte_Element_11.AltKey = Nothing
        Me.rbtContexte_Element_11.Code_Localisation = "_#2539"
        Me.rbtContexte_Element_11.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_11.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_11.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_11.Image = CType(resources.GetObject("rbtContexte_Element_11.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_11.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_11.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_11.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_11.Tag = Nothing
        Me.rbtContexte_Element_11.Text = "Même élément technique 11"
        Me.rbtContexte_Element_11.ToolTip = Nothing
        Me.rbtContexte_Element_11.ToolTipImage = Nothing
        Me.rbtContexte_Element_11.ToolTipTitle = Nothing
        Me.rbtContexte_Element_11.Value = "21"
        '
        'rbtContexte_Element_12
        '
        Me.rbtContexte_Element_12.AltKey = Nothing
        Me.rbtContexte_Element_12.Code_Localisation = "_#2540"
        Me.rbtContexte_Element_12.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_12.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_12.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_12.Image = CType(resources.GetObject("rbtContexte_Element_12.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_12.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_12.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_12.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_12.Tag = Nothing
        Me.rbtContexte_Element_12.Text = "Même élément technique 12"
        Me.rbtContexte_Element_12.ToolTip = Nothing
        Me.rbtContexte_Element_12.ToolTipImage = Nothing
        Me.rbtContexte_Element_12.ToolTipTitle = Nothing
        Me.rbtContexte_Element_12.Value = "22"
        '
        'rbtContexte_Element_13
        '
        Me.rbtContexte_Element_13.AltKey = Nothing
        Me.rbtContexte_Element_13.Code_Localisation = "_#2541"
        Me.rbtContexte_Element_13.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_13.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_13.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_13.Image = CType(resources.GetObject("rbtContexte_Element_13.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_13.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_13.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_13.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_13.Tag = Nothing
        Me.rbtContexte_Element_13.Text = "Même élément technique 13"
        Me.rbtContexte_Element_13.ToolTip = Nothing
        Me.rbtContexte_Element_13.ToolTipImage = Nothing
        Me.rbtContexte_Element_13.ToolTipTitle = Nothing
        Me.rbtContexte_Element_13.Value = "23"
        '
        'rbtContexte_Element_14
        '
        Me.rbtContexte_Element_14.AltKey = Nothing
        Me.rbtContexte_Element_14.Code_Localisation = "_#2542"
        Me.rbtContexte_Element_14.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_14.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_14.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_14.Image = CType(resources.GetObject("rbtContexte_Element_14.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_14.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_14.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_14.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_14.Tag = Nothing
        Me.rbtContexte_Element_14.Text = "Même élément technique 14"
        Me.rbtContexte_Element_14.ToolTip = Nothing
        Me.rbtContexte_Element_14.ToolTipImage = Nothing
        Me.rbtContexte_Element_14.ToolTipTitle = Nothing
        Me.rbtContexte_Element_14.Value = "24"
        '
        'rbtContexte_Element_15
        '
        Me.rbtContexte_Element_15.AltKey = Nothing
        Me.rbtContexte_Element_15.Code_Localisation = "_#2543"
        Me.rbtContexte_Element_15.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_15.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_15.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_15.Image = CType(resources.GetObject("rbtContexte_Element_15.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_15.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_15.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_15.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_15.Tag = Nothing
        Me.rbtContexte_Element_15.Text = "Même élément technique 15"
        Me.rbtContexte_Element_15.ToolTip = Nothing
        Me.rbtContexte_Element_15.ToolTipImage = Nothing
        Me.rbtContexte_Element_15.ToolTipTitle = Nothing
        Me.rbtContexte_Element_15.Value = "25"
        '
        'rbtContexte_Element_16
        '
        Me.rbtContexte_Element_16.AltKey = Nothing
        Me.rbtContexte_Element_16.Code_Localisation = "_#2544"
        Me.rbtContexte_Element_16.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_16.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_16.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_16.Image = CType(resources.GetObject("rbtContexte_Element_16.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_16.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_16.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_16.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_16.Tag = Nothing
        Me.rbtContexte_Element_16.Text = "Même élément technique 16"
        Me.rbtContexte_Element_16.ToolTip = Nothing
        Me.rbtContexte_Element_16.ToolTipImage = Nothing
        Me.rbtContexte_Element_16.ToolTipTitle = Nothing
        Me.rbtContexte_Element_16.Value = "26"
        '
        'rbtContexte_Element_17
        '
        Me.rbtContexte_Element_17.AltKey = Nothing
        Me.rbtContexte_Element_17.Code_Localisation = "_#2545"
        Me.rbtContexte_Element_17.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_17.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_17.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_17.Image = CType(resources.GetObject("rbtContexte_Element_17.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_17.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_17.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_17.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_17.Tag = Nothing
        Me.rbtContexte_Element_17.Text = "Même élément technique 17"
        Me.rbtContexte_Element_17.ToolTip = Nothing
        Me.rbtContexte_Element_17.ToolTipImage = Nothing
        Me.rbtContexte_Element_17.ToolTipTitle = Nothing
        Me.rbtContexte_Element_17.Value = "27"
        '
        'rbtContexte_Element_18
        '
        Me.rbtContexte_Element_18.AltKey = Nothing
        Me.rbtContexte_Element_18.Code_Localisation = "_#2546"
        Me.rbtContexte_Element_18.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_18.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_18.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_18.Image = CType(resources.GetObject("rbtContexte_Element_18.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_18.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_18.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_18.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_18.Tag = Nothing
        Me.rbtContexte_Element_18.Text = "Même élément technique 18"
        Me.rbtContexte_Element_18.ToolTip = Nothing
        Me.rbtContexte_Element_18.ToolTipImage = Nothing
        Me.rbtContexte_Element_18.ToolTipTitle = Nothing
        Me.rbtContexte_Element_18.Value = "28"
        '
        'rbtContexte_Element_19
        '
        Me.rbtContexte_Element_19.AltKey = Nothing
        Me.rbtContexte_Element_19.Code_Localisation = "_#2547"
        Me.rbtContexte_Element_19.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_19.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_19.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_19.Image = CType(resources.GetObject("rbtContexte_Element_19.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_19.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_19.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_19.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_19.Tag = Nothing
        Me.rbtContexte_Element_19.Text = "Même élément technique 19"
        Me.rbtContexte_Element_19.ToolTip = Nothing
        Me.rbtContexte_Element_19.ToolTipImage = Nothing
        Me.rbtContexte_Element_19.ToolTipTitle = Nothing
        Me.rbtContexte_Element_19.Value = "29"
        '
        'rbtContexte_Element_20
        '
        Me.rbtContexte_Element_20.AltKey = Nothing
        Me.rbtContexte_Element_20.Code_Localisation = "_#2548"
        Me.rbtContexte_Element_20.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Element_20.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Element_20.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Element_20.Image = CType(resources.GetObject("rbtContexte_Element_20.Image"), System.Drawing.Image)
        Me.rbtContexte_Element_20.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Element_20.SmallImage = My.Resources.Images.Box_Orange16
        Me.rbtContexte_Element_20.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Element_20.Tag = Nothing
        Me.rbtContexte_Element_20.Text = "Même élément technique 20"
        Me.rbtContexte_Element_20.ToolTip = Nothing
        Me.rbtContexte_Element_20.ToolTipImage = Nothing
        Me.rbtContexte_Element_20.ToolTipTitle = Nothing
        Me.rbtContexte_Element_20.Value = "30"
        '
        'rbtContexte_Operation
        '
        Me.rbtContexte_Operation.AltKey = Nothing
        Me.rbtContexte_Operation.Code_Localisation = "_#2549"
        Me.rbtContexte_Operation.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Operation.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Operation.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Operation.Image = CType(resources.GetObject("rbtContexte_Operation.Image"), System.Drawing.Image)
        Me.rbtContexte_Operation.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Operation.SmallImage = My.Resources.Images.Box_Yellow16
        Me.rbtContexte_Operation.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Operation.Tag = Nothing
        Me.rbtContexte_Operation.Text = "Même opération"
        Me.rbtContexte_Operation.ToolTip = Nothing
        Me.rbtContexte_Operation.ToolTipImage = Nothing
        Me.rbtContexte_Operation.ToolTipTitle = Nothing
        Me.rbtContexte_Operation.Value = "32"
        '
        'rbtContexte_Unite_Oeuvre
        '
        Me.rbtContexte_Unite_Oeuvre.AltKey = Nothing
        Me.rbtContexte_Unite_Oeuvre.Code_Localisation = "_#2550"
        Me.rbtContexte_Unite_Oeuvre.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Unite_Oeuvre.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Unite_Oeuvre.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Unite_Oeuvre.Image = CType(resources.GetObject("rbtContexte_Unite_Oeuvre.Image"), System.Drawing.Image)
        Me.rbtContexte_Unite_Oeuvre.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Unite_Oeuvre.SmallImage = My.Resources.Images.Box_Grey16
        Me.rbtContexte_Unite_Oeuvre.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Unite_Oeuvre.Tag = Nothing
        Me.rbtContexte_Unite_Oeuvre.Text = "Même unité d'œuvre"
        Me.rbtContexte_Unite_Oeuvre.ToolTip = Nothing
        Me.rbtContexte_Unite_Oeuvre.ToolTipImage = Nothing
        Me.rbtContexte_Unite_Oeuvre.ToolTipTitle = Nothing
        Me.rbtContexte_Unite_Oeuvre.Value = "33"
        '
        'rbtContexte_Ressource
        '
        Me.rbtContexte_Ressource.AltKey = Nothing
        Me.rbtContexte_Ressource.Code_Localisation = "_#2551"
        Me.rbtContexte_Ressource.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Ressource.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Ressource.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Ressource.Image = Nothing
        Me.rbtContexte_Ressource.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Ressource.SmallImage = My.Resources.Images.Box_Blue2_16
        Me.rbtContexte_Ressource.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Ressource.Tag = Nothing
        Me.rbtContexte_Ressource.Text = "Même ressource"
        Me.rbtContexte_Ressource.ToolTip = Nothing
        Me.rbtContexte_Ressource.ToolTipImage = Nothing
        Me.rbtContexte_Ressource.ToolTipTitle = Nothing
        Me.rbtContexte_Ressource.Value = "34"
        '
        'rbtContexte_Ressource_Apres_Tache_Courante
        '
        Me.rbtContexte_Ressource_Apres_Tache_Courante.AltKey = Nothing
        Me.rbtContexte_Ressource_Apres_Tache_Courante.Code_Localisation = "_#2552"
        Me.rbtContexte_Ressource_Apres_Tache_Courante.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Ressource_Apres_Tache_Courante.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Ressource_Apres_Tache_Courante.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Ressource_Apres_Tache_Courante.Image = CType(resources.GetObject("rbtContexte_Ressource_Apres_Tache_Courante.Image"), System.Drawing.Image)
        Me.rbtContexte_Ressource_Apres_Tache_Courante.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Ressource_Apres_Tache_Courante.SmallImage = My.Resources.Images.Box_Blue2_16
        Me.rbtContexte_Ressource_Apres_Tache_Courante.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Ressource_Apres_Tache_Courante.Tag = Nothing
        Me.rbtContexte_Ressource_Apres_Tache_Courante.Text = "Même ressource après la tâche sélectionnée courante"
        Me.rbtContexte_Ressource_Apres_Tache_Courante.ToolTip = Nothing
        Me.rbtContexte_Ressource_Apres_Tache_Courante.ToolTipImage = Nothing
        Me.rbtContexte_Ressource_Apres_Tache_Courante.ToolTipTitle = Nothing
        Me.rbtContexte_Ressource_Apres_Tache_Courante.Value = "35"
        '
        'rspContexte_1
        '
        Me.rspContexte_1.AltKey = Nothing
        Me.rspContexte_1.Code_Localisation = "_#0000"
        Me.rspContexte_1.Code_Localisation_ToolTip = "_#0000"
        Me.rspContexte_1.Image = Nothing
        Me.rspContexte_1.PositionSectionMenu = CType(0, Byte)
        Me.rspContexte_1.Tag = Nothing
        Me.rspContexte_1.Text = Nothing
        Me.rspContexte_1.ToolTip = Nothing
        Me.rspContexte_1.ToolTipImage = Nothing
        Me.rspContexte_1.ToolTipTitle = Nothing
        Me.rspContexte_1.Value = "0"
        '
        'rbtContexte_Recherche
        '
        Me.rbtContexte_Recherche.AltKey = Nothing
        Me.rbtContexte_Recherche.Code_Localisation = "_#2553"
        Me.rbtContexte_Recherche.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Recherche.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Recherche.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Recherche.Image = Nothing
        Me.rbtContexte_Recherche.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Recherche.SmallImage = My.Resources.Images.edit_rechercher16
        Me.rbtContexte_Recherche.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Recherche.Tag = Nothing
        Me.rbtContexte_Recherche.Text = "Les tâches de la recherche courante"
        Me.rbtContexte_Recherche.ToolTip = Nothing
        Me.rbtContexte_Recherche.ToolTipImage = Nothing
        Me.rbtContexte_Recherche.ToolTipTitle = Nothing
        Me.rbtContexte_Recherche.Value = "100"
        '
        'rbtContexte_Alerte
        '
        Me.rbtContexte_Alerte.AltKey = Nothing
        Me.rbtContexte_Alerte.Code_Localisation = "_#1609"
        Me.rbtContexte_Alerte.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Alerte.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Alerte.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Alerte.Image = Nothing
        Me.rbtContexte_Alerte.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Alerte.SmallImage = CType(resources.GetObject("rbtContexte_Alerte.SmallImage"), System.Drawing.Image)
        Me.rbtContexte_Alerte.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Alerte.Tag = Nothing
        Me.rbtContexte_Alerte.Text = "Les tâches en alerte"
        Me.rbtContexte_Alerte.ToolTip = Nothing
        Me.rbtContexte_Alerte.ToolTipImage = Nothing
        Me.rbtContexte_Alerte.ToolTipTitle = Nothing
        Me.rbtContexte_Alerte.Value = "103"
        '
        'rbtContexte_Retard
        '
        Me.rbtContexte_Retard.AltKey = Nothing
        Me.rbtContexte_Retard.Code_Localisation = "_#1611"
        Me.rbtContexte_Retard.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Retard.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Retard.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Retard.Image = Nothing
        Me.rbtContexte_Retard.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Retard.SmallImage = CType(resources.GetObject("rbtContexte_Retard.SmallImage"), System.Drawing.Image)
        Me.rbtContexte_Retard.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Retard.Tag = Nothing
        Me.rbtContexte_Retard.Text = "Les tâches en retard"
        Me.rbtContexte_Retard.ToolTip = Nothing
        Me.rbtContexte_Retard.ToolTipImage = Nothing
        Me.rbtContexte_Retard.ToolTipTitle = Nothing
        Me.rbtContexte_Retard.Value = "101"
        '
        'rbtContexte_Risque_Retard
        '
        Me.rbtContexte_Risque_Retard.AltKey = Nothing
        Me.rbtContexte_Risque_Retard.Code_Localisation = "_#2554"
        Me.rbtContexte_Risque_Retard.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Risque_Retard.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Risque_Retard.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Risque_Retard.Image = Nothing
        Me.rbtContexte_Risque_Retard.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Risque_Retard.SmallImage = CType(resources.GetObject("rbtContexte_Risque_Retard.SmallImage"), System.Drawing.Image)
        Me.rbtContexte_Risque_Retard.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Risque_Retard.Tag = Nothing
        Me.rbtContexte_Risque_Retard.Text = "Les tâches risquant d'être en retard"
        Me.rbtContexte_Risque_Retard.ToolTip = Nothing
        Me.rbtContexte_Risque_Retard.ToolTipImage = Nothing
        Me.rbtContexte_Risque_Retard.ToolTipTitle = Nothing
        Me.rbtContexte_Risque_Retard.Value = "102"
        '
        'rbtContexte_Alerte_Cycle
        '
        Me.rbtContexte_Alerte_Cycle.AltKey = Nothing
        Me.rbtContexte_Alerte_Cycle.Code_Localisation = "_#2555"
        Me.rbtContexte_Alerte_Cycle.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Alerte_Cycle.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Alerte_Cycle.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Alerte_Cycle.Image = Nothing
        Me.rbtContexte_Alerte_Cycle.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Alerte_Cycle.SmallImage = CType(resources.GetObject("rbtContexte_Alerte_Cycle.SmallImage"), System.Drawing.Image)
        Me.rbtContexte_Alerte_Cycle.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Alerte_Cycle.Tag = Nothing
        Me.rbtContexte_Alerte_Cycle.Text = "Les tâches en alerte cycle"
        Me.rbtContexte_Alerte_Cycle.ToolTip = Nothing
        Me.rbtContexte_Alerte_Cycle.ToolTipImage = Nothing
        Me.rbtContexte_Alerte_Cycle.ToolTipTitle = Nothing
        Me.rbtContexte_Alerte_Cycle.Value = "104"
        '
        'rbtContexte_Toutes_Tache
        '
        Me.rbtContexte_Toutes_Tache.AltKey = Nothing
        Me.rbtContexte_Toutes_Tache.Code_Localisation = "_#0306"
        Me.rbtContexte_Toutes_Tache.Code_Localisation_ToolTip = "_#0000"
        Me.rbtContexte_Toutes_Tache.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtContexte_Toutes_Tache.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtContexte_Toutes_Tache.Image = Nothing
        Me.rbtContexte_Toutes_Tache.PositionSectionMenu = CType(0, Byte)
        Me.rbtContexte_Toutes_Tache.SmallImage = CType(resources.GetObject("rbtContexte_Toutes_Tache.SmallImage"), System.Drawing.Image)
        Me.rbtContexte_Toutes_Tache.Style = System.Windows.Forms.RibbonButtonStyle.Normal
        Me.rbtContexte_Toutes_Tache.Tag = Nothing
        Me.rbtContexte_Toutes_Tache.Text = "Toutes les tâches"
        Me.rbtContexte_Toutes_Tache.ToolTip = Nothing
        Me.rbtContexte_Toutes_Tache.ToolTipImage = Nothing
        Me.rbtContexte_Toutes_Tache.ToolTipTitle = Nothing
        Me.rbtContexte_Toutes_Tache.Value = "105"
        '
        'rbtAccueil_Selectionner
        '
        Me.rbtAccueil_Selectionner.AltKey = Nothing
        Me.rbtAccueil_Selectionner.Code_Localisation = "_#2556"
        Me.rbtAccueil_Selectionner.Code_Localisation_ToolTip = "_#2866"
        Me.rbtAccueil_Selectionner.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Down
        Me.rbtAccueil_Selectionner.DropDownArrowSize = New System.Drawing.Size(5, 3)
        Me.rbtAccueil_Selectionner.DropDownItems.Add(Me.rbt_Selectionner)
        Me.rbtAccueil_Selectionner.DropDownItems.Add(Me.rbt_Planifier_Taches)
        Me.rbtAccueil_Selectionner.DropDownItems.Add(Me.rbt_Deplanifier_Taches)
        Me.rbtAccueil_Selectionner.DropDownItems.Add(Me.rbt_Terminer_Taches)
        Me.rbtAccueil_Selectionner.Image = Nothing
        Me.rbtAccueil_Selectionner.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.rbtAccueil_Selectionner.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.rbtAccueil_Selectionner.PositionSectionMenu = CType(0, Byte)
        Me.rbtAccueil_Selectionner.SmallImage = My.Resources.Images.select16

    End Sub

End Class
