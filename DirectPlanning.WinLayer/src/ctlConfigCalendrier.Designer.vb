<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlConfigCalendrier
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

    Friend WithEvents pnl_Haut As System.Windows.Forms.Panel
    Friend WithEvents ln_Factions As CalreVo.Controls.VSLine
    Friend WithEvents chk_Active_Faction As CalreVo.Controls.VSCheckBox
    Friend WithEvents pnl_Factions As System.Windows.Forms.Panel
    Friend WithEvents dte_Fin_Pause_Apres_Midi As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Pause_Apres_Midi As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Faction_Apres_Midi As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Faction_Apres_Midi As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Pause_Matin As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Pause_Matin As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Faction_Matin As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Faction_Matin As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Pause_Nuit As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Pause_Nuit As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Faction_Nuit As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Faction_Nuit As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dte_Fin_Pause_Jour As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Pause_Jour As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Faction_Jour As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Faction_Jour As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents txt_Variation As CalreVo.Controls.VSUniteTextBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnl_Haut = New System.Windows.Forms.Panel
        Me.ln_Factions = New CalreVo.Controls.VSLine
        Me.chk_Active_Faction = New CalreVo.Controls.VSCheckBox
        Me.pnl_Factions = New System.Windows.Forms.Panel
        Me.dte_Fin_Pause_Apres_Midi = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Pause_Apres_Midi = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Faction_Apres_Midi = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Faction_Apres_Midi = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Pause_Matin = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Pause_Matin = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Faction_Matin = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Faction_Matin = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Pause_Nuit = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Pause_Nuit = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Faction_Nuit = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Faction_Nuit = New CalreVo.Controls.VSDateTimeBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.dte_Fin_Pause_Jour = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Pause_Jour = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Faction_Jour = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Faction_Jour = New CalreVo.Controls.VSDateTimeBox
        Me.txt_Variation = New CalreVo.Controls.VSUniteTextBox
        Me.pnl_Haut.SuspendLayout()
        Me.pnl_Factions.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Haut
        '
        Me.pnl_Haut.AutoSize = True
        Me.pnl_Haut.Controls.Add(Me.Panel1)
        Me.pnl_Haut.Controls.Add(Me.pnl_Factions)
        Me.pnl_Haut.Controls.Add(Me.ln_Factions)
        Me.pnl_Haut.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Haut.Location = New System.Drawing.Point(0, 20)
        Me.pnl_Haut.Name = "pnl_Haut"
        Me.pnl_Haut.Size = New System.Drawing.Size(640, 164)
        Me.pnl_Haut.TabIndex = 32
        '
        'ln_Factions
        '
        Me.ln_Factions.Dock = System.Windows.Forms.DockStyle.Top
        Me.ln_Factions.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.ln_Factions.Location = New System.Drawing.Point(0, 0)
        Me.ln_Factions.Name = "ln_Factions"
        Me.ln_Factions.Size = New System.Drawing.Size(640, 26)
        Me.ln_Factions.Style = CalreVo.Controls.VSLine.VSLine_STYLE.VSLine_STYLE_IMPORTANT
        Me.ln_Factions.TabIndex = 4
        Me.ln_Factions.TabStop = False
        Me.ln_Factions.Text = "Horaires par défaut des factions"
        '
        'chk_Active_Faction
        '
        Me.chk_Active_Faction.Dock = System.Windows.Forms.DockStyle.Top
        Me.chk_Active_Faction.ImageList = Nothing
        Me.chk_Active_Faction.LabelText = "Activer la gestion des factions"
        Me.chk_Active_Faction.Location = New System.Drawing.Point(0, 0)
        Me.chk_Active_Faction.Name = "chk_Active_Faction"
        Me.chk_Active_Faction.Size = New System.Drawing.Size(640, 20)
        Me.chk_Active_Faction.TabIndex = 33
        '
        'pnl_Factions
        '
        Me.pnl_Factions.Controls.Add(Me.txt_Variation)
        Me.pnl_Factions.Controls.Add(Me.dte_Fin_Pause_Apres_Midi)
        Me.pnl_Factions.Controls.Add(Me.dte_Debut_Pause_Apres_Midi)
        Me.pnl_Factions.Controls.Add(Me.dte_Fin_Faction_Apres_Midi)
        Me.pnl_Factions.Controls.Add(Me.dte_Debut_Faction_Apres_Midi)
        Me.pnl_Factions.Controls.Add(Me.dte_Fin_Pause_Matin)
        Me.pnl_Factions.Controls.Add(Me.dte_Debut_Pause_Matin)
        Me.pnl_Factions.Controls.Add(Me.dte_Fin_Faction_Matin)
        Me.pnl_Factions.Controls.Add(Me.dte_Debut_Faction_Matin)
        Me.pnl_Factions.Controls.Add(Me.dte_Fin_Pause_Nuit)
        Me.pnl_Factions.Controls.Add(Me.dte_Debut_Pause_Nuit)
        Me.pnl_Factions.Controls.Add(Me.dte_Fin_Faction_Nuit)
        Me.pnl_Factions.Controls.Add(Me.dte_Debut_Faction_Nuit)
        Me.pnl_Factions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Factions.Location = New System.Drawing.Point(0, 26)
        Me.pnl_Factions.Name = "pnl_Factions"
        Me.pnl_Factions.Size = New System.Drawing.Size(640, 105)
        Me.pnl_Factions.TabIndex = 23
        '
        'dte_Fin_Pause_Apres_Midi
        '
        Me.dte_Fin_Pause_Apres_Midi.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Fin_Pause_Apres_Midi.Creneau = 30
        Me.dte_Fin_Pause_Apres_Midi.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Pause_Apres_Midi.LabelText = "à"
        Me.dte_Fin_Pause_Apres_Midi.Location = New System.Drawing.Point(521, 56)
        Me.dte_Fin_Pause_Apres_Midi.Name = "dte_Fin_Pause_Apres_Midi"
        Me.dte_Fin_Pause_Apres_Midi.Size = New System.Drawing.Size(81, 20)
        Me.dte_Fin_Pause_Apres_Midi.TabIndex = 32
        Me.dte_Fin_Pause_Apres_Midi.TimeBtnVisible = True
        '
        'dte_Debut_Pause_Apres_Midi
        '
        Me.dte_Debut_Pause_Apres_Midi.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Debut_Pause_Apres_Midi.Creneau = 30
        Me.dte_Debut_Pause_Apres_Midi.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Pause_Apres_Midi.LabelText = "Pause de "
        Me.dte_Debut_Pause_Apres_Midi.Location = New System.Drawing.Point(377, 55)
        Me.dte_Debut_Pause_Apres_Midi.Name = "dte_Debut_Pause_Apres_Midi"
        Me.dte_Debut_Pause_Apres_Midi.Size = New System.Drawing.Size(138, 20)
        Me.dte_Debut_Pause_Apres_Midi.TabIndex = 31
        Me.dte_Debut_Pause_Apres_Midi.TimeBtnVisible = True
        '
        'dte_Fin_Faction_Apres_Midi
        '
        Me.dte_Fin_Faction_Apres_Midi.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Fin_Faction_Apres_Midi.Creneau = 30
        Me.dte_Fin_Faction_Apres_Midi.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Faction_Apres_Midi.LabelText = "à"
        Me.dte_Fin_Faction_Apres_Midi.Location = New System.Drawing.Point(273, 56)
        Me.dte_Fin_Faction_Apres_Midi.Name = "dte_Fin_Faction_Apres_Midi"
        Me.dte_Fin_Faction_Apres_Midi.ReadOnly = True
        Me.dte_Fin_Faction_Apres_Midi.Size = New System.Drawing.Size(81, 20)
        Me.dte_Fin_Faction_Apres_Midi.TabIndex = 30
        Me.dte_Fin_Faction_Apres_Midi.TimeBtnVisible = True
        '
        'dte_Debut_Faction_Apres_Midi
        '
        Me.dte_Debut_Faction_Apres_Midi.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Debut_Faction_Apres_Midi.Creneau = 30
        Me.dte_Debut_Faction_Apres_Midi.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Faction_Apres_Midi.LabelText = "Faction Après midi"
        Me.dte_Debut_Faction_Apres_Midi.Location = New System.Drawing.Point(3, 56)
        Me.dte_Debut_Faction_Apres_Midi.Name = "dte_Debut_Faction_Apres_Midi"
        Me.dte_Debut_Faction_Apres_Midi.Size = New System.Drawing.Size(264, 20)
        Me.dte_Debut_Faction_Apres_Midi.TabIndex = 29
        Me.dte_Debut_Faction_Apres_Midi.TimeBtnVisible = True
        '
        'dte_Fin_Pause_Matin
        '
        Me.dte_Fin_Pause_Matin.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Fin_Pause_Matin.Creneau = 30
        Me.dte_Fin_Pause_Matin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Pause_Matin.LabelText = "à"
        Me.dte_Fin_Pause_Matin.Location = New System.Drawing.Point(521, 30)
        Me.dte_Fin_Pause_Matin.Name = "dte_Fin_Pause_Matin"
        Me.dte_Fin_Pause_Matin.Size = New System.Drawing.Size(81, 20)
        Me.dte_Fin_Pause_Matin.TabIndex = 28
        Me.dte_Fin_Pause_Matin.TimeBtnVisible = True
        '
        'dte_Debut_Pause_Matin
        '
        Me.dte_Debut_Pause_Matin.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Debut_Pause_Matin.Creneau = 30
        Me.dte_Debut_Pause_Matin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Pause_Matin.LabelText = "Pause de "
        Me.dte_Debut_Pause_Matin.Location = New System.Drawing.Point(377, 29)
        Me.dte_Debut_Pause_Matin.Name = "dte_Debut_Pause_Matin"
        Me.dte_Debut_Pause_Matin.Size = New System.Drawing.Size(138, 20)
        Me.dte_Debut_Pause_Matin.TabIndex = 27
        Me.dte_Debut_Pause_Matin.TimeBtnVisible = True
        '
        'dte_Fin_Faction_Matin
        '
        Me.dte_Fin_Faction_Matin.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Fin_Faction_Matin.Creneau = 30
        Me.dte_Fin_Faction_Matin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Faction_Matin.LabelText = "à"
        Me.dte_Fin_Faction_Matin.Location = New System.Drawing.Point(273, 30)
        Me.dte_Fin_Faction_Matin.Name = "dte_Fin_Faction_Matin"
        Me.dte_Fin_Faction_Matin.ReadOnly = True
        Me.dte_Fin_Faction_Matin.Size = New System.Drawing.Size(81, 20)
        Me.dte_Fin_Faction_Matin.TabIndex = 26
        Me.dte_Fin_Faction_Matin.TimeBtnVisible = True
        '
        'dte_Debut_Faction_Matin
        '
        Me.dte_Debut_Faction_Matin.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Debut_Faction_Matin.Creneau = 30
        Me.dte_Debut_Faction_Matin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Faction_Matin.LabelText = "Faction Matin"
        Me.dte_Debut_Faction_Matin.Location = New System.Drawing.Point(3, 30)
        Me.dte_Debut_Faction_Matin.Name = "dte_Debut_Faction_Matin"
        Me.dte_Debut_Faction_Matin.Size = New System.Drawing.Size(264, 20)
        Me.dte_Debut_Faction_Matin.TabIndex = 25
        Me.dte_Debut_Faction_Matin.TimeBtnVisible = True
        '
        'dte_Fin_Pause_Nuit
        '
        Me.dte_Fin_Pause_Nuit.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Fin_Pause_Nuit.Creneau = 30
        Me.dte_Fin_Pause_Nuit.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Pause_Nuit.LabelText = "à"
        Me.dte_Fin_Pause_Nuit.Location = New System.Drawing.Point(521, 3)
        Me.dte_Fin_Pause_Nuit.Name = "dte_Fin_Pause_Nuit"
        Me.dte_Fin_Pause_Nuit.Size = New System.Drawing.Size(81, 20)
        Me.dte_Fin_Pause_Nuit.TabIndex = 24
        Me.dte_Fin_Pause_Nuit.TimeBtnVisible = True
        '
        'dte_Debut_Pause_Nuit
        '
        Me.dte_Debut_Pause_Nuit.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Debut_Pause_Nuit.Creneau = 30
        Me.dte_Debut_Pause_Nuit.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Pause_Nuit.LabelText = "Pause de "
        Me.dte_Debut_Pause_Nuit.Location = New System.Drawing.Point(377, 2)
        Me.dte_Debut_Pause_Nuit.Name = "dte_Debut_Pause_Nuit"
        Me.dte_Debut_Pause_Nuit.Size = New System.Drawing.Size(138, 20)
        Me.dte_Debut_Pause_Nuit.TabIndex = 23
        Me.dte_Debut_Pause_Nuit.TimeBtnVisible = True
        '
        'dte_Fin_Faction_Nuit
        '
        Me.dte_Fin_Faction_Nuit.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Fin_Faction_Nuit.Creneau = 30
        Me.dte_Fin_Faction_Nuit.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Faction_Nuit.LabelText = "à"
        Me.dte_Fin_Faction_Nuit.Location = New System.Drawing.Point(273, 3)
        Me.dte_Fin_Faction_Nuit.Name = "dte_Fin_Faction_Nuit"
        Me.dte_Fin_Faction_Nuit.ReadOnly = True
        Me.dte_Fin_Faction_Nuit.Size = New System.Drawing.Size(81, 20)
        Me.dte_Fin_Faction_Nuit.TabIndex = 22
        Me.dte_Fin_Faction_Nuit.TimeBtnVisible = True
        '
        'dte_Debut_Faction_Nuit
        '
        Me.dte_Debut_Faction_Nuit.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Debut_Faction_Nuit.Creneau = 30
        Me.dte_Debut_Faction_Nuit.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Faction_Nuit.LabelText = "Faction Nuit"
        Me.dte_Debut_Faction_Nuit.Location = New System.Drawing.Point(3, 3)
        Me.dte_Debut_Faction_Nuit.Name = "dte_Debut_Faction_Nuit"
        Me.dte_Debut_Faction_Nuit.Size = New System.Drawing.Size(264, 20)
        Me.dte_Debut_Faction_Nuit.TabIndex = 21
        Me.dte_Debut_Faction_Nuit.TimeBtnVisible = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.dte_Fin_Pause_Jour)
        Me.Panel1.Controls.Add(Me.dte_Debut_Pause_Jour)
        Me.Panel1.Controls.Add(Me.dte_Fin_Faction_Jour)
        Me.Panel1.Controls.Add(Me.dte_Debut_Faction_Jour)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 131)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(640, 33)
        Me.Panel1.TabIndex = 27
        '
        'dte_Fin_Pause_Jour
        '
        Me.dte_Fin_Pause_Jour.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Fin_Pause_Jour.Creneau = 30
        Me.dte_Fin_Pause_Jour.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Pause_Jour.LabelText = "à"
        Me.dte_Fin_Pause_Jour.Location = New System.Drawing.Point(518, 3)
        Me.dte_Fin_Pause_Jour.Name = "dte_Fin_Pause_Jour"
        Me.dte_Fin_Pause_Jour.Size = New System.Drawing.Size(81, 20)
        Me.dte_Fin_Pause_Jour.TabIndex = 34
        Me.dte_Fin_Pause_Jour.TimeBtnVisible = True
        '
        'dte_Debut_Pause_Jour
        '
        Me.dte_Debut_Pause_Jour.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Debut_Pause_Jour.Creneau = 30
        Me.dte_Debut_Pause_Jour.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Pause_Jour.LabelText = "Pause de "
        Me.dte_Debut_Pause_Jour.Location = New System.Drawing.Point(374, 3)
        Me.dte_Debut_Pause_Jour.Name = "dte_Debut_Pause_Jour"
        Me.dte_Debut_Pause_Jour.Size = New System.Drawing.Size(138, 20)
        Me.dte_Debut_Pause_Jour.TabIndex = 33
        Me.dte_Debut_Pause_Jour.TimeBtnVisible = True
        '
        'dte_Fin_Faction_Jour
        '
        Me.dte_Fin_Faction_Jour.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Fin_Faction_Jour.Creneau = 30
        Me.dte_Fin_Faction_Jour.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Faction_Jour.LabelText = "à"
        Me.dte_Fin_Faction_Jour.Location = New System.Drawing.Point(270, 3)
        Me.dte_Fin_Faction_Jour.Name = "dte_Fin_Faction_Jour"
        Me.dte_Fin_Faction_Jour.ReadOnly = True
        Me.dte_Fin_Faction_Jour.Size = New System.Drawing.Size(81, 20)
        Me.dte_Fin_Faction_Jour.TabIndex = 32
        Me.dte_Fin_Faction_Jour.TimeBtnVisible = True
        '
        'dte_Debut_Faction_Jour
        '
        Me.dte_Debut_Faction_Jour.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.HourMinute
        Me.dte_Debut_Faction_Jour.Creneau = 30
        Me.dte_Debut_Faction_Jour.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Faction_Jour.LabelText = "Faction Jour"
        Me.dte_Debut_Faction_Jour.Location = New System.Drawing.Point(1, 3)
        Me.dte_Debut_Faction_Jour.Name = "dte_Debut_Faction_Jour"
        Me.dte_Debut_Faction_Jour.Size = New System.Drawing.Size(264, 20)
        Me.dte_Debut_Faction_Jour.TabIndex = 31
        Me.dte_Debut_Faction_Jour.TimeBtnVisible = True
        '
        'txt_Variation
        '
        Me.txt_Variation.Autoscaling = True
        Me.txt_Variation.BoxDataType = CalreVo.Controls.eUniteBoxDataType.eInteger
        Me.txt_Variation.BoxLeft = CType(350, Short)
        Me.txt_Variation.BoxText = "0"
        Me.txt_Variation.BoxWidth = CType(30, Short)
        Me.txt_Variation.DecimalDigits = 0
        Me.txt_Variation.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Variation.LabelText = "Les horaires de début ou de fin de faction peuvent varier de +/-"
        Me.txt_Variation.LabelUnite = "h par rapport aux valeurs par défaut."
        Me.txt_Variation.Location = New System.Drawing.Point(3, 81)
        Me.txt_Variation.MaxValue = 6
        Me.txt_Variation.Name = "txt_Variation"
        Me.txt_Variation.Size = New System.Drawing.Size(633, 20)
        Me.txt_Variation.TabIndex = 33
        Me.txt_Variation.Valeur = CType(0, Long)
        '
        'ctlConfigCalendrier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.pnl_Haut)
        Me.Controls.Add(Me.chk_Active_Faction)
        Me.MinimumSize = New System.Drawing.Size(640, 300)
        Me.Name = "ctlConfigCalendrier"
        Me.Size = New System.Drawing.Size(640, 367)
        Me.pnl_Haut.ResumeLayout(False)
        Me.pnl_Factions.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
