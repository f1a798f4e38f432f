Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion des jours fériés d'une année et d'un pays, pour le planning : les listes de jours
    ''' fériés sont les fichiers Xml\Holidays\&lt;année&gt;\Holidays_&lt;pays&gt;_&lt;année&gt;.xml du
    ''' dossier du programme, que lisent et écrivent les formulaires des jours fériés.
    ''' </summary>
    Public Class claAppGestionFeriesAnneePays

#Region "Variables"

        Private _oBag As claBag
        Private _oPlanning As ClaAppPlanning

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oBag = p_oBag
            _oPlanning = p_oPlanning
        End Sub

#End Region

    End Class

End Namespace
