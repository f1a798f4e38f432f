Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Zone d'une donnée des tâches pour le regroupement, la projection, le tri, les lignes ou la
    ''' recherche : préfixe (COD, LIB, ORDRE, PARAM...), type (RESSOURCE, ENTITE...), numéro de la
    ''' donnée et, pour une donnée paramétrable, numéro du paramètre. Sa clé (Key) est celle que
    ''' rangent les modes d'affichage et que lit claAppDonnee.
    ''' </summary>
    Public Class claZoneDonnee

#Region "Variables"

        ' Noms des membres pour les listes liées (DisplayMember / ValueMember)
        Public Const DisplayMember As String = "Label"
        Public Const ValueMember As String = "Key"

        Private _strPrefixe As String
        Private _strTypeDonnee As String
        Private _intNumDonnee As Integer
        Private _intNumParam As Integer
        Private _strLabel As String = String.Empty

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Zone lue dans une clé ("COD_RESSOURCE_1", "LIB_ENTITE_2", "PARAM_TACHE_0_3"...).
        ''' </summary>
        Public Sub New(ByVal p_strCle As String)
            claStrDonnee.Decouper(If(p_strCle, String.Empty).Trim, _strPrefixe, _strTypeDonnee, _intNumDonnee, _intNumParam)
        End Sub

        ''' <summary>
        ''' Zone d'un élément d'une liste de choix.
        ''' </summary>
        Public Sub New(ByVal p_oDonnee As claStrDonnee)
            _strPrefixe = p_oDonnee.Prefix
            _strTypeDonnee = p_oDonnee.Element
            _intNumDonnee = p_oDonnee.NumDonnee
            _intNumParam = p_oDonnee.NumParam
            _strLabel = p_oDonnee.Label
        End Sub

        ''' <summary>
        ''' Zone donnée par ses parties ; p_intNumParam est le numéro du paramètre d'une donnée
        ''' paramétrable (0 sinon).
        ''' </summary>
        Public Sub New(ByVal p_strPrefixe As String, ByVal p_strTypeDonnee As String, _
                       Optional ByVal p_intNumDonnee As Integer = 1, _
                       Optional ByVal p_intNumParam As Integer = 0, _
                       Optional ByVal p_strLabel As String = "")
            _strPrefixe = If(p_strPrefixe, String.Empty).ToUpperInvariant
            _strTypeDonnee = If(p_strTypeDonnee, String.Empty).ToUpperInvariant
            _intNumDonnee = p_intNumDonnee
            _intNumParam = p_intNumParam
            _strLabel = If(p_strLabel, String.Empty)
        End Sub

        ''' <summary>
        ''' Clé d'une zone : PREFIXE_TYPE[_NUMERO] (numéro positif), PARAM_TYPE_NUMERO_PARAMETRE
        ''' pour une donnée paramétrable, TYPE[_NUMERO] sans préfixe.
        ''' </summary>
        Public Shared Function BuildUniqueKey(ByVal p_strPrefixe As String, ByVal p_strTypeDonnee As String, _
                                              ByVal p_intNumDonnee As Integer, ByVal p_intNumParam As Integer) As String
            Dim l_strCle As String = If(p_strPrefixe.Length > 0, p_strPrefixe & "_", String.Empty) & p_strTypeDonnee
            If p_strPrefixe = "PARAM" Then Return l_strCle & "_" & p_intNumDonnee.ToString & "_" & p_intNumParam.ToString
            Return claStrDonnee.BuildKey(l_strCle, p_intNumDonnee)
        End Function

#End Region

#Region "Propriétés"

        Public ReadOnly Property Prefixe() As String
            Get
                Return _strPrefixe
            End Get
        End Property

        ''' <summary>
        ''' Type de la donnée, sans préfixe : RESSOURCE, GROUPE_RESSOURCE, ENTITE...
        ''' </summary>
        Public ReadOnly Property TypeDonnee() As String
            Get
                Return _strTypeDonnee
            End Get
        End Property

        Public ReadOnly Property NumDonnee() As Integer
            Get
                Return _intNumDonnee
            End Get
        End Property

        Friend ReadOnly Property NumParam() As Integer
            Get
                Return _intNumParam
            End Get
        End Property

        Public ReadOnly Property Label() As String
            Get
                Return _strLabel
            End Get
        End Property

        Public ReadOnly Property Key() As String
            Get
                Return BuildUniqueKey(_strPrefixe, _strTypeDonnee, _intNumDonnee, _intNumParam)
            End Get
        End Property

        ''' <summary>
        ''' La clé telle que la rangent les colonnes ZONE_* des modes d'affichage.
        ''' </summary>
        Public ReadOnly Property ColonneDonnee() As String
            Get
                Return Key
            End Get
        End Property

        ''' <summary>
        ''' La donnée désignée, sans préfixe : TYPE, ou TYPE_NUMERO pour les données numérotées
        ''' (ENTITE_3, ELEMENT_TECHNIQUE_2).
        ''' </summary>
        Public ReadOnly Property CleDonnee() As String
            Get
                Select Case _strTypeDonnee
                    Case "ENTITE", "ELEMENT_TECHNIQUE"
                        Return _strTypeDonnee & "_" & _intNumDonnee.ToString
                    Case Else
                        Return _strTypeDonnee
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Colonne de la tâche qui porte le code de la donnée, pour un filtre : COD_RESSOURCE,
        ''' COD_GROUPE_RESSOURCE, COD_ACTIVITE, COD_ENTITE_n, COD_ELEMENT_TECHNIQUE_n...
        ''' </summary>
        Public ReadOnly Property ColonneFiltre() As String
            Get
                If _strTypeDonnee = "OPERATION" OrElse _strTypeDonnee = "ACTIVITE_TACHE" Then Return "COD_ACTIVITE"
                Return "COD_" & CleDonnee
            End Get
        End Property

#End Region

    End Class

End Namespace
