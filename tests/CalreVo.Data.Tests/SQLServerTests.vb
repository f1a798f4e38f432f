Imports Xunit
Imports CalreVo.Data

''' <summary>The SQL Server wrappers without a server: parameters, failures reported, built statements.</summary>
Public Class SQLServerTests

    <Fact>
    Public Sub claSQLCommand_garde_les_valeurs_des_parametres_et_rend_compte_d_un_echec()
        ' The command sits on a connection that is never opened, so the execution below has no
        ' server to reach and must fail.
        Dim oCommande As New claSQLCommand(New claSQLConnection())
        oCommande.CommandText = "DELETE FROM TACHE WHERE ID = @id"
        ' The parameter is registered as "id" but read and written below as "@id", so the indexer
        ' finds it under its @-prefixed name.
        oCommande.AddParameter("id", "ID", eDataType.Integer)

        Assert.Equal("", oCommande("@id"))
        oCommande("@id") = 5
        Assert.Equal(5, oCommande("@id"))
        Assert.Null(oCommande("@absent"))

        ' No server: the failure comes back as False with its message, not as an exception.
        Assert.False(oCommande.ExecuteNonQuery())
        ' The reported message has to be something other than that fixed text.
        Assert.NotEqual("A conexão não foi encontrada.", oCommande.ErrorMsg)
        ' After the failure RowCount is -1 and NotFound is True, so a caller that checks either
        ' one sees no rows.
        Assert.Equal(-1, oCommande.RowCount)
        Assert.True(oCommande.NotFound)
    End Sub

    <Fact>
    Public Sub claSQLConnection_refuse_une_transaction_sans_connexion()
        Dim oConnexion As New claSQLConnection()

        Assert.False(oConnexion.IsReady())
        Assert.False(oConnexion.Commit())
        Assert.Equal("No Begin Transaction", oConnexion.ErrorMsg)
        Assert.False(oConnexion.BeginTransaction())
        ' A failed BeginTransaction leaves TransactionStarted False.
        Assert.False(oConnexion.TransactionStarted)
        Assert.NotEqual("No Begin Transaction", oConnexion.ErrorMsg)
    End Sub

    <Fact>
    Public Sub claSQLAdapter_construit_le_delete_de_ses_parametres_where()
        Dim oAdaptateur As New claSQLAdapter(New claSQLConnection())

        ' Without a table mapping there is no table name, so nothing is built.
        oAdaptateur.AddWhereParameter(" @id ", " ID ", eDataType.Integer)
        ' The where parameter added before the mapping is kept. In the later build, " @id " and "
        ' ID " come out as "ID = @ID", so names are trimmed and upper-cased.
        oAdaptateur.BuildDeleteCommand()
        Assert.Equal("", oAdaptateur.DeleteText)

        oAdaptateur.AddTableMappings("TACHE")
        ' A second where parameter is joined with AND after the first, in the order they were
        ' added.
        oAdaptateur.AddWhereParameter("@cle", "CLE", eDataType.String, True)
        oAdaptateur.BuildDeleteCommand()
        Assert.Equal("DELETE FROM TACHE WHERE ID = @ID AND CLE = @CLE", oAdaptateur.DeleteText)
    End Sub

    <Fact>
    Public Sub claInstanceSQLSERVER_nomme_le_serveur_et_son_instance()
        Dim oDefaut As New claInstanceSQLSERVER()
        oDefaut.NomServeur = "SRV01"
        Dim oNommee As New claInstanceSQLSERVER()
        oNommee.NomServeur = "SRV01"
        oNommee.NomInstance = "SQLEXPRESS_VSW"

        ' With no instance name Serveur_Instance is the server name alone. With one it is
        ' "server\instance", and the default instance of the same server sorts first.
        Assert.Equal("SRV01", oDefaut.Serveur_Instance)
        Assert.Equal("SRV01\SQLEXPRESS_VSW", oNommee.Serveur_Instance)
        Assert.True(oDefaut.CompareTo(oNommee) < 0)
    End Sub

End Class
