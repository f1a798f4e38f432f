Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Tâche mise en évidence : son identifiant et son début (ordre de parcours).
    ''' </summary>
    Public Class claItemEvidence

        Private _intIdTache As Integer
        Private _dteDebut As Date

        Public Sub New(ByVal p_oIdTache As Object, ByVal p_oDateDebut As Object)
            _intIdTache = CInt(p_oIdTache)
            If p_oDateDebut IsNot Nothing AndAlso Not IsDBNull(p_oDateDebut) Then _dteDebut = CDate(p_oDateDebut)
        End Sub

        Public ReadOnly Property Id_Tache() As Integer
            Get
                Return _intIdTache
            End Get
        End Property

        Public ReadOnly Property IDTACHE() As Integer
            Get
                Return _intIdTache
            End Get
        End Property

        Public ReadOnly Property Date_Debut() As Date
            Get
                Return _dteDebut
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Ordre des tâches mises en évidence : par début, puis par identifiant.
    ''' </summary>
    Public Class OrderItemEvidence
        Implements IComparer(Of claItemEvidence)

        Public Function Compare(ByVal x As claItemEvidence, ByVal y As claItemEvidence) As Integer Implements IComparer(Of claItemEvidence).Compare
            Dim l_intOrdre As Integer = x.Date_Debut.CompareTo(y.Date_Debut)
            If l_intOrdre <> 0 Then Return l_intOrdre
            Return x.Id_Tache.CompareTo(y.Id_Tache)
        End Function

    End Class

    ''' <summary>
    ''' Mise en évidence des tâches du Gantt par critère rapide (eCleCriteresRapides) : la liste
    ''' des tâches qui répondent au critère, leur mise en évidence ou le sous-diagramme qui ne
    ''' montre qu'elles, le parcours de la liste, et la sélection étendue. La fenêtre principale
    ''' (p_oFenetre) est rappelée pour redessiner : Mise_En_Evidence_Actualise,
    ''' Mise_En_Evidence_Efface, Mise_En_Evidence_Actualise_Filtrage.
    ''' </summary>
    Public Class claAppEvidence

#Region "Variables"

        Private _oPlanning As ClaAppPlanning
        Private _oFenetre As Object
        Private _eContexte As eCleCriteresRapides = eCleCriteresRapides.Aucun_critere
        Private _blnActif As Boolean
        Private _blnFilter As Boolean
        Private _eStatut As eStatutEvidence = eStatutEvidence.Aucun
        Private _eSelection As ClaAppPlanning.eSelectionTache = ClaAppPlanning.eSelectionTache.Aucune
        Private _colListeCourante As New SortedSet(Of claItemEvidence)(New OrderItemEvidence)
        Private _colListeEtendue As SortedSet(Of claItemEvidence)
        Private _colRecherche As New SortedSet(Of claItemEvidence)(New OrderItemEvidence)
        Private _colDernierImport As New SortedSet(Of claItemEvidence)(New OrderItemEvidence)
        Private _intIndexFenetreListe As Integer
        ' Rang de la tâche parcourue dans la liste courante (-1 : aucune)
        Private _intPosition As Integer = -1

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oPlanning As ClaAppPlanning, ByVal p_oBag As claBag, ByVal p_oFenetre As Object)
            _oPlanning = p_oPlanning
            _oFenetre = p_oFenetre
        End Sub

#End Region

#Region "Etat"

        ''' <summary>
        ''' Mise en évidence affichée : l'activer recalcule la liste et la dessine, la désactiver
        ''' l'efface.
        ''' </summary>
        Public Property Actif() As Boolean
            Get
                Return _blnActif
            End Get
            Set(ByVal value As Boolean)
                _blnActif = value
                f_Calculer()
                If value Then
                    f_Rappeler("Mise_En_Evidence_Actualise")
                Else
                    f_Rappeler("Mise_En_Evidence_Efface")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sous-diagramme : le Gantt ne montre que les tâches de la liste courante.
        ''' </summary>
        Public Property Filter() As Boolean
            Get
                Return _blnFilter
            End Get
            Set(ByVal value As Boolean)
                If _blnFilter = value Then Exit Property
                _blnFilter = value
                f_Calculer()
                f_Rappeler("Mise_En_Evidence_Actualise_Filtrage")
            End Set
        End Property

        Public ReadOnly Property Statut() As eStatutEvidence
            Get
                Return _eStatut
            End Get
        End Property

        ''' <summary>
        ''' Nature du critère courant (filtre, liste, critère lié à la sélection...).
        ''' </summary>
        Public ReadOnly Property TypeCleCourante() As eTypesCriteresRapides
            Get
                Return claEnumAcces.GetTypesCriteresRapides(_eContexte)
            End Get
        End Property

        ''' <summary>
        ''' Couleur (ARGB) de mise en évidence du critère courant.
        ''' </summary>
        Public ReadOnly Property Couleur_Courante() As Integer
            Get
                Select Case _eContexte
                    Case eCleCriteresRapides.Dernier_import : Return Color.LightGreen.ToArgb
                    Case eCleCriteresRapides.Liste_erreurs : Return Color.Salmon.ToArgb
                    Case eCleCriteresRapides.VueRecherche_Evidence, eCleCriteresRapides.Dernière_Liste_Recherche : Return Color.LightSkyBlue.ToArgb
                End Select
                Return Color.Yellow.ToArgb
            End Get
        End Property

        Public ReadOnly Property Active_Mise_En_Evidence() As Boolean
            Get
                Return _eContexte <> eCleCriteresRapides.Aucun_critere
            End Get
        End Property

        Public ReadOnly Property Active_Filtrage() As Boolean
            Get
                Return _eContexte <> eCleCriteresRapides.Aucun_critere
            End Get
        End Property

        ''' <summary>
        ''' Parcours possible : le critère donne au moins une tâche.
        ''' </summary>
        Public ReadOnly Property Active_Parcours() As Boolean
            Get
                Return _colListeCourante.Count > 0
            End Get
        End Property

#End Region

#Region "Listes"

        ''' <summary>
        ''' Tâches qui répondent au critère courant, dans l'ordre de leurs débuts.
        ''' </summary>
        Public ReadOnly Property Liste_Courante() As SortedSet(Of claItemEvidence)
            Get
                Return _colListeCourante
            End Get
        End Property

        ''' <summary>
        ''' Tâches de la dernière sélection étendue.
        ''' </summary>
        Public ReadOnly Property Liste_Etendue() As SortedSet(Of claItemEvidence)
            Get
                Return _colListeEtendue
            End Get
        End Property

        ''' <summary>
        ''' Résultat de la recherche courante (fenêtre de recherche ou liste paramétrable).
        ''' </summary>
        Public Property Liste_Tache_Recherche_Courante() As SortedSet(Of claItemEvidence)
            Get
                Return _colRecherche
            End Get
            Set(ByVal value As SortedSet(Of claItemEvidence))
                _colRecherche = If(value, New SortedSet(Of claItemEvidence)(New OrderItemEvidence))
                If _eContexte = eCleCriteresRapides.VueRecherche_Evidence OrElse _eContexte = eCleCriteresRapides.Dernière_Liste_Recherche Then f_Calculer()
            End Set
        End Property

        ''' <summary>
        ''' Tâches créées ou modifiées par le dernier import.
        ''' </summary>
        Public Property Liste_Tache_Dernier_Import() As SortedSet(Of claItemEvidence)
            Get
                Return _colDernierImport
            End Get
            Set(ByVal value As SortedSet(Of claItemEvidence))
                _colDernierImport = If(value, New SortedSet(Of claItemEvidence)(New OrderItemEvidence))
                If _eContexte = eCleCriteresRapides.Dernier_import Then f_Calculer()
            End Set
        End Property

        ''' <summary>
        ''' Fenêtre qui a donné la recherche courante (0 : recherche, sinon liste).
        ''' </summary>
        Public Property IndexFenetreListe() As Integer
            Get
                Return _intIndexFenetreListe
            End Get
            Set(ByVal value As Integer)
                _intIndexFenetreListe = value
            End Set
        End Property

#End Region

#Region "Changements"

        ''' <summary>
        ''' Nouveau critère courant : la liste est recalculée, le parcours repart du début, et
        ''' l'affichage suit si la mise en évidence ou le sous-diagramme sont actifs.
        ''' </summary>
        Public Sub ContexteChange(ByVal p_eCle As eCleCriteresRapides)
            _eContexte = p_eCle
            _intPosition = -1
            Actualise_Evidence()
        End Sub

        ''' <summary>
        ''' Liste du critère courant recalculée (les tâches ont pu changer) et redessinée.
        ''' </summary>
        Public Sub Actualise_Evidence()
            f_Calculer()
            If _blnActif Then f_Rappeler("Mise_En_Evidence_Actualise")
            If _blnFilter Then f_Rappeler("Mise_En_Evidence_Actualise_Filtrage")
        End Sub

        ''' <summary>
        ''' La sélection du Gantt a changé (aucune, une ou plusieurs tâches) : les critères liés
        ''' à la tâche courante sont recalculés.
        ''' </summary>
        Public Sub SelectionChange(ByVal p_eSelection As ClaAppPlanning.eSelectionTache)
            If CInt(p_eSelection) > CInt(ClaAppPlanning.eSelectionTache.Multiple) Then p_eSelection = ClaAppPlanning.eSelectionTache.Multiple
            _eSelection = p_eSelection
            If Not f_Critere_Selection(_eContexte) Then Exit Sub
            f_Calculer()
            If _blnActif Then f_Rappeler("Mise_En_Evidence_Actualise")
        End Sub

        ''' <summary>
        ''' Sélection étendue : Liste_Etendue reçoit les tâches du critère p_intCle, sans changer
        ''' le critère courant.
        ''' </summary>
        Public Sub Selection_Etendue(ByVal p_intCle As Integer)
            _colListeEtendue = f_Liste(CType(p_intCle, eCleCriteresRapides))
        End Sub

        Private Sub f_Calculer()
            _eStatut = eStatutEvidence.Chargement
            _colListeCourante = f_Liste(_eContexte)
            If _intPosition >= _colListeCourante.Count Then _intPosition = -1
            If _eContexte = eCleCriteresRapides.Aucun_critere Then
                _eStatut = eStatutEvidence.Aucun
            ElseIf _blnFilter AndAlso Not _blnActif Then
                _eStatut = eStatutEvidence.Liste_Selective
            Else
                _eStatut = eStatutEvidence.Aucun
            End If
        End Sub

        ''' <summary>
        ''' Rappelle la fenêtre principale pour redessiner le Gantt.
        ''' </summary>
        Private Sub f_Rappeler(ByVal p_strMethode As String)
            If _oFenetre Is Nothing Then Exit Sub
            CallByName(_oFenetre, p_strMethode, CallType.Method)
        End Sub

#End Region

#Region "Critères"

        Private Shared Function f_Critere_Selection(ByVal p_eCle As eCleCriteresRapides) As Boolean
            Return p_eCle = eCleCriteresRapides.JourDeA OrElse p_eCle = eCleCriteresRapides.Même_Ressource_Créneau_time _
                   OrElse p_eCle = eCleCriteresRapides.Même_Ressource_Créneau_time_après_tâche_courante
        End Function

        ''' <summary>
        ''' Tâches du critère : résultat de recherche, dernier import, tâches à contrôler, tâches
        ''' présentes les mêmes jours que la tâche courante, tâches de sa ressource (toutes, ou
        ''' celles qui commencent avec ou après elle).
        ''' </summary>
        Private Function f_Liste(ByVal p_eCle As eCleCriteresRapides) As SortedSet(Of claItemEvidence)
            Dim l_colListe As New SortedSet(Of claItemEvidence)(New OrderItemEvidence)
            Dim l_oCourante As dsTache.TACHERow = _oPlanning.Tache_Courante
            If l_oCourante IsNot Nothing AndAlso (l_oCourante.RowState = DataRowState.Deleted OrElse l_oCourante.RowState = DataRowState.Detached) Then l_oCourante = Nothing
            If _eSelection = ClaAppPlanning.eSelectionTache.Aucune AndAlso f_Critere_Selection(p_eCle) Then l_oCourante = Nothing

            Select Case p_eCle
                Case eCleCriteresRapides.VueRecherche_Evidence, eCleCriteresRapides.Dernière_Liste_Recherche
                    f_Ajouter_Existantes(l_colListe, _colRecherche)
                Case eCleCriteresRapides.Dernier_import
                    f_Ajouter_Existantes(l_colListe, _colDernierImport)
                Case eCleCriteresRapides.Liste_erreurs
                    f_Ajouter(l_colListe, "SUP_A_CONTROLER = 1")
                Case eCleCriteresRapides.JourDeA
                    If l_oCourante IsNot Nothing AndAlso Not l_oCourante.IsDATE_DEBUT_TACHENull Then
                        Dim l_dteDebut As Date = l_oCourante.DATE_DEBUT_TACHE.Date
                        Dim l_dteFin As Date = If(l_oCourante.IsDATE_FIN_TACHENull, l_oCourante.DATE_DEBUT_TACHE, l_oCourante.DATE_FIN_TACHE).Date.AddDays(1)
                        f_Ajouter(l_colListe, "DATE_DEBUT_TACHE < " & f_Date_Filtre(l_dteFin) & " AND DATE_FIN_TACHE > " & f_Date_Filtre(l_dteDebut))
                    End If
                Case eCleCriteresRapides.Même_Ressource_Créneau_time
                    If l_oCourante IsNot Nothing AndAlso Not l_oCourante.IsCOD_RESSOURCENull Then
                        f_Ajouter(l_colListe, "COD_RESSOURCE = '" & l_oCourante.COD_RESSOURCE.Replace("'", "''") & "'")
                    End If
                Case eCleCriteresRapides.Même_Ressource_Créneau_time_après_tâche_courante
                    If l_oCourante IsNot Nothing AndAlso Not l_oCourante.IsCOD_RESSOURCENull AndAlso Not l_oCourante.IsDATE_DEBUT_TACHENull Then
                        f_Ajouter(l_colListe, "COD_RESSOURCE = '" & l_oCourante.COD_RESSOURCE.Replace("'", "''") & "' AND DATE_DEBUT_TACHE >= " & f_Date_Filtre(l_oCourante.DATE_DEBUT_TACHE))
                    End If
            End Select
            Return l_colListe
        End Function

        Private Sub f_Ajouter(ByVal p_colListe As SortedSet(Of claItemEvidence), ByVal p_strFiltre As String)
            For Each l_oTache As dsTache.TACHERow In _oPlanning.dsTache.TACHE.Select(p_strFiltre, "", DataViewRowState.CurrentRows)
                p_colListe.Add(New claItemEvidence(l_oTache.ID_TACHE, l_oTache("DATE_DEBUT_TACHE")))
            Next
        End Sub

        ''' <summary>
        ''' Tâches d'une liste donnée qui existent encore, avec leur début actuel.
        ''' </summary>
        Private Sub f_Ajouter_Existantes(ByVal p_colListe As SortedSet(Of claItemEvidence), ByVal p_colSource As SortedSet(Of claItemEvidence))
            If p_colSource Is Nothing Then Exit Sub
            For Each l_oItem As claItemEvidence In p_colSource
                Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(l_oItem.Id_Tache)
                If l_oTache IsNot Nothing Then p_colListe.Add(New claItemEvidence(l_oTache.ID_TACHE, l_oTache("DATE_DEBUT_TACHE")))
            Next
        End Sub

        Private Shared Function f_Date_Filtre(ByVal p_dte As Date) As String
            Return "#" & p_dte.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
        End Function

#End Region

#Region "Parcours"

        ''' <summary>Première tâche de la liste (identifiant, -1 sans tâche).</summary>
        Public Function Positionne_Premier_Element() As Integer
            Return f_Positionner(0)
        End Function

        Public Function Positionne_Element_Precedent() As Integer
            Return f_Positionner(If(_intPosition < 0, 0, _intPosition - 1))
        End Function

        Public Function Positionne_Element_Suivant() As Integer
            Return f_Positionner(_intPosition + 1)
        End Function

        Public Function Positionne_Dernier_Element() As Integer
            Return f_Positionner(_colListeCourante.Count - 1)
        End Function

        ''' <summary>Vrai si le parcours peut revenir à la première tâche.</summary>
        Public ReadOnly Property PositionDebut() As Boolean
            Get
                Return _colListeCourante.Count > 0 AndAlso _intPosition <> 0
            End Get
        End Property

        Public ReadOnly Property PositionPrecedente() As Boolean
            Get
                Return _intPosition > 0
            End Get
        End Property

        Public ReadOnly Property PositionSuivante() As Boolean
            Get
                Return _intPosition < _colListeCourante.Count - 1
            End Get
        End Property

        ''' <summary>Vrai quand le parcours est sur la dernière tâche (ou sans tâche).</summary>
        Public ReadOnly Property PositionFin() As Boolean
            Get
                Return _colListeCourante.Count = 0 OrElse _intPosition = _colListeCourante.Count - 1
            End Get
        End Property

        Private Function f_Positionner(ByVal p_intRang As Integer) As Integer
            If _colListeCourante.Count = 0 Then
                _intPosition = -1
                Return -1
            End If
            _intPosition = Math.Max(0, Math.Min(_colListeCourante.Count - 1, p_intRang))
            Return _colListeCourante.ElementAt(_intPosition).Id_Tache
        End Function

#End Region

    End Class

End Namespace
