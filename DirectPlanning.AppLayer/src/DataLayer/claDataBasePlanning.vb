Imports System.ComponentModel
Imports System.ServiceProcess
Imports CalreVo.Data
Imports DirectPlanning.AppLayer

Namespace DirectPlanning.DataLayer

    ''' <summary>
    ''' Connexion à une base SQL Server DirectPlanning (ou à la base master du serveur) décrite par
    ''' un claFileInfo : HostName porte serveur\instance, FilePath le nom de la base. Chaque
    ''' planning a sa base, nommée directplanning&lt;N&gt;.
    ''' </summary>
    Public Class claDataBasePlanning

#Region "Variables"

        ' Nom des bases de planning : le préfixe suivi du numéro (le groupe que
        ' claCollectionBasesSQLSERVER lit comme numéro de la base)
        Private Const cst_PREFIXE_BASE As String = "directplanning"
        Private Const cst_MOTIF_BASES As String = "(?i)^" & cst_PREFIXE_BASE & "(\d+)$"

        ' Compte SQL des bases DirectPlanning (celui que les assistants donnent aux scripts) ; le
        ' mot de passe, retiré des sources, est la valeur de remplacement qu'elles portent
        Private Const cst_LOGIN As String = "directplanning"
        Private Const cst_MOT_DE_PASSE As String = "<db-password>"

        ' Instances locales des serveurs DirectPlanning : celle des enregistrements sur le poste et
        ' celle des plannings partagés
        Private Shared ReadOnly cst_INSTANCES_LOCALES As String() = {"SQLEXPRESS_PELVATO", "SQLEXPRESS_VSW"}

        Private _oFileInfo As claFileInfo
        Private _oConnexion As claSQLConnection
        Private _strErrorMsg As String = String.Empty

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oFileInfo As claFileInfo)
            _oFileInfo = p_oFileInfo
            _oConnexion = New claSQLConnection
            _oConnexion.DataSourceName = p_oFileInfo.HostName
            _oConnexion.DataBaseName = p_oFileInfo.DataBaseName
            _oConnexion.UserId = cst_LOGIN
            _oConnexion.UserPassword = cst_MOT_DE_PASSE
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property DataConnection() As claDataConnection
            Get
                Return _oConnexion
            End Get
        End Property

        Public ReadOnly Property FileInfo() As claFileInfo
            Get
                Return _oFileInfo
            End Get
        End Property

        Public ReadOnly Property ErrorMsg() As String
            Get
                Return _strErrorMsg
            End Get
        End Property

        ''' <summary>
        ''' Bases DirectPlanning du serveur (directplanning&lt;N&gt;, rangées par numéro) ; vide si le
        ''' serveur ne répond pas.
        ''' </summary>
        Public ReadOnly Property collectionBases() As claCollectionBasesSQLSERVER
            Get
                Dim l_blnOuverte As Boolean = Not _oConnexion.IsReady AndAlso Open()
                Try
                    Return New claCollectionBasesSQLSERVER(_oConnexion, cst_MOTIF_BASES)
                Finally
                    If l_blnOuverte Then Close()
                End Try
            End Get
        End Property

#End Region

#Region "Connexion"

        Public Function Open() As Boolean
            If _oConnexion.Open() Then
                _strErrorMsg = String.Empty
                Return True
            End If
            _strErrorMsg = _oConnexion.ErrorMsg
            Return False
        End Function

        Public Sub Close()
            _oConnexion.Close()
        End Sub

        ''' <summary>
        ''' Vrai si le serveur accepte la connexion (sur la base du claFileInfo, master pour ce
        ''' test) ; la connexion est refermée.
        ''' </summary>
        Public Function Test_Serveur() As Boolean
            If Not Open() Then Return False
            Close()
            Return True
        End Function

        ''' <summary>
        ''' Vrai si le service SQL Server d'une instance DirectPlanning tourne sur ce poste.
        ''' </summary>
        Public Shared Function TestServiceIsLaunch() As Boolean
            Try
                For Each l_oService As ServiceController In ServiceController.GetServices()
                    For Each l_strInstance As String In cst_INSTANCES_LOCALES
                        If String.Equals(l_oService.ServiceName, "MSSQL$" & l_strInstance, StringComparison.OrdinalIgnoreCase) _
                           AndAlso l_oService.Status = ServiceControllerStatus.Running Then Return True
                    Next
                Next
            Catch ex As Exception When TypeOf ex Is Win32Exception OrElse TypeOf ex Is InvalidOperationException _
                                     OrElse TypeOf ex Is NotImplementedException OrElse TypeOf ex Is PlatformNotSupportedException
                ' Pas de gestionnaire de services sur ce système : aucun serveur local
                Return False
            End Try
            Return False
        End Function

#End Region

#Region "Requêtes"
        ' Une requête exécutée hors transaction ouvre la connexion et la referme après.

        Public Function Executer(ByVal p_oRequete As claRequete) As Boolean
            Dim l_blnOuverte As Boolean = Not _oConnexion.IsReady
            If l_blnOuverte AndAlso Not Open() Then Return False
            Try
                If p_oRequete.Executer(_oConnexion) Then Return True
                _strErrorMsg = p_oRequete.ErrorMsg
                Return False
            Finally
                If l_blnOuverte Then Close()
            End Try
        End Function

        ''' <summary>
        ''' Valeur rendue par la requête (Nothing sans ligne ou en cas d'échec, avec ErrorMsg).
        ''' </summary>
        Public Function Valeur(ByVal p_oRequete As claRequete) As Object
            Dim l_blnOuverte As Boolean = Not _oConnexion.IsReady
            If l_blnOuverte AndAlso Not Open() Then Return Nothing
            Try
                Dim l_oValeur As Object = Nothing
                If Not p_oRequete.Valeur(_oConnexion, l_oValeur) Then _strErrorMsg = p_oRequete.ErrorMsg
                Return l_oValeur
            Finally
                If l_blnOuverte Then Close()
            End Try
        End Function

        ''' <summary>
        ''' Lignes rendues par la requête, dans les colonnes nommées (Nothing en cas d'échec).
        ''' </summary>
        Public Function Lire(ByVal p_oRequete As claRequete, ByVal ParamArray p_tabColonnes() As String) As DataTable
            Dim l_blnOuverte As Boolean = Not _oConnexion.IsReady
            If l_blnOuverte AndAlso Not Open() Then Return Nothing
            Try
                Dim l_oTable As DataTable = p_oRequete.Lire(_oConnexion, p_tabColonnes)
                If l_oTable Is Nothing Then _strErrorMsg = p_oRequete.ErrorMsg
                Return l_oTable
            Finally
                If l_blnOuverte Then Close()
            End Try
        End Function

        ''' <summary>
        ''' Valeur d'une clé du registre de la base (texte rangé par SysRegistre ; vide si la clé
        ''' n'y est pas ou si la base ne répond pas).
        ''' </summary>
        Public Function Lire_Registre(ByVal p_eChapitre As [Enum], ByVal p_eSousChapitre As [Enum], ByVal p_eCle As [Enum]) As String
            Dim l_oTable As DataTable = Lire(New claRequete("SELECT VALEUR FROM SYS_REGISTRE WHERE CHAPITRE = @CHAPITRE AND SOUS_CHAPITRE = @SOUS_CHAPITRE AND CLE = @CLE", _
                                                            "@CHAPITRE", claEnumAcces.GetDescription(p_eChapitre), _
                                                            "@SOUS_CHAPITRE", claEnumAcces.GetDescription(p_eSousChapitre), _
                                                            "@CLE", claEnumAcces.GetDescription(p_eCle)), "VALEUR")
            If l_oTable Is Nothing OrElse l_oTable.Rows.Count = 0 OrElse IsDBNull(l_oTable.Rows(0)(0)) Then Return String.Empty
            Return CStr(l_oTable.Rows(0)(0))
        End Function

        ''' <summary>
        ''' Adaptateur d'une table du planning : lecture de ses lignes, ajout, modification et
        ''' suppression par sa clé (la connexion doit être ouverte).
        ''' </summary>
        Public Function NewAdapter(ByVal p_oTable As DataTable) As claSQLAdapter
            Dim l_oAdaptateur As New claSQLAdapter(_oConnexion)
            l_oAdaptateur.AddTableMappings(p_oTable.TableName)
            l_oAdaptateur.SelectText = claRequete.Selection(p_oTable).Texte

            Dim l_oRequete As claRequete = claRequete.Insertion(p_oTable)
            l_oAdaptateur.InsertText = l_oRequete.Texte
            For Each l_oParametre As claParametreRequete In l_oRequete.Parametres
                l_oAdaptateur.AddInsertParameter(l_oParametre.Nom, l_oParametre.Colonne, l_oParametre.Type, l_oParametre.Original)
            Next
            l_oRequete = claRequete.Modification(p_oTable)
            l_oAdaptateur.UpdateText = l_oRequete.Texte
            For Each l_oParametre As claParametreRequete In l_oRequete.Parametres
                l_oAdaptateur.AddUpdateParameter(l_oParametre.Nom, l_oParametre.Colonne, l_oParametre.Type, l_oParametre.Original)
            Next
            l_oRequete = claRequete.Suppression(p_oTable)
            l_oAdaptateur.DeleteText = l_oRequete.Texte
            For Each l_oParametre As claParametreRequete In l_oRequete.Parametres
                l_oAdaptateur.AddDeleteParameter(l_oParametre.Nom, l_oParametre.Colonne, l_oParametre.Type, l_oParametre.Original)
            Next
            Return l_oAdaptateur
        End Function

#End Region

    End Class

End Namespace
