Partial Class frmDetailModeAffichage
    Inherits DirectPlanning.WinLayer.frmDetailRoot

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailModeAffichage))
        Me.txt_Lib = New CalreVo.Controls.VSTextBox
        Me.grp_Projection = New System.Windows.Forms.GroupBox
        Me.cbo_Zone_Projection_Affichage = New System.Windows.Forms.ComboBox
        Me.cbo_Zone_Projection_Asc = New System.Windows.Forms.ComboBox
        Me.cbo_Zone_Projection_Tri = New System.Windows.Forms.ComboBox
        Me.cbo_Donnee_Projection = New System.Windows.Forms.ComboBox
        Me.cbo_Zone_Groupement_Affichage = New System.Windows.Forms.ComboBox
        Me.cbo_Zone_Groupement_Asc = New System.Windows.Forms.ComboBox
        Me.cbo_Zone_Groupement_Tri = New System.Windows.Forms.ComboBox
        Me.cbo_Donnee_Groupement = New System.Windows.Forms.ComboBox
        Me.lbl_Zone_Projection_Affichage = New System.Windows.Forms.Label
        Me.lbl_Zone_Projection_Tri_Asc = New System.Windows.Forms.Label
        Me.lbl_Zone_Projection_Tri = New System.Windows.Forms.Label
        Me.lbl_Zone_Projection = New System.Windows.Forms.Label
        Me.lbl_Zone_Groupement_Affichage = New System.Windows.Forms.Label
        Me.lbl_Zone_Groupement_Tri_Asc = New System.Windows.Forms.Label
        Me.lbl_Zone_Groupement_Tri = New System.Windows.Forms.Label
        Me.lbl_Zone_Groupement = New System.Windows.Forms.Label
        Me.grp_EchelleTemps = New System.Windows.Forms.GroupBox
        Me.chk_Echelle_Temps_Condensee = New CalreVo.Controls.VSCheckBox
        Me.chk_Affiche_Grille = New CalreVo.Controls.VSCheckBox
        Me.cbo_Echelle_Temps = New System.Windows.Forms.ComboBox
        Me.lbl_Echelle_Temps = New System.Windows.Forms.Label
        Me.cbo_Taille_Texte = New System.Windows.Forms.ComboBox
        Me.lbl_Taille_Texte = New System.Windows.Forms.Label
        Me.pan_Haut = New System.Windows.Forms.Panel
        Me.ongr_Affichage = New System.Windows.Forms.TabControl
        Me.ong_Affichage_1 = New System.Windows.Forms.TabPage
        Me.txt_Couleur_Inactivite = New CalreVo.Controls.VSTextBox
        Me.lin_Zone_Couleur_Inactivite = New CalreVo.Controls.VSLine
        Me.rdo_Couleur_Degrade_Inactivite = New System.Windows.Forms.RadioButton
        Me.rdo_Couleur_Uni_Inactivite = New System.Windows.Forms.RadioButton
        Me.lbl_Couleur_Inactivite = New System.Windows.Forms.Label
        Me.pan_Milieu_Vide_1 = New System.Windows.Forms.Panel
        Me.ong_Affichage_2 = New System.Windows.Forms.TabPage
        Me.grp_Tache = New System.Windows.Forms.GroupBox
        Me.pan_Tache_Bas = New System.Windows.Forms.Panel
        Me.upd_Num_Ligne_Alerte = New System.Windows.Forms.NumericUpDown
        Me.chk_Affiche_Alerte = New CalreVo.Controls.VSCheckBox
        Me.chk_Affiche_Couleur_Transition = New CalreVo.Controls.VSCheckBox
        Me.chk_Affiche_liens_directs = New CalreVo.Controls.VSCheckBox
        Me.chk_Affiche_Jauge = New CalreVo.Controls.VSCheckBox
        Me.chk_Affiche_Verrou = New CalreVo.Controls.VSCheckBox
        Me.pan_Tache_Haut = New System.Windows.Forms.Panel
        Me.cbo_Couleur_Layer_5 = New System.Windows.Forms.ComboBox
        Me.cbo_Couleur_Layer_4 = New System.Windows.Forms.ComboBox
        Me.cbo_Couleur_Layer_3 = New System.Windows.Forms.ComboBox
        Me.cbo_Couleur_Layer_2 = New System.Windows.Forms.ComboBox
        Me.chk_Couleur_Layer_5 = New CalreVo.Controls.VSCheckBox
        Me.txt_Zone_Layer_2_A = New CalreVo.Controls.VSTextBox
        Me.chk_Couleur_Layer_4 = New CalreVo.Controls.VSCheckBox
        Me.txt_Zone_Layer_2_B = New CalreVo.Controls.VSTextBox
        Me.chk_Couleur_Layer_3 = New CalreVo.Controls.VSCheckBox
        Me.txt_Zone_Layer_2_C = New CalreVo.Controls.VSTextBox
        Me.chk_Couleur_Layer_2 = New CalreVo.Controls.VSCheckBox
        Me.txt_Zone_Layer_3_A = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_3_B = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_5_C = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_3_C = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_5_B = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_4_A = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_5_A = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_4_B = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_4_C = New CalreVo.Controls.VSTextBox
        Me.cbo_Couleur_Layer_1 = New System.Windows.Forms.ComboBox
        Me.chk_Couleur_Layer_1 = New CalreVo.Controls.VSCheckBox
        Me.txt_Zone_Layer_1_C = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_1_B = New CalreVo.Controls.VSTextBox
        Me.txt_Zone_Layer_1_A = New CalreVo.Controls.VSTextBox
        Me.rad_Couleur_Degrade = New System.Windows.Forms.RadioButton
        Me.rad_Couleur_Uni = New System.Windows.Forms.RadioButton
        Me.cbo_Donnee_Couleur_Tache = New System.Windows.Forms.ComboBox
        Me.upd_Nb_Ligne_Par_Tache = New System.Windows.Forms.NumericUpDown
        Me.lbl_Nb_Ligne_par_Tache = New System.Windows.Forms.Label
        Me.lbl_Zone_Couleur_Tache = New System.Windows.Forms.Label
        Me.lbl_Couleur_Layer_1 = New System.Windows.Forms.Label
        Me.lbl_Couleur_Degrade = New System.Windows.Forms.Label
        Me.lbl_Couleur_Layer_2 = New System.Windows.Forms.Label
        Me.lbl_Couleur_Layer_3 = New System.Windows.Forms.Label
        Me.lbl_Couleur_Layer_4 = New System.Windows.Forms.Label
        Me.lbl_Couleur_Layer_5 = New System.Windows.Forms.Label
        Me.lbl_layer_1 = New System.Windows.Forms.Label
        Me.lbl_layer_2 = New System.Windows.Forms.Label
        Me.lbl_layer_3 = New System.Windows.Forms.Label
        Me.lbl_layer_4 = New System.Windows.Forms.Label
        Me.lbl_layer_5 = New System.Windows.Forms.Label
        Me.ong_Affichage_3 = New System.Windows.Forms.TabPage
        Me.Ctl_SchemaTache = New DirectPlanning.WinLayer.ctlSchemaTache
        Me.grp_MarqueursV = New System.Windows.Forms.GroupBox
        Me.chk_VisuMarqueur_10 = New CalreVo.Controls.VSCheckBox
        Me.chk_VisuMarqueur_6 = New CalreVo.Controls.VSCheckBox
        Me.chk_VisuMarqueur_9 = New CalreVo.Controls.VSCheckBox
        Me.chk_VisuMarqueur_7 = New CalreVo.Controls.VSCheckBox
        Me.chk_VisuMarqueur_8 = New CalreVo.Controls.VSCheckBox
        Me.grp_MarqueursH = New System.Windows.Forms.GroupBox
        Me.chk_VisuMarqueur_5 = New CalreVo.Controls.VSCheckBox
        Me.chk_VisuMarqueur_4 = New CalreVo.Controls.VSCheckBox
        Me.chk_VisuMarqueur_3 = New CalreVo.Controls.VSCheckBox
        Me.chk_VisuMarqueur_2 = New CalreVo.Controls.VSCheckBox
        Me.chk_VisuMarqueur_1 = New CalreVo.Controls.VSCheckBox
        Me.ong_Affichage_Echelle = New System.Windows.Forms.TabPage
        Me.pnl_Echelles = New System.Windows.Forms.Panel
        Me.lbl_Zoom_Commentaire = New System.Windows.Forms.Label
        Me.lbl_Coefficient_Zoom_5 = New System.Windows.Forms.Label
        Me.lbl_Coefficient_Zoom_4 = New System.Windows.Forms.Label
        Me.lbl_Coefficient_Zoom_3 = New System.Windows.Forms.Label
        Me.lbl_Coefficient_Zoom_2 = New System.Windows.Forms.Label
        Me.lbl_Coefficient_Zoom_1 = New System.Windows.Forms.Label
        Me.lbl_Resultat_5 = New System.Windows.Forms.Label
        Me.lbl_Resultat_4 = New System.Windows.Forms.Label
        Me.lbl_Resultat_3 = New System.Windows.Forms.Label
        Me.lbl_Resultat_2 = New System.Windows.Forms.Label
        Me.lbl_Resultat_1 = New System.Windows.Forms.Label
        Me.lbl_Etiquette_Zoom_D_1 = New System.Windows.Forms.Label
        Me.lbl_Etiquette_Zoom_G_1 = New System.Windows.Forms.Label
        Me.trk_Zoom_1 = New System.Windows.Forms.TrackBar
        Me.lbl_Etiquette_Zoom_D_2 = New System.Windows.Forms.Label
        Me.lbl_Etiquette_Zoom_G_2 = New System.Windows.Forms.Label
        Me.trk_Zoom_2 = New System.Windows.Forms.TrackBar
        Me.lbl_Etiquette_Zoom_D_3 = New System.Windows.Forms.Label
        Me.lbl_Etiquette_Zoom_G_3 = New System.Windows.Forms.Label
        Me.trk_Zoom_3 = New System.Windows.Forms.TrackBar
        Me.lbl_Etiquette_Zoom_D_4 = New System.Windows.Forms.Label
        Me.lbl_Etiquette_Zoom_G_4 = New System.Windows.Forms.Label
        Me.trk_Zoom_4 = New System.Windows.Forms.TrackBar
        Me.lbl_Etiquette_Zoom_D_5 = New System.Windows.Forms.Label
        Me.lbl_Etiquette_Zoom_G_5 = New System.Windows.Forms.Label
        Me.trk_Zoom_5 = New System.Windows.Forms.TrackBar
        Me.VsLine12 = New CalreVo.Controls.VSLine
        Me.lbl_Niveau_Zoom_5 = New System.Windows.Forms.Label
        Me.lbl_Niveau_Zoom_4 = New System.Windows.Forms.Label
        Me.lbl_Niveau_Zoom_3 = New System.Windows.Forms.Label
        Me.lbl_Niveau_Zoom_2 = New System.Windows.Forms.Label
        Me.lbl_Niveau_Zoom_1 = New System.Windows.Forms.Label
        Me.VsLine11 = New CalreVo.Controls.VSLine
        Me.VsLine10 = New CalreVo.Controls.VSLine
        Me.VsLine9 = New CalreVo.Controls.VSLine
        Me.VsLine8 = New CalreVo.Controls.VSLine
        Me.img_Zoom_1 = New System.Windows.Forms.PictureBox
        Me.VsLine2 = New CalreVo.Controls.VSLine
        Me.lbl_Nom_Zoom_5 = New System.Windows.Forms.Label
        Me.lbl_Nom_Zoom_4 = New System.Windows.Forms.Label
        Me.lbl_Nom_Zoom_3 = New System.Windows.Forms.Label
        Me.lbl_Nom_Zoom_2 = New System.Windows.Forms.Label
        Me.lbl_Resultat = New System.Windows.Forms.Label
        Me.btn_Echelle_Defaut = New System.Windows.Forms.Button
        Me.lin_Echelle_Temps = New CalreVo.Controls.VSLine
        Me.lbl_Nom_Zoom_1 = New System.Windows.Forms.Label
        Me.img_Zoom_5 = New System.Windows.Forms.PictureBox
        Me.img_Zoom_4 = New System.Windows.Forms.PictureBox
        Me.img_Zoom_3 = New System.Windows.Forms.PictureBox
        Me.img_Zoom_2 = New System.Windows.Forms.PictureBox
        Me.VsLine3 = New CalreVo.Controls.VSLine
        Me.VsLine4 = New CalreVo.Controls.VSLine
        Me.VsLine5 = New CalreVo.Controls.VSLine
        Me.VsLine6 = New CalreVo.Controls.VSLine
        Me.VsLine7 = New CalreVo.Controls.VSLine
        Me.ong_Affichage_Rest = New System.Windows.Forms.TabPage
        Me.chk_Active_A_Planifier = New CalreVo.Controls.VSCheckBox
        Me.chk_Rest_Ressource = New System.Windows.Forms.CheckBox
        Me.grp_Ressource = New System.Windows.Forms.GroupBox
        Me.tvw_Ressource = New DirectPlanning.WinLayer.ctlRessourceTreeView
        Me.chk_Rest_Apres = New System.Windows.Forms.CheckBox
        Me.chk_Rest_Avant = New System.Windows.Forms.CheckBox
        Me.grp_Rest_Apres = New System.Windows.Forms.GroupBox
        Me.cbo_Rest_Apres_Periode = New System.Windows.Forms.ComboBox
        Me.txt_Rest_Apres_Periode = New CalreVo.Controls.VSTextBox
        Me.dat_Rest_Apres = New CalreVo.Controls.VSDateTimeBox
        Me.rad_Rest_Apres_Periode = New System.Windows.Forms.RadioButton
        Me.rad_Rest_Apres_Date = New System.Windows.Forms.RadioButton
        Me.grp_Rest_Avant = New System.Windows.Forms.GroupBox
        Me.cbo_Rest_Avant_Periode = New System.Windows.Forms.ComboBox
        Me.txt_Rest_Avant_Periode = New CalreVo.Controls.VSTextBox
        Me.dat_Rest_Avant = New CalreVo.Controls.VSDateTimeBox
        Me.rad_Rest_Avant_Periode = New System.Windows.Forms.RadioButton
        Me.rad_Rest_Avant_Date = New System.Windows.Forms.RadioButton
        Me.pan_Bas.SuspendLayout()
        Me.grp_Projection.SuspendLayout()
        Me.grp_EchelleTemps.SuspendLayout()
        Me.pan_Haut.SuspendLayout()
        Me.ongr_Affichage.SuspendLayout()
        Me.ong_Affichage_1.SuspendLayout()
        Me.ong_Affichage_2.SuspendLayout()
        Me.grp_Tache.SuspendLayout()
        Me.pan_Tache_Bas.SuspendLayout()
        CType(Me.upd_Num_Ligne_Alerte, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_Tache_Haut.SuspendLayout()
        CType(Me.upd_Nb_Ligne_Par_Tache, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ong_Affichage_3.SuspendLayout()
        Me.grp_MarqueursV.SuspendLayout()
        Me.grp_MarqueursH.SuspendLayout()
        Me.ong_Affichage_Echelle.SuspendLayout()
        Me.pnl_Echelles.SuspendLayout()
        CType(Me.trk_Zoom_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trk_Zoom_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trk_Zoom_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trk_Zoom_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trk_Zoom_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img_Zoom_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img_Zoom_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img_Zoom_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img_Zoom_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img_Zoom_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ong_Affichage_Rest.SuspendLayout()
        Me.grp_Ressource.SuspendLayout()
        Me.grp_Rest_Apres.SuspendLayout()
        Me.grp_Rest_Avant.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Annuler
        '
        Me.btn_Annuler.Location = New System.Drawing.Point(548, 6)
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(415, 6)
        '
        'btn_Suivant
        '
        Me.btn_Suivant.Location = New System.Drawing.Point(282, 6)
        '
        'pan_Bas
        '
        Me.pan_Bas.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pan_Bas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pan_Bas.Location = New System.Drawing.Point(0, 658)
        Me.pan_Bas.Size = New System.Drawing.Size(635, 36)
        Me.pan_Bas.TabIndex = 2
        '
        'txt_Lib
        '
        Me.txt_Lib.Autoscaling = True
        Me.txt_Lib.BoxWidth = 220
        Me.txt_Lib.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib.LabelText = "xxx"
        Me.txt_Lib.Location = New System.Drawing.Point(12, 12)
        Me.txt_Lib.MaxLength = 100
        Me.txt_Lib.MinValue = -2147483648
        Me.txt_Lib.Name = "txt_Lib"
        Me.txt_Lib.Size = New System.Drawing.Size(485, 20)
        Me.txt_Lib.TabIndex = 0
        '
        'grp_Projection
        '
        Me.grp_Projection.Controls.Add(Me.cbo_Zone_Projection_Affichage)
        Me.grp_Projection.Controls.Add(Me.cbo_Zone_Projection_Asc)
        Me.grp_Projection.Controls.Add(Me.cbo_Zone_Projection_Tri)
        Me.grp_Projection.Controls.Add(Me.cbo_Donnee_Projection)
        Me.grp_Projection.Controls.Add(Me.cbo_Zone_Groupement_Affichage)
        Me.grp_Projection.Controls.Add(Me.cbo_Zone_Groupement_Asc)
        Me.grp_Projection.Controls.Add(Me.cbo_Zone_Groupement_Tri)
        Me.grp_Projection.Controls.Add(Me.cbo_Donnee_Groupement)
        Me.grp_Projection.Controls.Add(Me.lbl_Zone_Projection_Affichage)
        Me.grp_Projection.Controls.Add(Me.lbl_Zone_Projection_Tri_Asc)
        Me.grp_Projection.Controls.Add(Me.lbl_Zone_Projection_Tri)
        Me.grp_Projection.Controls.Add(Me.lbl_Zone_Projection)
        Me.grp_Projection.Controls.Add(Me.lbl_Zone_Groupement_Affichage)
        Me.grp_Projection.Controls.Add(Me.lbl_Zone_Groupement_Tri_Asc)
        Me.grp_Projection.Controls.Add(Me.lbl_Zone_Groupement_Tri)
        Me.grp_Projection.Controls.Add(Me.lbl_Zone_Groupement)
        Me.grp_Projection.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Projection.Location = New System.Drawing.Point(3, 3)
        Me.grp_Projection.Name = "grp_Projection"
        Me.grp_Projection.Size = New System.Drawing.Size(621, 113)
        Me.grp_Projection.TabIndex = 0
        Me.grp_Projection.TabStop = False
        Me.grp_Projection.Text = "Projection"
        '
        'cbo_Zone_Projection_Affichage
        '
        Me.cbo_Zone_Projection_Affichage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Zone_Projection_Affichage.FormattingEnabled = True
        Me.cbo_Zone_Projection_Affichage.Location = New System.Drawing.Point(394, 86)
        Me.cbo_Zone_Projection_Affichage.Name = "cbo_Zone_Projection_Affichage"
        Me.cbo_Zone_Projection_Affichage.Size = New System.Drawing.Size(141, 21)
        Me.cbo_Zone_Projection_Affichage.TabIndex = 7
        '
        'cbo_Zone_Projection_Asc
        '
        Me.cbo_Zone_Projection_Asc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Zone_Projection_Asc.FormattingEnabled = True
        Me.cbo_Zone_Projection_Asc.Location = New System.Drawing.Point(323, 86)
        Me.cbo_Zone_Projection_Asc.Name = "cbo_Zone_Projection_Asc"
        Me.cbo_Zone_Projection_Asc.Size = New System.Drawing.Size(63, 21)
        Me.cbo_Zone_Projection_Asc.TabIndex = 6
        '
        'cbo_Zone_Projection_Tri
        '
        Me.cbo_Zone_Projection_Tri.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Zone_Projection_Tri.FormattingEnabled = True
        Me.cbo_Zone_Projection_Tri.Location = New System.Drawing.Point(176, 86)
        Me.cbo_Zone_Projection_Tri.Name = "cbo_Zone_Projection_Tri"
        Me.cbo_Zone_Projection_Tri.Size = New System.Drawing.Size(141, 21)
        Me.cbo_Zone_Projection_Tri.TabIndex = 5
        '
        'cbo_Donnee_Projection
        '
        Me.cbo_Donnee_Projection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Donnee_Projection.FormattingEnabled = True
        Me.cbo_Donnee_Projection.Location = New System.Drawing.Point(8, 86)
        Me.cbo_Donnee_Projection.Name = "cbo_Donnee_Projection"
        Me.cbo_Donnee_Projection.Size = New System.Drawing.Size(162, 21)
        Me.cbo_Donnee_Projection.TabIndex = 4
        '
        'cbo_Zone_Groupement_Affichage
        '
        Me.cbo_Zone_Groupement_Affichage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Zone_Groupement_Affichage.FormattingEnabled = True
        Me.cbo_Zone_Groupement_Affichage.Location = New System.Drawing.Point(394, 38)
        Me.cbo_Zone_Groupement_Affichage.Name = "cbo_Zone_Groupement_Affichage"
        Me.cbo_Zone_Groupement_Affichage.Size = New System.Drawing.Size(141, 21)
        Me.cbo_Zone_Groupement_Affichage.TabIndex = 3
        '
        'cbo_Zone_Groupement_Asc
        '
        Me.cbo_Zone_Groupement_Asc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Zone_Groupement_Asc.FormattingEnabled = True
        Me.cbo_Zone_Groupement_Asc.Location = New System.Drawing.Point(323, 38)
        Me.cbo_Zone_Groupement_Asc.Name = "cbo_Zone_Groupement_Asc"
        Me.cbo_Zone_Groupement_Asc.Size = New System.Drawing.Size(63, 21)
        Me.cbo_Zone_Groupement_Asc.TabIndex = 2
        '
        'cbo_Zone_Groupement_Tri
        '
        Me.cbo_Zone_Groupement_Tri.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Zone_Groupement_Tri.FormattingEnabled = True
        Me.cbo_Zone_Groupement_Tri.Location = New System.Drawing.Point(176, 38)
        Me.cbo_Zone_Groupement_Tri.Name = "cbo_Zone_Groupement_Tri"
        Me.cbo_Zone_Groupement_Tri.Size = New System.Drawing.Size(141, 21)
        Me.cbo_Zone_Groupement_Tri.TabIndex = 1
        '
        'cbo_Donnee_Groupement
        '
        Me.cbo_Donnee_Groupement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Donnee_Groupement.FormattingEnabled = True
        Me.cbo_Donnee_Groupement.Location = New System.Drawing.Point(8, 38)
        Me.cbo_Donnee_Groupement.Name = "cbo_Donnee_Groupement"
        Me.cbo_Donnee_Groupement.Size = New System.Drawing.Size(162, 21)
        Me.cbo_Donnee_Groupement.TabIndex = 0
        '
        'lbl_Zone_Projection_Affichage
        '
        Me.lbl_Zone_Projection_Affichage.AutoSize = True
        Me.lbl_Zone_Projection_Affichage.Location = New System.Drawing.Point(393, 70)
        Me.lbl_Zone_Projection_Affichage.Name = "lbl_Zone_Projection_Affichage"
        Me.lbl_Zone_Projection_Affichage.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Projection_Affichage.TabIndex = 14
        Me.lbl_Zone_Projection_Affichage.Text = "Label4"
        '
        'lbl_Zone_Projection_Tri_Asc
        '
        Me.lbl_Zone_Projection_Tri_Asc.AutoSize = True
        Me.lbl_Zone_Projection_Tri_Asc.Location = New System.Drawing.Point(322, 70)
        Me.lbl_Zone_Projection_Tri_Asc.Name = "lbl_Zone_Projection_Tri_Asc"
        Me.lbl_Zone_Projection_Tri_Asc.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Projection_Tri_Asc.TabIndex = 12
        Me.lbl_Zone_Projection_Tri_Asc.Text = "Label3"
        '
        'lbl_Zone_Projection_Tri
        '
        Me.lbl_Zone_Projection_Tri.AutoSize = True
        Me.lbl_Zone_Projection_Tri.Location = New System.Drawing.Point(175, 70)
        Me.lbl_Zone_Projection_Tri.Name = "lbl_Zone_Projection_Tri"
        Me.lbl_Zone_Projection_Tri.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Projection_Tri.TabIndex = 10
        Me.lbl_Zone_Projection_Tri.Text = "Label2"
        '
        'lbl_Zone_Projection
        '
        Me.lbl_Zone_Projection.AutoSize = True
        Me.lbl_Zone_Projection.Location = New System.Drawing.Point(7, 70)
        Me.lbl_Zone_Projection.Name = "lbl_Zone_Projection"
        Me.lbl_Zone_Projection.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Projection.TabIndex = 8
        Me.lbl_Zone_Projection.Text = "Label1"
        '
        'lbl_Zone_Groupement_Affichage
        '
        Me.lbl_Zone_Groupement_Affichage.AutoSize = True
        Me.lbl_Zone_Groupement_Affichage.Location = New System.Drawing.Point(393, 22)
        Me.lbl_Zone_Groupement_Affichage.Name = "lbl_Zone_Groupement_Affichage"
        Me.lbl_Zone_Groupement_Affichage.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Groupement_Affichage.TabIndex = 6
        Me.lbl_Zone_Groupement_Affichage.Text = "Label3"
        '
        'lbl_Zone_Groupement_Tri_Asc
        '
        Me.lbl_Zone_Groupement_Tri_Asc.AutoSize = True
        Me.lbl_Zone_Groupement_Tri_Asc.Location = New System.Drawing.Point(322, 22)
        Me.lbl_Zone_Groupement_Tri_Asc.Name = "lbl_Zone_Groupement_Tri_Asc"
        Me.lbl_Zone_Groupement_Tri_Asc.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Groupement_Tri_Asc.TabIndex = 4
        Me.lbl_Zone_Groupement_Tri_Asc.Text = "Label2"
        '
        'lbl_Zone_Groupement_Tri
        '
        Me.lbl_Zone_Groupement_Tri.AutoSize = True
        Me.lbl_Zone_Groupement_Tri.Location = New System.Drawing.Point(175, 22)
        Me.lbl_Zone_Groupement_Tri.Name = "lbl_Zone_Groupement_Tri"
        Me.lbl_Zone_Groupement_Tri.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Groupement_Tri.TabIndex = 2
        Me.lbl_Zone_Groupement_Tri.Text = "Label1"
        '
        'lbl_Zone_Groupement
        '
        Me.lbl_Zone_Groupement.AutoSize = True
        Me.lbl_Zone_Groupement.Location = New System.Drawing.Point(7, 22)
        Me.lbl_Zone_Groupement.Name = "lbl_Zone_Groupement"
        Me.lbl_Zone_Groupement.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Groupement.TabIndex = 0
        Me.lbl_Zone_Groupement.Text = "Label1"
        '
        'grp_EchelleTemps
        '
        Me.grp_EchelleTemps.Controls.Add(Me.chk_Echelle_Temps_Condensee)
        Me.grp_EchelleTemps.Controls.Add(Me.chk_Affiche_Grille)
        Me.grp_EchelleTemps.Controls.Add(Me.cbo_Echelle_Temps)
        Me.grp_EchelleTemps.Controls.Add(Me.lbl_Echelle_Temps)
        Me.grp_EchelleTemps.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_EchelleTemps.Location = New System.Drawing.Point(3, 126)
        Me.grp_EchelleTemps.Name = "grp_EchelleTemps"
        Me.grp_EchelleTemps.Size = New System.Drawing.Size(621, 105)
        Me.grp_EchelleTemps.TabIndex = 1
        Me.grp_EchelleTemps.TabStop = False
        Me.grp_EchelleTemps.Text = "Ecran"
        '
        'chk_Echelle_Temps_Condensee
        '
        Me.chk_Echelle_Temps_Condensee.ImageList = Nothing
        Me.chk_Echelle_Temps_Condensee.LabelUnderLine = False
        Me.chk_Echelle_Temps_Condensee.Location = New System.Drawing.Point(8, 43)
        Me.chk_Echelle_Temps_Condensee.Name = "chk_Echelle_Temps_Condensee"
        Me.chk_Echelle_Temps_Condensee.RbtnButtonEnabled = False
        Me.chk_Echelle_Temps_Condensee.Size = New System.Drawing.Size(482, 20)
        Me.chk_Echelle_Temps_Condensee.TabIndex = 3
        '
        'chk_Affiche_Grille
        '
        Me.chk_Affiche_Grille.ImageList = Nothing
        Me.chk_Affiche_Grille.LabelUnderLine = False
        Me.chk_Affiche_Grille.Location = New System.Drawing.Point(8, 69)
        Me.chk_Affiche_Grille.Name = "chk_Affiche_Grille"
        Me.chk_Affiche_Grille.RbtnButtonEnabled = False
        Me.chk_Affiche_Grille.Size = New System.Drawing.Size(482, 20)
        Me.chk_Affiche_Grille.TabIndex = 1
        '
        'cbo_Echelle_Temps
        '
        Me.cbo_Echelle_Temps.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Echelle_Temps.FormattingEnabled = True
        Me.cbo_Echelle_Temps.Location = New System.Drawing.Point(176, 16)
        Me.cbo_Echelle_Temps.Name = "cbo_Echelle_Temps"
        Me.cbo_Echelle_Temps.Size = New System.Drawing.Size(142, 21)
        Me.cbo_Echelle_Temps.TabIndex = 0
        '
        'lbl_Echelle_Temps
        '
        Me.lbl_Echelle_Temps.AutoSize = True
        Me.lbl_Echelle_Temps.Location = New System.Drawing.Point(7, 19)
        Me.lbl_Echelle_Temps.Name = "lbl_Echelle_Temps"
        Me.lbl_Echelle_Temps.Size = New System.Drawing.Size(139, 13)
        Me.lbl_Echelle_Temps.TabIndex = 0
        Me.lbl_Echelle_Temps.Text = "Echelle de temps par défaut"
        '
        'cbo_Taille_Texte
        '
        Me.cbo_Taille_Texte.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Taille_Texte.FormattingEnabled = True
        Me.cbo_Taille_Texte.Location = New System.Drawing.Point(149, 64)
        Me.cbo_Taille_Texte.Name = "cbo_Taille_Texte"
        Me.cbo_Taille_Texte.Size = New System.Drawing.Size(142, 21)
        Me.cbo_Taille_Texte.TabIndex = 8
        '
        'lbl_Taille_Texte
        '
        Me.lbl_Taille_Texte.AutoSize = True
        Me.lbl_Taille_Texte.Location = New System.Drawing.Point(2, 67)
        Me.lbl_Taille_Texte.Name = "lbl_Taille_Texte"
        Me.lbl_Taille_Texte.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Taille_Texte.TabIndex = 7
        Me.lbl_Taille_Texte.Text = "Label1"
        '
        'pan_Haut
        '
        Me.pan_Haut.BackColor = System.Drawing.SystemColors.Control
        Me.pan_Haut.Controls.Add(Me.txt_Lib)
        Me.pan_Haut.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_Haut.Location = New System.Drawing.Point(0, 0)
        Me.pan_Haut.Name = "pan_Haut"
        Me.pan_Haut.Size = New System.Drawing.Size(635, 42)
        Me.pan_Haut.TabIndex = 0
        '
        'ongr_Affichage
        '
        Me.ongr_Affichage.Controls.Add(Me.ong_Affichage_1)
        Me.ongr_Affichage.Controls.Add(Me.ong_Affichage_2)
        Me.ongr_Affichage.Controls.Add(Me.ong_Affichage_3)
        Me.ongr_Affichage.Controls.Add(Me.ong_Affichage_Echelle)
        Me.ongr_Affichage.Controls.Add(Me.ong_Affichage_Rest)
        Me.ongr_Affichage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ongr_Affichage.Location = New System.Drawing.Point(0, 42)
        Me.ongr_Affichage.Name = "ongr_Affichage"
        Me.ongr_Affichage.SelectedIndex = 0
        Me.ongr_Affichage.Size = New System.Drawing.Size(635, 616)
        Me.ongr_Affichage.TabIndex = 1
        '
        'ong_Affichage_1
        '
        Me.ong_Affichage_1.Controls.Add(Me.txt_Couleur_Inactivite)
        Me.ong_Affichage_1.Controls.Add(Me.lin_Zone_Couleur_Inactivite)
        Me.ong_Affichage_1.Controls.Add(Me.rdo_Couleur_Degrade_Inactivite)
        Me.ong_Affichage_1.Controls.Add(Me.rdo_Couleur_Uni_Inactivite)
        Me.ong_Affichage_1.Controls.Add(Me.lbl_Couleur_Inactivite)
        Me.ong_Affichage_1.Controls.Add(Me.grp_EchelleTemps)
        Me.ong_Affichage_1.Controls.Add(Me.pan_Milieu_Vide_1)
        Me.ong_Affichage_1.Controls.Add(Me.grp_Projection)
        Me.ong_Affichage_1.Location = New System.Drawing.Point(4, 22)
        Me.ong_Affichage_1.Name = "ong_Affichage_1"
        Me.ong_Affichage_1.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Affichage_1.Size = New System.Drawing.Size(627, 590)
        Me.ong_Affichage_1.TabIndex = 0
        Me.ong_Affichage_1.Text = "panel 1"
        Me.ong_Affichage_1.UseVisualStyleBackColor = True
        '
        'txt_Couleur_Inactivite
        '
        Me.txt_Couleur_Inactivite.Autoscaling = True
        Me.txt_Couleur_Inactivite.BoxWidth = 120
        Me.txt_Couleur_Inactivite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Couleur_Inactivite.LabelText = "xxx"
        Me.txt_Couleur_Inactivite.Location = New System.Drawing.Point(175, 264)
        Me.txt_Couleur_Inactivite.MinValue = -2147483648
        Me.txt_Couleur_Inactivite.Name = "txt_Couleur_Inactivite"
        Me.txt_Couleur_Inactivite.RbtnImage = CType(resources.GetObject("txt_Couleur_Inactivite.RbtnImage"), System.Drawing.Image)
        Me.txt_Couleur_Inactivite.RbtnVisible = True
        Me.txt_Couleur_Inactivite.ReadOnly = True
        Me.txt_Couleur_Inactivite.Size = New System.Drawing.Size(141, 20)
        Me.txt_Couleur_Inactivite.TabIndex = 4
        '
        'lin_Zone_Couleur_Inactivite
        '
        Me.lin_Zone_Couleur_Inactivite.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Zone_Couleur_Inactivite.Location = New System.Drawing.Point(11, 237)
        Me.lin_Zone_Couleur_Inactivite.Name = "lin_Zone_Couleur_Inactivite"
        Me.lin_Zone_Couleur_Inactivite.Size = New System.Drawing.Size(608, 17)
        Me.lin_Zone_Couleur_Inactivite.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_TITLE
        Me.lin_Zone_Couleur_Inactivite.TabIndex = 2
        Me.lin_Zone_Couleur_Inactivite.TabStop = False
        Me.lin_Zone_Couleur_Inactivite.Text = "Zones d'inactivités"
        '
        'rdo_Couleur_Degrade_Inactivite
        '
        Me.rdo_Couleur_Degrade_Inactivite.AutoSize = True
        Me.rdo_Couleur_Degrade_Inactivite.Location = New System.Drawing.Point(411, 264)
        Me.rdo_Couleur_Degrade_Inactivite.Name = "rdo_Couleur_Degrade_Inactivite"
        Me.rdo_Couleur_Degrade_Inactivite.Size = New System.Drawing.Size(66, 17)
        Me.rdo_Couleur_Degrade_Inactivite.TabIndex = 6
        Me.rdo_Couleur_Degrade_Inactivite.Text = "Dégradé"
        Me.rdo_Couleur_Degrade_Inactivite.UseVisualStyleBackColor = True
        '
        'rdo_Couleur_Uni_Inactivite
        '
        Me.rdo_Couleur_Uni_Inactivite.AutoSize = True
        Me.rdo_Couleur_Uni_Inactivite.Checked = True
        Me.rdo_Couleur_Uni_Inactivite.Location = New System.Drawing.Point(326, 264)
        Me.rdo_Couleur_Uni_Inactivite.Name = "rdo_Couleur_Uni_Inactivite"
        Me.rdo_Couleur_Uni_Inactivite.Size = New System.Drawing.Size(70, 17)
        Me.rdo_Couleur_Uni_Inactivite.TabIndex = 5
        Me.rdo_Couleur_Uni_Inactivite.TabStop = True
        Me.rdo_Couleur_Uni_Inactivite.Text = "hachurée"
        Me.rdo_Couleur_Uni_Inactivite.UseVisualStyleBackColor = True
        '
        'lbl_Couleur_Inactivite
        '
        Me.lbl_Couleur_Inactivite.AutoSize = True
        Me.lbl_Couleur_Inactivite.Location = New System.Drawing.Point(13, 266)
        Me.lbl_Couleur_Inactivite.Name = "lbl_Couleur_Inactivite"
        Me.lbl_Couleur_Inactivite.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Couleur_Inactivite.TabIndex = 3
        Me.lbl_Couleur_Inactivite.Text = "Label1"
        '
        'pan_Milieu_Vide_1
        '
        Me.pan_Milieu_Vide_1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_Milieu_Vide_1.Location = New System.Drawing.Point(3, 116)
        Me.pan_Milieu_Vide_1.Name = "pan_Milieu_Vide_1"
        Me.pan_Milieu_Vide_1.Size = New System.Drawing.Size(621, 10)
        Me.pan_Milieu_Vide_1.TabIndex = 0
        '
        'ong_Affichage_2
        '
        Me.ong_Affichage_2.Controls.Add(Me.grp_Tache)
        Me.ong_Affichage_2.Location = New System.Drawing.Point(4, 22)
        Me.ong_Affichage_2.Name = "ong_Affichage_2"
        Me.ong_Affichage_2.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Affichage_2.Size = New System.Drawing.Size(627, 590)
        Me.ong_Affichage_2.TabIndex = 1
        Me.ong_Affichage_2.Text = "panel 2"
        Me.ong_Affichage_2.UseVisualStyleBackColor = True
        '
        'grp_Tache
        '
        Me.grp_Tache.Controls.Add(Me.pan_Tache_Bas)
        Me.grp_Tache.Controls.Add(Me.pan_Tache_Haut)
        Me.grp_Tache.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Tache.Location = New System.Drawing.Point(3, 3)
        Me.grp_Tache.Name = "grp_Tache"
        Me.grp_Tache.Size = New System.Drawing.Size(621, 584)
        Me.grp_Tache.TabIndex = 11
        Me.grp_Tache.TabStop = False
        Me.grp_Tache.Text = "Tache"
        '
        'pan_Tache_Bas
        '
        Me.pan_Tache_Bas.Controls.Add(Me.upd_Num_Ligne_Alerte)
        Me.pan_Tache_Bas.Controls.Add(Me.chk_Affiche_Alerte)
        Me.pan_Tache_Bas.Controls.Add(Me.chk_Affiche_Couleur_Transition)
        Me.pan_Tache_Bas.Controls.Add(Me.chk_Affiche_liens_directs)
        Me.pan_Tache_Bas.Controls.Add(Me.chk_Affiche_Jauge)
        Me.pan_Tache_Bas.Controls.Add(Me.chk_Affiche_Verrou)
        Me.pan_Tache_Bas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Tache_Bas.Location = New System.Drawing.Point(3, 322)
        Me.pan_Tache_Bas.Name = "pan_Tache_Bas"
        Me.pan_Tache_Bas.Size = New System.Drawing.Size(615, 259)
        Me.pan_Tache_Bas.TabIndex = 148
        '
        'upd_Num_Ligne_Alerte
        '
        Me.upd_Num_Ligne_Alerte.Location = New System.Drawing.Point(252, 3)
        Me.upd_Num_Ligne_Alerte.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.upd_Num_Ligne_Alerte.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.upd_Num_Ligne_Alerte.Name = "upd_Num_Ligne_Alerte"
        Me.upd_Num_Ligne_Alerte.Size = New System.Drawing.Size(38, 20)
        Me.upd_Num_Ligne_Alerte.TabIndex = 1
        Me.upd_Num_Ligne_Alerte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.upd_Num_Ligne_Alerte.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chk_Affiche_Alerte
        '
        Me.chk_Affiche_Alerte.ImageList = Nothing
        Me.chk_Affiche_Alerte.Location = New System.Drawing.Point(10, 3)
        Me.chk_Affiche_Alerte.Name = "chk_Affiche_Alerte"
        Me.chk_Affiche_Alerte.RbtnButtonEnabled = False
        Me.chk_Affiche_Alerte.Size = New System.Drawing.Size(251, 20)
        Me.chk_Affiche_Alerte.TabIndex = 0
        '
        'chk_Affiche_Couleur_Transition
        '
        Me.chk_Affiche_Couleur_Transition.ImageList = Nothing
        Me.chk_Affiche_Couleur_Transition.Location = New System.Drawing.Point(10, 107)
        Me.chk_Affiche_Couleur_Transition.Name = "chk_Affiche_Couleur_Transition"
        Me.chk_Affiche_Couleur_Transition.RbtnButtonEnabled = False
        Me.chk_Affiche_Couleur_Transition.Size = New System.Drawing.Size(423, 20)
        Me.chk_Affiche_Couleur_Transition.TabIndex = 5
        '
        'chk_Affiche_liens_directs
        '
        Me.chk_Affiche_liens_directs.ImageList = Nothing
        Me.chk_Affiche_liens_directs.Location = New System.Drawing.Point(10, 81)
        Me.chk_Affiche_liens_directs.Name = "chk_Affiche_liens_directs"
        Me.chk_Affiche_liens_directs.RbtnButtonEnabled = False
        Me.chk_Affiche_liens_directs.Size = New System.Drawing.Size(281, 20)
        Me.chk_Affiche_liens_directs.TabIndex = 4
        '
        'chk_Affiche_Jauge
        '
        Me.chk_Affiche_Jauge.ImageList = Nothing
        Me.chk_Affiche_Jauge.Location = New System.Drawing.Point(10, 55)
        Me.chk_Affiche_Jauge.Name = "chk_Affiche_Jauge"
        Me.chk_Affiche_Jauge.RbtnButtonEnabled = False
        Me.chk_Affiche_Jauge.Size = New System.Drawing.Size(281, 20)
        Me.chk_Affiche_Jauge.TabIndex = 2
        '
        'chk_Affiche_Verrou
        '
        Me.chk_Affiche_Verrou.ImageList = Nothing
        Me.chk_Affiche_Verrou.Location = New System.Drawing.Point(10, 29)
        Me.chk_Affiche_Verrou.Name = "chk_Affiche_Verrou"
        Me.chk_Affiche_Verrou.RbtnButtonEnabled = False
        Me.chk_Affiche_Verrou.Size = New System.Drawing.Size(280, 20)
        Me.chk_Affiche_Verrou.TabIndex = 3
        '
        'pan_Tache_Haut
        '
        Me.pan_Tache_Haut.Controls.Add(Me.cbo_Couleur_Layer_5)
        Me.pan_Tache_Haut.Controls.Add(Me.cbo_Couleur_Layer_4)
        Me.pan_Tache_Haut.Controls.Add(Me.cbo_Couleur_Layer_3)
        Me.pan_Tache_Haut.Controls.Add(Me.cbo_Couleur_Layer_2)
        Me.pan_Tache_Haut.Controls.Add(Me.chk_Couleur_Layer_5)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_2_A)
        Me.pan_Tache_Haut.Controls.Add(Me.chk_Couleur_Layer_4)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_2_B)
        Me.pan_Tache_Haut.Controls.Add(Me.chk_Couleur_Layer_3)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_2_C)
        Me.pan_Tache_Haut.Controls.Add(Me.chk_Couleur_Layer_2)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_3_A)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_3_B)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_5_C)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_3_C)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_5_B)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_4_A)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_5_A)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_4_B)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_4_C)
        Me.pan_Tache_Haut.Controls.Add(Me.cbo_Couleur_Layer_1)
        Me.pan_Tache_Haut.Controls.Add(Me.chk_Couleur_Layer_1)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_1_C)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_1_B)
        Me.pan_Tache_Haut.Controls.Add(Me.txt_Zone_Layer_1_A)
        Me.pan_Tache_Haut.Controls.Add(Me.rad_Couleur_Degrade)
        Me.pan_Tache_Haut.Controls.Add(Me.rad_Couleur_Uni)
        Me.pan_Tache_Haut.Controls.Add(Me.cbo_Taille_Texte)
        Me.pan_Tache_Haut.Controls.Add(Me.cbo_Donnee_Couleur_Tache)
        Me.pan_Tache_Haut.Controls.Add(Me.upd_Nb_Ligne_Par_Tache)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Nb_Ligne_par_Tache)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Zone_Couleur_Tache)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Couleur_Layer_1)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Couleur_Degrade)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Couleur_Layer_2)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Couleur_Layer_3)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Couleur_Layer_4)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Couleur_Layer_5)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_layer_1)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_layer_2)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_layer_3)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_layer_4)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_layer_5)
        Me.pan_Tache_Haut.Controls.Add(Me.lbl_Taille_Texte)
        Me.pan_Tache_Haut.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_Tache_Haut.Location = New System.Drawing.Point(3, 16)
        Me.pan_Tache_Haut.Name = "pan_Tache_Haut"
        Me.pan_Tache_Haut.Size = New System.Drawing.Size(615, 306)
        Me.pan_Tache_Haut.TabIndex = 147
        '
        'cbo_Couleur_Layer_5
        '
        Me.cbo_Couleur_Layer_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Couleur_Layer_5.FormattingEnabled = True
        Me.cbo_Couleur_Layer_5.Location = New System.Drawing.Point(468, 279)
        Me.cbo_Couleur_Layer_5.Name = "cbo_Couleur_Layer_5"
        Me.cbo_Couleur_Layer_5.Size = New System.Drawing.Size(142, 21)
        Me.cbo_Couleur_Layer_5.TabIndex = 43
        '
        'cbo_Couleur_Layer_4
        '
        Me.cbo_Couleur_Layer_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Couleur_Layer_4.FormattingEnabled = True
        Me.cbo_Couleur_Layer_4.Location = New System.Drawing.Point(468, 234)
        Me.cbo_Couleur_Layer_4.Name = "cbo_Couleur_Layer_4"
        Me.cbo_Couleur_Layer_4.Size = New System.Drawing.Size(142, 21)
        Me.cbo_Couleur_Layer_4.TabIndex = 36
        '
        'cbo_Couleur_Layer_3
        '
        Me.cbo_Couleur_Layer_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Couleur_Layer_3.FormattingEnabled = True
        Me.cbo_Couleur_Layer_3.Location = New System.Drawing.Point(468, 191)
        Me.cbo_Couleur_Layer_3.Name = "cbo_Couleur_Layer_3"
        Me.cbo_Couleur_Layer_3.Size = New System.Drawing.Size(142, 21)
        Me.cbo_Couleur_Layer_3.TabIndex = 29
        '
        'cbo_Couleur_Layer_2
        '
        Me.cbo_Couleur_Layer_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Couleur_Layer_2.FormattingEnabled = True
        Me.cbo_Couleur_Layer_2.Location = New System.Drawing.Point(468, 148)
        Me.cbo_Couleur_Layer_2.Name = "cbo_Couleur_Layer_2"
        Me.cbo_Couleur_Layer_2.Size = New System.Drawing.Size(142, 21)
        Me.cbo_Couleur_Layer_2.TabIndex = 22
        '
        'chk_Couleur_Layer_5
        '
        Me.chk_Couleur_Layer_5.ImageList = Nothing
        Me.chk_Couleur_Layer_5.LabelUnderLine = False
        Me.chk_Couleur_Layer_5.Location = New System.Drawing.Point(444, 279)
        Me.chk_Couleur_Layer_5.Name = "chk_Couleur_Layer_5"
        Me.chk_Couleur_Layer_5.RbtnButtonEnabled = False
        Me.chk_Couleur_Layer_5.Size = New System.Drawing.Size(18, 20)
        Me.chk_Couleur_Layer_5.TabIndex = 41
        '
        'txt_Zone_Layer_2_A
        '
        Me.txt_Zone_Layer_2_A.Autoscaling = True
        Me.txt_Zone_Layer_2_A.BoxWidth = 120
        Me.txt_Zone_Layer_2_A.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_2_A.LabelText = "xxx"
        Me.txt_Zone_Layer_2_A.Location = New System.Drawing.Point(3, 148)
        Me.txt_Zone_Layer_2_A.MinValue = -2147483648
        Me.txt_Zone_Layer_2_A.Name = "txt_Zone_Layer_2_A"
        Me.txt_Zone_Layer_2_A.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_2_A.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_2_A.RbtnVisible = True
        Me.txt_Zone_Layer_2_A.ReadOnly = True
        Me.txt_Zone_Layer_2_A.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_2_A.TabIndex = 17
        Me.txt_Zone_Layer_2_A.Tag = "21"
        '
        'chk_Couleur_Layer_4
        '
        Me.chk_Couleur_Layer_4.ImageList = Nothing
        Me.chk_Couleur_Layer_4.LabelUnderLine = False
        Me.chk_Couleur_Layer_4.Location = New System.Drawing.Point(444, 235)
        Me.chk_Couleur_Layer_4.Name = "chk_Couleur_Layer_4"
        Me.chk_Couleur_Layer_4.RbtnButtonEnabled = False
        Me.chk_Couleur_Layer_4.Size = New System.Drawing.Size(18, 20)
        Me.chk_Couleur_Layer_4.TabIndex = 34
        '
        'txt_Zone_Layer_2_B
        '
        Me.txt_Zone_Layer_2_B.Autoscaling = True
        Me.txt_Zone_Layer_2_B.BoxWidth = 120
        Me.txt_Zone_Layer_2_B.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_2_B.LabelText = "xxx"
        Me.txt_Zone_Layer_2_B.Location = New System.Drawing.Point(149, 148)
        Me.txt_Zone_Layer_2_B.MinValue = -2147483648
        Me.txt_Zone_Layer_2_B.Name = "txt_Zone_Layer_2_B"
        Me.txt_Zone_Layer_2_B.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_2_B.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_2_B.RbtnVisible = True
        Me.txt_Zone_Layer_2_B.ReadOnly = True
        Me.txt_Zone_Layer_2_B.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_2_B.TabIndex = 18
        Me.txt_Zone_Layer_2_B.Tag = "22"
        '
        'chk_Couleur_Layer_3
        '
        Me.chk_Couleur_Layer_3.ImageList = Nothing
        Me.chk_Couleur_Layer_3.LabelUnderLine = False
        Me.chk_Couleur_Layer_3.Location = New System.Drawing.Point(444, 191)
        Me.chk_Couleur_Layer_3.Name = "chk_Couleur_Layer_3"
        Me.chk_Couleur_Layer_3.RbtnButtonEnabled = False
        Me.chk_Couleur_Layer_3.Size = New System.Drawing.Size(18, 20)
        Me.chk_Couleur_Layer_3.TabIndex = 27
        '
        'txt_Zone_Layer_2_C
        '
        Me.txt_Zone_Layer_2_C.Autoscaling = True
        Me.txt_Zone_Layer_2_C.BoxWidth = 120
        Me.txt_Zone_Layer_2_C.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_2_C.LabelText = "xxx"
        Me.txt_Zone_Layer_2_C.Location = New System.Drawing.Point(295, 148)
        Me.txt_Zone_Layer_2_C.MinValue = -2147483648
        Me.txt_Zone_Layer_2_C.Name = "txt_Zone_Layer_2_C"
        Me.txt_Zone_Layer_2_C.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_2_C.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_2_C.RbtnVisible = True
        Me.txt_Zone_Layer_2_C.ReadOnly = True
        Me.txt_Zone_Layer_2_C.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_2_C.TabIndex = 19
        Me.txt_Zone_Layer_2_C.Tag = "23"
        '
        'chk_Couleur_Layer_2
        '
        Me.chk_Couleur_Layer_2.ImageList = Nothing
        Me.chk_Couleur_Layer_2.LabelUnderLine = False
        Me.chk_Couleur_Layer_2.Location = New System.Drawing.Point(444, 148)
        Me.chk_Couleur_Layer_2.Name = "chk_Couleur_Layer_2"
        Me.chk_Couleur_Layer_2.RbtnButtonEnabled = False
        Me.chk_Couleur_Layer_2.Size = New System.Drawing.Size(18, 20)
        Me.chk_Couleur_Layer_2.TabIndex = 20
        '
        'txt_Zone_Layer_3_A
        '
        Me.txt_Zone_Layer_3_A.Autoscaling = True
        Me.txt_Zone_Layer_3_A.BoxWidth = 120
        Me.txt_Zone_Layer_3_A.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_3_A.LabelText = "xxx"
        Me.txt_Zone_Layer_3_A.Location = New System.Drawing.Point(3, 191)
        Me.txt_Zone_Layer_3_A.MinValue = -2147483648
        Me.txt_Zone_Layer_3_A.Name = "txt_Zone_Layer_3_A"
        Me.txt_Zone_Layer_3_A.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_3_A.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_3_A.RbtnVisible = True
        Me.txt_Zone_Layer_3_A.ReadOnly = True
        Me.txt_Zone_Layer_3_A.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_3_A.TabIndex = 24
        Me.txt_Zone_Layer_3_A.Tag = "31"
        '
        'txt_Zone_Layer_3_B
        '
        Me.txt_Zone_Layer_3_B.Autoscaling = True
        Me.txt_Zone_Layer_3_B.BoxWidth = 120
        Me.txt_Zone_Layer_3_B.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_3_B.LabelText = "xxx"
        Me.txt_Zone_Layer_3_B.Location = New System.Drawing.Point(149, 191)
        Me.txt_Zone_Layer_3_B.MinValue = -2147483648
        Me.txt_Zone_Layer_3_B.Name = "txt_Zone_Layer_3_B"
        Me.txt_Zone_Layer_3_B.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_3_B.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_3_B.RbtnVisible = True
        Me.txt_Zone_Layer_3_B.ReadOnly = True
        Me.txt_Zone_Layer_3_B.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_3_B.TabIndex = 25
        Me.txt_Zone_Layer_3_B.Tag = "32"
        '
        'txt_Zone_Layer_5_C
        '
        Me.txt_Zone_Layer_5_C.Autoscaling = True
        Me.txt_Zone_Layer_5_C.BoxWidth = 120
        Me.txt_Zone_Layer_5_C.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_5_C.LabelText = "xxx"
        Me.txt_Zone_Layer_5_C.Location = New System.Drawing.Point(295, 279)
        Me.txt_Zone_Layer_5_C.MinValue = -2147483648
        Me.txt_Zone_Layer_5_C.Name = "txt_Zone_Layer_5_C"
        Me.txt_Zone_Layer_5_C.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_5_C.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_5_C.RbtnVisible = True
        Me.txt_Zone_Layer_5_C.ReadOnly = True
        Me.txt_Zone_Layer_5_C.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_5_C.TabIndex = 40
        Me.txt_Zone_Layer_5_C.Tag = "53"
        '
        'txt_Zone_Layer_3_C
        '
        Me.txt_Zone_Layer_3_C.Autoscaling = True
        Me.txt_Zone_Layer_3_C.BoxWidth = 120
        Me.txt_Zone_Layer_3_C.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_3_C.LabelText = "xxx"
        Me.txt_Zone_Layer_3_C.Location = New System.Drawing.Point(295, 191)
        Me.txt_Zone_Layer_3_C.MinValue = -2147483648
        Me.txt_Zone_Layer_3_C.Name = "txt_Zone_Layer_3_C"
        Me.txt_Zone_Layer_3_C.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_3_C.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_3_C.RbtnVisible = True
        Me.txt_Zone_Layer_3_C.ReadOnly = True
        Me.txt_Zone_Layer_3_C.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_3_C.TabIndex = 26
        Me.txt_Zone_Layer_3_C.Tag = "33"
        '
        'txt_Zone_Layer_5_B
        '
        Me.txt_Zone_Layer_5_B.Autoscaling = True
        Me.txt_Zone_Layer_5_B.BoxWidth = 120
        Me.txt_Zone_Layer_5_B.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_5_B.LabelText = "xxx"
        Me.txt_Zone_Layer_5_B.Location = New System.Drawing.Point(148, 279)
        Me.txt_Zone_Layer_5_B.MinValue = -2147483648
        Me.txt_Zone_Layer_5_B.Name = "txt_Zone_Layer_5_B"
        Me.txt_Zone_Layer_5_B.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_5_B.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_5_B.RbtnVisible = True
        Me.txt_Zone_Layer_5_B.ReadOnly = True
        Me.txt_Zone_Layer_5_B.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_5_B.TabIndex = 39
        Me.txt_Zone_Layer_5_B.Tag = "52"
        '
        'txt_Zone_Layer_4_A
        '
        Me.txt_Zone_Layer_4_A.Autoscaling = True
        Me.txt_Zone_Layer_4_A.BoxWidth = 120
        Me.txt_Zone_Layer_4_A.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_4_A.LabelText = "xxx"
        Me.txt_Zone_Layer_4_A.Location = New System.Drawing.Point(3, 235)
        Me.txt_Zone_Layer_4_A.MinValue = -2147483648
        Me.txt_Zone_Layer_4_A.Name = "txt_Zone_Layer_4_A"
        Me.txt_Zone_Layer_4_A.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_4_A.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_4_A.RbtnVisible = True
        Me.txt_Zone_Layer_4_A.ReadOnly = True
        Me.txt_Zone_Layer_4_A.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_4_A.TabIndex = 31
        Me.txt_Zone_Layer_4_A.Tag = "41"
        '
        'txt_Zone_Layer_5_A
        '
        Me.txt_Zone_Layer_5_A.Autoscaling = True
        Me.txt_Zone_Layer_5_A.BoxWidth = 120
        Me.txt_Zone_Layer_5_A.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_5_A.LabelText = "xxx"
        Me.txt_Zone_Layer_5_A.Location = New System.Drawing.Point(3, 279)
        Me.txt_Zone_Layer_5_A.MinValue = -2147483648
        Me.txt_Zone_Layer_5_A.Name = "txt_Zone_Layer_5_A"
        Me.txt_Zone_Layer_5_A.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_5_A.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_5_A.RbtnVisible = True
        Me.txt_Zone_Layer_5_A.ReadOnly = True
        Me.txt_Zone_Layer_5_A.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_5_A.TabIndex = 38
        Me.txt_Zone_Layer_5_A.Tag = "51"
        '
        'txt_Zone_Layer_4_B
        '
        Me.txt_Zone_Layer_4_B.Autoscaling = True
        Me.txt_Zone_Layer_4_B.BoxWidth = 120
        Me.txt_Zone_Layer_4_B.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_4_B.LabelText = "xxx"
        Me.txt_Zone_Layer_4_B.Location = New System.Drawing.Point(149, 235)
        Me.txt_Zone_Layer_4_B.MinValue = -2147483648
        Me.txt_Zone_Layer_4_B.Name = "txt_Zone_Layer_4_B"
        Me.txt_Zone_Layer_4_B.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_4_B.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_4_B.RbtnVisible = True
        Me.txt_Zone_Layer_4_B.ReadOnly = True
        Me.txt_Zone_Layer_4_B.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_4_B.TabIndex = 32
        Me.txt_Zone_Layer_4_B.Tag = "42"
        '
        'txt_Zone_Layer_4_C
        '
        Me.txt_Zone_Layer_4_C.Autoscaling = True
        Me.txt_Zone_Layer_4_C.BoxWidth = 120
        Me.txt_Zone_Layer_4_C.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_4_C.LabelText = "xxx"
        Me.txt_Zone_Layer_4_C.Location = New System.Drawing.Point(295, 235)
        Me.txt_Zone_Layer_4_C.MinValue = -2147483648
        Me.txt_Zone_Layer_4_C.Name = "txt_Zone_Layer_4_C"
        Me.txt_Zone_Layer_4_C.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_4_C.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_4_C.RbtnVisible = True
        Me.txt_Zone_Layer_4_C.ReadOnly = True
        Me.txt_Zone_Layer_4_C.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_4_C.TabIndex = 33
        Me.txt_Zone_Layer_4_C.Tag = "43"
        '
        'cbo_Couleur_Layer_1
        '
        Me.cbo_Couleur_Layer_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Couleur_Layer_1.FormattingEnabled = True
        Me.cbo_Couleur_Layer_1.Location = New System.Drawing.Point(468, 105)
        Me.cbo_Couleur_Layer_1.Name = "cbo_Couleur_Layer_1"
        Me.cbo_Couleur_Layer_1.Size = New System.Drawing.Size(142, 21)
        Me.cbo_Couleur_Layer_1.TabIndex = 15
        '
        'chk_Couleur_Layer_1
        '
        Me.chk_Couleur_Layer_1.ImageList = Nothing
        Me.chk_Couleur_Layer_1.LabelUnderLine = False
        Me.chk_Couleur_Layer_1.Location = New System.Drawing.Point(444, 105)
        Me.chk_Couleur_Layer_1.Name = "chk_Couleur_Layer_1"
        Me.chk_Couleur_Layer_1.RbtnButtonEnabled = False
        Me.chk_Couleur_Layer_1.Size = New System.Drawing.Size(18, 20)
        Me.chk_Couleur_Layer_1.TabIndex = 13
        '
        'txt_Zone_Layer_1_C
        '
        Me.txt_Zone_Layer_1_C.Autoscaling = True
        Me.txt_Zone_Layer_1_C.BoxWidth = 120
        Me.txt_Zone_Layer_1_C.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_1_C.LabelText = "xxx"
        Me.txt_Zone_Layer_1_C.Location = New System.Drawing.Point(295, 105)
        Me.txt_Zone_Layer_1_C.MinValue = -2147483648
        Me.txt_Zone_Layer_1_C.Name = "txt_Zone_Layer_1_C"
        Me.txt_Zone_Layer_1_C.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_1_C.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_1_C.RbtnVisible = True
        Me.txt_Zone_Layer_1_C.ReadOnly = True
        Me.txt_Zone_Layer_1_C.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_1_C.TabIndex = 12
        Me.txt_Zone_Layer_1_C.Tag = "13"
        '
        'txt_Zone_Layer_1_B
        '
        Me.txt_Zone_Layer_1_B.Autoscaling = True
        Me.txt_Zone_Layer_1_B.BoxWidth = 120
        Me.txt_Zone_Layer_1_B.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_1_B.LabelText = "xxx"
        Me.txt_Zone_Layer_1_B.Location = New System.Drawing.Point(149, 105)
        Me.txt_Zone_Layer_1_B.MinValue = -2147483648
        Me.txt_Zone_Layer_1_B.Name = "txt_Zone_Layer_1_B"
        Me.txt_Zone_Layer_1_B.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_1_B.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_1_B.RbtnVisible = True
        Me.txt_Zone_Layer_1_B.ReadOnly = True
        Me.txt_Zone_Layer_1_B.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_1_B.TabIndex = 11
        Me.txt_Zone_Layer_1_B.Tag = "12"
        '
        'txt_Zone_Layer_1_A
        '
        Me.txt_Zone_Layer_1_A.Autoscaling = True
        Me.txt_Zone_Layer_1_A.BoxWidth = 120
        Me.txt_Zone_Layer_1_A.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Zone_Layer_1_A.LabelText = "xxx"
        Me.txt_Zone_Layer_1_A.Location = New System.Drawing.Point(3, 105)
        Me.txt_Zone_Layer_1_A.MinValue = -2147483648
        Me.txt_Zone_Layer_1_A.Name = "txt_Zone_Layer_1_A"
        Me.txt_Zone_Layer_1_A.RbtnImage = CType(resources.GetObject("txt_Zone_Layer_1_A.RbtnImage"), System.Drawing.Image)
        Me.txt_Zone_Layer_1_A.RbtnVisible = True
        Me.txt_Zone_Layer_1_A.ReadOnly = True
        Me.txt_Zone_Layer_1_A.Size = New System.Drawing.Size(141, 20)
        Me.txt_Zone_Layer_1_A.TabIndex = 10
        Me.txt_Zone_Layer_1_A.Tag = "11"
        '
        'rad_Couleur_Degrade
        '
        Me.rad_Couleur_Degrade.AutoSize = True
        Me.rad_Couleur_Degrade.Location = New System.Drawing.Point(446, 38)
        Me.rad_Couleur_Degrade.Name = "rad_Couleur_Degrade"
        Me.rad_Couleur_Degrade.Size = New System.Drawing.Size(90, 17)
        Me.rad_Couleur_Degrade.TabIndex = 6
        Me.rad_Couleur_Degrade.TabStop = True
        Me.rad_Couleur_Degrade.Text = "RadioButton1"
        Me.rad_Couleur_Degrade.UseVisualStyleBackColor = True
        '
        'rad_Couleur_Uni
        '
        Me.rad_Couleur_Uni.AutoSize = True
        Me.rad_Couleur_Uni.Location = New System.Drawing.Point(392, 38)
        Me.rad_Couleur_Uni.Name = "rad_Couleur_Uni"
        Me.rad_Couleur_Uni.Size = New System.Drawing.Size(41, 17)
        Me.rad_Couleur_Uni.TabIndex = 5
        Me.rad_Couleur_Uni.TabStop = True
        Me.rad_Couleur_Uni.Text = "Uni"
        Me.rad_Couleur_Uni.UseVisualStyleBackColor = True
        '
        'cbo_Donnee_Couleur_Tache
        '
        Me.cbo_Donnee_Couleur_Tache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Donnee_Couleur_Tache.FormattingEnabled = True
        Me.cbo_Donnee_Couleur_Tache.Location = New System.Drawing.Point(149, 37)
        Me.cbo_Donnee_Couleur_Tache.Name = "cbo_Donnee_Couleur_Tache"
        Me.cbo_Donnee_Couleur_Tache.Size = New System.Drawing.Size(142, 21)
        Me.cbo_Donnee_Couleur_Tache.TabIndex = 3
        '
        'upd_Nb_Ligne_Par_Tache
        '
        Me.upd_Nb_Ligne_Par_Tache.Location = New System.Drawing.Point(149, 9)
        Me.upd_Nb_Ligne_Par_Tache.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.upd_Nb_Ligne_Par_Tache.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.upd_Nb_Ligne_Par_Tache.Name = "upd_Nb_Ligne_Par_Tache"
        Me.upd_Nb_Ligne_Par_Tache.Size = New System.Drawing.Size(38, 20)
        Me.upd_Nb_Ligne_Par_Tache.TabIndex = 1
        Me.upd_Nb_Ligne_Par_Tache.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.upd_Nb_Ligne_Par_Tache.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbl_Nb_Ligne_par_Tache
        '
        Me.lbl_Nb_Ligne_par_Tache.AutoSize = True
        Me.lbl_Nb_Ligne_par_Tache.Location = New System.Drawing.Point(3, 11)
        Me.lbl_Nb_Ligne_par_Tache.Name = "lbl_Nb_Ligne_par_Tache"
        Me.lbl_Nb_Ligne_par_Tache.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Nb_Ligne_par_Tache.TabIndex = 0
        Me.lbl_Nb_Ligne_par_Tache.Text = "Label1"
        '
        'lbl_Zone_Couleur_Tache
        '
        Me.lbl_Zone_Couleur_Tache.AutoSize = True
        Me.lbl_Zone_Couleur_Tache.Location = New System.Drawing.Point(3, 40)
        Me.lbl_Zone_Couleur_Tache.Name = "lbl_Zone_Couleur_Tache"
        Me.lbl_Zone_Couleur_Tache.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Zone_Couleur_Tache.TabIndex = 2
        Me.lbl_Zone_Couleur_Tache.Text = "Label1"
        '
        'lbl_Couleur_Layer_1
        '
        Me.lbl_Couleur_Layer_1.AutoSize = True
        Me.lbl_Couleur_Layer_1.Location = New System.Drawing.Point(465, 89)
        Me.lbl_Couleur_Layer_1.Name = "lbl_Couleur_Layer_1"
        Me.lbl_Couleur_Layer_1.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Couleur_Layer_1.TabIndex = 14
        Me.lbl_Couleur_Layer_1.Text = "Label1"
        '
        'lbl_Couleur_Degrade
        '
        Me.lbl_Couleur_Degrade.AutoSize = True
        Me.lbl_Couleur_Degrade.Location = New System.Drawing.Point(296, 40)
        Me.lbl_Couleur_Degrade.Name = "lbl_Couleur_Degrade"
        Me.lbl_Couleur_Degrade.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Couleur_Degrade.TabIndex = 4
        Me.lbl_Couleur_Degrade.Text = "Label1"
        '
        'lbl_Couleur_Layer_2
        '
        Me.lbl_Couleur_Layer_2.AutoSize = True
        Me.lbl_Couleur_Layer_2.Location = New System.Drawing.Point(465, 132)
        Me.lbl_Couleur_Layer_2.Name = "lbl_Couleur_Layer_2"
        Me.lbl_Couleur_Layer_2.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Couleur_Layer_2.TabIndex = 21
        Me.lbl_Couleur_Layer_2.Text = "Label2"
        '
        'lbl_Couleur_Layer_3
        '
        Me.lbl_Couleur_Layer_3.AutoSize = True
        Me.lbl_Couleur_Layer_3.Location = New System.Drawing.Point(465, 175)
        Me.lbl_Couleur_Layer_3.Name = "lbl_Couleur_Layer_3"
        Me.lbl_Couleur_Layer_3.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Couleur_Layer_3.TabIndex = 28
        Me.lbl_Couleur_Layer_3.Text = "Label3"
        '
        'lbl_Couleur_Layer_4
        '
        Me.lbl_Couleur_Layer_4.AutoSize = True
        Me.lbl_Couleur_Layer_4.Location = New System.Drawing.Point(465, 218)
        Me.lbl_Couleur_Layer_4.Name = "lbl_Couleur_Layer_4"
        Me.lbl_Couleur_Layer_4.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Couleur_Layer_4.TabIndex = 35
        Me.lbl_Couleur_Layer_4.Text = "Label4"
        '
        'lbl_Couleur_Layer_5
        '
        Me.lbl_Couleur_Layer_5.AutoSize = True
        Me.lbl_Couleur_Layer_5.Location = New System.Drawing.Point(465, 263)
        Me.lbl_Couleur_Layer_5.Name = "lbl_Couleur_Layer_5"
        Me.lbl_Couleur_Layer_5.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Couleur_Layer_5.TabIndex = 42
        Me.lbl_Couleur_Layer_5.Text = "Label5"
        '
        'lbl_layer_1
        '
        Me.lbl_layer_1.AutoSize = True
        Me.lbl_layer_1.Location = New System.Drawing.Point(3, 89)
        Me.lbl_layer_1.Name = "lbl_layer_1"
        Me.lbl_layer_1.Size = New System.Drawing.Size(57, 13)
        Me.lbl_layer_1.TabIndex = 9
        Me.lbl_layer_1.Text = "lbl_layer_1"
        '
        'lbl_layer_2
        '
        Me.lbl_layer_2.AutoSize = True
        Me.lbl_layer_2.Location = New System.Drawing.Point(3, 132)
        Me.lbl_layer_2.Name = "lbl_layer_2"
        Me.lbl_layer_2.Size = New System.Drawing.Size(39, 13)
        Me.lbl_layer_2.TabIndex = 16
        Me.lbl_layer_2.Text = "Label1"
        '
        'lbl_layer_3
        '
        Me.lbl_layer_3.AutoSize = True
        Me.lbl_layer_3.Location = New System.Drawing.Point(3, 175)
        Me.lbl_layer_3.Name = "lbl_layer_3"
        Me.lbl_layer_3.Size = New System.Drawing.Size(39, 13)
        Me.lbl_layer_3.TabIndex = 23
        Me.lbl_layer_3.Text = "Label2"
        '
        'lbl_layer_4
        '
        Me.lbl_layer_4.AutoSize = True
        Me.lbl_layer_4.Location = New System.Drawing.Point(3, 219)
        Me.lbl_layer_4.Name = "lbl_layer_4"
        Me.lbl_layer_4.Size = New System.Drawing.Size(39, 13)
        Me.lbl_layer_4.TabIndex = 30
        Me.lbl_layer_4.Text = "Label3"
        '
        'lbl_layer_5
        '
        Me.lbl_layer_5.AutoSize = True
        Me.lbl_layer_5.Location = New System.Drawing.Point(3, 263)
        Me.lbl_layer_5.Name = "lbl_layer_5"
        Me.lbl_layer_5.Size = New System.Drawing.Size(39, 13)
        Me.lbl_layer_5.TabIndex = 37
        Me.lbl_layer_5.Text = "Label4"
        '
        'ong_Affichage_3
        '
        Me.ong_Affichage_3.Controls.Add(Me.Ctl_SchemaTache)
        Me.ong_Affichage_3.Controls.Add(Me.grp_MarqueursV)
        Me.ong_Affichage_3.Controls.Add(Me.grp_MarqueursH)
        Me.ong_Affichage_3.Location = New System.Drawing.Point(4, 22)
        Me.ong_Affichage_3.Name = "ong_Affichage_3"
        Me.ong_Affichage_3.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Affichage_3.Size = New System.Drawing.Size(627, 590)
        Me.ong_Affichage_3.TabIndex = 2
        Me.ong_Affichage_3.Text = "panel 3"
        Me.ong_Affichage_3.UseVisualStyleBackColor = True
        '
        'Ctl_SchemaTache
        '
        Me.Ctl_SchemaTache.AutoSize = True
        Me.Ctl_SchemaTache.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Ctl_SchemaTache.Location = New System.Drawing.Point(185, 180)
        Me.Ctl_SchemaTache.Name = "Ctl_SchemaTache"
        Me.Ctl_SchemaTache.NbLignes = 5
        Me.Ctl_SchemaTache.Size = New System.Drawing.Size(253, 150)
        Me.Ctl_SchemaTache.TabIndex = 12
        '
        'grp_MarqueursV
        '
        Me.grp_MarqueursV.Controls.Add(Me.chk_VisuMarqueur_10)
        Me.grp_MarqueursV.Controls.Add(Me.chk_VisuMarqueur_6)
        Me.grp_MarqueursV.Controls.Add(Me.chk_VisuMarqueur_9)
        Me.grp_MarqueursV.Controls.Add(Me.chk_VisuMarqueur_7)
        Me.grp_MarqueursV.Controls.Add(Me.chk_VisuMarqueur_8)
        Me.grp_MarqueursV.Location = New System.Drawing.Point(316, 6)
        Me.grp_MarqueursV.Name = "grp_MarqueursV"
        Me.grp_MarqueursV.Size = New System.Drawing.Size(305, 158)
        Me.grp_MarqueursV.TabIndex = 11
        Me.grp_MarqueursV.TabStop = False
        Me.grp_MarqueursV.Text = "Marqueurs V"
        '
        'chk_VisuMarqueur_10
        '
        Me.chk_VisuMarqueur_10.ImageList = Nothing
        Me.chk_VisuMarqueur_10.Location = New System.Drawing.Point(17, 126)
        Me.chk_VisuMarqueur_10.Name = "chk_VisuMarqueur_10"
        Me.chk_VisuMarqueur_10.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_10.Size = New System.Drawing.Size(282, 20)
        Me.chk_VisuMarqueur_10.TabIndex = 10
        '
        'chk_VisuMarqueur_6
        '
        Me.chk_VisuMarqueur_6.ImageList = Nothing
        Me.chk_VisuMarqueur_6.Location = New System.Drawing.Point(17, 19)
        Me.chk_VisuMarqueur_6.Name = "chk_VisuMarqueur_6"
        Me.chk_VisuMarqueur_6.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_6.Size = New System.Drawing.Size(282, 20)
        Me.chk_VisuMarqueur_6.TabIndex = 6
        '
        'chk_VisuMarqueur_9
        '
        Me.chk_VisuMarqueur_9.ImageList = Nothing
        Me.chk_VisuMarqueur_9.Location = New System.Drawing.Point(17, 97)
        Me.chk_VisuMarqueur_9.Name = "chk_VisuMarqueur_9"
        Me.chk_VisuMarqueur_9.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_9.Size = New System.Drawing.Size(282, 20)
        Me.chk_VisuMarqueur_9.TabIndex = 9
        '
        'chk_VisuMarqueur_7
        '
        Me.chk_VisuMarqueur_7.ImageList = Nothing
        Me.chk_VisuMarqueur_7.Location = New System.Drawing.Point(17, 45)
        Me.chk_VisuMarqueur_7.Name = "chk_VisuMarqueur_7"
        Me.chk_VisuMarqueur_7.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_7.Size = New System.Drawing.Size(282, 20)
        Me.chk_VisuMarqueur_7.TabIndex = 7
        '
        'chk_VisuMarqueur_8
        '
        Me.chk_VisuMarqueur_8.ImageList = Nothing
        Me.chk_VisuMarqueur_8.Location = New System.Drawing.Point(17, 71)
        Me.chk_VisuMarqueur_8.Name = "chk_VisuMarqueur_8"
        Me.chk_VisuMarqueur_8.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_8.Size = New System.Drawing.Size(282, 20)
        Me.chk_VisuMarqueur_8.TabIndex = 8
        '
        'grp_MarqueursH
        '
        Me.grp_MarqueursH.Controls.Add(Me.chk_VisuMarqueur_5)
        Me.grp_MarqueursH.Controls.Add(Me.chk_VisuMarqueur_4)
        Me.grp_MarqueursH.Controls.Add(Me.chk_VisuMarqueur_3)
        Me.grp_MarqueursH.Controls.Add(Me.chk_VisuMarqueur_2)
        Me.grp_MarqueursH.Controls.Add(Me.chk_VisuMarqueur_1)
        Me.grp_MarqueursH.Location = New System.Drawing.Point(3, 6)
        Me.grp_MarqueursH.Name = "grp_MarqueursH"
        Me.grp_MarqueursH.Size = New System.Drawing.Size(305, 159)
        Me.grp_MarqueursH.TabIndex = 10
        Me.grp_MarqueursH.TabStop = False
        Me.grp_MarqueursH.Text = "Marqueurs H"
        '
        'chk_VisuMarqueur_5
        '
        Me.chk_VisuMarqueur_5.ImageList = Nothing
        Me.chk_VisuMarqueur_5.Location = New System.Drawing.Point(16, 126)
        Me.chk_VisuMarqueur_5.Name = "chk_VisuMarqueur_5"
        Me.chk_VisuMarqueur_5.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_5.Size = New System.Drawing.Size(283, 20)
        Me.chk_VisuMarqueur_5.TabIndex = 4
        '
        'chk_VisuMarqueur_4
        '
        Me.chk_VisuMarqueur_4.ImageList = Nothing
        Me.chk_VisuMarqueur_4.Location = New System.Drawing.Point(16, 97)
        Me.chk_VisuMarqueur_4.Name = "chk_VisuMarqueur_4"
        Me.chk_VisuMarqueur_4.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_4.Size = New System.Drawing.Size(283, 20)
        Me.chk_VisuMarqueur_4.TabIndex = 3
        '
        'chk_VisuMarqueur_3
        '
        Me.chk_VisuMarqueur_3.ImageList = Nothing
        Me.chk_VisuMarqueur_3.Location = New System.Drawing.Point(16, 71)
        Me.chk_VisuMarqueur_3.Name = "chk_VisuMarqueur_3"
        Me.chk_VisuMarqueur_3.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_3.Size = New System.Drawing.Size(283, 20)
        Me.chk_VisuMarqueur_3.TabIndex = 2
        '
        'chk_VisuMarqueur_2
        '
        Me.chk_VisuMarqueur_2.ImageList = Nothing
        Me.chk_VisuMarqueur_2.Location = New System.Drawing.Point(16, 45)
        Me.chk_VisuMarqueur_2.Name = "chk_VisuMarqueur_2"
        Me.chk_VisuMarqueur_2.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_2.Size = New System.Drawing.Size(283, 20)
        Me.chk_VisuMarqueur_2.TabIndex = 1
        '
        'chk_VisuMarqueur_1
        '
        Me.chk_VisuMarqueur_1.ImageList = Nothing
        Me.chk_VisuMarqueur_1.Location = New System.Drawing.Point(16, 19)
        Me.chk_VisuMarqueur_1.Name = "chk_VisuMarqueur_1"
        Me.chk_VisuMarqueur_1.RbtnButtonEnabled = False
        Me.chk_VisuMarqueur_1.Size = New System.Drawing.Size(283, 20)
        Me.chk_VisuMarqueur_1.TabIndex = 0
        '
        'ong_Affichage_Echelle
        '
        Me.ong_Affichage_Echelle.Controls.Add(Me.pnl_Echelles)
        Me.ong_Affichage_Echelle.Location = New System.Drawing.Point(4, 22)
        Me.ong_Affichage_Echelle.Name = "ong_Affichage_Echelle"
        Me.ong_Affichage_Echelle.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Affichage_Echelle.Size = New System.Drawing.Size(627, 590)
        Me.ong_Affichage_Echelle.TabIndex = 4
        Me.ong_Affichage_Echelle.Text = "Echelles de temps"
        Me.ong_Affichage_Echelle.UseVisualStyleBackColor = True
        '
        'pnl_Echelles
        '
        Me.pnl_Echelles.Controls.Add(Me.lbl_Zoom_Commentaire)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Coefficient_Zoom_5)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Coefficient_Zoom_4)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Coefficient_Zoom_3)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Coefficient_Zoom_2)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Coefficient_Zoom_1)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Resultat_5)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Resultat_4)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Resultat_3)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Resultat_2)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Resultat_1)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_D_1)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_G_1)
        Me.pnl_Echelles.Controls.Add(Me.trk_Zoom_1)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_D_2)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_G_2)
        Me.pnl_Echelles.Controls.Add(Me.trk_Zoom_2)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_D_3)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_G_3)
        Me.pnl_Echelles.Controls.Add(Me.trk_Zoom_3)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_D_4)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_G_4)
        Me.pnl_Echelles.Controls.Add(Me.trk_Zoom_4)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_D_5)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Etiquette_Zoom_G_5)
        Me.pnl_Echelles.Controls.Add(Me.trk_Zoom_5)
        Me.pnl_Echelles.Controls.Add(Me.VsLine12)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Niveau_Zoom_5)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Niveau_Zoom_4)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Niveau_Zoom_3)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Niveau_Zoom_2)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Niveau_Zoom_1)
        Me.pnl_Echelles.Controls.Add(Me.VsLine11)
        Me.pnl_Echelles.Controls.Add(Me.VsLine10)
        Me.pnl_Echelles.Controls.Add(Me.VsLine9)
        Me.pnl_Echelles.Controls.Add(Me.VsLine8)
        Me.pnl_Echelles.Controls.Add(Me.img_Zoom_1)
        Me.pnl_Echelles.Controls.Add(Me.VsLine2)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Nom_Zoom_5)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Nom_Zoom_4)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Nom_Zoom_3)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Nom_Zoom_2)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Resultat)
        Me.pnl_Echelles.Controls.Add(Me.btn_Echelle_Defaut)
        Me.pnl_Echelles.Controls.Add(Me.lin_Echelle_Temps)
        Me.pnl_Echelles.Controls.Add(Me.lbl_Nom_Zoom_1)
        Me.pnl_Echelles.Controls.Add(Me.img_Zoom_5)
        Me.pnl_Echelles.Controls.Add(Me.img_Zoom_4)
        Me.pnl_Echelles.Controls.Add(Me.img_Zoom_3)
        Me.pnl_Echelles.Controls.Add(Me.img_Zoom_2)
        Me.pnl_Echelles.Controls.Add(Me.VsLine3)
        Me.pnl_Echelles.Controls.Add(Me.VsLine4)
        Me.pnl_Echelles.Controls.Add(Me.VsLine5)
        Me.pnl_Echelles.Controls.Add(Me.VsLine6)
        Me.pnl_Echelles.Controls.Add(Me.VsLine7)
        Me.pnl_Echelles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Echelles.Location = New System.Drawing.Point(3, 3)
        Me.pnl_Echelles.Name = "pnl_Echelles"
        Me.pnl_Echelles.Size = New System.Drawing.Size(621, 584)
        Me.pnl_Echelles.TabIndex = 8
        '
        'lbl_Zoom_Commentaire
        '
        Me.lbl_Zoom_Commentaire.Location = New System.Drawing.Point(8, 349)
        Me.lbl_Zoom_Commentaire.Name = "lbl_Zoom_Commentaire"
        Me.lbl_Zoom_Commentaire.Size = New System.Drawing.Size(608, 74)
        Me.lbl_Zoom_Commentaire.TabIndex = 53
        Me.lbl_Zoom_Commentaire.Text = "Label1"
        '
        'lbl_Coefficient_Zoom_5
        '
        Me.lbl_Coefficient_Zoom_5.Location = New System.Drawing.Point(433, 309)
        Me.lbl_Coefficient_Zoom_5.Name = "lbl_Coefficient_Zoom_5"
        Me.lbl_Coefficient_Zoom_5.Size = New System.Drawing.Size(35, 31)
        Me.lbl_Coefficient_Zoom_5.TabIndex = 52
        Me.lbl_Coefficient_Zoom_5.Text = "Label9"
        Me.lbl_Coefficient_Zoom_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Coefficient_Zoom_4
        '
        Me.lbl_Coefficient_Zoom_4.Location = New System.Drawing.Point(434, 249)
        Me.lbl_Coefficient_Zoom_4.Name = "lbl_Coefficient_Zoom_4"
        Me.lbl_Coefficient_Zoom_4.Size = New System.Drawing.Size(34, 34)
        Me.lbl_Coefficient_Zoom_4.TabIndex = 51
        Me.lbl_Coefficient_Zoom_4.Text = "Label8"
        Me.lbl_Coefficient_Zoom_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Coefficient_Zoom_3
        '
        Me.lbl_Coefficient_Zoom_3.Location = New System.Drawing.Point(436, 188)
        Me.lbl_Coefficient_Zoom_3.Name = "lbl_Coefficient_Zoom_3"
        Me.lbl_Coefficient_Zoom_3.Size = New System.Drawing.Size(33, 31)
        Me.lbl_Coefficient_Zoom_3.TabIndex = 50
        Me.lbl_Coefficient_Zoom_3.Text = "Label7"
        Me.lbl_Coefficient_Zoom_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Coefficient_Zoom_2
        '
        Me.lbl_Coefficient_Zoom_2.Location = New System.Drawing.Point(433, 130)
        Me.lbl_Coefficient_Zoom_2.Name = "lbl_Coefficient_Zoom_2"
        Me.lbl_Coefficient_Zoom_2.Size = New System.Drawing.Size(36, 33)
        Me.lbl_Coefficient_Zoom_2.TabIndex = 49
        Me.lbl_Coefficient_Zoom_2.Text = "Label1"
        Me.lbl_Coefficient_Zoom_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Coefficient_Zoom_1
        '
        Me.lbl_Coefficient_Zoom_1.Location = New System.Drawing.Point(434, 73)
        Me.lbl_Coefficient_Zoom_1.Name = "lbl_Coefficient_Zoom_1"
        Me.lbl_Coefficient_Zoom_1.Size = New System.Drawing.Size(34, 34)
        Me.lbl_Coefficient_Zoom_1.TabIndex = 48
        Me.lbl_Coefficient_Zoom_1.Text = "Coeff 22"
        Me.lbl_Coefficient_Zoom_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Resultat_5
        '
        Me.lbl_Resultat_5.Location = New System.Drawing.Point(481, 317)
        Me.lbl_Resultat_5.Name = "lbl_Resultat_5"
        Me.lbl_Resultat_5.Size = New System.Drawing.Size(133, 23)
        Me.lbl_Resultat_5.TabIndex = 47
        Me.lbl_Resultat_5.Text = "Label1"
        '
        'lbl_Resultat_4
        '
        Me.lbl_Resultat_4.Location = New System.Drawing.Point(481, 257)
        Me.lbl_Resultat_4.Name = "lbl_Resultat_4"
        Me.lbl_Resultat_4.Size = New System.Drawing.Size(132, 23)
        Me.lbl_Resultat_4.TabIndex = 46
        Me.lbl_Resultat_4.Text = "Label1"
        '
        'lbl_Resultat_3
        '
        Me.lbl_Resultat_3.Location = New System.Drawing.Point(481, 196)
        Me.lbl_Resultat_3.Name = "lbl_Resultat_3"
        Me.lbl_Resultat_3.Size = New System.Drawing.Size(133, 23)
        Me.lbl_Resultat_3.TabIndex = 45
        Me.lbl_Resultat_3.Text = "Label1"
        '
        'lbl_Resultat_2
        '
        Me.lbl_Resultat_2.Location = New System.Drawing.Point(481, 138)
        Me.lbl_Resultat_2.Name = "lbl_Resultat_2"
        Me.lbl_Resultat_2.Size = New System.Drawing.Size(132, 23)
        Me.lbl_Resultat_2.TabIndex = 44
        Me.lbl_Resultat_2.Text = "Label1"
        '
        'lbl_Resultat_1
        '
        Me.lbl_Resultat_1.Location = New System.Drawing.Point(481, 81)
        Me.lbl_Resultat_1.Name = "lbl_Resultat_1"
        Me.lbl_Resultat_1.Size = New System.Drawing.Size(129, 23)
        Me.lbl_Resultat_1.TabIndex = 43
        Me.lbl_Resultat_1.Text = "Label1"
        '
        'lbl_Etiquette_Zoom_D_1
        '
        Me.lbl_Etiquette_Zoom_D_1.AutoSize = True
        Me.lbl_Etiquette_Zoom_D_1.Location = New System.Drawing.Point(373, 57)
        Me.lbl_Etiquette_Zoom_D_1.Name = "lbl_Etiquette_Zoom_D_1"
        Me.lbl_Etiquette_Zoom_D_1.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Etiquette_Zoom_D_1.TabIndex = 42
        Me.lbl_Etiquette_Zoom_D_1.Text = "Zoom faible"
        '
        'lbl_Etiquette_Zoom_G_1
        '
        Me.lbl_Etiquette_Zoom_G_1.AutoSize = True
        Me.lbl_Etiquette_Zoom_G_1.Location = New System.Drawing.Point(234, 57)
        Me.lbl_Etiquette_Zoom_G_1.Name = "lbl_Etiquette_Zoom_G_1"
        Me.lbl_Etiquette_Zoom_G_1.Size = New System.Drawing.Size(52, 13)
        Me.lbl_Etiquette_Zoom_G_1.TabIndex = 41
        Me.lbl_Etiquette_Zoom_G_1.Text = "Zoom fort"
        '
        'trk_Zoom_1
        '
        Me.trk_Zoom_1.AutoSize = False
        Me.trk_Zoom_1.Location = New System.Drawing.Point(237, 73)
        Me.trk_Zoom_1.Maximum = 80
        Me.trk_Zoom_1.Minimum = 6
        Me.trk_Zoom_1.Name = "trk_Zoom_1"
        Me.trk_Zoom_1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.trk_Zoom_1.Size = New System.Drawing.Size(190, 31)
        Me.trk_Zoom_1.TabIndex = 40
        Me.trk_Zoom_1.Tag = "1"
        Me.trk_Zoom_1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.trk_Zoom_1.Value = 22
        '
        'lbl_Etiquette_Zoom_D_2
        '
        Me.lbl_Etiquette_Zoom_D_2.AutoSize = True
        Me.lbl_Etiquette_Zoom_D_2.Location = New System.Drawing.Point(410, 114)
        Me.lbl_Etiquette_Zoom_D_2.Name = "lbl_Etiquette_Zoom_D_2"
        Me.lbl_Etiquette_Zoom_D_2.Size = New System.Drawing.Size(18, 13)
        Me.lbl_Etiquette_Zoom_D_2.TabIndex = 39
        Me.lbl_Etiquette_Zoom_D_2.Text = "x6"
        '
        'lbl_Etiquette_Zoom_G_2
        '
        Me.lbl_Etiquette_Zoom_G_2.AutoSize = True
        Me.lbl_Etiquette_Zoom_G_2.Location = New System.Drawing.Point(235, 114)
        Me.lbl_Etiquette_Zoom_G_2.Name = "lbl_Etiquette_Zoom_G_2"
        Me.lbl_Etiquette_Zoom_G_2.Size = New System.Drawing.Size(18, 13)
        Me.lbl_Etiquette_Zoom_G_2.TabIndex = 38
        Me.lbl_Etiquette_Zoom_G_2.Text = "x2"
        '
        'trk_Zoom_2
        '
        Me.trk_Zoom_2.AutoSize = False
        Me.trk_Zoom_2.LargeChange = 1
        Me.trk_Zoom_2.Location = New System.Drawing.Point(237, 130)
        Me.trk_Zoom_2.Maximum = 6
        Me.trk_Zoom_2.Minimum = 2
        Me.trk_Zoom_2.Name = "trk_Zoom_2"
        Me.trk_Zoom_2.Size = New System.Drawing.Size(190, 31)
        Me.trk_Zoom_2.TabIndex = 37
        Me.trk_Zoom_2.Tag = "2"
        Me.trk_Zoom_2.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.trk_Zoom_2.Value = 2
        '
        'lbl_Etiquette_Zoom_D_3
        '
        Me.lbl_Etiquette_Zoom_D_3.Location = New System.Drawing.Point(374, 171)
        Me.lbl_Etiquette_Zoom_D_3.Name = "lbl_Etiquette_Zoom_D_3"
        Me.lbl_Etiquette_Zoom_D_3.Size = New System.Drawing.Size(54, 13)
        Me.lbl_Etiquette_Zoom_D_3.TabIndex = 36
        Me.lbl_Etiquette_Zoom_D_3.Text = "x6"
        Me.lbl_Etiquette_Zoom_D_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_Etiquette_Zoom_G_3
        '
        Me.lbl_Etiquette_Zoom_G_3.AutoSize = True
        Me.lbl_Etiquette_Zoom_G_3.Location = New System.Drawing.Point(235, 171)
        Me.lbl_Etiquette_Zoom_G_3.Name = "lbl_Etiquette_Zoom_G_3"
        Me.lbl_Etiquette_Zoom_G_3.Size = New System.Drawing.Size(18, 13)
        Me.lbl_Etiquette_Zoom_G_3.TabIndex = 35
        Me.lbl_Etiquette_Zoom_G_3.Text = "x2"
        '
        'trk_Zoom_3
        '
        Me.trk_Zoom_3.AutoSize = False
        Me.trk_Zoom_3.LargeChange = 1
        Me.trk_Zoom_3.Location = New System.Drawing.Point(237, 188)
        Me.trk_Zoom_3.Maximum = 6
        Me.trk_Zoom_3.Minimum = 2
        Me.trk_Zoom_3.Name = "trk_Zoom_3"
        Me.trk_Zoom_3.Size = New System.Drawing.Size(190, 31)
        Me.trk_Zoom_3.TabIndex = 34
        Me.trk_Zoom_3.Tag = "3"
        Me.trk_Zoom_3.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.trk_Zoom_3.Value = 2
        '
        'lbl_Etiquette_Zoom_D_4
        '
        Me.lbl_Etiquette_Zoom_D_4.Location = New System.Drawing.Point(373, 232)
        Me.lbl_Etiquette_Zoom_D_4.Name = "lbl_Etiquette_Zoom_D_4"
        Me.lbl_Etiquette_Zoom_D_4.Size = New System.Drawing.Size(55, 13)
        Me.lbl_Etiquette_Zoom_D_4.TabIndex = 33
        Me.lbl_Etiquette_Zoom_D_4.Text = "x6"
        Me.lbl_Etiquette_Zoom_D_4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_Etiquette_Zoom_G_4
        '
        Me.lbl_Etiquette_Zoom_G_4.AutoSize = True
        Me.lbl_Etiquette_Zoom_G_4.Location = New System.Drawing.Point(234, 232)
        Me.lbl_Etiquette_Zoom_G_4.Name = "lbl_Etiquette_Zoom_G_4"
        Me.lbl_Etiquette_Zoom_G_4.Size = New System.Drawing.Size(18, 13)
        Me.lbl_Etiquette_Zoom_G_4.TabIndex = 32
        Me.lbl_Etiquette_Zoom_G_4.Text = "x2"
        '
        'trk_Zoom_4
        '
        Me.trk_Zoom_4.AutoSize = False
        Me.trk_Zoom_4.LargeChange = 1
        Me.trk_Zoom_4.Location = New System.Drawing.Point(237, 249)
        Me.trk_Zoom_4.Maximum = 6
        Me.trk_Zoom_4.Minimum = 2
        Me.trk_Zoom_4.Name = "trk_Zoom_4"
        Me.trk_Zoom_4.Size = New System.Drawing.Size(190, 31)
        Me.trk_Zoom_4.TabIndex = 31
        Me.trk_Zoom_4.Tag = "4"
        Me.trk_Zoom_4.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.trk_Zoom_4.Value = 2
        '
        'lbl_Etiquette_Zoom_D_5
        '
        Me.lbl_Etiquette_Zoom_D_5.Location = New System.Drawing.Point(376, 292)
        Me.lbl_Etiquette_Zoom_D_5.Name = "lbl_Etiquette_Zoom_D_5"
        Me.lbl_Etiquette_Zoom_D_5.Size = New System.Drawing.Size(52, 13)
        Me.lbl_Etiquette_Zoom_D_5.TabIndex = 30
        Me.lbl_Etiquette_Zoom_D_5.Text = "x6"
        Me.lbl_Etiquette_Zoom_D_5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_Etiquette_Zoom_G_5
        '
        Me.lbl_Etiquette_Zoom_G_5.AutoSize = True
        Me.lbl_Etiquette_Zoom_G_5.Location = New System.Drawing.Point(234, 292)
        Me.lbl_Etiquette_Zoom_G_5.Name = "lbl_Etiquette_Zoom_G_5"
        Me.lbl_Etiquette_Zoom_G_5.Size = New System.Drawing.Size(18, 13)
        Me.lbl_Etiquette_Zoom_G_5.TabIndex = 29
        Me.lbl_Etiquette_Zoom_G_5.Text = "x2"
        '
        'trk_Zoom_5
        '
        Me.trk_Zoom_5.AutoSize = False
        Me.trk_Zoom_5.LargeChange = 1
        Me.trk_Zoom_5.Location = New System.Drawing.Point(237, 309)
        Me.trk_Zoom_5.Maximum = 6
        Me.trk_Zoom_5.Minimum = 2
        Me.trk_Zoom_5.Name = "trk_Zoom_5"
        Me.trk_Zoom_5.Size = New System.Drawing.Size(190, 31)
        Me.trk_Zoom_5.TabIndex = 28
        Me.trk_Zoom_5.Tag = "5"
        Me.trk_Zoom_5.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.trk_Zoom_5.Value = 2
        '
        'VsLine12
        '
        Me.VsLine12.Location = New System.Drawing.Point(6, 52)
        Me.VsLine12.Name = "VsLine12"
        Me.VsLine12.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VsLine12.Size = New System.Drawing.Size(1, 294)
        Me.VsLine12.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine12.TabIndex = 27
        Me.VsLine12.TabStop = False
        Me.VsLine12.Text = "VsLine12"
        '
        'lbl_Niveau_Zoom_5
        '
        Me.lbl_Niveau_Zoom_5.Location = New System.Drawing.Point(110, 292)
        Me.lbl_Niveau_Zoom_5.Name = "lbl_Niveau_Zoom_5"
        Me.lbl_Niveau_Zoom_5.Size = New System.Drawing.Size(117, 51)
        Me.lbl_Niveau_Zoom_5.TabIndex = 26
        Me.lbl_Niveau_Zoom_5.Text = "Rapport de zoom avec l'echelle 4"
        '
        'lbl_Niveau_Zoom_4
        '
        Me.lbl_Niveau_Zoom_4.Location = New System.Drawing.Point(111, 232)
        Me.lbl_Niveau_Zoom_4.Name = "lbl_Niveau_Zoom_4"
        Me.lbl_Niveau_Zoom_4.Size = New System.Drawing.Size(117, 51)
        Me.lbl_Niveau_Zoom_4.TabIndex = 25
        Me.lbl_Niveau_Zoom_4.Text = "Rapport de zoom avec l'echelle 3"
        '
        'lbl_Niveau_Zoom_3
        '
        Me.lbl_Niveau_Zoom_3.Location = New System.Drawing.Point(111, 171)
        Me.lbl_Niveau_Zoom_3.Name = "lbl_Niveau_Zoom_3"
        Me.lbl_Niveau_Zoom_3.Size = New System.Drawing.Size(116, 52)
        Me.lbl_Niveau_Zoom_3.TabIndex = 24
        Me.lbl_Niveau_Zoom_3.Text = "Rapport de zoom avec l'echelle 2"
        '
        'lbl_Niveau_Zoom_2
        '
        Me.lbl_Niveau_Zoom_2.Location = New System.Drawing.Point(111, 115)
        Me.lbl_Niveau_Zoom_2.Name = "lbl_Niveau_Zoom_2"
        Me.lbl_Niveau_Zoom_2.Size = New System.Drawing.Size(115, 48)
        Me.lbl_Niveau_Zoom_2.TabIndex = 23
        Me.lbl_Niveau_Zoom_2.Text = "Rapport de zoom avec l'echelle 1"
        '
        'lbl_Niveau_Zoom_1
        '
        Me.lbl_Niveau_Zoom_1.Location = New System.Drawing.Point(111, 57)
        Me.lbl_Niveau_Zoom_1.Name = "lbl_Niveau_Zoom_1"
        Me.lbl_Niveau_Zoom_1.Size = New System.Drawing.Size(116, 50)
        Me.lbl_Niveau_Zoom_1.TabIndex = 22
        Me.lbl_Niveau_Zoom_1.Text = "Niveau de zoom initial :"
        '
        'VsLine11
        '
        Me.VsLine11.Location = New System.Drawing.Point(474, 52)
        Me.VsLine11.Name = "VsLine11"
        Me.VsLine11.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VsLine11.Size = New System.Drawing.Size(1, 295)
        Me.VsLine11.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine11.TabIndex = 21
        Me.VsLine11.TabStop = False
        Me.VsLine11.Text = "VsLine11"
        '
        'VsLine10
        '
        Me.VsLine10.Location = New System.Drawing.Point(230, 52)
        Me.VsLine10.Name = "VsLine10"
        Me.VsLine10.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VsLine10.Size = New System.Drawing.Size(1, 294)
        Me.VsLine10.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine10.TabIndex = 20
        Me.VsLine10.TabStop = False
        Me.VsLine10.Text = "VsLine10"
        '
        'VsLine9
        '
        Me.VsLine9.Location = New System.Drawing.Point(615, 52)
        Me.VsLine9.Name = "VsLine9"
        Me.VsLine9.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VsLine9.Size = New System.Drawing.Size(1, 294)
        Me.VsLine9.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine9.TabIndex = 19
        Me.VsLine9.TabStop = False
        Me.VsLine9.Text = "VsLine9"
        '
        'VsLine8
        '
        Me.VsLine8.Location = New System.Drawing.Point(6, 346)
        Me.VsLine8.Name = "VsLine8"
        Me.VsLine8.Size = New System.Drawing.Size(609, 1)
        Me.VsLine8.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine8.TabIndex = 18
        Me.VsLine8.TabStop = False
        '
        'img_Zoom_1
        '
        Me.img_Zoom_1.Image = My.Resources.Images.echelle1_32
        Me.img_Zoom_1.InitialImage = My.Resources.Images.echelle1_32
        Me.img_Zoom_1.Location = New System.Drawing.Point(9, 70)
        Me.img_Zoom_1.Name = "img_Zoom_1"
        Me.img_Zoom_1.Size = New System.Drawing.Size(30, 34)
        Me.img_Zoom_1.TabIndex = 2
        Me.img_Zoom_1.TabStop = False
        '
        'VsLine2
        '
        Me.VsLine2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.VsLine2.Location = New System.Drawing.Point(6, 52)
        Me.VsLine2.Name = "VsLine2"
        Me.VsLine2.Size = New System.Drawing.Size(608, 1)
        Me.VsLine2.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine2.TabIndex = 12
        Me.VsLine2.TabStop = False
        '
        'lbl_Nom_Zoom_5
        '
        Me.lbl_Nom_Zoom_5.AutoSize = True
        Me.lbl_Nom_Zoom_5.Location = New System.Drawing.Point(47, 327)
        Me.lbl_Nom_Zoom_5.Name = "lbl_Nom_Zoom_5"
        Me.lbl_Nom_Zoom_5.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Nom_Zoom_5.TabIndex = 11
        Me.lbl_Nom_Zoom_5.Text = "Echelle 5"
        '
        'lbl_Nom_Zoom_4
        '
        Me.lbl_Nom_Zoom_4.AutoSize = True
        Me.lbl_Nom_Zoom_4.Location = New System.Drawing.Point(47, 267)
        Me.lbl_Nom_Zoom_4.Name = "lbl_Nom_Zoom_4"
        Me.lbl_Nom_Zoom_4.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Nom_Zoom_4.TabIndex = 10
        Me.lbl_Nom_Zoom_4.Text = "Echelle 4"
        '
        'lbl_Nom_Zoom_3
        '
        Me.lbl_Nom_Zoom_3.AutoSize = True
        Me.lbl_Nom_Zoom_3.Location = New System.Drawing.Point(47, 206)
        Me.lbl_Nom_Zoom_3.Name = "lbl_Nom_Zoom_3"
        Me.lbl_Nom_Zoom_3.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Nom_Zoom_3.TabIndex = 9
        Me.lbl_Nom_Zoom_3.Text = "Echelle 3"
        '
        'lbl_Nom_Zoom_2
        '
        Me.lbl_Nom_Zoom_2.AutoSize = True
        Me.lbl_Nom_Zoom_2.Location = New System.Drawing.Point(47, 148)
        Me.lbl_Nom_Zoom_2.Name = "lbl_Nom_Zoom_2"
        Me.lbl_Nom_Zoom_2.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Nom_Zoom_2.TabIndex = 8
        Me.lbl_Nom_Zoom_2.Text = "Echelle 2"
        '
        'lbl_Resultat
        '
        Me.lbl_Resultat.AutoSize = True
        Me.lbl_Resultat.Location = New System.Drawing.Point(481, 30)
        Me.lbl_Resultat.Name = "lbl_Resultat"
        Me.lbl_Resultat.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Resultat.TabIndex = 1
        Me.lbl_Resultat.Text = "Label1"
        Me.lbl_Resultat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_Echelle_Defaut
        '
        Me.btn_Echelle_Defaut.Location = New System.Drawing.Point(253, 25)
        Me.btn_Echelle_Defaut.Name = "btn_Echelle_Defaut"
        Me.btn_Echelle_Defaut.Size = New System.Drawing.Size(164, 23)
        Me.btn_Echelle_Defaut.TabIndex = 0
        Me.btn_Echelle_Defaut.Text = "Rétablir les valeurs par défaut"
        Me.btn_Echelle_Defaut.UseVisualStyleBackColor = True
        '
        'lin_Echelle_Temps
        '
        Me.lin_Echelle_Temps.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Echelle_Temps.Location = New System.Drawing.Point(5, 0)
        Me.lin_Echelle_Temps.Name = "lin_Echelle_Temps"
        Me.lin_Echelle_Temps.Size = New System.Drawing.Size(611, 19)
        Me.lin_Echelle_Temps.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_TITLE
        Me.lin_Echelle_Temps.TabIndex = 0
        Me.lin_Echelle_Temps.TabStop = False
        Me.lin_Echelle_Temps.Text = "Réglage des niveaux de zoom des échelles de temps "
        '
        'lbl_Nom_Zoom_1
        '
        Me.lbl_Nom_Zoom_1.AutoSize = True
        Me.lbl_Nom_Zoom_1.Location = New System.Drawing.Point(47, 91)
        Me.lbl_Nom_Zoom_1.Name = "lbl_Nom_Zoom_1"
        Me.lbl_Nom_Zoom_1.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Nom_Zoom_1.TabIndex = 7
        Me.lbl_Nom_Zoom_1.Text = "Echelle 1"
        '
        'img_Zoom_5
        '
        Me.img_Zoom_5.Image = My.Resources.Images.echelle5_32
        Me.img_Zoom_5.InitialImage = My.Resources.Images.echelle5_32
        Me.img_Zoom_5.Location = New System.Drawing.Point(9, 306)
        Me.img_Zoom_5.Name = "img_Zoom_5"
        Me.img_Zoom_5.Size = New System.Drawing.Size(30, 34)
        Me.img_Zoom_5.TabIndex = 6
        Me.img_Zoom_5.TabStop = False
        '
        'img_Zoom_4
        '
        Me.img_Zoom_4.Image = My.Resources.Images.echelle4_32
        Me.img_Zoom_4.InitialImage = My.Resources.Images.echelle4_32
        Me.img_Zoom_4.Location = New System.Drawing.Point(9, 248)
        Me.img_Zoom_4.Name = "img_Zoom_4"
        Me.img_Zoom_4.Size = New System.Drawing.Size(30, 33)
        Me.img_Zoom_4.TabIndex = 5
        Me.img_Zoom_4.TabStop = False
        '
        'img_Zoom_3
        '
        Me.img_Zoom_3.Image = My.Resources.Images.echelle3_32
        Me.img_Zoom_3.InitialImage = My.Resources.Images.echelle3_32
        Me.img_Zoom_3.Location = New System.Drawing.Point(9, 188)
        Me.img_Zoom_3.Name = "img_Zoom_3"
        Me.img_Zoom_3.Size = New System.Drawing.Size(30, 33)
        Me.img_Zoom_3.TabIndex = 4
        Me.img_Zoom_3.TabStop = False
        '
        'img_Zoom_2
        '
        Me.img_Zoom_2.Image = My.Resources.Images.echelle2_32
        Me.img_Zoom_2.InitialImage = My.Resources.Images.echelle2_32
        Me.img_Zoom_2.Location = New System.Drawing.Point(9, 128)
        Me.img_Zoom_2.Name = "img_Zoom_2"
        Me.img_Zoom_2.Size = New System.Drawing.Size(30, 33)
        Me.img_Zoom_2.TabIndex = 3
        Me.img_Zoom_2.TabStop = False
        '
        'VsLine3
        '
        Me.VsLine3.Location = New System.Drawing.Point(6, 110)
        Me.VsLine3.Name = "VsLine3"
        Me.VsLine3.Size = New System.Drawing.Size(608, 1)
        Me.VsLine3.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine3.TabIndex = 13
        Me.VsLine3.TabStop = False
        '
        'VsLine4
        '
        Me.VsLine4.Location = New System.Drawing.Point(6, 167)
        Me.VsLine4.Name = "VsLine4"
        Me.VsLine4.Size = New System.Drawing.Size(608, 1)
        Me.VsLine4.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine4.TabIndex = 14
        Me.VsLine4.TabStop = False
        '
        'VsLine5
        '
        Me.VsLine5.Location = New System.Drawing.Point(8, 227)
        Me.VsLine5.Name = "VsLine5"
        Me.VsLine5.Size = New System.Drawing.Size(608, 1)
        Me.VsLine5.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine5.TabIndex = 15
        Me.VsLine5.TabStop = False
        '
        'VsLine6
        '
        Me.VsLine6.Location = New System.Drawing.Point(6, 286)
        Me.VsLine6.Name = "VsLine6"
        Me.VsLine6.Size = New System.Drawing.Size(608, 1)
        Me.VsLine6.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine6.TabIndex = 16
        Me.VsLine6.TabStop = False
        '
        'VsLine7
        '
        Me.VsLine7.Location = New System.Drawing.Point(107, 52)
        Me.VsLine7.Name = "VsLine7"
        Me.VsLine7.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VsLine7.Size = New System.Drawing.Size(1, 294)
        Me.VsLine7.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLIN_STYLE_STANDARD
        Me.VsLine7.TabIndex = 17
        Me.VsLine7.TabStop = False
        Me.VsLine7.Text = "VsLine7"
        '
        'ong_Affichage_Rest
        '
        Me.ong_Affichage_Rest.Controls.Add(Me.chk_Active_A_Planifier)
        Me.ong_Affichage_Rest.Controls.Add(Me.chk_Rest_Ressource)
        Me.ong_Affichage_Rest.Controls.Add(Me.grp_Ressource)
        Me.ong_Affichage_Rest.Controls.Add(Me.chk_Rest_Apres)
        Me.ong_Affichage_Rest.Controls.Add(Me.chk_Rest_Avant)
        Me.ong_Affichage_Rest.Controls.Add(Me.grp_Rest_Apres)
        Me.ong_Affichage_Rest.Controls.Add(Me.grp_Rest_Avant)
        Me.ong_Affichage_Rest.Location = New System.Drawing.Point(4, 22)
        Me.ong_Affichage_Rest.Name = "ong_Affichage_Rest"
        Me.ong_Affichage_Rest.Size = New System.Drawing.Size(627, 590)
        Me.ong_Affichage_Rest.TabIndex = 3
        Me.ong_Affichage_Rest.Text = "Panel 4"
        Me.ong_Affichage_Rest.UseVisualStyleBackColor = True
        '
        'chk_Active_A_Planifier
        '
        Me.chk_Active_A_Planifier.ImageList = Nothing
        Me.chk_Active_A_Planifier.LabelText = "xxx - Afficher les lignes à planifier"
        Me.chk_Active_A_Planifier.Location = New System.Drawing.Point(14, 113)
        Me.chk_Active_A_Planifier.Name = "chk_Active_A_Planifier"
        Me.chk_Active_A_Planifier.Size = New System.Drawing.Size(300, 20)
        Me.chk_Active_A_Planifier.TabIndex = 17
        '
        'chk_Rest_Ressource
        '
        Me.chk_Rest_Ressource.AutoSize = True
        Me.chk_Rest_Ressource.BackColor = System.Drawing.Color.Transparent
        Me.chk_Rest_Ressource.Location = New System.Drawing.Point(16, 146)
        Me.chk_Rest_Ressource.Name = "chk_Rest_Ressource"
        Me.chk_Rest_Ressource.Size = New System.Drawing.Size(15, 14)
        Me.chk_Rest_Ressource.TabIndex = 15
        Me.chk_Rest_Ressource.UseVisualStyleBackColor = False
        '
        'grp_Ressource
        '
        Me.grp_Ressource.Controls.Add(Me.tvw_Ressource)
        Me.grp_Ressource.Enabled = False
        Me.grp_Ressource.Location = New System.Drawing.Point(22, 146)
        Me.grp_Ressource.Name = "grp_Ressource"
        Me.grp_Ressource.Size = New System.Drawing.Size(590, 337)
        Me.grp_Ressource.TabIndex = 16
        Me.grp_Ressource.TabStop = False
        Me.grp_Ressource.Text = "xxx"
        '
        'tvw_Ressource
        '
        Me.tvw_Ressource.Enabled = False
        Me.tvw_Ressource.Filtrer_Ressources = False
        Me.tvw_Ressource.Groupe_ReducedList = CType(resources.GetObject("tvw_Ressource.Groupe_ReducedList"), System.Collections.ArrayList)
        Me.tvw_Ressource.Groupe_SelectedList = CType(resources.GetObject("tvw_Ressource.Groupe_SelectedList"), System.Collections.ArrayList)
        Me.tvw_Ressource.Libelle_Option_Groupe_Ressource = ""
        Me.tvw_Ressource.Libelle_Option_Ressource = ""
        Me.tvw_Ressource.Location = New System.Drawing.Point(19, 19)
        Me.tvw_Ressource.Name = "tvw_Ressource"
        Me.tvw_Ressource.PorteeRessource = DirectPlanning.ePorteeRessource.TOUT
        Me.tvw_Ressource.Ressource_ReducedList = CType(resources.GetObject("tvw_Ressource.Ressource_ReducedList"), System.Collections.ArrayList)
        Me.tvw_Ressource.Ressource_SelectedList = CType(resources.GetObject("tvw_Ressource.Ressource_SelectedList"), System.Collections.ArrayList)
        Me.tvw_Ressource.Size = New System.Drawing.Size(554, 304)
        Me.tvw_Ressource.TabIndex = 14
        '
        'chk_Rest_Apres
        '
        Me.chk_Rest_Apres.AutoSize = True
        Me.chk_Rest_Apres.BackColor = System.Drawing.Color.Transparent
        Me.chk_Rest_Apres.Location = New System.Drawing.Point(316, 20)
        Me.chk_Rest_Apres.Name = "chk_Rest_Apres"
        Me.chk_Rest_Apres.Size = New System.Drawing.Size(15, 14)
        Me.chk_Rest_Apres.TabIndex = 12
        Me.chk_Rest_Apres.UseVisualStyleBackColor = False
        '
        'chk_Rest_Avant
        '
        Me.chk_Rest_Avant.AutoSize = True
        Me.chk_Rest_Avant.BackColor = System.Drawing.Color.Transparent
        Me.chk_Rest_Avant.Location = New System.Drawing.Point(15, 20)
        Me.chk_Rest_Avant.Name = "chk_Rest_Avant"
        Me.chk_Rest_Avant.Size = New System.Drawing.Size(15, 14)
        Me.chk_Rest_Avant.TabIndex = 12
        Me.chk_Rest_Avant.UseVisualStyleBackColor = False
        '
        'grp_Rest_Apres
        '
        Me.grp_Rest_Apres.Controls.Add(Me.cbo_Rest_Apres_Periode)
        Me.grp_Rest_Apres.Controls.Add(Me.txt_Rest_Apres_Periode)
        Me.grp_Rest_Apres.Controls.Add(Me.dat_Rest_Apres)
        Me.grp_Rest_Apres.Controls.Add(Me.rad_Rest_Apres_Periode)
        Me.grp_Rest_Apres.Controls.Add(Me.rad_Rest_Apres_Date)
        Me.grp_Rest_Apres.Location = New System.Drawing.Point(324, 20)
        Me.grp_Rest_Apres.Name = "grp_Rest_Apres"
        Me.grp_Rest_Apres.Size = New System.Drawing.Size(288, 79)
        Me.grp_Rest_Apres.TabIndex = 12
        Me.grp_Rest_Apres.TabStop = False
        '
        'cbo_Rest_Apres_Periode
        '
        Me.cbo_Rest_Apres_Periode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Rest_Apres_Periode.FormattingEnabled = True
        Me.cbo_Rest_Apres_Periode.Location = New System.Drawing.Point(74, 49)
        Me.cbo_Rest_Apres_Periode.Name = "cbo_Rest_Apres_Periode"
        Me.cbo_Rest_Apres_Periode.Size = New System.Drawing.Size(208, 21)
        Me.cbo_Rest_Apres_Periode.TabIndex = 19
        '
        'txt_Rest_Apres_Periode
        '
        Me.txt_Rest_Apres_Periode.Autoscaling = True
        Me.txt_Rest_Apres_Periode.BoxDataType = CalreVo.Controls.eTextBoxDataType.TEXT_TYPE_INTEGER
        Me.txt_Rest_Apres_Periode.BoxWidth = 40
        Me.txt_Rest_Apres_Periode.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Rest_Apres_Periode.LabelText = "xxx"
        Me.txt_Rest_Apres_Periode.Location = New System.Drawing.Point(28, 50)
        Me.txt_Rest_Apres_Periode.MaxValue = 9999
        Me.txt_Rest_Apres_Periode.Name = "txt_Rest_Apres_Periode"
        Me.txt_Rest_Apres_Periode.Size = New System.Drawing.Size(40, 20)
        Me.txt_Rest_Apres_Periode.TabIndex = 16
        Me.txt_Rest_Apres_Periode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Rest_Apres_Periode.ZeroValue = CalreVo.Controls.eTextBoxZero.TEXTB_ZERO_INVALID
        '
        'dat_Rest_Apres
        '
        Me.dat_Rest_Apres.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DATETIMEB_TYPE_DATETIME
        Me.dat_Rest_Apres.Creneau = CType(30, Short)
        Me.dat_Rest_Apres.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_Rest_Apres.LabelUnderLine = False
        Me.dat_Rest_Apres.Location = New System.Drawing.Point(122, 20)
        Me.dat_Rest_Apres.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.dat_Rest_Apres.MaxDate = New Date(2035, 12, 31, 0, 0, 0, 0)
        Me.dat_Rest_Apres.Name = "dat_Rest_Apres"
        Me.dat_Rest_Apres.Size = New System.Drawing.Size(160, 20)
        Me.dat_Rest_Apres.TabIndex = 15
        Me.dat_Rest_Apres.TimeBtnVisible = True
        '
        'rad_Rest_Apres_Periode
        '
        Me.rad_Rest_Apres_Periode.AutoSize = True
        Me.rad_Rest_Apres_Periode.Location = New System.Drawing.Point(10, 53)
        Me.rad_Rest_Apres_Periode.Name = "rad_Rest_Apres_Periode"
        Me.rad_Rest_Apres_Periode.Size = New System.Drawing.Size(14, 13)
        Me.rad_Rest_Apres_Periode.TabIndex = 14
        Me.rad_Rest_Apres_Periode.TabStop = True
        Me.rad_Rest_Apres_Periode.UseVisualStyleBackColor = True
        '
        'rad_Rest_Apres_Date
        '
        Me.rad_Rest_Apres_Date.AutoSize = True
        Me.rad_Rest_Apres_Date.Location = New System.Drawing.Point(10, 23)
        Me.rad_Rest_Apres_Date.Name = "rad_Rest_Apres_Date"
        Me.rad_Rest_Apres_Date.Size = New System.Drawing.Size(40, 17)
        Me.rad_Rest_Apres_Date.TabIndex = 13
        Me.rad_Rest_Apres_Date.TabStop = True
        Me.rad_Rest_Apres_Date.Text = "xxx"
        Me.rad_Rest_Apres_Date.UseVisualStyleBackColor = True
        '
        'grp_Rest_Avant
        '
        Me.grp_Rest_Avant.Controls.Add(Me.cbo_Rest_Avant_Periode)
        Me.grp_Rest_Avant.Controls.Add(Me.txt_Rest_Avant_Periode)
        Me.grp_Rest_Avant.Controls.Add(Me.dat_Rest_Avant)
        Me.grp_Rest_Avant.Controls.Add(Me.rad_Rest_Avant_Periode)
        Me.grp_Rest_Avant.Controls.Add(Me.rad_Rest_Avant_Date)
        Me.grp_Rest_Avant.Location = New System.Drawing.Point(22, 20)
        Me.grp_Rest_Avant.Name = "grp_Rest_Avant"
        Me.grp_Rest_Avant.Size = New System.Drawing.Size(288, 79)
        Me.grp_Rest_Avant.TabIndex = 11
        Me.grp_Rest_Avant.TabStop = False
        '
        'cbo_Rest_Avant_Periode
        '
        Me.cbo_Rest_Avant_Periode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Rest_Avant_Periode.FormattingEnabled = True
        Me.cbo_Rest_Avant_Periode.Location = New System.Drawing.Point(74, 49)
        Me.cbo_Rest_Avant_Periode.Name = "cbo_Rest_Avant_Periode"
        Me.cbo_Rest_Avant_Periode.Size = New System.Drawing.Size(208, 21)
        Me.cbo_Rest_Avant_Periode.TabIndex = 18
        '
        'txt_Rest_Avant_Periode
        '
        Me.txt_Rest_Avant_Periode.Autoscaling = True
        Me.txt_Rest_Avant_Periode.BoxDataType = CalreVo.Controls.eTextBoxDataType.TEXT_TYPE_INTEGER
        Me.txt_Rest_Avant_Periode.BoxWidth = 40
        Me.txt_Rest_Avant_Periode.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Rest_Avant_Periode.LabelText = "xxx"
        Me.txt_Rest_Avant_Periode.Location = New System.Drawing.Point(28, 50)
        Me.txt_Rest_Avant_Periode.MaxValue = 9999
        Me.txt_Rest_Avant_Periode.Name = "txt_Rest_Avant_Periode"
        Me.txt_Rest_Avant_Periode.Size = New System.Drawing.Size(40, 20)
        Me.txt_Rest_Avant_Periode.TabIndex = 16
        Me.txt_Rest_Avant_Periode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Rest_Avant_Periode.ZeroValue = CalreVo.Controls.eTextBoxZero.TEXTB_ZERO_INVALID
        '
        'dat_Rest_Avant
        '
        Me.dat_Rest_Avant.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DATETIMEB_TYPE_DATETIME
        Me.dat_Rest_Avant.Creneau = CType(30, Short)
        Me.dat_Rest_Avant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_Rest_Avant.LabelUnderLine = False
        Me.dat_Rest_Avant.Location = New System.Drawing.Point(122, 20)
        Me.dat_Rest_Avant.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.dat_Rest_Avant.MaxDate = New Date(2035, 12, 31, 0, 0, 0, 0)
        Me.dat_Rest_Avant.Name = "dat_Rest_Avant"
        Me.dat_Rest_Avant.Size = New System.Drawing.Size(160, 20)
        Me.dat_Rest_Avant.TabIndex = 15
        Me.dat_Rest_Avant.TimeBtnVisible = True
        '
        'rad_Rest_Avant_Periode
        '
        Me.rad_Rest_Avant_Periode.AutoSize = True
        Me.rad_Rest_Avant_Periode.Location = New System.Drawing.Point(10, 53)
        Me.rad_Rest_Avant_Periode.Name = "rad_Rest_Avant_Periode"
        Me.rad_Rest_Avant_Periode.Size = New System.Drawing.Size(14, 13)
        Me.rad_Rest_Avant_Periode.TabIndex = 14
        Me.rad_Rest_Avant_Periode.TabStop = True
        Me.rad_Rest_Avant_Periode.UseVisualStyleBackColor = True
        '
        'rad_Rest_Avant_Date
        '
        Me.rad_Rest_Avant_Date.AutoSize = True
        Me.rad_Rest_Avant_Date.Location = New System.Drawing.Point(10, 22)
        Me.rad_Rest_Avant_Date.Name = "rad_Rest_Avant_Date"
        Me.rad_Rest_Avant_Date.Size = New System.Drawing.Size(40, 17)
        Me.rad_Rest_Avant_Date.TabIndex = 13
        Me.rad_Rest_Avant_Date.TabStop = True
        Me.rad_Rest_Avant_Date.Text = "xxx"
        Me.rad_Rest_Avant_Date.UseVisualStyleBackColor = True
        '
        'frmDetailModeAffichage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(635, 694)
        Me.Controls.Add(Me.ongr_Affichage)
        Me.Controls.Add(Me.pan_Haut)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDetailModeAffichage"
        Me.Controls.SetChildIndex(Me.pan_Bas, 0)
        Me.Controls.SetChildIndex(Me.pan_Haut, 0)
        Me.Controls.SetChildIndex(Me.ongr_Affichage, 0)
        Me.pan_Bas.ResumeLayout(False)
        Me.grp_Projection.ResumeLayout(False)
        Me.grp_Projection.PerformLayout()
        Me.grp_EchelleTemps.ResumeLayout(False)
        Me.grp_EchelleTemps.PerformLayout()
        Me.pan_Haut.ResumeLayout(False)
        Me.ongr_Affichage.ResumeLayout(False)
        Me.ong_Affichage_1.ResumeLayout(False)
        Me.ong_Affichage_1.PerformLayout()
        Me.ong_Affichage_2.ResumeLayout(False)
        Me.grp_Tache.ResumeLayout(False)
        Me.pan_Tache_Bas.ResumeLayout(False)
        CType(Me.upd_Num_Ligne_Alerte, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_Tache_Haut.ResumeLayout(False)
        Me.pan_Tache_Haut.PerformLayout()
        CType(Me.upd_Nb_Ligne_Par_Tache, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ong_Affichage_3.ResumeLayout(False)
        Me.ong_Affichage_3.PerformLayout()
        Me.grp_MarqueursV.ResumeLayout(False)
        Me.grp_MarqueursH.ResumeLayout(False)
        Me.ong_Affichage_Echelle.ResumeLayout(False)
        Me.pnl_Echelles.ResumeLayout(False)
        Me.pnl_Echelles.PerformLayout()
        CType(Me.trk_Zoom_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trk_Zoom_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trk_Zoom_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trk_Zoom_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trk_Zoom_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img_Zoom_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img_Zoom_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img_Zoom_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img_Zoom_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img_Zoom_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ong_Affichage_Rest.ResumeLayout(False)
        Me.ong_Affichage_Rest.PerformLayout()
        Me.grp_Ressource.ResumeLayout(False)
        Me.grp_Rest_Apres.ResumeLayout(False)
        Me.grp_Rest_Apres.PerformLayout()
        Me.grp_Rest_Avant.ResumeLayout(False)
        Me.grp_Rest_Avant.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
