Imports System.Text
Imports CalreVo.Data

Namespace DirectPlanning.DataLayer

    ''' <summary>
    ''' Paramètre d'une requête : son nom dans le texte (@...), son type et, pour une requête
    ''' d'une table, la colonne dont il prend la valeur (celle d'origine avec Original, qui
    ''' retrouve la ligne en base) ; pour une requête exécutée seule, sa valeur.
    ''' </summary>
    Public Class claParametreRequete

#Region "Variables"

        Private _strNom As String
        Private _strColonne As String
        Private _eType As eDataType
        Private _blnOriginal As Boolean
        Private _oValeur As Object

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Paramètre lu dans une colonne de la ligne enregistrée.
        ''' </summary>
        Public Sub New(ByVal p_strNom As String, ByVal p_oColonne As DataColumn, ByVal p_blnOriginal As Boolean)
            _strNom = p_strNom
            _strColonne = p_oColonne.ColumnName
            _eType = claRequete.Type_Donnee(p_oColonne.DataType)
            _blnOriginal = p_blnOriginal
        End Sub

        ''' <summary>
        ''' Paramètre valué ; Nothing est envoyé comme NULL.
        ''' </summary>
        Public Sub New(ByVal p_strNom As String, ByVal p_oValeur As Object)
            _strNom = p_strNom
            _strColonne = String.Empty
            _oValeur = If(p_oValeur, DBNull.Value)
            _eType = claRequete.Type_Donnee(_oValeur.GetType)
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Nom() As String
            Get
                Return _strNom
            End Get
        End Property

        Public ReadOnly Property Colonne() As String
            Get
                Return _strColonne
            End Get
        End Property

        Public ReadOnly Property Type() As eDataType
            Get
                Return _eType
            End Get
        End Property

        Public ReadOnly Property Original() As Boolean
            Get
                Return _blnOriginal
            End Get
        End Property

        Public ReadOnly Property Valeur() As Object
            Get
                Return _oValeur
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Requête SQL Server d'une base DirectPlanning : son texte et ses paramètres (les valeurs
    ''' passent toujours par des paramètres). Les requêtes d'une table (lecture, ajout,
    ''' modification, suppression de ses lignes) sont faites de ses colonnes et de sa clé
    ''' primaire ; les autres s'exécutent seules sur une connexion ouverte (claSQLCommand,
    ''' claSQLReader de CalreVo.Data).
    ''' </summary>
    Public Class claRequete

#Region "Variables"

        ' Préfixe des paramètres qui portent la valeur d'origine d'une clé
        Private Const cst_PREFIXE_ORIGINAL As String = "O_"

        Private _strTexte As String
        Private _colParametres As New List(Of claParametreRequete)
        Private _intNbLignes As Integer = -1
        Private _strErrorMsg As String = String.Empty

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Requête de texte p_strTexte ; p_tabNomsValeurs donne ses paramètres par couples nom,
        ''' valeur ("@ID_SESSION", 12, ...).
        ''' </summary>
        Public Sub New(ByVal p_strTexte As String, ByVal ParamArray p_tabNomsValeurs() As Object)
            _strTexte = p_strTexte
            For l_intIndex As Integer = 0 To p_tabNomsValeurs.Length - 2 Step 2
                _colParametres.Add(New claParametreRequete(CStr(p_tabNomsValeurs(l_intIndex)), p_tabNomsValeurs(l_intIndex + 1)))
            Next
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Texte() As String
            Get
                Return _strTexte
            End Get
        End Property

        Public ReadOnly Property Parametres() As List(Of claParametreRequete)
            Get
                Return _colParametres
            End Get
        End Property

        ''' <summary>
        ''' Lignes touchées par la dernière exécution (-1 avant).
        ''' </summary>
        Public ReadOnly Property NbLignes() As Integer
            Get
                Return _intNbLignes
            End Get
        End Property

        Public ReadOnly Property ErrorMsg() As String
            Get
                Return _strErrorMsg
            End Get
        End Property

#End Region

#Region "Exécution"

        ''' <summary>
        ''' Exécute la requête sur une connexion ouverte ; p_oLigne donne les valeurs des
        ''' paramètres liés à une colonne. False et ErrorMsg en cas d'échec.
        ''' </summary>
        Public Function Executer(ByVal p_oConnexion As claDataConnection, Optional ByVal p_oLigne As DataRow = Nothing) As Boolean
            Dim l_oCommande As claSQLCommand = f_Commande(p_oConnexion, p_oLigne)
            Dim l_blnRetour As Boolean = l_oCommande.ExecuteNonQuery()
            _intNbLignes = l_oCommande.RowCount
            _strErrorMsg = If(l_blnRetour, String.Empty, l_oCommande.ErrorMsg)
            Return l_blnRetour
        End Function

        ''' <summary>
        ''' Première colonne de la première ligne du résultat (Nothing sans ligne).
        ''' </summary>
        Public Function Valeur(ByVal p_oConnexion As claDataConnection, ByRef p_oValeur As Object) As Boolean
            Dim l_oCommande As claSQLCommand = f_Commande(p_oConnexion, Nothing)
            Dim l_blnRetour As Boolean = l_oCommande.ExecuteScalar()
            p_oValeur = l_oCommande.Result
            _strErrorMsg = If(l_blnRetour, String.Empty, l_oCommande.ErrorMsg)
            Return l_blnRetour
        End Function

        ''' <summary>
        ''' Lignes du résultat dans une table dont les colonnes p_tabColonnes reçoivent, dans
        ''' l'ordre, les colonnes de la requête. Nothing et ErrorMsg en cas d'échec.
        ''' </summary>
        Public Function Lire(ByVal p_oConnexion As claDataConnection, ByVal ParamArray p_tabColonnes() As String) As DataTable
            Dim l_oLecteur As New claSQLReader(CType(p_oConnexion, claSQLConnection))
            l_oLecteur.CommandText = _strTexte
            For Each l_oParametre As claParametreRequete In _colParametres
                l_oLecteur.AddParameter(l_oParametre.Nom.TrimStart("@"c), l_oParametre.Colonne, l_oParametre.Type)
                l_oLecteur(l_oParametre.Nom) = l_oParametre.Valeur
            Next
            If Not l_oLecteur.ExecuteReader() Then
                _strErrorMsg = l_oLecteur.ErrorMsg
                Return Nothing
            End If

            Dim l_oTable As New DataTable
            For Each l_strColonne As String In p_tabColonnes
                l_oTable.Columns.Add(l_strColonne, GetType(Object))
            Next
            Try
                While l_oLecteur.Read()
                    Dim l_tabValeurs(p_tabColonnes.Length - 1) As Object
                    For l_intIndex As Integer = 0 To p_tabColonnes.Length - 1
                        l_tabValeurs(l_intIndex) = If(l_oLecteur.IsDBNull(l_intIndex), DBNull.Value, l_oLecteur.Item(l_intIndex))
                    Next
                    l_oTable.Rows.Add(l_tabValeurs)
                End While
            Finally
                l_oLecteur.Close()
            End Try
            _intNbLignes = l_oTable.Rows.Count
            _strErrorMsg = String.Empty
            Return l_oTable
        End Function

        Private Function f_Commande(ByVal p_oConnexion As claDataConnection, ByVal p_oLigne As DataRow) As claSQLCommand
            Dim l_oCommande As New claSQLCommand(CType(p_oConnexion, claSQLConnection))
            l_oCommande.CommandText = _strTexte
            For Each l_oParametre As claParametreRequete In _colParametres
                l_oCommande.AddParameter(l_oParametre.Nom.TrimStart("@"c), l_oParametre.Colonne, l_oParametre.Type, l_oParametre.Original)
                If l_oParametre.Colonne.Length = 0 Then
                    l_oCommande(l_oParametre.Nom) = l_oParametre.Valeur
                ElseIf l_oParametre.Original Then
                    l_oCommande(l_oParametre.Nom) = p_oLigne(l_oParametre.Colonne, DataRowVersion.Original)
                Else
                    l_oCommande(l_oParametre.Nom) = p_oLigne(l_oParametre.Colonne)
                End If
            Next
            Return l_oCommande
        End Function

#End Region

#Region "Requêtes d'une table"

        ''' <summary>
        ''' Lecture de toutes les lignes de la table, colonnes de la table du dataset.
        ''' </summary>
        Public Shared Function Selection(ByVal p_oTable As DataTable) As claRequete
            Return New claRequete(String.Format("SELECT {0} FROM [{1}]", f_Liste(p_oTable.Columns.Cast(Of DataColumn), "[{0}]", ", "), p_oTable.TableName))
        End Function

        ''' <summary>
        ''' Ajout d'une ligne : toutes ses colonnes.
        ''' </summary>
        Public Shared Function Insertion(ByVal p_oTable As DataTable) As claRequete
            Dim l_colColonnes As List(Of DataColumn) = p_oTable.Columns.Cast(Of DataColumn).ToList
            Dim l_oRequete As New claRequete(String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", p_oTable.TableName, _
                                                           f_Liste(l_colColonnes, "[{0}]", ", "), f_Liste(l_colColonnes, "@{0}", ", ")))
            For Each l_oColonne As DataColumn In l_colColonnes
                l_oRequete._colParametres.Add(New claParametreRequete("@" & l_oColonne.ColumnName, l_oColonne, False))
            Next
            Return l_oRequete
        End Function

        ''' <summary>
        ''' Modification d'une ligne : toutes ses colonnes (clé comprise, qui peut changer), la
        ''' ligne étant retrouvée par les valeurs d'origine de sa clé.
        ''' </summary>
        Public Shared Function Modification(ByVal p_oTable As DataTable) As claRequete
            Dim l_colColonnes As List(Of DataColumn) = p_oTable.Columns.Cast(Of DataColumn).ToList
            Dim l_oRequete As New claRequete(String.Format("UPDATE [{0}] SET {1} WHERE {2}", p_oTable.TableName, _
                                                           f_Liste(l_colColonnes, "[{0}] = @{0}", ", "), f_Clause_Cle(p_oTable)))
            For Each l_oColonne As DataColumn In l_colColonnes
                l_oRequete._colParametres.Add(New claParametreRequete("@" & l_oColonne.ColumnName, l_oColonne, False))
            Next
            f_Ajouter_Cle(l_oRequete, p_oTable)
            Return l_oRequete
        End Function

        ''' <summary>
        ''' Suppression d'une ligne, retrouvée par les valeurs d'origine de sa clé.
        ''' </summary>
        Public Shared Function Suppression(ByVal p_oTable As DataTable) As claRequete
            Dim l_oRequete As New claRequete(String.Format("DELETE FROM [{0}] WHERE {1}", p_oTable.TableName, f_Clause_Cle(p_oTable)))
            f_Ajouter_Cle(l_oRequete, p_oTable)
            Return l_oRequete
        End Function

        ''' <summary>
        ''' Vidage de la table (avant d'y écrire un planning entier).
        ''' </summary>
        Public Shared Function Vidage(ByVal p_oTable As DataTable) As claRequete
            Return New claRequete(String.Format("DELETE FROM [{0}]", p_oTable.TableName))
        End Function

        Private Shared Function f_Clause_Cle(ByVal p_oTable As DataTable) As String
            Return f_Liste(p_oTable.PrimaryKey, "[{0}] = @" & cst_PREFIXE_ORIGINAL & "{0}", " AND ")
        End Function

        Private Shared Sub f_Ajouter_Cle(ByVal p_oRequete As claRequete, ByVal p_oTable As DataTable)
            For Each l_oColonne As DataColumn In p_oTable.PrimaryKey
                p_oRequete._colParametres.Add(New claParametreRequete("@" & cst_PREFIXE_ORIGINAL & l_oColonne.ColumnName, l_oColonne, True))
            Next
        End Sub

        Private Shared Function f_Liste(ByVal p_colColonnes As IEnumerable(Of DataColumn), ByVal p_strFormat As String, ByVal p_strSeparateur As String) As String
            Return String.Join(p_strSeparateur, p_colColonnes.Select(Function(c) String.Format(p_strFormat, c.ColumnName)).ToArray)
        End Function

        ''' <summary>
        ''' Type CalreVo.Data d'une valeur ou d'une colonne de ce type (texte par défaut).
        ''' </summary>
        Public Shared Function Type_Donnee(ByVal p_oType As Type) As eDataType
            Select Case Type.GetTypeCode(p_oType)
                Case TypeCode.Int32 : Return eDataType.Integer
                Case TypeCode.Int16 : Return eDataType.Smallint
                Case TypeCode.Int64 : Return eDataType.Bigint
                Case TypeCode.Byte : Return eDataType.Tinyint
                Case TypeCode.Boolean : Return eDataType.Boolean
                Case TypeCode.DateTime : Return eDataType.Date
                Case TypeCode.Decimal : Return eDataType.Decimal
                Case TypeCode.Double, TypeCode.Single : Return eDataType.Double
            End Select
            If p_oType Is GetType(Byte()) Then Return eDataType.Binary
            If p_oType Is GetType(TimeSpan) Then Return eDataType.Time
            Return eDataType.String
        End Function

#End Region

#Region "Requêtes sur les bases du serveur"
        ' Un nom de base ne peut pas être un paramètre : il est passé en valeur et mis entre
        ' crochets par QUOTENAME dans le texte exécuté par le serveur.

        ''' <summary>
        ''' Création d'une base vide (connexion sur master).
        ''' </summary>
        Public Shared Function Creation_Base(ByVal p_strNomBase As String) As claRequete
            Return New claRequete("DECLARE @SQL NVARCHAR(MAX) = N'CREATE DATABASE ' + QUOTENAME(@NOM_BASE); EXEC sp_executesql @SQL", _
                                  "@NOM_BASE", p_strNomBase)
        End Function

        ''' <summary>
        ''' Suppression d'une base : ses connexions sont coupées (connexion sur master). Une base
        ''' absente n'est pas une erreur.
        ''' </summary>
        Public Shared Function Suppression_Base(ByVal p_strNomBase As String) As claRequete
            Return New claRequete("IF DB_ID(@NOM_BASE) IS NOT NULL BEGIN " & _
                                  "DECLARE @SQL NVARCHAR(MAX) = N'ALTER DATABASE ' + QUOTENAME(@NOM_BASE) + N' SET SINGLE_USER WITH ROLLBACK IMMEDIATE; DROP DATABASE ' + QUOTENAME(@NOM_BASE); " & _
                                  "EXEC sp_executesql @SQL END", _
                                  "@NOM_BASE", p_strNomBase)
        End Function

        ''' <summary>
        ''' Nouveau nom d'une base : ses connexions sont coupées (connexion sur master).
        ''' </summary>
        Public Shared Function Renommer_Base(ByVal p_strNomBase As String, ByVal p_strNouveauNom As String) As claRequete
            Return New claRequete("DECLARE @SQL NVARCHAR(MAX) = N'ALTER DATABASE ' + QUOTENAME(@NOM_BASE) + N' SET SINGLE_USER WITH ROLLBACK IMMEDIATE; " & _
                                  "ALTER DATABASE ' + QUOTENAME(@NOM_BASE) + N' MODIFY NAME = ' + QUOTENAME(@NOUVEAU_NOM) + N'; " & _
                                  "ALTER DATABASE ' + QUOTENAME(@NOUVEAU_NOM) + N' SET MULTI_USER'; EXEC sp_executesql @SQL", _
                                  "@NOM_BASE", p_strNomBase, "@NOUVEAU_NOM", p_strNouveauNom)
        End Function

        ''' <summary>
        ''' Compactage de la base de la connexion, puis chaque index de ses tables réorganisé, ou
        ''' reconstruit au-delà de p_dblSeuilReconstruction % de fragmentation.
        ''' </summary>
        Public Shared Function Compactage_Base(ByVal p_dblSeuilReconstruction As Double) As claRequete
            Dim l_sb As New StringBuilder
            l_sb.Append("DBCC SHRINKDATABASE (0); ")
            l_sb.Append("DECLARE @SQL NVARCHAR(MAX) = N''; ")
            l_sb.Append("SELECT @SQL = @SQL + N'ALTER INDEX ' + QUOTENAME(i.name) + N' ON ' + QUOTENAME(SCHEMA_NAME(o.schema_id)) + N'.' + QUOTENAME(o.name) ")
            l_sb.Append("+ CASE WHEN s.avg_fragmentation_in_percent > @SEUIL_RECONSTRUCTION THEN N' REBUILD; ' ELSE N' REORGANIZE; ' END ")
            l_sb.Append("FROM sys.dm_db_index_physical_stats(DB_ID(), NULL, NULL, NULL, 'LIMITED') s ")
            l_sb.Append("JOIN sys.indexes i ON i.object_id = s.object_id AND i.index_id = s.index_id ")
            l_sb.Append("JOIN sys.objects o ON o.object_id = s.object_id ")
            l_sb.Append("WHERE i.name IS NOT NULL AND o.type = 'U'; ")
            l_sb.Append("EXEC sp_executesql @SQL")
            Return New claRequete(l_sb.ToString, "@SEUIL_RECONSTRUCTION", p_dblSeuilReconstruction)
        End Function

#End Region

    End Class

End Namespace
