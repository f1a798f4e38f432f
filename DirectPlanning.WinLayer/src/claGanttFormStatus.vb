Imports DirectPlanning.AppLayer

''' <summary>
''' État d'affichage d'une fenêtre Gantt : mode d'affichage actif, échelle de temps (numéro,
''' largeur des unités de chaque échelle, échelle condensée), période du planning, mode du
''' pointeur et options d'affichage (alertes, liens directs, vue globale, filtre, mise en
''' évidence). Dit aussi si une tâche est montrée par le mode d'affichage actif.
''' </summary>
Public Class claGanttFormStatus
    Implements IDisposable

#Region "Déclarations"
    Private _oPlanning As ClaAppPlanning
    Private _oAffichageActif As claGanttAffichage
    Private _intNumEchelleTemps As Integer = 1
    Private _blnEchelleCondensee As Boolean = False
    Private _tabTailleEchelles() As Integer = {22, 660, 5280, 2640, 1320}
    Private _dteDebutPlanning As Date
    Private _dteFinPlanning As Date
    Private _eModeInteraction As NETRONIC.XGantt.VcInteractionMode = NETRONIC.XGantt.VcInteractionMode.vcInteractionModeSelection
    Private _blnAffichageAlerte As Boolean = True
    Private _blnAffichageLiensDirects As Boolean = False
    Private _blnAffichageVueGlobale As Boolean = False
    Private _blnFiltrer As Boolean = False
    Private _blnMiseEvidence As Boolean = False

    ' Mode d'affichage standard
    Private Const cst_ID_MODE_DEFAUT As Integer = 1
    ' Nombre d'échelles de temps
    Private Const cst_NB_ECHELLES As Integer = 5
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' État initial : le mode d'affichage standard, le planning de sa date de début à sa date de
    ''' fin d'ordonnancement.
    ''' </summary>
    Public Sub New(ByVal p_oPlanning As ClaAppPlanning)
        _oPlanning = p_oPlanning
        _dteDebutPlanning = Today.AddMonths(-1)
        _dteFinPlanning = Today.AddYears(1)
        Changer_Affichage(cst_ID_MODE_DEFAUT)
    End Sub
#End Region

#Region "Propriétés"
    Public Property AffichageActif() As claGanttAffichage
        Get
            Return _oAffichageActif
        End Get
        Set(ByVal value As claGanttAffichage)
            _oAffichageActif = value
            f_Appliquer_Mode()
        End Set
    End Property

    ''' <summary>Numéro de l'échelle de temps affichée (1 à 5).</summary>
    Public Property Num_Echelle_Temps() As Integer
        Get
            Return _intNumEchelleTemps
        End Get
        Set(ByVal value As Integer)
            _intNumEchelleTemps = Math.Max(1, Math.Min(cst_NB_ECHELLES, value))
        End Set
    End Property

    Public Property Echelle_Condensee() As Boolean
        Get
            Return _blnEchelleCondensee
        End Get
        Set(ByVal value As Boolean)
            _blnEchelleCondensee = value
        End Set
    End Property

    ''' <summary>Largeur d'une unité de temps de chaque échelle (index 0 : échelle 1).</summary>
    Public ReadOnly Property Echelle_TabTaille() As Integer()
        Get
            Return _tabTailleEchelles
        End Get
    End Property

    Public Property DateDebutPlanning() As Date
        Get
            Return _dteDebutPlanning
        End Get
        Set(ByVal value As Date)
            _dteDebutPlanning = value
        End Set
    End Property

    Public Property DateFinPlanning() As Date
        Get
            Return _dteFinPlanning
        End Get
        Set(ByVal value As Date)
            _dteFinPlanning = value
        End Set
    End Property

    ''' <summary>Mode du pointeur : sélection, création de tâches ou de liens.</summary>
    Public Property Mode_Interaction() As NETRONIC.XGantt.VcInteractionMode
        Get
            Return _eModeInteraction
        End Get
        Set(ByVal value As NETRONIC.XGantt.VcInteractionMode)
            _eModeInteraction = value
        End Set
    End Property

    Public Property AffichageAlerte() As Boolean
        Get
            Return _blnAffichageAlerte
        End Get
        Set(ByVal value As Boolean)
            _blnAffichageAlerte = value
        End Set
    End Property

    Public Property AffichageLiensDirects() As Boolean
        Get
            Return _blnAffichageLiensDirects
        End Get
        Set(ByVal value As Boolean)
            _blnAffichageLiensDirects = value
        End Set
    End Property

    Public Property AffichageVueGlobale() As Boolean
        Get
            Return _blnAffichageVueGlobale
        End Get
        Set(ByVal value As Boolean)
            _blnAffichageVueGlobale = value
        End Set
    End Property

    ''' <summary>Vrai : seules les tâches mises en évidence sont montrées (sous-diagramme).</summary>
    Public Property Filtrer() As Boolean
        Get
            Return _blnFiltrer
        End Get
        Set(ByVal value As Boolean)
            _blnFiltrer = value
        End Set
    End Property

    Public Property MiseEvidence() As Boolean
        Get
            Return _blnMiseEvidence
        End Get
        Set(ByVal value As Boolean)
            _blnMiseEvidence = value
        End Set
    End Property
#End Region

#Region "Mode d'affichage"
    ''' <summary>
    ''' Applique le mode d'affichage d'identifiant p_intIdAffichage ; vrai s'il remplace un autre
    ''' mode.
    ''' </summary>
    Public Function Changer_Affichage(ByVal p_intIdAffichage As Integer) As Boolean
        Return Changer_Affichage(claStrModeAffichage.BuildKey(p_intIdAffichage))
    End Function

    ''' <summary>
    ''' Applique le mode d'affichage de clé p_strCle ; vrai s'il remplace un autre mode.
    ''' </summary>
    Public Function Changer_Affichage(ByVal p_strCle As String) As Boolean
        Dim l_strAncienneCle As String = If(_oAffichageActif Is Nothing, Nothing, _oAffichageActif.Cle)

        AffichageActif = New claGanttAffichage(_oPlanning, p_strCle)
        Return l_strAncienneCle IsNot Nothing AndAlso l_strAncienneCle <> _oAffichageActif.Cle
    End Function

    ' Échelle, largeurs des unités et options reprises du mode actif
    Private Sub f_Appliquer_Mode()
        If _oAffichageActif Is Nothing OrElse _oAffichageActif.Enregistrement Is Nothing Then Exit Sub
        With _oAffichageActif.Enregistrement
            If .NUM_ECHELLE_TEMPS > 0 Then Num_Echelle_Temps = .NUM_ECHELLE_TEMPS
            _blnEchelleCondensee = .FLAG_ECHELLE_TEMPS_CONDENSEE
            _blnAffichageLiensDirects = .FLAG_AFFICHE_LIENS_DIRECTS_SEULEMENT
            Dim l_tabCoeff() As Double = {.COEFF_ECHELLE_1, .COEFF_ECHELLE_2, .COEFF_ECHELLE_3, .COEFF_ECHELLE_4, .COEFF_ECHELLE_5}
            For l_intIdx As Integer = 0 To cst_NB_ECHELLES - 1
                If l_tabCoeff(l_intIdx) > 0 Then _tabTailleEchelles(l_intIdx) = CInt(l_tabCoeff(l_intIdx))
            Next
        End With
    End Sub

    ''' <summary>
    ''' Vrai si le mode actif utilise la donnée de clé p_strCleDonnee (groupement, projection,
    ''' tris, affichages, libellés et couleurs des tâches).
    ''' </summary>
    Public Function Existe_Donnee_Affichage(ByVal p_strCleDonnee As String) As Boolean
        If _oAffichageActif Is Nothing OrElse _oAffichageActif.Enregistrement Is Nothing Then Return False
        Dim l_oLigne As DataRow = _oAffichageActif.Enregistrement

        For Each l_oColonne As DataColumn In l_oLigne.Table.Columns
            If l_oColonne.DataType IsNot GetType(String) OrElse Not l_oColonne.ColumnName.StartsWith("ZONE_") Then Continue For
            If l_oLigne.IsNull(l_oColonne) Then Continue For
            For Each l_strCle As String In CStr(l_oLigne(l_oColonne)).Split(";"c)
                If l_strCle.Length > 0 AndAlso l_strCle.StartsWith(p_strCleDonnee, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
        Next
        Return False
    End Function
#End Region

#Region "Visibilité des tâches"
    ''' <summary>Vrai si la tâche est montrée par le mode d'affichage actif.</summary>
    Public Function Tache_Est_Visible(ByVal p_rowTache As dsTache.TACHERow) As Boolean
        If _oAffichageActif Is Nothing Then Return p_rowTache IsNot Nothing
        Return Tache_Est_Visible(p_rowTache, _oAffichageActif.GetSectionsVisible, _oAffichageActif.GetRessourcesVisible)
    End Function

    ''' <summary>
    ''' Vrai si la tâche est montrée : ni supprimée, ni « à planifier » quand le mode les exclut,
    ''' dans l'horizon du mode, et sur une des sections ou machines p_tabSections / p_tabRessources
    ''' quand le mode restreint l'affichage (Nothing : pas de restriction).
    ''' </summary>
    Public Function Tache_Est_Visible(ByVal p_rowTache As dsTache.TACHERow, _
                                      ByVal p_tabSections() As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow, _
                                      ByVal p_tabRessources() As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow) As Boolean
        If p_rowTache Is Nothing OrElse p_rowTache.RowState = DataRowState.Deleted OrElse p_rowTache.RowState = DataRowState.Detached Then Return False
        If _oAffichageActif Is Nothing OrElse _oAffichageActif.Enregistrement Is Nothing Then Return True

        If _oAffichageActif.Enregistrement.FLAG_ACTIVE_EXCLUSION_A_PLANIFIER AndAlso p_rowTache.FLAG_TACHE_A_PLANIFIER Then Return False
        If Not p_rowTache.IsDATE_FIN_TACHENull AndAlso p_rowTache.DATE_FIN_TACHE < _oAffichageActif.DateDebutHorizon Then Return False
        If Not p_rowTache.IsDATE_DEBUT_TACHENull AndAlso p_rowTache.DATE_DEBUT_TACHE > _oAffichageActif.DateFinHorizon Then Return False

        Dim l_blnSections As Boolean = p_tabSections IsNot Nothing AndAlso p_tabSections.Length > 0
        Dim l_blnRessources As Boolean = p_tabRessources IsNot Nothing AndAlso p_tabRessources.Length > 0
        If Not l_blnSections AndAlso Not l_blnRessources Then Return True
        If l_blnSections AndAlso Not p_rowTache.IsCOD_GROUPE_RESSOURCENull Then
            For Each l_oSection As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow In p_tabSections
                If l_oSection.COD_GROUPE_OU_RESSOURCE = p_rowTache.COD_GROUPE_RESSOURCE Then Return True
            Next
        End If
        If l_blnRessources Then
            For Each l_oRessource As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow In p_tabRessources
                If l_oRessource.COD_GROUPE_OU_RESSOURCE = p_rowTache.COD_RESSOURCE Then Return True
            Next
        End If
        Return False
    End Function
#End Region

#Region "IDisposable"
    Public Sub Dispose() Implements IDisposable.Dispose
        _oAffichageActif = Nothing
        _oPlanning = Nothing
    End Sub
#End Region

End Class
