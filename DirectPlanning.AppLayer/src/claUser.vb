Imports System.Globalization

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Utilisateur d'un planning (ligne SYS_USER) : identité, niveau d'accès, privilèges,
    ''' modes d'affichage et listes autorisés, préférences. Les préférences sont rangées dans le
    ''' registre du planning auquel l'utilisateur est rattaché (EstCourant), sous le chapitre
    ''' UTILISATEUR_&lt;identifiant&gt; ; celles modifiées y sont écrites par
    ''' Enregistrer_Preferences.
    ''' </summary>
    Public Class claUser

#Region "Variables"

        Private Const cst_FORMAT_DATE As String = "yyyy-MM-dd HH:mm:ss"

        Private _oBag As claBag
        Private _oEnregistrement As dsSysUser.SYS_USERRow
        Private _oPlanning As ClaAppPlanning
        Private _oClasseGestion As claAppGestionUtilisateur
        ' Préférences modifiées et pas encore écrites : (sous-chapitre, clé) -> valeur
        Private _dicPreferences As New Dictionary(Of KeyValuePair(Of String, String), Object)

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oEnregistrement As dsSysUser.SYS_USERRow)
            _oBag = p_oBag
            _oEnregistrement = p_oEnregistrement
        End Sub

        ''' <summary>
        ''' Reprend l'utilisateur sur un nouvel enregistrement (après sa modification).
        ''' </summary>
        Public Sub Charger(ByVal p_oEnregistrement As dsSysUser.SYS_USERRow)
            _oEnregistrement = p_oEnregistrement
            _oClasseGestion = Nothing
        End Sub

        ''' <summary>
        ''' Rattache l'utilisateur au planning dont il lit les modes d'affichage, les listes et
        ''' les préférences.
        ''' </summary>
        Public Sub EstCourant(ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
            _oClasseGestion = Nothing
        End Sub

        ''' <summary>
        ''' Recopie l'enregistrement p_oRow dans la table SYS_USER de p_dsSysUser (ajouté s'il n'y
        ''' est pas) ; l'utilisateur suit désormais cette ligne.
        ''' </summary>
        Public Sub Sauvegarder(ByVal p_oRow As dsSysUser.SYS_USERRow, ByVal p_dsSysUser As dsSysUser)
            Dim l_oCible As dsSysUser.SYS_USERRow = p_dsSysUser.SYS_USER.FindByID_USER(p_oRow.ID_USER)
            If l_oCible Is Nothing Then
                l_oCible = p_dsSysUser.SYS_USER.NewSYS_USERRow
                l_oCible.ItemArray = p_oRow.ItemArray
                p_dsSysUser.SYS_USER.AddSYS_USERRow(l_oCible)
            ElseIf l_oCible IsNot p_oRow Then
                l_oCible.ItemArray = p_oRow.ItemArray
            End If
            Charger(l_oCible)
        End Sub

#End Region

#Region "Identité"

        Public ReadOnly Property Enregistrement() As dsSysUser.SYS_USERRow
            Get
                Return _oEnregistrement
            End Get
        End Property

        ''' <summary>
        ''' Classe de gestion chargée sur l'enregistrement de l'utilisateur.
        ''' </summary>
        Public ReadOnly Property ClasseGestion() As claAppGestionUtilisateur
            Get
                If _oClasseGestion Is Nothing Then
                    _oClasseGestion = New claAppGestionUtilisateur(_oBag, _oPlanning)
                    _oClasseGestion.Charger_Enregistrement(_oEnregistrement)
                End If
                Return _oClasseGestion
            End Get
        End Property

        Public ReadOnly Property Identifiant() As Integer
            Get
                Return _oEnregistrement.ID_USER
            End Get
        End Property

        Public ReadOnly Property Login() As String
            Get
                Return f_Texte("LOGIN")
            End Get
        End Property

        Public ReadOnly Property Nom() As String
            Get
                Return f_Texte("NOM")
            End Get
        End Property

        Public ReadOnly Property Prenom() As String
            Get
                Return f_Texte("PRENOM")
            End Get
        End Property

        ''' <summary>
        ''' Mot de passe (crypté) de l'utilisateur.
        ''' </summary>
        Public Property Password() As String
            Get
                Return f_Texte("PASSWORD")
            End Get
            Set(ByVal value As String)
                _oEnregistrement.PASSWORD = value
            End Set
        End Property

        Private Function f_Texte(ByVal p_strColonne As String) As String
            If IsDBNull(_oEnregistrement(p_strColonne)) Then Return String.Empty
            Return CStr(_oEnregistrement(p_strColonne))
        End Function

#End Region

#Region "Droits"

        ''' <summary>
        ''' Niveau d'accès au planning : 1 consultation, 2 modification restreinte,
        ''' 3 modification, 4 super-utilisateur.
        ''' </summary>
        Public ReadOnly Property Niveau_Acces() As Integer
            Get
                If _oEnregistrement.IsNIVEAU_ACCES_PLANNINGNull OrElse _oEnregistrement.NIVEAU_ACCES_PLANNING < eNiveauAccesUtilisateur.Consultation Then
                    Return eNiveauAccesUtilisateur.Consultation
                End If
                Return _oEnregistrement.NIVEAU_ACCES_PLANNING
            End Get
        End Property

        ''' <summary>
        ''' Vrai si l'utilisateur a au moins le niveau d'accès donné.
        ''' </summary>
        Public Function Test_Niveau_Acces(ByVal p_eNiveau As eNiveauAccesUtilisateur) As Boolean
            Return Niveau_Acces >= p_eNiveau
        End Function

        ''' <summary>
        ''' Vrai si l'utilisateur a tous les privilèges du rôle donné.
        ''' </summary>
        Public Function Test_Role(ByVal p_eRole As ePrivilegesUtilisateur) As Boolean
            If _oEnregistrement.IsPRIVILEGESNull Then Return False
            Return p_eRole <> 0 AndAlso (_oEnregistrement.PRIVILEGES And p_eRole) = p_eRole
        End Function

        ''' <summary>
        ''' Vrai si l'utilisateur n'a qu'un accès en modification restreinte (il signale ses
        ''' modifications au lieu de les enregistrer).
        ''' </summary>
        Public Function Test_Acces_Restreint() As Boolean
            Return Niveau_Acces = eNiveauAccesUtilisateur.Modification_Restreinte
        End Function

        ''' <summary>
        ''' Modes d'affichage actifs du planning que l'utilisateur peut utiliser, dans l'ordre.
        ''' </summary>
        Public Function GetListeModeAffichageAuthorises() As dsModeAffichage.MODE_AFFICHAGERow()
            Dim l_colInterdits As New List(Of Integer)
            For Each l_oInterdit As dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDITRow In _oPlanning.dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDIT.Select("ID_USER = " & Identifiant.ToString, "", DataViewRowState.CurrentRows)
                l_colInterdits.Add(l_oInterdit.ID_MODE_AFFICHAGE)
            Next
            Dim l_colModes As New List(Of dsModeAffichage.MODE_AFFICHAGERow)
            For Each l_oMode As dsModeAffichage.MODE_AFFICHAGERow In _oPlanning.dsModeAffichage.MODE_AFFICHAGE.Select("", "ORDRE, ID_MODE_AFFICHAGE", DataViewRowState.CurrentRows)
                If Not l_oMode.IsFLAG_ACTIFNull AndAlso Not l_oMode.FLAG_ACTIF Then Continue For
                If Not l_colInterdits.Contains(l_oMode.ID_MODE_AFFICHAGE) Then l_colModes.Add(l_oMode)
            Next
            Return l_colModes.ToArray
        End Function

        ''' <summary>
        ''' Listes paramétrables du planning que l'utilisateur peut ouvrir, dans l'ordre.
        ''' </summary>
        Public Function GetListeListeParamAutorisees() As dsListeParametrable.LISTE_PARAMETRABLERow()
            Dim l_colInterdites As New List(Of Integer)
            For Each l_oInterdite As dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDITRow In _oPlanning.dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDIT.Select("ID_USER = " & Identifiant.ToString, "", DataViewRowState.CurrentRows)
                l_colInterdites.Add(l_oInterdite.ID_LISTE_PARAMETRABLE)
            Next
            Dim l_colListes As New List(Of dsListeParametrable.LISTE_PARAMETRABLERow)
            For Each l_oListe As dsListeParametrable.LISTE_PARAMETRABLERow In _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.Select("", "ORDRE, ID_LISTE_PARAMETRABLE", DataViewRowState.CurrentRows)
                If Not l_colInterdites.Contains(l_oListe.ID_LISTE_PARAMETRABLE) Then l_colListes.Add(l_oListe)
            Next
            Return l_colListes.ToArray
        End Function

#End Region

#Region "Préférences"

        ''' <summary>
        ''' Préférence de l'utilisateur (chapitre, sous-chapitre, clé) : la dernière valeur
        ''' donnée, sinon celle du registre du planning, sinon la valeur par défaut de la clé.
        ''' </summary>
        Public Function GetPreference(ByVal p_eChapitre As [Enum], ByVal p_eSousChapitre As [Enum], ByVal p_eCle As [Enum]) As Object
            Return f_Lire_Preference(p_eSousChapitre, p_eCle, claEnumAcces.GetValeurDefaut(p_eCle))
        End Function

        Public Sub SetPreference(ByVal p_eChapitre As [Enum], ByVal p_eSousChapitre As [Enum], ByVal p_eCle As [Enum], ByVal p_oValeur As Object)
            _dicPreferences(f_Cle(p_eSousChapitre, p_eCle)) = p_oValeur
        End Sub

        ''' <summary>
        ''' Position de la fenêtre principale (par défaut agrandie, 1024 x 768 à l'origine).
        ''' </summary>
        Public Function GetPreferenceFenetrePrincipale(ByVal p_eCle As eCleSysRegistreUtilisateur_Fenetre_Principale) As Object
            Return f_Lire_Preference(eSousChapitreSysRegistreUtilisateur.Fenetre_Principale, p_eCle, f_Fenetre_Defaut(p_eCle, FormWindowState.Maximized))
        End Function

        ''' <summary>
        ''' Retient l'état de la fenêtre et, si elle n'est ni réduite ni agrandie, sa position.
        ''' </summary>
        Public Sub SetPreferenceFenetrePrincipale(ByVal p_oFenetre As Form)
            SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Fenetre_Principale, eCleSysRegistreUtilisateur_Fenetre_Principale.Etat, CInt(p_oFenetre.WindowState))
            If p_oFenetre.WindowState <> FormWindowState.Normal Then Exit Sub
            SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Fenetre_Principale, eCleSysRegistreUtilisateur_Fenetre_Principale.Gauche, p_oFenetre.Left)
            SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Fenetre_Principale, eCleSysRegistreUtilisateur_Fenetre_Principale.Haut, p_oFenetre.Top)
            SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Fenetre_Principale, eCleSysRegistreUtilisateur_Fenetre_Principale.Largeur, p_oFenetre.Width)
            SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Fenetre_Principale, eCleSysRegistreUtilisateur_Fenetre_Principale.Hauteur, p_oFenetre.Height)
        End Sub

        ''' <summary>
        ''' Position de la fenêtre de recherche des tâches (clé d'une des énumérations de fenêtre ;
        ''' par défaut normale, 900 x 600).
        ''' </summary>
        Public Function GetPreferenceFenetreRechercheTache(ByVal p_eCle As [Enum]) As Object
            Return f_Lire_Preference(eSousChapitreSysRegistreUtilisateur.Fenetre_Recherche_Tache, p_eCle, f_Fenetre_Defaut(p_eCle, FormWindowState.Normal))
        End Function

        Public Sub SetPreferenceFenetreRechercheTache(ByVal p_eCle As [Enum], ByVal p_oValeur As Object)
            SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Fenetre_Recherche_Tache, p_eCle, p_oValeur)
        End Sub

        ''' <summary>
        ''' Ecrit les préférences modifiées dans le registre du planning.
        ''' </summary>
        Friend Sub Enregistrer_Preferences()
            If _oPlanning Is Nothing Then Exit Sub
            For Each l_oPaire As KeyValuePair(Of KeyValuePair(Of String, String), Object) In _dicPreferences
                _oPlanning.SysRegistre.f_Set_Valeur_Registre(f_Chapitre, l_oPaire.Key.Key, l_oPaire.Key.Value, l_oPaire.Value, False)
            Next
            _dicPreferences.Clear()
        End Sub

        Private Function f_Chapitre() As String
            Return "UTILISATEUR_" & Identifiant.ToString(CultureInfo.InvariantCulture)
        End Function

        Private Shared Function f_Cle(ByVal p_eSousChapitre As [Enum], ByVal p_eCle As [Enum]) As KeyValuePair(Of String, String)
            Return New KeyValuePair(Of String, String)(claEnumAcces.GetDescription(p_eSousChapitre), claEnumAcces.GetDescription(p_eCle))
        End Function

        Private Function f_Lire_Preference(ByVal p_eSousChapitre As [Enum], ByVal p_eCle As [Enum], ByVal p_oDefaut As Object) As Object
            Dim l_oCle As KeyValuePair(Of String, String) = f_Cle(p_eSousChapitre, p_eCle)
            Dim l_oValeur As Object = Nothing
            If _dicPreferences.TryGetValue(l_oCle, l_oValeur) Then Return l_oValeur
            If _oPlanning Is Nothing Then Return p_oDefaut
            Dim l_strValeur As String = CStr(_oPlanning.SysRegistre.f_Get_Valeur_Registre(f_Chapitre, l_oCle.Key, l_oCle.Value, False))
            If l_strValeur.Length = 0 Then Return p_oDefaut
            If p_oDefaut IsNot Nothing Then Return SysRegistre.f_Lire_Valeur(l_strValeur, p_oDefaut)
            ' Sans valeur par défaut, une date est reconnue à son format
            Dim l_dte As Date
            If Date.TryParseExact(l_strValeur, cst_FORMAT_DATE, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dte) Then Return l_dte
            Return l_strValeur
        End Function

        ''' <summary>
        ''' Valeur par défaut des clés de position d'une fenêtre (décrites GAUCHE, HAUT, LARGEUR,
        ''' HAUTEUR, ETAT).
        ''' </summary>
        Private Shared Function f_Fenetre_Defaut(ByVal p_eCle As [Enum], ByVal p_eEtat As FormWindowState) As Object
            Select Case claEnumAcces.GetDescription(p_eCle)
                Case "GAUCHE", "HAUT" : Return 100
                Case "LARGEUR" : Return 900
                Case "HAUTEUR" : Return 600
                Case Else : Return CInt(p_eEtat)
            End Select
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Utilisateurs d'un planning, par identifiant.
    ''' </summary>
    Public Class claCollectionUtilisateur

        Private _dicUtilisateurs As New Dictionary(Of Integer, claUser)

        Public Sub Add(ByVal p_oUtilisateur As claUser)
            _dicUtilisateurs(p_oUtilisateur.Identifiant) = p_oUtilisateur
        End Sub

        ''' <summary>
        ''' Utilisateur d'identifiant p_oIdentifiant (nombre, ou texte d'un nombre), sinon celui dont
        ''' c'est l'identifiant de connexion, sinon Nothing.
        ''' </summary>
        Public Function Find(ByVal p_oIdentifiant As Object) As claUser
            If p_oIdentifiant Is Nothing OrElse IsDBNull(p_oIdentifiant) Then Return Nothing
            Dim l_intId As Integer
            Dim l_oUtilisateur As claUser = Nothing
            If Integer.TryParse(Convert.ToString(p_oIdentifiant, CultureInfo.InvariantCulture), l_intId) Then
                If _dicUtilisateurs.TryGetValue(l_intId, l_oUtilisateur) Then Return l_oUtilisateur
                Return Nothing
            End If
            Return FindByLogin(Convert.ToString(p_oIdentifiant))
        End Function

        ''' <summary>
        ''' Utilisateur actif dont l'identifiant de connexion est p_strLogin (sans tenir compte de
        ''' la casse), ou Nothing.
        ''' </summary>
        Friend Function FindByLogin(ByVal p_strLogin As String) As claUser
            For Each l_oUtilisateur As claUser In _dicUtilisateurs.Values
                If String.Compare(l_oUtilisateur.Login, p_strLogin, StringComparison.OrdinalIgnoreCase) <> 0 Then Continue For
                If l_oUtilisateur.Enregistrement.IsFLAG_ACTIFNull OrElse l_oUtilisateur.Enregistrement.FLAG_ACTIF Then Return l_oUtilisateur
            Next
            Return Nothing
        End Function

        Friend Sub Clear()
            _dicUtilisateurs.Clear()
        End Sub

    End Class

End Namespace
