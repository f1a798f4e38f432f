' Stand-in for the configuration objects of the outside Gantt component (NETRONIC.XGantt): the
' stored configuration, layers, date lines, maps, filters, time scales, the left table, the
' print border and the printer settings, written from the program's callers only. The component's
' configuration file can't be had: the objects the code looks up by name are made on first
' lookup, with the defaults of VcGantt.f_Configuration_Charger.

Imports System.ComponentModel
Imports System.Globalization

#Region "Configuration enregistrée"

''' <summary>
''' Configuration enregistrée dans le .resx du formulaire. Le contenu n'est pas lu : le
''' diagramme prend toujours sa configuration par défaut.
''' </summary>
<Serializable(), TypeConverter(GetType(VcConfigurationStorageConverter))> _
Public Class VcConfigurationStorage
End Class

''' <summary>
''' Lit une configuration depuis le texte d'une ressource.
''' </summary>
Public Class VcConfigurationStorageConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then Return New VcConfigurationStorage()
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

End Class

#End Region

#Region "Objet de configuration"

''' <summary>
''' Objet de configuration : tout changement redessine le diagramme.
''' </summary>
Public MustInherit Class VcObjetConfiguration

    Friend Gantt As VcGantt

    Protected Sub f_Changer()
        If Gantt IsNot Nothing Then Gantt.Rafraichir(True)
    End Sub

End Class

#End Region

#Region "Couches"

''' <summary>
''' Champ de texte d'une couche : le champ de données affiché et son alignement.
''' </summary>
Public Class VcFormatField
    Inherits VcObjetConfiguration

    Private _intChampTexte As Integer = -1
    Private _intAlignement As Integer
    Private _oCouleurFond As Color = Color.Empty

    Public Property TextDataFieldIndex() As Integer
        Get
            Return _intChampTexte
        End Get
        Set(ByVal value As Integer)
            _intChampTexte = value
            f_Changer()
        End Set
    End Property

    Public Property Alignment() As Integer
        Get
            Return _intAlignement
        End Get
        Set(ByVal value As Integer)
            _intAlignement = value
            f_Changer()
        End Set
    End Property

    Public Property BackgroundColor() As Color
        Get
            Return _oCouleurFond
        End Get
        Set(ByVal value As Color)
            _oCouleurFond = value
            f_Changer()
        End Set
    End Property

    Friend Function Copie() As VcFormatField
        Dim o As New VcFormatField
        o.Gantt = Gantt
        o._intChampTexte = _intChampTexte
        o._intAlignement = _intAlignement
        o._oCouleurFond = _oCouleurFond
        Return o
    End Function

End Class

''' <summary>
''' Mise en forme d'une couche : ses champs de texte, une ligne chacun.
''' </summary>
Public Class VcLayerFormat
    Inherits VcObjetConfiguration

    Friend ReadOnly Champs As New List(Of VcFormatField)

    Public ReadOnly Property FormatFieldCount() As Integer
        Get
            Return Champs.Count
        End Get
    End Property

    Public Function FormatField(ByVal p_intIndex As Integer) As VcFormatField
        Return Champs(p_intIndex)
    End Function

    Public Sub RemoveFormatField(ByVal p_intIndex As Integer)
        Champs.RemoveAt(p_intIndex)
        f_Changer()
    End Sub

    ''' <summary>
    ''' Ajoute une copie du champ p_intIndex, sur la ligne suivante.
    ''' </summary>
    Public Sub CopyFormatField(ByVal p_ePosition As VcFormatFieldPosition, ByVal p_intIndex As Integer)
        Champs.Add(Champs(p_intIndex).Copie())
        f_Changer()
    End Sub

    Friend Function Copie() As VcLayerFormat
        Dim o As New VcLayerFormat
        o.Gantt = Gantt
        For Each oChamp As VcFormatField In Champs
            o.Champs.Add(oChamp.Copie())
        Next
        Return o
    End Function

End Class

''' <summary>
''' Couche : une barre dessinée pour chaque noeud, d'un champ date de début à un champ date de
''' fin (ou début plus une durée en minutes), à VerticalOffset du milieu de la ligne ; hauteur et
''' décalage en centièmes de millimètre, comme les largeurs des échelles.
''' </summary>
Public Class VcLayer
    Inherits VcObjetConfiguration

    Private _strNom As String
    Private _intHauteur As Integer = 320
    Private _dblDecalage As Double
    Private _blnVisible As Boolean = True
    Private _ePattern As VcFillPattern = VcFillPattern.vcPatternSolid
    Private _eShape As VcLayerShape = VcLayerShape.vcLayerShapeRectangle
    Private _eSizeable As VcLayerSizeability = VcLayerSizeability.vcLayerSizeabilityNONE
    Private _oFormat As New VcLayerFormat

    Friend ChampDebut As Integer = -1
    Friend ChampFin As Integer = -1
    Friend ChampDuree As Integer = -1
    Friend ChampCouleur As Integer = -1
    Friend ChampMotif As Integer = -1
    Friend NomMapCouleur As String = ""
    Friend NomMapMotif As String = ""
    Friend NomFiltre As String = ""
    Friend CouleurParDefaut As Color = Color.SteelBlue
    ''' <summary>Champ qui doit valoir 1 pour que la couche soit dessinée (-1 : toujours).</summary>
    Friend ChampCondition As Integer = -1
    ''' <summary>Champ d'un pourcentage qui réduit la barre (jauge d'avancement, -1 : aucun).</summary>
    Friend ChampPourcentage As Integer = -1

    Friend Sub New(ByVal p_strNom As String)
        _strNom = p_strNom
    End Sub

#Region "Propriétés"

    Public ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

    Public Property Height() As Integer
        Get
            Return _intHauteur
        End Get
        Set(ByVal value As Integer)
            _intHauteur = value
            f_Changer()
        End Set
    End Property

    Public Property VerticalOffset() As Double
        Get
            Return _dblDecalage
        End Get
        Set(ByVal value As Double)
            _dblDecalage = value
            f_Changer()
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return _blnVisible
        End Get
        Set(ByVal value As Boolean)
            _blnVisible = value
            f_Changer()
        End Set
    End Property

    Public Property Pattern() As VcFillPattern
        Get
            Return _ePattern
        End Get
        Set(ByVal value As VcFillPattern)
            _ePattern = value
            f_Changer()
        End Set
    End Property

    Public Property Shape() As VcLayerShape
        Get
            Return _eShape
        End Get
        Set(ByVal value As VcLayerShape)
            _eShape = value
            f_Changer()
        End Set
    End Property

    ''' <summary>
    ''' Horizontal : les bords de la barre se tirent à la souris.
    ''' </summary>
    Public Property Sizeable() As VcLayerSizeability
        Get
            Return _eSizeable
        End Get
        Set(ByVal value As VcLayerSizeability)
            _eSizeable = value
        End Set
    End Property

    Public ReadOnly Property Format() As VcLayerFormat
        Get
            Return _oFormat
        End Get
    End Property

    Public Property StartDataFieldIndex() As Integer
        Get
            Return ChampDebut
        End Get
        Set(ByVal value As Integer)
            ChampDebut = value
            f_Changer()
        End Set
    End Property

    Public Property DurationDataFieldIndex() As Integer
        Get
            Return ChampDuree
        End Get
        Set(ByVal value As Integer)
            ChampDuree = value
            ' Une durée donnée remplace le champ de fin.
            ChampFin = -1
            f_Changer()
        End Set
    End Property

    Public Property BackgroundColorDataFieldIndex() As Integer
        Get
            Return ChampCouleur
        End Get
        Set(ByVal value As Integer)
            ChampCouleur = value
            f_Changer()
        End Set
    End Property

    Public Property BackgroundColorMapName() As String
        Get
            Return NomMapCouleur
        End Get
        Set(ByVal value As String)
            NomMapCouleur = If(value, "")
            f_Changer()
        End Set
    End Property

    Public Property PatternDataFieldIndex() As Integer
        Get
            Return ChampMotif
        End Get
        Set(ByVal value As Integer)
            ChampMotif = value
            f_Changer()
        End Set
    End Property

    ''' <summary>
    ''' Filtre des noeuds qui portent la couche ; un nom inconnu de FilterCollection les laisse tous.
    ''' </summary>
    Public Property FilterName() As String
        Get
            Return NomFiltre
        End Get
        Set(ByVal value As String)
            NomFiltre = If(value, "")
            f_Changer()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Place la couche juste après la couche p_strNom (dessinée au-dessus d'elle).
    ''' </summary>
    Public Sub PutInOrderAfter(ByVal p_strNom As String)
        If Gantt Is Nothing Then Return
        Dim lst As List(Of VcLayer) = Gantt.LayerCollection.Liste
        Dim oApres As VcLayer = lst.Find(Function(l) l.Name = p_strNom)
        If oApres Is Nothing OrElse oApres Is Me Then Return
        lst.Remove(Me)
        lst.Insert(lst.IndexOf(oApres) + 1, Me)
        f_Changer()
    End Sub

    Friend Function Copie(ByVal p_strNom As String) As VcLayer
        Dim o As VcLayer = DirectCast(MemberwiseClone(), VcLayer)
        o._strNom = p_strNom
        o._oFormat = _oFormat.Copie()
        Return o
    End Function

End Class

Public Class VcLayerCollection
    Inherits VcObjetConfiguration

    Friend ReadOnly Liste As New List(Of VcLayer)

    Public ReadOnly Property Count() As Integer
        Get
            Return Liste.Count
        End Get
    End Property

    ''' <summary>
    ''' Une couche absente de la configuration est créée à la première demande.
    ''' </summary>
    Public Function LayerByName(ByVal p_strNom As String) As VcLayer
        Dim oCouche As VcLayer = Liste.Find(Function(l) l.Name = p_strNom)
        If oCouche Is Nothing Then oCouche = Ajouter(New VcLayer(p_strNom))
        Return oCouche
    End Function

    Public Function LayerByIndex(ByVal p_intIndex As Integer) As VcLayer
        Return Liste(p_intIndex)
    End Function

    ''' <summary>
    ''' Copie la couche p_strSource sous le nom p_strNom (remplace une couche de ce nom).
    ''' </summary>
    Public Function Copy(ByVal p_strSource As String, ByVal p_strNom As String) As VcLayer
        Liste.RemoveAll(Function(l) l.Name = p_strNom)
        Return Ajouter(LayerByName(p_strSource).Copie(p_strNom))
    End Function

    Public Sub Remove(ByVal p_strNom As String)
        Liste.RemoveAll(Function(l) l.Name = p_strNom)
        f_Changer()
    End Sub

    Friend Function Ajouter(ByVal p_oCouche As VcLayer) As VcLayer
        p_oCouche.Gantt = Gantt
        p_oCouche.Format.Gantt = Gantt
        For Each oChamp As VcFormatField In p_oCouche.Format.Champs
            oChamp.Gantt = Gantt
        Next
        Liste.Add(p_oCouche)
        f_Changer()
        Return p_oCouche
    End Function

End Class

#End Region

#Region "Lignes de dates"

''' <summary>
''' Ligne verticale à une date ; une ligne déplaçable se tire à la souris.
''' </summary>
Public Class VcDateLine
    Inherits VcObjetConfiguration

    Private ReadOnly _strNom As String
    Private _dteDate As Date = Date.Today
    Private _blnVisible As Boolean
    Private _strTexte As String = ""
    Private _blnDeplacable As Boolean
    Friend Couleur As Color = Color.Green

    Friend Sub New(ByVal p_strNom As String)
        _strNom = p_strNom
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

    Public Property [Date]() As Date
        Get
            Return _dteDate
        End Get
        Set(ByVal value As Date)
            _dteDate = value
            f_Changer()
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return _blnVisible
        End Get
        Set(ByVal value As Boolean)
            _blnVisible = value
            f_Changer()
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _strTexte
        End Get
        Set(ByVal value As String)
            _strTexte = If(value, "")
            f_Changer()
        End Set
    End Property

    Public Property Movable() As Boolean
        Get
            Return _blnDeplacable
        End Get
        Set(ByVal value As Boolean)
            _blnDeplacable = value
        End Set
    End Property

End Class

Public Class VcDateLineCollection
    Inherits VcObjetConfiguration

    Friend ReadOnly Liste As New List(Of VcDateLine)

    ''' <summary>
    ''' Une ligne absente de la configuration est créée à la première demande, cachée.
    ''' </summary>
    Public Function DateLineByName(ByVal p_strNom As String) As VcDateLine
        Dim oLigne As VcDateLine = Liste.Find(Function(l) l.Name = p_strNom)
        If oLigne Is Nothing Then
            oLigne = New VcDateLine(p_strNom)
            oLigne.Gantt = Gantt
            Liste.Add(oLigne)
        End If
        Return oLigne
    End Function

End Class

#End Region

#Region "Tables de correspondance"

''' <summary>
''' Entrée d'une table de correspondance : la valeur d'un champ et sa couleur ou son motif.
''' </summary>
Public Class VcMapEntry
    Inherits VcObjetConfiguration

    Private _strValeur As String = ""
    Private _strLegende As String = ""
    Private _oCouleur As Color = Color.Empty
    Private _ePattern As VcFillPattern = VcFillPattern.vcPatternSolid

    Public Property DataFieldValue() As String
        Get
            Return _strValeur
        End Get
        Set(ByVal value As String)
            _strValeur = If(value, "")
            f_Changer()
        End Set
    End Property

    Public Property LegendText() As String
        Get
            Return _strLegende
        End Get
        Set(ByVal value As String)
            _strLegende = If(value, "")
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _oCouleur
        End Get
        Set(ByVal value As Color)
            _oCouleur = value
            f_Changer()
        End Set
    End Property

    Public Property Pattern() As VcFillPattern
        Get
            Return _ePattern
        End Get
        Set(ByVal value As VcFillPattern)
            _ePattern = value
            f_Changer()
        End Set
    End Property

End Class

''' <summary>
''' Table de correspondance valeur de champ - couleur ou motif. La dernière entrée d'une valeur
''' l'emporte.
''' </summary>
Public Class VcMap
    Inherits VcObjetConfiguration

    Private ReadOnly _strNom As String
    Friend ReadOnly Entrees As New List(Of VcMapEntry)

    Friend Sub New(ByVal p_strNom As String)
        _strNom = p_strNom
    End Sub

    Friend ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

    Public Function CreateEntry() As VcMapEntry
        Dim oEntree As New VcMapEntry
        oEntree.Gantt = Gantt
        Entrees.Add(oEntree)
        Return oEntree
    End Function

    Friend Function Entree(ByVal p_strValeur As String) As VcMapEntry
        Return Entrees.FindLast(Function(e) e.DataFieldValue = p_strValeur)
    End Function

End Class

Public Class VcMapCollection
    Inherits VcObjetConfiguration

    Friend ReadOnly Liste As New List(Of VcMap)

    ''' <summary>
    ''' Une table absente de la configuration est créée à la première demande.
    ''' </summary>
    Public Function MapByName(ByVal p_strNom As String) As VcMap
        Dim oMap As VcMap = Liste.Find(Function(m) m.Name = p_strNom)
        If oMap Is Nothing Then
            oMap = New VcMap(p_strNom)
            oMap.Gantt = Gantt
            Liste.Add(oMap)
        End If
        Return oMap
    End Function

    ''' <summary>
    ''' Nombre de tables du type p_intType (0 : toutes ; 1 : de couleurs ; 2 : de motifs).
    ''' </summary>
    Public Function SelectMaps(ByVal p_intType As Integer) As Integer
        Select Case p_intType
            Case 1
                Return Liste.Where(Function(m) m.Entrees.Any(Function(e) Not e.Color.IsEmpty)).Count()
            Case 2
                Return Liste.Where(Function(m) m.Entrees.Any(Function(e) e.Color.IsEmpty)).Count()
            Case Else
                Return Liste.Count
        End Select
    End Function

End Class

#End Region

#Region "Filtres"

''' <summary>
''' Filtre de noeuds. Le filtre des noeuds marqués retient ceux qui le sont au moment où il
''' devient le filtre actif.
''' </summary>
Public Class VcFilter

    Private ReadOnly _strNom As String
    Friend ReadOnly Retenus As New HashSet(Of VcNode)

    Friend Sub New(ByVal p_strNom As String)
        _strNom = p_strNom
    End Sub

    Friend ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

End Class

Public Class VcFilterCollection

    Private ReadOnly _oFiltreMarques As New VcFilter("MarkedNodesFilter")

    Public ReadOnly Property MarkedNodesFilter() As VcFilter
        Get
            Return _oFiltreMarques
        End Get
    End Property

    Friend Function FilterByName(ByVal p_strNom As String) As VcFilter
        If p_strNom = _oFiltreMarques.Name Then Return _oFiltreMarques
        Return Nothing
    End Function

End Class

#End Region

#Region "Échelles de temps"

Public Class VcDateLineGrid
    Inherits VcObjetConfiguration

    Private _blnVisible As Boolean = True

    Public Property Visible() As Boolean
        Get
            Return _blnVisible
        End Get
        Set(ByVal value As Boolean)
            _blnVisible = value
            f_Changer()
        End Set
    End Property

End Class

''' <summary>
''' Grille calendaire : la façon de peindre le temps non travaillé.
''' </summary>
Public Class VcCalendarGrid
    Inherits VcObjetConfiguration

    Private _ePattern As VcFillPattern = VcFillPattern.vcPatternSolid
    Private _oCouleurMotif As Color = Color.FromArgb(230, Color.LightGray)
    Private _oCouleurFond As Color = Color.WhiteSmoke

    Public Property Pattern() As VcFillPattern
        Get
            Return _ePattern
        End Get
        Set(ByVal value As VcFillPattern)
            _ePattern = value
            f_Changer()
        End Set
    End Property

    Public Property PatternColor() As Color
        Get
            Return _oCouleurMotif
        End Get
        Set(ByVal value As Color)
            _oCouleurMotif = value
            f_Changer()
        End Set
    End Property

    Public Property BackgroundColor() As Color
        Get
            Return _oCouleurFond
        End Get
        Set(ByVal value As Color)
            _oCouleurFond = value
            f_Changer()
        End Set
    End Property

End Class

''' <summary>
''' Section d'une échelle : largeur en pixels de l'unité de base, temps non travaillé replié ou
''' non, grilles.
''' </summary>
Public Class VcTimeScaleSection
    Inherits VcObjetConfiguration

    Private _intLargeurUnite As Integer = 20
    Private _blnReplie As Boolean
    Private ReadOnly _lstGrillesDates As New List(Of VcDateLineGrid)
    Private ReadOnly _lstGrillesCalendrier As New List(Of VcCalendarGrid)

    Public Property UnitWidth() As Integer
        Get
            Return _intLargeurUnite
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then _intLargeurUnite = value
            f_Changer()
        End Set
    End Property

    Public Property NonWorkIntervalsCollapsed() As Boolean
        Get
            Return _blnReplie
        End Get
        Set(ByVal value As Boolean)
            _blnReplie = value
            f_Changer()
        End Set
    End Property

    Public Function DateLineGrid(ByVal p_intIndex As Integer) As VcDateLineGrid
        While _lstGrillesDates.Count <= p_intIndex
            Dim o As New VcDateLineGrid
            o.Gantt = Gantt
            _lstGrillesDates.Add(o)
        End While
        Return _lstGrillesDates(p_intIndex)
    End Function

    Public Function CalendarGrid(ByVal p_intIndex As Integer) As VcCalendarGrid
        While _lstGrillesCalendrier.Count <= p_intIndex
            Dim o As New VcCalendarGrid
            o.Gantt = Gantt
            _lstGrillesCalendrier.Add(o)
        End While
        Return _lstGrillesCalendrier(p_intIndex)
    End Function

End Class

''' <summary>
''' Échelle de temps : son unité de base (minutes), l'unité de ses libellés, et la durée
''' (minutes) dont la largeur d'unité (UnitWidth, en centièmes de millimètre) est la largeur.
''' </summary>
Public Class VcTimeScale
    Inherits VcObjetConfiguration

    Private ReadOnly _strNom As String
    Private ReadOnly _lstSections As New List(Of VcTimeScaleSection)
    Friend MinutesUnite As Integer
    Friend MinutesLibelle As Integer
    Friend MinutesLargeur As Integer

    Friend Sub New(ByVal p_strNom As String, ByVal p_intMinutesUnite As Integer, ByVal p_intMinutesLibelle As Integer, ByVal p_intMinutesLargeur As Integer, ByVal p_intLargeurUnite As Integer)
        _strNom = p_strNom
        MinutesUnite = p_intMinutesUnite
        MinutesLibelle = p_intMinutesLibelle
        MinutesLargeur = p_intMinutesLargeur
        Section(0).UnitWidth = p_intLargeurUnite
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

    Public Function Section(ByVal p_intIndex As Integer) As VcTimeScaleSection
        While _lstSections.Count <= p_intIndex
            Dim o As New VcTimeScaleSection
            o.Gantt = Gantt
            _lstSections.Add(o)
        End While
        Return _lstSections(p_intIndex)
    End Function

    Friend Sub Attacher(ByVal p_oGantt As VcGantt)
        Gantt = p_oGantt
        For Each o As VcTimeScaleSection In _lstSections
            o.Gantt = p_oGantt
        Next
    End Sub

End Class

Public Class VcTimeScaleCollection
    Inherits VcObjetConfiguration
    Implements IEnumerable

    Friend ReadOnly Liste As New List(Of VcTimeScale)
    Private _oActive As VcTimeScale
    Private _intParcours As Integer

    Public ReadOnly Property Count() As Integer
        Get
            Return Liste.Count
        End Get
    End Property

    Public Property Active() As VcTimeScale
        Get
            If _oActive Is Nothing AndAlso Liste.Count > 0 Then _oActive = Liste(0)
            Return _oActive
        End Get
        Set(ByVal value As VcTimeScale)
            If value Is Nothing Then Return
            Dim dteGauche As Date
            Dim dteDroite As Date
            If Gantt IsNot Nothing Then Gantt.GetCurrentViewDates(dteGauche, dteDroite)
            _oActive = value
            ' La vue garde sa date de gauche.
            If Gantt IsNot Nothing Then Gantt.ScrollToDate(dteGauche, VcHorizontalAlignment.vcLeftAligned, 0)
            f_Changer()
        End Set
    End Property

    Public Function TimeScaleByIndex(ByVal p_intIndex As Short) As VcTimeScale
        Return Liste(p_intIndex)
    End Function

    ''' <summary>
    ''' Une échelle absente de la configuration est créée à la première demande (unité : l'heure).
    ''' </summary>
    Public Function TimeScaleByName(ByVal p_strNom As String) As VcTimeScale
        Dim oEchelle As VcTimeScale = Liste.Find(Function(t) t.Name = p_strNom)
        If oEchelle Is Nothing Then oEchelle = Ajouter(New VcTimeScale(p_strNom, 60, 1440, 60, 660))
        Return oEchelle
    End Function

    Public ReadOnly Property FirstTimeScale() As VcTimeScale
        Get
            _intParcours = 0
            Return If(Liste.Count > 0, Liste(0), Nothing)
        End Get
    End Property

    Public ReadOnly Property NextTimeScale() As VcTimeScale
        Get
            _intParcours += 1
            Return If(_intParcours < Liste.Count, Liste(_intParcours), Nothing)
        End Get
    End Property

    Friend Function Ajouter(ByVal p_oEchelle As VcTimeScale) As VcTimeScale
        p_oEchelle.Attacher(Gantt)
        Liste.Add(p_oEchelle)
        Return p_oEchelle
    End Function

    Friend Sub Vider()
        Liste.Clear()
        _oActive = Nothing
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Liste.ToList().GetEnumerator()
    End Function

End Class

''' <summary>
''' Grilles calendaires du diagramme.
''' </summary>
Public Class VcCalendarGridCollection
    Inherits VcObjetConfiguration

    ''' <summary>
    ''' Recalcule le temps non travaillé peint, depuis les calendriers actuels.
    ''' </summary>
    Public Sub Update()
        For Each oCalendrier As VcCalendar In Gantt.CalendarCollection.Liste
            oCalendrier.Update()
        Next
        Gantt.Rafraichir(True)
    End Sub

End Class

#End Region

#Region "Table de gauche"

''' <summary>
''' Format d'une ligne de la table de gauche.
''' </summary>
Public Class VcTableFormat
    Inherits VcObjetConfiguration

    Private ReadOnly _strNom As String
    Friend ReadOnly Champs As New List(Of VcFormatField)

    Friend Sub New(ByVal p_strNom As String)
        _strNom = p_strNom
    End Sub

    Friend ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

    Public Function FormatField(ByVal p_intIndex As Integer) As VcFormatField
        While Champs.Count <= p_intIndex
            Dim o As New VcFormatField
            o.Gantt = Gantt
            Champs.Add(o)
        End While
        Return Champs(p_intIndex)
    End Function

End Class

Public Class VcTableFormatCollection
    Inherits VcObjetConfiguration

    Friend ReadOnly Liste As New List(Of VcTableFormat)

    ''' <summary>
    ''' Un format absent de la configuration est créé à la première demande.
    ''' </summary>
    Public Function FormatByName(ByVal p_strNom As String) As VcTableFormat
        Dim oFormat As VcTableFormat = Liste.Find(Function(f) f.Name = p_strNom)
        If oFormat Is Nothing Then
            oFormat = New VcTableFormat(p_strNom)
            oFormat.Gantt = Gantt
            Liste.Add(oFormat)
        End If
        Return oFormat
    End Function

End Class

''' <summary>
''' Table de gauche : le libellé des groupes.
''' </summary>
Public Class VcTable
    Inherits VcObjetConfiguration

    Private ReadOnly _oFormats As New VcTableFormatCollection

    Public ReadOnly Property TableFormatCollection() As VcTableFormatCollection
        Get
            _oFormats.Gantt = Gantt
            Return _oFormats
        End Get
    End Property

End Class

#End Region

#Region "Impression"

''' <summary>
''' Cartouche imprimé sous le diagramme : une ou deux lignes de texte.
''' </summary>
Public Class VcBorderBox

    Private _eType As VcBorderBoxType = VcBorderBoxType.vcOneRow
    Private ReadOnly _tabTextes() As String = {"", "", ""}
    Private ReadOnly _tabPolices() As Font = {SystemFonts.DefaultFont, SystemFonts.DefaultFont, SystemFonts.DefaultFont}

    Public Property Type() As VcBorderBoxType
        Get
            Return _eType
        End Get
        Set(ByVal value As VcBorderBoxType)
            _eType = value
        End Set
    End Property

    Public Property Text(ByVal p_intLigne As Integer) As String
        Get
            Return _tabTextes(p_intLigne)
        End Get
        Set(ByVal value As String)
            _tabTextes(p_intLigne) = If(value, "")
        End Set
    End Property

    Public Property TextFont(ByVal p_intLigne As Integer) As Font
        Get
            Return _tabPolices(p_intLigne)
        End Get
        Set(ByVal value As Font)
            If value IsNot Nothing Then _tabPolices(p_intLigne) = value
        End Set
    End Property

End Class

Public Class VcBorderArea

    Private ReadOnly _dicBoites As New Dictionary(Of VcBorderBoxPosition, VcBorderBox)

    Public Function BorderBox(ByVal p_ePosition As VcBorderBoxPosition) As VcBorderBox
        Dim oBoite As VcBorderBox = Nothing
        If Not _dicBoites.TryGetValue(p_ePosition, oBoite) Then
            oBoite = New VcBorderBox
            _dicBoites.Add(p_ePosition, oBoite)
        End If
        Return oBoite
    End Function

    Friend ReadOnly Property Boites() As IEnumerable(Of VcBorderBox)
        Get
            Return _dicBoites.Values
        End Get
    End Property

End Class

''' <summary>
''' Réglages d'impression : ceux du document imprimé par le cadre.
''' </summary>
Public Class VcPrinter

    Friend ReadOnly Document As New Printing.PrintDocument

    Public Property Orientation() As VcOrientation
        Get
            Return If(Document.DefaultPageSettings.Landscape, VcOrientation.vcOrientLandscape, VcOrientation.vcOrientPortrait)
        End Get
        Set(ByVal value As VcOrientation)
            Document.DefaultPageSettings.Landscape = (value = VcOrientation.vcOrientLandscape)
        End Set
    End Property

    Public Property DocumentName() As String
        Get
            Return Document.DocumentName
        End Get
        Set(ByVal value As String)
            Document.DocumentName = value
        End Set
    End Property

End Class

#End Region
