Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Clé d'une donnée d'une tâche, de la forme [PREFIXE_]ELEMENT[_NUMERO] : "COD_RESSOURCE_1",
    ''' "LIB_ENTITE_3", "ORDRE_GROUPE_RESSOURCE_1", "UNITE_OEUVRE"... Le préfixe dit quelle zone
    ''' de l'élément est lue (code, libellé, numéro d'ordre...), le numéro laquelle des entités ou
    ''' des données techniques ; une donnée paramétrable (PARAM_ELEMENT_NUMERO_PARAMETRE) porte en
    ''' plus le numéro du paramètre.
    ''' </summary>
    Public Class claStrDonnee

#Region "Variables"

        ' Préfixes reconnus (un préfixe qui en commence un autre vient après lui)
        Friend Shared ReadOnly Prefixes() As String = {"ID_ERP", "ORDRE", "PARAM", "COD", "LIB", "EXT", "ID"}

        ' Noms des membres pour les listes liées (DisplayMember / ValueMember)
        Public Const DisplayMember As String = "Label"
        Public Const ValueMember As String = "Key"

        Private _strKey As String
        Private _strLabel As String
        Private _strPrefix As String = String.Empty
        Private _strElement As String = String.Empty
        Private _intNumDonnee As Integer
        Private _intNumParam As Integer

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Clé lue dans un texte.
        ''' </summary>
        Public Sub New(ByVal p_strKey As String)
            _strKey = If(p_strKey, String.Empty).Trim
            _strLabel = _strKey
            Decouper(_strKey, _strPrefix, _strElement, _intNumDonnee, _intNumParam)
        End Sub

        ''' <summary>
        ''' Elément (sans préfixe) d'une liste de choix : sa clé est ELEMENT[_NUMERO] (le numéro
        ''' n'y figure que s'il est positif).
        ''' </summary>
        Public Sub New(ByVal p_strElement As String, ByVal p_intNumDonnee As Integer, ByVal p_strLabel As String)
            _strElement = If(p_strElement, String.Empty)
            _intNumDonnee = p_intNumDonnee
            _strLabel = If(p_strLabel, String.Empty)
            _strKey = BuildKey(_strElement, p_intNumDonnee)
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

        Friend ReadOnly Property NumParam() As Integer
            Get
                Return _intNumParam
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
        ''' Clé d'un élément sans préfixe : ELEMENT[_NUMERO] (le numéro n'y figure que s'il est
        ''' positif).
        ''' </summary>
        Public Shared Function BuildKey(ByVal p_strElement As String, ByVal p_intNumDonnee As Integer) As String
            Return p_strElement & If(p_intNumDonnee > 0, "_" & p_intNumDonnee.ToString, String.Empty)
        End Function

        ''' <summary>
        ''' Numéro de la donnée porté par une clé (0 s'il n'y en a pas).
        ''' </summary>
        Public Shared Function GetNumDonnee(ByVal p_strKey As String) As Integer
            Return New claStrDonnee(p_strKey).NumDonnee
        End Function

        ''' <summary>
        ''' Découpe une clé en préfixe, élément, numéro de la donnée et, pour une donnée
        ''' paramétrable, numéro du paramètre.
        ''' </summary>
        Friend Shared Sub Decouper(ByVal p_strKey As String, ByRef p_strPrefix As String, ByRef p_strElement As String, _
                                   ByRef p_intNumDonnee As Integer, ByRef p_intNumParam As Integer)
            Dim l_colParties As New List(Of String)(p_strKey.Split("_"c))
            p_strPrefix = String.Empty
            p_intNumDonnee = 0
            p_intNumParam = 0
            For Each l_strPrefixe As String In Prefixes
                If p_strKey.StartsWith(l_strPrefixe & "_", StringComparison.OrdinalIgnoreCase) Then
                    p_strPrefix = l_strPrefixe
                    l_colParties.RemoveRange(0, l_strPrefixe.Split("_"c).Length)
                    Exit For
                End If
            Next
            If p_strPrefix = "PARAM" AndAlso l_colParties.Count > 2 AndAlso f_Nombre(l_colParties(l_colParties.Count - 1), p_intNumParam) Then
                l_colParties.RemoveAt(l_colParties.Count - 1)
            End If
            If l_colParties.Count > 1 AndAlso f_Nombre(l_colParties(l_colParties.Count - 1), p_intNumDonnee) Then
                l_colParties.RemoveAt(l_colParties.Count - 1)
            End If
            p_strElement = String.Join("_", l_colParties.ToArray).ToUpperInvariant
        End Sub

        Private Shared Function f_Nombre(ByVal p_strTexte As String, ByRef p_intNombre As Integer) As Boolean
            Return Integer.TryParse(p_strTexte, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, p_intNombre)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Clé d'un mode d'affichage dans les listes des modes actifs ou modifiés : son identifiant
    ''' en texte (la clé que donne AffichageActif.Cle).
    ''' </summary>
    Public Class claStrModeAffichage

        Public Shared Function BuildKey(ByVal p_oIdModeAffichage As Object) As String
            Return Convert.ToString(p_oIdModeAffichage, Globalization.CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
