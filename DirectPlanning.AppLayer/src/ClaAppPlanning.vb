Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Le planning ouvert : ses datasets, son registre, ses utilisateurs, son historique et son
    ''' état. Un planning naît en mémoire (Nouveau) ou s'ouvre d'un fichier .dpl2 / .mdpl2 / .dpl
    ''' (Ouvrir) ; les plannings en base passent par les extensions de ClaAppPlanning.Base.vb.
    ''' </summary>
    Partial Public Class ClaAppPlanning
        Implements IDisposable

#Region "Enumérations"

        ''' <summary>Mise à jour des alertes par l'automate de planification.</summary>
        Public Enum ePlanif_MajAlertes
            Non = 0
            Oui = 1
            ' Alertes mises à jour sans le cas de complétion des tâches
            SansCasCompletion = 2
            ' Autres orthographes des appelants
            Aucune = Non
            Pas_De_Majalerte = Non
            All = Oui
            Planif_Avec_AlerteS = Oui
            AVEC_MAJ_ALERTES = Oui
            AvecAlertes = Oui
        End Enum

        ''' <summary>Historisation des changements faits par l'automate de planification.</summary>
        Public Enum ePlanif_Historisation
            Non = 0
            Oui = 1
            ' Chaque tâche replanifiée est historisée
            Detaillee = 2
            ' Autres orthographes des appelants
            Aucune = Non
            SansHistorisation = Non
            Pas_d_historique = Non
            Planif_Avec_Historisation = Oui
            AVEC = Oui
            HistoAll = Detaillee
        End Enum

        ''' <summary>Activation des tâches par l'automate de planification.</summary>
        Public Enum ePlanif_ActivationManuelle
            Non = 0
            Oui = 1
            ' Activation sans avance ni arrêt des tâches
            SansAvance_SansArret = 2
            ' Activation des seules tâches non planifiées
            NonPlanifies = 3
            ' Autres orthographes des appelants
            SANS = Non
            Planif_Sans_ActivationManuelle = Non
            Ne_Pas_Activer_Taches = Non
            SansBlocageAPlanifier = Non
            Actif = Oui
        End Enum

        ''' <summary>Vérification des tâches verrouillées par l'automate de planification.</summary>
        Public Enum ePlanif_VerifVerrouillees
            Non = 0
            Oui = 1
            ' Autres orthographes des appelants
            SANS = Non
            NonPlanifies = Non
            SansVerifVerrou = Non
            NonVerifier = Non
            NonVerouille = Non
            Taches_Verrouillees_Déjà_Verifiee = Non
            Verrouillees = Oui
            Planif_Avec_VerifVerrouillees = Oui
        End Enum

        ''' <summary>Nature de la sélection de tâches du Gantt.</summary>
        Public Enum eSelectionTache
            Aucune = 0
            Unique = 1
            Multiple = 2
        End Enum

        ''' <summary>Actions du Gantt demandées par le planning (numéro d'échelle de temps).</summary>
        Public Enum eActionXGantt
            Increase_Time_Scale = 4
        End Enum

#End Region

#Region "Variables"

        ' Clé du registre sous laquelle le type du planning est rangé
        Private Const cst_CLE_TYPE_PLANNING As String = "TYPE_PLANNING"

        Private _oBag As claBag

        Private _dsActivite As New dsActivite
        Private _dsActiviteRessource As New dsActiviteRessource
        Private _dsActiviteRessourceCadence As New dsActiviteRessourceCadence
        Private _dsActiviteRessourceReglage As New dsActiviteRessourceReglage
        Private _dsActiviteFamilleRessource As New dsActivite_Famille_Ressource
        Private _dsCalendrier As New dsCalendrier
        Private _dsConfigElementTechnique As New dsConfigElementTechnique
        Private _dsConfigEntite As New dsConfigEntite
        Private _dsConfigMarqueur As New dsConfigMarqueur
        Private _dsElementTechnique As New dsElementTechnique
        Private _dsEntite As New dsEntite
        Private _dsGroupeRessource As New dsGroupeRessource
        Private _dsLien As New dsLien
        Private _dsListeParametrable As New dsListeParametrable
        Private _dsMatriceTransition As New dsMatriceTransition
        Private _dsModeAffichage As New dsModeAffichage
        Private _dsModeAffichageRessource As New dsModeAffichageRessource
        Private _dsRessource As New dsRessource
        Private _dsSysUser As New dsSysUser
        Private _dsTache As New dsTache
        Private _dsTacheMarqueur As New dsTacheMarqueur
        Private _dsUniteOeuvre As New dsUniteOeuvre
        Private _dsCopieTache As New dsTache
        Private _dsCopieLien As New dsLien
        Private _dsCopieTacheMarqueur As New dsTacheMarqueur
        Private _dsSysRegistre As New dsSYS_REGISTRE

        Private _oSysRegistre As SysRegistre
        Private _oHistorique As claAppHistoriquePlanning
        Private _oFileInfo As New claFileInfo
        Private _oFichierExport As claFichierDP
        Private _colUtilisateurs As New claCollectionUtilisateur
        Private _oUtilisateur_Courant As claUser
        Private _colModifTache As New claColModifTache
        Private _colModifLiens As New List(Of claModifLien)
        Private _oTache_Courante As dsTache.TACHERow

        Private _eModeSaisie As eModeSaisie = eModeSaisie.Aucun
        Private _eStatut As eStatutPlanning = eStatutPlanning.Aucun
        Private _blnEst_Ouvert As Boolean
        Private _blnEst_Modele As Boolean
        Private _blnForcerFermeture As Boolean
        Private _intCodeRetourOuverture As Integer
        Private _strDerniereErreur As String = String.Empty
        Private _blnDispose As Boolean

#End Region

#Region "Evènements"

        Public Event Message(ByRef sender As Object, ByRef e As EventMessage)
        Public Event Evt_Afficher_Fenetre_Apropos(ByRef sender As Object, ByRef e As EventArgs)
        Public Event Evt_Afficher_Selection_ModeAffichage(ByRef sender As Object, ByRef e As EventModeAffichage)
        Public Event Evt_Fermer_Planning()
        Public Event Fin_AidePlannification(ByRef sender As Object, ByRef e As EventArgs)
        Public Event Import_DataSetSuivant(ByVal e As CalreVo.Data.DataScriptEventArg)
        Public Event Import_Max_Datasets(ByVal e As CalreVo.Data.DataScriptEventArg)
        Public Event Import_RAZ(ByVal e As CalreVo.Data.DataScriptEventArg)

#End Region

#Region "Constructeur / Dispose"

        Public Sub New(ByVal p_oBag As claBag)
            _oBag = p_oBag
            _oSysRegistre = New SysRegistre(_dsSysRegistre)
            _oHistorique = New claAppHistoriquePlanning(Me)
            AddHandler _oBag.Licence.Session_Arretee, AddressOf f_Licence_Session_Arretee
        End Sub

        ''' <summary>
        ''' Ferme le planning (sans contrôle) et libère ses données.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _blnDispose Then Exit Sub
            _blnDispose = True
            RemoveHandler _oBag.Licence.Session_Arretee, AddressOf f_Licence_Session_Arretee
            If _blnEst_Ouvert Then Fermer(True)
            For Each l_oDataSet As DataSet In f_DataSets(True)
                l_oDataSet.Dispose()
            Next
        End Sub

#End Region

#Region "Datasets"

        Public ReadOnly Property dsActivite() As dsActivite
            Get
                Return _dsActivite
            End Get
        End Property

        Public ReadOnly Property dsActiviteRessource() As dsActiviteRessource
            Get
                Return _dsActiviteRessource
            End Get
        End Property

        Public ReadOnly Property dsActiviteRessourceCadence() As dsActiviteRessourceCadence
            Get
                Return _dsActiviteRessourceCadence
            End Get
        End Property

        Public ReadOnly Property dsActiviteRessourceReglage() As dsActiviteRessourceReglage
            Get
                Return _dsActiviteRessourceReglage
            End Get
        End Property

        ''' <summary>
        ''' Familles de machines compatibles de chaque opération (rattachées par COD_ACTIVITE).
        ''' </summary>
        Public ReadOnly Property dsActiviteFamilleRessource() As dsActivite_Famille_Ressource
            Get
                Return _dsActiviteFamilleRessource
            End Get
        End Property

        Public ReadOnly Property dsCalendrier() As dsCalendrier
            Get
                Return _dsCalendrier
            End Get
        End Property

        Public ReadOnly Property dsConfigElementTechnique() As dsConfigElementTechnique
            Get
                Return _dsConfigElementTechnique
            End Get
        End Property

        Public ReadOnly Property dsConfigEntite() As dsConfigEntite
            Get
                Return _dsConfigEntite
            End Get
        End Property

        Public ReadOnly Property dsConfigMarqueur() As dsConfigMarqueur
            Get
                Return _dsConfigMarqueur
            End Get
        End Property

        Public ReadOnly Property dsElementTechnique() As dsElementTechnique
            Get
                Return _dsElementTechnique
            End Get
        End Property

        Public ReadOnly Property dsEntite() As dsEntite
            Get
                Return _dsEntite
            End Get
        End Property

        Public ReadOnly Property dsGroupeRessource() As dsGroupeRessource
            Get
                Return _dsGroupeRessource
            End Get
        End Property

        Public ReadOnly Property dsLien() As dsLien
            Get
                Return _dsLien
            End Get
        End Property

        Public ReadOnly Property dsListeParametrable() As dsListeParametrable
            Get
                Return _dsListeParametrable
            End Get
        End Property

        Public ReadOnly Property dsMatriceTransition() As dsMatriceTransition
            Get
                Return _dsMatriceTransition
            End Get
        End Property

        Public ReadOnly Property dsModeAffichage() As dsModeAffichage
            Get
                Return _dsModeAffichage
            End Get
        End Property

        Public ReadOnly Property dsModeAffichageRessource() As dsModeAffichageRessource
            Get
                Return _dsModeAffichageRessource
            End Get
        End Property

        Public ReadOnly Property dsRessource() As dsRessource
            Get
                Return _dsRessource
            End Get
        End Property

        Public ReadOnly Property dsSysUser() As dsSysUser
            Get
                Return _dsSysUser
            End Get
        End Property

        Public ReadOnly Property dsTache() As dsTache
            Get
                Return _dsTache
            End Get
        End Property

        Public ReadOnly Property dsTacheMarqueur() As dsTacheMarqueur
            Get
                Return _dsTacheMarqueur
            End Get
        End Property

        Public ReadOnly Property dsUniteOeuvre() As dsUniteOeuvre
            Get
                Return _dsUniteOeuvre
            End Get
        End Property

        ''' <summary>
        ''' Registre système du planning (lignes SYS_REGISTRE lues par SysRegistre).
        ''' </summary>
        Public ReadOnly Property dsSysRegistre() As dsSYS_REGISTRE
            Get
                Return _dsSysRegistre
            End Get
        End Property

        ''' <summary>
        ''' Tampon des tâches copiées (jamais écrit dans un fichier).
        ''' </summary>
        <DatasetVideAttibut()> _
        Public ReadOnly Property dsCopieTache() As dsTache
            Get
                Return _dsCopieTache
            End Get
        End Property

        <DatasetVideAttibut()> _
        Public ReadOnly Property dsCopieLien() As dsLien
            Get
                Return _dsCopieLien
            End Get
        End Property

        <DatasetVideAttibut()> _
        Public ReadOnly Property dsCopieTacheMarqueur() As dsTacheMarqueur
            Get
                Return _dsCopieTacheMarqueur
            End Get
        End Property

        ''' <summary>
        ''' Les datasets du planning, tampons de copie compris ou non.
        ''' </summary>
        Private Function f_DataSets(ByVal p_blnAvecCopies As Boolean) As List(Of DataSet)
            Dim l_col As New List(Of DataSet)(New DataSet() { _
                _dsSysRegistre, _dsSysUser, _dsCalendrier, _dsUniteOeuvre, _dsGroupeRessource, _dsRessource, _
                _dsActivite, _dsActiviteRessource, _dsActiviteRessourceCadence, _dsActiviteRessourceReglage, _dsActiviteFamilleRessource, _
                _dsConfigEntite, _dsEntite, _dsConfigElementTechnique, _dsElementTechnique, _dsMatriceTransition, _
                _dsConfigMarqueur, _dsModeAffichage, _dsModeAffichageRessource, _dsListeParametrable, _
                _dsTache, _dsLien, _dsTacheMarqueur})
            If p_blnAvecCopies Then l_col.AddRange(New DataSet() {_dsCopieTache, _dsCopieLien, _dsCopieTacheMarqueur})
            Return l_col
        End Function

#End Region

#Region "Etat du planning"

        Public ReadOnly Property SysRegistre() As SysRegistre
            Get
                Return _oSysRegistre
            End Get
        End Property

        Public ReadOnly Property Historique() As claAppHistoriquePlanning
            Get
                Return _oHistorique
            End Get
        End Property

        Public ReadOnly Property FileInfo() As claFileInfo
            Get
                Return _oFileInfo
            End Get
        End Property

        ''' <summary>
        ''' En-tête du fichier chargé (Nothing pour un planning qui ne vient pas d'un fichier).
        ''' </summary>
        Public ReadOnly Property FichierExport() As claFichierDP
            Get
                Return _oFichierExport
            End Get
        End Property

        Public ReadOnly Property Est_Ouvert() As Boolean
            Get
                Return _blnEst_Ouvert
            End Get
        End Property

        ''' <summary>
        ''' Planning chargé d'un modèle (.mdpl2).
        ''' </summary>
        Public Property Est_Modele() As Boolean
            Get
                Return _blnEst_Modele
            End Get
            Set(ByVal value As Boolean)
                _blnEst_Modele = value
            End Set
        End Property

        ''' <summary>
        ''' Planning de démonstration (drapeau du registre).
        ''' </summary>
        Public ReadOnly Property Planning_Demonstration() As Boolean
            Get
                Return CBool(_oSysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.FlagPlanningDemo_DP7))
            End Get
        End Property

        Public Property Statut() As eStatutPlanning
            Get
                Return _eStatut
            End Get
            Set(ByVal value As eStatutPlanning)
                _eStatut = value
            End Set
        End Property

        Public Property ModeSaisie() As eModeSaisie
            Get
                Return _eModeSaisie
            End Get
            Set(ByVal value As eModeSaisie)
                _eModeSaisie = value
            End Set
        End Property

        ''' <summary>
        ''' Type du planning, rangé dans son registre (Industrie sans indication).
        ''' </summary>
        Public Property Type_Planning() As eTypePlanning
            Get
                Dim l_intType As Integer
                If Integer.TryParse(CStr(_oSysRegistre.f_Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, cst_CLE_TYPE_PLANNING, False)), l_intType) _
                   AndAlso [Enum].IsDefined(GetType(eTypePlanning), l_intType) Then
                    Return CType(l_intType, eTypePlanning)
                End If
                Return eTypePlanning.Industrie
            End Get
            Set(ByVal value As eTypePlanning)
                _oSysRegistre.f_Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, cst_CLE_TYPE_PLANNING, CInt(value), False)
            End Set
        End Property

        Public ReadOnly Property Mode_Service() As Boolean
            Get
                Return Type_Planning = eTypePlanning.Service
            End Get
        End Property

        ''' <summary>
        ''' L'utilisateur courant n'a qu'un accès en modification restreinte.
        ''' </summary>
        Public ReadOnly Property Acces_Restreint() As Boolean
            Get
                Return _oUtilisateur_Courant IsNot Nothing AndAlso _oUtilisateur_Courant.Test_Acces_Restreint
            End Get
        End Property

        ''' <summary>
        ''' Code de la dernière ouverture : 0 si elle a réussi, négatif sinon.
        ''' </summary>
        Public ReadOnly Property CodeRetourOuverture() As Integer
            Get
                Return _intCodeRetourOuverture
            End Get
        End Property

        Public ReadOnly Property DerniereErreur() As String
            Get
                Return _strDerniereErreur
            End Get
        End Property

        ''' <summary>
        ''' Le planning doit être refermé même si l'utilisateur a renoncé à la fermeture (il ne
        ''' peut plus être enregistré).
        ''' </summary>
        Public ReadOnly Property ForcerFermeture() As Boolean
            Get
                Return _blnForcerFermeture
            End Get
        End Property

        ''' <summary>
        ''' Vrai si une donnée du planning a changé depuis son ouverture ou son dernier
        ''' enregistrement.
        ''' </summary>
        Public Function HasChanges() As Boolean
            For Each l_oDataSet As DataSet In f_DataSets(False)
                If l_oDataSet.HasChanges Then Return True
            Next
            Return False
        End Function

#End Region

#Region "Création en mémoire"

        ''' <summary>
        ''' Nouveau planning vide du type donné, en création, avec son utilisateur courant.
        ''' </summary>
        Public Sub Nouveau(ByVal p_eType As eTypePlanning)
            If Not [Enum].IsDefined(GetType(eTypePlanning), p_eType) Then
                Throw New claException("Type de planning inconnu : " & CInt(p_eType).ToString, "ClaAppPlanning.Nouveau")
            End If
            f_Vider()
            Type_Planning = p_eType
            _oFileInfo = New claFileInfo
            _oFichierExport = Nothing
            _blnEst_Modele = False
            _eModeSaisie = eModeSaisie.Creation
            _blnEst_Ouvert = True
            f_Initialiser_Utilisateurs()
        End Sub

        ''' <summary>
        ''' Prépare le planning en mémoire pour l'affichage : utilisateurs et utilisateur courant,
        ''' historique et listes de modifications vides. Un planning qui n'était pas ouvert le
        ''' devient, vide.
        ''' </summary>
        Public Sub Initialisation_Memoire()
            If Not _blnEst_Ouvert Then
                _eModeSaisie = eModeSaisie.Creation
                _blnEst_Ouvert = True
            End If
            _oHistorique.Effacer_Tout()
            _colModifTache.Clear()
            _colModifLiens.Clear()
            ClearCopie()
            _oTache_Courante = Nothing
            f_Initialiser_Utilisateurs()
        End Sub

        ''' <summary>
        ''' Recopie des données chargées d'un modèle dans le nouveau planning : chaque
        ''' enregistrement devient un enregistrement à créer, pour que le planning soit enregistré
        ''' en entier.
        ''' </summary>
        Public Sub Recopie_Datasets()
            For Each l_oDataSet As DataSet In f_DataSets(False)
                For Each l_oTable As DataTable In l_oDataSet.Tables
                    For Each l_oRow As DataRow In l_oTable.Rows
                        If l_oRow.RowState = DataRowState.Unchanged Then l_oRow.SetAdded()
                    Next
                Next
            Next
            _oFichierExport = Nothing
            _oFileInfo.IsConverted = False
        End Sub

#End Region

#Region "Fermeture"

        ''' <summary>
        ''' Ferme le planning : ses données, son historique et ses utilisateurs sont vidés.
        ''' p_blnForcer : fermeture sans contrôle (planning qui ne peut plus être enregistré).
        ''' </summary>
        Public Sub Fermer(ByVal p_blnForcer As Boolean)
            If p_blnForcer Then _blnForcerFermeture = True
            f_Fermer_Base()
            f_Vider()
            _oFichierExport = Nothing
            _oUtilisateur_Courant = Nothing
            _blnEst_Ouvert = False
            _blnEst_Modele = False
            _eModeSaisie = eModeSaisie.Aucun
            _eStatut = eStatutPlanning.Aucun
        End Sub

        ''' <summary>
        ''' Fin des sauvegardes du planning avant sa fermeture : plus aucune n'est attendue, les
        ''' modifications en attente d'affichage sont oubliées.
        ''' </summary>
        Public Sub FinSauvegarde()
            _colModifTache.Clear()
            _colModifLiens.Clear()
            ClearCopie()
            _eStatut = eStatutPlanning.Fin
        End Sub

        ''' <summary>
        ''' Copie de secours du planning (après une erreur) : un .dpl2 dans le dossier temporaire.
        ''' Rend son chemin, ou une chaîne vide si elle n'a pas pu être écrite.
        ''' </summary>
        Public Function Enregistrer_BackupErreur() As String
            Dim l_strFichier As String = IO.Path.Combine(IO.Path.GetTempPath(), "DirectPlanning-Backup." & Now.ToString("yyyy.MM.dd-HH.mm.ss") & ".dpl2")
            Dim l_oFichier As New claFichierDP(Me)
            l_oFichier.Type_Fichier = CInt(eTypeFichier.Export).ToString
            l_oFichier.Titre_Document = CStr(_oSysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.NomPlanning))
            l_oFichier.Base_Origine = _oFileInfo.DataBaseName
            l_oFichier.Machine_Origine = _oFileInfo.HostName
            l_oFichier.Version_Base = CStr(_oSysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.VersionPlanning))
            l_oFichier.Version_Logicielle = Application.ProductVersion
            l_oFichier.Description = _oFileInfo.Nom_Courant
            l_oFichier.Date_Creation_Fichier = Now.ToString("dd/MM/yyyy HH:mm")
            If Not l_oFichier.Sauvegarde(l_strFichier) Then
                _strDerniereErreur = l_oFichier.Message_Erreur
                Return String.Empty
            End If
            Return l_strFichier
        End Function

        ''' <summary>
        ''' Vide les datasets, le registre, l'historique et les listes du planning.
        ''' </summary>
        Private Sub f_Vider()
            For Each l_oDataSet As DataSet In f_DataSets(True)
                l_oDataSet.Clear()
                l_oDataSet.AcceptChanges()
            Next
            _oHistorique.Effacer_Tout()
            _colModifTache.Clear()
            _colModifLiens.Clear()
            _colUtilisateurs.Clear()
            _oTache_Courante = Nothing
        End Sub

#End Region

#Region "Type de planning"

        ''' <summary>
        ''' Type le plus simple capable de gérer les données présentes : Industrie s'il y a des
        ''' éléments techniques, des temps de transition, des réglages ou des quantités réalisées,
        ''' Projet s'il y a des états d'avancement ou des temps de passage réalisés, Service sinon.
        ''' p_strMessage dit ce qui impose le type.
        ''' </summary>
        Public Function Controle_Type_Courant(ByRef p_strMessage As String) As eTypePlanning
            Dim l_colIndustrie As New List(Of String)
            Dim l_colProjet As New List(Of String)

            If _oSysRegistre.Mode_Temps_Transition Then l_colIndustrie.Add("temps de transition")
            If _dsElementTechnique.ELEMENT_TECHNIQUE.Select("", "", DataViewRowState.CurrentRows).Length > 0 Then l_colIndustrie.Add("éléments techniques")
            For Each l_oTache As dsTache.TACHERow In _dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows)
                If Not l_oTache.IsDUREE_TRANSITIONNull AndAlso l_oTache.DUREE_TRANSITION > 0 Then f_Ajouter_Raison(l_colIndustrie, "temps de transition")
                If Not l_oTache.IsDUREE_REGLAGE_REALISEENull AndAlso l_oTache.DUREE_REGLAGE_REALISEE > 0 Then f_Ajouter_Raison(l_colIndustrie, "temps de réglage réalisés")
                If Not l_oTache.IsQTE_REALISEENull AndAlso l_oTache.QTE_REALISEE > 0 Then f_Ajouter_Raison(l_colIndustrie, "quantités réalisées")
                If Not l_oTache.IsDUREE_PASSAGE_REALISEENull AndAlso l_oTache.DUREE_PASSAGE_REALISEE > 0 Then f_Ajouter_Raison(l_colProjet, "temps de passage réalisés")
                If Not l_oTache.IsDEGRE_AVANCEMENTNull AndAlso l_oTache.DEGRE_AVANCEMENT > 0 Then f_Ajouter_Raison(l_colProjet, "états d'avancement")
            Next

            If l_colIndustrie.Count > 0 Then
                p_strMessage = "Le planning utilise : " & String.Join(", ", l_colIndustrie.ToArray) & "."
                Return eTypePlanning.Industrie
            ElseIf l_colProjet.Count > 0 Then
                p_strMessage = "Le planning utilise : " & String.Join(", ", l_colProjet.ToArray) & "."
                Return eTypePlanning.Projet
            End If
            p_strMessage = String.Empty
            Return eTypePlanning.Service
        End Function

        ''' <summary>
        ''' Vrai si le planning peut passer au type donné sans perdre de données : le type doit
        ''' gérer au moins ce que les données demandent.
        ''' </summary>
        Public Function Controle_Changement_Type(ByVal p_eType As eTypePlanning) As Boolean
            Dim l_strMessage As String = String.Empty
            Dim l_eTypeMinimal As eTypePlanning = Controle_Type_Courant(l_strMessage)
            If CInt(p_eType) > CInt(l_eTypeMinimal) Then
                _strDerniereErreur = l_strMessage
                Return False
            End If
            Return True
        End Function

        Private Shared Sub f_Ajouter_Raison(ByVal p_colRaisons As List(Of String), ByVal p_strRaison As String)
            If Not p_colRaisons.Contains(p_strRaison) Then p_colRaisons.Add(p_strRaison)
        End Sub

#End Region

#Region "Utilisateurs"

        ''' <summary>
        ''' Utilisateur connecté au planning.
        ''' </summary>
        Public ReadOnly Property Utilisateur_Courant() As claUser
            Get
                Return _oUtilisateur_Courant
            End Get
        End Property

        Public ReadOnly Property Collection_Utilisateur() As claCollectionUtilisateur
            Get
                Return _colUtilisateurs
            End Get
        End Property

        ''' <summary>
        ''' Reconstruit les utilisateurs depuis dsSysUser ; l'utilisateur courant est repris par
        ''' son identifiant.
        ''' </summary>
        Public Sub RechargeListe_Utilisateurs()
            Dim l_intIdCourant As Integer = -1
            If _oUtilisateur_Courant IsNot Nothing Then l_intIdCourant = _oUtilisateur_Courant.Identifiant
            _colUtilisateurs.Clear()
            For Each l_oRow As dsSysUser.SYS_USERRow In _dsSysUser.SYS_USER.Select("", "ID_USER", DataViewRowState.CurrentRows)
                Dim l_oUser As New claUser(_oBag, l_oRow)
                l_oUser.EstCourant(Me)
                _colUtilisateurs.Add(l_oUser)
            Next
            If l_intIdCourant >= 0 AndAlso _colUtilisateurs.Find(l_intIdCourant) IsNot Nothing Then
                _oUtilisateur_Courant = _colUtilisateurs.Find(l_intIdCourant)
            End If
        End Sub

        ''' <summary>
        ''' Ecrit dans le registre du planning les préférences de l'utilisateur courant.
        ''' </summary>
        Public Sub EnregistrerPreferencesUtilisateur()
            If _oUtilisateur_Courant IsNot Nothing Then _oUtilisateur_Courant.Enregistrer_Preferences()
        End Sub

        ''' <summary>
        ''' Utilisateurs du planning et utilisateur courant : celui dont l'identifiant de connexion
        ''' est celui du sac, sinon l'administrateur (un planning fichier s'ouvre sans connexion).
        ''' Sans utilisateur dans le planning, un administrateur hors table en tient lieu. Si
        ''' l'utilisateur n'a pas de mode d'affichage par défaut, l'interface est invitée à en
        ''' choisir un.
        ''' </summary>
        Private Sub f_Initialiser_Utilisateurs()
            _oUtilisateur_Courant = Nothing
            RechargeListe_Utilisateurs()
            If _oBag.LoginUser.Length > 0 Then _oUtilisateur_Courant = _colUtilisateurs.FindByLogin(_oBag.LoginUser)
            If _oUtilisateur_Courant Is Nothing Then _oUtilisateur_Courant = _colUtilisateurs.Find(0)
            If _oUtilisateur_Courant Is Nothing Then
                Dim l_oAdmin As dsSysUser.SYS_USERRow = _dsSysUser.SYS_USER.NewSYS_USERRow
                f_Remplir_Administrateur(l_oAdmin, String.Empty)
                _oUtilisateur_Courant = New claUser(_oBag, l_oAdmin)
                _oUtilisateur_Courant.EstCourant(Me)
            End If

            With _oUtilisateur_Courant.Enregistrement
                If .RowState <> DataRowState.Detached AndAlso _dsModeAffichage.MODE_AFFICHAGE.Rows.Count > 0 _
                   AndAlso (.IsID_MODE_AFFICHAGE_DEFAUTNull OrElse _dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(.ID_MODE_AFFICHAGE_DEFAUT) Is Nothing) Then
                    Dim l_oArgs As New EventModeAffichage(CInt(_dsModeAffichage.MODE_AFFICHAGE.Rows(0)("ID_MODE_AFFICHAGE")))
                    RaiseEvent Evt_Afficher_Selection_ModeAffichage(Me, l_oArgs)
                    If _dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(l_oArgs.intModeAffichage) IsNot Nothing Then
                        .ID_MODE_AFFICHAGE_DEFAUT = l_oArgs.intModeAffichage
                    End If
                End If
            End With
        End Sub

        ''' <summary>
        ''' Administrateur du planning (identifiant 0, tous les privilèges, super-utilisateur).
        ''' </summary>
        Private Sub f_Remplir_Administrateur(ByVal p_oRow As dsSysUser.SYS_USERRow, ByVal p_strPassword As String)
            p_oRow.ID_USER = 0
            p_oRow.LOGIN = "admin"
            p_oRow.PASSWORD = p_strPassword
            p_oRow.NOM = "Administrateur"
            p_oRow.PRENOM = String.Empty
            p_oRow.EMAIL = String.Empty
            p_oRow.FLAG_ACTIF = True
            p_oRow.PRIVILEGES = 31
            p_oRow.NIVEAU_ACCES_PLANNING = eNiveauAccesUtilisateur.Super_Utilisateur
            p_oRow.ID_MODE_AFFICHAGE_DEFAUT = 1
        End Sub

#End Region

#Region "Tâches et modifications"

        ''' <summary>
        ''' Tâche sélectionnée dans le Gantt (Nothing sans sélection unique).
        ''' </summary>
        Public ReadOnly Property Tache_Courante() As dsTache.TACHERow
            Get
                Return _oTache_Courante
            End Get
        End Property

        Public Sub Selectionner_Tache(ByVal p_oTache As dsTache.TACHERow)
            _oTache_Courante = p_oTache
        End Sub

        ''' <summary>
        ''' La tâche que vient de créer la classe de gestion devient la tâche courante.
        ''' </summary>
        Public Sub Nouvelle_Tache(ByVal p_oGestion As claAppGestionRoot)
            _oTache_Courante = CType(p_oGestion.Enregistrement, dsTache.TACHERow)
        End Sub

        ''' <summary>
        ''' Tâches modifiées en attente d'affichage.
        ''' </summary>
        Public ReadOnly Property ColModifTache() As claColModifTache
            Get
                Return _colModifTache
            End Get
        End Property

        Public ReadOnly Property ColModifLiens() As List(Of claModifLien)
            Get
                Return _colModifLiens
            End Get
        End Property

        Public Sub ClearColModifTache()
            _colModifTache.Clear()
        End Sub

        ''' <summary>
        ''' Vide les tampons de copie (tâches, liens, marqueurs).
        ''' </summary>
        Public Sub ClearCopie()
            _dsCopieTache.Clear()
            _dsCopieLien.Clear()
            _dsCopieTacheMarqueur.Clear()
        End Sub

        ''' <summary>
        ''' Les ressources ont changé : leurs tâches sont à redessiner (toutes les tâches avec
        ''' p_blnToutes, sinon celles des ressources modifiées depuis le dernier enregistrement).
        ''' </summary>
        Public Sub f_Dataset_Ressource_Modifier(ByVal p_blnToutes As Boolean)
            Dim l_colRessources As New List(Of String)
            For Each l_oRessource As dsRessource.RESSOURCERow In _dsRessource.RESSOURCE.Rows
                If l_oRessource.RowState = DataRowState.Added OrElse l_oRessource.RowState = DataRowState.Modified Then l_colRessources.Add(l_oRessource.COD_RESSOURCE)
            Next
            For Each l_oTache As dsTache.TACHERow In _dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows)
                If p_blnToutes OrElse (Not l_oTache.IsCOD_RESSOURCENull AndAlso l_colRessources.Contains(l_oTache.COD_RESSOURCE)) Then
                    Dim l_oModif As New claModifTache(l_oTache.ID_TACHE)
                    l_oModif.ModifLignes = True
                    _colModifTache.Add(l_oModif)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Couleur (colonne 0, 0 = pas de marqueur) et motif (colonne 1) des dix marqueurs de la
        ''' tâche, selon la configuration de chaque marqueur et l'état du marqueur de la tâche.
        ''' </summary>
        Public Function GetCouleursMotifsMarqueurs_ByIdTache(ByVal p_intIdTache As Integer) As String(,)
            Dim l_tabResultat(9, 1) As String
            For l_intIndex As Integer = 0 To 9
                l_tabResultat(l_intIndex, 0) = "0"
                l_tabResultat(l_intIndex, 1) = String.Empty
                Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = _dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(l_intIndex + 1)
                Dim l_oMarqueur As dsTacheMarqueur.TACHE_MARQUEURRow = _dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHENUM_MARQUEUR(p_intIdTache, l_intIndex + 1)
                If l_oConfig Is Nothing OrElse l_oMarqueur Is Nothing Then Continue For
                If Not l_oConfig.IsFLAG_ACTIFNull AndAlso Not l_oConfig.FLAG_ACTIF Then Continue For

                If Not l_oMarqueur.IsFLAG_ACTIFNull AndAlso Not l_oMarqueur.FLAG_ACTIF Then
                    ' Marqueur inactif : couleur d'inactivité s'il reste visible
                    If Not l_oConfig.IsFLAG_INACTIF_VISIBLENull AndAlso l_oConfig.FLAG_INACTIF_VISIBLE Then
                        l_tabResultat(l_intIndex, 0) = f_Entier(l_oConfig, "COULEUR_INACTIF")
                        l_tabResultat(l_intIndex, 1) = "0"
                    End If
                ElseIf Not l_oMarqueur.IsNUM_ALERTE_MARQUEURNull AndAlso l_oMarqueur.NUM_ALERTE_MARQUEUR > 0 Then
                    l_tabResultat(l_intIndex, 0) = f_Entier(l_oConfig, "COULEUR_ALERTE")
                    l_tabResultat(l_intIndex, 1) = "0"
                ElseIf Not l_oConfig.IsTYPE_MARQUEURNull AndAlso l_oConfig.TYPE_MARQUEUR = claAppGestionTacheMarqueur.TYPE_SIMPLE Then
                    l_tabResultat(l_intIndex, 0) = f_Entier(l_oConfig, "COULEUR_SIMPLE")
                    l_tabResultat(l_intIndex, 1) = f_Entier(l_oConfig, "MOTIF_SIMPLE")
                ElseIf (Not l_oMarqueur.IsNUM_ETATNull AndAlso l_oMarqueur.NUM_ETAT > 0) OrElse (Not l_oMarqueur.IsRECEPTION_ELEMENTNull AndAlso l_oMarqueur.RECEPTION_ELEMENT) Then
                    l_tabResultat(l_intIndex, 0) = f_Entier(l_oConfig, "COULEUR_ETAT_1")
                    l_tabResultat(l_intIndex, 1) = f_Entier(l_oConfig, "MOTIF_ETAT_1")
                Else
                    l_tabResultat(l_intIndex, 0) = f_Entier(l_oConfig, "COULEUR_ETAT")
                    l_tabResultat(l_intIndex, 1) = f_Entier(l_oConfig, "MOTIF_ETAT")
                End If
            Next
            Return l_tabResultat
        End Function

        Private Shared Function f_Entier(ByVal p_oRow As DataRow, ByVal p_strColonne As String) As String
            If IsDBNull(p_oRow(p_strColonne)) Then Return "0"
            Return CInt(p_oRow(p_strColonne)).ToString
        End Function

#End Region

#Region "Evènements vers l'interface"

        ''' <summary>
        ''' Transmet un message à l'interface et rend la réponse de l'utilisateur.
        ''' </summary>
        Friend Function f_Message(ByVal p_strMessage As String, ByVal p_eIcon As MessageBoxIcon, _
                                  Optional ByVal p_eBouton As MessageBoxButtons = MessageBoxButtons.OK, _
                                  Optional ByVal p_oException As Exception = Nothing) As DialogResult
            Dim l_oArgs As New EventMessage(p_strMessage, "DirectPlanning 2", p_eIcon, p_eBouton, p_oException)
            RaiseEvent Message(Me, l_oArgs)
            Return l_oArgs.eResult
        End Function

        ''' <summary>
        ''' Fin d'un traitement de l'aide à la planification (signalée par l'automate).
        ''' </summary>
        Friend Sub f_Signaler_Fin_AidePlannification()
            RaiseEvent Fin_AidePlannification(Me, EventArgs.Empty)
        End Sub

#End Region

    End Class

End Namespace
