<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetailRessource
    Inherits DirectPlanning.WinLayer.frmAdvDetailRoot

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailRessource))
        Me.tabpan_Param = New System.Windows.Forms.TableLayoutPanel()
        Me.pnl_Element_technique = New System.Windows.Forms.Panel()
        Me.lbl_Element_technique = New System.Windows.Forms.Label()
        Me.ongr_Ressource = New CalreVo.Controls.VSCustomTabControl()
        Me.ong_General = New CalreVo.Controls.VSCustomTabPage(Me.components)
        Me.pnl_Zones_Param = New System.Windows.Forms.Panel()
        Me.ln_Zones_Param = New CalreVo.Controls.VSLine()
        Me.pnl_Donnees_Technique = New System.Windows.Forms.Panel()
        Me.txt_Cadence = New CalreVo.Controls.VSUniteTextBox()
        Me.txt_Duree_Reglage = New CalreVo.Controls.VSUniteTextBox()
        Me.lin_donne_comp_2 = New CalreVo.Controls.VSLine()
        Me.txt_Lib_Activite = New CalreVo.Controls.VSTextBox()
        Me.txt_Cod_Activite = New CalreVo.Controls.VSTextBox()
        Me.txt_Lib_Unite_Oeuvre = New CalreVo.Controls.VSTextBox()
        Me.txt_Cod_Unite_Oeuvre = New CalreVo.Controls.VSTextBox()
        Me.ln_Donnees_Technique = New CalreVo.Controls.VSLine()
        Me.pnl_General = New System.Windows.Forms.Panel()
        Me.txt_Lib_Groupe = New CalreVo.Controls.VSTextBox()
        Me.txt_Cod = New CalreVo.Controls.VSTextBox()
        Me.txt_Lib = New CalreVo.Controls.VSTextBox()
        Me.txt_Couleur = New CalreVo.Controls.VSTextBox()
        Me.txt_Cod_Groupe = New CalreVo.Controls.VSTextBox()
        Me.ong_Memo = New CalreVo.Controls.VSCustomTabPage(Me.components)
        Me.pan_Notes = New System.Windows.Forms.Panel()
        Me.txt_Note = New CalreVo.Controls.VSNotePad()
        Me.ong_Param = New CalreVo.Controls.VSCustomTabPage(Me.components)
        Me.VsUniteTextBox1 = New CalreVo.Controls.VSUniteTextBox()
        Me.pan_Bas.SuspendLayout()
        Me.tabpan_Param.SuspendLayout()
        Me.pnl_Element_technique.SuspendLayout()
        Me.ongr_Ressource.SuspendLayout()
        Me.ong_General.SuspendLayout()
        Me.pnl_Zones_Param.SuspendLayout()
        Me.pnl_Donnees_Technique.SuspendLayout()
        Me.pnl_General.SuspendLayout()
        Me.ong_Memo.SuspendLayout()
        Me.pan_Notes.SuspendLayout()
        Me.ong_Param.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Annuler
        '
        Me.btn_Annuler.Location = New System.Drawing.Point(473, 7)
        Me.btn_Annuler.TabIndex = 2
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(340, 7)
        Me.btn_OK.TabIndex = 1
        '
        'btn_Suivant
        '
        Me.btn_Suivant.Location = New System.Drawing.Point(207, 7)
        Me.btn_Suivant.TabIndex = 0
        '
        'pan_Bas
        '
        Me.pan_Bas.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pan_Bas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pan_Bas.Location = New System.Drawing.Point(0, 444)
        Me.pan_Bas.Size = New System.Drawing.Size(560, 36)
        Me.pan_Bas.TabIndex = 1
        '
        'tabpan_Param
        '
        Me.tabpan_Param.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tabpan_Param.ColumnCount = 1
        Me.tabpan_Param.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tabpan_Param.Controls.Add(Me.pnl_Element_technique, 0, 0)
        Me.tabpan_Param.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabpan_Param.Location = New System.Drawing.Point(3, 3)
        Me.tabpan_Param.Name = "tabpan_Param"
        Me.tabpan_Param.RowCount = 1
        Me.tabpan_Param.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tabpan_Param.Size = New System.Drawing.Size(546, 412)
        Me.tabpan_Param.TabIndex = 0
        '
        'pnl_Element_technique
        '
        Me.pnl_Element_technique.Controls.Add(Me.lbl_Element_technique)
        Me.pnl_Element_technique.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Element_technique.Location = New System.Drawing.Point(3, 3)
        Me.pnl_Element_technique.Name = "pnl_Element_technique"
        Me.pnl_Element_technique.Size = New System.Drawing.Size(540, 406)
        Me.pnl_Element_technique.TabIndex = 0
        '
        'lbl_Element_technique
        '
        Me.lbl_Element_technique.AutoSize = True
        Me.lbl_Element_technique.Location = New System.Drawing.Point(1, 1)
        Me.lbl_Element_technique.Name = "lbl_Element_technique"
        Me.lbl_Element_technique.Size = New System.Drawing.Size(485, 13)
        Me.lbl_Element_technique.TabIndex = 0
        Me.lbl_Element_technique.Text = "Veuillez décocher les éléments techniques qui n'ont pas d'intérêt ou pas de sens " & _
            "pour cette machine :"
        '
        'ongr_Ressource
        '
        Me.ongr_Ressource.ColorTabManager = CalreVo.Controls.VSCustomTabControl.eTabColorManager.Office_2007
        Me.ongr_Ressource.Controls.Add(Me.ong_General)
        Me.ongr_Ressource.Controls.Add(Me.ong_Memo)
        Me.ongr_Ressource.Controls.Add(Me.ong_Param)
        Me.ongr_Ressource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ongr_Ressource.HotTrack = True
        Me.ongr_Ressource.ItemSize = New System.Drawing.Size(62, 18)
        Me.ongr_Ressource.Location = New System.Drawing.Point(0, 0)
        Me.ongr_Ressource.Name = "ongr_Ressource"
        Me.ongr_Ressource.Padding = New System.Drawing.Point(25, 0)
        Me.ongr_Ressource.SelectedIndex = 0
        Me.ongr_Ressource.Size = New System.Drawing.Size(560, 444)
        Me.ongr_Ressource.TabIndex = 0
        Me.ongr_Ressource.TabStyle = CalreVo.Controls.VSCustomTabControl.eTabStyle.VisualStudio
        '
        'ong_General
        '
        Me.ong_General.BackColor = System.Drawing.Color.White
        Me.ong_General.Controls.Add(Me.pnl_Zones_Param)
        Me.ong_General.Controls.Add(Me.pnl_Donnees_Technique)
        Me.ong_General.Controls.Add(Me.pnl_General)
        Me.ong_General.Location = New System.Drawing.Point(4, 22)
        Me.ong_General.Name = "ong_General"
        Me.ong_General.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_General.Size = New System.Drawing.Size(552, 418)
        Me.ong_General.TabIndex = 0
        Me.ong_General.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.Aucun
        Me.ong_General.Text = "Général"
        '
        'pnl_Zones_Param
        '
        Me.pnl_Zones_Param.Controls.Add(Me.ln_Zones_Param)
        Me.pnl_Zones_Param.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Zones_Param.Location = New System.Drawing.Point(3, 271)
        Me.pnl_Zones_Param.Name = "pnl_Zones_Param"
        Me.pnl_Zones_Param.Size = New System.Drawing.Size(546, 144)
        Me.pnl_Zones_Param.TabIndex = 2
        '
        'ln_Zones_Param
        '
        Me.ln_Zones_Param.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ln_Zones_Param.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.ln_Zones_Param.Location = New System.Drawing.Point(3, 0)
        Me.ln_Zones_Param.Name = "ln_Zones_Param"
        Me.ln_Zones_Param.Size = New System.Drawing.Size(533, 20)
        Me.ln_Zones_Param.Style = CalreVo.Controls.VSLine.VSLine_STYLE.TEXT_UNDERLINE
        Me.ln_Zones_Param.TabIndex = 0
        Me.ln_Zones_Param.TabStop = False
        Me.ln_Zones_Param.Text = "Données complémentaires"
        '
        'pnl_Donnees_Technique
        '
        Me.pnl_Donnees_Technique.Controls.Add(Me.txt_Cadence)
        Me.pnl_Donnees_Technique.Controls.Add(Me.txt_Duree_Reglage)
        Me.pnl_Donnees_Technique.Controls.Add(Me.lin_donne_comp_2)
        Me.pnl_Donnees_Technique.Controls.Add(Me.txt_Lib_Activite)
        Me.pnl_Donnees_Technique.Controls.Add(Me.txt_Cod_Activite)
        Me.pnl_Donnees_Technique.Controls.Add(Me.txt_Lib_Unite_Oeuvre)
        Me.pnl_Donnees_Technique.Controls.Add(Me.txt_Cod_Unite_Oeuvre)
        Me.pnl_Donnees_Technique.Controls.Add(Me.ln_Donnees_Technique)
        Me.pnl_Donnees_Technique.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Donnees_Technique.Location = New System.Drawing.Point(3, 112)
        Me.pnl_Donnees_Technique.Name = "pnl_Donnees_Technique"
        Me.pnl_Donnees_Technique.Size = New System.Drawing.Size(546, 159)
        Me.pnl_Donnees_Technique.TabIndex = 1
        '
        'txt_Cadence
        '
        Me.txt_Cadence.Autoscaling = True
        Me.txt_Cadence.BoxDataType = CalreVo.Controls.eUniteBoxDataType.NUMERIC
        Me.txt_Cadence.BoxLeft = 244
        Me.txt_Cadence.BoxText = "0"
        Me.txt_Cadence.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cadence.LabelText = "Durée de réglage"
        Me.txt_Cadence.Location = New System.Drawing.Point(7, 131)
        Me.txt_Cadence.Name = "txt_Cadence"
        Me.txt_Cadence.Size = New System.Drawing.Size(529, 20)
        Me.txt_Cadence.TabIndex = 20
        Me.txt_Cadence.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Cadence.ThousandsVisible = True
        Me.txt_Cadence.Valeur = 0L
        '
        'txt_Duree_Reglage
        '
        Me.txt_Duree_Reglage.Autoscaling = True
        Me.txt_Duree_Reglage.BoxDataType = CalreVo.Controls.eUniteBoxDataType.HOUR
        Me.txt_Duree_Reglage.BoxLeft = 244
        Me.txt_Duree_Reglage.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Duree_Reglage.LabelText = "Durée de réglage"
        Me.txt_Duree_Reglage.Location = New System.Drawing.Point(7, 104)
        Me.txt_Duree_Reglage.Name = "txt_Duree_Reglage"
        Me.txt_Duree_Reglage.Size = New System.Drawing.Size(529, 20)
        Me.txt_Duree_Reglage.TabIndex = 5
        Me.txt_Duree_Reglage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Duree_Reglage.Valeur = Nothing
        '
        'lin_donne_comp_2
        '
        Me.lin_donne_comp_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lin_donne_comp_2.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_donne_comp_2.Location = New System.Drawing.Point(4, 55)
        Me.lin_donne_comp_2.Name = "lin_donne_comp_2"
        Me.lin_donne_comp_2.Size = New System.Drawing.Size(533, 20)
        Me.lin_donne_comp_2.Style = CalreVo.Controls.VSLine.VSLine_STYLE.TEXT_UNDERLINE
        Me.lin_donne_comp_2.TabIndex = 19
        Me.lin_donne_comp_2.TabStop = False
        Me.lin_donne_comp_2.Text = "Pour saisir les données techniques ci-dessous, vous devez saisir une unité d'œuvr" & _
            "e pour cette machine :"
        '
        'txt_Lib_Activite
        '
        Me.txt_Lib_Activite.Autoscaling = True
        Me.txt_Lib_Activite.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.txt_Lib_Activite.BoxLeft = 1
        Me.txt_Lib_Activite.BoxWidth = 158
        Me.txt_Lib_Activite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib_Activite.Location = New System.Drawing.Point(356, 78)
        Me.txt_Lib_Activite.MinValue = -2147483648
        Me.txt_Lib_Activite.Name = "txt_Lib_Activite"
        Me.txt_Lib_Activite.RbtnEnabled = False
        Me.txt_Lib_Activite.RbtnImage = CType(resources.GetObject("txt_Lib_Activite.RbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Activite.RbtnVisible = True
        Me.txt_Lib_Activite.ReadOnly = True
        Me.txt_Lib_Activite.Size = New System.Drawing.Size(187, 20)
        Me.txt_Lib_Activite.TabIndex = 4
        '
        'txt_Cod_Activite
        '
        Me.txt_Cod_Activite.Autoscaling = True
        Me.txt_Cod_Activite.BoxLeft = 244
        Me.txt_Cod_Activite.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Cod_Activite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod_Activite.LabelText = "Opération par défaut"
        Me.txt_Cod_Activite.LbtnEnabled = False
        Me.txt_Cod_Activite.LbtnImage = CType(resources.GetObject("txt_Cod_Activite.LbtnImage"), System.Drawing.Image)
        Me.txt_Cod_Activite.LbtnVisible = True
        Me.txt_Cod_Activite.Location = New System.Drawing.Point(6, 78)
        Me.txt_Cod_Activite.MaxLength = 50
        Me.txt_Cod_Activite.MinValue = -2147483648
        Me.txt_Cod_Activite.Name = "txt_Cod_Activite"
        Me.txt_Cod_Activite.Size = New System.Drawing.Size(345, 20)
        Me.txt_Cod_Activite.TabIndex = 3
        '
        'txt_Lib_Unite_Oeuvre
        '
        Me.txt_Lib_Unite_Oeuvre.Autoscaling = True
        Me.txt_Lib_Unite_Oeuvre.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.txt_Lib_Unite_Oeuvre.BoxLeft = 1
        Me.txt_Lib_Unite_Oeuvre.BoxWidth = 158
        Me.txt_Lib_Unite_Oeuvre.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib_Unite_Oeuvre.Location = New System.Drawing.Point(357, 29)
        Me.txt_Lib_Unite_Oeuvre.MinValue = -2147483648
        Me.txt_Lib_Unite_Oeuvre.Name = "txt_Lib_Unite_Oeuvre"
        Me.txt_Lib_Unite_Oeuvre.RbtnImage = CType(resources.GetObject("txt_Lib_Unite_Oeuvre.RbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Unite_Oeuvre.RbtnVisible = True
        Me.txt_Lib_Unite_Oeuvre.ReadOnly = True
        Me.txt_Lib_Unite_Oeuvre.Size = New System.Drawing.Size(186, 20)
        Me.txt_Lib_Unite_Oeuvre.TabIndex = 2
        '
        'txt_Cod_Unite_Oeuvre
        '
        Me.txt_Cod_Unite_Oeuvre.Autoscaling = True
        Me.txt_Cod_Unite_Oeuvre.BoxLeft = 244
        Me.txt_Cod_Unite_Oeuvre.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Cod_Unite_Oeuvre.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod_Unite_Oeuvre.LabelText = "Unité d'œuvre (Quantité exprimée en) "
        Me.txt_Cod_Unite_Oeuvre.LbtnEnabled = False
        Me.txt_Cod_Unite_Oeuvre.LbtnImage = CType(resources.GetObject("txt_Cod_Unite_Oeuvre.LbtnImage"), System.Drawing.Image)
        Me.txt_Cod_Unite_Oeuvre.LbtnVisible = True
        Me.txt_Cod_Unite_Oeuvre.Location = New System.Drawing.Point(6, 29)
        Me.txt_Cod_Unite_Oeuvre.MaxLength = 50
        Me.txt_Cod_Unite_Oeuvre.MinValue = -2147483648
        Me.txt_Cod_Unite_Oeuvre.Name = "txt_Cod_Unite_Oeuvre"
        Me.txt_Cod_Unite_Oeuvre.Size = New System.Drawing.Size(345, 20)
        Me.txt_Cod_Unite_Oeuvre.TabIndex = 1
        '
        'ln_Donnees_Technique
        '
        Me.ln_Donnees_Technique.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ln_Donnees_Technique.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.ln_Donnees_Technique.Location = New System.Drawing.Point(3, 3)
        Me.ln_Donnees_Technique.Name = "ln_Donnees_Technique"
        Me.ln_Donnees_Technique.Size = New System.Drawing.Size(533, 20)
        Me.ln_Donnees_Technique.Style = CalreVo.Controls.VSLine.VSLine_STYLE.TEXT_UNDERLINE
        Me.ln_Donnees_Technique.TabIndex = 0
        Me.ln_Donnees_Technique.TabStop = False
        Me.ln_Donnees_Technique.Text = "Données complémentaires"
        '
        'pnl_General
        '
        Me.pnl_General.Controls.Add(Me.txt_Lib_Groupe)
        Me.pnl_General.Controls.Add(Me.txt_Cod)
        Me.pnl_General.Controls.Add(Me.txt_Lib)
        Me.pnl_General.Controls.Add(Me.txt_Couleur)
        Me.pnl_General.Controls.Add(Me.txt_Cod_Groupe)
        Me.pnl_General.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_General.Location = New System.Drawing.Point(3, 3)
        Me.pnl_General.Name = "pnl_General"
        Me.pnl_General.Size = New System.Drawing.Size(546, 109)
        Me.pnl_General.TabIndex = 0
        '
        'txt_Lib_Groupe
        '
        Me.txt_Lib_Groupe.Autoscaling = True
        Me.txt_Lib_Groupe.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.txt_Lib_Groupe.BoxLeft = 1
        Me.txt_Lib_Groupe.BoxWidth = 158
        Me.txt_Lib_Groupe.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib_Groupe.Location = New System.Drawing.Point(357, 58)
        Me.txt_Lib_Groupe.MinValue = -2147483648
        Me.txt_Lib_Groupe.Name = "txt_Lib_Groupe"
        Me.txt_Lib_Groupe.RbtnImage = CType(resources.GetObject("txt_Lib_Groupe.RbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Groupe.RbtnVisible = True
        Me.txt_Lib_Groupe.ReadOnly = True
        Me.txt_Lib_Groupe.Size = New System.Drawing.Size(186, 20)
        Me.txt_Lib_Groupe.TabIndex = 3
        '
        'txt_Cod
        '
        Me.txt_Cod.Autoscaling = True
        Me.txt_Cod.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Cod.BoxLeft = 244
        Me.txt_Cod.BoxWidth = 269
        Me.txt_Cod.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Cod.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod.LabelText = "Code Machine"
        Me.txt_Cod.Location = New System.Drawing.Point(8, 6)
        Me.txt_Cod.MaxLength = 50
        Me.txt_Cod.MinValue = -2147483648
        Me.txt_Cod.Name = "txt_Cod"
        Me.txt_Cod.Size = New System.Drawing.Size(535, 20)
        Me.txt_Cod.TabIndex = 0
        '
        'txt_Lib
        '
        Me.txt_Lib.Autoscaling = True
        Me.txt_Lib.BoxLeft = 244
        Me.txt_Lib.BoxWidth = 269
        Me.txt_Lib.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib.LabelText = "Libellé Machine"
        Me.txt_Lib.Location = New System.Drawing.Point(8, 32)
        Me.txt_Lib.MaxLength = 200
        Me.txt_Lib.MinValue = -2147483648
        Me.txt_Lib.Name = "txt_Lib"
        Me.txt_Lib.Size = New System.Drawing.Size(535, 20)
        Me.txt_Lib.TabIndex = 1
        '
        'txt_Couleur
        '
        Me.txt_Couleur.Autoscaling = True
        Me.txt_Couleur.BoxLeft = 244
        Me.txt_Couleur.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Couleur.LabelText = "Couleur"
        Me.txt_Couleur.Location = New System.Drawing.Point(7, 85)
        Me.txt_Couleur.MinValue = -2147483648
        Me.txt_Couleur.Name = "txt_Couleur"
        Me.txt_Couleur.Rbtn2Image = My.Resources.Images.Change_Couleur
        Me.txt_Couleur.Rbtn2Visible = True
        Me.txt_Couleur.RbtnImage = CType(resources.GetObject("txt_Couleur.RbtnImage"), System.Drawing.Image)
        Me.txt_Couleur.RbtnVisible = True
        Me.txt_Couleur.ReadOnly = True
        Me.txt_Couleur.Size = New System.Drawing.Size(390, 20)
        Me.txt_Couleur.TabIndex = 4
        '
        'txt_Cod_Groupe
        '
        Me.txt_Cod_Groupe.Autoscaling = True
        Me.txt_Cod_Groupe.BoxLeft = 244
        Me.txt_Cod_Groupe.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Cod_Groupe.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod_Groupe.LabelText = "Sections"
        Me.txt_Cod_Groupe.LbtnEnabled = False
        Me.txt_Cod_Groupe.LbtnImage = CType(resources.GetObject("txt_Cod_Groupe.LbtnImage"), System.Drawing.Image)
        Me.txt_Cod_Groupe.LbtnVisible = True
        Me.txt_Cod_Groupe.Location = New System.Drawing.Point(8, 58)
        Me.txt_Cod_Groupe.MaxLength = 500
        Me.txt_Cod_Groupe.MinValue = -2147483648
        Me.txt_Cod_Groupe.Name = "txt_Cod_Groupe"
        Me.txt_Cod_Groupe.Size = New System.Drawing.Size(348, 20)
        Me.txt_Cod_Groupe.TabIndex = 2
        '
        'ong_Memo
        '
        Me.ong_Memo.BackColor = System.Drawing.Color.White
        Me.ong_Memo.Controls.Add(Me.pan_Notes)
        Me.ong_Memo.Location = New System.Drawing.Point(4, 22)
        Me.ong_Memo.Name = "ong_Memo"
        Me.ong_Memo.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Memo.Size = New System.Drawing.Size(552, 418)
        Me.ong_Memo.TabIndex = 2
        Me.ong_Memo.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.Aucun
        Me.ong_Memo.Text = "Notes"
        '
        'pan_Notes
        '
        Me.pan_Notes.BackColor = System.Drawing.SystemColors.Control
        Me.pan_Notes.Controls.Add(Me.txt_Note)
        Me.pan_Notes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Notes.Location = New System.Drawing.Point(3, 3)
        Me.pan_Notes.Name = "pan_Notes"
        Me.pan_Notes.Size = New System.Drawing.Size(546, 412)
        Me.pan_Notes.TabIndex = 2
        '
        'txt_Note
        '
        Me.txt_Note.Autoscaling = True
        Me.txt_Note.BoxLeft = 0
        Me.txt_Note.BoxRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1036{\fonttbl{\f0\fnil\fcharset0 Microsoft S" & _
            "ans Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txt_Note.BoxWidth = 800
        Me.txt_Note.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_Note.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Note.Location = New System.Drawing.Point(0, 0)
        Me.txt_Note.Name = "txt_Note"
        Me.txt_Note.Size = New System.Drawing.Size(546, 412)
        Me.txt_Note.TabIndex = 8
        '
        'ong_Param
        '
        Me.ong_Param.BackColor = System.Drawing.Color.White
        Me.ong_Param.Controls.Add(Me.tabpan_Param)
        Me.ong_Param.Location = New System.Drawing.Point(4, 22)
        Me.ong_Param.Name = "ong_Param"
        Me.ong_Param.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Param.Size = New System.Drawing.Size(552, 418)
        Me.ong_Param.TabIndex = 1
        Me.ong_Param.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.Aucun
        Me.ong_Param.Text = "Eléments techniques"
        '
        'VsUniteTextBox1
        '
        Me.VsUniteTextBox1.Autoscaling = True
        Me.VsUniteTextBox1.BoxDataType = CalreVo.Controls.eUniteBoxDataType.TEXT
        Me.VsUniteTextBox1.BoxLeft = 243
        Me.VsUniteTextBox1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VsUniteTextBox1.Location = New System.Drawing.Point(8, 106)
        Me.VsUniteTextBox1.Name = "VsUniteTextBox1"
        Me.VsUniteTextBox1.Size = New System.Drawing.Size(393, 21)
        Me.VsUniteTextBox1.TabIndex = 1
        Me.VsUniteTextBox1.Valeur = Nothing
        '
        'frmDetailRessource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(560, 480)
        Me.Controls.Add(Me.ongr_Ressource)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDetailRessource"
        Me.Text = "xxx"
        Me.Controls.SetChildIndex(Me.pan_Bas, 0)
        Me.Controls.SetChildIndex(Me.ongr_Ressource, 0)
        Me.pan_Bas.ResumeLayout(False)
        Me.tabpan_Param.ResumeLayout(False)
        Me.pnl_Element_technique.ResumeLayout(False)
        Me.pnl_Element_technique.PerformLayout()
        Me.ongr_Ressource.ResumeLayout(False)
        Me.ong_General.ResumeLayout(False)
        Me.pnl_Zones_Param.ResumeLayout(False)
        Me.pnl_Donnees_Technique.ResumeLayout(False)
        Me.pnl_General.ResumeLayout(False)
        Me.ong_Memo.ResumeLayout(False)
        Me.pan_Notes.ResumeLayout(False)
        Me.ong_Param.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabpan_Param As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ongr_Ressource As CalreVo.Controls.VSCustomTabControl
    Friend WithEvents ong_General As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents ong_Param As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents pnl_Zones_Param As System.Windows.Forms.Panel
    Friend WithEvents pnl_General As System.Windows.Forms.Panel
    Friend WithEvents txt_Lib_Groupe As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Lib As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Couleur As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_Groupe As CalreVo.Controls.VSTextBox
    Friend WithEvents ln_Zones_Param As CalreVo.Controls.VSLine
    Friend WithEvents pnl_Donnees_Technique As System.Windows.Forms.Panel
    Friend WithEvents ln_Donnees_Technique As CalreVo.Controls.VSLine
    Friend WithEvents txt_Lib_Activite As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_Activite As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Lib_Unite_Oeuvre As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_Unite_Oeuvre As CalreVo.Controls.VSTextBox
    Friend WithEvents lin_donne_comp_2 As CalreVo.Controls.VSLine
    Friend WithEvents pnl_Element_technique As System.Windows.Forms.Panel
    Friend WithEvents lbl_Element_technique As System.Windows.Forms.Label
    Friend WithEvents txt_Duree_Reglage As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents VsUniteTextBox1 As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents txt_Cadence As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents ong_Memo As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents pan_Notes As System.Windows.Forms.Panel
    Friend WithEvents txt_Note As CalreVo.Controls.VSNotePad
End Class
