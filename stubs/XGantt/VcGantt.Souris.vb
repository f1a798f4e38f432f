' Stand-in for the Gantt control of the outside component (NETRONIC.XGantt): the user's actions
' with the mouse and the keyboard, and the events they raise (marking, moving and sizing nodes,
' creating nodes and links, clicks, date lines, time scale, tool tips, scrolling).

Partial Public Class VcGantt

#Region "Types"

    Private Enum eActionSouris
        Aucune
        MarquerNoeud
        DeplacerNoeuds
        TirerDebut
        TirerFin
        CreerNoeud
        CreerLien
        DeplacerLigneDate
        RedimensionnerEchelle
        DeplacerSeparateur
    End Enum

    Private Enum eZone
        Aucune
        Diagramme
        Echelle
        Table
        Coin
        Separateur
    End Enum

    ''' <summary>
    ''' Ce qui se trouve sous un point du contrôle.
    ''' </summary>
    Private Class Cible
        Friend Zone As eZone
        Friend Ligne As LigneDiagramme
        Friend Noeud As VcNode
        Friend Couche As VcLayer
        Friend LiensTouches As New List(Of VcLink)
        Friend LigneDate As VcDateLine
    End Class

#End Region

#Region "Variables"

    Private _eAction As eActionSouris = eActionSouris.Aucune
    Private _oPointDepart As Point
    Private _oPointCourant As Point
    Private _blnGlisse As Boolean
    Private _oNoeudSaisi As VcNode
    Private _oCoucheSaisie As VcLayer
    Private _oLigneSaisie As VcDateLine
    Private _oLigneDepart As LigneDiagramme
    Private _strCleBulle As String = ""
    ''' <summary>Lien choisi d'un clic (dessiné en rouge, supprimé par la touche Suppr).</summary>
    Friend LienChoisi As VcLink
    ''' <summary>Champ du code calendrier d'un noeud (durées posées à la souris).</summary>
    Private Const CHAMP_CALENDRIER_NOEUD As Integer = 6
    Private Const MARGE_SAISIE As Integer = 4

#End Region

#Region "Recherche sous le pointeur"

    Private Function f_Cible(ByVal p_oPoint As Point) As Cible
        Disposer()
        Dim oCible As New Cible
        Dim oDiagramme As Rectangle = Zone_Diagramme()
        If p_oPoint.Y >= oDiagramme.Top AndAlso Math.Abs(p_oPoint.X - oDiagramme.Left) <= 3 Then
            oCible.Zone = eZone.Separateur
        ElseIf oDiagramme.Contains(p_oPoint) Then
            oCible.Zone = eZone.Diagramme
        ElseIf Zone_Echelle().Contains(p_oPoint) Then
            oCible.Zone = eZone.Echelle
        ElseIf Zone_Table().Contains(p_oPoint) Then
            oCible.Zone = eZone.Table
        ElseIf p_oPoint.X < oDiagramme.Left AndAlso p_oPoint.Y < oDiagramme.Top Then
            oCible.Zone = eZone.Coin
        End If
        If oCible.Zone <> eZone.Diagramme AndAlso oCible.Zone <> eZone.Table Then Return oCible

        Dim intY As Integer = p_oPoint.Y - oDiagramme.Top + _intDecalageVertical
        oCible.Ligne = Lignes.Find(Function(l) intY >= l.Y AndAlso intY < l.Y + l.Hauteur)
        If oCible.Zone = eZone.Table Then Return oCible

        ' Noeud : la dernière couche dessinée sous le point l'emporte.
        If oCible.Ligne IsNot Nothing Then
            For Each oNoeud As VcNode In oCible.Ligne.NoeudsLigne
                For Each oCouche As VcLayer In _oCouches.Liste
                    If Not Couche_Portee(oNoeud, oCouche) Then Continue For
                    Dim oRect As RectangleF = Rectangle_Couche(oNoeud, oCouche)
                    oRect.Inflate(1, 1)
                    If oRect.Contains(p_oPoint) Then
                        oCible.Noeud = oNoeud
                        oCible.Couche = oCouche
                    End If
                Next
            Next
        End If
        For Each oLien As VcLink In Liens
            Dim tab As PointF() = Trace_Lien(oLien)
            For i As Integer = 0 To tab.Length - 2
                If f_Distance(p_oPoint, tab(i), tab(i + 1)) <= 3 Then
                    oCible.LiensTouches.Add(oLien)
                    Exit For
                End If
            Next
        Next
        For Each oLigne As VcDateLine In _oLignesDates.Liste
            If oLigne.Visible AndAlso Math.Abs(p_oPoint.X - X_Ligne_Date(oLigne)) <= 3 Then oCible.LigneDate = oLigne
        Next
        Return oCible
    End Function

    Private Shared Function f_Distance(ByVal p_oPoint As Point, ByVal p_oA As PointF, ByVal p_oB As PointF) As Double
        Dim dblDx As Double = p_oB.X - p_oA.X
        Dim dblDy As Double = p_oB.Y - p_oA.Y
        Dim dblLongueur As Double = dblDx * dblDx + dblDy * dblDy
        Dim dblT As Double = If(dblLongueur = 0, 0, Math.Max(0, Math.Min(1, ((p_oPoint.X - p_oA.X) * dblDx + (p_oPoint.Y - p_oA.Y) * dblDy) / dblLongueur)))
        Dim dblX As Double = p_oA.X + dblT * dblDx - p_oPoint.X
        Dim dblY As Double = p_oA.Y + dblT * dblDy - p_oPoint.Y
        Return Math.Sqrt(dblX * dblX + dblY * dblY)
    End Function

    ' Bord tiré d'une couche redimensionnable (TirerDebut, TirerFin) ou Aucune.
    Private Function f_Bord(ByVal p_oCible As Cible, ByVal p_oPoint As Point) As eActionSouris
        If p_oCible.Noeud Is Nothing OrElse p_oCible.Couche Is Nothing Then Return eActionSouris.Aucune
        If p_oCible.Couche.Sizeable <> VcLayerSizeability.vcLayerSizeabilityHorizontal OrElse p_oCible.Noeud.MoveMode = VcNodeMoveMode.vcMoveModeNo Then Return eActionSouris.Aucune
        Dim oRect As RectangleF = Rectangle_Couche(p_oCible.Noeud, p_oCible.Couche)
        If Math.Abs(p_oPoint.X - oRect.Right) <= MARGE_SAISIE Then Return eActionSouris.TirerFin
        If Math.Abs(p_oPoint.X - oRect.Left) <= MARGE_SAISIE Then Return eActionSouris.TirerDebut
        Return eActionSouris.Aucune
    End Function

#End Region

#Region "Souris"

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Not Focused Then Focus()
        If e.Button <> MouseButtons.Left Then Return
        _oPointDepart = e.Location
        _oPointCourant = e.Location
        _blnGlisse = False
        _eAction = eActionSouris.Aucune
        Dim oCible As Cible = f_Cible(e.Location)
        _oLigneDepart = oCible.Ligne

        Select Case oCible.Zone
            Case eZone.Separateur
                _eAction = eActionSouris.DeplacerSeparateur
            Case eZone.Echelle
                _eAction = eActionSouris.RedimensionnerEchelle
            Case eZone.Diagramme
                f_Appuyer_Diagramme(oCible, e.Location)
        End Select
    End Sub

    Private Sub f_Appuyer_Diagramme(ByVal p_oCible As Cible, ByVal p_oPoint As Point)
        If p_oCible.LigneDate IsNot Nothing AndAlso p_oCible.LigneDate.Movable Then
            _oLigneSaisie = p_oCible.LigneDate
            _eAction = eActionSouris.DeplacerLigneDate
            Return
        End If

        If p_oCible.Noeud IsNot Nothing Then
            _oNoeudSaisi = p_oCible.Noeud
            _oCoucheSaisie = p_oCible.Couche
            If _eMode = VcInteractionMode.vcInteractionModeLinkCreation Then
                _eAction = eActionSouris.CreerLien
                Return
            End If
            Dim eBord As eActionSouris = f_Bord(p_oCible, p_oPoint)
            ' Ctrl ajoute ou retire le noeud de la sélection ; sinon il devient seul marqué,
            ' sauf s'il l'était déjà (on déplace alors toute la sélection).
            If (ModifierKeys And Keys.Control) = Keys.Control Then
                p_oCible.Noeud.Marked = Not p_oCible.Noeud.Marked
                f_Signaler_Marquage()
            ElseIf Not p_oCible.Noeud.Marked OrElse eBord <> eActionSouris.Aucune Then
                Marquer_Seul(p_oCible.Noeud)
            End If
            RaiseEvent VcNodeLeftClicking(Me, New VcNodeClickingEventArgs(p_oCible.Noeud, p_oPoint.X, p_oPoint.Y))
            If eBord <> eActionSouris.Aucune Then
                _eAction = eBord
            ElseIf p_oCible.Noeud.MoveMode <> VcNodeMoveMode.vcMoveModeNo Then
                _eAction = eActionSouris.DeplacerNoeuds
            Else
                _eAction = eActionSouris.MarquerNoeud
            End If
            Return
        End If

        If p_oCible.LiensTouches.Count > 0 Then
            LienChoisi = p_oCible.LiensTouches(0)
            Rafraichir(False)
            Return
        End If

        LienChoisi = Nothing
        If _eMode = VcInteractionMode.vcInteractionModeNodeCreation AndAlso _blnCreationNoeuds AndAlso p_oCible.Ligne IsNot Nothing Then
            _eAction = eActionSouris.CreerNoeud
            Return
        End If
        Marquer_Seul(Nothing)
        RaiseEvent VcDiagramLeftClicking(Me, New VcDiagramClickingEventArgs(p_oPoint.X, p_oPoint.Y))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If _eAction <> eActionSouris.Aucune AndAlso e.Button = MouseButtons.Left Then
            _oPointCourant = e.Location
            If Math.Abs(e.X - _oPointDepart.X) > 3 OrElse Math.Abs(e.Y - _oPointDepart.Y) > 3 Then _blnGlisse = True
            Invalidate()
            Return
        End If
        If e.Button <> MouseButtons.None Then Return

        Dim oCible As Cible = f_Cible(e.Location)
        If oCible.Zone = eZone.Separateur OrElse (oCible.LigneDate IsNot Nothing AndAlso oCible.LigneDate.Movable) OrElse f_Bord(oCible, e.Location) <> eActionSouris.Aucune Then
            Cursor = Cursors.SizeWE
        Else
            Cursor = If(_eMode = VcInteractionMode.vcInteractionModeSelection, Cursors.Default, Cursors.Cross)
        End If
        f_Bulle(oCible, e.Location)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button = MouseButtons.Right Then
            f_Clic_Droit(e.Location)
            Return
        End If
        If e.Button <> MouseButtons.Left Then Return
        Dim eAction As eActionSouris = _eAction
        _eAction = eActionSouris.Aucune
        _oPointCourant = e.Location
        Try
            Select Case eAction
                Case eActionSouris.DeplacerNoeuds
                    If _blnGlisse Then f_Terminer_Deplacement()
                Case eActionSouris.TirerDebut, eActionSouris.TirerFin
                    If _blnGlisse Then f_Terminer_Redimensionnement(eAction = eActionSouris.TirerFin)
                Case eActionSouris.CreerNoeud
                    If _blnGlisse Then f_Creer_Noeud()
                Case eActionSouris.CreerLien
                    Dim oCible As Cible = f_Cible(e.Location)
                    If oCible.Noeud IsNot Nothing AndAlso oCible.Noeud IsNot _oNoeudSaisi Then f_Creer_Lien(_oNoeudSaisi, oCible.Noeud)
                Case eActionSouris.DeplacerLigneDate
                    If _blnGlisse Then f_Terminer_Ligne_Date()
                Case eActionSouris.RedimensionnerEchelle
                    If _blnGlisse Then f_Terminer_Echelle()
                Case eActionSouris.DeplacerSeparateur
                    If _blnGlisse Then Changer_Largeur_Table(e.X)
            End Select
        Finally
            _oNoeudSaisi = Nothing
            _oCoucheSaisie = Nothing
            _oLigneSaisie = Nothing
            Invalidate()
        End Try
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        If e.Button <> MouseButtons.Left Then Return
        _eAction = eActionSouris.Aucune
        Dim oCible As Cible = f_Cible(e.Location)
        Select Case oCible.Zone
            Case eZone.Diagramme
                If oCible.Noeud IsNot Nothing Then
                    RaiseEvent VcNodeLeftDoubleClicking(Me, New VcNodeClickingEventArgs(oCible.Noeud, e.X, e.Y))
                ElseIf oCible.LiensTouches.Count > 0 Then
                    RaiseEvent VcLinksLeftDoubleClicking(Me, New VcLinksClickingEventArgs(New VcLinkCollection(oCible.LiensTouches), e.X, e.Y))
                Else
                    RaiseEvent VcDiagramLeftDoubleClicking(Me, New VcDiagramClickingEventArgs(e.X, e.Y))
                End If
            Case eZone.Echelle
                RaiseEvent VcTimeScaleLeftDoubleClicking(Me, New VcTimeScaleClickingEventArgs(e.X, e.Y))
            Case eZone.Coin
                RaiseEvent VcNumericScaleLeftDoubleClicking(Me, New VcNumericScaleClickingEventArgs(e.X, e.Y))
            Case eZone.Table
                If oCible.Ligne IsNot Nothing AndAlso oCible.Ligne.Groupe IsNot Nothing Then
                    ' Par défaut, le double clic plie ou déplie le groupe.
                    Dim oArgs As New VcGroupClickingEventArgs(oCible.Ligne.Groupe, e.X, e.Y)
                    RaiseEvent VcGroupLeftDoubleClicking(Me, oArgs)
                    If Not oArgs.Refuse Then oCible.Ligne.Groupe.Collapsed = Not oCible.Ligne.Groupe.Collapsed
                End If
        End Select
    End Sub

    Private Sub f_Clic_Droit(ByVal p_oPoint As Point)
        Dim oCible As Cible = f_Cible(p_oPoint)
        Select Case oCible.Zone
            Case eZone.Diagramme
                If oCible.LigneDate IsNot Nothing Then
                    RaiseEvent VcDateLineRightClicking(Me, New VcDateLineClickingEventArgs(oCible.LigneDate, p_oPoint.X, p_oPoint.Y))
                    Rafraichir(False)
                ElseIf oCible.Noeud IsNot Nothing Then
                    If Not oCible.Noeud.Marked Then Marquer_Seul(oCible.Noeud)
                    RaiseEvent VcNodeRightClicking(Me, New VcNodeClickingEventArgs(oCible.Noeud, p_oPoint.X, p_oPoint.Y))
                ElseIf oCible.LiensTouches.Count > 0 Then
                    RaiseEvent VcLinksRightClicking(Me, New VcLinksClickingEventArgs(New VcLinkCollection(oCible.LiensTouches), p_oPoint.X, p_oPoint.Y))
                Else
                    RaiseEvent VcDiagramRightClicking(Me, New VcDiagramClickingEventArgs(p_oPoint.X, p_oPoint.Y))
                End If
            Case eZone.Echelle
                RaiseEvent VcTimeScaleRightClicking(Me, New VcTimeScaleClickingEventArgs(p_oPoint.X, p_oPoint.Y))
            Case eZone.Table
                If oCible.Ligne IsNot Nothing AndAlso oCible.Ligne.Groupe IsNot Nothing Then
                    RaiseEvent VcGroupRightClicking(Me, New VcGroupClickingEventArgs(oCible.Ligne.Groupe, p_oPoint.X, p_oPoint.Y))
                End If
        End Select
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ' Maj : défilement horizontal d'une page ; sans touche : défilement vertical.
        If ModifierKeys = Keys.Shift Then
            Defiler(If(e.Delta > 0, VcScrollAction.saPageStepBack, VcScrollAction.saPageStep))
        ElseIf ModifierKeys = Keys.None Then
            Defiler_Verticalement(-Math.Sign(e.Delta) * 3 * Hauteur_Ligne())
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.Handled OrElse e.KeyCode <> Keys.Delete Then Return
        If LienChoisi IsNot Nothing Then
            Dim oArgs As New VcLinkDeletingEventArgs
            RaiseEvent VcLinkDeleting(Me, oArgs)
            If Not oArgs.Refuse Then
                Lien_Supprimer(LienChoisi)
                LienChoisi = Nothing
                RaiseEvent VcLinkDeleted(Me, New VcLinkDeletedEventArgs())
            End If
        ElseIf Noeuds.Any(Function(n) n.Marked) Then
            Dim oArgs As New VcNodeDeletingEventArgs
            RaiseEvent VcNodeDeleting(Me, oArgs)
            If Not oArgs.Refuse Then
                For Each oNoeud As VcNode In Noeuds.Where(Function(n) n.Marked).ToList()
                    Noeud_Supprimer(oNoeud)
                Next
            End If
        End If
        e.Handled = True
    End Sub

#End Region

#Region "Marquage et bulles"

    ''' <summary>
    ''' Marque ce seul noeud (aucun si Nothing) et annonce un changement.
    ''' </summary>
    Private Sub Marquer_Seul(ByVal p_oNoeud As VcNode)
        Dim blnChange As Boolean = False
        For Each oNoeud As VcNode In Noeuds
            Dim blnMarque As Boolean = oNoeud Is p_oNoeud
            If oNoeud.Marked <> blnMarque Then
                oNoeud.Marked = blnMarque
                blnChange = True
            End If
        Next
        If blnChange Then f_Signaler_Marquage()
    End Sub

    Private Sub f_Signaler_Marquage()
        RaiseEvent VcNodesMarked(Me, New VcNodesMarkedEventArgs())
    End Sub

    ' Demande le texte de la bulle quand l'objet sous le pointeur change.
    Private Sub f_Bulle(ByVal p_oCible As Cible, ByVal p_oPoint As Point)
        Dim oObjet As Object = Nothing
        Dim eType As VcObjectType = VcObjectType.otNone
        Dim strCle As String = ""
        If p_oCible.Noeud IsNot Nothing Then
            oObjet = p_oCible.Noeud
            eType = VcObjectType.otNode
            strCle = "N" & p_oCible.Noeud.ID
        ElseIf p_oCible.Ligne IsNot Nothing AndAlso p_oCible.Ligne.Groupe IsNot Nothing AndAlso (p_oCible.Zone = eZone.Table OrElse p_oCible.Ligne.EstEntete) Then
            oObjet = p_oCible.Ligne.Groupe
            eType = VcObjectType.otGroup
            strCle = "G" & p_oCible.Ligne.Groupe.GroupingLevel & "|" & p_oCible.Ligne.Groupe.Name
        ElseIf p_oCible.Zone = eZone.Echelle AndAlso _oEchelles.Active IsNot Nothing Then
            oObjet = _oEchelles.Active
            eType = VcObjectType.otTimeScaleUnit
            strCle = "T" & p_oPoint.X
        End If
        If strCle = _strCleBulle Then Return
        _strCleBulle = strCle
        If eType = VcObjectType.otNone Then
            _oBulle.Hide(Me)
            Return
        End If
        Dim oArgs As New VcToolTipTextSupplyingEventArgs(oObjet, eType, p_oPoint.X)
        RaiseEvent VcToolTipTextSupplying(Me, oArgs)
        If oArgs.Text = "" Then
            _oBulle.Hide(Me)
        Else
            _oBulle.Show(oArgs.Text, Me, p_oPoint.X + 12, p_oPoint.Y + 16, _oBulle.AutoPopDelay)
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        _strCleBulle = ""
        _oBulle.Hide(Me)
    End Sub

#End Region

#Region "Fin des actions"

    ' Noeuds emportés par le glisser : la sélection si le noeud saisi en fait partie.
    Private Function f_Noeuds_Deplaces() As List(Of VcNode)
        If _oNoeudSaisi.Marked Then Return Noeuds.Where(Function(n) n.Marked AndAlso n.MoveMode <> VcNodeMoveMode.vcMoveModeNo).ToList()
        Return New List(Of VcNode) From {_oNoeudSaisi}
    End Function

    ' Groupe de la ligne sous le pointeur, si un noeud peut y descendre.
    Private Function f_Groupe_Cible() As VcGroup
        Dim oCible As Cible = f_Cible(_oPointCourant)
        If oCible.Ligne Is Nothing OrElse oCible.Ligne.Groupe Is Nothing OrElse oCible.Ligne.EstEntete Then Return Nothing
        Return oCible.Ligne.Groupe
    End Function

    ''' <summary>
    ''' Fin d'un glisser de noeuds : VcNodeModifying pour chacun (un refus le remet en place),
    ''' puis VcNodeModifiedEx pour chaque noeud accepté.
    ''' </summary>
    Private Sub f_Terminer_Deplacement()
        Dim oCouche As VcLayer = Couche_Principale()
        If oCouche Is Nothing Then Return
        Dim dblDx As Double = _oPointCourant.X - _oPointDepart.X
        Dim oGroupe As VcGroup = f_Groupe_Cible()
        Dim lstAcceptes As New List(Of VcNode)

        ' Champs de dates des couches : tous glissent ensemble.
        Dim lstChamps As List(Of Integer) = _oCouches.Liste.SelectMany(Function(l) {l.ChampDebut, l.ChampFin}).Where(Function(c) c > 0).Distinct().ToList()

        For Each oNoeud As VcNode In f_Noeuds_Deplaces()
            Dim oAncien As VcNode = oNoeud.Copie()
            Dim eType As VcModificationTypes = VcModificationTypes.vcMoved

            Dim dteDebut As Date = Debut_Noeud(oNoeud, oCouche)
            Dim tsDecalage As TimeSpan = Arrondir_Au_Pas(Date_X(X_Date(dteDebut) + dblDx)) - dteDebut
            For Each intChamp As Integer In lstChamps
                Dim dte As Date
                If tsDecalage <> TimeSpan.Zero AndAlso LireDate(oNoeud.DataField(intChamp), dte) Then oNoeud.DataField(intChamp) = dte + tsDecalage
            Next
            If oGroupe IsNot Nothing AndAlso oGroupe IsNot oNoeud.Groupe AndAlso oNoeud.MoveMode = VcNodeMoveMode.vcMoveModeFree Then
                f_Poser_Groupe(oNoeud, oGroupe)
                eType = eType Or VcModificationTypes.vcMovedToGroup
            End If

            Dim oArgs As New VcNodeModifyingEventArgs(oNoeud, oAncien, eType)
            RaiseEvent VcNodeModifying(Me, oArgs)
            If oArgs.Refuse Then
                oNoeud.Champs = oAncien.Champs
            Else
                lstAcceptes.Add(oNoeud)
            End If
        Next
        Invalider_Groupes()
        For i As Integer = 0 To lstAcceptes.Count - 1
            RaiseEvent VcNodeModifiedEx(Me, New VcNodeModifiedExEventArgs(lstAcceptes(i), i = lstAcceptes.Count - 1))
        Next
    End Sub

    ' Donne au noeud les valeurs de regroupement du groupe (et de son groupe parent).
    Private Sub f_Poser_Groupe(ByVal p_oNoeud As VcNode, ByVal p_oGroupe As VcGroup)
        Dim oGroupe As VcGroup = p_oGroupe
        While oGroupe IsNot Nothing
            Dim intChamp As Integer = _tabChampsGroupement(oGroupe.GroupingLevel)
            If intChamp >= 0 Then p_oNoeud.DataField(intChamp) = oGroupe.Name
            oGroupe = oGroupe.SuperGroup
        End While
    End Sub

    ' Minutes travaillées entre deux dates, dans le calendrier du noeud (ou BaseCalendar).
    Private Function f_Duree(ByVal p_oNoeud As VcNode, ByVal p_dteDebut As Date, ByVal p_dteFin As Date) As Integer
        Dim oCalendrier As VcCalendar = Nothing
        If p_oNoeud IsNot Nothing Then oCalendrier = _oCalendriers.CalendarByName(Texte(p_oNoeud.DataField(CHAMP_CALENDRIER_NOEUD)))
        If oCalendrier Is Nothing Then oCalendrier = _oCalendriers.CalendarByName(VcCalendarCollection.NOM_CALENDRIER_BASE)
        If oCalendrier Is Nothing Then Return CInt((p_dteFin - p_dteDebut).TotalMinutes)
        Return oCalendrier.CalcDuration(p_dteDebut, p_dteFin)
    End Function

    ''' <summary>
    ''' Fin d'un bord tiré : nouvelle date et nouvelle durée, annoncées comme un déplacement.
    ''' </summary>
    Private Sub f_Terminer_Redimensionnement(ByVal p_blnFin As Boolean)
        Dim oNoeud As VcNode = _oNoeudSaisi
        Dim oCouche As VcLayer = _oCoucheSaisie
        Dim oAncien As VcNode = oNoeud.Copie()
        Dim dteDebut As Date = Debut_Noeud(oNoeud, oCouche)
        Dim dteFin As Date = Fin_Noeud(oNoeud, oCouche)
        Dim dte As Date = Arrondir_Au_Pas(GetDate(_oPointCourant.X))
        If p_blnFin Then
            dteFin = If(dte < dteDebut, dteDebut, dte)
            If oCouche.ChampFin >= 0 Then oNoeud.DataField(oCouche.ChampFin) = dteFin
        Else
            dteDebut = If(dte > dteFin, dteFin, dte)
            oNoeud.DataField(oCouche.ChampDebut) = dteDebut
        End If
        If oCouche.ChampDuree >= 0 Then oNoeud.DataField(oCouche.ChampDuree) = f_Duree(oNoeud, dteDebut, dteFin)

        Dim oArgs As New VcNodeModifyingEventArgs(oNoeud, oAncien, If(p_blnFin, VcModificationTypes.vcEndModified, VcModificationTypes.vcStartModified))
        RaiseEvent VcNodeModifying(Me, oArgs)
        If oArgs.Refuse Then
            oNoeud.Champs = oAncien.Champs
            Rafraichir(True)
            Return
        End If
        Rafraichir(True)
        RaiseEvent VcNodeModifiedEx(Me, New VcNodeModifiedExEventArgs(oNoeud, True))
    End Sub

    ''' <summary>
    ''' Noeud dessiné à la souris dans la ligne d'un groupe : VcNodeCreating (un refus le
    ''' retire), puis VcNodeCreated.
    ''' </summary>
    Private Sub f_Creer_Noeud()
        If _oLigneDepart Is Nothing OrElse (_oLigneDepart.EstEntete AndAlso _oLigneDepart.Groupe IsNot Nothing AndAlso _oLigneDepart.Groupe.SousGroupes.Count > 0) Then Return
        Dim dteDebut As Date = Arrondir_Au_Pas(GetDate(Math.Min(_oPointDepart.X, _oPointCourant.X)))
        Dim dteFin As Date = Arrondir_Au_Pas(GetDate(Math.Max(_oPointDepart.X, _oPointCourant.X)))
        If dteFin <= dteDebut Then dteFin = dteDebut.AddMinutes(_shtUnitesParPas)

        Dim intNbChamps As Integer = Math.Max(NB_CHAMPS_NOEUD, If(Noeuds.Count = 0, 0, Noeuds.Max(Function(n) n.Champs.Length)))
        Dim tabChamps(intNbChamps - 1) As Object
        For i As Integer = 0 To tabChamps.Length - 1
            tabChamps(i) = ""
        Next
        Dim oNoeud As New VcNode(Me, tabChamps)
        oNoeud.DataField(0) = f_Nouvel_ID()
        ' La couche principale va du début à la fin ; les autres couches commencent au début.
        Dim oPrincipale As VcLayer = Couche_Principale()
        If oPrincipale IsNot Nothing Then
            If oPrincipale.ChampDebut > 0 Then oNoeud.DataField(oPrincipale.ChampDebut) = dteDebut
            If oPrincipale.ChampFin > 0 Then oNoeud.DataField(oPrincipale.ChampFin) = dteFin
            If oPrincipale.ChampDuree > 0 Then oNoeud.DataField(oPrincipale.ChampDuree) = f_Duree(Nothing, dteDebut, dteFin)
        End If
        For Each oCouche As VcLayer In _oCouches.Liste
            If oCouche.ChampDebut > 0 AndAlso Texte(oNoeud.DataField(oCouche.ChampDebut)) = "" Then oNoeud.DataField(oCouche.ChampDebut) = dteDebut
        Next
        If _oLigneDepart.Groupe IsNot Nothing Then f_Poser_Groupe(oNoeud, _oLigneDepart.Groupe)

        Noeud_Ajouter(oNoeud)
        ' Le noeud créé est seul marqué, sans VcNodesMarked : l'application n'a pas encore sa
        ' tâche (VcNodeCreating la crée).
        For Each oAutre As VcNode In Noeuds
            oAutre.Marked = oAutre Is oNoeud
        Next
        Dim oArgs As New VcNodeCreatingEventArgs(oNoeud)
        RaiseEvent VcNodeCreating(Me, oArgs)
        If oArgs.Refuse Then Noeud_Supprimer(oNoeud)
        RaiseEvent VcNodeCreated(Me, New VcNodeCreatedEventArgs(True))
    End Sub

    ' Identifiant d'un nouveau noeud : le plus grand identifiant numérique plus un.
    Private Function f_Nouvel_ID() As String
        Dim dblMax As Double = 0
        For Each oNoeud As VcNode In Noeuds
            Dim dbl As Double
            If LireNombre(oNoeud.ID, dbl) AndAlso dbl > dblMax Then dblMax = dbl
        Next
        Return CStr(CLng(Math.Floor(dblMax)) + 1)
    End Function

    ''' <summary>
    ''' Lien tiré d'un noeud à un autre : VcLinkCreating (un refus le retire), puis VcLinkCreated.
    ''' </summary>
    Private Sub f_Creer_Lien(ByVal p_oDe As VcNode, ByVal p_oA As VcNode)
        Dim strID As String = p_oDe.ID & "-" & p_oA.ID
        If GetLinkByID(strID) IsNot Nothing Then Return
        Dim oLien As New VcLink(Me, New Object() {strID, p_oDe.ID, p_oA.ID, "0", "0", "0"}, p_oDe, p_oA)
        Lien_Ajouter(oLien)
        Dim oArgs As New VcLinkCreatingEventArgs(oLien)
        RaiseEvent VcLinkCreating(Me, oArgs)
        If oArgs.Refuse Then
            Lien_Supprimer(oLien)
            Return
        End If
        Rafraichir(False)
        RaiseEvent VcLinkCreated(Me, New VcLinkCreatedEventArgs(oLien))
    End Sub

    ''' <summary>
    ''' Ligne de dates tirée : VcDateLineModifying avec la nouvelle date ; un refus la remet.
    ''' </summary>
    Private Sub f_Terminer_Ligne_Date()
        Dim dteAncienne As Date = _oLigneSaisie.Date
        _oLigneSaisie.Date = Arrondir_Au_Pas(GetDate(_oPointCourant.X))
        Dim oArgs As New VcDateLineModifyingEventArgs(_oLigneSaisie)
        RaiseEvent VcDateLineModifying(Me, oArgs)
        If oArgs.Refuse Then _oLigneSaisie.Date = dteAncienne
    End Sub

    ''' <summary>
    ''' Échelle tirée : nouvelle largeur de l'unité de base, annoncée par
    ''' VcTimeScaleSectionRescaling.
    ''' </summary>
    Private Sub f_Terminer_Echelle()
        Dim oSection As VcTimeScaleSection = _oEchelles.Active.Section(0)
        Dim intLargeur As Integer = Math.Max(0, oSection.UnitWidth + CInt((_oPointCourant.X - _oPointDepart.X) / 4 / PIXELS_PAR_CENTIEME_MM))
        Dim oArgs As New VcTimeScaleSectionRescalingEventArgs(intLargeur)
        RaiseEvent VcTimeScaleSectionRescaling(Me, oArgs)
        If oArgs.Refuse OrElse intLargeur <= 0 Then Return
        Dim dteGauche As Date = _dteVue
        oSection.UnitWidth = intLargeur
        ScrollToDate(dteGauche, VcHorizontalAlignment.vcLeftAligned, 0)
    End Sub

    ''' <summary>
    ''' Dessin de l'action en cours (fantômes des barres, lien, ligne de dates).
    ''' </summary>
    Friend Sub Dessiner_Glisser(ByVal p_g As Graphics)
        If Not _blnGlisse Then Return
        Using oStylo As New Pen(Color.Black, 1)
            oStylo.DashStyle = Drawing2D.DashStyle.Dash
            Dim intDx As Integer = _oPointCourant.X - _oPointDepart.X
            Select Case _eAction
                Case eActionSouris.DeplacerNoeuds
                    Dim intDy As Integer = _oPointCourant.Y - _oPointDepart.Y
                    For Each oNoeud As VcNode In f_Noeuds_Deplaces()
                        Dim oRect As Rectangle = Rectangle_Noeud(oNoeud)
                        oRect.Offset(intDx, If(oNoeud.MoveMode = VcNodeMoveMode.vcMoveModeFree, intDy, 0))
                        p_g.DrawRectangle(oStylo, oRect)
                    Next
                Case eActionSouris.TirerDebut, eActionSouris.TirerFin
                    Dim oRect As RectangleF = Rectangle_Couche(_oNoeudSaisi, _oCoucheSaisie)
                    If _eAction = eActionSouris.TirerFin Then
                        oRect.Width = Math.Max(1, _oPointCourant.X - oRect.Left)
                    Else
                        oRect = RectangleF.FromLTRB(Math.Min(_oPointCourant.X, oRect.Right - 1), oRect.Top, oRect.Right, oRect.Bottom)
                    End If
                    p_g.DrawRectangle(oStylo, oRect.X, oRect.Y, oRect.Width, oRect.Height)
                Case eActionSouris.CreerNoeud
                    If _oLigneDepart Is Nothing Then Return
                    Dim intY As Integer = Zone_Diagramme().Top + _oLigneDepart.Y - _intDecalageVertical + 2
                    p_g.DrawRectangle(oStylo, Math.Min(_oPointDepart.X, _oPointCourant.X), intY, Math.Abs(intDx), _oLigneDepart.Hauteur - 4)
                Case eActionSouris.CreerLien
                    p_g.DrawLine(oStylo, _oPointDepart, _oPointCourant)
                Case eActionSouris.DeplacerLigneDate, eActionSouris.DeplacerSeparateur
                    p_g.DrawLine(oStylo, _oPointCourant.X, 0, _oPointCourant.X, Height)
            End Select
        End Using
    End Sub

#End Region

End Class
