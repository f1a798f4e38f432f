<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlDetailTacheNavigation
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
        Me.pnl_Gamme = New System.Windows.Forms.Panel()
        Me.btn_Gam_Dernier = New System.Windows.Forms.Button()
        Me.btn_Gam_Suivant = New System.Windows.Forms.Button()
        Me.btn_Gam_Precedent = New System.Windows.Forms.Button()
        Me.btn_Gam_Premier = New System.Windows.Forms.Button()
        Me.lin_Sep = New CalreVo.Controls.VSLine()
        Me.pnl_Ressource = New System.Windows.Forms.Panel()
        Me.btn_Res_Suivant = New System.Windows.Forms.Button()
        Me.btn_Res_Precedent = New System.Windows.Forms.Button()
        Me.pnl_Gamme.SuspendLayout()
        Me.pnl_Ressource.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Gamme
        '
        Me.pnl_Gamme.Controls.Add(Me.btn_Gam_Dernier)
        Me.pnl_Gamme.Controls.Add(Me.btn_Gam_Suivant)
        Me.pnl_Gamme.Controls.Add(Me.btn_Gam_Precedent)
        Me.pnl_Gamme.Controls.Add(Me.btn_Gam_Premier)
        Me.pnl_Gamme.Controls.Add(Me.lin_Sep)
        Me.pnl_Gamme.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Gamme.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Gamme.Name = "pnl_Gamme"
        Me.pnl_Gamme.Size = New System.Drawing.Size(200, 29)
        Me.pnl_Gamme.TabIndex = 0
        '
        'btn_Gam_Dernier
        '
        Me.btn_Gam_Dernier.Image = My.Resources.Images.fleche_set1_Last2_16
        Me.btn_Gam_Dernier.Location = New System.Drawing.Point(147, 3)
        Me.btn_Gam_Dernier.Name = "btn_Gam_Dernier"
        Me.btn_Gam_Dernier.Size = New System.Drawing.Size(42, 23)
        Me.btn_Gam_Dernier.TabIndex = 5
        Me.btn_Gam_Dernier.UseVisualStyleBackColor = True
        '
        'btn_Gam_Suivant
        '
        Me.btn_Gam_Suivant.Image = My.Resources.Images.fleche_set1_Next16
        Me.btn_Gam_Suivant.Location = New System.Drawing.Point(99, 3)
        Me.btn_Gam_Suivant.Name = "btn_Gam_Suivant"
        Me.btn_Gam_Suivant.Size = New System.Drawing.Size(42, 23)
        Me.btn_Gam_Suivant.TabIndex = 4
        Me.btn_Gam_Suivant.UseVisualStyleBackColor = True
        '
        'btn_Gam_Precedent
        '
        Me.btn_Gam_Precedent.Image = My.Resources.Images.fleche_set1_Prev16
        Me.btn_Gam_Precedent.Location = New System.Drawing.Point(51, 3)
        Me.btn_Gam_Precedent.Name = "btn_Gam_Precedent"
        Me.btn_Gam_Precedent.Size = New System.Drawing.Size(42, 23)
        Me.btn_Gam_Precedent.TabIndex = 3
        Me.btn_Gam_Precedent.UseVisualStyleBackColor = True
        '
        'btn_Gam_Premier
        '
        Me.btn_Gam_Premier.Image = My.Resources.Images.fleche_set1_First2_16
        Me.btn_Gam_Premier.Location = New System.Drawing.Point(3, 3)
        Me.btn_Gam_Premier.Name = "btn_Gam_Premier"
        Me.btn_Gam_Premier.Size = New System.Drawing.Size(42, 23)
        Me.btn_Gam_Premier.TabIndex = 2
        Me.btn_Gam_Premier.UseVisualStyleBackColor = True
        '
        'lin_Sep
        '
        Me.lin_Sep.Dock = System.Windows.Forms.DockStyle.Right
        Me.lin_Sep.ForeColor = System.Drawing.Color.DeepSkyBlue
        Me.lin_Sep.Location = New System.Drawing.Point(192, 0)
        Me.lin_Sep.Name = "lin_Sep"
        Me.lin_Sep.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.lin_Sep.Size = New System.Drawing.Size(8, 29)
        Me.lin_Sep.TabIndex = 1
        Me.lin_Sep.TabStop = False
        Me.lin_Sep.Text = "VsLine1"
        '
        'pnl_Ressource
        '
        Me.pnl_Ressource.Controls.Add(Me.btn_Res_Suivant)
        Me.pnl_Ressource.Controls.Add(Me.btn_Res_Precedent)
        Me.pnl_Ressource.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Ressource.Location = New System.Drawing.Point(200, 0)
        Me.pnl_Ressource.Name = "pnl_Ressource"
        Me.pnl_Ressource.Size = New System.Drawing.Size(104, 29)
        Me.pnl_Ressource.TabIndex = 1
        '
        'btn_Res_Suivant
        '
        Me.btn_Res_Suivant.Image = My.Resources.Images.fleche_set1_Next16
        Me.btn_Res_Suivant.Location = New System.Drawing.Point(53, 3)
        Me.btn_Res_Suivant.Name = "btn_Res_Suivant"
        Me.btn_Res_Suivant.Size = New System.Drawing.Size(42, 23)
        Me.btn_Res_Suivant.TabIndex = 7
        Me.btn_Res_Suivant.UseVisualStyleBackColor = True
        '
        'btn_Res_Precedent
        '
        Me.btn_Res_Precedent.Image = My.Resources.Images.fleche_set1_Prev16
        Me.btn_Res_Precedent.Location = New System.Drawing.Point(5, 3)
        Me.btn_Res_Precedent.Name = "btn_Res_Precedent"
        Me.btn_Res_Precedent.Size = New System.Drawing.Size(42, 23)
        Me.btn_Res_Precedent.TabIndex = 6
        Me.btn_Res_Precedent.UseVisualStyleBackColor = True
        '
        'ctlDetailTacheNavigation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnl_Ressource)
        Me.Controls.Add(Me.pnl_Gamme)
        Me.Name = "ctlDetailTacheNavigation"
        Me.Size = New System.Drawing.Size(310, 29)
        Me.pnl_Gamme.ResumeLayout(False)
        Me.pnl_Ressource.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnl_Gamme As System.Windows.Forms.Panel
    Friend WithEvents btn_Gam_Dernier As System.Windows.Forms.Button
    Friend WithEvents btn_Gam_Suivant As System.Windows.Forms.Button
    Friend WithEvents btn_Gam_Precedent As System.Windows.Forms.Button
    Friend WithEvents btn_Gam_Premier As System.Windows.Forms.Button
    Friend WithEvents lin_Sep As CalreVo.Controls.VSLine
    Friend WithEvents pnl_Ressource As System.Windows.Forms.Panel
    Friend WithEvents btn_Res_Suivant As System.Windows.Forms.Button
    Friend WithEvents btn_Res_Precedent As System.Windows.Forms.Button

End Class
