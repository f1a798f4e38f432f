Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Modes d'affichage du planning (MODE_AFFICHAGE) : suppression d'un mode avec ce qui lui
    ''' est attaché (groupes et ressources retenus, interdictions des utilisateurs). Le mode
    ''' standard, le dernier mode et un mode par défaut d'un utilisateur ne se suppriment pas ;
    ''' MessageRefus dit pourquoi.
    ''' </summary>
    Public Class claAppModeAffichage

#Region "Variables"

        Private _oPlanning As ClaAppPlanning
        Private _strMessageRefus As String = String.Empty

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
        End Sub

#End Region

#Region "Suppression"

        ''' <summary>
        ''' Raison du dernier refus de suppression.
        ''' </summary>
        Public ReadOnly Property MessageRefus() As String
            Get
                Return _strMessageRefus
            End Get
        End Property

        ''' <summary>
        ''' Supprime le mode d'affichage p_intIdMode, ses groupes et ressources retenus et ses
        ''' interdictions ; les modes suivants remontent d'un rang. False (et MessageRefus) pour le
        ''' mode standard, le dernier mode, ou un mode par défaut d'un utilisateur.
        ''' </summary>
        Public Function SupprimerModeAffichage(ByVal p_intIdMode As Integer) As Boolean
            _strMessageRefus = String.Empty
            With _oPlanning
                Dim l_oMode As dsModeAffichage.MODE_AFFICHAGERow = .dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(p_intIdMode)
                If l_oMode Is Nothing OrElse l_oMode.RowState = DataRowState.Deleted Then
                    _strMessageRefus = "Le mode d'affichage n° " & p_intIdMode.ToString & " n'existe pas."
                ElseIf p_intIdMode = eTypeDefaultModeAffichage.eAffichageDefaut Then
                    _strMessageRefus = "Le mode d'affichage standard ne peut pas être supprimé."
                ElseIf .dsModeAffichage.MODE_AFFICHAGE.Select("", "", DataViewRowState.CurrentRows).Length <= 1 Then
                    _strMessageRefus = "Le planning doit garder au moins un mode d'affichage."
                ElseIf .dsSysUser.SYS_USER.Select("ID_MODE_AFFICHAGE_DEFAUT = " & p_intIdMode.ToString, "", DataViewRowState.CurrentRows).Length > 0 Then
                    _strMessageRefus = "Le mode d'affichage '" & l_oMode.LIB_MODE_AFFICHAGE & "' est le mode par défaut d'un utilisateur."
                End If
                If _strMessageRefus.Length > 0 Then Return False

                Dim l_strFiltre As String = "ID_MODE_AFFICHAGE = " & p_intIdMode.ToString
                For Each l_oTable As DataTable In New DataTable() {.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE, .dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDIT}
                    For Each l_oLigne As DataRow In l_oTable.Select(l_strFiltre, "", DataViewRowState.CurrentRows)
                        l_oLigne.Delete()
                    Next
                Next
                Dim l_intOrdre As Integer = If(l_oMode.IsORDRENull, Integer.MaxValue, l_oMode.ORDRE)
                l_oMode.Delete()
                For Each l_oSuivant As dsModeAffichage.MODE_AFFICHAGERow In .dsModeAffichage.MODE_AFFICHAGE.Select("ORDRE > " & l_intOrdre.ToString, "", DataViewRowState.CurrentRows)
                    l_oSuivant.ORDRE -= 1
                Next
            End With
            Return True
        End Function

#End Region

    End Class

End Namespace
