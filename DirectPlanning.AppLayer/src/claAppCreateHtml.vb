Imports System.IO
Imports System.Text

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Lecture d'un modèle de page HTML (fichier .tpl) de l'export web du Gantt.
    ''' </summary>
    Public Class claAppReadTemplate

        ''' <summary>
        ''' Texte du modèle p_strFichier ("" s'il n'existe pas).
        ''' </summary>
        Public Function ReadTemplateFile(ByVal p_strFichier As String) As String
            If Not File.Exists(p_strFichier) Then Return String.Empty
            Return File.ReadAllText(p_strFichier, Encoding.UTF8)
        End Function

    End Class

    ''' <summary>
    ''' Ecriture d'une page de l'export web du Gantt : CreerFichier désigne la page (son dossier
    ''' est créé), WriteHtmlFichier y écrit le contenu.
    ''' </summary>
    Public Class claAppCreateHtml

        Private _strFichier As String = String.Empty

        Public Sub CreerFichier(ByVal p_strFichier As String)
            _strFichier = p_strFichier
            Dim l_strDossier As String = Path.GetDirectoryName(p_strFichier)
            If Not String.IsNullOrEmpty(l_strDossier) Then Directory.CreateDirectory(l_strDossier)
            File.WriteAllText(_strFichier, String.Empty, Encoding.UTF8)
        End Sub

        Public Sub WriteHtmlFichier(ByVal p_strContenu As String)
            If _strFichier.Length = 0 Then Throw New InvalidOperationException("Aucune page désignée : appeler CreerFichier d'abord.")
            File.WriteAllText(_strFichier, p_strContenu, Encoding.UTF8)
        End Sub

    End Class

    ''' <summary>
    ''' Point d'un noeud du Gantt, dans le Gantt et dans l'image exportée.
    ''' </summary>
    Public Class claAppPointeImg
        Public _XGantt As Integer
        Public _YGantt As Integer
        Public _XBitMop As Integer
        Public _YBitMop As Integer
    End Class

    ''' <summary>
    ''' Zone cliquable d'une tâche dans une image de l'export web : coins bas-gauche et
    ''' haut-droit, identifiant de la tâche.
    ''' </summary>
    Public Class claAppNodePositionImg
        Public BLPointe As New claAppPointeImg
        Public TRPointe As New claAppPointeImg
        Public _ID As Integer
    End Class

    ''' <summary>
    ''' Page de détail d'une tâche de l'export web : le modèle reçoit les données de la tâche
    ''' du noeud ({id}, {id_erp}, {libelle}, {ressource}, {operation}, {debut}, {fin}, {duree},
    ''' {avancement}, {quantite}).
    ''' </summary>
    Public Class claAppTacheHtml

        Private _oPlanning As ClaAppPlanning

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
        End Sub

        ''' <summary>
        ''' Ecrit la page p_strFichier de la tâche du noeud p_oNode (identifiant en DataField(0))
        ''' à partir du modèle p_strModele.
        ''' </summary>
        Public Sub Creer_Detail_Tache(ByVal p_strFichier As String, ByVal p_oNode As Object, ByVal p_strModele As String)
            Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(CInt(p_oNode.DataField(0)))
            If l_oTache Is Nothing Then Exit Sub
            Dim l_strPage As String = If(p_strModele, String.Empty)
            l_strPage = l_strPage.Replace("{id}", l_oTache.ID_TACHE.ToString)
            l_strPage = l_strPage.Replace("{id_erp}", f_Html(l_oTache("ID_TACHE_ERP")))
            l_strPage = l_strPage.Replace("{libelle}", f_Html(l_oTache("LIB_TACHE")))
            l_strPage = l_strPage.Replace("{ressource}", f_Html(f_Libelle_Ressource(l_oTache)))
            l_strPage = l_strPage.Replace("{operation}", f_Html(l_oTache("COD_ACTIVITE")))
            l_strPage = l_strPage.Replace("{debut}", f_Html(l_oTache("DATE_DEBUT_TACHE")))
            l_strPage = l_strPage.Replace("{fin}", f_Html(l_oTache("DATE_FIN_TACHE")))
            l_strPage = l_strPage.Replace("{duree}", f_Html(l_oTache("DUREE_TACHE_PLANIFIEE")))
            l_strPage = l_strPage.Replace("{avancement}", f_Html(l_oTache("DEGRE_AVANCEMENT")))
            l_strPage = l_strPage.Replace("{quantite}", f_Html(l_oTache("QTE_PREVUE")))
            Dim l_oPage As New claAppCreateHtml
            l_oPage.CreerFichier(p_strFichier)
            l_oPage.WriteHtmlFichier(l_strPage)
        End Sub

        Private Function f_Libelle_Ressource(ByVal p_oTache As dsTache.TACHERow) As String
            If p_oTache.IsCOD_RESSOURCENull Then Return String.Empty
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_oTache.COD_RESSOURCE)
            If l_oRessource Is Nothing OrElse l_oRessource.IsLIB_RESSOURCENull Then Return p_oTache.COD_RESSOURCE
            Return l_oRessource.LIB_RESSOURCE
        End Function

        Private Shared Function f_Html(ByVal p_oValeur As Object) As String
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return String.Empty
            If TypeOf p_oValeur Is Date Then Return CDate(p_oValeur).ToString("g")
            Return System.Net.WebUtility.HtmlEncode(Convert.ToString(p_oValeur))
        End Function

    End Class

End Namespace
