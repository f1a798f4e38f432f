Partial Class VSComboBox
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComboBox1 As VSImageComboBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ComboBox1 = New Calrevo.Controls.VSImageComboBox
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.ImageList = Nothing
        Me.ComboBox1.Item0ForeColor = System.Drawing.Color.Blue
        Me.ComboBox1.Item0Text = ""
        Me.ComboBox1.Location = New System.Drawing.Point(145, 3)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox1.TabIndex = 1
        Me.Controls.Add(Me.ComboBox1)
        '
        'VSDataComboBox
        '
        Me.Name = "VSDataComboBox"
        Me.Size = New System.Drawing.Size(300, 32)
        Me.ResumeLayout(False)

    End Sub

End Class
