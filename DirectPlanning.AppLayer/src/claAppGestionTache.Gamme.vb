Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Tâche d'une gamme (suite de tâches liées) : son identifiant et ses voisines dans la gamme.
    ''' </summary>
    Public Class sNoeud
        Public lngIdentifiant As Long
        Public Entrant As sNoeud
        Public Sortant As sNoeud

        Public Sub New(ByVal p_lngIdentifiant As Long)
            lngIdentifiant = p_lngIdentifiant
        End Sub
    End Class

    ''' <summary>
    ''' Restrictions de l'affichage actif sur les tâches que l'on peut atteindre et les ressources
    ''' que l'on peut affecter : groupes ou ressources retenus (listes vides : toutes), tâches à
    ''' planifier admises ou non, horizon de dates.
    ''' </summary>
    Public Class claRestrictionsTache

        Public ListGroupes As New List(Of String)
        Public ListRessources As New List(Of String)
        Public A_Planifier As Boolean = True
        Public DateMinimum As Date = Date.MinValue
        Public DateMaximum As Date = Date.MaxValue

        Public Function Ressource_Permise(ByVal p_oRessource As dsRessource.RESSOURCERow) As Boolean
            If p_oRessource Is Nothing Then Return False
            If ListRessources.Count > 0 AndAlso Not ListRessources.Contains(p_oRessource.COD_RESSOURCE) Then Return False
            If ListGroupes.Count > 0 AndAlso (p_oRessource.IsCOD_GROUPE_RESSOURCENull OrElse Not ListGroupes.Contains(p_oRessource.COD_GROUPE_RESSOURCE)) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Vrai si la tâche est visible avec ces restrictions (à planifier admise, dans
        ''' l'horizon).
        ''' </summary>
        Public Function Tache_Permise(ByVal p_oTache As dsTache.TACHERow) As Boolean
            If Not A_Planifier AndAlso Not p_oTache.IsFLAG_TACHE_A_PLANIFIERNull AndAlso p_oTache.FLAG_TACHE_A_PLANIFIER Then Return False
            If Not p_oTache.IsDATE_FIN_TACHENull AndAlso DateMinimum <> Date.MinValue AndAlso p_oTache.DATE_FIN_TACHE < DateMinimum Then Return False
            If Not p_oTache.IsDATE_DEBUT_TACHENull AndAlso DateMaximum <> Date.MinValue AndAlso p_oTache.DATE_DEBUT_TACHE > DateMaximum Then Return False
            Return True
        End Function

    End Class

    ' Gamme de la tâche, tâches voisines sur sa ressource et liens de la tâche.
    Partial Public Class claAppGestionTache

#Region "Variables"

        Private _colGamme As List(Of sNoeud)
        Private _colLiensSortants As List(Of claAppGestionLien)
        Private _colLiensEntrants As List(Of claAppGestionLien)

#End Region

#Region "Gamme"

        ''' <summary>
        ''' Gamme de la tâche : la chaîne des tâches liées qui passe par elle, de la première à la
        ''' dernière (à chaque pas, le prédécesseur qui finit le plus tard, le successeur qui
        ''' commence le plus tôt).
        ''' </summary>
        Public ReadOnly Property Gamme() As List(Of sNoeud)
            Get
                If _colGamme Is Nothing Then Determine_Position_Gamme(True)
                Return _colGamme
            End Get
        End Property

        ''' <summary>
        ''' Construit la gamme de la tâche chargée (p_blnRecalculer), ou garde celle qui est
        ''' connue tant que la tâche en fait partie.
        ''' </summary>
        Public Sub Determine_Position_Gamme(ByVal p_blnRecalculer As Boolean)
            If Not EstCharger Then
                _colGamme = New List(Of sNoeud)
                Exit Sub
            End If
            If Not p_blnRecalculer AndAlso _colGamme IsNot Nothing AndAlso _colGamme.Exists(Function(n) n.lngIdentifiant = Identifiant) Then Exit Sub

            Dim l_colVues As New List(Of Integer)
            Dim l_colAvant As New List(Of Integer)
            l_colVues.Add(Identifiant)
            Dim l_intCourant As Integer = Identifiant
            Do
                l_intCourant = f_Voisin_Gamme(l_intCourant, True, l_colVues)
                If l_intCourant < 0 Then Exit Do
                l_colAvant.Insert(0, l_intCourant)
            Loop
            Dim l_colIds As New List(Of Integer)(l_colAvant)
            l_colIds.Add(Identifiant)
            l_intCourant = Identifiant
            Do
                l_intCourant = f_Voisin_Gamme(l_intCourant, False, l_colVues)
                If l_intCourant < 0 Then Exit Do
                l_colIds.Add(l_intCourant)
            Loop

            _colGamme = New List(Of sNoeud)
            For Each l_intId As Integer In l_colIds
                Dim l_oNoeud As New sNoeud(l_intId)
                If _colGamme.Count > 0 Then
                    l_oNoeud.Entrant = _colGamme(_colGamme.Count - 1)
                    _colGamme(_colGamme.Count - 1).Sortant = l_oNoeud
                End If
                _colGamme.Add(l_oNoeud)
            Next
        End Sub

        ''' <summary>
        ''' Prédécesseur (p_blnAvant) ou successeur de la tâche dans la gamme, -1 sans voisin non
        ''' encore vu.
        ''' </summary>
        Private Function f_Voisin_Gamme(ByVal p_intIdTache As Integer, ByVal p_blnAvant As Boolean, ByVal p_colVues As List(Of Integer)) As Integer
            Dim l_intRetenu As Integer = -1
            Dim l_dteRetenue As Date
            Dim l_tabLiens() As dsLien.LIENRow
            If p_blnAvant Then
                l_tabLiens = _oPlanning.dsLien.LIEN.FindByID_TACHE_DESTINATION(p_intIdTache)
            Else
                l_tabLiens = _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCE(p_intIdTache)
            End If
            For Each l_oLien As dsLien.LIENRow In l_tabLiens
                Dim l_intVoisin As Integer = If(p_blnAvant, l_oLien.ID_TACHE_SOURCE, l_oLien.ID_TACHE_DESTINATION)
                If p_colVues.Contains(l_intVoisin) Then Continue For
                Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(l_intVoisin)
                If l_oTache Is Nothing Then Continue For
                Dim l_dte As Date = If(p_blnAvant, If(l_oTache.IsDATE_FIN_TACHENull, Date.MinValue, l_oTache.DATE_FIN_TACHE), _
                                                    If(l_oTache.IsDATE_DEBUT_TACHENull, Date.MaxValue, l_oTache.DATE_DEBUT_TACHE))
                If l_intRetenu < 0 OrElse (p_blnAvant AndAlso l_dte > l_dteRetenue) OrElse (Not p_blnAvant AndAlso l_dte < l_dteRetenue) Then
                    l_intRetenu = l_intVoisin
                    l_dteRetenue = l_dte
                End If
            Next
            If l_intRetenu >= 0 Then p_colVues.Add(l_intRetenu)
            Return l_intRetenu
        End Function

        ''' <summary>
        ''' Rang de la tâche dans sa gamme (-1 si elle n'est pas chargée).
        ''' </summary>
        Public Function Position_Sur_Gamme() As Integer
            If Not EstCharger Then Return -1
            Dim l_intId As Integer = Identifiant
            Return Gamme.FindIndex(Function(n) n.lngIdentifiant = l_intId)
        End Function

        Private Sub f_Vider_Gamme()
            _colGamme = Nothing
            _colLiensSortants = Nothing
            _colLiensEntrants = Nothing
        End Sub

#End Region

#Region "Tâches voisines sur la ressource"

        ''' <summary>
        ''' Tâche qui précède celle-ci sur sa ressource (dans l'ordre des débuts), parmi celles
        ''' que les restrictions laissent voir ; -1 sans tâche.
        ''' </summary>
        Public ReadOnly Property Identifiant_Tache_Precedente() As Integer
            Get
                Return f_Voisine_Ressource(-1)
            End Get
        End Property

        Public ReadOnly Property Identifiant_Tache_Suivante() As Integer
            Get
                Return f_Voisine_Ressource(1)
            End Get
        End Property

        ''' <summary>
        ''' Tâche précédente sur la ressource, chargée (Nothing sans tâche).
        ''' </summary>
        Public Function GetTachePrecedente() As claAppGestionTache
            Return f_Charger_Voisine(Identifiant_Tache_Precedente)
        End Function

        Public Function GetTacheSuivante() As claAppGestionTache
            Return f_Charger_Voisine(Identifiant_Tache_Suivante)
        End Function

        Private Function f_Charger_Voisine(ByVal p_intIdTache As Integer) As claAppGestionTache
            If p_intIdTache < 0 Then Return Nothing
            Dim l_oTache As New claAppGestionTache(_oBag, _oPlanning)
            l_oTache.Lecture_Seule = True
            If Not l_oTache.Charger(p_intIdTache, False) Then Return Nothing
            Return l_oTache
        End Function

        Private Function f_Voisine_Ressource(ByVal p_intSens As Integer) As Integer
            If Not EstCharger OrElse Code_Ressource.Length = 0 Then Return -1
            Dim l_colTaches As New List(Of dsTache.TACHERow)
            For Each l_oTache As dsTache.TACHERow In _oPlanning.dsTache.TACHE.Select("COD_RESSOURCE = '" & Code_Ressource.Replace("'", "''") & "'", "DATE_DEBUT_TACHE, ID_TACHE", DataViewRowState.CurrentRows)
                If l_oTache.ID_TACHE = Identifiant OrElse _oRestrictions.Tache_Permise(l_oTache) Then l_colTaches.Add(l_oTache)
            Next
            Dim l_intIndex As Integer = l_colTaches.FindIndex(Function(t) t.ID_TACHE = Identifiant) + p_intSens
            If l_intIndex < 0 OrElse l_intIndex >= l_colTaches.Count Then Return -1
            Return l_colTaches(l_intIndex).ID_TACHE
        End Function

#End Region

#Region "Liens"

        ''' <summary>
        ''' Liens qui partent de la tâche, chacun chargé ; p_blnRecharger relit les liens du
        ''' planning (après des changements).
        ''' </summary>
        Public Function LiensSortants(ByVal p_blnRecharger As Boolean) As List(Of claAppGestionLien)
            If p_blnRecharger OrElse _colLiensSortants Is Nothing Then _colLiensSortants = f_Charger_Liens(_oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCE(Identifiant))
            Return _colLiensSortants
        End Function

        ''' <summary>
        ''' Liens qui arrivent à la tâche, chacun chargé.
        ''' </summary>
        Public Function LiensEntrants(ByVal p_blnRecharger As Boolean) As List(Of claAppGestionLien)
            If p_blnRecharger OrElse _colLiensEntrants Is Nothing Then _colLiensEntrants = f_Charger_Liens(_oPlanning.dsLien.LIEN.FindByID_TACHE_DESTINATION(Identifiant))
            Return _colLiensEntrants
        End Function

        Private Function f_Charger_Liens(ByVal p_tabLiens() As dsLien.LIENRow) As List(Of claAppGestionLien)
            Dim l_colLiens As New List(Of claAppGestionLien)
            For Each l_oLigne As dsLien.LIENRow In p_tabLiens
                Dim l_oLien As New claAppGestionLien(_oBag, _oPlanning)
                If l_oLien.Charger(l_oLigne.ID_TACHE_SOURCE, l_oLigne.ID_TACHE_DESTINATION, l_oLigne.TYPE_LIEN) Then l_colLiens.Add(l_oLien)
            Next
            Return l_colLiens
        End Function

#End Region

    End Class

End Namespace
