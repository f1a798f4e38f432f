''' <summary>
''' Fills the splash screen's version and build labels at load time, using their design-time text as
''' format templates.
''' </summary>
Public NotInheritable Class frmDemarrage


    Private Sub frmDemarrage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The label text must contain placeholders {0} to {2}.
        Me.Version.Text = String.Format(Me.Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Resources.Revision).Clone
        Me.Build.Text = String.Format(Me.Build.Text, My.Application.Info.Version.Build).Clone
    End Sub

End Class
