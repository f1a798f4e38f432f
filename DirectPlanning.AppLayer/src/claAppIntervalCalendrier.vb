Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Intervalle d'une journée de calendrier, en minutes depuis minuit (0 à 1440) : travaillé ou
    ''' non, et pour un intervalle non travaillé, pause ou non.
    ''' </summary>
    Public Class claAppIntervalCalendrier

#Region "Variables"

        Private _blnTravailler As Boolean
        Private _intDebut As Integer
        Private _intFin As Integer
        Private _blnEstPause As Boolean

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_blnTravailler As Boolean, ByVal p_intDebut As Integer, ByVal p_intFin As Integer, ByVal p_blnEstPause As Boolean)
            _blnTravailler = p_blnTravailler
            _intDebut = p_intDebut
            _intFin = p_intFin
            _blnEstPause = p_blnEstPause
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Travailler() As Boolean
            Get
                Return _blnTravailler
            End Get
        End Property

        Public ReadOnly Property Debut() As Integer
            Get
                Return _intDebut
            End Get
        End Property

        Public ReadOnly Property Fin() As Integer
            Get
                Return _intFin
            End Get
        End Property

        ''' <summary>Intervalle non travaillé pris dans le temps de travail (pause).</summary>
        Public ReadOnly Property EstPause() As Boolean
            Get
                Return _blnEstPause
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Intervalles d'une journée de calendrier. Les intervalles ajoutés s'appliquent dans l'ordre
    ''' (un intervalle ajouté après un autre l'emporte là où ils se recouvrent ; le reste de la
    ''' journée n'est pas travaillé) ; Calcul en déduit la suite des intervalles travaillés et non
    ''' travaillés qui couvre la journée.
    ''' </summary>
    Public Class claAppCollectionIntervalCalendrier

#Region "Variables"

        Private _dteJour As Date
        Private _strCode As String = String.Empty
        Private _colIntervalles As New List(Of claAppIntervalCalendrier)
        Private _colCalcules As New SortedList(Of Integer, claAppIntervalCalendrier)

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_dteJour As Date)
            _dteJour = p_dteJour
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Code de la journée (jour type) ; vide pour une journée propre à sa semaine.
        ''' </summary>
        Public Property Code() As String
            Get
                Return _strCode
            End Get
            Set(ByVal value As String)
                _strCode = If(value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property Intervalles() As List(Of claAppIntervalCalendrier)
            Get
                Return _colIntervalles
            End Get
        End Property

        ''' <summary>
        ''' Intervalles calculés par Calcul, par minute de début.
        ''' </summary>
        Public ReadOnly Property IntervalesCalcules() As SortedList(Of Integer, claAppIntervalCalendrier)
            Get
                Return _colCalcules
            End Get
        End Property

#End Region

#Region "Méthodes"

        Public Sub AddInterval(ByVal p_oIntervalle As claAppIntervalCalendrier)
            _colIntervalles.Add(p_oIntervalle)
        End Sub

        ''' <summary>
        ''' Calcule les intervalles de la journée. Sur l'échelle condensée (p_blnEchelle), un
        ''' intervalle non travaillé entre deux intervalles travaillés, ou venu d'une pause, est
        ''' une pause.
        ''' </summary>
        Public Sub Calcul(ByVal p_blnEchelle As Boolean)
            Dim l_tabTravail(MINUTES_24H00 - 1) As Boolean
            Dim l_tabPause(MINUTES_24H00 - 1) As Boolean
            For Each l_oIntervalle As claAppIntervalCalendrier In _colIntervalles
                For l_intMinute As Integer = Math.Max(0, l_oIntervalle.Debut) To Math.Min(MINUTES_24H00, l_oIntervalle.Fin) - 1
                    l_tabTravail(l_intMinute) = l_oIntervalle.Travailler
                    l_tabPause(l_intMinute) = p_blnEchelle AndAlso Not l_oIntervalle.Travailler AndAlso l_oIntervalle.EstPause
                Next
            Next

            _colCalcules.Clear()
            Dim l_intDebut As Integer = 0
            For l_intMinute As Integer = 1 To MINUTES_24H00
                If l_intMinute < MINUTES_24H00 AndAlso l_tabTravail(l_intMinute) = l_tabTravail(l_intDebut) AndAlso l_tabPause(l_intMinute) = l_tabPause(l_intDebut) Then Continue For
                Dim l_blnPause As Boolean = False
                If p_blnEchelle AndAlso Not l_tabTravail(l_intDebut) Then
                    l_blnPause = l_tabPause(l_intDebut) OrElse _
                        (l_intDebut > 0 AndAlso l_tabTravail(l_intDebut - 1) AndAlso l_intMinute < MINUTES_24H00 AndAlso l_tabTravail(l_intMinute))
                End If
                _colCalcules.Add(l_intDebut, New claAppIntervalCalendrier(l_tabTravail(l_intDebut), l_intDebut, l_intMinute, l_blnPause))
                l_intDebut = l_intMinute
            Next
        End Sub

        ''' <summary>Copie des intervalles ajoutés (sans le calcul).</summary>
        Friend Function Copy() As claAppCollectionIntervalCalendrier
            Dim l_oCopie As New claAppCollectionIntervalCalendrier(_dteJour)
            l_oCopie._strCode = _strCode
            l_oCopie._colIntervalles.AddRange(_colIntervalles)
            Return l_oCopie
        End Function

#End Region

    End Class

End Namespace
