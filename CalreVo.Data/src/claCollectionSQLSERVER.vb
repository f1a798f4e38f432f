''' <summary>
''' Holds the SQL Server instances found when the object is built, kept in a sorted list keyed by
''' Serveur_Instance. The constructor fills the list once: a first entry with Id 0, then one entry
''' per row from the data source enumerator. Instances exposes only the entries whose NomInstance
''' equals cstComputerName. Both getInstance overloads search only that filtered view and return
''' Nothing when nothing matches.
''' </summary>
Public Class claCollectionSQLSERVER

    ''' <summary>
    ''' SortedList.Add throws on a duplicate key, so two rows with the same Serveur_Instance would
    ''' stop initialisation.
    ''' </summary>
    Private colInstance As SortedList(Of String, claInstanceSQLSERVER)

    Public ReadOnly Property Instances() As List(Of claInstanceSQLSERVER)
        Get
            Dim lsttmp As List(Of claInstanceSQLSERVER)

            lsttmp = New List(Of claInstanceSQLSERVER)

            ' A new list is built on every read, so callers never see changes to colInstance
            ' itself.
            For Each i As claInstanceSQLSERVER In colInstance.Values
                If i.NomInstance = cstComputerName Then
                    lsttmp.Add(i)
                End If
            Next

            Return lsttmp

        End Get

    End Property


    ''' <summary>
    ''' If an Id exists but its entry is filtered out of Instances, this still returns Nothing.
    ''' </summary>
    Public Function getInstance(ByVal p_Identifiant As Integer) As claInstanceSQLSERVER
        Dim tmp As Object

        For Each tmp In Instances
            If CType(tmp, claInstanceSQLSERVER).Id = p_Identifiant Then
                Return tmp
            End If
        Next

        Return Nothing

    End Function

    Public Function getInstance(ByVal p_nomServeur As String, ByVal p_Instance As String) As claInstanceSQLSERVER
        Dim tmp As Object
        For Each tmp In Instances
            If CType(tmp, claInstanceSQLSERVER).NomServeur = p_nomServeur And CType(tmp, claInstanceSQLSERVER).NomInstance = p_Instance Then
                Return tmp
            End If
        Next
        Return Nothing

    End Function
    Sub New()
        ' Always true for a new object, so each construction runs the enumeration again.
        If colInstance Is Nothing Then
            colInstance = New SortedList(Of String, claInstanceSQLSERVER)
            Me.initialisation()
        End If
    End Sub
    Private Sub initialisation()

        Dim enuSQLSServer As System.Data.Common.DbDataSourceEnumerator = SQLServerTool.getDataSource(cstConnectionStringSQLDEFAULT)
        ' This entry is added first so that enumerated entries get Ids starting at 1.
        Dim tmp As Object = New claInstanceSQLSERVER
        CType(tmp, claInstanceSQLSERVER).Id = 0
        colInstance.Add(CType(tmp, claInstanceSQLSERVER).Serveur_Instance, tmp)

        Dim tmpDataTable As DataTable = CType(enuSQLSServer, System.Data.Sql.SqlDataSourceEnumerator).GetDataSources
        Dim tmpRow As DataRow

        For Each tmpRow In tmpDataTable.Rows
            tmp = New claInstanceSQLSERVER
            CType(tmp, claInstanceSQLSERVER).NomServeur = (ValueIfDBNull(tmpRow.Item(cstServerName), String.Empty))
            CType(tmp, claInstanceSQLSERVER).NomInstance = (ValueIfDBNull(tmpRow.Item(cstInstanceName), String.Empty))
            ' When the cluster column is DBNull, EstCluster keeps its default.
            If Not IsDBNull(tmpRow.Item(cstIsCLuster)) Then
                CType(tmp, claInstanceSQLSERVER).EstCluster = IIf(claParseScript.ParseBoolean(Me, tmpRow.Item(cstIsCLuster), False), True, False)
            End If
            CType(tmp, claInstanceSQLSERVER).NumeroVersion = (IIf(IsDBNull(tmpRow.Item(cstVersion)), String.Empty, tmpRow.Item(cstVersion)))
            ' The Id is the count before Add. For example, the third row gets Id 3. Ids follow
            ' enumeration order, not key order.
            CType(tmp, claInstanceSQLSERVER).Id = colInstance.Count
            colInstance.Add(CType(tmp, claInstanceSQLSERVER).Serveur_Instance, tmp)
        Next

        tmpDataTable = Nothing
        enuSQLSServer = Nothing

    End Sub

End Class
