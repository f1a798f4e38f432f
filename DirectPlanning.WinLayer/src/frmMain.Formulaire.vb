Option Explicit On 
Option Strict On

Imports System.ComponentModel
Imports CalreVo.Kernel
Imports System.Collections.Generic
Imports DirectPlanning.AppLayer
Imports CalreVo.Winforms.Components
Imports <xmlns:interop_excel="http://schemas.microsoft.com/office/interop/excel/2006/main">
Imports DirectPlanning.AppLayer.SourcesDonnees.ClaSrcDonneesBase
Imports System.Threading.Tasks

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

    '=================================================================================
    ' INTERCEPTION DES MESSAGES
    ' #WIN32
    '=================================================================================

    '=================================================================================
    ' EVENEMENTS
    ' #EVENTS
    '=================================================================================
    'ScreenClick

    '=================================================================================
    ' CHAMPS
    ' #FIELDS
    '=================================================================================
    'Local Static var to hold form instance
    'Objet principal de l'application contenant tous les bags
    'Localisation
    'Objet contenant des options d'affichage de la fenetre principale
    'Planning
    'Objet représentant la structure du formulaire de GANTT
    'Objet représentantant l'évidence
    'Objet contenant le type du MDI actif
    Private _MDIType_Actif As String = ""
    'Permet de savoir si le cbo d'affichage est disponible ou non
    Private _cbo_Xgantt_Affichage_Disponible As Boolean = False
    'Variable permettant de connaitre le statut du planning durant le processus de fermeture
    Private _Planning_En_Cours_Fermeture As Boolean = False
    'Variable permet de savoir si l'application est dans un état gelée
    Private _Application_Gelee As Boolean = False
    'Collection des modes d'affichage disponibles dans le contexte actuel
    Private _tab_cbo_Xgantt_Affichage As New ArrayList
    'Collection des éléments de coloriage
    Private _tab_cbo_Xgantt_Coloriser As New ArrayList
    'Collection des éléments du sélecteur d'éléments à parcourir
    Private _tab_cbo_Xgantt_Parcourir As New ArrayList
    'Variable conservant l'index du contexte courant

    'Formulaire des résultats de recherche
    'Liste de taches
    'Liste des taches correspondantes à la recherche courante
    Private _ListeTaches_RechercheCourante As New SortedSet(Of claItemEvidence)
    'ListeTache correspondant a la liste des nouvelles taches, modifiees ou supprimees lors du dernier import
    Private _ListeTaches_DernierImport As New SortedSet(Of claItemEvidence)

    'Objet permettant de gerer les traitement (import, calcul, recherche ...) en parallele

    'Module lié aux procédures
    Private _frmProcessus As New frmProcessus

    'Statut contenu dans le dernier message
    Private _strAncienMessageStatut As String = String.Empty
    'Pour la gestion du statut du planning
    Private _ToolTipMessage As New ToolTip
    'Delegue pour affiche une notification par son index
    Private _dAffiche As New dAffiche(AddressOf f_Affiche_Notification)
    'Delegue permettant de changer le statut du controle d'affichage des statuts en cours
    Private _dStatut As New dStatut(AddressOf SetStatut)
    'Delegue permettant d'afficher une evidence dans sa mise en evidence
    Private _dMiseEnEvidence As New dStatut(AddressOf SetMiseEnEvidence)
    'Delegue d'ajout d'une notification
    Private _dAjouteNotification As New dAjouteNoficiation(AddressOf Ajoute_Notification)
    'Delegue pour actualiser le tooltip du planning
    Private _dStatutPlanning As New dToolTip(AddressOf Affiche_StatutPlanning)
    'Delegue pour supprimer le filtrage de manière differere
    Private _dDesactiveEvidenceFiltrage As New dDesactiveEvidenceFiltrage(AddressOf DesactiveEvidenceFiltrage)
    'Délégué pour la fermeture du planning
    Private _dVLSFermerPlanning As New dAffiche(AddressOf evt_VLS_Fermer_Planning)

    '=================================================================================
    ' PROPRIETES
    ' #PROPERTIES
    '=================================================================================
    'Objet représentant l'évidence
    Public ReadOnly Property Evidence As claAppEvidence
        Get
            Return _oclaEvidence
        End Get
    End Property
    'Nom de la liste de recherche courante

    ' Instance par defaut du formulaire
    Public Shared ReadOnly Property DefInstance() As frmMain
        Get

            ' Retourne la propriete uniquement si differente de rien (Nothing ou Dispose)
            If (s_DefInstance Is Nothing) OrElse (s_DefInstance.IsDisposed = True) Then
                Return Nothing
            Else
                Return s_DefInstance
            End If

        End Get
    End Property
    'Objet principal de l'application contenant tous les bags
    Public Property Bag As claBag
        Get
            Return _oBag
        End Get
        Set(ByVal p_value As claBag)

            ' The value must not be Nothing: the next step reads its Local member.
            _oBag = p_value

            'INITIALISER LE GESTIONNAIRE DE GRILLE PAR DEFAUT
            _oLocal = _oBag.Local

        End Set
    End Property
    'Propriete permettant de recuperer ou de definir une foncise d'affichage
    Public Property WinMain As claWinMain
        Get
            Return _oWinMain
        End Get
        Set(ByVal p_value As claWinMain)
            _oWinMain = p_value
        End Set
    End Property
    'Vue affichée canal
    Public Property AffichageCourant As Integer
        Get
            Return CInt(Me.rcbAffichage_Affichage.Value)
        End Get
        Set(ByVal p_value As Int32)

        End Set
    End Property
    'Vue active
    Public ReadOnly Property AffichageActif As claGanttAffichage
        Get
            If _frmGantt IsNot Nothing Then
                Return _frmGantt.FormStatus.AffichageActif
            End If
            Return Nothing
        End Get
    End Property
    'Planning courant
    Public ReadOnly Property Planning As ClaAppPlanning
        Get
            Return _oPlanning
        End Get
    End Property
    'Index contexte courant
    Public ReadOnly Property IndexContext As Int32
        Get
            Return _IndexContexte
        End Get
    End Property
    'Liste de taches
    Public Property frmListeTaches As frmDetailListeParametrable
        Get
            Return _frmListeTaches
        End Get
        Set(value As frmDetailListeParametrable)
            _frmListeTaches = value
        End Set
    End Property
    'BOOL : Indique si un planning a été ouvert
    Public ReadOnly Property Planning_Ouvert As Boolean
        Get
            Return ((Not _oPlanning Is Nothing) AndAlso _oPlanning.Est_Ouvert)
        End Get
    End Property
    'Accés en consultation
    Public ReadOnly Property Planning_Consultation As Boolean
        Get
            ' With no open planning, the window counts as read-only.
            If Not Me.Planning_Ouvert Then Return True
            Return (_oPlanning.ModeSaisie = eModeSaisie.Consultation)
        End Get
    End Property
    'Accés en modification restreinte
    Public ReadOnly Property Planning_Restreint As Boolean
        Get
            If Not Me.Planning_Ouvert Then Return False
            ' Restricted access applies only in consultation mode. Write or locked modes always
            ' return False.
            If _oPlanning.ModeSaisie <> eModeSaisie.Consultation Then Return False
            Return (_oPlanning.Acces_Restreint)
        End Get
    End Property
    'Liste des tâches du dernier import
    Public ReadOnly Property ListeTaches_DernierImport As SortedSet(Of claItemEvidence)
        Get
            Return _ListeTaches_DernierImport
        End Get
    End Property
    'Détermine si oui ou non une fenetre supplementaire a ete ouverte sur le planning
    Public ReadOnly Property Fenetre_Ouverte As Boolean
        Get
            ' True as soon as this window owns at least one other form.
            Return (Me.OwnedForms.Length > 0)
        End Get
    End Property
    Public ReadOnly Property Est_Inactif As Boolean
        Get
            Return (_blnIdle)
        End Get
    End Property

    '=================================================================================
    ' METHODES CONSOLIDEES
    ' #SHARED
    '=================================================================================
    Protected Overrides Sub WndProc(ByRef m As Message)

        Select Case m.Msg

            '''''''''''''''''''''''''''
            'ACTIVATION DE L'APP
            ''''''''''''''''''''''''''
            Case 6, WM_ACTIVATEAPP 'WA_ACTIVE

                ' A zero WParam means deactivation. The ribbon is not refreshed while frozen,
                ' because its layout is suspended then.
                If m.WParam = System.IntPtr.Zero Then 'DESACTIVATION
                    If (ribMain IsNot Nothing) AndAlso (_Application_Gelee = False) Then Me.ribMain.Refresh()
                End If

                '''''''''''''''''
                'ATTENTE INACTIVE 536
                '''''''''''''''''
            Case WM_POWERBROADCAST

                If _claTraitement IsNot Nothing Then

                    ' The wParam values 4 and 7 set and clear the suspend flag, as in the
                    ' Win32_PowerManagementEvent handler. The other listed values are matched and
                    ' do nothing.
                    Select Case CInt(m.WParam)

                        Case 10, 18

                        Case 4
                            _claTraitement.Systeme_Suspendu = True

                        Case 7
                            _claTraitement.Systeme_Suspendu = False

                        Case 32787

                    End Select

                End If

        End Select

        ' Every message, handled above or not, is still passed to the base class, so none is
        ' swallowed.
        MyBase.WndProc(m)

    End Sub
    ''' <summary>
    ''' Suspend and resume reach _claTraitement by three routes: this SystemEvents handler, the WMI
    ''' watcher and WndProc. Each only sets or clears the same Boolean, so receiving an event twice
    ''' has no further effect.
    ''' </summary>
    Private Sub f_init_Management()

        'pour se positionner sur les evenements
        AddHandler Microsoft.Win32.SystemEvents.PowerModeChanged, AddressOf SystemEvents_PowerModeChanged

        'pour gerer les suspend/resume spécifiques au matériel Tablette Motion C50 
        _eventWatcher = New System.Management.ManagementEventWatcher()
        Dim query As System.Management.WqlEventQuery
        Try
            query = New System.Management.WqlEventQuery("Win32_PowerManagementEvent")
        Catch ex As NotImplementedException
            ' Mono n'implémente pas WMI : pas de veilleur (son finaliseur lèverait aussi)
            GC.SuppressFinalize(_eventWatcher)
            _eventWatcher = Nothing
            Return
        End Try
        _eventWatcher.Query = query
        AddHandler _eventWatcher.EventArrived, New System.Management.EventArrivedEventHandler(AddressOf eventWatcher_EventArrived)
        ' If the watcher cannot start, the failure is swallowed and its handler removed. Power
        ' events then come only from SystemEvents and WndProc.
        Try
            _eventWatcher.Start()

        Catch ex As System.Exception
            RemoveHandler _eventWatcher.EventArrived, AddressOf eventWatcher_EventArrived
        End Try

    End Sub
    Private Sub f_remove_Managment()

        ' Any error is swallowed so closing goes on. Setting the watcher to Nothing makes a second
        ' call skip the cleanup.
        Try

            RemoveHandler Microsoft.Win32.SystemEvents.PowerModeChanged, AddressOf SystemEvents_PowerModeChanged

            ' cleanup, if possible
            If Not _eventWatcher Is Nothing Then
                _eventWatcher.Stop()
                RemoveHandler _eventWatcher.EventArrived, AddressOf eventWatcher_EventArrived
                _eventWatcher.Dispose()

                _eventWatcher = Nothing
            End If
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' ManagementEventWatcher raises this event on a thread other than the UI thread, so only the
    ''' suspend flag on _claTraitement is touched here.
    ''' </summary>
    Private Sub eventWatcher_EventArrived(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs)
        Dim typeEvent = Convert.ToInt32(e.NewEvent.Properties("EventType").Value)

        ' EventType is read before this test. Only the values 4 and 7 change the suspend flag.
        If _claTraitement Is Nothing Then Return

        Select Case typeEvent

            Case 4
                _claTraitement.Systeme_Suspendu = True

            Case 7
                _claTraitement.Systeme_Suspendu = False

        End Select


    End Sub
    '
    Public Sub New(ByRef p_oBag As claBag)

        ' Bag must be set first, because trace logging below goes through _oBag.Journal and the
        ' setter also fills _oLocal.
        Bag = p_oBag

        If claGlobalInfo.ModeTrace Then _oBag.Journal.AjouterInfo("Debut de chargement des controles du fomulaires")

        InitializeComponent()

        If claGlobalInfo.ModeTrace Then _oBag.Journal.AjouterInfo("Fin de chargement des controles du fomulaires")

        'Les forms derivees de MdiChild doivent renseigner s_Definstance(la variable locale static qui stocke l'instance pardefaut du form)
        'Le code qui suit est a ajoute dans chaque constructeur d'un form derive de MdiChild
        s_DefInstance = Me

        If claGlobalInfo.ModeTrace Then _oBag.Journal.AjouterInfo("Debut d'initialisation du ruban")

        'Initialisation du ruban
        InitialiseRibbon()

        If claGlobalInfo.ModeTrace Then _oBag.Journal.AjouterInfo("Fin d'initialisation du ruban")

        _strNomListeRechercheCourante = String.Empty

        'un ajouter manager qui sera purgé ensuite par la closing form, mais qui est gèré dès le closingapp
        f_init_Management()

    End Sub
    '
    Private Sub SystemEvents_PowerModeChanged(ByVal sender As Object, ByVal e As Microsoft.Win32.PowerModeChangedEventArgs)

        Select Case e.Mode
            Case Microsoft.Win32.PowerModes.Suspend
                'Interdire le traitement
                If _claTraitement IsNot Nothing Then _claTraitement.Systeme_Suspendu = True

            Case Microsoft.Win32.PowerModes.Resume
                'Autoriser le traitement
                If _claTraitement IsNot Nothing Then _claTraitement.Systeme_Suspendu = False

        End Select

    End Sub
    '
    Private Sub InitialiseRibbon()

    End Sub
    'Initialise le formulaire
    Public Function Formulaire_Initialiser() As Boolean

        Formulaire_Grouper_Controles()

        '********************************************************
        'Localiser le formulaire
        '********************************************************
        Formulaire_Localiser()

        '********************************************************
        'Configurer le formulaire selon les priviliges
        '********************************************************
        Formulaire_Configurer()

        Return True

    End Function
    'Configurer le formulaire selon les priviliges
    Public Function Formulaire_Configurer() As Boolean

        'PLEIN EXRAN
        Action_Afficher_PleinEcran(False)

        'Barre des filtres par défaut
        Action_Afficher_Barre_Standard(True)
        Action_Afficher_Barre_Filtres(True)
        Action_Afficher_Barre_Etat(True)

        Formulaire_Mettre_A_Jour_Titre()

        'LOCALISER UTILISATEUR ET CONFIGURER L'AFFICHAGE DU RUBAN
        Formulaire_Agencer()

        ' Les mises a jour sont maintenant geres par la form login (class licencing)
        AddHandler _oBag.Licence.Evt_Rechercher_MAJ, AddressOf Action_Rechercher_Mise_A_Jour
        _oBag.Licence.RechercheMAJActivee = True

        If CBool(Bag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.AutoCheckUpdate)) Then
            ' Runs on a task only when the user setting AutoCheckUpdate is on. Otherwise _trhMAJ
            ' stays Nothing.
            _trhMAJ = Task.Factory.StartNew(Function() Action_Rechercher_Mise_A_Jours_2(True))
        End If

        Return True

    End Function
    'Pour mettre a jour le titre du formulaire
    Private Sub Formulaire_Mettre_A_Jour_Titre()
        Me.Text = "DirectPlanning 2"
    End Sub
    'Affiche la semaine dans la barre de statut
    Public Sub Formulaire_Mettre_A_Jour_Date_Barre_Status(ByVal p_Date As Date)

        ' Weeks start on Monday, and week 1 is the first week with at least four days in the new
        ' year. The text reads as the week prefix, the week number, " - ", then the short day
        ' name, the short date and the short time.
        Me.tss_Message.Text = _oBag.GlobalInfo.Text_S_Semaine & CStr(DatePart(DateInterval.WeekOfYear, p_Date, FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays)) & " - " & _oLocal.Format(p_Date, "ddd") & " " & _oLocal.Format(p_Date, "d") & " " & _oLocal.Format(p_Date, "t")

    End Sub
    'Affiche le planning codver_saas dans la barre de status
    Public Sub Formulaire_Mettre_A_Jour_Infos_Barre_Status()

        '***********************************************************************************
        ' LE BARRE DE STATUT REFLETE LE STATUT DU FORMULAIRE
        '   Message     : Statut du planning
        '   Base        : NOM - Base
        '   Utilisateurr: Nom courant de l'utilisateur
        '   Mode        : Etat d edroit
        '   Indicateurs : Verrou sur planning
        '***********************************************************************************
        tss_Base.Text = ""
        tss_Utilisateur.Text = ""
        tss_Mode.Text = ""
        tss_Indicateurs.Text = ""
        tss_Affichage.Text = ""
        tss_Version.Text = String.Empty

        If Not _oPlanning Is Nothing Then
            ' Only the part of the host name before the first backslash is shown, for example
            ' "SRV01\SQL" gives "SRV01".
            tss_Base.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2099", "Planning : %1 sur %2", New String() {_oPlanning.FileInfo.FilePath, _oPlanning.FileInfo.HostName.Split("\"c)(0)})
            tss_Utilisateur.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1817", "Utilisateur : ") & _oPlanning.Utilisateur_Courant.Prenom & " " & _oPlanning.Utilisateur_Courant.Nom & " (" & _oPlanning.Utilisateur_Courant.Login & ")"
            Select Case _oPlanning.ModeSaisie
                Case eModeSaisie.Consultation
                    If Planning_Restreint Then
                        Me.tss_Mode.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1831", "Accès en modification restreinte")
                    Else
                        Me.tss_Mode.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1830", "Accès en consultation")
                    End If
                Case eModeSaisie.Ecriture, eModeSaisie.Verrouille
                    Me.tss_Mode.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1832", "Accès en modification")
            End Select

            ' This reads _frmGantt.FormStatus.AffichageActif whenever a planning is set.
            tss_Affichage.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2945", "Vue : ") & _frmGantt.FormStatus.AffichageActif.Enregistrement.LIB_MODE_AFFICHAGE

        End If

        'Affichage du mode Trace
        If claGlobalInfo.ModeTrace Then Me.tss_Indicateurs.Text = "[ TRACE ]"

        ' La version DP2
        tss_Version.Text = String.Format("Version : {0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Resources.Revision, My.Application.Info.Version.Build)

        Me.tss_Indicateurs.Visible = claGlobalInfo.ModeTrace


    End Sub
    '
    Private Sub Formulaire_Localiser()
        'La localisation est gerer par programmation

        'Mettre a jour le ribbon
        Me.ribMain.Localiser()

    End Sub
    '
    Private Sub Formulaire_Grouper_Controles()

    End Sub
    'Definir le layout du menu
    Private Sub Formulaire_Agencer()

        Configuration_Menu()
        Configuration_Menu_Charger()

        'Mettre a jour les informations de barre de status
        Formulaire_Mettre_A_Jour_Infos_Barre_Status()
        'Initialiser les cobos dans le menu
        Configuration_Menu_Initialise_ComboBox()

        'Activer le ruban accueil s'il n'y a aps de planning ouvert
        If Not Me.Planning_Ouvert Then ribMain.ActiveTab = rtb_Accueil

    End Sub
    'Bloquer la repeinture du Main
    Public Sub Formulaire_Geler_Application(ByVal p_Geler As Boolean)

        'Changer statut du status du planning
        If Not IsNothing(_oPlanning) Then
            ' Rotation_Curseur is set only from Aucun and cleared at the end only if still
            ' Rotation_Curseur, so any other status is left untouched. Both steps run within the
            ' same call, so this status lasts only while the call pumps messages.
            If _oPlanning.Statut = eStatutPlanning.Aucun Then _oPlanning.Statut = eStatutPlanning.Rotation_Curseur
        End If

        '*****************************************************************************************************
        'INDIQUER VIA UNE PROPRIETE LE STATUT DE VEROUILLAGE ACTUEL DE L'APPLICATION (TIMER)
        ' REMARQUE : INDIQUER EGALEMENT AUX AUTRES FORM LA DEMANDE DE VERROUILLAGE AFIN DE BLOQUER LA REPEINTURE (CHANGEMENT ECHELLE PAR EXEMPE . 
        ' TOUT INTERCEPTER !(POPUP ...)
        '*****************************************************************************************************
        If p_Geler Then

            ' The flag is set before DoEvents, so any message handled during the freeze already
            ' sees the frozen state.
            _Application_Gelee = True

            'TRAITEMENT OBJET A GELER MANUELLEMENT
            If Not _frmGantt Is Nothing Then _frmGantt.Formulaire_Geler_Application(True)

            'TRAITEMENT FORM DIRECT
            Me.ribMain.SuspendLayout()
            Me.ribMain.Enabled = False
            Me.SuspendLayout()

            Application.DoEvents()

            Me.Cursor = Cursors.WaitCursor

        Else

            Me.ResumeLayout(True)
            Application.DoEvents()

            Me.ribMain.Enabled = True
            Me.ribMain.ResumeLayout(True)
            Me.ribMain.Refresh()
            Me.Cursor = Cursors.Default

            'Mettre le focus sur le gantt
            If Not _frmGantt Is Nothing Then

                _frmGantt.Formulaire_Geler_Application(False)

                _frmGantt.Focus()


            End If

            ' The frozen flag is cleared only after the ribbon and the Gantt are re-enabled, so
            ' messages pumped by DoEvents above still see the application as frozen: no ribbon
            ' refresh on deactivation, and closing is refused.
            _Application_Gelee = False

        End If

        'Changer statut du status de planning
        If Not IsNothing(_oPlanning) Then
            If _oPlanning.Statut = eStatutPlanning.Rotation_Curseur Then _oPlanning.Statut = eStatutPlanning.Aucun
        End If

    End Sub
    'Pour desactiver le comportement par defaut de séparation des arguments dans le menu (on garde le shift et le ctrl) 
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Any key combined with Alt is reported as handled, so the default dialog processing never
        ' sees it.
        If (keyData And Keys.Alt) = Keys.Alt Then
            ' Permettre au menu de traiter normalement l'accélérateur, mais ne pas permettre au contrôle qui a généré l'erreur de le traiter.
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    'AU FOCUS FENETRE
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Refresh()
    End Sub
    '
    Private Sub frmMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
    End Sub
    '
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Supprimer la gestion avec AddHandler( mais qui est à filet si on n'a pas la décla(purge_managment)

        f_remove_Managment()

        'EMPECHER LA FERMETURE DU FORMULAIRE SI TRAITEMENT EN COURS
        If _Planning_En_Cours_Fermeture OrElse _Application_Gelee Then
            e.Cancel = True
        End If

        ' Planning_Fermer runs even after a refusal above. A False result also keeps the form
        ' open.
        If Not Planning_Fermer(False, True) Then e.Cancel = True

    End Sub
    '
    Private Sub frmMain_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If Not IsNothing(ribMain) Then ribMain.HideOrbDropDown()
    End Sub
    '
    Private Sub Action_Affiche_Documentation()

        Dim frm As New frmOuvrirAide(_oBag)
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing

    End Sub
    '
    Private Sub Action_Affiche_Options_Utilisateur()

        Dim frm As New frmConfigOptionsUtilisateur(_oBag, _oPlanning)
        frm.Formulaire_Configurer(eModeSaisie.Ecriture)
        frm.ShowDialog(Me)
        frm.Dispose()
        frm = Nothing

    End Sub
    ' Affiche la fenetre a propos
    Public Sub Action_Affiche_Apropos()

        _oBag.Licence.Afficher_Fenetre_Apropos()

        ' A modified licence closes the planning, then the main window.
        If _oBag.Licence.LicenceManager.LicenceModifiee Then
            Planning_Fermer(True, True)
            Me.Close()
        End If

    End Sub
    'Affichage la selection du mode d'affichage par defaut
    Public Function Action_Affiche_Selection_Affichage() As Int32

        Dim frm As frmDialogAssitantSelectionModeAfficheDefaut = New frmDialogAssitantSelectionModeAfficheDefaut(_oBag, _oPlanning)
        ' 1 is returned when the dialog is not confirmed with OK.
        Dim retour As Int32 = 1

        If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then retour = frm.Mode_Affichage_Selectionner
        frm.Dispose()
        frm = Nothing

        Return retour

    End Function
    'RECHERCHE MISE A JOUR
    Public Sub Action_Rechercher_Mise_A_Jour()

        Dim versionDisponible As New Version
        ' versionDisponible is filled by Recherche_Mise_A_Jour and used only when an update is
        ' found.
        If Recherche_Mise_A_Jour(False, versionDisponible) Then
            Action_Affiche_MiseAJour(versionDisponible)
        Else
            MessageBox.Show(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2100", "Votre version de DirectPlanning est à jour."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub
    '
    Private Sub Action_Echelle_Suivante()

        ' Time scales run from 1 to 5. This test and the one in Action_Echelle_Precedente keep
        ' Num_Echelle_Temps within that range.
        If _frmGantt IsNot Nothing AndAlso _frmGantt.FormStatus.Num_Echelle_Temps < 5 Then

            Dim blnLocal_Change_Dernier_Etat As Boolean

            If Not _Application_Gelee Then
                Formulaire_Geler_Application(True)
                ' Only the caller that froze the application unfreezes it. If the application is
                ' already frozen, stepping forward is skipped entirely.
                blnLocal_Change_Dernier_Etat = True
            Else
                Exit Sub
            End If

            ' The change is made while frozen, so the Gantt is not repainted at each intermediate
            ' step of the rescale.
            Action_Changer_EchelleTemps(_frmGantt.FormStatus.Num_Echelle_Temps + 1)

            If blnLocal_Change_Dernier_Etat Then Formulaire_Geler_Application(False)

            Me.Refresh()

        End If

    End Sub
    '
    Private Sub Action_Echelle_Precedente()

        If Not _frmGantt Is Nothing AndAlso _frmGantt.FormStatus.Num_Echelle_Temps > 1 Then
            Dim blnLocal_Change_Dernier_Etat As Boolean

            If Not _Application_Gelee Then
                Formulaire_Geler_Application(True)
                ' Unlike the forward step, stepping back still runs when the application is
                ' already frozen. Unfreezing is then left to whoever froze it.
                blnLocal_Change_Dernier_Etat = True
            End If

            Action_Changer_EchelleTemps(_frmGantt.FormStatus.Num_Echelle_Temps - 1)

            If blnLocal_Change_Dernier_Etat Then Formulaire_Geler_Application(False)

            Me.Refresh()

        End If

    End Sub

End Class
