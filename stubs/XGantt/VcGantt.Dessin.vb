' Stand-in for the Gantt control of the outside component (NETRONIC.XGantt): the plain drawing of
' the time scale, the left table, the non-working time, one bar per node and layer, the links,
' the date lines and the marked state.

Imports System.Drawing.Drawing2D
Imports System.Globalization

Partial Public Class VcGantt

#Region "Variables de dessin"

    Private _blnErreurDessinSignalee As Boolean
    Private _tabNomsJours As String()
    Private _tabNomsMois As String()

#End Region

#Region "Dessin"

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Try
            Dessiner(e.Graphics)
            _blnErreurDessinSignalee = False
        Catch ex As Exception
            ' Une erreur de dessin n'est signalée qu'une fois, pas à chaque nouveau dessin.
            If Not _blnErreurDessinSignalee Then
                _blnErreurDessinSignalee = True
                Signaler_Erreur(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Dessine tout le contrôle, dans ses coordonnées, sur p_g (écran, image ou page).
    ''' </summary>
    Friend Sub Dessiner(ByVal p_g As Graphics)
        Disposer()
        f_Charger_Noms()
        p_g.SmoothingMode = SmoothingMode.None
        p_g.Clear(BackColor)

        Dim oDiagramme As Rectangle = Zone_Diagramme()
        Using oPolice As New Font(Font.FontFamily, CSng(Math.Max(4, Font.Size * _shtZoom / 100.0)))
            Dim oEtat As GraphicsState = p_g.Save()
            p_g.SetClip(oDiagramme)
            f_Dessiner_Temps_Non_Travaille(p_g, oDiagramme)
            f_Dessiner_Grille(p_g, oDiagramme)
            f_Dessiner_Lignes(p_g, oDiagramme)
            f_Dessiner_Noeuds(p_g, oDiagramme, oPolice)
            f_Dessiner_Liens(p_g)
            f_Dessiner_Lignes_Dates(p_g, oDiagramme, oPolice)
            Dessiner_Glisser(p_g)
            p_g.Restore(oEtat)

            f_Dessiner_Echelle(p_g, oPolice)
            f_Dessiner_Table(p_g, oPolice)
        End Using

        ' Séparations des composants
        p_g.DrawLine(Pens.Gray, oDiagramme.Left - 1, 0, oDiagramme.Left - 1, oDiagramme.Bottom)
        p_g.DrawLine(Pens.Gray, 0, oDiagramme.Top - 1, oDiagramme.Right, oDiagramme.Top - 1)
    End Sub

    ' Noms des jours (lundi = 0) et des mois, demandés à l'application.
    Private Sub f_Charger_Noms()
        If _tabNomsJours IsNot Nothing Then Return
        Dim oCulture As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
        _tabNomsJours = New String(6) {}
        For i As Integer = 0 To 6
            _tabNomsJours(i) = Texte_Application(CType(VcTextEntryIndex.VcTEdi_Day_Monday + i, VcTextEntryIndex), oCulture.GetDayName(CType((i + 1) Mod 7, DayOfWeek)))
        Next
        _tabNomsMois = New String(11) {}
        For i As Integer = 0 To 11
            _tabNomsMois(i) = Texte_Application(CType(VcTextEntryIndex.VcTEdi_Month_January + i, VcTextEntryIndex), oCulture.GetMonthName(i + 1))
        Next
    End Sub

#End Region

#Region "Fond du diagramme"

    ' Temps non travaillé de BaseCalendar, peint comme le dit la grille calendaire de l'échelle.
    Private Sub f_Dessiner_Temps_Non_Travaille(ByVal p_g As Graphics, ByVal p_oDiagramme As Rectangle)
        If Calendrier_Repli() IsNot Nothing OrElse _oEchelles.Active Is Nothing Then Return
        Dim oCalendrier As VcCalendar = _oCalendriers.CalendarByName(VcCalendarCollection.NOM_CALENDRIER_BASE)
        If oCalendrier Is Nothing Then Return
        Dim oGrille As VcCalendarGrid = _oEchelles.Active.Section(0).CalendarGrid(0)
        Dim dteFin As Date = Date_X(p_oDiagramme.Width)
        Dim dteJour As Date = _dteVue.Date
        Dim intJours As Integer = 0
        While dteJour < dteFin AndAlso intJours < 1000
            Dim tab As Integer() = oCalendrier.SegmentsDuJour(dteJour)
            ' Les trous entre les périodes travaillées, puis après la dernière.
            Dim intDebutLibre As Integer = 0
            Dim i As Integer = 0
            While i <= tab.Length
                Dim intFinLibre As Integer = If(i < tab.Length, tab(i), 1440)
                If intFinLibre > intDebutLibre Then
                    Dim dblX1 As Double = p_oDiagramme.Left + X_Date(dteJour.AddMinutes(intDebutLibre))
                    Dim dblX2 As Double = p_oDiagramme.Left + X_Date(dteJour.AddMinutes(intFinLibre))
                    f_Peindre(p_g, New RectangleF(CSng(dblX1), p_oDiagramme.Top, CSng(dblX2 - dblX1), p_oDiagramme.Height), _
                              oGrille.Pattern, oGrille.PatternColor, oGrille.BackgroundColor)
                End If
                If i < tab.Length Then intDebutLibre = tab(i + 1)
                i += 2
            End While
            dteJour = dteJour.AddDays(1)
            intJours += 1
        End While
    End Sub

    ' Traits verticaux aux unités de base de l'échelle.
    Private Sub f_Dessiner_Grille(ByVal p_g As Graphics, ByVal p_oDiagramme As Rectangle)
        Dim oEchelle As VcTimeScale = _oEchelles.Active
        If oEchelle Is Nothing OrElse Not oEchelle.Section(0).DateLineGrid(0).Visible Then Return
        Using oStylo As New Pen(Color.FromArgb(40, Color.Black))
            ' Une borne par pixel : les unités repliées (temps non travaillé) n'en font qu'une.
            For Each intX As Integer In f_Bornes(oEchelle.MinutesUnite, p_oDiagramme).Select(Function(b) CInt(b.Value)).Distinct()
                p_g.DrawLine(oStylo, p_oDiagramme.Left + intX, p_oDiagramme.Top, p_oDiagramme.Left + intX, p_oDiagramme.Bottom)
            Next
        End Using
    End Sub

    ' Entêtes de groupes et séparations des lignes.
    Private Sub f_Dessiner_Lignes(ByVal p_g As Graphics, ByVal p_oDiagramme As Rectangle)
        Using oFond As New SolidBrush(Color.FromArgb(60, Color.Gainsboro))
            For Each oLigne As LigneDiagramme In f_Lignes_Visibles(p_oDiagramme)
                Dim intY As Integer = p_oDiagramme.Top + oLigne.Y - _intDecalageVertical
                If oLigne.EstEntete Then p_g.FillRectangle(oFond, p_oDiagramme.Left, intY, p_oDiagramme.Width, oLigne.Hauteur)
                If oLigne.EstPremiere Then p_g.DrawLine(Pens.Gainsboro, p_oDiagramme.Left, intY, p_oDiagramme.Right, intY)
            Next
        End Using
    End Sub

    Friend Function f_Lignes_Visibles(ByVal p_oDiagramme As Rectangle) As IEnumerable(Of LigneDiagramme)
        Return Lignes.Where(Function(l) l.Y + l.Hauteur >= _intDecalageVertical AndAlso l.Y <= _intDecalageVertical + p_oDiagramme.Height)
    End Function

#End Region

#Region "Noeuds"

    Private Sub f_Dessiner_Noeuds(ByVal p_g As Graphics, ByVal p_oDiagramme As Rectangle, ByVal p_oPolice As Font)
        For Each oLigne As LigneDiagramme In f_Lignes_Visibles(p_oDiagramme)
            For Each oNoeud As VcNode In oLigne.NoeudsLigne
                For Each oCouche As VcLayer In _oCouches.Liste
                    If Couche_Portee(oNoeud, oCouche) Then f_Dessiner_Couche(p_g, oNoeud, oCouche, p_oPolice)
                Next
                If oNoeud.Marked Then
                    Dim oRect As Rectangle = Rectangle_Noeud(oNoeud)
                    oRect.Inflate(2, 2)
                    Using oStylo As New Pen(Color.Black, 2)
                        oStylo.DashStyle = DashStyle.Dot
                        p_g.DrawRectangle(oStylo, oRect)
                    End Using
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' La couche est dessinée pour ce noeud : visible, son filtre le retient, son champ de
    ''' condition est rempli et non nul, et elle a une couleur.
    ''' </summary>
    Friend Function Couche_Portee(ByVal p_oNoeud As VcNode, ByVal p_oCouche As VcLayer) As Boolean
        If Not p_oCouche.Visible Then Return False
        Dim oFiltre As VcFilter = _oFiltres.FilterByName(p_oCouche.NomFiltre)
        If oFiltre IsNot Nothing AndAlso Not oFiltre.Retenus.Contains(p_oNoeud) Then Return False
        If p_oCouche.ChampCondition >= 0 Then
            Dim strCondition As String = Texte(p_oNoeud.DataField(p_oCouche.ChampCondition)).Trim()
            If strCondition = "" OrElse strCondition = "0" Then Return False
        End If
        Dim oCouleur As Color = Couleur_Couche(p_oNoeud, p_oCouche)
        Return Not oCouleur.IsEmpty AndAlso oCouleur.A > 0
    End Function

    ''' <summary>
    ''' Couleur de la couche pour ce noeud : entrée de sa table de correspondance, sinon la valeur
    ''' ARGB du champ, sinon sa couleur par défaut.
    ''' </summary>
    Friend Function Couleur_Couche(ByVal p_oNoeud As VcNode, ByVal p_oCouche As VcLayer) As Color
        If p_oCouche.ChampCouleur < 0 Then Return p_oCouche.CouleurParDefaut
        Dim strValeur As String = Texte(p_oNoeud.DataField(p_oCouche.ChampCouleur)).Trim()
        If strValeur = "" Then Return p_oCouche.CouleurParDefaut
        If p_oCouche.NomMapCouleur <> "" Then
            Dim oMap As VcMap = _oMaps.Liste.Find(Function(m) m.Name = p_oCouche.NomMapCouleur)
            Dim oEntree As VcMapEntry = If(oMap Is Nothing, Nothing, oMap.Entree(strValeur))
            If oEntree IsNot Nothing AndAlso Not oEntree.Color.IsEmpty Then Return oEntree.Color
        End If
        Dim dblValeur As Double
        If LireNombre(strValeur, dblValeur) AndAlso dblValeur >= Integer.MinValue AndAlso dblValeur <= UInteger.MaxValue Then
            Dim lngValeur As Long = CLng(dblValeur)
            If lngValeur > Integer.MaxValue Then lngValeur -= &H100000000L
            Return Color.FromArgb(CInt(lngValeur))
        End If
        Return p_oCouche.CouleurParDefaut
    End Function

    ''' <summary>
    ''' Motif de la couche pour ce noeud : celui de son champ de motif (par sa table), sinon le sien.
    ''' </summary>
    Private Function f_Motif_Couche(ByVal p_oNoeud As VcNode, ByVal p_oCouche As VcLayer) As VcFillPattern
        If p_oCouche.ChampMotif >= 0 Then
            Dim strValeur As String = Texte(p_oNoeud.DataField(p_oCouche.ChampMotif)).Trim()
            If strValeur <> "" Then
                Dim oMap As VcMap = _oMaps.Liste.Find(Function(m) m.Name = p_oCouche.NomMapMotif)
                Dim oEntree As VcMapEntry = If(oMap Is Nothing, Nothing, oMap.Entree(strValeur))
                If oEntree IsNot Nothing Then Return oEntree.Pattern
            End If
        End If
        Return p_oCouche.Pattern
    End Function

    Private Sub f_Dessiner_Couche(ByVal p_g As Graphics, ByVal p_oNoeud As VcNode, ByVal p_oCouche As VcLayer, ByVal p_oPolice As Font)
        Dim oRect As RectangleF = Rectangle_Couche(p_oNoeud, p_oCouche)
        If oRect.IsEmpty Then Return
        If oRect.Width < 2 Then oRect.Width = 2
        Dim dblPourcentage As Double
        If p_oCouche.ChampPourcentage >= 0 Then
            If Not LireNombre(p_oNoeud.DataField(p_oCouche.ChampPourcentage), dblPourcentage) OrElse dblPourcentage <= 0 Then Return
            oRect.Width = CSng(oRect.Width * Math.Min(100, dblPourcentage) / 100)
        End If
        Dim oCouleur As Color = Couleur_Couche(p_oNoeud, p_oCouche)

        Using oChemin As GraphicsPath = f_Forme(oRect, p_oCouche.Shape)
            Using oPinceau As Brush = f_Pinceau(f_Motif_Couche(p_oNoeud, p_oCouche), oCouleur, Color.White, oRect)
                p_g.FillPath(oPinceau, oChemin)
            End Using
            Using oStylo As New Pen(ControlPaint.Dark(oCouleur))
                p_g.DrawPath(oStylo, oChemin)
            End Using
        End Using

        ' Textes : une ligne par champ de texte de la couche.
        If p_oCouche.Format.Champs.Count = 0 Then Return
        Dim sngHauteurLigne As Single = oRect.Height / p_oCouche.Format.Champs.Count
        Using oPinceauTexte As New SolidBrush(If(oCouleur.GetBrightness() < 0.5, Color.White, Color.Black))
            Using oFormat As New StringFormat(StringFormatFlags.NoWrap)
                oFormat.Trimming = StringTrimming.EllipsisCharacter
                oFormat.LineAlignment = StringAlignment.Center
                For i As Integer = 0 To p_oCouche.Format.Champs.Count - 1
                    Dim oChamp As VcFormatField = p_oCouche.Format.Champs(i)
                    If oChamp.TextDataFieldIndex < 0 Then Continue For
                    Dim strTexte As String = Texte(p_oNoeud.DataField(oChamp.TextDataFieldIndex))
                    If strTexte = "" Then Continue For
                    p_g.DrawString(strTexte, p_oPolice, oPinceauTexte, New RectangleF(oRect.X + 2, oRect.Y + i * sngHauteurLigne, Math.Max(0, oRect.Width - 4), sngHauteurLigne), oFormat)
                Next
            End Using
        End Using
    End Sub

    Private Shared Function f_Forme(ByVal p_oRect As RectangleF, ByVal p_eForme As VcLayerShape) As GraphicsPath
        Dim oChemin As New GraphicsPath
        If p_eForme = VcLayerShape.vcLayerShapeArrowRight Then
            Dim sngPointe As Single = Math.Min(p_oRect.Width, p_oRect.Height / 2)
            oChemin.AddPolygon(New PointF() {New PointF(p_oRect.Left, p_oRect.Top), New PointF(p_oRect.Right - sngPointe, p_oRect.Top), _
                                             New PointF(p_oRect.Right, p_oRect.Top + p_oRect.Height / 2), _
                                             New PointF(p_oRect.Right - sngPointe, p_oRect.Bottom), New PointF(p_oRect.Left, p_oRect.Bottom)})
        Else
            oChemin.AddRectangle(p_oRect)
        End If
        Return oChemin
    End Function

    ''' <summary>
    ''' Pinceau d'un motif : plein, hachures (2 à 7 et motifs utilisateur), dégradés (61
    ''' vertical, 62 horizontal).
    ''' </summary>
    Private Shared Function f_Pinceau(ByVal p_eMotif As VcFillPattern, ByVal p_oCouleur As Color, ByVal p_oFond As Color, ByVal p_oRect As RectangleF) As Brush
        Dim intMotif As Integer = CInt(p_eMotif)
        Dim oRect As RectangleF = p_oRect
        If oRect.Width < 1 Then oRect.Width = 1
        If oRect.Height < 1 Then oRect.Height = 1
        Select Case intMotif
            Case 2 To 7
                Dim tabStyles() As HatchStyle = {HatchStyle.Vertical, HatchStyle.Horizontal, HatchStyle.ForwardDiagonal, _
                                                 HatchStyle.BackwardDiagonal, HatchStyle.Cross, HatchStyle.DiagonalCross}
                Return New HatchBrush(tabStyles(intMotif - 2), p_oCouleur, p_oFond)
            Case 61
                Return New LinearGradientBrush(oRect, p_oFond, p_oCouleur, LinearGradientMode.Vertical)
            Case 62
                Return New LinearGradientBrush(oRect, p_oFond, p_oCouleur, LinearGradientMode.Horizontal)
            Case Is >= 1000
                Return New HatchBrush(CType((intMotif - 1000) Mod 53, HatchStyle), p_oCouleur, p_oFond)
            Case Else
                Return New SolidBrush(p_oCouleur)
        End Select
    End Function

    Private Shared Sub f_Peindre(ByVal p_g As Graphics, ByVal p_oRect As RectangleF, ByVal p_eMotif As VcFillPattern, ByVal p_oCouleur As Color, ByVal p_oFond As Color)
        If p_oRect.Width <= 0 OrElse p_oRect.Height <= 0 Then Return
        Using oPinceau As Brush = f_Pinceau(p_eMotif, p_oCouleur, p_oFond, p_oRect)
            p_g.FillRectangle(oPinceau, p_oRect)
        End Using
    End Sub

#End Region

#Region "Liens et lignes de dates"

    ''' <summary>
    ''' Tracé d'un lien : de la fin du prédécesseur au début du successeur ; vide si un des noeuds
    ''' n'est pas disposé ou si le lien n'est pas montré.
    ''' </summary>
    Friend Function Trace_Lien(ByVal p_oLien As VcLink) As PointF()
        If Not p_oLien.Visible Then Return New PointF() {}
        Dim oDe As Rectangle = Rectangle_Noeud(p_oLien.PredecessorNode)
        Dim oA As Rectangle = Rectangle_Noeud(p_oLien.SuccessorNode)
        If oDe.IsEmpty OrElse oA.IsEmpty Then Return New PointF() {}
        Dim sngY1 As Single = oDe.Top + oDe.Height / 2.0F
        Dim sngY2 As Single = oA.Top + oA.Height / 2.0F
        Dim sngX As Single = oDe.Right + 8
        Return New PointF() {New PointF(oDe.Right, sngY1), New PointF(sngX, sngY1), New PointF(sngX, sngY2), New PointF(oA.Left, sngY2)}
    End Function

    Private Sub f_Dessiner_Liens(ByVal p_g As Graphics)
        Using oStylo As New Pen(Color.Navy, 1)
            oStylo.CustomEndCap = New AdjustableArrowCap(4, 4)
            For Each oLien As VcLink In Liens
                Dim tab As PointF() = Trace_Lien(oLien)
                If tab.Length = 0 Then Continue For
                oStylo.Color = If(oLien Is LienChoisi, Color.Red, Color.Navy)
                p_g.DrawLines(oStylo, tab)
            Next
        End Using
    End Sub

    Friend Function X_Ligne_Date(ByVal p_oLigne As VcDateLine) As Single
        Return CSng(Zone_Diagramme().Left + Math.Max(-100000, Math.Min(100000, X_Date(p_oLigne.Date))))
    End Function

    Private Sub f_Dessiner_Lignes_Dates(ByVal p_g As Graphics, ByVal p_oDiagramme As Rectangle, ByVal p_oPolice As Font)
        For Each oLigne As VcDateLine In _oLignesDates.Liste
            If Not oLigne.Visible Then Continue For
            Dim sngX As Single = X_Ligne_Date(oLigne)
            Using oStylo As New Pen(oLigne.Couleur, 2)
                p_g.DrawLine(oStylo, sngX, p_oDiagramme.Top, sngX, p_oDiagramme.Bottom)
            End Using
            If oLigne.Text <> "" Then
                Using oPinceau As New SolidBrush(oLigne.Couleur)
                    p_g.DrawString(oLigne.Text, p_oPolice, oPinceau, sngX + 2, p_oDiagramme.Top + 2)
                End Using
            End If
        Next
    End Sub

#End Region

#Region "Échelle de temps"

    ''' <summary>
    ''' Débuts des périodes de p_intMinutes (43200 : le mois) dans la vue, et leur abscisse.
    ''' </summary>
    Private Function f_Bornes(ByVal p_intMinutes As Integer, ByVal p_oDiagramme As Rectangle) As List(Of KeyValuePair(Of Date, Double))
        Dim lst As New List(Of KeyValuePair(Of Date, Double))
        Dim dteFin As Date = Date_X(p_oDiagramme.Width)
        Dim dte As Date = f_Debut_Periode(_dteVue, p_intMinutes)
        While dte <= dteFin AndAlso lst.Count < 3000
            lst.Add(New KeyValuePair(Of Date, Double)(dte, X_Date(dte)))
            dte = If(p_intMinutes = 43200, dte.AddMonths(1), dte.AddMinutes(p_intMinutes))
        End While
        Return lst
    End Function

    Private Shared Function f_Debut_Periode(ByVal p_dte As Date, ByVal p_intMinutes As Integer) As Date
        Select Case p_intMinutes
            Case 43200
                Return New Date(p_dte.Year, p_dte.Month, 1)
            Case 10080
                Return p_dte.Date.AddDays(-((CInt(p_dte.DayOfWeek) + 6) Mod 7))
            Case Else
                Return p_dte.Date.AddMinutes(Math.Floor(p_dte.TimeOfDay.TotalMinutes / p_intMinutes) * p_intMinutes)
        End Select
    End Function

    ' Libellé d'une période : les unités longues en clair, les courtes en abrégé.
    Private Function f_Libelle(ByVal p_dte As Date, ByVal p_intMinutes As Integer, ByVal p_blnHaut As Boolean) As String
        Dim strJour As String = _tabNomsJours((CInt(p_dte.DayOfWeek) + 6) Mod 7)
        Select Case p_intMinutes
            Case 43200
                Return _tabNomsMois(p_dte.Month - 1) & " " & p_dte.Year
            Case 10080
                Return "S" & CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(p_dte, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday) & _
                       If(p_blnHaut, " - " & p_dte.ToString("d"), "")
            Case 1440
                If p_blnHaut Then Return strJour & " " & p_dte.ToString("d")
                Return strJour.Substring(0, Math.Min(1, strJour.Length)).ToUpper() & p_dte.Day
            Case 60
                If p_blnHaut Then Return strJour & " " & p_dte.ToString("d") & " " & p_dte.ToString("HH:mm")
                Return p_dte.ToString("HH")
            Case Else
                Return p_dte.ToString(If(p_blnHaut OrElse p_intMinutes >= 60, "HH:mm", "mm"))
        End Select
    End Function

    Private Sub f_Dessiner_Echelle(ByVal p_g As Graphics, ByVal p_oPolice As Font)
        Dim oEchelle As VcTimeScale = _oEchelles.Active
        If oEchelle Is Nothing Then Return
        Dim oDiagramme As Rectangle = Zone_Diagramme()
        Dim oZone As Rectangle = Zone_Echelle()
        p_g.FillRectangle(SystemBrushes.Control, oZone)
        Dim intMoitie As Integer = oZone.Height \ 2
        Dim oEtat As GraphicsState = p_g.Save()
        p_g.SetClip(oZone)
        f_Dessiner_Rang(p_g, p_oPolice, oEchelle.MinutesLibelle, oDiagramme.Left, oZone.Top, intMoitie, True, oDiagramme)
        f_Dessiner_Rang(p_g, p_oPolice, oEchelle.MinutesUnite, oDiagramme.Left, oZone.Top + intMoitie, oZone.Height - intMoitie, False, oDiagramme)
        p_g.Restore(oEtat)
        p_g.DrawLine(Pens.Gray, oZone.Left, oZone.Top + intMoitie, oZone.Right, oZone.Top + intMoitie)
    End Sub

    Private Sub f_Dessiner_Rang(ByVal p_g As Graphics, ByVal p_oPolice As Font, ByVal p_intMinutes As Integer, ByVal p_intGauche As Integer, _
                                ByVal p_intHaut As Integer, ByVal p_intHauteur As Integer, ByVal p_blnHaut As Boolean, ByVal p_oDiagramme As Rectangle)
        Dim lst As List(Of KeyValuePair(Of Date, Double)) = f_Bornes(p_intMinutes, p_oDiagramme)
        Using oFormat As New StringFormat(StringFormatFlags.NoWrap)
            oFormat.LineAlignment = StringAlignment.Center
            oFormat.Trimming = StringTrimming.None
            For i As Integer = 0 To lst.Count - 1
                Dim sngX1 As Single = CSng(p_intGauche + lst(i).Value)
                Dim sngX2 As Single = CSng(p_intGauche + If(i + 1 < lst.Count, lst(i + 1).Value, p_oDiagramme.Width + 1000))
                If sngX2 - sngX1 < 1 Then Continue For
                p_g.DrawLine(Pens.Gray, sngX1, p_intHaut, sngX1, p_intHaut + p_intHauteur)
                Dim strTexte As String = f_Libelle(lst(i).Key, p_intMinutes, p_blnHaut)
                If p_g.MeasureString(strTexte, p_oPolice).Width <= sngX2 - sngX1 + 2 OrElse p_blnHaut Then
                    p_g.DrawString(strTexte, p_oPolice, Brushes.Black, New RectangleF(Math.Max(sngX1, p_intGauche) + 2, p_intHaut, Math.Max(1, sngX2 - Math.Max(sngX1, p_intGauche)), p_intHauteur), oFormat)
                End If
            Next
        End Using
    End Sub

#End Region

#Region "Table de gauche"

    ''' <summary>
    ''' Libellé d'une ligne dans la table : le champ de son format (Groupe_1 pour un groupe,
    ''' Collapsed_2 pour un sous-groupe) lu sur son premier noeud, sinon le nom du groupe.
    ''' </summary>
    Friend Function Libelle_Ligne(ByVal p_oLigne As LigneDiagramme, ByRef p_oFond As Color) As String
        p_oFond = Color.Empty
        If p_oLigne.Groupe Is Nothing Then
            Dim oCouche As VcLayer = Couche_Principale()
            If p_oLigne.NoeudsLigne.Count = 0 OrElse oCouche Is Nothing OrElse oCouche.Format.Champs.Count = 0 Then Return ""
            Return Texte(p_oLigne.NoeudsLigne(0).DataField(oCouche.Format.Champs(0).TextDataFieldIndex))
        End If
        Dim oFormat As VcFormatField = _oTable.TableFormatCollection.FormatByName(If(p_oLigne.EstEntete, "Groupe_1", "Collapsed_2")).FormatField(0)
        p_oFond = oFormat.BackgroundColor
        Dim oNoeud As VcNode = p_oLigne.Groupe.NoeudsDuGroupe.FirstOrDefault()
        If oNoeud Is Nothing Then oNoeud = p_oLigne.Groupe.SousGroupes.SelectMany(Function(g) g.NoeudsDuGroupe).FirstOrDefault()
        Dim strTexte As String = If(oNoeud Is Nothing OrElse oFormat.TextDataFieldIndex < 0, "", Texte(oNoeud.DataField(oFormat.TextDataFieldIndex)))
        Return If(strTexte.Trim() = "", p_oLigne.Groupe.Name, strTexte)
    End Function

    Private Sub f_Dessiner_Table(ByVal p_g As Graphics, ByVal p_oPolice As Font)
        Dim oZone As Rectangle = Zone_Table()
        Dim oDiagramme As Rectangle = Zone_Diagramme()
        p_g.FillRectangle(SystemBrushes.ControlLight, New Rectangle(0, 0, oZone.Width, Hauteur_Echelle()))
        p_g.FillRectangle(Brushes.White, oZone)
        Dim oEtat As GraphicsState = p_g.Save()
        p_g.SetClip(oZone)
        Using oGras As New Font(p_oPolice, FontStyle.Bold)
            Using oFormat As New StringFormat(StringFormatFlags.NoWrap)
                oFormat.LineAlignment = StringAlignment.Center
                oFormat.Trimming = StringTrimming.EllipsisCharacter
                For Each oLigne As LigneDiagramme In f_Lignes_Visibles(oDiagramme)
                    Dim intY As Integer = oDiagramme.Top + oLigne.Y - _intDecalageVertical
                    Dim oFond As Color
                    Dim strTexte As String = Libelle_Ligne(oLigne, oFond)
                    If Not oLigne.EstPremiere Then strTexte = ""
                    If Not oFond.IsEmpty Then
                        Using oPinceau As New SolidBrush(oFond)
                            p_g.FillRectangle(oPinceau, 0, intY, oZone.Width, oLigne.Hauteur)
                        End Using
                    End If
                    If oLigne.EstPremiere Then p_g.DrawLine(Pens.Gainsboro, 0, intY, oZone.Width, intY)
                    If oLigne.Groupe IsNot Nothing AndAlso oLigne.EstPremiere AndAlso (oLigne.EstEntete OrElse oLigne.Groupe.Collapsed) Then
                        strTexte = If(oLigne.Groupe.Collapsed, "+ ", "- ") & strTexte
                    End If
                    Dim intRetrait As Integer = If(oLigne.Groupe IsNot Nothing AndAlso oLigne.Groupe.GroupingLevel > 0, 12, 2)
                    p_g.DrawString(strTexte, If(oLigne.EstEntete, oGras, p_oPolice), Brushes.Black, _
                                   New RectangleF(intRetrait, intY, Math.Max(1, oZone.Width - intRetrait), oLigne.Hauteur), oFormat)
                Next
            End Using
        End Using
        p_g.Restore(oEtat)
    End Sub

#End Region

End Class
