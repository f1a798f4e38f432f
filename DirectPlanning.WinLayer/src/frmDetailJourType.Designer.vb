<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetailJourType
    Inherits WinLayer.frmAdvDetailRoot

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailJourType))
        Me.chk_Plage_5 = New System.Windows.Forms.CheckBox
        Me.chk_Plage_4 = New System.Windows.Forms.CheckBox
        Me.chk_Plage_3 = New System.Windows.Forms.CheckBox
        Me.chk_Plage_2 = New System.Windows.Forms.CheckBox
        Me.chk_Plage_1 = New System.Windows.Forms.CheckBox
        Me.lin_Horaires = New CalreVo.Controls.VSLine
        Me.lbl_Designation = New System.Windows.Forms.Label
        Me.dte_Debut_Plage_1 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Plage_1 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Plage_2 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Plage_2 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Plage_3 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Plage_3 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Plage_4 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Plage_4 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Fin_Plage_5 = New CalreVo.Controls.VSDateTimeBox
        Me.dte_Debut_Plage_5 = New CalreVo.Controls.VSDateTimeBox
        Me.txt_Libelle = New CalreVo.Controls.VSTextBox
        Me.pan_Bas.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Annuler
        '
        Me.btn_Annuler.Location = New System.Drawing.Point(277, 7)
        Me.btn_Annuler.TabIndex = 2
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(142, 7)
        Me.btn_OK.TabIndex = 1
        '
        'btn_Suivant
        '
        Me.btn_Suivant.Location = New System.Drawing.Point(9, 7)
        Me.btn_Suivant.TabIndex = 0
        '
        'pan_Bas
        '
        Me.pan_Bas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
        Me.pan_Bas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pan_Bas.Location = New System.Drawing.Point(0, 217)
        Me.pan_Bas.Size = New System.Drawing.Size(362, 36)
        '
        'chk_Plage_5
        '
        Me.chk_Plage_5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk_Plage_5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Plage_5.Location = New System.Drawing.Point(43, 188)
        Me.chk_Plage_5.Name = "chk_Plage_5"
        Me.chk_Plage_5.Size = New System.Drawing.Size(16, 16)
        Me.chk_Plage_5.TabIndex = 13
        Me.chk_Plage_5.Tag = "5"
        '
        'chk_Plage_4
        '
        Me.chk_Plage_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk_Plage_4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Plage_4.Location = New System.Drawing.Point(43, 161)
        Me.chk_Plage_4.Name = "chk_Plage_4"
        Me.chk_Plage_4.Size = New System.Drawing.Size(16, 16)
        Me.chk_Plage_4.TabIndex = 10
        Me.chk_Plage_4.Tag = "4"
        '
        'chk_Plage_3
        '
        Me.chk_Plage_3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk_Plage_3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Plage_3.Location = New System.Drawing.Point(43, 132)
        Me.chk_Plage_3.Name = "chk_Plage_3"
        Me.chk_Plage_3.Size = New System.Drawing.Size(16, 16)
        Me.chk_Plage_3.TabIndex = 7
        Me.chk_Plage_3.Tag = "3"
        '
        'chk_Plage_2
        '
        Me.chk_Plage_2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk_Plage_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Plage_2.Location = New System.Drawing.Point(43, 106)
        Me.chk_Plage_2.Name = "chk_Plage_2"
        Me.chk_Plage_2.Size = New System.Drawing.Size(16, 16)
        Me.chk_Plage_2.TabIndex = 4
        Me.chk_Plage_2.Tag = "2"
        '
        'chk_Plage_1
        '
        Me.chk_Plage_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk_Plage_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Plage_1.Location = New System.Drawing.Point(43, 79)
        Me.chk_Plage_1.Name = "chk_Plage_1"
        Me.chk_Plage_1.Size = New System.Drawing.Size(16, 16)
        Me.chk_Plage_1.TabIndex = 1
        Me.chk_Plage_1.Tag = "1"
        '
        'lin_Horaires
        '
        Me.lin_Horaires.Location = New System.Drawing.Point(19, 55)
        Me.lin_Horaires.Name = "lin_Horaires"
        Me.lin_Horaires.Size = New System.Drawing.Size(320, 16)
        Me.lin_Horaires.TabIndex = 162
        Me.lin_Horaires.TabStop = False
        Me.lin_Horaires.Text = "Horaires travaillés"
        '
        'lbl_Designation
        '
        Me.lbl_Designation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Designation.Location = New System.Drawing.Point(19, 7)
        Me.lbl_Designation.Name = "lbl_Designation"
        Me.lbl_Designation.Size = New System.Drawing.Size(152, 16)
        Me.lbl_Designation.TabIndex = 159
        Me.lbl_Designation.Text = "Désignation"
        '
        'dte_Debut_Plage_1
        '
        Me.dte_Debut_Plage_1.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Debut_Plage_1.Creneau = CType(30, Short)
        Me.dte_Debut_Plage_1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Plage_1.LabelText = "Plage 1 : de"
        Me.dte_Debut_Plage_1.Location = New System.Drawing.Point(65, 77)
        Me.dte_Debut_Plage_1.Name = "dte_Debut_Plage_1"
        Me.dte_Debut_Plage_1.Size = New System.Drawing.Size(170, 20)
        Me.dte_Debut_Plage_1.TabIndex = 2
        Me.dte_Debut_Plage_1.TimeBtnVisible = True
        '
        'dte_Fin_Plage_1
        '
        Me.dte_Fin_Plage_1.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Fin_Plage_1.Creneau = CType(30, Short)
        Me.dte_Fin_Plage_1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Plage_1.LabelText = "à"
        Me.dte_Fin_Plage_1.Location = New System.Drawing.Point(249, 77)
        Me.dte_Fin_Plage_1.Name = "dte_Fin_Plage_1"
        Me.dte_Fin_Plage_1.Size = New System.Drawing.Size(77, 20)
        Me.dte_Fin_Plage_1.TabIndex = 3
        Me.dte_Fin_Plage_1.TimeBtnVisible = True
        '
        'dte_Fin_Plage_2
        '
        Me.dte_Fin_Plage_2.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Fin_Plage_2.Creneau = CType(30, Short)
        Me.dte_Fin_Plage_2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Plage_2.LabelText = "à"
        Me.dte_Fin_Plage_2.Location = New System.Drawing.Point(249, 104)
        Me.dte_Fin_Plage_2.Name = "dte_Fin_Plage_2"
        Me.dte_Fin_Plage_2.Size = New System.Drawing.Size(77, 20)
        Me.dte_Fin_Plage_2.TabIndex = 6
        Me.dte_Fin_Plage_2.TimeBtnVisible = True
        '
        'dte_Debut_Plage_2
        '
        Me.dte_Debut_Plage_2.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Debut_Plage_2.Creneau = CType(30, Short)
        Me.dte_Debut_Plage_2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Plage_2.LabelText = "Plage 2 : de"
        Me.dte_Debut_Plage_2.Location = New System.Drawing.Point(65, 104)
        Me.dte_Debut_Plage_2.Name = "dte_Debut_Plage_2"
        Me.dte_Debut_Plage_2.Size = New System.Drawing.Size(170, 20)
        Me.dte_Debut_Plage_2.TabIndex = 5
        Me.dte_Debut_Plage_2.TimeBtnVisible = True
        '
        'dte_Fin_Plage_3
        '
        Me.dte_Fin_Plage_3.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Fin_Plage_3.Creneau = CType(30, Short)
        Me.dte_Fin_Plage_3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Plage_3.LabelText = "à"
        Me.dte_Fin_Plage_3.Location = New System.Drawing.Point(249, 130)
        Me.dte_Fin_Plage_3.Name = "dte_Fin_Plage_3"
        Me.dte_Fin_Plage_3.Size = New System.Drawing.Size(77, 20)
        Me.dte_Fin_Plage_3.TabIndex = 9
        Me.dte_Fin_Plage_3.TimeBtnVisible = True
        '
        'dte_Debut_Plage_3
        '
        Me.dte_Debut_Plage_3.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Debut_Plage_3.Creneau = CType(30, Short)
        Me.dte_Debut_Plage_3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Plage_3.LabelText = "Plage 3 : de"
        Me.dte_Debut_Plage_3.Location = New System.Drawing.Point(65, 130)
        Me.dte_Debut_Plage_3.Name = "dte_Debut_Plage_3"
        Me.dte_Debut_Plage_3.Size = New System.Drawing.Size(170, 20)
        Me.dte_Debut_Plage_3.TabIndex = 8
        Me.dte_Debut_Plage_3.TimeBtnVisible = True
        '
        'dte_Fin_Plage_4
        '
        Me.dte_Fin_Plage_4.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Fin_Plage_4.Creneau = CType(30, Short)
        Me.dte_Fin_Plage_4.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Plage_4.LabelText = "à"
        Me.dte_Fin_Plage_4.Location = New System.Drawing.Point(249, 159)
        Me.dte_Fin_Plage_4.Name = "dte_Fin_Plage_4"
        Me.dte_Fin_Plage_4.Size = New System.Drawing.Size(77, 20)
        Me.dte_Fin_Plage_4.TabIndex = 12
        Me.dte_Fin_Plage_4.TimeBtnVisible = True
        '
        'dte_Debut_Plage_4
        '
        Me.dte_Debut_Plage_4.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Debut_Plage_4.Creneau = CType(30, Short)
        Me.dte_Debut_Plage_4.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Plage_4.LabelText = "Plage 4 : de"
        Me.dte_Debut_Plage_4.Location = New System.Drawing.Point(65, 159)
        Me.dte_Debut_Plage_4.Name = "dte_Debut_Plage_4"
        Me.dte_Debut_Plage_4.Size = New System.Drawing.Size(170, 20)
        Me.dte_Debut_Plage_4.TabIndex = 11
        Me.dte_Debut_Plage_4.TimeBtnVisible = True
        '
        'dte_Fin_Plage_5
        '
        Me.dte_Fin_Plage_5.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Fin_Plage_5.Creneau = CType(30, Short)
        Me.dte_Fin_Plage_5.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Plage_5.LabelText = "à"
        Me.dte_Fin_Plage_5.Location = New System.Drawing.Point(249, 186)
        Me.dte_Fin_Plage_5.Name = "dte_Fin_Plage_5"
        Me.dte_Fin_Plage_5.Size = New System.Drawing.Size(77, 20)
        Me.dte_Fin_Plage_5.TabIndex = 15
        Me.dte_Fin_Plage_5.TimeBtnVisible = True
        '
        'dte_Debut_Plage_5
        '
        Me.dte_Debut_Plage_5.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DTB_Heure
        Me.dte_Debut_Plage_5.Creneau = CType(30, Short)
        Me.dte_Debut_Plage_5.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Plage_5.LabelText = "Plage 5 : de"
        Me.dte_Debut_Plage_5.Location = New System.Drawing.Point(65, 186)
        Me.dte_Debut_Plage_5.Name = "dte_Debut_Plage_5"
        Me.dte_Debut_Plage_5.Size = New System.Drawing.Size(170, 20)
        Me.dte_Debut_Plage_5.TabIndex = 14
        Me.dte_Debut_Plage_5.TimeBtnVisible = True
        '
        'txt_Libelle
        '
        Me.txt_Libelle.Autoscaling = True
        Me.txt_Libelle.BoxWidth = 315
        Me.txt_Libelle.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Libelle.Location = New System.Drawing.Point(19, 26)
        Me.txt_Libelle.MaxLength = 200
        Me.txt_Libelle.Name = "txt_Libelle"
        Me.txt_Libelle.Size = New System.Drawing.Size(317, 20)
        Me.txt_Libelle.TabIndex = 0
        '
        'frmDetailJourType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 253)
        Me.Controls.Add(Me.txt_Libelle)
        Me.Controls.Add(Me.dte_Fin_Plage_5)
        Me.Controls.Add(Me.dte_Debut_Plage_5)
        Me.Controls.Add(Me.dte_Fin_Plage_4)
        Me.Controls.Add(Me.dte_Debut_Plage_4)
        Me.Controls.Add(Me.dte_Fin_Plage_3)
        Me.Controls.Add(Me.dte_Debut_Plage_3)
        Me.Controls.Add(Me.dte_Fin_Plage_2)
        Me.Controls.Add(Me.dte_Debut_Plage_2)
        Me.Controls.Add(Me.dte_Fin_Plage_1)
        Me.Controls.Add(Me.dte_Debut_Plage_1)
        Me.Controls.Add(Me.chk_Plage_5)
        Me.Controls.Add(Me.chk_Plage_4)
        Me.Controls.Add(Me.chk_Plage_3)
        Me.Controls.Add(Me.chk_Plage_2)
        Me.Controls.Add(Me.chk_Plage_1)
        Me.Controls.Add(Me.lin_Horaires)
        Me.Controls.Add(Me.lbl_Designation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDetailJourType"
        Me.Text = "frmDetailJourType"
        Me.Controls.SetChildIndex(Me.lbl_Designation, 0)
        Me.Controls.SetChildIndex(Me.lin_Horaires, 0)
        Me.Controls.SetChildIndex(Me.chk_Plage_1, 0)
        Me.Controls.SetChildIndex(Me.chk_Plage_2, 0)
        Me.Controls.SetChildIndex(Me.chk_Plage_3, 0)
        Me.Controls.SetChildIndex(Me.chk_Plage_4, 0)
        Me.Controls.SetChildIndex(Me.chk_Plage_5, 0)
        Me.Controls.SetChildIndex(Me.dte_Debut_Plage_1, 0)
        Me.Controls.SetChildIndex(Me.pan_Bas, 0)
        Me.Controls.SetChildIndex(Me.dte_Fin_Plage_1, 0)
        Me.Controls.SetChildIndex(Me.dte_Debut_Plage_2, 0)
        Me.Controls.SetChildIndex(Me.dte_Fin_Plage_2, 0)
        Me.Controls.SetChildIndex(Me.dte_Debut_Plage_3, 0)
        Me.Controls.SetChildIndex(Me.dte_Fin_Plage_3, 0)
        Me.Controls.SetChildIndex(Me.dte_Debut_Plage_4, 0)
        Me.Controls.SetChildIndex(Me.dte_Fin_Plage_4, 0)
        Me.Controls.SetChildIndex(Me.dte_Debut_Plage_5, 0)
        Me.Controls.SetChildIndex(Me.dte_Fin_Plage_5, 0)
        Me.Controls.SetChildIndex(Me.txt_Libelle, 0)
        Me.pan_Bas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chk_Plage_5 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Plage_4 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Plage_3 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Plage_2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Plage_1 As System.Windows.Forms.CheckBox
    Friend WithEvents lin_Horaires As CalreVo.Controls.VSLine
    Friend WithEvents lbl_Designation As System.Windows.Forms.Label
    Friend WithEvents dte_Debut_Plage_1 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Plage_1 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Plage_2 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Plage_2 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Plage_3 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Plage_3 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Plage_4 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Plage_4 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Plage_5 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Plage_5 As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents txt_Libelle As CalreVo.Controls.VSTextBox
End Class
