Imports obvalio.vsordo3

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Pont entre le planning et l'ordonnanceur (obvalio.vsordo3) : construit le problème
    ''' d'atelier flexible à partir des tâches, ressources, compatibilités, temps de transition et
    ''' calendriers, lance la recherche tabou (et l'algorithme génétique si demandé), classe les
    ''' solutions et reporte la solution choisie sur les tâches.
    ''' Les temps sont des minutes depuis la date de début de l'ordonnancement ; les périodes non
    ''' travaillées des calendriers et les tâches qui ne bougent pas (verrouillées, terminées,
    ''' commencées avant cette date) sont des fenêtres d'indisponibilité des machines.
    ''' </summary>
    Public Class claAppOrdonnancement

#Region "Variables"

        ' Niveaux d'éléments techniques de l'ordonnanceur
        Private Const NB_NIVEAUX As Integer = 20
        ' Marge ajoutée à l'horizon des fenêtres, en minutes (une semaine)
        Private Const MARGE_HORIZON As Integer = 7 * MINUTES_24H00

        Private _oPlanning As ClaAppPlanning
        Private _oAtelier As cla_workshopFlexible
        Private _dteOrigine As Date
        ' Tâches ordonnancées (identifiants)
        Private _colTaches As New List(Of Integer)
        ' Temps de transition calculés par l'ordonnanceur (éléments techniques déclarés)
        Private _blnElements As Boolean
        Private _strLast_Error As String = String.Empty

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Raison du dernier échec.
        ''' </summary>
        Public ReadOnly Property Last_Error() As String
            Get
                Return _strLast_Error
            End Get
        End Property

#End Region

#Region "Ordonnancement"

        ''' <summary>
        ''' Construit le problème et lance la recherche avec les paramètres de p_oParam (qui suit
        ''' l'avancement et reçoit les critères des solutions) ; l'algorithme génétique suit si
        ''' p_blnAG. Faux (Last_Error dit pourquoi) s'il n'y a rien à ordonnancer ou pas de
        ''' solution ; les erreurs de l'ordonnanceur (cla_ordoException) remontent.
        ''' </summary>
        Public Function ordonnancer(ByVal p_oParam As cla_interface, ByVal p_blnAG As Boolean) As Boolean
            _strLast_Error = String.Empty
            _oAtelier = New cla_workshopFlexible
            _oAtelier.interf = p_oParam
            _dteOrigine = _oPlanning.SysRegistre.Date_Debut_Ordonnancement
            _dteOrigine = _dteOrigine.AddSeconds(-_dteOrigine.Second).AddMilliseconds(-_dteOrigine.Millisecond)

            If Not f_Charger(p_oParam.activerFlexible) Then Return False

            _oAtelier.finirChargement()
            _oAtelier.initialiserNouveauLancement()
            p_oParam.ts_commencee = True
            For l_intLancement As Integer = 0 To p_oParam.ts_nbLaunch - 1
                If p_oParam.arretDemande Then Exit For
                p_oParam.phaseSuivante = False
                If Not _oAtelier.lancerTS(l_intLancement, l_intLancement = 0) Then
                    _strLast_Error = "La recherche tabou n'a pas trouvé de solution (lancement " & (l_intLancement + 1).ToString & ")."
                    Return False
                End If
            Next
            If p_blnAG AndAlso Not p_oParam.arretDemande Then
                p_oParam.phaseSuivante = False
                If Not _oAtelier.lancerAG() Then p_oParam.ag_echec = True
            End If
            _oAtelier.finaliserOrdonnancement()

            If _oAtelier.getNbPareto = 0 Then
                _strLast_Error = "Aucune solution ne respecte les contraintes du planning."
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Ordre des solutions, de la meilleure à la moins bonne, selon la qualité : somme des
        ''' critères (plus grand retard, date de fin de la dernière tâche, somme des retards, nombre
        ''' de retards) ramenés chacun entre 0 et 1 sur l'ensemble des solutions et pondérés par
        ''' p_tabAlphas, dans cet ordre. p_tabQualite reçoit la qualité de chaque solution du
        ''' classement (la plus petite est la meilleure) ; p_intNbConserve borne le classement.
        ''' </summary>
        Public Function trierSolutions(ByVal p_tabAlphas() As Double, ByRef p_tabQualite() As Double, ByVal p_intNbConserve As Integer) As Integer()
            Dim l_intNb As Integer = If(_oAtelier Is Nothing, 0, _oAtelier.getNbPareto)
            Dim l_tabCriteres(l_intNb - 1)() As Double
            For i As Integer = 0 To l_intNb - 1
                l_tabCriteres(i) = New Double() {Math.Max(_oAtelier.getLmax(i), 0), _oAtelier.getCmax(i), _oAtelier.getETi(i), _oAtelier.getEUi(i)}
            Next

            Dim l_tabQualite(l_intNb - 1) As Double
            Dim l_dblPoids As Double = 0
            For k As Integer = 0 To 3
                If p_tabAlphas IsNot Nothing AndAlso k < p_tabAlphas.Length Then l_dblPoids += p_tabAlphas(k)
            Next
            For k As Integer = 0 To 3
                If p_tabAlphas Is Nothing OrElse k >= p_tabAlphas.Length OrElse p_tabAlphas(k) = 0 OrElse l_intNb = 0 Then Continue For
                Dim l_intCritere As Integer = k
                Dim l_dblMin As Double = l_tabCriteres.Min(Function(c) c(l_intCritere))
                Dim l_dblMax As Double = l_tabCriteres.Max(Function(c) c(l_intCritere))
                If l_dblMax = l_dblMin Then Continue For
                For i As Integer = 0 To l_intNb - 1
                    l_tabQualite(i) += p_tabAlphas(k) / l_dblPoids * (l_tabCriteres(i)(k) - l_dblMin) / (l_dblMax - l_dblMin)
                Next
            Next

            Dim l_tabOrdre As Integer() = Enumerable.Range(0, l_intNb).OrderBy(Function(i) l_tabQualite(i)).ThenBy(Function(i) i) _
                                          .Take(Math.Max(0, Math.Min(l_intNb, p_intNbConserve))).ToArray
            p_tabQualite = l_tabOrdre.Select(Function(i) l_tabQualite(i)).ToArray
            Return l_tabOrdre
        End Function

        ''' <summary>
        ''' Reporte la solution sur les tâches (ressource, dates), en une action à défaire.
        ''' </summary>
        Public Function afficherSolution(ByVal p_intNumero As Integer) As Boolean
            If _oAtelier Is Nothing OrElse Not _oAtelier.setParetoCourant(p_intNumero) Then
                _strLast_Error = "Solution inconnue : " & p_intNumero.ToString
                Return False
            End If
            Dim l_dicPositions As New Dictionary(Of Integer, KeyValuePair(Of String, Date))
            For Each l_intId As Integer In _colTaches
                Dim l_intDebut As Integer = If(_blnElements, _oAtelier.getDebutSSD(l_intId), _oAtelier.getDebutOperation(l_intId))
                l_dicPositions.Add(l_intId, New KeyValuePair(Of String, Date)(_oAtelier.getNomMachineAssignee(l_intId), f_OrdoFlexibleInteger2Date(l_intDebut)))
            Next
            _oPlanning.f_Appliquer_Solution(l_dicPositions)
            Return True
        End Function

        ''' <summary>
        ''' La solution est-elle le planning tel qu'il était avant l'ordonnancement ?
        ''' </summary>
        Public Function isSolutionInitiale(ByVal p_intNumero As Integer) As Boolean
            Return _oAtelier IsNot Nothing AndAlso _oAtelier.isSolutionInitiale(p_intNumero)
        End Function

        ''' <summary>
        ''' Date d'un temps de l'ordonnanceur (minutes depuis le début de l'ordonnancement).
        ''' </summary>
        Public Function f_OrdoFlexibleInteger2Date(ByVal p_intTemps As Integer) As Date
            Return _dteOrigine.AddMinutes(p_intTemps)
        End Function

        ''' <summary>
        ''' Durée de l'ordonnanceur (minutes) en heures.
        ''' </summary>
        Public Function f_OrdoFlexibleIntegerToDouble(ByVal p_intTemps As Integer) As Double
            Return p_intTemps / 60.0
        End Function

#End Region

#Region "Construction du problème"

        ''' <summary>
        ''' Machines, éléments techniques et temps de transition, fenêtres d'indisponibilité,
        ''' opérations (durées sur chaque ressource possible), séquence actuelle et liens.
        ''' </summary>
        Private Function f_Charger(ByVal p_blnFlexible As Boolean) As Boolean
            Dim l_oChrono As claAppChronoDP = _oPlanning.Chrono
            Dim l_colToutes As List(Of dsTache.TACHERow) = _oPlanning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows).Cast(Of dsTache.TACHERow).ToList
            Dim l_colPlacees As List(Of dsTache.TACHERow) = l_colToutes.Where(Function(t) f_Sur_Ressource(t)).ToList
            Dim l_colMobiles As List(Of dsTache.TACHERow) = l_colPlacees.Where(Function(t) Not f_Fixe(t)).OrderBy(Function(t) ClaAppPlanning.f_Debut(t)).ToList
            _colTaches = l_colMobiles.Select(Function(t) t.ID_TACHE).ToList
            If l_colMobiles.Count = 0 Then
                _strLast_Error = "Aucune tâche à ordonnancer après le " & _dteOrigine.ToString("g") & "."
                Return False
            End If

            ' Ressources possibles et durée de chaque tâche sur chacune
            Dim l_dicDurees As New Dictionary(Of Integer, Dictionary(Of String, Integer))
            For Each l_oTache As dsTache.TACHERow In l_colMobiles
                Dim l_dic As New Dictionary(Of String, Integer)
                Dim l_oActuelle As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_oTache.COD_RESSOURCE)
                l_dic.Add(l_oTache.COD_RESSOURCE, If(l_oTache.IsDUREE_TACHE_PLANIFIEENull, 0, l_oTache.DUREE_TACHE_PLANIFIEE))
                If p_blnFlexible AndAlso Not l_oTache.IsCOD_ACTIVITENull Then
                    For Each l_oActivite As dsActiviteRessource.ACTIVITE_RESSOURCERow In _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.Select("", "", DataViewRowState.CurrentRows)
                        If l_oActivite.COD_ACTIVITE <> l_oTache.COD_ACTIVITE OrElse l_dic.ContainsKey(l_oActivite.COD_RESSOURCE) Then Continue For
                        Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_oActivite.COD_RESSOURCE)
                        If l_oRessource Is Nothing OrElse Not _oPlanning.IndusTache_isRessourceCompatible(l_oTache, l_oRessource) Then Continue For
                        l_dic.Add(l_oRessource.COD_RESSOURCE, _oPlanning.IndusTache_CalculerDuree(l_oTache, l_oActuelle, l_oRessource))
                    Next
                End If
                l_dicDurees.Add(l_oTache.ID_TACHE, l_dic)
            Next

            ' Machines
            Dim l_colMachines As List(Of String) = l_dicDurees.Values.SelectMany(Function(d) d.Keys).Distinct.OrderBy(Function(c) c).ToList
            For Each l_strMachine As String In l_colMachines
                _oAtelier.ajouterMachine(l_strMachine)
            Next
            _blnElements = f_Charger_Elements(l_colMachines)

            ' Fenêtres : temps non travaillé du calendrier et tâches fixes, jusqu'après la fin de
            ' toutes les tâches plus leur durée totale.
            Dim l_dteFinTaches As Date = l_colToutes.Select(Function(t) ClaAppPlanning.f_Fin(t)).DefaultIfEmpty(_dteOrigine).Max
            If _oPlanning.SysRegistre.Date_Fin_Ordonnancement > l_dteFinTaches Then l_dteFinTaches = _oPlanning.SysRegistre.Date_Fin_Ordonnancement
            Dim l_intTotal As Integer = l_colMobiles.Sum(Function(t) l_dicDurees(t.ID_TACHE).Values.Max + If(t.IsDUREE_TRANSITIONNull, 0, t.DUREE_TRANSITION))
            For Each l_strMachine As String In l_colMachines
                Dim l_strCalendrier As String = f_Calendrier(l_strMachine)
                Dim l_dteHorizon As Date = l_oChrono.Calendrier_AddDuration(ClaAppPlanning.f_Max(l_dteFinTaches, _dteOrigine), l_intTotal, l_strCalendrier).AddMinutes(MARGE_HORIZON)
                Dim l_colPeriodes As List(Of Date()) = l_oChrono.f_Periodes_Non_Travaillees(l_strCalendrier, _dteOrigine, l_dteHorizon)
                For Each l_oFixe As dsTache.TACHERow In l_colPlacees.Where(Function(t) t.COD_RESSOURCE = l_strMachine AndAlso f_Fixe(t))
                    l_colPeriodes.Add(New Date() {ClaAppPlanning.f_Max(ClaAppPlanning.f_Debut(l_oFixe), _dteOrigine), ClaAppPlanning.f_Fin(l_oFixe)})
                Next
                For Each l_tabFenetre As Integer() In f_Fusionner(l_colPeriodes)
                    _oAtelier.ajouterFenetre(l_strMachine, l_tabFenetre(0), l_tabFenetre(1))
                Next
            Next

            ' Opérations, séquence actuelle, liens
            Dim l_dicIndices As New Dictionary(Of Integer, Integer)
            For Each l_oTache As dsTache.TACHERow In l_colMobiles
                Dim l_dic As Dictionary(Of String, Integer) = l_dicDurees(l_oTache.ID_TACHE)
                Dim l_dteDispo As Date = If(l_oTache.IsDATE_DEBUT_PLUS_TOT_SAISIENull, _dteOrigine, ClaAppPlanning.f_Max(l_oTache.DATE_DEBUT_PLUS_TOT_SAISIE, _dteOrigine))
                Dim l_oEcheance As Object = If(l_oTache.IsDATE_FIN_PLUS_TARD_SAISIENull, Nothing, CObj(l_oTache.DATE_FIN_PLUS_TARD_SAISIE))
                ' Liens avec des tâches fixes : ce sont des dates de disponibilité ou d'échéance.
                For Each l_oLien As dsLien.LIENRow In _oPlanning.dsLien.LIEN.Select("ID_TACHE_DESTINATION = " & l_oTache.ID_TACHE.ToString & " AND TYPE_LIEN = " & CInt(eTypeLien.FIN_DEBUT).ToString, "", DataViewRowState.CurrentRows)
                    Dim l_oPredecesseur As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(l_oLien.ID_TACHE_SOURCE)
                    If l_oPredecesseur IsNot Nothing AndAlso Not _colTaches.Contains(l_oPredecesseur.ID_TACHE) AndAlso Not l_oPredecesseur.IsDATE_FIN_TACHENull Then
                        l_dteDispo = ClaAppPlanning.f_Max(l_dteDispo, l_oPredecesseur.DATE_FIN_TACHE.AddMinutes(If(l_oLien.IsDUREE_LIENNull, 0, l_oLien.DUREE_LIEN)))
                    End If
                Next
                For Each l_oLien As dsLien.LIENRow In _oPlanning.dsLien.LIEN.Select("ID_TACHE_SOURCE = " & l_oTache.ID_TACHE.ToString & " AND TYPE_LIEN = " & CInt(eTypeLien.FIN_DEBUT).ToString, "", DataViewRowState.CurrentRows)
                    Dim l_oSuccesseur As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(l_oLien.ID_TACHE_DESTINATION)
                    If l_oSuccesseur IsNot Nothing AndAlso Not _colTaches.Contains(l_oSuccesseur.ID_TACHE) AndAlso f_Sur_Ressource(l_oSuccesseur) Then
                        Dim l_dteLimite As Date = ClaAppPlanning.f_Debut(l_oSuccesseur).AddMinutes(-If(l_oLien.IsDUREE_LIENNull, 0, l_oLien.DUREE_LIEN))
                        If l_oEcheance Is Nothing OrElse l_dteLimite < CDate(l_oEcheance) Then l_oEcheance = l_dteLimite
                    End If
                Next
                Dim l_tabElements(NB_NIVEAUX - 1) As String
                If _blnElements Then
                    For Each l_oElement As dsTache.TACHE_ELEMENT_TECHNIQUERow In l_oTache.GetTACHE_ELEMENT_TECHNIQUERows
                        If l_oElement.NUM_ELEMENT_TECHNIQUE >= 1 AndAlso l_oElement.NUM_ELEMENT_TECHNIQUE <= NB_NIVEAUX AndAlso Not l_oElement.IsCOD_ELEMENT_TECHNIQUENull Then
                            l_tabElements(l_oElement.NUM_ELEMENT_TECHNIQUE - 1) = l_oElement.COD_ELEMENT_TECHNIQUE
                        End If
                    Next
                End If
                Dim l_intTransition As Integer = If(_blnElements OrElse l_oTache.IsDUREE_TRANSITIONNull, 0, l_oTache.DUREE_TRANSITION)
                l_dicIndices.Add(l_oTache.ID_TACHE, _oAtelier.ajouterOperation(l_oTache.ID_TACHE, l_dic.Values.Select(Function(d) d + l_intTransition).ToArray, l_dic.Keys.ToArray, l_oTache.COD_RESSOURCE, _
                                                                              f_Temps(l_dteDispo), l_oEcheance IsNot Nothing, If(l_oEcheance Is Nothing, 0, f_Temps(CDate(l_oEcheance))), _
                                                                              False, 0, l_tabElements))
                _oAtelier.ajouterSequence(l_oTache.ID_TACHE, l_oTache.COD_RESSOURCE, f_Temps(ClaAppPlanning.f_Debut(l_oTache)))
            Next
            For Each l_oLien As dsLien.LIENRow In _oPlanning.dsLien.LIEN.Select("TYPE_LIEN = " & CInt(eTypeLien.FIN_DEBUT).ToString, "", DataViewRowState.CurrentRows)
                If l_dicIndices.ContainsKey(l_oLien.ID_TACHE_SOURCE) AndAlso l_dicIndices.ContainsKey(l_oLien.ID_TACHE_DESTINATION) Then
                    _oAtelier.ajouterLien(l_dicIndices(l_oLien.ID_TACHE_SOURCE), l_dicIndices(l_oLien.ID_TACHE_DESTINATION), If(l_oLien.IsDUREE_LIENNull, 0, l_oLien.DUREE_LIEN))
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Temps de transition (planning avec temps de transition) : les éléments techniques de
        ''' chaque niveau, la matrice de transition et la durée fixe des machines qui les gèrent.
        ''' Vrai si des éléments ont été déclarés.
        ''' </summary>
        Private Function f_Charger_Elements(ByVal p_colMachines As List(Of String)) As Boolean
            If Not _oPlanning.SysRegistre.Mode_Temps_Transition Then Return False
            Dim l_colRegles As List(Of dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow) = _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.Select("", "", DataViewRowState.CurrentRows) _
                .Cast(Of dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow).Where(Function(r) p_colMachines.Contains(r.COD_RESSOURCE) AndAlso r.NUM_ELEMENT_TECHNIQUE >= 1 AndAlso r.NUM_ELEMENT_TECHNIQUE <= NB_NIVEAUX _
                    AndAlso ((Not r.IsFLAG_ACTIVE_MATRICE_TRANSITIONNull AndAlso r.FLAG_ACTIVE_MATRICE_TRANSITION) OrElse (Not r.IsFLAG_ACTIVE_DUREE_TRANSITION_FIXENull AndAlso r.FLAG_ACTIVE_DUREE_TRANSITION_FIXE))).ToList
            If l_colRegles.Count = 0 Then Return False

            For Each l_oRegle As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow In l_colRegles
                Dim l_intNum As Integer = l_oRegle.NUM_ELEMENT_TECHNIQUE
                ' Les éléments du niveau, dans le même ordre pour chaque machine
                Dim l_colCodes As New SortedSet(Of String)
                For Each l_oElement As dsElementTechnique.ELEMENT_TECHNIQUERow In _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select("NUM_ELEMENT_TECHNIQUE = " & l_intNum.ToString, "", DataViewRowState.CurrentRows)
                    l_colCodes.Add(l_oElement.COD_ELEMENT_TECHNIQUE)
                Next
                For Each l_oElement As dsTache.TACHE_ELEMENT_TECHNIQUERow In _oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE.Select("NUM_ELEMENT_TECHNIQUE = " & l_intNum.ToString, "", DataViewRowState.CurrentRows)
                    If Not l_oElement.IsCOD_ELEMENT_TECHNIQUENull Then l_colCodes.Add(l_oElement.COD_ELEMENT_TECHNIQUE)
                Next
                For Each l_strCode As String In l_colCodes
                    _oAtelier.ajouterElement(l_oRegle.COD_RESSOURCE, l_intNum - 1, l_strCode)
                Next
                If Not l_oRegle.IsFLAG_ACTIVE_MATRICE_TRANSITIONNull AndAlso l_oRegle.FLAG_ACTIVE_MATRICE_TRANSITION Then
                    For Each l_oMatrice As dsMatriceTransition.MATRICE_TRANSITIONRow In _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.Select("", "", DataViewRowState.CurrentRows)
                        If l_oMatrice.COD_RESSOURCE = l_oRegle.COD_RESSOURCE AndAlso l_oMatrice.NUM_ELEMENT_TECHNIQUE = l_intNum AndAlso Not l_oMatrice.IsDUREE_TRANSITIONNull _
                           AndAlso l_colCodes.Contains(l_oMatrice.COD_ELEMENT_TECHNIQUE_PREC) AndAlso l_colCodes.Contains(l_oMatrice.COD_ELEMENT_TECHNIQUE_SUIV) Then
                            _oAtelier.ajouterSetup(l_oRegle.COD_RESSOURCE, l_intNum - 1, l_oMatrice.COD_ELEMENT_TECHNIQUE_PREC, l_oMatrice.COD_ELEMENT_TECHNIQUE_SUIV, l_oMatrice.DUREE_TRANSITION)
                        End If
                    Next
                End If
                If Not l_oRegle.IsFLAG_ACTIVE_DUREE_TRANSITION_FIXENull AndAlso l_oRegle.FLAG_ACTIVE_DUREE_TRANSITION_FIXE AndAlso Not l_oRegle.IsDUREE_TRANSITION_FIXENull Then
                    _oAtelier.ajouterSetupFixe(l_oRegle.COD_RESSOURCE, l_intNum - 1, l_oRegle.DUREE_TRANSITION_FIXE)
                End If
            Next
            Return True
        End Function

        Private Function f_Calendrier(ByVal p_strRessource As String) As String
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_strRessource)
            If l_oRessource Is Nothing OrElse l_oRessource.IsCOD_CALENDRIERNull Then Return String.Empty
            Return l_oRessource.COD_CALENDRIER
        End Function

        ' Temps de l'ordonnanceur d'une date (minutes depuis l'origine)
        Private Function f_Temps(ByVal p_dte As Date) As Integer
            Return CInt(Math.Floor((p_dte - _dteOrigine).TotalMinutes))
        End Function

        ''' <summary>
        ''' Périodes triées et fusionnées, en temps de l'ordonnanceur (à partir de 0).
        ''' </summary>
        Private Function f_Fusionner(ByVal p_colPeriodes As List(Of Date())) As List(Of Integer())
            Dim l_col As New List(Of Integer())
            For Each l_tab As Date() In p_colPeriodes.OrderBy(Function(p) p(0))
                Dim l_intDebut As Integer = Math.Max(0, f_Temps(l_tab(0)))
                Dim l_intFin As Integer = f_Temps(l_tab(1))
                If l_intFin <= l_intDebut Then Continue For
                If l_col.Count > 0 AndAlso l_intDebut <= l_col(l_col.Count - 1)(1) Then
                    l_col(l_col.Count - 1)(1) = Math.Max(l_col(l_col.Count - 1)(1), l_intFin)
                Else
                    l_col.Add(New Integer() {l_intDebut, l_intFin})
                End If
            Next
            Return l_col
        End Function

        ' Tâche placée sur une ressource connue
        Private Function f_Sur_Ressource(ByVal p_oTache As dsTache.TACHERow) As Boolean
            If Not ClaAppPlanning.f_Planifiee(p_oTache) OrElse p_oTache.IsDATE_DEBUT_TACHENull OrElse p_oTache.IsDATE_FIN_TACHENull Then Return False
            Return _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_oTache.COD_RESSOURCE) IsNot Nothing
        End Function

        ' Tâche qui ne bouge pas : verrouillée, terminée ou commencée avant l'ordonnancement
        Private Function f_Fixe(ByVal p_oTache As dsTache.TACHERow) As Boolean
            Return ClaAppPlanning.f_Fixe(p_oTache) OrElse ClaAppPlanning.f_Debut(p_oTache) < _dteOrigine
        End Function

#End Region

    End Class

End Namespace
