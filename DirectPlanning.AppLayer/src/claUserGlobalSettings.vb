Imports System.IO
Imports System.Xml.Linq

Namespace DirectPlanning

    ''' <summary>
    ''' Réglages de l'utilisateur communs à tous les plannings (langue, derniers dossiers, options
    ''' d'export...) et listes des plannings récents ; enregistrés dans un fichier XML du dossier
    ''' des données d'application de l'utilisateur.
    ''' </summary>
    Public Class claUserGlobalSettings

#Region "Variables"

        ' Nombre d'entrées gardées dans chaque liste de récents
        Private Const cst_NB_RECENTS As Integer = 10

        Private _strFichier As String
        Private _dicValeurs As New Dictionary(Of Integer, Object)
        ' Tous les plannings récents (bases et fichiers), le plus récent en tête
        Private _colBasesRecentes As New List(Of claFileInfo)
        ' Les fichiers récents, le plus récent en tête
        Private _colDocsRecents As New List(Of claFileInfo)

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Réglages lus dans p_strFichier (valeurs par défaut si le fichier n'existe pas ou est
        ''' illisible).
        ''' </summary>
        Public Sub New(ByVal p_strFichier As String)
            _strFichier = p_strFichier
            f_Charger()
        End Sub

        ''' <summary>
        ''' Fichier des réglages de l'utilisateur courant.
        ''' </summary>
        Public Shared ReadOnly Property Fichier_Defaut() As String
            Get
                Return Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DirectPlanning 2"), "UserGlobalSettings.xml")
            End Get
        End Property

#End Region

#Region "Valeurs"

        ''' <summary>
        ''' Valeur du réglage, ou sa valeur par défaut s'il n'a jamais été fixé.
        ''' </summary>
        Public Function Get_Valeur(ByVal p_eCle As eUserGlobalSettings) As Object
            Dim l_oValeur As Object = Nothing
            If _dicValeurs.TryGetValue(CInt(p_eCle), l_oValeur) AndAlso l_oValeur IsNot Nothing Then Return l_oValeur
            Return f_Valeur_Defaut(p_eCle)
        End Function

        Public Sub Set_Valeur(ByVal p_eCle As eUserGlobalSettings, ByVal p_oValeur As Object)
            _dicValeurs(CInt(p_eCle)) = p_oValeur
        End Sub

        ''' <summary>
        ''' Valeurs par défaut : dossiers et textes vides, Excel comme tableur (0), options
        ''' désactivées sauf la réouverture du dernier planning.
        ''' </summary>
        Private Function f_Valeur_Defaut(ByVal p_eCle As eUserGlobalSettings) As Object
            Select Case p_eCle
                Case eUserGlobalSettings.LastPlanning
                    Return True
                Case eUserGlobalSettings.AutoCheckUpdate, eUserGlobalSettings.User_ActiveFonctionSpecifique
                    Return False
                Case eUserGlobalSettings.IsTaskDetailXGanttAllowedInDirectPlaningGantt
                    Return "false"
                Case eUserGlobalSettings.US_ScrIn, eUserGlobalSettings.TypeExportFichier, eUserGlobalSettings.TypeTableur, _
                     eUserGlobalSettings.OuvrirLeDocumentExportApplication, eUserGlobalSettings.TYPE_RESSOURCE_EXPORT_DEFAUT, _
                     eUserGlobalSettings.ParametreExportCourant
                    Return 0
                Case eUserGlobalSettings.US_ScrInDtFmtd, eUserGlobalSettings.US_ScrInOoDtFmtd
                    Return "dd/MM/yyyy"
                Case Else
                    Return String.Empty
            End Select
        End Function

#End Region

#Region "Plannings récents"

        ''' <summary>
        ''' Tous les plannings récents, bases et fichiers, le dernier ouvert en tête.
        ''' </summary>
        Public ReadOnly Property BasesRecentes() As List(Of claFileInfo)
            Get
                Return _colBasesRecentes
            End Get
        End Property

        ''' <summary>
        ''' Les fichiers récents (.dpl2, .mdpl2, .dpl), le dernier ouvert en tête.
        ''' </summary>
        Public ReadOnly Property DocsRecents() As List(Of claFileInfo)
            Get
                Return _colDocsRecents
            End Get
        End Property

        Public ReadOnly Property NbBasesRecentes() As Integer
            Get
                Return _colBasesRecentes.Count
            End Get
        End Property

        ''' <summary>
        ''' Dernier planning ouvert, ou Nothing.
        ''' </summary>
        Public ReadOnly Property Dernier_Document_Ouvert() As claFileInfo
            Get
                If _colBasesRecentes.Count = 0 Then Return Nothing
                Return _colBasesRecentes(0)
            End Get
        End Property

        ''' <summary>
        ''' Place le planning en tête des récents (une seule entrée par planning).
        ''' </summary>
        Public Sub AddDocRecent(ByVal p_oInfo As claFileInfo)
            If p_oInfo Is Nothing OrElse p_oInfo.FilePath.Length = 0 Then Exit Sub
            f_Ajouter_En_Tete(_colBasesRecentes, p_oInfo)
            If p_oInfo.Est_Fichier Then f_Ajouter_En_Tete(_colDocsRecents, p_oInfo)
        End Sub

        ''' <summary>
        ''' Entrée récente qui désigne le même planning que p_oInfo (avec son nom et ses
        ''' identifiants mémorisés), ou Nothing.
        ''' </summary>
        Public Function FindDocRecent(ByVal p_oInfo As claFileInfo) As claFileInfo
            For Each l_oInfo As claFileInfo In _colBasesRecentes
                If f_Meme_Planning(l_oInfo, p_oInfo) Then Return l_oInfo
            Next
            For Each l_oInfo As claFileInfo In _colDocsRecents
                If f_Meme_Planning(l_oInfo, p_oInfo) Then Return l_oInfo
            Next
            Return Nothing
        End Function

        Public Sub RemoveDocRecent(ByVal p_oInfo As claFileInfo)
            _colBasesRecentes.RemoveAll(Function(x) f_Meme_Planning(x, p_oInfo))
            _colDocsRecents.RemoveAll(Function(x) f_Meme_Planning(x, p_oInfo))
        End Sub

        Public Sub RemoveAllDocsRecents()
            _colDocsRecents.Clear()
            _colBasesRecentes.RemoveAll(Function(x) x.Est_Fichier)
        End Sub

        Public Sub RemoveAllDatabasesRecents()
            _colBasesRecentes.RemoveAll(Function(x) Not x.Est_Fichier)
        End Sub

        Private Sub f_Ajouter_En_Tete(ByVal p_colListe As List(Of claFileInfo), ByVal p_oInfo As claFileInfo)
            p_colListe.RemoveAll(Function(x) f_Meme_Planning(x, p_oInfo))
            p_colListe.Insert(0, p_oInfo)
            If p_colListe.Count > cst_NB_RECENTS Then p_colListe.RemoveRange(cst_NB_RECENTS, p_colListe.Count - cst_NB_RECENTS)
        End Sub

        ''' <summary>
        ''' Même nature, même chemin (ou même base sur le même serveur), sans tenir compte de la casse.
        ''' </summary>
        Private Shared Function f_Meme_Planning(ByVal p_oInfo1 As claFileInfo, ByVal p_oInfo2 As claFileInfo) As Boolean
            If p_oInfo1 Is Nothing OrElse p_oInfo2 Is Nothing Then Return False
            If p_oInfo1.Est_Fichier <> p_oInfo2.Est_Fichier Then Return False
            If String.Compare(p_oInfo1.FilePath, p_oInfo2.FilePath, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
            Return p_oInfo1.Est_Fichier OrElse String.Compare(p_oInfo1.HostName, p_oInfo2.HostName, StringComparison.OrdinalIgnoreCase) = 0
        End Function

#End Region

#Region "Enregistrement"

        ''' <summary>
        ''' Écrit les réglages et les récents dans le fichier de l'utilisateur.
        ''' </summary>
        Public Sub Save()
            Dim l_xRacine As New XElement("UserGlobalSettings")
            Dim l_xValeurs As New XElement("Valeurs")
            For Each l_oPaire As KeyValuePair(Of Integer, Object) In _dicValeurs
                If l_oPaire.Value Is Nothing Then Continue For
                l_xValeurs.Add(New XElement("Valeur", _
                                            New XAttribute("Cle", l_oPaire.Key), _
                                            New XAttribute("Type", l_oPaire.Value.GetType.FullName), _
                                            Convert.ToString(l_oPaire.Value, Globalization.CultureInfo.InvariantCulture)))
            Next
            l_xRacine.Add(l_xValeurs)
            l_xRacine.Add(f_Ecrire_Liste("BasesRecentes", _colBasesRecentes))
            l_xRacine.Add(f_Ecrire_Liste("DocsRecents", _colDocsRecents))

            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(_strFichier)))
            l_xRacine.Save(_strFichier)
        End Sub

        Private Sub f_Charger()
            If Not File.Exists(_strFichier) Then Exit Sub
            Dim l_xRacine As XElement
            Try
                l_xRacine = XElement.Load(_strFichier)
            Catch ex As Xml.XmlException
                ' Fichier abîmé : on repart des valeurs par défaut
                Exit Sub
            End Try

            If l_xRacine.Element("Valeurs") IsNot Nothing Then
                For Each l_xValeur As XElement In l_xRacine.Element("Valeurs").Elements("Valeur")
                    Dim l_oType As Type = Type.GetType(CStr(l_xValeur.Attribute("Type")), False)
                    Dim l_oValeur As Object = l_xValeur.Value
                    If l_oType IsNot Nothing AndAlso l_oType IsNot GetType(String) Then
                        l_oValeur = Convert.ChangeType(l_xValeur.Value, l_oType, Globalization.CultureInfo.InvariantCulture)
                    End If
                    _dicValeurs(CInt(l_xValeur.Attribute("Cle"))) = l_oValeur
                Next
            End If
            f_Lire_Liste(l_xRacine.Element("BasesRecentes"), _colBasesRecentes)
            f_Lire_Liste(l_xRacine.Element("DocsRecents"), _colDocsRecents)
        End Sub

        Private Shared Function f_Ecrire_Liste(ByVal p_strNom As String, ByVal p_colListe As List(Of claFileInfo)) As XElement
            Dim l_xListe As New XElement(p_strNom)
            For Each l_oInfo As claFileInfo In p_colListe
                l_xListe.Add(New XElement("Planning", _
                                          New XAttribute("Est_Fichier", l_oInfo.Est_Fichier), _
                                          New XAttribute("FilePath", l_oInfo.FilePath), _
                                          New XAttribute("HostName", l_oInfo.HostName), _
                                          New XAttribute("DataBaseName", l_oInfo.DataBaseName), _
                                          New XAttribute("IsConverted", l_oInfo.IsConverted), _
                                          New XAttribute("Nom_Courant", l_oInfo.Nom_Courant), _
                                          New XAttribute("Login", l_oInfo.Login)))
            Next
            Return l_xListe
        End Function

        Private Shared Sub f_Lire_Liste(ByVal p_xListe As XElement, ByVal p_colListe As List(Of claFileInfo))
            If p_xListe Is Nothing Then Exit Sub
            For Each l_xPlanning As XElement In p_xListe.Elements("Planning")
                Dim l_oInfo As New claFileInfo
                l_oInfo.Est_Fichier = CBool(l_xPlanning.Attribute("Est_Fichier"))
                l_oInfo.FilePath = CStr(l_xPlanning.Attribute("FilePath"))
                l_oInfo.HostName = CStr(l_xPlanning.Attribute("HostName"))
                l_oInfo.DataBaseName = CStr(l_xPlanning.Attribute("DataBaseName"))
                l_oInfo.IsConverted = CBool(l_xPlanning.Attribute("IsConverted"))
                l_oInfo.Nom_Courant = CStr(l_xPlanning.Attribute("Nom_Courant"))
                l_oInfo.Login = CStr(l_xPlanning.Attribute("Login"))
                p_colListe.Add(l_oInfo)
            Next
        End Sub

#End Region

    End Class

End Namespace
