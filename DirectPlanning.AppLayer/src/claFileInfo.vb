Namespace DirectPlanning

    ''' <summary>
    ''' Identité d'un planning : un fichier (.dpl2, .mdpl2, .dpl) ou une base sur un serveur.
    ''' Pour une base, FilePath porte le nom de la base.
    ''' </summary>
    Public Class claFileInfo

#Region "Variables"

        Private _blnEst_Fichier As Boolean = False
        Private _strFilePath As String = String.Empty
        Private _strHostName As String = String.Empty
        Private _strDataBaseName As String = String.Empty
        Private _blnIsConverted As Boolean = False
        Private _strNom_Courant As String = String.Empty
        Private _strLogin As String = String.Empty
        Private _strPassword As String = String.Empty

#End Region

#Region "Propriétés"

        Public Property Est_Fichier() As Boolean
            Get
                Return _blnEst_Fichier
            End Get
            Set(ByVal value As Boolean)
                _blnEst_Fichier = value
            End Set
        End Property

        ''' <summary>
        ''' Chemin complet du fichier, ou nom de la base.
        ''' </summary>
        Public Property FilePath() As String
            Get
                Return _strFilePath
            End Get
            Set(ByVal value As String)
                _strFilePath = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Serveur\Instance d'une base.
        ''' </summary>
        Public Property HostName() As String
            Get
                Return _strHostName
            End Get
            Set(ByVal value As String)
                _strHostName = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Nom de la base ; à défaut, celui porté par FilePath pour une base.
        ''' </summary>
        Public Property DataBaseName() As String
            Get
                If _strDataBaseName.Length = 0 AndAlso Not _blnEst_Fichier Then Return _strFilePath
                Return _strDataBaseName
            End Get
            Set(ByVal value As String)
                _strDataBaseName = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Vrai pour un fichier DirectPlanning 1.2 (.dpl) converti à l'ouverture.
        ''' </summary>
        Public Property IsConverted() As Boolean
            Get
                Return _blnIsConverted
            End Get
            Set(ByVal value As Boolean)
                _blnIsConverted = value
            End Set
        End Property

        ''' <summary>
        ''' Nom affiché du planning ; à défaut, le nom du fichier sans extension ou celui de la base.
        ''' </summary>
        Public Property Nom_Courant() As String
            Get
                If _strNom_Courant.Length = 0 Then
                    If _blnEst_Fichier Then Return IO.Path.GetFileNameWithoutExtension(_strFilePath)
                    Return _strFilePath
                End If
                Return _strNom_Courant
            End Get
            Set(ByVal value As String)
                _strNom_Courant = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Nom du fichier avec son extension, ou nom de la base.
        ''' </summary>
        Public ReadOnly Property FileName() As String
            Get
                If _blnEst_Fichier Then Return IO.Path.GetFileName(_strFilePath)
                Return DataBaseName
            End Get
        End Property

        Public Property Login() As String
            Get
                Return _strLogin
            End Get
            Set(ByVal value As String)
                _strLogin = If(value, String.Empty)
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _strPassword
            End Get
            Set(ByVal value As String)
                _strPassword = If(value, String.Empty)
            End Set
        End Property

#End Region

    End Class

End Namespace
