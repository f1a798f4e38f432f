Imports System.Globalization

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Calculs de dates. Les semaines commencent le lundi et la semaine 1 d'une année est celle
    ''' qui contient le 4 janvier (semaines ISO).
    ''' </summary>
    Public NotInheritable Class DateTimeTools

        ''' <summary>
        ''' Numéro du jour dans la semaine : 1 = lundi ... 7 = dimanche.
        ''' </summary>
        Public Shared Function GetDayOfWeek(ByVal p_dteDate As Date) As Integer
            If p_dteDate.DayOfWeek = DayOfWeek.Sunday Then Return 7
            Return CInt(p_dteDate.DayOfWeek)
        End Function

        ''' <summary>
        ''' Lundi de la semaine de p_dteDate, à 0 h.
        ''' </summary>
        Public Shared Function GetFirstDayOfWeek(ByVal p_dteDate As Date) As Date
            Return p_dteDate.Date.AddDays(1 - GetDayOfWeek(p_dteDate))
        End Function

        ''' <summary>
        ''' Lundi de la semaine 1 de l'année p_intAnnee (entre le 29 décembre et le 4 janvier).
        ''' </summary>
        Public Shared Function GetFirstDayOfFirstWeek(ByVal p_intAnnee As Integer) As Date
            Return GetFirstDayOfWeek(New Date(p_intAnnee, 1, 4))
        End Function

        ''' <summary>
        ''' 1er janvier de l'année de p_dteDate.
        ''' </summary>
        Public Shared Function GetFirstDayOfYear(ByVal p_dteDate As Date) As Date
            Return New Date(p_dteDate.Year, 1, 1)
        End Function

        ''' <summary>
        ''' 1er jour du mois de p_dteDate.
        ''' </summary>
        Public Shared Function GetFirstDayOfMonth(ByVal p_dteDate As Date) As Date
            Return New Date(p_dteDate.Year, p_dteDate.Month, 1)
        End Function

        ''' <summary>
        ''' La plus tardive des deux dates.
        ''' </summary>
        Public Shared Function GetMaxDate(ByVal p_dteDate1 As Date, ByVal p_dteDate2 As Date) As Date
            If p_dteDate1 > p_dteDate2 Then Return p_dteDate1
            Return p_dteDate2
        End Function

        ''' <summary>
        ''' La plus proche des deux dates.
        ''' </summary>
        Public Shared Function GetMinDate(ByVal p_dteDate1 As Date, ByVal p_dteDate2 As Date) As Date
            If p_dteDate1 < p_dteDate2 Then Return p_dteDate1
            Return p_dteDate2
        End Function

        ''' <summary>
        ''' Date au format ISO 8601 (2024-03-07T08:30:00), relue par Date.Parse.
        ''' </summary>
        Public Shared Function DateTimeToISO(ByVal p_dteDate As Date) As String
            Return p_dteDate.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Durée en heures et minutes (h:mm), les heures au-delà de 24 comprises : 26:05.
        ''' </summary>
        Public Shared Function TimeSpanToString(ByVal p_tsDuree As TimeSpan) As String
            Dim l_lngMinutes As Long = CLng(Math.Round(Math.Abs(p_tsDuree.TotalMinutes)))

            Return String.Concat(If(p_tsDuree.Ticks < 0, "-", ""), (l_lngMinutes \ 60).ToString, ":", (l_lngMinutes Mod 60).ToString("00"))
        End Function

    End Class

End Namespace
