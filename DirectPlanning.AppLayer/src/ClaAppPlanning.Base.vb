Imports CalreVo.Kernel
Imports CalreVo.Data
Imports DirectPlanning.DataLayer

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Planning en base SQL Server (une base directplanning&lt;N&gt; par planning) : ouverture,
    ''' enregistrement, enregistrement dans une base neuve, actualisation, passage en modification
    ''' (verrou d'utilisation) ou en consultation, signalement des modifications d'un accès
    ''' restreint. Les datasets sont lus et écrits par la couche de données (claDataPlanning).
    ''' </summary>
    Partial Public Class ClaAppPlanning

#Region "Variables"

        Private _oBase As claDataBasePlanning
        Private _oLock As New claAppLock(Me)
        Private _intCodeRetourSauvegarde As Integer
        Private _blnOuvrirSansImport As Boolean
        Private _blnErreurDossierImport As Boolean

        ' Fichiers d'import déposés pour le traitement de fond
        Private Const cst_MOTIF_FICHIERS_IMPORT As String = "import_*.csv"

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Verrou et session du planning ouvert depuis une base.
        ''' </summary>
        Public ReadOnly Property Lock() As claAppLock
            Get
                Return _oLock
            End Get
        End Property

        ''' <summary>
        ''' Connexion à la base du planning (Nothing pour un planning qui n'est pas dans une base).
        ''' </summary>
        Public ReadOnly Property DataConnection() As claDataConnection
            Get
                If _oBase Is Nothing Then Return Nothing
                Return _oBase.DataConnection
            End Get
        End Property

        ''' <summary>
        ''' Code du dernier enregistrement : 0 s'il a réussi, -1 s'il a été refusé et l'utilisateur
        ''' déjà prévenu, 1 si son verrou ne peut pas être lu, 2 si l'écriture a échoué (DerniereErreur).
        ''' </summary>
        Public ReadOnly Property CodeRetourSauvegarde() As Integer
            Get
                Return _intCodeRetourSauvegarde
            End Get
        End Property

        ''' <summary>
        ''' Vrai si l'import initial n'a rien à faire à l'ouverture : aucun fichier d'import n'est
        ''' plus récent que le dernier import fait dans la base.
        ''' </summary>
        Public ReadOnly Property OuvrirSansImport() As Boolean
            Get
                Return _blnOuvrirSansImport
            End Get
        End Property

        ''' <summary>
        ''' Le dossier d'import est introuvable et l'utilisateur en a été prévenu (remis à False à
        ''' chaque ouverture).
        ''' </summary>
        Public Property ErreurDossierImport() As Boolean
            Get
                Return _blnErreurDossierImport
            End Get
            Set(ByVal value As Boolean)
                _blnErreurDossierImport = value
            End Set
        End Property

#End Region

#Region "Ouverture et fermeture"

        ''' <summary>
        ''' Ouvre le planning de la base p_oFileInfo : ses datasets sont lus, ses utilisateurs
        ''' chargés ; un utilisateur qui peut modifier le planning le prend en modification si son
        ''' verrou est libre, sinon le planning s'ouvre en consultation. Une base en maintenance
        ''' n'est pas ouverte. Une session est ouverte. p_blnRetour : True si le planning a été chargé.
        ''' </summary>
        Private Sub f_Ouvrir_Base(ByVal p_oFileInfo As claFileInfo, ByRef p_blnRetour As Boolean)
            p_blnRetour = False
            Dim l_oBase As New claDataBasePlanning(p_oFileInfo)
            If Not l_oBase.Test_Serveur() Then
                _strDerniereErreur = String.Format("Le planning '{0}' du serveur '{1}' ne peut pas être ouvert : {2}", p_oFileInfo.DataBaseName, p_oFileInfo.HostName, l_oBase.ErrorMsg)
                Exit Sub
            End If

            f_Vider()
            _oLock.Initialiser(New claDataBasePlanning(p_oFileInfo))
            If Not _oLock.Get_Lock() Then
                _strDerniereErreur = String.Format("Le verrou du planning '{0}' ne peut pas être lu : {1}", p_oFileInfo.DataBaseName, _oLock.ErrorMsg)
                _oLock.Terminer()
                Exit Sub
            End If
            If _oLock.Lock_Courant.Type_Lock = eTypeLock.Maintenance Then
                ' La base existe : l'entrée des documents récents reste
                _intCodeRetourOuverture = 1
                _strDerniereErreur = String.Format("Le planning '{0}' est en maintenance : il ne peut pas être ouvert.", p_oFileInfo.DataBaseName)
                _oLock.Terminer()
                Exit Sub
            End If

            Dim l_oDonnees As New claDataPlanning(l_oBase, f_DataSets(False))
            If Not l_oDonnees.Charger() Then
                _strDerniereErreur = String.Format("Le planning '{0}' ne peut pas être lu : {1}", p_oFileInfo.DataBaseName, l_oDonnees.ErrorMsg)
                f_Vider()
                _oLock.Terminer()
                Exit Sub
            End If

            _oBase = l_oBase
            _oFileInfo = p_oFileInfo
            _oFichierExport = Nothing
            _blnEst_Modele = False
            Dim l_strNom As String = CStr(_oSysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.NomPlanning))
            If l_strNom.Trim.Length > 0 AndAlso p_oFileInfo.Nom_Courant = p_oFileInfo.FilePath Then _oFileInfo.Nom_Courant = l_strNom
            _blnEst_Ouvert = True
            _blnForcerFermeture = False
            f_Initialiser_Utilisateurs()

            Dim l_eSession As eTypeSession = eTypeSession.Consultation
            _eModeSaisie = eModeSaisie.Consultation
            If _oUtilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Modification) AndAlso _oLock.Lock_Disponible AndAlso _oLock.Pose_Lock(eTypeLock.Utilisation) Then
                l_eSession = eTypeSession.Modification
                _eModeSaisie = eModeSaisie.Modification
            End If
            _oLock.Demarrage_Session(l_eSession)

            _blnErreurDossierImport = False
            _blnOuvrirSansImport = f_Imports_A_Jour()
            p_blnRetour = True
        End Sub

        ''' <summary>
        ''' Vrai si aucun fichier d'import du dossier d'import n'est plus récent que le dernier
        ''' import fait dans la base (un dossier absent est signalé par l'import lui-même).
        ''' </summary>
        Private Function f_Imports_A_Jour() As Boolean
            Dim l_strDossier As String = CStr(_oSysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Import, SysRegistre.eCleSysRegistre_Import.Chemin))
            If l_strDossier.Trim.Length = 0 OrElse Not IO.Directory.Exists(l_strDossier) Then Return False
            Dim l_dteFichiers As Date = Date.MinValue
            For Each l_strFichier As String In IO.Directory.GetFiles(l_strDossier, cst_MOTIF_FICHIERS_IMPORT)
                If IO.File.GetLastWriteTime(l_strFichier) > l_dteFichiers Then l_dteFichiers = IO.File.GetLastWriteTime(l_strFichier)
            Next
            Return l_dteFichiers <= _oLock.Date_Dernier_Import()
        End Function

        ''' <summary>
        ''' Fermeture d'un planning en base : son verrou est rendu et sa session terminée, sauf
        ''' après une session terminée en erreur (le verrou reste, à vérifier par l'administrateur).
        ''' </summary>
        Private Sub f_Fermer_Base()
            If _oBase Is Nothing Then Exit Sub
            If Not _oLock.Session_En_Erreur Then
                _oLock.Pose_Lock(eTypeLock.Libre)
                _oLock.Termine_Session(False, String.Empty)
            End If
            _oLock.Terminer()
            _oBase = Nothing
        End Sub

#End Region

#Region "Enregistrement"

        ''' <summary>
        ''' Enregistre dans sa base les modifications du planning, s'il y tient toujours son verrou
        ''' (sinon il ne peut plus être enregistré : sa fermeture est forcée). p_blnFermeture :
        ''' dernier enregistrement avant la fermeture, qui rend le verrou et termine la session.
        ''' </summary>
        Public Function Enregistrer(ByVal p_blnFermeture As Boolean) As Boolean
            If Not f_Debut_Enregistrement("Ce planning n'est pas enregistré dans une base : utilisez « Enregistrer sous ».") Then Return False
            If Not _oLock.Get_Lock() Then
                _intCodeRetourSauvegarde = 1
                _strDerniereErreur = _oLock.ErrorMsg
                f_Message("La base du planning ne répond pas : le planning n'a pas été enregistré." & Environment.NewLine & _strDerniereErreur, MessageBoxIcon.Error)
                Return False
            End If
            If Not _oLock.Lock_Obtenu Then
                _intCodeRetourSauvegarde = -1
                _blnForcerFermeture = True
                f_Message("Le planning n'est plus réservé à votre modification (verrou perdu) : vos modifications ne peuvent pas être enregistrées et le planning va être fermé.", MessageBoxIcon.Error)
                Return False
            End If

            Dim l_dteSauvegarde As Date = _oLock.Date_Serveur
            f_Dater_Sauvegarde(l_dteSauvegarde)
            Dim l_oDonnees As New claDataPlanning(_oBase, f_DataSets(False))
            If Not f_Enregistrer_Tables(l_oDonnees, l_oDonnees.Tables_Enregistrees, False) Then
                f_Message("Le planning n'a pas été enregistré : " & _strDerniereErreur, MessageBoxIcon.Error)
                Return False
            End If
            f_Accepter_Modifications()
            Call New claImportExportFichier(_oBag, Me).lanceExport()
            _oLock.Set_Session_Date_Sauvegarde(l_dteSauvegarde)
            If p_blnFermeture Then
                _oLock.Pose_Lock(eTypeLock.Libre)
                _oLock.Termine_Session(False, String.Empty)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Ecrit le planning entier dans la base neuve p_oFileInfo (serveur\instance, nom de la
        ''' base), qui devient la sienne ; le planning y est en modification (le verrou et la
        ''' session sont ensuite pris par l'interface). DerniereErreur si la base refuse les
        ''' données (l'assistant le dit).
        ''' </summary>
        Public Function EnregistrerSous(ByVal p_oFileInfo As claFileInfo) As Boolean
            _intCodeRetourSauvegarde = 0
            _strDerniereErreur = String.Empty
            p_oFileInfo.Est_Fichier = False
            Dim l_oBase As New claDataBasePlanning(p_oFileInfo)
            Dim l_oDateServeur As Object = l_oBase.Valeur(New claRequete("SELECT GETDATE()"))
            f_Dater_Sauvegarde(If(TypeOf l_oDateServeur Is Date, CDate(l_oDateServeur), Now))
            Dim l_oDonnees As New claDataPlanning(l_oBase, f_DataSets(False))
            If Not f_Enregistrer_Tables(l_oDonnees, l_oDonnees.Tables_Enregistrees, True) Then Return False
            f_Accepter_Modifications()
            Call New claImportExportFichier(_oBag, Me).lanceExport()

            ' Un planning venu d'une autre base la quitte (verrou rendu, session terminée)
            f_Fermer_Base()
            _oBase = l_oBase
            _oFileInfo = p_oFileInfo
            _oFileInfo.IsConverted = False
            _oFichierExport = Nothing
            _blnEst_Modele = False
            _eModeSaisie = eModeSaisie.Modification
            _oLock.Initialiser(New claDataBasePlanning(p_oFileInfo))
            Return True
        End Function

        ''' <summary>
        ''' Envoie à la base les modifications des tâches et de leurs marqueurs faites par un
        ''' utilisateur en accès restreint (sans verrou) ; elles deviennent celles du planning lu.
        ''' </summary>
        Public Function Signaler_Modifications() As Boolean
            If Not f_Debut_Enregistrement("Ce planning n'est pas dans une base : ses modifications ne peuvent pas être signalées.") Then Return False

            f_Dater_Sauvegarde(_oLock.Date_Serveur)
            Dim l_colTables As New List(Of DataTable)(_dsTache.Tables.Cast(Of DataTable))
            l_colTables.Add(_dsTacheMarqueur.TACHE_MARQUEUR)
            l_colTables.Add(_dsSysRegistre.SYS_REGISTRE)
            If Not f_Enregistrer_Tables(New claDataPlanning(_oBase, f_DataSets(False)), l_colTables, False) Then
                f_Message("Les modifications n'ont pas été signalées : " & _strDerniereErreur, MessageBoxIcon.Error)
                Return False
            End If
            For Each l_oTable As DataTable In l_colTables
                l_oTable.AcceptChanges()
            Next
            _oLock.Update_Memo_Session("Signalement des modifications des tâches")
            Return True
        End Function

        ''' <summary>
        ''' Début d'un enregistrement dans la base : refusé (p_strRefus dit pourquoi) pour un
        ''' planning qui n'est pas dans une base.
        ''' </summary>
        Private Function f_Debut_Enregistrement(ByVal p_strRefus As String) As Boolean
            _intCodeRetourSauvegarde = 0
            _strDerniereErreur = String.Empty
            If _oBase IsNot Nothing Then Return True
            _intCodeRetourSauvegarde = -1
            f_Message(p_strRefus, MessageBoxIcon.Warning)
            Return False
        End Function

        ''' <summary>
        ''' Date du dernier enregistrement (et du dernier contact avec le serveur) dans le registre.
        ''' </summary>
        Private Sub f_Dater_Sauvegarde(ByVal p_dteSauvegarde As Date)
            _oSysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.DateDerniereSauvegarde, p_dteSauvegarde)
            _oSysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.DateDernierContact, p_dteSauvegarde)
        End Sub

        ''' <summary>
        ''' Ecrit les tables ; CodeRetourSauvegarde et DerniereErreur en cas d'échec.
        ''' </summary>
        Private Function f_Enregistrer_Tables(ByVal p_oDonnees As claDataPlanning, ByVal p_colTables As List(Of DataTable), ByVal p_blnTout As Boolean) As Boolean
            If p_oDonnees.Enregistrer(p_colTables, p_blnTout) Then Return True
            _intCodeRetourSauvegarde = 2
            _strDerniereErreur = p_oDonnees.ErrorMsg
            Return False
        End Function

        ''' <summary>
        ''' Le planning enregistré n'a plus de modification en attente (copies des tables
        ''' partagées comprises).
        ''' </summary>
        Private Sub f_Accepter_Modifications()
            For Each l_oDataSet As DataSet In f_DataSets(False)
                l_oDataSet.AcceptChanges()
            Next
        End Sub

#End Region

#Region "Actualisation et mode"

        ''' <summary>
        ''' Relit le planning de sa base (ou de son fichier) : les modifications en cours sont
        ''' abandonnées.
        ''' </summary>
        Public Function Actualiser() As Boolean
            _strDerniereErreur = String.Empty
            If _oBase Is Nothing Then
                If Not _oFileInfo.Est_Fichier Then
                    f_Message("Ce planning n'a pas encore été enregistré : il ne peut pas être relu.", MessageBoxIcon.Warning)
                    Return False
                End If
                Try
                    Return Ouvrir(_oFileInfo)
                Catch ex As claException
                    f_Message(_strDerniereErreur, MessageBoxIcon.Error)
                    Return False
                End Try
            End If

            f_Vider()
            Dim l_oDonnees As New claDataPlanning(_oBase, f_DataSets(False))
            If Not l_oDonnees.Charger() Then
                _strDerniereErreur = l_oDonnees.ErrorMsg
                f_Message("Le planning n'a pas pu être relu : " & _strDerniereErreur, MessageBoxIcon.Error)
                Return False
            End If
            f_Initialiser_Utilisateurs()
            Return True
        End Function

        ''' <summary>
        ''' Prend le planning en modification : son verrou doit être libre (un détenteur est prévenu
        ''' de la demande, le planning restant en consultation) et l'utilisateur avoir le droit de
        ''' modifier. False seulement si la base ne répond plus (le planning doit être fermé).
        ''' </summary>
        Public Function Basculer_Mode_Modification() As Boolean
            _strDerniereErreur = String.Empty
            If _oBase Is Nothing Then Return True
            If Not _oUtilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Modification) Then
                f_Message("Vos droits ne vous permettent pas de modifier ce planning.", MessageBoxIcon.Information)
                Return True
            End If
            If Not _oLock.Get_Lock() Then Return f_Perte_Base()
            If _oLock.Lock_Disponible AndAlso _oLock.Pose_Lock(eTypeLock.Utilisation) Then
                If Not _oLock.Demarrage_Session(eTypeSession.Modification) Then Return f_Perte_Base()
                _eModeSaisie = eModeSaisie.Modification
                Return True
            End If

            ' Verrou pris ailleurs (ou juste avant nous) : relu pour le dire
            If Not _oLock.Get_Lock() Then Return f_Perte_Base()
            If _oLock.Lock_Courant.Type_Lock = eTypeLock.Maintenance Then
                f_Message("Le planning est en maintenance : il reste en consultation.", MessageBoxIcon.Information)
            Else
                _oLock.Signaler_Tentative_Acces()
                Dim l_oDetenteur As claUser = _colUtilisateurs.Find(_oLock.Lock_Courant.Id_User)
                f_Message(String.Format("Le planning est en cours de modification par {0} sur le poste {1} : il reste en consultation. Votre demande lui est signalée.", _
                                        If(l_oDetenteur Is Nothing, "un autre utilisateur", (l_oDetenteur.Prenom & " " & l_oDetenteur.Nom).Trim), _oLock.Lock_Courant.Machine_Name), MessageBoxIcon.Information)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Passe le planning en consultation : son verrou est rendu (les demandeurs en sont
        ''' prévenus) et les modifications non enregistrées abandonnées. False si la base ne
        ''' répond plus.
        ''' </summary>
        Public Function Basculer_Mode_Consultation() As Boolean
            _strDerniereErreur = String.Empty
            If _oBase Is Nothing Then Return True
            If Not _oLock.Pose_Lock(eTypeLock.Libre) Then Return f_Perte_Base()
            If Not _oLock.Demarrage_Session(eTypeSession.Consultation) Then Return f_Perte_Base()
            For Each l_oDataSet As DataSet In f_DataSets(False)
                l_oDataSet.RejectChanges()
            Next
            _colModifTache.Clear()
            _colModifLiens.Clear()
            _eModeSaisie = eModeSaisie.Consultation
            Return True
        End Function

        Private Function f_Perte_Base() As Boolean
            _strDerniereErreur = _oLock.ErrorMsg
            Return False
        End Function

#End Region

    End Class

End Namespace
