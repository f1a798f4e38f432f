Imports System.Globalization
Imports DirectPlanning.DataLayer

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Verrou et session d'un planning ouvert depuis une base (ClaAppPlanning.Lock). Le verrou
    ''' d'utilisation (SYS_LOCK) dit qui modifie le planning ; chaque ouverture, chaque passage
    ''' en consultation ou en modification ouvre une session (SYS_SESSION) ; une demande de
    ''' modification refusée est notifiée au détenteur du verrou, qui notifie à son tour les
    ''' demandeurs quand il le rend (SYS_NOTIFICATION). Les membres sont appelés aussi par le
    ''' traitement de fond du programme : ils passent un à un par la connexion propre au verrou.
    ''' Pour un planning qui n'est pas dans une base, le verrou n'est jamais obtenu et les dates
    ''' sont celles du poste.
    ''' </summary>
    Public Class claAppLock

#Region "Variables"

        Private Const cst_ID_LOCK As Integer = 1
        Private Const cst_FORMAT_DATE As String = "yyyy-MM-dd HH:mm:ss"

        Private _oPlanning As ClaAppPlanning
        Private _oBase As claDataBasePlanning
        ' Jeton du planning ouvert : le verrou qu'il pose porte ce jeton
        Private _strJeton As String = Guid.NewGuid.ToString
        Private _oLock As New claLock
        Private _intIdSession As Integer
        Private _blnSessionEnErreur As Boolean
        Private _colNotifications As New List(Of claLigneNotification)
        Private _strErrorMsg As String = String.Empty
        Private _oSynchro As New Object

#End Region

#Region "Constructeur"

        Friend Sub New(ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
        End Sub

        ''' <summary>
        ''' Le planning est désormais celui de la base p_oBase (connexion propre au verrou).
        ''' </summary>
        Friend Sub Initialiser(ByVal p_oBase As claDataBasePlanning)
            SyncLock _oSynchro
                _oBase = p_oBase
                _oLock = New claLock
                _intIdSession = 0
                _blnSessionEnErreur = False
                _colNotifications.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Le planning est fermé : plus de base.
        ''' </summary>
        Friend Sub Terminer()
            SyncLock _oSynchro
                _oBase = Nothing
                _oLock = New claLock
                _intIdSession = 0
            End SyncLock
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Verrou lu par le dernier Get_Lock.
        ''' </summary>
        Public ReadOnly Property Lock_Courant() As claLock
            Get
                Return _oLock
            End Get
        End Property

        ''' <summary>
        ''' Vrai si le dernier verrou lu est le verrou d'utilisation de ce planning.
        ''' </summary>
        Public ReadOnly Property Lock_Obtenu() As Boolean
            Get
                Return _oLock.Est_Obtenu(_strJeton)
            End Get
        End Property

        ''' <summary>
        ''' Vrai si le dernier verrou lu laisse ce planning passer en modification.
        ''' </summary>
        Friend ReadOnly Property Lock_Disponible() As Boolean
            Get
                Return _oLock.Disponible(_strJeton)
            End Get
        End Property

        ''' <summary>
        ''' La dernière session s'est terminée en erreur : son verrou n'est pas rendu.
        ''' </summary>
        Public ReadOnly Property Session_En_Erreur() As Boolean
            Get
                Return _blnSessionEnErreur
            End Get
        End Property

        ''' <summary>
        ''' Notifications lues par le dernier Get_Liste_Notifications.
        ''' </summary>
        Public ReadOnly Property Notifications() As List(Of claLigneNotification)
            Get
                Return _colNotifications
            End Get
        End Property

        Public ReadOnly Property ErrorMsg() As String
            Get
                Return _strErrorMsg
            End Get
        End Property

        Private ReadOnly Property f_Id_User() As Integer
            Get
                If _oPlanning.Utilisateur_Courant Is Nothing Then Return 0
                Return _oPlanning.Utilisateur_Courant.Identifiant
            End Get
        End Property

#End Region

#Region "Verrou"

        ''' <summary>
        ''' Lit le verrou de la base dans Lock_Courant (libre si la base n'en a pas). False si la
        ''' base ne répond pas ou si le planning n'est pas dans une base.
        ''' </summary>
        Public Function Get_Lock() As Boolean
            SyncLock _oSynchro
                If _oBase Is Nothing Then Return False
                Dim l_oTable As DataTable = _oBase.Lire(New claRequete("SELECT " & String.Join(", ", claLock.cst_COLONNES) & " FROM SYS_LOCK WHERE ID_LOCK = @ID_LOCK", _
                                                                       "@ID_LOCK", cst_ID_LOCK), claLock.cst_COLONNES)
                If l_oTable Is Nothing Then Return f_Echec()
                _oLock = If(l_oTable.Rows.Count = 0, New claLock, New claLock(l_oTable.Rows(0)))
                Return True
            End SyncLock
        End Function

        ''' <summary>
        ''' Pose le verrou p_eType (utilisation ou maintenance) s'il est libre ou déjà à ce planning ;
        ''' Libre rend le verrou de ce planning et prévient les sessions qui l'ont demandé. Vrai si
        ''' le verrou est désormais dans l'état demandé pour ce planning.
        ''' </summary>
        Public Function Pose_Lock(ByVal p_eType As eTypeLock) As Boolean
            SyncLock _oSynchro
                If _oBase Is Nothing Then Return False
                If p_eType = eTypeLock.Libre Then
                    If Not _oBase.Executer(New claRequete("UPDATE SYS_LOCK SET TYPE_LOCK = @LIBRE, ID_USER = NULL, MACHINE_NAME = NULL, JETON = NULL, ID_SESSION = NULL, DATE_LOCK = GETDATE() " & _
                                                          "WHERE ID_LOCK = @ID_LOCK AND JETON = @JETON", _
                                                          "@LIBRE", CInt(eTypeLock.Libre), "@ID_LOCK", cst_ID_LOCK, "@JETON", _strJeton)) Then Return f_Echec()
                    ' Les sessions en attente du planning apprennent qu'il est libre
                    If _intIdSession <> 0 Then
                        _oBase.Executer(New claRequete("INSERT INTO SYS_NOTIFICATION (ID_SESSION_DESTINATAIRE, ID_SESSION_ORIGINE, ID_USER, TYPE_NOTIFICATION, DATE_NOTIFICATION, FLAG_LUE) " & _
                                                       "SELECT DISTINCT N.ID_SESSION_ORIGINE, @ID_SESSION, @ID_USER, @DECONNEXION, GETDATE(), 0 FROM SYS_NOTIFICATION N " & _
                                                       "JOIN SYS_SESSION S ON S.ID_SESSION = N.ID_SESSION_ORIGINE " & _
                                                       "WHERE N.ID_SESSION_DESTINATAIRE = @ID_SESSION AND N.TYPE_NOTIFICATION = @ACCES AND S.FLAG_SESSION_TERMINEE = 0", _
                                                       "@ID_SESSION", _intIdSession, "@ID_USER", f_Id_User, _
                                                       "@DECONNEXION", claLigneNotification.TypeNotification_Deconnexion, "@ACCES", claLigneNotification.TypeNotification_Access))
                    End If
                    Return Get_Lock()
                End If

                If Not _oBase.Executer(New claRequete("UPDATE SYS_LOCK SET TYPE_LOCK = @TYPE_LOCK, ID_USER = @ID_USER, MACHINE_NAME = @MACHINE_NAME, JETON = @JETON, ID_SESSION = @ID_SESSION, DATE_LOCK = GETDATE() " & _
                                                      "WHERE ID_LOCK = @ID_LOCK AND (TYPE_LOCK = @LIBRE OR JETON = @JETON); " & _
                                                      "IF @@ROWCOUNT = 0 AND NOT EXISTS (SELECT 1 FROM SYS_LOCK WHERE ID_LOCK = @ID_LOCK) " & _
                                                      "INSERT INTO SYS_LOCK (ID_LOCK, TYPE_LOCK, ID_USER, MACHINE_NAME, JETON, ID_SESSION, DATE_LOCK) VALUES (@ID_LOCK, @TYPE_LOCK, @ID_USER, @MACHINE_NAME, @JETON, @ID_SESSION, GETDATE())", _
                                                      "@TYPE_LOCK", CInt(p_eType), "@ID_USER", f_Id_User, "@MACHINE_NAME", Environment.MachineName, "@JETON", _strJeton, _
                                                      "@ID_SESSION", If(_intIdSession = 0, Nothing, CObj(_intIdSession)), "@ID_LOCK", cst_ID_LOCK, "@LIBRE", CInt(eTypeLock.Libre))) Then Return f_Echec()
                If Not Get_Lock() Then Return False
                Return _oLock.Type_Lock = p_eType AndAlso _oLock.Jeton = _strJeton
            End SyncLock
        End Function

        ''' <summary>
        ''' Prévient le détenteur du verrou (sa session) que l'utilisateur courant a demandé à
        ''' modifier le planning.
        ''' </summary>
        Friend Function Signaler_Tentative_Acces() As Boolean
            SyncLock _oSynchro
                If _oBase Is Nothing OrElse _oLock.Id_Session = 0 Then Return False
                If _oBase.Executer(New claRequete("INSERT INTO SYS_NOTIFICATION (ID_SESSION_DESTINATAIRE, ID_SESSION_ORIGINE, ID_USER, TYPE_NOTIFICATION, DATE_NOTIFICATION, FLAG_LUE) " & _
                                                  "VALUES (@ID_SESSION_DESTINATAIRE, @ID_SESSION, @ID_USER, @ACCES, GETDATE(), 0)", _
                                                  "@ID_SESSION_DESTINATAIRE", _oLock.Id_Session, "@ID_SESSION", _intIdSession, "@ID_USER", f_Id_User, _
                                                  "@ACCES", claLigneNotification.TypeNotification_Access)) Then Return True
                Return f_Echec()
            End SyncLock
        End Function

#End Region

#Region "Session"

        ''' <summary>
        ''' Ouvre une session du type donné pour l'utilisateur courant sur ce poste (la session en
        ''' cours est d'abord terminée) ; le verrou de ce planning la reçoit.
        ''' </summary>
        Public Function Demarrage_Session(ByVal p_eType As eTypeSession) As Boolean
            SyncLock _oSynchro
                If _oBase Is Nothing Then Return False
                If _intIdSession <> 0 Then Termine_Session(False, String.Empty)

                Dim l_oId As Object = _oBase.Valeur(New claRequete( _
                    "IF NOT EXISTS (SELECT 1 FROM TYPE_SESSION WHERE ID_TYPE_SESSION = @ID_TYPE_SESSION) " & _
                    "INSERT INTO TYPE_SESSION (ID_TYPE_SESSION, LIB_TYPE_SESSION) VALUES (@ID_TYPE_SESSION, @LIB_TYPE_SESSION); " & _
                    "INSERT INTO SYS_SESSION (ID_USER, ID_TYPE_SESSION, MACHINE_NAME, DATE_DEBUT, NB_SAUVEGARDES, NB_IMPORTS, FLAG_SESSION_TERMINEE, FLAG_SESSION_TERMINEE_EN_ERREUR, MEMO_SESSION) " & _
                    "VALUES (@ID_USER, @ID_TYPE_SESSION, @MACHINE_NAME, GETDATE(), 0, 0, 0, 0, N''); " & _
                    "SELECT CAST(SCOPE_IDENTITY() AS INT)", _
                    "@ID_TYPE_SESSION", CInt(p_eType), "@LIB_TYPE_SESSION", p_eType.ToString, "@ID_USER", f_Id_User, "@MACHINE_NAME", Environment.MachineName))
                If l_oId Is Nothing OrElse IsDBNull(l_oId) Then Return f_Echec()
                _intIdSession = CInt(l_oId)
                _blnSessionEnErreur = False

                If Not _oBase.Executer(New claRequete("UPDATE SYS_LOCK SET ID_SESSION = @ID_SESSION WHERE ID_LOCK = @ID_LOCK AND JETON = @JETON", _
                                                      "@ID_SESSION", _intIdSession, "@ID_LOCK", cst_ID_LOCK, "@JETON", _strJeton)) Then Return f_Echec()
                Return True
            End SyncLock
        End Function

        ''' <summary>
        ''' Termine la session en cours, en erreur avec p_strMessage si p_blnErreur (le verrou
        ''' d'une session terminée en erreur n'est pas rendu à la fermeture).
        ''' </summary>
        Public Sub Termine_Session(ByVal p_blnErreur As Boolean, ByVal p_strMessage As String)
            SyncLock _oSynchro
                If _oBase Is Nothing OrElse _intIdSession = 0 Then Exit Sub
                _oBase.Executer(New claRequete("UPDATE SYS_SESSION SET DATE_FIN = GETDATE(), FLAG_SESSION_TERMINEE = 1, FLAG_SESSION_TERMINEE_EN_ERREUR = @ERREUR, MESSAGE_ERREUR = @MESSAGE " & _
                                               "WHERE ID_SESSION = @ID_SESSION", _
                                               "@ERREUR", p_blnErreur, "@MESSAGE", If(p_blnErreur, p_strMessage, Nothing), "@ID_SESSION", _intIdSession))
                _intIdSession = 0
                _blnSessionEnErreur = p_blnErreur
            End SyncLock
        End Sub

        ''' <summary>
        ''' Ajoute une ligne datée (heure du serveur) au mémo de la session en cours.
        ''' </summary>
        Public Sub Update_Memo_Session(ByVal p_strTexte As String)
            SyncLock _oSynchro
                If _oBase Is Nothing OrElse _intIdSession = 0 Then Exit Sub
                _oBase.Executer(New claRequete("UPDATE SYS_SESSION SET MEMO_SESSION = ISNULL(MEMO_SESSION, N'') + CONVERT(NVARCHAR(19), GETDATE(), 120) + N' : ' + @TEXTE + NCHAR(13) + NCHAR(10) " & _
                                               "WHERE ID_SESSION = @ID_SESSION", _
                                               "@TEXTE", p_strTexte, "@ID_SESSION", _intIdSession))
            End SyncLock
        End Sub

        ''' <summary>
        ''' Import fait dans la session : sa date, le nombre d'imports, et au mémo son statut
        ''' (0 sans problème, 1 en erreur, 2 avec des avertissements) et sa durée.
        ''' </summary>
        Public Sub Set_Session_Date_Import(ByVal p_dteImport As Date, ByVal p_intStatut As Integer, ByVal p_tsDuree As TimeSpan)
            SyncLock _oSynchro
                If _oBase Is Nothing OrElse _intIdSession = 0 Then Exit Sub
                _oBase.Executer(New claRequete("UPDATE SYS_SESSION SET DATE_DERNIER_IMPORT = @DATE_IMPORT, NB_IMPORTS = ISNULL(NB_IMPORTS, 0) + 1 WHERE ID_SESSION = @ID_SESSION", _
                                               "@DATE_IMPORT", p_dteImport, "@ID_SESSION", _intIdSession))
                Dim l_strStatut As String
                Select Case p_intStatut
                    Case 1 : l_strStatut = "terminé en erreur"
                    Case 2 : l_strStatut = "terminé avec des avertissements"
                    Case Else : l_strStatut = "terminé"
                End Select
                Update_Memo_Session(String.Format("Import du {0} {1} (durée {2})", p_dteImport.ToString(cst_FORMAT_DATE), l_strStatut, p_tsDuree.ToString("hh\:mm\:ss")))
            End SyncLock
        End Sub

        ''' <summary>
        ''' Enregistrement fait dans la session : sa date et le nombre d'enregistrements.
        ''' </summary>
        Friend Sub Set_Session_Date_Sauvegarde(ByVal p_dteSauvegarde As Date)
            SyncLock _oSynchro
                If _oBase Is Nothing OrElse _intIdSession = 0 Then Exit Sub
                _oBase.Executer(New claRequete("UPDATE SYS_SESSION SET DATE_DERNIERE_SAUVEGARDE = @DATE_SAUVEGARDE, NB_SAUVEGARDES = ISNULL(NB_SAUVEGARDES, 0) + 1 WHERE ID_SESSION = @ID_SESSION", _
                                               "@DATE_SAUVEGARDE", p_dteSauvegarde, "@ID_SESSION", _intIdSession))
            End SyncLock
        End Sub

        ''' <summary>
        ''' Date du dernier import fait dans une session de la base (Date.MinValue sans import).
        ''' </summary>
        Friend Function Date_Dernier_Import() As Date
            SyncLock _oSynchro
                If _oBase Is Nothing Then Return Date.MinValue
                Dim l_oDate As Object = _oBase.Valeur(New claRequete("SELECT MAX(DATE_DERNIER_IMPORT) FROM SYS_SESSION"))
                If l_oDate Is Nothing OrElse IsDBNull(l_oDate) Then Return Date.MinValue
                Return CDate(l_oDate)
            End SyncLock
        End Function

#End Region

#Region "Dates"

        ''' <summary>
        ''' Date et heure du serveur (du poste pour un planning qui n'est pas dans une base, ou si
        ''' le serveur ne répond pas).
        ''' </summary>
        Public ReadOnly Property Date_Serveur() As Date
            Get
                SyncLock _oSynchro
                    If _oBase Is Nothing Then Return Now
                    Dim l_oDate As Object = _oBase.Valeur(New claRequete("SELECT GETDATE()"))
                    If TypeOf l_oDate Is Date Then Return CDate(l_oDate)
                    Return Now
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Date du dernier enregistrement du planning, lue dans le registre de la base (celui du
        ''' planning en mémoire hors base) ; Date.MinValue s'il n'a jamais été enregistré.
        ''' </summary>
        Public ReadOnly Property Date_Sauvegarde() As Date
            Get
                Dim l_dte As Date
                If Date.TryParseExact(f_Texte_Date_Sauvegarde(True), cst_FORMAT_DATE, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dte) Then Return l_dte
                Return Date.MinValue
            End Get
        End Property

        ''' <summary>
        ''' Vrai si le planning a été enregistré dans la base depuis qu'il a été lu.
        ''' </summary>
        Public Function Test_Date_Modification() As Boolean
            If _oBase Is Nothing Then Return False
            Return f_Texte_Date_Sauvegarde(True) <> f_Texte_Date_Sauvegarde(False)
        End Function

        ' Date du dernier enregistrement rangée dans le registre de la base ou dans celui du
        ' planning en mémoire
        Private Function f_Texte_Date_Sauvegarde(ByVal p_blnBase As Boolean) As String
            If p_blnBase AndAlso _oBase IsNot Nothing Then
                SyncLock _oSynchro
                    Return _oBase.Lire_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.DateDerniereSauvegarde)
                End SyncLock
            End If
            Return CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.DateDerniereSauvegarde))
        End Function

#End Region

#Region "Notifications"

        ''' <summary>
        ''' Lit dans Notifications celles adressées à la session en cours et pas encore lues, qui
        ''' deviennent lues. Vrai s'il y en a.
        ''' </summary>
        Public Function Get_Liste_Notifications() As Boolean
            SyncLock _oSynchro
                _colNotifications.Clear()
                If _oBase Is Nothing OrElse _intIdSession = 0 Then Return False
                Dim l_oTable As DataTable = _oBase.Lire(New claRequete("SELECT ID_NOTIFICATION, ID_USER, TYPE_NOTIFICATION, DATE_NOTIFICATION FROM SYS_NOTIFICATION " & _
                                                                       "WHERE ID_SESSION_DESTINATAIRE = @ID_SESSION AND FLAG_LUE = 0 ORDER BY ID_NOTIFICATION", _
                                                                       "@ID_SESSION", _intIdSession), "ID_NOTIFICATION", "ID_USER", "TYPE_NOTIFICATION", "DATE_NOTIFICATION")
                If l_oTable Is Nothing Then Return f_Echec()
                If l_oTable.Rows.Count = 0 Then Return False
                For Each l_oLigne As DataRow In l_oTable.Rows
                    _colNotifications.Add(New claLigneNotification(CInt(l_oLigne("ID_USER")), CInt(l_oLigne("TYPE_NOTIFICATION")), CDate(l_oLigne("DATE_NOTIFICATION"))))
                Next
                _oBase.Executer(New claRequete("UPDATE SYS_NOTIFICATION SET FLAG_LUE = 1 WHERE ID_SESSION_DESTINATAIRE = @ID_SESSION AND ID_NOTIFICATION <= @ID_NOTIFICATION", _
                                               "@ID_SESSION", _intIdSession, "@ID_NOTIFICATION", CInt(l_oTable.Rows(l_oTable.Rows.Count - 1)("ID_NOTIFICATION"))))
                Return True
            End SyncLock
        End Function

#End Region

        Private Function f_Echec() As Boolean
            _strErrorMsg = _oBase.ErrorMsg
            Return False
        End Function

    End Class

End Namespace
