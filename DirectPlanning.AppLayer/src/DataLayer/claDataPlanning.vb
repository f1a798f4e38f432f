Imports CalreVo.Data

Namespace DirectPlanning.DataLayer

    ''' <summary>
    ''' Les datasets d'un planning dans sa base : chaque table d'un dataset est lue de la table de
    ''' même nom. Une table présente dans plusieurs datasets (UNITE_OEUVRE, GROUPE_RESSOURCE,
    ''' ACTIVITE, ACTIVITE_RESSOURCE) est lue dans chacun mais enregistrée depuis un seul : celui
    ''' qui porte son nom (dsUniteOeuvre pour UNITE_OEUVRE...), les autres n'en gardant qu'une copie.
    ''' </summary>
    Public Class claDataPlanning

#Region "Variables"

        Private _oBase As claDataBasePlanning
        Private _colDataSets As List(Of DataSet)
        Private _strErrorMsg As String = String.Empty

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBase As claDataBasePlanning, ByVal p_colDataSets As IEnumerable(Of DataSet))
            _oBase = p_oBase
            _colDataSets = New List(Of DataSet)(p_colDataSets)
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property ErrorMsg() As String
            Get
                Return _strErrorMsg
            End Get
        End Property

        ''' <summary>
        ''' Les tables enregistrées en base, une par nom de table, dans l'ordre des datasets.
        ''' </summary>
        Public ReadOnly Property Tables_Enregistrees() As List(Of DataTable)
            Get
                Dim l_dicTables As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
                Dim l_colOrdre As New List(Of String)
                For Each l_oDataSet As DataSet In _colDataSets
                    For Each l_oTable As DataTable In l_oDataSet.Tables
                        If Not l_dicTables.ContainsKey(l_oTable.TableName) Then
                            l_colOrdre.Add(l_oTable.TableName)
                            l_dicTables(l_oTable.TableName) = l_oTable
                        ElseIf f_Nom_Normalise(l_oDataSet.DataSetName, True) = f_Nom_Normalise(l_oTable.TableName, False) Then
                            l_dicTables(l_oTable.TableName) = l_oTable
                        End If
                    Next
                Next
                Return l_colOrdre.ConvertAll(Function(n) l_dicTables(n))
            End Get
        End Property

        ' Nom sans préfixe "ds" ni soulignés, en majuscules : dsUniteOeuvre et UNITE_OEUVRE donnent
        ' tous deux UNITEOEUVRE
        Private Shared Function f_Nom_Normalise(ByVal p_strNom As String, ByVal p_blnDataSet As Boolean) As String
            If p_blnDataSet AndAlso p_strNom.StartsWith("ds", StringComparison.OrdinalIgnoreCase) Then p_strNom = p_strNom.Substring(2)
            Return p_strNom.Replace("_", String.Empty).ToUpperInvariant
        End Function

#End Region

#Region "Lecture"

        ''' <summary>
        ''' Remplace le contenu des datasets par celui de la base. False et ErrorMsg si une table ne
        ''' peut pas être lue ou si les lignes lues ne respectent pas les contraintes des datasets.
        ''' </summary>
        Public Function Charger() As Boolean
            _strErrorMsg = String.Empty
            If Not _oBase.Open() Then
                _strErrorMsg = _oBase.ErrorMsg
                Return False
            End If
            Try
                For Each l_oDataSet As DataSet In _colDataSets
                    l_oDataSet.EnforceConstraints = False
                    l_oDataSet.Clear()
                    For Each l_oTable As DataTable In l_oDataSet.Tables
                        Dim l_oAdaptateur As claSQLAdapter = _oBase.NewAdapter(l_oTable)
                        If Not l_oAdaptateur.Fill(l_oDataSet) Then
                            _strErrorMsg = l_oTable.TableName & " : " & l_oAdaptateur.ErrorMsg
                            Return False
                        End If
                    Next
                    l_oDataSet.AcceptChanges()
                    l_oDataSet.EnforceConstraints = True
                Next
            Catch ex As ConstraintException
                _strErrorMsg = ex.Message
                Return False
            Finally
                _oBase.Close()
            End Try
            Return True
        End Function

#End Region

#Region "Enregistrement"

        ''' <summary>
        ''' Ecrit dans la base, en une transaction, les lignes ajoutées, modifiées et supprimées des
        ''' tables données ; avec p_blnTout, chaque table de la base est vidée puis reçoit toutes
        ''' les lignes (un planning écrit dans une base neuve). Les datasets ne sont pas touchés :
        ''' à l'appelant d'accepter leurs modifications. False et ErrorMsg (rien n'est écrit) si
        ''' une ligne est refusée.
        ''' </summary>
        Public Function Enregistrer(ByVal p_colTables As IEnumerable(Of DataTable), ByVal p_blnTout As Boolean) As Boolean
            _strErrorMsg = String.Empty
            If Not _oBase.Open() Then
                _strErrorMsg = _oBase.ErrorMsg
                Return False
            End If
            Try
                If Not _oBase.DataConnection.BeginTransaction() Then
                    _strErrorMsg = _oBase.DataConnection.ErrorMsg
                    Return False
                End If
                For Each l_oTable As DataTable In p_colTables
                    If Not f_Enregistrer_Table(l_oTable, p_blnTout) Then
                        _oBase.DataConnection.Rollback()
                        Return False
                    End If
                Next
                If Not _oBase.DataConnection.Commit() Then
                    _strErrorMsg = _oBase.DataConnection.ErrorMsg
                    Return False
                End If
            Finally
                _oBase.Close()
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Ecrit les lignes d'une table à partir d'une copie, pour que la table du planning garde
        ''' ses modifications si la transaction est annulée.
        ''' </summary>
        Private Function f_Enregistrer_Table(ByVal p_oTable As DataTable, ByVal p_blnTout As Boolean) As Boolean
            Dim l_oLignes As DataTable
            If p_blnTout Then
                Dim l_oVidage As claRequete = claRequete.Vidage(p_oTable)
                If Not l_oVidage.Executer(_oBase.DataConnection) Then
                    _strErrorMsg = p_oTable.TableName & " : " & l_oVidage.ErrorMsg
                    Return False
                End If
                l_oLignes = p_oTable.Copy()
                l_oLignes.AcceptChanges()
                For Each l_oLigne As DataRow In l_oLignes.Rows
                    l_oLigne.SetAdded()
                Next
            Else
                l_oLignes = p_oTable.GetChanges()
                If l_oLignes Is Nothing Then Return True
            End If

            Dim l_oEnvoi As New DataSet
            l_oEnvoi.Tables.Add(l_oLignes)
            Dim l_oAdaptateur As claSQLAdapter = _oBase.NewAdapter(p_oTable)
            If Not l_oAdaptateur.Update(l_oEnvoi) Then
                _strErrorMsg = p_oTable.TableName & " : " & l_oAdaptateur.ErrorMsg
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

End Namespace
