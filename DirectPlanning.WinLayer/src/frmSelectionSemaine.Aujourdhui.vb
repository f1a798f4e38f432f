Partial Class frmSelectionSemaine

#Region "HANDLERS"

    ''' <summary>
    ''' « À partir d'aujourd'hui » (bouton visible pour l'année courante) : de la semaine du jour à
    ''' la fin de l'année, mémorisé comme « l'année entière » (btn_Year_Click).
    ''' </summary>
    Private Sub btn_Today_Click(ByVal sender As Object, ByVal e As EventArgs)
        _dteDebut = DateTimeTools.GetFirstDayOfWeek(Date.Today)
        dte_DateDu.BoxDate = _dteDebut

        _dteFin = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee + 1).AddDays(-1)
        dte_DateAu.BoxDate = _dteFin

        lbl_DateDu.Text = f_Numero_Semaine(_dteDebut)
        lbl_DateAu.Text = f_Numero_Semaine(_dteFin)
    End Sub

#End Region

End Class
