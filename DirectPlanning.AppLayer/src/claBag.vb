Imports CalreVo.Kernel

Namespace DirectPlanning

    ''' <summary>
    ''' Sac des services communs du programme : localisation, journal, progression, licence,
    ''' réglages de l'utilisateur et textes récurrents, plus l'identifiant de connexion à
    ''' transmettre au planning ouvert.
    ''' </summary>
    Public Class claBag
        Implements IDisposable

#Region "Variables"

        Private _oUserGlobalSettings As claUserGlobalSettings
        Private _oLocal As ClaLocalisation
        Private _oJournal As claJournal
        Private _oProgression As claProgression
        Private _oLicence As claLicence
        Private _oGlobalInfo As claGlobalInfo
        Private _strLoginUser As String = String.Empty
        Private _strPasswordUser As String = String.Empty
        Private _blnDispose As Boolean = False

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Sac de l'utilisateur courant : ses réglages sont lus dans son dossier de données
        ''' d'application et donnent la langue de l'interface.
        ''' </summary>
        Public Sub New()
            Me.New(claUserGlobalSettings.Fichier_Defaut)
        End Sub

        ''' <summary>
        ''' Sac dont les réglages de l'utilisateur sont lus et enregistrés dans p_strFichierReglages.
        ''' </summary>
        Public Sub New(ByVal p_strFichierReglages As String)
            _oUserGlobalSettings = New claUserGlobalSettings(p_strFichierReglages)
            _oLocal = New ClaLocalisation(CStr(_oUserGlobalSettings.Get_Valeur(eUserGlobalSettings.LangueID)))
            _oJournal = New claJournal("DirectPlanning 2.log", True)
            _oProgression = New claProgression()
            _oLicence = New claLicence(Me)
            _oGlobalInfo = New claGlobalInfo()
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Local() As ClaLocalisation
            Get
                Return _oLocal
            End Get
        End Property

        Public ReadOnly Property Journal() As claJournal
            Get
                Return _oJournal
            End Get
        End Property

        Public ReadOnly Property Progression() As claProgression
            Get
                Return _oProgression
            End Get
        End Property

        Public ReadOnly Property Licence() As claLicence
            Get
                Return _oLicence
            End Get
        End Property

        Public ReadOnly Property UserGlobalSettings() As claUserGlobalSettings
            Get
                Return _oUserGlobalSettings
            End Get
        End Property

        Public ReadOnly Property GlobalInfo() As claGlobalInfo
            Get
                Return _oGlobalInfo
            End Get
        End Property

        ''' <summary>
        ''' Identifiant de connexion du prochain planning ouvert.
        ''' </summary>
        Public Property LoginUser() As String
            Get
                Return _strLoginUser
            End Get
            Set(ByVal value As String)
                _strLoginUser = If(value, String.Empty)
            End Set
        End Property

        Public Property PasswordUser() As String
            Get
                Return _strPasswordUser
            End Get
            Set(ByVal value As String)
                _strPasswordUser = If(value, String.Empty)
            End Set
        End Property

#End Region

#Region "Dispose"

        ''' <summary>
        ''' Ferme la progression, rend la licence et enregistre les réglages de l'utilisateur.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _blnDispose Then Exit Sub
            _blnDispose = True
            _oProgression.Stop()
            _oLicence.Decharger()
            _oUserGlobalSettings.Save()
        End Sub

#End Region

    End Class

End Namespace
