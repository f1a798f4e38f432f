Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Clé d'une donnée d'une tâche, de la forme [PREFIXE_]ELEMENT[_NUMERO] : "COD_RESSOURCE_1",
    ''' "LIB_ENTITE_3", "ORDRE_GROUPE_RESSOURCE_1", "UNITE_OEUVRE"... Le préfixe dit quelle zone
    ''' de l'élément est lue (code, libellé, numéro d'ordre), le numéro laquelle des entités ou
    ''' des données techniques.
    ''' </summary>
    Public Class claStrDonnee

#Region "Variables"

        ' Préfixes reconnus, le plus long d'abord
        Friend Shared ReadOnly Prefixes() As String = {"ORDRE", "COD", "LIB"}

        ' Noms des membres pour les listes liées (DisplayMember / ValueMember)
        Public Const DisplayMember As String = "Label"
        Public Const ValueMember As String = "Key"

        Private _strKey As String
        Private _strLabel As String
        Private _strPrefix As String = String.Empty
        Private _strElement As String = String.Empty
        Private _intNumDonnee As Integer

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Clé lue dans un texte.
        ''' </summary>
        Public Sub New(ByVal p_strKey As String)
            _strKey = If(p_strKey, String.Empty).Trim
            _strLabel = _strKey
            Decouper(_strKey, _strPrefix, _strElement, _intNumDonnee)
        End Sub

        ''' <summary>
        ''' Elément (sans préfixe) d'une liste de choix : sa clé est ELEMENT[_NUMERO] (le numéro
        ''' n'y figure que s'il est positif).
        ''' </summary>
        Public Sub New(ByVal p_strElement As String, ByVal p_intNumDonnee As Integer, ByVal p_strLabel As String)
            _strElement = If(p_strElement, String.Empty)
            _intNumDonnee = p_intNumDonnee
            _strLabel = If(p_strLabel, String.Empty)
            _strKey = _strElement & If(p_intNumDonnee > 0, "_" & p_intNumDonnee.ToString, String.Empty)
        End Sub

#End Region

#Region "Propriétés"

        Public ReadOnly Property Key() As String
            Get
                Return _strKey
            End Get
        End Property

        Public ReadOnly Property Label() As String
            Get
                Return _strLabel
            End Get
        End Property

        ''' <summary>
        ''' COD, LIB, ORDRE ou vide.
        ''' </summary>
        Public ReadOnly Property Prefix() As String
            Get
                Return _strPrefix
            End Get
        End Property

        ''' <summary>
        ''' RESSOURCE, GROUPE_RESSOURCE, ENTITE, ELEMENT_TECHNIQUE, UNITE_OEUVRE, OPERATION...
        ''' </summary>
        Public ReadOnly Property Element() As String
            Get
                Return _strElement
            End Get
        End Property

        ''' <summary>
        ''' Numéro final de la clé (0 s'il n'y en a pas).
        ''' </summary>
        Public ReadOnly Property NumDonnee() As Integer
            Get
                Return _intNumDonnee
            End Get
        End Property

        ''' <summary>
        ''' La clé sans son numéro final : "COD_RESSOURCE" pour "COD_RESSOURCE_1".
        ''' </summary>
        Public ReadOnly Property TypeDonnee() As String
            Get
                Return If(_strPrefix.Length > 0, _strPrefix & "_", String.Empty) & _strElement
            End Get
        End Property

#End Region

#Region "Découpage"

        ''' <summary>
        ''' Découpe une clé en préfixe, élément et numéro final.
        ''' </summary>
        Friend Shared Sub Decouper(ByVal p_strKey As String, ByRef p_strPrefix As String, ByRef p_strElement As String, ByRef p_intNumDonnee As Integer)
            Dim l_strReste As String = p_strKey
            p_strPrefix = String.Empty
            p_intNumDonnee = 0
            For Each l_strPrefixe As String In Prefixes
                If l_strReste.StartsWith(l_strPrefixe & "_", StringComparison.OrdinalIgnoreCase) Then
                    p_strPrefix = l_strPrefixe
                    l_strReste = l_strReste.Substring(l_strPrefixe.Length + 1)
                    Exit For
                End If
            Next
            Dim l_intPosition As Integer = l_strReste.LastIndexOf("_"c)
            If l_intPosition > 0 AndAlso Integer.TryParse(l_strReste.Substring(l_intPosition + 1), p_intNumDonnee) Then
                l_strReste = l_strReste.Substring(0, l_intPosition)
            Else
                p_intNumDonnee = 0
            End If
            p_strElement = l_strReste.ToUpperInvariant
        End Sub

#End Region

    End Class

End Namespace
