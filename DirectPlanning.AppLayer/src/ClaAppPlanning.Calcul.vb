Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Alertes d'une tâche (TACHE.NUM_ALERTE_TACHE), cumulables.
    ''' </summary>
    <Flags()> _
    Public Enum eAlerteTache
        Aucune = 0
        ' La tâche commence avant sa date de début au plus tôt
        TropTot = 1
        ' La tâche finit après sa date de fin au plus tard
        TropTard = 2
        ' La tâche finit trop près de sa date de fin au plus tard
        RisqueTropTard = 4
    End Enum

    ''' <summary>
    ''' Calcul du planning : l'automate de planification (aide à la planification, calages à
    ''' gauche et à droite, non-chevauchement des tâches d'une ressource), les contraintes des
    ''' liens, les alertes, les durées d'une tâche sur une ressource et les dates limites de l'aide
    ''' à la planification.
    ''' Sur une ressource, les tâches se suivent sans se chevaucher dans l'ordre de leurs dates
    ''' (avec l'aide, chacune après ses prédécesseurs), en temps travaillé du calendrier de la
    ''' ressource ; les tâches verrouillées et terminées
    ''' restent où elles sont. Avec l'aide à la planification, une tâche ne commence ni avant sa
    ''' date au plus tôt (saisie, ou fin de ses prédécesseurs plus le délai du lien) ni avant la
    ''' date de début de l'aide (les tâches qui commencent avant restent où elles sont) ; le calage
    ''' à gauche rapproche chaque tâche de la précédente, le calage à droite pousse les tâches vers
    ''' la date limite choisie.
    ''' </summary>
    Partial Public Class ClaAppPlanning

#Region "Variables"

        ' Nombre maximum de passes de l'automate (contraintes entre ressources)
        Private Const NB_PASSES_MAX As Integer = 50
        ' Type des liens fin-début pris en compte par les contraintes
        Private Const TYPE_LIEN_FIN_DEBUT As Integer = eTypeLien.FIN_DEBUT
        ' Avancement d'une tâche terminée
        Private Const AVANCEMENT_TERMINE As Integer = 100

        Private _oChrono As claAppChronoDP
        ' Calage à droite de la session : -1 selon le registre, 0 suspendu, sinon actif
        Private _intCalageDroite As Integer = -1

#End Region

#Region "Contexte d'un calcul"

        ''' <summary>
        ''' Options et mémoire d'un passage de l'automate : tâches déjà historisées, groupe
        ''' d'historique ouvert par l'automate, dates au plus tôt / au plus tard calculées.
        ''' </summary>
        Private Class claContextePlanif
            Public MajAlertes As ePlanif_MajAlertes = ePlanif_MajAlertes.Non
            Public Historisation As ePlanif_Historisation = ePlanif_Historisation.Non
            Public Activation As ePlanif_ActivationManuelle = ePlanif_ActivationManuelle.Non
            Public Verification As ePlanif_VerifVerrouillees = ePlanif_VerifVerrouillees.Non
            ' Placement sans l'aide à la planification (non-chevauchement seul)
            Public SansAide As Boolean
            ' Tâches données par l'appelant
            Public TachesDonnees As New HashSet(Of Integer)
            Public Historisees As New HashSet(Of Integer)
            Public GroupeOuvert As Boolean
            Public PlusTot As New Dictionary(Of Integer, Date)
            Public PlusTard As New Dictionary(Of Integer, Date)
            ' Rang de chaque tâche dans l'ordre des liens, puis des dates
            Public Rang As New Dictionary(Of Integer, Integer)
        End Class

        ' Nature d'une valeur écrite par le calcul : les dates sont toujours historisées, le reste
        ' (durées, dates limites, alertes) en historisation détaillée.
        Private Enum eNatureEcriture
            Dates
            Contraintes
            Alertes
        End Enum

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Temps de travail des calendriers du planning.
        ''' </summary>
        Public ReadOnly Property Chrono() As claAppChronoDP
            Get
                If _oChrono Is Nothing Then
                    _oChrono = New claAppChronoDP(_oBag, Me)
                    _oChrono.Initialise()
                End If
                Return _oChrono
            End Get
        End Property

        ''' <summary>
        ''' Calage à droite de la session : 0 le suspend (l'ordonnancement, la désactivation de
        ''' l'aide), 1 le reprend quand le registre le demande.
        ''' </summary>
        Public WriteOnly Property CalageDroite() As Integer
            Set(ByVal value As Integer)
                _intCalageDroite = value
            End Set
        End Property

        Private ReadOnly Property f_Aide_Active() As Boolean
            Get
                Return _oSysRegistre.Mode_Aide_Planification
            End Get
        End Property

        Private ReadOnly Property f_Calage_Droite_Actif() As Boolean
            Get
                Return f_Aide_Active AndAlso _oSysRegistre.Mode_Calage_Droite AndAlso _intCalageDroite <> 0
            End Get
        End Property

#End Region

#Region "Automate de planification"

        ''' <summary>
        ''' Replanifie après une modification : la tâche donnée et sa ressource (et la ressource
        ''' p_CodeRessource, celle qu'elle quitte), la ressource seule, ou tout le planning. Les
        ''' ressources des tâches déplacées par leurs liens suivent.
        ''' Lève une claException si la vérification des tâches verrouillées est demandée et que
        ''' deux d'entre elles se chevauchent.
        ''' </summary>
        Public Sub IndusTache_AutomatePlanification(Optional ByVal p_oTache As dsTache.TACHERow = Nothing, _
                                                    Optional ByVal p_CodeRessource As Object = Nothing, _
                                                    Optional ByVal p_eMajAlertes As ePlanif_MajAlertes = ePlanif_MajAlertes.Oui, _
                                                    Optional ByVal p_eHistorisation As ePlanif_Historisation = ePlanif_Historisation.Non, _
                                                    Optional ByVal p_eActivation As ePlanif_ActivationManuelle = ePlanif_ActivationManuelle.Non, _
                                                    Optional ByVal p_eVerification As ePlanif_VerifVerrouillees = ePlanif_VerifVerrouillees.Non)
            Dim l_colTaches As New List(Of dsTache.TACHERow)
            If p_oTache IsNot Nothing Then l_colTaches.Add(p_oTache)
            Dim l_strRessource As String = f_Texte(p_CodeRessource)
            f_Automate(l_colTaches, l_strRessource, p_oTache Is Nothing AndAlso l_strRessource.Length = 0, _
                       f_Contexte(p_eMajAlertes, p_eHistorisation, p_eActivation, p_eVerification))
        End Sub

        ''' <summary>
        ''' Replanifie après la modification des tâches de la collection (TACHERow ou identifiants).
        ''' </summary>
        Public Sub IndusTache_AutomatePlanificationCollection(ByVal p_colTaches As Collection, _
                                                              Optional ByVal p_eMajAlertes As ePlanif_MajAlertes = ePlanif_MajAlertes.Oui, _
                                                              Optional ByVal p_eHistorisation As ePlanif_Historisation = ePlanif_Historisation.Non, _
                                                              Optional ByVal p_eActivation As ePlanif_ActivationManuelle = ePlanif_ActivationManuelle.Non, _
                                                              Optional ByVal p_eVerification As ePlanif_VerifVerrouillees = ePlanif_VerifVerrouillees.Non)
            Dim l_colTaches As New List(Of dsTache.TACHERow)
            If p_colTaches IsNot Nothing Then
                For Each l_oElement As Object In p_colTaches
                    Dim l_oTache As dsTache.TACHERow = f_Tache(l_oElement)
                    If l_oTache IsNot Nothing Then l_colTaches.Add(l_oTache)
                Next
            End If
            f_Automate(l_colTaches, String.Empty, False, f_Contexte(p_eMajAlertes, p_eHistorisation, p_eActivation, p_eVerification))
        End Sub

        ''' <summary>
        ''' Supprime les chevauchements des tâches sur chaque ressource (à l'ouverture du
        ''' planning) : une tâche qui en chevauche une autre passe après elle, sans autre règle de
        ''' l'aide à la planification.
        ''' </summary>
        Public Sub IndusTache_NonChevauchementDesTaches(Optional ByVal p_eMajAlertes As ePlanif_MajAlertes = ePlanif_MajAlertes.Oui, _
                                                        Optional ByVal p_eHistorisation As ePlanif_Historisation = ePlanif_Historisation.Non, _
                                                        Optional ByVal p_eActivation As ePlanif_ActivationManuelle = ePlanif_ActivationManuelle.Non, _
                                                        Optional ByVal p_eVerification As ePlanif_VerifVerrouillees = ePlanif_VerifVerrouillees.Non)
            Dim l_oContexte As claContextePlanif = f_Contexte(p_eMajAlertes, p_eHistorisation, p_eActivation, p_eVerification)
            l_oContexte.SansAide = True
            f_Automate(New List(Of dsTache.TACHERow), String.Empty, True, l_oContexte)
        End Sub

        ''' <summary>
        ''' Aide à la planification et calages désactivés (après un échec de l'automate).
        ''' </summary>
        Public Sub IndusTache_Desactiver_AidePlanif_et_Calage()
            _oSysRegistre.Mode_Aide_Planification = False
            _oSysRegistre.Mode_Calage_Gauche = False
            _oSysRegistre.Mode_Calage_Droite = False
            _intCalageDroite = 0
        End Sub

        Private Function f_Contexte(ByVal p_eMajAlertes As ePlanif_MajAlertes, ByVal p_eHistorisation As ePlanif_Historisation, _
                                    ByVal p_eActivation As ePlanif_ActivationManuelle, ByVal p_eVerification As ePlanif_VerifVerrouillees) As claContextePlanif
            Dim l_oContexte As New claContextePlanif
            l_oContexte.MajAlertes = p_eMajAlertes
            l_oContexte.Historisation = p_eHistorisation
            l_oContexte.Activation = p_eActivation
            l_oContexte.Verification = p_eVerification
            Return l_oContexte
        End Function

        ''' <summary>
        ''' Passe de l'automate : vérification des tâches verrouillées, placement des tâches des
        ''' ressources concernées jusqu'à ce que plus rien ne bouge (les contraintes des liens
        ''' entre ressources sont recalculées à chaque passe), alertes. Les changements vont dans
        ''' le groupe d'historique ouvert, ou dans un groupe de l'automate.
        ''' </summary>
        Private Sub f_Automate(ByVal p_colTaches As List(Of dsTache.TACHERow), ByVal p_strRessource As String, ByVal p_blnToutes As Boolean, ByVal p_oContexte As claContextePlanif)
            For Each l_oTache As dsTache.TACHERow In p_colTaches
                p_oContexte.TachesDonnees.Add(l_oTache.ID_TACHE)
            Next

            ' Ressources concernées (Nothing : toutes)
            Dim l_colRessources As HashSet(Of String) = Nothing
            If Not p_blnToutes Then
                l_colRessources = New HashSet(Of String)
                If p_strRessource.Length > 0 Then l_colRessources.Add(p_strRessource)
                For Each l_oTache As dsTache.TACHERow In p_colTaches
                    If f_Planifiee(l_oTache) Then l_colRessources.Add(l_oTache.COD_RESSOURCE)
                Next
            End If

            If p_oContexte.Verification = ePlanif_VerifVerrouillees.Oui Then f_Verifier_Verrouillees(l_colRessources)

            Try
                ' Tâches à planifier données : leurs dates suivent le calendrier de base.
                If p_oContexte.Activation = ePlanif_ActivationManuelle.NonPlanifies Then
                    For Each l_oTache As dsTache.TACHERow In p_colTaches
                        If claAppChrono.f_Present(l_oTache) AndAlso Not f_Planifiee(l_oTache) AndAlso Not l_oTache.IsDATE_DEBUT_TRANSITIONNull Then
                            f_Placer(p_oContexte, l_oTache, l_oTache.DATE_DEBUT_TRANSITION, f_Valeur(l_oTache, "DUREE_TRANSITION"))
                        End If
                    Next
                End If

                For l_intPasse As Integer = 1 To NB_PASSES_MAX
                    f_Calculer_Contraintes(p_oContexte, Nothing)
                    Dim l_colDeplacees As New List(Of dsTache.TACHERow)
                    For Each l_oGroupe As IGrouping(Of String, dsTache.TACHERow) In f_Taches_Par_Ressource()
                        If l_colRessources Is Nothing OrElse l_colRessources.Contains(l_oGroupe.Key) Then
                            f_Planifier_Ressource(p_oContexte, l_oGroupe.Key, l_oGroupe.ToList, l_colDeplacees)
                        End If
                    Next
                    If l_colDeplacees.Count = 0 OrElse p_oContexte.SansAide OrElse Not f_Aide_Active Then Exit For
                    ' Les successeurs des tâches déplacées sont replanifiés sur leurs ressources.
                    If l_colRessources IsNot Nothing Then
                        For Each l_oTache As dsTache.TACHERow In l_colDeplacees
                            For Each l_oSuccesseur As dsTache.TACHERow In f_Voisins(l_oTache.ID_TACHE, True, False)
                                If f_Planifiee(l_oSuccesseur) Then l_colRessources.Add(l_oSuccesseur.COD_RESSOURCE)
                            Next
                        Next
                    End If
                Next

                If p_oContexte.MajAlertes <> ePlanif_MajAlertes.Non Then
                    f_Calculer_Contraintes(p_oContexte, Nothing)
                    f_Actualiser_Alertes(p_oContexte, p_oContexte.MajAlertes <> ePlanif_MajAlertes.SansCasCompletion)
                End If
            Finally
                If p_oContexte.GroupeOuvert Then _oHistorique.Valider_Groupe()
            End Try
            f_Signaler_Fin_AidePlannification()
        End Sub

        ''' <summary>
        ''' Tâches planifiées et datées des ressources, par ressource.
        ''' </summary>
        Private Function f_Taches_Par_Ressource() As IEnumerable(Of IGrouping(Of String, dsTache.TACHERow))
            Return _dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows).Cast(Of dsTache.TACHERow) _
                   .Where(Function(t) f_Planifiee(t) AndAlso f_Debut(t) <> Date.MinValue).GroupBy(Function(t) t.COD_RESSOURCE)
        End Function

        ''' <summary>
        ''' Place les tâches d'une ressource l'une après l'autre. Le calage à droite les pousse
        ''' d'abord vers la date limite, en partant de la dernière ; le passage en avant les remet
        ''' ensuite dans l'ordre sans chevauchement, au plus tôt de leurs contraintes.
        ''' </summary>
        Private Sub f_Planifier_Ressource(ByVal p_oContexte As claContextePlanif, ByVal p_strRessource As String, _
                                          ByVal p_colTaches As List(Of dsTache.TACHERow), ByVal p_colDeplacees As List(Of dsTache.TACHERow))
            Dim l_blnAide As Boolean = f_Aide_Active AndAlso Not p_oContexte.SansAide
            Dim l_dteDebutAide As Date = _oSysRegistre.Date_Debut_Ordonnancement
            Dim l_colOrdre As List(Of dsTache.TACHERow) = p_colTaches.OrderBy(Function(t) f_Debut(t)).ThenBy(Function(t) t.ID_TACHE).ToList
            ' Avec l'aide, une tâche passe après ses prédécesseurs, même placée avant eux
            If l_blnAide Then l_colOrdre = l_colOrdre.OrderBy(Function(t) p_oContexte.Rang(t.ID_TACHE)).ToList

            ' Tâches qui ne bougent pas : verrouillées, terminées, et avec l'aide celles d'avant la
            ' date de début de l'aide.
            Dim l_colFixes As New HashSet(Of Integer)
            For Each l_oTache As dsTache.TACHERow In l_colOrdre
                If f_Fixe(l_oTache) OrElse (l_blnAide AndAlso f_Debut(l_oTache) < l_dteDebutAide) Then l_colFixes.Add(l_oTache.ID_TACHE)
            Next
            Dim l_colPeriodesFixes As List(Of Date()) = l_colOrdre.Where(Function(t) l_colFixes.Contains(t.ID_TACHE)) _
                                                        .Select(Function(t) New Date() {f_Debut(t), f_Fin(t)}).ToList

            ' Transitions : elles dépendent de la tâche qui précède sur la ressource.
            Dim l_dicTransitions As New Dictionary(Of Integer, Integer)
            Dim l_oPrecedente As dsTache.TACHERow = Nothing
            For Each l_oTache As dsTache.TACHERow In l_colOrdre
                If Not l_colFixes.Contains(l_oTache.ID_TACHE) Then l_dicTransitions(l_oTache.ID_TACHE) = f_Transition(l_oPrecedente, l_oTache, p_strRessource)
                l_oPrecedente = l_oTache
            Next

            If l_blnAide AndAlso f_Calage_Droite_Actif Then f_Caler_Droite(p_oContexte, l_colOrdre, l_colFixes, l_colPeriodesFixes, l_dicTransitions, p_colDeplacees)

            Dim l_blnCalageGauche As Boolean = l_blnAide AndAlso _oSysRegistre.Mode_Calage_Gauche AndAlso Not f_Calage_Droite_Actif
            Dim l_dteCurseur As Date = Date.MinValue
            For Each l_oTache As dsTache.TACHERow In l_colOrdre
                If l_colFixes.Contains(l_oTache.ID_TACHE) Then Continue For
                Dim l_dteBorne As Date = Date.MinValue
                If l_blnAide Then l_dteBorne = f_Max(f_Plus_Tot(p_oContexte, l_oTache), l_dteDebutAide)
                Dim l_dteCandidat As Date = l_dteBorne
                If Not ((l_blnCalageGauche OrElse claAppGestionCalendrier.f_Drapeau(l_oTache, "SUP_TACHE_A_CALER")) AndAlso l_blnAide AndAlso f_Peut_Avancer(p_oContexte, l_oTache)) Then
                    l_dteCandidat = f_Max(l_dteCandidat, f_Debut(l_oTache))
                End If
                l_dteCandidat = f_Max(l_dteCandidat, l_dteCurseur)
                Dim l_dteDebut As Date = f_Premier_Creneau(l_oTache, l_dteCandidat, l_dicTransitions(l_oTache.ID_TACHE), l_colPeriodesFixes)
                If f_Placer(p_oContexte, l_oTache, l_dteDebut, l_dicTransitions(l_oTache.ID_TACHE)) Then p_colDeplacees.Add(l_oTache)
                l_dteCurseur = f_Fin(l_oTache)
            Next
        End Sub

        ''' <summary>
        ''' Calage à droite : de la dernière tâche à la première, chacune finit au plus tard à sa
        ''' limite (date de fin de l'aide, ou fin de la semaine ou du jour de sa fin selon
        ''' l'option), avant la tâche suivante, avant sa date de fin au plus tard et avant ses
        ''' successeurs, sans commencer avant ses contraintes.
        ''' </summary>
        Private Sub f_Caler_Droite(ByVal p_oContexte As claContextePlanif, ByVal p_colOrdre As List(Of dsTache.TACHERow), ByVal p_colFixes As HashSet(Of Integer), _
                                   ByVal p_colPeriodesFixes As List(Of Date()), ByVal p_dicTransitions As Dictionary(Of Integer, Integer), _
                                   ByVal p_colDeplacees As List(Of dsTache.TACHERow))
            Dim l_dteCurseur As Date = Date.MaxValue
            For l_intIndex As Integer = p_colOrdre.Count - 1 To 0 Step -1
                Dim l_oTache As dsTache.TACHERow = p_colOrdre(l_intIndex)
                If p_colFixes.Contains(l_oTache.ID_TACHE) Then
                    l_dteCurseur = f_Min(l_dteCurseur, f_Debut(l_oTache))
                    Continue For
                End If
                Dim l_strCalendrier As String = Chrono.Code_Calendrier(l_oTache)
                Dim l_intDuree As Integer = p_dicTransitions(l_oTache.ID_TACHE) + f_Valeur(l_oTache, "DUREE_TACHE_PLANIFIEE")
                Dim l_dteLimite As Date = f_Min(f_Limite_Droite(l_oTache), l_dteCurseur)
                If p_oContexte.PlusTard.ContainsKey(l_oTache.ID_TACHE) Then l_dteLimite = f_Min(l_dteLimite, p_oContexte.PlusTard(l_oTache.ID_TACHE))
                For Each l_oLien As dsLien.LIENRow In f_Liens(l_oTache.ID_TACHE, True)
                    Dim l_oSuccesseur As dsTache.TACHERow = _dsTache.TACHE.FindByID_TACHE(l_oLien.ID_TACHE_DESTINATION)
                    If claAppChrono.f_Present(l_oSuccesseur) AndAlso f_Planifiee(l_oSuccesseur) Then l_dteLimite = f_Min(l_dteLimite, f_Debut(l_oSuccesseur).AddMinutes(-f_Valeur(l_oLien, "DUREE_LIEN")))
                Next

                ' Dernier créneau qui finit avant la limite, hors des tâches fixes
                Dim l_dteDebut As Date
                Dim l_intGarde As Integer = 0
                Do
                    Dim l_dteFin As Date = Chrono.f_Fin_Periode_Precedente(l_dteLimite, l_strCalendrier)
                    l_dteDebut = Chrono.Calendrier_AddDuration(l_dteFin, -l_intDuree, l_strCalendrier)
                    Dim l_dteDebutChevauche As Date = Date.MaxValue
                    For Each l_tabPeriode As Date() In p_colPeriodesFixes
                        If l_tabPeriode(0) < l_dteFin AndAlso l_tabPeriode(1) > l_dteDebut Then l_dteDebutChevauche = f_Min(l_dteDebutChevauche, l_tabPeriode(0))
                    Next
                    If l_dteDebutChevauche = Date.MaxValue Then Exit Do
                    l_dteLimite = l_dteDebutChevauche
                    l_intGarde += 1
                Loop While l_intGarde < p_colPeriodesFixes.Count + 1

                ' Jamais avant ses contraintes (le passage en avant défera un éventuel chevauchement)
                If f_Aide_Active Then l_dteDebut = f_Max(l_dteDebut, f_Max(f_Plus_Tot(p_oContexte, l_oTache), _oSysRegistre.Date_Debut_Ordonnancement))
                If f_Placer(p_oContexte, l_oTache, Chrono.Calendrier_GetStartOfNextWorktime(l_dteDebut, l_strCalendrier), p_dicTransitions(l_oTache.ID_TACHE)) Then p_colDeplacees.Add(l_oTache)
                l_dteCurseur = f_Debut(l_oTache)
            Next
        End Sub

        ''' <summary>
        ''' Limite du calage à droite d'une tâche : la date de fin de l'aide à la planification
        ''' (option 0), la fin de la semaine (option 1) ou du jour (option 2) où elle finit.
        ''' </summary>
        Private Function f_Limite_Droite(ByVal p_oTache As dsTache.TACHERow) As Date
            Select Case _oSysRegistre.Option_Calage_Droite
                Case 1
                    Return DateTimeTools.GetFirstDayOfWeek(f_Fin(p_oTache)).AddDays(7)
                Case 2
                    Return f_Fin(p_oTache).Date.AddDays(1)
                Case Else
                    Return _oSysRegistre.Date_Fin_Ordonnancement
            End Select
        End Function

        ''' <summary>
        ''' Premier début de transition, à partir de p_dteCandidat, où la tâche tient sans
        ''' chevaucher une tâche fixe de la ressource.
        ''' </summary>
        Private Function f_Premier_Creneau(ByVal p_oTache As dsTache.TACHERow, ByVal p_dteCandidat As Date, ByVal p_intTransition As Integer, ByVal p_colPeriodesFixes As List(Of Date())) As Date
            Dim l_strCalendrier As String = Chrono.Code_Calendrier(p_oTache)
            Dim l_dteCandidat As Date = p_dteCandidat
            For l_intGarde As Integer = 0 To p_colPeriodesFixes.Count
                Dim l_dteDebut As Date = Chrono.Calendrier_GetStartOfNextWorktime(l_dteCandidat, l_strCalendrier)
                Dim l_dteDebutTache As Date = Nothing
                Dim l_dteFin As Date = Nothing
                Chrono.Dates_Tache(p_oTache, l_dteDebut, p_intTransition, l_dteDebutTache, l_dteFin)
                Dim l_dteFinChevauche As Date = Date.MinValue
                For Each l_tabPeriode As Date() In p_colPeriodesFixes
                    If l_tabPeriode(0) < l_dteFin AndAlso l_tabPeriode(1) > l_dteDebut Then l_dteFinChevauche = f_Max(l_dteFinChevauche, l_tabPeriode(1))
                Next
                If l_dteFinChevauche = Date.MinValue Then Return l_dteDebut
                l_dteCandidat = l_dteFinChevauche
            Next
            Return Chrono.Calendrier_GetStartOfNextWorktime(l_dteCandidat, l_strCalendrier)
        End Function

        ''' <summary>
        ''' Ecrit la transition et les dates de la tâche dont la transition commence à
        ''' p_dteDebutTransition ; vrai si ses dates ont changé.
        ''' </summary>
        Private Function f_Placer(ByVal p_oContexte As claContextePlanif, ByVal p_oTache As dsTache.TACHERow, ByVal p_dteDebutTransition As Date, ByVal p_intTransition As Integer) As Boolean
            Dim l_dteDebut As Date = Nothing
            Dim l_dteFin As Date = Nothing
            Chrono.Dates_Tache(p_oTache, p_dteDebutTransition, p_intTransition, l_dteDebut, l_dteFin)
            Dim l_blnDeplacee As Boolean = False
            l_blnDeplacee = f_Ecrire(p_oContexte, p_oTache, "DATE_DEBUT_TRANSITION", p_dteDebutTransition, eNatureEcriture.Dates) Or l_blnDeplacee
            l_blnDeplacee = f_Ecrire(p_oContexte, p_oTache, "DATE_DEBUT_TACHE", l_dteDebut, eNatureEcriture.Dates) Or l_blnDeplacee
            l_blnDeplacee = f_Ecrire(p_oContexte, p_oTache, "DATE_FIN_TACHE", l_dteFin, eNatureEcriture.Dates) Or l_blnDeplacee
            f_Ecrire(p_oContexte, p_oTache, "DUREE_TRANSITION", p_intTransition, eNatureEcriture.Dates)
            f_Ecrire(p_oContexte, p_oTache, "DUREE_TACHE_PLANIFIEE_MAJOREE", p_intTransition + f_Valeur(p_oTache, "DUREE_TACHE_PLANIFIEE"), eNatureEcriture.Dates)
            If f_Planifiee(p_oTache) Then f_Ecrire(p_oContexte, p_oTache, "SUP_COD_CALENDRIER", Chrono.Code_Calendrier(p_oTache), eNatureEcriture.Dates)
            Return l_blnDeplacee
        End Function

        ''' <summary>
        ''' Une tâche peut-elle être avancée (placée avant sa date actuelle) ? Non pour les tâches
        ''' placées à la main (activation manuelle), ni pour aucune tâche sans avance (après une
        ''' annulation).
        ''' </summary>
        Private Function f_Peut_Avancer(ByVal p_oContexte As claContextePlanif, ByVal p_oTache As dsTache.TACHERow) As Boolean
            Select Case p_oContexte.Activation
                Case ePlanif_ActivationManuelle.SansAvance_SansArret
                    Return False
                Case ePlanif_ActivationManuelle.Oui
                    Return Not p_oContexte.TachesDonnees.Contains(p_oTache.ID_TACHE)
                Case Else
                    Return True
            End Select
        End Function

        ''' <summary>
        ''' Durée de transition avant la tâche sur la ressource (temps de transition actifs, durée
        ''' non imposée) : pour chaque élément technique de la ressource, la durée de la matrice de
        ''' transition entre l'élément de la tâche précédente et celui de la tâche, plus la durée
        ''' fixe quand ils diffèrent. Sinon, la transition de la tâche ne change pas.
        ''' </summary>
        Private Function f_Transition(ByVal p_oPrecedente As dsTache.TACHERow, ByVal p_oTache As dsTache.TACHERow, ByVal p_strRessource As String) As Integer
            Dim l_intActuelle As Integer = f_Valeur(p_oTache, "DUREE_TRANSITION")
            If Not _oSysRegistre.Mode_Temps_Transition OrElse claAppGestionCalendrier.f_Drapeau(p_oTache, "FLAG_IMPOSE_DUREE_TRANSITION_IMPOSEE") Then Return l_intActuelle
            If p_oPrecedente Is Nothing Then Return 0
            Dim l_intTotal As Integer = 0
            For Each l_oElement As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow In _dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.Select("", "", DataViewRowState.CurrentRows)
                If l_oElement.COD_RESSOURCE <> p_strRessource Then Continue For
                Dim l_strAvant As String = f_Element_Technique(p_oPrecedente.ID_TACHE, l_oElement.NUM_ELEMENT_TECHNIQUE)
                Dim l_strApres As String = f_Element_Technique(p_oTache.ID_TACHE, l_oElement.NUM_ELEMENT_TECHNIQUE)
                If l_strAvant.Length = 0 AndAlso l_strApres.Length = 0 Then Continue For
                If l_strAvant.Length > 0 AndAlso l_strApres.Length > 0 AndAlso claAppGestionCalendrier.f_Drapeau(l_oElement, "FLAG_ACTIVE_MATRICE_TRANSITION") Then
                    Dim l_oMatrice As dsMatriceTransition.MATRICE_TRANSITIONRow = _dsMatriceTransition.MATRICE_TRANSITION.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE_PRECCOD_ELEMENT_TECHNIQUE_SUIV(p_strRessource, l_oElement.NUM_ELEMENT_TECHNIQUE, l_strAvant, l_strApres)
                    If claAppChrono.f_Present(l_oMatrice) Then l_intTotal += f_Valeur(l_oMatrice, "DUREE_TRANSITION")
                End If
                If l_strAvant <> l_strApres AndAlso claAppGestionCalendrier.f_Drapeau(l_oElement, "FLAG_ACTIVE_DUREE_TRANSITION_FIXE") Then l_intTotal += f_Valeur(l_oElement, "DUREE_TRANSITION_FIXE")
            Next
            Return l_intTotal
        End Function

        ''' <summary>
        ''' Code de l'élément technique n° p_intNumero de la tâche (chaîne vide sans élément).
        ''' </summary>
        Private Function f_Element_Technique(ByVal p_intIdTache As Integer, ByVal p_intNumero As Integer) As String
            Dim l_oElement As dsTache.TACHE_ELEMENT_TECHNIQUERow = _dsTache.TACHE_ELEMENT_TECHNIQUE.FindByID_TACHENUM_ELEMENT_TECHNIQUE(p_intIdTache, p_intNumero)
            If Not claAppChrono.f_Present(l_oElement) OrElse l_oElement.IsCOD_ELEMENT_TECHNIQUENull Then Return String.Empty
            Return l_oElement.COD_ELEMENT_TECHNIQUE
        End Function

        ''' <summary>
        ''' Deux tâches fixes (verrouillées ou terminées) d'une même ressource se chevauchent :
        ''' l'automate ne peut pas les départager.
        ''' </summary>
        Private Sub f_Verifier_Verrouillees(ByVal p_colRessources As HashSet(Of String))
            For Each l_oGroupe As IGrouping(Of String, dsTache.TACHERow) In f_Taches_Par_Ressource()
                If p_colRessources IsNot Nothing AndAlso Not p_colRessources.Contains(l_oGroupe.Key) Then Continue For
                Dim l_colFixes As List(Of dsTache.TACHERow) = l_oGroupe.Where(Function(t) f_Fixe(t)).OrderBy(Function(t) f_Debut(t)).ToList
                For i As Integer = 1 To l_colFixes.Count - 1
                    If f_Debut(l_colFixes(i)) < f_Fin(l_colFixes(i - 1)) Then
                        Throw New claException(String.Format("Les tâches verrouillées {0} et {1} se chevauchent sur la ressource '{2}' : le planning ne peut pas être recalculé.", _
                                                             l_colFixes(i - 1).ID_TACHE, l_colFixes(i).ID_TACHE, l_oGroupe.Key), "ClaAppPlanning.IndusTache_AutomatePlanification")
                    End If
                Next
            Next
        End Sub

#End Region

#Region "Solution de l'ordonnancement"

        ''' <summary>
        ''' Place les tâches d'une solution de l'ordonnancement (ressource et début de chacune ;
        ''' durées recalculées sur une autre ressource), puis supprime les chevauchements des
        ''' ressources touchées et met les alertes à jour ; le tout dans le groupe d'historique
        ''' ouvert, sinon dans un groupe "Ordonnancement" : une seule action à défaire.
        ''' </summary>
        Friend Sub f_Appliquer_Solution(ByVal p_dicPositions As Dictionary(Of Integer, KeyValuePair(Of String, Date)))
            Dim l_oContexte As claContextePlanif = f_Contexte(ePlanif_MajAlertes.Oui, ePlanif_Historisation.Oui, ePlanif_ActivationManuelle.Non, ePlanif_VerifVerrouillees.Non)
            l_oContexte.SansAide = True
            Dim l_blnGroupe As Boolean = Not _oHistorique.Groupe_En_Cours
            If l_blnGroupe Then _oHistorique.Ajouter_Groupe("Ordonnancement", eTypeGroupeHistorique.Ordonnancement, eTypeActionGroupeHistorique.Aucune, Nothing, Nothing)
            Try
                Dim l_colTaches As New List(Of dsTache.TACHERow)
                For Each l_oPosition As KeyValuePair(Of Integer, KeyValuePair(Of String, Date)) In p_dicPositions
                    Dim l_oTache As dsTache.TACHERow = f_Tache(l_oPosition.Key)
                    If l_oTache Is Nothing Then Continue For
                    If l_oTache.COD_RESSOURCE <> l_oPosition.Value.Key Then
                        Dim l_oAncienne As dsRessource.RESSOURCERow = _dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_oTache.COD_RESSOURCE)
                        Dim l_oNouvelle As dsRessource.RESSOURCERow = _dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_oPosition.Value.Key)
                        Dim l_intDuree As Integer = IndusTache_CalculerDuree(l_oTache, l_oAncienne, l_oNouvelle)
                        Dim l_intReglage As Integer = IndusTache_getDureeReglage(l_oTache, l_oAncienne, l_oNouvelle)
                        f_Ecrire(l_oContexte, l_oTache, "COD_RESSOURCE", l_oNouvelle.COD_RESSOURCE, eNatureEcriture.Dates)
                        f_Ecrire(l_oContexte, l_oTache, "COD_GROUPE_RESSOURCE", If(l_oNouvelle.IsCOD_GROUPE_RESSOURCENull, Nothing, l_oNouvelle.COD_GROUPE_RESSOURCE), eNatureEcriture.Dates)
                        f_Ecrire(l_oContexte, l_oTache, "DUREE_TACHE_PLANIFIEE", l_intDuree, eNatureEcriture.Dates)
                        f_Ecrire(l_oContexte, l_oTache, "DUREE_REGLAGE_PLANIFIEE", l_intReglage, eNatureEcriture.Dates)
                    End If
                    f_Placer(l_oContexte, l_oTache, l_oPosition.Value.Value, f_Valeur(l_oTache, "DUREE_TRANSITION"))
                    l_colTaches.Add(l_oTache)
                Next
                f_Automate(l_colTaches, String.Empty, False, l_oContexte)
            Finally
                If l_blnGroupe Then _oHistorique.Valider_Groupe()
            End Try
        End Sub

#End Region

#Region "Contraintes des liens"

        ''' <summary>
        ''' Recalcule les dates au plus tôt et au plus tard des tâches reliées à la tâche (un
        ''' TACHERow ou un identifiant) par des liens : un successeur ne commence pas avant la fin
        ''' de son prédécesseur plus le délai du lien, un prédécesseur finit avant le début au plus
        ''' tard de son successeur moins le délai. L'automate déplace ensuite les tâches.
        ''' </summary>
        Public Sub IndusTache_PropagerContraintes(ByVal p_Tache As Object)
            Dim l_oTache As dsTache.TACHERow = f_Tache(p_Tache)
            If l_oTache Is Nothing Then Exit Sub
            ' Tâches reliées, de proche en proche
            Dim l_colCibles As New HashSet(Of Integer)
            Dim l_colAVoir As New Queue(Of Integer)
            l_colAVoir.Enqueue(l_oTache.ID_TACHE)
            l_colCibles.Add(l_oTache.ID_TACHE)
            While l_colAVoir.Count > 0
                For Each l_oVoisin As dsTache.TACHERow In f_Voisins(l_colAVoir.Dequeue, True, True)
                    If l_colCibles.Add(l_oVoisin.ID_TACHE) Then l_colAVoir.Enqueue(l_oVoisin.ID_TACHE)
                Next
            End While
            f_Calculer_Contraintes(New claContextePlanif, l_colCibles)
        End Sub

        ''' <summary>
        ''' Dates au plus tôt et au plus tard de toutes les tâches (dans le contexte), écrites sur
        ''' les tâches cibles (toutes si p_colCibles est Nothing) ; une tâche prise dans un cycle de
        ''' liens a une alerte de cycle.
        ''' </summary>
        Private Sub f_Calculer_Contraintes(ByVal p_oContexte As claContextePlanif, ByVal p_colCibles As HashSet(Of Integer))
            Dim l_colTaches As List(Of dsTache.TACHERow) = _dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows).Cast(Of dsTache.TACHERow).ToList
            Dim l_colLiens As List(Of dsLien.LIENRow) = _dsLien.LIEN.Select("", "", DataViewRowState.CurrentRows).Cast(Of dsLien.LIENRow) _
                                                       .Where(Function(l) l.TYPE_LIEN = TYPE_LIEN_FIN_DEBUT).ToList
            Dim l_dicTaches As Dictionary(Of Integer, dsTache.TACHERow) = l_colTaches.ToDictionary(Function(t) t.ID_TACHE)
            l_colLiens.RemoveAll(Function(l) Not l_dicTaches.ContainsKey(l.ID_TACHE_SOURCE) OrElse Not l_dicTaches.ContainsKey(l.ID_TACHE_DESTINATION))
            Dim l_colSortants As ILookup(Of Integer, dsLien.LIENRow) = l_colLiens.ToLookup(Function(l) l.ID_TACHE_SOURCE)
            Dim l_colEntrants As ILookup(Of Integer, dsLien.LIENRow) = l_colLiens.ToLookup(Function(l) l.ID_TACHE_DESTINATION)

            ' Ordre topologique, la tâche prête qui commence le plus tôt d'abord ; les tâches d'un
            ' cycle restent à la fin
            Dim l_dicEntrants As New Dictionary(Of Integer, Integer)
            For Each l_oTache As dsTache.TACHERow In l_colTaches
                l_dicEntrants(l_oTache.ID_TACHE) = 0
            Next
            For Each l_oLien As dsLien.LIENRow In l_colLiens
                l_dicEntrants(l_oLien.ID_TACHE_DESTINATION) += 1
            Next
            Dim l_colOrdre As New List(Of Integer)
            Dim l_colPretes As New SortedSet(Of Tuple(Of Date, Integer))(l_dicEntrants.Where(Function(k) k.Value = 0).Select(Function(k) Tuple.Create(f_Debut(l_dicTaches(k.Key)), k.Key)))
            While l_colPretes.Count > 0
                Dim l_intId As Integer = l_colPretes.Min.Item2
                l_colPretes.Remove(l_colPretes.Min)
                l_colOrdre.Add(l_intId)
                For Each l_oLien As dsLien.LIENRow In l_colSortants(l_intId)
                    l_dicEntrants(l_oLien.ID_TACHE_DESTINATION) -= 1
                    If l_dicEntrants(l_oLien.ID_TACHE_DESTINATION) = 0 Then l_colPretes.Add(Tuple.Create(f_Debut(l_dicTaches(l_oLien.ID_TACHE_DESTINATION)), l_oLien.ID_TACHE_DESTINATION))
                Next
            End While
            Dim l_colCycle As New HashSet(Of Integer)(l_dicEntrants.Where(Function(k) k.Value > 0).Select(Function(k) k.Key))
            l_colOrdre.AddRange(l_colCycle.OrderBy(Function(i) f_Debut(l_dicTaches(i))).ThenBy(Function(i) i))
            p_oContexte.Rang.Clear()
            For l_intRang As Integer = 0 To l_colOrdre.Count - 1
                p_oContexte.Rang(l_colOrdre(l_intRang)) = l_intRang
            Next

            ' Au plus tôt : fin des prédécesseurs plus le délai
            p_oContexte.PlusTot.Clear()
            For Each l_intId As Integer In l_colOrdre
                Dim l_oTache As dsTache.TACHERow = l_dicTaches(l_intId)
                Dim l_oCalcule As Object = Nothing
                For Each l_oLien As dsLien.LIENRow In l_colEntrants(l_intId)
                    Dim l_oPredecesseur As dsTache.TACHERow = l_dicTaches(l_oLien.ID_TACHE_SOURCE)
                    If l_oPredecesseur.IsDATE_FIN_TACHENull Then Continue For
                    Dim l_dte As Date = l_oPredecesseur.DATE_FIN_TACHE.AddMinutes(f_Valeur(l_oLien, "DUREE_LIEN"))
                    If l_oCalcule Is Nothing OrElse l_dte > CDate(l_oCalcule) Then l_oCalcule = l_dte
                Next
                Dim l_oReelle As Object = f_Max_Null(f_Date(l_oTache, "DATE_DEBUT_PLUS_TOT_SAISIE"), l_oCalcule)
                If l_oReelle IsNot Nothing Then p_oContexte.PlusTot(l_intId) = CDate(l_oReelle)
                If p_colCibles Is Nothing OrElse p_colCibles.Contains(l_intId) Then
                    f_Ecrire(p_oContexte, l_oTache, "DATE_DEBUT_PLUS_TOT_CALCULEE", l_oCalcule, eNatureEcriture.Contraintes)
                    f_Ecrire(p_oContexte, l_oTache, "DATE_DEBUT_PLUS_TOT_REELLE", l_oReelle, eNatureEcriture.Contraintes)
                    f_Ecrire(p_oContexte, l_oTache, "NUM_ALERTE_CYCLE", If(l_colCycle.Contains(l_intId), 1, 0), eNatureEcriture.Alertes)
                End If
            Next

            ' Au plus tard : début au plus tard des successeurs moins le délai
            p_oContexte.PlusTard.Clear()
            For l_intIndex As Integer = l_colOrdre.Count - 1 To 0 Step -1
                Dim l_intId As Integer = l_colOrdre(l_intIndex)
                Dim l_oTache As dsTache.TACHERow = l_dicTaches(l_intId)
                Dim l_oCalcule As Object = Nothing
                For Each l_oLien As dsLien.LIENRow In l_colSortants(l_intId)
                    If Not p_oContexte.PlusTard.ContainsKey(l_oLien.ID_TACHE_DESTINATION) Then Continue For
                    Dim l_oSuccesseur As dsTache.TACHERow = l_dicTaches(l_oLien.ID_TACHE_DESTINATION)
                    Dim l_dte As Date = Chrono.Calendrier_AddDuration(p_oContexte.PlusTard(l_oLien.ID_TACHE_DESTINATION), -f_Valeur(l_oSuccesseur, "DUREE_TACHE_PLANIFIEE_MAJOREE"), Chrono.Code_Calendrier(l_oSuccesseur)) _
                                        .AddMinutes(-f_Valeur(l_oLien, "DUREE_LIEN"))
                    If l_oCalcule Is Nothing OrElse l_dte < CDate(l_oCalcule) Then l_oCalcule = l_dte
                Next
                Dim l_oReelle As Object = f_Min_Null(f_Date(l_oTache, "DATE_FIN_PLUS_TARD_SAISIE"), l_oCalcule)
                If l_oReelle IsNot Nothing Then p_oContexte.PlusTard(l_intId) = CDate(l_oReelle)
                If p_colCibles Is Nothing OrElse p_colCibles.Contains(l_intId) Then
                    f_Ecrire(p_oContexte, l_oTache, "DATE_FIN_PLUS_TARD_CALCULEE", l_oCalcule, eNatureEcriture.Contraintes)
                    f_Ecrire(p_oContexte, l_oTache, "DATE_FIN_AU_PLUS_TARD_REELLE", l_oReelle, eNatureEcriture.Contraintes)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Successeurs et/ou prédécesseurs (liens fin-début) de la tâche.
        ''' </summary>
        Private Function f_Voisins(ByVal p_intIdTache As Integer, ByVal p_blnSuccesseurs As Boolean, ByVal p_blnPredecesseurs As Boolean) As List(Of dsTache.TACHERow)
            Dim l_col As New List(Of dsTache.TACHERow)
            If p_blnSuccesseurs Then
                For Each l_oLien As dsLien.LIENRow In f_Liens(p_intIdTache, True)
                    Dim l_oTache As dsTache.TACHERow = _dsTache.TACHE.FindByID_TACHE(l_oLien.ID_TACHE_DESTINATION)
                    If claAppChrono.f_Present(l_oTache) Then l_col.Add(l_oTache)
                Next
            End If
            If p_blnPredecesseurs Then
                For Each l_oLien As dsLien.LIENRow In f_Liens(p_intIdTache, False)
                    Dim l_oTache As dsTache.TACHERow = _dsTache.TACHE.FindByID_TACHE(l_oLien.ID_TACHE_SOURCE)
                    If claAppChrono.f_Present(l_oTache) Then l_col.Add(l_oTache)
                Next
            End If
            Return l_col
        End Function

        ''' <summary>
        ''' Liens fin-début partant de la tâche (p_blnSortants) ou y arrivant.
        ''' </summary>
        Private Function f_Liens(ByVal p_intIdTache As Integer, ByVal p_blnSortants As Boolean) As IEnumerable(Of dsLien.LIENRow)
            Dim l_strColonne As String = If(p_blnSortants, "ID_TACHE_SOURCE", "ID_TACHE_DESTINATION")
            Return _dsLien.LIEN.Select(l_strColonne & " = " & p_intIdTache.ToString & " AND TYPE_LIEN = " & TYPE_LIEN_FIN_DEBUT.ToString, "", DataViewRowState.CurrentRows).Cast(Of dsLien.LIENRow)()
        End Function

        ''' <summary>
        ''' Range dans p_colGamme (clé : identifiant) la tâche et toutes celles qui lui sont
        ''' reliées, de proche en proche, par des liens : sa gamme.
        ''' </summary>
        Public Sub IndusTache_trouverGamme(ByVal p_oTache As dsTache.TACHERow, ByVal p_colGamme As Hashtable)
            If p_oTache Is Nothing OrElse p_colGamme Is Nothing Then Exit Sub
            Dim l_colAVoir As New Queue(Of dsTache.TACHERow)
            If Not p_colGamme.ContainsKey(p_oTache.ID_TACHE) Then p_colGamme.Add(p_oTache.ID_TACHE, p_oTache)
            l_colAVoir.Enqueue(p_oTache)
            While l_colAVoir.Count > 0
                For Each l_oVoisin As dsTache.TACHERow In f_Voisins(l_colAVoir.Dequeue.ID_TACHE, True, True)
                    If p_colGamme.ContainsKey(l_oVoisin.ID_TACHE) Then Continue For
                    p_colGamme.Add(l_oVoisin.ID_TACHE, l_oVoisin)
                    l_colAVoir.Enqueue(l_oVoisin)
                Next
            End While
        End Sub

#End Region

#Region "Alertes"

        ''' <summary>
        ''' Recalcule les dates limites et les alertes de toutes les tâches.
        ''' </summary>
        Public Sub IndusTache_Actualise_Alertes()
            Dim l_oContexte As New claContextePlanif
            f_Calculer_Contraintes(l_oContexte, Nothing)
            f_Actualiser_Alertes(l_oContexte, True)
        End Sub

        ''' <summary>
        ''' Alertes des tâches planifiées, selon les réglages du registre : trop tôt (début avant
        ''' la date au plus tôt, moins la tolérance), trop tard (fin après la date au plus tard,
        ''' plus la tolérance), risque de retard (fin à moins de la marge de la date au plus tard).
        ''' Une tâche à planifier n'a pas d'alerte, une tâche terminée non plus (ou garde les
        ''' siennes sans p_blnTerminees).
        ''' </summary>
        Private Sub f_Actualiser_Alertes(ByVal p_oContexte As claContextePlanif, ByVal p_blnTerminees As Boolean)
            For Each l_oTache As dsTache.TACHERow In _dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows)
                Dim l_eAlerte As eAlerteTache = eAlerteTache.Aucune
                If f_Termine(l_oTache) Then
                    If Not p_blnTerminees Then Continue For
                ElseIf f_Planifiee(l_oTache) AndAlso Not l_oTache.IsDATE_DEBUT_TACHENull AndAlso Not l_oTache.IsDATE_FIN_TACHENull Then
                    Dim l_dte As Date
                    If _oSysRegistre.Alerte_Trop_Tot AndAlso p_oContexte.PlusTot.TryGetValue(l_oTache.ID_TACHE, l_dte) _
                       AndAlso l_oTache.DATE_DEBUT_TACHE < l_dte.AddHours(-_oSysRegistre.Delta_Alerte_Trop_Tot) Then
                        l_eAlerte = l_eAlerte Or eAlerteTache.TropTot
                    End If
                    If p_oContexte.PlusTard.TryGetValue(l_oTache.ID_TACHE, l_dte) Then
                        If l_oTache.DATE_FIN_TACHE > l_dte.AddHours(_oSysRegistre.Delta_Alerte_Trop_Tard) Then
                            If _oSysRegistre.Alerte_Trop_Tard Then l_eAlerte = l_eAlerte Or eAlerteTache.TropTard
                        ElseIf _oSysRegistre.Alerte_Risque_Trop_Tard AndAlso l_oTache.DATE_FIN_TACHE > l_dte.AddHours(-_oSysRegistre.Delta_Alerte_Risque_Trop_Tard) Then
                            l_eAlerte = l_eAlerte Or eAlerteTache.RisqueTropTard
                        End If
                    End If
                End If
                f_Ecrire(p_oContexte, l_oTache, "NUM_ALERTE_TACHE", CInt(l_eAlerte), eNatureEcriture.Alertes)
            Next
        End Sub

#End Region

#Region "Dates limites de l'aide à la planification"

        ''' <summary>
        ''' Date de début (p_blnDebut) ou de fin de l'aide à la planification et de
        ''' l'ordonnancement.
        ''' </summary>
        Public Function IndusTache_GetDatesPlanification(ByVal p_blnDebut As Boolean) As Date
            If p_blnDebut Then Return _oSysRegistre.Date_Debut_Ordonnancement
            Return _oSysRegistre.Date_Fin_Ordonnancement
        End Function

        ''' <summary>
        ''' Nouvelles dates de l'aide à la planification (validées par le formulaire), puis
        ''' replanification.
        ''' </summary>
        Public Sub IndusTache_ChangeDates(ByVal p_dteDebut As Date, ByVal p_dteFin As Date)
            _oSysRegistre.Date_Debut_Ordonnancement = p_dteDebut
            _oSysRegistre.Date_Fin_Ordonnancement = p_dteFin
            IndusTache_AutomatePlanification(Nothing, Nothing, ePlanif_MajAlertes.Oui, ePlanif_Historisation.Non, ePlanif_ActivationManuelle.Non, ePlanif_VerifVerrouillees.Non)
        End Sub

        ''' <summary>
        ''' Déplace la date de début (p_blnDebut) ou de fin de l'aide à la planification. Refusé
        ''' (Faux) si le début n'est plus avant la fin d'au moins le nombre de jours minimum.
        ''' </summary>
        Public Function IndusTache_ChangeDates(ByVal p_dte As Date, ByVal p_blnDebut As Boolean) As Boolean
            Dim l_dteDebut As Date = If(p_blnDebut, p_dte, _oSysRegistre.Date_Debut_Ordonnancement)
            Dim l_dteFin As Date = If(p_blnDebut, _oSysRegistre.Date_Fin_Ordonnancement, p_dte)
            If l_dteDebut >= l_dteFin OrElse DateDiff(DateInterval.Day, l_dteDebut, l_dteFin) < _oSysRegistre.Delta_Jours_Ordonancement Then Return False
            IndusTache_ChangeDates(l_dteDebut, l_dteFin)
            Return True
        End Function

#End Region

#Region "Durées d'une tâche sur une ressource"

        ''' <summary>
        ''' Une tâche peut aller sur la ressource si son activité y est déclarée (une tâche sans
        ''' activité va partout).
        ''' </summary>
        Public Function IndusTache_isRessourceCompatible(ByVal p_oTache As dsTache.TACHERow, ByVal p_oRessource As dsRessource.RESSOURCERow) As Boolean
            If p_oTache Is Nothing OrElse p_oRessource Is Nothing Then Return False
            If p_oTache.IsCOD_ACTIVITENull OrElse p_oTache.COD_ACTIVITE.Length = 0 Then Return True
            Return claAppChrono.f_Present(_dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(p_oTache.COD_ACTIVITE, p_oRessource.COD_RESSOURCE))
        End Function

        ''' <summary>
        ''' Durée planifiée (réglage compris) de la tâche sur la nouvelle ressource : le réglage
        ''' plus le temps de passage. Le passage est la durée imposée, sinon la quantité prévue à
        ''' la cadence de l'activité sur la ressource (par heure), sinon le passage actuel mis à
        ''' l'échelle des cadences de l'ancienne et de la nouvelle ressource.
        ''' </summary>
        Public Function IndusTache_CalculerDuree(ByVal p_oTache As dsTache.TACHERow, ByVal p_oAncienne As dsRessource.RESSOURCERow, ByVal p_oNouvelle As dsRessource.RESSOURCERow) As Integer
            Dim l_intReglage As Integer = IndusTache_getDureeReglage(p_oTache, p_oAncienne, p_oNouvelle)
            Dim l_intPassage As Integer = f_Valeur(p_oTache, "DUREE_TACHE_PLANIFIEE") - f_Valeur(p_oTache, "DUREE_REGLAGE_PLANIFIEE")
            If l_intPassage <= 0 Then l_intPassage = f_Valeur(p_oTache, "DUREE_PASSAGE_PREVUE")

            If claAppGestionCalendrier.f_Drapeau(p_oTache, "FLAG_IMPOSE_DUREE_PASSAGE_PREVUE") AndAlso Not p_oTache.IsDUREE_PASSAGE_PREVUENull Then
                l_intPassage = p_oTache.DUREE_PASSAGE_PREVUE
            ElseIf p_oNouvelle IsNot Nothing Then
                Dim l_dblQuantite As Double = If(p_oTache.IsQTE_PREVUENull, 0, p_oTache.QTE_PREVUE)
                Dim l_dblCadence As Double = f_Cadence(p_oTache, p_oNouvelle)
                If l_dblQuantite > 0 AndAlso l_dblCadence > 0 Then
                    l_intPassage = CInt(Math.Ceiling(l_dblQuantite / l_dblCadence * 60))
                ElseIf p_oAncienne IsNot Nothing AndAlso l_dblCadence > 0 Then
                    Dim l_dblCadenceAncienne As Double = f_Cadence(p_oTache, p_oAncienne)
                    If l_dblCadenceAncienne > 0 Then l_intPassage = CInt(Math.Round(l_intPassage * l_dblCadenceAncienne / l_dblCadence))
                End If
            End If
            Return l_intReglage + l_intPassage
        End Function

        ''' <summary>
        ''' Durée de réglage de la tâche sur la nouvelle ressource : la durée imposée, celle de la
        ''' tâche si la ressource ne change pas, sinon selon l'imposition du réglage de l'activité
        ''' sur la ressource : la durée unique, ou celle des éléments techniques de la tâche ; sans
        ''' imposition (ou sans durée pour ces éléments), le réglage par défaut de la ressource.
        ''' </summary>
        Public Function IndusTache_getDureeReglage(ByVal p_oTache As dsTache.TACHERow, ByVal p_oAncienne As dsRessource.RESSOURCERow, ByVal p_oNouvelle As dsRessource.RESSOURCERow) As Integer
            Dim l_intActuelle As Integer = f_Valeur(p_oTache, "DUREE_REGLAGE_PLANIFIEE")
            If claAppGestionCalendrier.f_Drapeau(p_oTache, "FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE") OrElse p_oNouvelle Is Nothing Then Return l_intActuelle
            If p_oAncienne IsNot Nothing AndAlso p_oAncienne.COD_RESSOURCE = p_oNouvelle.COD_RESSOURCE AndAlso Not p_oTache.IsDUREE_REGLAGE_PLANIFIEENull Then Return l_intActuelle

            Dim l_oActivite As dsActiviteRessource.ACTIVITE_RESSOURCERow = f_Activite_Ressource(p_oTache, p_oNouvelle)
            Dim l_intType As Integer = If(l_oActivite Is Nothing, claAppGestionActiviteRessource.cntTypeImpositionReglage_Aucune, f_Valeur(l_oActivite, "TYPE_IMPOSITION_DUREE_REGLAGE"))
            If l_intType = claAppGestionActiviteRessource.cntTypeImpositionReglage_Unique Then
                If Not l_oActivite.IsDUREE_REGLAGENull Then Return l_oActivite.DUREE_REGLAGE
            ElseIf l_intType >= claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_1 Then
                Dim l_intNum1 As Integer = f_Valeur(l_oActivite, "NUM_ELEMENT_TECHNIQUE_REGLAGE_1")
                Dim l_strCod1 As String = f_Element_Technique(p_oTache.ID_TACHE, l_intNum1)
                Dim l_intNum2 As Integer = If(l_intType = claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_2, f_Valeur(l_oActivite, "NUM_ELEMENT_TECHNIQUE_REGLAGE_2"), -1)
                Dim l_strCod2 As String = If(l_intNum2 < 0, String.Empty, f_Element_Technique(p_oTache.ID_TACHE, l_intNum2))
                For Each l_oReglage As dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow In _dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE.Select("", "", DataViewRowState.CurrentRows)
                    If l_oReglage.COD_ACTIVITE <> l_oActivite.COD_ACTIVITE OrElse l_oReglage.COD_RESSOURCE <> l_oActivite.COD_RESSOURCE Then Continue For
                    If l_oReglage.NUM_ELEMENT_TECHNIQUE_1 <> l_intNum1 OrElse l_oReglage.COD_ELEMENT_TECHNIQUE_1 <> l_strCod1 Then Continue For
                    If l_intNum2 >= 0 AndAlso (l_oReglage.NUM_ELEMENT_TECHNIQUE_2 <> l_intNum2 OrElse l_oReglage.COD_ELEMENT_TECHNIQUE_2 <> l_strCod2) Then Continue For
                    If Not l_oReglage.IsDUREE_REGLAGENull Then Return l_oReglage.DUREE_REGLAGE
                Next
            End If
            If Not p_oNouvelle.IsDUREE_REGLAGENull Then Return p_oNouvelle.DUREE_REGLAGE
            Return 0
        End Function

        ''' <summary>
        ''' Cadence (quantité par heure) de la tâche sur la ressource, selon l'imposition de la
        ''' cadence de l'activité sur la ressource : sans imposition la cadence moyenne de la
        ''' ressource ; sinon la cadence saisie (la moyenne tant qu'elle ne l'est pas), par palier
        ''' de quantité, corrigée du coefficient des éléments techniques de la tâche.
        ''' </summary>
        Friend Function f_Cadence(ByVal p_oTache As dsTache.TACHERow, ByVal p_oRessource As dsRessource.RESSOURCERow) As Double
            Dim l_dblDefaut As Double = If(p_oRessource.IsCADENCE_MOYENNENull, 0, p_oRessource.CADENCE_MOYENNE)
            Dim l_oActivite As dsActiviteRessource.ACTIVITE_RESSOURCERow = f_Activite_Ressource(p_oTache, p_oRessource)
            If l_oActivite Is Nothing Then Return l_dblDefaut
            Dim l_intType As Integer = f_Valeur(l_oActivite, "TYPE_IMPOSITION_CADENCE")
            If l_intType = claAppGestionActiviteRessource.cntTypeImpositionCadence_Aucune Then Return l_dblDefaut

            Dim l_dblCadence As Double = If(l_oActivite.IsCADENCENull OrElse l_oActivite.CADENCE <= 0, l_dblDefaut, l_oActivite.CADENCE)
            Dim l_dblQuantite As Double = If(p_oTache.IsQTE_PREVUENull, 0, p_oTache.QTE_PREVUE)
            For l_intPalier As Integer = 2 To 6
                If IsDBNull(l_oActivite("QUANTITE_" & l_intPalier)) OrElse IsDBNull(l_oActivite("CADENCE_" & l_intPalier)) Then Continue For
                Dim l_dblSeuil As Double = CDbl(l_oActivite("QUANTITE_" & l_intPalier))
                If l_dblSeuil > 0 AndAlso l_dblQuantite >= l_dblSeuil Then l_dblCadence = CDbl(l_oActivite("CADENCE_" & l_intPalier))
            Next

            If l_intType >= claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_1 Then
                Dim l_intNum1 As Integer = f_Valeur(l_oActivite, "NUM_ELEMENT_TECHNIQUE_PASSAGE_1")
                Dim l_intNum2 As Integer = If(l_intType = claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_2, f_Valeur(l_oActivite, "NUM_ELEMENT_TECHNIQUE_PASSAGE_2"), -1)
                For Each l_oCoeff As dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCERow In _dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE.Select("", "", DataViewRowState.CurrentRows)
                    If l_oCoeff.COD_ACTIVITE <> l_oActivite.COD_ACTIVITE OrElse l_oCoeff.COD_RESSOURCE <> l_oActivite.COD_RESSOURCE Then Continue For
                    If l_oCoeff.NUM_ELEMENT_TECHNIQUE_1 <> l_intNum1 OrElse l_oCoeff.COD_ELEMENT_TECHNIQUE_1 <> f_Element_Technique(p_oTache.ID_TACHE, l_intNum1) Then Continue For
                    If l_intNum2 >= 0 AndAlso (l_oCoeff.NUM_ELEMENT_TECHNIQUE_2 <> l_intNum2 OrElse l_oCoeff.COD_ELEMENT_TECHNIQUE_2 <> f_Element_Technique(p_oTache.ID_TACHE, l_intNum2)) Then Continue For
                    If Not l_oCoeff.IsCOEFF_CADENCENull Then l_dblCadence *= l_oCoeff.COEFF_CADENCE
                    Exit For
                Next
            End If
            Return l_dblCadence
        End Function

        Private Function f_Activite_Ressource(ByVal p_oTache As dsTache.TACHERow, ByVal p_oRessource As dsRessource.RESSOURCERow) As dsActiviteRessource.ACTIVITE_RESSOURCERow
            If p_oTache.IsCOD_ACTIVITENull OrElse p_oRessource Is Nothing Then Return Nothing
            Dim l_oActivite As dsActiviteRessource.ACTIVITE_RESSOURCERow = _dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(p_oTache.COD_ACTIVITE, p_oRessource.COD_RESSOURCE)
            If Not claAppChrono.f_Present(l_oActivite) Then Return Nothing
            Return l_oActivite
        End Function

#End Region

#Region "Outils du calcul"

        ''' <summary>
        ''' Ecrit une valeur de la tâche si elle change : la tâche est historisée avant son premier
        ''' changement (dates, ou tout changement en historisation détaillée) et notée pour
        ''' l'affichage. Vrai si la valeur a changé.
        ''' </summary>
        Private Function f_Ecrire(ByVal p_oContexte As claContextePlanif, ByVal p_oTache As dsTache.TACHERow, ByVal p_strColonne As String, _
                                  ByVal p_oValeur As Object, ByVal p_eNature As eNatureEcriture) As Boolean
            Dim l_oValeur As Object = If(p_oValeur, DBNull.Value)
            Dim l_oActuelle As Object = p_oTache(p_strColonne)
            If Object.Equals(l_oActuelle, l_oValeur) Then Return False
            If Not IsDBNull(l_oActuelle) AndAlso Not IsDBNull(l_oValeur) AndAlso Object.Equals(l_oActuelle, Convert.ChangeType(l_oValeur, l_oActuelle.GetType)) Then Return False

            If p_oContexte.Historisation <> ePlanif_Historisation.Non AndAlso (p_eNature = eNatureEcriture.Dates OrElse p_oContexte.Historisation = ePlanif_Historisation.Detaillee) _
               AndAlso Not p_oContexte.Historisees.Contains(p_oTache.ID_TACHE) Then
                If Not _oHistorique.Groupe_En_Cours Then
                    _oHistorique.Ajouter_Groupe("Planification automatique", eTypeGroupeHistorique.Standard, eTypeActionGroupeHistorique.Aucune, Nothing, Nothing)
                    p_oContexte.GroupeOuvert = True
                End If
                Dim l_oElement As New claAppHistorique
                l_oElement.Initialiser(eTypeActionModification.Modification, eTypeElementModification.Tache, p_oTache)
                _oHistorique.Ajouter_Element(l_oElement)
                p_oContexte.Historisees.Add(p_oTache.ID_TACHE)
            End If

            p_oTache(p_strColonne) = l_oValeur

            Dim l_oModif As New claModifTache(p_oTache.ID_TACHE)
            Select Case p_eNature
                Case eNatureEcriture.Dates
                    l_oModif.ModifDates = True
                    l_oModif.ModifMarqueur = True
                    If p_strColonne = "SUP_COD_CALENDRIER" OrElse p_strColonne = "COD_RESSOURCE" Then l_oModif.ModifLignes = True
                Case Else
                    l_oModif.ModifAlerte = True
            End Select
            _colModifTache.Add(l_oModif)
            Return True
        End Function

        ' Tâche d'un TACHERow, d'une ligne de tâche ou d'un identifiant
        Private Function f_Tache(ByVal p_oElement As Object) As dsTache.TACHERow
            If p_oElement Is Nothing OrElse IsDBNull(p_oElement) Then Return Nothing
            Dim l_oTache As dsTache.TACHERow = TryCast(p_oElement, dsTache.TACHERow)
            If l_oTache Is Nothing Then
                Dim l_intId As Integer
                If TypeOf p_oElement Is DataRow Then
                    l_intId = CInt(DirectCast(p_oElement, DataRow)("ID_TACHE"))
                ElseIf Not Integer.TryParse(Convert.ToString(p_oElement, Globalization.CultureInfo.InvariantCulture), l_intId) Then
                    Return Nothing
                End If
                l_oTache = _dsTache.TACHE.FindByID_TACHE(l_intId)
            End If
            If Not claAppChrono.f_Present(l_oTache) Then Return Nothing
            Return l_oTache
        End Function

        Private Shared Function f_Texte(ByVal p_oValeur As Object) As String
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return String.Empty
            Return p_oValeur.ToString.Trim
        End Function

        ' Tâche placée sur une ressource (ni à planifier ni sans ressource)
        Friend Shared Function f_Planifiee(ByVal p_oTache As dsTache.TACHERow) As Boolean
            Return Not claAppGestionCalendrier.f_Drapeau(p_oTache, "FLAG_TACHE_A_PLANIFIER") AndAlso Not p_oTache.IsCOD_RESSOURCENull AndAlso p_oTache.COD_RESSOURCE.Length > 0
        End Function

        Private Shared Function f_Termine(ByVal p_oTache As dsTache.TACHERow) As Boolean
            Return Not p_oTache.IsDEGRE_AVANCEMENTNull AndAlso p_oTache.DEGRE_AVANCEMENT >= AVANCEMENT_TERMINE
        End Function

        ' Tâche que l'automate ne déplace pas
        Friend Shared Function f_Fixe(ByVal p_oTache As dsTache.TACHERow) As Boolean
            Return claAppGestionCalendrier.f_Drapeau(p_oTache, "FLAG_TACHE_VERROUILLEE") OrElse f_Termine(p_oTache)
        End Function

        ' Début de la tâche sur sa ressource (début de sa transition)
        Friend Shared Function f_Debut(ByVal p_oTache As dsTache.TACHERow) As Date
            If Not p_oTache.IsDATE_DEBUT_TRANSITIONNull Then Return p_oTache.DATE_DEBUT_TRANSITION
            If Not p_oTache.IsDATE_DEBUT_TACHENull Then Return p_oTache.DATE_DEBUT_TACHE
            Return Date.MinValue
        End Function

        Friend Shared Function f_Fin(ByVal p_oTache As dsTache.TACHERow) As Date
            If Not p_oTache.IsDATE_FIN_TACHENull Then Return p_oTache.DATE_FIN_TACHE
            Return f_Debut(p_oTache)
        End Function

        Private Function f_Plus_Tot(ByVal p_oContexte As claContextePlanif, ByVal p_oTache As dsTache.TACHERow) As Date
            Dim l_dte As Date
            If p_oContexte.PlusTot.TryGetValue(p_oTache.ID_TACHE, l_dte) Then Return l_dte
            Return Date.MinValue
        End Function

        Private Shared Function f_Valeur(ByVal p_oRow As DataRow, ByVal p_strColonne As String) As Integer
            If IsDBNull(p_oRow(p_strColonne)) Then Return 0
            Return CInt(p_oRow(p_strColonne))
        End Function

        Private Shared Function f_Date(ByVal p_oRow As DataRow, ByVal p_strColonne As String) As Object
            If IsDBNull(p_oRow(p_strColonne)) Then Return Nothing
            Return CDate(p_oRow(p_strColonne))
        End Function

        Friend Shared Function f_Max(ByVal p_dte1 As Date, ByVal p_dte2 As Date) As Date
            Return If(p_dte1 > p_dte2, p_dte1, p_dte2)
        End Function

        Private Shared Function f_Min(ByVal p_dte1 As Date, ByVal p_dte2 As Date) As Date
            Return If(p_dte1 < p_dte2, p_dte1, p_dte2)
        End Function

        ' Plus grande / plus petite de deux dates dont l'une ou l'autre peut manquer (Nothing)
        Private Shared Function f_Max_Null(ByVal p_o1 As Object, ByVal p_o2 As Object) As Object
            If p_o1 Is Nothing Then Return p_o2
            If p_o2 Is Nothing Then Return p_o1
            Return f_Max(CDate(p_o1), CDate(p_o2))
        End Function

        Private Shared Function f_Min_Null(ByVal p_o1 As Object, ByVal p_o2 As Object) As Object
            If p_o1 Is Nothing Then Return p_o2
            If p_o2 Is Nothing Then Return p_o1
            Return f_Min(CDate(p_o1), CDate(p_o2))
        End Function

#End Region

    End Class

End Namespace
