Namespace CalreVo.Tools

    ''' <summary>
    ''' Outils divers : saisie d'un texte, contrôle des noms de fichiers et de chemins.
    ''' </summary>
    Public NotInheritable Class Divers

        ''' <summary>
        ''' Demande un texte à l'utilisateur ; renvoie le texte saisi, ou "" s'il annule.
        ''' p_intLargeur : largeur de la zone de saisie.
        ''' </summary>
        Public Shared Function InputBox(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_strDefaut As String, _
                                 ByVal p_strOK As String, ByVal p_strAnnuler As String, ByVal p_intLargeur As Integer) As String
            Using l_frmSaisie As New Form
                Dim l_lblMessage As New Label
                Dim l_txtSaisie As New TextBox
                Dim l_btnOK As New Button
                Dim l_btnAnnuler As New Button
                Dim l_intLargeur As Integer = Math.Max(p_intLargeur, 2 * 90)

                l_lblMessage.Text = p_strMessage
                l_lblMessage.SetBounds(12, 12, l_intLargeur, 34)
                l_txtSaisie.Text = p_strDefaut
                l_txtSaisie.SetBounds(12, 50, l_intLargeur, 20)
                l_btnOK.Text = p_strOK
                l_btnOK.DialogResult = DialogResult.OK
                l_btnOK.SetBounds(12 + l_intLargeur - 170, 80, 80, 26)
                l_btnAnnuler.Text = p_strAnnuler
                l_btnAnnuler.DialogResult = DialogResult.Cancel
                l_btnAnnuler.SetBounds(12 + l_intLargeur - 80, 80, 80, 26)

                l_frmSaisie.Text = p_strTitre
                l_frmSaisie.ClientSize = New Size(l_intLargeur + 24, 118)
                l_frmSaisie.Controls.AddRange(New Control() {l_lblMessage, l_txtSaisie, l_btnOK, l_btnAnnuler})
                l_frmSaisie.AcceptButton = l_btnOK
                l_frmSaisie.CancelButton = l_btnAnnuler
                l_frmSaisie.FormBorderStyle = FormBorderStyle.FixedDialog
                l_frmSaisie.MaximizeBox = False
                l_frmSaisie.MinimizeBox = False
                l_frmSaisie.ShowInTaskbar = False
                l_frmSaisie.StartPosition = FormStartPosition.CenterParent

                If l_frmSaisie.ShowDialog() = DialogResult.OK Then Return l_txtSaisie.Text
                Return ""
            End Using
        End Function

        ''' <summary>
        ''' Vrai si le nom de fichier ne contient aucun caractère interdit.
        ''' </summary>
        Public Shared Function Valide_Fichier(ByVal p_strNom As String) As Boolean
            If p_strNom Is Nothing Then Return False
            Return p_strNom.IndexOfAny(CalreVo.Kernel.FileTools.cst_CARACTERES_INTERDITS) < 0 AndAlso Not p_strNom.Any(AddressOf Char.IsControl)
        End Function

        ''' <summary>
        ''' Vrai si chaque élément du chemin est un nom de fichier valide ; le premier peut être un
        ''' lecteur ("C:") et un chemin réseau commence par "\\".
        ''' </summary>
        Public Shared Function Valide_Chemin(ByVal p_strChemin As String) As Boolean
            Dim l_tabElements() As String

            If p_strChemin Is Nothing OrElse p_strChemin.Trim.Length = 0 Then Return False
            l_tabElements = p_strChemin.Split("\"c, "/"c)
            For l_intIdx As Integer = 0 To l_tabElements.Length - 1
                Dim l_strElement As String = l_tabElements(l_intIdx)

                If l_intIdx = 0 AndAlso l_strElement.Length = 2 AndAlso Char.IsLetter(l_strElement(0)) AndAlso l_strElement(1) = ":"c Then Continue For
                If Not Valide_Fichier(l_strElement) Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
