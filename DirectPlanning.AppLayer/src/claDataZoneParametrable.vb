Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Valeurs des zones paramétrables (entités, ressources, tâches, marqueurs) : elles sont
    ''' rangées en texte (DONNEE_PARAM_n) ; le seul type de zone défini est le texte.
    ''' </summary>
    Public Class claDataZoneParametrable

#Region "Lecture et conversion"

        ''' <summary>
        ''' Valeur d'une zone à partir de sa valeur rangée ; DBNull pour une valeur vide.
        ''' </summary>
        Public Shared Function GetDataDefaut(ByVal p_eType As eNumTypeZone, ByVal p_strValeur As String) As Object
            If If(p_strValeur, String.Empty).Trim.Length = 0 Then Return DBNull.Value
            Return p_strValeur
        End Function

        ''' <summary>
        ''' Valeur rangée d'une zone passée du type p_eAncien au type p_eNouveau : une valeur vide
        ''' est effacée.
        ''' </summary>
        Friend Shared Function f_Convertir(ByVal p_eAncien As eNumTypeZone, ByVal p_eNouveau As eNumTypeZone, ByVal p_strValeur As String) As String
            If IsDBNull(GetDataDefaut(p_eNouveau, p_strValeur)) Then Return String.Empty
            Return p_strValeur
        End Function

#End Region

    End Class

End Namespace
