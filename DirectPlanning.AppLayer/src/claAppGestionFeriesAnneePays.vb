Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion des jours fériés d'une année et d'un pays : les listes de jours fériés sont les
    ''' fichiers Xml\Holidays\&lt;année&gt;\Holidays_&lt;pays&gt;_&lt;année&gt;.xml du dossier du
    ''' programme, que lisent et écrivent les formulaires eux-mêmes ; ils ne demandent à cette
    ''' classe que d'exister (ni le sac ni le planning n'y servent).
    ''' </summary>
    Public Class claAppGestionFeriesAnneePays

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        End Sub

#End Region

    End Class

End Namespace
