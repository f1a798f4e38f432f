Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Xunit
Imports CalreVo.Data
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer

''' <summary>
''' Plannings en base SQL Server, sans serveur : les requêtes de lecture et d'écriture des tables
''' et leurs paramètres, les tables partagées entre datasets, la structure livrée des bases, les
''' règles du verrou, et les refus d'un planning qui n'est pas dans une base.
''' </summary>
Public Class BaseDonneesTests
    Inherits SacTests

    ''' <summary>
    ''' The database name goes into FilePath, and the host lies under the reserved .invalid domain,
    ''' so no connection can succeed. Only SQL text generation and the refusals are exercised.
    ''' </summary>
    Private Shared Function f_Base(ByVal p_strBase As String) As claDataBasePlanning
        Dim l_oInfo As New claFileInfo
        l_oInfo.HostName = "serveur-absent.invalid\SQLEXPRESS_VSW"
        l_oInfo.FilePath = p_strBase
        Return New claDataBasePlanning(l_oInfo)
    End Function

    ' Les datasets enregistrés d'un planning : ses propriétés de type dataset typé, hors tampons
    ' de copie (comme claFichierDP les écrit)
    Private Shared Function f_DataSets(ByVal p_oPlanning As ClaAppPlanning) As List(Of DataSet)
        ' Selects public instance properties whose type derives directly from DataSet. Generated
        ' typed datasets qualify because their BaseType is DataSet, while deeper subclasses do
        ' not. Properties marked DatasetVideAttibut are skipped, and False means that attribute is
        ' not looked up on inherited members. Each value is then read with no index arguments.
        Return p_oPlanning.GetType.GetProperties(BindingFlags.Instance Or BindingFlags.Public) _
            .Where(Function(p) p.PropertyType.BaseType Is GetType(DataSet) AndAlso Not p.IsDefined(GetType(DatasetVideAttibut), False)) _
            .Select(Function(p) CType(p.GetValue(p_oPlanning, Nothing), DataSet)).ToList
    End Function

    Private Shared Function f_Noms(ByVal p_oRequete As claRequete) As String()
        Return p_oRequete.Parametres.Select(Function(p) p.Nom & If(p.Original, "(o)", "")).ToArray
    End Function

    <Fact>
    Public Sub Une_table_est_lue_et_ecrite_par_sa_cle_avec_une_valeur_par_parametre()
        ' TACHE_MARQUEUR has a two-column key, ID_TACHE then NUM_MARQUEUR, as the WHERE clauses
        ' below show.
        Dim l_oTable As DataTable = New dsTacheMarqueur().TACHE_MARQUEUR
        Dim l_oAdaptateur As claSQLAdapter = f_Base("directplanning3").NewAdapter(l_oTable)
        ' Column names are bracketed and kept in the table's column order, which is the order the
        ' adapter is expected to emit.
        Dim l_strColonnes As String = String.Join(", ", l_oTable.Columns.Cast(Of DataColumn).Select(Function(c) "[" & c.ColumnName & "]"))

        Assert.Equal("SELECT " & l_strColonnes & " FROM [TACHE_MARQUEUR]", l_oAdaptateur.SelectText)
        ' Only the first two parameters are pinned here, and the rest follow the column order. The
        ' same holds for the SET list of the UPDATE.
        Assert.StartsWith("INSERT INTO [TACHE_MARQUEUR] (" & l_strColonnes & ") VALUES (@ID_TACHE, @NUM_MARQUEUR, ", l_oAdaptateur.InsertText)
        Assert.StartsWith("UPDATE [TACHE_MARQUEUR] SET [ID_TACHE] = @ID_TACHE, [NUM_MARQUEUR] = @NUM_MARQUEUR, ", l_oAdaptateur.UpdateText)
        ' La ligne modifiée ou supprimée est retrouvée par sa clé d'origine (qui peut avoir changé)
        Assert.EndsWith(" WHERE [ID_TACHE] = @O_ID_TACHE AND [NUM_MARQUEUR] = @O_NUM_MARQUEUR", l_oAdaptateur.UpdateText)
        ' DELETE uses only the original key values, never current ones.
        Assert.Equal("DELETE FROM [TACHE_MARQUEUR] WHERE [ID_TACHE] = @O_ID_TACHE AND [NUM_MARQUEUR] = @O_NUM_MARQUEUR", l_oAdaptateur.DeleteText)
        ' No quote character appears anywhere, so values are never inlined as literals and travel
        ' only as @ parameters.
        Assert.DoesNotContain("'", l_oAdaptateur.InsertText & l_oAdaptateur.UpdateText)

        Dim l_tabColonnes As String() = l_oTable.Columns.Cast(Of DataColumn).Select(Function(c) "@" & c.ColumnName).ToArray
        Assert.Equal(l_tabColonnes, f_Noms(claRequete.Insertion(l_oTable)))
        ' A modification takes every column as a current value, followed by the key columns as
        ' originals, in that order. Here that is n current parameters plus 2 originals.
        Assert.Equal(l_tabColonnes.Concat({"@O_ID_TACHE(o)", "@O_NUM_MARQUEUR(o)"}), f_Noms(claRequete.Modification(l_oTable)))
        Assert.Equal({"@O_ID_TACHE(o)", "@O_NUM_MARQUEUR(o)"}, f_Noms(claRequete.Suppression(l_oTable)))
        ' Chaque paramètre a le type de sa colonne
        For Each l_oParametre As claParametreRequete In claRequete.Insertion(l_oTable).Parametres
            ' Type_Donnee maps a .NET column type to eDataType, and each parameter must carry the
            ' mapping of its own column.
            Assert.Equal(claRequete.Type_Donnee(l_oTable.Columns(l_oParametre.Colonne).DataType), l_oParametre.Type)
        Next
        ' The first parameter belongs to ID_TACHE, an integer column.
        Assert.Equal(eDataType.Integer, claRequete.Insertion(l_oTable).Parametres(0).Type)
    End Sub

    <Fact>
    Public Sub Une_table_partagee_est_lue_dans_chaque_dataset_et_enregistree_depuis_celui_de_son_nom()
        Dim l_dsRessource As New dsRessource
        Dim l_dsActivite As New dsActivite
        Dim l_dsUniteOeuvre As New dsUniteOeuvre
        Dim l_dsGroupe As New dsGroupeRessource
        Dim l_dsLien As New dsActiviteRessource
        ' Les copies viennent tantôt avant, tantôt après le dataset qui porte le nom de la table
        Dim l_oDonnees As New claDataPlanning(f_Base("directplanning3"), New DataSet() {l_dsUniteOeuvre, l_dsRessource, l_dsActivite, l_dsGroupe, l_dsLien})
        Dim l_colTables As List(Of DataTable) = l_oDonnees.Tables_Enregistrees

        ' If the count of distinct names equals the count of tables, no table is listed twice.
        Assert.Equal(l_colTables.Count, l_colTables.Select(Function(t) t.TableName).Distinct.Count)
        Assert.Same(l_dsUniteOeuvre.UNITE_OEUVRE, l_colTables.Single(Function(t) t.TableName = "UNITE_OEUVRE"))
        Assert.Same(l_dsActivite.ACTIVITE, l_colTables.Single(Function(t) t.TableName = "ACTIVITE"))
        Assert.Same(l_dsGroupe.GROUPE_RESSOURCE, l_colTables.Single(Function(t) t.TableName = "GROUPE_RESSOURCE"))
        Assert.Same(l_dsLien.ACTIVITE_RESSOURCE, l_colTables.Single(Function(t) t.TableName = "ACTIVITE_RESSOURCE"))
        Assert.Same(l_dsRessource.RESSOURCE, l_colTables.Single(Function(t) t.TableName = "RESSOURCE"))
        ' There are six distinct tables in all, one more than those checked by name above.
        Assert.Equal(6, l_colTables.Count)
    End Sub

    <Fact>
    Public Sub La_structure_livree_a_chaque_table_et_colonne_enregistree_avec_son_type_et_sa_cle()
        Dim l_xStructure As New XmlDocument
        ' The shipped structure file is read from the DataInitServer/Structure folder next to the
        ' test assembly.
        l_xStructure.Load(Path.Combine(Path.GetDirectoryName(GetType(BaseDonneesTests).Assembly.Location), "DataInitServer", "Structure", "DirectPlanning.xml"))
        ' The datasets of a fresh planning, chosen by f_DataSets, are the same set a planning
        ' saves.
        Dim l_oDonnees As New claDataPlanning(f_Base("directplanning3"), f_DataSets(New ClaAppPlanning(_oBag)))

        For Each l_oTable As DataTable In l_oDonnees.Tables_Enregistrees
            Dim l_xTable As XmlElement = CType(l_xStructure.SelectSingleNode("/Structure/Table[@Nom='" & l_oTable.TableName & "']"), XmlElement)
            Assert.True(l_xTable IsNot Nothing, l_oTable.TableName)
            ' Equal counts combined with the per-column lookup below mean the XML has neither
            ' missing nor extra columns for this table.
            Assert.Equal(l_oTable.Columns.Count, l_xTable.SelectNodes("Colonne").Count)
            For Each l_oColonne As DataColumn In l_oTable.Columns
                Dim l_xColonne As XmlElement = CType(l_xTable.SelectSingleNode("Colonne[@Nom='" & l_oColonne.ColumnName & "']"), XmlElement)
                ' A column is a key column when it appears in the table's PrimaryKey array.
                Dim l_blnCle As Boolean = l_oTable.PrimaryKey.Contains(l_oColonne)
                Assert.True(l_xColonne IsNot Nothing, l_oTable.TableName & "." & l_oColonne.ColumnName)
                Assert.Equal(l_blnCle, l_xColonne.GetAttribute("Cle") = "1")
                Dim l_strType As String
                ' Expected SQL type from the CLR type. Any other type, in practice text, maps to
                ' nvarchar(100) when it belongs to the key and nvarchar(max) otherwise. For
                ' example, a string key column must be declared nvarchar(100).
                Select Case Type.GetTypeCode(l_oColonne.DataType)
                    Case TypeCode.Int32 : l_strType = "int"
                    Case TypeCode.Int16 : l_strType = "smallint"
                    Case TypeCode.Boolean : l_strType = "bit"
                    Case TypeCode.DateTime : l_strType = "datetime"
                    Case TypeCode.Double : l_strType = "float"
                    Case Else : l_strType = If(l_blnCle, "nvarchar(100)", "nvarchar(max)")
                End Select
                ' Both sides carry the same "table.column" prefix, so a failure message names the
                ' faulty column.
                Assert.Equal(l_oTable.TableName & "." & l_oColonne.ColumnName & " " & l_strType, l_oTable.TableName & "." & l_oColonne.ColumnName & " " & l_xColonne.GetAttribute("Type"))
            Next
        Next
        ' Les tables du serveur : verrou, sessions (les colonnes que l'administration lit), notifications
        For Each l_strTable As String In {"SYS_LOCK", "SYS_SESSION", "TYPE_SESSION", "SYS_NOTIFICATION"}
            Assert.NotNull(l_xStructure.SelectSingleNode("/Structure/Table[@Nom='" & l_strTable & "']"))
        Next
        ' Every column of SYS_SESSION in dsSysSession must exist in the shipped structure.
        For Each l_oColonne As DataColumn In New dsSysSession().SYS_SESSION.Columns
            Assert.NotNull(l_xStructure.SelectSingleNode("/Structure/Table[@Nom='SYS_SESSION']/Colonne[@Nom='" & l_oColonne.ColumnName & "']"))
        Next
    End Sub

    <Fact>
    Public Sub Le_verrou_d_utilisation_n_est_a_prendre_que_libre_ou_deja_a_soi()
        Dim l_oTable As New DataTable
        ' Row values are positional and follow the order of cst_COLONNES. The fifth value is read
        ' back as Id_Session, 12.
        For Each l_strColonne As String In claLock.cst_COLONNES
            l_oTable.Columns.Add(l_strColonne, GetType(Object))
        Next
        Dim l_oLibre As New claLock(l_oTable.Rows.Add(eTypeLock.Libre, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, #3/2/2026#))
        Dim l_oPris As New claLock(l_oTable.Rows.Add(eTypeLock.Utilisation, 4, "POSTE-A", "jeton-a", 12, #3/2/2026 8:00:00 AM#))
        Dim l_oMaintenance As New claLock(l_oTable.Rows.Add(eTypeLock.Maintenance, DBNull.Value, "POSTE-A", "jeton-a", DBNull.Value, #3/2/2026#))

        ' A free lock is available to any token but held by none, and a null user reads as 0.
        Assert.True(l_oLibre.Disponible("jeton-b"))
        Assert.False(l_oLibre.Est_Obtenu(""))
        Assert.Equal(0, l_oLibre.Id_User)

        ' An in-use lock counts as held and available only for the token that took it.
        Assert.True(l_oPris.Est_Obtenu("jeton-a"))
        Assert.True(l_oPris.Disponible("jeton-a"))
        Assert.False(l_oPris.Disponible("jeton-b"))
        Assert.Equal(12, l_oPris.Id_Session)

        ' Une base en maintenance n'est à personne, pas même à qui l'y a mise
        Assert.False(l_oMaintenance.Disponible("jeton-a"))
        Assert.False(l_oMaintenance.Est_Obtenu("jeton-a"))
    End Sub

    <Fact>
    Public Sub Un_planning_hors_base_refuse_l_enregistrement_et_le_signalement_sans_fermeture_forcee()
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        Dim l_colMessages As New List(Of String)
        ' The handler takes sender and e ByRef, matching the shape of the Message event.
        AddHandler l_oPlanning.Message, Sub(ByRef sender As Object, ByRef e As EventMessage) l_colMessages.Add(e.strMessage)
        ' Nouveau creates a planning that is not tied to any database.
        l_oPlanning.Nouveau(eTypePlanning.Industrie)

        ' Saving outside a database returns False with return code -1. Reporting changes is
        ' refused too, and each refusal raises one message, two in all.
        Assert.False(l_oPlanning.Enregistrer(False))
        Assert.Equal(-1, l_oPlanning.CodeRetourSauvegarde)
        Assert.False(l_oPlanning.Signaler_Modifications())
        Assert.Equal(2, l_colMessages.Count)
        ' Unlike the licence refusal, these refusals do not set ForcerFermeture.
        Assert.False(l_oPlanning.ForcerFermeture)

        ' Sans base : pas de verrou, pas de connexion, et le passage de mode ne change rien
        Assert.Null(l_oPlanning.DataConnection)
        ' Without a connection, taking the lock fails and leaves Lock_Obtenu False.
        Assert.False(l_oPlanning.Lock.Get_Lock())
        Assert.False(l_oPlanning.Lock.Lock_Obtenu)
        ' Switching to modification reports success but leaves the entry mode at Creation.
        Assert.True(l_oPlanning.Basculer_Mode_Modification())
        Assert.Equal(eModeSaisie.Creation, l_oPlanning.ModeSaisie)
        Assert.False(l_oPlanning.Lock.Test_Date_Modification())
    End Sub

    <Fact>
    Public Sub Un_serveur_qui_ne_repond_pas_refuse_l_ouverture_et_propose_de_retirer_le_document()
        Dim l_oPlanning As New ClaAppPlanning(_oBag)
        Dim l_colMessages As New List(Of String)
        AddHandler l_oPlanning.Message, Sub(ByRef sender As Object, ByRef e As EventMessage) l_colMessages.Add(e.strMessage)
        Dim l_oInfo As claFileInfo = f_Base("directplanning3").FileInfo

        ' Opening fails with a negative return code. The error names the database, one message is
        ' raised, and no connection is kept.
        Assert.False(l_oPlanning.Ouvrir(l_oInfo))
        Assert.True(l_oPlanning.CodeRetourOuverture < 0)
        Assert.Contains("directplanning3", l_oPlanning.DerniereErreur)
        Assert.Single(l_colMessages)
        Assert.False(l_oPlanning.Est_Ouvert)
        Assert.Null(l_oPlanning.DataConnection)
    End Sub

End Class
