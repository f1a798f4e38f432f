<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigOptionsUtilisateur
    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigOptionsUtilisateur))
        CType(Me.splContenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splContenu.SuspendLayout()
        Me.pnlListe.SuspendLayout()
        Me.SuspendLayout()
        '
        '_oMenuListe
        '
        Me._oMenuListe.BackColor = System.Drawing.SystemColors.InactiveCaption
        '
        'frmConfigOptionsUtilisateur
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(474, 298)
        Me.Code_Localisation = "_#2508"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfigOptionsUtilisateur"
        Me.Text = "Configuration des options utilisateur"
        Me.Titre = "Configuration des options utilisateur"
        CType(Me.splContenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splContenu.ResumeLayout(False)
        Me.pnlListe.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
