<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlDetailTacheQuantiteIndustrie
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
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnl_Quantite_Droite = New System.Windows.Forms.Panel()
        Me.tps_Passage_Prevu_Pour_Avancement = New CalreVo.Controls.VSUniteTextBox()
        Me.txt_Quantite_Prevu = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_Quantite_Top_Gauche = New CalreVo.Controls.VSLine()
        Me.tps_Total_Prevu = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Cadence_Prevu = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Passage_Prevu = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Reglage_Prevu = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_Quantite_Bas_Gauche = New CalreVo.Controls.VSLine()
        Me.pnl_Quantite_Top_Gauche = New System.Windows.Forms.Panel()
        Me.lbl_Quantite_Top_Gauche = New System.Windows.Forms.Label()
        Me.pnl_Quantite_Centre = New System.Windows.Forms.Panel()
        Me.pnl_Avancement = New System.Windows.Forms.Panel()
        Me.chk_Quantite_Termine = New CalreVo.Controls.VSCheckBox()
        Me.prg_Realiser = New DirectPlanning.WinLayer.ctlBarreProgression()
        Me.lbl_Progression_Realiser = New System.Windows.Forms.Label()
        Me.lbl_Titre_Progression_Realiser = New System.Windows.Forms.Label()
        Me.pnl_Quantite_realise = New System.Windows.Forms.Panel()
        Me.txt_Quantite_Realise = New CalreVo.Controls.VSUniteTextBox()
        Me.lbl_Pourcentage_de_la_cadence_prevue = New System.Windows.Forms.Label()
        Me.lin_Quantite_Top_Centre = New CalreVo.Controls.VSLine()
        Me.pnl_Quantite_Top_Centre = New System.Windows.Forms.Panel()
        Me.lbl_Quantite_Top_Centre = New System.Windows.Forms.Label()
        Me.tps_Arret_Realise = New CalreVo.Controls.VSUniteTextBox()
        Me.chk_Reglage_Realise_Termine = New CalreVo.Controls.VSCheckBox()
        Me.tps_Total_Realise = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Cadence_Realise = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Passage_Realise = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Reglage_Realise = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_Quantite_Bas_Centre = New CalreVo.Controls.VSLine()
        Me.pnl_Quantite_Gauche = New System.Windows.Forms.Panel()
        Me.lbl_planifie_explication = New System.Windows.Forms.Label()
        Me.tps_Total_Planifie = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Calc_Restant = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Passage_Planifie = New CalreVo.Controls.VSUniteTextBox()
        Me.tps_Reglage_Planifie = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_Quantite_Bas_Droite = New CalreVo.Controls.VSLine()
        Me.rdo_Planifier_2 = New System.Windows.Forms.RadioButton()
        Me.rdo_Planifier_1 = New System.Windows.Forms.RadioButton()
        Me.lbl_Planifier = New System.Windows.Forms.Label()
        Me.pnl_Quantite_Top_Droite = New System.Windows.Forms.Panel()
        Me.lbl_Quantite_Top_Droite = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.pnl_Quantite_Droite.SuspendLayout()
        Me.pnl_Quantite_Top_Gauche.SuspendLayout()
        Me.pnl_Quantite_Centre.SuspendLayout()
        Me.pnl_Avancement.SuspendLayout()
        Me.pnl_Quantite_realise.SuspendLayout()
        Me.pnl_Quantite_Top_Centre.SuspendLayout()
        Me.pnl_Quantite_Gauche.SuspendLayout()
        Me.pnl_Quantite_Top_Droite.SuspendLayout()
        Me.SuspendLayout()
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
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'pnl_Quantite_Droite
        '
        Me.pnl_Quantite_Droite.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Quantite_Droite.Controls.Add(Me.tps_Passage_Prevu_Pour_Avancement)
        Me.pnl_Quantite_Droite.Controls.Add(Me.txt_Quantite_Prevu)
        Me.pnl_Quantite_Droite.Controls.Add(Me.lin_Quantite_Top_Gauche)
        Me.pnl_Quantite_Droite.Controls.Add(Me.tps_Total_Prevu)
        Me.pnl_Quantite_Droite.Controls.Add(Me.tps_Cadence_Prevu)
        Me.pnl_Quantite_Droite.Controls.Add(Me.tps_Passage_Prevu)
        Me.pnl_Quantite_Droite.Controls.Add(Me.tps_Reglage_Prevu)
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
        Me.tps_Passage_Prevu_Pour_Avancement.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Passage_Prevu_Pour_Avancement.BoxLeft = 60
        Me.tps_Passage_Prevu_Pour_Avancement.BoxText = "0"
        Me.tps_Passage_Prevu_Pour_Avancement.BoxWidth = 45
        Me.tps_Passage_Prevu_Pour_Avancement.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Passage_Prevu_Pour_Avancement.LabelText = "pour 40%"
        Me.tps_Passage_Prevu_Pour_Avancement.Location = New System.Drawing.Point(194, 195)
        Me.tps_Passage_Prevu_Pour_Avancement.Name = "tps_Passage_Prevu_Pour_Avancement"
        Me.tps_Passage_Prevu_Pour_Avancement.ReadOnly = True
        Me.tps_Passage_Prevu_Pour_Avancement.Size = New System.Drawing.Size(122, 20)
        Me.tps_Passage_Prevu_Pour_Avancement.TabIndex = 5
        Me.tps_Passage_Prevu_Pour_Avancement.TabStop = False
        Me.tps_Passage_Prevu_Pour_Avancement.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Passage_Prevu_Pour_Avancement.Valeur = CType(0, Long)
        '
        'txt_Quantite_Prevu
        '
        Me.txt_Quantite_Prevu.Autoscaling = True
        Me.txt_Quantite_Prevu.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Decimal
        Me.txt_Quantite_Prevu.BoxLeft = 120
        Me.txt_Quantite_Prevu.BoxText = "0"
        Me.txt_Quantite_Prevu.BoxWidth = 64
        Me.txt_Quantite_Prevu.Dock = System.Windows.Forms.DockStyle.Top
        Me.txt_Quantite_Prevu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Quantite_Prevu.LabelText = "Quantité prévue"
        Me.txt_Quantite_Prevu.LabelUnite = "Mètres linéaires"
        Me.txt_Quantite_Prevu.Location = New System.Drawing.Point(0, 43)
        Me.txt_Quantite_Prevu.Name = "txt_Quantite_Prevu"
        Me.txt_Quantite_Prevu.ReadOnly = True
        Me.txt_Quantite_Prevu.Size = New System.Drawing.Size(330, 20)
        Me.txt_Quantite_Prevu.TabIndex = 0
        Me.txt_Quantite_Prevu.TabStop = False
        Me.txt_Quantite_Prevu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Quantite_Prevu.ThousandsVisible = True
        Me.txt_Quantite_Prevu.Valeur = CType(0, Long)
        '
        'lin_Quantite_Top_Gauche
        '
        Me.lin_Quantite_Top_Gauche.Dock = System.Windows.Forms.DockStyle.Top
        Me.lin_Quantite_Top_Gauche.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Quantite_Top_Gauche.Location = New System.Drawing.Point(0, 23)
        Me.lin_Quantite_Top_Gauche.Name = "lin_Quantite_Top_Gauche"
        Me.lin_Quantite_Top_Gauche.Size = New System.Drawing.Size(330, 20)
        Me.lin_Quantite_Top_Gauche.Style = CalreVo.Controls.VSLine.VSLine_STYLE.LINEFORMCHART
        Me.lin_Quantite_Top_Gauche.TabIndex = 0
        Me.lin_Quantite_Top_Gauche.TabStop = False
        Me.lin_Quantite_Top_Gauche.Text = "Quantité engagée prévue"
        '
        'tps_Total_Prevu
        '
        Me.tps_Total_Prevu.Autoscaling = True
        Me.tps_Total_Prevu.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Total_Prevu.BoxLeft = 120
        Me.tps_Total_Prevu.BoxText = "0"
        Me.tps_Total_Prevu.BoxWidth = 45
        Me.tps_Total_Prevu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Total_Prevu.LabelText = "Total prévu"
        Me.tps_Total_Prevu.Location = New System.Drawing.Point(3, 219)
        Me.tps_Total_Prevu.Name = "tps_Total_Prevu"
        Me.tps_Total_Prevu.ReadOnly = True
        Me.tps_Total_Prevu.Size = New System.Drawing.Size(180, 20)
        Me.tps_Total_Prevu.TabIndex = 3
        Me.tps_Total_Prevu.TabStop = False
        Me.tps_Total_Prevu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Total_Prevu.Valeur = CType(0, Long)
        '
        'tps_Cadence_Prevu
        '
        Me.tps_Cadence_Prevu.Autoscaling = True
        Me.tps_Cadence_Prevu.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Decimal
        Me.tps_Cadence_Prevu.BoxLeft = 120
        Me.tps_Cadence_Prevu.BoxText = "0"
        Me.tps_Cadence_Prevu.BoxWidth = 64
        Me.tps_Cadence_Prevu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Cadence_Prevu.LabelText = "Cadence prévue "
        Me.tps_Cadence_Prevu.LabelUnite = "Mètres linéaires/h"
        Me.tps_Cadence_Prevu.Location = New System.Drawing.Point(3, 252)
        Me.tps_Cadence_Prevu.Name = "tps_Cadence_Prevu"
        Me.tps_Cadence_Prevu.ReadOnly = True
        Me.tps_Cadence_Prevu.Size = New System.Drawing.Size(324, 20)
        Me.tps_Cadence_Prevu.TabIndex = 4
        Me.tps_Cadence_Prevu.TabStop = False
        Me.tps_Cadence_Prevu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Cadence_Prevu.ThousandsVisible = True
        Me.tps_Cadence_Prevu.Valeur = CType(0, Long)
        '
        'tps_Passage_Prevu
        '
        Me.tps_Passage_Prevu.Autoscaling = True
        Me.tps_Passage_Prevu.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Passage_Prevu.BoxLeft = 120
        Me.tps_Passage_Prevu.BoxText = "0"
        Me.tps_Passage_Prevu.BoxWidth = 45
        Me.tps_Passage_Prevu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Passage_Prevu.LabelText = "Passage prévu "
        Me.tps_Passage_Prevu.Location = New System.Drawing.Point(3, 195)
        Me.tps_Passage_Prevu.Name = "tps_Passage_Prevu"
        Me.tps_Passage_Prevu.ReadOnly = True
        Me.tps_Passage_Prevu.Size = New System.Drawing.Size(180, 20)
        Me.tps_Passage_Prevu.TabIndex = 2
        Me.tps_Passage_Prevu.TabStop = False
        Me.tps_Passage_Prevu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Passage_Prevu.Valeur = CType(0, Long)
        '
        'tps_Reglage_Prevu
        '
        Me.tps_Reglage_Prevu.Autoscaling = True
        Me.tps_Reglage_Prevu.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Reglage_Prevu.BoxLeft = 120
        Me.tps_Reglage_Prevu.BoxText = "0"
        Me.tps_Reglage_Prevu.BoxWidth = 45
        Me.tps_Reglage_Prevu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Reglage_Prevu.LabelText = "Réglage prévu "
        Me.tps_Reglage_Prevu.Location = New System.Drawing.Point(3, 171)
        Me.tps_Reglage_Prevu.Name = "tps_Reglage_Prevu"
        Me.tps_Reglage_Prevu.ReadOnly = True
        Me.tps_Reglage_Prevu.Size = New System.Drawing.Size(180, 20)
        Me.tps_Reglage_Prevu.TabIndex = 1
        Me.tps_Reglage_Prevu.TabStop = False
        Me.tps_Reglage_Prevu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Reglage_Prevu.Valeur = CType(0, Long)
        '
        'lin_Quantite_Bas_Gauche
        '
        Me.lin_Quantite_Bas_Gauche.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Quantite_Bas_Gauche.Location = New System.Drawing.Point(3, 148)
        Me.lin_Quantite_Bas_Gauche.Name = "lin_Quantite_Bas_Gauche"
        Me.lin_Quantite_Bas_Gauche.Size = New System.Drawing.Size(313, 20)
        Me.lin_Quantite_Bas_Gauche.Style = CalreVo.Controls.VSLine.VSLine_STYLE.LINEFORMCHART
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
        Me.pnl_Quantite_Centre.Controls.Add(Me.pnl_Avancement)
        Me.pnl_Quantite_Centre.Controls.Add(Me.pnl_Quantite_realise)
        Me.pnl_Quantite_Centre.Controls.Add(Me.lbl_Pourcentage_de_la_cadence_prevue)
        Me.pnl_Quantite_Centre.Controls.Add(Me.lin_Quantite_Top_Centre)
        Me.pnl_Quantite_Centre.Controls.Add(Me.pnl_Quantite_Top_Centre)
        Me.pnl_Quantite_Centre.Controls.Add(Me.tps_Arret_Realise)
        Me.pnl_Quantite_Centre.Controls.Add(Me.chk_Reglage_Realise_Termine)
        Me.pnl_Quantite_Centre.Controls.Add(Me.tps_Total_Realise)
        Me.pnl_Quantite_Centre.Controls.Add(Me.tps_Cadence_Realise)
        Me.pnl_Quantite_Centre.Controls.Add(Me.tps_Passage_Realise)
        Me.pnl_Quantite_Centre.Controls.Add(Me.tps_Reglage_Realise)
        Me.pnl_Quantite_Centre.Controls.Add(Me.lin_Quantite_Bas_Centre)
        Me.pnl_Quantite_Centre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Quantite_Centre.Location = New System.Drawing.Point(339, 3)
        Me.pnl_Quantite_Centre.Name = "pnl_Quantite_Centre"
        Me.pnl_Quantite_Centre.Size = New System.Drawing.Size(330, 315)
        Me.pnl_Quantite_Centre.TabIndex = 1
        '
        'pnl_Avancement
        '
        Me.pnl_Avancement.Controls.Add(Me.chk_Quantite_Termine)
        Me.pnl_Avancement.Controls.Add(Me.prg_Realiser)
        Me.pnl_Avancement.Controls.Add(Me.lbl_Progression_Realiser)
        Me.pnl_Avancement.Controls.Add(Me.lbl_Titre_Progression_Realiser)
        Me.pnl_Avancement.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Avancement.Location = New System.Drawing.Point(0, 72)
        Me.pnl_Avancement.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.pnl_Avancement.Name = "pnl_Avancement"
        Me.pnl_Avancement.Size = New System.Drawing.Size(330, 59)
        Me.pnl_Avancement.TabIndex = 2
        '
        'chk_Quantite_Termine
        '
        Me.chk_Quantite_Termine.ImageList = Nothing
        Me.chk_Quantite_Termine.LabelText = "Production terminée"
        Me.chk_Quantite_Termine.Location = New System.Drawing.Point(122, 34)
        Me.chk_Quantite_Termine.Name = "chk_Quantite_Termine"
        Me.chk_Quantite_Termine.Size = New System.Drawing.Size(180, 20)
        Me.chk_Quantite_Termine.TabIndex = 2
        '
        'prg_Realiser
        '
        Me.prg_Realiser.BackColor = System.Drawing.Color.Transparent
        Me.prg_Realiser.Etat_Avancement = 0
        Me.prg_Realiser.Location = New System.Drawing.Point(124, 5)
        Me.prg_Realiser.Name = "prg_Realiser"
        Me.prg_Realiser.Size = New System.Drawing.Size(180, 26)
        Me.prg_Realiser.TabIndex = 10
        Me.prg_Realiser.Valeur_Maximum = CType(100, Short)
        Me.prg_Realiser.Valeur_Minimum = CType(0, Short)
        '
        'lbl_Progression_Realiser
        '
        Me.lbl_Progression_Realiser.AutoSize = True
        Me.lbl_Progression_Realiser.Location = New System.Drawing.Point(82, 8)
        Me.lbl_Progression_Realiser.Name = "lbl_Progression_Realiser"
        Me.lbl_Progression_Realiser.Size = New System.Drawing.Size(24, 13)
        Me.lbl_Progression_Realiser.TabIndex = 9
        Me.lbl_Progression_Realiser.Text = "0 %"
        '
        'lbl_Titre_Progression_Realiser
        '
        Me.lbl_Titre_Progression_Realiser.AutoSize = True
        Me.lbl_Titre_Progression_Realiser.Location = New System.Drawing.Point(3, 8)
        Me.lbl_Titre_Progression_Realiser.Name = "lbl_Titre_Progression_Realiser"
        Me.lbl_Titre_Progression_Realiser.Size = New System.Drawing.Size(73, 13)
        Me.lbl_Titre_Progression_Realiser.TabIndex = 8
        Me.lbl_Titre_Progression_Realiser.Text = "Avancement :"
        '
        'pnl_Quantite_realise
        '
        Me.pnl_Quantite_realise.Controls.Add(Me.txt_Quantite_Realise)
        Me.pnl_Quantite_realise.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Quantite_realise.Location = New System.Drawing.Point(0, 43)
        Me.pnl_Quantite_realise.Name = "pnl_Quantite_realise"
        Me.pnl_Quantite_realise.Size = New System.Drawing.Size(330, 29)
        Me.pnl_Quantite_realise.TabIndex = 11
        '
        'txt_Quantite_Realise
        '
        Me.txt_Quantite_Realise.Autoscaling = True
        Me.txt_Quantite_Realise.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Decimal
        Me.txt_Quantite_Realise.BoxLeft = 120
        Me.txt_Quantite_Realise.BoxText = "0"
        Me.txt_Quantite_Realise.BoxWidth = 64
        Me.txt_Quantite_Realise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Quantite_Realise.LabelText = "Quantité réalisée"
        Me.txt_Quantite_Realise.LabelUnite = "Mètres linéaires"
        Me.txt_Quantite_Realise.Location = New System.Drawing.Point(4, 4)
        Me.txt_Quantite_Realise.MaxValue = 35791394
        Me.txt_Quantite_Realise.Name = "txt_Quantite_Realise"
        Me.txt_Quantite_Realise.Size = New System.Drawing.Size(330, 20)
        Me.txt_Quantite_Realise.TabIndex = 1
        Me.txt_Quantite_Realise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Quantite_Realise.ThousandsVisible = True
        Me.txt_Quantite_Realise.Valeur = CType(0, Long)
        '
        'lbl_Pourcentage_de_la_cadence_prevue
        '
        Me.lbl_Pourcentage_de_la_cadence_prevue.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Pourcentage_de_la_cadence_prevue.Location = New System.Drawing.Point(120, 277)
        Me.lbl_Pourcentage_de_la_cadence_prevue.Name = "lbl_Pourcentage_de_la_cadence_prevue"
        Me.lbl_Pourcentage_de_la_cadence_prevue.Size = New System.Drawing.Size(198, 18)
        Me.lbl_Pourcentage_de_la_cadence_prevue.TabIndex = 10
        Me.lbl_Pourcentage_de_la_cadence_prevue.Text = "100% de la cadence prévue"
        '
        'lin_Quantite_Top_Centre
        '
        Me.lin_Quantite_Top_Centre.Dock = System.Windows.Forms.DockStyle.Top
        Me.lin_Quantite_Top_Centre.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Quantite_Top_Centre.Location = New System.Drawing.Point(0, 23)
        Me.lin_Quantite_Top_Centre.Margin = New System.Windows.Forms.Padding(3, 10, 10, 3)
        Me.lin_Quantite_Top_Centre.Name = "lin_Quantite_Top_Centre"
        Me.lin_Quantite_Top_Centre.Padding = New System.Windows.Forms.Padding(5, 0, 10, 0)
        Me.lin_Quantite_Top_Centre.Size = New System.Drawing.Size(330, 20)
        Me.lin_Quantite_Top_Centre.Style = CalreVo.Controls.VSLine.VSLine_STYLE.LINEFORMCHART
        Me.lin_Quantite_Top_Centre.TabIndex = 0
        Me.lin_Quantite_Top_Centre.TabStop = False
        Me.lin_Quantite_Top_Centre.Text = "Quantité engagée réalisée"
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
        Me.lbl_Quantite_Top_Centre.Text = "Réalisé ( production déjà constatée )"
        Me.lbl_Quantite_Top_Centre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tps_Arret_Realise
        '
        Me.tps_Arret_Realise.Autoscaling = True
        Me.tps_Arret_Realise.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Arret_Realise.BoxLeft = 70
        Me.tps_Arret_Realise.BoxText = "0"
        Me.tps_Arret_Realise.BoxWidth = 45
        Me.tps_Arret_Realise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Arret_Realise.LabelText = "dont arrêts"
        Me.tps_Arret_Realise.Location = New System.Drawing.Point(189, 195)
        Me.tps_Arret_Realise.MaxValue = 65565
        Me.tps_Arret_Realise.Name = "tps_Arret_Realise"
        Me.tps_Arret_Realise.Size = New System.Drawing.Size(131, 20)
        Me.tps_Arret_Realise.TabIndex = 7
        Me.tps_Arret_Realise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Arret_Realise.Valeur = CType(0, Long)
        '
        'chk_Reglage_Realise_Termine
        '
        Me.chk_Reglage_Realise_Termine.ImageList = Nothing
        Me.chk_Reglage_Realise_Termine.LabelText = "Réglage terminé"
        Me.chk_Reglage_Realise_Termine.Location = New System.Drawing.Point(189, 173)
        Me.chk_Reglage_Realise_Termine.Name = "chk_Reglage_Realise_Termine"
        Me.chk_Reglage_Realise_Termine.Size = New System.Drawing.Size(117, 20)
        Me.chk_Reglage_Realise_Termine.TabIndex = 5
        '
        'tps_Total_Realise
        '
        Me.tps_Total_Realise.Autoscaling = True
        Me.tps_Total_Realise.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Total_Realise.BoxLeft = 120
        Me.tps_Total_Realise.BoxText = "0"
        Me.tps_Total_Realise.BoxWidth = 45
        Me.tps_Total_Realise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Total_Realise.LabelText = "Total réalisé"
        Me.tps_Total_Realise.Location = New System.Drawing.Point(3, 219)
        Me.tps_Total_Realise.Name = "tps_Total_Realise"
        Me.tps_Total_Realise.ReadOnly = True
        Me.tps_Total_Realise.Size = New System.Drawing.Size(180, 20)
        Me.tps_Total_Realise.TabIndex = 8
        Me.tps_Total_Realise.TabStop = False
        Me.tps_Total_Realise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Total_Realise.Valeur = CType(0, Long)
        '
        'tps_Cadence_Realise
        '
        Me.tps_Cadence_Realise.Autoscaling = True
        Me.tps_Cadence_Realise.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Decimal
        Me.tps_Cadence_Realise.BoxLeft = 120
        Me.tps_Cadence_Realise.BoxText = "0"
        Me.tps_Cadence_Realise.BoxWidth = 64
        Me.tps_Cadence_Realise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Cadence_Realise.LabelText = "Cadence réalisée"
        Me.tps_Cadence_Realise.LabelUnite = "Mètres linéaires/h"
        Me.tps_Cadence_Realise.Location = New System.Drawing.Point(3, 252)
        Me.tps_Cadence_Realise.Name = "tps_Cadence_Realise"
        Me.tps_Cadence_Realise.ReadOnly = True
        Me.tps_Cadence_Realise.Size = New System.Drawing.Size(327, 20)
        Me.tps_Cadence_Realise.TabIndex = 9
        Me.tps_Cadence_Realise.TabStop = False
        Me.tps_Cadence_Realise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Cadence_Realise.ThousandsVisible = True
        Me.tps_Cadence_Realise.Valeur = CType(0, Long)
        '
        'tps_Passage_Realise
        '
        Me.tps_Passage_Realise.Autoscaling = True
        Me.tps_Passage_Realise.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Passage_Realise.BoxLeft = 120
        Me.tps_Passage_Realise.BoxText = "0"
        Me.tps_Passage_Realise.BoxWidth = 45
        Me.tps_Passage_Realise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Passage_Realise.LabelText = "Passage réalisé "
        Me.tps_Passage_Realise.Location = New System.Drawing.Point(3, 195)
        Me.tps_Passage_Realise.MaxValue = 65565
        Me.tps_Passage_Realise.Name = "tps_Passage_Realise"
        Me.tps_Passage_Realise.Size = New System.Drawing.Size(180, 20)
        Me.tps_Passage_Realise.TabIndex = 6
        Me.tps_Passage_Realise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Passage_Realise.Valeur = CType(0, Long)
        '
        'tps_Reglage_Realise
        '
        Me.tps_Reglage_Realise.Autoscaling = True
        Me.tps_Reglage_Realise.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Reglage_Realise.BoxLeft = 120
        Me.tps_Reglage_Realise.BoxText = "0"
        Me.tps_Reglage_Realise.BoxWidth = 45
        Me.tps_Reglage_Realise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Reglage_Realise.LabelText = "Réglage réalisé"
        Me.tps_Reglage_Realise.Location = New System.Drawing.Point(3, 171)
        Me.tps_Reglage_Realise.MaxValue = 65565
        Me.tps_Reglage_Realise.Name = "tps_Reglage_Realise"
        Me.tps_Reglage_Realise.Size = New System.Drawing.Size(180, 20)
        Me.tps_Reglage_Realise.TabIndex = 4
        Me.tps_Reglage_Realise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Reglage_Realise.Valeur = CType(0, Long)
        '
        'lin_Quantite_Bas_Centre
        '
        Me.lin_Quantite_Bas_Centre.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Quantite_Bas_Centre.Location = New System.Drawing.Point(3, 148)
        Me.lin_Quantite_Bas_Centre.Name = "lin_Quantite_Bas_Centre"
        Me.lin_Quantite_Bas_Centre.Size = New System.Drawing.Size(315, 20)
        Me.lin_Quantite_Bas_Centre.Style = CalreVo.Controls.VSLine.VSLine_STYLE.LINEFORMCHART
        Me.lin_Quantite_Bas_Centre.TabIndex = 3
        Me.lin_Quantite_Bas_Centre.TabStop = False
        Me.lin_Quantite_Bas_Centre.Text = "Durées réalisées"
        '
        'pnl_Quantite_Gauche
        '
        Me.pnl_Quantite_Gauche.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Quantite_Gauche.Controls.Add(Me.lbl_planifie_explication)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.tps_Total_Planifie)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.tps_Calc_Restant)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.tps_Passage_Planifie)
        Me.pnl_Quantite_Gauche.Controls.Add(Me.tps_Reglage_Planifie)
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
        Me.lbl_planifie_explication.TabIndex = 0
        Me.lbl_planifie_explication.Text = "La durée prévue actualisée est la somme de la durée réalisée et d'une évaluation " & _
            "de la durée restante."
        '
        'tps_Total_Planifie
        '
        Me.tps_Total_Planifie.Autoscaling = True
        Me.tps_Total_Planifie.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Total_Planifie.BoxLeft = 120
        Me.tps_Total_Planifie.BoxText = "0"
        Me.tps_Total_Planifie.BoxWidth = 45
        Me.tps_Total_Planifie.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Total_Planifie.LabelText = "Total actualisé"
        Me.tps_Total_Planifie.Location = New System.Drawing.Point(3, 219)
        Me.tps_Total_Planifie.Name = "tps_Total_Planifie"
        Me.tps_Total_Planifie.ReadOnly = True
        Me.tps_Total_Planifie.Size = New System.Drawing.Size(180, 20)
        Me.tps_Total_Planifie.TabIndex = 8
        Me.tps_Total_Planifie.TabStop = False
        Me.tps_Total_Planifie.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Total_Planifie.Valeur = CType(0, Long)
        '
        'tps_Calc_Restant
        '
        Me.tps_Calc_Restant.Autoscaling = True
        Me.tps_Calc_Restant.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Calc_Restant.BoxLeft = 80
        Me.tps_Calc_Restant.BoxText = "0"
        Me.tps_Calc_Restant.BoxWidth = 45
        Me.tps_Calc_Restant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Calc_Restant.LabelText = "dont restant"
        Me.tps_Calc_Restant.Location = New System.Drawing.Point(189, 195)
        Me.tps_Calc_Restant.Name = "tps_Calc_Restant"
        Me.tps_Calc_Restant.ReadOnly = True
        Me.tps_Calc_Restant.Size = New System.Drawing.Size(140, 20)
        Me.tps_Calc_Restant.TabIndex = 7
        Me.tps_Calc_Restant.TabStop = False
        Me.tps_Calc_Restant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Calc_Restant.Valeur = CType(0, Long)
        '
        'tps_Passage_Planifie
        '
        Me.tps_Passage_Planifie.Autoscaling = True
        Me.tps_Passage_Planifie.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Passage_Planifie.BoxLeft = 120
        Me.tps_Passage_Planifie.BoxText = "0"
        Me.tps_Passage_Planifie.BoxWidth = 45
        Me.tps_Passage_Planifie.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Passage_Planifie.LabelText = "Passage actualisé"
        Me.tps_Passage_Planifie.Location = New System.Drawing.Point(3, 195)
        Me.tps_Passage_Planifie.Name = "tps_Passage_Planifie"
        Me.tps_Passage_Planifie.ReadOnly = True
        Me.tps_Passage_Planifie.Size = New System.Drawing.Size(180, 20)
        Me.tps_Passage_Planifie.TabIndex = 6
        Me.tps_Passage_Planifie.TabStop = False
        Me.tps_Passage_Planifie.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Passage_Planifie.Valeur = CType(0, Long)
        '
        'tps_Reglage_Planifie
        '
        Me.tps_Reglage_Planifie.Autoscaling = True
        Me.tps_Reglage_Planifie.BoxDataType = CalreVo.Controls.eUniteBoxDataType.Heures_Minutes_Secondes
        Me.tps_Reglage_Planifie.BoxLeft = 120
        Me.tps_Reglage_Planifie.BoxText = "0"
        Me.tps_Reglage_Planifie.BoxWidth = 45
        Me.tps_Reglage_Planifie.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tps_Reglage_Planifie.LabelText = "Réglage actualisé"
        Me.tps_Reglage_Planifie.Location = New System.Drawing.Point(3, 171)
        Me.tps_Reglage_Planifie.Name = "tps_Reglage_Planifie"
        Me.tps_Reglage_Planifie.ReadOnly = True
        Me.tps_Reglage_Planifie.Size = New System.Drawing.Size(180, 20)
        Me.tps_Reglage_Planifie.TabIndex = 5
        Me.tps_Reglage_Planifie.TabStop = False
        Me.tps_Reglage_Planifie.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tps_Reglage_Planifie.Valeur = CType(0, Long)
        '
        'lin_Quantite_Bas_Droite
        '
        Me.lin_Quantite_Bas_Droite.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Quantite_Bas_Droite.Location = New System.Drawing.Point(3, 148)
        Me.lin_Quantite_Bas_Droite.Name = "lin_Quantite_Bas_Droite"
        Me.lin_Quantite_Bas_Droite.Size = New System.Drawing.Size(319, 20)
        Me.lin_Quantite_Bas_Droite.Style = CalreVo.Controls.VSLine.VSLine_STYLE.LINEFORMCHART
        Me.lin_Quantite_Bas_Droite.TabIndex = 4
        Me.lin_Quantite_Bas_Droite.TabStop = False
        Me.lin_Quantite_Bas_Droite.Text = "Durées prévues actualisées"
        '
        'rdo_Planifier_2
        '
        Me.rdo_Planifier_2.AutoSize = True
        Me.rdo_Planifier_2.Location = New System.Drawing.Point(26, 120)
        Me.rdo_Planifier_2.Name = "rdo_Planifier_2"
        Me.rdo_Planifier_2.Size = New System.Drawing.Size(161, 17)
        Me.rdo_Planifier_2.TabIndex = 3
        Me.rdo_Planifier_2.Text = "la cadence théorique prévue"
        Me.rdo_Planifier_2.UseVisualStyleBackColor = True
        '
        'rdo_Planifier_1
        '
        Me.rdo_Planifier_1.AutoSize = True
        Me.rdo_Planifier_1.Checked = True
        Me.rdo_Planifier_1.Location = New System.Drawing.Point(26, 97)
        Me.rdo_Planifier_1.Name = "rdo_Planifier_1"
        Me.rdo_Planifier_1.Size = New System.Drawing.Size(237, 17)
        Me.rdo_Planifier_1.TabIndex = 2
        Me.rdo_Planifier_1.TabStop = True
        Me.rdo_Planifier_1.Text = "la cadence réelle déjà constatée (hors arrêts)"
        Me.rdo_Planifier_1.UseVisualStyleBackColor = True
        '
        'lbl_Planifier
        '
        Me.lbl_Planifier.Location = New System.Drawing.Point(3, 77)
        Me.lbl_Planifier.Name = "lbl_Planifier"
        Me.lbl_Planifier.Size = New System.Drawing.Size(317, 17)
        Me.lbl_Planifier.TabIndex = 1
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
        'ctlDetailTacheQuantiteIndustrie
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Name = "ctlDetailTacheQuantiteIndustrie"
        Me.Size = New System.Drawing.Size(1010, 312)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.pnl_Quantite_Droite.ResumeLayout(False)
        Me.pnl_Quantite_Top_Gauche.ResumeLayout(False)
        Me.pnl_Quantite_Centre.ResumeLayout(False)
        Me.pnl_Avancement.ResumeLayout(False)
        Me.pnl_Avancement.PerformLayout()
        Me.pnl_Quantite_realise.ResumeLayout(False)
        Me.pnl_Quantite_Top_Centre.ResumeLayout(False)
        Me.pnl_Quantite_Gauche.ResumeLayout(False)
        Me.pnl_Quantite_Gauche.PerformLayout()
        Me.pnl_Quantite_Top_Droite.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnl_Quantite_Droite As System.Windows.Forms.Panel
    Friend WithEvents tps_Total_Prevu As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Cadence_Prevu As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Passage_Prevu As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Reglage_Prevu As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lin_Quantite_Bas_Gauche As CalreVo.Controls.VSLine
    Friend WithEvents txt_Quantite_Prevu As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents pnl_Quantite_Top_Gauche As System.Windows.Forms.Panel
    Friend WithEvents lbl_Quantite_Top_Gauche As System.Windows.Forms.Label
    Friend WithEvents lin_Quantite_Top_Gauche As CalreVo.Controls.VSLine
    Friend WithEvents pnl_Quantite_Centre As System.Windows.Forms.Panel
    Friend WithEvents tps_Arret_Realise As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents chk_Reglage_Realise_Termine As CalreVo.Controls.VSCheckBox
    Friend WithEvents tps_Total_Realise As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Cadence_Realise As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Passage_Realise As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Reglage_Realise As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lin_Quantite_Bas_Centre As CalreVo.Controls.VSLine
    Friend WithEvents txt_Quantite_Realise As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents pnl_Quantite_Top_Centre As System.Windows.Forms.Panel
    Friend WithEvents lbl_Quantite_Top_Centre As System.Windows.Forms.Label
    Friend WithEvents lin_Quantite_Top_Centre As CalreVo.Controls.VSLine
    Friend WithEvents pnl_Quantite_Gauche As System.Windows.Forms.Panel
    Friend WithEvents lbl_planifie_explication As System.Windows.Forms.Label
    Friend WithEvents tps_Total_Planifie As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Calc_Restant As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Passage_Planifie As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents tps_Reglage_Planifie As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lin_Quantite_Bas_Droite As CalreVo.Controls.VSLine
    Friend WithEvents rdo_Planifier_2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Planifier_1 As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_Planifier As System.Windows.Forms.Label
    Friend WithEvents pnl_Quantite_Top_Droite As System.Windows.Forms.Panel
    Friend WithEvents lbl_Quantite_Top_Droite As System.Windows.Forms.Label
    Friend WithEvents pnl_Avancement As System.Windows.Forms.Panel
    Friend WithEvents chk_Quantite_Termine As CalreVo.Controls.VSCheckBox
    Friend WithEvents prg_Realiser As DirectPlanning.WinLayer.ctlBarreProgression
    Friend WithEvents lbl_Progression_Realiser As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Progression_Realiser As System.Windows.Forms.Label
    Friend WithEvents tps_Passage_Prevu_Pour_Avancement As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lbl_Pourcentage_de_la_cadence_prevue As System.Windows.Forms.Label
    Friend WithEvents pnl_Quantite_realise As System.Windows.Forms.Panel

End Class
