<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdminDetailBase
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdminDetailBase))
        Me.Panel_bas = New System.Windows.Forms.Panel
        Me.btn_Fermer = New System.Windows.Forms.Button
        Me.Ongr_Admin = New CalreVo.Controls.VSCustomTabControl
        Me.ong_general = New CalreVo.Controls.VSCustomTabPage(Me.components)
        Me.grp_Verrou = New System.Windows.Forms.GroupBox
        Me.txt_UserVerrou = New CalreVo.Controls.VSTextBox
        Me.txt_DateVerrou = New CalreVo.Controls.VSTextBox
        Me.txt_Verrou = New CalreVo.Controls.VSTextBox
        Me.grp_InfoBase = New System.Windows.Forms.GroupBox
        Me.txt_DescriptionBase = New CalreVo.Controls.VSTextBox
        Me.txt_VersionBase = New CalreVo.Controls.VSTextBox
        Me.txt_NomBase = New CalreVo.Controls.VSTextBox
        Me.ong_sessions = New CalreVo.Controls.VSCustomTabPage(Me.components)
        Me.bar_Session = New System.Windows.Forms.ToolBar
        Me.btn_bar_Session_Modifier = New System.Windows.Forms.ToolBarButton
        Me.ListImage_boutons = New System.Windows.Forms.ImageList(Me.components)
        Me.gri_ListeSession = New CalreVo.Controls.VSDataGrid
        Me.popr_ts_ListeSession = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_ModifierSession = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.dat_FiltreSessionDebut = New CalreVo.Controls.VSDateTimeBox
        Me.btn_InitRechercherSession = New System.Windows.Forms.Button
        Me.btn_RechercherSession = New System.Windows.Forms.Button
        Me.chk_FiltreSessionErreur = New System.Windows.Forms.CheckBox
        Me.txt_FiltreSessionId = New CalreVo.Controls.VSTextBox
        Me.dat_FiltreSessionFin = New CalreVo.Controls.VSDateTimeBox
        Me.ong_infosbase = New CalreVo.Controls.VSCustomTabPage(Me.components)
        Me.gri_ListeFichiers = New CalreVo.Controls.VSDataGrid
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.btn_StatsImprimer = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txt_InfoSize = New CalreVo.Controls.VSTextBox
        Me.lbl_Fichiers = New System.Windows.Forms.Label
        Me.VsLine5 = New CalreVo.Controls.VSLine
        Me.VsLine6 = New CalreVo.Controls.VSLine
        Me.VsLine2 = New CalreVo.Controls.VSLine
        Me.VsLine4 = New CalreVo.Controls.VSLine
        Me.VsLine1 = New CalreVo.Controls.VSLine
        Me.txt_InfoUnused = New CalreVo.Controls.VSTextBox
        Me.txt_InfoUnallocated = New CalreVo.Controls.VSTextBox
        Me.txt_InfoSize_Index = New CalreVo.Controls.VSTextBox
        Me.txt_InfoSize_Data = New CalreVo.Controls.VSTextBox
        Me.txt_InfoReserved = New CalreVo.Controls.VSTextBox
        Me.txt_InfoFileData = New CalreVo.Controls.VSTextBox
        Me.txt_InfoFileLog = New CalreVo.Controls.VSTextBox
        Me.VsLine3 = New CalreVo.Controls.VSLine
        Me.ong_infosTables = New CalreVo.Controls.VSCustomTabPage(Me.components)
        Me.gri_ListeTables = New CalreVo.Controls.VSDataGrid
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.btn_TablesImprimer = New System.Windows.Forms.Button
        Me.ong_maintenance = New CalreVo.Controls.VSCustomTabPage(Me.components)
        Me.btn_Maintenance = New System.Windows.Forms.Button
        Me.lbl_Maintenance = New System.Windows.Forms.Label
        Me.btn_CompacterBase = New System.Windows.Forms.Button
        Me.lbl_CompacterBase = New System.Windows.Forms.Label
        Me.chk_SupprLock = New System.Windows.Forms.CheckBox
        Me.lbl_ModeEmploi = New System.Windows.Forms.Label
        Me.lbl_Warning = New System.Windows.Forms.Label
        Me.btn_SupprLock = New System.Windows.Forms.Button
        Me.lbl_SupprLock = New System.Windows.Forms.Label
        Me.btn_EpurerSessions = New System.Windows.Forms.Button
        Me.chk_Maintenance = New System.Windows.Forms.CheckBox
        Me.lbl_PurgeHisto = New System.Windows.Forms.Label
        Me.bar_Statut = New System.Windows.Forms.StatusBar
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.Panel_bas.SuspendLayout()
        Me.Ongr_Admin.SuspendLayout()
        Me.ong_general.SuspendLayout()
        Me.grp_Verrou.SuspendLayout()
        Me.grp_InfoBase.SuspendLayout()
        Me.ong_sessions.SuspendLayout()
        CType(Me.gri_ListeSession, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeSession.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ong_infosbase.SuspendLayout()
        CType(Me.gri_ListeFichiers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ong_infosTables.SuspendLayout()
        CType(Me.gri_ListeTables, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel9.SuspendLayout()
        Me.ong_maintenance.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_bas
        '
        Me.Panel_bas.Controls.Add(Me.btn_Fermer)
        Me.Panel_bas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_bas.Location = New System.Drawing.Point(0, 406)
        Me.Panel_bas.Name = "Panel_bas"
        Me.Panel_bas.Size = New System.Drawing.Size(757, 32)
        Me.Panel_bas.TabIndex = 2
        '
        'btn_Fermer
        '
        Me.btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Fermer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Fermer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Fermer.Location = New System.Drawing.Point(669, 5)
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.btn_Fermer.Size = New System.Drawing.Size(75, 23)
        Me.btn_Fermer.TabIndex = 0
        Me.btn_Fermer.Text = "xxx"
        '
        'Ongr_Admin
        '
        Me.Ongr_Admin.ColorTabManager = CalreVo.Controls.VSCustomTabControl.eTabColorManager.LotusNotes
        Me.Ongr_Admin.Controls.Add(Me.ong_general)
        Me.Ongr_Admin.Controls.Add(Me.ong_sessions)
        Me.Ongr_Admin.Controls.Add(Me.ong_infosbase)
        Me.Ongr_Admin.Controls.Add(Me.ong_infosTables)
        Me.Ongr_Admin.Controls.Add(Me.ong_maintenance)
        Me.Ongr_Admin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ongr_Admin.ItemSize = New System.Drawing.Size(0, 20)
        Me.Ongr_Admin.Location = New System.Drawing.Point(0, 0)
        Me.Ongr_Admin.Name = "Ongr_Admin"
        Me.Ongr_Admin.Padding = New System.Drawing.Point(40, 0)
        Me.Ongr_Admin.SelectedIndex = 0
        Me.Ongr_Admin.Size = New System.Drawing.Size(757, 390)
        Me.Ongr_Admin.TabIndex = 3
        Me.Ongr_Admin.TabStyle = CalreVo.Controls.VSCustomTabControl.eTabStyle.LotusNotes
        '
        'ong_general
        '
        Me.ong_general.BackColor = System.Drawing.SystemColors.Control
        Me.ong_general.Controls.Add(Me.grp_Verrou)
        Me.ong_general.Controls.Add(Me.grp_InfoBase)
        Me.ong_general.Location = New System.Drawing.Point(4, 24)
        Me.ong_general.Name = "ong_general"
        Me.ong_general.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_general.Size = New System.Drawing.Size(749, 362)
        Me.ong_general.TabIndex = 0
        Me.ong_general.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.Normal
        Me.ong_general.Text = "Général"
        '
        'grp_Verrou
        '
        Me.grp_Verrou.Controls.Add(Me.txt_UserVerrou)
        Me.grp_Verrou.Controls.Add(Me.txt_DateVerrou)
        Me.grp_Verrou.Controls.Add(Me.txt_Verrou)
        Me.grp_Verrou.Location = New System.Drawing.Point(8, 147)
        Me.grp_Verrou.Name = "grp_Verrou"
        Me.grp_Verrou.Size = New System.Drawing.Size(497, 108)
        Me.grp_Verrou.TabIndex = 5
        Me.grp_Verrou.TabStop = False
        Me.grp_Verrou.Text = "xxx"
        '
        'txt_UserVerrou
        '
        Me.txt_UserVerrou.Autoscaling = True
        Me.txt_UserVerrou.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_UserVerrou.BoxWidth = 120
        Me.txt_UserVerrou.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_UserVerrou.LabelText = "Auteur du verrou"
        Me.txt_UserVerrou.Location = New System.Drawing.Point(8, 71)
        Me.txt_UserVerrou.MinValue = -2147483648
        Me.txt_UserVerrou.Name = "txt_UserVerrou"
        Me.txt_UserVerrou.ReadOnly = True
        Me.txt_UserVerrou.Size = New System.Drawing.Size(281, 20)
        Me.txt_UserVerrou.TabIndex = 5
        '
        'txt_DateVerrou
        '
        Me.txt_DateVerrou.Autoscaling = True
        Me.txt_DateVerrou.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_DateVerrou.BoxWidth = 120
        Me.txt_DateVerrou.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DateVerrou.LabelText = "Date du verrou"
        Me.txt_DateVerrou.Location = New System.Drawing.Point(8, 45)
        Me.txt_DateVerrou.MinValue = -2147483648
        Me.txt_DateVerrou.Name = "txt_DateVerrou"
        Me.txt_DateVerrou.ReadOnly = True
        Me.txt_DateVerrou.Size = New System.Drawing.Size(281, 20)
        Me.txt_DateVerrou.TabIndex = 4
        '
        'txt_Verrou
        '
        Me.txt_Verrou.Autoscaling = True
        Me.txt_Verrou.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_Verrou.BoxWidth = 250
        Me.txt_Verrou.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Verrou.LabelText = "Verrou d'accès"
        Me.txt_Verrou.Location = New System.Drawing.Point(8, 19)
        Me.txt_Verrou.MinValue = -2147483648
        Me.txt_Verrou.Name = "txt_Verrou"
        Me.txt_Verrou.ReadOnly = True
        Me.txt_Verrou.Size = New System.Drawing.Size(411, 20)
        Me.txt_Verrou.TabIndex = 3
        '
        'grp_InfoBase
        '
        Me.grp_InfoBase.Controls.Add(Me.txt_DescriptionBase)
        Me.grp_InfoBase.Controls.Add(Me.txt_VersionBase)
        Me.grp_InfoBase.Controls.Add(Me.txt_NomBase)
        Me.grp_InfoBase.Location = New System.Drawing.Point(8, 15)
        Me.grp_InfoBase.Name = "grp_InfoBase"
        Me.grp_InfoBase.Size = New System.Drawing.Size(497, 117)
        Me.grp_InfoBase.TabIndex = 4
        Me.grp_InfoBase.TabStop = False
        Me.grp_InfoBase.Text = "xxx"
        '
        'txt_DescriptionBase
        '
        Me.txt_DescriptionBase.Autoscaling = True
        Me.txt_DescriptionBase.BoxWidth = 250
        Me.txt_DescriptionBase.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DescriptionBase.LabelText = "Description de la base"
        Me.txt_DescriptionBase.Location = New System.Drawing.Point(8, 45)
        Me.txt_DescriptionBase.MinValue = -2147483648
        Me.txt_DescriptionBase.Name = "txt_DescriptionBase"
        Me.txt_DescriptionBase.ReadOnly = True
        Me.txt_DescriptionBase.Size = New System.Drawing.Size(411, 20)
        Me.txt_DescriptionBase.TabIndex = 1
        '
        'txt_VersionBase
        '
        Me.txt_VersionBase.Autoscaling = True
        Me.txt_VersionBase.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_VersionBase.BoxWidth = 60
        Me.txt_VersionBase.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VersionBase.LabelText = "Version de la base"
        Me.txt_VersionBase.Location = New System.Drawing.Point(8, 80)
        Me.txt_VersionBase.MinValue = -2147483648
        Me.txt_VersionBase.Name = "txt_VersionBase"
        Me.txt_VersionBase.ReadOnly = True
        Me.txt_VersionBase.Size = New System.Drawing.Size(221, 20)
        Me.txt_VersionBase.TabIndex = 2
        '
        'txt_NomBase
        '
        Me.txt_NomBase.Autoscaling = True
        Me.txt_NomBase.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_NomBase.BoxWidth = 120
        Me.txt_NomBase.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NomBase.LabelText = "Nom de la base"
        Me.txt_NomBase.Location = New System.Drawing.Point(8, 19)
        Me.txt_NomBase.MinValue = -2147483648
        Me.txt_NomBase.Name = "txt_NomBase"
        Me.txt_NomBase.ReadOnly = True
        Me.txt_NomBase.Size = New System.Drawing.Size(281, 20)
        Me.txt_NomBase.TabIndex = 0
        '
        'ong_sessions
        '
        Me.ong_sessions.Controls.Add(Me.bar_Session)
        Me.ong_sessions.Controls.Add(Me.gri_ListeSession)
        Me.ong_sessions.Controls.Add(Me.Panel3)
        Me.ong_sessions.Location = New System.Drawing.Point(4, 24)
        Me.ong_sessions.Name = "ong_sessions"
        Me.ong_sessions.Size = New System.Drawing.Size(749, 362)
        Me.ong_sessions.TabIndex = 1
        Me.ong_sessions.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.Normal
        Me.ong_sessions.Text = "Sessions"
        Me.ong_sessions.UseVisualStyleBackColor = True
        '
        'bar_Session
        '
        Me.bar_Session.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bar_Session.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.bar_Session.AutoSize = False
        Me.bar_Session.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.bar_Session.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btn_bar_Session_Modifier})
        Me.bar_Session.ButtonSize = New System.Drawing.Size(16, 16)
        Me.bar_Session.Divider = False
        Me.bar_Session.Dock = System.Windows.Forms.DockStyle.None
        Me.bar_Session.DropDownArrows = True
        Me.bar_Session.ImageList = Me.ListImage_boutons
        Me.bar_Session.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.bar_Session.Location = New System.Drawing.Point(685, 66)
        Me.bar_Session.Name = "bar_Session"
        Me.bar_Session.ShowToolTips = True
        Me.bar_Session.Size = New System.Drawing.Size(27, 24)
        Me.bar_Session.TabIndex = 12
        '
        'btn_bar_Session_Modifier
        '
        Me.btn_bar_Session_Modifier.ImageIndex = 1
        Me.btn_bar_Session_Modifier.Name = "btn_bar_Session_Modifier"
        Me.btn_bar_Session_Modifier.ToolTipText = "Consulter une session"
        '
        'ListImage_boutons
        '
        Me.ListImage_boutons.ImageStream = CType(resources.GetObject("ListImage_boutons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ListImage_boutons.TransparentColor = System.Drawing.Color.Transparent
        Me.ListImage_boutons.Images.SetKeyName(0, "")
        Me.ListImage_boutons.Images.SetKeyName(1, "")
        Me.ListImage_boutons.Images.SetKeyName(2, "")
        '
        'gri_ListeSession
        '
        Me.gri_ListeSession.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeSession.BackColor = System.Drawing.Color.White
        Me.gri_ListeSession.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeSession.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeSession.CaptionBackColor = System.Drawing.Color.DarkTurquoise
        Me.gri_ListeSession.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
        Me.gri_ListeSession.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeSession.ContextMenuStrip = Me.popr_ts_ListeSession
        Me.gri_ListeSession.DataMember = ""
        Me.gri_ListeSession.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gri_ListeSession.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeSession.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeSession.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeSession.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeSession.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeSession.Location = New System.Drawing.Point(0, 66)
        Me.gri_ListeSession.Name = "gri_ListeSession"
        Me.gri_ListeSession.PreferredColumnWidth = 50
        Me.gri_ListeSession.PreferredRowHeight = 15
        Me.gri_ListeSession.ReadOnly = True
        Me.gri_ListeSession.RowHeaderWidth = 30
        Me.gri_ListeSession.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeSession.RowSelectionEnabled = False
        Me.gri_ListeSession.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeSession.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeSession.SelectionForeColor = System.Drawing.Color.White
        Me.gri_ListeSession.Size = New System.Drawing.Size(749, 296)
        Me.gri_ListeSession.TabIndex = 11
        Me.gri_ListeSession.TabStop = False
        '
        'popr_ts_ListeSession
        '
        Me.popr_ts_ListeSession.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_ModifierSession})
        Me.popr_ts_ListeSession.Name = "popr_ts_ListeSession"
        Me.popr_ts_ListeSession.Size = New System.Drawing.Size(199, 48)
        '
        'pop_ts_ModifierSession
        '
        Me.pop_ts_ModifierSession.MergeIndex = 0
        Me.pop_ts_ModifierSession.Name = "pop_ts_ModifierSession"
        Me.pop_ts_ModifierSession.Size = New System.Drawing.Size(198, 22)
        Me.pop_ts_ModifierSession.Text = "&Consulter une session..."
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.dat_FiltreSessionDebut)
        Me.Panel3.Controls.Add(Me.btn_InitRechercherSession)
        Me.Panel3.Controls.Add(Me.btn_RechercherSession)
        Me.Panel3.Controls.Add(Me.chk_FiltreSessionErreur)
        Me.Panel3.Controls.Add(Me.txt_FiltreSessionId)
        Me.Panel3.Controls.Add(Me.dat_FiltreSessionFin)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(749, 66)
        Me.Panel3.TabIndex = 1
        '
        'dat_FiltreSessionDebut
        '
        Me.dat_FiltreSessionDebut.Creneau = CType(30, Short)
        Me.dat_FiltreSessionDebut.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_FiltreSessionDebut.LabelText = "Sessions du :"
        Me.dat_FiltreSessionDebut.LabelUnderLine = False
        Me.dat_FiltreSessionDebut.Location = New System.Drawing.Point(280, 8)
        Me.dat_FiltreSessionDebut.Name = "dat_FiltreSessionDebut"
        Me.dat_FiltreSessionDebut.Size = New System.Drawing.Size(187, 20)
        Me.dat_FiltreSessionDebut.TabIndex = 6
        Me.dat_FiltreSessionDebut.TimeBtnVisible = True
        '
        'btn_InitRechercherSession
        '
        Me.btn_InitRechercherSession.BackgroundImage = CType(resources.GetObject("btn_InitRechercherSession.BackgroundImage"), System.Drawing.Image)
        Me.btn_InitRechercherSession.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_InitRechercherSession.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.btn_InitRechercherSession.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_InitRechercherSession.Location = New System.Drawing.Point(217, 8)
        Me.btn_InitRechercherSession.Name = "btn_InitRechercherSession"
        Me.btn_InitRechercherSession.Size = New System.Drawing.Size(20, 20)
        Me.btn_InitRechercherSession.TabIndex = 5
        '
        'btn_RechercherSession
        '
        Me.btn_RechercherSession.BackgroundImage = CType(resources.GetObject("btn_RechercherSession.BackgroundImage"), System.Drawing.Image)
        Me.btn_RechercherSession.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_RechercherSession.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.btn_RechercherSession.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_RechercherSession.Location = New System.Drawing.Point(193, 8)
        Me.btn_RechercherSession.Name = "btn_RechercherSession"
        Me.btn_RechercherSession.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btn_RechercherSession.Size = New System.Drawing.Size(20, 20)
        Me.btn_RechercherSession.TabIndex = 4
        '
        'chk_FiltreSessionErreur
        '
        Me.chk_FiltreSessionErreur.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk_FiltreSessionErreur.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_FiltreSessionErreur.Location = New System.Drawing.Point(16, 34)
        Me.chk_FiltreSessionErreur.Name = "chk_FiltreSessionErreur"
        Me.chk_FiltreSessionErreur.Size = New System.Drawing.Size(272, 21)
        Me.chk_FiltreSessionErreur.TabIndex = 8
        Me.chk_FiltreSessionErreur.Text = "Voir uniquement les sessions en erreur"
        '
        'txt_FiltreSessionId
        '
        Me.txt_FiltreSessionId.Autoscaling = True
        Me.txt_FiltreSessionId.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_FiltreSessionId.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FiltreSessionId.LabelText = "Id Session"
        Me.txt_FiltreSessionId.LabelUnderLine = False
        Me.txt_FiltreSessionId.Location = New System.Drawing.Point(16, 8)
        Me.txt_FiltreSessionId.MaxLength = 99
        Me.txt_FiltreSessionId.MaxValue = 1000000000
        Me.txt_FiltreSessionId.Name = "txt_FiltreSessionId"
        Me.txt_FiltreSessionId.Size = New System.Drawing.Size(168, 20)
        Me.txt_FiltreSessionId.TabIndex = 1
        Me.txt_FiltreSessionId.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dat_FiltreSessionFin
        '
        Me.dat_FiltreSessionFin.Creneau = CType(30, Short)
        Me.dat_FiltreSessionFin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_FiltreSessionFin.LabelText = "au :"
        Me.dat_FiltreSessionFin.LabelUnderLine = False
        Me.dat_FiltreSessionFin.Location = New System.Drawing.Point(489, 8)
        Me.dat_FiltreSessionFin.Name = "dat_FiltreSessionFin"
        Me.dat_FiltreSessionFin.Size = New System.Drawing.Size(172, 20)
        Me.dat_FiltreSessionFin.TabIndex = 7
        Me.dat_FiltreSessionFin.TimeBtnVisible = True
        '
        'ong_infosbase
        '
        Me.ong_infosbase.Controls.Add(Me.gri_ListeFichiers)
        Me.ong_infosbase.Controls.Add(Me.Panel8)
        Me.ong_infosbase.Controls.Add(Me.Panel1)
        Me.ong_infosbase.Location = New System.Drawing.Point(4, 24)
        Me.ong_infosbase.Name = "ong_infosbase"
        Me.ong_infosbase.Size = New System.Drawing.Size(749, 362)
        Me.ong_infosbase.TabIndex = 2
        Me.ong_infosbase.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.Normal
        Me.ong_infosbase.Text = "Infos base"
        Me.ong_infosbase.UseVisualStyleBackColor = True
        '
        'gri_ListeFichiers
        '
        Me.gri_ListeFichiers.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeFichiers.BackColor = System.Drawing.Color.White
        Me.gri_ListeFichiers.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeFichiers.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeFichiers.CaptionBackColor = System.Drawing.Color.LightYellow
        Me.gri_ListeFichiers.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
        Me.gri_ListeFichiers.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeFichiers.DataMember = ""
        Me.gri_ListeFichiers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gri_ListeFichiers.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeFichiers.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeFichiers.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeFichiers.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeFichiers.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeFichiers.Location = New System.Drawing.Point(0, 184)
        Me.gri_ListeFichiers.Name = "gri_ListeFichiers"
        Me.gri_ListeFichiers.PreferredColumnWidth = 50
        Me.gri_ListeFichiers.PreferredRowHeight = 15
        Me.gri_ListeFichiers.ReadOnly = True
        Me.gri_ListeFichiers.RowHeaderWidth = 30
        Me.gri_ListeFichiers.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeFichiers.RowSelectionEnabled = False
        Me.gri_ListeFichiers.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeFichiers.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeFichiers.SelectionForeColor = System.Drawing.Color.White
        Me.gri_ListeFichiers.Size = New System.Drawing.Size(749, 146)
        Me.gri_ListeFichiers.TabIndex = 7
        Me.gri_ListeFichiers.TabStop = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.btn_StatsImprimer)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel8.Location = New System.Drawing.Point(0, 330)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(749, 32)
        Me.Panel8.TabIndex = 8
        '
        'btn_StatsImprimer
        '
        Me.btn_StatsImprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_StatsImprimer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_StatsImprimer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_StatsImprimer.Location = New System.Drawing.Point(660, 5)
        Me.btn_StatsImprimer.Name = "btn_StatsImprimer"
        Me.btn_StatsImprimer.Size = New System.Drawing.Size(72, 23)
        Me.btn_StatsImprimer.TabIndex = 17
        Me.btn_StatsImprimer.Text = "Imprimer"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txt_InfoSize)
        Me.Panel1.Controls.Add(Me.lbl_Fichiers)
        Me.Panel1.Controls.Add(Me.VsLine5)
        Me.Panel1.Controls.Add(Me.VsLine6)
        Me.Panel1.Controls.Add(Me.VsLine2)
        Me.Panel1.Controls.Add(Me.VsLine4)
        Me.Panel1.Controls.Add(Me.VsLine1)
        Me.Panel1.Controls.Add(Me.txt_InfoUnused)
        Me.Panel1.Controls.Add(Me.txt_InfoUnallocated)
        Me.Panel1.Controls.Add(Me.txt_InfoSize_Index)
        Me.Panel1.Controls.Add(Me.txt_InfoSize_Data)
        Me.Panel1.Controls.Add(Me.txt_InfoReserved)
        Me.Panel1.Controls.Add(Me.txt_InfoFileData)
        Me.Panel1.Controls.Add(Me.txt_InfoFileLog)
        Me.Panel1.Controls.Add(Me.VsLine3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(749, 184)
        Me.Panel1.TabIndex = 6
        '
        'txt_InfoSize
        '
        Me.txt_InfoSize.Autoscaling = True
        Me.txt_InfoSize.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_InfoSize.DecimalDigits = 3
        Me.txt_InfoSize.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InfoSize.LabelText = "Taille base"
        Me.txt_InfoSize.Location = New System.Drawing.Point(8, 112)
        Me.txt_InfoSize.MinValue = -2147483648
        Me.txt_InfoSize.Name = "txt_InfoSize"
        Me.txt_InfoSize.ReadOnly = True
        Me.txt_InfoSize.RightUnit = "Ko"
        Me.txt_InfoSize.Size = New System.Drawing.Size(152, 20)
        Me.txt_InfoSize.TabIndex = 6
        Me.txt_InfoSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_InfoSize.ThousandsVisible = True
        Me.txt_InfoSize.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
        '
        'lbl_Fichiers
        '
        Me.lbl_Fichiers.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Fichiers.Location = New System.Drawing.Point(200, 56)
        Me.lbl_Fichiers.Name = "lbl_Fichiers"
        Me.lbl_Fichiers.Size = New System.Drawing.Size(56, 16)
        Me.lbl_Fichiers.TabIndex = 16
        Me.lbl_Fichiers.Text = "Fichiers :"
        '
        'VsLine5
        '
        Me.VsLine5.Location = New System.Drawing.Point(536, 48)
        Me.VsLine5.Name = "VsLine5"
        Me.VsLine5.Size = New System.Drawing.Size(24, 16)
        Me.VsLine5.Style = CalreVo.Controls.VSLine.VSLine_STYLE.RecessedLine
        Me.VsLine5.TabIndex = 15
        Me.VsLine5.TabStop = False
        '
        'VsLine6
        '
        Me.VsLine6.Location = New System.Drawing.Point(560, 16)
        Me.VsLine6.Name = "VsLine6"
        Me.VsLine6.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VsLine6.Size = New System.Drawing.Size(4, 88)
        Me.VsLine6.Style = CalreVo.Controls.VSLine.VSLine_STYLE.RecessedLine
        Me.VsLine6.TabIndex = 14
        Me.VsLine6.TabStop = False
        '
        'VsLine2
        '
        Me.VsLine2.Location = New System.Drawing.Point(352, 80)
        Me.VsLine2.Name = "VsLine2"
        Me.VsLine2.Size = New System.Drawing.Size(24, 16)
        Me.VsLine2.Style = CalreVo.Controls.VSLine.VSLine_STYLE.RecessedLine
        Me.VsLine2.TabIndex = 13
        Me.VsLine2.TabStop = False
        '
        'VsLine4
        '
        Me.VsLine4.Location = New System.Drawing.Point(376, 48)
        Me.VsLine4.Name = "VsLine4"
        Me.VsLine4.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VsLine4.Size = New System.Drawing.Size(4, 88)
        Me.VsLine4.Style = CalreVo.Controls.VSLine.VSLine_STYLE.RecessedLine
        Me.VsLine4.TabIndex = 12
        Me.VsLine4.TabStop = False
        '
        'VsLine1
        '
        Me.VsLine1.Location = New System.Drawing.Point(160, 112)
        Me.VsLine1.Name = "VsLine1"
        Me.VsLine1.Size = New System.Drawing.Size(24, 16)
        Me.VsLine1.Style = CalreVo.Controls.VSLine.VSLine_STYLE.RecessedLine
        Me.VsLine1.TabIndex = 11
        Me.VsLine1.TabStop = False
        '
        'txt_InfoUnused
        '
        Me.txt_InfoUnused.Autoscaling = True
        Me.txt_InfoUnused.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_InfoUnused.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InfoUnused.LabelText = "Non utilisé"
        Me.txt_InfoUnused.Location = New System.Drawing.Point(576, 80)
        Me.txt_InfoUnused.MinValue = -2147483648
        Me.txt_InfoUnused.Name = "txt_InfoUnused"
        Me.txt_InfoUnused.ReadOnly = True
        Me.txt_InfoUnused.RightUnit = "Ko"
        Me.txt_InfoUnused.Size = New System.Drawing.Size(152, 20)
        Me.txt_InfoUnused.TabIndex = 10
        Me.txt_InfoUnused.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_InfoUnused.ThousandsVisible = True
        '
        'txt_InfoUnallocated
        '
        Me.txt_InfoUnallocated.Autoscaling = True
        Me.txt_InfoUnallocated.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_InfoUnallocated.DecimalDigits = 3
        Me.txt_InfoUnallocated.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InfoUnallocated.LabelText = "Non alloué"
        Me.txt_InfoUnallocated.Location = New System.Drawing.Point(384, 112)
        Me.txt_InfoUnallocated.MinValue = -2147483648
        Me.txt_InfoUnallocated.Name = "txt_InfoUnallocated"
        Me.txt_InfoUnallocated.ReadOnly = True
        Me.txt_InfoUnallocated.RightUnit = "Ko"
        Me.txt_InfoUnallocated.Size = New System.Drawing.Size(152, 20)
        Me.txt_InfoUnallocated.TabIndex = 9
        Me.txt_InfoUnallocated.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_InfoUnallocated.ThousandsVisible = True
        '
        'txt_InfoSize_Index
        '
        Me.txt_InfoSize_Index.Autoscaling = True
        Me.txt_InfoSize_Index.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_InfoSize_Index.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InfoSize_Index.LabelText = "Index"
        Me.txt_InfoSize_Index.Location = New System.Drawing.Point(576, 48)
        Me.txt_InfoSize_Index.MinValue = -2147483648
        Me.txt_InfoSize_Index.Name = "txt_InfoSize_Index"
        Me.txt_InfoSize_Index.ReadOnly = True
        Me.txt_InfoSize_Index.RightUnit = "Ko"
        Me.txt_InfoSize_Index.Size = New System.Drawing.Size(152, 20)
        Me.txt_InfoSize_Index.TabIndex = 8
        Me.txt_InfoSize_Index.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_InfoSize_Index.ThousandsVisible = True
        Me.txt_InfoSize_Index.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
        '
        'txt_InfoSize_Data
        '
        Me.txt_InfoSize_Data.Autoscaling = True
        Me.txt_InfoSize_Data.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_InfoSize_Data.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InfoSize_Data.LabelText = "Données"
        Me.txt_InfoSize_Data.Location = New System.Drawing.Point(576, 16)
        Me.txt_InfoSize_Data.MinValue = -2147483648
        Me.txt_InfoSize_Data.Name = "txt_InfoSize_Data"
        Me.txt_InfoSize_Data.ReadOnly = True
        Me.txt_InfoSize_Data.RightUnit = "Ko"
        Me.txt_InfoSize_Data.Size = New System.Drawing.Size(152, 20)
        Me.txt_InfoSize_Data.TabIndex = 7
        Me.txt_InfoSize_Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_InfoSize_Data.ThousandsVisible = True
        Me.txt_InfoSize_Data.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
        '
        'txt_InfoReserved
        '
        Me.txt_InfoReserved.Autoscaling = True
        Me.txt_InfoReserved.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_InfoReserved.BoxText = "0"
        Me.txt_InfoReserved.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InfoReserved.LabelText = "Alloué"
        Me.txt_InfoReserved.Location = New System.Drawing.Point(384, 48)
        Me.txt_InfoReserved.MinValue = -2147483648
        Me.txt_InfoReserved.Name = "txt_InfoReserved"
        Me.txt_InfoReserved.ReadOnly = True
        Me.txt_InfoReserved.RightUnit = "Ko"
        Me.txt_InfoReserved.Size = New System.Drawing.Size(152, 20)
        Me.txt_InfoReserved.TabIndex = 6
        Me.txt_InfoReserved.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_InfoReserved.ThousandsVisible = True
        Me.txt_InfoReserved.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
        '
        'txt_InfoFileData
        '
        Me.txt_InfoFileData.Autoscaling = True
        Me.txt_InfoFileData.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_InfoFileData.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InfoFileData.LabelText = "Data"
        Me.txt_InfoFileData.Location = New System.Drawing.Point(200, 80)
        Me.txt_InfoFileData.MinValue = -2147483648
        Me.txt_InfoFileData.Name = "txt_InfoFileData"
        Me.txt_InfoFileData.ReadOnly = True
        Me.txt_InfoFileData.RightUnit = "Ko"
        Me.txt_InfoFileData.Size = New System.Drawing.Size(152, 20)
        Me.txt_InfoFileData.TabIndex = 10
        Me.txt_InfoFileData.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_InfoFileData.ThousandsVisible = True
        '
        'txt_InfoFileLog
        '
        Me.txt_InfoFileLog.Autoscaling = True
        Me.txt_InfoFileLog.BoxDataType = CalreVo.Controls.eTextBoxDataType.tTextboxDataLng
        Me.txt_InfoFileLog.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InfoFileLog.LabelText = "Log"
        Me.txt_InfoFileLog.Location = New System.Drawing.Point(200, 144)
        Me.txt_InfoFileLog.MinValue = -2147483648
        Me.txt_InfoFileLog.Name = "txt_InfoFileLog"
        Me.txt_InfoFileLog.ReadOnly = True
        Me.txt_InfoFileLog.RightUnit = "Ko"
        Me.txt_InfoFileLog.Size = New System.Drawing.Size(152, 20)
        Me.txt_InfoFileLog.TabIndex = 10
        Me.txt_InfoFileLog.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_InfoFileLog.ThousandsVisible = True
        '
        'VsLine3
        '
        Me.VsLine3.Location = New System.Drawing.Point(184, 56)
        Me.VsLine3.Name = "VsLine3"
        Me.VsLine3.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VsLine3.Size = New System.Drawing.Size(4, 112)
        Me.VsLine3.Style = CalreVo.Controls.VSLine.VSLine_STYLE.RecessedLine
        Me.VsLine3.TabIndex = 11
        Me.VsLine3.TabStop = False
        '
        'ong_infosTables
        '
        Me.ong_infosTables.Controls.Add(Me.gri_ListeTables)
        Me.ong_infosTables.Controls.Add(Me.Panel9)
        Me.ong_infosTables.Location = New System.Drawing.Point(4, 24)
        Me.ong_infosTables.Name = "ong_infosTables"
        Me.ong_infosTables.Size = New System.Drawing.Size(749, 362)
        Me.ong_infosTables.TabIndex = 3
        Me.ong_infosTables.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.Normal
        Me.ong_infosTables.Text = "Infos Tables"
        Me.ong_infosTables.UseVisualStyleBackColor = True
        '
        'gri_ListeTables
        '
        Me.gri_ListeTables.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeTables.BackColor = System.Drawing.Color.White
        Me.gri_ListeTables.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeTables.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeTables.CaptionBackColor = System.Drawing.Color.LightYellow
        Me.gri_ListeTables.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
        Me.gri_ListeTables.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeTables.DataMember = ""
        Me.gri_ListeTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gri_ListeTables.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeTables.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeTables.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeTables.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeTables.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeTables.Location = New System.Drawing.Point(0, 0)
        Me.gri_ListeTables.Name = "gri_ListeTables"
        Me.gri_ListeTables.PreferredColumnWidth = 50
        Me.gri_ListeTables.PreferredRowHeight = 15
        Me.gri_ListeTables.ReadOnly = True
        Me.gri_ListeTables.RowHeaderWidth = 30
        Me.gri_ListeTables.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeTables.RowSelectionEnabled = False
        Me.gri_ListeTables.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeTables.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeTables.SelectionForeColor = System.Drawing.Color.White
        Me.gri_ListeTables.Size = New System.Drawing.Size(749, 330)
        Me.gri_ListeTables.TabIndex = 10
        Me.gri_ListeTables.TabStop = False
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.btn_TablesImprimer)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel9.Location = New System.Drawing.Point(0, 330)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(749, 32)
        Me.Panel9.TabIndex = 9
        '
        'btn_TablesImprimer
        '
        Me.btn_TablesImprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_TablesImprimer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_TablesImprimer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_TablesImprimer.Location = New System.Drawing.Point(660, 5)
        Me.btn_TablesImprimer.Name = "btn_TablesImprimer"
        Me.btn_TablesImprimer.Size = New System.Drawing.Size(72, 23)
        Me.btn_TablesImprimer.TabIndex = 17
        Me.btn_TablesImprimer.Text = "Imprimer"
        '
        'ong_maintenance
        '
        Me.ong_maintenance.Controls.Add(Me.btn_Maintenance)
        Me.ong_maintenance.Controls.Add(Me.lbl_Maintenance)
        Me.ong_maintenance.Controls.Add(Me.btn_CompacterBase)
        Me.ong_maintenance.Controls.Add(Me.lbl_CompacterBase)
        Me.ong_maintenance.Controls.Add(Me.chk_SupprLock)
        Me.ong_maintenance.Controls.Add(Me.lbl_ModeEmploi)
        Me.ong_maintenance.Controls.Add(Me.lbl_Warning)
        Me.ong_maintenance.Controls.Add(Me.btn_SupprLock)
        Me.ong_maintenance.Controls.Add(Me.lbl_SupprLock)
        Me.ong_maintenance.Controls.Add(Me.btn_EpurerSessions)
        Me.ong_maintenance.Controls.Add(Me.chk_Maintenance)
        Me.ong_maintenance.Controls.Add(Me.lbl_PurgeHisto)
        Me.ong_maintenance.Location = New System.Drawing.Point(4, 24)
        Me.ong_maintenance.Name = "ong_maintenance"
        Me.ong_maintenance.Size = New System.Drawing.Size(749, 362)
        Me.ong_maintenance.TabIndex = 4
        Me.ong_maintenance.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.Normal
        Me.ong_maintenance.Text = "Maintenance"
        Me.ong_maintenance.UseVisualStyleBackColor = True
        '
        'btn_Maintenance
        '
        Me.btn_Maintenance.Enabled = False
        Me.btn_Maintenance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Maintenance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btn_Maintenance.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Maintenance.Location = New System.Drawing.Point(32, 117)
        Me.btn_Maintenance.Name = "btn_Maintenance"
        Me.btn_Maintenance.Size = New System.Drawing.Size(248, 23)
        Me.btn_Maintenance.TabIndex = 6
        Me.btn_Maintenance.Text = "Maintenance"
        '
        'lbl_Maintenance
        '
        Me.lbl_Maintenance.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Maintenance.Location = New System.Drawing.Point(286, 122)
        Me.lbl_Maintenance.Name = "lbl_Maintenance"
        Me.lbl_Maintenance.Size = New System.Drawing.Size(405, 24)
        Me.lbl_Maintenance.TabIndex = 7
        Me.lbl_Maintenance.Text = "xxx"
        '
        'btn_CompacterBase
        '
        Me.btn_CompacterBase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_CompacterBase.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_CompacterBase.Location = New System.Drawing.Point(32, 196)
        Me.btn_CompacterBase.Name = "btn_CompacterBase"
        Me.btn_CompacterBase.Size = New System.Drawing.Size(248, 24)
        Me.btn_CompacterBase.TabIndex = 10
        Me.btn_CompacterBase.Text = "Compacter la base"
        '
        'lbl_CompacterBase
        '
        Me.lbl_CompacterBase.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_CompacterBase.Location = New System.Drawing.Point(286, 202)
        Me.lbl_CompacterBase.Name = "lbl_CompacterBase"
        Me.lbl_CompacterBase.Size = New System.Drawing.Size(405, 32)
        Me.lbl_CompacterBase.TabIndex = 11
        Me.lbl_CompacterBase.Text = "xxx"
        '
        'chk_SupprLock
        '
        Me.chk_SupprLock.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_SupprLock.Location = New System.Drawing.Point(8, 79)
        Me.chk_SupprLock.Name = "chk_SupprLock"
        Me.chk_SupprLock.Size = New System.Drawing.Size(24, 24)
        Me.chk_SupprLock.TabIndex = 2
        '
        'lbl_ModeEmploi
        '
        Me.lbl_ModeEmploi.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_ModeEmploi.Location = New System.Drawing.Point(8, 47)
        Me.lbl_ModeEmploi.Name = "lbl_ModeEmploi"
        Me.lbl_ModeEmploi.Size = New System.Drawing.Size(432, 24)
        Me.lbl_ModeEmploi.TabIndex = 1
        Me.lbl_ModeEmploi.Text = "Cliquez sur la case à cocher pour activer le bouton situé à sa droite."
        '
        'lbl_Warning
        '
        Me.lbl_Warning.ForeColor = System.Drawing.Color.Red
        Me.lbl_Warning.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Warning.Location = New System.Drawing.Point(8, 15)
        Me.lbl_Warning.Name = "lbl_Warning"
        Me.lbl_Warning.Size = New System.Drawing.Size(679, 32)
        Me.lbl_Warning.TabIndex = 0
        Me.lbl_Warning.Text = "Attention ! Les fonctions de maintenance ci-dessous sont à utiliser avec une extr" & _
            "ème prudence et seulement par un administrateur confirmé."
        '
        'btn_SupprLock
        '
        Me.btn_SupprLock.Enabled = False
        Me.btn_SupprLock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_SupprLock.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_SupprLock.Location = New System.Drawing.Point(32, 79)
        Me.btn_SupprLock.Name = "btn_SupprLock"
        Me.btn_SupprLock.Size = New System.Drawing.Size(248, 24)
        Me.btn_SupprLock.TabIndex = 3
        Me.btn_SupprLock.Text = "Suppression du verrou"
        '
        'lbl_SupprLock
        '
        Me.lbl_SupprLock.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_SupprLock.Location = New System.Drawing.Point(288, 84)
        Me.lbl_SupprLock.Name = "lbl_SupprLock"
        Me.lbl_SupprLock.Size = New System.Drawing.Size(400, 32)
        Me.lbl_SupprLock.TabIndex = 4
        Me.lbl_SupprLock.Text = "xxx"
        '
        'btn_EpurerSessions
        '
        Me.btn_EpurerSessions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_EpurerSessions.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_EpurerSessions.Location = New System.Drawing.Point(32, 155)
        Me.btn_EpurerSessions.Name = "btn_EpurerSessions"
        Me.btn_EpurerSessions.Size = New System.Drawing.Size(248, 24)
        Me.btn_EpurerSessions.TabIndex = 8
        Me.btn_EpurerSessions.Text = "Epuration de l'historique"
        '
        'chk_Maintenance
        '
        Me.chk_Maintenance.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Maintenance.Location = New System.Drawing.Point(8, 116)
        Me.chk_Maintenance.Name = "chk_Maintenance"
        Me.chk_Maintenance.Size = New System.Drawing.Size(24, 24)
        Me.chk_Maintenance.TabIndex = 5
        '
        'lbl_PurgeHisto
        '
        Me.lbl_PurgeHisto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_PurgeHisto.Location = New System.Drawing.Point(286, 161)
        Me.lbl_PurgeHisto.Name = "lbl_PurgeHisto"
        Me.lbl_PurgeHisto.Size = New System.Drawing.Size(405, 32)
        Me.lbl_PurgeHisto.TabIndex = 9
        Me.lbl_PurgeHisto.Text = "xxx"
        '
        'bar_Statut
        '
        Me.bar_Statut.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.bar_Statut.Location = New System.Drawing.Point(0, 390)
        Me.bar_Statut.Name = "bar_Statut"
        Me.bar_Statut.Size = New System.Drawing.Size(757, 16)
        Me.bar_Statut.SizingGrip = False
        Me.bar_Statut.TabIndex = 4
        '
        'frmAdminDetailBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(757, 438)
        Me.Controls.Add(Me.Ongr_Admin)
        Me.Controls.Add(Me.bar_Statut)
        Me.Controls.Add(Me.Panel_bas)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmAdminDetailBase"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAdminDetailBase"
        Me.Panel_bas.ResumeLayout(False)
        Me.Ongr_Admin.ResumeLayout(False)
        Me.ong_general.ResumeLayout(False)
        Me.grp_Verrou.ResumeLayout(False)
        Me.grp_InfoBase.ResumeLayout(False)
        Me.ong_sessions.ResumeLayout(False)
        CType(Me.gri_ListeSession, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeSession.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ong_infosbase.ResumeLayout(False)
        CType(Me.gri_ListeFichiers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ong_infosTables.ResumeLayout(False)
        CType(Me.gri_ListeTables, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel9.ResumeLayout(False)
        Me.ong_maintenance.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_bas As System.Windows.Forms.Panel
    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents Ongr_Admin As CalreVo.Controls.VSCustomTabControl
    Friend WithEvents ong_general As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents ong_sessions As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents ong_infosbase As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents ong_infosTables As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents ong_maintenance As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents grp_Verrou As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Verrou As CalreVo.Controls.VSTextBox
    Friend WithEvents grp_InfoBase As System.Windows.Forms.GroupBox
    Friend WithEvents txt_DescriptionBase As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_VersionBase As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_NomBase As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_UserVerrou As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_DateVerrou As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_Maintenance As System.Windows.Forms.Button
    Friend WithEvents lbl_Maintenance As System.Windows.Forms.Label
    Friend WithEvents btn_CompacterBase As System.Windows.Forms.Button
    Friend WithEvents lbl_CompacterBase As System.Windows.Forms.Label
    Friend WithEvents chk_SupprLock As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_ModeEmploi As System.Windows.Forms.Label
    Friend WithEvents lbl_Warning As System.Windows.Forms.Label
    Friend WithEvents btn_SupprLock As System.Windows.Forms.Button
    Friend WithEvents lbl_SupprLock As System.Windows.Forms.Label
    Friend WithEvents btn_EpurerSessions As System.Windows.Forms.Button
    Friend WithEvents chk_Maintenance As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_PurgeHisto As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents btn_StatsImprimer As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txt_InfoSize As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_Fichiers As System.Windows.Forms.Label
    Friend WithEvents VsLine5 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine6 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine2 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine4 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine1 As CalreVo.Controls.VSLine
    Friend WithEvents txt_InfoUnused As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_InfoUnallocated As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_InfoSize_Index As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_InfoSize_Data As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_InfoReserved As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_InfoFileData As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_InfoFileLog As CalreVo.Controls.VSTextBox
    Friend WithEvents VsLine3 As CalreVo.Controls.VSLine
    Friend WithEvents gri_ListeFichiers As CalreVo.Controls.VSDataGrid
    Friend WithEvents gri_ListeTables As CalreVo.Controls.VSDataGrid
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents btn_TablesImprimer As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents dat_FiltreSessionDebut As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents btn_InitRechercherSession As System.Windows.Forms.Button
    Friend WithEvents btn_RechercherSession As System.Windows.Forms.Button
    Friend WithEvents chk_FiltreSessionErreur As System.Windows.Forms.CheckBox
    Friend WithEvents txt_FiltreSessionId As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_FiltreSessionFin As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents bar_Session As System.Windows.Forms.ToolBar
    Friend WithEvents btn_bar_Session_Modifier As System.Windows.Forms.ToolBarButton
    Friend WithEvents gri_ListeSession As CalreVo.Controls.VSDataGrid
    Friend WithEvents popr_ts_ListeSession As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_ModifierSession As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListImage_boutons As System.Windows.Forms.ImageList
    Friend WithEvents bar_Statut As System.Windows.Forms.StatusBar
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
End Class
