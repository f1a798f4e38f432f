Namespace CalreVo.Kernel

    ''' <summary>
    ''' Sélecteur de couleur : les couleurs d'une palette, plus le choix libre d'une autre couleur.
    ''' OK rend la couleur choisie dans CouleurChoisie.
    ''' </summary>
    Public Class frmColorPicker
        Inherits Form

#Region " Déclarations "

        ''' <summary>
        ''' Each palette swatch is a square of this many pixels, so the grid is
        ''' cst_COULEURS_PAR_LIGNE times 24 pixels wide and 24 pixels per row high.
        ''' </summary>
        Private Const cst_TAILLE_CASE As Integer = 24
        Private Const cst_MARGE As Integer = 10

        Friend WithEvents pan_Couleurs As Panel
        Friend WithEvents pic_Choix As PictureBox
        Friend WithEvents btn_Autre As Button
        Friend WithEvents btn_OK As Button
        Friend WithEvents btn_Annuler As Button

        ''' <summary>
        ''' Holds the chosen colour. Formulaire_Configurer sets it through f_Choisir, and
        ''' CouleurChoisie reads it after the dialog closes.
        ''' </summary>
        Private _CouleurChoisie As Color = Color.White

#End Region

#Region " Constructeur "

        ''' <summary>
        ''' Only the controls and their dialog roles are set up here. Their sizes, their positions
        ''' and the form's client size are set later by f_Agencer, which Formulaire_Configurer
        ''' calls.
        ''' </summary>
        Public Sub New()
            Me.pan_Couleurs = New Panel
            Me.pic_Choix = New PictureBox
            Me.btn_Autre = New Button
            Me.btn_OK = New Button
            Me.btn_Annuler = New Button
            Me.SuspendLayout()

            Me.pan_Couleurs.Location = New Point(cst_MARGE, cst_MARGE)
            Me.pic_Choix.BorderStyle = BorderStyle.FixedSingle
            Me.btn_Autre.Text = "Autre couleur…"
            Me.btn_OK.Text = "OK"
            Me.btn_OK.DialogResult = DialogResult.OK
            Me.btn_Annuler.Text = "Annuler"
            Me.btn_Annuler.DialogResult = DialogResult.Cancel

            Me.Controls.AddRange(New Control() {Me.pan_Couleurs, Me.pic_Choix, Me.btn_Autre, Me.btn_OK, Me.btn_Annuler})
            Me.AcceptButton = Me.btn_OK
            Me.CancelButton = Me.btn_Annuler
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Text = "Couleur"
            Me.ResumeLayout(False)
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Couleur choisie (la couleur de départ tant que rien n'est choisi).
        ''' </summary>
        Public ReadOnly Property CouleurChoisie() As Color
            Get
                Return _CouleurChoisie
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Présente les couleurs de p_oPalette, p_Couleur étant la couleur de départ.
        ''' </summary>
        Public Sub Formulaire_Configurer(ByVal p_oPalette As claPalette, ByVal p_Couleur As Color)
            Dim l_intIdx As Integer = 0

            ' Removes the swatches of an earlier configuration so that a second call does not add
            ' a second grid.
            Me.pan_Couleurs.Controls.Clear()
            If p_oPalette IsNot Nothing Then
                For Each l_oCouleur As claCouleur In p_oPalette.Couleurs.Values
                    Dim l_lblCase As New Label

                    l_lblCase.BorderStyle = BorderStyle.FixedSingle
                    l_lblCase.BackColor = l_oCouleur.Color
                    ' The Tag keeps the colour so that the click handlers can read it back from
                    ' the label that sent the event.
                    l_lblCase.Tag = l_oCouleur.Color
                    ' Swatch index i goes to column i Mod cst_COULEURS_PAR_LIGNE and row i \
                    ' cst_COULEURS_PAR_LIGNE. For example, with 8 per row, index 9 sits at (24,
                    ' 24).
                    l_lblCase.SetBounds((l_intIdx Mod claPalette.cst_COULEURS_PAR_LIGNE) * cst_TAILLE_CASE, (l_intIdx \ claPalette.cst_COULEURS_PAR_LIGNE) * cst_TAILLE_CASE, cst_TAILLE_CASE, cst_TAILLE_CASE)
                    AddHandler l_lblCase.Click, AddressOf f_Case_Click
                    AddHandler l_lblCase.DoubleClick, AddressOf f_Case_DoubleClick
                    Me.pan_Couleurs.Controls.Add(l_lblCase)
                    l_intIdx += 1
                Next
            End If
            ' The row count is the item count divided by the row length, rounded up, and never
            ' less than 1. For example, 17 colours at 8 per row give (17+7)\8 = 3 rows. An empty
            ' or missing palette still gets one row of space.
            f_Agencer(Math.Max(1, (l_intIdx + claPalette.cst_COULEURS_PAR_LIGNE - 1) \ claPalette.cst_COULEURS_PAR_LIGNE))
            ' The starting colour becomes the choice even if it is not in the palette.
            f_Choisir(p_Couleur)
        End Sub

        ' Place la grille de p_intLignes lignes, l'aperçu et les boutons
        Private Sub f_Agencer(ByVal p_intLignes As Integer)
            Dim l_intLargeur As Integer = claPalette.cst_COULEURS_PAR_LIGNE * cst_TAILLE_CASE
            ' Top of the preview row, below the grid and one margin. For example, 3 rows give 10 +
            ' 72 + 10 = 92.
            Dim l_intHaut As Integer = cst_MARGE + p_intLignes * cst_TAILLE_CASE + cst_MARGE

            Me.pan_Couleurs.Size = New Size(l_intLargeur, p_intLignes * cst_TAILLE_CASE)
            Me.pic_Choix.SetBounds(cst_MARGE, l_intHaut, 40, 26)
            ' Starts after the 40-pixel preview and a 10-pixel gap, and takes the rest of the grid
            ' width.
            Me.btn_Autre.SetBounds(cst_MARGE + 50, l_intHaut, l_intLargeur - 50, 26)
            ' OK and Cancel are right-aligned under the grid: Cancel ends at the grid's right
            ' edge, and OK sits 90 pixels to its left.
            Me.btn_OK.SetBounds(cst_MARGE + l_intLargeur - 170, l_intHaut + 36, 80, 26)
            Me.btn_Annuler.SetBounds(cst_MARGE + l_intLargeur - 80, l_intHaut + 36, 80, 26)
            Me.ClientSize = New Size(l_intLargeur + 2 * cst_MARGE, l_intHaut + 36 + 26 + cst_MARGE)
        End Sub

        ''' <summary>
        ''' This is the only place that changes the choice, so the field and the preview always
        ''' agree.
        ''' </summary>
        Private Sub f_Choisir(ByVal p_Couleur As Color)
            _CouleurChoisie = p_Couleur
            Me.pic_Choix.BackColor = p_Couleur
        End Sub

        Private Sub f_Case_Click(ByVal sender As Object, ByVal e As EventArgs)
            f_Choisir(CType(CType(sender, Label).Tag, Color))
        End Sub

        Private Sub f_Case_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            f_Choisir(CType(CType(sender, Label).Tag, Color))
            ' Setting DialogResult on the modal form closes it, so a double click chooses the
            ' colour and confirms it at once.
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub btn_Autre_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Autre.Click
            ' The system colour dialog starts from the current choice. If it is cancelled, the
            ' choice stays as it was.
            Using l_dlgCouleur As New ColorDialog
                l_dlgCouleur.Color = _CouleurChoisie
                l_dlgCouleur.FullOpen = True
                If l_dlgCouleur.ShowDialog(Me) = DialogResult.OK Then f_Choisir(l_dlgCouleur.Color)
            End Using
        End Sub

#End Region

    End Class

End Namespace
