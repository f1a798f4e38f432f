Partial Public Class frmHistogrammeCharge

#Region "Dates"

    ''' <summary>
    ''' Étend la période aux bornes de l'échelle (1 = jour, 2 = semaine, 3 = mois) : du lundi au
    ''' dimanche en semaines, du premier au dernier jour du mois en mois ; les périodes de
    ''' Diagramme_Calculer_Charge_Ressource se ferment sur ces bornes.
    ''' </summary>
    Private Sub f_Set_Dates_Debut_Fin(ByVal p_echelle As Integer, ByRef p_dateDebut As Date, ByRef p_dateFin As Date)
        Select Case p_echelle
            Case 2
                ' Lundi = 0 ... dimanche = 6
                p_dateDebut = p_dateDebut.Date.AddDays(-((CInt(p_dateDebut.DayOfWeek) + 6) Mod 7))
                p_dateFin = p_dateFin.Date.AddDays(6 - ((CInt(p_dateFin.DayOfWeek) + 6) Mod 7))
            Case 3
                p_dateDebut = New Date(p_dateDebut.Year, p_dateDebut.Month, 1)
                p_dateFin = New Date(p_dateFin.Year, p_dateFin.Month, Date.DaysInMonth(p_dateFin.Year, p_dateFin.Month))
        End Select
    End Sub

#End Region

End Class
