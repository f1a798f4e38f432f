<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlConfigImportExport
    Inherits ctlConfigBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlConfigImportExport))
        Me.lin_Import = New CalreVo.Controls.VSLine()
        Me.lin_Export = New CalreVo.Controls.VSLine()
        Me.lbl_Import = New System.Windows.Forms.Label()
        Me.chk_Activer_Import = New CalreVo.Controls.VSCheckBox()
        Me.txt_Repertoire_Import = New CalreVo.Controls.VSTextBox()
        Me.btn_Droits_Import = New System.Windows.Forms.Button()
        Me.txt_Epuration_Import = New CalreVo.Controls.VSUniteTextBox()
        Me.chk_Epuration_Import = New CalreVo.Controls.VSCheckBox()
        Me.chk_Tache_Plus_Tot_Import = New CalreVo.Controls.VSCheckBox()
        Me.chk_Desactiver_Sauve_Import = New CalreVo.Controls.VSCheckBox()
        Me.lbl_Export = New System.Windows.Forms.Label()
        Me.txt_Repertoire_Export = New CalreVo.Controls.VSTextBox()
        Me.chk_Activer_Export = New CalreVo.Controls.VSCheckBox()
        Me.btn_Droits_Export = New System.Windows.Forms.Button()
        Me.rdo_Fin_Tache = New System.Windows.Forms.RadioButton()
        Me.grp_dateFin = New System.Windows.Forms.GroupBox()
        Me.txt_Jalon_Fin_Export = New CalreVo.Controls.VSUniteTextBox()
        Me.rdo_Fin_Semaine = New System.Windows.Forms.RadioButton()
        Me.rdo_Fin_Annee = New System.Windows.Forms.RadioButton()
        Me.grp_dateDebut = New System.Windows.Forms.GroupBox()
        Me.txt_Jalon_Debut_Export = New CalreVo.Controls.VSUniteTextBox()
        Me.rdo_Debut_Semaine = New System.Windows.Forms.RadioButton()
        Me.rdo_Debut_Annee = New System.Windows.Forms.RadioButton()
        Me.rdo_Debut_Tache = New System.Windows.Forms.RadioButton()
        Me.chk_Activer_Charge_Export = New CalreVo.Controls.VSCheckBox()
        Me.lbl_erreur_import = New System.Windows.Forms.Label()
        Me.lbl_erreur_export = New System.Windows.Forms.Label()
        Me.grp_dateFin.SuspendLayout()
        Me.grp_dateDebut.SuspendLayout()
        Me.SuspendLayout()
        '
        'lin_Import
        '
        Me.lin_Import.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lin_Import.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Import.Location = New System.Drawing.Point(3, 3)
        Me.lin_Import.Name = "lin_Import"
        Me.lin_Import.Size = New System.Drawing.Size(622, 21)
        Me.lin_Import.Style = CalreVo.Controls.VSLine.VSLine_STYLE.Option_2
        Me.lin_Import.TabIndex = 4
        Me.lin_Import.TabStop = False
        Me.lin_Import.Text = "Import automatique "
        '
        'lin_Export
        '
        Me.lin_Export.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lin_Export.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lin_Export.Location = New System.Drawing.Point(3, 269)
        Me.lin_Export.Name = "lin_Export"
        Me.lin_Export.Size = New System.Drawing.Size(622, 21)
        Me.lin_Export.Style = CalreVo.Controls.VSLine.VSLine_STYLE.Option_2
        Me.lin_Export.TabIndex = 5
        Me.lin_Export.TabStop = False
        Me.lin_Export.Text = "Export automatique "
        Me.lin_Export.Visible = False
        '
        'lbl_Import
        '
        Me.lbl_Import.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Import.Location = New System.Drawing.Point(6, 27)
        Me.lbl_Import.Name = "lbl_Import"
        Me.lbl_Import.Size = New System.Drawing.Size(619, 75)
        Me.lbl_Import.TabIndex = 6
        Me.lbl_Import.Text = "Label1"
        '
        'chk_Activer_Import
        '
        Me.chk_Activer_Import.ImageList = Nothing
        Me.chk_Activer_Import.LabelText = "Activer l'import automatique"
        Me.chk_Activer_Import.Location = New System.Drawing.Point(9, 113)
        Me.chk_Activer_Import.Name = "chk_Activer_Import"
        Me.chk_Activer_Import.Size = New System.Drawing.Size(300, 20)
        Me.chk_Activer_Import.TabIndex = 7
        '
        'txt_Repertoire_Import
        '
        Me.txt_Repertoire_Import.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Repertoire_Import.Autoscaling = True
        Me.txt_Repertoire_Import.BoxWidth = 300
        Me.txt_Repertoire_Import.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Repertoire_Import.LabelText = "Répertoire d'import  :"
        Me.txt_Repertoire_Import.LbtnEnabled = False
        Me.txt_Repertoire_Import.LbtnImage = CType(resources.GetObject("txt_Repertoire_Import.LbtnImage"), System.Drawing.Image)
        Me.txt_Repertoire_Import.LbtnVisible = True
        Me.txt_Repertoire_Import.Location = New System.Drawing.Point(29, 139)
        Me.txt_Repertoire_Import.Name = "txt_Repertoire_Import"
        Me.txt_Repertoire_Import.RbtnEnabled = False
        Me.txt_Repertoire_Import.RbtnImage = CType(resources.GetObject("txt_Repertoire_Import.RbtnImage"), System.Drawing.Image)
        Me.txt_Repertoire_Import.RbtnVisible = True
        Me.txt_Repertoire_Import.ReadOnly = True
        Me.txt_Repertoire_Import.Size = New System.Drawing.Size(596, 20)
        Me.txt_Repertoire_Import.TabIndex = 15
        Me.txt_Repertoire_Import.Tag = "import"
        '
        'btn_Droits_Import
        '
        Me.btn_Droits_Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Droits_Import.Enabled = False
        Me.btn_Droits_Import.Location = New System.Drawing.Point(306, 165)
        Me.btn_Droits_Import.Name = "btn_Droits_Import"
        Me.btn_Droits_Import.Size = New System.Drawing.Size(254, 23)
        Me.btn_Droits_Import.TabIndex = 12
        Me.btn_Droits_Import.Text = "Vérifier les droits d'écriture dans ce répertoire"
        Me.btn_Droits_Import.UseVisualStyleBackColor = True
        '
        'txt_Epuration_Import
        '
        Me.txt_Epuration_Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Epuration_Import.Autoscaling = True
        Me.txt_Epuration_Import.BoxDataType = CalreVo.Controls.eUniteBoxDataType.BOX_TYPE_NUMERIC
        Me.txt_Epuration_Import.BoxLeft = 0
        Me.txt_Epuration_Import.BoxText = "0"
        Me.txt_Epuration_Import.BoxWidth = 40
        Me.txt_Epuration_Import.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Epuration_Import.LabelUnite = "jours"
        Me.txt_Epuration_Import.Location = New System.Drawing.Point(427, 244)
        Me.txt_Epuration_Import.Name = "txt_Epuration_Import"
        Me.txt_Epuration_Import.ReadOnly = True
        Me.txt_Epuration_Import.Size = New System.Drawing.Size(107, 20)
        Me.txt_Epuration_Import.TabIndex = 19
        Me.txt_Epuration_Import.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Epuration_Import.Valeur = CType(0, Long)
        Me.txt_Epuration_Import.ZeroValue = CalreVo.Controls.eTextBoxZero.EXIST_AND_NOT_ZERO
        '
        'chk_Epuration_Import
        '
        Me.chk_Epuration_Import.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk_Epuration_Import.ImageList = Nothing
        Me.chk_Epuration_Import.LabelText = "Epuration automatique des imports historisés vieux de plus de :  "
        Me.chk_Epuration_Import.Location = New System.Drawing.Point(29, 246)
        Me.chk_Epuration_Import.Name = "chk_Epuration_Import"
        Me.chk_Epuration_Import.Size = New System.Drawing.Size(392, 20)
        Me.chk_Epuration_Import.TabIndex = 17
        '
        'chk_Tache_Plus_Tot_Import
        '
        Me.chk_Tache_Plus_Tot_Import.ImageList = Nothing
        Me.chk_Tache_Plus_Tot_Import.LabelText = "En import, positionner les tâches au plus tôt à la date du jour.          "
        Me.chk_Tache_Plus_Tot_Import.Location = New System.Drawing.Point(29, 194)
        Me.chk_Tache_Plus_Tot_Import.Name = "chk_Tache_Plus_Tot_Import"
        Me.chk_Tache_Plus_Tot_Import.Size = New System.Drawing.Size(392, 20)
        Me.chk_Tache_Plus_Tot_Import.TabIndex = 16
        '
        'chk_Desactiver_Sauve_Import
        '
        Me.chk_Desactiver_Sauve_Import.ImageList = Nothing
        Me.chk_Desactiver_Sauve_Import.LabelText = "Désactiver la sauvegarde du planning après un import sans erreur.  "
        Me.chk_Desactiver_Sauve_Import.Location = New System.Drawing.Point(29, 220)
        Me.chk_Desactiver_Sauve_Import.Name = "chk_Desactiver_Sauve_Import"
        Me.chk_Desactiver_Sauve_Import.Size = New System.Drawing.Size(392, 20)
        Me.chk_Desactiver_Sauve_Import.TabIndex = 17
        '
        'lbl_Export
        '
        Me.lbl_Export.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Export.Location = New System.Drawing.Point(6, 293)
        Me.lbl_Export.Name = "lbl_Export"
        Me.lbl_Export.Size = New System.Drawing.Size(619, 36)
        Me.lbl_Export.TabIndex = 18
        Me.lbl_Export.Text = "Label1"
        Me.lbl_Export.Visible = False
        '
        'txt_Repertoire_Export
        '
        Me.txt_Repertoire_Export.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Repertoire_Export.Autoscaling = True
        Me.txt_Repertoire_Export.BoxWidth = 300
        Me.txt_Repertoire_Export.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Repertoire_Export.LabelText = "Répertoire d'export  :"
        Me.txt_Repertoire_Export.LbtnEnabled = False
        Me.txt_Repertoire_Export.LbtnImage = CType(resources.GetObject("txt_Repertoire_Export.LbtnImage"), System.Drawing.Image)
        Me.txt_Repertoire_Export.LbtnVisible = True
        Me.txt_Repertoire_Export.Location = New System.Drawing.Point(29, 362)
        Me.txt_Repertoire_Export.Name = "txt_Repertoire_Export"
        Me.txt_Repertoire_Export.RbtnEnabled = False
        Me.txt_Repertoire_Export.RbtnImage = CType(resources.GetObject("txt_Repertoire_Export.RbtnImage"), System.Drawing.Image)
        Me.txt_Repertoire_Export.RbtnVisible = True
        Me.txt_Repertoire_Export.ReadOnly = True
        Me.txt_Repertoire_Export.Size = New System.Drawing.Size(596, 20)
        Me.txt_Repertoire_Export.TabIndex = 23
        Me.txt_Repertoire_Export.Visible = False
        '
        'chk_Activer_Export
        '
        Me.chk_Activer_Export.ImageList = Nothing
        Me.chk_Activer_Export.LabelText = "Activer l'export automatique"
        Me.chk_Activer_Export.Location = New System.Drawing.Point(9, 336)
        Me.chk_Activer_Export.Name = "chk_Activer_Export"
        Me.chk_Activer_Export.Size = New System.Drawing.Size(300, 20)
        Me.chk_Activer_Export.TabIndex = 21
        Me.chk_Activer_Export.Visible = False
        '
        'btn_Droits_Export
        '
        Me.btn_Droits_Export.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Droits_Export.Enabled = False
        Me.btn_Droits_Export.Location = New System.Drawing.Point(306, 388)
        Me.btn_Droits_Export.Name = "btn_Droits_Export"
        Me.btn_Droits_Export.Size = New System.Drawing.Size(254, 23)
        Me.btn_Droits_Export.TabIndex = 25
        Me.btn_Droits_Export.Text = "Vérifier les droits d'écriture dans ce répertoire"
        Me.btn_Droits_Export.UseVisualStyleBackColor = True
        Me.btn_Droits_Export.Visible = False
        '
        'rdo_Fin_Tache
        '
        Me.rdo_Fin_Tache.Checked = True
        Me.rdo_Fin_Tache.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdo_Fin_Tache.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdo_Fin_Tache.Location = New System.Drawing.Point(8, 16)
        Me.rdo_Fin_Tache.Name = "rdo_Fin_Tache"
        Me.rdo_Fin_Tache.Size = New System.Drawing.Size(480, 24)
        Me.rdo_Fin_Tache.TabIndex = 37
        Me.rdo_Fin_Tache.TabStop = True
        Me.rdo_Fin_Tache.Text = "La date à laquelle se termine la dernière tâche"
        '
        'grp_dateFin
        '
        Me.grp_dateFin.Controls.Add(Me.txt_Jalon_Fin_Export)
        Me.grp_dateFin.Controls.Add(Me.rdo_Fin_Semaine)
        Me.grp_dateFin.Controls.Add(Me.rdo_Fin_Annee)
        Me.grp_dateFin.Controls.Add(Me.rdo_Fin_Tache)
        Me.grp_dateFin.Location = New System.Drawing.Point(49, 464)
        Me.grp_dateFin.Name = "grp_dateFin"
        Me.grp_dateFin.Size = New System.Drawing.Size(511, 13)
        Me.grp_dateFin.TabIndex = 36
        Me.grp_dateFin.TabStop = False
        Me.grp_dateFin.Text = "Date de fin à l'export de la charge"
        Me.grp_dateFin.Visible = False
        '
        'txt_Jalon_Fin_Export
        '
        Me.txt_Jalon_Fin_Export.Autoscaling = True
        Me.txt_Jalon_Fin_Export.BoxDataType = CalreVo.Controls.eUniteBoxDataType.BOX_TYPE_NUMERIC
        Me.txt_Jalon_Fin_Export.BoxLeft = 200
        Me.txt_Jalon_Fin_Export.BoxText = "0"
        Me.txt_Jalon_Fin_Export.BoxWidth = 40
        Me.txt_Jalon_Fin_Export.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Jalon_Fin_Export.LabelText = "Faire terminer l'export :"
        Me.txt_Jalon_Fin_Export.LabelUnite = "semaines après cette date."
        Me.txt_Jalon_Fin_Export.Location = New System.Drawing.Point(8, 93)
        Me.txt_Jalon_Fin_Export.MaxValue = 50
        Me.txt_Jalon_Fin_Export.Name = "txt_Jalon_Fin_Export"
        Me.txt_Jalon_Fin_Export.Size = New System.Drawing.Size(482, 20)
        Me.txt_Jalon_Fin_Export.TabIndex = 43
        Me.txt_Jalon_Fin_Export.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Jalon_Fin_Export.Valeur = CType(0, Long)
        Me.txt_Jalon_Fin_Export.ZeroValue = CalreVo.Controls.eTextBoxZero.EXIST_AND_NOT_ZERO
        '
        'rdo_Fin_Semaine
        '
        Me.rdo_Fin_Semaine.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdo_Fin_Semaine.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdo_Fin_Semaine.Location = New System.Drawing.Point(8, 64)
        Me.rdo_Fin_Semaine.Name = "rdo_Fin_Semaine"
        Me.rdo_Fin_Semaine.Size = New System.Drawing.Size(480, 24)
        Me.rdo_Fin_Semaine.TabIndex = 41
        Me.rdo_Fin_Semaine.Text = "La fin de la semaine en cours"
        '
        'rdo_Fin_Annee
        '
        Me.rdo_Fin_Annee.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdo_Fin_Annee.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdo_Fin_Annee.Location = New System.Drawing.Point(8, 40)
        Me.rdo_Fin_Annee.Name = "rdo_Fin_Annee"
        Me.rdo_Fin_Annee.Size = New System.Drawing.Size(480, 24)
        Me.rdo_Fin_Annee.TabIndex = 39
        Me.rdo_Fin_Annee.Text = "La fin de l'année en cours"
        '
        'grp_dateDebut
        '
        Me.grp_dateDebut.Controls.Add(Me.txt_Jalon_Debut_Export)
        Me.grp_dateDebut.Controls.Add(Me.rdo_Debut_Semaine)
        Me.grp_dateDebut.Controls.Add(Me.rdo_Debut_Annee)
        Me.grp_dateDebut.Controls.Add(Me.rdo_Debut_Tache)
        Me.grp_dateDebut.Location = New System.Drawing.Point(49, 443)
        Me.grp_dateDebut.Name = "grp_dateDebut"
        Me.grp_dateDebut.Size = New System.Drawing.Size(511, 13)
        Me.grp_dateDebut.TabIndex = 28
        Me.grp_dateDebut.TabStop = False
        Me.grp_dateDebut.Text = "Date de début de l'export de la charge"
        Me.grp_dateDebut.Visible = False
        '
        'txt_Jalon_Debut_Export
        '
        Me.txt_Jalon_Debut_Export.Autoscaling = True
        Me.txt_Jalon_Debut_Export.BoxDataType = CalreVo.Controls.eUniteBoxDataType.BOX_TYPE_NUMERIC
        Me.txt_Jalon_Debut_Export.BoxLeft = 200
        Me.txt_Jalon_Debut_Export.BoxText = "0"
        Me.txt_Jalon_Debut_Export.BoxWidth = 40
        Me.txt_Jalon_Debut_Export.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Jalon_Debut_Export.LabelText = "Faire débuter l'export :"
        Me.txt_Jalon_Debut_Export.LabelUnite = "semaines avant cette date."
        Me.txt_Jalon_Debut_Export.Location = New System.Drawing.Point(6, 94)
        Me.txt_Jalon_Debut_Export.MaxValue = 50
        Me.txt_Jalon_Debut_Export.Name = "txt_Jalon_Debut_Export"
        Me.txt_Jalon_Debut_Export.Size = New System.Drawing.Size(482, 20)
        Me.txt_Jalon_Debut_Export.TabIndex = 35
        Me.txt_Jalon_Debut_Export.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Jalon_Debut_Export.Valeur = CType(0, Long)
        Me.txt_Jalon_Debut_Export.ZeroValue = CalreVo.Controls.eTextBoxZero.EXIST_AND_NOT_ZERO
        '
        'rdo_Debut_Semaine
        '
        Me.rdo_Debut_Semaine.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdo_Debut_Semaine.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdo_Debut_Semaine.Location = New System.Drawing.Point(8, 64)
        Me.rdo_Debut_Semaine.Name = "rdo_Debut_Semaine"
        Me.rdo_Debut_Semaine.Size = New System.Drawing.Size(480, 24)
        Me.rdo_Debut_Semaine.TabIndex = 33
        Me.rdo_Debut_Semaine.Text = "Le début de la semaine en cours"
        '
        'rdo_Debut_Annee
        '
        Me.rdo_Debut_Annee.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdo_Debut_Annee.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdo_Debut_Annee.Location = New System.Drawing.Point(8, 40)
        Me.rdo_Debut_Annee.Name = "rdo_Debut_Annee"
        Me.rdo_Debut_Annee.Size = New System.Drawing.Size(480, 24)
        Me.rdo_Debut_Annee.TabIndex = 31
        Me.rdo_Debut_Annee.Text = "Le début de l'année en cours"
        '
        'rdo_Debut_Tache
        '
        Me.rdo_Debut_Tache.Checked = True
        Me.rdo_Debut_Tache.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdo_Debut_Tache.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdo_Debut_Tache.Location = New System.Drawing.Point(8, 16)
        Me.rdo_Debut_Tache.Name = "rdo_Debut_Tache"
        Me.rdo_Debut_Tache.Size = New System.Drawing.Size(480, 24)
        Me.rdo_Debut_Tache.TabIndex = 29
        Me.rdo_Debut_Tache.TabStop = True
        Me.rdo_Debut_Tache.Text = "La date à laquelle débute la première tâche"
        '
        'chk_Activer_Charge_Export
        '
        Me.chk_Activer_Charge_Export.ImageList = Nothing
        Me.chk_Activer_Charge_Export.LabelText = "Activer l'export de la charge journalière et hebdomadaire"
        Me.chk_Activer_Charge_Export.Location = New System.Drawing.Point(29, 417)
        Me.chk_Activer_Charge_Export.Name = "chk_Activer_Charge_Export"
        Me.chk_Activer_Charge_Export.Size = New System.Drawing.Size(417, 20)
        Me.chk_Activer_Charge_Export.TabIndex = 27
        Me.chk_Activer_Charge_Export.Visible = False
        '
        'lbl_erreur_import
        '
        Me.lbl_erreur_import.AutoSize = True
        Me.lbl_erreur_import.ForeColor = System.Drawing.Color.Red
        Me.lbl_erreur_import.Location = New System.Drawing.Point(266, 120)
        Me.lbl_erreur_import.Name = "lbl_erreur_import"
        Me.lbl_erreur_import.Size = New System.Drawing.Size(39, 13)
        Me.lbl_erreur_import.TabIndex = 37
        Me.lbl_erreur_import.Text = "Label1"
        Me.lbl_erreur_import.Visible = False
        '
        'lbl_erreur_export
        '
        Me.lbl_erreur_export.AutoSize = True
        Me.lbl_erreur_export.ForeColor = System.Drawing.Color.Red
        Me.lbl_erreur_export.Location = New System.Drawing.Point(266, 343)
        Me.lbl_erreur_export.Name = "lbl_erreur_export"
        Me.lbl_erreur_export.Size = New System.Drawing.Size(39, 13)
        Me.lbl_erreur_export.TabIndex = 38
        Me.lbl_erreur_export.Text = "Label1"
        Me.lbl_erreur_export.Visible = False
        '
        'ctlConfigImportExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.lbl_erreur_export)
        Me.Controls.Add(Me.lbl_erreur_import)
        Me.Controls.Add(Me.chk_Activer_Charge_Export)
        Me.Controls.Add(Me.grp_dateFin)
        Me.Controls.Add(Me.grp_dateDebut)
        Me.Controls.Add(Me.btn_Droits_Export)
        Me.Controls.Add(Me.chk_Activer_Export)
        Me.Controls.Add(Me.txt_Repertoire_Export)
        Me.Controls.Add(Me.lbl_Export)
        Me.Controls.Add(Me.chk_Desactiver_Sauve_Import)
        Me.Controls.Add(Me.chk_Tache_Plus_Tot_Import)
        Me.Controls.Add(Me.txt_Epuration_Import)
        Me.Controls.Add(Me.chk_Epuration_Import)
        Me.Controls.Add(Me.btn_Droits_Import)
        Me.Controls.Add(Me.txt_Repertoire_Import)
        Me.Controls.Add(Me.chk_Activer_Import)
        Me.Controls.Add(Me.lbl_Import)
        Me.Controls.Add(Me.lin_Export)
        Me.Controls.Add(Me.lin_Import)
        Me.MinimumSize = New System.Drawing.Size(640, 350)
        Me.Name = "ctlConfigImportExport"
        Me.Size = New System.Drawing.Size(640, 350)
        Me.grp_dateFin.ResumeLayout(False)
        Me.grp_dateDebut.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lin_Import As CalreVo.Controls.VSLine
    Friend WithEvents lin_Export As CalreVo.Controls.VSLine
    Friend WithEvents lbl_Import As System.Windows.Forms.Label
    Friend WithEvents chk_Activer_Import As CalreVo.Controls.VSCheckBox
    Friend WithEvents txt_Repertoire_Import As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_Droits_Import As System.Windows.Forms.Button
    Friend WithEvents txt_Epuration_Import As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents chk_Epuration_Import As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Tache_Plus_Tot_Import As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Desactiver_Sauve_Import As CalreVo.Controls.VSCheckBox
    Friend WithEvents lbl_Export As System.Windows.Forms.Label
    Friend WithEvents txt_Repertoire_Export As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_Activer_Export As CalreVo.Controls.VSCheckBox
    Friend WithEvents btn_Droits_Export As System.Windows.Forms.Button
    Friend WithEvents rdo_Fin_Tache As System.Windows.Forms.RadioButton
    Friend WithEvents grp_dateFin As System.Windows.Forms.GroupBox
    Friend WithEvents rdo_Fin_Semaine As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Fin_Annee As System.Windows.Forms.RadioButton
    Friend WithEvents grp_dateDebut As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Jalon_Debut_Export As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents rdo_Debut_Semaine As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Debut_Annee As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Debut_Tache As System.Windows.Forms.RadioButton
    Friend WithEvents chk_Activer_Charge_Export As CalreVo.Controls.VSCheckBox
    Friend WithEvents txt_Jalon_Fin_Export As CalreVo.Controls.VSUniteTextBox
    Friend WithEvents lbl_erreur_import As System.Windows.Forms.Label
    Friend WithEvents lbl_erreur_export As System.Windows.Forms.Label

End Class
