Namespace DirectPlanning

    ''' <summary>
    ''' Informations globales de l'application : les membres partagés valent pour tout le
    ''' programme, les textes récurrents sont ceux du sac (claBag.GlobalInfo).
    ''' </summary>
    Public Class claGlobalInfo

#Region "Variables"

        ' Version de la structure des bases que ce programme sait administrer
        Private Const cst_VERSION_BASE As String = "2.1.2"

        Private Shared _blnModeTrace As Boolean = False
        Private Shared _strVersion_Produit As String = String.Empty

        Private _strText_S_Semaine As String = "S"
        Private _strText_ReadOnly As String = "Lecture seule"

#End Region

#Region "Propriétés partagées"

        ''' <summary>
        ''' Trace des étapes dans le journal du sac.
        ''' </summary>
        Public Shared Property ModeTrace() As Boolean
            Get
                Return _blnModeTrace
            End Get
            Set(ByVal value As Boolean)
                _blnModeTrace = value
            End Set
        End Property

        ''' <summary>
        ''' Version affichée du produit (majeur.mineur.révision.build).
        ''' </summary>
        Public Shared Property Version_Produit() As String
            Get
                Return _strVersion_Produit
            End Get
            Set(ByVal value As String)
                _strVersion_Produit = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Version de base attendue (celle écrite dans le registre d'un planning enregistré).
        ''' </summary>
        Public Shared ReadOnly Property VersionBase() As String
            Get
                Return cst_VERSION_BASE
            End Get
        End Property

#End Region

#Region "Textes récurrents"

        ''' <summary>
        ''' Préfixe du numéro de semaine ("S12").
        ''' </summary>
        Public Property Text_S_Semaine() As String
            Get
                Return _strText_S_Semaine
            End Get
            Set(ByVal value As String)
                _strText_S_Semaine = If(value, String.Empty)
            End Set
        End Property

        Public Property Text_ReadOnly() As String
            Get
                Return _strText_ReadOnly
            End Get
            Set(ByVal value As String)
                _strText_ReadOnly = If(value, String.Empty)
            End Set
        End Property

#End Region

    End Class

End Namespace
