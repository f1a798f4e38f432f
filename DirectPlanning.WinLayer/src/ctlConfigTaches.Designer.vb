<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlConfigTaches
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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ln_ZoneConfigurables = New CalreVo.Controls.VSLine()
        Me.ZP_10 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_9 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_8 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_7 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_6 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_5 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_4 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_3 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_2 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.ZP_1 = New DirectPlanning.WinLayer.ctlZoneParametrable()
        Me.pnl_Caract = New System.Windows.Forms.Panel()
        Me.lbl_Activer_Realiser = New System.Windows.Forms.Label()
        Me.rdo_Duree_Effective = New System.Windows.Forms.RadioButton()
        Me.rdo_Duree_Theorique = New System.Windows.Forms.RadioButton()
        Me.ln_Machines = New CalreVo.Controls.VSLine()
        Me.chk_Activer_Transition = New CalreVo.Controls.VSCheckBox()
        Me.chk_Activer_Qte_Realiser = New CalreVo.Controls.VSCheckBox()
        Me.rdo_ = New System.Windows.Forms.RadioButton()
        Me.pnl_Contraintes = New System.Windows.Forms.Panel()
        Me.dte_Reception_prevue = New CalreVo.Controls.VSDateTimeBox()
        Me.dte_Plus_Tard = New CalreVo.Controls.VSDateTimeBox()
        Me.dte_Plus_Tot = New CalreVo.Controls.VSDateTimeBox()
        Me.pnl_Heure_Service = New System.Windows.Forms.Panel()
        Me.dte_Duree_Tache_Defaut = New CalreVo.Controls.VSUniteTextBox()
        Me.dte_Pas_Elementaire = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_Date_au_plus = New CalreVo.Controls.VSLine()
        Me.Panel2.SuspendLayout
        Me.pnl_Caract.SuspendLayout
        Me.pnl_Contraintes.SuspendLayout
        Me.pnl_Heure_Service.SuspendLayout
        Me.SuspendLayout
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.ln_ZoneConfigurables)
        Me.Panel2.Controls.Add(Me.ZP_10)
        Me.Panel2.Controls.Add(Me.ZP_9)
        Me.Panel2.Controls.Add(Me.ZP_8)
        Me.Panel2.Controls.Add(Me.ZP_7)
        Me.Panel2.Controls.Add(Me.ZP_6)
        Me.Panel2.Controls.Add(Me.ZP_5)
        Me.Panel2.Controls.Add(Me.ZP_4)
        Me.Panel2.Controls.Add(Me.ZP_3)
        Me.Panel2.Controls.Add(Me.ZP_2)
        Me.Panel2.Controls.Add(Me.ZP_1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(640, 290)
        Me.Panel2.TabIndex = 1
        '
        'ln_ZoneConfigurables
        '
        Me.ln_ZoneConfigurables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ln_ZoneConfigurables.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.ln_ZoneConfigurables.Location = New System.Drawing.Point(4, 3)
        Me.ln_ZoneConfigurables.Name = "ln_ZoneConfigurables"
        Me.ln_ZoneConfigurables.Size = New System.Drawing.Size(633, 24)
        Me.ln_ZoneConfigurables.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLine_STYLE_1
        Me.ln_ZoneConfigurables.TabIndex = 2
        Me.ln_ZoneConfigurables.TabStop = false
        Me.ln_ZoneConfigurables.Text = "Zones configurables du détail de tâche"
        '
        'ZP_10
        '
        Me.ZP_10.ComboBoxWidth = 130
        Me.ZP_10.ComboWidth = 177
        Me.ZP_10.LabelNomZone = "Zone configurable %1"
        Me.ZP_10.LabelTypeDeZone = "de type"
        Me.ZP_10.Location = New System.Drawing.Point(4, 256)
        Me.ZP_10.Maxlength = 100
        Me.ZP_10.Name = "ZP_10"
        Me.ZP_10.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_10
        Me.ZP_10.Size = New System.Drawing.Size(600, 25)
        Me.ZP_10.TabIndex = 10
        Me.ZP_10.TextBoxWidth = 200
        Me.ZP_10.TextWidth = 400
        Me.ZP_10.Valeur_Initiale = ""
        '
        'ZP_9
        '
        Me.ZP_9.ComboBoxWidth = 130
        Me.ZP_9.ComboWidth = 177
        Me.ZP_9.LabelNomZone = "Zone configurable %1"
        Me.ZP_9.LabelTypeDeZone = "de type"
        Me.ZP_9.Location = New System.Drawing.Point(4, 230)
        Me.ZP_9.Maxlength = 100
        Me.ZP_9.Name = "ZP_9"
        Me.ZP_9.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_9
        Me.ZP_9.Size = New System.Drawing.Size(600, 25)
        Me.ZP_9.TabIndex = 9
        Me.ZP_9.TextBoxWidth = 200
        Me.ZP_9.TextWidth = 400
        Me.ZP_9.Valeur_Initiale = ""
        '
        'ZP_8
        '
        Me.ZP_8.ComboBoxWidth = 130
        Me.ZP_8.ComboWidth = 177
        Me.ZP_8.LabelNomZone = "Zone configurable %1"
        Me.ZP_8.LabelTypeDeZone = "de type"
        Me.ZP_8.Location = New System.Drawing.Point(4, 204)
        Me.ZP_8.Maxlength = 100
        Me.ZP_8.Name = "ZP_8"
        Me.ZP_8.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_8
        Me.ZP_8.Size = New System.Drawing.Size(600, 25)
        Me.ZP_8.TabIndex = 8
        Me.ZP_8.TextBoxWidth = 200
        Me.ZP_8.TextWidth = 400
        Me.ZP_8.Valeur_Initiale = ""
        '
        'ZP_7
        '
        Me.ZP_7.ComboBoxWidth = 130
        Me.ZP_7.ComboWidth = 177
        Me.ZP_7.LabelNomZone = "Zone configurable %1"
        Me.ZP_7.LabelTypeDeZone = "de type"
        Me.ZP_7.Location = New System.Drawing.Point(4, 178)
        Me.ZP_7.Maxlength = 100
        Me.ZP_7.Name = "ZP_7"
        Me.ZP_7.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_7
        Me.ZP_7.Size = New System.Drawing.Size(600, 25)
        Me.ZP_7.TabIndex = 7
        Me.ZP_7.TextBoxWidth = 200
        Me.ZP_7.TextWidth = 400
        Me.ZP_7.Valeur_Initiale = ""
        '
        'ZP_6
        '
        Me.ZP_6.ComboBoxWidth = 130
        Me.ZP_6.ComboWidth = 177
        Me.ZP_6.LabelNomZone = "Zone configurable %1"
        Me.ZP_6.LabelTypeDeZone = "de type"
        Me.ZP_6.Location = New System.Drawing.Point(4, 154)
        Me.ZP_6.Maxlength = 100
        Me.ZP_6.Name = "ZP_6"
        Me.ZP_6.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_6
        Me.ZP_6.Size = New System.Drawing.Size(600, 25)
        Me.ZP_6.TabIndex = 6
        Me.ZP_6.TextBoxWidth = 200
        Me.ZP_6.TextWidth = 400
        Me.ZP_6.Valeur_Initiale = ""
        '
        'ZP_5
        '
        Me.ZP_5.ComboBoxWidth = 130
        Me.ZP_5.ComboWidth = 177
        Me.ZP_5.LabelNomZone = "Zone configurable %1"
        Me.ZP_5.LabelTypeDeZone = "de type"
        Me.ZP_5.Location = New System.Drawing.Point(4, 128)
        Me.ZP_5.Maxlength = 100
        Me.ZP_5.Name = "ZP_5"
        Me.ZP_5.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_5
        Me.ZP_5.Size = New System.Drawing.Size(600, 25)
        Me.ZP_5.TabIndex = 5
        Me.ZP_5.TextBoxWidth = 200
        Me.ZP_5.TextWidth = 400
        Me.ZP_5.Valeur_Initiale = ""
        '
        'ZP_4
        '
        Me.ZP_4.ComboBoxWidth = 130
        Me.ZP_4.ComboWidth = 177
        Me.ZP_4.LabelNomZone = "Zone configurable %1"
        Me.ZP_4.LabelTypeDeZone = "de type"
        Me.ZP_4.Location = New System.Drawing.Point(4, 102)
        Me.ZP_4.Maxlength = 100
        Me.ZP_4.Name = "ZP_4"
        Me.ZP_4.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_4
        Me.ZP_4.Size = New System.Drawing.Size(600, 25)
        Me.ZP_4.TabIndex = 4
        Me.ZP_4.TextBoxWidth = 200
        Me.ZP_4.TextWidth = 400
        Me.ZP_4.Valeur_Initiale = ""
        '
        'ZP_3
        '
        Me.ZP_3.ComboBoxWidth = 130
        Me.ZP_3.ComboWidth = 177
        Me.ZP_3.LabelNomZone = "Zone configurable %1"
        Me.ZP_3.LabelTypeDeZone = "de type"
        Me.ZP_3.Location = New System.Drawing.Point(4, 76)
        Me.ZP_3.Maxlength = 100
        Me.ZP_3.Name = "ZP_3"
        Me.ZP_3.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_3
        Me.ZP_3.Size = New System.Drawing.Size(600, 25)
        Me.ZP_3.TabIndex = 3
        Me.ZP_3.TextBoxWidth = 200
        Me.ZP_3.TextWidth = 400
        Me.ZP_3.Valeur_Initiale = ""
        '
        'ZP_2
        '
        Me.ZP_2.ComboBoxWidth = 130
        Me.ZP_2.ComboWidth = 177
        Me.ZP_2.LabelNomZone = "Zone configurable %1"
        Me.ZP_2.LabelTypeDeZone = "de type"
        Me.ZP_2.Location = New System.Drawing.Point(4, 50)
        Me.ZP_2.Maxlength = 100
        Me.ZP_2.Name = "ZP_2"
        Me.ZP_2.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_2
        Me.ZP_2.Size = New System.Drawing.Size(600, 25)
        Me.ZP_2.TabIndex = 1
        Me.ZP_2.TextBoxWidth = 200
        Me.ZP_2.TextWidth = 400
        Me.ZP_2.Valeur_Initiale = ""
        '
        'ZP_1
        '
        Me.ZP_1.ComboBoxWidth = 130
        Me.ZP_1.ComboWidth = 177
        Me.ZP_1.LabelNomZone = "Zone configurable %1"
        Me.ZP_1.LabelTypeDeZone = "de type"
        Me.ZP_1.Location = New System.Drawing.Point(4, 24)
        Me.ZP_1.Maxlength = 100
        Me.ZP_1.Name = "ZP_1"
        Me.ZP_1.Numero_Zone = Global.DirectPlanning.eNumZone.Zone_1
        Me.ZP_1.Size = New System.Drawing.Size(600, 25)
        Me.ZP_1.TabIndex = 0
        Me.ZP_1.TextBoxWidth = 200
        Me.ZP_1.TextWidth = 400
        Me.ZP_1.Valeur_Initiale = ""
        '
        'pnl_Caract
        '
        Me.pnl_Caract.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Caract.Controls.Add(Me.lbl_Activer_Realiser)
        Me.pnl_Caract.Controls.Add(Me.rdo_Duree_Effective)
        Me.pnl_Caract.Controls.Add(Me.rdo_Duree_Theorique)
        Me.pnl_Caract.Controls.Add(Me.ln_Machines)
        Me.pnl_Caract.Controls.Add(Me.chk_Activer_Transition)
        Me.pnl_Caract.Controls.Add(Me.chk_Activer_Qte_Realiser)
        Me.pnl_Caract.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Caract.Location = New System.Drawing.Point(0, 290)
        Me.pnl_Caract.Name = "pnl_Caract"
        Me.pnl_Caract.Size = New System.Drawing.Size(640, 153)
        Me.pnl_Caract.TabIndex = 3
        '
        'lbl_Activer_Realiser
        '
        Me.lbl_Activer_Realiser.Location = New System.Drawing.Point(37, 51)
        Me.lbl_Activer_Realiser.Name = "lbl_Activer_Realiser"
        Me.lbl_Activer_Realiser.Size = New System.Drawing.Size(587, 20)
        Me.lbl_Activer_Realiser.TabIndex = 5
        Me.lbl_Activer_Realiser.Text = "Lors de l'actualisation de la durée d'une tâche, la durée restante est par défaut"& _ 
            " calculée en se basant sur :"
        '
        'rdo_Duree_Effective
        '
        Me.rdo_Duree_Effective.AutoSize = true
        Me.rdo_Duree_Effective.Location = New System.Drawing.Point(40, 74)
        Me.rdo_Duree_Effective.Name = "rdo_Duree_Effective"
        Me.rdo_Duree_Effective.Size = New System.Drawing.Size(186, 17)
        Me.rdo_Duree_Effective.TabIndex = 4
        Me.rdo_Duree_Effective.TabStop = true
        Me.rdo_Duree_Effective.Text = "le réalisé déjà constaté (hors arrêt)"
        Me.rdo_Duree_Effective.UseVisualStyleBackColor = true
        '
        'rdo_Duree_Theorique
        '
        Me.rdo_Duree_Theorique.AutoSize = true
        Me.rdo_Duree_Theorique.Location = New System.Drawing.Point(40, 97)
        Me.rdo_Duree_Theorique.Name = "rdo_Duree_Theorique"
        Me.rdo_Duree_Theorique.Size = New System.Drawing.Size(110, 17)
        Me.rdo_Duree_Theorique.TabIndex = 6
        Me.rdo_Duree_Theorique.TabStop = true
        Me.rdo_Duree_Theorique.Text = "le théorique prévu"
        Me.rdo_Duree_Theorique.UseVisualStyleBackColor = true
        '
        'ln_Machines
        '
        Me.ln_Machines.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ln_Machines.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.ln_Machines.Location = New System.Drawing.Point(4, 0)
        Me.ln_Machines.Name = "ln_Machines"
        Me.ln_Machines.Size = New System.Drawing.Size(633, 24)
        Me.ln_Machines.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLine_STYLE_1
        Me.ln_Machines.TabIndex = 0
        Me.ln_Machines.TabStop = false
        Me.ln_Machines.Text = "Caractéristiques de la tâche"
        '
        'chk_Activer_Transition
        '
        Me.chk_Activer_Transition.ImageList = Nothing
        Me.chk_Activer_Transition.LabelText = "Activer l'utilisation des temps de transition entre les tâches     "
        Me.chk_Activer_Transition.Location = New System.Drawing.Point(4, 127)
        Me.chk_Activer_Transition.Name = "chk_Activer_Transition"
        Me.chk_Activer_Transition.Size = New System.Drawing.Size(572, 20)
        Me.chk_Activer_Transition.TabIndex = 8
        '
        'chk_Activer_Qte_Realiser
        '
        Me.chk_Activer_Qte_Realiser.ImageList = Nothing
        Me.chk_Activer_Qte_Realiser.LabelText = "Masquer la saisie des quantités et durées réalisées         "
        Me.chk_Activer_Qte_Realiser.Location = New System.Drawing.Point(4, 28)
        Me.chk_Activer_Qte_Realiser.Name = "chk_Activer_Qte_Realiser"
        Me.chk_Activer_Qte_Realiser.Size = New System.Drawing.Size(572, 20)
        Me.chk_Activer_Qte_Realiser.TabIndex = 2
        '
        'rdo_
        '
        Me.rdo_.AutoSize = true
        Me.rdo_.Location = New System.Drawing.Point(37, 110)
        Me.rdo_.Name = "rdo_"
        Me.rdo_.Size = New System.Drawing.Size(90, 17)
        Me.rdo_.TabIndex = 4
        Me.rdo_.TabStop = true
        Me.rdo_.Text = "RadioButton2"
        Me.rdo_.UseVisualStyleBackColor = true
        '
        'pnl_Contraintes
        '
        Me.pnl_Contraintes.Controls.Add(Me.dte_Reception_prevue)
        Me.pnl_Contraintes.Controls.Add(Me.dte_Plus_Tard)
        Me.pnl_Contraintes.Controls.Add(Me.dte_Plus_Tot)
        Me.pnl_Contraintes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Contraintes.Location = New System.Drawing.Point(0, 467)
        Me.pnl_Contraintes.Name = "pnl_Contraintes"
        Me.pnl_Contraintes.Size = New System.Drawing.Size(640, 80)
        Me.pnl_Contraintes.TabIndex = 4
        '
        'dte_Reception_prevue
        '
        Me.dte_Reception_prevue.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DATETIME
        Me.dte_Reception_prevue.Creneau = CType(30,Short)
        Me.dte_Reception_prevue.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dte_Reception_prevue.LabelText = "Heure par défaut d'une date de réception prévue :"
        Me.dte_Reception_prevue.Location = New System.Drawing.Point(4, 58)
        Me.dte_Reception_prevue.Name = "dte_Reception_prevue"
        Me.dte_Reception_prevue.Size = New System.Drawing.Size(326, 20)
        Me.dte_Reception_prevue.TabIndex = 3
        Me.dte_Reception_prevue.TimeBtnVisible = true
        '
        'dte_Plus_Tard
        '
        Me.dte_Plus_Tard.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DATETIME
        Me.dte_Plus_Tard.Creneau = CType(30,Short)
        Me.dte_Plus_Tard.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dte_Plus_Tard.LabelText = "Heure par défaut d'une date de fin plus tard :"
        Me.dte_Plus_Tard.Location = New System.Drawing.Point(4, 32)
        Me.dte_Plus_Tard.Name = "dte_Plus_Tard"
        Me.dte_Plus_Tard.Size = New System.Drawing.Size(326, 20)
        Me.dte_Plus_Tard.TabIndex = 1
        Me.dte_Plus_Tard.TimeBtnVisible = true
        '
        'dte_Plus_Tot
        '
        Me.dte_Plus_Tot.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DATETIME
        Me.dte_Plus_Tot.Creneau = CType(30,Short)
        Me.dte_Plus_Tot.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dte_Plus_Tot.LabelText = "Heure par défaut d'une date de début au plus tôt :"
        Me.dte_Plus_Tot.Location = New System.Drawing.Point(4, 6)
        Me.dte_Plus_Tot.Name = "dte_Plus_Tot"
        Me.dte_Plus_Tot.Size = New System.Drawing.Size(326, 20)
        Me.dte_Plus_Tot.TabIndex = 0
        Me.dte_Plus_Tot.TimeBtnVisible = true
        '
        'pnl_Heure_Service
        '
        Me.pnl_Heure_Service.Controls.Add(Me.dte_Duree_Tache_Defaut)
        Me.pnl_Heure_Service.Controls.Add(Me.dte_Pas_Elementaire)
        Me.pnl_Heure_Service.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Heure_Service.Location = New System.Drawing.Point(0, 547)
        Me.pnl_Heure_Service.Name = "pnl_Heure_Service"
        Me.pnl_Heure_Service.Size = New System.Drawing.Size(640, 52)
        Me.pnl_Heure_Service.TabIndex = 5
        '
        'dte_Duree_Tache_Defaut
        '
        Me.dte_Duree_Tache_Defaut.Autoscaling = true
        Me.dte_Duree_Tache_Defaut.BoxDataType = CalreVo.Controls.eUniteBoxDataType.TIME
        Me.dte_Duree_Tache_Defaut.BoxLeft = 271
        Me.dte_Duree_Tache_Defaut.BoxWidth = 36
        Me.dte_Duree_Tache_Defaut.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dte_Duree_Tache_Defaut.LabelText = "Heure par défaut d'une date de réception prévue :"
        Me.dte_Duree_Tache_Defaut.Location = New System.Drawing.Point(4, 27)
        Me.dte_Duree_Tache_Defaut.Name = "dte_Duree_Tache_Defaut"
        Me.dte_Duree_Tache_Defaut.Size = New System.Drawing.Size(326, 23)
        Me.dte_Duree_Tache_Defaut.TabIndex = 5
        Me.dte_Duree_Tache_Defaut.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.dte_Duree_Tache_Defaut.Valeur = Nothing
        '
        'dte_Pas_Elementaire
        '
        Me.dte_Pas_Elementaire.Autoscaling = true
        Me.dte_Pas_Elementaire.BoxDataType = CalreVo.Controls.eUniteBoxDataType.TIME
        Me.dte_Pas_Elementaire.BoxLeft = 271
        Me.dte_Pas_Elementaire.BoxWidth = 36
        Me.dte_Pas_Elementaire.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dte_Pas_Elementaire.LabelText = "Heure par défaut d'une date de réception prévue :"
        Me.dte_Pas_Elementaire.Location = New System.Drawing.Point(4, 2)
        Me.dte_Pas_Elementaire.Name = "dte_Pas_Elementaire"
        Me.dte_Pas_Elementaire.Size = New System.Drawing.Size(326, 23)
        Me.dte_Pas_Elementaire.TabIndex = 4
        Me.dte_Pas_Elementaire.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.dte_Pas_Elementaire.Valeur = Nothing
        '
        'lin_Date_au_plus
        '
        Me.lin_Date_au_plus.Dock = System.Windows.Forms.DockStyle.Top
        Me.lin_Date_au_plus.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Date_au_plus.Location = New System.Drawing.Point(0, 443)
        Me.lin_Date_au_plus.Name = "lin_Date_au_plus"
        Me.lin_Date_au_plus.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lin_Date_au_plus.Size = New System.Drawing.Size(640, 24)
        Me.lin_Date_au_plus.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLine_STYLE_1
        Me.lin_Date_au_plus.TabIndex = 6
        Me.lin_Date_au_plus.TabStop = false
        Me.lin_Date_au_plus.Text = "Heures par défaut"
        '
        'ctlConfigTaches
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnl_Heure_Service)
        Me.Controls.Add(Me.pnl_Contraintes)
        Me.Controls.Add(Me.lin_Date_au_plus)
        Me.Controls.Add(Me.pnl_Caract)
        Me.Controls.Add(Me.Panel2)
        Me.MinimumSize = New System.Drawing.Size(640, 620)
        Me.Name = "ctlConfigTaches"
        Me.Size = New System.Drawing.Size(640, 620)
        Me.Panel2.ResumeLayout(false)
        Me.pnl_Caract.ResumeLayout(false)
        Me.pnl_Caract.PerformLayout
        Me.pnl_Contraintes.ResumeLayout(false)
        Me.pnl_Heure_Service.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents pnl_Caract As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chk_Activer_Qte_Realiser As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Activer_Transition As CalreVo.Controls.VSCheckBox
    Friend WithEvents ZP_10 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_9 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_8 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_7 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_6 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_5 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_4 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_3 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_2 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ZP_1 As DirectPlanning.WinLayer.ctlZoneParametrable
    Friend WithEvents ln_Machines As CalreVo.Controls.VSLine
    Friend WithEvents ln_ZoneConfigurables As CalreVo.Controls.VSLine
    Friend WithEvents rdo_Duree_Theorique As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_Activer_Realiser As System.Windows.Forms.Label
    Friend WithEvents rdo_Duree_Effective As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_ As System.Windows.Forms.RadioButton
    Friend WithEvents pnl_Contraintes As System.Windows.Forms.Panel
    Friend WithEvents dte_Plus_Tard As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Plus_Tot As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Reception_prevue As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents pnl_Heure_Service As System.Windows.Forms.Panel
    Friend WithEvents dte_Duree_Tache_Defaut As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents dte_Pas_Elementaire As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lin_Date_au_plus As CalreVo.Controls.VSLine

End Class
