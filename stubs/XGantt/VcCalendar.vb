' Stand-in for the calendars of the outside Gantt component (NETRONIC.XGantt): work days, work
' weeks, calendars and their periods, written from the program's callers only. A calendar answers
' for real: working minutes between two dates, work time at a date, next and previous work time.

#Region "Profils : jour type, semaine type"

''' <summary>
''' Profil d'un calendrier : jour type ou semaine type.
''' </summary>
Public MustInherit Class VcCalendarProfile

    ''' <summary>
    ''' Compteur partagé des modifications : tout changement d'un profil ou d'un calendrier
    ''' rend caduques les journées déjà calculées.
    ''' </summary>
    Friend Shared Version As Integer

End Class

''' <summary>
''' Jour type : les minutes travaillées d'une journée. Neuf, il est travaillé en entier ; chaque
''' intervalle ajouté recouvre les précédents.
''' </summary>
Public Class VcWorkday
    Inherits VcCalendarProfile

    Private ReadOnly _tabTravail(1439) As Boolean
    Private _tabSegments As Integer()

    Friend Sub New()
        For i As Integer = 0 To 1439
            _tabTravail(i) = True
        Next
    End Sub

    Public Sub AddWorkInterval(ByVal p_dteDebut As Date, ByVal p_dteFin As Date)
        f_Marquer(p_dteDebut, p_dteFin, True)
    End Sub

    Public Sub AddNonWorkInterval(ByVal p_dteDebut As Date, ByVal p_dteFin As Date)
        f_Marquer(p_dteDebut, p_dteFin, False)
    End Sub

    ''' <summary>
    ''' Seules les heures comptent. Une fin égale au début couvre la journée entière, une fin
    ''' avant le début (poste de nuit) couvre la fin et le début de la journée, une fin le
    ''' lendemain ou plus tard vaut minuit.
    ''' </summary>
    Private Sub f_Marquer(ByVal p_dteDebut As Date, ByVal p_dteFin As Date, ByVal p_blnTravail As Boolean)
        Dim intDebut As Integer = CInt(Math.Floor(p_dteDebut.TimeOfDay.TotalMinutes))
        Dim intFin As Integer = CInt(Math.Floor(p_dteFin.TimeOfDay.TotalMinutes))

        If p_dteFin.Date > p_dteDebut.Date AndAlso intFin <= intDebut Then intFin = 1440
        If intFin = intDebut Then
            intDebut = 0
            intFin = 1440
        End If
        If intFin > intDebut Then
            f_Remplir(intDebut, intFin, p_blnTravail)
        Else
            f_Remplir(intDebut, 1440, p_blnTravail)
            f_Remplir(0, intFin, p_blnTravail)
        End If
        _tabSegments = Nothing
        VcCalendarProfile.Version += 1
    End Sub

    Private Sub f_Remplir(ByVal p_intDebut As Integer, ByVal p_intFin As Integer, ByVal p_blnTravail As Boolean)
        For i As Integer = p_intDebut To p_intFin - 1
            _tabTravail(i) = p_blnTravail
        Next
    End Sub

    ''' <summary>
    ''' Périodes travaillées de la journée, en minutes depuis minuit : début, fin, début, fin...
    ''' </summary>
    Friend Function Segments() As Integer()
        If _tabSegments Is Nothing Then
            Dim lst As New List(Of Integer)
            Dim i As Integer = 0
            While i < 1440
                If _tabTravail(i) Then
                    Dim intDebut As Integer = i
                    While i < 1440 AndAlso _tabTravail(i)
                        i += 1
                    End While
                    lst.Add(intDebut)
                    lst.Add(i)
                Else
                    i += 1
                End If
            End While
            _tabSegments = lst.ToArray()
        End If
        Return _tabSegments
    End Function

End Class

''' <summary>
''' Semaine type : un jour type par jour de la semaine ; un jour sans jour type est travaillé.
''' </summary>
Public Class VcWorkweek
    Inherits VcCalendarProfile

    Private ReadOnly _tabJours(7) As VcWorkday

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Donne le jour type aux jours de p_Du à p_Au (semaine lundi-dimanche, reprise au lundi si
    ''' p_Au précède p_Du).
    ''' </summary>
    Public Sub AddWorkday(ByVal p_Jour As VcWorkday, ByVal p_Du As VcWeekday, ByVal p_Au As VcWeekday)
        Dim intJour As Integer = p_Du
        Do
            _tabJours(intJour) = p_Jour
            If intJour = p_Au Then Exit Do
            intJour = intJour Mod 7 + 1
        Loop
        VcCalendarProfile.Version += 1
    End Sub

    Friend Function Jour(ByVal p_dte As Date) As VcWorkday
        Dim intJour As Integer = CInt(p_dte.DayOfWeek)
        If intJour = 0 Then intJour = 7
        Return _tabJours(intJour)
    End Function

End Class

#End Region

#Region "Collections de profils"

Public Class VcWorkdayCollection

    Private ReadOnly _dicJours As New Dictionary(Of String, VcWorkday)

    Public Function WorkdayByName(ByVal p_strNom As String) As VcWorkday
        Dim oJour As VcWorkday = Nothing
        If p_strNom IsNot Nothing Then _dicJours.TryGetValue(p_strNom, oJour)
        Return oJour
    End Function

    ''' <summary>
    ''' Un nom déjà pris rend le jour type existant.
    ''' </summary>
    Public Function CreateWorkday(ByVal p_strNom As String) As VcWorkday
        Dim oJour As VcWorkday = WorkdayByName(p_strNom)
        If oJour Is Nothing Then
            oJour = New VcWorkday()
            _dicJours.Add(p_strNom, oJour)
        End If
        Return oJour
    End Function

    Friend Sub Vider()
        _dicJours.Clear()
        VcCalendarProfile.Version += 1
    End Sub

End Class

Public Class VcWorkweekCollection

    Private ReadOnly _dicSemaines As New Dictionary(Of String, VcWorkweek)

    Public Function WorkweekByName(ByVal p_strNom As String) As VcWorkweek
        Dim oSemaine As VcWorkweek = Nothing
        If p_strNom IsNot Nothing Then _dicSemaines.TryGetValue(p_strNom, oSemaine)
        Return oSemaine
    End Function

    ''' <summary>
    ''' Un nom déjà pris rend la semaine type existante.
    ''' </summary>
    Public Function CreateWorkweek(ByVal p_strNom As String) As VcWorkweek
        Dim oSemaine As VcWorkweek = WorkweekByName(p_strNom)
        If oSemaine Is Nothing Then
            oSemaine = New VcWorkweek()
            _dicSemaines.Add(p_strNom, oSemaine)
        End If
        Return oSemaine
    End Function

    Friend Sub Vider()
        _dicSemaines.Clear()
        VcCalendarProfile.Version += 1
    End Sub

End Class

#End Region

#Region "Périodes d'un calendrier"

''' <summary>
''' Période d'un calendrier : une semaine type ou un jour type sur des dates, ou un temps non
''' travaillé. Une période ajoutée par son seul nom ne change rien.
''' </summary>
Public Class VcInterval

    Private ReadOnly _strNom As String
    Friend Debut As Date
    Friend Fin As Date
    Friend Profil As VcCalendarProfile
    Friend NonTravail As Boolean

    Friend Sub New(ByVal p_strNom As String)
        _strNom = p_strNom
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

End Class

''' <summary>
''' Périodes d'un calendrier, dans l'ordre d'ajout : la dernière ajoutée l'emporte.
''' </summary>
Public Class VcIntervalCollection

    Private ReadOnly _lstPeriodes As New List(Of VcInterval)
    Private _intDernierNumero As Integer

    Public ReadOnly Property Count() As Integer
        Get
            Return _lstPeriodes.Count
        End Get
    End Property

    Public Function IntervalByIndex(ByVal p_intIndex As Integer) As VcInterval
        Return _lstPeriodes(p_intIndex)
    End Function

    Public Function Add(ByVal p_strNom As String) As VcInterval
        Dim oPeriode As New VcInterval(p_strNom)
        _lstPeriodes.Add(oPeriode)
        VcCalendarProfile.Version += 1
        Return oPeriode
    End Function

    ''' <summary>
    ''' Retire la première période de ce nom.
    ''' </summary>
    Public Sub Remove(ByVal p_strNom As String)
        Dim intIndex As Integer = _lstPeriodes.FindIndex(Function(p) p.Name = p_strNom)
        If intIndex >= 0 Then
            _lstPeriodes.RemoveAt(intIndex)
            VcCalendarProfile.Version += 1
        End If
    End Sub

    Friend Function Ajouter(ByVal p_Profil As VcCalendarProfile, ByVal p_dteDebut As Date, ByVal p_dteFin As Date, ByVal p_blnNonTravail As Boolean) As VcInterval
        _intDernierNumero += 1
        Dim oPeriode As VcInterval = Add("Interval_" & _intDernierNumero)
        oPeriode.Profil = p_Profil
        oPeriode.Debut = p_dteDebut
        oPeriode.Fin = p_dteFin
        oPeriode.NonTravail = p_blnNonTravail
        Return oPeriode
    End Function

    Friend ReadOnly Property Liste() As List(Of VcInterval)
        Get
            Return _lstPeriodes
        End Get
    End Property

End Class

''' <summary>
''' Profils (semaines et jours types) employés par les périodes d'un calendrier.
''' </summary>
Public Class VcCalendarProfileCollection

    Private ReadOnly _oCalendrier As VcCalendar

    Friend Sub New(ByVal p_oCalendrier As VcCalendar)
        _oCalendrier = p_oCalendrier
    End Sub

    Private Function f_Profils() As List(Of VcCalendarProfile)
        Return _oCalendrier.IntervalCollection.Liste.Where(Function(p) p.Profil IsNot Nothing).Select(Function(p) p.Profil).Distinct().ToList()
    End Function

    ''' <summary>
    ''' Rend Nothing hors des bornes.
    ''' </summary>
    Public Function CalendarProfileByIndex(ByVal p_intIndex As Integer) As VcCalendarProfile
        Dim lst As List(Of VcCalendarProfile) = f_Profils()
        If p_intIndex < 0 OrElse p_intIndex >= lst.Count Then Return Nothing
        Return lst(p_intIndex)
    End Function

End Class

#End Region

#Region "Calendrier"

''' <summary>
''' Calendrier : des semaines types et jours types posés sur des dates (la dernière période posée
''' l'emporte), moins ses temps non travaillés. Un jour sans période est travaillé en entier, ou
''' suit BaseCalendar pour un calendrier dérivé.
''' </summary>
Public Class VcCalendar

    Private ReadOnly _strNom As String
    Private ReadOnly _oCollection As VcCalendarCollection
    Private ReadOnly _oPeriodes As New VcIntervalCollection
    Private ReadOnly _oProfils As VcCalendarProfileCollection
    Private _eType As VcCalendarType = VcCalendarType.vcCalendarTypeStandard

    Private ReadOnly _dicJours As New Dictionary(Of Date, Integer())
    Private _intVersionCache As Integer = -1

    ' Temps non travaillés triés par début, et la plus longue durée (pour la recherche).
    Private _lstNonTravail As List(Of VcInterval)
    Private _dblDureeMaxNonTravail As Double
    ' Périodes posées avec un profil, et jours couverts par une période (celles de BaseCalendar
    ' comprises pour un calendrier dérivé) : hors d'eux, un jour est travaillé en entier.
    Private _lstProfils As List(Of VcInterval)
    Private _dteEtendueDebut As Date = Date.MaxValue
    Private _dteEtendueFin As Date = Date.MinValue
    Private Shared ReadOnly JOURNEE_PLEINE As Integer() = {0, 1440}

    ''' <summary>Recherche bornée à dix ans de part et d'autre d'une date.</summary>
    Private Const NB_JOURS_RECHERCHE As Integer = 3660

    Friend Sub New(ByVal p_strNom As String, ByVal p_oCollection As VcCalendarCollection)
        _strNom = p_strNom
        _oCollection = p_oCollection
        _oProfils = New VcCalendarProfileCollection(Me)
    End Sub

#Region "Propriétés"

    Public ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

    Public Property Type() As VcCalendarType
        Get
            Return _eType
        End Get
        Set(ByVal value As VcCalendarType)
            _eType = value
            VcCalendarProfile.Version += 1
        End Set
    End Property

    Public ReadOnly Property IntervalCollection() As VcIntervalCollection
        Get
            Return _oPeriodes
        End Get
    End Property

    Public ReadOnly Property CalendarProfileCollection() As VcCalendarProfileCollection
        Get
            Return _oProfils
        End Get
    End Property

#End Region

#Region "Construction"

    Public Sub AddWorkweek(ByVal p_Semaine As VcWorkweek, ByVal p_dteDebut As Date, ByVal p_dteFin As Date)
        ' Une semaine type se pose sur des jours entiers : le jour de fin est compris.
        _oPeriodes.Ajouter(p_Semaine, p_dteDebut.Date, p_dteFin.Date.AddDays(1), False)
    End Sub

    Public Sub AddWorkday(ByVal p_Jour As VcWorkday, ByVal p_dteDebut As Date, ByVal p_dteFin As Date)
        ' De p_dteDebut à p_dteFin exclue ; une fin égale au début couvre ce jour.
        Dim dteFin As Date = p_dteFin.Date
        If dteFin <= p_dteDebut.Date Then dteFin = p_dteDebut.Date.AddDays(1)
        _oPeriodes.Ajouter(p_Jour, p_dteDebut.Date, dteFin, False)
    End Sub

    Public Sub AddNonWorkInterval(ByVal p_dteDebut As Date, ByVal p_dteFin As Date)
        _oPeriodes.Ajouter(Nothing, p_dteDebut, p_dteFin, True)
    End Sub

    ''' <summary>
    ''' Oublie les journées calculées ; elles le sont à nouveau à la demande.
    ''' </summary>
    Public Sub Update()
        _intVersionCache = -1
    End Sub

#End Region

#Region "Calculs"

    ''' <summary>
    ''' Minutes travaillées de p_dteDebut à p_dteFin (négatif si la fin précède le début).
    ''' </summary>
    Public Function CalcDuration(ByVal p_dteDebut As Date, ByVal p_dteFin As Date) As Integer
        If p_dteFin < p_dteDebut Then Return -CalcDuration(p_dteFin, p_dteDebut)
        Return CInt(Math.Round(MinutesTravaillees(p_dteDebut, p_dteFin)))
    End Function

    Friend Function MinutesTravaillees(ByVal p_dteDebut As Date, ByVal p_dteFin As Date) As Double
        Dim dblTotal As Double = 0
        Dim dteJour As Date = p_dteDebut.Date
        f_Valider_Cache()
        While dteJour < p_dteFin
            ' Jours pleins hors des périodes : travaillés en entier, comptés d'un coup.
            If dteJour > p_dteDebut.Date AndAlso dteJour < p_dteFin.Date AndAlso (dteJour < _dteEtendueDebut OrElse dteJour >= _dteEtendueFin) Then
                Dim dteSaut As Date = If(dteJour < _dteEtendueDebut AndAlso _dteEtendueDebut < p_dteFin.Date, _dteEtendueDebut, p_dteFin.Date)
                dblTotal += (dteSaut - dteJour).TotalDays * 1440
                dteJour = dteSaut
                Continue While
            End If
            Dim dblDe As Double = If(dteJour = p_dteDebut.Date, p_dteDebut.TimeOfDay.TotalMinutes, 0)
            Dim dblA As Double = If(dteJour = p_dteFin.Date, p_dteFin.TimeOfDay.TotalMinutes, 1440)
            Dim tab As Integer() = SegmentsDuJour(dteJour)
            For i As Integer = 0 To tab.Length - 1 Step 2
                Dim dblRecouvre As Double = Math.Min(dblA, tab(i + 1)) - Math.Max(dblDe, tab(i))
                If dblRecouvre > 0 Then dblTotal += dblRecouvre
            Next
            dteJour = dteJour.AddDays(1)
        End While
        Return dblTotal
    End Function

    Public Function IsWorktime(ByVal p_dte As Date) As Boolean
        Dim dblMinute As Double = p_dte.TimeOfDay.TotalMinutes
        Dim tab As Integer() = SegmentsDuJour(p_dte.Date)
        For i As Integer = 0 To tab.Length - 1 Step 2
            If dblMinute >= tab(i) AndAlso dblMinute < tab(i + 1) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' p_dte si c'est du temps travaillé, sinon le début de la période travaillée suivante
    ''' (p_dte s'il n'y en a pas dans les dix ans).
    ''' </summary>
    Public Function GetStartOfNextWorktime(ByVal p_dte As Date) As Date
        If IsWorktime(p_dte) Then Return p_dte
        Dim dblMinute As Double = p_dte.TimeOfDay.TotalMinutes
        For intJour As Integer = 0 To NB_JOURS_RECHERCHE
            Dim dteJour As Date = p_dte.Date.AddDays(intJour)
            Dim tab As Integer() = SegmentsDuJour(dteJour)
            For i As Integer = 0 To tab.Length - 1 Step 2
                If intJour > 0 OrElse tab(i) >= dblMinute Then Return dteJour.AddMinutes(tab(i))
            Next
        Next
        Return p_dte
    End Function

    ''' <summary>
    ''' p_dte si c'est du temps travaillé, sinon la fin de la période travaillée précédente
    ''' (p_dte s'il n'y en a pas dans les dix ans).
    ''' </summary>
    Public Function GetEndOfPreviousWorktime(ByVal p_dte As Date) As Date
        If IsWorktime(p_dte) Then Return p_dte
        Dim dblMinute As Double = p_dte.TimeOfDay.TotalMinutes
        For intJour As Integer = 0 To NB_JOURS_RECHERCHE
            Dim dteJour As Date = p_dte.Date.AddDays(-intJour)
            Dim tab As Integer() = SegmentsDuJour(dteJour)
            For i As Integer = tab.Length - 2 To 0 Step -2
                If intJour > 0 OrElse tab(i + 1) <= dblMinute Then Return dteJour.AddMinutes(tab(i + 1))
            Next
        Next
        Return p_dte
    End Function

    ''' <summary>
    ''' Date atteinte en ajoutant p_dblMinutes de temps travaillé à p_dte (en retirant si négatif).
    ''' </summary>
    Friend Function AjouterMinutes(ByVal p_dte As Date, ByVal p_dblMinutes As Double) As Date
        Dim dblReste As Double = Math.Abs(p_dblMinutes)
        Dim blnAvant As Boolean = p_dblMinutes >= 0
        Dim dteJour As Date = p_dte.Date
        For intJour As Integer = 0 To NB_JOURS_RECHERCHE
            Dim tab As Integer() = SegmentsDuJour(dteJour)
            If blnAvant Then
                Dim dblDe As Double = If(intJour = 0, p_dte.TimeOfDay.TotalMinutes, 0)
                For i As Integer = 0 To tab.Length - 1 Step 2
                    Dim dblDebut As Double = Math.Max(dblDe, tab(i))
                    If tab(i + 1) > dblDebut Then
                        If tab(i + 1) - dblDebut >= dblReste Then Return dteJour.AddMinutes(dblDebut + dblReste)
                        dblReste -= tab(i + 1) - dblDebut
                    End If
                Next
                dteJour = dteJour.AddDays(1)
            Else
                Dim dblA As Double = If(intJour = 0, p_dte.TimeOfDay.TotalMinutes, 1440)
                For i As Integer = tab.Length - 2 To 0 Step -2
                    Dim dblFin As Double = Math.Min(dblA, tab(i + 1))
                    If dblFin > tab(i) Then
                        If dblFin - tab(i) >= dblReste Then Return dteJour.AddMinutes(dblFin - dblReste)
                        dblReste -= dblFin - tab(i)
                    End If
                Next
                dteJour = dteJour.AddDays(-1)
            End If
        Next
        Return p_dte.AddMinutes(p_dblMinutes)
    End Function

    ''' <summary>
    ''' Périodes travaillées d'un jour, en minutes depuis minuit (début, fin, début, fin...).
    ''' </summary>
    Friend Function SegmentsDuJour(ByVal p_dteJour As Date) As Integer()
        f_Valider_Cache()
        If p_dteJour < _dteEtendueDebut OrElse p_dteJour >= _dteEtendueFin Then Return JOURNEE_PLEINE
        Dim tab As Integer() = Nothing
        If Not _dicJours.TryGetValue(p_dteJour, tab) Then
            tab = f_Retirer_NonTravail(p_dteJour, f_Segments_Profil(p_dteJour))
            _dicJours(p_dteJour) = tab
        End If
        Return tab
    End Function

    ' Oublie les journées calculées après un changement d'un profil ou d'un calendrier.
    Private Sub f_Valider_Cache()
        If _intVersionCache = VcCalendarProfile.Version Then Return
        _dicJours.Clear()
        _intVersionCache = VcCalendarProfile.Version
        _lstProfils = _oPeriodes.Liste.Where(Function(p) p.Profil IsNot Nothing).ToList()
        _lstNonTravail = _oPeriodes.Liste.Where(Function(p) p.NonTravail AndAlso p.Fin > p.Debut).OrderBy(Function(p) p.Debut).ToList()
        _dblDureeMaxNonTravail = 0
        _dteEtendueDebut = Date.MaxValue
        _dteEtendueFin = Date.MinValue
        For Each oPeriode As VcInterval In _lstProfils.Concat(_lstNonTravail)
            _dblDureeMaxNonTravail = Math.Max(_dblDureeMaxNonTravail, If(oPeriode.NonTravail, (oPeriode.Fin - oPeriode.Debut).TotalMinutes, 0))
            If oPeriode.Debut.Date < _dteEtendueDebut Then _dteEtendueDebut = oPeriode.Debut.Date
            Dim dteFin As Date = If(oPeriode.Fin = oPeriode.Fin.Date, oPeriode.Fin, oPeriode.Fin.Date.AddDays(1))
            If dteFin > _dteEtendueFin Then _dteEtendueFin = dteFin
        Next
        Dim oBase As VcCalendar = f_Base()
        If oBase IsNot Nothing Then
            oBase.f_Valider_Cache()
            If oBase._dteEtendueDebut < _dteEtendueDebut Then _dteEtendueDebut = oBase._dteEtendueDebut
            If oBase._dteEtendueFin > _dteEtendueFin Then _dteEtendueFin = oBase._dteEtendueFin
        End If
    End Sub

    ' BaseCalendar, que suit un calendrier dérivé hors de ses propres périodes.
    Private Function f_Base() As VcCalendar
        If _eType <> VcCalendarType.vcCalendarTypeDerivedFrom OrElse _oCollection Is Nothing Then Return Nothing
        Dim oBase As VcCalendar = _oCollection.CalendarByName(VcCalendarCollection.NOM_CALENDRIER_BASE)
        Return If(oBase Is Me, Nothing, oBase)
    End Function

    ' Segments donnés par la dernière semaine ou le dernier jour type posé sur ce jour.
    Private Function f_Segments_Profil(ByVal p_dteJour As Date) As Integer()
        Dim lst As List(Of VcInterval) = _lstProfils
        For i As Integer = lst.Count - 1 To 0 Step -1
            Dim oPeriode As VcInterval = lst(i)
            If oPeriode.Debut <= p_dteJour AndAlso p_dteJour < oPeriode.Fin Then
                Dim oJour As VcWorkday
                If TypeOf oPeriode.Profil Is VcWorkweek Then
                    oJour = DirectCast(oPeriode.Profil, VcWorkweek).Jour(p_dteJour)
                Else
                    oJour = DirectCast(oPeriode.Profil, VcWorkday)
                End If
                If oJour Is Nothing Then Return JOURNEE_PLEINE
                Return oJour.Segments()
            End If
        Next
        Dim oBase As VcCalendar = f_Base()
        If oBase IsNot Nothing Then Return oBase.SegmentsDuJour(p_dteJour)
        Return JOURNEE_PLEINE
    End Function

    ' Retire des segments les temps non travaillés qui touchent ce jour.
    Private Function f_Retirer_NonTravail(ByVal p_dteJour As Date, ByVal p_tabSegments As Integer()) As Integer()
        If _lstNonTravail.Count = 0 Then Return p_tabSegments

        Dim dteFinJour As Date = p_dteJour.AddDays(1)
        ' Première période qui commence après la fin du jour, puis retour en arrière.
        Dim intBas As Integer = 0
        Dim intHaut As Integer = _lstNonTravail.Count
        While intBas < intHaut
            Dim intMilieu As Integer = (intBas + intHaut) \ 2
            If _lstNonTravail(intMilieu).Debut < dteFinJour Then intBas = intMilieu + 1 Else intHaut = intMilieu
        End While
        Dim dteLimite As Date = p_dteJour.AddMinutes(-_dblDureeMaxNonTravail)

        Dim tabMinutes As Boolean() = Nothing
        For i As Integer = intBas - 1 To 0 Step -1
            Dim oPeriode As VcInterval = _lstNonTravail(i)
            If oPeriode.Debut < dteLimite Then Exit For
            If oPeriode.Fin > p_dteJour Then
                If tabMinutes Is Nothing Then tabMinutes = f_Minutes(p_tabSegments)
                Dim intDe As Integer = CInt(Math.Floor(Math.Max(0, (oPeriode.Debut - p_dteJour).TotalMinutes)))
                Dim intA As Integer = CInt(Math.Ceiling(Math.Min(1440, (oPeriode.Fin - p_dteJour).TotalMinutes)))
                For m As Integer = intDe To intA - 1
                    tabMinutes(m) = False
                Next
            End If
        Next
        If tabMinutes Is Nothing Then Return p_tabSegments

        Dim lst As New List(Of Integer)
        Dim j As Integer = 0
        While j < 1440
            If tabMinutes(j) Then
                Dim intDebut As Integer = j
                While j < 1440 AndAlso tabMinutes(j)
                    j += 1
                End While
                lst.Add(intDebut)
                lst.Add(j)
            Else
                j += 1
            End If
        End While
        Return lst.ToArray()
    End Function

    Private Shared Function f_Minutes(ByVal p_tabSegments As Integer()) As Boolean()
        Dim tab(1439) As Boolean
        For i As Integer = 0 To p_tabSegments.Length - 1 Step 2
            For m As Integer = p_tabSegments(i) To p_tabSegments(i + 1) - 1
                tab(m) = True
            Next
        Next
        Return tab
    End Function

#End Region

End Class

''' <summary>
''' Calendriers du diagramme, par nom.
''' </summary>
Public Class VcCalendarCollection

    Friend Const NOM_CALENDRIER_BASE As String = "BaseCalendar"

    Private ReadOnly _lstCalendriers As New List(Of VcCalendar)

    Public ReadOnly Property Count() As Integer
        Get
            Return _lstCalendriers.Count
        End Get
    End Property

    Public Function CalendarByName(ByVal p_strNom As String) As VcCalendar
        Return _lstCalendriers.Find(Function(c) c.Name = p_strNom)
    End Function

    Public Function CalendarByIndex(ByVal p_intIndex As Integer) As VcCalendar
        Return _lstCalendriers(p_intIndex)
    End Function

    ''' <summary>
    ''' Un nom déjà pris rend le calendrier existant.
    ''' </summary>
    Public Function CreateCalendar(ByVal p_strNom As String) As VcCalendar
        Dim oCalendrier As VcCalendar = CalendarByName(p_strNom)
        If oCalendrier Is Nothing Then
            oCalendrier = New VcCalendar(p_strNom, Me)
            _lstCalendriers.Add(oCalendrier)
            VcCalendarProfile.Version += 1
        End If
        Return oCalendrier
    End Function

    Public Sub Remove(ByVal p_strNom As String)
        If _lstCalendriers.RemoveAll(Function(c) c.Name = p_strNom) > 0 Then VcCalendarProfile.Version += 1
    End Sub

    Friend Sub Vider()
        _lstCalendriers.Clear()
        VcCalendarProfile.Version += 1
    End Sub

    Friend ReadOnly Property Liste() As List(Of VcCalendar)
        Get
            Return _lstCalendriers
        End Get
    End Property

End Class

#End Region
