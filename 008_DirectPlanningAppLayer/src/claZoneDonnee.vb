Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Zone d'une donnée des tâches pour le regroupement, la projection, le tri ou la recherche :
    ''' préfixe (COD, LIB, ORDRE), type (RESSOURCE, ENTITE...) et numéro de la donnée.
    ''' ColonneDonnee est la clé complète rangée dans les modes d'affichage ("COD_RESSOURCE_1"),
    ''' Key la donnée sans préfixe ("RESSOURCE_1").
    ''' </summary>
    Public Class claZoneDonnee

#Region "Variables"

        ' Noms des membres pour les listes liées (DisplayMember / ValueMember)
        Public Const DisplayMember As String = "Label"
        Public Const ValueMember As String = "ColonneDonnee"

        Private _strPrefixe As String
        Private _strTypeDonnee As String
        Private _intNumDonnee As Integer
        Private _oValeur As Object
        Private _strLabel As String

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Zone lue dans une clé ("COD_RESSOURCE_1", "ENTITE_2"...) ; sans préfixe, la zone lit le
        ''' code.
        ''' </summary>
        Public Sub New(ByVal p_strCle As String)
            Dim l_strPrefixe As String = String.Empty
            claStrDonnee.Decouper(If(p_strCle, String.Empty).Trim, l_strPrefixe, _strTypeDonnee, _intNumDonnee)
            _strPrefixe = If(l_strPrefixe.Length > 0, l_strPrefixe, "COD")
            _strLabel = String.Empty
        End Sub

        ''' <summary>
        ''' Zone d'un élément d'une liste de choix (le préfixe de l'élément, COD à défaut).
        ''' </summary>
        Public Sub New(ByVal p_oDonnee As claStrDonnee)
            _strPrefixe = If(p_oDonnee.Prefix.Length > 0, p_oDonnee.Prefix, "COD")
            _strTypeDonnee = p_oDonnee.Element
            _intNumDonnee = p_oDonnee.NumDonnee
            _strLabel = p_oDonnee.Label
        End Sub

        ''' <summary>
        ''' Zone donnée par ses parties ; p_oValeur est la valeur (code) de la donnée quand elle
        ''' est connue.
        ''' </summary>
        Public Sub New(ByVal p_strPrefixe As String, ByVal p_strTypeDonnee As String, _
                       Optional ByVal p_intNumDonnee As Integer = 1, _
                       Optional ByVal p_oValeur As Object = Nothing, _
                       Optional ByVal p_strLabel As String = "")
            _strPrefixe = If(p_strPrefixe, String.Empty).ToUpperInvariant
            _strTypeDonnee = If(p_strTypeDonnee, String.Empty).ToUpperInvariant
            _intNumDonnee = p_intNumDonnee
            _oValeur = p_oValeur
            _strLabel = If(p_strLabel, String.Empty)
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Prefixe() As String
            Get
                Return _strPrefixe
            End Get
        End Property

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

        Public ReadOnly Property Label() As String
            Get
                Return _strLabel
            End Get
        End Property

        ''' <summary>
        ''' Valeur (code) de la donnée pour cette zone, quand elle est connue.
        ''' </summary>
        Public Property Valeur() As Object
            Get
                Return _oValeur
            End Get
            Set(ByVal value As Object)
                _oValeur = value
            End Set
        End Property

        ''' <summary>
        ''' La donnée sans préfixe : TYPE[_NUMERO].
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Return _strTypeDonnee & If(_intNumDonnee > 0, "_" & _intNumDonnee.ToString, String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' La clé complète : PREFIXE_TYPE[_NUMERO].
        ''' </summary>
        Public ReadOnly Property ColonneDonnee() As String
            Get
                Return If(_strPrefixe.Length > 0, _strPrefixe & "_", String.Empty) & Key
            End Get
        End Property

        ''' <summary>
        ''' Colonne de la tâche qui porte la donnée, pour un filtre : COD_RESSOURCE,
        ''' COD_GROUPE_RESSOURCE, COD_ACTIVITE, COD_ENTITE_n, COD_ELEMENT_TECHNIQUE_n...
        ''' </summary>
        Public ReadOnly Property ColonneFiltre() As String
            Get
                Select Case _strTypeDonnee
                    Case "ENTITE", "ELEMENT_TECHNIQUE"
                        Return "COD_" & _strTypeDonnee & "_" & _intNumDonnee.ToString
                    Case "OPERATION"
                        Return "COD_ACTIVITE"
                    Case Else
                        Return "COD_" & _strTypeDonnee
                End Select
            End Get
        End Property

#End Region

    End Class

End Namespace
