' Membres écrits à la main de dsCalendrier : heures des factions et des pauses d'un jour type
' (JOUR_TYPE_DETAIL, en minutes depuis minuit) et plages de l'ancien jour type (JOUR_TYPE_OLD,
' en dates) vues comme des durées depuis minuit (TimeSpan).

Namespace DirectPlanning

#Region "Heures en minutes"

    ''' <summary>
    ''' Heures du jour stockées en minutes depuis minuit. Une fin à 00:00 est la fin de la
    ''' journée : elle est stockée 1440 et relue 00:00.
    ''' </summary>
    Friend Module modHeuresCalendrier

        ''' <summary>
        ''' Reads a stored minute count back as a time of day. A null column reads as TimeSpan.Zero,
        ''' the same as a start stored at 00:00, so callers cannot tell an empty slot from midnight
        ''' through this function.
        ''' </summary>
        Friend Function f_Lire_Heure(ByVal p_oLigne As DataRow, ByVal p_strColonne As String) As TimeSpan
            If p_oLigne.IsNull(p_strColonne) Then Return TimeSpan.Zero
            ' The modulo folds the end-of-day value written by f_Ecrire_Heure back to 00:00. If
            ' MINUTES_24H00 is 1440, a stored 1440 reads as 0 minutes and a stored 510 reads as
            ' 08:30.
            Return TimeSpan.FromMinutes(CInt(p_oLigne(p_strColonne)) Mod MINUTES_24H00)
        End Function

        ''' <summary>
        ''' Writes a time of day as whole minutes since midnight, keeping the stored value within
        ''' one day. p_blnFin marks an end time, so midnight is stored as the end of the day instead
        ''' of its start.
        ''' </summary>
        Friend Sub f_Ecrire_Heure(ByVal p_oLigne As DataRow, ByVal p_strColonne As String, ByVal p_tsHeure As TimeSpan, ByVal p_blnFin As Boolean)
            ' Seconds are rounded to the nearest minute before folding, and spans of a day or more
            ' wrap. With a 1440-minute day, 25:00 gives 1500 Mod 1440 = 60 and is stored as 01:00.
            Dim l_intMinutes As Integer = CInt(Math.Round(p_tsHeure.TotalMinutes)) Mod MINUTES_24H00
            ' VB Mod keeps the sign of the dividend, so a negative span gives a negative
            ' remainder. Adding one day brings it back into range: -00:30 gives -30, which is
            ' stored as 1410 (23:30).
            If l_intMinutes < 0 Then l_intMinutes += MINUTES_24H00
            ' Only end times take this branch. An end at 00:00 (or exactly 24:00) is stored as the
            ' full day, so it stays after any start in the same day. A start at 00:00 stays 0.
            If p_blnFin AndAlso l_intMinutes = 0 Then l_intMinutes = MINUTES_24H00
            p_oLigne(p_strColonne) = l_intMinutes
        End Sub

        ' Base des dates des plages de l'ancien jour type
        Friend ReadOnly DATE_BASE_PLAGE As New Date(1900, 1, 1)

        ''' <summary>
        ''' Old day-type ranges are stored as dates and only the time part counts. The date part is
        ''' ignored, and a null reads as 00:00.
        ''' </summary>
        Friend Function f_Lire_Plage(ByVal p_oLigne As DataRow, ByVal p_strColonne As String) As TimeSpan
            If p_oLigne.IsNull(p_strColonne) Then Return TimeSpan.Zero
            Return CDate(p_oLigne(p_strColonne)).TimeOfDay
        End Function

        Friend Sub f_Ecrire_Plage(ByVal p_oLigne As DataRow, ByVal p_strColonne As String, ByVal p_tsHeure As TimeSpan)
            ' The tick modulo drops whole days, and the rest is added to DATE_BASE_PLAGE. Unlike
            ' f_Ecrire_Heure there is no end-of-day case, so 24:00 is stored as 00:00. A negative
            ' span keeps its sign and lands on the previous day: -01:00 gives 31 Dec 1899 23:00,
            ' which f_Lire_Plage reads back as 23:00.
            p_oLigne(p_strColonne) = DATE_BASE_PLAGE.Add(TimeSpan.FromTicks(p_tsHeure.Ticks Mod TimeSpan.TicksPerDay))
        End Sub

    End Module

#End Region

    Partial Public Class dsCalendrier

#Region "JOUR_TYPE_DETAIL"

        Partial Public Class JOUR_TYPE_DETAILRow

            ''' <summary>
            ''' Start properties pass False to f_Ecrire_Heure, so setting 00:00 stores 0.
            ''' </summary>
            Public Property DP_HEURE_DEBUT_FACTION() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "DEBUT_FACTION")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "DEBUT_FACTION", value, False)
                End Set
            End Property

            ''' <summary>
            ''' End properties pass True, so setting TimeSpan.Zero stores the end of the day. The
            ''' getter still returns 00:00, so a value that is read and then written back keeps its
            ''' end-of-day meaning.
            ''' </summary>
            Public Property DP_HEURE_FIN_FACTION() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "FIN_FACTION")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "FIN_FACTION", value, True)
                End Set
            End Property

            ''' <summary>
            ''' Pauses 1 to 4 follow the same pairing on their own columns: the DEBUT setter passes
            ''' False and the FIN setter passes True.
            ''' </summary>
            Public Property DP_HEURE_DEBUT_PAUSE_1() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "DEBUT_PAUSE_1")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "DEBUT_PAUSE_1", value, False)
                End Set
            End Property

            Public Property DP_HEURE_FIN_PAUSE_1() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "FIN_PAUSE_1")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "FIN_PAUSE_1", value, True)
                End Set
            End Property

            Public Property DP_HEURE_DEBUT_PAUSE_2() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "DEBUT_PAUSE_2")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "DEBUT_PAUSE_2", value, False)
                End Set
            End Property

            Public Property DP_HEURE_FIN_PAUSE_2() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "FIN_PAUSE_2")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "FIN_PAUSE_2", value, True)
                End Set
            End Property

            Public Property DP_HEURE_DEBUT_PAUSE_3() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "DEBUT_PAUSE_3")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "DEBUT_PAUSE_3", value, False)
                End Set
            End Property

            Public Property DP_HEURE_FIN_PAUSE_3() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "FIN_PAUSE_3")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "FIN_PAUSE_3", value, True)
                End Set
            End Property

            Public Property DP_HEURE_DEBUT_PAUSE_4() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "DEBUT_PAUSE_4")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "DEBUT_PAUSE_4", value, False)
                End Set
            End Property

            Public Property DP_HEURE_FIN_PAUSE_4() As TimeSpan
                Get
                    Return f_Lire_Heure(Me, "FIN_PAUSE_4")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Heure(Me, "FIN_PAUSE_4", value, True)
                End Set
            End Property

        End Class

#End Region

#Region "JOUR_TYPE_OLD"

        Partial Public Class JOUR_TYPE_OLDRow

            ''' <summary>
            ''' Range properties go through f_Lire_Plage and f_Ecrire_Plage, which keep only the
            ''' time of day. Starts and ends are written alike, with no end-of-day handling.
            ''' </summary>
            Public Property DP_PLAGE_1_DEBUT() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_1_DEBUT")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_1_DEBUT", value)
                End Set
            End Property

            Public Property DP_PLAGE_1_FIN() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_1_FIN")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_1_FIN", value)
                End Set
            End Property

            Public Property DP_PLAGE_2_DEBUT() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_2_DEBUT")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_2_DEBUT", value)
                End Set
            End Property

            Public Property DP_PLAGE_2_FIN() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_2_FIN")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_2_FIN", value)
                End Set
            End Property

            Public Property DP_PLAGE_3_DEBUT() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_3_DEBUT")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_3_DEBUT", value)
                End Set
            End Property

            Public Property DP_PLAGE_3_FIN() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_3_FIN")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_3_FIN", value)
                End Set
            End Property

            Public Property DP_PLAGE_4_DEBUT() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_4_DEBUT")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_4_DEBUT", value)
                End Set
            End Property

            Public Property DP_PLAGE_4_FIN() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_4_FIN")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_4_FIN", value)
                End Set
            End Property

            Public Property DP_PLAGE_5_DEBUT() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_5_DEBUT")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_5_DEBUT", value)
                End Set
            End Property

            ''' <summary>
            ''' Like the other range ends, range 5's end stores 24:00 as 00:00 on the base date, so
            ''' it reads back as 00:00, not after its start.
            ''' </summary>
            Public Property DP_PLAGE_5_FIN() As TimeSpan
                Get
                    Return f_Lire_Plage(Me, "PLAGE_5_FIN")
                End Get
                Set(ByVal value As TimeSpan)
                    f_Ecrire_Plage(Me, "PLAGE_5_FIN", value)
                End Set
            End Property

        End Class

#End Region

    End Class

End Namespace
