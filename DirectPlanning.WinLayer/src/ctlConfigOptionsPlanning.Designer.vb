<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlConfigOptionsPlanning
    Inherits DirectPlanning.WinLayer.ctlConfigBase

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
        Me.chk_Position_Jour_Actualisation = New CalreVo.Controls.VSCheckBox
        Me.chk_Actualisation_Automatique = New CalreVo.Controls.VSCheckBox
        Me.chk_Position_Jour_Chargement = New CalreVo.Controls.VSCheckBox
        Me.SuspendLayout()
        '
        'chk_Position_Jour_Actualisation
        '
        Me.chk_Position_Jour_Actualisation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk_Position_Jour_Actualisation.ImageList = Nothing
        Me.chk_Position_Jour_Actualisation.LabelText = "xxx A l’actualisation du planning se positionner automatiquement à la date du jou" & _
            "r."
        Me.chk_Position_Jour_Actualisation.Location = New System.Drawing.Point(21, 55)
        Me.chk_Position_Jour_Actualisation.Name = "chk_Position_Jour_Actualisation"
        Me.chk_Position_Jour_Actualisation.Size = New System.Drawing.Size(776, 20)
        Me.chk_Position_Jour_Actualisation.TabIndex = 18
        '
        'chk_Actualisation_Automatique
        '
        Me.chk_Actualisation_Automatique.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk_Actualisation_Automatique.ImageList = Nothing
        Me.chk_Actualisation_Automatique.LabelText = "xxx Actualisation automatique d’un planning ouvert en consultation (si utilisateur" & _
            " inactif)."
        Me.chk_Actualisation_Automatique.Location = New System.Drawing.Point(3, 29)
        Me.chk_Actualisation_Automatique.Name = "chk_Actualisation_Automatique"
        Me.chk_Actualisation_Automatique.Size = New System.Drawing.Size(794, 20)
        Me.chk_Actualisation_Automatique.TabIndex = 17
        '
        'chk_Position_Jour_Chargement
        '
        Me.chk_Position_Jour_Chargement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk_Position_Jour_Chargement.ImageList = Nothing
        Me.chk_Position_Jour_Chargement.LabelText = "xxx A l’ouverture du planning se positionner automatiquement à la date du jour."
        Me.chk_Position_Jour_Chargement.Location = New System.Drawing.Point(3, 3)
        Me.chk_Position_Jour_Chargement.Name = "chk_Position_Jour_Chargement"
        Me.chk_Position_Jour_Chargement.Size = New System.Drawing.Size(794, 20)
        Me.chk_Position_Jour_Chargement.TabIndex = 16
        '
        'ctlConfigOptionsPlanning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chk_Position_Jour_Actualisation)
        Me.Controls.Add(Me.chk_Actualisation_Automatique)
        Me.Controls.Add(Me.chk_Position_Jour_Chargement)
        Me.MinimumSize = New System.Drawing.Size(800, 300)
        Me.Name = "ctlConfigOptionsPlanning"
        Me.Size = New System.Drawing.Size(800, 400)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chk_Position_Jour_Actualisation As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Actualisation_Automatique As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Position_Jour_Chargement As CalreVo.Controls.VSCheckBox

End Class
