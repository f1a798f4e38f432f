<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvListeRoot
    Inherits DirectPlanning.WinLayer.frmListeRoot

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
        Me.ts_sep_Liste_Actions = New System.Windows.Forms.ToolStripSeparator
        Me.ts_btn_Couleur = New System.Windows.Forms.ToolStripDropDownButton
        Me.ts_pop_Couleur_Choisir = New System.Windows.Forms.ToolStripMenuItem
        Me.ts_pop_Couleur_Aleatoire = New System.Windows.Forms.ToolStripMenuItem
        Me.ts_pop_Couleur_Reinitialiser = New System.Windows.Forms.ToolStripMenuItem
        Me.ts_btn_Colonnes = New System.Windows.Forms.ToolStripDropDownButton
        Me.ts_btn_Recherche_Taches = New System.Windows.Forms.ToolStripButton
        Me.ts_pop_sep_taches = New System.Windows.Forms.ToolStripSeparator
        Me.ts_pop_Recherche_Taches = New System.Windows.Forms.ToolStripMenuItem
        Me.pnl_Filtres = New System.Windows.Forms.Panel
        Me.btn_Selectionner = New System.Windows.Forms.Button
        Me.ts_bar_Liste.SuspendLayout()
        Me.pan_Bas.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts_bar_Liste
        '
        Me.ts_bar_Liste.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_sep_Liste_Actions, Me.ts_btn_Couleur, Me.ts_btn_Colonnes, Me.ts_btn_Recherche_Taches})
        '
        'ts_sep_Liste_Actions
        '
        Me.ts_sep_Liste_Actions.Name = "ts_sep_Liste_Actions"
        '
        'ts_btn_Couleur
        '
        Me.ts_btn_Couleur.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_pop_Couleur_Choisir, Me.ts_pop_Couleur_Aleatoire, Me.ts_pop_Couleur_Reinitialiser})
        Me.ts_btn_Couleur.Image = My.Resources.Images.Change_Couleur
        Me.ts_btn_Couleur.Name = "ts_btn_Couleur"
        Me.ts_btn_Couleur.Text = "Couleurs"
        '
        'ts_pop_Couleur_Choisir
        '
        Me.ts_pop_Couleur_Choisir.Name = "ts_pop_Couleur_Choisir"
        Me.ts_pop_Couleur_Choisir.Text = "Choisir la couleur..."
        '
        'ts_pop_Couleur_Aleatoire
        '
        Me.ts_pop_Couleur_Aleatoire.Name = "ts_pop_Couleur_Aleatoire"
        Me.ts_pop_Couleur_Aleatoire.Text = "Couleurs aléatoires"
        '
        'ts_pop_Couleur_Reinitialiser
        '
        Me.ts_pop_Couleur_Reinitialiser.Name = "ts_pop_Couleur_Reinitialiser"
        Me.ts_pop_Couleur_Reinitialiser.Text = "Couleurs par défaut"
        '
        'ts_btn_Colonnes
        '
        Me.ts_btn_Colonnes.Image = My.Resources.Images.liste16
        Me.ts_btn_Colonnes.Name = "ts_btn_Colonnes"
        Me.ts_btn_Colonnes.Text = "Colonnes"
        '
        'ts_btn_Recherche_Taches
        '
        Me.ts_btn_Recherche_Taches.Image = My.Resources.Images.edit_rechercher16
        Me.ts_btn_Recherche_Taches.Name = "ts_btn_Recherche_Taches"
        Me.ts_btn_Recherche_Taches.Text = "Tâches"
        '
        'ts_popr_Liste
        '
        Me.ts_popr_Liste.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_pop_sep_taches, Me.ts_pop_Recherche_Taches})
        '
        'ts_pop_sep_taches
        '
        Me.ts_pop_sep_taches.Name = "ts_pop_sep_taches"
        '
        'ts_pop_Recherche_Taches
        '
        Me.ts_pop_Recherche_Taches.Image = My.Resources.Images.edit_rechercher16
        Me.ts_pop_Recherche_Taches.Name = "ts_pop_Recherche_Taches"
        Me.ts_pop_Recherche_Taches.Text = "Rechercher les tâches"
        '
        'pnl_Filtres
        '
        Me.pnl_Filtres.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Filtres.Location = New System.Drawing.Point(0, 25)
        Me.pnl_Filtres.Name = "pnl_Filtres"
        Me.pnl_Filtres.Size = New System.Drawing.Size(583, 30)
        Me.pnl_Filtres.TabIndex = 5
        '
        'btn_Selectionner
        '
        Me.btn_Selectionner.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Selectionner.Image = My.Resources.Images.select16
        Me.btn_Selectionner.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Selectionner.Location = New System.Drawing.Point(409, 6)
        Me.btn_Selectionner.Name = "btn_Selectionner"
        Me.btn_Selectionner.Size = New System.Drawing.Size(81, 23)
        Me.btn_Selectionner.TabIndex = 1
        Me.btn_Selectionner.Text = "Sélectionner"
        Me.btn_Selectionner.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Selectionner.UseVisualStyleBackColor = True
        Me.btn_Selectionner.Visible = False
        '
        'pan_Bas
        '
        Me.pan_Bas.Controls.Add(Me.btn_Selectionner)
        '
        'frmAdvListeRoot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(583, 479)
        Me.Controls.Add(Me.pnl_Filtres)
        Me.Controls.SetChildIndex(Me.pnl_Filtres, 2)
        Me.Name = "frmAdvListeRoot"
        Me.ts_bar_Liste.ResumeLayout(False)
        Me.ts_bar_Liste.PerformLayout()
        Me.pan_Bas.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ts_sep_Liste_Actions As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_btn_Couleur As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ts_pop_Couleur_Choisir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts_pop_Couleur_Aleatoire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts_pop_Couleur_Reinitialiser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts_btn_Colonnes As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ts_btn_Recherche_Taches As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_pop_sep_taches As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_pop_Recherche_Taches As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnl_Filtres As System.Windows.Forms.Panel
    Friend WithEvents btn_Selectionner As System.Windows.Forms.Button

End Class
