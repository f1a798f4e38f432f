<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEpurerPlanning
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEpurerPlanning))
        Me.pnl_Bas = New System.Windows.Forms.Panel
        Me.lbl_Etat = New System.Windows.Forms.Label
        Me.btn_Epuration = New System.Windows.Forms.Button
        Me.btn_Fermer = New System.Windows.Forms.Button
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.grp_Selection = New System.Windows.Forms.GroupBox
        Me.chk_Entite_10 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_9 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_8 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_7 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_6 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_5 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_4 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_3 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_2 = New CalreVo.Controls.VSCheckBox
        Me.chk_Entite_1 = New CalreVo.Controls.VSCheckBox
        Me.chk_Calendriers = New CalreVo.Controls.VSCheckBox
        Me.chk_Taches = New CalreVo.Controls.VSCheckBox
        Me.dte_Taches = New CalreVo.Controls.VSDateTimeBox
        Me.grp_Entites = New System.Windows.Forms.GroupBox
        Me.lbl_Nb_Entite_10 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_9 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_8 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_7 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_6 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_5 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_4 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_3 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_2 = New System.Windows.Forms.Label
        Me.lbl_Nb_Entite_1 = New System.Windows.Forms.Label
        Me.lbl_Nb_Calendrier = New System.Windows.Forms.Label
        Me.lbl_Nb_Taches = New System.Windows.Forms.Label
        Me.lbl_Entite_10 = New System.Windows.Forms.Label
        Me.lbl_Entite_9 = New System.Windows.Forms.Label
        Me.lbl_Entite_8 = New System.Windows.Forms.Label
        Me.lbl_Entite_7 = New System.Windows.Forms.Label
        Me.lbl_Entite_6 = New System.Windows.Forms.Label
        Me.lbl_Entite_5 = New System.Windows.Forms.Label
        Me.lbl_Entite_4 = New System.Windows.Forms.Label
        Me.lbl_Entite_3 = New System.Windows.Forms.Label
        Me.lbl_Entite_2 = New System.Windows.Forms.Label
        Me.lbl_Entite_1 = New System.Windows.Forms.Label
        Me.lbl_Calendrier = New System.Windows.Forms.Label
        Me.lbl_Taches = New System.Windows.Forms.Label
        Me.pnl_Bas.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grp_Selection.SuspendLayout()
        Me.grp_Entites.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Bas
        '
        Me.pnl_Bas.Controls.Add(Me.lbl_Etat)
        Me.pnl_Bas.Controls.Add(Me.btn_Epuration)
        Me.pnl_Bas.Controls.Add(Me.btn_Fermer)
        Me.pnl_Bas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Bas.Location = New System.Drawing.Point(0, 339)
        Me.pnl_Bas.Name = "pnl_Bas"
        Me.pnl_Bas.Size = New System.Drawing.Size(826, 44)
        Me.pnl_Bas.TabIndex = 0
        '
        'lbl_Etat
        '
        Me.lbl_Etat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Etat.ForeColor = System.Drawing.Color.Blue
        Me.lbl_Etat.Location = New System.Drawing.Point(6, 9)
        Me.lbl_Etat.Name = "lbl_Etat"
        Me.lbl_Etat.Size = New System.Drawing.Size(401, 23)
        Me.lbl_Etat.TabIndex = 2
        Me.lbl_Etat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_Epuration
        '
        Me.btn_Epuration.Location = New System.Drawing.Point(545, 9)
        Me.btn_Epuration.Name = "btn_Epuration"
        Me.btn_Epuration.Size = New System.Drawing.Size(188, 23)
        Me.btn_Epuration.TabIndex = 1
        Me.btn_Epuration.Text = "Lancer l'épuration"
        Me.btn_Epuration.UseVisualStyleBackColor = True
        '
        'btn_Fermer
        '
        Me.btn_Fermer.Location = New System.Drawing.Point(739, 9)
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.btn_Fermer.Size = New System.Drawing.Size(75, 23)
        Me.btn_Fermer.TabIndex = 0
        Me.btn_Fermer.Text = "Fermer"
        Me.btn_Fermer.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.grp_Selection, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.grp_Entites, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(826, 339)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'grp_Selection
        '
        Me.grp_Selection.Controls.Add(Me.chk_Calendriers)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_10)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_9)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_8)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_7)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_6)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_5)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_4)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_3)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_2)
        Me.grp_Selection.Controls.Add(Me.chk_Entite_1)
        Me.grp_Selection.Controls.Add(Me.chk_Taches)
        Me.grp_Selection.Controls.Add(Me.dte_Taches)
        Me.grp_Selection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Selection.Location = New System.Drawing.Point(3, 3)
        Me.grp_Selection.Name = "grp_Selection"
        Me.grp_Selection.Size = New System.Drawing.Size(407, 333)
        Me.grp_Selection.TabIndex = 0
        Me.grp_Selection.TabStop = False
        Me.grp_Selection.Text = "GroupBox1"
        '
        'chk_Entite_10
        '
        Me.chk_Entite_10.ImageList = Nothing
        Me.chk_Entite_10.Location = New System.Drawing.Point(6, 305)
        Me.chk_Entite_10.Name = "chk_Entite_10"
        Me.chk_Entite_10.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_10.TabIndex = 12
        '
        'chk_Entite_9
        '
        Me.chk_Entite_9.ImageList = Nothing
        Me.chk_Entite_9.Location = New System.Drawing.Point(6, 281)
        Me.chk_Entite_9.Name = "chk_Entite_9"
        Me.chk_Entite_9.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_9.TabIndex = 11
        '
        'chk_Entite_8
        '
        Me.chk_Entite_8.ImageList = Nothing
        Me.chk_Entite_8.Location = New System.Drawing.Point(6, 255)
        Me.chk_Entite_8.Name = "chk_Entite_8"
        Me.chk_Entite_8.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_8.TabIndex = 10
        '
        'chk_Entite_7
        '
        Me.chk_Entite_7.ImageList = Nothing
        Me.chk_Entite_7.Location = New System.Drawing.Point(6, 229)
        Me.chk_Entite_7.Name = "chk_Entite_7"
        Me.chk_Entite_7.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_7.TabIndex = 9
        '
        'chk_Entite_6
        '
        Me.chk_Entite_6.ImageList = Nothing
        Me.chk_Entite_6.Location = New System.Drawing.Point(6, 203)
        Me.chk_Entite_6.Name = "chk_Entite_6"
        Me.chk_Entite_6.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_6.TabIndex = 8
        '
        'chk_Entite_5
        '
        Me.chk_Entite_5.ImageList = Nothing
        Me.chk_Entite_5.Location = New System.Drawing.Point(6, 177)
        Me.chk_Entite_5.Name = "chk_Entite_5"
        Me.chk_Entite_5.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_5.TabIndex = 7
        '
        'chk_Entite_4
        '
        Me.chk_Entite_4.ImageList = Nothing
        Me.chk_Entite_4.Location = New System.Drawing.Point(6, 151)
        Me.chk_Entite_4.Name = "chk_Entite_4"
        Me.chk_Entite_4.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_4.TabIndex = 6
        '
        'chk_Entite_3
        '
        Me.chk_Entite_3.ImageList = Nothing
        Me.chk_Entite_3.Location = New System.Drawing.Point(6, 125)
        Me.chk_Entite_3.Name = "chk_Entite_3"
        Me.chk_Entite_3.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_3.TabIndex = 5
        '
        'chk_Entite_2
        '
        Me.chk_Entite_2.ImageList = Nothing
        Me.chk_Entite_2.Location = New System.Drawing.Point(6, 99)
        Me.chk_Entite_2.Name = "chk_Entite_2"
        Me.chk_Entite_2.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_2.TabIndex = 4
        '
        'chk_Entite_1
        '
        Me.chk_Entite_1.ImageList = Nothing
        Me.chk_Entite_1.Location = New System.Drawing.Point(6, 73)
        Me.chk_Entite_1.Name = "chk_Entite_1"
        Me.chk_Entite_1.Size = New System.Drawing.Size(371, 20)
        Me.chk_Entite_1.TabIndex = 3
        '
        'chk_Calendriers
        '
        Me.chk_Calendriers.ImageList = Nothing
        Me.chk_Calendriers.Location = New System.Drawing.Point(6, 47)
        Me.chk_Calendriers.Name = "chk_Calendriers"
        Me.chk_Calendriers.Size = New System.Drawing.Size(371, 20)
        Me.chk_Calendriers.TabIndex = 2
        '
        'chk_Taches
        '
        Me.chk_Taches.ImageList = Nothing
        Me.chk_Taches.Location = New System.Drawing.Point(6, 16)
        Me.chk_Taches.Name = "chk_Taches"
        Me.chk_Taches.Size = New System.Drawing.Size(267, 24)
        Me.chk_Taches.TabIndex = 1
        '
        'dte_Taches
        '
        Me.dte_Taches.BoxWidth = 64
        Me.dte_Taches.Creneau = CType(30, Short)
        Me.dte_Taches.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Taches.Location = New System.Drawing.Point(281, 20)
        Me.dte_Taches.Name = "dte_Taches"
        Me.dte_Taches.Size = New System.Drawing.Size(96, 20)
        Me.dte_Taches.TabIndex = 0
        Me.dte_Taches.TimeBtnVisible = True
        '
        'grp_Entites
        '
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_10)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_9)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_8)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_7)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_6)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_5)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_4)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_3)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_2)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Entite_1)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Calendrier)
        Me.grp_Entites.Controls.Add(Me.lbl_Nb_Taches)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_10)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_9)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_8)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_7)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_6)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_5)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_4)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_3)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_2)
        Me.grp_Entites.Controls.Add(Me.lbl_Entite_1)
        Me.grp_Entites.Controls.Add(Me.lbl_Calendrier)
        Me.grp_Entites.Controls.Add(Me.lbl_Taches)
        Me.grp_Entites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Entites.Location = New System.Drawing.Point(416, 3)
        Me.grp_Entites.Name = "grp_Entites"
        Me.grp_Entites.Size = New System.Drawing.Size(407, 333)
        Me.grp_Entites.TabIndex = 1
        Me.grp_Entites.TabStop = False
        Me.grp_Entites.Text = "GroupBox2"
        '
        'lbl_Nb_Entite_10
        '
        Me.lbl_Nb_Entite_10.AutoSize = True
        Me.lbl_Nb_Entite_10.Location = New System.Drawing.Point(348, 311)
        Me.lbl_Nb_Entite_10.Name = "lbl_Nb_Entite_10"
        Me.lbl_Nb_Entite_10.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_10.TabIndex = 23
        Me.lbl_Nb_Entite_10.Visible = False
        '
        'lbl_Nb_Entite_9
        '
        Me.lbl_Nb_Entite_9.AutoSize = True
        Me.lbl_Nb_Entite_9.Location = New System.Drawing.Point(348, 287)
        Me.lbl_Nb_Entite_9.Name = "lbl_Nb_Entite_9"
        Me.lbl_Nb_Entite_9.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_9.TabIndex = 22
        Me.lbl_Nb_Entite_9.Visible = False
        '
        'lbl_Nb_Entite_8
        '
        Me.lbl_Nb_Entite_8.AutoSize = True
        Me.lbl_Nb_Entite_8.Location = New System.Drawing.Point(348, 261)
        Me.lbl_Nb_Entite_8.Name = "lbl_Nb_Entite_8"
        Me.lbl_Nb_Entite_8.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_8.TabIndex = 21
        Me.lbl_Nb_Entite_8.Visible = False
        '
        'lbl_Nb_Entite_7
        '
        Me.lbl_Nb_Entite_7.AutoSize = True
        Me.lbl_Nb_Entite_7.Location = New System.Drawing.Point(348, 235)
        Me.lbl_Nb_Entite_7.Name = "lbl_Nb_Entite_7"
        Me.lbl_Nb_Entite_7.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_7.TabIndex = 20
        Me.lbl_Nb_Entite_7.Visible = False
        '
        'lbl_Nb_Entite_6
        '
        Me.lbl_Nb_Entite_6.AutoSize = True
        Me.lbl_Nb_Entite_6.Location = New System.Drawing.Point(348, 209)
        Me.lbl_Nb_Entite_6.Name = "lbl_Nb_Entite_6"
        Me.lbl_Nb_Entite_6.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_6.TabIndex = 19
        Me.lbl_Nb_Entite_6.Visible = False
        '
        'lbl_Nb_Entite_5
        '
        Me.lbl_Nb_Entite_5.AutoSize = True
        Me.lbl_Nb_Entite_5.Location = New System.Drawing.Point(348, 183)
        Me.lbl_Nb_Entite_5.Name = "lbl_Nb_Entite_5"
        Me.lbl_Nb_Entite_5.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_5.TabIndex = 18
        Me.lbl_Nb_Entite_5.Visible = False
        '
        'lbl_Nb_Entite_4
        '
        Me.lbl_Nb_Entite_4.AutoSize = True
        Me.lbl_Nb_Entite_4.Location = New System.Drawing.Point(348, 157)
        Me.lbl_Nb_Entite_4.Name = "lbl_Nb_Entite_4"
        Me.lbl_Nb_Entite_4.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_4.TabIndex = 17
        Me.lbl_Nb_Entite_4.Visible = False
        '
        'lbl_Nb_Entite_3
        '
        Me.lbl_Nb_Entite_3.AutoSize = True
        Me.lbl_Nb_Entite_3.Location = New System.Drawing.Point(348, 131)
        Me.lbl_Nb_Entite_3.Name = "lbl_Nb_Entite_3"
        Me.lbl_Nb_Entite_3.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_3.TabIndex = 16
        Me.lbl_Nb_Entite_3.Visible = False
        '
        'lbl_Nb_Entite_2
        '
        Me.lbl_Nb_Entite_2.AutoSize = True
        Me.lbl_Nb_Entite_2.Location = New System.Drawing.Point(348, 105)
        Me.lbl_Nb_Entite_2.Name = "lbl_Nb_Entite_2"
        Me.lbl_Nb_Entite_2.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_2.TabIndex = 15
        Me.lbl_Nb_Entite_2.Visible = False
        '
        'lbl_Nb_Entite_1
        '
        Me.lbl_Nb_Entite_1.AutoSize = True
        Me.lbl_Nb_Entite_1.Location = New System.Drawing.Point(348, 79)
        Me.lbl_Nb_Entite_1.Name = "lbl_Nb_Entite_1"
        Me.lbl_Nb_Entite_1.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Entite_1.TabIndex = 14
        Me.lbl_Nb_Entite_1.Visible = False
        '
        'lbl_Nb_Calendrier
        '
        Me.lbl_Nb_Calendrier.AutoSize = True
        Me.lbl_Nb_Calendrier.Location = New System.Drawing.Point(348, 52)
        Me.lbl_Nb_Calendrier.Name = "lbl_Nb_Calendrier"
        Me.lbl_Nb_Calendrier.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Calendrier.TabIndex = 13
        Me.lbl_Nb_Calendrier.Visible = False
        '
        'lbl_Nb_Taches
        '
        Me.lbl_Nb_Taches.AutoSize = True
        Me.lbl_Nb_Taches.Location = New System.Drawing.Point(348, 27)
        Me.lbl_Nb_Taches.Name = "lbl_Nb_Taches"
        Me.lbl_Nb_Taches.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Nb_Taches.TabIndex = 12
        Me.lbl_Nb_Taches.Visible = False
        '
        'lbl_Entite_10
        '
        Me.lbl_Entite_10.AutoSize = True
        Me.lbl_Entite_10.Location = New System.Drawing.Point(6, 311)
        Me.lbl_Entite_10.Name = "lbl_Entite_10"
        Me.lbl_Entite_10.Size = New System.Drawing.Size(45, 13)
        Me.lbl_Entite_10.TabIndex = 11
        Me.lbl_Entite_10.Text = "Label12"
        '
        'lbl_Entite_9
        '
        Me.lbl_Entite_9.AutoSize = True
        Me.lbl_Entite_9.Location = New System.Drawing.Point(6, 287)
        Me.lbl_Entite_9.Name = "lbl_Entite_9"
        Me.lbl_Entite_9.Size = New System.Drawing.Size(45, 13)
        Me.lbl_Entite_9.TabIndex = 10
        Me.lbl_Entite_9.Text = "Label11"
        '
        'lbl_Entite_8
        '
        Me.lbl_Entite_8.AutoSize = True
        Me.lbl_Entite_8.Location = New System.Drawing.Point(6, 261)
        Me.lbl_Entite_8.Name = "lbl_Entite_8"
        Me.lbl_Entite_8.Size = New System.Drawing.Size(45, 13)
        Me.lbl_Entite_8.TabIndex = 9
        Me.lbl_Entite_8.Text = "Label10"
        '
        'lbl_Entite_7
        '
        Me.lbl_Entite_7.AutoSize = True
        Me.lbl_Entite_7.Location = New System.Drawing.Point(6, 235)
        Me.lbl_Entite_7.Name = "lbl_Entite_7"
        Me.lbl_Entite_7.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Entite_7.TabIndex = 8
        Me.lbl_Entite_7.Text = "Label9"
        '
        'lbl_Entite_6
        '
        Me.lbl_Entite_6.AutoSize = True
        Me.lbl_Entite_6.Location = New System.Drawing.Point(6, 209)
        Me.lbl_Entite_6.Name = "lbl_Entite_6"
        Me.lbl_Entite_6.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Entite_6.TabIndex = 7
        Me.lbl_Entite_6.Text = "Label8"
        '
        'lbl_Entite_5
        '
        Me.lbl_Entite_5.AutoSize = True
        Me.lbl_Entite_5.Location = New System.Drawing.Point(6, 183)
        Me.lbl_Entite_5.Name = "lbl_Entite_5"
        Me.lbl_Entite_5.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Entite_5.TabIndex = 6
        Me.lbl_Entite_5.Text = "Label7"
        '
        'lbl_Entite_4
        '
        Me.lbl_Entite_4.AutoSize = True
        Me.lbl_Entite_4.Location = New System.Drawing.Point(6, 157)
        Me.lbl_Entite_4.Name = "lbl_Entite_4"
        Me.lbl_Entite_4.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Entite_4.TabIndex = 5
        Me.lbl_Entite_4.Text = "Label6"
        '
        'lbl_Entite_3
        '
        Me.lbl_Entite_3.AutoSize = True
        Me.lbl_Entite_3.Location = New System.Drawing.Point(6, 131)
        Me.lbl_Entite_3.Name = "lbl_Entite_3"
        Me.lbl_Entite_3.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Entite_3.TabIndex = 4
        Me.lbl_Entite_3.Text = "Label5"
        '
        'lbl_Entite_2
        '
        Me.lbl_Entite_2.AutoSize = True
        Me.lbl_Entite_2.Location = New System.Drawing.Point(6, 105)
        Me.lbl_Entite_2.Name = "lbl_Entite_2"
        Me.lbl_Entite_2.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Entite_2.TabIndex = 3
        Me.lbl_Entite_2.Text = "Label4"
        '
        'lbl_Entite_1
        '
        Me.lbl_Entite_1.AutoSize = True
        Me.lbl_Entite_1.Location = New System.Drawing.Point(6, 79)
        Me.lbl_Entite_1.Name = "lbl_Entite_1"
        Me.lbl_Entite_1.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Entite_1.TabIndex = 2
        Me.lbl_Entite_1.Text = "Label3"
        '
        'lbl_Calendrier
        '
        Me.lbl_Calendrier.AutoSize = True
        Me.lbl_Calendrier.Location = New System.Drawing.Point(6, 52)
        Me.lbl_Calendrier.Name = "lbl_Calendrier"
        Me.lbl_Calendrier.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Calendrier.TabIndex = 1
        Me.lbl_Calendrier.Text = "Label2"
        '
        'lbl_Taches
        '
        Me.lbl_Taches.AutoSize = True
        Me.lbl_Taches.Location = New System.Drawing.Point(6, 27)
        Me.lbl_Taches.Name = "lbl_Taches"
        Me.lbl_Taches.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Taches.TabIndex = 0
        Me.lbl_Taches.Text = "Label1"
        '
        'frmEpurerPlanning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(826, 383)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.pnl_Bas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmEpurerPlanning"
        Me.ShowInTaskbar = False
        Me.Text = "frmEpurerPlanning"
        Me.pnl_Bas.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grp_Selection.ResumeLayout(False)
        Me.grp_Entites.ResumeLayout(False)
        Me.grp_Entites.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnl_Bas As System.Windows.Forms.Panel
    Friend WithEvents btn_Epuration As System.Windows.Forms.Button
    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grp_Selection As System.Windows.Forms.GroupBox
    Friend WithEvents grp_Entites As System.Windows.Forms.GroupBox
    Friend WithEvents dte_Taches As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents chk_Entite_10 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_9 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_8 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_7 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_6 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_5 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_4 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_3 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_2 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Entite_1 As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Calendriers As CalreVo.Controls.VSCheckBox
    Friend WithEvents lbl_Entite_10 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_9 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_8 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_7 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entite_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Calendrier As System.Windows.Forms.Label
    Friend WithEvents lbl_Taches As System.Windows.Forms.Label
    Friend WithEvents lbl_Etat As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_10 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_9 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_8 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_7 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Entite_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Calendrier As System.Windows.Forms.Label
    Friend WithEvents lbl_Nb_Taches As System.Windows.Forms.Label
    Friend WithEvents chk_Taches As CalreVo.Controls.VSCheckBox
End Class
