Imports DirectPlanning.AppLayer

''' <summary>
''' Mode d'affichage appliqué au Gantt : la ligne MODE_AFFICHAGE de clé Cle (l'identifiant du mode
''' en texte), ses zones de groupement et de projection, l'horizon de ses restrictions
''' temporelles et les sections ou machines auxquelles il restreint l'affichage.
''' </summary>
Public Class claGanttAffichage

#Region "Déclarations"
    Private _oPlanning As ClaAppPlanning
    Private _strCle As String
    Private _rowMode As dsModeAffichage.MODE_AFFICHAGERow
    Private _oZoneGroupement As claZoneDonnee
    Private _oZoneProjection As claZoneDonnee

    ' Mode d'affichage standard, utilisé quand la clé demandée n'existe pas
    Private Const cst_ID_MODE_DEFAUT As Integer = 1
    ' Périodes des restrictions temporelles (TYPE_PERIODE_AVANT / APRES)
    Private Const cst_PERIODE_JOUR As Integer = 1
    Private Const cst_PERIODE_SEMAINE As Integer = 2
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' Mode d'affichage de clé p_strCle ; le mode standard si elle n'existe pas.
    ''' </summary>
    Public Sub New(ByVal p_oPlanning As ClaAppPlanning, ByVal p_strCle As String)
        Dim l_intId As Integer

        _oPlanning = p_oPlanning
        If Not Integer.TryParse(p_strCle, l_intId) Then l_intId = cst_ID_MODE_DEFAUT
        _rowMode = p_oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(l_intId)
        If _rowMode Is Nothing Then
            _rowMode = p_oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(cst_ID_MODE_DEFAUT)
        End If
        If _rowMode Is Nothing Then
            Dim l_tabModes() As DataRow = p_oPlanning.dsModeAffichage.MODE_AFFICHAGE.Select("", "ORDRE", DataViewRowState.CurrentRows)
            If l_tabModes.Length > 0 Then _rowMode = CType(l_tabModes(0), dsModeAffichage.MODE_AFFICHAGERow)
        End If
        If _rowMode Is Nothing Then
            _strCle = p_strCle
        Else
            _strCle = claStrModeAffichage.BuildKey(_rowMode.ID_MODE_AFFICHAGE)
        End If
        _oZoneGroupement = f_Zone(If(_rowMode Is Nothing OrElse _rowMode.IsZONE_GROUPEMENTNull, String.Empty, _rowMode.ZONE_GROUPEMENT))
        _oZoneProjection = f_Zone(If(_rowMode Is Nothing OrElse _rowMode.IsZONE_PROJECTIONNull, String.Empty, _rowMode.ZONE_PROJECTION))
    End Sub

    Private Shared Function f_Zone(ByVal p_strCle As String) As claZoneDonnee
        Return New claZoneDonnee(p_strCle)
    End Function
#End Region

#Region "Propriétés"
    ''' <summary>Clé du mode : son identifiant en texte.</summary>
    Public ReadOnly Property Cle() As String
        Get
            Return _strCle
        End Get
    End Property

    ''' <summary>
    ''' Ligne du mode ; retrouvée par son identifiant quand sa table a été rechargée (Clear puis
    ''' Merge, après un refus de la configuration des entités).
    ''' </summary>
    Public ReadOnly Property Enregistrement() As dsModeAffichage.MODE_AFFICHAGERow
        Get
            If _rowMode IsNot Nothing AndAlso _rowMode.RowState = DataRowState.Detached Then
                _rowMode = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(CInt(_strCle))
            End If
            Return _rowMode
        End Get
    End Property

    ''' <summary>Donnée de groupement des lignes du Gantt.</summary>
    Public ReadOnly Property ZoneGroupement() As claZoneDonnee
        Get
            Return _oZoneGroupement
        End Get
    End Property

    ''' <summary>Donnée de projection (une ligne du Gantt par valeur).</summary>
    Public ReadOnly Property ZoneProjection() As claZoneDonnee
        Get
            Return _oZoneProjection
        End Get
    End Property

    ''' <summary>
    ''' Début de l'horizon affiché : la date de la restriction « avant », ou le début de la
    ''' période qui précède la date du jour ; sans restriction, la plus petite date.
    ''' </summary>
    Public ReadOnly Property DateDebutHorizon() As Date
        Get
            If Enregistrement Is Nothing OrElse Not Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_AVANT Then Return Date.MinValue
            If Not Enregistrement.IsDATE_FILTRE_TEMPOREL_AVANTNull Then Return Enregistrement.DATE_FILTRE_TEMPOREL_AVANT
            Return f_Debut_Periode(Today, Enregistrement.TYPE_PERIODE_AVANT, -Enregistrement.NB_PERIODE_AVANT)
        End Get
    End Property

    ''' <summary>
    ''' Fin de l'horizon affiché : la date de la restriction « après », ou la fin de la période qui
    ''' suit la date du jour ; sans restriction, la plus grande date.
    ''' </summary>
    Public ReadOnly Property DateFinHorizon() As Date
        Get
            If Enregistrement Is Nothing OrElse Not Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_APRES Then Return Date.MaxValue
            If Not Enregistrement.IsDATE_FILTRE_TEMPOREL_APRESNull Then Return Enregistrement.DATE_FILTRE_TEMPOREL_APRES
            Return f_Debut_Periode(Today, Enregistrement.TYPE_PERIODE_APRES, Enregistrement.NB_PERIODE_APRES + 1).AddTicks(-1)
        End Get
    End Property

    ''' <summary>
    ''' Restriction de l'affichage aux ressources : 1 par sections, 2 par machines, 0 aucune.
    ''' </summary>
    Public ReadOnly Property Type_Restriction() As Integer
        Get
            If GetSectionsVisible().Length > 0 Then Return 1
            If GetRessourcesVisible().Length > 0 Then Return 2
            Return 0
        End Get
    End Property
#End Region

#Region "Méthodes"
    ' Début de la période (jour, semaine commençant le lundi, mois) décalée de p_intNombre
    ' périodes depuis p_dteDate
    Private Shared Function f_Debut_Periode(ByVal p_dteDate As Date, ByVal p_intTypePeriode As Integer, ByVal p_intNombre As Integer) As Date
        Select Case p_intTypePeriode
            Case cst_PERIODE_JOUR
                Return p_dteDate.Date.AddDays(p_intNombre)
            Case cst_PERIODE_SEMAINE
                Dim l_dteLundi As Date = p_dteDate.Date.AddDays(-((CInt(p_dteDate.DayOfWeek) + 6) Mod 7))
                Return l_dteLundi.AddDays(7 * p_intNombre)
            Case Else
                Return New Date(p_dteDate.Year, p_dteDate.Month, 1).AddMonths(p_intNombre)
        End Select
    End Function

    ''' <summary>Sections auxquelles le mode restreint l'affichage.</summary>
    Public Function GetSectionsVisible() As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow()
        Return f_Restrictions(ePorteeRessource.Groupe)
    End Function

    ''' <summary>Machines auxquelles le mode restreint l'affichage.</summary>
    Public Function GetRessourcesVisible() As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow()
        Return f_Restrictions(ePorteeRessource.Ressource)
    End Function

    Private Function f_Restrictions(ByVal p_eType As ePorteeRessource) As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow()
        Dim l_lstLignes As New List(Of dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow)

        If Enregistrement IsNot Nothing Then
            For Each l_oLigne As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow In _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.Rows
                If l_oLigne.RowState = DataRowState.Deleted Then Continue For
                If l_oLigne.ID_MODE_AFFICHAGE = Enregistrement.ID_MODE_AFFICHAGE AndAlso l_oLigne.TYPE_GROUPE_OU_RESSOURCE = p_eType Then l_lstLignes.Add(l_oLigne)
            Next
        End If
        Return l_lstLignes.ToArray
    End Function
#End Region

End Class
