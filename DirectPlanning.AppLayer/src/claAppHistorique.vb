Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Élément de l'historique : la création, la modification ou la suppression d'un
    ''' enregistrement. Initialiser en garde l'état ; Defaire le remet comme il était, Refaire
    ''' réapplique l'état atteint après l'action.
    ''' </summary>
    Public Class claAppHistorique

#Region "Variables"

        Private _eAction As eTypeActionModification
        Private _oTable As DataTable
        Private _oRow As DataRow
        ' Valeurs de la clé primaire de l'enregistrement
        Private _tabCle() As Object
        ' Valeurs avant l'action (Nothing pour une création)
        Private _tabAvant() As Object
        ' Valeurs après l'action (lues au moment de défaire)
        Private _tabApres() As Object

#End Region

#Region "Propriétés"

        Friend ReadOnly Property Table() As DataTable
            Get
                Return _oTable
            End Get
        End Property

        ''' <summary>
        ''' Identifiants des tâches concernées par l'élément (la tâche, ou les deux extrémités d'un
        ''' lien).
        ''' </summary>
        Friend ReadOnly Property Id_Taches() As List(Of Integer)
            Get
                Dim l_colId As New List(Of Integer)
                For Each l_strColonne As String In New String() {"ID_TACHE", "ID_TACHE_SOURCE", "ID_TACHE_DESTINATION"}
                    Dim l_intIndex As Integer = _oTable.Columns.IndexOf(l_strColonne)
                    If l_intIndex < 0 Then Continue For
                    Dim l_tabValeurs() As Object = If(_tabApres, _tabAvant)
                    If l_tabValeurs IsNot Nothing AndAlso Not IsDBNull(l_tabValeurs(l_intIndex)) Then
                        l_colId.Add(CInt(l_tabValeurs(l_intIndex)))
                    End If
                Next
                Return l_colId
            End Get
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Garde l'enregistrement et son état avant l'action (pour une création, l'état
        ''' atteint, lu à nouveau au moment de défaire).
        ''' </summary>
        Public Sub Initialiser(ByVal p_eAction As eTypeActionModification, ByVal p_eElement As eTypeElementModification, ByVal p_oRow As DataRow)
            _eAction = p_eAction
            _oRow = p_oRow
            _oTable = p_oRow.Table
            _tabCle = f_Lire_Cle(p_oRow)
            If f_Est_Creation() Then
                _tabAvant = Nothing
                _tabApres = f_Lire_Valeurs(p_oRow)
            Else
                _tabAvant = f_Lire_Valeurs(p_oRow)
                _tabApres = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Remet l'enregistrement dans son état d'avant l'action.
        ''' </summary>
        Friend Sub Defaire()
            Dim l_oRow As DataRow = f_Trouver()
            If f_Est_Creation() Then
                If l_oRow IsNot Nothing Then
                    _tabApres = f_Lire_Valeurs(l_oRow)
                    l_oRow.Delete()
                End If
            ElseIf f_Est_Suppression() Then
                f_Restaurer(_tabAvant)
            ElseIf l_oRow IsNot Nothing Then
                _tabApres = f_Lire_Valeurs(l_oRow)
                f_Ecrire_Valeurs(l_oRow, _tabAvant)
            End If
        End Sub

        ''' <summary>
        ''' Réapplique l'action défaite.
        ''' </summary>
        Friend Sub Refaire()
            Dim l_oRow As DataRow = f_Trouver()
            If f_Est_Creation() Then
                If _tabApres IsNot Nothing Then f_Restaurer(_tabApres)
            ElseIf f_Est_Suppression() Then
                If l_oRow IsNot Nothing Then l_oRow.Delete()
            ElseIf l_oRow IsNot Nothing AndAlso _tabApres IsNot Nothing Then
                f_Ecrire_Valeurs(l_oRow, _tabApres)
            End If
        End Sub

#End Region

#Region "Outils"

        Private Function f_Est_Creation() As Boolean
            Return _eAction = eTypeActionModification.Creation
        End Function

        Private Function f_Est_Suppression() As Boolean
            Return _eAction = eTypeActionModification.Suppression
        End Function

        Private Function f_Version(ByVal p_oRow As DataRow) As DataRowVersion
            If p_oRow.RowState = DataRowState.Deleted Then Return DataRowVersion.Original
            Return DataRowVersion.Default
        End Function

        Private Function f_Lire_Cle(ByVal p_oRow As DataRow) As Object()
            Dim l_tabCle(_oTable.PrimaryKey.Length - 1) As Object
            For i As Integer = 0 To _oTable.PrimaryKey.Length - 1
                l_tabCle(i) = p_oRow(_oTable.PrimaryKey(i), f_Version(p_oRow))
            Next
            Return l_tabCle
        End Function

        Private Function f_Lire_Valeurs(ByVal p_oRow As DataRow) As Object()
            Dim l_tabValeurs(_oTable.Columns.Count - 1) As Object
            For i As Integer = 0 To _oTable.Columns.Count - 1
                l_tabValeurs(i) = p_oRow(i, f_Version(p_oRow))
            Next
            Return l_tabValeurs
        End Function

        Private Sub f_Ecrire_Valeurs(ByVal p_oRow As DataRow, ByVal p_tabValeurs() As Object)
            For i As Integer = 0 To _oTable.Columns.Count - 1
                Dim l_oColonne As DataColumn = _oTable.Columns(i)
                If l_oColonne.Expression.Length > 0 Then Continue For
                If Object.Equals(p_oRow(i), p_tabValeurs(i)) Then Continue For
                Dim l_blnLectureSeule As Boolean = l_oColonne.ReadOnly
                l_oColonne.ReadOnly = False
                p_oRow(i) = p_tabValeurs(i)
                l_oColonne.ReadOnly = l_blnLectureSeule
            Next
        End Sub

        ''' <summary>
        ''' L'enregistrement présent dans la table (par sa clé, ou lui-même si la table n'a pas de
        ''' clé), ou Nothing.
        ''' </summary>
        Private Function f_Trouver() As DataRow
            If _oTable.PrimaryKey.Length = 0 Then
                If _oRow.RowState = DataRowState.Deleted OrElse _oRow.RowState = DataRowState.Detached Then Return Nothing
                Return _oRow
            End If
            Return _oTable.Rows.Find(_tabCle)
        End Function

        ''' <summary>
        ''' Remet un enregistrement supprimé : l'enregistrement supprimé de même clé est rétabli,
        ''' sinon un nouvel enregistrement est ajouté avec les valeurs données.
        ''' </summary>
        Private Sub f_Restaurer(ByVal p_tabValeurs() As Object)
            If f_Trouver() IsNot Nothing Then Exit Sub
            For Each l_oRow As DataRow In _oTable.Rows
                If l_oRow.RowState <> DataRowState.Deleted Then Continue For
                If _oTable.PrimaryKey.Length = 0 Then
                    If l_oRow IsNot _oRow Then Continue For
                ElseIf Not f_Meme_Cle(f_Lire_Cle(l_oRow)) Then
                    Continue For
                End If
                l_oRow.RejectChanges()
                f_Ecrire_Valeurs(l_oRow, p_tabValeurs)
                Exit Sub
            Next
            Dim l_oNouvelle As DataRow = _oTable.NewRow()
            f_Ecrire_Valeurs(l_oNouvelle, p_tabValeurs)
            _oTable.Rows.Add(l_oNouvelle)
            If _oTable.PrimaryKey.Length = 0 Then _oRow = l_oNouvelle
        End Sub

        Private Function f_Meme_Cle(ByVal p_tabCle() As Object) As Boolean
            For i As Integer = 0 To _tabCle.Length - 1
                If Not Object.Equals(_tabCle(i), p_tabCle(i)) Then Return False
            Next
            Return True
        End Function

#End Region

    End Class

End Namespace
