' Stand-in for the Gantt control of the outside component (NETRONIC.XGantt): printing and export
' through the framework's printing of what the control draws, and the world view (an overview
' window of the whole chart).

Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Partial Public Class VcGantt

#Region "Variables d'impression"

    Private _intPageImprimee As Integer
    Private _blnImpressionPreparee As Boolean
    ' Largeur du diagramme le temps du dessin d'une page (0 : celle du contrôle)
    Private _intLargeurImpression As Integer

#End Region

#Region "Impression"

    Private Function f_Document() As PrintDocument
        If Not _blnImpressionPreparee Then
            _blnImpressionPreparee = True
            AddHandler _oImprimante.Document.BeginPrint, Sub(sender As Object, e As PrintEventArgs) _intPageImprimee = 0
            AddHandler _oImprimante.Document.PrintPage, AddressOf f_Imprimer_Page
        End If
        Return _oImprimante.Document
    End Function

    Public Sub ShowPageSetupDialog()
        Try
            Using oDialogue As New PageSetupDialog
                oDialogue.Document = f_Document()
                oDialogue.ShowDialog(FindForm())
            End Using
        Catch ex As Exception
            Signaler_Erreur(ex)
        End Try
    End Sub

    Public Sub ShowPrintDialog()
        ' Le dialogue d'impression de Mono laisse au document son contrôleur à fenêtre d'état, que
        ' l'aperçu ou l'impression qui suit reprendrait : celui d'avant est remis
        Dim oControleur As PrintController = f_Document().PrintController
        Try
            Using oDialogue As New PrintDialog
                oDialogue.Document = f_Document()
                oDialogue.UseEXDialog = True
                If oDialogue.ShowDialog(FindForm()) = DialogResult.OK Then f_Document().Print()
            End Using
        Catch ex As Exception
            Signaler_Erreur(ex)
        Finally
            f_Document().PrintController = oControleur
        End Try
    End Sub

    Public Sub ShowPrintPreviewDialog()
        ' L'aperçu de Mono prend une page au format du papier sans la tourner : en paysage, le
        ' papier est tourné le temps de l'aperçu ; il laisse au document son contrôleur d'aperçu
        ' (l'impression suivante n'irait pas à l'imprimante) : celui d'avant est remis
        Dim oControleur As PrintController = f_Document().PrintController
        Dim oReglages As PageSettings = f_Document().DefaultPageSettings
        Dim oPapier As PaperSize = Nothing
        Try
            If oReglages.PrinterSettings.IsValid AndAlso oReglages.Landscape Then
                oPapier = oReglages.PaperSize
                oReglages.PaperSize = New PaperSize(oPapier.PaperName, oPapier.Height, oPapier.Width)
                oReglages.Landscape = False
            End If
            Using oDialogue As New PrintPreviewDialog
                oDialogue.Document = f_Document()
                oDialogue.ShowDialog(FindForm())
            End Using
        Catch ex As Exception
            Signaler_Erreur(ex)
        Finally
            If oPapier IsNot Nothing Then
                oReglages.PaperSize = oPapier
                oReglages.Landscape = True
            End If
            f_Document().PrintController = oControleur
        End Try
    End Sub

    ''' <summary>
    ''' Une page : une hauteur de diagramme (toutes les lignes page après page, toute l'échelle de
    ''' temps : la période à imprimer), réduite à la largeur de la page, et le cartouche en bas.
    ''' </summary>
    Private Sub f_Imprimer_Page(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Disposer()
        Dim intHauteurPage As Integer = Math.Max(1, Zone_Diagramme().Height)
        Dim intDecalage As Integer = _intDecalageVertical
        Dim oZone As Rectangle = e.MarginBounds

        ' Cartouche
        Dim lstTextes As New List(Of KeyValuePair(Of String, Font))
        For Each oBoite As VcBorderBox In _oBordure.Boites
            For i As Integer = 1 To CInt(oBoite.Type)
                lstTextes.Add(New KeyValuePair(Of String, Font)(oBoite.Text(i), oBoite.TextFont(i)))
            Next
        Next
        Dim sngCartouche As Single = lstTextes.Sum(Function(t) t.Value.GetHeight(e.Graphics) + 2)
        Dim sngY As Single = oZone.Bottom - sngCartouche
        ' Chaque ligne centrée sur une origine déplacée : l'imprimante de Mono compte en points la
        ' position et la mesure d'un texte donnés en 1/100 de pouce (le cartouche sortait de la page)
        Using oCentre As New StringFormat With {.Alignment = StringAlignment.Center}
            For Each oTexte As KeyValuePair(Of String, Font) In lstTextes
                Dim oEtat As Drawing2D.GraphicsState = e.Graphics.Save()
                e.Graphics.TranslateTransform(oZone.Left + oZone.Width / 2.0F, sngY)
                e.Graphics.DrawString(oTexte.Key, oTexte.Value, Brushes.Black, 0, 0, oCentre)
                e.Graphics.Restore(oEtat)
                sngY += oTexte.Value.GetHeight(e.Graphics) + 2
            Next
        End Using

        ' Diagramme
        Dim dteVue As Date = _dteVue
        Dim intLargeur As Integer = Math.Max(1, CInt(X_Date(_dteEchelleFin, _dteEchelleDebut)))
        Using oImage As New Bitmap(Largeur_Table() + intLargeur, Math.Max(1, ClientSize.Height))
            Try
                _intDecalageVertical = _intPageImprimee * intHauteurPage
                _dteVue = _dteEchelleDebut
                _intLargeurImpression = intLargeur
                Using g As Graphics = Graphics.FromImage(oImage)
                    Dessiner(g)
                End Using
            Finally
                _intDecalageVertical = intDecalage
                _dteVue = dteVue
                _intLargeurImpression = 0
            End Try
            Dim sngEchelle As Single = Math.Min(oZone.Width / CSng(oImage.Width), (oZone.Height - sngCartouche) / CSng(oImage.Height))
            e.Graphics.DrawImage(oImage, oZone.Left, oZone.Top, oImage.Width * sngEchelle, oImage.Height * sngEchelle)
        End Using

        _intPageImprimee += 1
        e.HasMorePages = _intPageImprimee * intHauteurPage < _intHauteurTotale
    End Sub

    ''' <summary>
    ''' Enregistre l'image de la vue actuelle.
    ''' </summary>
    Public Sub ExportGraphicsToFile(ByVal p_strFichier As String, ByVal p_eFormat As VcPrintOutputFormat)
        Using oImage As New Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height))
            Using g As Graphics = Graphics.FromImage(oImage)
                Dessiner(g)
            End Using
            oImage.Save(p_strFichier, ImageFormat.Bmp)
        End Using
    End Sub

#End Region

#Region "Vue globale"

    Friend Sub Signaler_Vue_Globale_Fermee()
        RaiseEvent VcWorldViewClosed(Me, New VcWorldViewClosedEventArgs())
    End Sub

    ''' <summary>
    ''' Dessine le diagramme entier (toute l'échelle, toutes les lignes) dans p_oZone, et le cadre
    ''' de la vue actuelle.
    ''' </summary>
    Friend Sub Dessiner_Apercu(ByVal p_g As Graphics, ByVal p_oZone As Rectangle)
        Disposer()
        p_g.Clear(Color.White)
        Dim dblMinutes As Double = Math.Max(1, (_dteEchelleFin - _dteEchelleDebut).TotalMinutes)
        Dim dblHauteur As Double = Math.Max(1, _intHauteurTotale)
        Dim oCouche As VcLayer = Couche_Principale()
        For Each oLigne As LigneDiagramme In Lignes
            Dim sngY As Single = CSng(p_oZone.Top + oLigne.Y * p_oZone.Height / dblHauteur)
            Dim sngH As Single = CSng(Math.Max(1, oLigne.Hauteur * p_oZone.Height / dblHauteur - 1))
            For Each oNoeud As VcNode In oLigne.NoeudsLigne
                If Debut_Noeud(oNoeud, oCouche) = Date.MinValue Then Continue For
                Dim dblX1 As Double = (Debut_Noeud(oNoeud, oCouche) - _dteEchelleDebut).TotalMinutes * p_oZone.Width / dblMinutes
                Dim dblX2 As Double = (Fin_Noeud(oNoeud, oCouche) - _dteEchelleDebut).TotalMinutes * p_oZone.Width / dblMinutes
                Dim oCouleur As Color = If(oCouche Is Nothing, Color.SteelBlue, Couleur_Couche(oNoeud, oCouche))
                If oCouleur.IsEmpty OrElse oCouleur.A = 0 Then oCouleur = Color.SteelBlue
                Using oPinceau As New SolidBrush(oCouleur)
                    p_g.FillRectangle(oPinceau, CSng(p_oZone.Left + dblX1), sngY, CSng(Math.Max(1, dblX2 - dblX1)), sngH)
                End Using
            Next
        Next
        Dim dteGauche As Date
        Dim dteDroite As Date
        GetCurrentViewDates(dteGauche, dteDroite)
        Dim dblVueX As Double = (dteGauche - _dteEchelleDebut).TotalMinutes * p_oZone.Width / dblMinutes
        Dim dblVueL As Double = (dteDroite - dteGauche).TotalMinutes * p_oZone.Width / dblMinutes
        Dim dblVueY As Double = _intDecalageVertical * p_oZone.Height / dblHauteur
        Dim dblVueH As Double = Zone_Diagramme().Height * p_oZone.Height / dblHauteur
        p_g.DrawRectangle(Pens.Red, CSng(p_oZone.Left + dblVueX), CSng(p_oZone.Top + dblVueY), CSng(Math.Max(2, dblVueL)), CSng(Math.Max(2, dblVueH)))
    End Sub

    ''' <summary>
    ''' Clic dans la vue globale : centre la vue sur la date et la ligne désignées.
    ''' </summary>
    Friend Sub Centrer_Apercu(ByVal p_oZone As Rectangle, ByVal p_oPoint As Point)
        Dim dblMinutes As Double = (_dteEchelleFin - _dteEchelleDebut).TotalMinutes
        ScrollToDate(_dteEchelleDebut.AddMinutes(dblMinutes * (p_oPoint.X - p_oZone.Left) / Math.Max(1, p_oZone.Width)), VcHorizontalAlignment.vcCenterAligned, 0)
        _intDecalageVertical = CInt(_intHauteurTotale * (p_oPoint.Y - p_oZone.Top) / Math.Max(1, p_oZone.Height)) - Zone_Diagramme().Height \ 2
        f_Synchroniser_Defilements()
        Rafraichir(False)
    End Sub

#End Region

End Class

''' <summary>
''' Vue globale : une fenêtre flottante (coordonnées de l'écran) qui montre tout le diagramme ;
''' un clic y centre la vue ; la fermer l'annonce par VcWorldViewClosed.
''' </summary>
Public Class VcWorldView

    Private ReadOnly _oGantt As VcGantt
    Private _oFenetre As Form
    Private _oApercu As Panel
    Private _oLimites As New Rectangle(0, 0, 800, 150)
    Private _eDefilement As VcWorldViewScrollBarMode = VcWorldViewScrollBarMode.vcWVScrollBarsOff
    ''' <summary>Hauteur minimale d'une ligne dans la vue, avec barres de défilement.</summary>
    Private Const PIXELS_LIGNE_MINI As Integer = 3

    Friend Sub New(ByVal p_oGantt As VcGantt)
        _oGantt = p_oGantt
    End Sub

#Region "Propriétés"

    Public Property Visible() As Boolean
        Get
            Return _oFenetre IsNot Nothing AndAlso _oFenetre.Visible
        End Get
        Set(ByVal value As Boolean)
            If value Then
                f_Fenetre().Bounds = _oLimites
                If Not _oFenetre.Visible Then _oFenetre.Show(_oGantt.FindForm())
                f_Dimensionner()
            ElseIf _oFenetre IsNot Nothing Then
                _oFenetre.Hide()
            End If
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _oLimites.X
        End Get
        Set(ByVal value As Integer)
            _oLimites.X = value
            f_Placer()
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _oLimites.Y
        End Get
        Set(ByVal value As Integer)
            _oLimites.Y = value
            f_Placer()
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _oLimites.Width
        End Get
        Set(ByVal value As Integer)
            _oLimites.Width = value
            f_Placer()
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _oLimites.Height
        End Get
        Set(ByVal value As Integer)
            _oLimites.Height = value
            f_Placer()
        End Set
    End Property

    ''' <summary>
    ''' Avec barres : chaque ligne garde quelques pixels et la vue défile ; sans : tout tient.
    ''' </summary>
    Public Property ScrollBarMode() As VcWorldViewScrollBarMode
        Get
            Return _eDefilement
        End Get
        Set(ByVal value As VcWorldViewScrollBarMode)
            _eDefilement = value
            f_Dimensionner()
        End Set
    End Property

#End Region

#Region "Fenêtre"

    Private Function f_Fenetre() As Form
        If _oFenetre Is Nothing Then
            _oFenetre = New Form With {.FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False, _
                                       .StartPosition = FormStartPosition.Manual, .Text = _oGantt.Name}
            _oApercu = New Panel With {.Dock = DockStyle.Fill}
            Dim oToile As New PictureBox With {.Location = Point.Empty}
            _oApercu.Controls.Add(oToile)
            _oFenetre.Controls.Add(_oApercu)
            AddHandler oToile.Paint, Sub(sender As Object, e As PaintEventArgs) _oGantt.Dessiner_Apercu(e.Graphics, oToile.ClientRectangle)
            AddHandler oToile.MouseClick, Sub(sender As Object, e As MouseEventArgs) _oGantt.Centrer_Apercu(oToile.ClientRectangle, e.Location)
            AddHandler _oApercu.Resize, Sub(sender As Object, e As EventArgs) f_Dimensionner()
            AddHandler _oFenetre.FormClosing, AddressOf f_Fenetre_FormClosing
        End If
        Return _oFenetre
    End Function

    ' Fermée par l'utilisateur : cachée, et annoncée.
    Private Sub f_Fenetre_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If e.CloseReason <> CloseReason.UserClosing Then Return
        e.Cancel = True
        _oFenetre.Hide()
        _oGantt.Signaler_Vue_Globale_Fermee()
    End Sub

    Private Sub f_Placer()
        If _oFenetre IsNot Nothing Then _oFenetre.Bounds = _oLimites
    End Sub

    ' Taille de la toile : la vue, ou plus haute avec barres de défilement.
    Private Sub f_Dimensionner()
        If _oApercu Is Nothing OrElse _oApercu.Controls.Count = 0 Then Return
        Dim oToile As Control = _oApercu.Controls(0)
        Dim intHauteur As Integer = _oApercu.ClientSize.Height
        _oApercu.AutoScroll = (_eDefilement = VcWorldViewScrollBarMode.vcWVScrollBarsOn)
        If _oApercu.AutoScroll Then
            Dim intLignes As Integer = _oGantt.Lignes.Count
            intHauteur = Math.Max(intHauteur, intLignes * PIXELS_LIGNE_MINI)
        End If
        oToile.Size = New Size(Math.Max(1, _oApercu.ClientSize.Width), Math.Max(1, intHauteur))
        oToile.Invalidate()
    End Sub

    Friend Sub Rafraichir()
        If _oFenetre IsNot Nothing AndAlso _oFenetre.Visible AndAlso _oApercu.Controls.Count > 0 Then _oApercu.Controls(0).Invalidate()
    End Sub

    Friend Sub Fermer()
        If _oFenetre IsNot Nothing Then _oFenetre.Dispose()
        _oFenetre = Nothing
    End Sub

#End Region

End Class
