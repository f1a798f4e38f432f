Namespace DirectPlanning.AppData

    ''' <summary>
    ''' Ce que copie (ou efface) une opération sur les calendriers : semaine type annuelle,
    ''' semaine type hebdomadaire, jours et horaires exceptionnels, jours fériés.
    ''' </summary>
    Public Structure sOptionsCopie

        Public blnSemaineAnnuelle As Boolean
        Public blnSemaineHebdo As Boolean
        Public blnJoursExceptionnels As Boolean
        Public blnJoursFeries As Boolean

        ''' <summary>
        ''' Options par défaut : tout est copié.
        ''' </summary>
        Public Sub Defaut()
            blnSemaineAnnuelle = True
            blnSemaineHebdo = True
            blnJoursExceptionnels = True
            blnJoursFeries = True
        End Sub

    End Structure

End Namespace
