Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Temps de travail des calendriers de dsCalendrier : ajout d'une durée travaillée à une date,
    ''' temps travaillé ou non, bornes des périodes travaillées. Les durées sont en minutes.
    ''' Le jour type d'une date vient, comme dans la gestion des calendriers, de la semaine type
    ''' de l'année, remplacée par la semaine hebdomadaire puis par la semaine exceptionnelle
    ''' (jours fériés) de la semaine de la date. Les jours JT_NT et JT_FERIE, et les jours sans
    ''' jour type, ne sont pas travaillés ; un calendrier qu'aucune année ni semaine ne décrit
    ''' travaille 24 h sur 24.
    ''' </summary>
    Public Class claAppChrono

#Region "Constantes"

        Private Const MINUTES_JOUR As Integer = 1440
        ' Une équipe de nuit qui finit avant 7 h 20 passe minuit (comme dans le Gantt).
        Private Const FIN_NUIT_LENDEMAIN As Integer = 440
        ' Une pause de nuit qui commence après 19 h est prise le jour de l'équipe, sinon le lendemain.
        Private Const DEBUT_PAUSE_NUIT_JOUR As Integer = 1140
        ' Recherche bornée à dix ans
        Private Const NB_JOURS_RECHERCHE As Integer = 3660

#End Region

#Region "Variables"

        Private _dsCalendrier As dsCalendrier
        ' Segments travaillés [début, fin[ (minutes depuis minuit) de chaque jour, par calendrier
        Private _dicSegments As New Dictionary(Of String, Dictionary(Of Date, Double()))
        ' Calendriers décrits par une année ou une semaine (les autres travaillent 24 h sur 24)
        Private _colCalendriersDecrits As HashSet(Of String)

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_dsCalendrier As dsCalendrier)
            _dsCalendrier = p_dsCalendrier
            ' Toute modification des calendriers oublie les journées déjà calculées.
            For Each l_oTable As DataTable In New DataTable() {_dsCalendrier.JOUR_TYPE, _dsCalendrier.JOUR_TYPE_DETAIL, _dsCalendrier.SEMAINE_TYPE, _
                                                               _dsCalendrier.CALENDRIER_ANNEE, _dsCalendrier.CALENDRIER_SEMAINE}
                AddHandler l_oTable.RowChanged, AddressOf f_Table_Modifiee
                AddHandler l_oTable.RowDeleted, AddressOf f_Table_Modifiee
                AddHandler l_oTable.TableCleared, AddressOf f_Table_Videe
            Next
        End Sub

#End Region

#Region "Heure d'été"

        ''' <summary>
        ''' Une heure qui n'existe pas (sautée au passage à l'heure d'été) devient l'heure qu'elle
        ''' désigne après le changement : 2 h 30 le jour du passage donne 3 h 30.
        ''' </summary>
        Public Shared Function HeureEte_ValideDate(ByVal p_dte As Date) As Date
            Dim l_oZone As TimeZoneInfo = TimeZoneInfo.Local
            If Not l_oZone.IsInvalidTime(p_dte) Then Return p_dte
            Dim l_tsDecalage As TimeSpan = TimeSpan.FromHours(1)
            For Each l_oRegle As TimeZoneInfo.AdjustmentRule In l_oZone.GetAdjustmentRules
                If l_oRegle.DateStart <= p_dte.Date AndAlso l_oRegle.DateEnd >= p_dte.Date Then l_tsDecalage = l_oRegle.DaylightDelta
            Next
            Return p_dte.Add(l_tsDecalage)
        End Function

        Public Shared Sub HeureEte_ValideDateByRef(ByRef p_dte As Date)
            p_dte = HeureEte_ValideDate(p_dte)
        End Sub

#End Region

#Region "Calculs sur un calendrier"

        ''' <summary>
        ''' Date atteinte en ajoutant p_dblDuree minutes de temps travaillé à p_dte (en les
        ''' retirant si la durée est négative). Une durée nulle rend p_dte.
        ''' </summary>
        Public Function Calendrier_AddDuration(ByVal p_dte As Date, ByVal p_dblDuree As Double, ByVal p_strCodeCalendrier As String) As Date
            If p_dblDuree = 0 Then Return p_dte
            If Not f_Calendrier_Decrit(p_strCodeCalendrier) Then Return p_dte.AddMinutes(p_dblDuree)
            Dim l_dblReste As Double = Math.Abs(p_dblDuree)
            Dim l_dteJour As Date = p_dte.Date
            Dim l_dblMinute As Double = p_dte.TimeOfDay.TotalMinutes
            For l_intJour As Integer = 0 To NB_JOURS_RECHERCHE
                Dim l_tab As Double() = f_Segments(p_strCodeCalendrier, l_dteJour)
                If p_dblDuree > 0 Then
                    For i As Integer = 0 To l_tab.Length - 1 Step 2
                        Dim l_dblDebut As Double = Math.Max(l_tab(i), l_dblMinute)
                        If l_dblDebut >= l_tab(i + 1) Then Continue For
                        If l_dblReste <= l_tab(i + 1) - l_dblDebut Then Return l_dteJour.AddMinutes(l_dblDebut + l_dblReste)
                        l_dblReste -= l_tab(i + 1) - l_dblDebut
                    Next
                    l_dteJour = l_dteJour.AddDays(1)
                    l_dblMinute = 0
                Else
                    For i As Integer = l_tab.Length - 2 To 0 Step -2
                        Dim l_dblFin As Double = Math.Min(l_tab(i + 1), l_dblMinute)
                        If l_dblFin <= l_tab(i) Then Continue For
                        If l_dblReste <= l_dblFin - l_tab(i) Then Return l_dteJour.AddMinutes(l_dblFin - l_dblReste)
                        l_dblReste -= l_dblFin - l_tab(i)
                    Next
                    l_dteJour = l_dteJour.AddDays(-1)
                    l_dblMinute = MINUTES_JOUR
                End If
            Next
            Throw New claException(String.Format("Le calendrier '{0}' n'a pas assez de temps de travail autour du {1:g} pour une durée de {2} minutes.", p_strCodeCalendrier, p_dte, p_dblDuree), "claAppChrono.Calendrier_AddDuration")
        End Function

        Public Function Calendrier_IsWorktime(ByVal p_dte As Date, ByVal p_strCodeCalendrier As String) As Boolean
            Dim l_dblMinute As Double = p_dte.TimeOfDay.TotalMinutes
            Dim l_tab As Double() = f_Segments(p_strCodeCalendrier, p_dte.Date)
            For i As Integer = 0 To l_tab.Length - 1 Step 2
                If l_dblMinute >= l_tab(i) AndAlso l_dblMinute < l_tab(i + 1) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' p_dte s'il est travaillé, sinon le début de la période travaillée suivante.
        ''' </summary>
        Public Function Calendrier_GetStartOfNextWorktime(ByVal p_dte As Date, ByVal p_strCodeCalendrier As String) As Date
            If Calendrier_IsWorktime(p_dte, p_strCodeCalendrier) Then Return p_dte
            Dim l_dblMinute As Double = p_dte.TimeOfDay.TotalMinutes
            For l_intJour As Integer = 0 To NB_JOURS_RECHERCHE
                Dim l_dteJour As Date = p_dte.Date.AddDays(l_intJour)
                Dim l_tab As Double() = f_Segments(p_strCodeCalendrier, l_dteJour)
                For i As Integer = 0 To l_tab.Length - 1 Step 2
                    If l_intJour > 0 OrElse l_tab(i) >= l_dblMinute Then Return l_dteJour.AddMinutes(l_tab(i))
                Next
            Next
            Throw New claException(String.Format("Le calendrier '{0}' n'a pas de temps de travail après le {1:g}.", p_strCodeCalendrier, p_dte), "claAppChrono.Calendrier_GetStartOfNextWorktime")
        End Function

        ''' <summary>
        ''' Première borne (début ou fin d'une période travaillée) après p_dte ; p_dte s'il n'y en
        ''' a pas.
        ''' </summary>
        Public Function Calendrier_GetNextIntervalBorder(ByVal p_dte As Date, ByVal p_strCodeCalendrier As String) As Date
            If Not f_Calendrier_Decrit(p_strCodeCalendrier) Then Return p_dte
            Dim l_dblMinute As Double = p_dte.TimeOfDay.TotalMinutes
            For l_intJour As Integer = 0 To NB_JOURS_RECHERCHE
                Dim l_dteJour As Date = p_dte.Date.AddDays(l_intJour)
                Dim l_tab As Double() = f_Segments(p_strCodeCalendrier, l_dteJour)
                For i As Integer = 0 To l_tab.Length - 1
                    If l_intJour = 0 AndAlso l_tab(i) <= l_dblMinute Then Continue For
                    ' Une période qui passe minuit n'a pas de borne à minuit.
                    If i = 0 AndAlso l_tab(i) = 0 AndAlso f_Segments(p_strCodeCalendrier, l_dteJour.AddDays(-1)).LastOrDefault = MINUTES_JOUR Then Continue For
                    If i = l_tab.Length - 1 AndAlso l_tab(i) = MINUTES_JOUR AndAlso f_Segments(p_strCodeCalendrier, l_dteJour.AddDays(1)).Take(1).Contains(0) Then Continue For
                    Return l_dteJour.AddMinutes(l_tab(i))
                Next
            Next
            Return p_dte
        End Function

        ''' <summary>
        ''' p_dte s'il est travaillé ou juste à la fin d'une période travaillée, sinon la fin de la
        ''' période travaillée précédente.
        ''' </summary>
        Friend Function f_Fin_Periode_Precedente(ByVal p_dte As Date, ByVal p_strCodeCalendrier As String) As Date
            Dim l_dblMinute As Double = p_dte.TimeOfDay.TotalMinutes
            For l_intJour As Integer = 0 To NB_JOURS_RECHERCHE
                Dim l_dteJour As Date = p_dte.Date.AddDays(-l_intJour)
                Dim l_tab As Double() = f_Segments(p_strCodeCalendrier, l_dteJour)
                For i As Integer = l_tab.Length - 2 To 0 Step -2
                    If l_intJour > 0 Then Return l_dteJour.AddMinutes(l_tab(i + 1))
                    If l_tab(i) < l_dblMinute Then Return l_dteJour.AddMinutes(Math.Min(l_tab(i + 1), l_dblMinute))
                Next
            Next
            Throw New claException(String.Format("Le calendrier '{0}' n'a pas de temps de travail avant le {1:g}.", p_strCodeCalendrier, p_dte), "claAppChrono.f_Fin_Periode_Precedente")
        End Function

        ''' <summary>
        ''' Périodes non travaillées [début, fin[ du calendrier entre p_dteDebut et p_dteFin,
        ''' dans l'ordre, fusionnées.
        ''' </summary>
        Friend Function f_Periodes_Non_Travaillees(ByVal p_strCodeCalendrier As String, ByVal p_dteDebut As Date, ByVal p_dteFin As Date) As List(Of Date())
            Dim l_col As New List(Of Date())
            Dim l_dteCurseur As Date = p_dteDebut
            Dim l_dteJour As Date = p_dteDebut.Date
            While l_dteJour < p_dteFin
                Dim l_tab As Double() = f_Segments(p_strCodeCalendrier, l_dteJour)
                For i As Integer = 0 To l_tab.Length - 1 Step 2
                    Dim l_dteDebutTravail As Date = l_dteJour.AddMinutes(l_tab(i))
                    Dim l_dteFinTravail As Date = l_dteJour.AddMinutes(l_tab(i + 1))
                    If l_dteFinTravail <= l_dteCurseur Then Continue For
                    If l_dteDebutTravail > l_dteCurseur Then l_col.Add(New Date() {l_dteCurseur, If(l_dteDebutTravail < p_dteFin, l_dteDebutTravail, p_dteFin)})
                    l_dteCurseur = l_dteFinTravail
                Next
                l_dteJour = l_dteJour.AddDays(1)
            End While
            If l_dteCurseur < p_dteFin Then l_col.Add(New Date() {l_dteCurseur, p_dteFin})
            l_col.RemoveAll(Function(p) p(1) <= p(0))
            Return l_col
        End Function

#End Region

#Region "Journées d'un calendrier"

        ''' <summary>
        ''' Oublie les journées calculées (les calendriers ont changé).
        ''' </summary>
        Protected Sub f_Vider_Cache()
            _dicSegments.Clear()
            _colCalendriersDecrits = Nothing
        End Sub

        Private Sub f_Table_Modifiee(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
            f_Vider_Cache()
        End Sub

        Private Sub f_Table_Videe(ByVal sender As Object, ByVal e As DataTableClearEventArgs)
            f_Vider_Cache()
        End Sub

        ''' <summary>
        ''' Segments travaillés du jour, triés et fusionnés : ceux du jour type du jour et la
        ''' partie après minuit de l'équipe de nuit de la veille.
        ''' </summary>
        Private Function f_Segments(ByVal p_strCodeCalendrier As String, ByVal p_dteJour As Date) As Double()
            Dim l_strCode As String = If(p_strCodeCalendrier, String.Empty)
            Dim l_dicJours As Dictionary(Of Date, Double()) = Nothing
            If Not _dicSegments.TryGetValue(l_strCode, l_dicJours) Then
                l_dicJours = New Dictionary(Of Date, Double())
                _dicSegments.Add(l_strCode, l_dicJours)
            End If
            Dim l_tab As Double() = Nothing
            If l_dicJours.TryGetValue(p_dteJour, l_tab) Then Return l_tab

            If Not f_Calendrier_Decrit(l_strCode) Then
                l_tab = New Double() {0, MINUTES_JOUR}
            Else
                Dim l_col As New List(Of Double())
                For Each l_tabPeriode As Double() In f_Periodes_Jour(l_strCode, p_dteJour)
                    l_col.Add(New Double() {l_tabPeriode(0), Math.Min(l_tabPeriode(1), MINUTES_JOUR)})
                Next
                For Each l_tabPeriode As Double() In f_Periodes_Jour(l_strCode, p_dteJour.AddDays(-1))
                    If l_tabPeriode(1) > MINUTES_JOUR Then l_col.Add(New Double() {Math.Max(l_tabPeriode(0) - MINUTES_JOUR, 0), l_tabPeriode(1) - MINUTES_JOUR})
                Next
                l_tab = f_Fusionner(l_col)
            End If
            l_dicJours.Add(p_dteJour, l_tab)
            Return l_tab
        End Function

        Private Function f_Calendrier_Decrit(ByVal p_strCode As String) As Boolean
            If _colCalendriersDecrits Is Nothing Then
                _colCalendriersDecrits = New HashSet(Of String)
                For Each l_oAnnee As dsCalendrier.CALENDRIER_ANNEERow In _dsCalendrier.CALENDRIER_ANNEE.Select("", "", DataViewRowState.CurrentRows)
                    _colCalendriersDecrits.Add(l_oAnnee.COD_CALENDRIER)
                Next
                For Each l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow In _dsCalendrier.CALENDRIER_SEMAINE.Select("", "", DataViewRowState.CurrentRows)
                    _colCalendriersDecrits.Add(l_oSemaine.COD_CALENDRIER)
                Next
            End If
            Return _colCalendriersDecrits.Contains(p_strCode)
        End Function

        ''' <summary>
        ''' Périodes travaillées du jour type du jour, en minutes depuis le minuit du jour (une
        ''' équipe de nuit peut aller au-delà de 1440), pauses retirées.
        ''' </summary>
        Private Function f_Periodes_Jour(ByVal p_strCode As String, ByVal p_dteJour As Date) As List(Of Double())
            Dim l_colTravail As New List(Of Double())
            Dim l_colPauses As New List(Of Double())
            Dim l_strJourType As String = f_Code_Jour_Type(p_strCode, p_dteJour)
            If l_strJourType.Length = 0 OrElse l_strJourType = claAppGestionJour.JOUR_NON_TRAVAILLE OrElse l_strJourType = claAppGestionJour.JOUR_FERIE Then Return l_colTravail

            Dim l_oJour As dsCalendrier.JOUR_TYPERow = _dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE(l_strJourType)
            If Not f_Present(l_oJour) Then
                ' Jour type absent des tables : la journée reste travaillée (comme dans le Gantt).
                l_colTravail.Add(New Double() {0, MINUTES_JOUR})
                Return l_colTravail
            End If

            If claAppGestionCalendrier.f_Drapeau(l_oJour, "FLAG_FACTION_JOUR_ACTIVE") Then
                f_Ajouter_Faction(l_strJourType, eFaction.Jour, l_colTravail, l_colPauses)
            Else
                If claAppGestionCalendrier.f_Drapeau(l_oJour, "FLAG_FACTION_MATIN_ACTIVE") Then f_Ajouter_Faction(l_strJourType, eFaction.Matin, l_colTravail, l_colPauses)
                If claAppGestionCalendrier.f_Drapeau(l_oJour, "FLAG_FACTION_APRESMIDI_ACTIVE") Then f_Ajouter_Faction(l_strJourType, eFaction.ApresMidi, l_colTravail, l_colPauses)
                If claAppGestionCalendrier.f_Drapeau(l_oJour, "FLAG_FACTION_NUIT_ACTIVE") Then f_Ajouter_Faction(l_strJourType, eFaction.Nuit, l_colTravail, l_colPauses)
            End If
            Return f_Retirer(l_colTravail, l_colPauses)
        End Function

        Private Sub f_Ajouter_Faction(ByVal p_strJourType As String, ByVal p_eFaction As eFaction, ByVal p_colTravail As List(Of Double()), ByVal p_colPauses As List(Of Double()))
            Dim l_oDetail As dsCalendrier.JOUR_TYPE_DETAILRow = _dsCalendrier.JOUR_TYPE_DETAIL.FindByCOD_JOUR_TYPEFACTION(p_strJourType, CInt(p_eFaction))
            If Not f_Present(l_oDetail) OrElse l_oDetail.IsDEBUT_FACTIONNull OrElse l_oDetail.IsFIN_FACTIONNull Then Exit Sub
            Dim l_intDebut As Integer = l_oDetail.DEBUT_FACTION
            Dim l_intFin As Integer = l_oDetail.FIN_FACTION

            If p_eFaction = eFaction.Nuit Then
                If l_intFin < FIN_NUIT_LENDEMAIN Then
                    p_colTravail.Add(New Double() {l_intDebut, MINUTES_JOUR + l_intFin})
                ElseIf l_intFin <= MINUTES_JOUR Then
                    p_colTravail.Add(New Double() {l_intDebut, MINUTES_JOUR})
                End If
            Else
                p_colTravail.Add(New Double() {l_intDebut, Math.Min(l_intFin, MINUTES_JOUR)})
            End If

            For l_intPause As Integer = 1 To 4
                If Not claAppGestionCalendrier.f_Drapeau(l_oDetail, "FLAG_PAUSE_" & l_intPause & "_ACTIVE") Then Continue For
                If IsDBNull(l_oDetail("DEBUT_PAUSE_" & l_intPause)) OrElse IsDBNull(l_oDetail("FIN_PAUSE_" & l_intPause)) Then Continue For
                Dim l_intDebutPause As Integer = CInt(l_oDetail("DEBUT_PAUSE_" & l_intPause))
                Dim l_intFinPause As Integer = CInt(l_oDetail("FIN_PAUSE_" & l_intPause))
                If p_eFaction <> eFaction.Nuit Then
                    p_colPauses.Add(New Double() {l_intDebutPause, l_intFinPause})
                ElseIf l_intDebutPause > DEBUT_PAUSE_NUIT_JOUR Then
                    p_colPauses.Add(New Double() {l_intDebutPause, If(l_intFinPause > DEBUT_PAUSE_NUIT_JOUR, l_intFinPause, MINUTES_JOUR + l_intFinPause)})
                Else
                    p_colPauses.Add(New Double() {MINUTES_JOUR + l_intDebutPause, MINUTES_JOUR + l_intFinPause})
                End If
            Next
        End Sub

        ''' <summary>
        ''' Code du jour type de la date dans le calendrier (chaîne vide sans année de calendrier).
        ''' </summary>
        Private Function f_Code_Jour_Type(ByVal p_strCodeCalendrier As String, ByVal p_dte As Date) As String
            Dim l_intNumJour As Integer = DateTimeTools.GetDayOfWeek(p_dte)
            Dim l_oAnnee As dsCalendrier.CALENDRIER_ANNEERow = _dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE(p_strCodeCalendrier, f_Annee_Semaine(p_dte))
            If Not f_Present(l_oAnnee) Then Return String.Empty

            Dim l_strJour As String = claAppGestionJour.JOUR_NON_TRAVAILLE
            If Not l_oAnnee.IsCOD_SEMAINE_TYPE_ANNUELLENull Then f_Jour_Semaine(l_oAnnee.COD_SEMAINE_TYPE_ANNUELLE, l_intNumJour, l_strJour)

            Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = _dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE(p_strCodeCalendrier, DateTimeTools.GetFirstDayOfWeek(p_dte))
            If f_Present(l_oSemaine) Then
                If Not l_oSemaine.IsFLAG_SEMAINE_TYPE_HEBDO_ACTIVENull AndAlso l_oSemaine.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE AndAlso Not l_oSemaine.IsCOD_SEMAINE_TYPE_HEBDONull Then
                    If Not f_Jour_Semaine(l_oSemaine.COD_SEMAINE_TYPE_HEBDO, l_intNumJour, l_strJour) Then l_strJour = claAppGestionJour.JOUR_NON_TRAVAILLE
                End If
                If Not l_oSemaine.IsFLAG_SEMAINE_EXCEPTIONNELLE_ACTIVENull AndAlso l_oSemaine.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE AndAlso Not l_oSemaine.IsCOD_SEMAINE_EXCEPTIONNELLENull Then
                    f_Jour_Semaine(l_oSemaine.COD_SEMAINE_EXCEPTIONNELLE, l_intNumJour, l_strJour)
                End If
            End If
            Return l_strJour
        End Function

        ''' <summary>
        ''' Jour type du jour n° p_intNumJour (lundi = 1) de la semaine type, s'il y est défini.
        ''' </summary>
        Private Function f_Jour_Semaine(ByVal p_strSemaineType As String, ByVal p_intNumJour As Integer, ByRef p_strJour As String) As Boolean
            Dim l_oSemaineType As dsCalendrier.SEMAINE_TYPERow = _dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(p_strSemaineType)
            If Not f_Present(l_oSemaineType) Then Return False
            If Not (claAppGestionCalendrier.f_Drapeau(l_oSemaineType, "FLAG_J" & p_intNumJour & "_JOUR_TYPE_ACTIF") OrElse claAppGestionCalendrier.f_Drapeau(l_oSemaineType, "FLAG_J" & p_intNumJour & "_HORAIRE_EXCEPTIONNEL_ACTIF")) Then Return False
            If IsDBNull(l_oSemaineType("J" & p_intNumJour & "_COD_JOUR_TYPE")) Then Return False
            p_strJour = CStr(l_oSemaineType("J" & p_intNumJour & "_COD_JOUR_TYPE"))
            Return True
        End Function

#End Region

#Region "Outils"

        ''' <summary>
        ''' Année de la semaine de la date (la semaine 1 est celle du 4 janvier).
        ''' </summary>
        Private Shared Function f_Annee_Semaine(ByVal p_dte As Date) As Integer
            Dim l_intAnnee As Integer = p_dte.Year
            If p_dte.Month = 1 AndAlso DateTimeTools.GetFirstDayOfFirstWeek(l_intAnnee) > p_dte.Date Then Return l_intAnnee - 1
            If p_dte.Month = 12 AndAlso DateTimeTools.GetFirstDayOfFirstWeek(l_intAnnee + 1) <= p_dte.Date Then Return l_intAnnee + 1
            Return l_intAnnee
        End Function

        ' Enregistrement trouvé et non supprimé.
        Friend Shared Function f_Present(ByVal p_oRow As DataRow) As Boolean
            Return p_oRow IsNot Nothing AndAlso p_oRow.RowState <> DataRowState.Deleted AndAlso p_oRow.RowState <> DataRowState.Detached
        End Function

        ''' <summary>
        ''' Périodes de travail moins les pauses.
        ''' </summary>
        Private Shared Function f_Retirer(ByVal p_colTravail As List(Of Double()), ByVal p_colPauses As List(Of Double())) As List(Of Double())
            Dim l_col As List(Of Double()) = p_colTravail
            For Each l_tabPause As Double() In p_colPauses
                Dim l_colReste As New List(Of Double())
                For Each l_tab As Double() In l_col
                    If l_tabPause(1) <= l_tab(0) OrElse l_tabPause(0) >= l_tab(1) Then
                        l_colReste.Add(l_tab)
                    Else
                        If l_tabPause(0) > l_tab(0) Then l_colReste.Add(New Double() {l_tab(0), l_tabPause(0)})
                        If l_tabPause(1) < l_tab(1) Then l_colReste.Add(New Double() {l_tabPause(1), l_tab(1)})
                    End If
                Next
                l_col = l_colReste
            Next
            Return l_col
        End Function

        ''' <summary>
        ''' Segments triés, les segments qui se touchent ou se chevauchent réunis, à plat
        ''' (début, fin, début, fin...).
        ''' </summary>
        Private Shared Function f_Fusionner(ByVal p_col As List(Of Double())) As Double()
            Dim l_colTries As List(Of Double()) = p_col.Where(Function(p) p(1) > p(0)).OrderBy(Function(p) p(0)).ToList
            Dim l_colResultat As New List(Of Double)
            For Each l_tab As Double() In l_colTries
                If l_colResultat.Count > 0 AndAlso l_tab(0) <= l_colResultat(l_colResultat.Count - 1) Then
                    l_colResultat(l_colResultat.Count - 1) = Math.Max(l_colResultat(l_colResultat.Count - 1), l_tab(1))
                Else
                    l_colResultat.Add(l_tab(0))
                    l_colResultat.Add(l_tab(1))
                End If
            Next
            Return l_colResultat.ToArray
        End Function

#End Region

    End Class

End Namespace

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Temps de travail des calendriers d'un planning et dates des tâches dans le calendrier de
    ''' leur ressource (ClaAppPlanning.Chrono).
    ''' </summary>
    Public Class claAppChronoDP
        Inherits claAppChrono

#Region "Constantes"

        ''' <summary>Calendrier des tâches à planifier et de l'échelle de temps.</summary>
        Public Const CALENDRIER_BASE As String = "BaseCalendar"

#End Region

#Region "Variables"

        Private _oPlanning As ClaAppPlanning
        Private _oCalendarCollection As Object

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oPlanning.dsCalendrier)
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Repart des calendriers du planning : les journées déjà calculées sont oubliées.
        ''' </summary>
        Public Sub Initialise()
            f_Vider_Cache()
        End Sub

        ''' <summary>
        ''' Calendriers du Gantt, remis après chaque reconstruction : les calendriers du planning
        ''' ont pu changer, les journées calculées sont oubliées.
        ''' </summary>
        Public Property CalendarCollection() As Object
            Get
                Return _oCalendarCollection
            End Get
            Set(ByVal value As Object)
                _oCalendarCollection = value
                f_Vider_Cache()
            End Set
        End Property

        ''' <summary>
        ''' Calendrier d'une tâche : BaseCalendar pour une tâche à planifier, sinon celui de sa
        ''' ressource (à défaut celui noté sur la tâche).
        ''' </summary>
        Friend Function Code_Calendrier(ByVal p_oTache As dsTache.TACHERow) As String
            If Not p_oTache.IsFLAG_TACHE_A_PLANIFIERNull AndAlso p_oTache.FLAG_TACHE_A_PLANIFIER Then Return CALENDRIER_BASE
            If Not p_oTache.IsCOD_RESSOURCENull Then
                Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_oTache.COD_RESSOURCE)
                If l_oRessource IsNot Nothing AndAlso l_oRessource.RowState <> DataRowState.Deleted AndAlso Not l_oRessource.IsCOD_CALENDRIERNull Then Return l_oRessource.COD_CALENDRIER
            End If
            If p_oTache.IsSUP_COD_CALENDRIERNull Then Return String.Empty
            Return p_oTache.SUP_COD_CALENDRIER
        End Function

        ''' <summary>
        ''' La tâche commence à p_dteDebut (ou au début du temps travaillé qui suit) : sa
        ''' transition la précède et sa fin suit sa durée, en temps travaillé de son calendrier.
        ''' </summary>
        Public Sub Tache_Modifier_DateDebut(ByVal p_oTache As dsTache.TACHERow, ByVal p_dteDebut As Date)
            Dim l_strCalendrier As String = Code_Calendrier(p_oTache)
            Dim l_intTransition As Integer = If(p_oTache.IsDUREE_TRANSITIONNull, 0, p_oTache.DUREE_TRANSITION)
            Dim l_dteDebut As Date = Calendrier_GetStartOfNextWorktime(p_dteDebut, l_strCalendrier)
            Dim l_dteDebutTransition As Date = Calendrier_AddDuration(l_dteDebut, -l_intTransition, l_strCalendrier)
            Dim l_dteFin As Date = Nothing
            Dates_Tache(p_oTache, l_dteDebutTransition, l_intTransition, l_dteDebut, l_dteFin)
            p_oTache.DATE_DEBUT_TRANSITION = l_dteDebutTransition
            p_oTache.DATE_DEBUT_TACHE = l_dteDebut
            p_oTache.DATE_FIN_TACHE = l_dteFin
            p_oTache.DUREE_TACHE_PLANIFIEE_MAJOREE = l_intTransition + If(p_oTache.IsDUREE_TACHE_PLANIFIEENull, 0, p_oTache.DUREE_TACHE_PLANIFIEE)
        End Sub

        ''' <summary>
        ''' Début et fin d'une tâche dont la transition (p_intTransition minutes) commence à
        ''' p_dteDebutTransition : la tâche commence au temps travaillé qui suit sa transition.
        ''' </summary>
        Friend Sub Dates_Tache(ByVal p_oTache As dsTache.TACHERow, ByVal p_dteDebutTransition As Date, ByVal p_intTransition As Integer, _
                               ByRef p_dteDebut As Date, ByRef p_dteFin As Date)
            Dim l_strCalendrier As String = Code_Calendrier(p_oTache)
            Dim l_intDuree As Integer = If(p_oTache.IsDUREE_TACHE_PLANIFIEENull, 0, p_oTache.DUREE_TACHE_PLANIFIEE)
            p_dteDebut = Calendrier_AddDuration(p_dteDebutTransition, p_intTransition, l_strCalendrier)
            If l_intDuree > 0 Then p_dteDebut = Calendrier_GetStartOfNextWorktime(p_dteDebut, l_strCalendrier)
            p_dteFin = Calendrier_AddDuration(p_dteDebut, l_intDuree, l_strCalendrier)
        End Sub

#End Region

    End Class

End Namespace
