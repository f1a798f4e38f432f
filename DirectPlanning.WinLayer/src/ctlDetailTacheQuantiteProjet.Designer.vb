<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlDetailTacheQuantiteProjet
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tps_Arret_Realise = New CalreVo.Controls.VSUniteTextBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnl_Quantite_Droite = New System.Windows.Forms.Panel()
        Me.tps_Passage_Prevu_Pour_Avancement = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Passage_Prevu = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_Quantite_Bas_Gauche = New CalreVo.Controls.VSLine()
        Me.pnl_Quantite_Top_Gauche = New System.Windows.Forms.Panel()
        Me.lbl_Quantite_Top_Gauche = New System.Windows.Forms.Label()
        Me.pnl_Quantite_Centre = New System.Windows.Forms.Panel()
        Me.tps_Passage_Realise = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_Quantite_Bas_Centre = New CalreVo.Controls.VSLine()
        Me.chk_Quantite_Termine = New CalreVo.Controls.VSCheckBox()
        Me.lbl_Progression_Realiser = New System.Windows.Forms.Label()
        Me.lbl_Titre_Progression_Realiser = New System.Windows.Forms.Label()
        Me.pnl_Quantite_Top_Centre = New System.Windows.Forms.Panel()
        Me.lbl_Quantite_Top_Centre = New System.Windows.Forms.Label()
        Me.lin_Avancement = New CalreVo.Controls.VSLine()
        Me.pnl_Quantite_Gauche = New System.Windows.Forms.Panel()
        Me.lbl_planifie_explication = New System.Windows.Forms.Label()
        Me.tps_Calc_Restant = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Passage_Planifie = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_Quantite_Bas_Droite = New CalreVo.Controls.VSLine()
        Me.rdo_Planifier_2 = New System.Windows.Forms.RadioButton()
        Me.rdo_Planifier_1 = New System.Windows.Forms.RadioButton()
        Me.lbl_Planifier = New System.Windows.Forms.Label()
        Me.pnl_Quantite_Top_Droite = New System.Windows.Forms.Panel()
        Me.lbl_Quantite_Top_Droite = New System.Windows.Forms.Label()
        Me.prg_Realiser = New ctlBarreProgression()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.pnl_Quantite_Droite.SuspendLayout()
        Me.pnl_Quantite_Top_Gauche.SuspendLayout()
        Me.pnl_Quantite_Centre.SuspendLayout()
        Me.pnl_Quantite_Top_Centre.SuspendLayout()
        Me.pnl_Quantite_Gauche.SuspendLayout()
        Me.pnl_Quantite_Top_Droite.SuspendLayout()
        Me.SuspendLayout()
        '
        'tps_Arret_Realise
        '
        Me.tps_Arret_Realise.Autoscaling = True
        Me.tps_Arret_Realise.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Uint
        Me.tps_Arret_Realise.BoxLeft = 70
        Me.tps_Arret_Realise.BoxText = "0"
        Me.tps_Arret_Realise.BoxWidth = 45
        Me.tps_Arret_Realise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Arret_Realise.LabelText = "dont arrêts"
        Me.tps_Arret_Realise.Location = New System.Drawing.Point(189, 174)
        Me.tps_Arret_Realise.MaxValue = CType(65565, Long)
        Me.tps_Arret_Realise.Name = "tps_Arret_Realise"
        Me.tps_Arret_Realise.Size = New System.Drawing.Size(131, 22)
        Me.tps_Arret_Realise.TabIndex = 15
        Me.tps_Arret_Realise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Arret_Realise.Valeur = CType(0, Long)
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.Controls.Add(Me.pnl_Quantite_Droite, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.pnl_Quantite_Centre, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.pnl_Quantite_Gauche, 2, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(1010, 312)
        Me.TableLayoutPanel3.TabIndex = 2
        '
        'pnl_Quantite_Droite
        '
        Me.pnl_Quantite_Droite.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Quantite_Droite.Controls.Add(Me.tps_Passage_Prevu_Pour_Avancement)
        Me.pnl_Quantite_Droite.Controls.Add(Me.tps_Passage_Prevu)
        Me.pnl_Quantite_Droite.Controls.Add(Me.lin_Quantite_Bas_Gauche)
        Me.pnl_Quantite_Droite.Controls.Add(Me.pnl_Quantite_Top_Gauche)
        Me.pnl_Quantite_Droite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Quantite_Droite.Location = New System.Drawing.Point(3, 3)
        Me.pnl_Quantite_Droite.Name = "pnl_Quantite_Droite"
        Me.pnl_Quantite_Droite.Size = New System.Drawing.Size(330, 315)
        Me.pnl_Quantite_Droite.TabIndex = 0
        '
        'tps_Passage_Prevu_Pour_Avancement
        '
        Me.tps_Passage_Prevu_Pour_Avancement.Autoscaling = True
        Me.tps_Passage_Prevu_Pour_Avancement.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Uint
        Me.tps_Passage_Prevu_Pour_Avancement.BoxLeft = 60
        Me.tps_Passage_Prevu_Pour_Avancement.BoxText = "0"
        Me.tps_Passage_Prevu_Pour_Avancement.BoxWidth = 45
        Me.tps_Passage_Prevu_Pour_Avancement.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Passage_Prevu_Pour_Avancement.LabelText = "pour 40%"
        Me.tps_Passage_Prevu_Pour_Avancement.Location = New System.Drawing.Point(189, 174)
        Me.tps_Passage_Prevu_Pour_Avancement.Name = "tps_Passage_Prevu_Pour_Avancement"
        Me.tps_Passage_Prevu_Pour_Avancement.ReadOnly = True
        Me.tps_Passage_Prevu_Pour_Avancement.Size = New System.Drawing.Size(127, 22)
        Me.tps_Passage_Prevu_Pour_Avancement.TabIndex = 6
        Me.tps_Passage_Prevu_Pour_Avancement.TabStop = False
        Me.tps_Passage_Prevu_Pour_Avancement.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Passage_Prevu_Pour_Avancement.Valeur = CType(0, Long)
        '
        'tps_Passage_Prevu
        '
        Me.tps_Passage_Prevu.Autoscaling = True
        Me.tps_Passage_Prevu.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Uint
        Me.tps_Passage_Prevu.BoxLeft = 120
        Me.tps_Passage_Prevu.BoxText = "0"
        Me.tps_Passage_Prevu.BoxWidth = 45
        Me.tps_Passage_Prevu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Passage_Prevu.LabelText = "Durée prévue"
        Me.tps_Passage_Prevu.Location = New System.Drawing.Point(3, 174)
        Me.tps_Passage_Prevu.Name = "tps_Passage_Prevu"
        Me.tps_Passage_Prevu.ReadOnly = True
        Me.tps_Passage_Prevu.Size = New System.Drawing.Size(180, 22)
        Me.tps_Passage_Prevu.TabIndex = 5
        Me.tps_Passage_Prevu.TabStop = False
        Me.tps_Passage_Prevu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Passage_Prevu.Valeur = CType(0, Long)
        '
        'lin_Quantite_Bas_Gauche
        '
        Me.lin_Quantite_Bas_Gauche.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Quantite_Bas_Gauche.Location = New System.Drawing.Point(3, 148)
        Me.lin_Quantite_Bas_Gauche.Name = "lin_Quantite_Bas_Gauche"
        Me.lin_Quantite_Bas_Gauche.Size = New System.Drawing.Size(313, 20)
        Me.lin_Quantite_Bas_Gauche.Style = CalreVo.Controls.VSLine.VSLine_STYLE.L_Titre
        Me.lin_Quantite_Bas_Gauche.TabIndex = 3
        Me.lin_Quantite_Bas_Gauche.TabStop = False
        Me.lin_Quantite_Bas_Gauche.Text = "Durées prévues"
        '
        'pnl_Quantite_Top_Gauche
        '
        Me.pnl_Quantite_Top_Gauche.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnl_Quantite_Top_Gauche.Controls.Add(Me.lbl_Quantite_Top_Gauche)
        Me.pnl_Quantite_Top_Gauche.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Quantite_Top_Gauche.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Quantite_Top_Gauche.Name = "pnl_Quantite_Top_Gauche"
        Me.pnl_Quantite_Top_Gauche.Size = New System.Drawing.Size(330, 23)
        Me.pnl_Quantite_Top_Gauche.TabIndex = 1
        '
        'lbl_Quantite_Top_Gauche
        '
        Me.lbl_Quantite_Top_Gauche.BackColor = System.Drawing.Color.LightSkyBlue
        Me.lbl_Quantite_Top_Gauche.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Quantite_Top_Gauche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Quantite_Top_Gauche.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Quantite_Top_Gauche.Name = "lbl_Quantite_Top_Gauche"
        Me.lbl_Quantite_Top_Gauche.Size = New System.Drawing.Size(330, 23)
        Me.lbl_Quantite_Top_Gauche.TabIndex = 0
        Me.lbl_Quantite_Top_Gauche.Text = "Planification initiale prévue"
        Me.lbl_Quantite_Top_Gauche.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl_Quantite_Centre
        '
        Me.pnl_Quantite_Centre.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Quantite_Centre.Controls.Add(Me.tps_Arret_Realise)
        Me.pnl_Quantite_Centre.Controls.Add(Me.tps_Passage_Realise)
        Me.pnl_Quantite_Centre.Controls.Add(Me.lin_Quantite_Bas_Centre)
        Me.pnl_Quantite_Centre.Controls.Add(Me.chk_Quantite_Termine)
        Me.pnl_Quantite_Centre.Controls.Add(Me.lbl_Progression_Realiser)
        Me.pnl_Quantite_Centre.Controls.Add(Me.lbl_Titre_Progression_Realiser)
        Me.pnl_Quantite_Centre.Controls.Add(Me.prg_Realiser)
        Me.pnl_Quantite_Centre.Controls.Add(Me.pnl_Quantite_Top_Centre)
        Me.pnl_Quantite_Centre.Controls.Add(Me.lin_Avancement)
        Me.pnl_Quantite_Centre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Quantite_Centre.Location = New System.Drawing.Point(339, 3)
        Me.pnl_Quantite_Centre.Name = "pnl_Quantite_Centre"
        Me.pnl_Quantite_Centre.Size = New System.Drawing.Size(330, 315)
        Me.pnl_Quantite_Centre.TabIndex = 1
        '
        'tps_Passage_Realise
        '
        Me.tps_Passage_Realise.Autoscaling = True
        Me.tps_Passage_Realise.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Uint
        Me.tps_Passage_Realise.BoxLeft = 120
        Me.tps_Passage_Realise.BoxText = "0"
        Me.tps_Passage_Realise.BoxWidth = 45
        Me.tps_Passage_Realise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Passage_Realise.LabelText = "Durée réalisée"
        Me.tps_Passage_Realise.Location = New System.Drawing.Point(3, 174)
        Me.tps_Passage_Realise.MaxValue = CType(65565, Long)
        Me.tps_Passage_Realise.Name = "tps_Passage_Realise"
        Me.tps_Passage_Realise.Size = New System.Drawing.Size(180, 22)
        Me.tps_Passage_Realise.TabIndex = 11
        Me.tps_Passage_Realise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Passage_Realise.Valeur = CType(0, Long)
        '
        'lin_Quantite_Bas_Centre
        '
        Me.lin_Quantite_Bas_Centre.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Quantite_Bas_Centre.Location = New System.Drawing.Point(3, 148)
        Me.lin_Quantite_Bas_Centre.Name = "lin_Quantite_Bas_Centre"
        Me.lin_Quantite_Bas_Centre.Size = New System.Drawing.Size(315, 20)
        Me.lin_Quantite_Bas_Centre.Style = CalreVo.Controls.VSLine.VSLine_STYLE.L_Titre
        Me.lin_Quantite_Bas_Centre.TabIndex = 4
        Me.lin_Quantite_Bas_Centre.TabStop = False
        Me.lin_Quantite_Bas_Centre.Text = "Durées réalisées"
        '
        'chk_Quantite_Termine
        '
        Me.chk_Quantite_Termine.ImageList = Nothing
        Me.chk_Quantite_Termine.LabelText = "Tâche terminée"
        Me.chk_Quantite_Termine.Location = New System.Drawing.Point(122, 84)
        Me.chk_Quantite_Termine.Name = "chk_Quantite_Termine"
        Me.chk_Quantite_Termine.Size = New System.Drawing.Size(180, 20)
        Me.chk_Quantite_Termine.TabIndex = 9
        '
        'lbl_Progression_Realiser
        '
        Me.lbl_Progression_Realiser.AutoSize = True
        Me.lbl_Progression_Realiser.Location = New System.Drawing.Point(86, 55)
        Me.lbl_Progression_Realiser.Name = "lbl_Progression_Realiser"
        Me.lbl_Progression_Realiser.Size = New System.Drawing.Size(24, 13)
        Me.lbl_Progression_Realiser.TabIndex = 8
        Me.lbl_Progression_Realiser.Text = "0 %"
        '
        'lbl_Titre_Progression_Realiser
        '
        Me.lbl_Titre_Progression_Realiser.AutoSize = True
        Me.lbl_Titre_Progression_Realiser.Location = New System.Drawing.Point(3, 55)
        Me.lbl_Titre_Progression_Realiser.Name = "lbl_Titre_Progression_Realiser"
        Me.lbl_Titre_Progression_Realiser.Size = New System.Drawing.Size(73, 13)
        Me.lbl_Titre_Progression_Realiser.TabIndex = 7
        Me.lbl_Titre_Progression_Realiser.Text = "Avancement :"
        '
        'pnl_Quantite_Top_Centre
        '
        Me.pnl_Quantite_Top_Centre.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnl_Quantite_Top_Centre.Controls.Add(Me.lbl_Quantite_Top_Centre)
        Me.pnl_Quantite_Top_Centre.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Quantite_Top_Centre.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Quantite_Top_Centre.Name = "pnl_Quantite_Top_Centre"
        Me.pnl_Quantite_Top_Centre.Size = New System.Drawing.Size(330, 23)
        Me.pnl_Quantite_Top_Centre.TabIndex = 2
        '
        'lbl_Quantite_Top_Centre
        '
        Me.lbl_Quantite_Top_Centre.BackColor = System.Drawing.Color.LightSkyBlue
        Me.lbl_Quantite_Top_Centre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Quantite_Top_Centre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Quantite_Top_Centre.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Quantite_Top_Centre.Name = "lbl_Quantite_Top_Centre"
        Me.lbl_Quantite_Top_Centre.Size = New System.Drawing.Size(330, 23)
        Me.lbl_Quantite_Top_Centre.TabIndex = 0
        Me.lbl_Quantite_Top_Centre.Text = "Réalisé (déjà constatée )"
        Me.lbl_Quantite_Top_Centre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lin_Avancement
        '
        Me.lin_Avancement.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Avancement.Location = New System.Drawing.Point(3, 26)
        Me.lin_Avancement.Name = "lin_Avancement"
        Me.lin_Avancement.Size = New System.Drawing.Size(317, 20)
        Me.lin_Avancement.Style = CalreVo.Controls.VSLine.VSLine_STYLE.L_Titre
        Me.lin_Avancement.TabIndex = 1
        Me.lin_Avancement.TabStop = False
        Me.lin_Avancement.Text = "Avancement"
        '
        'pnl_Quantite_Gauche
        '
        Me.pnl_Quantite_Gauche.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Quantite_Gauche.Controls.Add(Me.lbl_planifie_explication)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.tps_Calc_Restant)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.tps_Passage_Planifie)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.lin_Quantite_Bas_Droite)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.rdo_Planifier_2)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.rdo_Planifier_1)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.lbl_Planifier)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.pnl_Quantite_Top_Droite)
        Me.pnl_Quantite_Gauche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Quantite_Gauche.Location = New System.Drawing.Point(675, 3)
        Me.pnl_Quantite_Gauche.Name = "pnl_Quantite_Gauche"
        Me.pnl_Quantite_Gauche.Size = New System.Drawing.Size(332, 315)
        Me.pnl_Quantite_Gauche.TabIndex = 2
        '
        'lbl_planifie_explication
        '
        Me.lbl_planifie_explication.AutoEllipsis = True
        Me.lbl_planifie_explication.Location = New System.Drawing.Point(3, 33)
        Me.lbl_planifie_explication.Name = "lbl_planifie_explication"
        Me.lbl_planifie_explication.Size = New System.Drawing.Size(317, 26)
        Me.lbl_planifie_explication.TabIndex = 16
        Me.lbl_planifie_explication.Text = "La durée prévue actualisée est la somme de la durée réalisée et d'une évaluation " & _
            "de la durée restante. "
        '
        'tps_Calc_Restant
        '
        Me.tps_Calc_Restant.Autoscaling = True
        Me.tps_Calc_Restant.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Uint
        Me.tps_Calc_Restant.BoxLeft = 70
        Me.tps_Calc_Restant.BoxText = "0"
        Me.tps_Calc_Restant.BoxWidth = 45
        Me.tps_Calc_Restant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Calc_Restant.LabelText = "dont restant"
        Me.tps_Calc_Restant.Location = New System.Drawing.Point(189, 174)
        Me.tps_Calc_Restant.Name = "tps_Calc_Restant"
        Me.tps_Calc_Restant.ReadOnly = True
        Me.tps_Calc_Restant.Size = New System.Drawing.Size(131, 22)
        Me.tps_Calc_Restant.TabIndex = 16
        Me.tps_Calc_Restant.TabStop = False
        Me.tps_Calc_Restant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Calc_Restant.Valeur = CType(0, Long)
        '
        'tps_Passage_Planifie
        '
        Me.tps_Passage_Planifie.Autoscaling = True
        Me.tps_Passage_Planifie.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Uint
        Me.tps_Passage_Planifie.BoxLeft = 120
        Me.tps_Passage_Planifie.BoxText = "0"
        Me.tps_Passage_Planifie.BoxWidth = 45
        Me.tps_Passage_Planifie.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Passage_Planifie.LabelText = "Durée actualisée"
        Me.tps_Passage_Planifie.Location = New System.Drawing.Point(3, 174)
        Me.tps_Passage_Planifie.Name = "tps_Passage_Planifie"
        Me.tps_Passage_Planifie.ReadOnly = True
        Me.tps_Passage_Planifie.Size = New System.Drawing.Size(180, 22)
        Me.tps_Passage_Planifie.TabIndex = 13
        Me.tps_Passage_Planifie.TabStop = False
        Me.tps_Passage_Planifie.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Passage_Planifie.Valeur = CType(0, Long)
        '
        'lin_Quantite_Bas_Droite
        '
        Me.lin_Quantite_Bas_Droite.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Quantite_Bas_Droite.Location = New System.Drawing.Point(3, 148)
        Me.lin_Quantite_Bas_Droite.Name = "lin_Quantite_Bas_Droite"
        Me.lin_Quantite_Bas_Droite.Size = New System.Drawing.Size(319, 20)
        Me.lin_Quantite_Bas_Droite.Style = CalreVo.Controls.VSLine.VSLine_STYLE.L_Titre
        Me.lin_Quantite_Bas_Droite.TabIndex = 6
        Me.lin_Quantite_Bas_Droite.TabStop = False
        Me.lin_Quantite_Bas_Droite.Text = "Durées prévues actualisées"
        '
        'rdo_Planifier_2
        '
        Me.rdo_Planifier_2.AutoSize = True
        Me.rdo_Planifier_2.Location = New System.Drawing.Point(26, 120)
        Me.rdo_Planifier_2.Name = "rdo_Planifier_2"
        Me.rdo_Planifier_2.Size = New System.Drawing.Size(141, 17)
        Me.rdo_Planifier_2.TabIndex = 5
        Me.rdo_Planifier_2.Text = "le temps théorique prévu"
        Me.rdo_Planifier_2.UseVisualStyleBackColor = True
        '
        'rdo_Planifier_1
        '
        Me.rdo_Planifier_1.AutoSize = True
        Me.rdo_Planifier_1.Checked = True
        Me.rdo_Planifier_1.Location = New System.Drawing.Point(26, 97)
        Me.rdo_Planifier_1.Name = "rdo_Planifier_1"
        Me.rdo_Planifier_1.Size = New System.Drawing.Size(222, 17)
        Me.rdo_Planifier_1.TabIndex = 4
        Me.rdo_Planifier_1.TabStop = True
        Me.rdo_Planifier_1.Text = "le temps réalisé déjà constaté (hors arrêts)"
        Me.rdo_Planifier_1.UseVisualStyleBackColor = True
        '
        'lbl_Planifier
        '
        Me.lbl_Planifier.Location = New System.Drawing.Point(3, 76)
        Me.lbl_Planifier.Name = "lbl_Planifier"
        Me.lbl_Planifier.Size = New System.Drawing.Size(317, 18)
        Me.lbl_Planifier.TabIndex = 3
        Me.lbl_Planifier.Text = "Cette durée restante est calculée en se basant sur :"
        '
        'pnl_Quantite_Top_Droite
        '
        Me.pnl_Quantite_Top_Droite.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnl_Quantite_Top_Droite.Controls.Add(Me.lbl_Quantite_Top_Droite)
        Me.pnl_Quantite_Top_Droite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Quantite_Top_Droite.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Quantite_Top_Droite.Name = "pnl_Quantite_Top_Droite"
        Me.pnl_Quantite_Top_Droite.Size = New System.Drawing.Size(332, 23)
        Me.pnl_Quantite_Top_Droite.TabIndex = 2
        '
        'lbl_Quantite_Top_Droite
        '
        Me.lbl_Quantite_Top_Droite.BackColor = System.Drawing.Color.LightSkyBlue
        Me.lbl_Quantite_Top_Droite.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Quantite_Top_Droite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Quantite_Top_Droite.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Quantite_Top_Droite.Name = "lbl_Quantite_Top_Droite"
        Me.lbl_Quantite_Top_Droite.Size = New System.Drawing.Size(332, 23)
        Me.lbl_Quantite_Top_Droite.TabIndex = 0
        Me.lbl_Quantite_Top_Droite.Text = "Planification actualisée"
        Me.lbl_Quantite_Top_Droite.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'prg_Realiser
        '
        Me.prg_Realiser.BackColor = System.Drawing.Color.Transparent
        Me.prg_Realiser.Etat_Avancement = 0
        Me.prg_Realiser.Location = New System.Drawing.Point(122, 52)
        Me.prg_Realiser.Name = "prg_Realiser"
        Me.prg_Realiser.Size = New System.Drawing.Size(180, 26)
        Me.prg_Realiser.TabIndex = 6
        Me.prg_Realiser.Valeur_Maximum = 100
        Me.prg_Realiser.Valeur_Minimum = 0
        '
        'ctlDetailTacheQuantiteProjet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Name = "ctlDetailTacheQuantiteProjet"
        Me.Size = New System.Drawing.Size(1010, 312)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.pnl_Quantite_Droite.ResumeLayout(False)
        Me.pnl_Quantite_Top_Gauche.ResumeLayout(False)
        Me.pnl_Quantite_Centre.ResumeLayout(False)
        Me.pnl_Quantite_Centre.PerformLayout()
        Me.pnl_Quantite_Top_Centre.ResumeLayout(False)
        Me.pnl_Quantite_Gauche.ResumeLayout(False)
        Me.pnl_Quantite_Gauche.PerformLayout()
        Me.pnl_Quantite_Top_Droite.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tps_Arret_Realise As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnl_Quantite_Droite As System.Windows.Forms.Panel
    Friend WithEvents tps_Passage_Prevu As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lin_Quantite_Bas_Gauche As CalreVo.Controls.VSLine
    Friend WithEvents pnl_Quantite_Top_Gauche As System.Windows.Forms.Panel
    Friend WithEvents lbl_Quantite_Top_Gauche As System.Windows.Forms.Label
    Friend WithEvents pnl_Quantite_Centre As System.Windows.Forms.Panel
    Friend WithEvents tps_Passage_Realise As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lin_Quantite_Bas_Centre As CalreVo.Controls.VSLine
    Friend WithEvents chk_Quantite_Termine As CalreVo.Controls.VSCheckBox
    Friend WithEvents lbl_Progression_Realiser As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Progression_Realiser As System.Windows.Forms.Label
    Friend WithEvents prg_Realiser As ctlBarreProgression
    Friend WithEvents pnl_Quantite_Top_Centre As System.Windows.Forms.Panel
    Friend WithEvents lbl_Quantite_Top_Centre As System.Windows.Forms.Label
    Friend WithEvents lin_Avancement As CalreVo.Controls.VSLine
    Friend WithEvents pnl_Quantite_Gauche As System.Windows.Forms.Panel
    Friend WithEvents lbl_planifie_explication As System.Windows.Forms.Label
    Friend WithEvents tps_Calc_Restant As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Passage_Planifie As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lin_Quantite_Bas_Droite As CalreVo.Controls.VSLine
    Friend WithEvents rdo_Planifier_2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Planifier_1 As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_Planifier As System.Windows.Forms.Label
    Friend WithEvents pnl_Quantite_Top_Droite As System.Windows.Forms.Panel
    Friend WithEvents lbl_Quantite_Top_Droite As System.Windows.Forms.Label
    Friend WithEvents tps_Passage_Prevu_Pour_Avancement As CalreVo.Controls.VSUniteTextBox

End Class
