Imports System.Data.SqlTypes
Imports CalreVo.Data
Imports DirectPlanning.DataLayer

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Administration des bases DirectPlanning d'un serveur (instance SQLEXPRESS_VSW) : leur
    ''' liste, et pour la base ouverte ses informations, son verrou (suppression, maintenance),
    ''' ses sessions (liste, épuration), ses fichiers et tables, son compactage ; suppression d'une
    ''' base par master.
    ''' </summary>
    Public Class claAppAdminBase

#Region "Variables"

        Private Const cst_INSTANCE As String = "SQLEXPRESS_VSW"
        Private Const cst_ID_LOCK As Integer = 1
        ' Sessions lues au plus (limite de la grille des sessions)
        Private Const cst_NB_SESSIONS_MAX As Integer = 1000
        ' Fragmentation (%) au-delà de laquelle un index est reconstruit plutôt que réorganisé
        Private Const cst_SEUIL_RECONSTRUCTION As Double = 30

        Private _strServeur As String = "Localhost"
        Private _oMaster As claDataBasePlanning
        Private _oBase As claDataBasePlanning
        Private _colBases As New ArrayList
        Private _oFileInfo As New claFileInfo
        Private _strVersion_Base As String = String.Empty
        Private _oLock As New claLock
        Private _strUser_Lock As String = String.Empty
        Private _strErrorMsg As String = String.Empty

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Administration du serveur de ce poste (Serveur le change).
        ''' </summary>
        Public Sub New(ByVal p_oBag As claBag)
        End Sub

#End Region

#Region "Serveur et liste des bases"

        ''' <summary>
        ''' Nom du serveur (sans l'instance).
        ''' </summary>
        Public Property Serveur() As String
            Get
                Return _strServeur
            End Get
            Set(ByVal value As String)
                _strServeur = If(value, String.Empty)
            End Set
        End Property

        Private ReadOnly Property f_HostName() As String
            Get
                Return _strServeur & "\" & cst_INSTANCE
            End Get
        End Property

        Public ReadOnly Property ErrorMsg() As String
            Get
                Return _strErrorMsg
            End Get
        End Property

        ''' <summary>
        ''' Bases de planning du serveur, "[N] libellé" (N : numéro de directplanning&lt;N&gt;).
        ''' </summary>
        Public ReadOnly Property ArrayBases() As ArrayList
            Get
                Return _colBases
            End Get
        End Property

        ''' <summary>
        ''' Vrai si la base master du serveur répond.
        ''' </summary>
        Public Function Ouvrir_Master() As Boolean
            _oMaster = New claDataBasePlanning(f_Info("Master"))
            If _oMaster.Test_Serveur() Then Return True
            _strErrorMsg = _oMaster.ErrorMsg
            Return False
        End Function

        ''' <summary>
        ''' Remplit ArrayBases avec les bases de planning du serveur et leur libellé.
        ''' </summary>
        Public Function Fill_Liste_SQLServer_Bases() As Boolean
            _colBases.Clear()
            If _oMaster Is Nothing Then Return False
            For Each l_oBase As claBaseSQLSERVER In _oMaster.collectionBases.ListeBases
                Dim l_strLibelle As String = New claDataBasePlanning(f_Info(l_oBase.Nom_Base)).Lire_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.NomPlanning)
                _colBases.Add(String.Format("[{0}] {1}", l_oBase.Numero_Base, l_strLibelle).Trim)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Supprime la base p_strBase (par master, ouvert avant).
        ''' </summary>
        Public Function Supprimer_Base(ByVal p_strBase As String) As Boolean
            If _oMaster IsNot Nothing AndAlso _oMaster.Executer(claRequete.Suppression_Base(p_strBase)) Then Return True
            _strErrorMsg = If(_oMaster Is Nothing, "La base master n'est pas ouverte.", _oMaster.ErrorMsg)
            Return False
        End Function

        Private Function f_Info(ByVal p_strBase As String) As claFileInfo
            Dim l_oInfo As New claFileInfo
            l_oInfo.HostName = f_HostName
            l_oInfo.FilePath = p_strBase
            Return l_oInfo
        End Function

#End Region

#Region "Base ouverte"

        ''' <summary>
        ''' Ouvre la base p_strBase : son libellé, sa version et son verrou sont lus.
        ''' </summary>
        Public Function Ouvrir(ByVal p_strBase As String) As Boolean
            _oBase = New claDataBasePlanning(f_Info(p_strBase))
            _oFileInfo = _oBase.FileInfo
            If Not _oBase.Test_Serveur() Then
                _strErrorMsg = _oBase.ErrorMsg
                Return False
            End If
            _oFileInfo.Nom_Courant = _oBase.Lire_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.NomPlanning)
            _strVersion_Base = _oBase.Lire_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.VersionPlanning)
            Return f_Lire_Lock()
        End Function

        ''' <summary>
        ''' Oublie la base ouverte (après sa suppression).
        ''' </summary>
        Public Sub Fermer()
            If _oBase IsNot Nothing Then _oBase.Close()
            _oBase = Nothing
            _oFileInfo = New claFileInfo
            _strVersion_Base = String.Empty
            _oLock = New claLock
            _strUser_Lock = String.Empty
        End Sub

        Public ReadOnly Property FileInfo() As claFileInfo
            Get
                Return _oFileInfo
            End Get
        End Property

        Public ReadOnly Property Version_Base() As String
            Get
                Return _strVersion_Base
            End Get
        End Property

        ''' <summary>
        ''' Verrou de la base ouverte, en clair.
        ''' </summary>
        Public ReadOnly Property Lib_Lock() As String
            Get
                Select Case _oLock.Type_Lock
                    Case eTypeLock.Maintenance : Return "Base en maintenance"
                    Case eTypeLock.Utilisation : Return "Planning en cours de modification"
                    Case Else : Return "Aucun verrou"
                End Select
            End Get
        End Property

        Public ReadOnly Property Date_Lock() As String
            Get
                If _oLock.Type_Lock = eTypeLock.Libre Then Return String.Empty
                Return _oLock.Date_Lock.ToString("dd/MM/yyyy HH:mm:ss")
            End Get
        End Property

        ''' <summary>
        ''' Utilisateur et poste qui tiennent le verrou.
        ''' </summary>
        Public ReadOnly Property User_Lock() As String
            Get
                Return _strUser_Lock
            End Get
        End Property

        ''' <summary>
        ''' Un verrou d'utilisation peut être supprimé (planning resté verrouillé).
        ''' </summary>
        Public ReadOnly Property SupprLock_Possible() As Boolean
            Get
                Return _oLock.Type_Lock = eTypeLock.Utilisation
            End Get
        End Property

        ''' <summary>
        ''' La base peut basculer en maintenance (ou en revenir) : aucun planning n'y est en
        ''' modification.
        ''' </summary>
        Public ReadOnly Property Maintenance_Possible() As Boolean
            Get
                Return _oLock.Type_Lock <> eTypeLock.Utilisation
            End Get
        End Property

        Public ReadOnly Property En_Maintenance() As Boolean
            Get
                Return _oLock.Type_Lock = eTypeLock.Maintenance
            End Get
        End Property

        Private Function f_Lire_Lock() As Boolean
            Dim l_oTable As DataTable = _oBase.Lire(New claRequete("SELECT " & String.Join(", ", claLock.cst_COLONNES) & " FROM SYS_LOCK WHERE ID_LOCK = @ID_LOCK", "@ID_LOCK", cst_ID_LOCK), claLock.cst_COLONNES)
            If l_oTable Is Nothing Then
                _strErrorMsg = _oBase.ErrorMsg
                Return False
            End If
            _oLock = If(l_oTable.Rows.Count = 0, New claLock, New claLock(l_oTable.Rows(0)))
            _strUser_Lock = String.Empty
            If _oLock.Type_Lock = eTypeLock.Utilisation Then
                Dim l_oUser As DataTable = _oBase.Lire(New claRequete("SELECT NOM, PRENOM, LOGIN FROM SYS_USER WHERE ID_USER = @ID_USER", "@ID_USER", _oLock.Id_User), "NOM", "PRENOM", "LOGIN")
                If l_oUser IsNot Nothing AndAlso l_oUser.Rows.Count > 0 Then
                    _strUser_Lock = String.Format("{0} {1} ({2})", l_oUser.Rows(0)("PRENOM"), l_oUser.Rows(0)("NOM"), l_oUser.Rows(0)("LOGIN")).Trim
                End If
                _strUser_Lock = (_strUser_Lock & " - " & _oLock.Machine_Name).Trim(" "c, "-"c)
            End If
            Return True
        End Function

#End Region

#Region "Maintenance"

        ''' <summary>
        ''' Supprime le verrou d'utilisation : la session qui le tenait est terminée en erreur.
        ''' </summary>
        Public Function Supprimer_Verrou() As Boolean
            If Not _oBase.Executer(New claRequete("UPDATE SYS_SESSION SET DATE_FIN = GETDATE(), FLAG_SESSION_TERMINEE = 1, FLAG_SESSION_TERMINEE_EN_ERREUR = 1, MESSAGE_ERREUR = @MESSAGE " & _
                                                  "WHERE FLAG_SESSION_TERMINEE = 0 AND ID_SESSION = (SELECT ID_SESSION FROM SYS_LOCK WHERE ID_LOCK = @ID_LOCK AND TYPE_LOCK = @UTILISATION); " & _
                                                  "UPDATE SYS_LOCK SET TYPE_LOCK = @LIBRE, ID_USER = NULL, MACHINE_NAME = NULL, JETON = NULL, ID_SESSION = NULL, DATE_LOCK = GETDATE() " & _
                                                  "WHERE ID_LOCK = @ID_LOCK AND TYPE_LOCK = @UTILISATION", _
                                                  "@MESSAGE", "Verrou supprimé par l'administrateur", "@ID_LOCK", cst_ID_LOCK, _
                                                  "@UTILISATION", CInt(eTypeLock.Utilisation), "@LIBRE", CInt(eTypeLock.Libre))) Then
                _strErrorMsg = _oBase.ErrorMsg
                Return False
            End If
            Return f_Lire_Lock()
        End Function

        ''' <summary>
        ''' Met la base en service si elle est en maintenance (-1), en maintenance si elle est
        ''' libre (1) ; 0 si elle ne peut pas basculer (planning en modification, base muette).
        ''' </summary>
        Public Function Basculer_Maintenance() As Integer
            Dim l_eAvant As eTypeLock = _oLock.Type_Lock
            If l_eAvant = eTypeLock.Utilisation Then
                _strErrorMsg = "Le planning est en cours de modification : la base ne peut pas basculer en maintenance."
                Return 0
            End If
            Dim l_eApres As eTypeLock = If(l_eAvant = eTypeLock.Maintenance, eTypeLock.Libre, eTypeLock.Maintenance)
            If Not _oBase.Executer(New claRequete("UPDATE SYS_LOCK SET TYPE_LOCK = @APRES, ID_USER = NULL, MACHINE_NAME = @MACHINE_NAME, JETON = NULL, ID_SESSION = NULL, DATE_LOCK = GETDATE() " & _
                                                  "WHERE ID_LOCK = @ID_LOCK AND TYPE_LOCK = @AVANT; " & _
                                                  "IF @@ROWCOUNT = 0 AND NOT EXISTS (SELECT 1 FROM SYS_LOCK WHERE ID_LOCK = @ID_LOCK) " & _
                                                  "INSERT INTO SYS_LOCK (ID_LOCK, TYPE_LOCK, MACHINE_NAME, DATE_LOCK) VALUES (@ID_LOCK, @APRES, @MACHINE_NAME, GETDATE())", _
                                                  "@APRES", CInt(l_eApres), "@AVANT", CInt(l_eAvant), "@MACHINE_NAME", Environment.MachineName, "@ID_LOCK", cst_ID_LOCK)) _
               OrElse Not f_Lire_Lock() Then
                _strErrorMsg = _oBase.ErrorMsg
                Return 0
            End If
            If _oLock.Type_Lock <> l_eApres Then Return 0
            Return If(l_eApres = eTypeLock.Maintenance, 1, -1)
        End Function

        ''' <summary>
        ''' Compacte la base p_strBase et réorganise ou reconstruit ses index.
        ''' </summary>
        Public Function ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes(ByVal p_strBase As String) As Boolean
            Dim l_oBase As New claDataBasePlanning(f_Info(p_strBase))
            If l_oBase.Executer(claRequete.Compactage_Base(cst_SEUIL_RECONSTRUCTION)) Then Return True
            _strErrorMsg = l_oBase.ErrorMsg
            Return False
        End Function

#End Region

#Region "Sessions"

        ''' <summary>
        ''' Remplit p_dsSession avec les types de session, les utilisateurs et les sessions de la
        ''' base (les plus récentes, au plus 1000) : celle de numéro p_intIdSession (toutes pour 0)
        ''' commencées entre p_dteMin et le jour p_dteMax inclus.
        ''' </summary>
        Public Function Fill_Liste_Session(ByVal p_dsSession As dsSysSession, ByVal p_intIdSession As Integer, ByVal p_dteMin As Date, ByVal p_dteMax As Date) As Boolean
            p_dsSession.Clear()
            If p_dteMin < SqlDateTime.MinValue.Value Then p_dteMin = SqlDateTime.MinValue.Value
            Dim l_oTypes As DataTable = _oBase.Lire(New claRequete("SELECT ID_TYPE_SESSION, LIB_TYPE_SESSION FROM TYPE_SESSION"), "ID_TYPE_SESSION", "LIB_TYPE_SESSION")
            Dim l_oUsers As DataTable = _oBase.Lire(New claRequete("SELECT ID_USER, LTRIM(RTRIM(ISNULL(PRENOM, N'') + N' ' + ISNULL(NOM, N''))) FROM SYS_USER"), "ID_USER", "NOM_PRENOM_USER")
            Dim l_colColonnes As String() = p_dsSession.SYS_SESSION.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray
            Dim l_oSessions As DataTable = _oBase.Lire(New claRequete(String.Format("SELECT TOP {0} {1} FROM SYS_SESSION WHERE (@ID_SESSION = 0 OR ID_SESSION = @ID_SESSION) " & _
                                                                                    "AND DATE_DEBUT >= @DATE_MIN AND DATE_DEBUT < @DATE_MAX ORDER BY ID_SESSION DESC", _
                                                                                    cst_NB_SESSIONS_MAX, String.Join(", ", l_colColonnes)), _
                                                                      "@ID_SESSION", p_intIdSession, "@DATE_MIN", p_dteMin, "@DATE_MAX", p_dteMax.Date.AddDays(1)), l_colColonnes)
            If l_oTypes Is Nothing OrElse l_oUsers Is Nothing OrElse l_oSessions Is Nothing Then
                _strErrorMsg = _oBase.ErrorMsg
                Return False
            End If
            For Each l_oLu As KeyValuePair(Of DataTable, DataTable) In {New KeyValuePair(Of DataTable, DataTable)(l_oTypes, p_dsSession.TYPE_SESSION), _
                                                                       New KeyValuePair(Of DataTable, DataTable)(l_oUsers, p_dsSession.SYS_USER), _
                                                                       New KeyValuePair(Of DataTable, DataTable)(l_oSessions, p_dsSession.SYS_SESSION)}
                For Each l_oLigne As DataRow In l_oLu.Key.Rows
                    l_oLu.Value.Rows.Add(l_oLigne.ItemArray)
                Next
            Next
            p_dsSession.AcceptChanges()
            Return True
        End Function

        ''' <summary>
        ''' Supprime les sessions commencées avant p_dteLimite (sauf celle qui tient le verrou) ;
        ''' rend leur nombre.
        ''' </summary>
        Public Function Epurer_Sessions(ByVal p_dteLimite As Date) As Integer
            Dim l_oRequete As New claRequete("DELETE FROM SYS_SESSION WHERE DATE_DEBUT < @DATE_LIMITE " & _
                                             "AND ID_SESSION NOT IN (SELECT ID_SESSION FROM SYS_LOCK WHERE ID_SESSION IS NOT NULL)", _
                                             "@DATE_LIMITE", p_dteLimite)
            If _oBase.Executer(l_oRequete) Then Return l_oRequete.NbLignes
            _strErrorMsg = _oBase.ErrorMsg
            Return 0
        End Function

#End Region

#Region "Informations"
        ' Tailles lues par la connexion de la base (dsDataInfo0 de CalreVo.Data)

        Public Sub Fill_Infos_Base(ByRef p_ds As DataSet)
            f_Infos(p_ds, Function(c, ds) c.FillInfosBase(ds))
        End Sub

        Public Sub Fill_Liste_Fichier(ByRef p_ds As DataSet)
            f_Infos(p_ds, Function(c, ds) c.FillFileList(ds))
        End Sub

        Public Sub Fill_Liste_Table(ByRef p_ds As DataSet)
            f_Infos(p_ds, Function(c, ds) c.FillTableList(ds))
        End Sub

        Private Sub f_Infos(ByRef p_ds As DataSet, ByVal p_fLecture As Func(Of claDataConnection, DataSet, Boolean))
            p_ds = New dsDataInfo0
            If Not _oBase.Open() Then
                _strErrorMsg = _oBase.ErrorMsg
                Exit Sub
            End If
            Try
                If Not p_fLecture(_oBase.DataConnection, p_ds) Then _strErrorMsg = _oBase.DataConnection.ErrorMsg
            Finally
                _oBase.Close()
            End Try
        End Sub

#End Region

    End Class

End Namespace
