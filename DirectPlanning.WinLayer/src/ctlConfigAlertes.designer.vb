<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlConfigAlertes
    Inherits DirectPlanning.WinLayer.ctlConfigBase

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlConfigAlertes))
        Me.lin_Alerte_autres = New CalreVo.Controls.VSLine
        Me.txt_Couleur_manuelle = New CalreVo.Controls.VSTextBox
        Me.txt_Couleur_cycle = New CalreVo.Controls.VSTextBox
        Me.txt_Couleur_risque_trop_tard = New CalreVo.Controls.VSTextBox
        Me.txt_Couleur_trop_tard = New CalreVo.Controls.VSTextBox
        Me.txt_Couleur_trop_tot = New CalreVo.Controls.VSTextBox
        Me.txt_Delta_risque_trop_tard = New CalreVo.Controls.VSTextBox
        Me.txt_Delta_trop_tard = New CalreVo.Controls.VSTextBox
        Me.txt_Delta_trop_tot = New CalreVo.Controls.VSTextBox
        Me.lbl_risque_trop_tard_2 = New System.Windows.Forms.Label
        Me.lbl_trop_tard_2 = New System.Windows.Forms.Label
        Me.lbl_risque_trop_tard_1 = New System.Windows.Forms.Label
        Me.lbl_trop_tard_1 = New System.Windows.Forms.Label
        Me.lbl_trop_tot_2 = New System.Windows.Forms.Label
        Me.lbl_trop_tot_1 = New System.Windows.Forms.Label
        Me.chk_Alerte_trop_tard = New System.Windows.Forms.CheckBox
        Me.chk_Alerte_risque_trop_tard = New System.Windows.Forms.CheckBox
        Me.chk_Alerte_trop_tot = New System.Windows.Forms.CheckBox
        Me.lin_Alerte_Description = New CalreVo.Controls.VSLine
        Me.tps_Delta_Trop_Tot = New CalreVo.Controls.VSUniteTextBox
        Me.tps_Delta_Trop_Tard = New CalreVo.Controls.VSUniteTextBox
        Me.tps_Delta_Risque_Trop_Tard = New CalreVo.Controls.VSUniteTextBox
        Me.Panel_couleurs1 = New System.Windows.Forms.Panel
        Me.Panel_couleurs2 = New System.Windows.Forms.Panel
        Me.Panel_couleurs3 = New System.Windows.Forms.Panel
        Me.Panel_couleurs1.SuspendLayout()
        Me.Panel_couleurs2.SuspendLayout()
        Me.Panel_couleurs3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lin_Alerte_autres
        '
        Me.lin_Alerte_autres.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lin_Alerte_autres.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Alerte_autres.Location = New System.Drawing.Point(6, 6)
        Me.lin_Alerte_autres.Name = "lin_Alerte_autres"
        Me.lin_Alerte_autres.Size = New System.Drawing.Size(632, 25)
        Me.lin_Alerte_autres.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLINE_STYLE_PROCHE_GAUCHE
        Me.lin_Alerte_autres.TabIndex = 31
        Me.lin_Alerte_autres.TabStop = False
        Me.lin_Alerte_autres.Text = "Autres couleurs d'alertes"
        '
        'txt_Couleur_manuelle
        '
        Me.txt_Couleur_manuelle.Autoscaling = True
        Me.txt_Couleur_manuelle.BoxWidth = 120
        Me.txt_Couleur_manuelle.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Couleur_manuelle.LabelText = "xxx"
        Me.txt_Couleur_manuelle.Location = New System.Drawing.Point(42, 47)
        Me.txt_Couleur_manuelle.MinValue = -2147483648
        Me.txt_Couleur_manuelle.Name = "txt_Couleur_manuelle"
        Me.txt_Couleur_manuelle.RbtnImage = CType(resources.GetObject("txt_Couleur_manuelle.RbtnImage"), System.Drawing.Image)
        Me.txt_Couleur_manuelle.RbtnVisible = True
        Me.txt_Couleur_manuelle.ReadOnly = True
        Me.txt_Couleur_manuelle.Size = New System.Drawing.Size(398, 20)
        Me.txt_Couleur_manuelle.TabIndex = 32
        '
        'txt_Couleur_cycle
        '
        Me.txt_Couleur_cycle.Autoscaling = True
        Me.txt_Couleur_cycle.BoxWidth = 120
        Me.txt_Couleur_cycle.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Couleur_cycle.LabelText = "xxx"
        Me.txt_Couleur_cycle.Location = New System.Drawing.Point(42, 86)
        Me.txt_Couleur_cycle.MinValue = -2147483648
        Me.txt_Couleur_cycle.Name = "txt_Couleur_cycle"
        Me.txt_Couleur_cycle.RbtnImage = CType(resources.GetObject("txt_Couleur_cycle.RbtnImage"), System.Drawing.Image)
        Me.txt_Couleur_cycle.RbtnVisible = True
        Me.txt_Couleur_cycle.ReadOnly = True
        Me.txt_Couleur_cycle.Size = New System.Drawing.Size(398, 20)
        Me.txt_Couleur_cycle.TabIndex = 34
        '
        'txt_Couleur_risque_trop_tard
        '
        Me.txt_Couleur_risque_trop_tard.Autoscaling = True
        Me.txt_Couleur_risque_trop_tard.BoxWidth = 120
        Me.txt_Couleur_risque_trop_tard.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Couleur_risque_trop_tard.Location = New System.Drawing.Point(299, 4)
        Me.txt_Couleur_risque_trop_tard.MinValue = -2147483648
        Me.txt_Couleur_risque_trop_tard.Name = "txt_Couleur_risque_trop_tard"
        Me.txt_Couleur_risque_trop_tard.RbtnImage = CType(resources.GetObject("txt_Couleur_risque_trop_tard.RbtnImage"), System.Drawing.Image)
        Me.txt_Couleur_risque_trop_tard.RbtnVisible = True
        Me.txt_Couleur_risque_trop_tard.ReadOnly = True
        Me.txt_Couleur_risque_trop_tard.Size = New System.Drawing.Size(141, 20)
        Me.txt_Couleur_risque_trop_tard.TabIndex = 28
        '
        'txt_Couleur_trop_tard
        '
        Me.txt_Couleur_trop_tard.Autoscaling = True
        Me.txt_Couleur_trop_tard.BoxWidth = 120
        Me.txt_Couleur_trop_tard.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Couleur_trop_tard.Location = New System.Drawing.Point(299, 87)
        Me.txt_Couleur_trop_tard.MinValue = -2147483648
        Me.txt_Couleur_trop_tard.Name = "txt_Couleur_trop_tard"
        Me.txt_Couleur_trop_tard.RbtnImage = CType(resources.GetObject("txt_Couleur_trop_tard.RbtnImage"), System.Drawing.Image)
        Me.txt_Couleur_trop_tard.RbtnVisible = True
        Me.txt_Couleur_trop_tard.ReadOnly = True
        Me.txt_Couleur_trop_tard.Size = New System.Drawing.Size(141, 20)
        Me.txt_Couleur_trop_tard.TabIndex = 22
        '
        'txt_Couleur_trop_tot
        '
        Me.txt_Couleur_trop_tot.Autoscaling = True
        Me.txt_Couleur_trop_tot.BoxWidth = 120
        Me.txt_Couleur_trop_tot.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Couleur_trop_tot.Location = New System.Drawing.Point(299, 20)
        Me.txt_Couleur_trop_tot.MinValue = -2147483648
        Me.txt_Couleur_trop_tot.Name = "txt_Couleur_trop_tot"
        Me.txt_Couleur_trop_tot.RbtnImage = CType(resources.GetObject("txt_Couleur_trop_tot.RbtnImage"), System.Drawing.Image)
        Me.txt_Couleur_trop_tot.RbtnVisible = True
        Me.txt_Couleur_trop_tot.ReadOnly = True
        Me.txt_Couleur_trop_tot.Size = New System.Drawing.Size(141, 20)
        Me.txt_Couleur_trop_tot.TabIndex = 16
        '
        'txt_Delta_risque_trop_tard
        '
        Me.txt_Delta_risque_trop_tard.Autoscaling = True
        Me.txt_Delta_risque_trop_tard.BoxDataType = CalreVo.Controls.eTextBoxDataType.VSDATATYPE_INTEGER
        Me.txt_Delta_risque_trop_tard.BoxWidth = 40
        Me.txt_Delta_risque_trop_tard.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Delta_risque_trop_tard.LabelText = "xxx"
        Me.txt_Delta_risque_trop_tard.Location = New System.Drawing.Point(189, 23)
        Me.txt_Delta_risque_trop_tard.MaxValue = 9999
        Me.txt_Delta_risque_trop_tard.Name = "txt_Delta_risque_trop_tard"
        Me.txt_Delta_risque_trop_tard.Size = New System.Drawing.Size(40, 20)
        Me.txt_Delta_risque_trop_tard.TabIndex = 30
        Me.txt_Delta_risque_trop_tard.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Delta_risque_trop_tard.ZeroValue = CalreVo.Controls.eTextBoxZero.VSZERO_INTERDIT
        '
        'txt_Delta_trop_tard
        '
        Me.txt_Delta_trop_tard.Autoscaling = True
        Me.txt_Delta_trop_tard.BoxDataType = CalreVo.Controls.eTextBoxDataType.VSDATATYPE_INTEGER
        Me.txt_Delta_trop_tard.BoxWidth = 40
        Me.txt_Delta_trop_tard.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Delta_trop_tard.LabelText = "xxx"
        Me.txt_Delta_trop_tard.Location = New System.Drawing.Point(189, 111)
        Me.txt_Delta_trop_tard.MaxValue = 9999
        Me.txt_Delta_trop_tard.Name = "txt_Delta_trop_tard"
        Me.txt_Delta_trop_tard.Size = New System.Drawing.Size(40, 20)
        Me.txt_Delta_trop_tard.TabIndex = 24
        Me.txt_Delta_trop_tard.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Delta_trop_tard.ZeroValue = CalreVo.Controls.eTextBoxZero.VSZERO_INTERDIT
        '
        'txt_Delta_trop_tot
        '
        Me.txt_Delta_trop_tot.Autoscaling = True
        Me.txt_Delta_trop_tot.BoxDataType = CalreVo.Controls.eTextBoxDataType.VSDATATYPE_INTEGER
        Me.txt_Delta_trop_tot.BoxWidth = 40
        Me.txt_Delta_trop_tot.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Delta_trop_tot.LabelText = "xxx"
        Me.txt_Delta_trop_tot.Location = New System.Drawing.Point(189, 44)
        Me.txt_Delta_trop_tot.MaxValue = 9999
        Me.txt_Delta_trop_tot.Name = "txt_Delta_trop_tot"
        Me.txt_Delta_trop_tot.Size = New System.Drawing.Size(40, 20)
        Me.txt_Delta_trop_tot.TabIndex = 18
        Me.txt_Delta_trop_tot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Delta_trop_tot.ZeroValue = CalreVo.Controls.eTextBoxZero.VSZERO_INTERDIT
        '
        'lbl_risque_trop_tard_2
        '
        Me.lbl_risque_trop_tard_2.AutoSize = True
        Me.lbl_risque_trop_tard_2.Location = New System.Drawing.Point(258, 28)
        Me.lbl_risque_trop_tard_2.Name = "lbl_risque_trop_tard_2"
        Me.lbl_risque_trop_tard_2.Size = New System.Drawing.Size(39, 13)
        Me.lbl_risque_trop_tard_2.TabIndex = 22
        Me.lbl_risque_trop_tard_2.Text = "Label1"
        '
        'lbl_trop_tard_2
        '
        Me.lbl_trop_tard_2.AutoSize = True
        Me.lbl_trop_tard_2.Location = New System.Drawing.Point(258, 115)
        Me.lbl_trop_tard_2.Name = "lbl_trop_tard_2"
        Me.lbl_trop_tard_2.Size = New System.Drawing.Size(39, 13)
        Me.lbl_trop_tard_2.TabIndex = 21
        Me.lbl_trop_tard_2.Text = "Label1"
        '
        'lbl_risque_trop_tard_1
        '
        Me.lbl_risque_trop_tard_1.AutoSize = True
        Me.lbl_risque_trop_tard_1.Location = New System.Drawing.Point(62, 28)
        Me.lbl_risque_trop_tard_1.Name = "lbl_risque_trop_tard_1"
        Me.lbl_risque_trop_tard_1.Size = New System.Drawing.Size(39, 13)
        Me.lbl_risque_trop_tard_1.TabIndex = 18
        Me.lbl_risque_trop_tard_1.Text = "Label1"
        '
        'lbl_trop_tard_1
        '
        Me.lbl_trop_tard_1.AutoSize = True
        Me.lbl_trop_tard_1.Location = New System.Drawing.Point(62, 115)
        Me.lbl_trop_tard_1.Name = "lbl_trop_tard_1"
        Me.lbl_trop_tard_1.Size = New System.Drawing.Size(39, 13)
        Me.lbl_trop_tard_1.TabIndex = 17
        Me.lbl_trop_tard_1.Text = "Label1"
        '
        'lbl_trop_tot_2
        '
        Me.lbl_trop_tot_2.AutoSize = True
        Me.lbl_trop_tot_2.Location = New System.Drawing.Point(258, 48)
        Me.lbl_trop_tot_2.Name = "lbl_trop_tot_2"
        Me.lbl_trop_tot_2.Size = New System.Drawing.Size(39, 13)
        Me.lbl_trop_tot_2.TabIndex = 20
        Me.lbl_trop_tot_2.Text = "Label1"
        '
        'lbl_trop_tot_1
        '
        Me.lbl_trop_tot_1.AutoSize = True
        Me.lbl_trop_tot_1.Location = New System.Drawing.Point(62, 48)
        Me.lbl_trop_tot_1.Name = "lbl_trop_tot_1"
        Me.lbl_trop_tot_1.Size = New System.Drawing.Size(39, 13)
        Me.lbl_trop_tot_1.TabIndex = 19
        Me.lbl_trop_tot_1.Text = "Label1"
        '
        'chk_Alerte_trop_tard
        '
        Me.chk_Alerte_trop_tard.AutoSize = True
        Me.chk_Alerte_trop_tard.Location = New System.Drawing.Point(42, 87)
        Me.chk_Alerte_trop_tard.Name = "chk_Alerte_trop_tard"
        Me.chk_Alerte_trop_tard.Size = New System.Drawing.Size(65, 17)
        Me.chk_Alerte_trop_tard.TabIndex = 20
        Me.chk_Alerte_trop_tard.Text = "trop tard"
        Me.chk_Alerte_trop_tard.UseVisualStyleBackColor = True
        '
        'chk_Alerte_risque_trop_tard
        '
        Me.chk_Alerte_risque_trop_tard.AutoSize = True
        Me.chk_Alerte_risque_trop_tard.Location = New System.Drawing.Point(42, 2)
        Me.chk_Alerte_risque_trop_tard.Name = "chk_Alerte_risque_trop_tard"
        Me.chk_Alerte_risque_trop_tard.Size = New System.Drawing.Size(96, 17)
        Me.chk_Alerte_risque_trop_tard.TabIndex = 26
        Me.chk_Alerte_risque_trop_tard.Text = "risque trop tard"
        Me.chk_Alerte_risque_trop_tard.UseVisualStyleBackColor = True
        '
        'chk_Alerte_trop_tot
        '
        Me.chk_Alerte_trop_tot.AutoSize = True
        Me.chk_Alerte_trop_tot.Location = New System.Drawing.Point(42, 20)
        Me.chk_Alerte_trop_tot.Name = "chk_Alerte_trop_tot"
        Me.chk_Alerte_trop_tot.Size = New System.Drawing.Size(59, 17)
        Me.chk_Alerte_trop_tot.TabIndex = 14
        Me.chk_Alerte_trop_tot.Text = "trop tot"
        Me.chk_Alerte_trop_tot.UseVisualStyleBackColor = True
        '
        'lin_Alerte_Description
        '
        Me.lin_Alerte_Description.Dock = System.Windows.Forms.DockStyle.Top
        Me.lin_Alerte_Description.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Alerte_Description.Location = New System.Drawing.Point(0, 0)
        Me.lin_Alerte_Description.Name = "lin_Alerte_Description"
        Me.lin_Alerte_Description.Size = New System.Drawing.Size(651, 25)
        Me.lin_Alerte_Description.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLINE_STYLE_PROCHE_GAUCHE
        Me.lin_Alerte_Description.TabIndex = 32
        Me.lin_Alerte_Description.TabStop = False
        Me.lin_Alerte_Description.Text = "Autres couleurs"
        '
        'tps_Delta_Trop_Tot
        '
        Me.tps_Delta_Trop_Tot.Autoscaling = True
        Me.tps_Delta_Trop_Tot.BoxDataType = CalreVo.Controls.eUniteBoxDataType.VSUNITEBOXDATATYPE_DECIMAL
        Me.tps_Delta_Trop_Tot.BoxWidth = 50
        Me.tps_Delta_Trop_Tot.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Delta_Trop_Tot.LabelUnite = ""
        Me.tps_Delta_Trop_Tot.Location = New System.Drawing.Point(189, 44)
        Me.tps_Delta_Trop_Tot.Name = "tps_Delta_Trop_Tot"
        Me.tps_Delta_Trop_Tot.Size = New System.Drawing.Size(53, 21)
        Me.tps_Delta_Trop_Tot.TabIndex = 18
        Me.tps_Delta_Trop_Tot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Delta_Trop_Tot.Valeur = Nothing
        '
        'tps_Delta_Trop_Tard
        '
        Me.tps_Delta_Trop_Tard.Autoscaling = True
        Me.tps_Delta_Trop_Tard.BoxDataType = CalreVo.Controls.eUniteBoxDataType.VSUNITEBOXDATATYPE_DECIMAL
        Me.tps_Delta_Trop_Tard.BoxWidth = 50
        Me.tps_Delta_Trop_Tard.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Delta_Trop_Tard.LabelUnite = ""
        Me.tps_Delta_Trop_Tard.Location = New System.Drawing.Point(189, 111)
        Me.tps_Delta_Trop_Tard.Name = "tps_Delta_Trop_Tard"
        Me.tps_Delta_Trop_Tard.Size = New System.Drawing.Size(53, 21)
        Me.tps_Delta_Trop_Tard.TabIndex = 24
        Me.tps_Delta_Trop_Tard.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Delta_Trop_Tard.Valeur = Nothing
        '
        'tps_Delta_Risque_Trop_Tard
        '
        Me.tps_Delta_Risque_Trop_Tard.Autoscaling = True
        Me.tps_Delta_Risque_Trop_Tard.BoxDataType = CalreVo.Controls.eUniteBoxDataType.VSUNITEBOXDATATYPE_DECIMAL
        Me.tps_Delta_Risque_Trop_Tard.BoxWidth = 50
        Me.tps_Delta_Risque_Trop_Tard.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Delta_Risque_Trop_Tard.LabelUnite = ""
        Me.tps_Delta_Risque_Trop_Tard.Location = New System.Drawing.Point(189, 23)
        Me.tps_Delta_Risque_Trop_Tard.Name = "tps_Delta_Risque_Trop_Tard"
        Me.tps_Delta_Risque_Trop_Tard.Size = New System.Drawing.Size(53, 21)
        Me.tps_Delta_Risque_Trop_Tard.TabIndex = 30
        Me.tps_Delta_Risque_Trop_Tard.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Delta_Risque_Trop_Tard.Valeur = Nothing
        '
        'Panel_couleurs1
        '
        Me.Panel_couleurs1.Controls.Add(Me.tps_Delta_Trop_Tard)
        Me.Panel_couleurs1.Controls.Add(Me.tps_Delta_Trop_Tot)
        Me.Panel_couleurs1.Controls.Add(Me.txt_Couleur_trop_tard)
        Me.Panel_couleurs1.Controls.Add(Me.txt_Couleur_trop_tot)
        Me.Panel_couleurs1.Controls.Add(Me.txt_Delta_trop_tard)
        Me.Panel_couleurs1.Controls.Add(Me.txt_Delta_trop_tot)
        Me.Panel_couleurs1.Controls.Add(Me.lbl_trop_tard_2)
        Me.Panel_couleurs1.Controls.Add(Me.lbl_trop_tard_1)
        Me.Panel_couleurs1.Controls.Add(Me.lbl_trop_tot_2)
        Me.Panel_couleurs1.Controls.Add(Me.lbl_trop_tot_1)
        Me.Panel_couleurs1.Controls.Add(Me.chk_Alerte_trop_tard)
        Me.Panel_couleurs1.Controls.Add(Me.chk_Alerte_trop_tot)
        Me.Panel_couleurs1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_couleurs1.Location = New System.Drawing.Point(0, 25)
        Me.Panel_couleurs1.Name = "Panel_couleurs1"
        Me.Panel_couleurs1.Size = New System.Drawing.Size(651, 143)
        Me.Panel_couleurs1.TabIndex = 38
        '
        'Panel_couleurs2
        '
        Me.Panel_couleurs2.Controls.Add(Me.chk_Alerte_risque_trop_tard)
        Me.Panel_couleurs2.Controls.Add(Me.lbl_risque_trop_tard_1)
        Me.Panel_couleurs2.Controls.Add(Me.lbl_risque_trop_tard_2)
        Me.Panel_couleurs2.Controls.Add(Me.tps_Delta_Risque_Trop_Tard)
        Me.Panel_couleurs2.Controls.Add(Me.txt_Delta_risque_trop_tard)
        Me.Panel_couleurs2.Controls.Add(Me.txt_Couleur_risque_trop_tard)
        Me.Panel_couleurs2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_couleurs2.Location = New System.Drawing.Point(0, 168)
        Me.Panel_couleurs2.Name = "Panel_couleurs2"
        Me.Panel_couleurs2.Size = New System.Drawing.Size(651, 51)
        Me.Panel_couleurs2.TabIndex = 39
        '
        'Panel_couleurs3
        '
        Me.Panel_couleurs3.Controls.Add(Me.txt_Couleur_cycle)
        Me.Panel_couleurs3.Controls.Add(Me.txt_Couleur_manuelle)
        Me.Panel_couleurs3.Controls.Add(Me.lin_Alerte_autres)
        Me.Panel_couleurs3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_couleurs3.Location = New System.Drawing.Point(0, 219)
        Me.Panel_couleurs3.Name = "Panel_couleurs3"
        Me.Panel_couleurs3.Size = New System.Drawing.Size(651, 123)
        Me.Panel_couleurs3.TabIndex = 40
        '
        'ctlConfigAlertes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.Panel_couleurs3)
        Me.Controls.Add(Me.Panel_couleurs2)
        Me.Controls.Add(Me.Panel_couleurs1)
        Me.Controls.Add(Me.lin_Alerte_Description)
        Me.MinimumSize = New System.Drawing.Size(640, 320)
        Me.Name = "ctlConfigAlertes"
        Me.Size = New System.Drawing.Size(651, 342)
        Me.Panel_couleurs1.ResumeLayout(False)
        Me.Panel_couleurs1.PerformLayout()
        Me.Panel_couleurs2.ResumeLayout(False)
        Me.Panel_couleurs2.PerformLayout()
        Me.Panel_couleurs3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lin_Alerte_autres As CalreVo.Controls.VSLine
    Friend WithEvents txt_Couleur_manuelle As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Couleur_cycle As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Couleur_risque_trop_tard As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Couleur_trop_tard As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Couleur_trop_tot As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Delta_risque_trop_tard As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Delta_trop_tard As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Delta_trop_tot As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_risque_trop_tard_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_trop_tard_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_risque_trop_tard_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_trop_tard_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_trop_tot_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_trop_tot_1 As System.Windows.Forms.Label
    Friend WithEvents chk_Alerte_trop_tard As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Alerte_risque_trop_tard As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Alerte_trop_tot As System.Windows.Forms.CheckBox
    Friend WithEvents lin_Alerte_Description As CalreVo.Controls.VSLine
    Friend WithEvents tps_Delta_Trop_Tot As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Delta_Trop_Tard As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Delta_Risque_Trop_Tard As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents Panel_couleurs1 As System.Windows.Forms.Panel
    Friend WithEvents Panel_couleurs2 As System.Windows.Forms.Panel
    Friend WithEvents Panel_couleurs3 As System.Windows.Forms.Panel

End Class
