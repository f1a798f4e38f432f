Imports System.Drawing.Drawing2D

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Sélecteur de motif : aucun motif (-1) ou l'une des hachures HatchStyle. OK rend le motif
    ''' choisi dans MotifChoisi.
    ''' </summary>
    Public Class frmHatchPicker
        Inherits Form

#Region " Déclarations "

        ''' <summary>
        ''' Cells are spaced 28 pixels apart but drawn 26 pixels wide, which leaves a 2-pixel gap
        ''' between neighbours.
        ''' </summary>
        Private Const cst_TAILLE_CASE As Integer = 28
        Private Const cst_CASES_PAR_LIGNE As Integer = 9
        Private Const cst_MARGE As Integer = 10

        Friend WithEvents pan_Motifs As Panel
        Friend WithEvents btn_OK As Button
        Friend WithEvents btn_Annuler As Button

        ''' <summary>
        ''' Starts at no pattern (eMotifCouleur.Aucun cast to HatchStyle), so Aucun and the real
        ''' hatch styles can share one value type.
        ''' </summary>
        Private _MotifChoisi As HatchStyle = CType(eMotifCouleur.Aucun, HatchStyle)

#End Region

#Region " Constructeur "

        Public Sub New()
            Dim l_intLignes As Integer

            Me.pan_Motifs = New Panel
            Me.btn_OK = New Button
            Me.btn_Annuler = New Button
            Me.SuspendLayout()

            ' Une case "aucun motif" puis une case par hachure
            For l_intMotif As Integer = eMotifCouleur.Aucun To HatchStyle.SolidDiamond
                Dim l_picCase As New PictureBox
                ' The index is taken relative to Aucun, so the "no pattern" cell is at index 0 in
                ' the top-left corner.
                Dim l_intIdx As Integer = l_intMotif - eMotifCouleur.Aucun

                l_picCase.Tag = CType(l_intMotif, HatchStyle)
                ' Index i goes to column i Mod 9 and row i \ 9. For example, index 10 sits at (28,
                ' 28).
                l_picCase.SetBounds((l_intIdx Mod cst_CASES_PAR_LIGNE) * cst_TAILLE_CASE, (l_intIdx \ cst_CASES_PAR_LIGNE) * cst_TAILLE_CASE, cst_TAILLE_CASE - 2, cst_TAILLE_CASE - 2)
                AddHandler l_picCase.Paint, AddressOf f_Case_Paint
                AddHandler l_picCase.Click, AddressOf f_Case_Click
                AddHandler l_picCase.DoubleClick, AddressOf f_Case_DoubleClick
                Me.pan_Motifs.Controls.Add(l_picCase)
                ' Overwritten on every pass, so after the loop it holds the row of the last cell
                ' plus one. For example, 54 cells give 53\9 + 1 = 6 rows.
                l_intLignes = l_intIdx \ cst_CASES_PAR_LIGNE + 1
            Next

            Me.pan_Motifs.SetBounds(cst_MARGE, cst_MARGE, cst_CASES_PAR_LIGNE * cst_TAILLE_CASE, l_intLignes * cst_TAILLE_CASE)
            Me.btn_OK.Text = "OK"
            Me.btn_OK.DialogResult = DialogResult.OK
            ' Both buttons are right-aligned one margin below the grid: Cancel ends at the grid's
            ' right edge, and OK sits 90 pixels to its left.
            Me.btn_OK.SetBounds(Me.pan_Motifs.Right - 170, Me.pan_Motifs.Bottom + cst_MARGE, 80, 26)
            Me.btn_Annuler.Text = "Annuler"
            Me.btn_Annuler.DialogResult = DialogResult.Cancel
            Me.btn_Annuler.SetBounds(Me.pan_Motifs.Right - 80, Me.pan_Motifs.Bottom + cst_MARGE, 80, 26)

            Me.Controls.AddRange(New Control() {Me.pan_Motifs, Me.btn_OK, Me.btn_Annuler})
            ' The form is sized from the placed controls plus one margin, so it grows with the
            ' number of rows.
            Me.ClientSize = New Size(Me.pan_Motifs.Right + cst_MARGE, Me.btn_OK.Bottom + cst_MARGE)
            Me.AcceptButton = Me.btn_OK
            Me.CancelButton = Me.btn_Annuler
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Text = "Motif"
            Me.ResumeLayout(False)
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Motif choisi ; -1 (eMotifCouleur.Aucun) pour aucun motif.
        ''' </summary>
        Public ReadOnly Property MotifChoisi() As HatchStyle
            Get
                Return _MotifChoisi
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' p_Motif : motif de départ (-1 pour aucun).
        ''' </summary>
        Public Sub Formulaire_Configurer(ByVal p_Motif As HatchStyle)
            _MotifChoisi = p_Motif
            ' Redraws every cell so the selection frame moves to the starting pattern.
            Me.pan_Motifs.Invalidate(True)
        End Sub

        Private Sub f_Case_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim l_picCase As PictureBox = CType(sender, PictureBox)
            Dim l_Motif As HatchStyle = CType(l_picCase.Tag, HatchStyle)

            ' Each cell is filled with the brush that claCouleur builds from white for that cell's
            ' style. The Using block disposes the brush after each paint.
            Using l_oPinceau As Brush = New claCouleur(Color.White.ToArgb).GetBrush(l_Motif)
                e.Graphics.FillRectangle(l_oPinceau, l_picCase.ClientRectangle)
            End Using
            ' Le motif choisi est encadré
            Using l_oCrayon As New Pen(If(l_Motif = _MotifChoisi, Color.Red, Color.Gray), If(l_Motif = _MotifChoisi, 3, 1))
                ' The frame is drawn at width minus 1 and height minus 1 because DrawRectangle
                ' also covers its right and bottom edges.
                e.Graphics.DrawRectangle(l_oCrayon, 0, 0, l_picCase.Width - 1, l_picCase.Height - 1)
            End Using
        End Sub

        Private Sub f_Case_Click(ByVal sender As Object, ByVal e As EventArgs)
            _MotifChoisi = CType(CType(sender, PictureBox).Tag, HatchStyle)
            ' All cells are redrawn, not just the clicked one, so the previous selection loses its
            ' red frame.
            Me.pan_Motifs.Invalidate(True)
        End Sub

        Private Sub f_Case_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            ' Reuses the click logic, then closes the modal form with OK.
            f_Case_Click(sender, e)
            Me.DialogResult = DialogResult.OK
        End Sub

#End Region

    End Class

End Namespace
