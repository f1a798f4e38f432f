Imports System.Drawing.Printing
Imports CalreVo.Kernel

''' <summary>
''' Impression des écrans (listes, calendriers, graphiques) : mise en page, aperçu, impression
''' directe, et pour chaque page le titre, le pied de page (date, page) et l'échelle qui fait
''' tenir le contenu dans la largeur des marges. Le contenu d'une page avance par paragraphes à
''' partir de l'ordonnée Y.
''' </summary>
Public Class claWinPrint

#Region "Déclarations"
    Private _oBag As claBag
    Private WithEvents _oDocument As PrintDocument
    Private _intPage As Integer = 0
    Private _intParagraphe As Integer = 0
    Private _intY As Integer = 0
    Private _sngEchelle As Single = 1
    Private _oMarges As Rectangle
    Private _blnAjustementVisible As Boolean = False

    ' Police du titre et du pied de page
    Private Shared ReadOnly _oPoliceTitre As New Font("Arial", 12, FontStyle.Bold)
    Private Shared ReadOnly _oPolicePied As New Font("Arial", 8, FontStyle.Regular)
#End Region

#Region "Constructeur"
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oDocument As PrintDocument)
        _oBag = p_oBag
        _oDocument = p_oDocument
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>Mise en page du document.</summary>
    Public ReadOnly Property PageSettings() As PageSettings
        Get
            Return _oDocument.DefaultPageSettings
        End Get
    End Property

    ''' <summary>Vrai : l'aperçu propose d'ajuster le zoom de la page.</summary>
    Public Property AdjustmentVisible() As Boolean
        Get
            Return _blnAjustementVisible
        End Get
        Set(ByVal value As Boolean)
            _blnAjustementVisible = value
        End Set
    End Property

    ''' <summary>Paragraphe de la page en cours (0 : le premier).</summary>
    Public ReadOnly Property Paragraph() As Integer
        Get
            Return _intParagraphe
        End Get
    End Property

    ''' <summary>Ordonnée où le contenu suivant commence.</summary>
    Public Property Y() As Integer
        Get
            Return _intY
        End Get
        Set(ByVal value As Integer)
            _intY = value
        End Set
    End Property

    ''' <summary>Échelle du contenu (Ajuster_Echelle_Impression).</summary>
    Public ReadOnly Property PrintScale() As Single
        Get
            Return _sngEchelle
        End Get
    End Property

    ''' <summary>Zone imprimable de la page en cours.</summary>
    Public ReadOnly Property MarginBounds() As Rectangle
        Get
            Return _oMarges
        End Get
    End Property
#End Region

#Region "Pages"
    ''' <summary>Page suivante : son contenu repart du haut de la zone imprimable.</summary>
    Public Sub NewPage()
        _intPage += 1
        _intY = _oMarges.Top
    End Sub

    ''' <summary>Paragraphe suivant de la page.</summary>
    Public Sub NextParagraph()
        _intParagraphe += 1
    End Sub

    ''' <summary>Échelle 1 et zone imprimable de la page p_e.</summary>
    Public Sub Reinitialiser_Echelle_et_Marges(ByVal p_e As PrintPageEventArgs)
        p_e.Graphics.ResetTransform()
        _sngEchelle = 1
        _oMarges = p_e.MarginBounds
        If _intY < _oMarges.Top Then _intY = _oMarges.Top
    End Sub

    ''' <summary>
    ''' Échelle qui fait tenir un contenu de p_intLargeur sur p_intHauteur dans la largeur de la
    ''' zone imprimable (jamais agrandi).
    ''' </summary>
    Public Sub Ajuster_Echelle_Impression(ByVal p_e As PrintPageEventArgs, ByVal p_intLargeur As Integer, ByVal p_intHauteur As Integer)
        _oMarges = p_e.MarginBounds
        If p_intLargeur <= 0 Then
            _sngEchelle = 1
        Else
            _sngEchelle = Math.Min(1.0!, CSng(_oMarges.Width / p_intLargeur))
        End If
    End Sub

    ''' <summary>
    ''' Titre centré au-dessus de la zone imprimable, comme le pied de page dessous : le contenu
    ''' (une grille part du haut de la zone) commence en haut de la zone.
    ''' </summary>
    Public Sub Imprimer_Titre(ByVal p_e As PrintPageEventArgs, ByVal p_strTitre As String)
        Dim l_oTaille As SizeF = p_e.Graphics.MeasureString(p_strTitre, _oPoliceTitre)

        _oMarges = p_e.MarginBounds
        p_e.Graphics.DrawString(p_strTitre, _oPoliceTitre, Brushes.Black, _oMarges.Left + (_oMarges.Width - l_oTaille.Width) / 2, _oMarges.Top - l_oTaille.Height - DPPrint_Marge_Bas_Ligne)
        _intY = _oMarges.Top
    End Sub

    ''' <summary>
    ''' Pied de page sous la zone imprimable : date d'impression à gauche, numéro de page à droite,
    ''' précédés d'un trait si p_blnTrait.
    ''' </summary>
    Public Sub Imprimer_bas_page(ByVal p_e As PrintPageEventArgs, ByVal p_blnTrait As Boolean)
        Dim l_strDate As String = Now.ToString("g")
        Dim l_strPage As String = "Page " & _intPage.ToString
        Dim l_intY As Integer = p_e.MarginBounds.Bottom + DPPrint_Marge_Bas_Ligne

        If _oBag IsNot Nothing Then l_strPage = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "Page %1", _intPage)
        If p_blnTrait Then p_e.Graphics.DrawLine(Pens.Black, p_e.MarginBounds.Left, l_intY, p_e.MarginBounds.Right, l_intY)
        p_e.Graphics.DrawString(l_strDate, _oPolicePied, Brushes.Black, p_e.MarginBounds.Left, l_intY + 2)
        p_e.Graphics.DrawString(l_strPage, _oPolicePied, Brushes.Black, _
                                p_e.MarginBounds.Right - p_e.Graphics.MeasureString(l_strPage, _oPolicePied).Width, l_intY + 2)
    End Sub
#End Region

#Region "Impression"
    ''' <summary>Mise en page du document.</summary>
    Public Sub Configurer_Impression()
        Using l_oDialogue As New PageSetupDialog
            l_oDialogue.Document = _oDocument
            l_oDialogue.ShowDialog()
        End Using
    End Sub

    ''' <summary>Aperçu avant impression du document.</summary>
    Public Sub Ouvrir_Apercu()
        ' L'aperçu et le dialogue d'impression de Mono laissent au document leur contrôleur, que
        ' l'impression ou l'aperçu qui suit reprendrait : celui d'avant est remis
        Dim l_oControleur As PrintController = _oDocument.PrintController
        Using l_oApercu As New PrintPreviewDialog
            l_oApercu.Document = _oDocument
            l_oApercu.UseAntiAlias = True
            If Not _blnAjustementVisible Then l_oApercu.PrintPreviewControl.Zoom = 1
            l_oApercu.ShowDialog()
        End Using
        _oDocument.PrintController = l_oControleur
    End Sub

    ''' <summary>
    ''' Impression du document après le choix de l'imprimante, ses pages dessinées sur une image
    ''' comme dans l'aperçu (claControleurImage).
    ''' </summary>
    Public Sub Impression_Directe()
        Dim l_oControleur As PrintController = _oDocument.PrintController
        Using l_oDialogue As New PrintDialog
            l_oDialogue.Document = _oDocument
            l_oDialogue.UseEXDialog = True
            If l_oDialogue.ShowDialog() = DialogResult.OK Then
                _oDocument.PrintController = New claControleurImage(_oDocument.PrintController)
                _oDocument.Print()
            End If
        End Using
        _oDocument.PrintController = l_oControleur
    End Sub

    ''' <summary>
    ''' Contrôleur de l'impression directe : chaque page est dessinée, comme dans l'aperçu, sur une
    ''' image d'un pixel par 1/100 de pouce, posée ensuite sur la page de l'imprimante. Celle de
    ''' Mono place un texte donné en 1/100 de pouce comme s'il l'était en points et n'imprime pas
    ''' un texte donné dans un rectangle ; traits et images y sont à leur place.
    ''' </summary>
    Private Class claControleurImage
        Inherits PrintController

        Private _oControleur As PrintController
        Private _oPage As Graphics
        Private _oImage As Bitmap
        Private _oGraphique As Graphics

        Public Sub New(ByVal p_oControleur As PrintController)
            _oControleur = p_oControleur
        End Sub

        Public Overrides Sub OnStartPrint(ByVal p_oDocument As PrintDocument, ByVal p_e As PrintEventArgs)
            _oControleur.OnStartPrint(p_oDocument, p_e)
        End Sub

        Public Overrides Function OnStartPage(ByVal p_oDocument As PrintDocument, ByVal p_e As PrintPageEventArgs) As Graphics
            ' Un carré du grand côté du papier : la page y tient en portrait comme en paysage (les
            ' limites de page que donne Mono sont celles du papier en portrait)
            Dim l_intCote As Integer = Math.Max(p_e.PageBounds.Width, p_e.PageBounds.Height)
            _oPage = _oControleur.OnStartPage(p_oDocument, p_e)
            _oImage = New Bitmap(l_intCote, l_intCote, Imaging.PixelFormat.Format24bppRgb)
            _oGraphique = Graphics.FromImage(_oImage)
            _oGraphique.Clear(Color.White)
            Return _oGraphique
        End Function

        Public Overrides Sub OnEndPage(ByVal p_oDocument As PrintDocument, ByVal p_e As PrintPageEventArgs)
            _oGraphique.Dispose()
            _oPage.DrawImage(_oImage, 0, 0, _oImage.Width, _oImage.Height)
            _oImage.Dispose()
            _oControleur.OnEndPage(p_oDocument, p_e)
        End Sub

        Public Overrides Sub OnEndPrint(ByVal p_oDocument As PrintDocument, ByVal p_e As PrintEventArgs)
            _oControleur.OnEndPrint(p_oDocument, p_e)
        End Sub
    End Class
#End Region

#Region "Evènements"
    ' Chaque impression repart de la première page et du premier paragraphe
    Private Sub _oDocument_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles _oDocument.BeginPrint
        _intPage = 0
        _intParagraphe = 0
        _sngEchelle = 1
        _oMarges = _oDocument.DefaultPageSettings.Bounds
    End Sub
#End Region

End Class

''' <summary>
''' Constantes de mise en page des impressions.
''' </summary>
Public Module ImpressionConstantes
    ''' <summary>Espace sous une ligne imprimée avant le contenu suivant.</summary>
    Public Const DPPrint_Marge_Bas_Ligne As Integer = 5
End Module
