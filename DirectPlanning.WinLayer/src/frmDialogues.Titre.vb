' Déplacement des fenêtres sans bordure par leur titre : l'appui mémorise le point saisi dans le
' titre, que lbl_Titre_Etape_MouseMove garde sous le curseur.

Partial Class frmDialogAssistantCreation
    Private Sub lbl_Titre_Etape_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then _lastPoint = e.Location
    End Sub
End Class

Partial Class frmDialogAssistantOuvrir
    Private Sub lbl_Titre_Etape_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then _lastPoint = e.Location
    End Sub
End Class

Partial Class frmDialogAssistantEnregistrer
    Private Sub lbl_Titre_Etape_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then _lastPoint = e.Location
    End Sub
End Class

Partial Class frmFichiersRecents
    Private Sub lbl_Titre_Etape_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then _lastPoint = e.Location
    End Sub
End Class
