<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvConfigRoot
    Inherits DirectPlanning.WinLayer.frmConfigRoot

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
        Me.pnlListe = New System.Windows.Forms.Panel
        Me._oMenuListe = New DirectPlanning.WinLayer.ctlMenuListe
        Me.splContenu = New System.Windows.Forms.SplitContainer
        Me.pnlListe.SuspendLayout()
        CType(Me.splContenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splContenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlListe
        '
        Me.pnlListe.Controls.Add(Me._oMenuListe)
        Me.pnlListe.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlListe.Location = New System.Drawing.Point(0, 0)
        Me.pnlListe.Name = "pnlListe"
        Me.pnlListe.Size = New System.Drawing.Size(180, 262)
        Me.pnlListe.TabIndex = 4
        '
        '_oMenuListe
        '
        Me._oMenuListe.Dock = System.Windows.Forms.DockStyle.Fill
        Me._oMenuListe.Location = New System.Drawing.Point(0, 0)
        Me._oMenuListe.Name = "_oMenuListe"
        Me._oMenuListe.Size = New System.Drawing.Size(180, 262)
        Me._oMenuListe.TabIndex = 0
        '
        'splContenu
        '
        Me.splContenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splContenu.Location = New System.Drawing.Point(180, 0)
        Me.splContenu.Name = "splContenu"
        Me.splContenu.Panel2Collapsed = True
        Me.splContenu.Size = New System.Drawing.Size(294, 262)
        Me.splContenu.TabIndex = 5
        '
        'frmAdvConfigRoot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(474, 298)
        Me.Controls.Add(Me.pnlListe)
        Me.Controls.Add(Me.splContenu)
        Me.Controls.SetChildIndex(Me.pnlListe, 1)
        Me.Controls.SetChildIndex(Me.splContenu, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.Name = "frmAdvConfigRoot"
        Me.pnlListe.ResumeLayout(False)
        CType(Me.splContenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splContenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlListe As System.Windows.Forms.Panel
    Friend WithEvents _oMenuListe As DirectPlanning.WinLayer.ctlMenuListe
    Friend WithEvents splContenu As System.Windows.Forms.SplitContainer

End Class
