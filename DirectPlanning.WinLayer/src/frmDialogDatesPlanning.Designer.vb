<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDialogDatesPlanning
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDialogDatesPlanning))
        Me.btn_Annuler = New System.Windows.Forms.Button()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.grp_Dates_Planif = New System.Windows.Forms.GroupBox()
        Me.txt_NbJours_Diff = New CalreVo.Controls.VSTextBox()
        Me.lbl_Fin_Planif = New System.Windows.Forms.Label()
        Me.lbl_Debut_Planif = New System.Windows.Forms.Label()
        Me.dte_Fin_Planif = New CalreVo.Controls.VSDateTimeBox()
        Me.dte_Debut_Planif = New CalreVo.Controls.VSDateTimeBox()
        Me.grp_Dates_Planif.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Annuler
        '
        Me.btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Annuler.Location = New System.Drawing.Point(455, 204)
        Me.btn_Annuler.Name = "btn_Annuler"
        Me.btn_Annuler.Size = New System.Drawing.Size(75, 23)
        Me.btn_Annuler.TabIndex = 0
        Me.btn_Annuler.Text = "Button1"
        Me.btn_Annuler.UseVisualStyleBackColor = True
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.Location = New System.Drawing.Point(374, 204)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 1
        Me.btn_OK.Text = "Button2"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'grp_Dates_Planif
        '
        Me.grp_Dates_Planif.Controls.Add(Me.txt_NbJours_Diff)
        Me.grp_Dates_Planif.Controls.Add(Me.lbl_Fin_Planif)
        Me.grp_Dates_Planif.Controls.Add(Me.lbl_Debut_Planif)
        Me.grp_Dates_Planif.Controls.Add(Me.dte_Fin_Planif)
        Me.grp_Dates_Planif.Controls.Add(Me.dte_Debut_Planif)
        Me.grp_Dates_Planif.Location = New System.Drawing.Point(13, 13)
        Me.grp_Dates_Planif.Name = "grp_Dates_Planif"
        Me.grp_Dates_Planif.Size = New System.Drawing.Size(522, 179)
        Me.grp_Dates_Planif.TabIndex = 2
        Me.grp_Dates_Planif.TabStop = False
        Me.grp_Dates_Planif.Text = "GroupBox1"
        '
        'txt_NbJours_Diff
        '
        Me.txt_NbJours_Diff.Autoscaling = True
        Me.txt_NbJours_Diff.BoxDataType = CalreVo.Controls.eTextBoxDataType.Int
        Me.txt_NbJours_Diff.BoxWidth = 60
        Me.txt_NbJours_Diff.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NbJours_Diff.Location = New System.Drawing.Point(6, 138)
        Me.txt_NbJours_Diff.MaxValue = 1000
        Me.txt_NbJours_Diff.Name = "txt_NbJours_Diff"
        Me.txt_NbJours_Diff.Size = New System.Drawing.Size(400, 20)
        Me.txt_NbJours_Diff.TabIndex = 4
        '
        'lbl_Fin_Planif
        '
        Me.lbl_Fin_Planif.AutoSize = True
        Me.lbl_Fin_Planif.ForeColor = System.Drawing.Color.Magenta
        Me.lbl_Fin_Planif.Location = New System.Drawing.Point(260, 104)
        Me.lbl_Fin_Planif.Name = "lbl_Fin_Planif"
        Me.lbl_Fin_Planif.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Fin_Planif.TabIndex = 3
        Me.lbl_Fin_Planif.Text = "Label2"
        '
        'lbl_Debut_Planif
        '
        Me.lbl_Debut_Planif.AutoSize = True
        Me.lbl_Debut_Planif.ForeColor = System.Drawing.Color.Blue
        Me.lbl_Debut_Planif.Location = New System.Drawing.Point(260, 53)
        Me.lbl_Debut_Planif.Name = "lbl_Debut_Planif"
        Me.lbl_Debut_Planif.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Debut_Planif.TabIndex = 2
        Me.lbl_Debut_Planif.Text = "Label1"
        '
        'dte_Fin_Planif
        '
        Me.dte_Fin_Planif.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DMYHM
        Me.dte_Fin_Planif.BoxWidth = 65
        Me.dte_Fin_Planif.Creneau = CType(30, Short)
        Me.dte_Fin_Planif.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Fin_Planif.Location = New System.Drawing.Point(6, 81)
        Me.dte_Fin_Planif.MaxDate = New Date(2035, 12, 31, 0, 0, 0, 0)
        Me.dte_Fin_Planif.Name = "dte_Fin_Planif"
        Me.dte_Fin_Planif.Size = New System.Drawing.Size(400, 20)
        Me.dte_Fin_Planif.TabIndex = 1
        Me.dte_Fin_Planif.TimeBtnVisible = True
        '
        'dte_Debut_Planif
        '
        Me.dte_Debut_Planif.BoxDataType = CalreVo.Controls.eDateTimeBoxDataType.DMYHM
        Me.dte_Debut_Planif.BoxWidth = 65
        Me.dte_Debut_Planif.Creneau = CType(30, Short)
        Me.dte_Debut_Planif.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dte_Debut_Planif.Location = New System.Drawing.Point(6, 30)
        Me.dte_Debut_Planif.MaxDate = New Date(2035, 12, 31, 0, 0, 0, 0)
        Me.dte_Debut_Planif.Name = "dte_Debut_Planif"
        Me.dte_Debut_Planif.Size = New System.Drawing.Size(400, 20)
        Me.dte_Debut_Planif.TabIndex = 0
        Me.dte_Debut_Planif.TimeBtnVisible = True
        '
        'frmDialogDatesPlanning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(542, 239)
        Me.Controls.Add(Me.grp_Dates_Planif)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Annuler)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialogDatesPlanning"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDialogDatesPlanning"
        Me.grp_Dates_Planif.ResumeLayout(False)
        Me.grp_Dates_Planif.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_Annuler As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents grp_Dates_Planif As System.Windows.Forms.GroupBox
    Friend WithEvents txt_NbJours_Diff As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_Fin_Planif As System.Windows.Forms.Label
    Friend WithEvents lbl_Debut_Planif As System.Windows.Forms.Label
    Friend WithEvents dte_Fin_Planif As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Debut_Planif As CalreVo.Controls.VSDateTimeBox
End Class
