Imports System.Security.Cryptography
Imports System.Text
Imports DirectPlanning.DataLayer

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Base master d'un serveur DirectPlanning et mot de passe de son administrateur (celui qui
    ''' administre les bases et autorise l'écrasement d'un planning) ; le mot de passe y est rangé
    ''' en empreinte, dans la table DIRECTPLANNING_ADMIN créée au premier enregistrement.
    ''' </summary>
    Public Class claAppBaseMaster

#Region "Variables"

        ' Serveur des plannings partagés sur ce poste
        Private Const cst_HOTE_DEFAUT As String = "Localhost\SQLEXPRESS_VSW"
        Private Const cst_ID_ADMIN As Integer = 1
        Private Const cst_ECHEC_CONNEXION As String = "La connexion au serveur a échoué."

        Private _strHostName As String = cst_HOTE_DEFAUT
        Private _oMaster As claDataBasePlanning
        ' Empreinte du mot de passe rangé (vide s'il n'y en a pas)
        Private _strEmpreinte As String = String.Empty
        Private _strErrorMsg As String = String.Empty

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Base master du serveur des plannings partagés de ce poste (HostName la change).
        ''' </summary>
        Public Sub New(ByVal p_oBag As claBag)
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Serveur\instance administré.
        ''' </summary>
        Public Property HostName() As String
            Get
                Return _strHostName
            End Get
            Set(ByVal value As String)
                _strHostName = If(value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property ErrorMsg() As String
            Get
                Return _strErrorMsg
            End Get
        End Property

        ''' <summary>
        ''' Vrai si le serveur a un mot de passe administrateur (après Lire_Admin_Password).
        ''' </summary>
        Public ReadOnly Property Existe_Admin_Password() As Boolean
            Get
                Return _strEmpreinte.Length > 0
            End Get
        End Property

#End Region

#Region "Connexion"

        ''' <summary>
        ''' Se connecte à la base master du serveur HostName.
        ''' </summary>
        Public Function Connexion() As Boolean
            Dim l_oInfo As New claFileInfo
            l_oInfo.HostName = _strHostName
            l_oInfo.FilePath = "Master"
            _oMaster = New claDataBasePlanning(l_oInfo)
            If _oMaster.Open() Then Return True
            _strErrorMsg = cst_ECHEC_CONNEXION & Environment.NewLine & _oMaster.ErrorMsg
            _oMaster = Nothing
            Return False
        End Function

        ''' <summary>
        ''' Referme la connexion à master.
        ''' </summary>
        Public Sub Terminer()
            If _oMaster IsNot Nothing Then _oMaster.Close()
            _oMaster = Nothing
        End Sub

#End Region

#Region "Mot de passe administrateur"

        ''' <summary>
        ''' Lit le mot de passe rangé dans master (aucun si la table n'existe pas encore).
        ''' </summary>
        Public Function Lire_Admin_Password() As Boolean
            _strEmpreinte = String.Empty
            If Not f_Connecte() Then Return False
            Dim l_oTable As DataTable = _oMaster.Lire(New claRequete("IF OBJECT_ID(N'dbo.DIRECTPLANNING_ADMIN', N'U') IS NOT NULL " & _
                                                                     "SELECT ADMIN_PASSWORD FROM dbo.DIRECTPLANNING_ADMIN WHERE ID_ADMIN = @ID_ADMIN", _
                                                                     "@ID_ADMIN", cst_ID_ADMIN), "ADMIN_PASSWORD")
            If l_oTable Is Nothing Then
                _strErrorMsg = _oMaster.ErrorMsg
                Return False
            End If
            If l_oTable.Rows.Count > 0 AndAlso Not IsDBNull(l_oTable.Rows(0)(0)) Then _strEmpreinte = CStr(l_oTable.Rows(0)(0))
            Return True
        End Function

        ''' <summary>
        ''' Vrai si p_strPassword est le mot de passe rangé.
        ''' </summary>
        Public Function Controler_Admin_Password(ByVal p_strPassword As String) As Boolean
            If Existe_Admin_Password AndAlso Empreinte(p_strPassword) = _strEmpreinte Then Return True
            _strErrorMsg = "Le mot de passe administrateur est incorrect."
            Return False
        End Function

        ''' <summary>
        ''' Range p_strPassword comme mot de passe administrateur du serveur.
        ''' </summary>
        Public Function Sauver_Admin_Password(ByVal p_strPassword As String) As Boolean
            If Not f_Connecte() Then Return False
            Dim l_strEmpreinte As String = Empreinte(p_strPassword)
            If Not _oMaster.Executer(New claRequete("IF OBJECT_ID(N'dbo.DIRECTPLANNING_ADMIN', N'U') IS NULL " & _
                                                    "CREATE TABLE dbo.DIRECTPLANNING_ADMIN (ID_ADMIN INT NOT NULL PRIMARY KEY, ADMIN_PASSWORD NVARCHAR(128) NOT NULL, DATE_MODIFICATION DATETIME NOT NULL); " & _
                                                    "UPDATE dbo.DIRECTPLANNING_ADMIN SET ADMIN_PASSWORD = @ADMIN_PASSWORD, DATE_MODIFICATION = GETDATE() WHERE ID_ADMIN = @ID_ADMIN; " & _
                                                    "IF @@ROWCOUNT = 0 INSERT INTO dbo.DIRECTPLANNING_ADMIN (ID_ADMIN, ADMIN_PASSWORD, DATE_MODIFICATION) VALUES (@ID_ADMIN, @ADMIN_PASSWORD, GETDATE())", _
                                                    "@ADMIN_PASSWORD", l_strEmpreinte, "@ID_ADMIN", cst_ID_ADMIN)) Then
                _strErrorMsg = _oMaster.ErrorMsg
                Return False
            End If
            _strEmpreinte = l_strEmpreinte
            Return True
        End Function

        ''' <summary>
        ''' Empreinte (SHA-256, en hexadécimal) d'un mot de passe.
        ''' </summary>
        Public Shared Function Empreinte(ByVal p_strPassword As String) As String
            Using l_oSha As SHA256 = SHA256.Create()
                Return String.Concat(l_oSha.ComputeHash(Encoding.UTF8.GetBytes(If(p_strPassword, String.Empty))).Select(Function(b) b.ToString("x2")))
            End Using
        End Function

        Private Function f_Connecte() As Boolean
            If _oMaster IsNot Nothing Then Return True
            _strErrorMsg = cst_ECHEC_CONNEXION
            Return False
        End Function

#End Region

    End Class

End Namespace
