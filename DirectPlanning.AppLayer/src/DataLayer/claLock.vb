Namespace DirectPlanning.DataLayer

    ''' <summary>
    ''' Verrou d'une base de planning (ligne SYS_LOCK) : libre, en maintenance, ou d'utilisation
    ''' (le planning est en modification par un utilisateur, sur un poste, dans une session). Le
    ''' jeton est celui du planning ouvert qui l'a posé.
    ''' </summary>
    Public Class claLock

#Region "Variables"

        ' Colonnes lues de SYS_LOCK, dans cet ordre
        Public Shared ReadOnly cst_COLONNES As String() = {"TYPE_LOCK", "ID_USER", "MACHINE_NAME", "JETON", "ID_SESSION", "DATE_LOCK"}

        Private _eType_Lock As eTypeLock = eTypeLock.Libre
        Private _intId_User As Integer
        Private _strMachine_Name As String = String.Empty
        Private _strJeton As String = String.Empty
        Private _intId_Session As Integer
        Private _dteDate_Lock As Date

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Verrou libre (base sans ligne SYS_LOCK).
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Verrou lu : une ligne aux colonnes cst_COLONNES.
        ''' </summary>
        Public Sub New(ByVal p_oLigne As DataRow)
            If Not IsDBNull(p_oLigne("TYPE_LOCK")) Then _eType_Lock = CType(CInt(p_oLigne("TYPE_LOCK")), eTypeLock)
            If Not IsDBNull(p_oLigne("ID_USER")) Then _intId_User = CInt(p_oLigne("ID_USER"))
            If Not IsDBNull(p_oLigne("MACHINE_NAME")) Then _strMachine_Name = CStr(p_oLigne("MACHINE_NAME"))
            If Not IsDBNull(p_oLigne("JETON")) Then _strJeton = CStr(p_oLigne("JETON"))
            If Not IsDBNull(p_oLigne("ID_SESSION")) Then _intId_Session = CInt(p_oLigne("ID_SESSION"))
            If Not IsDBNull(p_oLigne("DATE_LOCK")) Then _dteDate_Lock = CDate(p_oLigne("DATE_LOCK"))
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Type_Lock() As eTypeLock
            Get
                Return _eType_Lock
            End Get
        End Property

        ''' <summary>
        ''' Utilisateur qui a posé le verrou (0 pour un verrou libre).
        ''' </summary>
        Public ReadOnly Property Id_User() As Integer
            Get
                Return _intId_User
            End Get
        End Property

        Public ReadOnly Property Machine_Name() As String
            Get
                Return _strMachine_Name
            End Get
        End Property

        Public ReadOnly Property Jeton() As String
            Get
                Return _strJeton
            End Get
        End Property

        ''' <summary>
        ''' Session du détenteur du verrou (0 si aucune n'est ouverte).
        ''' </summary>
        Public ReadOnly Property Id_Session() As Integer
            Get
                Return _intId_Session
            End Get
        End Property

        Public ReadOnly Property Date_Lock() As Date
            Get
                Return _dteDate_Lock
            End Get
        End Property

#End Region

#Region "Règles"

        ''' <summary>
        ''' Vrai si c'est le verrou d'utilisation posé avec ce jeton.
        ''' </summary>
        Public Function Est_Obtenu(ByVal p_strJeton As String) As Boolean
            Return _eType_Lock = eTypeLock.Utilisation AndAlso p_strJeton.Length > 0 AndAlso _strJeton = p_strJeton
        End Function

        ''' <summary>
        ''' Vrai si le planning peut être pris en modification avec ce jeton : verrou libre, ou déjà
        ''' le sien. Une base en maintenance ou modifiée ailleurs ne l'est pas.
        ''' </summary>
        Public Function Disponible(ByVal p_strJeton As String) As Boolean
            Return _eType_Lock = eTypeLock.Libre OrElse Est_Obtenu(p_strJeton)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Notification adressée à la session d'un planning ouvert (ligne SYS_NOTIFICATION) : un
    ''' utilisateur a demandé à modifier le planning (1), ou le planning que l'on attendait est
    ''' redevenu libre (2).
    ''' </summary>
    Public Class claLigneNotification

#Region "Variables"

        Public Const TypeNotification_Access As Integer = 1
        Public Const TypeNotification_Deconnexion As Integer = 2

        Private _intId_User As Integer
        Private _intType_Notification As Integer
        Private _dteDate_Notification As Date

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_intId_User As Integer, ByVal p_intType_Notification As Integer, ByVal p_dteDate_Notification As Date)
            _intId_User = p_intId_User
            _intType_Notification = p_intType_Notification
            _dteDate_Notification = p_dteDate_Notification
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Utilisateur à l'origine de la notification.
        ''' </summary>
        Public ReadOnly Property Id_User() As Integer
            Get
                Return _intId_User
            End Get
        End Property

        Public ReadOnly Property Type_Notification() As Integer
            Get
                Return _intType_Notification
            End Get
        End Property

        Public ReadOnly Property Date_Notification() As Date
            Get
                Return _dteDate_Notification
            End Get
        End Property

#End Region

    End Class

End Namespace
