<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public MustInherit Class frmSaisieRoot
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pan_Bas = New System.Windows.Forms.Panel
        Me.btn_Suivant = New System.Windows.Forms.Button
        Me.btn_OK = New System.Windows.Forms.Button
        Me.btn_Annuler = New System.Windows.Forms.Button
        Me.pan_Bas.SuspendLayout()
        Me.SuspendLayout()
        '
        'pan_Bas
        '
        Me.pan_Bas.Controls.Add(Me.btn_Suivant)
        Me.pan_Bas.Controls.Add(Me.btn_OK)
        Me.pan_Bas.Controls.Add(Me.btn_Annuler)
        Me.pan_Bas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pan_Bas.Location = New System.Drawing.Point(0, 94)
        Me.pan_Bas.Name = "pan_Bas"
        Me.pan_Bas.Size = New System.Drawing.Size(526, 36)
        Me.pan_Bas.TabIndex = 3
        '
        'btn_Suivant
        '
        Me.btn_Suivant.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Suivant.Image = My.Resources.Images.fleche_set1_Next16
        Me.btn_Suivant.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Suivant.Location = New System.Drawing.Point(173, 7)
        Me.btn_Suivant.Name = "btn_Suivant"
        Me.btn_Suivant.Size = New System.Drawing.Size(127, 23)
        Me.btn_Suivant.TabIndex = 0
        Me.btn_Suivant.Text = "Enregistrer et suivant"
        Me.btn_Suivant.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Suivant.UseVisualStyleBackColor = True
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.Image = My.Resources.Images.action_valider16
        Me.btn_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_OK.Location = New System.Drawing.Point(306, 7)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(127, 23)
        Me.btn_OK.TabIndex = 1
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'btn_Annuler
        '
        Me.btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Annuler.Image = My.Resources.Images.action_annuler16
        Me.btn_Annuler.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Annuler.Location = New System.Drawing.Point(441, 7)
        Me.btn_Annuler.Name = "btn_Annuler"
        Me.btn_Annuler.Size = New System.Drawing.Size(77, 23)
        Me.btn_Annuler.TabIndex = 2
        Me.btn_Annuler.Text = "Annuler"
        Me.btn_Annuler.UseVisualStyleBackColor = True
        '
        'frmSaisieRoot
        '
        Me.AcceptButton = Me.btn_OK
        ' Sans AutoScaleDimensions : la fiche dérivée donne la sienne, Mono mettrait sinon les
        ' boutons deux fois à l'échelle
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Annuler
        Me.ClientSize = New System.Drawing.Size(526, 130)
        Me.Controls.Add(Me.pan_Bas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaisieRoot"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.pan_Bas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pan_Bas As System.Windows.Forms.Panel
    Friend WithEvents btn_Suivant As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Annuler As System.Windows.Forms.Button

End Class
