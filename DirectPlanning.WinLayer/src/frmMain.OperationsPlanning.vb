' Opens, creates, reloads and closes plannings for the main form, driving the progress display,
' the freeze state of the window, the Gantt MDI view and the background processing object as each
' planning changes. Planning_Nouveau and Planning_Ouvrir both close any current planning first,
' build a fresh ClaAppPlanning, open the Gantt window, then create a new claAppEvidence bound to
' the ribbon's current context. Planning_Ouvrir also runs licence checks through
' Planning_Controle_Ouverture, restores the saved window layout and date position, and may start
' an initial import. Planning_Actualiser reloads the open planning after asking about unsaved
' changes. The _Application_Gelee flag, _oPlanning, _frmGantt and _claTraitement are shared by all
' of these routines.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppLayer.ClaAppPlanning.eActionXGantt
Imports DirectPlanning.LIB
Imports CalreVo.DBA.Kernel
Imports CalreVo.Kernel

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region "Membre de la classe frmMain"


    'issue ID: 9 0000447: En cas de lecture seule rendre les ecrans telquels Seul passage en couleurs

#End Region

#Region "Structures de frmMain"

    ' Recherche d'un document récent pour un serveur et une base
    Public Function Recherche_DocumentRecent(ByVal p_Serveur As String, ByVal p_Base As String) As claFileInfo
        Dim w_claFileInfo As New claFileInfo
        Dim w_claFilesInfo As claFileInfo

        ' The loop returns on the first entry whose host and path both match, so later duplicates
        ' in the list are never reached.
        For Each w_claFilesInfo In Me._oBag.UserGlobalSettings.BasesRecentes
            If w_claFilesInfo.HostName.ToUpper = p_Serveur.ToUpper & "\SQLEXPRESS_VSW" Then
                If w_claFilesInfo.FilePath.ToUpper = p_Base.ToUpper Then
                    Return w_claFilesInfo
                End If
            End If
        Next
        ' valeur par défaut
        w_claFileInfo.HostName = p_Serveur & "\SQLEXPRESS_VSW"
        ' The fallback describes a database (Est_Fichier False) with empty credentials and an
        ' empty current name. Both FilePath and DataBaseName receive p_Base.
        w_claFileInfo.Est_Fichier = False
        w_claFileInfo.FilePath = p_Base
        w_claFileInfo.Login = String.Empty
        w_claFileInfo.Password = String.Empty
        w_claFileInfo.Nom_Courant = String.Empty
        w_claFileInfo.DataBaseName = p_Base

        Return w_claFileInfo

    End Function

#End Region

#Region "Opération sur planning"

    ''' <summary>
    ''' Replaces any open planning with a new industrial-type planning, opens its Gantt view and
    ''' binds the highlighting object to the current ribbon context.
    ''' </summary>
    Private Sub Planning_Nouveau()
        Dim w_blnRetour As Boolean
        Dim w_strActuel As String = "1"
        Dim w_claException As CalreVo.Kernel.claException
        Dim w_claExceptionSysteme As System.Exception
        ' Records whether this call froze the application. Every exit path only unfreezes when
        ' this flag is set, so a caller that froze the form first keeps control of unfreezing it.
        Dim w_blnGeleApplication As Boolean = False

        ' Application non gelée ?
        If Not Me._Application_Gelee Then
            Formulaire_Geler_Application(True)
            w_blnGeleApplication = True
        End If

        ' Refermer le planning éventuel
        w_blnRetour = Planning_Fermer(False, True)

        ' Sortie immédiate si la fermeture du planning a échoué
        If Not w_blnRetour Then
            If w_blnGeleApplication Then
                Formulaire_Geler_Application(False)
            End If
            Exit Sub
        End If


        ' Afficher la barre de progression
        Me._oBag.Progression.Titre = Me._oLocal.GetText(My.Resources.ID_RES, "_#1864", "Nouveau planning")
        Me._oBag.Progression.EtatText = _oLocal.GetText(My.Resources.ID_RES, "_#0914", "Etat")
        Me._oBag.Progression.AfficherBoutonAnnuler = False
        Me._oBag.Progression.Start()

        ' Création du planning (fichier ou base)
        Me._oBag.Progression.ModifierProgression1(0, Me._oLocal.GetText(My.Resources.ID_RES, "_#2117", "Création d'un fichier"))
        ' A new ClaAppPlanning replaces the previous reference before Nouveau runs. If Nouveau
        ' throws, _oPlanning is left pointing at this unfinished object.
        Me._oPlanning = New DirectPlanning.AppLayer.ClaAppPlanning(Me._oBag)
        Try
            Me._oPlanning.Nouveau(eTypePlanning.Industriel)
        Catch w_claException
            If w_blnGeleApplication Then
                Formulaire_Geler_Application(False)
            End If
            Me._oBag.Progression.Stop()
            frmErreurSimple.afficherErreur(w_claException, Me._oLocal.GetText(My.Resources.ID_RES, "_#2118", "Erreur à la création d'un nouveau planning"))
            Exit Sub
        Catch w_claExceptionSysteme
            If w_blnGeleApplication Then
                Formulaire_Geler_Application(False)
            End If
            Me._oBag.Progression.Stop()
            frmErreurSimple.afficherErreur(New claException(w_claExceptionSysteme, ""), Me._oLocal.GetText(My.Resources.ID_RES, "_#2118", "Erreur à la création d'un nouveau planning"))
            Exit Sub
        End Try

        ' Création des fenetres MDI
        Try
            Me.MDI_Gantt_Ouvrir()
        Catch w_claException
            If w_blnGeleApplication Then
                Formulaire_Geler_Application(False)
            End If
            Me._oBag.Progression.Stop()
            frmErreurSimple.afficherErreur(w_claException, "XGantt loading Error")
            Me.Planning_Fermer(False, True)
            Exit Sub
        End Try

        ' Mise à jour de l'affichage
        Me._oBag.Progression.ModifierProgression1(90, Me._oLocal.GetText(My.Resources.ID_RES, "_#2119", "Préparation de l'interface"))
        MDI_Gantt_Actualiser()
        Me.Configuration_Menu_Planification()

        ' Arrêter la barre de progression
        Me._oBag.Progression.Stop()

        Me._oclaEvidence = New DirectPlanning.AppLayer.claAppEvidence(Me._oPlanning, Me._oBag, Me)

        ' Context "1" is the default when the ribbon context combo has no selected item.
        If Not Me.rbcAccueil_Contexte.Selected_Item Is Nothing Then
            w_strActuel = Me.rbcAccueil_Contexte.Selected_Value
        End If
        Me.Evidence.ContexteChange(w_strActuel)

        If w_blnGeleApplication Then
            Formulaire_Geler_Application(False)
        End If

    End Sub

    ''' <summary>
    ''' Ouvre un planning MDB ou SQL
    ''' </summary>
    ''' <param name="p_FileInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Planning_Ouvrir(ByVal p_FileInfo As claFileInfo, ByRef p_intRetour As Integer) As Boolean
        Dim w_claException As CalreVo.Kernel.claException
        Dim w_claExceptionSysteme As System.Exception
        Dim w_blnRetour As Boolean
        Dim w_blnGeleApplication As Boolean = False
        Dim w_dteValeur As Date
        Dim w_strActuel As String = "1"

        ' Refermer le planning éventuel
        If Not Me.Planning_Fermer(False, True) Then
            Return False
        End If

        'issue ID: 9 0000447: En cas de lecture seule rendre les ecrans telquels Seul passage en couleurs
        Me._blnAlerteCouleur = False

        ' Geler l'application
        If Not Me._Application_Gelee Then
            Formulaire_Geler_Application(True)
            w_blnGeleApplication = True
        End If

        ' Afficher la barre de progression
        Me._oBag.Progression.Titre = Me._oLocal.GetText(My.Resources.ID_RES, "_#2120", "Ouverture du planning")
        Me._oBag.Progression.EtatText = Me._oLocal.GetText(My.Resources.ID_RES, "_#0914", "Etat")
        Me._oBag.Progression.AfficherBoutonAnnuler = False
        Me._oBag.Progression.Start()

        ' Chargement du planning (Fichier ou bas)
        Me._oBag.Progression.ModifierProgression1(0, _oLocal.GetText(My.Resources.ID_RES, "_#2121", "Lecture du fichier"))

        If claGlobalInfo.ModeTrace Then
            Me._oBag.Journal.ResetChrono()
            Me._oBag.Journal.StartChrono("frmMain  : Début Planning_Ouvrir")
        End If

        ' Statut stays at ChargementPlanning until loading is finished further down, where it is
        ' set to FonctionnementNormal.
        Me._oPlanning = New ClaAppPlanning(Me._oBag)

        ' Paramêre global indiquant qu'on est en mode chargement de planning
        Me._oPlanning.Statut = AppLayer.eStatutPlanning.ChargementPlanning

        w_blnRetour = False
        Try
            ' The ribbon stays disabled during loading and is only enabled again near the end of
            ' the successful path.
            Me.ribMain.Enabled = False
            w_blnRetour = Me._oPlanning.Ouvrir(p_FileInfo)
            p_intRetour = Me._oPlanning.CodeRetourOuverture
            If w_blnRetour Then
                ' Planning_Controle_Ouverture can show the licence message and the type wizard. It
                ' returns False on a refused licence or a cancelled wizard, which is then handled
                ' like a failed open.
                If Not Me.Planning_Controle_Ouverture() Then
                    w_blnRetour = False
                End If
            End If
        Catch w_claException
            w_blnRetour = False
            ' Both Catch clauses only clean up and report the error; the shared failure block
            ' below then closes the planning and returns False.
            If w_blnGeleApplication Then
                Formulaire_Geler_Application(False)
            End If
            If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
            Me._oBag.Progression.Stop()
            frmErreurSimple.afficherErreur(w_claException, _oLocal.GetText(My.Resources.ID_RES, "_#0445", "Erreur fichier %1", p_FileInfo.FileName))
        Catch w_claExceptionSysteme
            w_blnRetour = False
            If w_blnGeleApplication Then
                Formulaire_Geler_Application(False)
            End If
            If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
            Me._oBag.Progression.Stop()
            frmErreurSimple.afficherErreur(New claException(w_claExceptionSysteme, ""), _oLocal.GetText(My.Resources.ID_RES, "_#0445", "Erreur fichier %1", p_FileInfo.FileName))
        End Try

        ' Un fichier est en lecture seule sauf en mode écriture
        If p_FileInfo.Est_Fichier And Not Me._oPlanning.ModeSaisie = Constantes.eModeSaisie.Ecriture Then
            Me._oPlanning.ModeSaisie = Constantes.eModeSaisie.LectureSeule
        End If

        ' Echec de l'ouverture : refermer le planning
        If Not w_blnRetour Then
            If w_blnGeleApplication Then
                Formulaire_Geler_Application(False)
            End If

            Me.Planning_Fermer(True, True)

            If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
            ' The progress display may already have been stopped in a Catch above, so a second
            ' stop is guarded and any error from it is ignored.
            Try
                Me._oBag.Progression.Stop()
            Catch w_ex As System.Exception

            End Try
            Return False
        End If

        If claGlobalInfo.ModeTrace Then Me._oBag.Journal.AjouterChrono("frmMain  : Chargement des fenetres MDI")

        ' Création des fenetres MDI liées au planning
        Try
            Me.MDI_Gantt_Ouvrir()

        Catch w_claException

            If w_blnGeleApplication Then Formulaire_Geler_Application(False)
            ' fermer le planning. Idem aux autres fermetures
            Me._oBag.Progression.Stop()
            frmErreurSimple.afficherErreur(w_claException, "XGantt loading Error")
            Me.Planning_Fermer(False, True)
            If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
            Return False
        End Try

        ' Progress is reported at 20, 25, 99 and then twice at 100 along the successful path.
        Me._oBag.Progression.ModifierProgression1(20, _oLocal.GetText(My.Resources.ID_RES, "_#2122", "Vérification de la cohérence du planning"))

        If claGlobalInfo.ModeTrace Then Me._oBag.Journal.AjouterChrono("frmMain  : Appel non chevauchement des taches")

        If claGlobalInfo.ModeTrace Then Me._oBag.Journal.AjouterChrono("frmMain  : Mise à jour des fenetres MDI")

        ' Mise à jour de l'affichage
        Me._oBag.Progression.ModifierProgression1(25, _oLocal.GetText(My.Resources.ID_RES, "_#2119", "Préparation de l'interface"))
        Me.Configuration_Menu_Charger()

        ' The Gantt child is set to Normal here and maximized only after the main form's saved
        ' layout is applied and the freeze is released.
        Me._frmGantt.WindowState = FormWindowState.Normal

        ' When the saved state is not Normal (for example, Maximized), only the state is applied.
        ' Position and size are restored only for a Normal window, where they have an effect.
        If Me._oPlanning.Utilisateur_Courant.GetPreferenceFenetrePrincipale(eCleSysRegistreUtilisateur_Fenetre_Principale.Etat) <> FormWindowState.Normal Then
            Me.WindowState = CInt(Me._oPlanning.Utilisateur_Courant.GetPreferenceFenetrePrincipale(eCleSysRegistreUtilisateur_Fenetre_Principale.Etat))
        Else
            Me.WindowState = CInt(Me._oPlanning.Utilisateur_Courant.GetPreferenceFenetrePrincipale(eCleSysRegistreUtilisateur_Fenetre_Principale.Etat))
            Me.Left = CInt(Me._oPlanning.Utilisateur_Courant.GetPreferenceFenetrePrincipale(eCleSysRegistreUtilisateur_Fenetre_Principale.Gauche))
            Me.Top = CInt(Me._oPlanning.Utilisateur_Courant.GetPreferenceFenetrePrincipale(eCleSysRegistreUtilisateur_Fenetre_Principale.Haut))
            Me.Width = CInt(Me._oPlanning.Utilisateur_Courant.GetPreferenceFenetrePrincipale(eCleSysRegistreUtilisateur_Fenetre_Principale.Largeur))
            Me.Height = CInt(Me._oPlanning.Utilisateur_Courant.GetPreferenceFenetrePrincipale(eCleSysRegistreUtilisateur_Fenetre_Principale.Hauteur))
        End If

        If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Fin   Planning_Ouvrir")

        Me.MDI_Mettre_A_Jour_Titre()
        Me.Refresh()

        ' Si l'application est gelée, geler aussi la vue Gantt
        If w_blnGeleApplication Then
            Me._frmGantt.Formulaire_Geler_Application(True)
        End If

        ' Afficher les données
        Me.MDI_Gantt_Actualiser()

        ' Pour ajouter le FULLMONTH
        If Not Me._frmGantt Is Nothing Then
            If Me._frmGantt.FormStatus.Num_Echelle_Temps = eDimensionsXgantt.PartialMonth Then
                Me._frmGantt.Action_Changer_EchelleTemps(eActionXGantt.Increase_Time_Scale, Nothing, Nothing)
                Me._frmGantt.Action_Changer_EchelleTemps(eDimensionsXgantt.PartialMonth, Nothing, Nothing)
            End If
        End If

        ' Amorcer les alertes
        Me._oBag.Progression.ModifierProgression1(99, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2123", "Actualisation des alertes"))
        ' Alerts are computed before the Gantt view is shown, so the first display already
        ' includes them. The modified-task state is then pushed to the MDI windows.
        If Not Me._frmGantt Is Nothing Then
            Me._oPlanning.IndusTache_Actualise_Alertes()
            Me._frmGantt.Show()
            Me.MDI_Mettre_A_Jour_Taches_Modifiees()
        End If


        '************************************************************
        '*                      FINALISATION                        *
        '************************************************************

        ' Arrêter la barre de progression
        Me._oBag.Progression.ModifierProgression1(100, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2124", "Finalisation du chargement."))

        ' A new highlighting object is created for the loaded planning and immediately switched to
        ' the ribbon context, defaulting to "1".
        Me._oclaEvidence = New DirectPlanning.AppLayer.claAppEvidence(Me._oPlanning, Me._oBag, Me)

        If Not Me.rbcAccueil_Contexte.Selected_Item Is Nothing Then
            w_strActuel = Me.rbcAccueil_Contexte.Selected_Value
        End If

        Me.Evidence.ContexteChange(w_strActuel)

        If w_blnGeleApplication Then
            Formulaire_Geler_Application(False)
        End If

        ' This maximize happens after the freeze flag is released. The final freeze release below
        ' is a separate check on the live _Application_Gelee flag.
        Me._frmGantt.WindowState = FormWindowState.Maximized

        ' Import initial
        If Not Me._oPlanning.FileInfo.Est_Fichier AndAlso _
        Me._oPlanning.Type_Planning <> eTypePlanning.ApplicationDefaut AndAlso _
        Me._oPlanning.ModeSaisie = Constantes.eModeSaisie.Indetermine AndAlso _
        CBool(Me._oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.ImportationUtilisateurs, SysRegistre.eSousChapitreSysRegistre_General.Parametres, SysRegistre.eCleSysRegistre_Import.ImportInitial)) Then
            ' Import
            If Not Me._oPlanning.OuvrirSansImport Then
                Me.Action_Importer_Nouveau_Elements(False, True)
            End If
        End If

        ' Eight form handlers are wired to this processing object. f_StartProcessusTraitement,
        ' called below, disposes the current instance and creates another one.
        Me._claTraitement = New claTraitement(Me._oBag, Me._oPlanning)

        AddHandler Me._claTraitement.AfficheFormulaire, AddressOf Me._claTraitement_AfficheFormulaire
        AddHandler Me._claTraitement.AfficheMessage, AddressOf Me._claTraitement_AfficheMessage
        AddHandler Me._claTraitement.AfficheMessageErreur, AddressOf Me._claTraitement_AfficheMessageErreur
        AddHandler Me._claTraitement.AfficheToolTip, AddressOf Me._claTraitement_AfficheToolTip
        AddHandler Me._claTraitement.MiseEnEvidence, AddressOf Me._claTraitement_MiseEnEvidence
        AddHandler Me._claTraitement.Notification, AddressOf Me._claTraitement_Notification
        AddHandler Me._claTraitement.StatutPlanning, AddressOf Me._claTraitement_StatutPlanning
        AddHandler Me._claTraitement.ActualiserPlanning, AddressOf Me._claTraitement_ActualiserPlanning

        Me._oBag.Progression.ModifierProgression1(100, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2125", "Actualisation de l'affichage."))
        Me.MDI_Finir_Chargement_Planning()

        Me.ribMain.Enabled = True

        ' Statut is set to FonctionnementNormal both before and after the background processing
        ' starts.
        Me._oPlanning.Statut = AppLayer.eStatutPlanning.FonctionnementNormal
        Me.Configuration_Menu()

        Me._oBag.Progression.Stop()

        ' Background processing is only started for database plannings; for a file the new
        ' processing object is created but never started.
        Me.f_StartProcessusTraitement()

        Me._oPlanning.Statut = AppLayer.eStatutPlanning.FonctionnementNormal

        ' Forcer le repaint de XGantt
        Me._frmGantt.Focus()

        ' Aller à aujourd'hui si planning de démonstration
        If Me._oPlanning.Planning_Demonstration AndAlso Not Me._frmGantt Is Nothing Then
            Me._frmGantt.Action_Aller(eNavigationXgantt.Today)
        Else
            ' Aller au début du planning ou à la valeur mémorisée
            If CBool(Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Preferences, eSousChapitreSysRegistreUtilisateur.Preferences, eCleSysRegistreUtilisateur_Preferences.UtiliterValeurDateDeReferenceParDefaut)) Then
                Me.Action_Aller(eNavigationXgantt.Start)
            Else
                w_dteValeur = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Preferences, eSousChapitreSysRegistreUtilisateur.Preferences, eCleSysRegistreUtilisateur_Preferences.NomDateReferenceXGantt)

                ' Only a stored date after 31/12/1899 is used. For example, a value of 30/12/1899
                ' falls back to the planning start.
                If Not IsNothing(w_dteValeur) AndAlso w_dteValeur > #12/31/1899# Then
                    Me._frmGantt.Action_Aller_UneDate(w_dteValeur, 0D)
                Else
                    Me.Action_Aller(eNavigationXgantt.Start)
                End If
            End If
        End If

        ' The Gantt view is unfrozen without any condition, and the main form is unfrozen whenever
        ' it is still frozen, even if an outer caller froze it.
        Me._frmGantt.Formulaire_Geler_Application(False)
        If Me._Application_Gelee Then
            Me.Formulaire_Geler_Application(False)
        End If

        ' Démarrage traitement de surveillance de la fermeture d'une fiche tache ou création
        Me.ApplicationIdle1.Start()

        ' Only this final return reports success; every earlier exit returns False after cleaning
        ' up.
        Return True
    End Function

    ''' <summary>
    ''' Checks that the current licence allows the computed planning type, taking transition-time
    ''' mode into account. For converted files it also runs the planning-type wizard. Each refusal
    ''' unfreezes the application, ends the trace chrono and stops progress before the modal message
    ''' or return, whether or not the caller froze the form.
    ''' </summary>
    Private Function Planning_Controle_Ouverture() As Boolean
        Dim w_TypeCalcule As eTypePlanning
        Dim w_blnTempsDeTransition As Boolean
        Dim w_Message As String = ""

        ' Controle si le type de planning est correct
        w_blnTempsDeTransition = Me._oPlanning.SysRegistre.Mode_Temps_Transition
        ' Controle_Type_Courant computes the planning type, which is then used in both licence
        ' checks below.
        w_TypeCalcule = Me._oPlanning.Controle_Type_Courant(w_Message)

        ' Si fichier converti
        If Me._oPlanning.FileInfo.Est_Fichier And Me._oPlanning.FileInfo.IsConverted Then

            ' sortir si ce type ne convient pas
            If Not Me._oBag.Licence.Autoriser_TypePlanning(w_TypeCalcule, w_blnTempsDeTransition) Then
                Me.Formulaire_Geler_Application(False)
                If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
                Me._oBag.Progression.Stop()

                MessageBox.Show(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2126", "Votre licence ne vous permet pas de charger ce planning."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return False
            End If

            ' The wizard is disposed on both the cancel path and the accept path.
            Dim w_frmDialogue As New frmDialogAssistantTypePlanning(Me._oBag, Me._oPlanning)
            If w_frmDialogue.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                Me.Formulaire_Geler_Application(False)
                If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
                Me._oBag.Progression.Stop()
                w_frmDialogue.Dispose()
                Return False
            End If

            w_frmDialogue.Dispose()
            w_frmDialogue = Nothing
        End If

        ' Fichier @ non converti ou base

        ' Mode démo
        If Me._oPlanning.Planning_Demonstration Then
            Return True

            ' Ni mode démo
        ElseIf Not Me._oBag.Licence.Autoriser_TypePlanning(w_TypeCalcule, w_blnTempsDeTransition) Then
            Me.Formulaire_Geler_Application(False)
            If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
            Me._oBag.Progression.Stop()
            MessageBox.Show(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2126", "Votre licence ne vous permet pas de charger ce planning."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' c'est le véritable actualiser qui purge toutes les modifications en cours
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Planning_Actualiser(Optional ByVal p_blnForcer As Boolean = False)
        Dim w_blnSauvegardeNeccessaire As Boolean
        Dim w_blnRetour As Boolean
        Dim w_strMessage As String = String.Empty
        Dim w_dsgResultat As System.Windows.Forms.DialogResult
        Dim w_blnGeleApplication As Boolean = False

        If Me._oPlanning.ModeSaisie = Constantes.eModeSaisie.LectureSeule Then
            Exit Sub
        End If

        ' Application non gelée ?
        If Not Me._Application_Gelee Then
            Formulaire_Geler_Application(True)
            w_blnGeleApplication = True
        End If

        ' Vérifier les modifications en cours selon le niveau d'accès
        If Me._oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.Modification_Restreinte Then
            If DatasetTools.HasChanges(Me._oPlanning.dsTache) OrElse DatasetTools.HasChanges(Me._oPlanning.dsTacheMarqueur) Then
                w_strMessage = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2127", "Voulez-vous signaler les modifications avant d'effectuer l'actualisation ?%/%/Toute modification non signalée sera perdue.")
                w_blnSauvegardeNeccessaire = True
            End If
        ElseIf Me._oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.Modification Then
            If Me._oPlanning.HasChanges Then
                w_strMessage = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2128", "Voulez-vous enregistrer les modifications avant d'effectuer l'actualisation ?%/%/Toute modification non enregistrée sera perdue.")
                w_blnSauvegardeNeccessaire = True
            End If
        ElseIf Me._oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.Super_Utilisateur Then
            If Me._oPlanning.HasChanges Then
                w_strMessage = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2128", "Voulez-vous enregistrer les modifications avant d'effectuer l'actualisation ?%/%/Toute modification non enregistrée sera perdue.")
                w_blnSauvegardeNeccessaire = True
            End If
        End If

        ' Yes saves or reports and then reloads. No reloads and drops the changes. Cancel releases
        ' the freeze and stops.
        If w_blnSauvegardeNeccessaire And Not p_blnForcer Then
            ' Afficher le message de confirmation
            Select Case MessageBox.Show(w_strMessage, "DirectPlanning 2", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    If Me._oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.Modification_Restreinte Then
                        Me.Action_Signaler_Modification()
                    Else
                        Me.Planning_Enregistrer(False)
                    End If
                Case DialogResult.Cancel
                    If w_blnGeleApplication Then
                        Formulaire_Geler_Application(False)
                    End If
                    Exit Sub
            End Select
        ElseIf Not p_blnForcer Then
            ' With no pending changes, equal lock and registry save dates mean the source has not
            ' been saved since loading. The user is then asked whether to reload anyway, with No
            ' as the default button.
            If Me._oPlanning.Lock.Date_Sauvegarde = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Date_de_sauvegarde) Then
                w_strMessage = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2129", "Le planning n'a pas besoin d'être actualisé, il n'a pas été modifié.%/%/Voulez-vous malgré tout actualiser votre affichage ?")
                w_dsgResultat = MessageBox.Show(w_strMessage, "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                Select Case w_dsgResultat
                    Case Windows.Forms.DialogResult.No
                        If w_blnGeleApplication Then
                            Formulaire_Geler_Application(False)
                        End If
                        Exit Sub
                End Select
            End If
        End If

        ' Afficher la barre de progression
        Me._oBag.Progression.Titre = Me._oLocal.GetText(My.Resources.ID_RES, "_#2130", "Actualisation du planning")
        Me._oBag.Progression.EtatText = Me._oLocal.GetText(My.Resources.ID_RES, "_#0914", "Etat")
        Me._oBag.Progression.AfficherBoutonAnnuler = False
        Me._oBag.Progression.Start()

        ' On recharge le planning d'origine
        Me._oBag.Progression.ModifierProgression1(0, Me._oLocal.GetText(My.Resources.ID_RES, "_#2121", "Lecture du fichier"))
        ' A failed reload leaves the current display untouched. It only releases the freeze and
        ' stops the progress display.
        w_blnRetour = Me._oPlanning.Actualiser()
        If Not w_blnRetour Then
            If w_blnGeleApplication Then
                Formulaire_Geler_Application(False)
            End If
            If claGlobalInfo.ModeTrace Then Me._oBag.Journal.StopChrono("frmMain  : Exit  Planning_Ouvrir")
            Me._oBag.Progression.Stop()
            Exit Sub
        End If

        ' on pointe ici sur le nouveau dataset chargé des taches initiales en cours
        MDI_Raffraichir_Affichage(True)

        ' Mise à jour de l'affichage
        Me._oBag.Progression.ModifierProgression1(95, Me._oLocal.GetText(My.Resources.ID_RES, "_#2119", "Préparation de l'interface"))
        Me.Configuration_Menu_Charger()

        ' Arrêter la barre de progression
        Me._oBag.Progression.Stop()

        ' After a reload, the refresh highlights, the notification text and its stored copy are
        ' cleared, and the process window is hidden, because nothing is pending any more.
        Me.rtb_Statut.Etat = Windows.Forms.eTabEtat.Object
        Me.rbtQuick_Rafraichir.HighLight = False
        Me.rbtMenu_Actualiser.HighLight = False

        Me.rtxt_Statut_Notification.TextBoxText = String.Empty
        Me._strNotifications = String.Empty
        If Not Me._frmProcessus Is Nothing Then
            If Me._frmProcessus.Visible Then
                Me._frmProcessus.Hide()
            End If
        End If

        If w_blnGeleApplication Then
            Formulaire_Geler_Application(False)
        End If
    End Sub

    ''' <summary>
    ''' Any existing processing object is disposed and replaced. Only ActualiserPlanning is wired on
    ''' the new instance, and processing is started only for plannings that are not files.
    ''' </summary>
    Private Sub f_StartProcessusTraitement()
        'traitement des programmes à lancer en fond d'ecran de contrôle
        If Not Me._claTraitement Is Nothing Then
            Me._claTraitement.Dispose()
            Me._claTraitement = Nothing
        End If

        Me._claTraitement = New claTraitement(Me._oBag, Me._oPlanning)
        AddHandler Me._claTraitement.ActualiserPlanning, AddressOf Me._claTraitement_ActualiserPlanning
        ' Lancement des traitements
        If Not Me._oPlanning.FileInfo.Est_Fichier Then
            Me._claTraitement.StartProcessusTraitement()
        End If
    End Sub

    ''' <summary>
    ''' Clears and hides the process window, then stops the processing object without disposing it.
    ''' f_StartProcessusTraitement disposes it later when replacing it.
    ''' </summary>
    Private Sub f_StopProcessusTraitement()
        If Not Me._frmProcessus Is Nothing Then
            If Me._frmProcessus.Visible Then
                Me._frmProcessus.Contenu = String.Empty
                Me._frmProcessus.Hide()
            End If
        End If

        If Not Me._claTraitement Is Nothing Then
            Me._claTraitement.StopProcessusTraitement()
        End If

    End Sub

    ''' <summary>
    ''' Permet de fermer un planning depuis un autre formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Planning_Fermer_VLS()
        ' Calls Planning_Fermer with both flags False and discards its result, so callers cannot
        ' tell whether the close happened.
        Planning_Fermer(False, False)
    End Sub

#End Region

End Class
