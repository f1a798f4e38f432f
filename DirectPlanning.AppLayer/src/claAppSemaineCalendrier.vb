Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Profil d'une semaine de calendrier pour le Gantt : les sept journées (lundi = 1) issues de
    ''' la combinaison semaine annuelle / hebdomadaire / exceptionnelle, chacune en intervalles
    ''' travaillés ou non. Une équipe de nuit qui passe minuit déborde sur le jour suivant ; celle
    ''' du dimanche déborde sur la semaine suivante (FlagFactionNuitJ7), qui en reçoit une
    ''' variante par ReportFactionNuitPrecedente. Des profils de même combinaison ont le même Hash.
    ''' </summary>
    Public Class claAppSemaineCalendrier

#Region "Constantes"

        ' Une équipe de nuit qui finit avant 7 h 20 passe minuit.
        Private Const FIN_NUIT_LENDEMAIN As Integer = 440
        ' Une pause de nuit qui commence après 19 h est prise le jour de l'équipe, sinon le lendemain.
        Private Const DEBUT_PAUSE_NUIT_JOUR As Integer = 1140
        ' Suffixe des journées de l'échelle des temps condensée
        Private Const SUFFIXE_ECHELLE As String = "-1"

#End Region

#Region "Variables"

        Private _strCodeSemaineAnnuelle As String
        Private _strCodeSemaineHebdo As String
        Private _strCodeSemaineExceptionnelle As String
        Private _strCodeSemainePrecedente As String = String.Empty
        Private _blnEchelleCondensee As Boolean
        ' Journées 1 à 7 (intervalles propres à leur jour type), puis calculées par Calcul
        Private _tabJours(7) As claAppCollectionIntervalCalendrier
        Private _tabCalcules(7) As claAppCollectionIntervalCalendrier
        ' Intervalles reçus de la veille (1 à 7), et ceux que le dimanche passe à la semaine suivante (8)
        Private _tabReports(8) As List(Of claAppIntervalCalendrier)
        Private _strCodeJourJ7 As String = String.Empty

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_strCodeSemaineAnnuelle As String, ByVal p_strCodeSemaineHebdo As String, ByVal p_strCodeSemaineExceptionnelle As String)
            _strCodeSemaineAnnuelle = If(p_strCodeSemaineAnnuelle, String.Empty)
            _strCodeSemaineHebdo = If(p_strCodeSemaineHebdo, String.Empty)
            _strCodeSemaineExceptionnelle = If(p_strCodeSemaineExceptionnelle, String.Empty)
            For l_intJour As Integer = 1 To 8
                _tabReports(l_intJour) = New List(Of claAppIntervalCalendrier)
            Next
            For l_intJour As Integer = 1 To 7
                _tabJours(l_intJour) = New claAppCollectionIntervalCalendrier(Date.MinValue)
            Next
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property CodeSemaineAnnuelle() As String
            Get
                Return _strCodeSemaineAnnuelle
            End Get
        End Property

        Public ReadOnly Property CodeSemaineHebdo() As String
            Get
                Return _strCodeSemaineHebdo
            End Get
        End Property

        Public ReadOnly Property CodeSemaineExceptionnell() As String
            Get
                Return _strCodeSemaineExceptionnelle
            End Get
        End Property

        ''' <summary>
        ''' Clé du profil de la semaine précédente dont l'équipe de nuit du dimanche est reportée
        ''' sur cette semaine ; vide sans report.
        ''' </summary>
        Public Property CodeSemainePrecedente() As String
            Get
                Return _strCodeSemainePrecedente
            End Get
            Set(ByVal value As String)
                _strCodeSemainePrecedente = If(value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property Hash() As Integer
            Get
                Return GetHash(_strCodeSemaineAnnuelle, _strCodeSemaineHebdo, _strCodeSemaineExceptionnelle, _strCodeSemainePrecedente)
            End Get
        End Property

        ''' <summary>Vrai si l'équipe de nuit du dimanche passe sur la semaine suivante.</summary>
        Public ReadOnly Property FlagFactionNuitJ7() As Boolean
            Get
                Return _tabReports(8).Count > 0
            End Get
        End Property

        ''' <summary>Jour type du dimanche.</summary>
        Public ReadOnly Property CodeJourJ7() As String
            Get
                Return _strCodeJourJ7
            End Get
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Clé d'un profil : combinaison des semaines annuelle, hebdomadaire, exceptionnelle et
        ''' du report de la semaine précédente.
        ''' </summary>
        Public Shared Function GetHash(ByVal p_strAnnuelle As String, ByVal p_strHebdo As String, ByVal p_strExceptionnelle As String, ByVal p_strPrecedente As String) As Integer
            Return String.Join(ChrW(31), New String() {p_strAnnuelle, p_strHebdo, p_strExceptionnelle, p_strPrecedente}).GetHashCode
        End Function

        ''' <summary>Le profil est celui de l'échelle des temps condensée.</summary>
        Public Sub EstEchelleCondensee()
            _blnEchelleCondensee = True
        End Sub

        ''' <summary>
        ''' Journée n° p_intJour (lundi = 1) : intervalles du jour type p_oJour (journée non
        ''' travaillée pour JT_NT, JT_FERIE ou sans jour type) ; la part de nuit après minuit va au
        ''' jour suivant.
        ''' </summary>
        Public Sub SetJour(ByVal p_intJour As Integer, ByVal p_oJour As claAppGestionJour)
            Dim l_oJournee As New claAppCollectionIntervalCalendrier(Date.MinValue)
            Dim l_colLendemain As New List(Of claAppIntervalCalendrier)
            Dim l_strCode As String = String.Empty
            If p_oJour IsNot Nothing AndAlso p_oJour.EstCharger Then
                l_strCode = p_oJour.CODE_JOUR_TYPE
                f_Intervalles(p_oJour, l_oJournee.Intervalles, l_colLendemain)
            End If
            l_oJournee.Code = l_strCode & If(_blnEchelleCondensee AndAlso l_strCode.Length > 0, SUFFIXE_ECHELLE, String.Empty)
            _tabJours(p_intJour) = l_oJournee
            _tabCalcules(p_intJour) = Nothing
            _tabReports(p_intJour + 1) = l_colLendemain
            If p_intJour = 7 Then _strCodeJourJ7 = l_strCode
        End Sub

        ''' <summary>
        ''' Reporte sur le lundi la part après minuit de l'équipe de nuit du dimanche précédent
        ''' (jour type p_oJour).
        ''' </summary>
        Public Sub ReportFactionNuitPrecedente(ByVal p_oJour As claAppGestionJour)
            Dim l_colLendemain As New List(Of claAppIntervalCalendrier)
            If p_oJour IsNot Nothing AndAlso p_oJour.EstCharger Then f_Intervalles(p_oJour, New List(Of claAppIntervalCalendrier), l_colLendemain)
            _tabReports(1) = l_colLendemain
            _tabCalcules(1) = Nothing
        End Sub

        ''' <summary>Journée n° p_intJour, calculée si Calcul a été appelé.</summary>
        Public Function GetJour(ByVal p_intJour As Integer) As claAppCollectionIntervalCalendrier
            If _tabCalcules(p_intJour) IsNot Nothing Then Return _tabCalcules(p_intJour)
            Return _tabJours(p_intJour)
        End Function

        ''' <summary>
        ''' Calcule les intervalles des sept journées (intervalles du jour type, puis ceux reçus de
        ''' la veille) ; une journée qui reçoit des intervalles de la veille n'a plus de code : elle
        ''' est propre à cette semaine.
        ''' </summary>
        Public Sub Calcul(ByVal p_blnEchelle As Boolean)
            For l_intJour As Integer = 1 To 7
                Dim l_oJournee As claAppCollectionIntervalCalendrier = _tabJours(l_intJour).Copy
                If _tabReports(l_intJour).Count > 0 Then
                    l_oJournee.Intervalles.AddRange(_tabReports(l_intJour))
                    l_oJournee.Code = String.Empty
                End If
                l_oJournee.Calcul(p_blnEchelle)
                _tabCalcules(l_intJour) = l_oJournee
            Next
        End Sub

        ''' <summary>Copie du profil (sans le calcul).</summary>
        Public Function Copy() As claAppSemaineCalendrier
            Dim l_oCopie As New claAppSemaineCalendrier(_strCodeSemaineAnnuelle, _strCodeSemaineHebdo, _strCodeSemaineExceptionnelle)
            l_oCopie._strCodeSemainePrecedente = _strCodeSemainePrecedente
            l_oCopie._blnEchelleCondensee = _blnEchelleCondensee
            l_oCopie._strCodeJourJ7 = _strCodeJourJ7
            For l_intJour As Integer = 1 To 7
                l_oCopie._tabJours(l_intJour) = _tabJours(l_intJour).Copy
            Next
            For l_intJour As Integer = 1 To 8
                l_oCopie._tabReports(l_intJour) = New List(Of claAppIntervalCalendrier)(_tabReports(l_intJour))
            Next
            Return l_oCopie
        End Function

        ''' <summary>
        ''' Intervalles d'un jour type : ceux du jour (travail puis pauses de chaque faction) et
        ''' ceux qui passent au lendemain (nuit après minuit).
        ''' </summary>
        Private Shared Sub f_Intervalles(ByVal p_oJour As claAppGestionJour, ByVal p_colJour As List(Of claAppIntervalCalendrier), ByVal p_colLendemain As List(Of claAppIntervalCalendrier))
            If p_oJour.CODE_JOUR_TYPE = claAppGestionJour.JOUR_NON_TRAVAILLE OrElse p_oJour.CODE_JOUR_TYPE = claAppGestionJour.JOUR_FERIE Then Exit Sub
            If p_oJour.FLAG_FACTION_JOUR_ACTIVE Then
                f_Faction(p_oJour, eFaction.Jour, p_colJour, p_colLendemain)
            Else
                If p_oJour.FLAG_FACTION_MATIN_ACTIVE Then f_Faction(p_oJour, eFaction.Matin, p_colJour, p_colLendemain)
                If p_oJour.FLAG_FACTION_APRESMIDI_ACTIVE Then f_Faction(p_oJour, eFaction.ApresMidi, p_colJour, p_colLendemain)
                If p_oJour.FLAG_FACTION_NUIT_ACTIVE Then f_Faction(p_oJour, eFaction.Nuit, p_colJour, p_colLendemain)
            End If
        End Sub

        Private Shared Sub f_Faction(ByVal p_oJour As claAppGestionJour, ByVal p_eFaction As eFaction, ByVal p_colJour As List(Of claAppIntervalCalendrier), ByVal p_colLendemain As List(Of claAppIntervalCalendrier))
            Dim l_intDebut, l_intFin As Integer
            p_oJour.getHeureFaction(p_eFaction, l_intDebut, l_intFin)
            If p_eFaction = eFaction.Nuit Then
                If l_intFin < FIN_NUIT_LENDEMAIN Then
                    p_colJour.Add(New claAppIntervalCalendrier(True, l_intDebut, MINUTES_24H00, False))
                    p_colLendemain.Add(New claAppIntervalCalendrier(True, 0, l_intFin, False))
                ElseIf l_intFin <= MINUTES_24H00 Then
                    p_colJour.Add(New claAppIntervalCalendrier(True, l_intDebut, MINUTES_24H00, False))
                End If
            Else
                p_colJour.Add(New claAppIntervalCalendrier(True, l_intDebut, Math.Min(l_intFin, MINUTES_24H00), False))
            End If

            For l_intPause As Integer = 1 To 4
                Dim l_intDebutPause, l_intFinPause As Integer
                If Not p_oJour.getPauseFaction(p_eFaction, l_intPause, l_intDebutPause, l_intFinPause) Then Continue For
                If p_eFaction <> eFaction.Nuit Then
                    p_colJour.Add(New claAppIntervalCalendrier(False, l_intDebutPause, l_intFinPause, True))
                ElseIf l_intDebutPause > DEBUT_PAUSE_NUIT_JOUR Then
                    If l_intFinPause > DEBUT_PAUSE_NUIT_JOUR Then
                        p_colJour.Add(New claAppIntervalCalendrier(False, l_intDebutPause, l_intFinPause, True))
                    Else
                        p_colJour.Add(New claAppIntervalCalendrier(False, l_intDebutPause, MINUTES_24H00, True))
                        p_colLendemain.Add(New claAppIntervalCalendrier(False, 0, l_intFinPause, True))
                    End If
                Else
                    p_colLendemain.Add(New claAppIntervalCalendrier(False, l_intDebutPause, l_intFinPause, True))
                End If
            Next
        End Sub

#End Region

    End Class

End Namespace
