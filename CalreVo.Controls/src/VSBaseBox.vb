Imports System.ComponentModel

''' <summary>
''' Base commune des boîtes de saisie CalreVo (VSTextBox, VSUniteTextBox, VSDateTimeBox) : un
''' libellé dessiné à gauche, la boîte de texte TextBox1 (alignée à droite, ou à BoxLeft), des
''' boutons image autour d'elle, les couleurs de lecture seule et le cycle de validation :
''' f_Valider_Saisie contrôle et met en forme la saisie, puis ValidatingValue laisse le formulaire
''' refuser la nouvelle valeur (la boîte reprend alors la précédente).
''' </summary>
Public MustInherit Class VSBaseBox
    Inherits VSLibelleBase

#Region "Déclarations"

    ''' <summary>
    ''' Côté des boutons image.
    ''' </summary>
    Protected Const c_intTailleBouton As Integer = 16

    ''' <summary>
    ''' Un bouton image dessiné sur le contrôle.
    ''' </summary>
    Private Class BoutonImage
        Public Visible As Boolean = False
        Public Enabled As Boolean = True
        Public Image As Image = Nothing
        Public Bounds As Rectangle = Rectangle.Empty
        Public Enfonce As Boolean = False
        Public Survole As Boolean = False
    End Class

    Protected Friend WithEvents TextBox1 As TextBox
    Private components As System.ComponentModel.IContainer
    Private _oToolTip As ToolTip
    Private WithEvents _oMenuCopier As ContextMenuStrip
    Private _oColorMan As VSColorManager

    Private _BoxBackColor As Color = SystemColors.Window
    Private _BoxForeColor As Color = SystemColors.WindowText
    Private _BoxRoBackColor As Color = Color.LemonChiffon
    Private _BoxRoForeColor As Color = Color.Black
    Private _blnSelectOnFocus As Boolean = False
    Private _strToolTipTexte As String = ""

    Private _oLbtn As New BoutonImage
    Private _oRbtn As New BoutonImage
    Private _oRbtn2 As New BoutonImage
    Private _RectLabel As Rectangle
    Private _RectZoneGauche As Rectangle
    Private _RectZoneDroite As Rectangle

    ''' <summary>
    ''' Texte de la valeur acceptée : celui que BoxText rend, même pendant une saisie en cours.
    ''' </summary>
    Private _strBoxText As String = ""
    Private _blnValidationEnCours As Boolean = False
    ' Vrai pendant Validated : un gestionnaire qui appelle Validate ne le relève pas
    Private _blnValidatedEnCours As Boolean = False
    ' Saisie contrôlée par la boîte avant sa zone de texte (Mono) : la zone ne la contrôle pas de nouveau
    Private _strSaisieControlee As String = Nothing
    ' Saisie refusée avec son message : Mono la contrôle de nouveau sans qu'elle ait changé
    Private _strSaisieRefusee As String = Nothing

    ''' <summary>
    ''' Images des boutons sans image propre, lues une fois dans resImages.
    ''' </summary>
    Private Shared _oImageGauche As Image
    Private Shared _oImageDroite As Image

#End Region

#Region "Constructeurs / Destructeurs"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TextBox1 = New TextBox
        Me._oToolTip = New ToolTip(Me.components)
        Me._oMenuCopier = New ContextMenuStrip(Me.components)
        Me._oColorMan = New VSColorManager
        Me.SuspendLayout()
        Me._oMenuCopier.Items.Add(New ToolStripMenuItem("", Nothing, AddressOf Me.f_Menu_Copier_Click))
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Location = New Point(100, 0)
        Me.TextBox1.Size = New Size(100, 20)
        Me.TextBox1.BackColor = _BoxBackColor
        Me.TextBox1.ForeColor = _BoxForeColor
        Me.TextBox1.TabIndex = 0
        Me.Controls.Add(Me.TextBox1)
        Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.SupportsTransparentBackColor, True)
        Me.Name = "VSBaseBox"
        Me.Size = New Size(300, 20)
        Me.ResumeLayout(False)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
            If _oColorMan IsNot Nothing Then _oColorMan.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Propriétés : Box"

    ''' <summary>
    ''' Texte accepté de la boîte : une saisie y entre quand elle est validée. Affecté par code, il
    ''' est pris tel quel (sans contrôle ni mise en forme) et affiché.
    ''' </summary>
    <Category("Box"), DefaultValue(""), Description("Texte de la boite de saisie.")> _
    Public Property BoxText() As String
        Get
            Return _strBoxText
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            _strBoxText = Value
            _strSaisieRefusee = Nothing
            Me.TextBox1.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Le texte du contrôle est celui de sa boîte.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Text() As String
        Get
            Return Me.BoxText
        End Get
        Set(ByVal Value As String)
            Me.BoxText = Value
        End Set
    End Property

    <Category("Box"), DefaultValue(GetType(HorizontalAlignment), "Left"), Description("Alignement du texte dans la boite.")> _
    Public Property TextAlign() As HorizontalAlignment
        Get
            Return Me.TextBox1.TextAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            Me.TextBox1.TextAlign = Value
        End Set
    End Property

    <Category("Box"), DefaultValue(32767), Description("Nombre maximal de caractères saisis.")> _
    Public Property MaxLength() As Integer
        Get
            Return Me.TextBox1.MaxLength
        End Get
        Set(ByVal Value As Integer)
            Me.TextBox1.MaxLength = Value
        End Set
    End Property

    <Category("Box"), DefaultValue(GetType(CharacterCasing), "Normal"), Description("Casse des caractères saisis.")> _
    Public Property CharacterCasing() As CharacterCasing
        Get
            Return Me.TextBox1.CharacterCasing
        End Get
        Set(ByVal Value As CharacterCasing)
            Me.TextBox1.CharacterCasing = Value
        End Set
    End Property

    <Category("Box"), Description("Caractère affiché à la place de chaque caractère saisi.")> _
    Public Property PasswordChar() As Char
        Get
            Return Me.TextBox1.PasswordChar
        End Get
        Set(ByVal Value As Char)
            Me.TextBox1.PasswordChar = Value
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si la boite occupe toute la hauteur et accepte plusieurs lignes.")> _
    Public Property Multiline() As Boolean
        Get
            Return Me.TextBox1.Multiline
        End Get
        Set(ByVal Value As Boolean)
            Me.TextBox1.Multiline = Value
            Me.TextBox1.ScrollBars = If(Value, ScrollBars.Vertical, ScrollBars.None)
            Me.PerformLayout()
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si le texte est sélectionné à l'entrée dans la boite.")> _
    Public Property SelectOnFocus() As Boolean
        Get
            Return _blnSelectOnFocus
        End Get
        Set(ByVal Value As Boolean)
            _blnSelectOnFocus = Value
        End Set
    End Property

    <Category("Box"), DefaultValue(""), Description("Info-bulle de la boite.")> _
    Public Property ToolTipTexte() As String
        Get
            Return _strToolTipTexte
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            _strToolTipTexte = Value
            _oToolTip.SetToolTip(Me.TextBox1, Value)
            _oToolTip.SetToolTip(Me, Value)
        End Set
    End Property

#End Region

#Region "Propriétés : Couleurs"

    <Category("Couleurs"), Description("Couleur d'arrière-plan de la boite de saisie.")> _
    Public Property BoxBackColor() As Color
        Get
            Return _BoxBackColor
        End Get
        Set(ByVal Value As Color)
            _BoxBackColor = Value
            Me.f_Appliquer_Lecture_Seule()
        End Set
    End Property

    <Category("Couleurs"), Description("Couleur d'arrière-plan de la boite de saisie en lecture seule.")> _
    Public Property BoxRoBackColor() As Color
        Get
            Return _BoxRoBackColor
        End Get
        Set(ByVal Value As Color)
            _BoxRoBackColor = Value
            Me.f_Appliquer_Lecture_Seule()
        End Set
    End Property

    <Category("Couleurs"), Description("Couleur du texte de la boite de saisie en lecture seule.")> _
    Public Property BoxRoForeColor() As Color
        Get
            Return _BoxRoForeColor
        End Get
        Set(ByVal Value As Color)
            _BoxRoForeColor = Value
            Me.f_Appliquer_Lecture_Seule()
        End Set
    End Property

#End Region

#Region "Propriétés : Boutons"

    <Category("Boutons"), DefaultValue(False), Description("Indique si le bouton gauche est visible.")> _
    Public Property LbtnVisible() As Boolean
        Get
            Return _oLbtn.Visible
        End Get
        Set(ByVal Value As Boolean)
            _oLbtn.Visible = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Boutons"), DefaultValue(True), Description("Indique si le bouton gauche est actif.")> _
    Public Property LbtnEnabled() As Boolean
        Get
            Return _oLbtn.Enabled
        End Get
        Set(ByVal Value As Boolean)
            _oLbtn.Enabled = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Boutons"), Description("Image du bouton gauche.")> _
    Public Property LbtnImage() As Image
        Get
            Return _oLbtn.Image
        End Get
        Set(ByVal Value As Image)
            _oLbtn.Image = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Boutons"), DefaultValue(False), Description("Indique si le bouton droit est visible.")> _
    Public Property RbtnVisible() As Boolean
        Get
            Return _oRbtn.Visible
        End Get
        Set(ByVal Value As Boolean)
            _oRbtn.Visible = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Boutons"), DefaultValue(True), Description("Indique si le bouton droit est actif.")> _
    Public Property RbtnEnabled() As Boolean
        Get
            Return _oRbtn.Enabled
        End Get
        Set(ByVal Value As Boolean)
            _oRbtn.Enabled = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Boutons"), Description("Image du bouton droit.")> _
    Public Property RbtnImage() As Image
        Get
            Return _oRbtn.Image
        End Get
        Set(ByVal Value As Image)
            _oRbtn.Image = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Boutons"), DefaultValue(False), Description("Indique si le second bouton droit est visible.")> _
    Public Property Rbtn2Visible() As Boolean
        Get
            Return _oRbtn2.Visible
        End Get
        Set(ByVal Value As Boolean)
            _oRbtn2.Visible = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Boutons"), DefaultValue(True), Description("Indique si le second bouton droit est actif.")> _
    Public Property Rbtn2Enabled() As Boolean
        Get
            Return _oRbtn2.Enabled
        End Get
        Set(ByVal Value As Boolean)
            _oRbtn2.Enabled = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Boutons"), Description("Image du second bouton droit.")> _
    Public Property Rbtn2Image() As Image
        Get
            Return _oRbtn2.Image
        End Get
        Set(ByVal Value As Image)
            _oRbtn2.Image = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Propriétés protégées : mise en page"

    ''' <summary>
    ''' Zone réservée entre le libellé et la boîte (voir f_Largeur_Zone_Gauche).
    ''' </summary>
    Protected ReadOnly Property ZoneGauche() As Rectangle
        Get
            Return _RectZoneGauche
        End Get
    End Property

#End Region

#Region "Evènements"

    Public Event LeftButtonClick As EventHandler
    Public Event RightButtonClick As EventHandler
    Public Event RightButton2Click As EventHandler

    ''' <summary>
    ''' Levé quand une saisie a passé le contrôle de la boîte : e.Value porte la nouvelle valeur,
    ''' e.Cancel = True la refuse et la boîte reprend la valeur précédente.
    ''' </summary>
    Public Event ValidatingValue(ByVal sender As Object, ByVal e As VSCancelEventArgs)

    Protected Overridable Sub OnValidatingValue(ByVal e As VSCancelEventArgs)
        RaiseEvent ValidatingValue(Me, e)
    End Sub

#End Region

#Region "Validation"

    ''' <summary>
    ''' Contrôle le texte saisi. Texte libre : toute saisie est valable.
    ''' </summary>
    Protected Overridable Function f_Valider_Saisie(ByVal p_Text As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Contrôle le texte saisi ; accepté, il devient BoxText (mis en forme pour une boîte typée) et
    ''' p_Value reçoit la valeur qu'il représente (p_Value arrive avec la valeur courante).
    ''' Renvoie False (après avoir prévenu l'utilisateur) si le texte est refusé.
    ''' </summary>
    Protected Overridable Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        If Not Me.f_Valider_Saisie(p_Text) Then Return False
        Me.BoxText = p_Text
        p_Value = p_Text
        Return True
    End Function

    ''' <summary>
    ''' Cycle de validation du texte de la boîte. Renvoie False si le texte est refusé par le
    ''' contrôle (il reste affiché, à corriger) ; p_blnAnnule indique que ValidatingValue a refusé
    ''' la valeur, remplacée alors par la précédente.
    ''' </summary>
    Private Function f_Valider(ByRef p_blnAnnule As Boolean) As Boolean
        p_blnAnnule = False
        If _blnValidationEnCours Then Return True
        _blnValidationEnCours = True
        Try
            Dim w_strAncien As String = _strBoxText
            Dim w_Value As Object = _strBoxText
            If Not Me.f_Valider_Saisie(Me.TextBox1.Text, w_Value) Then
                Me.TextBox1.SelectAll()
                Return False
            End If
            Dim w_Args As New VSCancelEventArgs(w_Value)
            Me.OnValidatingValue(w_Args)
            If w_Args.Cancel Then
                p_blnAnnule = True
                Me.BoxText = w_strAncien
            End If
            Return True
        Finally
            _blnValidationEnCours = False
        End Try
    End Function

    ''' <summary>
    ''' Montre un message de saisie refusée, titré du libellé du contrôle, une fois par saisie, et
    ''' aucun pour le texte accepté que personne n'a saisi (Validate d'une boîte remplie par le code).
    ''' </summary>
    Protected Sub f_Afficher_Message(ByVal p_strMessage As String)
        If Me.TextBox1.Text = _strBoxText OrElse Me.TextBox1.Text = _strSaisieRefusee Then Exit Sub
        _strSaisieRefusee = Me.TextBox1.Text
        MsgBox(p_strMessage, MsgBoxStyle.Exclamation, Me.LabelText)
    End Sub

    ''' <summary>
    ''' Valide le texte de la boîte comme à la sortie du contrôle : contrôle de la saisie,
    ''' ValidatingValue, puis Validating et Validated du contrôle (sauf depuis un gestionnaire de
    ''' Validated). Renvoie False si la saisie est refusée.
    ''' </summary>
    Public Shadows Function Validate() As Boolean
        Dim w_blnAnnule As Boolean
        If Not Me.f_Valider(w_blnAnnule) OrElse w_blnAnnule Then Return False
        Dim w_Args As New CancelEventArgs
        Me.OnValidating(w_Args)
        If w_Args.Cancel Then Return False
        Me.OnValidated(EventArgs.Empty)
        Return True
    End Function

    ''' <summary>
    ''' Une boîte qu'on ne peut pas modifier (désactivée ou en lecture seule) ne lève ni Validating
    ''' ni Validated : rien n'y a été saisi (Mono valide tous les contrôles d'une fenêtre qui se
    ''' ferme, .NET le seul contrôle actif). Mono valide la boîte avant sa zone de texte : une
    ''' saisie pas encore contrôlée l'est d'abord, et la zone de texte ne la contrôle plus ensuite.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        Dim w_blnAnnule As Boolean
        If Not Me.Enabled OrElse Me.ReadOnly Then Return
        If Me.TextBox1.Text <> _strBoxText Then
            _strSaisieControlee = Me.TextBox1.Text
            If Not Me.f_Valider(w_blnAnnule) Then
                e.Cancel = True
                Return
            End If
        End If
        MyBase.OnValidating(e)
    End Sub

    Protected Overrides Sub OnValidated(ByVal e As EventArgs)
        If Not Me.Enabled OrElse Me.ReadOnly OrElse _blnValidatedEnCours Then Return
        _blnValidatedEnCours = True
        Try
            MyBase.OnValidated(e)
        Finally
            _blnValidatedEnCours = False
        End Try
    End Sub

    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextBox1.Validating
        Dim w_blnAnnule As Boolean
        Dim w_strControlee As String = _strSaisieControlee
        _strSaisieControlee = Nothing
        ' Rien à contrôler dans une boîte qu'on ne peut pas modifier, ni dans un texte déjà accepté,
        ' donné par le code ou que la boîte vient de contrôler (voir OnValidating)
        If Not Me.Enabled OrElse Me.ReadOnly OrElse Me.TextBox1.Text = _strBoxText OrElse Me.TextBox1.Text = w_strControlee Then Return
        ' Une saisie refusée garde le focus dans la boîte.
        If Not Me.f_Valider(w_blnAnnule) Then e.Cancel = True
    End Sub

#End Region

#Region "Lecture seule et copie"

    ''' <summary>
    ''' Vrai quand la boîte ne peut pas être modifiée : ReadOnly par défaut.
    ''' </summary>
    Protected Overridable Function f_Boite_Verrouillee() As Boolean
        Return Me.ReadOnly
    End Function

    ''' <summary>
    ''' Applique l'état verrouillé à la boîte : lecture seule, couleurs Ro et menu "Copier".
    ''' </summary>
    Protected Overrides Sub f_Appliquer_Lecture_Seule()
        Dim w_blnVerrou As Boolean = Me.f_Boite_Verrouillee()
        Me.TextBox1.ReadOnly = w_blnVerrou
        If w_blnVerrou Then
            Me.TextBox1.BackColor = _BoxRoBackColor
            Me.TextBox1.ForeColor = _BoxRoForeColor
            Me.TextBox1.ContextMenuStrip = Me._oMenuCopier
        Else
            Me.TextBox1.BackColor = _BoxBackColor
            Me.TextBox1.ForeColor = _BoxForeColor
            Me.TextBox1.ContextMenuStrip = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Texte de l'élément "Copier" du menu d'une boîte en lecture seule.
    ''' </summary>
    Protected Overridable Function f_Texte_Copier() As String
        Return VSTextBox.Msg_Copy
    End Function

    Private Sub _oMenuCopier_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles _oMenuCopier.Opening
        Me._oMenuCopier.Items(0).Text = Me.f_Texte_Copier()
    End Sub

    ''' <summary>
    ''' Copie la sélection, ou tout le texte s'il n'y a pas de sélection.
    ''' </summary>
    Private Sub f_Menu_Copier_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim w_strTexte As String = Me.TextBox1.SelectedText
        If w_strTexte.Length = 0 Then w_strTexte = Me.TextBox1.Text
        If w_strTexte.Length > 0 Then Clipboard.SetText(w_strTexte)
    End Sub

#End Region

#Region "Evènements de la boîte"

    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Enter
        If _blnSelectOnFocus Then Me.TextBox1.SelectAll()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox1.KeyDown
        Me.OnKeyDown(e)
    End Sub

    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Click
        Me.OnClick(e)
    End Sub

    ''' <summary>
    ''' Le focus donné au contrôle passe à sa boîte.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        If Me.TextBox1.CanFocus Then Me.TextBox1.Focus()
    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        Me.PerformLayout()
    End Sub

#End Region

#Region "Mise en page"

    ''' <summary>
    ''' Largeur réservée entre le libellé et la boîte (0 par défaut).
    ''' </summary>
    Protected Overridable Function f_Largeur_Zone_Gauche() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Texte écrit à droite de la boîte et de ses boutons (unité, jour...) ; vide par défaut.
    ''' </summary>
    Protected Overridable Function f_Texte_Droite() As String
        Return ""
    End Function

    ''' <summary>
    ''' Largeur réservée à droite de la boîte et de ses boutons : celle de f_Texte_Droite.
    ''' </summary>
    Protected Overridable Function f_Largeur_Zone_Droite() As Integer
        Dim w_strTexte As String = Me.f_Texte_Droite()
        If w_strTexte.Length = 0 Then Return 0
        Return TextRenderer.MeasureText(w_strTexte, Me.Font).Width + 3
    End Function

    ''' <summary>
    ''' Écart entre les deux boutons droits.
    ''' </summary>
    Protected Overridable Function f_Ecart_Boutons_Droits() As Integer
        Return 2
    End Function

    ''' <summary>
    ''' Place la boîte (à BoxLeft, sinon contre le bord droit moins la place de ses boutons et de la
    ''' zone droite), le bouton gauche et la zone gauche juste avant elle, les boutons droits et la
    ''' zone droite juste après ; le libellé prend ce qui reste à gauche.
    ''' </summary>
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Dim w_intCote As Integer = Math.Min(c_intTailleBouton, Math.Max(Me.Height, 1))
        Dim w_intHautBouton As Integer = Math.Max(0, (Math.Min(Me.Height, Me.TextBox1.Height) - w_intCote) \ 2)
        ' 3 pixels après la boîte, puis chaque bouton droit (séparés de f_Ecart_Boutons_Droits).
        Dim w_intEcart2 As Integer = If(_oRbtn.Visible, Me.f_Ecart_Boutons_Droits(), 3)
        Dim w_intDroite As Integer = Me.f_Largeur_Zone_Droite()
        If _oRbtn.Visible Then w_intDroite += 3 + w_intCote
        If _oRbtn2.Visible Then w_intDroite += w_intEcart2 + w_intCote
        Dim w_intLargeur As Integer
        Dim w_intGauche As Integer = Me.f_Gauche_Boite(w_intDroite, w_intLargeur)
        Me.TextBox1.Left = w_intGauche
        Me.TextBox1.Top = 0
        Me.TextBox1.Width = w_intLargeur
        If Me.TextBox1.Multiline Then Me.TextBox1.Height = Me.Height
        ' Avant la boîte : bouton gauche puis zone gauche.
        Dim w_intX As Integer = w_intGauche
        If _oLbtn.Visible Then
            w_intX -= w_intCote + 2
            _oLbtn.Bounds = New Rectangle(w_intX, w_intHautBouton, w_intCote, w_intCote)
        Else
            _oLbtn.Bounds = Rectangle.Empty
        End If
        Dim w_intZoneGauche As Integer = Me.f_Largeur_Zone_Gauche()
        w_intX -= w_intZoneGauche
        _RectZoneGauche = New Rectangle(w_intX, 0, w_intZoneGauche, Me.Height)
        _RectLabel = New Rectangle(0, 0, Math.Max(0, w_intX - 3), Me.Height)
        ' Après la boîte : boutons droits puis zone droite.
        w_intX = Me.TextBox1.Right
        If _oRbtn.Visible Then
            _oRbtn.Bounds = New Rectangle(w_intX + 3, w_intHautBouton, w_intCote, w_intCote)
            w_intX = _oRbtn.Bounds.Right
        Else
            _oRbtn.Bounds = Rectangle.Empty
        End If
        If _oRbtn2.Visible Then
            _oRbtn2.Bounds = New Rectangle(w_intX + w_intEcart2, w_intHautBouton, w_intCote, w_intCote)
            w_intX = _oRbtn2.Bounds.Right
        Else
            _oRbtn2.Bounds = Rectangle.Empty
        End If
        ' La zone droite commence 3 pixels plus loin (comptés dans f_Largeur_Zone_Droite).
        w_intX += 3
        _RectZoneDroite = New Rectangle(w_intX, 0, Math.Max(0, Me.Width - w_intX), Math.Min(Me.Height, Me.TextBox1.Height))
        Me.Invalidate()
    End Sub

#End Region

#Region "Dessin du control"

    Private Shared Sub f_Charger_Images()
        If _oImageDroite IsNot Nothing Then Exit Sub
        Dim w_Resources As New Resources.ResourceManager("Calrevo.Controls.resImages", GetType(VSBaseBox).Assembly)
        Dim w_Icone As Icon = CType(w_Resources.GetObject("LeftButtonIcon"), Icon)
        If w_Icone IsNot Nothing Then _oImageGauche = w_Icone.ToBitmap
        _oImageDroite = CType(w_Resources.GetObject("picker"), Image)
    End Sub

    Private Sub f_Dessiner_Bouton(ByVal g As Graphics, ByVal p_Bouton As BoutonImage, ByVal p_ImageDefaut As Image)
        If Not p_Bouton.Visible OrElse p_Bouton.Bounds.IsEmpty Then Exit Sub
        Dim w_Image As Image = If(p_Bouton.Image, p_ImageDefaut)
        ' Fond éclairé au survol ou enfoncé, sinon un simple cadre.
        If p_Bouton.Enabled AndAlso p_Bouton.Enfonce Then
            _oColorMan.DrawButtonHighlight(g, p_Bouton.Bounds, True, VSColorManager.HighlightMode.Pushed)
        ElseIf p_Bouton.Enabled AndAlso p_Bouton.Survole Then
            _oColorMan.DrawButtonHighlight(g, p_Bouton.Bounds, True, VSColorManager.HighlightMode.Hot)
        Else
            ControlPaint.DrawBorder(g, p_Bouton.Bounds, If(p_Bouton.Enabled, SystemColors.ControlDark, SystemColors.ControlLight), ButtonBorderStyle.Solid)
        End If
        If w_Image Is Nothing Then
            ControlPaint.DrawComboButton(g, p_Bouton.Bounds, If(p_Bouton.Enabled, ButtonState.Flat, ButtonState.Inactive Or ButtonState.Flat))
        ElseIf p_Bouton.Enabled Then
            g.DrawImage(w_Image, p_Bouton.Bounds)
        Else
            _oColorMan.DrawImageDisabled(g, w_Image, p_Bouton.Bounds, Me.BackColor)
        End If
    End Sub

    ''' <summary>
    ''' Dessine le libellé (souligné au bas du contrôle si LabelUnderLine), le texte de droite et
    ''' les boutons.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim w_Rect As Rectangle = _RectLabel
        If Me.TextBox1.Multiline Then
            w_Rect.Height = Me.TextBox1.Font.Height + 4
        Else
            w_Rect.Height = Math.Min(Me.Height, Me.TextBox1.Height)
        End If
        Me.f_Dessiner_Libelle(e.Graphics, w_Rect, Me.Height - 1)
        Dim w_strDroite As String = Me.f_Texte_Droite()
        If w_strDroite.Length > 0 Then
            TextRenderer.DrawText(e.Graphics, w_strDroite, Me.Font, _RectZoneDroite, If(Me.Enabled, Me.ForeColor, SystemColors.GrayText), _
                                  TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
        End If
        f_Charger_Images()
        f_Dessiner_Bouton(e.Graphics, _oLbtn, _oImageGauche)
        f_Dessiner_Bouton(e.Graphics, _oRbtn, _oImageDroite)
        f_Dessiner_Bouton(e.Graphics, _oRbtn2, _oImageDroite)
    End Sub

#End Region

#Region "Gestion des clics souris sur les boutons"

    Private Function f_Bouton_En(ByVal p_Point As Point) As BoutonImage
        For Each w_Bouton As BoutonImage In New BoutonImage() {_oLbtn, _oRbtn, _oRbtn2}
            If w_Bouton.Visible AndAlso w_Bouton.Enabled AndAlso w_Bouton.Bounds.Contains(p_Point) Then Return w_Bouton
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Me.DesignMode OrElse e.Button <> MouseButtons.Left Then Exit Sub
        Dim w_Bouton As BoutonImage = f_Bouton_En(e.Location)
        If w_Bouton IsNot Nothing Then
            w_Bouton.Enfonce = True
            Me.Invalidate(w_Bouton.Bounds)
        End If
    End Sub

    ''' <summary>
    ''' Le clic est levé pour le bouton enfoncé si la souris est relâchée sur lui.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Me.DesignMode Then Exit Sub
        Dim w_Bouton As BoutonImage = f_Bouton_En(e.Location)
        Dim w_Enfonce As BoutonImage = Nothing
        For Each w_B As BoutonImage In New BoutonImage() {_oLbtn, _oRbtn, _oRbtn2}
            If w_B.Enfonce Then w_Enfonce = w_B
            w_B.Enfonce = False
        Next
        Me.Invalidate()
        If w_Enfonce Is Nothing OrElse w_Bouton IsNot w_Enfonce Then Exit Sub
        Me.f_Cliquer_Bouton(w_Enfonce)
    End Sub

    Private Sub f_Cliquer_Bouton(ByVal p_Bouton As BoutonImage)
        If p_Bouton Is _oLbtn Then
            Me.OnLeftButtonClick(EventArgs.Empty)
        ElseIf p_Bouton Is _oRbtn Then
            Me.OnRightButtonClick(EventArgs.Empty)
        Else
            Me.OnRightButton2Click(EventArgs.Empty)
        End If
    End Sub

    Protected Overridable Sub OnLeftButtonClick(ByVal e As EventArgs)
        RaiseEvent LeftButtonClick(Me, e)
    End Sub

    Protected Overridable Sub OnRightButtonClick(ByVal e As EventArgs)
        RaiseEvent RightButtonClick(Me, e)
    End Sub

    Protected Overridable Sub OnRightButton2Click(ByVal e As EventArgs)
        RaiseEvent RightButton2Click(Me, e)
    End Sub

    ''' <summary>
    ''' Main au-dessus d'un bouton actif, dont le fond s'éclaire.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim w_Bouton As BoutonImage = f_Bouton_En(e.Location)
        For Each w_B As BoutonImage In New BoutonImage() {_oLbtn, _oRbtn, _oRbtn2}
            If w_B.Survole <> (w_B Is w_Bouton) Then
                w_B.Survole = (w_B Is w_Bouton)
                Me.Invalidate(w_B.Bounds)
            End If
        Next
        Me.Cursor = If(w_Bouton Is Nothing, Cursors.Default, Cursors.Hand)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        For Each w_B As BoutonImage In New BoutonImage() {_oLbtn, _oRbtn, _oRbtn2}
            w_B.Survole = False
        Next
        Me.Invalidate()
    End Sub

#End Region

End Class
