Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Données de base du planning propres aux opérations : les familles de machines
    ''' compatibles de chaque opération (ACTIVITE_FAMILLE_RESSOURCE, rattachées à leur opération
    ''' par COD_ACTIVITE), enregistrées avec les autres datasets du planning.
    ''' </summary>
    Partial Public Class ClaAppPlanning

        Private _dsActiviteFamilleRessource As New dsActivite_Famille_Ressource

        Public ReadOnly Property dsActiviteFamilleRessource() As dsActivite_Famille_Ressource
            Get
                Return _dsActiviteFamilleRessource
            End Get
        End Property

    End Class

End Namespace
