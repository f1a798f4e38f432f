Imports System.ComponentModel

''' <summary>
''' Bloc-notes en texte enrichi : un libellé à gauche, puis une barre d'outils (style normal ou
''' titre, gras, italique, souligné, surbrillance, couleur, puces, copier, couper, coller,
''' supprimer, liens vers des fichiers) au-dessus de la zone de texte VsRichTextBox1. La zone
''' commence à BoxLeft et va jusqu'au bord droit (BoxLeft à -1 : largeur BoxWidth contre le bord
''' droit). Des fichiers déposés sur la zone (AllowDrop) y sont ajoutés comme liens.
''' </summary>
Public Class VSNotePad
    Inherits VSLibelleBase

#Region "Enumérations"

    ''' <summary>
    ''' Boutons de la barre d'outils.
    ''' </summary>
    Public Enum eVSNotePadControl
        ''' <summary>
        ''' These values are the keys of _tabBoutons. InitializeComponent gives each of the 12
        ''' values exactly one toolbar item, with ButtonStyle as the Style drop-down, so SetToolTip
        ''' works for every named value.
        ''' </summary>
        ButtonStyle = 0
        ButtonBold = 1
        ButtonItalic = 2
        ButtonUnderline = 3
        ButtonHighlight = 4
        ButtonForeColor = 5
        ButtonBullets = 6
        ButtonCopy = 7
        ButtonCut = 8
        ButtonPaste = 9
        ButtonDelete = 10
        ButtonHyperlink = 11
    End Enum

#End Region

#Region "Déclarations"

    ''' <summary>
    ''' Taille du style Titre par rapport au style Normal.
    ''' </summary>
    Private Const c_sngEchelleTitre As Single = 1.4F

    ''' <summary>
    ''' WithEvents is needed for the Handles clauses of the drag and drop handlers below.
    ''' </summary>
    Private WithEvents _rtbTexte As VSRichTextBox
    Private WithEvents _tlsOutils As ToolStrip
    Private _lblBarre As ToolStripLabel
    Private WithEvents _ddbStyle As ToolStripDropDownButton
    ''' <summary>
    ''' The dictionary is filled once, in InitializeComponent. Dictionary.Add throws on a duplicate
    ''' key, so each button may be added only once.
    ''' </summary>
    Private _tabBoutons As New Dictionary(Of eVSNotePadControl, ToolStripItem)
    ''' <summary>
    ''' The panel holds the toolbar, docked Top, and the text, filling the rest. OnLayout sets its
    ''' bounds, and OnPaint draws the label in the space to its left.
    ''' </summary>
    Private _pnlBoite As Panel


#End Region

#Region "Constructeurs"

    ''' <summary>
    ''' The toolbar and text area are built before any property is set, because the setters and
    ''' f_Appliquer_Lecture_Seule work on those controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        _rtbTexte = New VSRichTextBox
        _tlsOutils = New ToolStrip
        _pnlBoite = New Panel
        Me.SuspendLayout()
        _lblBarre = New ToolStripLabel("")
        _tlsOutils.Items.Add(_lblBarre)
        _ddbStyle = New ToolStripDropDownButton("Style")
        _ddbStyle.DropDownItems.Add("Normal", Nothing, AddressOf Me.f_Style_Normal)
        _ddbStyle.DropDownItems.Add("Titre", Nothing, AddressOf Me.f_Style_Titre)
        _tlsOutils.Items.Add(_ddbStyle)
        _tabBoutons.Add(eVSNotePadControl.ButtonStyle, _ddbStyle)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonBold, "G", AddressOf Me.f_Gras)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonItalic, "I", AddressOf Me.f_Italique)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonUnderline, "S", AddressOf Me.f_Souligne)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonHighlight, "ab", AddressOf Me.f_Surbrillance)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonForeColor, "A", AddressOf Me.f_Couleur)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonBullets, "•", AddressOf Me.f_Puces)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonCopy, "Copier", AddressOf Me.f_Copier)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonCut, "Couper", AddressOf Me.f_Couper)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonPaste, "Coller", AddressOf Me.f_Coller)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonDelete, "X", AddressOf Me.f_Supprimer)
        f_Ajouter_Bouton(eVSNotePadControl.ButtonHyperlink, "@", AddressOf Me.f_Lien)
        CType(_tabBoutons(eVSNotePadControl.ButtonBold), ToolStripButton).Font = New Font(_tlsOutils.Font, FontStyle.Bold)
        CType(_tabBoutons(eVSNotePadControl.ButtonItalic), ToolStripButton).Font = New Font(_tlsOutils.Font, FontStyle.Italic)
        CType(_tabBoutons(eVSNotePadControl.ButtonUnderline), ToolStripButton).Font = New Font(_tlsOutils.Font, FontStyle.Underline)
        _tlsOutils.GripStyle = ToolStripGripStyle.Hidden
        _tlsOutils.Dock = DockStyle.Top
        _rtbTexte.Name = "VsRichTextBox1"
        _rtbTexte.Dock = DockStyle.Fill
        _pnlBoite.Controls.Add(_rtbTexte)
        _pnlBoite.Controls.Add(_tlsOutils)
        Me.Controls.Add(_pnlBoite)
        Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.Name = "VSNotePad"
        Me.Size = New Size(400, 150)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Each button shows only its text. Storing it in _tabBoutons lets SetToolTip, SetFontText and
    ''' f_Appliquer_Lecture_Seule reach it through its enum value.
    ''' </summary>
    Private Sub f_Ajouter_Bouton(ByVal p_eBouton As eVSNotePadControl, ByVal p_strTexte As String, ByVal p_Action As EventHandler)
        Dim w_Bouton As New ToolStripButton(p_strTexte, Nothing, p_Action)
        w_Bouton.DisplayStyle = ToolStripItemDisplayStyle.Text
        _tlsOutils.Items.Add(w_Bouton)
        _tabBoutons.Add(p_eBouton, w_Bouton)
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' La zone de texte du bloc-notes.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property VsRichTextBox1() As VSRichTextBox
        Get
            Return _rtbTexte
        End Get
    End Property

    <Category("Box"), Description("Texte du bloc-notes au format RTF.")> _
    Public Property BoxRtf() As String
        Get
            ' Rtf gives a full RTF document even when only plain text was entered.
            Return _rtbTexte.Rtf
        End Get
        Set(ByVal Value As String)
            ' Nothing or "" empties the box.
            If String.IsNullOrEmpty(Value) Then
                _rtbTexte.Clear()
            ElseIf Value.TrimStart.StartsWith("{\rtf") Then
                _rtbTexte.Rtf = Value
            Else
                _rtbTexte.Text = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The designer does not save this property, so the content is kept only through BoxRtf.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property BoxText() As String
        Get
            Return _rtbTexte.Text
        End Get
        Set(ByVal Value As String)
            _rtbTexte.Text = If(Value, "")
        End Set
    End Property

    ''' <summary>
    ''' En lecture seule, seul le bouton Copier reste actif.
    ''' </summary>
    Protected Overrides Sub f_Appliquer_Lecture_Seule()
        _rtbTexte.ReadOnly = Me.ReadOnly
        For Each w_Paire As KeyValuePair(Of eVSNotePadControl, ToolStripItem) In _tabBoutons
            ' When ReadOnly is False, every item is enabled. When it is True, only ButtonCopy is
            ' enabled; the Style drop-down and all editing buttons are turned off.
            w_Paire.Value.Enabled = Not Me.ReadOnly OrElse w_Paire.Key = eVSNotePadControl.ButtonCopy
        Next
    End Sub

    <Category("Libellé"), Localizable(True), DefaultValue(""), Description("Titre de la barre d'outils.")> _
    Public Property ToolBarText() As String
        Get
            Return _lblBarre.Text
        End Get
        Set(ByVal Value As String)
            ' The label is the first item of the toolbar, so this text appears before the Style
            ' button.
            _lblBarre.Text = If(Value, "")
        End Set
    End Property

#End Region

#Region "Méthodes Publiques"

    Public Sub SetToolTip(ByVal p_eBouton As eVSNotePadControl, ByVal p_strTexte As String)
        ' An integer cast to the enum that was never added has no entry, and the dictionary lookup
        ' throws.
        _tabBoutons(p_eBouton).ToolTipText = p_strTexte
    End Sub

    ''' <summary>
    ''' Textes des boutons gras, italique et souligné.
    ''' </summary>
    Public Sub SetFontText(ByVal p_strGras As String, ByVal p_strItalique As String, ByVal p_strSouligne As String)
        ' Only the captions change. The bold, italic and underline fonts set in
        ' InitializeComponent stay on these buttons.
        _tabBoutons(eVSNotePadControl.ButtonBold).Text = p_strGras
        _tabBoutons(eVSNotePadControl.ButtonItalic).Text = p_strItalique
        _tabBoutons(eVSNotePadControl.ButtonUnderline).Text = p_strSouligne
    End Sub

    ''' <summary>
    ''' Textes du bouton Style et de ses choix Normal et Titre.
    ''' </summary>
    Public Sub SetStyleText(ByVal p_strStyle As String, ByVal p_strNormal As String, ByVal p_strTitre As String)
        _ddbStyle.Text = p_strStyle
        ' Index 0 is Normal and index 1 is Titre, the order in which InitializeComponent adds
        ' them.
        _ddbStyle.DropDownItems(0).Text = p_strNormal
        _ddbStyle.DropDownItems(1).Text = p_strTitre
    End Sub

#End Region

#Region "Actions de la barre d'outils"

    ''' <summary>
    ''' Ajoute ou retire un style de police à la sélection.
    ''' </summary>
    Private Sub f_Basculer_Style(ByVal p_eStyle As FontStyle)
        ' SelectionFont is Nothing when the selection mixes several fonts. The control's own Font
        ' is then used as the base.
        Dim w_Font As Font = If(_rtbTexte.SelectionFont, _rtbTexte.Font)
        ' Xor flips only the requested flag. For example, Bold+Italic Xor Bold gives Italic, and
        ' Regular Xor Bold gives Bold.
        _rtbTexte.SelectionFont = New Font(w_Font, w_Font.Style Xor p_eStyle)
        ' Focus goes back to the text after the toolbar click, so typing continues with the new
        ' style.
        _rtbTexte.Focus()
    End Sub

    Private Sub f_Gras(ByVal sender As Object, ByVal e As EventArgs)
        f_Basculer_Style(FontStyle.Bold)
    End Sub

    Private Sub f_Italique(ByVal sender As Object, ByVal e As EventArgs)
        f_Basculer_Style(FontStyle.Italic)
    End Sub

    Private Sub f_Souligne(ByVal sender As Object, ByVal e As EventArgs)
        f_Basculer_Style(FontStyle.Underline)
    End Sub

    Private Sub f_Style_Normal(ByVal sender As Object, ByVal e As EventArgs)
        ' The selection goes back to the base font, which removes the title size and every bold,
        ' italic or underline flag.
        _rtbTexte.SelectionFont = _rtbTexte.Font
    End Sub

    Private Sub f_Style_Titre(ByVal sender As Object, ByVal e As EventArgs)
        ' The title font is 1.4 times the base size, always bold. For example, a 10 pt font
        ' becomes a 14 pt bold one, and italic or underline on the selection is dropped.
        _rtbTexte.SelectionFont = New Font(_rtbTexte.Font.FontFamily, _rtbTexte.Font.Size * c_sngEchelleTitre, FontStyle.Bold)
    End Sub

    ''' <summary>
    ''' Demande une couleur, partant de p_Couleur ; Color.Empty si l'utilisateur abandonne.
    ''' </summary>
    Private Function f_Choisir_Couleur(ByVal p_Couleur As Color) As Color
        Using w_Dialogue As New ColorDialog
            w_Dialogue.Color = p_Couleur
            ' Returning inside Using still disposes the dialog.
            If w_Dialogue.ShowDialog(Me.FindForm()) = DialogResult.OK Then Return w_Dialogue.Color
        End Using
        ' Color.Empty tells the callers that the choice was cancelled, and they then leave the
        ' selection's colour as it was.
        Return Color.Empty
    End Function

    Private Sub f_Surbrillance(ByVal sender As Object, ByVal e As EventArgs)
        Dim w_Couleur As Color = f_Choisir_Couleur(_rtbTexte.SelectionBackColor)
        If Not w_Couleur.IsEmpty Then _rtbTexte.SelectionBackColor = w_Couleur
    End Sub

    Private Sub f_Couleur(ByVal sender As Object, ByVal e As EventArgs)
        Dim w_Couleur As Color = f_Choisir_Couleur(_rtbTexte.SelectionColor)
        If Not w_Couleur.IsEmpty Then _rtbTexte.SelectionColor = w_Couleur
    End Sub

    Private Sub f_Puces(ByVal sender As Object, ByVal e As EventArgs)
        _rtbTexte.SelectionBullet = Not _rtbTexte.SelectionBullet
    End Sub

    Private Sub f_Copier(ByVal sender As Object, ByVal e As EventArgs)
        _rtbTexte.Copy()
    End Sub

    Private Sub f_Couper(ByVal sender As Object, ByVal e As EventArgs)
        _rtbTexte.Cut()
    End Sub

    Private Sub f_Coller(ByVal sender As Object, ByVal e As EventArgs)
        _rtbTexte.Paste()
    End Sub

    Private Sub f_Supprimer(ByVal sender As Object, ByVal e As EventArgs)
        ' This deletes the selected text. An empty selection leaves the text unchanged.
        _rtbTexte.SelectedText = ""
    End Sub

    ''' <summary>
    ''' Insère, à la place de la sélection, un lien "file:///..." par fichier, un par ligne.
    ''' </summary>
    Private Sub f_Inserer_Liens(ByVal p_tabFichiers() As String)
        Dim w_Liens As New System.Text.StringBuilder
        For Each w_strFichier As String In p_tabFichiers
            w_Liens.AppendLine(New Uri(w_strFichier).AbsoluteUri)
        Next
        _rtbTexte.SelectedText = w_Liens.ToString
    End Sub

    Private Sub f_Lien(ByVal sender As Object, ByVal e As EventArgs)
        Using w_Dialogue As New OpenFileDialog
            w_Dialogue.Multiselect = True
            ' Multiselect lets one click insert several links, one per line.
            If w_Dialogue.ShowDialog(Me.FindForm()) = DialogResult.OK Then f_Inserer_Liens(w_Dialogue.FileNames)
        End Using
    End Sub

#End Region

#Region "Dépôt de fichiers"

    ''' <summary>
    ''' Le dépôt se fait sur la zone de texte.
    ''' </summary>
    Public Overrides Property AllowDrop() As Boolean
        Get
            Return MyBase.AllowDrop
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AllowDrop = Value
            ' Drag events are raised on the inner text box, where the handlers below are attached,
            ' so it must accept drops as well.
            _rtbTexte.AllowDrop = Value
        End Set
    End Property

    Private Sub _rtbTexte_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles _rtbTexte.DragEnter
        ' The effect stays None, which refuses the drop, when the box is read-only or the data
        ' holds no file list.
        If Not Me.ReadOnly AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Link
    End Sub

    Private Sub _rtbTexte_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles _rtbTexte.DragDrop
        ' The checks are made again at drop time, so no link is inserted in read-only mode.
        If Not Me.ReadOnly AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
            f_Inserer_Liens(CType(e.Data.GetData(DataFormats.FileDrop), String()))
        End If
    End Sub

#End Region

#Region "Mise en page et dessin"

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Dim w_intLargeur As Integer
        ' With a right margin of 0, BoxLeft at -1 puts the panel flush against the right edge. The
        ' returned width is not used here.
        Dim w_intGauche As Integer = Me.f_Gauche_Boite(0, w_intLargeur)
        ' The panel always reaches the right edge. For example, with Width 400: BoxLeft -1 and
        ' BoxWidth 100 give a panel 100 wide at 300, and BoxLeft 120 gives a panel 280 wide.
        _pnlBoite.Bounds = New Rectangle(w_intGauche, 0, Math.Max(0, Me.Width - w_intGauche), Me.Height)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Me.LabelText.Length = 0 Then Exit Sub
        ' The label stops 3 pixels before the panel and has the height of the toolbar, so it lines
        ' up with the toolbar row and is underlined on that row's bottom line. When the panel
        ' starts at 0, the width is negative and nothing is drawn.
        Me.f_Dessiner_Libelle(e.Graphics, New Rectangle(0, 0, _pnlBoite.Left - 3, _tlsOutils.Height), _tlsOutils.Height - 1)
    End Sub

#End Region

End Class
