' Stand-in for the Gantt control of the outside component (NETRONIC.XGantt), written from the
' program's callers only: it holds the nodes, links and groups the program gives it, lays them out
' on a time scale, computes its calendars, draws plainly (VcGantt.Dessin.vb), raises the events
' of the user's actions (VcGantt.Souris.vb) and prints through the framework
' (VcGantt.Impression.vb). Its configuration file can't be had: f_Configuration_Charger builds the
' layers, date lines, maps, time scales, table formats, calendars, work days and work weeks that
' the program looks up by name.

Imports System.ComponentModel
Imports System.Globalization

Public Class VcGantt
    Inherits Control

#Region "Constantes"

    ''' <summary>Champ d'un lien qui vaut 1 quand le lien est dessiné.</summary>
    Friend Const CHAMP_LIEN_VISIBLE As Integer = 5
    ''' <summary>Nombre de champs d'un noeud créé à la souris.</summary>
    Private Const NB_CHAMPS_NOEUD As Integer = 56

    Private Const HAUTEUR_ECHELLE_BASE As Integer = 36
    Private Const HAUTEUR_ENTETE_GROUPE As Integer = 18
    Private Const HAUTEUR_LIGNE_MINI As Integer = 20
    Private Const LARGEUR_TABLE_BASE As Integer = 190
    ' Pixels d'un centième de millimètre (écran à 96 points par pouce)
    Private Const PIXELS_PAR_CENTIEME_MM As Double = 96 / 2540

#End Region

#Region "Evènements"

    Public Event VcDateLineModifying(ByVal sender As Object, ByVal e As VcDateLineModifyingEventArgs)
    Public Event VcDateLineRightClicking(ByVal sender As Object, ByVal e As VcDateLineClickingEventArgs)
    Public Event VcDiagramHorizontalScrolling(ByVal sender As Object, ByVal e As VcDiagramHorizontalScrollingEventArgs)
    Public Event VcDiagramLeftClicking(ByVal sender As Object, ByVal e As VcDiagramClickingEventArgs)
    Public Event VcDiagramLeftDoubleClicking(ByVal sender As Object, ByVal e As VcDiagramClickingEventArgs)
    Public Event VcDiagramRightClicking(ByVal sender As Object, ByVal e As VcDiagramClickingEventArgs)
    Public Event VcErrorOccuring(ByVal sender As Object, ByVal e As VcErrorOccuringEventArgs)
    Public Event VcGroupLeftDoubleClicking(ByVal sender As Object, ByVal e As VcGroupClickingEventArgs)
    Public Event VcGroupRightClicking(ByVal sender As Object, ByVal e As VcGroupClickingEventArgs)
    Public Event VcLinkCreated(ByVal sender As Object, ByVal e As VcLinkCreatedEventArgs)
    Public Event VcLinkCreating(ByVal sender As Object, ByVal e As VcLinkCreatingEventArgs)
    Public Event VcLinkDeleted(ByVal sender As Object, ByVal e As VcLinkDeletedEventArgs)
    Public Event VcLinkDeleting(ByVal sender As Object, ByVal e As VcLinkDeletingEventArgs)
    Public Event VcLinksLeftDoubleClicking(ByVal sender As Object, ByVal e As VcLinksClickingEventArgs)
    Public Event VcLinksRightClicking(ByVal sender As Object, ByVal e As VcLinksClickingEventArgs)
    Public Event VcNodeCreated(ByVal sender As Object, ByVal e As VcNodeCreatedEventArgs)
    Public Event VcNodeCreating(ByVal sender As Object, ByVal e As VcNodeCreatingEventArgs)
    Public Event VcNodeDeleting(ByVal sender As Object, ByVal e As VcNodeDeletingEventArgs)
    Public Event VcNodeLeftClicking(ByVal sender As Object, ByVal e As VcNodeClickingEventArgs)
    Public Event VcNodeLeftDoubleClicking(ByVal sender As Object, ByVal e As VcNodeClickingEventArgs)
    Public Event VcNodeRightClicking(ByVal sender As Object, ByVal e As VcNodeClickingEventArgs)
    Public Event VcNodeModifiedEx(ByVal sender As Object, ByVal e As VcNodeModifiedExEventArgs)
    Public Event VcNodeModifying(ByVal sender As Object, ByVal e As VcNodeModifyingEventArgs)
    Public Event VcNodesMarked(ByVal sender As Object, ByVal e As VcNodesMarkedEventArgs)
    Public Event VcNumericScaleLeftDoubleClicking(ByVal sender As Object, ByVal e As VcNumericScaleClickingEventArgs)
    Public Event VcTextEntrySupplying(ByVal sender As Object, ByVal e As VcTextEntrySupplyingEventArgs)
    Public Event VcTimeScaleLeftDoubleClicking(ByVal sender As Object, ByVal e As VcTimeScaleClickingEventArgs)
    Public Event VcTimeScaleRightClicking(ByVal sender As Object, ByVal e As VcTimeScaleClickingEventArgs)
    Public Event VcTimeScaleSectionRescaling(ByVal sender As Object, ByVal e As VcTimeScaleSectionRescalingEventArgs)
    Public Event VcToolTipTextSupplying(ByVal sender As Object, ByVal e As VcToolTipTextSupplyingEventArgs)
    Public Event VcViewComponentsSizeModified(ByVal sender As Object, ByVal e As VcViewComponentsSizeModifiedEventArgs)
    Public Event VcWorldViewClosed(ByVal sender As Object, ByVal e As VcWorldViewClosedEventArgs)

#End Region

#Region "Variables"

    ' Données
    Friend ReadOnly Noeuds As New List(Of VcNode)
    Private ReadOnly _dicNoeuds As New Dictionary(Of String, VcNode)
    Friend ReadOnly Liens As New List(Of VcLink)
    Private ReadOnly _dicLiens As New Dictionary(Of String, VcLink)
    Private ReadOnly _oNoeuds As VcNodeCollection

    ' Structure (configuration)
    Private _oConfiguration As VcConfigurationStorage
    Private ReadOnly _oCalendriers As New VcCalendarCollection
    Private ReadOnly _oJours As New VcWorkdayCollection
    Private ReadOnly _oSemaines As New VcWorkweekCollection
    Private ReadOnly _oCouches As New VcLayerCollection
    Private ReadOnly _oLignesDates As New VcDateLineCollection
    Private ReadOnly _oMaps As New VcMapCollection
    Private ReadOnly _oFiltres As New VcFilterCollection
    Private ReadOnly _oEchelles As New VcTimeScaleCollection
    Private ReadOnly _oGrilles As New VcCalendarGridCollection
    Private _oTable As New VcTable
    Private ReadOnly _oBordure As New VcBorderArea
    Private ReadOnly _oImprimante As New VcPrinter
    Private _oVueGlobale As VcWorldView

    ' Groupes
    Private ReadOnly _tabChampsGroupement() As Integer = {-1, -1}
    Private _blnGrouper As Boolean
    Friend ReadOnly Groupes As New List(Of VcGroup)
    Private ReadOnly _dicGroupes As New Dictionary(Of String, VcGroup)

    ' Vue
    Private _dteEchelleDebut As Date
    Private _dteEchelleFin As Date
    Private _dteVue As Date
    Private _intDecalageVertical As Integer
    Private _shtZoom As Short = 100
    Private _shtUnitesParPas As Short = 1
    Private _intLargeurTableBase As Integer = LARGEUR_TABLE_BASE
    Private _eMode As VcInteractionMode = VcInteractionMode.vcInteractionModeSelection
    Private _oFiltreActif As VcFilter
    Private _blnCreationNoeuds As Boolean = True
    Private _intSeuilChargement As Integer
    Private _intInsertionsDepuisDessin As Integer
    Private _blnSuspendu As Boolean

    ' Disposition
    Private _blnGroupesValides As Boolean
    Private _blnDispositionValide As Boolean
    Friend ReadOnly Lignes As New List(Of LigneDiagramme)
    Private ReadOnly _dicLigneNoeud As New Dictionary(Of VcNode, LigneDiagramme)
    Private _intHauteurTotale As Integer

    ' Contrôles enfants
    Private ReadOnly _oDefilementH As New HScrollBar
    Private ReadOnly _oDefilementV As New VScrollBar
    Private ReadOnly _oBulle As New ToolTip

#End Region

#Region "Ligne du diagramme"

    ''' <summary>
    ''' Ligne du diagramme : l'entête d'un groupe, une ligne de noeuds d'un sous-groupe ou d'un
    ''' groupe replié, ou la ligne d'un noeud sans groupe.
    ''' </summary>
    Friend Class LigneDiagramme
        Friend Y As Integer
        Friend Hauteur As Integer
        Friend Groupe As VcGroup
        Friend EstEntete As Boolean
        ''' <summary>Première ligne de son groupe (porte son libellé dans la table).</summary>
        Friend EstPremiere As Boolean
        Friend ReadOnly NoeudsLigne As New List(Of VcNode)
    End Class

#End Region

#Region "Constructeur"

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                 ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        TabStop = True
        BackColor = Color.White
        _oNoeuds = New VcNodeCollection(Me)

        _oDefilementH.Cursor = Cursors.Default
        _oDefilementV.Cursor = Cursors.Default
        AddHandler _oDefilementH.Scroll, AddressOf f_DefilementH_Scroll
        AddHandler _oDefilementV.Scroll, AddressOf f_DefilementV_Scroll
        Controls.Add(_oDefilementH)
        Controls.Add(_oDefilementV)

        _dteEchelleDebut = Date.Today.AddDays(-7)
        _dteEchelleFin = Date.Today.AddDays(60)
        _dteVue = _dteEchelleDebut
        f_Configuration_Charger()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            _oBulle.Dispose()
            If _oVueGlobale IsNot Nothing Then _oVueGlobale.Fermer()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Configuration"

    ''' <summary>
    ''' Configuration enregistrée (du .resx) : elle recharge la configuration par défaut.
    ''' </summary>
    <Browsable(False)> _
    Public Property ConfigurationStorage() As VcConfigurationStorage
        Get
            Return _oConfiguration
        End Get
        Set(ByVal value As VcConfigurationStorage)
            _oConfiguration = value
            f_Configuration_Charger()
        End Set
    End Property

    ''' <summary>
    ''' Recharge la configuration : "" celle du .resx, sinon un fichier ; le contenu ne pouvant
    ''' être lu, c'est la configuration par défaut qui est reconstruite.
    ''' </summary>
    Public Sub Load(ByVal p_strFichier As String)
        f_Configuration_Charger()
    End Sub

    ''' <summary>
    ''' Efface ce que désigne p_eAction.
    ''' </summary>
    Public Sub Reset(ByVal p_eAction As VcResetAction)
        Select Case p_eAction
            Case VcResetAction.vcResetData, VcResetAction.ReloadNodes
                f_Vider_Liens()
                For Each oNoeud As VcNode In Noeuds
                    oNoeud.Supprime = True
                    oNoeud.Groupe = Nothing
                Next
                Noeuds.Clear()
                _dicNoeuds.Clear()
            Case VcResetAction.vcResetLinks
                f_Vider_Liens()
            Case VcResetAction.ReloadGroups
                _dicGroupes.Clear()
                Groupes.Clear()
            Case VcResetAction.vcResetCalendarSelection
                For Each oCalendrier As VcCalendar In _oCalendriers.Liste
                    oCalendrier.Update()
                Next
            Case VcResetAction.ReloadStructure
                f_Vider_Structure()
        End Select
        Invalider_Groupes()
    End Sub

    Private Sub f_Vider_Liens()
        For Each oLien As VcLink In Liens
            oLien.Supprime = True
        Next
        Liens.Clear()
        _dicLiens.Clear()
    End Sub

    Private Sub f_Vider_Structure()
        _oCalendriers.Vider()
        _oJours.Vider()
        _oSemaines.Vider()
        _oCouches.Liste.Clear()
        _oLignesDates.Liste.Clear()
        _oMaps.Liste.Clear()
        _oEchelles.Vider()
        _oTable = New VcTable
        _oFiltreActif = Nothing
    End Sub

    ''' <summary>
    ''' Configuration par défaut : ce que le programme cherche par son nom.
    ''' </summary>
    Private Sub f_Configuration_Charger()
        f_Vider_Structure()
        _oCouches.Gantt = Me
        _oLignesDates.Gantt = Me
        _oMaps.Gantt = Me
        _oEchelles.Gantt = Me
        _oGrilles.Gantt = Me
        _oTable.Gantt = Me

        ' Calendriers, jours et semaine types
        _oCalendriers.CreateCalendar(VcCalendarCollection.NOM_CALENDRIER_BASE)
        _oCalendriers.CreateCalendar("ShiftCalendar")
        Dim oJour As VcWorkday = _oJours.CreateWorkday("WorkDay")
        _oJours.CreateWorkday("NonWorkDay").AddNonWorkInterval(Date.MinValue, Date.MinValue)
        _oSemaines.CreateWorkweek("WorkWeek").AddWorkday(oJour, VcWeekday.vcMonday, VcWeekday.vcSunday)

        ' Couches, dans l'ordre du dessin
        Dim oCouche As VcLayer = f_Couche("Tache", 2, 5, 16, 320, 0, Color.SteelBlue)
        oCouche.ChampDuree = 3
        oCouche.NomMapCouleur = "Map Couleur"
        oCouche.Format.Champs.Add(New VcFormatField() With {.Gantt = Me, .TextDataFieldIndex = 11})
        oCouche = f_Couche("Transition", 1, 2, 22, 320, 0, Color.LightSteelBlue)
        oCouche.NomMapCouleur = "Map Couleur"
        oCouche = f_Couche("Avancement", 2, 5, -1, 110, -210, Color.ForestGreen)
        oCouche.ChampPourcentage = 27
        oCouche = f_Couche("Verrou", 2, -1, -1, 160, -210, Color.DimGray)
        oCouche.ChampCondition = 25
        oCouche = f_Couche("Marqueur_1", 2, -1, 35, 160, -240, Color.Empty)
        oCouche.ChampDuree = 33
        oCouche.ChampMotif = 45
        oCouche.NomMapMotif = "Map Pattern Marqueur"
        oCouche.Visible = False
        oCouche = f_Couche("Alerte", 5, -1, -1, 210, 0, Color.Red)
        oCouche.ChampCondition = 23

        ' Lignes de dates
        f_LigneDate("DateLine", Color.Red, False)
        f_LigneDate("LigneLimiteOrdo", Color.Blue, True)
        f_LigneDate("LigneLimiteFinOrdo", Color.Blue, True)
        f_LigneDate("LigneGuide", Color.Gray, False)
        f_LigneDate("LigneDebutAuPlusTot", Color.DarkOrange, False)
        f_LigneDate("LigneDebutAuPlusTotGamme", Color.DarkOrange, False)
        f_LigneDate("LigneFinAuPlusTard", Color.Purple, False)
        f_LigneDate("LigneFinAuPlusTardGamme", Color.Purple, False)

        ' Tables de correspondance
        _oMaps.MapByName("Map Couleur")
        _oMaps.MapByName("Map Pattern Marqueur")

        ' Échelles : unité de base et unité des libellés, en minutes (43200 : le mois), puis la
        ' durée que mesure la largeur d'unité (la minute, l'heure, puis le jour : le rapport de
        ' zoom de deux échelles voisines est celui de leurs largeurs, comme le calculent les
        ' coefficients des modes d'affichage) et la largeur par défaut du programme
        _oEchelles.Ajouter(New VcTimeScale("Minutes", 15, 60, 1, 22))
        _oEchelles.Ajouter(New VcTimeScale("Hours", 60, 1440, 60, 660))
        _oEchelles.Ajouter(New VcTimeScale("Days", 360, 1440, 1440, 5280))
        _oEchelles.Ajouter(New VcTimeScale("Weeks", 1440, 10080, 1440, 2640))
        _oEchelles.Ajouter(New VcTimeScale("Months", 10080, 43200, 1440, 1320))
        _oEchelles.Active = _oEchelles.TimeScaleByName("Days")

        ' Table de gauche : libellé des groupes et des sous-groupes
        With _oTable.TableFormatCollection
            .FormatByName("Groupe_1").FormatField(0).TextDataFieldIndex = 8
            .FormatByName("Groupe_1").FormatField(0).BackgroundColor = Color.Gainsboro
            .FormatByName("Collapsed_2").FormatField(0).TextDataFieldIndex = 10
            .FormatByName("Collapsed_2").FormatField(0).BackgroundColor = Color.FromArgb(255, 255, 255, 192)
        End With

        ' Regroupement : groupement (champ 7) puis projection (champ 9)
        _tabChampsGroupement(0) = 7
        _tabChampsGroupement(1) = 9
        _blnGrouper = True
        Invalider_Groupes()
    End Sub

    Private Function f_Couche(ByVal p_strNom As String, ByVal p_intDebut As Integer, ByVal p_intFin As Integer, ByVal p_intCouleur As Integer, _
                              ByVal p_intHauteur As Integer, ByVal p_dblDecalage As Double, ByVal p_oCouleur As Color) As VcLayer
        Dim oCouche As New VcLayer(p_strNom)
        oCouche.ChampDebut = p_intDebut
        oCouche.ChampFin = p_intFin
        oCouche.ChampCouleur = p_intCouleur
        oCouche.Height = p_intHauteur
        oCouche.VerticalOffset = p_dblDecalage
        oCouche.CouleurParDefaut = p_oCouleur
        Return _oCouches.Ajouter(oCouche)
    End Function

    Private Sub f_LigneDate(ByVal p_strNom As String, ByVal p_oCouleur As Color, ByVal p_blnDeplacable As Boolean)
        Dim oLigne As VcDateLine = _oLignesDates.DateLineByName(p_strNom)
        oLigne.Couleur = p_oCouleur
        oLigne.Movable = p_blnDeplacable
    End Sub

#End Region

#Region "Collections"

    <Browsable(False)> Public ReadOnly Property NodeCollection() As VcNodeCollection
        Get
            Return _oNoeuds
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property LinkCollection() As VcLinkCollection
        Get
            Return New VcLinkCollection(Liens.ToList())
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property GroupCollection() As VcGroupCollection
        Get
            Regrouper()
            Return New VcGroupCollection(Groupes.ToList())
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property CalendarCollection() As VcCalendarCollection
        Get
            Return _oCalendriers
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property WorkdayCollection() As VcWorkdayCollection
        Get
            Return _oJours
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property WorkweekCollection() As VcWorkweekCollection
        Get
            Return _oSemaines
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property LayerCollection() As VcLayerCollection
        Get
            Return _oCouches
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property DateLineCollection() As VcDateLineCollection
        Get
            Return _oLignesDates
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property MapCollection() As VcMapCollection
        Get
            Return _oMaps
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property FilterCollection() As VcFilterCollection
        Get
            Return _oFiltres
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property TimeScaleCollection() As VcTimeScaleCollection
        Get
            Return _oEchelles
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property CalendarGridCollection() As VcCalendarGridCollection
        Get
            Return _oGrilles
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property LeftTable() As VcTable
        Get
            Return _oTable
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property BorderArea() As VcBorderArea
        Get
            Return _oBordure
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property Printer() As VcPrinter
        Get
            Return _oImprimante
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property WorldView() As VcWorldView
        Get
            If _oVueGlobale Is Nothing Then _oVueGlobale = New VcWorldView(Me)
            Return _oVueGlobale
        End Get
    End Property

#End Region

#Region "Données"

    ''' <summary>
    ''' Ajoute un noeud (champ 0 : identifiant) ; un identifiant déjà présent remplace
    ''' l'enregistrement de ce noeud.
    ''' </summary>
    Public Function InsertNodeRecord(ByVal p_tabDonnees As Object) As VcNode
        Dim tabChamps As Object() = f_Enregistrement(p_tabDonnees)
        Dim oNoeud As VcNode = GetNodeByID(tabChamps(0))
        If oNoeud IsNot Nothing Then
            oNoeud.Champs = tabChamps
            Invalider_Groupes()
            Return oNoeud
        End If
        oNoeud = New VcNode(Me, tabChamps)
        Noeud_Ajouter(oNoeud)
        Return oNoeud
    End Function

    ''' <summary>
    ''' Ajoute un lien (champ 0 : identifiant, 1 et 2 : noeuds prédécesseur et successeur) ;
    ''' rend Nothing si l'un des noeuds manque.
    ''' </summary>
    Public Function InsertLinkRecord(ByVal p_tabDonnees As Object) As VcLink
        Dim tabChamps As Object() = f_Enregistrement(p_tabDonnees)
        Dim oLien As VcLink = GetLinkByID(tabChamps(0))
        If oLien IsNot Nothing Then
            oLien.Champs = tabChamps
            Rafraichir(False)
            Return oLien
        End If
        Dim oPredecesseur As VcNode = GetNodeByID(If(tabChamps.Length > 1, tabChamps(1), Nothing))
        Dim oSuccesseur As VcNode = GetNodeByID(If(tabChamps.Length > 2, tabChamps(2), Nothing))
        If oPredecesseur Is Nothing OrElse oSuccesseur Is Nothing Then Return Nothing
        oLien = New VcLink(Me, tabChamps, oPredecesseur, oSuccesseur)
        Lien_Ajouter(oLien)
        Return oLien
    End Function

    ''' <summary>
    ''' Supprime le lien d'un enregistrement (AllData d'un lien ou tableau de champs).
    ''' </summary>
    Public Sub DeleteLinkRecord(ByVal p_oDonnees As Object)
        Dim strID As String
        If TypeOf p_oDonnees Is String Then
            strID = CStr(p_oDonnees).Split(";"c)(0)
        Else
            strID = Texte(f_Enregistrement(p_oDonnees)(0))
        End If
        Dim oLien As VcLink = GetLinkByID(strID)
        If oLien IsNot Nothing Then Lien_Supprimer(oLien)
    End Sub

    Public Function GetNodeByID(ByVal p_oID As Object) As VcNode
        Dim oNoeud As VcNode = Nothing
        _dicNoeuds.TryGetValue(Texte(p_oID), oNoeud)
        Return oNoeud
    End Function

    Public Function GetLinkByID(ByVal p_oID As Object) As VcLink
        Dim oLien As VcLink = Nothing
        _dicLiens.TryGetValue(Texte(p_oID), oLien)
        Return oLien
    End Function

    Private Shared Function f_Enregistrement(ByVal p_tabDonnees As Object) As Object()
        If TypeOf p_tabDonnees Is Array Then
            Dim tabSource As Array = DirectCast(p_tabDonnees, Array)
            Dim tab(Math.Max(tabSource.Length, 1) - 1) As Object
            Array.Copy(tabSource, tab, tabSource.Length)
            Return tab
        End If
        Return CStr(p_tabDonnees).Split(";"c).Cast(Of Object)().ToArray()
    End Function

    Friend Sub Noeud_Ajouter(ByVal p_oNoeud As VcNode)
        Noeuds.Add(p_oNoeud)
        If p_oNoeud.ID <> "" Then _dicNoeuds(p_oNoeud.ID) = p_oNoeud
        Invalider_Groupes()
        ' En chargement, le diagramme se montre tous les PartialLoadThreshold noeuds.
        _intInsertionsDepuisDessin += 1
        If _intSeuilChargement > 0 AndAlso _intInsertionsDepuisDessin >= _intSeuilChargement AndAlso Not _blnSuspendu AndAlso Visible Then
            _intInsertionsDepuisDessin = 0
            Refresh()
        End If
    End Sub

    Friend Sub Noeud_Changer_ID(ByVal p_oNoeud As VcNode, ByVal p_strAncienID As String)
        Dim oAncien As VcNode = Nothing
        If _dicNoeuds.TryGetValue(p_strAncienID, oAncien) AndAlso oAncien Is p_oNoeud Then _dicNoeuds.Remove(p_strAncienID)
        If p_oNoeud.ID <> "" Then _dicNoeuds(p_oNoeud.ID) = p_oNoeud
    End Sub

    Friend Sub Noeud_Mettre_A_Jour(ByVal p_oNoeud As VcNode)
        If f_Groupe_Change(p_oNoeud) Then Invalider_Groupes() Else Rafraichir(True)
    End Sub

    ' Les valeurs de regroupement du noeud ne sont plus celles de son groupe.
    Private Function f_Groupe_Change(ByVal p_oNoeud As VcNode) As Boolean
        If Not _blnGrouper OrElse _tabChampsGroupement(0) < 0 Then Return False
        Dim strNom0 As String = Texte(p_oNoeud.DataField(_tabChampsGroupement(0)))
        If p_oNoeud.Groupe Is Nothing Then Return True
        If _tabChampsGroupement(1) < 0 Then Return p_oNoeud.Groupe.Name <> strNom0
        Return p_oNoeud.Groupe.Name <> Texte(p_oNoeud.DataField(_tabChampsGroupement(1))) OrElse _
               p_oNoeud.Groupe.SuperGroup Is Nothing OrElse p_oNoeud.Groupe.SuperGroup.Name <> strNom0
    End Function

    Friend Sub Noeud_Supprimer(ByVal p_oNoeud As VcNode)
        For Each oLien As VcLink In Liens.Where(Function(l) l.PredecessorNode Is p_oNoeud OrElse l.SuccessorNode Is p_oNoeud).ToList()
            Lien_Supprimer(oLien)
        Next
        Noeuds.Remove(p_oNoeud)
        Dim oPresent As VcNode = Nothing
        If _dicNoeuds.TryGetValue(p_oNoeud.ID, oPresent) AndAlso oPresent Is p_oNoeud Then _dicNoeuds.Remove(p_oNoeud.ID)
        p_oNoeud.Supprime = True
        p_oNoeud.Groupe = Nothing
        Invalider_Groupes()
    End Sub

    Friend Sub Lien_Ajouter(ByVal p_oLien As VcLink)
        Liens.Add(p_oLien)
        If p_oLien.ID <> "" Then _dicLiens(p_oLien.ID) = p_oLien
        Rafraichir(False)
    End Sub

    Friend Sub Lien_Changer_ID(ByVal p_oLien As VcLink, ByVal p_strAncienID As String)
        Dim oAncien As VcLink = Nothing
        If _dicLiens.TryGetValue(p_strAncienID, oAncien) AndAlso oAncien Is p_oLien Then _dicLiens.Remove(p_strAncienID)
        If p_oLien.ID <> "" Then _dicLiens(p_oLien.ID) = p_oLien
    End Sub

    Friend Sub Lien_Supprimer(ByVal p_oLien As VcLink)
        Liens.Remove(p_oLien)
        Dim oPresent As VcLink = Nothing
        If _dicLiens.TryGetValue(p_oLien.ID, oPresent) AndAlso oPresent Is p_oLien Then _dicLiens.Remove(p_oLien.ID)
        p_oLien.Supprime = True
        Rafraichir(False)
    End Sub

#End Region

#Region "Groupes"

    ''' <summary>
    ''' Champ de regroupement du niveau p_intNiveau (0 : groupes, 1 : sous-groupes ; -1 : aucun).
    ''' </summary>
    <Browsable(False)> Public Property GroupingDataFieldIndex(ByVal p_intNiveau As Integer) As Integer
        Get
            Return _tabChampsGroupement(p_intNiveau)
        End Get
        Set(ByVal value As Integer)
            _tabChampsGroupement(p_intNiveau) = value
            Invalider_Groupes()
        End Set
    End Property

    ''' <summary>
    ''' Regroupe (True) ou non les noeuds selon GroupingDataFieldIndex.
    ''' </summary>
    Public Sub GroupNodes(ByVal p_blnGrouper As Boolean)
        _blnGrouper = p_blnGrouper
        Invalider_Groupes()
    End Sub

    ''' <summary>
    ''' Recalcule la structure des groupes depuis les champs des noeuds.
    ''' </summary>
    Public Sub RecalculateAllStructureCodes()
        Invalider_Groupes()
        Regrouper()
    End Sub

    ' Range chaque noeud dans son groupe et son sous-groupe ; un groupe garde son état replié et
    ' optimisé d'un regroupement à l'autre.
    Private Sub f_Regrouper()
        Dim dicAnciens As New Dictionary(Of String, VcGroup)(_dicGroupes)
        _dicGroupes.Clear()
        Groupes.Clear()
        For Each oNoeud As VcNode In Noeuds
            oNoeud.Groupe = Nothing
        Next
        If Not _blnGrouper OrElse _tabChampsGroupement(0) < 0 Then Return

        For Each oNoeud As VcNode In Noeuds
            Dim strNom0 As String = Texte(oNoeud.DataField(_tabChampsGroupement(0)))
            Dim oGroupe As VcGroup = f_Groupe("0|" & strNom0, strNom0, 0, Nothing, dicAnciens)
            If _tabChampsGroupement(1) >= 0 Then
                Dim strNom1 As String = Texte(oNoeud.DataField(_tabChampsGroupement(1)))
                oGroupe = f_Groupe("1|" & strNom0 & "|" & strNom1, strNom1, 1, oGroupe, dicAnciens)
            End If
            oGroupe.NoeudsDuGroupe.Add(oNoeud)
            oNoeud.Groupe = oGroupe
        Next
        Groupes.Sort(Function(a, b) String.CompareOrdinal(a.Name, b.Name))
        For Each oGroupe As VcGroup In Groupes
            oGroupe.SousGroupes.Sort(Function(a, b) String.CompareOrdinal(a.Name, b.Name))
        Next
    End Sub

    Private Function f_Groupe(ByVal p_strCle As String, ByVal p_strNom As String, ByVal p_intNiveau As Integer, ByVal p_oParent As VcGroup, _
                              ByVal p_dicAnciens As Dictionary(Of String, VcGroup)) As VcGroup
        Dim oGroupe As VcGroup = Nothing
        If _dicGroupes.TryGetValue(p_strCle, oGroupe) Then Return oGroupe
        oGroupe = New VcGroup(Me, p_strNom, p_intNiveau, p_oParent)
        Dim oAncien As VcGroup = Nothing
        If p_dicAnciens.TryGetValue(p_strCle, oAncien) Then oGroupe.Reprendre(oAncien)
        _dicGroupes.Add(p_strCle, oGroupe)
        If p_oParent Is Nothing Then Groupes.Add(oGroupe) Else p_oParent.SousGroupes.Add(oGroupe)
        Return oGroupe
    End Function

#End Region

#Region "Chargement et dessin"

    ''' <summary>
    ''' Suspend (True) ou reprend (False) le dessin du diagramme.
    ''' </summary>
    Public Sub SuspendUpdate(ByVal p_blnSuspendre As Boolean)
        _blnSuspendu = p_blnSuspendre
        If Not p_blnSuspendre Then Rafraichir(True)
    End Sub

    ''' <summary>
    ''' Fin d'un chargement : regroupe, dispose et dessine.
    ''' </summary>
    Public Sub EndLoading()
        _intInsertionsDepuisDessin = 0
        Invalider_Groupes()
        Disposer()
        f_Synchroniser_Defilements()
    End Sub

    ''' <summary>
    ''' En chargement, nombre de noeuds ajoutés entre deux affichages (0 : aucun affichage).
    ''' </summary>
    <Browsable(False)> Public WriteOnly Property PartialLoadThreshold() As Integer
        Set(ByVal value As Integer)
            _intSeuilChargement = value
        End Set
    End Property

    ''' <summary>
    ''' Demande un nouveau dessin ; p_blnDisposition : regrouper et disposer à nouveau.
    ''' </summary>
    Friend Sub Invalider_Groupes()
        _blnGroupesValides = False
        Rafraichir(True)
    End Sub

    Friend Sub Rafraichir(ByVal p_blnDisposition As Boolean)
        If p_blnDisposition Then _blnDispositionValide = False
        If Not _blnSuspendu Then Invalidate()
        If _oVueGlobale IsNot Nothing Then _oVueGlobale.Rafraichir()
    End Sub

#End Region

#Region "Vue"

    <Browsable(False)> Public Property TimeScaleStart() As Date
        Get
            Return _dteEchelleDebut
        End Get
        Set(ByVal value As Date)
            _dteEchelleDebut = value
            ' Un début après la fin repousse la fin d'un jour.
            If _dteEchelleFin <= _dteEchelleDebut Then _dteEchelleFin = _dteEchelleDebut.AddDays(1)
            f_Borner_Vue()
        End Set
    End Property

    <Browsable(False)> Public Property TimeScaleEnd() As Date
        Get
            Return _dteEchelleFin
        End Get
        Set(ByVal value As Date)
            _dteEchelleFin = value
            ' Une fin avant le début ramène le début un jour plus tôt.
            If _dteEchelleFin <= _dteEchelleDebut Then _dteEchelleDebut = _dteEchelleFin.AddDays(-1)
            f_Borner_Vue()
        End Set
    End Property

    ''' <summary>
    ''' Dates aux bords gauche et droit de la zone du diagramme.
    ''' </summary>
    Public Sub GetCurrentViewDates(ByRef p_dteDebut As Date, ByRef p_dteFin As Date)
        p_dteDebut = _dteVue
        p_dteFin = Date_X(Zone_Diagramme().Width)
    End Sub

    ''' <summary>
    ''' Date sous l'abscisse p_intX du contrôle.
    ''' </summary>
    Public Function GetDate(ByVal p_intX As Integer) As Date
        Return Date_X(p_intX - Zone_Diagramme().Left)
    End Function

    ''' <summary>
    ''' Fait défiler la vue pour placer p_dte à gauche, à droite (à p_intDecalage pixels du bord)
    ''' ou au centre, dans les bornes de l'échelle.
    ''' </summary>
    Public Sub ScrollToDate(ByVal p_dte As Date, ByVal p_eAlignement As VcHorizontalAlignment, ByVal p_intDecalage As Integer)
        Dim dblLargeur As Double = Zone_Diagramme().Width
        Dim dblPixels As Double
        Select Case p_eAlignement
            Case VcHorizontalAlignment.vcLeftAligned
                dblPixels = p_intDecalage
            Case VcHorizontalAlignment.hrRight
                dblPixels = dblLargeur - p_intDecalage
            Case Else
                dblPixels = dblLargeur / 2
        End Select
        _dteVue = f_Date_Decalee(p_dte, -dblPixels)
        f_Borner_Vue()
    End Sub

    ''' <summary>
    ''' Fait défiler la vue verticalement jusqu'au noeud : en haut, ou au centre par défaut.
    ''' </summary>
    Public Sub ScrollToNode(ByVal p_oNoeud As VcNode, Optional ByVal p_eAlignement As VcVerticalAlignment = VcVerticalAlignment.vcGANTTDefaultAlign)
        Disposer()
        Dim oLigne As LigneDiagramme = Nothing
        If p_oNoeud Is Nothing OrElse Not _dicLigneNoeud.TryGetValue(p_oNoeud, oLigne) Then Return
        Dim intHauteur As Integer = Zone_Diagramme().Height
        If p_eAlignement = VcVerticalAlignment.vcTopAligned Then
            _intDecalageVertical = oLigne.Y
        Else
            _intDecalageVertical = oLigne.Y + oLigne.Hauteur \ 2 - intHauteur \ 2
        End If
        f_Synchroniser_Defilements()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Facteur de zoom en pour cent : hauteurs, largeurs et polices.
    ''' </summary>
    <Browsable(False)> Public Property ZoomFactor() As Short
        Get
            Return _shtZoom
        End Get
        Set(ByVal value As Short)
            _shtZoom = CShort(Math.Max(10, Math.Min(1000, CInt(value))))
            Rafraichir(True)
            f_Signaler_Tailles()
        End Set
    End Property

    Public Sub Zoom(ByVal p_intFacteur As Integer)
        ZoomFactor = CShort(Math.Max(10, Math.Min(1000, p_intFacteur)))
    End Sub

    ''' <summary>
    ''' Pas, en minutes, des dates posées à la souris.
    ''' </summary>
    <Browsable(False)> Public Property TimeUnitsPerStep() As Short
        Get
            Return _shtUnitesParPas
        End Get
        Set(ByVal value As Short)
            _shtUnitesParPas = CShort(Math.Max(1, CInt(value)))
        End Set
    End Property

    <Browsable(False)> Public Property InteractionMode() As VcInteractionMode
        Get
            Return _eMode
        End Get
        Set(ByVal value As VcInteractionMode)
            _eMode = value
            Cursor = If(value = VcInteractionMode.vcInteractionModeSelection, Cursors.Default, Cursors.Cross)
        End Set
    End Property

    ''' <summary>
    ''' Filtre des noeuds montrés (Nothing : tous). Le filtre des noeuds marqués retient ceux qui
    ''' le sont à cet instant.
    ''' </summary>
    <Browsable(False)> Public Property ActiveNodeFilter() As VcFilter
        Get
            Return _oFiltreActif
        End Get
        Set(ByVal value As VcFilter)
            _oFiltreActif = value
            If value Is _oFiltres.MarkedNodesFilter Then
                value.Retenus.Clear()
                value.Retenus.UnionWith(Noeuds.Where(Function(n) n.Marked))
            End If
            Rafraichir(True)
        End Set
    End Property

    <Browsable(False)> Public WriteOnly Property NodeCreationAllowed() As Boolean
        Set(ByVal value As Boolean)
            _blnCreationNoeuds = value
        End Set
    End Property

    ''' <summary>
    ''' Durée d'affichage des bulles d'aide, en millisecondes.
    ''' </summary>
    <Browsable(False)> Public WriteOnly Property ToolTipDuration() As Integer
        Set(ByVal value As Integer)
            _oBulle.AutoPopDelay = Math.Max(1, value)
        End Set
    End Property

    ''' <summary>
    ''' Place et taille d'un composant de la vue, en pixels du contrôle.
    ''' </summary>
    Public Sub GetViewComponentSize(ByVal p_eComposant As VcComponentType, ByRef p_intGauche As Integer, ByRef p_intHaut As Integer, _
                                    ByRef p_intLargeur As Integer, ByRef p_intHauteur As Integer)
        Dim oZone As Rectangle
        Select Case p_eComposant
            Case VcComponentType.vcTable
                oZone = Zone_Table()
            Case VcComponentType.vcTimeScale
                oZone = Zone_Echelle()
            Case Else
                oZone = New Rectangle(0, 0, Largeur_Table(), Hauteur_Echelle())
        End Select
        p_intGauche = oZone.Left
        p_intHaut = oZone.Top
        p_intLargeur = oZone.Width
        p_intHauteur = oZone.Height
    End Sub

    Private Sub f_Signaler_Tailles()
        RaiseEvent VcViewComponentsSizeModified(Me, New VcViewComponentsSizeModifiedEventArgs())
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        f_Placer_Defilements()
        f_Borner_Vue()
        f_Signaler_Tailles()
    End Sub

    ' Garde la vue dans l'échelle de temps.
    Private Sub f_Borner_Vue()
        Dim dteDerniere As Date = f_Date_Decalee(_dteEchelleFin, -Zone_Diagramme().Width)
        If _dteVue > dteDerniere Then _dteVue = dteDerniere
        If _dteVue < _dteEchelleDebut Then _dteVue = _dteEchelleDebut
        f_Synchroniser_Defilements()
        Rafraichir(False)
    End Sub

#End Region

#Region "Défilements"

    Private Sub f_Placer_Defilements()
        Dim intH As Integer = SystemInformation.HorizontalScrollBarHeight
        Dim intV As Integer = SystemInformation.VerticalScrollBarWidth
        _oDefilementH.SetBounds(Largeur_Table(), Math.Max(0, ClientSize.Height - intH), Math.Max(0, ClientSize.Width - Largeur_Table() - intV), intH)
        _oDefilementV.SetBounds(Math.Max(0, ClientSize.Width - intV), Hauteur_Echelle(), intV, Math.Max(0, ClientSize.Height - Hauteur_Echelle() - intH))
    End Sub

    ' Met les barres de défilement à la position de la vue.
    Private Sub f_Synchroniser_Defilements()
        Dim intTotal As Integer = CInt(Math.Max(1, Math.Min(Integer.MaxValue / 2, (_dteEchelleFin - _dteEchelleDebut).TotalMinutes)))
        Dim dteDroite As Date
        Dim dteGauche As Date
        GetCurrentViewDates(dteGauche, dteDroite)
        Dim intVisible As Integer = CInt(Math.Max(1, Math.Min(intTotal, (dteDroite - dteGauche).TotalMinutes)))
        _oDefilementH.Minimum = 0
        _oDefilementH.Maximum = intTotal
        _oDefilementH.LargeChange = intVisible
        _oDefilementH.SmallChange = Math.Max(1, intVisible \ 10)
        _oDefilementH.Value = CInt(Math.Max(0, Math.Min(intTotal - intVisible + 1, (_dteVue - _dteEchelleDebut).TotalMinutes)))

        Dim intHauteur As Integer = Math.Max(1, Zone_Diagramme().Height)
        _intDecalageVertical = Math.Max(0, Math.Min(_intDecalageVertical, _intHauteurTotale - intHauteur))
        _oDefilementV.Minimum = 0
        _oDefilementV.Maximum = Math.Max(0, _intHauteurTotale)
        _oDefilementV.LargeChange = intHauteur
        _oDefilementV.SmallChange = Math.Max(1, Hauteur_Ligne())
        _oDefilementV.Value = Math.Max(0, Math.Min(_oDefilementV.Maximum, _intDecalageVertical))
    End Sub

    Private Sub f_DefilementH_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
        Select Case e.Type
            Case ScrollEventType.SmallIncrement
                Defiler(VcScrollAction.saSmallStep)
            Case ScrollEventType.SmallDecrement
                Defiler(VcScrollAction.saSmallStepBack)
            Case ScrollEventType.LargeIncrement
                Defiler(VcScrollAction.saLargeStep)
            Case ScrollEventType.LargeDecrement
                Defiler(VcScrollAction.saLargeStepBack)
            Case ScrollEventType.ThumbTrack, ScrollEventType.ThumbPosition
                _dteVue = _dteEchelleDebut.AddMinutes(e.NewValue)
                f_Borner_Vue()
                Return
            Case Else
                Return
        End Select
        e.NewValue = _oDefilementH.Value
    End Sub

    ''' <summary>
    ''' Défilement horizontal d'un pas : annoncé par VcDiagramHorizontalScrolling ; un refus
    ''' laisse la vue où le gestionnaire l'a mise.
    ''' </summary>
    Friend Sub Defiler(ByVal p_eAction As VcScrollAction)
        Dim dteGauche As Date
        Dim dteDroite As Date
        GetCurrentViewDates(dteGauche, dteDroite)
        Dim oArgs As New VcDiagramHorizontalScrollingEventArgs(p_eAction, dteGauche, dteDroite)
        RaiseEvent VcDiagramHorizontalScrolling(Me, oArgs)
        If Not oArgs.Refuse Then
            Dim dblLargeur As Double = Zone_Diagramme().Width
            Dim dblPixels As Double
            Select Case p_eAction
                Case VcScrollAction.saSmallStep
                    dblPixels = Math.Max(1, _oEchelles.Active.MinutesUnite * Pixels_Par_Minute())
                Case VcScrollAction.saSmallStepBack
                    dblPixels = -Math.Max(1, _oEchelles.Active.MinutesUnite * Pixels_Par_Minute())
                Case VcScrollAction.saLargeStep
                    dblPixels = dblLargeur / 2
                Case VcScrollAction.saLargeStepBack
                    dblPixels = -dblLargeur / 2
                Case VcScrollAction.saPageStep
                    dblPixels = dblLargeur
                Case Else
                    dblPixels = -dblLargeur
            End Select
            _dteVue = f_Date_Decalee(_dteVue, dblPixels)
        End If
        f_Borner_Vue()
    End Sub

    Private Sub f_DefilementV_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
        _intDecalageVertical = e.NewValue
        Invalidate()
    End Sub

    Friend Sub Defiler_Verticalement(ByVal p_intPixels As Integer)
        _intDecalageVertical += p_intPixels
        f_Synchroniser_Defilements()
        Invalidate()
    End Sub

#End Region

#Region "Géométrie"

    Friend Function Largeur_Table() As Integer
        Return CInt(_intLargeurTableBase * _shtZoom / 100)
    End Function

    Friend Sub Changer_Largeur_Table(ByVal p_intLargeur As Integer)
        _intLargeurTableBase = Math.Max(20, CInt(p_intLargeur * 100 / _shtZoom))
        f_Placer_Defilements()
        Rafraichir(False)
        f_Signaler_Tailles()
    End Sub

    Friend Function Hauteur_Echelle() As Integer
        Return CInt(HAUTEUR_ECHELLE_BASE * _shtZoom / 100)
    End Function

    Friend Function Hauteur_Entete() As Integer
        Return CInt(HAUTEUR_ENTETE_GROUPE * _shtZoom / 100)
    End Function

    ''' <summary>
    ''' Hauteur d'une ligne de noeuds : assez pour toutes les couches visibles (leurs hauteurs et
    ''' décalages sont en centièmes de millimètre).
    ''' </summary>
    Friend Function Hauteur_Ligne() As Integer
        Dim dblDemi As Double = HAUTEUR_LIGNE_MINI / 2.0
        For Each oCouche As VcLayer In _oCouches.Liste
            If oCouche.Visible Then dblDemi = Math.Max(dblDemi, (Math.Abs(oCouche.VerticalOffset) + oCouche.Height / 2.0) * PIXELS_PAR_CENTIEME_MM + 2)
        Next
        Return CInt(Math.Ceiling(dblDemi * 2 * _shtZoom / 100))
    End Function

    Friend Function Zone_Diagramme() As Rectangle
        Dim intGauche As Integer = Largeur_Table()
        Dim intHaut As Integer = Hauteur_Echelle()
        Return New Rectangle(intGauche, intHaut, _
                             If(_intLargeurImpression > 0, _intLargeurImpression, Math.Max(1, ClientSize.Width - intGauche - SystemInformation.VerticalScrollBarWidth)), _
                             Math.Max(1, ClientSize.Height - intHaut - SystemInformation.HorizontalScrollBarHeight))
    End Function

    Friend Function Zone_Table() As Rectangle
        Dim oDiagramme As Rectangle = Zone_Diagramme()
        Return New Rectangle(0, oDiagramme.Top, Largeur_Table(), oDiagramme.Height)
    End Function

    Friend Function Zone_Echelle() As Rectangle
        Dim oDiagramme As Rectangle = Zone_Diagramme()
        Return New Rectangle(oDiagramme.Left, 0, oDiagramme.Width, Hauteur_Echelle())
    End Function

#End Region

#Region "Temps et abscisses"

    Friend Function Pixels_Par_Minute() As Double
        Dim oEchelle As VcTimeScale = _oEchelles.Active
        If oEchelle Is Nothing Then Return 1
        Return oEchelle.Section(0).UnitWidth * PIXELS_PAR_CENTIEME_MM * _shtZoom / 100.0 / oEchelle.MinutesLargeur
    End Function

    ''' <summary>
    ''' Calendrier qui replie l'échelle (BaseCalendar), ou Nothing si le temps non travaillé est
    ''' montré.
    ''' </summary>
    Friend Function Calendrier_Repli() As VcCalendar
        Dim oEchelle As VcTimeScale = _oEchelles.Active
        If oEchelle Is Nothing OrElse Not oEchelle.Section(0).NonWorkIntervalsCollapsed Then Return Nothing
        Return _oCalendriers.CalendarByName(VcCalendarCollection.NOM_CALENDRIER_BASE)
    End Function

    ''' <summary>
    ''' Abscisse de p_dte depuis le bord gauche de la zone du diagramme.
    ''' </summary>
    Friend Function X_Date(ByVal p_dte As Date) As Double
        Return X_Date(p_dte, _dteVue)
    End Function

    Friend Function X_Date(ByVal p_dte As Date, ByVal p_dteOrigine As Date) As Double
        Dim oCalendrier As VcCalendar = Calendrier_Repli()
        If oCalendrier Is Nothing Then Return (p_dte - p_dteOrigine).TotalMinutes * Pixels_Par_Minute()
        If p_dte >= p_dteOrigine Then Return oCalendrier.MinutesTravaillees(p_dteOrigine, p_dte) * Pixels_Par_Minute()
        Return -oCalendrier.MinutesTravaillees(p_dte, p_dteOrigine) * Pixels_Par_Minute()
    End Function

    ''' <summary>
    ''' Date à p_dblX pixels du bord gauche de la zone du diagramme.
    ''' </summary>
    Friend Function Date_X(ByVal p_dblX As Double) As Date
        Return f_Date_Decalee(_dteVue, p_dblX)
    End Function

    ' Date à p_dblPixels de p_dte sur l'échelle active.
    Private Function f_Date_Decalee(ByVal p_dte As Date, ByVal p_dblPixels As Double) As Date
        Dim dblMinutes As Double = p_dblPixels / Pixels_Par_Minute()
        Dim oCalendrier As VcCalendar = Calendrier_Repli()
        Try
            If oCalendrier Is Nothing Then Return p_dte.AddMinutes(dblMinutes)
            Return oCalendrier.AjouterMinutes(p_dte, dblMinutes)
        Catch ex As ArgumentOutOfRangeException
            Return If(dblMinutes < 0, Date.MinValue, Date.MaxValue)
        End Try
    End Function

    ''' <summary>
    ''' p_dte arrondie au pas des dates posées à la souris (TimeUnitsPerStep minutes).
    ''' </summary>
    Friend Function Arrondir_Au_Pas(ByVal p_dte As Date) As Date
        Dim dblMinutes As Double = p_dte.TimeOfDay.TotalMinutes
        Dim dblPas As Double = _shtUnitesParPas
        Return p_dte.Date.AddMinutes(Math.Round(dblMinutes / dblPas) * dblPas)
    End Function

#End Region

#Region "Disposition"

    ''' <summary>
    ''' Regroupe et dispose les lignes si quelque chose a changé depuis la dernière fois.
    ''' </summary>
    Friend Sub Disposer()
        Regrouper()
        If _blnDispositionValide Then Return
        _blnDispositionValide = True
        f_Disposer_Lignes()
        f_Synchroniser_Defilements()
    End Sub

    ''' <summary>
    ''' Range les noeuds dans leurs groupes si un regroupement est en attente.
    ''' </summary>
    Friend Sub Regrouper()
        If _blnGroupesValides Then Return
        _blnGroupesValides = True
        _blnDispositionValide = False
        f_Regrouper()
    End Sub

    Private Sub f_Disposer_Lignes()
        Lignes.Clear()
        _dicLigneNoeud.Clear()
        Dim intY As Integer = 0
        Dim intHauteurLigne As Integer = Hauteur_Ligne()

        If Groupes.Count = 0 Then
            ' Sans regroupement : un noeud par ligne.
            For Each oNoeud As VcNode In Noeuds.Where(Function(n) Noeud_Dans_Filtre(n))
                intY = f_Ajouter_Ligne(intY, intHauteurLigne, Nothing, False, {oNoeud})
            Next
        End If

        For Each oGroupe As VcGroup In Groupes
            If Not oGroupe.Visible Then Continue For
            Dim lstNoeuds As List(Of VcNode) = f_Noeuds_Filtres(oGroupe)
            If lstNoeuds.Count = 0 AndAlso _oFiltreActif IsNot Nothing Then Continue For

            If oGroupe.SousGroupes.Count = 0 Then
                ' Un seul niveau : le groupe porte ses noeuds.
                intY = f_Disposer_Groupe(intY, intHauteurLigne, oGroupe, lstNoeuds)
                Continue For
            End If

            intY = f_Ajouter_Ligne(intY, Hauteur_Entete(), oGroupe, True, If(oGroupe.Collapsed, lstNoeuds, New List(Of VcNode)))
            If oGroupe.Collapsed Then Continue For
            For Each oSousGroupe As VcGroup In oGroupe.SousGroupes
                If Not oSousGroupe.Visible Then Continue For
                Dim lstSous As List(Of VcNode) = f_Noeuds_Filtres(oSousGroupe)
                If lstSous.Count = 0 AndAlso _oFiltreActif IsNot Nothing Then Continue For
                intY = f_Disposer_Groupe(intY, intHauteurLigne, oSousGroupe, lstSous)
            Next
        Next
        _intHauteurTotale = intY
    End Sub

    Private Function f_Noeuds_Filtres(ByVal p_oGroupe As VcGroup) As List(Of VcNode)
        Dim lst As New List(Of VcNode)(p_oGroupe.NoeudsDuGroupe.Where(Function(n) Noeud_Dans_Filtre(n)))
        For Each oSous As VcGroup In p_oGroupe.SousGroupes
            If oSous.Visible Then lst.AddRange(oSous.NoeudsDuGroupe.Where(Function(n) Noeud_Dans_Filtre(n)))
        Next
        Return lst
    End Function

    ' Lignes d'un groupe de noeuds : une seule s'il est replié ; sinon, optimisé, chaque noeud
    ' prend la première ligne où il ne chevauche rien, ou une ligne par noeud.
    Private Function f_Disposer_Groupe(ByVal p_intY As Integer, ByVal p_intHauteur As Integer, ByVal p_oGroupe As VcGroup, ByVal p_lstNoeuds As List(Of VcNode)) As Integer
        If p_oGroupe.Collapsed OrElse p_lstNoeuds.Count = 0 Then Return f_Ajouter_Ligne(p_intY, p_intHauteur, p_oGroupe, False, p_lstNoeuds)

        Dim oCouche As VcLayer = Couche_Principale()
        Dim lstTries As List(Of VcNode) = p_lstNoeuds.OrderBy(Function(n) Debut_Noeud(n, oCouche)).ToList()
        Dim lstLignes As New List(Of List(Of VcNode))
        Dim lstFins As New List(Of Date)
        For Each oNoeud As VcNode In lstTries
            Dim intLigne As Integer = -1
            If p_oGroupe.NodesOptimized Then intLigne = lstFins.FindIndex(Function(d) d <= Debut_Noeud(oNoeud, oCouche))
            If intLigne < 0 Then
                lstLignes.Add(New List(Of VcNode))
                lstFins.Add(Date.MinValue)
                intLigne = lstLignes.Count - 1
            End If
            lstLignes(intLigne).Add(oNoeud)
            Dim dteFin As Date = Fin_Noeud(oNoeud, oCouche)
            If dteFin > lstFins(intLigne) Then lstFins(intLigne) = dteFin
        Next
        For Each lst As List(Of VcNode) In lstLignes
            p_intY = f_Ajouter_Ligne(p_intY, p_intHauteur, p_oGroupe, False, lst)
        Next
        Lignes(Lignes.Count - lstLignes.Count).EstPremiere = True
        For i As Integer = Lignes.Count - lstLignes.Count + 1 To Lignes.Count - 1
            Lignes(i).EstPremiere = False
        Next
        Return p_intY
    End Function

    Private Function f_Ajouter_Ligne(ByVal p_intY As Integer, ByVal p_intHauteur As Integer, ByVal p_oGroupe As VcGroup, ByVal p_blnEntete As Boolean, _
                                     ByVal p_lstNoeuds As IEnumerable(Of VcNode)) As Integer
        Dim oLigne As New LigneDiagramme With {.Y = p_intY, .Hauteur = p_intHauteur, .Groupe = p_oGroupe, .EstEntete = p_blnEntete, .EstPremiere = True}
        oLigne.NoeudsLigne.AddRange(p_lstNoeuds)
        For Each oNoeud As VcNode In oLigne.NoeudsLigne
            _dicLigneNoeud(oNoeud) = oLigne
        Next
        Lignes.Add(oLigne)
        Return p_intY + p_intHauteur
    End Function

    Friend Function Ligne_Du_Noeud(ByVal p_oNoeud As VcNode) As LigneDiagramme
        Disposer()
        Dim oLigne As LigneDiagramme = Nothing
        _dicLigneNoeud.TryGetValue(p_oNoeud, oLigne)
        Return oLigne
    End Function

    Friend Function Noeud_Visible(ByVal p_oNoeud As VcNode) As Boolean
        Return Ligne_Du_Noeud(p_oNoeud) IsNot Nothing
    End Function

    Friend Function Noeud_Dans_Filtre(ByVal p_oNoeud As VcNode) As Boolean
        Return _oFiltreActif Is Nothing OrElse _oFiltreActif.Retenus.Contains(p_oNoeud)
    End Function

    ''' <summary>
    ''' Couche principale : la première qui va d'un champ de début à un champ de fin (Tache).
    ''' </summary>
    Friend Function Couche_Principale() As VcLayer
        Dim oCouche As VcLayer = _oCouches.Liste.Find(Function(l) l.ChampDebut >= 0 AndAlso l.ChampFin >= 0)
        If oCouche Is Nothing AndAlso _oCouches.Count > 0 Then oCouche = _oCouches.Liste(0)
        Return oCouche
    End Function

    Friend Function Debut_Noeud(ByVal p_oNoeud As VcNode, ByVal p_oCouche As VcLayer) As Date
        Dim dte As Date = Date.MinValue
        If p_oCouche IsNot Nothing Then LireDate(p_oNoeud.DataField(p_oCouche.ChampDebut), dte)
        Return dte
    End Function

    ''' <summary>
    ''' Fin d'une couche : son champ de fin, ou son début plus la durée (minutes), ou son début.
    ''' </summary>
    Friend Function Fin_Noeud(ByVal p_oNoeud As VcNode, ByVal p_oCouche As VcLayer) As Date
        Dim dteDebut As Date = Debut_Noeud(p_oNoeud, p_oCouche)
        If p_oCouche Is Nothing Then Return dteDebut
        Dim dte As Date
        If p_oCouche.ChampFin >= 0 AndAlso LireDate(p_oNoeud.DataField(p_oCouche.ChampFin), dte) Then Return dte
        Dim dblDuree As Double
        If p_oCouche.ChampFin < 0 AndAlso p_oCouche.ChampDuree >= 0 AndAlso LireNombre(p_oNoeud.DataField(p_oCouche.ChampDuree), dblDuree) Then
            Return dteDebut.AddMinutes(Math.Max(0, dblDuree))
        End If
        Return dteDebut
    End Function

    ''' <summary>
    ''' Rectangle de la couche p_oCouche du noeud, en pixels du contrôle (vide s'il n'est pas
    ''' disposé ou sans date). Une couche sans fin est un symbole carré à sa date.
    ''' </summary>
    Friend Function Rectangle_Couche(ByVal p_oNoeud As VcNode, ByVal p_oCouche As VcLayer) As RectangleF
        Dim oLigne As LigneDiagramme = Ligne_Du_Noeud(p_oNoeud)
        Dim dteDebut As Date
        If oLigne Is Nothing OrElse p_oCouche Is Nothing OrElse Not LireDate(p_oNoeud.DataField(p_oCouche.ChampDebut), dteDebut) Then Return RectangleF.Empty
        Dim oDiagramme As Rectangle = Zone_Diagramme()
        ' Pixels d'un centième de millimètre au zoom courant
        Dim dblZoom As Double = _shtZoom / 100.0 * PIXELS_PAR_CENTIEME_MM
        Dim dblHauteur As Double = Math.Max(1, p_oCouche.Height * dblZoom)
        Dim dblMilieu As Double = oDiagramme.Top + oLigne.Y - _intDecalageVertical + oLigne.Hauteur / 2.0 + p_oCouche.VerticalOffset * dblZoom
        Dim dblX1 As Double = oDiagramme.Left + X_Date(dteDebut)
        Dim dblX2 As Double
        If p_oCouche.ChampFin < 0 AndAlso p_oCouche.ChampDuree < 0 Then
            dblX1 -= dblHauteur / 2
            dblX2 = dblX1 + dblHauteur
        Else
            dblX2 = oDiagramme.Left + X_Date(Fin_Noeud(p_oNoeud, p_oCouche))
        End If
        ' Bornes de dessin raisonnables pour les dates très lointaines.
        dblX1 = Math.Max(-100000, Math.Min(100000, dblX1))
        dblX2 = Math.Max(dblX1, Math.Min(100000, dblX2))
        Return New RectangleF(CSng(dblX1), CSng(dblMilieu - dblHauteur / 2), CSng(dblX2 - dblX1), CSng(dblHauteur))
    End Function

    ''' <summary>
    ''' Rectangle de la barre principale du noeud, en pixels du contrôle.
    ''' </summary>
    Friend Function Rectangle_Noeud(ByVal p_oNoeud As VcNode) As Rectangle
        Return Rectangle.Round(Rectangle_Couche(p_oNoeud, Couche_Principale()))
    End Function

#End Region

#Region "Outils"

    ''' <summary>
    ''' Texte d'une valeur de champ ("" pour Nothing ou DBNull).
    ''' </summary>
    Friend Shared Function Texte(ByVal p_oValeur As Object) As String
        If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return ""
        Return Convert.ToString(p_oValeur, CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' Lit une date dans une valeur de champ (date, ou texte dans la culture courante ou
    ''' invariante).
    ''' </summary>
    Friend Shared Function LireDate(ByVal p_oValeur As Object, ByRef p_dte As Date) As Boolean
        If TypeOf p_oValeur Is Date Then
            p_dte = DirectCast(p_oValeur, Date)
            Return True
        End If
        Dim strValeur As String = Texte(p_oValeur).Trim()
        If strValeur = "" Then Return False
        Return Date.TryParse(strValeur, CultureInfo.CurrentCulture, DateTimeStyles.None, p_dte) OrElse _
               Date.TryParse(strValeur, CultureInfo.InvariantCulture, DateTimeStyles.None, p_dte)
    End Function

    ''' <summary>
    ''' Lit un nombre dans une valeur de champ.
    ''' </summary>
    Friend Shared Function LireNombre(ByVal p_oValeur As Object, ByRef p_dbl As Double) As Boolean
        If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) OrElse TypeOf p_oValeur Is Date Then Return False
        If TypeOf p_oValeur Is Boolean Then
            p_dbl = If(CBool(p_oValeur), 1, 0)
            Return True
        End If
        If TypeOf p_oValeur Is IConvertible AndAlso Not TypeOf p_oValeur Is String Then
            p_dbl = Convert.ToDouble(p_oValeur, CultureInfo.InvariantCulture)
            Return True
        End If
        Dim strValeur As String = Texte(p_oValeur).Trim()
        Return Double.TryParse(strValeur, NumberStyles.Any, CultureInfo.CurrentCulture, p_dbl) OrElse _
               Double.TryParse(strValeur, NumberStyles.Any, CultureInfo.InvariantCulture, p_dbl)
    End Function

    ''' <summary>
    ''' Texte fourni par l'application (VcTextEntrySupplying), sinon p_strDefaut.
    ''' </summary>
    Friend Function Texte_Application(ByVal p_eIndex As VcTextEntryIndex, ByVal p_strDefaut As String) As String
        Dim oArgs As New VcTextEntrySupplyingEventArgs(p_eIndex, p_strDefaut)
        RaiseEvent VcTextEntrySupplying(Me, oArgs)
        Return If(String.IsNullOrEmpty(oArgs.Text), p_strDefaut, oArgs.Text)
    End Function

    ''' <summary>
    ''' Erreur interne : annoncée par VcErrorOccuring ; sans refus, elle est montrée.
    ''' </summary>
    Friend Sub Signaler_Erreur(ByVal p_oErreur As Exception)
        Dim oArgs As New VcErrorOccuringEventArgs(p_oErreur.Message)
        RaiseEvent VcErrorOccuring(Me, oArgs)
        If Not oArgs.Refuse Then MessageBox.Show(Me, oArgs.Message, Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#End Region

End Class
