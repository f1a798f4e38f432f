Imports System.Globalization
Imports System.Reflection
Imports System.Resources

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Localisation des textes : chaque source de textes est un fichier de ressources inscrit
    ''' par AddRessource sous un numéro ; GetText y cherche un code ("_#nnnn") et se replie sur
    ''' le texte par défaut donné à l'appel.
    ''' </summary>
    Public Class ClaLocalisation

#Region " Déclarations "

        ' Marque de saut de ligne dans les textes
        Private Const cst_SAUT_LIGNE As String = "%/"

        Private _strLangue As String
        Private _oCulture As CultureInfo
        Private _colRessources As New Dictionary(Of Integer, ResourceManager)

#End Region

#Region " Constructeur "

        ''' <summary>
        ''' p_strLangue : code de langue ("fr", "en"...) ; vide = langue de l'interface.
        ''' </summary>
        Public Sub New(Optional ByVal p_strLangue As String = "")
            If p_strLangue Is Nothing OrElse p_strLangue.Trim.Length = 0 Then
                _oCulture = CultureInfo.CurrentUICulture
            Else
                Try
                    _oCulture = New CultureInfo(p_strLangue.Trim)
                Catch ex As CultureNotFoundException
                    _oCulture = CultureInfo.CurrentUICulture
                End Try
            End If
            ' La culture invariante n'a pas de langue : le français est la langue des textes
            If _oCulture.TwoLetterISOLanguageName = "iv" Then _oCulture = New CultureInfo("fr")
            _strLangue = _oCulture.TwoLetterISOLanguageName
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Code de langue sur deux lettres, en minuscules ("fr").
        ''' </summary>
        Public ReadOnly Property Language() As String
            Get
                Return _strLangue
            End Get
        End Property

        ''' <summary>
        ''' Noms des jours, des mois... de la langue courante.
        ''' </summary>
        Public ReadOnly Property DateTimeInfo() As DateTimeFormatInfo
            Get
                Return _oCulture.DateTimeFormat
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Inscrit sous p_intIndex le fichier de ressources p_strNomBase (nom complet dans
        ''' l'assemblage) cherché parmi p_Assemblies ; à défaut, le fichier de ressources de nom
        ''' court p_strLibelle, quel que soit l'espace de noms qui le précède.
        ''' </summary>
        Public Sub AddRessource(ByVal p_intIndex As Integer, ByVal p_strNomBase As String, ByVal p_strLibelle As String, ByVal p_Assemblies() As Assembly)
            If f_Inscrire(p_intIndex, p_Assemblies, p_strNomBase & ".resources", False) Then Exit Sub
            f_Inscrire(p_intIndex, p_Assemblies, "." & p_strLibelle & ".resources", True)
        End Sub

        ''' <summary>
        ''' Texte de code p_strCode dans les ressources inscrites sous p_intSource, sinon
        ''' p_strDefaut ; %1..%n sont remplacés par les arguments, %/ par un saut de ligne.
        ''' </summary>
        Public Function GetText(ByVal p_intSource As Integer, ByVal p_strCode As String, ByVal p_strDefaut As String, ByVal ParamArray p_Arguments() As Object) As String
            Dim l_strTexte As String = Nothing
            Dim l_oRessource As ResourceManager = Nothing

            If p_strCode IsNot Nothing AndAlso _colRessources.TryGetValue(p_intSource, l_oRessource) Then
                Try
                    l_strTexte = l_oRessource.GetString(p_strCode, _oCulture)
                Catch ex As MissingManifestResourceException
                    l_strTexte = Nothing
                End Try
            End If
            If String.IsNullOrEmpty(l_strTexte) Then l_strTexte = p_strDefaut
            If l_strTexte Is Nothing Then Return String.Empty

            ' Du dernier argument au premier, pour que %1 ne prenne pas le début de %10
            If p_Arguments IsNot Nothing Then
                For l_intIdx As Integer = p_Arguments.Length To 1 Step -1
                    l_strTexte = l_strTexte.Replace("%" & l_intIdx.ToString, Convert.ToString(p_Arguments(l_intIdx - 1)))
                Next
            End If
            Return l_strTexte.Replace(cst_SAUT_LIGNE, ControlChars.CrLf)
        End Function

        ''' <summary>
        ''' Date mise en forme selon la langue courante ("ddd", "MMMM", "dd/MM"...).
        ''' </summary>
        Public Function Format(ByVal p_dteDate As Date, ByVal p_strFormat As String) As String
            Return p_dteDate.ToString(p_strFormat, _oCulture)
        End Function

        ' Inscrit la première ressource de nom p_strNom (ou finissant par p_strNom) trouvée
        Private Function f_Inscrire(ByVal p_intIndex As Integer, ByVal p_Assemblies() As Assembly, ByVal p_strNom As String, ByVal p_blnFin As Boolean) As Boolean
            For Each l_oAssembly As Assembly In p_Assemblies
                For Each l_strRessource As String In f_Ressources(l_oAssembly)
                    If l_strRessource = p_strNom OrElse (p_blnFin AndAlso ("." & l_strRessource).EndsWith(p_strNom)) Then
                        _colRessources(p_intIndex) = New ResourceManager(l_strRessource.Substring(0, l_strRessource.Length - ".resources".Length), l_oAssembly)
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        ' Noms des ressources d'un assemblage (aucun pour un assemblage dynamique)
        Private Function f_Ressources(ByVal p_oAssembly As Assembly) As String()
            Try
                If p_oAssembly.IsDynamic Then Return New String() {}
                Return p_oAssembly.GetManifestResourceNames()
            Catch ex As Exception
                Return New String() {}
            End Try
        End Function

#End Region

    End Class

End Namespace
