' Base class for scripts that build or update a database from XML model files. It keeps a
' connection, user credentials, warning counters and an instance record (_instance) that holds the
' working directory, the import file, the description, the versions and the script list. Most
' properties read that record or private fields directly. Failures are reported through LastError
' and a False or Nothing result rather than by exceptions, except when setting Fichier_Modele.
' Creation_Base and Lancer_Mise_A_Jour only fail here, so a derived class must override them to do
' real work.
Imports System.Xml
Imports System.Collections.Generic
Imports System.IO
Partial Public MustInherit Class claDataScript

#Region " Parametres "

	''' <summary>
	''' Set only after the file is found under _instance.strRepertoire, so it holds a name relative
	''' to that directory.
	''' </summary>
	Private _strFichierModele As String

#Region " Messages "
	Protected _strJournal As String
	Protected _strJournalWarning As String
#End Region

	Protected _oDataConnection As claDataConnection

    ''' <summary>
    ''' Overwritten by each failing call, so callers must read it right after a False or Nothing
    ''' result.
    ''' </summary>
    Protected _strLastError As String

    Private _strCodeProgramme As String
    Private _strVersionDependance As String
    Private _intNumeroVersionProgrammeMin As Integer

    ''' <summary>
    ''' Starts at zero in the constructor and is exposed read-only through NbWarnings.
    ''' </summary>
    Private _nbWarnings As Integer
    Private _listWarnings As List(Of String)

	Private _strUserName As String = String.Empty
	Private _strUserPwd As String = String.Empty

	''' <summary>
	''' Created with the object, so the properties that read it never meet a missing record.
	''' </summary>
	Private _instance As New stInstance

#End Region

#Region " Events "

    Public Event RazProgression()
    ''' <summary>
    ''' Arguments are passed ByRef, so a handler can change the argument the caller sees afterwards.
    ''' </summary>
    Public Event Progression(ByRef e As DataScriptEventArg)
    Public Event SetMaxValue(ByRef e As DataScriptEventArg)
    Public Event SetDescription(ByRef e As DataScriptEventArg)

#End Region

#Region " Constructeur "

    Public Sub New()
        MyBase.New()
        ' Defaults to the running application's folder; Fichier_Modele resolves its file names
        ' against it.
        _instance.strRepertoire = My.Application.Info.DirectoryPath
		_nbWarnings = 0
    End Sub

#End Region

#Region " Propriétés "

    Public Property LastError() As String
        Get
            Return _strLastError
        End Get
        Set(ByVal value As String)
            _strLastError = value
        End Set
    End Property

    Public Property Fichier_Modele() As String
        Get
            Return _strFichierModele
        End Get
		Set(ByVal value As String)
			' With no directory set, the new value is dropped silently and the old one is kept.
			If _instance.strRepertoire = String.Empty Then
				Exit Property
			End If
			' A missing file raises an exception before assignment, so the previous model name
			' stays in place.
			If Not File.Exists(_instance.strRepertoire & "" & value) Then
				Throw New Exception("" & _instance.strRepertoire & "" & value & "")
			End If
			_strFichierModele = value
		End Set
    End Property

    Public Property Fichier_Import() As String
        Get
            Return _instance.strFichierImport
        End Get
        Set(ByVal value As String)
			_instance.strFichierImport = value
        End Set
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return _instance.strDescription
        End Get
    End Property

    Public ReadOnly Property Numero_Version_Programme() As String
        Get
            Return _instance.strVersionProgramme
        End Get
    End Property

    Public ReadOnly Property Numero_Version_Fichier() As String
        Get
            Return _instance.strVersionSQL
        End Get
    End Property

    Public ReadOnly Property Version_Fichier_Dependance() As String
        Get
            Return _strVersionDependance
        End Get
    End Property

    Public ReadOnly Property Code_Programme() As String
        Get
            Return _strCodeProgramme
        End Get
    End Property

    Public ReadOnly Property EstMultiPasse() As Boolean
        Get
            Return _instance.blnIsMultiPasse
        End Get
    End Property

    Public Property DataConnection() As claDataConnection
        Get
            Return _oDataConnection
        End Get
        Set(ByVal Value As claDataConnection)
            _oDataConnection = Value
        End Set
    End Property

    Public ReadOnly Property NbWarnings() As Integer
        Get
            Return _nbWarnings
        End Get
    End Property

    Public ReadOnly Property JournalWarning() As String
        Get
            Return _strJournalWarning
        End Get
    End Property

    Public ReadOnly Property MAJVersion() As Boolean
        Get
            Return _instance.blnIsMAJVersion
        End Get
    End Property

	Public ReadOnly Property ListScript() As List(Of stInformationScript)
		Get
			' Returns the record's own list, so changes made by callers change this instance's
			' script list.
			Return _instance.listScript
		End Get
	End Property

#End Region

#Region " Methodes "

    Public Sub setNomUtilisateur(ByVal p_strNom As String, ByVal p_strPwd As String)
        ' Stored as given, with no check on either value.
        _strUserName = p_strNom
        _strUserPwd = p_strPwd
    End Sub

    ' Renvoie le nom de la prochaine base de données à créer
    Public Function Get_Nom_Prochaine_Base() As String
		Return fct_Nom_Base_Suivante()
    End Function

    ' Création de la structure de la base de données
    Public Function Creation_Structure(Optional ByVal p_ExecuteCommandes As Boolean = True) As Boolean
		' By default the commands are executed; pass False to call Creation without executing
		' them.
		Return Creation(p_ExecuteCommandes)
    End Function

    ' Création d'une base de données
    Public Overridable Function Creation_Base(ByVal p_strNomBase As String) As Boolean
        ' Default behaviour that always fails; derived classes supply the real creation.
        _strLastError = "Methode non definie."
        Return False
    End Function


    ' Renvoie les informations d'un fichier XML
    Public Function Informations_Fichier(ByVal p_strFichier As String) As stInformationScript
		Dim xdoc As New XmlDocument

		Dim itemInfo As New stInformationScript
		' Chemin du fichier
		itemInfo.strChemin = p_strFichier

		' This message stays in LastError when LoadScriptInformation returns False, unless that
		' call sets its own.
		_strLastError = "Erreur de chargement d'un modèle de base de données."

		If Not File.Exists(p_strFichier) Then
			' A missing file gives Nothing without trying to load it, replacing the generic
			' message.
			_strLastError = ""
			Return Nothing
		End If

		' Stops Load from fetching external DTDs or entities that the file refers to.
		xdoc.XmlResolver = Nothing
		' Malformed XML or a read error throws out of this method, with LastError still holding
		' the generic message.
		xdoc.Load(p_strFichier)
		' Index 1 is the second top-level node, so the file needs at least two. With only one,
		' the file is refused like a wrong root.
		If xdoc.ChildNodes.Count < 2 OrElse xdoc.ChildNodes(1).Name <> "" Then
			_strLastError = ""
			Return Nothing
		End If

		' LoadScriptInformation fills itemInfo from the document; only a True result returns it.
		If Not LoadScriptInformation(xdoc, itemInfo) Then
			Return Nothing
		End If

		xdoc = Nothing

		Return itemInfo
    End Function

    Public Overridable Function Lancer_Mise_A_Jour(ByVal p_NomBase As String, ByVal p_Fichier As String) As Boolean
        ' Unlike Creation_Base, this default fails without setting LastError.
        Return False
    End Function

#End Region

End Class
