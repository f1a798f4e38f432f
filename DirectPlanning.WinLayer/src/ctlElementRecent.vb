''' <summary>
''' Recent document tile with two independent states: Actif, set on hover, and Selectionner, set on
''' click. Actif takes precedence when the colours are chosen.
''' </summary>
Public Class ctlElementRecent

#Region " Variables Locales "

  'Flag indiquant que l'objet et selectionne
  Private _blnSelectionner As Boolean

  'Variables locales 
  Private _clrBords As Color
  Private _clrBordsIn As Color
  Private _clrBordsOut As Color
  Private _clrCentre As Color
  Private _clrGlossNord As Color
  Private _clrGlossSud As Color

  'Timer pour gestion des tooltips 
  Private _toolTip As ToolTip

  ''' <summary>
  ''' Variable indiquant si le bouton est actif
  ''' </summary>
  ''' <remarks></remarks>
  Private _tmr As Timer
  Private _blnActif As Boolean

  ''' <summary>
  ''' Rectangle bornes du controle
  ''' </summary>
  ''' <remarks></remarks>
  Private _rctBornes As Rectangle

#End Region

#Region " ctes Evenements "

  ''' <summary>
  ''' Evenement lorsque l'utilisateur ouvre le document
  ''' </summary>
  ''' <remarks></remarks>
  Public Event Ouvrir(ByRef sender As Object, ByVal e As EventArgs)
  Public Event Selection(ByRef sender As Object, ByVal e As EventArgs)

  ''' <summary>
  ''' Evenement indiquant que l'utilisateur selectionne cet element
  ''' Cela implique donc une decselection de l'autre control
  ''' ayant ce status
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Event Change_Actif(ByRef sender As Object, ByVal e As EventArgs)

#End Region

#Region " Constructeur "
  Public Sub New()

    ' Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()
    ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    _blnActif = False
    ' The timer has a Tick event, so Tick_Timer runs on the UI thread. Enabling it and then
    ' calling Stop leaves it stopped; only the hover handler starts it. 1100 ms is the delay from
    ' hover to tooltip.
    _tmr = New Timer
    _tmr.Enabled = True
    _tmr.Interval = 1100
    _tmr.Stop()
    AddHandler _tmr.Tick, AddressOf Tick_Timer

  End Sub
#End Region

#Region " Accesseurs "

  ''' <summary>
  ''' Retourne ou positionne l'etat selectionne du control
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Selectionner() As Boolean
    Get
      Return _blnSelectionner
    End Get
    Set(ByVal value As Boolean)
      ' Only a real change repaints. Unlike a click, this setter raises no Selection event, so a
      ' container can clear the selection without a notification.
      If _blnSelectionner <> value Then
        _blnSelectionner = value
        Refresh()
      End If

    End Set
  End Property

  ''' <summary>
  ''' Retourne ou positonne l'image du bouton
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Image() As Image
    Get
      Return pnl_Image.BackgroundImage
    End Get
    Set(ByVal value As Image)
      pnl_Image.BackgroundImage = value
    End Set
  End Property

  ''' <summary>
  ''' Retourne ou positionne la police du premier libelle
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Police_Ligne1() As Font
    Get
      Return lbl_Ligne1.Font
    End Get
    Set(ByVal value As Font)
      lbl_Ligne1.Font = value
    End Set
  End Property

  ''' <summary>
  ''' Retourne ou positionne la police du 2eme libelle
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Police_Ligne2() As Font
    Get
      Return lbl_Ligne2.Font
    End Get
    Set(ByVal value As Font)
      lbl_Ligne2.Font = value
    End Set
  End Property

  ''' <summary>
  ''' Retourne ou positionne le libelle de la premiere ligne
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Text_Ligne1() As String
    Get
      Return lbl_Ligne1.Text
    End Get
    Set(ByVal value As String)
      lbl_Ligne1.Text = value
    End Set
  End Property

  ''' <summary>
  ''' Retourne ou positionne le libelle de 2eme ligne
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Text_Ligne2() As String
    Get
      Return lbl_Ligne2.Text
    End Get
    Set(ByVal value As String)
      lbl_Ligne2.Text = value
    End Set
  End Property

  ''' <summary>
  ''' Retourne ou position l'alignement du texte 1ere ligne
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property ALignement_Ligne1() As ContentAlignment
    Get
      Return lbl_Ligne1.TextAlign
    End Get
    Set(ByVal value As ContentAlignment)
      lbl_Ligne1.TextAlign = value
    End Set
  End Property

  ''' <summary>
  ''' Retourne ou positione l'alignement du texte 2nde ligne
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property ALignement_Ligne2() As ContentAlignment
    Get
      Return lbl_Ligne2.TextAlign
    End Get
    Set(ByVal value As ContentAlignment)
      lbl_Ligne2.TextAlign = value
    End Set
  End Property

  ''' <summary>
  ''' Retourne ou positionne la valeur actif du control
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Actif() As Boolean
    Get
      Return _blnActif
    End Get
    Set(ByVal p_blnValue As Boolean)
      ' Change_Actif is raised only on a change from False to True, after the repaint.
      If _blnActif <> p_blnValue Then
        'Maj de la variable de stockage
        _blnActif = p_blnValue
        'Raffraichissement du bouton
        Refresh()
        'Si valeur = true 
        If _blnActif Then
          'Lancement de l'evenement Change_actif
          RaiseEvent Change_Actif(Me, New EventArgs)
        End If
      End If

      'Gestion arret du timer
      If Not p_blnValue Then
        ' Runs on every False assignment, even when Actif was already False. Deactivating a tile
        ' therefore cancels a pending tooltip.
        _tmr.Stop()
      End If
    End Set
  End Property

#End Region

#Region " Fonctions Privées "

  ''' <summary>
  ''' Sub Permettant de dessiner le composant
  ''' </summary>
  ''' <param name="p_Graph">Objet Graphics CIble</param>
  ''' <remarks></remarks>
  Public Sub f_Dessine(ByVal p_Graph As Graphics)

    ' Public so any Graphics can be used, but the drawing overload does nothing until a Paint has
    ' stored non-empty bounds in _rctBornes. The colour fields set here are read by that overload,
    ' so they must be assigned before the call.
    Dim objCt As New claColorTable
    'Attribution des couleurs
    'Ici on teste l'état du bouton
    If _blnActif Then
      _clrBords = objCt.ButtonSelectedBgOut
      _clrBordsIn = objCt.ButtonSelectedBorderIn
      _clrBordsOut = objCt.ButtonSelectedBorderOut
      _clrCentre = objCt.ButtonPressedBgCenter
      _clrGlossNord = objCt.ButtonSelectedGlossyNorth
      _clrGlossSud = objCt.ButtonSelectedGlossySouth
    Else
      If _blnSelectionner Then
        _clrBords = objCt.ButtonPressedBgOut
        _clrBordsIn = objCt.ButtonPressedBorderIn
        _clrBordsOut = objCt.ButtonPressedBorderOut
        _clrCentre = objCt.ButtonPressedBgCenter
        _clrGlossNord = objCt.ButtonPressedGlossyNorth
        _clrGlossSud = objCt.ButtonPressedGlossySouth
      Else
        _clrBords = Color.White
        _clrBordsIn = objCt.DropDownGripBorder
        _clrBordsOut = objCt.DropDownGripDark
        _clrCentre = objCt.DropDownGripLight
        _clrGlossNord = objCt.DropDownGripNorth
        _clrGlossSud = Color.White
      End If
    End If

    'Dessin du control
    f_Dessine(p_Graph, Me.ClientRectangle, claDessin.Corners.Toutes)

  End Sub

  ''' <summary>
  ''' Procedure de Dessin du Bouton
  ''' </summary>
  ''' <param name="p_Graph">Graphics de l'objet CIble</param>
  ''' <param name="p_Rect">Rectagle de dessin du controle</param>
  ''' <param name="p_Corners">Corners à utiliser lors du dessin du bouton</param>
  ''' <remarks></remarks>
  Private Sub f_Dessine(ByVal p_Graph As Graphics, ByVal p_Rect As Rectangle, ByVal p_Corners As claDessin.Corners)
    Dim objCt As New claColorTable
    'Avant toute chose, on regarde si la valeur affecter au bornes est suffisante
    If _rctBornes.Height <= 0 Or _rctBornes.Width <= 0 Then
      ' Pas de dessin possible
      Exit Sub
    End If

    'on défini les rectangles qui vont nous servir 
    'en premier le rectangle vide (qui gère les bords)
    Dim rct As Rectangle = Rectangle.FromLTRB(p_Rect.Left, p_Rect.Top, _
                                              p_Rect.Right - 1, p_Rect.Bottom - 1)
    'en 2eme lieu le rectangle plein (qui gère le foit du bouton et le dessin du bord interne)
    Dim rctIn As Rectangle = Rectangle.FromLTRB(p_Rect.Left + 1, p_Rect.Top + 1, _
                                                p_Rect.Right - 2, p_Rect.Bottom - 2)

    ' Dessin du tableau de gloss
    Dim rctGloss As Rectangle = Rectangle.FromLTRB(p_Rect.Left + 1, p_Rect.Top + 1, _
                                                  p_Rect.Right - 2, p_Rect.Top _
                                                  + Convert.ToInt32(p_Rect.Height * 0.36))


    'Definition d'un GraphicPath caracterisant le bouton
    Dim gphPath As Drawing2D.GraphicsPath = claDessin.RoundRectangle(rct, 3, p_Corners)

    '*****************************************
    'Dessin du rectangle Plein
    Dim sbrFond As New SolidBrush(_clrBords)
    ' Base fill of the whole rounded shape with the edge colour; the later layers draw over it.
    p_Graph.FillPath(sbrFond, gphPath)
    sbrFond.Dispose()
    sbrFond = Nothing

    '*****************************************
    'Dessin du rectangle d'ombre
    'Definition d'un rectangle plus grand 
    Dim gphPath2 As New Drawing2D.GraphicsPath()
    ' The ellipse is twice the tile height, so its centre lies on the bottom edge, matching
    ' CenterPoint, and only its upper half overlaps the tile. The result is a glow of _clrCentre
    ' rising from the bottom and fading to _clrBords.
    gphPath2.AddEllipse(New Rectangle(p_Rect.Left, _
                                      p_Rect.Top, _
                                      p_Rect.Width, _
                                      p_Rect.Height * 2))

    gphPath2.CloseFigure()
    Dim lgbGradBrush As New Drawing2D.PathGradientBrush(gphPath2)
    lgbGradBrush.WrapMode = Drawing2D.WrapMode.Clamp
    lgbGradBrush.CenterPoint = New PointF(p_Rect.Left + p_Rect.Width / 2, p_Rect.Bottom)
    lgbGradBrush.CenterColor = _clrCentre
    lgbGradBrush.SurroundColors = New Color() {_clrBords}

    Dim blendFactor As New Drawing2D.Blend(3)
    blendFactor.Factors = New Single() {0.0F, 0.8F, 0.0F}
    blendFactor.Positions = New Single() {0.0F, 0.3F, 1.0F}

    ' The glow is clipped to the bounding rectangle of the rounded shape within the current clip.
    ' GetBounds makes this clip a plain rectangle.
    Dim actualRegion As Region = p_Graph.Clip
    Dim rgn As New Region(gphPath)
    rgn.Intersect(actualRegion)
    p_Graph.SetClip(rgn.GetBounds(p_Graph))

    'Application du brush sur le graphique
    p_Graph.FillPath(lgbGradBrush, gphPath2)

    ' Restores the caller's clip. Without this, the clip set above would remain on the Graphics
    ' after the method returns.
    p_Graph.Clip = actualRegion
    actualRegion.Dispose()

    lgbGradBrush.Dispose()
    lgbGradBrush = Nothing
    rgn.Dispose()
    rgn = Nothing

    '*****************************************
    'Dessin des Lignes

    Dim pne As New Pen(_clrBordsOut)
    ' rct ends one pixel short of Right and Bottom so the outer outline stays inside the client
    ' area. The inner outline uses rctIn, one pixel further in.
    p_Graph.DrawPath(pne, gphPath)
    gphPath2.Dispose()
    gphPath2 = Nothing

    ' gphPath2 holds three paths in turn, and each is disposed before the variable is reassigned.
    gphPath2 = claDessin.RoundRectangle(rctIn, 3, p_Corners)
    pne.Dispose()
    pne = New Pen(_clrBordsIn)
    p_Graph.DrawPath(pne, gphPath2)

    pne.Dispose()
    pne = Nothing
    gphPath2.Dispose()
    gphPath2 = Nothing

    '*******************************************************
    'Ici on rajoute le brush de meme dimenssion que 
    'ce lui du glossy important
    'Creation de la zone glossy 
    gphPath2 = claDessin.RoundRectangle(rctGloss, 3, p_Corners)

    ' rctGloss covers the top 36% of the tile: at the designer height of 45, Convert.ToInt32(16.2)
    ' gives 16 pixels. The 90-degree angle runs the gradient from the north colour at the top to
    ' the south colour at the bottom. Drawn last, the gloss covers the outlines in that band.
    Dim lgB As New Drawing2D.LinearGradientBrush(rctGloss, _clrGlossNord, _clrGlossSud, 90.0F)
    lgB.WrapMode = Drawing2D.WrapMode.TileFlipXY
    p_Graph.FillPath(lgB, gphPath2)
    lgB.Dispose()
    lgB = Nothing
    gphPath2.Dispose()
    gphPath2 = Nothing

    '****************************************
    'Liberation des ressources
    gphPath.Dispose()
    gphPath = Nothing

  End Sub

#End Region

#Region " Sub Déclencheur "

  ''' <summary>
  ''' Permet de lancer la Tool tip du 
  ''' 'controle
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub Tick_Timer(ByVal sender As Object, ByVal e As EventArgs)
    'Creation au besoin du controle 
    If _toolTip Is Nothing Then
      ' Created on the first tick and reused afterwards.
      _toolTip = New ToolTip()
    End If

    ' Without a parent form no tooltip is shown, but the timer is still stopped.
    If Me.ParentForm IsNot Nothing Then
      'Recuperaiton de la position du curseur
      Dim pt As New Point(Cursor.Position.X, Cursor.Position.Y)
      ' Cursor.Position is in screen coordinates, while Show positions the tip relative to the
      ' window it is given. The 16-pixel offset keeps the tip from under the pointer, and it stays
      ' visible for 3000 ms.
      pt = Me.ParentForm.PointToClient(pt)
      pt.X += 16
      pt.Y += 16
      'Mise en page du ToolTip
      _toolTip.Show(Text_Ligne1 & Environment.NewLine & Text_Ligne2, Me.ParentForm, pt.X, pt.Y, 3000)
    End If
    ' One tick per hover: the tooltip appears once until the timer is started again.
    _tmr.Stop()
  End Sub

#End Region

#Region " Gestion Evenementielle "

  ''' <summary>
  ''' Procedure de gestion du Paint de l'objet
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub ctlElementRecent_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint


    'Avant toute chose on défini les bornes du control  
    _rctBornes = Me.ClientRectangle
    ' Appel de la procedure de dessin
    f_Dessine(e.Graphics)
  End Sub

  ''' <summary>
  ''' One handler serves all four children, since the image and content panels cover the whole tile.
  ''' Only the first click raises Selection; clearing goes through Selectionner.
  ''' </summary>
  Private Sub lbl_Ligne1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Ligne1.Click, lbl_Ligne2.Click, pnl_Contenu.Click, pnl_Image.Click
    If Not _blnSelectionner Then
      _blnSelectionner = True
      RaiseEvent Selection(Me, New EventArgs)
      Refresh()
    End If

  End Sub

  ''' <summary>
  ''' Stopping the timer keeps the tooltip from appearing after the document is opened.
  ''' </summary>
  Private Sub lbl_Ligne1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_Ligne1.DoubleClick, lbl_Ligne2.DoubleClick, pnl_Contenu.DoubleClick, pnl_Image.DoubleClick
    'Arret du timer
    _tmr.Stop()
    'Déclanchement de l'évèùnement 
    RaiseEvent Ouvrir(Me, New EventArgs)
  End Sub

  ''' <summary>
  ''' MouseHover fires after the system hover time, so the tooltip appears that long plus 1100 ms
  ''' after the pointer comes to rest. Nothing in this class sets Actif back to False; the tile
  ''' stays active until Actif is assigned False from outside.
  ''' </summary>
  Private Sub lbl_Ligne1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_Ligne1.MouseHover, lbl_Ligne2.MouseHover, pnl_Contenu.MouseHover, pnl_Image.MouseHover
    If Not _blnActif Then
      'Modification du Status
      Actif = True
      'Raffraichissement
      Refresh()
      'Lancement du Timer
      _tmr.Start()
      'Transfert de la focus
      If Me.Parent IsNot Nothing Then
        Me.Parent.Focus()
      End If
    End If

  End Sub

#End Region

End Class
