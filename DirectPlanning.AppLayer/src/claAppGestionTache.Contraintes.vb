Namespace DirectPlanning.AppLayer

    ' Contraintes horaires et alertes d'une tâche. Une contrainte absente se lit #12/31/1899#.
    Partial Public Class claAppGestionTache

#Region "Contraintes saisies"

        ''' <summary>
        ''' Contrainte saisie écrite (Date.MinValue ou CONTRAINTE_ABSENTE l'effacent), puis dates
        ''' au plus tôt / au plus tard recalculées.
        ''' </summary>
        Private Sub f_Changer_Contrainte(ByVal p_strColonne As String, ByVal p_dteValeur As Date)
            If p_dteValeur = Date.MinValue OrElse p_dteValeur = CONTRAINTE_ABSENTE Then
                Enregistrement(p_strColonne) = DBNull.Value
            Else
                Enregistrement(p_strColonne) = p_dteValeur
            End If
            Recalcul_Dates_Contraintes()
        End Sub

        ''' <summary>
        ''' Début au plus tôt imposé (Date.MinValue : aucun).
        ''' </summary>
        Public Property Date_Debut_Plus_Tot_Saisie() As Date
            Get
                If Enregistrement.IsDATE_DEBUT_PLUS_TOT_SAISIENull Then Return Date.MinValue
                Return Enregistrement.DATE_DEBUT_PLUS_TOT_SAISIE
            End Get
            Set(ByVal value As Date)
                f_Changer_Contrainte("DATE_DEBUT_PLUS_TOT_SAISIE", value)
            End Set
        End Property

        ''' <summary>
        ''' Fin au plus tard imposée (Date.MinValue : aucune).
        ''' </summary>
        Public Property Date_Fin_Plus_Tard_Saisie() As Date
            Get
                If Enregistrement.IsDATE_FIN_PLUS_TARD_SAISIENull Then Return Date.MinValue
                Return Enregistrement.DATE_FIN_PLUS_TARD_SAISIE
            End Get
            Set(ByVal value As Date)
                f_Changer_Contrainte("DATE_FIN_PLUS_TARD_SAISIE", value)
            End Set
        End Property

        Public ReadOnly Property Date_Debut_Au_Plus_Tot_Saisie_Modifiee() As Boolean
            Get
                Return Not Object.Equals(_oDebutSaisieCharge, Enregistrement("DATE_DEBUT_PLUS_TOT_SAISIE"))
            End Get
        End Property

        Public ReadOnly Property Date_Fin_Au_Plus_Tard_Saisie_Modifiee() As Boolean
            Get
                Return Not Object.Equals(_oFinSaisieCharge, Enregistrement("DATE_FIN_PLUS_TARD_SAISIE"))
            End Get
        End Property

#End Region

#Region "Contraintes calculées"

        ''' <summary>Date lue d'une contrainte absente.</summary>
        Public Shared ReadOnly CONTRAINTE_ABSENTE As Date = #12/31/1899#

        ''' <summary>
        ''' Date de la contrainte p_eType de la tâche (#12/31/1899# sans contrainte) ;
        ''' p_intNumMarqueur limite DebutMarqueur à un marqueur (-1 : tous).
        ''' </summary>
        Public Function GetDateContrainte(ByVal p_eType As eTypeContrainte, Optional ByVal p_intNumMarqueur As Integer = -1) As Date
            Select Case p_eType
                Case eTypeContrainte.DebutManuelle : Return f_Date(Enregistrement("DATE_DEBUT_PLUS_TOT_SAISIE"))
                Case eTypeContrainte.FinManuelle : Return f_Date(Enregistrement("DATE_FIN_PLUS_TARD_SAISIE"))
                Case eTypeContrainte.DebutMarqueur : Return _colMarqueurs.Date_Plus_Tot(p_intNumMarqueur)
                Case eTypeContrainte.DebutPredecesseur : Return f_Date(Enregistrement("DATE_DEBUT_PLUS_TOT_CALCULEE"))
                Case eTypeContrainte.DebutReelle : Return f_Date(Enregistrement("DATE_DEBUT_PLUS_TOT_REELLE"))
                Case eTypeContrainte.FinReelle : Return f_Date(Enregistrement("DATE_FIN_AU_PLUS_TARD_REELLE"))
                Case eTypeContrainte.FinSuccesseur : Return f_Date(Enregistrement("DATE_FIN_PLUS_TARD_CALCULEE"))
                Case eTypeContrainte.DebutGamme : Return f_Date_Gamme("DATE_DEBUT_PLUS_TOT_REELLE", True)
                Case eTypeContrainte.FinGamme : Return f_Date_Gamme("DATE_FIN_AU_PLUS_TARD_REELLE", False)
            End Select
            Return CONTRAINTE_ABSENTE
        End Function

        ''' <summary>Début au plus tôt retenu (réel).</summary>
        Public ReadOnly Property Date_Debut_Plus_Tot() As Date
            Get
                Return f_Date_Ou_Min(Enregistrement("DATE_DEBUT_PLUS_TOT_REELLE"))
            End Get
        End Property

        ''' <summary>Fin au plus tard retenue (réelle).</summary>
        Public ReadOnly Property Date_Fin_Plus_Tard() As Date
            Get
                Return f_Date_Ou_Min(Enregistrement("DATE_FIN_AU_PLUS_TARD_REELLE"))
            End Get
        End Property

        Public ReadOnly Property Date_Debut_Plus_Tot_Gamme() As Date
            Get
                Return GetDateContrainte(eTypeContrainte.DebutGamme)
            End Get
        End Property

        Public ReadOnly Property Date_Fin_Plus_Tard_Gamme() As Date
            Get
                Return GetDateContrainte(eTypeContrainte.FinGamme)
            End Get
        End Property

        ''' <summary>
        ''' Contraintes de la tâche recalculées : celles des liens (propagées dans sa gamme par
        ''' le planning), puis les contraintes réelles, la plus forte de la saisie, des liens et
        ''' des marqueurs.
        ''' </summary>
        Public Sub Recalcul_Dates_Contraintes()
            If Enregistrement.RowState <> DataRowState.Detached Then _oPlanning.IndusTache_PropagerContraintes(Enregistrement)
            Calcul_Date_Plus_Tot_Marqueurs()
            Enregistrement("DATE_FIN_AU_PLUS_TARD_REELLE") = f_Extreme(Enregistrement("DATE_FIN_PLUS_TARD_SAISIE"), Enregistrement("DATE_FIN_PLUS_TARD_CALCULEE"), False)
        End Sub

        ''' <summary>
        ''' Début au plus tôt réel recalculé avec les marqueurs de réception (la plus forte de la
        ''' saisie, des prédécesseurs et des marqueurs) ; les alertes des marqueurs suivent.
        ''' </summary>
        Public Sub Calcul_Date_Plus_Tot_Marqueurs()
            Dim l_oDebut As Object = f_Extreme(Enregistrement("DATE_DEBUT_PLUS_TOT_SAISIE"), Enregistrement("DATE_DEBUT_PLUS_TOT_CALCULEE"), True)
            Dim l_dteMarqueur As Date = _colMarqueurs.Date_Plus_Tot(-1)
            If l_dteMarqueur <> CONTRAINTE_ABSENTE Then l_oDebut = f_Extreme(l_oDebut, l_dteMarqueur, True)
            Enregistrement("DATE_DEBUT_PLUS_TOT_REELLE") = l_oDebut
            _colMarqueurs.Actualiser_Alertes()
        End Sub

        ''' <summary>
        ''' Plus tôt (p_blnDebut) ou plus tard des dates réelles des tâches de la gamme.
        ''' </summary>
        Private Function f_Date_Gamme(ByVal p_strColonne As String, ByVal p_blnDebut As Boolean) As Date
            Dim l_oResultat As Object = DBNull.Value
            For Each l_oNoeud As sNoeud In Gamme
                Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(CInt(l_oNoeud.lngIdentifiant))
                If l_oTache Is Nothing OrElse IsDBNull(l_oTache(p_strColonne)) Then Continue For
                If IsDBNull(l_oResultat) OrElse (p_blnDebut AndAlso CDate(l_oTache(p_strColonne)) < CDate(l_oResultat)) _
                   OrElse (Not p_blnDebut AndAlso CDate(l_oTache(p_strColonne)) > CDate(l_oResultat)) Then l_oResultat = l_oTache(p_strColonne)
            Next
            Return f_Date(l_oResultat)
        End Function

        ''' <summary>
        ''' La plus tardive (p_blnMax) ou la plus précoce de deux dates éventuellement nulles.
        ''' </summary>
        Private Shared Function f_Extreme(ByVal p_o1 As Object, ByVal p_o2 As Object, ByVal p_blnMax As Boolean) As Object
            If p_o1 Is Nothing OrElse IsDBNull(p_o1) Then Return If(p_o2, DBNull.Value)
            If p_o2 Is Nothing OrElse IsDBNull(p_o2) Then Return p_o1
            If p_blnMax Then Return If(CDate(p_o1) >= CDate(p_o2), p_o1, p_o2)
            Return If(CDate(p_o1) <= CDate(p_o2), p_o1, p_o2)
        End Function

        Private Shared Function f_Date(ByVal p_oValeur As Object) As Date
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return CONTRAINTE_ABSENTE
            Return CDate(p_oValeur)
        End Function

        Private Shared Function f_Date_Ou_Min(ByVal p_oValeur As Object) As Date
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return Date.MinValue
            Return CDate(p_oValeur)
        End Function

#End Region

#Region "Alertes"

        ''' <summary>
        ''' Alerte de dates de la tâche (eAlerteTache, écrite par l'actualisation des alertes).
        ''' </summary>
        Public Property Num_Alerte_Tache() As Integer
            Get
                Return f_Minutes(Enregistrement("NUM_ALERTE_TACHE"))
            End Get
            Set(ByVal value As Integer)
                Enregistrement.NUM_ALERTE_TACHE = value
            End Set
        End Property

        Public Property Num_Alerte_Cycle() As Integer
            Get
                Return f_Minutes(Enregistrement("NUM_ALERTE_CYCLE"))
            End Get
            Set(ByVal value As Integer)
                Enregistrement.NUM_ALERTE_CYCLE = value
            End Set
        End Property

        Public Function Libelle_Alerte_Tache() As String
            Return claAppTache.f_Libelle_Alerte_Tache(Num_Alerte_Tache)
        End Function

        Public Function Couleur_Alerte_Tache() As Integer
            Return claAppTache.f_Couleur_Alerte_Tache(_oPlanning, Num_Alerte_Tache)
        End Function

        Public Function GetLibAlerte_Cycle(ByVal p_intNumAlerte As Integer) As String
            Return claAppTache.f_Libelle_Alerte_Cycle(p_intNumAlerte)
        End Function

        Public Function Couleur_Alerte_Cycle() As Integer
            Return claAppTache.f_Couleur_Alerte(_oPlanning, SysRegistre.eCleSysRegistre_Alertes.ALERTE_CYCLE_COULEUR)
        End Function

        ''' <summary>
        ''' Alerte posée à la main ; un libellé non vide l'active, un libellé vide la retire.
        ''' </summary>
        Public Property Lib_Alerte_Manuelle() As String
            Get
                If Enregistrement.IsLIB_ALERTE_MANUELLENull Then Return String.Empty
                Return Enregistrement.LIB_ALERTE_MANUELLE
            End Get
            Set(ByVal value As String)
                value = If(value, String.Empty)
                Enregistrement.LIB_ALERTE_MANUELLE = value
                Enregistrement.NUM_ALERTE_MANUELLE = If(value.Trim.Length > 0, 1, 0)
            End Set
        End Property

        Public Property Lib_Alerte_Commentaire() As String
            Get
                If Enregistrement.IsLIB_ALERTE_COMMENTAIRENull Then Return String.Empty
                Return Enregistrement.LIB_ALERTE_COMMENTAIRE
            End Get
            Set(ByVal value As String)
                Enregistrement.LIB_ALERTE_COMMENTAIRE = If(value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property Couleur_Alerte_Manuelle() As Integer
            Get
                Return claAppTache.f_Couleur_Alerte(_oPlanning, SysRegistre.eCleSysRegistre_Alertes.ALERTE_MANUELLE_COULEUR)
            End Get
        End Property

        Public Function GetCouleurAlerte_Manuelle() As Integer
            Return Couleur_Alerte_Manuelle
        End Function

        ''' <summary>
        ''' Libellé de l'alerte d'un marqueur (1 : élément en retard de réception).
        ''' </summary>
        Public Function GetLibAlerte_Marqueur(ByVal p_intNumAlerte As Integer) As String
            Return claAppTache.f_Libelle_Alerte_Marqueur(p_intNumAlerte)
        End Function

#End Region

    End Class

End Namespace
