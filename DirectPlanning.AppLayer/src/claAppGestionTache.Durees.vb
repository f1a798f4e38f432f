Namespace DirectPlanning.AppLayer

    ' Durées, quantités et cadences d'une tâche (minutes, unités d'oeuvre par heure).
    ' Prévu : réglage et passage attendus (imposés ou calculés de l'opération et de la machine).
    ' Réalisé : réglage, passage (arrêts compris) déjà constatés.
    ' Actualisé (planifié) : réalisé + estimation du restant ; c'est la durée que le planning place.
    Partial Public Class claAppGestionTache

#Region "Quantités"

        ''' <summary>
        ''' Quantité prévue ; la durée de passage non imposée suit (quantité / cadence).
        ''' </summary>
        Public Property Quantite_Prevue() As Double
            Get
                If Enregistrement.IsQTE_PREVUENull Then Return 0
                Return Enregistrement.QTE_PREVUE
            End Get
            Set(ByVal value As Double)
                Enregistrement.QTE_PREVUE = Math.Max(0, value)
                If Not Imposer_Duree_Passage_Prevue Then Enregistrement.DUREE_PASSAGE_PREVUE = Calcul_Temps_Passage_Automatique()
                f_Actualiser_Durees()
            End Set
        End Property

        ''' <summary>
        ''' Quantité réalisée ; l'avancement suit la part réalisée de la quantité prévue.
        ''' </summary>
        Public Property Quantite_Realisee() As Double
            Get
                If Enregistrement.IsQTE_REALISEENull Then Return 0
                Return Enregistrement.QTE_REALISEE
            End Get
            Set(ByVal value As Double)
                Enregistrement.QTE_REALISEE = Math.Max(0, value)
                If Quantite_Prevue > 0 Then
                    Etat_Avancement = CShort(Math.Min(100, Fix(Quantite_Realisee * 100 / Quantite_Prevue)))
                Else
                    f_Actualiser_Durees()
                End If
            End Set
        End Property

#End Region

#Region "Cadences"

        ''' <summary>
        ''' Cadence prévue (unités par heure) de la tâche sur sa machine : celle de l'opération
        ''' (par palier de quantité, corrigée par les éléments techniques), sinon la cadence
        ''' moyenne de la machine ; 0 sans machine.
        ''' </summary>
        Public ReadOnly Property Cadence_Prevue() As Double
            Get
                Dim l_oRessource As dsRessource.RESSOURCERow = f_Ligne_Ressource()
                If l_oRessource Is Nothing Then Return 0
                Return _oPlanning.f_Cadence(Enregistrement, l_oRessource)
            End Get
        End Property

        ''' <summary>
        ''' Cadence réalisée : quantité réalisée par heure de passage hors arrêts (0 sans
        ''' réalisé).
        ''' </summary>
        Public ReadOnly Property Cadence_Realisee() As Double
            Get
                Dim l_intProductif As Integer = Duree_Passage_Realise - Duree_Arrets_Realise
                If l_intProductif <= 0 OrElse Quantite_Realisee <= 0 Then Return 0
                Return Math.Round(Quantite_Realisee / (l_intProductif / 60.0), 2)
            End Get
        End Property

        Public ReadOnly Property Pourcentage_de_la_cadence_prevue() As Integer
            Get
                If Cadence_Prevue <= 0 Then Return 0
                Return CInt(Math.Round(Cadence_Realisee / Cadence_Prevue * 100))
            End Get
        End Property

        ''' <summary>
        ''' Qualité de la cadence réalisée : 0 sans réalisé, puis 1 (moins de 50 % de la cadence
        ''' prévue) à 4 (cadence prévue atteinte, ou sans cadence prévue).
        ''' </summary>
        Public ReadOnly Property Indicateur_Qualite_Cadence_Realisee() As Integer
            Get
                If Cadence_Realisee <= 0 Then Return 0
                If Cadence_Prevue <= 0 Then Return 4
                Dim l_intPourcentage As Integer = Pourcentage_de_la_cadence_prevue
                If l_intPourcentage < 50 Then Return 1
                If l_intPourcentage < 80 Then Return 2
                If l_intPourcentage < 100 Then Return 3
                Return 4
            End Get
        End Property

#End Region

#Region "Durées prévues"

        ''' <summary>
        ''' Durée de réglage prévue (minutes).
        ''' </summary>
        Public Property Duree_Reglage_Prevue() As Integer
            Get
                Return f_Minutes(Enregistrement("DUREE_REGLAGE_PLANIFIEE"))
            End Get
            Set(ByVal value As Integer)
                f_Changer_Duree("DUREE_REGLAGE_PLANIFIEE", value)
            End Set
        End Property

        ''' <summary>
        ''' Durée de réglage imposée ; sans imposition elle revient à la durée calculée.
        ''' </summary>
        Public Property Imposer_Duree_Reglage_Prevue() As Boolean
            Get
                Return Not Enregistrement.IsFLAG_DUREE_REGLAGE_PREVUE_IMPOSEENull AndAlso Enregistrement.FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE
            End Get
            Set(ByVal value As Boolean)
                If value = Imposer_Duree_Reglage_Prevue Then Exit Property
                Enregistrement.FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE = value
                If Not value Then f_Changer_Duree("DUREE_REGLAGE_PLANIFIEE", Calcul_Temps_Reglage_Automatique())
                f_Signaler(eTypeActualisation.InfosTache)
            End Set
        End Property

        ''' <summary>
        ''' Vrai si un réglage peut être calculé (tâche sur une ressource) : l'imposer a un sens.
        ''' </summary>
        Public ReadOnly Property Active_Impose_Duree_Reglage_Prevue() As Boolean
            Get
                Return f_Ligne_Ressource() IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Durée de passage prévue (minutes).
        ''' </summary>
        Public Property Duree_Passage_Prevue() As Integer
            Get
                Return f_Minutes(Enregistrement("DUREE_PASSAGE_PREVUE"))
            End Get
            Set(ByVal value As Integer)
                f_Changer_Duree("DUREE_PASSAGE_PREVUE", value)
            End Set
        End Property

        ''' <summary>
        ''' Durée de passage imposée ; sans imposition elle revient à la durée calculée.
        ''' </summary>
        Public Property Imposer_Duree_Passage_Prevue() As Boolean
            Get
                Return Not Enregistrement.IsFLAG_IMPOSE_DUREE_PASSAGE_PREVUENull AndAlso Enregistrement.FLAG_IMPOSE_DUREE_PASSAGE_PREVUE
            End Get
            Set(ByVal value As Boolean)
                If value = Imposer_Duree_Passage_Prevue Then Exit Property
                Enregistrement.FLAG_IMPOSE_DUREE_PASSAGE_PREVUE = value
                If Not value Then f_Changer_Duree("DUREE_PASSAGE_PREVUE", Calcul_Temps_Passage_Automatique())
                f_Signaler(eTypeActualisation.InfosTache)
            End Set
        End Property

        ''' <summary>
        ''' Vrai si le passage peut être calculé (quantité et cadence connues).
        ''' </summary>
        Public ReadOnly Property Active_Impose_Duree_Passage_Prevue() As Boolean
            Get
                Return Quantite_Prevue > 0 AndAlso Cadence_Prevue > 0
            End Get
        End Property

        ''' <summary>
        ''' Temps de transition (changement de série) avant la tâche.
        ''' </summary>
        Public Property Duree_Transition() As Integer
            Get
                Return f_Minutes(Enregistrement("DUREE_TRANSITION"))
            End Get
            Set(ByVal value As Integer)
                Enregistrement.DUREE_TRANSITION = Math.Max(0, value)
                f_Recalculer_Dates()
            End Set
        End Property

        Public Property Imposer_Duree_Transition() As Boolean
            Get
                Return Not Enregistrement.IsFLAG_IMPOSE_DUREE_TRANSITION_IMPOSEENull AndAlso Enregistrement.FLAG_IMPOSE_DUREE_TRANSITION_IMPOSEE
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_IMPOSE_DUREE_TRANSITION_IMPOSEE = value
            End Set
        End Property

        Public ReadOnly Property Duree_Total_Prevue() As Integer
            Get
                Return Duree_Reglage_Prevue + Duree_Passage_Prevue
            End Get
        End Property

        Public ReadOnly Property Duree_Passage_Prevue_Pour_Etat_Avancement() As Integer
            Get
                Return CInt(Math.Round(Duree_Passage_Prevue * Etat_Avancement / 100.0))
            End Get
        End Property

        ''' <summary>
        ''' Passage calculé : quantité prévue à la cadence prévue (arrondi à la minute
        ''' supérieure) ; sans quantité ou sans cadence, le passage prévu reste.
        ''' </summary>
        Public Function Calcul_Temps_Passage_Automatique() As Integer
            Dim l_dblCadence As Double = Cadence_Prevue
            If Quantite_Prevue <= 0 OrElse l_dblCadence <= 0 Then Return Duree_Passage_Prevue
            Return CInt(Math.Ceiling(Math.Round(Quantite_Prevue / l_dblCadence * 60, 6)))
        End Function

        ''' <summary>
        ''' Réglage calculé sur la machine de la tâche (réglage de l'opération par éléments
        ''' techniques, de l'opération, ou de la machine), même quand le réglage est imposé ;
        ''' sans machine, le réglage prévu reste.
        ''' </summary>
        Public Function Calcul_Temps_Reglage_Automatique() As Integer
            Dim l_oRessource As dsRessource.RESSOURCERow = f_Ligne_Ressource()
            If l_oRessource Is Nothing Then Return Duree_Reglage_Prevue
            Dim l_blnImpose As Boolean = Imposer_Duree_Reglage_Prevue
            If l_blnImpose Then Enregistrement.FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE = False
            Try
                Return _oPlanning.IndusTache_getDureeReglage(Enregistrement, Nothing, l_oRessource)
            Finally
                If l_blnImpose Then Enregistrement.FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE = True
            End Try
        End Function

        ''' <summary>
        ''' Réglage et passage non imposés recalculés.
        ''' </summary>
        Private Sub f_Recalculer_Durees_Automatiques()
            If Not Imposer_Duree_Reglage_Prevue Then Enregistrement.DUREE_REGLAGE_PLANIFIEE = Calcul_Temps_Reglage_Automatique()
            If Not Imposer_Duree_Passage_Prevue Then Enregistrement.DUREE_PASSAGE_PREVUE = Calcul_Temps_Passage_Automatique()
        End Sub

#End Region

#Region "Durées réalisées"

        Public Property Duree_Reglage_Realise() As Integer
            Get
                Return f_Minutes(Enregistrement("DUREE_REGLAGE_REALISEE"))
            End Get
            Set(ByVal value As Integer)
                f_Changer_Duree("DUREE_REGLAGE_REALISEE", value)
            End Set
        End Property

        ''' <summary>
        ''' Passage réalisé, arrêts compris.
        ''' </summary>
        Public Property Duree_Passage_Realise() As Integer
            Get
                Return f_Minutes(Enregistrement("DUREE_PASSAGE_REALISEE"))
            End Get
            Set(ByVal value As Integer)
                f_Changer_Duree("DUREE_PASSAGE_REALISEE", value)
            End Set
        End Property

        Public Property Duree_Arrets_Realise() As Integer
            Get
                Return f_Minutes(Enregistrement("DUREE_ARRETS_REALISEE"))
            End Get
            Set(ByVal value As Integer)
                f_Changer_Duree("DUREE_ARRETS_REALISEE", value)
            End Set
        End Property

        Public ReadOnly Property Duree_Total_Realise() As Integer
            Get
                Return Duree_Reglage_Realise + Duree_Passage_Realise
            End Get
        End Property

        ''' <summary>
        ''' Réglage terminé : le réglage réalisé atteint le prévu, ou le passage a commencé après
        ''' un réglage. Le cocher arrête le réglage à ce qui est réalisé (durée imposée).
        ''' </summary>
        Public Property Reglage_Realiser_Terminer() As Boolean
            Get
                If Duree_Reglage_Realise <= 0 Then Return False
                Return Duree_Reglage_Realise >= Duree_Reglage_Prevue OrElse Duree_Passage_Realise > 0 OrElse Etat_Avancement > 0
            End Get
            Set(ByVal value As Boolean)
                If Not value OrElse Reglage_Realiser_Terminer Then Exit Property
                Enregistrement.FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE = True
                Enregistrement.DUREE_REGLAGE_PLANIFIEE = Duree_Reglage_Realise
                f_Actualiser_Durees()
            End Set
        End Property

#End Region

#Region "Durées actualisées"

        ''' <summary>
        ''' Méthode d'estimation du restant : 1 cadence réellement constatée (hors arrêts), 2
        ''' cadence prévue ; 0 tant qu'aucune n'est choisie (la valeur du registre s'applique).
        ''' </summary>
        Public Property Methode_Calcul_Duree_Restante() As Integer
            Get
                Return _intMethodeCalculRestant
            End Get
            Set(ByVal value As Integer)
                _intMethodeCalculRestant = value
                f_Actualiser_Durees()
            End Set
        End Property

        ''' <summary>
        ''' Passage restant : nul pour une tâche terminée ; sinon estimé de la cadence constatée
        ''' (méthode 1) ou de la durée prévue (méthode 2) pour la part non avancée.
        ''' </summary>
        Public Function Calcul_Temps_Restant() As Integer
            Dim l_intAvancement As Integer = Etat_Avancement
            If l_intAvancement >= 100 Then Return 0
            If l_intAvancement <= 0 Then Return Math.Max(0, Duree_Passage_Prevue - Duree_Passage_Realise)
            Dim l_intMethode As Integer = _intMethodeCalculRestant
            If l_intMethode = 0 Then l_intMethode = CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Taches, SysRegistre.eSousChapitreSysRegistre_General.General, SysRegistre.eCleSysRegistre_Taches.CALCUL_RESTANT_METHODE))
            Dim l_intProductif As Integer = Duree_Passage_Realise - Duree_Arrets_Realise
            If l_intMethode = eMeth_Calcul_Restant.DureeRealiseePourcent AndAlso l_intProductif > 0 Then
                Return CInt(Math.Round(l_intProductif * (100 - l_intAvancement) / CDbl(l_intAvancement)))
            End If
            Return CInt(Math.Round(Duree_Passage_Prevue * (100 - l_intAvancement) / 100.0))
        End Function

        ''' <summary>
        ''' Passage actualisé : le prévu tant que rien n'est réalisé, sinon réalisé + restant.
        ''' </summary>
        Public ReadOnly Property Duree_Passage_Planifie() As Integer
            Get
                If Etat_Avancement = 0 AndAlso Duree_Passage_Realise = 0 Then Return Duree_Passage_Prevue
                Return Duree_Passage_Realise + Calcul_Temps_Restant()
            End Get
        End Property

        ''' <summary>
        ''' Réglage actualisé : le réalisé quand le réglage est terminé, sinon le plus grand du
        ''' prévu et du réalisé.
        ''' </summary>
        Public ReadOnly Property Duree_Reglage_Planifie() As Integer
            Get
                If Reglage_Realiser_Terminer Then Return Duree_Reglage_Realise
                Return Math.Max(Duree_Reglage_Prevue, Duree_Reglage_Realise)
            End Get
        End Property

        Public ReadOnly Property Duree_Total_Planifie() As Integer
            Get
                Return Duree_Reglage_Planifie + Duree_Passage_Planifie
            End Get
        End Property

        ''' <summary>
        ''' Durées actualisées reportées sur la tâche (passage planifié, durée planifiée), puis
        ''' dates recalculées.
        ''' </summary>
        Friend Sub f_Actualiser_Durees()
            If Enregistrement Is Nothing Then Exit Sub
            Enregistrement.DUREE_PASSAGE_PLANIFIEE = Duree_Passage_Planifie
            Enregistrement.DUREE_TACHE_PLANIFIEE = Duree_Total_Planifie
            f_Recalculer_Dates()
            f_Signaler(eTypeActualisation.Prevu Or eTypeActualisation.Realise Or eTypeActualisation.Planifie)
        End Sub

        Private Shared Function f_Minutes(ByVal p_oValeur As Object) As Integer
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return 0
            Return CInt(p_oValeur)
        End Function

        ''' <summary>
        ''' Durée (minutes, jamais négative) écrite dans la colonne, puis durées actualisées.
        ''' </summary>
        Private Sub f_Changer_Duree(ByVal p_strColonne As String, ByVal p_intMinutes As Integer)
            Enregistrement(p_strColonne) = Math.Max(0, p_intMinutes)
            f_Actualiser_Durees()
        End Sub

#End Region

    End Class

End Namespace
