Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Détail d'une faction d'un jour type (JOUR_TYPE_DETAIL) : heures de début et de fin et
    ''' jusqu'à quatre pauses. Les heures sont vues comme des durées depuis minuit ; une fin à
    ''' 00:00 est la fin de la journée.
    ''' </summary>
    Public Class claAppGestionDetailJour
        Inherits claAppGestionRoot

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsCalendrier.JOUR_TYPE_DETAIL
            End Get
        End Property

        ''' <summary>
        ''' Casts the row loaded by the base class to the typed detail row; it is Nothing while no
        ''' row is loaded, so every property below needs a loaded row.
        ''' </summary>
        Public Shadows ReadOnly Property Enregistrement() As dsCalendrier.JOUR_TYPE_DETAILRow
            Get
                Return CType(MyBase.Enregistrement, dsCalendrier.JOUR_TYPE_DETAILRow)
            End Get
        End Property

        Public ReadOnly Property FACTION() As eFaction
            Get
                ' Casts the stored integer straight to eFaction with no range check, so a value
                ' with no matching member still comes back as an eFaction.
                Return CType(Enregistrement.FACTION, eFaction)
            End Get
        End Property

        Public Property DP_HEURE_DEBUT_FACTION() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_DEBUT_FACTION
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_DEBUT_FACTION = value
            End Set
        End Property

        Public Property DP_HEURE_FIN_FACTION() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_FIN_FACTION
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_FIN_FACTION = value
            End Set
        End Property

        Public Property FLAG_PAUSE_1_ACTIVE() As Boolean
            Get
                ' Goes through f_Pause_Active so that a DBNull flag reads as False instead of
                ' failing in the typed accessor; the setter below writes the typed column
                ' directly.
                Return f_Pause_Active(1)
            End Get
            Set(ByVal value As Boolean)
                ' Only the flag changes: the pause's start and end stay as they were, and Pause
                ' reports them again once the flag is set back to True.
                Enregistrement.FLAG_PAUSE_1_ACTIVE = value
            End Set
        End Property

        Public Property FLAG_PAUSE_2_ACTIVE() As Boolean
            Get
                Return f_Pause_Active(2)
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_PAUSE_2_ACTIVE = value
            End Set
        End Property

        Public Property FLAG_PAUSE_3_ACTIVE() As Boolean
            Get
                Return f_Pause_Active(3)
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_PAUSE_3_ACTIVE = value
            End Set
        End Property

        Public Property FLAG_PAUSE_4_ACTIVE() As Boolean
            Get
                Return f_Pause_Active(4)
            End Get
            Set(ByVal value As Boolean)
                Enregistrement.FLAG_PAUSE_4_ACTIVE = value
            End Set
        End Property

        Public Property DP_HEURE_DEBUT_PAUSE_1() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_DEBUT_PAUSE_1
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_DEBUT_PAUSE_1 = value
            End Set
        End Property

        Public Property DP_HEURE_FIN_PAUSE_1() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_FIN_PAUSE_1
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_FIN_PAUSE_1 = value
            End Set
        End Property

        Public Property DP_HEURE_DEBUT_PAUSE_2() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_DEBUT_PAUSE_2
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_DEBUT_PAUSE_2 = value
            End Set
        End Property

        Public Property DP_HEURE_FIN_PAUSE_2() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_FIN_PAUSE_2
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_FIN_PAUSE_2 = value
            End Set
        End Property

        Public Property DP_HEURE_DEBUT_PAUSE_3() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_DEBUT_PAUSE_3
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_DEBUT_PAUSE_3 = value
            End Set
        End Property

        Public Property DP_HEURE_FIN_PAUSE_3() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_FIN_PAUSE_3
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_FIN_PAUSE_3 = value
            End Set
        End Property

        Public Property DP_HEURE_DEBUT_PAUSE_4() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_DEBUT_PAUSE_4
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_DEBUT_PAUSE_4 = value
            End Set
        End Property

        Public Property DP_HEURE_FIN_PAUSE_4() As TimeSpan
            Get
                Return Enregistrement.DP_HEURE_FIN_PAUSE_4
            End Get
            Set(ByVal value As TimeSpan)
                Enregistrement.DP_HEURE_FIN_PAUSE_4 = value
            End Set
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Nouveau détail (code du jour type, faction) : journée de 0 h à 0 h, sans pause.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            ' The parameters are positional: index 0 is the day-type code and index 1 is the
            ' faction; any missing parameter leaves its column unchanged.
            Dim l_oDetail As dsCalendrier.JOUR_TYPE_DETAILRow = CType(p_oRow, dsCalendrier.JOUR_TYPE_DETAILRow)
            If p_tabParametres.Length > 0 Then l_oDetail.COD_JOUR_TYPE = CStr(p_tabParametres(0))
            ' CInt converts the faction parameter, so a value that is not numeric throws here
            ' before any hour is set.
            If p_tabParametres.Length > 1 Then l_oDetail.FACTION = CInt(p_tabParametres(1))
            ' Start 0 and end 0 make the faction cover the whole day, given that an end of 00:00
            ' means the end of the day.
            l_oDetail.DEBUT_FACTION = 0
            l_oDetail.FIN_FACTION = 0
            ' Clears the pauses so that all four flags hold False rather than DBNull; it runs on
            ' the new row directly because that row is not yet the loaded record.
            f_Effacer_Pauses(l_oDetail)
        End Sub

        ''' <summary>
        ''' Prend la ligne de détail déjà lue (par le jour type qui la porte).
        ''' </summary>
        Friend Sub Charger_Enregistrement(ByVal p_oRow As dsCalendrier.JOUR_TYPE_DETAILRow)
            ' Takes the row the caller already holds; there is no key lookup, so the row must
            ' belong to the JOUR_TYPE_DETAIL table.
            f_Charger_Enregistrement(p_oRow)
        End Sub

        ''' <summary>
        ''' Retire les quatre pauses de la faction.
        ''' </summary>
        Public Sub EffacePauses()
            ' Works on the loaded record, so a row must be loaded first.
            f_Effacer_Pauses(Enregistrement)
        End Sub

        ''' <summary>
        ''' Shared, so it can run on a row that is not the loaded record, as f_Initialiser_Nouveau
        ''' does.
        ''' </summary>
        Private Shared Sub f_Effacer_Pauses(ByVal p_oDetail As dsCalendrier.JOUR_TYPE_DETAILRow)
            For l_intPause As Integer = 1 To 4
                ' Column names are built from the pause number; for example, pause 3 gives
                ' FLAG_PAUSE_3_ACTIVE, DEBUT_PAUSE_3 and FIN_PAUSE_3. A renamed column only fails
                ' at run time.
                p_oDetail("FLAG_PAUSE_" & l_intPause & "_ACTIVE") = False
                p_oDetail("DEBUT_PAUSE_" & l_intPause) = 0
                p_oDetail("FIN_PAUSE_" & l_intPause) = 0
            Next
        End Sub

        Private Function f_Pause_Active(ByVal p_intPause As Integer) As Boolean
            ' The indexer by name returns DBNull instead of throwing, unlike the typed property.
            Dim l_oValeur As Object = Enregistrement("FLAG_PAUSE_" & p_intPause & "_ACTIVE")
            ' AndAlso stops at DBNull, so CBool only ever receives a real value.
            Return Not IsDBNull(l_oValeur) AndAlso CBool(l_oValeur)
        End Function

        ''' <summary>
        ''' Heures de la faction en minutes depuis minuit (fin de journée : 1440).
        ''' </summary>
        Friend Sub Heures(ByRef p_intDebut As Integer, ByRef p_intFin As Integer)
            ' A null column reads as 0; the value is otherwise returned as stored. For example,
            ' DEBUT_FACTION 480 and a null FIN_FACTION give 480 and 0.
            p_intDebut = If(Enregistrement.IsDEBUT_FACTIONNull, 0, Enregistrement.DEBUT_FACTION)
            p_intFin = If(Enregistrement.IsFIN_FACTIONNull, 0, Enregistrement.FIN_FACTION)
        End Sub

        ''' <summary>
        ''' Heures de la pause n° p_intPause (1 à 4) en minutes ; False si elle n'est pas active.
        ''' </summary>
        Friend Function Pause(ByVal p_intPause As Integer, ByRef p_intDebut As Integer, ByRef p_intFin As Integer) As Boolean
            ' Checks the range before building any column name, so pause 0 or 5 returns False. On
            ' False, the ByRef arguments keep whatever the caller put in them.
            If p_intPause < 1 OrElse p_intPause > 4 OrElse Not f_Pause_Active(p_intPause) Then Return False
            ' A null start or end reads as 0; for example, active pause 2 with DEBUT_PAUSE_2 600
            ' and a null FIN_PAUSE_2 gives 600 and 0.
            p_intDebut = If(IsDBNull(Enregistrement("DEBUT_PAUSE_" & p_intPause)), 0, CInt(Enregistrement("DEBUT_PAUSE_" & p_intPause)))
            p_intFin = If(IsDBNull(Enregistrement("FIN_PAUSE_" & p_intPause)), 0, CInt(Enregistrement("FIN_PAUSE_" & p_intPause)))
            Return True
        End Function

#End Region

    End Class

End Namespace
