Imports System.Drawing
Imports System.Windows.Forms

#Region "Historique des modifications"
#End Region
''' <summary>
''' Pop-up sized to its content. Client height is the title, plus the button bar when visible, plus
''' every control in pnl_Content; width is the widest measured text plus 40.
''' </summary>
Public Class frmPopUpMessage
#Region "Attributs"
    Private _type As eTypePopUpMessage
    Private _strTexts() As String
    Private _strTitle As String
    Private _strMessage As String
    Private _ValueButtons() As DialogResult
    Private _Style As MsgBoxStyle
    Private _lastClic As Point
#End Region
#Region "Constructeur"
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _type = eTypePopUpMessage.Popup
    End Sub
    Sub New(ByVal p_strMessage As String, ByVal p_strTitle As String)

        MyClass.New()
        Me._type = eTypePopUpMessage.Message
        Me._strMessage = p_strMessage
        Me._strTitle = p_strTitle

        Me.lbl_Titre.Text = Me._strTitle
        Me.AddText(Me._strMessage)
        Me.f_AppliqueType()
    End Sub
    Sub New(ByVal p_strMessage As String, ByVal p_strTitle As String, ByVal p_Type As eTypePopUpMessage)

        MyClass.New()
        Me._type = p_Type
        Me._strMessage = p_strMessage
        Me._strTitle = p_strTitle

        Me.lbl_Titre.Text = Me._strTitle
        Me.f_AppliqueType()

        ' Height forced to 60 makes the label fill the content area instead of docking at its own
        ' height.
        Me.AddText(Me._strMessage, , 60)
        Me.f_AppliqueType()
    End Sub

    Sub New(ByVal p_strMessage As String, ByVal p_strTitle As String, ByVal p_Type As eTypePopUpMessage, ByVal p_Style As MsgBoxStyle)

        MyClass.New()
        Me._type = p_Type
        Me._strMessage = p_strMessage
        Me._strTitle = p_strTitle

        Me.lbl_Titre.Text = Me._strTitle
        Me.pnl_Image.Visible = True

        Me._Style = p_Style
        Me.f_AppliqueStyle(p_Style)

        Me.AddText(Me._strMessage)
        Me.f_AppliqueType()
    End Sub

    ''' <summary>
    ''' The message is stored but not added as text; only the title and buttons are shown.
    ''' </summary>
    Sub New(ByVal p_strMessage As String, ByVal p_strTitle As String, ByVal p_NbButtons As Integer, ByVal p_TextButtons() As String, ByVal p_ValueButtons() As DialogResult)

        MyClass.New()
        Me._type = eTypePopUpMessage.Message
        Me._strMessage = p_strMessage
        Me._strTitle = p_strTitle

        Me.lbl_Titre.Text = Me._strTitle
        Me.AddButtons(p_NbButtons, p_TextButtons, p_ValueButtons)

        Me.f_AppliqueType()
        Me.f_Actualise_Hauteur()
    End Sub

    Sub New(ByVal p_strMessage As String, ByVal p_strTitle As String, ByVal p_NbButtons As Integer, ByVal p_TextButtons() As String, ByVal p_ValueButtons() As DialogResult, ByVal p_Style As MsgBoxStyle)

        MyClass.New()
        Me._type = eTypePopUpMessage.Message
        Me._strMessage = p_strMessage
        Me._strTitle = p_strTitle

        Me.lbl_Titre.Text = Me._strTitle
        Me._Style = p_Style
        'desactive les boutons par défaut
        Me._Style = Me._Style And (Not MsgBoxStyle.AbortRetryIgnore)
        Me._Style = Me._Style And (Not MsgBoxStyle.OkCancel)
        Me._Style = Me._Style And (Not MsgBoxStyle.OkOnly)
        Me._Style = Me._Style And (Not MsgBoxStyle.YesNo)
        Me._Style = Me._Style And (Not MsgBoxStyle.YesNoCancel)
        Me.f_AppliqueStyle(Me._Style)
        Me.AddButtons(p_NbButtons, p_TextButtons, p_ValueButtons)

        Me.f_AppliqueType()
        Me.f_Actualise_Hauteur()
    End Sub

    
#End Region

#Region "Fonctions publiques"
    ''' <summary>
    ''' Ajoute un texte dans le formulaire
    ''' </summary>
    ''' <param name="p_strText">Texte à ajouter</param>
    ''' <param name="p_blnInPanel">Ajoute le contrôle dans un pannel bordé</param>
    ''' <param name="p_height">défini la hauteur du controle</param>
    ''' <remarks></remarks>
    Public Function AddText(ByVal p_strText As String, Optional ByVal p_blnInPanel As Boolean = False, Optional ByVal p_height As Integer = -1) As Label
        Dim l_Panel As Panel = Nothing
        Dim l_label As New Label
        ' Empty or whitespace-only text adds nothing and returns Nothing.
        If p_strText.Trim.Length = 0 Then Return Nothing
        l_label.Text = p_strText
        l_label.TextAlign = ContentAlignment.MiddleLeft

        If p_blnInPanel Then
            l_Panel = New Panel
            l_Panel.BorderStyle = BorderStyle.Fixed3D
            l_Panel.Controls.Add(l_label)
            Me.pnl_Content.Controls.Add(l_Panel)
            l_Panel.Dock = DockStyle.Top
            ' The panel takes the label's height at this point, before any docking or forced
            ' height.
            l_Panel.Height = l_label.Height
        Else
            ' Si le texte apparait directoement
            Me.pnl_Content.Controls.Add(l_label)
        End If
        ' -1 means no forced height; the label then docks at the top at its own height.
        If Not p_height = -1 Then
            ' si la hauteur est forcée
            l_label.AutoSize = False
            l_label.Dock = DockStyle.Fill
            If p_blnInPanel Then
                l_Panel.Height = p_height
            Else
                pnl_Content.Height = p_height
            End If
        Else
            l_label.Dock = DockStyle.Top
        End If
        ' Height and width are recomputed after every added text, so the form grows with each
        ' call.
        Me.f_Actualise_Hauteur()
        Me.f_Actualise_Largeur()
        Return l_label
    End Function

    ''' <summary>
    ''' Ajoute des bouttons dans le formulaire
    ''' </summary>
    ''' <param name="p_NbButtons">nombre de bouton a ajouter</param>
    ''' <param name="p_TextButtons">Textes des boutons</param>
    ''' <param name="p_ValueButtons">Valeur de retour du formulaire</param>
    ''' <remarks></remarks>
    Public Sub AddButtons(ByVal p_NbButtons As Integer, ByVal p_TextButtons() As String, ByVal p_ValueButtons() As DialogResult)
        Dim i As Integer
        Dim handle As Windows.Forms.Button
        Dim LastWidth As Integer
        ' The first button's right edge sits 15 pixels inside the form width.
        LastWidth = Me.Width - 15
        ' Text and value counts must both equal p_NbButtons; otherwise nothing is added and no
        ' error is raised.
        If Not p_TextButtons.Length = p_NbButtons Then Exit Sub
        If Not p_ValueButtons.Length = p_NbButtons Then Exit Sub

        ' A copy is kept, so later changes to the caller's array don't change the results.
        Me._ValueButtons = p_ValueButtons.Clone

        ' Buttons are placed right to left, so the last one ends up rightmost. With a width of
        ' 300, a 60-wide button gets Left 225 and the next one ends at 210.
        For i = p_NbButtons - 1 To 0 Step -1
            handle = New Windows.Forms.Button
            handle.Text = p_TextButtons(i)
            ' Tag holds the index into _ValueButtons that Click_button reads back.
            handle.Tag = i ' on passe le numéro du boutton à valeur de retour 
            AddHandler handle.Click, AddressOf Click_button
            Me.pnl_Boutons.Controls.Add(handle)
            ' Width is the button's preferred width for its caption, border and padding included.
            handle.AutoSize = True
            handle.Width = handle.PreferredSize.Width
            handle.Left = LastWidth - handle.Width
            LastWidth = handle.Left - 15
            ' Anchored after placement so the buttons follow the right edge when the form width
            ' changes later.
            handle.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Next i
    End Sub
#End Region

#Region "Fonctions privées"

    ''' <summary>
    ''' Apparence de controles selon le type de communication
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_AppliqueType()
        ' Other type values leave both panels as they are.
        Select Case Me._type
            Case eTypePopUpMessage.Message
                Me.pnl_Image.Visible = True
                Me.pnl_Boutons.Visible = True
            Case eTypePopUpMessage.Popup
                Me.pnl_Boutons.Visible = False
                Me.pnl_Image.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Actualise la taille de la fenêtre
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Actualise_Hauteur()
        Dim h As Integer
        Dim l_ctrl As Windows.Forms.Control

        ' Titre
        h = Me.lbl_Titre.Height
        ' Boutons
        If Me.pnl_Boutons.Visible OrElse Me._type = eTypePopUpMessage.Message Then
            h += Me.pnl_Boutons.Height
        End If
        ' Controles rajoutés
        For Each l_ctrl In Me.pnl_Content.Controls
            ' pnl_Image is docked beside the content, so it adds no height. With a 22 title, a 34
            ' button bar and one 23 label, the client height is 79.
            h += l_ctrl.Height
        Next
        Me.Height = h + Me.Height - Me.ClientSize.Height
    End Sub

    ''' <summary>
    ''' Ajustement de la largeur du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Actualise_Largeur()
        Dim Largeur As Integer = 0
        Dim g As Graphics = Me.CreateGraphics
        Dim size As SizeF
        Dim l_ctrl As Control
        size = g.MeasureString(Me._strTitle, Me.Font)
        Largeur = size.Width

        ' Controles rajoutés
        For Each l_ctrl In Me.pnl_Content.Controls
            ' A text wrapped in a bordered panel is measured by the label it contains.
            Dim l_text As String = l_ctrl.Text
            If TypeOf l_ctrl Is Panel AndAlso l_ctrl.Controls.Count > 0 Then l_text = l_ctrl.Controls(0).Text
            size = g.MeasureString(l_text, Me.Font)
            If Largeur < size.Width Then
                Largeur = size.Width
            End If
        Next
        g.Dispose()
        Largeur += 40
        Me.Width = Largeur
    End Sub

    ''' <summary>
    ''' Actualise les image du forumalire selon le style
    ''' </summary>
    ''' <param name="p_Style"></param>
    ''' <remarks></remarks>
    Private Sub f_AppliqueStyle(ByVal p_Style As MsgBoxStyle)

        ' Each matching flag overwrites the image, so Question wins when several are set. Critical
        ' shows the Error icon.
        If (p_Style And MsgBoxStyle.Exclamation) = MsgBoxStyle.Critical Then
            Me.pnl_Image.Visible = True
            Me.pic_Image.Image = System.Drawing.SystemIcons.Error.ToBitmap
        End If

        If (p_Style And MsgBoxStyle.Exclamation) = MsgBoxStyle.Exclamation Then
            Me.pnl_Image.Visible = True
            Me.pic_Image.Image = System.Drawing.SystemIcons.Exclamation.ToBitmap
        End If

        If (p_Style And MsgBoxStyle.Information) <> 0 Then
            Me.pnl_Image.Visible = True
            Me.pic_Image.Image = System.Drawing.SystemIcons.Information.ToBitmap
        End If

        If (p_Style And MsgBoxStyle.Exclamation) = MsgBoxStyle.Question Then
            Me.pnl_Image.Visible = True
            Me.pic_Image.Image = System.Drawing.SystemIcons.Question.ToBitmap
        End If

        If (p_Style And MsgBoxStyle.OkCancel) <> 0 Then

        End If

        If (p_Style And MsgBoxStyle.OkOnly) <> 0 Then

        End If

        If (p_Style And MsgBoxStyle.AbortRetryIgnore) <> 0 Then

        End If

        If (p_Style And MsgBoxStyle.YesNo) <> 0 Then

        End If

        If (p_Style And MsgBoxStyle.YesNoCancel) <> 0 Then

        End If
    End Sub

    ''' <summary>
    ''' On a modal form, setting DialogResult closes it with the value mapped to this button.
    ''' </summary>
    Private Sub Click_button(ByVal sender As Object, ByVal e As EventArgs)
        ' On assigne la valeur définie dans la boite de dialogue
        Me.DialogResult = Me._ValueButtons(CInt(CType(sender, Windows.Forms.Button).Tag))
    End Sub

    Private Sub Formulaire_Agencer()
        Select Case Me._type
            Case eTypePopUpMessage.Message
                ' Titre + Contenu
                Me.pnl_Boutons.Visible = True
            Case eTypePopUpMessage.Popup
                Me.pnl_Boutons.Visible = False
        End Select
    End Sub
#End Region

#Region "Evenements des contrôles"

    ''' <summary>
    ''' Abort means dismissed without an answer; the form is hidden, not disposed.
    ''' </summary>
    Private Sub Pic_Quitter_Click(sender As Object, e As EventArgs) Handles Pic_Quitter.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.Hide()
    End Sub

    Private Sub lbl_Titre_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lbl_Titre.MouseDown
        ' Offset from the cursor in screen coordinates to the form corner, e.g. form (100,100) and
        ' click (130,110) give (-30,-10).
        Me._lastClic = Me.Location - Me.PointToScreen(e.Location)
    End Sub

    Private Sub lbl_Titre_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lbl_Titre.MouseMove
        If (e.Button And Windows.Forms.MouseButtons.Left) <> 0 AndAlso Me._lastClic <> e.Location Then
            ' Adding the offset back keeps the grabbed point under the cursor while dragging.
            Me.Location = Me.PointToScreen(e.Location) + Me._lastClic
        End If
    End Sub

    Private Sub frmPopUpMessage_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then    'Touche Echap
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Me.Hide()
        End If
    End Sub

#End Region

End Class
