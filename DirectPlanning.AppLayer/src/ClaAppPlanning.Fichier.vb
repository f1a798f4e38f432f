Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Ouverture d'un planning et enregistrements d'un planning vierge. Un fichier (.dpl2,
    ''' .mdpl2, .dpl) est lu par claFichierDP ; un planning en base est ouvert par f_Ouvrir_Base,
    ''' écrit avec la couche de données (ClaAppPlanning.Base.vb).
    ''' </summary>
    Partial Public Class ClaAppPlanning

#Region "Ouverture"

        ''' <summary>
        ''' Ouvre le planning décrit par p_oFileInfo. Un fichier illisible ou qui n'est pas un
        ''' planning lève une claException (CodeRetourOuverture et DerniereErreur disent
        ''' pourquoi) ; un fichier s'ouvre en consultation, sauf un fichier DirectPlanning 1.2
        ''' converti, ouvert en écriture pour être enregistré sous un autre nom.
        ''' </summary>
        Public Function Ouvrir(ByVal p_oFileInfo As claFileInfo) As Boolean
            _intCodeRetourOuverture = 0
            _strDerniereErreur = String.Empty
            If p_oFileInfo Is Nothing Then Throw New claException("Aucun planning à ouvrir.", "ClaAppPlanning.Ouvrir")

            If Not p_oFileInfo.Est_Fichier Then
                Dim l_blnRetour As Boolean = False
                _intCodeRetourOuverture = -1
                _strDerniereErreur = String.Format("Le planning '{0}' du serveur '{1}' ne peut pas être ouvert : l'accès aux bases de données n'est pas disponible.", p_oFileInfo.DataBaseName, p_oFileInfo.HostName)
                f_Ouvrir_Base(p_oFileInfo, l_blnRetour)
                If l_blnRetour Then
                    _intCodeRetourOuverture = 0
                    _strDerniereErreur = String.Empty
                Else
                    f_Message(_strDerniereErreur, MessageBoxIcon.Warning)
                End If
                Return l_blnRetour
            End If

            If Not IO.File.Exists(p_oFileInfo.FilePath) Then
                f_Refuser_Ouverture(-1, String.Format("Le fichier '{0}' est introuvable.", p_oFileInfo.FilePath))
            End If

            f_Vider()
            Dim l_oFichier As New claFichierDP(Me)
            AddHandler l_oFichier.Raz_Progression, AddressOf f_Fichier_Raz_Progression
            AddHandler l_oFichier.Set_Max_Progression, AddressOf f_Fichier_Set_Max_Progression
            AddHandler l_oFichier.Increment_Progression, AddressOf f_Fichier_Increment_Progression
            Try
                If Not l_oFichier.Chargement(p_oFileInfo.FilePath) Then
                    f_Vider()
                    f_Refuser_Ouverture(-2, l_oFichier.Message_Erreur)
                End If
            Finally
                RemoveHandler l_oFichier.Raz_Progression, AddressOf f_Fichier_Raz_Progression
                RemoveHandler l_oFichier.Set_Max_Progression, AddressOf f_Fichier_Set_Max_Progression
                RemoveHandler l_oFichier.Increment_Progression, AddressOf f_Fichier_Increment_Progression
            End Try

            _oFileInfo = p_oFileInfo
            _oFichierExport = l_oFichier
            _blnEst_Modele = (Val(l_oFichier.Type_Fichier) = eTypeFichier.Modele)
            If p_oFileInfo.IsConverted Then
                _eModeSaisie = eModeSaisie.Ecriture
            Else
                _eModeSaisie = eModeSaisie.LectureSeule
            End If
            Dim l_strNom As String = CStr(_oSysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.NomPlanning))
            If l_strNom.Trim.Length > 0 AndAlso p_oFileInfo.Nom_Courant = IO.Path.GetFileNameWithoutExtension(p_oFileInfo.FilePath) Then
                _oFileInfo.Nom_Courant = l_strNom
            End If
            _blnEst_Ouvert = True
            _blnForcerFermeture = False
            f_Initialiser_Utilisateurs()
            Return True
        End Function

        Private Sub f_Refuser_Ouverture(ByVal p_intCode As Integer, ByVal p_strMessage As String)
            _intCodeRetourOuverture = p_intCode
            _strDerniereErreur = p_strMessage
            Throw New claException(p_strMessage, "ClaAppPlanning.Ouvrir")
        End Sub

        Private Sub f_Fichier_Raz_Progression(ByVal e As FichierEventArg)
            RaiseEvent Import_RAZ(New CalreVo.Data.DataScriptEventArg(e.Valeur))
        End Sub

        Private Sub f_Fichier_Set_Max_Progression(ByVal e As FichierEventArg)
            RaiseEvent Import_Max_Datasets(New CalreVo.Data.DataScriptEventArg(e.Valeur))
        End Sub

        Private Sub f_Fichier_Increment_Progression(ByVal e As FichierEventArg)
            RaiseEvent Import_DataSetSuivant(New CalreVo.Data.DataScriptEventArg(e.Valeur))
        End Sub

#End Region

#Region "Planning vierge"

        ''' <summary>
        ''' Enregistrements d'un planning vierge : informations du registre, administrateur, jours
        ''' types (travaillé, chômé), semaine type et calendrier standard, mode d'affichage
        ''' standard. Ce qui existe déjà est gardé.
        ''' </summary>
        Public Function Creation_Enregistrements_Base() As Boolean
            With _oSysRegistre
                If CStr(.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.NomPlanning)).Trim.Length = 0 Then
                    .Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.NomPlanning, "Nouveau planning")
                End If
                .Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.VersionPlanning, claGlobalInfo.VersionBase)
                .Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.String_Version, claGlobalInfo.Version_Produit)
                .Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.Information, SysRegistre.eSousChapitreSysRegistre_Information.Base, SysRegistre.eCleSysRegistre_Information_Base.DateCreation, Now)
            End With

            If _dsSysUser.SYS_USER.FindByID_USER(0) Is Nothing Then
                Dim l_oAdmin As dsSysUser.SYS_USERRow = _dsSysUser.SYS_USER.NewSYS_USERRow
                f_Remplir_Administrateur(l_oAdmin, String.Empty)
                _dsSysUser.SYS_USER.AddSYS_USERRow(l_oAdmin)
            End If

            f_Creer_Calendrier_Standard()
            f_Creer_Calendrier_Systeme()
            f_Creer_Mode_Affichage_Standard()

            RechargeListe_Utilisateurs()
            If _oUtilisateur_Courant Is Nothing OrElse _oUtilisateur_Courant.Enregistrement.RowState = DataRowState.Detached Then
                f_Initialiser_Utilisateurs()
            End If
            Return True
        End Function

        ''' <summary>
        ''' Jour travaillé (8 h - 17 h, pause de 12 h à 13 h) et jour chômé, semaine standard (lundi
        ''' au vendredi travaillés), calendrier STANDARD de l'année précédente à l'année + 2.
        ''' </summary>
        Private Sub f_Creer_Calendrier_Standard()
            With _dsCalendrier
                If .JOUR_TYPE.FindByCOD_JOUR_TYPE("TRAVAIL") Is Nothing Then
                    .JOUR_TYPE.AddJOUR_TYPERow("TRAVAIL", "Jour travaillé", Color.LightSteelBlue.ToArgb, eJourType.Standard, False, True, False, False, False, 1)
                    .JOUR_TYPE_DETAIL.AddJOUR_TYPE_DETAILRow(.JOUR_TYPE.FindByCOD_JOUR_TYPE("TRAVAIL"), eFaction.Jour, 8 * 60, 17 * 60, True, 12 * 60, 13 * 60, False, 0, 0, False, 0, 0, False, 0, 0)
                End If
                If .JOUR_TYPE.FindByCOD_JOUR_TYPE("CHOME") Is Nothing Then
                    .JOUR_TYPE.AddJOUR_TYPERow("CHOME", "Jour chômé", Color.LightGray.ToArgb, eJourType.Standard, False, False, False, False, False, 2)
                End If
                f_Creer_Semaine_Type("STANDARD", "Semaine standard", Color.LightSteelBlue, 1, _
                                     New String() {"TRAVAIL", "TRAVAIL", "TRAVAIL", "TRAVAIL", "TRAVAIL", "CHOME", "CHOME"})
                For l_intAnnee As Integer = Today.Year - 1 To Today.Year + 2
                    If .CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE("STANDARD", l_intAnnee) Is Nothing Then
                        .CALENDRIER_ANNEE.AddCALENDRIER_ANNEERow("STANDARD", l_intAnnee, .SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("STANDARD"))
                    End If
                Next
            End With
        End Sub

        ''' <summary>
        ''' Jours types système, que les écrans de calendrier nomment et qu'on ne peut pas
        ''' supprimer : non travaillé (JT_NT), férié (JT_FERIE), 24 h sur 24 (JT_24H), et la
        ''' semaine type 24 h sur 24 (ST_24H), semaine annuelle par défaut. Ce qui existe déjà est
        ''' gardé.
        ''' </summary>
        Private Sub f_Creer_Calendrier_Systeme()
            With _dsCalendrier
                If .JOUR_TYPE.FindByCOD_JOUR_TYPE(claAppGestionJour.JOUR_NON_TRAVAILLE) Is Nothing Then
                    .JOUR_TYPE.AddJOUR_TYPERow(claAppGestionJour.JOUR_NON_TRAVAILLE, "Non travaillé", Color.Gainsboro.ToArgb, eJourType.Standard, False, False, False, False, False, 0)
                End If
                If .JOUR_TYPE.FindByCOD_JOUR_TYPE(claAppGestionJour.JOUR_FERIE) Is Nothing Then
                    .JOUR_TYPE.AddJOUR_TYPERow(claAppGestionJour.JOUR_FERIE, "Férié", Color.LightCoral.ToArgb, eJourType.Standard, False, False, False, False, False, 0)
                End If
                If .JOUR_TYPE.FindByCOD_JOUR_TYPE("JT_24H") Is Nothing Then
                    .JOUR_TYPE.AddJOUR_TYPERow("JT_24H", "24 h sur 24", Color.PaleGreen.ToArgb, eJourType.Standard, False, True, False, False, False, 0)
                    .JOUR_TYPE_DETAIL.AddJOUR_TYPE_DETAILRow(.JOUR_TYPE.FindByCOD_JOUR_TYPE("JT_24H"), eFaction.Jour, 0, MINUTES_24H00, False, 0, 0, False, 0, 0, False, 0, 0, False, 0, 0)
                End If
            End With
            f_Creer_Semaine_Type("ST_24H", "Semaine 24 h sur 24", Color.PaleGreen, 0, _
                                 New String() {"JT_24H", "JT_24H", "JT_24H", "JT_24H", "JT_24H", "JT_24H", "JT_24H"})
        End Sub

        ''' <summary>
        ''' Semaine type hebdomadaire p_strCode, si elle n'existe pas : le jour n° i + 1 (lundi = 1)
        ''' suit le jour type p_tabJours(i).
        ''' </summary>
        Private Sub f_Creer_Semaine_Type(ByVal p_strCode As String, ByVal p_strLibelle As String, ByVal p_oCouleur As Color, _
                                         ByVal p_intOrdre As Integer, ByVal p_tabJours() As String)
            If _dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(p_strCode) IsNot Nothing Then Exit Sub
            Dim l_oSemaine As dsCalendrier.SEMAINE_TYPERow = _dsCalendrier.SEMAINE_TYPE.NewSEMAINE_TYPERow
            l_oSemaine.COD_SEMAINE_TYPE = p_strCode
            l_oSemaine.LIB_SEMAINE_TYPE = p_strLibelle
            l_oSemaine.COULEUR = p_oCouleur.ToArgb
            l_oSemaine.CATEGORIE_SEMAINE_TYPE = eSemaineType.Hebdo
            l_oSemaine.ORDRE = p_intOrdre
            For l_intJour As Integer = 1 To 7
                claAppGestionSemaine.f_Definir(l_oSemaine, l_intJour, True, p_tabJours(l_intJour - 1))
            Next
            _dsCalendrier.SEMAINE_TYPE.AddSEMAINE_TYPERow(l_oSemaine)
        End Sub

        ''' <summary>
        ''' Mode d'affichage n° 1 : tâches regroupées par groupe de ressources, projetées par
        ''' ressource, colorées par ressource, à l'échelle des jours.
        ''' </summary>
        Private Sub f_Creer_Mode_Affichage_Standard()
            If _dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(1) IsNot Nothing Then Exit Sub
            Dim l_oMode As dsModeAffichage.MODE_AFFICHAGERow = _dsModeAffichage.MODE_AFFICHAGE.NewMODE_AFFICHAGERow
            For Each l_oColonne As DataColumn In _dsModeAffichage.MODE_AFFICHAGE.Columns
                If l_oColonne.DataType Is GetType(Boolean) Then l_oMode(l_oColonne) = False
                If l_oColonne.DataType Is GetType(String) Then l_oMode(l_oColonne) = String.Empty
            Next
            l_oMode.ID_MODE_AFFICHAGE = 1
            l_oMode.LIB_MODE_AFFICHAGE = "Standard"
            l_oMode.ORDRE = 1
            l_oMode.FLAG_ACTIF = True
            l_oMode.NB_LIGNE_PAR_TACHE = 1
            l_oMode.TAILLE_TEXTE = 220
            l_oMode.NUM_ECHELLE_TEMPS = 3
            l_oMode.COEFF_ECHELLE_1 = 22
            l_oMode.RAPPORT_ZOOM_ECHELLE_2 = 2
            l_oMode.RAPPORT_ZOOM_ECHELLE_3 = 3
            l_oMode.RAPPORT_ZOOM_ECHELLE_4 = 2
            l_oMode.RAPPORT_ZOOM_ECHELLE_5 = 2
            l_oMode.ZONE_GROUPEMENT = "COD_GROUPE_RESSOURCE_1"
            l_oMode.ZONE_GROUPEMENT_AFFICHAGE = "COD_GROUPE_RESSOURCE_1"
            l_oMode.ZONE_GROUPEMENT_TRI = "ORDRE_GROUPE_RESSOURCE_1"
            l_oMode.FLAG_TRI_ASC_GROUPEMENT = True
            l_oMode.ZONE_PROJECTION_AFFICHAGE = "COD_RESSOURCE_1"
            l_oMode.ZONE_PROJECTION_TRI = "ORDRE_RESSOURCE_1"
            l_oMode.FLAG_TRI_ASC_PROJECTION = True
            l_oMode.ZONE_COULEUR_TACHE = "COD_RESSOURCE_1"
            l_oMode.COULEUR_ZONES_INACTIVITE = Color.Gainsboro.ToArgb
            l_oMode.FLAG_AFFICHE_ALERTE = True
            l_oMode.FLAG_AFFICHE_GRILLE = True
            l_oMode.NUM_LIGNE_ALERTE = 1
            _dsModeAffichage.MODE_AFFICHAGE.AddMODE_AFFICHAGERow(l_oMode)
        End Sub

#End Region

#Region "Licence"

        ''' <summary>
        ''' Vrai si la licence permet d'enregistrer ce planning sous un autre nom. Sans licence
        ''' valide, l'utilisateur est prévenu et peut afficher la fenêtre de licence ; le planning
        ''' ne pouvant plus être enregistré, sa fermeture est forcée.
        ''' </summary>
        Public Function Controler_Licence_EnregistrerSous() As Boolean
            If _oBag.Licence.Valide Then Return True
            Dim l_strMessage As String = If(_oBag.Licence.Message.Length > 0, _oBag.Licence.Message, "Aucune licence n'est installée sur ce poste.")
            If f_Message(l_strMessage & Environment.NewLine & "Voulez-vous afficher les informations de licence ?", MessageBoxIcon.Warning, MessageBoxButtons.YesNo) = DialogResult.Yes Then
                RaiseEvent Evt_Afficher_Fenetre_Apropos(Me, EventArgs.Empty)
            End If
            _blnForcerFermeture = True
            Return False
        End Function

        ''' <summary>
        ''' La session du serveur de licences s'est arrêtée : le planning ouvert doit être fermé.
        ''' </summary>
        Private Sub f_Licence_Session_Arretee()
            If _blnEst_Ouvert Then RaiseEvent Evt_Fermer_Planning()
        End Sub

#End Region

    End Class

End Namespace
