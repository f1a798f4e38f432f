Imports System.Windows.Forms
Imports System.Windows
Imports System.Drawing.Drawing2D

Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer

Imports CalreVo.Data
Imports CalreVo.Kernel
Imports CalreVo.Tools

''' <summary>
''' Drives a nine-step wizard that saves the open planning in one of three ways: as an export file,
''' as a model file, or as a new or overwritten database on the local server. Each step is a panel
''' in _tabPanelEtape. f_Etape_Suivante and f_Etape_Precedente move between panels, skipping any
''' step that f_Etape_Active rules out from the radio choices and the overwrite flag. Before a step
''' is left, its f_Controle_Etape_N check is found by name through reflection; after a step is
''' shown, its f_Action_Etape_N setup is found the same way. The last step hands off to
''' f_Export_Fichier_DP2, f_Export_Fichier_MDP2 or f_Enregistre_Planning, which builds the database
''' through _oScript and rolls it back on failure. Overwriting needs the master-base administrator
''' password, checked through _oAppBaseMaster, while progress events from _oScript and _oclaExport
''' drive prg_Database and its caption.
''' </summary>
Public Class frmDialogAssistantEnregistrer

    ''' <summary>
    ''' Shared services used throughout: localised texts through Local and persisted user
    ''' preferences through UserGlobalSettings.
    ''' </summary>
    Private _obag As claBag
    ''' <summary>
    ''' Step shown now, numbered 1 to 9; it is 0 only until the constructor's first f_Etape_Suivante
    ''' call shows step 1.
    ''' </summary>
    Private _intEtapeCourante As Integer
    ''' <summary>
    ''' Target worked out by f_Etape_Suivante; it only has meaning during that call.
    ''' </summary>
    Private _intEtapeSuivante As Integer
    ''' <summary>
    ''' Step that Précédent returns to; f_Etape_Precedente walks it down past inactive steps, so it
    ''' can hold a step that later turns out to be skipped.
    ''' </summary>
    Private _intEtapePrecedente As Integer

    ''' <summary>
    ''' Number of the last step and count of panels in _tabPanelEtape; step N uses item N - 1, and
    ''' reaching this step hides Suivant.
    ''' </summary>
    Private Const _ctEtapeMaximum As Integer = 9
    ''' <summary>
    ''' Filled in step order by Formulaire_Initialiser, which differs from the panels' own
    ''' numbering: step 4 is pnl_Etape8 and step 6 is pnl_Etape4.
    ''' </summary>
    Private _tabPanelEtape As New List(Of Panel)

    ''' <summary>
    ''' Offset subtracted from the cursor position when the title label is dragged to move the form.
    ''' </summary>
    Private _lastPoint As Drawing.Point
    ''' <summary>
    ''' Read once from user settings; it controls whether the demonstration check box is visible and
    ''' whether f_Export_Fichier_DP2 writes the demo flag.
    ''' </summary>
    Private _blnAutorisePlanningDemo As Boolean = False

    ''' <summary>
    ''' True only after f_Controle_Etape_4 accepts an overwrite. It activates step 5, skips steps 6
    ''' and 7, stops f_Creation_Base from writing the admin user, and makes f_Enregistre_Planning
    ''' keep a _BKP copy of the target base.
    ''' </summary>
    Private _blnEcraserBase As Boolean = False


    ''' <summary>
    ''' Master-base connection opened by Admin_Controler_LoginPassword while step 4 is probed;
    ''' Admin_Saisie_LoginPassword and FormClosing terminate it and set it back to Nothing.
    ''' </summary>
    Private _oAppBaseMaster As claAppBaseMaster
    ''' <summary>
    ''' Last password typed in the admin login dialog; each Admin_Controler_LoginPassword call
    ''' clears it.
    ''' </summary>
    Private _SaisieLogin_Password As String = ""
    ''' <summary>
    ''' Result of the last admin password check; it is reset to False before each dialog.
    ''' </summary>
    Private _LoginPasswordValide As Boolean = False
    ''' <summary>
    ''' Databases found on the local server by f_Controle_Etape_1. Step 4 binds them to
    ''' cbo_ListeBases, so step 1 must have passed with the local option before an overwrite can
    ''' list anything.
    ''' </summary>
    Private _Bases As claCollectionBasesSQLSERVER

    ''' <summary>
    ''' Runs the database scripts; its progress events drive prg_Database while f_Creation_Base
    ''' runs.
    ''' </summary>
    Private WithEvents _oScript As claDataScriptDP
    Private WithEvents _oPlanning As ClaAppPlanning

    ''' <summary>
    ''' Never reassigned in this form, so the Actualise_Affichage test in f_Action_Etape depends on
    ''' the Est_Fichier value of this freshly created object.
    ''' </summary>
    Private _oclainfo As New claFileInfo
    ''' <summary>
    ''' Writes both file formats; its progress events update the step 9 progress bar and caption.
    ''' </summary>
    Private WithEvents _oclaExport As claFichierDP

    ''' <summary>
    ''' Raised when step 9 succeeds and _oclainfo is not a file, so the owner can refresh its
    ''' display.
    ''' </summary>
    Public Event Actualise_Affichage()

#Region "INITIALISATION"
    ''' <summary>
    ''' Both arguments must be stored before Formulaire_Initialiser runs, because it reads settings
    ''' from the bag, builds the exporter from the planning and already shows step 1.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)

        MyBase.New()

        'Cet appel est requis par le Concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _obag = p_oBag
        _oPlanning = p_oPlanning

        ' Initialisation shows step 1 before Formulaire_Localiser runs, so the localised label and
        ' button texts set there are the ones that remain.
        Formulaire_Initialiser()
        Formulaire_Localiser()

        ' MouseDown on the title starts the drag that lbl_Titre_Etape_MouseMove carries out.
        AddHandler lbl_Titre_Etape.MouseDown, AddressOf lbl_Titre_Etape_MouseDown
    End Sub

    ''' <summary>
    ''' Admin password as typed in step 7, or as prefilled by f_Etape_Suivante when the planning
    ''' already has a password other than the default.
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return txt_Definir_Pwd.BoxText
        End Get
    End Property

    Public ReadOnly Property Planning() As ClaAppPlanning
        Get
            Return _oPlanning
        End Get
    End Property

    ''' <summary>
    ''' Closes the master-base connection if the login prompt has not already done so, for example
    ''' when the wizard is cancelled after step 4 was probed.
    ''' </summary>
    Private Sub frmDialogAssistantEnregistrer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not _oAppBaseMaster Is Nothing Then
            _oAppBaseMaster.Terminer()
            _oAppBaseMaster = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Gives the window its shaped outline. The path is stroked onto BackgroundImage, which must
    ''' not be Nothing for Graphics.FromImage, and is then used as the form's Region, so pixels
    ''' outside it are neither drawn nor clickable.
    ''' </summary>
    Private Sub frmDialogAssistantEnregistrer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.SuspendLayout()
        Dim tmpGraph As Graphics
        ' Pour les formes hors standards , ~ 210,205 passage par une region
        Dim tmpRect As GraphicsPath = New GraphicsPath
        tmpRect.AddLine(0, 0, Me.Width, 0)
        ' A 120 by 120 box with a 90-degree sweep gives a corner radius of 60 pixels; sweeping
        ' from -90 to 0 rounds the top-right corner.
        tmpRect.AddArc(New Rectangle(Me.Width - 120, 0, 120, 120), -90, 90)
        tmpRect.AddLine(Me.Width, 0, Me.Width, Me.Height)
        tmpRect.AddLine(Me.Width - 120, Me.Height, 120, Me.Height)
        ' Same 60-pixel radius, sweeping from 90 to 180 to round the bottom-left corner.
        tmpRect.AddArc(New Rectangle(0, Me.Height - 120, 120, 120), 90, 90)
        tmpRect.AddLine(0, 0, Me.Height, 0)
        'dessine le contour 
        tmpGraph = Graphics.FromImage(Me.BackgroundImage)
        tmpGraph.DrawPath(New Pen(Brushes.Black, 2), tmpRect)
        tmpGraph.DrawImage(Me.BackgroundImage, New Drawing.Point(0, 0))             'reutilisation 
        'place une region 
        Me.Region = New Region(tmpRect)
        ' Double buffering and painting only in WM_PAINT reduce flicker from the frequent Refresh
        ' calls on Activated and Move.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        tmpRect.Dispose()

        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Builds the step-to-panel table, hides every panel and advances from step 0 to step 1; it
    ''' also prepares the exporter, the script runner and the default file names.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        'Initialisation de la collection des panels décrivant les étapes du wizard
        _tabPanelEtape.Insert(0, pnl_Etape1)  'Etape Bienvenue : choix local, fichier export ou fichier modèle
        _tabPanelEtape.Insert(1, pnl_Etape2)  'Etape fichier d'export
        _tabPanelEtape.Insert(2, pnl_Etape3)  'Etape fichier modèle
        _tabPanelEtape.Insert(3, pnl_Etape8)  'Etape choix nouveau planning ou écrasement
        _tabPanelEtape.Insert(4, pnl_Etape9)  'Etape sélection du planning à écraser
        _tabPanelEtape.Insert(5, pnl_Etape4)  'Etape nom du planning
        _tabPanelEtape.Insert(6, pnl_Etape5)  'Etape création du mot de passe
        _tabPanelEtape.Insert(7, pnl_Etape6)  'Etape confirmation de création
        _tabPanelEtape.Insert(8, pnl_Etape7)  'Creation en cours ...


        ' All panels start hidden; from then on f_Affiche_Panel_Etape keeps exactly one of them
        ' visible.
        Dim objPanel As Panel
        For Each objPanel In _tabPanelEtape
            objPanel.Visible = False
        Next

        ' With 0 as the current step, the f_Etape_Suivante call below skips any check and lands on
        ' step 1.
        _intEtapeCourante = 0 'Etape zero

        ' Exporter bound to the planning being saved; both export methods fill its header
        ' properties before writing.
        Me._oclaExport = New claFichierDP(Me._oPlanning)
        'Objet DataScript
        _oScript = New claDataScriptDP(_obag)
        ' Sets the account the script runner uses on the database server.
        _oScript.setNomUtilisateur("directplanning", "DB_PASSWORD_PLACEHOLDER")

        Dim strNomFichierPlanning As String
        ' The default file name is the last used folder, or My Documents, followed by the planning
        ' name from its registry. For example, folder C:\Plans\ and name Atelier give
        ' C:\Plans\Atelier.dpl2 and C:\Plans\Atelier.mdpl2. The stored folder must end with a
        ' backslash, which both export methods add when they save it.
        If Not String.IsNullOrEmpty(_obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.User_DossierDerniereOuvertue)) Then
            strNomFichierPlanning = CStr(_obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.User_DossierDerniereOuvertue))
        Else
            strNomFichierPlanning = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\"
        End If
        strNomFichierPlanning &= _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.NomPlanning)

        ' Only users with this setting can see the demonstration check box on the .DPL2 step.
        _blnAutorisePlanningDemo = CBool(_obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.User_ActiveFonctionSpecifique))
        chk_Planning_Demonstration.Visible = _blnAutorisePlanningDemo

        txt_Fichier_Export_Etape_2.BoxText = strNomFichierPlanning & ".dpl2"
        txt_Fichier_Export_Etape_3.BoxText = strNomFichierPlanning & ".mdpl2"

        ' With _intEtapeCourante at 0, f_Controle_Etape passes at once, so this call shows step 1
        ' and runs f_Action_Etape_1.
        f_Etape_Suivante()

    End Sub

    Public Sub Fomulaire_Configurer()

    End Sub

    ''' <summary>
    ''' Each text comes from the localisation service by key, with the French string as fallback;
    ''' any %1 marker is filled from the extra arguments. Key _#1893 serves both step 1 and step 8.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        ''Page 1 - Bienvenue'
        Me.lbl_Titre_Etape_1.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1892",  "Bienvenue dans l'assistant d'enregistrement d'un planning.")
        Me.lbl_Selection_Etape_1.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1893",  "Que souhaitez-vous faire ?")
        Me.rdo_Option_Local.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1894",  "Enregistrer le planning sur cet ordinateur.") 
        Me.rdo_Option_Export_DPL.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1895",  "Créer un fichier d'export pour ce planning (.DPL2).") 
        Me.rdo_Option_Export_MDPL.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1896",  "Créer un fichier modèle à partir de ce planning (.MDPL2).") 

        ''Page 2 - Sauvegarde dans un fichier d'export
        Me.lbl_Titre_Etape_2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1897", "Créer un fichier d'export (fichier à l'extension .DPL2) est un moyen simple de réaliser une sauvegarde du planning que vous pouvez faire parvenir à un tiers. Lors de l'ouverture d'un fichier d'export, l'utilisateur devra s'identifier avec login et mot de passe, comme lors d'une connexion classique à un planning.") 
        Me.lbl_Selection_Etape_2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1898", "Veuillez choisir l'emplacement de sauvegarde de ce fichier d'export.")
        Me.txt_Fichier_Export_Etape_2.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1899",  "Chemin vers le fichier :") 

        ''Page 3 - Sauvegarde dans un fichier modèle
        Me.lbl_Titre_Etape_3.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1900", "Créer un fichier modèle (fichier à l'extension .MDPL2) permet de créer un export du planning courant à des fins de présentation. Lors de l'ouverture d'un modèle, aucun login et mot de passe ne sera demandé.")
        Me.lbl_Selection_Etape_3.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1901",  "Veuillez choisir l'emplacement de sauvegarde de ce fichier modèle.")
        Me.txt_Fichier_Export_Etape_3.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1899",  "Chemin vers le fichier :") 

        ''Page 4 - Nom du planning'
        Me.lbl_Titre_Etape_4.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1853",  "Merci de saisir une description courte pour ce planning.")
        Me.txt_Nom_Planning.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1201",  "Nom du planning") 

        ''Page 5 - Mot de passe de l'administrateur du planning'
        Me.lbl_Titre_Etape_5.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1854",  "Direct Planning dispose d'une gestion des habilitations par utilisateur.") 
        Me.lbl_Message_Etape_5.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1861",  "Merci de définir un mot de passe pour l'administrateur de ce planning (Utilisateur « admin » ):") 
        Me.txt_Definir_Pwd.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1862",  "Définir un mot de passe") 
        Me.txt_Confirmer_Pwd.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1863",  "Confirmer ce mot de passe") 

        ''Page 6 - Confirmation'
        Me.lbl_Titre_Etape_6.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1902", "L'assistant dispose de toutes les données nécessaires à la création du planning sur votre ordinateur.")
        Me.lbl_Message_Etape_6.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1903",  "Merci de cliquer sur Suivant pour lancer l'enregistrement du planning.") 

        ''Page 7 - Préparation de la base
        Me.lbl_Titre_Etape_7.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1855",  "La création de votre planning est en cours, merci de patienter …") 
        Me.lbl_Message_Etape_7.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1904",  "Pour accéder à ce planning depuis un autre ordinateur vous devrez fournir les éléments suivants :") 
        Me.txt_Nom_Serveur.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1905",  "Ordinateur local") 
        Me.txt_Nom_Base.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1906",  "Identifiant du planning") 

        ''Page 8 - Confirmer ou écraser
        Me.lbl_Titre_Etape_8.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1907", "Le planning sera enregistré sur cet ordinateur.")
        Me.lbl_Selection_Etape_8.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1893",  "Que souhaitez-vous faire ?") 
        Me.rdo_Base_Nouvelle.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1908",  "Créer un nouveau planning local.") 
        Me.rdo_Base_Ecraser.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1909",  "Ecraser un planning local existant.(*)") 
        Me.lbl_Detail_Etape_8.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1910",  "(*) Cette option est disponible uniquement si vous avez ouvert un fichier d'export DPL2 en tant que super-utilisateur et si par ailleurs, le mot de passe d'administration des bases locales a été défini.") 

        ''Page 9 - Selection de la base
        Me.lbl_Titre_Etape_9.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1911",  "Veuillez sélectionnez le planning à écraser.") 
        Me.txt_NomPlanning_Ecraser.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1912",  "Nom du planning associé") 
        Me.cbo_ListeBases.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1913",  "Identifiant du planning%1" , "                        ") 

        'Barre de boutons'
        Me.btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681",  "Annuler") 
        Me.btnPrecedent.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0685",  "Précédent") 
        Me.btnSuivant.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0686",  "Suivant") 

        'Titre du formulaire'
        Me.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1914",  "Enregistrer un planning") 
    End Sub
#End Region


    ''' <summary>
    ''' Escape behaves like Annuler; Enter either moves between text boxes or advances the wizard.
    ''' </summary>
    Private Sub frmDialogAssistantCreation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnAnnuler_Click(Me, EventArgs.Empty)
        ElseIf e.KeyCode = Keys.Enter Then
            'Si le focus n'est pas sur une zone de saisie, on lance l'étape suivante
            If ActiveControl.GetType Is GetType(CalreVo.Controls.VSTextBox) Then
                SelectNextControl(ActiveControl, True, False, True, False)
            Else
                f_Etape_Suivante()
                ' Focuses the first control of whichever step is now current, which is still the
                ' same step after a failed check.
                f_Etape_Active_Controle(_intEtapeCourante)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaves the current step only if its check passes. It then shows the next active step, sets
    ''' its title and buttons, makes it current and runs its action. It returns the action's result,
    ''' or False when the check fails.
    ''' </summary>
    Private Function f_Etape_Suivante() As Boolean

        If f_Controle_Etape(_intEtapeCourante) Then

            _intEtapePrecedente = _intEtapeCourante

            ' Step 0 only exists before the first display; mapping it to 1 keeps Précédent from
            ' targeting a step with no panel.
            If _intEtapePrecedente = 0 Then _intEtapePrecedente = 1

            ' Steps are probed upward until f_Etape_Active accepts one. Step 9 is always active,
            ' so the search ends there at the latest; for example, with the .DPL2 option, leaving
            ' step 2 rejects steps 3 to 8 and lands on 9.
            _intEtapeSuivante = _intEtapeCourante + 1

            'Recherche de la première étape active
            Do While Not f_Etape_Active(_intEtapeSuivante)
                _intEtapeSuivante = _intEtapeSuivante + 1
            Loop

            ' Step 7 is skipped when the admin row (ID_USER 0) already holds a password that
            ' decrypts to something other than empty or admin. The decrypted value is copied into
            ' txt_Definir_Pwd so that Password and f_Creer_Utilisateur reuse it. A model written
            ' by f_Export_Fichier_MDP2 stores admin, so saving such a planning locally still asks
            ' for a new password.
            If _intEtapeSuivante = 7 Then
                Dim rowUser As dsSysUser.SYS_USERRow
                rowUser = _oPlanning.dsSysUser.SYS_USER.FindByID_USER(0)
                If Not IsNothing(rowUser) Then
                    Dim oCrypt As New ClaCryptographie("CRYPTO_KEY_PLACEHOLDER", "CRYPTO_IV_PLACEHOLDER")
                    If oCrypt.DecrypteChaine(rowUser.PASSWORD) Then
                        If Not String.IsNullOrEmpty(oCrypt.ChaineDecryptee) And oCrypt.ChaineDecryptee <> "admin" Then
                            Me.txt_Definir_Pwd.BoxText = oCrypt.ChaineDecryptee
                            ' Step 8 is active for every local save, and only local saves reach
                            ' step 7, so this increment always lands on an active step.
                            _intEtapeSuivante += 1
                        End If
                    End If
                End If
            End If

            ' The panel must change before _intEtapeCourante does, because f_Affiche_Panel_Etape
            ' hides the panel of the step that is still current.
            Me.f_Affiche_Panel_Etape(_intEtapeSuivante)
            Me.f_Affiche_Titre_Etape(_intEtapeSuivante)
            ' Buttons are placed before the action runs, so step 9's action can override the
            ' Annuler text set here.
            Me.f_Positionne_Bouton_Etape(_intEtapeSuivante)

            _intEtapeCourante = _intEtapeSuivante

            Return Me.f_Action_Etape(_intEtapeSuivante)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Walks _intEtapePrecedente down to an active step, shows it, makes it current and sets the
    ''' next back-target one lower. Going back runs the shown step's action but never a check.
    ''' </summary>
    Private Function f_Etape_Precedente() As Boolean
        'Recherche de la première étape active
        Do While Not f_Etape_Active(_intEtapePrecedente)
            _intEtapePrecedente = _intEtapePrecedente - 1
        Loop

        f_Affiche_Panel_Etape(_intEtapePrecedente)
        f_Affiche_Titre_Etape(_intEtapePrecedente)
        f_Positionne_Bouton_Etape(_intEtapePrecedente)
        _intEtapeCourante = _intEtapePrecedente
        ' The next Précédent starts its downward search here; Précédent is hidden on step 1, so
        ' the 0 this can reach on step 1 is never used as a target.
        _intEtapePrecedente = _intEtapePrecedente - 1

        Return f_Action_Etape(_intEtapeCourante)

    End Function

    ''' <summary>
    ''' Hides the panel of _intEtapeCourante and shows the panel of p_intEtape. Numbers outside 1 to
    ''' 9, such as the 0 before the first display, are ignored on either side.
    ''' </summary>
    Private Sub f_Affiche_Panel_Etape(ByVal p_intEtape As Integer)

        If _intEtapeCourante >= 1 And _intEtapeCourante <= _ctEtapeMaximum Then
            _tabPanelEtape.Item(_intEtapeCourante - 1).Visible = False
        End If

        If p_intEtape >= 1 And p_intEtape <= _ctEtapeMaximum Then
            _tabPanelEtape.Item(p_intEtape - 1).Visible = True
        End If

        f_Etape_Active_Controle(p_intEtape)

    End Sub

    ''' <summary>
    ''' Focuses the child of the step's panel that has the smallest TabIndex below 10000. p_intEtape
    ''' must be 1 to 9, because it indexes _tabPanelEtape at p_intEtape - 1. When two children share
    ''' a TabIndex, the strict comparison keeps the first one in Controls order.
    ''' </summary>
    Private Sub f_Etape_Active_Controle(ByVal p_intEtape As Integer)
        Dim objControleActif As Control = Nothing
        Dim intOrdre As Integer = 10000

        Dim objControle As Control
        ' Only direct children of the panel are scanned, so a control nested in a container counts
        ' through its container's TabIndex.
        For Each objControle In _tabPanelEtape.Item(p_intEtape - 1).Controls
            If intOrdre > objControle.TabIndex Then
                objControleActif = objControle
                intOrdre = objControle.TabIndex
            End If
        Next

        If Not objControleActif Is Nothing Then
            objControleActif.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Sets the header text for each step number, following step order rather than panel names;
    ''' numbers outside 1 to 9 leave the title unchanged.
    ''' </summary>
    Private Sub f_Affiche_Titre_Etape(ByVal p_intEtape As Integer)
        If p_intEtape >= 1 And p_intEtape <= _ctEtapeMaximum Then
            Select Case p_intEtape
                Case 1
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1915",  "Sélection du type de média à enregistrer") 
                Case 2
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1916",  "Enregistrement du planning dans un fichier d'export ") 
                Case 3
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1917",  "Enregistrement du planning dans un fichier modèle") 
                Case 4
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1918",  "Enregistrement du planning sur l'ordinateur local") 
                Case 5
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1919",  "Sélection du planning à écraser") 
                Case 6
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1869",  "Saisie du nom du planning") 
                Case 7
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1870",  "Saisie du mot de passe de l'administrateur") 
                Case 8
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1920",  "Confirmation de l'enregistrement du planning") 
                Case 9
                    Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1921",  "Enregistrement en cours …") 
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Précédent is hidden only on step 1. On the last step Suivant disappears and Annuler becomes
    ''' Terminer, and btnAnnuler_Click then treats that button as an OK close.
    ''' </summary>
    Private Sub f_Positionne_Bouton_Etape(ByVal p_intEtape As Integer)
        If p_intEtape = 1 Then
            btnPrecedent.Visible = False
        Else
            btnPrecedent.Visible = True
        End If
        ' Clears any error icon left by f_Action_Etape_6 or by a failed step 9.
        pic_Erreur.Visible = False

        If p_intEtape = _ctEtapeMaximum Then
            btnSuivant.Visible = False
            btnAnnuler.Focus()
            btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1058",  "Terminer") 

        Else
            btnSuivant.Visible = True
            btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681",  "Annuler") 
        End If

    End Sub

    ''' <summary>
    ''' Runs the validation of the step being left; steps outside 1 to 9 always pass, which is how
    ''' the constructor moves on from step 0.
    ''' </summary>
    Private Function f_Controle_Etape(ByVal p_intEtapeControle As Integer) As Boolean

        If p_intEtapeControle <= 0 OrElse p_intEtapeControle > _ctEtapeMaximum Then Return True

        ' The check is found by name, f_Controle_Etape_ followed by the step number, among private
        ' instance methods. Renaming one of them makes InvokeMember throw a
        ' MissingMethodException, and a result that is not Boolean counts as a pass.
        Dim objReturn As Object

        'Appel de la procedure de contrôle updatable pour l'étape en cours
        objReturn = Me.GetType().InvokeMember("f_Controle_Etape_" & p_intEtapeControle, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Instance, Nothing, Me, Nothing)

        If objReturn.GetType Is GetType(Boolean) Then
            Return CBool(objReturn)
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Same name lookup, for f_Action_Etape_N after a step is shown; steps outside 1 to 9 return
    ''' True without any call.
    ''' </summary>
    Private Function f_Action_Etape(ByVal p_intEtape As Integer) As Boolean
        If p_intEtape <= 0 OrElse p_intEtape > _ctEtapeMaximum Then
            Return True
        End If

        Dim objReturn As Object

        'Appel de la procedure d'action updatable pour le formulaire
        objReturn = Me.GetType().InvokeMember("f_Action_Etape_" & p_intEtape, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Instance, Nothing, Me, Nothing)

        If objReturn.GetType Is GetType(Boolean) Then
            ' The refresh event fires only for a True result on the last step, so a failed save or
            ' a middle step never raises it.
            If CBool(objReturn) AndAlso p_intEtape = _ctEtapeMaximum AndAlso Not _oclainfo Is Nothing AndAlso Not _oclainfo.Est_Fichier Then
                RaiseEvent Actualise_Affichage()
            End If
            Return CBool(objReturn)
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Decides whether a step takes part in the current path: 2 only for .DPL2, 3 only for .MDPL2,
    ''' 4 only for local, 5 only when overwriting, 6 and 7 only for a new local base, 8 for any
    ''' local save, 1 and 9 always. A new local base therefore runs 1, 4, 6, 7, 8, 9, and an
    ''' overwrite runs 1, 4, 5, 8, 9.
    ''' </summary>
    Private Function f_Etape_Active(ByVal p_intEtape As Integer) As Object
        Select Case p_intEtape
            Case 2
                If rdo_Option_Local.Checked Then Return False
                If rdo_Option_Export_MDPL.Checked Then Return False
            Case 3
                If rdo_Option_Local.Checked Then Return False
                If rdo_Option_Export_DPL.Checked Then Return False
            Case 4
                ' Step 4 has side effects when probed with the local option. The overwrite choice
                ' is re-enabled and then disabled by each failing condition below, and
                ' Admin_Controler_LoginPassword opens a new master-base connection on every probe.
                rdo_Base_Ecraser.Enabled = True

                If Not rdo_Option_Local.Checked Then Return False

                ' Overwriting needs a planning opened from a file whose FichierExport type equals
                ' the export type, compared as the enum's integer written as text.
                If _oPlanning.FileInfo.Est_Fichier AndAlso Not _oPlanning.FichierExport Is Nothing Then
                    If _oPlanning.FichierExport.Type_Fichier <> CInt(eTypeFichier.Export).ToString Then rdo_Base_Ecraser.Enabled = False
                Else
                    rdo_Base_Ecraser.Enabled = False
                End If

                'Vérification des droits utilisateurs lancé
                If _oPlanning.Utilisateur_Courant Is Nothing OrElse Not _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.AdministrateurSysteme) Then rdo_Base_Ecraser.Enabled = False


                'L'écrasement est possible uniquement si le controle du mot de passe master est effectué avec succés

                'L'élimination du mot de passe et des bases de données du serveur sera possible uniquement si le mot de passe administrateur des bases est connu

                If Not Admin_Controler_LoginPassword() Then rdo_Base_Ecraser.Enabled = False

            ' Active only after f_Controle_Etape_4 has set the overwrite flag.
            Case 5
                'L'ecrasement d'une base principale

                If Not _blnEcraserBase Then Return False
            Case 6

                'En option base, à condition que ce ne soit pas un écrasement de planning

                If Not rdo_Option_Local.Checked AndAlso rdo_Option_Export_MDPL.Checked Then Return False
                If rdo_Option_Export_DPL.Checked = True Then Return False
                If _blnEcraserBase Then Return False
            ' Skipped for both file exports and for an overwrite, since the overwritten base is
            ' filled from the planning as it is.
            Case 7

                'Mot de passe administrateur

                If rdo_Option_Export_MDPL.Checked OrElse rdo_Option_Export_DPL.Checked Then Return False
                If _blnEcraserBase Then Return False
            Case 8
                If rdo_Option_Export_MDPL.Checked OrElse rdo_Option_Export_DPL.Checked Then Return False

            Case 9


        End Select

        Return True

    End Function

    ''' <summary>
    ''' Called only by name from f_Controle_Etape. For the local option it tests the server through
    ''' its Master database and keeps the server's database list in _Bases for a later overwrite. It
    ''' stops the wizard with a message when the server cannot be reached; the two file options pass
    ''' at once.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_1() As Boolean

        ' The host is a fixed named instance on this machine, with Master as the database.
        Dim oFichier As New claFileInfo
        oFichier.HostName = "Localhost\SQLExpress_PELVATO"
        oFichier.FilePath = "Master"

        If rdo_Option_Local.Checked Then

            Dim oDatabaseMaster As New claDataBasePlanning(oFichier)

            If oDatabaseMaster.Test_Serveur Then

                _Bases = oDatabaseMaster.collectionBases

                Return True

            Else

                MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#3281", "Sur votre poste, SQL Server pour Direct Planning n'est pas installé ou n'est pas démarré.%/Vous ne pouvez pas enregistrer le planning au format base de données.%/Pour plus d'informations se reporter au guide administrateur ou contacter Helios Logiciels %/%/(Anomalie à communiquer : Serveur non trouvé)"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Return False

            End If

        Else

            Return True

        End If
    End Function

    ''' <summary>
    ''' Called only by name. It checks that the .DPL2 path is not blank and passes
    ''' Divers.Valide_Chemin, and when the file already exists it asks before replacing it. The save
    ''' dialog has OverwritePrompt off, so this is the only overwrite question.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
       Private Function f_Controle_Etape_2() As Boolean


        If txt_Fichier_Export_Etape_2.BoxText.Trim.Length = 0 Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1922", "Vous devez saisir un emplacement de sauvegarde.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        If Not Divers.Valide_Chemin(txt_Fichier_Export_Etape_2.BoxText) Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1923", "Le nom du fichier n'est pas correct, il contient des caractères interdits.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        ' Answering No keeps the wizard on this step so another path can be entered.
        If IO.File.Exists(txt_Fichier_Export_Etape_2.BoxText) Then
            If MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1924", "Le fichier existe déjà, voulez-vous le remplacer ?") , _obag.Local.GetText(My.Resources.ID_RES, "_#1925", "Le fichier existe déjà.") , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Same checks as step 2, applied to the .MDPL2 path.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
   Private Function f_Controle_Etape_3() As Boolean


        If txt_Fichier_Export_Etape_3.BoxText.Trim.Length = 0 Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1922", "Vous devez saisir un emplacement de sauvegarde.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        If Not Divers.Valide_Chemin(txt_Fichier_Export_Etape_3.BoxText) Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1923", "Le nom du fichier n'est pas correct, il contient des caractères interdits.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        If IO.File.Exists(txt_Fichier_Export_Etape_3.BoxText) Then
            If MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1924", "Le fichier existe déjà, voulez-vous le remplacer ?") , _obag.Local.GetText(My.Resources.ID_RES, "_#1925", "Le fichier existe déjà.") , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Called only by name. For an overwrite it asks for the master administrator password, loads
    ''' the server's databases into cbo_ListeBases and sets _blnEcraserBase; otherwise it only
    ''' clears that flag.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_4() As Boolean

        ' Cleared first so that switching back to a new base after an earlier overwrite
        ' reactivates steps 6 and 7.
        _blnEcraserBase = False

        ''Ecrasement d'une base : Affichage de la liste des bases associés à ce planning
        If rdo_Base_Ecraser.Checked Then

            ' The prompt allows three wrong attempts. On failure the wizard steps back and returns
            ' False, so f_Etape_Suivante does not advance; the extra focus call targets the step
            ' now shown.
            If Not Admin_Saisie_LoginPassword() Then

                'Retour vers la page précédente
                f_Etape_Precedente()
                f_Etape_Active_Controle(_intEtapeCourante)
                Return False

            End If

            ' Unbinding first lets ValueMember and DisplayMember be set again each time this step
            ' is passed.
            Me.cbo_ListeBases.DataSource = Nothing

            ' With no database on the server the wizard stays on step 4.
            If _Bases.ListeBases.Count = 0 Then
                MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1927", "Le serveur ne contient aucune base Direct Planning.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Me.Cursor = Cursors.Default
                Return False
            End If

            Me.cbo_ListeBases.ValueMember = "Id"
            Me.cbo_ListeBases.DisplayMember = "Nom_Base"
            ' A selection change runs cbo_ListeBases_SelectedIndexChanged, which reads the chosen
            ' base's planning name and fills the server, base and name fields used by step 5's
            ' question and by f_Enregistre_Planning.
            Me.cbo_ListeBases.DataSource = _Bases.ListeBases
            ' Preselects the first database; the count check above guarantees that item 0 exists.
            Me.cbo_ListeBases.SelectedValue = _Bases.ListeBases.Item(0).Id
            _blnEcraserBase = True

        End If

        Return True

    End Function
    ''' <summary>
    ''' Called only by name. It asks for final confirmation of the overwrite, naming the base
    ''' identifier and planning name that the combo handler filled in; answering No keeps the wizard
    ''' on step 5.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_5() As Boolean

        'Gestion du cas où l'on Ecrase un planning existant

        Dim strTitre, strMsg As String

        strTitre = _obag.Local.GetText(My.Resources.ID_RES, "_#1928",  "Confirmation de l'écrasement d'un planning")
        strMsg = _obag.Local.GetText(My.Resources.ID_RES, "_#1929",  "Etes-vous sûr de vouloir écraser de manière définitive le planning %1 - %2 ?" , Me.txt_Nom_Base.BoxText, Me.txt_Nom_Planning.BoxText) 

        If MessageBox.Show(strMsg, strTitre, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Called only by name. The planning name must be non-blank, at most 250 characters once
    ''' trimmed, and accepted by Divers.Valide_Fichier.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_6() As Boolean

        If Me.txt_Nom_Planning.BoxText.Trim.Length = 0 Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1874", "Vous devez saisir un nom pour ce planning.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        If Me.txt_Nom_Planning.BoxText.Trim.Length > 250 Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1875", "Le nom saisi est trop long.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        Dim chaineAutorisee As String
        Dim carInterdit As String

        ''--> Vérification des caractères interdits en nom de fichier
        Dim invalid As Char() = IO.Path.GetInvalidFileNameChars()

        ' The printable characters that file names forbid are appended to the error message;
        ' control characters are left out because they cannot be displayed.
        chaineAutorisee = String.Empty

        For Each carInterdit In invalid
            If Not Char.IsControl(carInterdit) Then chaineAutorisee += carInterdit.ToString
        Next


        If Not Divers.Valide_Fichier(Me.txt_Nom_Planning.BoxText) Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1930", "Le nom saisi contient des caractères non autorisés.%/")  & chaineAutorisee, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Called only by name. The untrimmed password needs at least 3 characters and must equal the
    ''' confirmation box: ab fails on length, and abc confirmed as abd fails on the match.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_7() As Boolean

        If Me.txt_Definir_Pwd.BoxText.Length < 3 Then

            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1931", "Le mot de passe doit comporter au moins de 3 caractères.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False

        ElseIf Me.txt_Definir_Pwd.BoxText <> Me.txt_Confirmer_Pwd.BoxText Then

            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1932", "Le mot de passe et sa vérification ne correspondent pas.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' The confirmation and progress steps have nothing to check, but the methods must exist for
    ''' the name lookup in f_Controle_Etape.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_8() As Boolean

        Return True

    End Function

    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_9() As Boolean

        Return True

    End Function

#Region "Action Etape"

    ''' <summary>
    ''' Runs whenever step 1 is shown, including after going back, so an earlier overwrite choice
    ''' never survives a change of option.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_1() As Boolean
        _blnEcraserBase = False
        Return True
    End Function

    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_2() As Boolean
        Return True
    End Function

    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_3() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Each arrival at step 4 defaults to creating a new base, so the overwrite option must be
    ''' picked again explicitly.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_4() As Boolean
        Me.rdo_Base_Nouvelle.Checked = True
        Return True
    End Function

    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_5() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Runs when the name step is shown. It fills the server field and the base name from
    ''' _oScript.Get_Nom_Prochaine_Base, then checks that the database service runs. If it does, the
    ''' prompt is restored with the registry's planning name; if not, a blocking error is shown with
    ''' both navigation buttons hidden, leaving only Annuler.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_6() As Boolean

        ' The prompt text is kept so it can be restored after the temporary checking message.
        Dim strInit As String = lbl_Titre_Etape_4.Text

        lbl_Titre_Etape_4.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1933",  "Contrôle de l'état du serveur…")
        Me.txt_Nom_Planning.Visible = False

        ' DoEvents repaints the checking message before the service test blocks the UI thread.
        Application.DoEvents()

        Me.Cursor = Cursors.WaitCursor
        ' These two fields become the host and database name that f_Creation_Base and
        ' f_Enregistre_Planning use for a new base.
        txt_Nom_Serveur.BoxText = Environment.MachineName & "\SQLEXPRESS_PELVATO"
        txt_Nom_Base.BoxText = _oScript.Get_Nom_Prochaine_Base

        ''Instance SQLSERVER ?_PELVATO
        If Not claDataBasePlanning.TestServiceIsLaunch Then

            ''Affichage du message

            Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1934",  "Enregistrement du planning impossible") 
            ' The error replaces the prompt in the step's own label; the header also switches to
            ' an error title.
            Me.lbl_Titre_Etape_4.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1935",  "L'environnement technique de votre poste de vous ne permet pas d'enregistrer le planning (instance SQLSERVER_PELVATO introuvable). %1 Vous devez disposer de la version « DirectPlanning complète » pour enregistrer un planning." , Environment.NewLine) 
            ' The label is made taller so the longer error text fits.
            Me.lbl_Titre_Etape_4.Height = 120

            pic_Erreur.Visible = True
            Me.txt_Nom_Planning.Visible = False
            Me.btnSuivant.Visible = False
            Me.btnPrecedent.Visible = False

        Else

            lbl_Titre_Etape_4.Text = strInit
            txt_Nom_Planning.BoxText = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.NomPlanning)

        End If

        Me.Cursor = Cursors.Default

        Me.txt_Nom_Planning.Visible = True
        Application.DoEvents()

    End Function

    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_7() As Boolean
        Return True
    End Function

    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_8() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Runs on the last step and performs the save chosen on step 1. It returns True on success,
    ''' which also lets f_Action_Etape raise Actualise_Affichage.
    ''' </summary>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_9() As Boolean
        Me.btnPrecedent.Visible = False
        ' f_Positionne_Bouton_Etape has just set Terminer; during the save the button reads
        ' Annuler again, and it returns to Terminer only on success.
        Me.btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681",  "Annuler") 

        ' The server and base identifiers are shown only for a local save.
        Me.lbl_Message_Etape_7.Visible = Me.rdo_Option_Local.Checked
        Me.txt_Nom_Serveur.Visible = Me.rdo_Option_Local.Checked
        Me.txt_Nom_Base.Visible = Me.rdo_Option_Local.Checked

        Me.prg_Database.Visible = True
        Me.lbl_Etape_Progression_Courante.Visible = True

        Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1921",  "Enregistrement en cours …") 
        Me.lbl_Titre_Etape_7.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1855",  "La création de votre planning est en cours, merci de patienter …") 

        ' DoEvents paints the new texts before the long-running save starts.
        Application.DoEvents()

        Dim resultat As Boolean

        ' Cas de l'enregistrement au format export
        If Me.rdo_Option_Export_DPL.Checked Then
            ' Any option other than the two exports means a local database save.
            resultat = f_Export_Fichier_DP2()
            'Cas de l'enregistrement au format modèle
        ElseIf Me.rdo_Option_Export_MDPL.Checked Then
            resultat = f_Export_Fichier_MDP2()
        Else
            resultat = f_Enregistre_Planning()
        End If

        If resultat Then
            ' Msg de confirmation d'enregistrement réussi.
            Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0324",  "Enregistrement terminé") 
            Me.lbl_Titre_Etape_7.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1881",  "L'opération s'est déroulée avec succès.") 
            Me.btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1058",  "Terminer") 

            prg_Database.Visible = False
            Me.lbl_Etape_Progression_Courante.Visible = False

            ' Cas de l'enregistrement au format export
            If Me.rdo_Option_Export_DPL.Checked Then
                ' On success the chosen export's path box moves from its own panel to the final
                ' panel, read-only and without its browse button, so the user can see where the
                ' file was written.
                pnl_Etape2.Controls.Remove(txt_Fichier_Export_Etape_2)
                txt_Fichier_Export_Etape_2.ReadOnly = True
                txt_Fichier_Export_Etape_2.RbtnVisible = False

                pnl_Etape7.Controls.Add(txt_Fichier_Export_Etape_2)
                'Cas de l'enregistrement au format modèle
            ElseIf Me.rdo_Option_Export_MDPL.Checked Then
                pnl_Etape3.Controls.Remove(txt_Fichier_Export_Etape_3)
                txt_Fichier_Export_Etape_3.ReadOnly = True
                txt_Fichier_Export_Etape_3.RbtnVisible = False

                pnl_Etape7.Controls.Add(txt_Fichier_Export_Etape_3)
            End If

        Else

            'Msg d'erreur pour l'enregistrement

            Me.pic_Erreur.Visible = True
            ' On failure the connection details are hidden, because they describe a base that was
            ' not saved.
            Me.lbl_Message_Etape_7.Visible = False
            Me.txt_Nom_Serveur.Visible = False
            Me.txt_Nom_Base.Visible = False
            Me.prg_Database.Visible = False
            Me.lbl_Etape_Progression_Courante.Visible = False
            Me.lbl_Titre_Etape_7.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1936",  "L'opération s'est terminée en erreur.") 
            Me.lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1937",  "Impossible d'enregistrer le planning, suite à une erreur interne") 
            ' After a failure Précédent is shown again so the user can change choices and retry.
            Me.btnPrecedent.Visible = True

        End If

        Return resultat

    End Function
#End Region

    ''' <summary>
    ''' Creates and prepares the target database in four steps: open Master on the host in
    ''' txt_Nom_Serveur, create txt_Nom_Base, open the new base and build its structure, then write
    ''' the admin user for a new base only. prg_Database moves through 1, 2 and 3. It returns False
    ''' with a message at the first failing step; a failed user creation is reported but does not
    ''' fail the method.
    ''' </summary>
    Private Function f_Creation_Base() As Boolean
        ''--> Step 1
        Dim cInfo As New claFileInfo

        Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1938",  "Connexion au serveur")

        cInfo.HostName = txt_Nom_Serveur.BoxText
        cInfo.FilePath = "Master"

        Dim oBaseMaster As New claDataBasePlanning(cInfo)

        If Not oBaseMaster.Open Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1939",  "Erreur à l'ouverture de la base de données 'master'")  & System.Environment.NewLine & _
                       oBaseMaster.ErrorMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        Else
            ' _oScript runs its commands over whichever connection it was given last, so it is
            ' pointed at Master here and at the new base in step 3.
            _oScript.DataConnection = oBaseMaster.DataConnection
        End If

        ''--> Step 2
        Me.prg_Database.Value = 1
        Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1940",  "Création de la base de données") 
        Application.DoEvents()

        ' The database is created under the name from txt_Nom_Base, which later becomes
        ' cInfo.FilePath for the save.
        If Not _oScript.Creation_Base(txt_Nom_Base.BoxText) Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1941",  "Erreur lors de la création la base de données")  & System.Environment.NewLine & _
                       _oScript.LastError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        ' Master is closed before connecting to the new base.
        oBaseMaster.Close()

        ''--> Step 3
        cInfo.FilePath = Me.txt_Nom_Base.BoxText

        oBaseMaster = New claDataBasePlanning(cInfo)

        ' The same claFileInfo now targets the new base instead of Master.
        If Not oBaseMaster.Open Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1942",  "Erreur lors de la connexion à la base de données")  & System.Environment.NewLine & _
                            oBaseMaster.ErrorMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)

            Return False
        Else
            _oScript.DataConnection = oBaseMaster.DataConnection
            Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1943",  "Création de la structure de données") 
            prg_Database.Value = 2
            Application.DoEvents()

            ' On a structure failure the new base's connection is closed; f_Enregistre_Planning
            ' then drops the half-built base.
            If Not _oScript.Creation_Structure(False) Then
                MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1944",  "Erreur lors de la création de la structure de la base")  & System.Environment.NewLine & _
                    _oScript.LastError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                oBaseMaster.Close()
                Return False

            End If

            ''--> Step 4
            If Not _blnEcraserBase Then
                ' Skipped when overwriting, where steps 6 and 7 were not shown and no new password
                ' was entered.
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1886",  "Configuration du planning") 
                prg_Database.Value = 3
                Application.DoEvents()


                If Not f_Creer_Utilisateur() Then
                    MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1945",  "Erreur lors de la création de l'utilisateur principal") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    System.Threading.Thread.Sleep(500)
                End If

            End If
            ' The bar ends at 3 on both paths, which is the offset Raz_Progression and
            ' Set_Max_Progression rely on.
            Me.prg_Database.Value = 3
            System.Threading.Thread.Sleep(500)
            oBaseMaster.Close()

            Return True

        End If


    End Function

    ''' <summary>
    ''' Drops the named database through a Master connection. It returns False without a message
    ''' when Master cannot be opened, and with a message when the drop fails.
    ''' </summary>
    Private Function f_Suppression_Base(ByVal p_strNomBase As String) As Boolean
        ''--> Step 1
        Dim cInfo As New claFileInfo

        cInfo.HostName = txt_Nom_Serveur.BoxText
        cInfo.FilePath = "Master"

        Dim oBaseMaster As New claDataBasePlanning(cInfo)

        If Not oBaseMaster.Open Then
            Return False
        Else
            _oScript.DataConnection = oBaseMaster.DataConnection
        End If

        ''--> Step 2
        If Not _oScript.Suppression_Base(p_strNomBase) Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1941",  "Erreur lors de la création la base de données")  & System.Environment.NewLine & _
                       _oScript.LastError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Renames a database through a Master connection; f_Enregistre_Planning uses it to move an
    ''' overwritten base to a _BKP name and back.
    ''' </summary>
    Private Function f_Renommer_Base(ByVal p_strNomBase As String, ByVal p_strNouveauNomBase As String) As Boolean
        ''--> Step 1
        Dim cInfo As New claFileInfo

        cInfo.HostName = txt_Nom_Serveur.BoxText
        cInfo.FilePath = "Master"

        Dim oBaseMaster As New claDataBasePlanning(cInfo)

        If Not oBaseMaster.Open Then
            Return False
        Else
            _oScript.DataConnection = oBaseMaster.DataConnection
        End If

        ''--> Step 2
        If Not _oScript.Renommer_Base(p_strNomBase, p_strNouveauNomBase) Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#3146",  "Erreur lors de la modification la base de données")  & System.Environment.NewLine & _
                       _oScript.LastError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Maps file progress codes to captions: 1 and 2 for the main file, 1000 to 1002 for writing,
    ''' 2000 to 2002 for reading. Any other code keeps the current caption, and DoEvents repaints
    ''' it.
    ''' </summary>
    Private Sub Etape_Progression(ByVal e As FichierEventArg)

        Select Case CInt(e.Valeur)
            Case 1 'Progression('Chargement du fichier principal'
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1887",  "Chargement du fichier principal") 
            Case 2
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1946",  "Sauvegarde du fichier principal") 

            Case 1000
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1947",  "Enregistrement des informations d'entete") 
            Case 1001
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1948",  "Enregistrement des données") 
            Case 1002
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1949",  "Cryptage des informations")

            Case 2000 'Progression("Décodage de données")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1888",  "Décodage des informations") 
            Case 2001 'Progression("Chargement de l'entété de fichier")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1889",  "Chargement de l'entête de fichier") 
            Case 2002 'Progression("Chargement des données")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1068",  "Chargement des données") 
        End Select

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Advances by one but never past Maximum, since setting Value above Maximum throws.
    ''' </summary>
    Private Sub Increment_Progression(ByVal e As FichierEventArg)

        If prg_Database.Value < prg_Database.Maximum Then
            prg_Database.Value += 1
        End If
    End Sub

    ''' <summary>
    ''' Returns to 3, the units already used by the database creation steps.
    ''' </summary>
    Private Sub Raz_Progression(ByVal e As FichierEventArg)
        prg_Database.Value = 3
    End Sub

    ''' <summary>
    ''' Reserves the first 3 units for f_Creation_Base; for example, a value of 10 gives a maximum
    ''' of 13.
    ''' </summary>
    Private Sub Set_Max_Progression(ByVal e As FichierEventArg)

        prg_Database.Maximum = 3 + CType(e.Valeur, Integer)
    End Sub
    ''' <summary>
    ''' Writes the admin user (ID_USER 0, login admin) into the planning's in-memory user table,
    ''' with the password from txt_Definir_Pwd stored encrypted. It creates the row when missing,
    ''' and otherwise updates it together with the matching cached user object. It returns True, or
    ''' throws when encryption fails.
    ''' </summary>
    Private Function f_Creer_Utilisateur() As Boolean

        ''Min initialisaiton de l'utilisateur
        Dim rowUserAdmin As dsSysUser.SYS_USERRow
        Dim blnUserNew As Boolean = False
        Dim oCrypt As New ClaCryptographie("CRYPTO_KEY_PLACEHOLDER", "CRYPTO_IV_PLACEHOLDER")

        ' The admin is always the row with ID_USER 0, the same row that f_Etape_Suivante reads to
        ' decide whether step 7 can be skipped.
        rowUserAdmin = _oPlanning.dsSysUser.SYS_USER.FindByID_USER(0)
        If IsNothing(rowUserAdmin) Then
            rowUserAdmin = _oPlanning.dsSysUser.SYS_USER.NewSYS_USERRow
            blnUserNew = True
        End If
        With rowUserAdmin
            .ID_USER = 0
            .FLAG_ACTIF = True
            .NOM = "Administrateur"
            .PRENOM = ""
            .LOGIN = "admin"
            .PASSWORD = Me.txt_Definir_Pwd.BoxText.Trim
            .PRIVILEGES = 31
            .NIVEAU_ACCES_PLANNING = eNiveauAccesUtilisateur.AdministrateurSysteme
            .EMAIL = ""

            ' Encrypts the untrimmed text, which is the value f_Controle_Etape_7 compared with the
            ' confirmation.
            If oCrypt.EncrypteChaine(Me.txt_Definir_Pwd.BoxText) Then
                .PASSWORD = oCrypt.ChaineEncryptee
            Else
                Throw New Exception("Error While Cripting password")
            End If

        End With
        ' A new row must be added to the table, while an existing row only needs EndEdit; the
        ' cached password is updated so the open session matches the row.
        If blnUserNew Then
            _oPlanning.dsSysUser.SYS_USER.AddSYS_USERRow(rowUserAdmin)
        Else
            rowUserAdmin.EndEdit()
            If Not Me._oPlanning.Collection_Utilisateur.Find(rowUserAdmin.ID_USER) Is Nothing Then
                Me._oPlanning.Collection_Utilisateur.Find(rowUserAdmin.ID_USER).Password = rowUserAdmin.PASSWORD
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Makes sure the default display mode exists. It returns True at once when that row is found;
    ''' otherwise it fills a new row with default scales, markers and groupings and returns the
    ''' result of _oScript creating it.
    ''' </summary>
    Private Function f_Creer_Mode_Affichage_Defaut() As Boolean
        Dim dtMod As dsModeAffichage0.MODE_AFFICHAGERow = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(eTypeDefaultModeAffichage.eAffichageDefaut)
        If Not dtMod Is Nothing Then Return True
        dtMod = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.InitNewRow
        With dtMod
            .ID_MODE_AFFICHAGE = eTypeDefaultModeAffichage.eAffichageDefaut
            .LIB_MODE_AFFICHAGE = _obag.Local.GetText(My.Resources.ID_RES, "_#1950",  "Défaut") 
            .NB_LIGNE_PAR_TACHE = 3
            .NUM_ECHELLE_TEMPS = 1
            .ORDRE = 1
            .COEFF_ECHELLE_1 = 22
            .RAPPORT_ZOOM_ECHELLE_2 = 2
            .RAPPORT_ZOOM_ECHELLE_3 = 3
            .RAPPORT_ZOOM_ECHELLE_4 = 2
            .RAPPORT_ZOOM_ECHELLE_5 = 2
            .FLAG_AFFICHE_MARQUEUR_1 = True
            .FLAG_AFFICHE_MARQUEUR_2 = True
            .FLAG_AFFICHE_MARQUEUR_3 = True
            .FLAG_AFFICHE_MARQUEUR_4 = True
            .FLAG_AFFICHE_MARQUEUR_5 = True
            .FLAG_AFFICHE_MARQUEUR_6 = True
            .FLAG_AFFICHE_MARQUEUR_7 = True
            .FLAG_AFFICHE_MARQUEUR_8 = True
            .FLAG_AFFICHE_MARQUEUR_9 = True
            .FLAG_AFFICHE_MARQUEUR_10 = True
            .FLAG_ACTIVE_COULEUR_TRANSITION = True
            .FLAG_AFFICHE_ALERTE = True
            .COULEUR_ZONES_INACTIVITE = &HFFCDCDCD
            .FLAG_COULEUR_ZONES_INACTIVITE_DEGRADEE = False
            .FLAG_TRI_ASC_GROUPEMENT = True
            .FLAG_TRI_ASC_PROJECTION = True
            .FLAG_AFFICHE_LIENS_DIRECTS_SEULEMENT = True
            .ZONE_LAYER_1_A = "LIB_TACHE"
            .ZONE_LAYER_2_A = "LIB_ENTITE_1"
            .ZONE_LAYER_3_A = "LIB_ENTITE_2"
            .ZONE_COULEUR_LAYER_1 = "ENTITE_1"
            .ZONE_GROUPEMENT = "RESSOURCE_1"
            .ZONE_GROUPEMENT_AFFICHAGE = "Machines"
            ' The row is passed to the script with no connection argument; its result is the
            ' method's result.
            Return _oScript.Creation_Mode_Affichage(Nothing, dtMod)
        End With

    End Function


#Region "Gestion du Login/Password"
    ''' <summary>
    ''' Opens a new master-base connection, reads the stored administrator password and returns
    ''' whether one is defined. Connection or read failures show the error and return False. The
    ''' connection stays in _oAppBaseMaster for the login prompt.
    ''' </summary>
    Private Function Admin_Controler_LoginPassword() As Boolean

        _SaisieLogin_Password = ""

        Me._oAppBaseMaster = New claAppBaseMaster(_obag)

        If Not Me._oAppBaseMaster.Connexion Then
            Dim strTitre As String = _obag.Local.GetText(My.Resources.ID_RES, "_#1951", "Connexion")
            MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        'Recherche la chaine de cryptage admin
        If Not Me._oAppBaseMaster.Lire_Admin_Password Then
            Dim strTitre As String = _obag.Local.GetText(My.Resources.ID_RES, "_#1951", "Connexion")
            MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Me._oAppBaseMaster.Terminer()
            Return False
        End If

        ' A connected server with no administrator password also returns False, which keeps the
        ' overwrite option disabled.
        Return Me._oAppBaseMaster.Existe_Admin_Password
    End Function
    ''' <summary>
    ''' Shows the admin login until a valid password is entered, the dialog is cancelled, or three
    ''' wrong passwords have been entered. Two wrong entries followed by a right one return True;
    ''' three wrong entries return False. It needs _oAppBaseMaster from
    ''' Admin_Controler_LoginPassword and always ends that connection.
    ''' </summary>
    Private Function Admin_Saisie_LoginPassword() As Boolean
        'Demande une saisie du login password valide

        Dim blnSaisieInProgress As Boolean = True
        Dim intTentatives As Short = 0
        Dim blnCodeRetour As Boolean = False

        ' Without the connection opened while step 4 was probed there is nothing to check against.
        If Me._oAppBaseMaster Is Nothing Then Return False
        Do While blnSaisieInProgress
            If Admin_Ouvrir_Fenetre_Login() Then
                If Not Me._LoginPasswordValide Then
                    intTentatives += 1
                    ' Only wrong passwords count toward the limit; cancelling the dialog stops at
                    ' once.
                    If intTentatives = 3 Then blnSaisieInProgress = False
                Else
                    blnCodeRetour = True
                    blnSaisieInProgress = False
                End If
            Else
                blnSaisieInProgress = False
            End If
        Loop
        Me._oAppBaseMaster.Terminer()
        Me._oAppBaseMaster = Nothing
        Return blnCodeRetour
    End Function

    ''' <summary>
    ''' Shows the login dialog once. It returns True when the dialog was confirmed, whatever the
    ''' password, and leaves the check result in _LoginPasswordValide for
    ''' Admin_Saisie_LoginPassword.
    ''' </summary>
    Private Function Admin_Ouvrir_Fenetre_Login() As Boolean
        ''Ouverture de la boite de dialogue d'authentification 
        Dim frmAdminLogin As New frmAdminLogin(_obag)
        Dim blnOk As Boolean = False
        Me._LoginPasswordValide = False

        With frmAdminLogin

            .Password = ""
            .Formulaire_Configurer(eModeSaisie.Password_Lecture)

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                blnOk = True
                Me._SaisieLogin_Password = .Password

                ' The master connection checks the password and supplies the error text shown when
                ' it is wrong.
                If Not Me._oAppBaseMaster.Controler_Admin_Password(frmAdminLogin.Password) Then
                    MessageBox.Show(Me, Me._oAppBaseMaster.ErrorMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Me._LoginPasswordValide = False
                Else
                    Me._LoginPasswordValide = True
                End If
            End If
            ' The dialog is disposed explicitly, because a form shown with ShowDialog is not
            ' disposed when it closes.
            .Dispose()
            Application.DoEvents()
        End With


        Return blnOk
    End Function
#End Region

    ''' <summary>
    ''' Advances, then focuses the first control of the resulting step, whether or not the step
    ''' changed.
    ''' </summary>
    Private Sub btnSuivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnSuivant.Click

        f_Etape_Suivante()
        f_Etape_Active_Controle(_intEtapeCourante)

    End Sub

    ''' <summary>
    ''' Goes back without any check, then focuses the first control of the step now shown.
    ''' </summary>
    Private Sub btnPrecedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnPrecedent.Click

        f_Etape_Precedente()
        f_Etape_Active_Controle(_intEtapeCourante)

    End Sub

    ''' <summary>
    ''' On step 1 the form closes without a question. On step 9 it closes with DialogResult.OK,
    ''' whatever the save result. On any other step the user must confirm, and the result is Cancel.
    ''' </summary>
    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnAnnuler.Click

        If _intEtapeCourante = 1 Then
        Else

            Dim strTitre As String, strMessage As String

            strTitre = _obag.Local.GetText(My.Resources.ID_RES, "_#1952",  "Confirmation d'annulation")
            strMessage = _obag.Local.GetText(My.Resources.ID_RES, "_#1953",  "Etes-vous sûr de vouloir annuler l'enregistrement du planning ?") 

            ' Step 9 needs no question because the save has already run; the button then reads
            ' Terminer.
            If _intEtapeCourante <> 9 Then

                If MessageBox.Show(strMessage, strTitre, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    Exit Sub
                End If
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If

        Me.Close()

    End Sub

    Private Sub txt_Import_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Function f_SelectionFichierImport() As Boolean
        'OpenFile  

        Dim objFileDialog As FileDialog = New OpenFileDialog()

        objFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        objFileDialog.Filter = "Fichiers DPL (*.dpl) | *.dpl"

        objFileDialog.RestoreDirectory = True


        If objFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
        End If

        Return True

    End Function

    ''' <summary>
    ''' Increment stops at Maximum, so extra events from the script cannot overflow the bar.
    ''' </summary>
    Private Sub _oScript_AddProgression() Handles _oScript.AddProgression
        Me.prg_Database.Increment(1)
    End Sub

    ''' <summary>
    ''' Unlike Raz_Progression, the script's reset goes back to 0.
    ''' </summary>
    Private Sub _oScript_RazProgression() Handles _oScript.RazProgression
        Me.prg_Database.Value = 0
    End Sub

    Private Sub _oScript_SetDescription(ByRef e As DataScriptEventArg) Handles _oScript.SetDescription

    End Sub

    ''' <summary>
    ''' The script sets the maximum directly, with no units reserved for the creation steps.
    ''' </summary>
    Private Sub _oScript_SetMaxValue(ByRef e As DataScriptEventArg) Handles _oScript.SetMaxValue
        Me.prg_Database.Maximum = CType(e.Valeur, Integer)
    End Sub

    Private Sub txt_Import_RightButtonClick_1(ByVal sender As Object, ByVal e As System.EventArgs)
        f_SelectionFichierImport()
    End Sub

    ''' <summary>
    ''' Writes a model (.MDPL2) file of the planning with the admin password set to admin and with
    ''' empty origin base and machine, then restores the planning's own admin row. On success the
    ''' file's folder becomes the default folder and the file is added to the recent documents.
    ''' </summary>
    Private Function f_Export_Fichier_MDP2() As Boolean
        Dim cInfo As New claFileInfo
        'fichier a l'extension mdpl2

        ' Le modèle porte l'administrateur par défaut ; le planning ouvert reprend le sien une fois le fichier écrit
        Dim rowUserAdmin As dsSysUser.SYS_USERRow = _oPlanning.dsSysUser.SYS_USER.FindByID_USER(0)
        ' ItemArray is taken before f_Creer_Utilisateur changes the row; Nothing means the row did
        ' not exist and must be removed afterwards.
        Dim tabValeursAdmin As Object() = If(rowUserAdmin Is Nothing, Nothing, rowUserAdmin.ItemArray)
        txt_Definir_Pwd.BoxText = "admin"
        f_Creer_Utilisateur()

        ' The model type is what marks the file as a model rather than an export.
        _oclaExport.Type_Fichier = eTypeFichier.Modele
        _oclaExport.Titre_Document = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.NomPlanning)
        _oclaExport.Base_Origine = String.Empty
        _oclaExport.Machine_Origine = String.Empty
        _oclaExport.Version_Base = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.VersionPlanning)
        _oclaExport.Version_Logicielle = Application.ProductVersion
        _oclaExport.Description = String.Empty
        _oclaExport.Date_Creation_Fichier = Now.ToString("dd/MM/yyyy HH:mm")

        ' The admin row is restored before the result is checked, so the open planning gets its
        ' own admin back whether or not the save worked.
        Dim blnSauvegarde As Boolean = _oclaExport.Sauvegarde(Me.txt_Fichier_Export_Etape_3.BoxText)
        If tabValeursAdmin Is Nothing Then
            ' Delete removes the row that f_Creer_Utilisateur added for the file.
            _oPlanning.dsSysUser.SYS_USER.FindByID_USER(0).Delete()
        Else
            rowUserAdmin.ItemArray = tabValeursAdmin
        End If
        If Not blnSauvegarde Then
            'Affichage du message d'erreur
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#2939", "La sauvegarde a échouée : %1", _oclaExport.Message_Erreur), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        cInfo.Est_Fichier = True
        cInfo.FilePath = Me.txt_Fichier_Export_Etape_3.BoxText
        Dim oFileInfo As New IO.FileInfo(Me.txt_Fichier_Export_Etape_3.BoxText)

        ' Stored with a trailing backslash, matching how Formulaire_Initialiser appends a file
        ' name to this folder.
        _obag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.User_DossierDerniereOuvertue, oFileInfo.Directory.FullName & "\")
        cInfo.Nom_Courant = _oclaExport.Titre_Document
        _obag.UserGlobalSettings.AddDocRecent(cInfo)
        Return True

    End Function

    ''' <summary>
    ''' Writes an export (.DPL2) file recording the base and host the planning came from. On success
    ''' it updates the default folder and the recent documents in the same way as the model export.
    ''' </summary>
    Private Function f_Export_Fichier_DP2() As Boolean
        Dim cInfo As New claFileInfo

        'fichier a l'extension dpl2

        _oclaExport.Type_Fichier = eTypeFichier.Export
        _oclaExport.Titre_Document = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.NomPlanning)
        ' Unlike the model, the export keeps the origin base and machine of the open planning.
        _oclaExport.Base_Origine = _oPlanning.FileInfo.DataBaseName
        _oclaExport.Machine_Origine = _oPlanning.FileInfo.HostName
        _oclaExport.Version_Base = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.VersionPlanning)
        _oclaExport.Version_Logicielle = Application.ProductVersion
        _oclaExport.Description = String.Empty
        _oclaExport.Date_Creation_Fichier = Now.ToString("dd/MM/yyyy HH:mm")


        ' The demonstration flag is written into the planning's registry before the save, and only
        ' for users allowed to see the check box.
        If _blnAutorisePlanningDemo Then
            _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, _
                eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.FlagPlanningDemo_DP7, Me.chk_Planning_Demonstration.Checked)
        End If

        If Not _oclaExport.Sauvegarde(Me.txt_Fichier_Export_Etape_2.BoxText) Then
            'Affichage du message d'erreur
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#2939", "La sauvegarde a échouée : %1", _oclaExport.Message_Erreur), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        cInfo.Est_Fichier = True
        cInfo.FilePath = Me.txt_Fichier_Export_Etape_2.BoxText
        Dim oFileInfo As New IO.FileInfo(Me.txt_Fichier_Export_Etape_2.BoxText)

        _obag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.User_DossierDerniereOuvertue, oFileInfo.Directory.FullName & "\")
        cInfo.Nom_Courant = _oclaExport.Titre_Document
        _obag.UserGlobalSettings.AddDocRecent(cInfo)
        Return True

    End Function

    ''' <summary>
    ''' Saves the planning as a local database. It writes registry values, creates the base with
    ''' f_Creation_Base and saves into it with EnregistrerSous. When overwriting, the existing base
    ''' is first renamed with a _BKP suffix; on failure the new base is dropped and the backup
    ''' renamed back, and on success the backup is dropped. For example, overwriting base B renames
    ''' it to B_BKP, builds and fills a new B, then drops B_BKP.
    ''' </summary>
    Private Function f_Enregistre_Planning() As Boolean

        Dim cInfo As New claFileInfo

        ' The host comes from the field filled by f_Action_Etape_6 or by the overwrite selection.
        cInfo.HostName = txt_Nom_Serveur.BoxText

        ''Dirty costruct : Function Path.GetInvalidFileNameChars for nothing with empty string
        Dim invalid As Char() = IO.Path.GetInvalidFileNameChars()
        Dim fichier As String = txt_Nom_Base.BoxText
        For Each car As String In invalid
            fichier = fichier.Replace(New String(invalid), "_")
        Next

        ''--> Step 1
        Dim strNomBase As String = Me.txt_Nom_Base.BoxText
        ' The name from txt_Nom_Base is both the database to create and the target of the save.
        cInfo.FilePath = Me.txt_Nom_Base.BoxText

        ''Cas spécifique d'un planning écrasé'
        If _blnEcraserBase Then
            ' If the rename fails nothing has been changed yet, so the method just returns False.
            If Not f_Renommer_Base(strNomBase, strNomBase & "_BKP") Then
                Return False
            End If
        End If

        ''ecriture dans le registre'
        If Not Me._blnEcraserBase Then
            ' Name, dates, creator and product version are written only for a new base; an
            ' overwrite keeps the values already in the planning's registry.
            cInfo.Nom_Courant = Me.txt_Nom_Planning.BoxText()
            _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.NomPlanning, Me.txt_Nom_Planning.BoxText)
            _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.DateCreation, Now)
            _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.DateDerniereSauvegarde, Now)
            _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.LoginCreateur, _oPlanning.Utilisateur_Courant.Identifiant)

            'Stockage de la version de l'assembly'
            _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.String_Version, claGlobalInfo.Version_Produit)

        End If

        ' These two values are written for new and overwritten bases alike.
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.VersionPlanning, "2.1.2")
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.AfficheAssistantCreation, 0)


        If Not f_Creation_Base() Then
            ' The failed base is dropped even if it was only partly created, and for an overwrite
            ' the backup then takes back the original name.
            f_Suppression_Base(strNomBase)

            If Me._blnEcraserBase Then
                If Not f_Renommer_Base(strNomBase & "_BKP", strNomBase) Then
                    Return False
                End If
            End If

            Return False
        End If

        ' EnregistrerSous writes the planning into the new base described by cInfo.
        If Not _oPlanning.EnregistrerSous(cInfo) Then

            'Suppresion de la base créée'
            f_Suppression_Base(strNomBase)

            'Affichage du message d'erreur si ce n'est pas une erreur d'interruption utilisateur
            If _oPlanning.CodeRetourSauvegarde <> -1 Then
                ' The planning's error is copied into the script's LastError so that one message
                ' format serves every failure.
                _oScript.LastError = _oPlanning.DerniereErreur
                MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1954",  "Erreur à l'enregistrement de la base de données")  & System.Environment.NewLine & _
                            _oScript.LastError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If

            'Cas spécifique d'un fichier écrasé'
            If _blnEcraserBase Then
                If Not f_Renommer_Base(strNomBase & "_BKP", strNomBase) Then
                    Return False
                End If
            End If

            Return False

        End If

        ' Only a fully successful save reaches the recent documents list.
        _obag.UserGlobalSettings.AddDocRecent(cInfo)
        ' The backup is dropped only after the new base holds the saved planning.
        If _blnEcraserBase Then
            f_Suppression_Base(strNomBase & "_BKP")
        End If

        Return True

    End Function

    ''' <summary>
    ''' The left button of the .DPL2 path box opens Explorer on the file's folder when the path is
    ''' valid and the folder exists. The folder is quoted so paths with spaces survive, and blank
    ''' text does nothing.
    ''' </summary>
    Private Sub txt_Fichier_Export_Etape_2_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txt_Fichier_Export_Etape_2.LeftButtonClick
        If txt_Fichier_Export_Etape_2.BoxText.Trim.Length > 0 Then

            If Not Divers.Valide_Chemin(txt_Fichier_Export_Etape_2.BoxText) Then
                MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1923", "Le nom du fichier n'est pas correct, il contient des caractères interdits.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            ElseIf Not IO.Directory.Exists(IO.Path.GetDirectoryName(txt_Fichier_Export_Etape_2.BoxText)) Then
                MessageBox.Show(_obag.Local.GetText(My.Resources.ID_RES, "_#1244",  "Le répertoire n'existe pas") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Else
                Process.Start("explorer.exe", """" & IO.Path.GetDirectoryName(txt_Fichier_Export_Etape_2.BoxText) & """")
            End If
        End If

    End Sub

    ''' <summary>
    ''' The right button opens a save dialog seeded from the current path when that path is valid.
    ''' Extension adding and the overwrite prompt are off because the extension is forced below and
    ''' f_Controle_Etape_2 asks about overwriting.
    ''' </summary>
    Private Sub txt_Fichier_Export_Etape_2_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txt_Fichier_Export_Etape_2.RightButtonClick

        'Ouverture de la boite de dialogue 
        Dim objFile As New System.Windows.Forms.SaveFileDialog
        Dim isValide As Boolean = Divers.Valide_Chemin(txt_Fichier_Export_Etape_2.BoxText)

        objFile.Filter = _obag.Local.GetText(My.Resources.ID_RES, "_#1955",  "Exports DirectPlanning 2 %1" , "(*.dpl2)|*.dpl2") 
        objFile.Title = _obag.Local.GetText(My.Resources.ID_RES, "_#1956",  "Enregistrer sous") 

        If isValide Then
            objFile.InitialDirectory = IO.Path.GetDirectoryName(Me.txt_Fichier_Export_Etape_2.BoxText)
        End If

        objFile.AddExtension = False
        objFile.OverwritePrompt = False

        If isValide Then
            objFile.FileName = IO.Path.GetFileNameWithoutExtension(Me.txt_Fichier_Export_Etape_2.BoxText)
        End If

        ' The result is always folder\name.dpl2. For example, plan.dpl2.dpl2 loses its last
        ' extension to give plan.dpl2, Replace strips that to plan, and .dpl2 is appended;
        ' plan.txt becomes plan.dpl2.
        If objFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.txt_Fichier_Export_Etape_2.BoxText = IO.Path.GetDirectoryName(objFile.FileName) & "\" & _
                                                IO.Path.GetFileNameWithoutExtension(objFile.FileName).Replace(".dpl2", "") & ".dpl2"
        End If

    End Sub

    ''' <summary>
    ''' Same behaviour as the .DPL2 path box's left button, for the .MDPL2 path.
    ''' </summary>
    Private Sub txt_Fichier_Export_Etape_3_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txt_Fichier_Export_Etape_3.LeftButtonClick
        If txt_Fichier_Export_Etape_3.BoxText.Trim.Length > 0 Then

            If Not Divers.Valide_Chemin(txt_Fichier_Export_Etape_3.BoxText) Then
                MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1923", "Le nom du fichier n'est pas correct, il contient des caractères interdits.") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            ElseIf Not IO.Directory.Exists(IO.Path.GetDirectoryName(txt_Fichier_Export_Etape_3.BoxText)) Then
                MessageBox.Show(_obag.Local.GetText(My.Resources.ID_RES, "_#1244",  "Le répertoire n'existe pas") , Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Else
                Process.Start("explorer.exe", """" & IO.Path.GetDirectoryName(txt_Fichier_Export_Etape_3.BoxText) & """")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same dialog as for .DPL2, with the .mdpl2 filter and extension; for example, x.mdpl2.mdpl2
    ''' becomes x.mdpl2.
    ''' </summary>
    Private Sub txt_Fichier_Export_Etape_3_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txt_Fichier_Export_Etape_3.RightButtonClick

        'Ouverture de la boite de dialogue 
        Dim objFile As New SaveFileDialog
        Dim isValide As Boolean = Divers.Valide_Chemin(txt_Fichier_Export_Etape_3.BoxText)

        objFile.Filter = _obag.Local.GetText(My.Resources.ID_RES, "_#1957",  "Modèles DirectPlanning 2 %1" , "(*.mdpl2)|*.mdpl2") 
        objFile.Title = _obag.Local.GetText(My.Resources.ID_RES, "_#1956",  "Enregistrer sous") 

        If isValide Then
            objFile.InitialDirectory = IO.Path.GetDirectoryName(Me.txt_Fichier_Export_Etape_3.BoxText)
        End If

        objFile.AddExtension = False
        objFile.OverwritePrompt = False

        If isValide Then
            objFile.FileName = IO.Path.GetFileNameWithoutExtension(Me.txt_Fichier_Export_Etape_3.BoxText)
        End If

        If objFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.txt_Fichier_Export_Etape_3.BoxText = IO.Path.GetDirectoryName(objFile.FileName) & "\" & _
                                                IO.Path.GetFileNameWithoutExtension(objFile.FileName).Replace(".mdpl2", "") & ".mdpl2"
        End If

        objFile.Dispose()

    End Sub


    ''' <summary>
    ''' Captions for the exporter's progress codes: 1 and 2 for the main file, 1000 to 1002 for
    ''' writing, 2000 to 2002 for reading. Any other code keeps the current caption.
    ''' </summary>
    Private Sub _oclaExport_Etape_Progression(ByVal e As FichierEventArg) Handles _oclaExport.Etape_Progression
        Select Case CInt(e.Valeur)
            Case 1 'Progression('Chargement du fichier principal'
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1887",  "Chargement du fichier principal") 
            Case 2 'Progression("Création du fichier")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1958",  "Création du fichier principal") 
            Case 1000 'Progression("Sauvegarde de l'entete")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1959",  "Sauvegarde de l'entête du fichier") 
            Case 1001 'Progression("Sauvegarde des données")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1960",  "Sauvegarde des données") 
            Case 1002 'Progression("Cryptage des données")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1961",  "Cryptage des données") 
            Case 2000 'Progression("Décodage de données")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1888",  "Décodage des informations") 
            Case 2001 'Progression("Chargement de l'entété de fichier")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1889",  "Chargement de l'entête de fichier") 
            Case 2002 'Progression("Chargement des données")
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1068",  "Chargement des données") 
        End Select

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Advances by one but never past Maximum, since setting Value above Maximum throws.
    ''' </summary>
    Private Sub _oclaExport_Increment_Progression(ByVal e As FichierEventArg) Handles _oclaExport.Increment_Progression
        If prg_Database.Value < prg_Database.Maximum Then
            prg_Database.Value += 1
        End If
    End Sub

    ''' <summary>
    ''' Exports start the bar at 0 and use its full range, since no database steps come before them.
    ''' </summary>
    Private Sub _oclaExport_Raz_Progression(ByVal e As FichierEventArg) Handles _oclaExport.Raz_Progression
        prg_Database.Value = 0
    End Sub

    ''' <summary>
    ''' The exporter sets the maximum directly, with no offset.
    ''' </summary>
    Private Sub _oclaExport_Set_Max_Progression(ByVal e As FichierEventArg) Handles _oclaExport.Set_Max_Progression
        prg_Database.Maximum = CInt(e.Valeur)
    End Sub

    ''' <summary>
    ''' Moves the form while the left button is held on the title label; the new top-left is the
    ''' cursor position shifted back by _lastPoint, converted to screen coordinates.
    ''' </summary>
    Private Sub lbl_Titre_Etape_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lbl_Titre_Etape.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.SuspendLayout()
            Me.Location = Me.lbl_Titre_Etape.PointToScreen(New Drawing.Point(e.X - _lastPoint.X, e.Y - _lastPoint.Y))
            Me.ResumeLayout()
        End If

    End Sub

    ''' <summary>
    ''' Repaints the shaped window each time it is activated.
    ''' </summary>
    Private Sub frmFichiersRecents_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Activated
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Repaints on every move so the outline drawn on the background image stays intact.
    ''' </summary>
    Private Sub frmFichiersRecents_Move(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Me.Move
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' For the selected database, opens it on this machine's named instance, reads its planning
    ''' name from SYS_REGISTRE and fills the overwrite fields. txt_Nom_Base then names the base that
    ''' f_Enregistre_Planning will rename and rebuild. With nothing selected, the fields keep their
    ''' values.
    ''' </summary>
    Private Sub cbo_ListeBases_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbo_ListeBases.SelectedIndexChanged

        Dim oFichier As claFileInfo
        Dim oBase As claBaseSQLSERVER

        ' The host is built from the machine name and the fixed instance name, matching the host
        ' that f_Action_Etape_6 writes for new bases.
        Dim oInstanceMachine As New claInstanceSQLSERVER
        oInstanceMachine.NomServeur = Environment.MachineName
        oInstanceMachine.NomInstance = "SQLEXPRESS_PELVATO"
        oInstanceMachine.Id = 0

        oFichier = New claFileInfo
        oFichier.HostName = oInstanceMachine.Serveur_Instance

        If Not cbo_ListeBases.SelectedItem Is Nothing Then

            ' Items come from _Bases.ListeBases, bound in f_Controle_Etape_4, so each one is a
            ' claBaseSQLSERVER.
            oBase = DirectCast(cbo_ListeBases.SelectedItem, claBaseSQLSERVER)
            oFichier.FilePath = oBase.Nom_Base

            Dim oDatabase As New claDataBasePlanning(oFichier)
            oDatabase.Open()

            Dim requete As claDataReader
            Dim oDataCommand As New CalreVo.Data.claDataObjectProvider(oDatabase.DataConnection)
            requete = oDataCommand.NewDataReader
            ' The chapter, sub-chapter and key values are the Description texts of the registry
            ' enums, so the query targets the planning-name entry.
            requete.CommandText = String.Format("SELECT VALEUR FROM SYS_REGISTRE WHERE CHAPITRE = '{0}' AND SOUS_CHAPITRE = '{1}' AND CLE = '{2}'",
                                                claEnumAcces.GetDescription(eChapitreSysRegistre.Information_Base),
                            claEnumAcces.GetDescription(eSousChapitreSysRegistre_Information.Base_Information),
                            claEnumAcces.GetDescription(eCleSysRegistre_Information_Base.NomPlanning)
                               )

            ' The fields change only when the query returns a row; otherwise they keep the
            ' previous selection's values.
            If requete.ExecuteReader Then
                If requete.HasRows Then
                    If requete.Read Then

                        txt_NomPlanning_Ecraser.BoxText = requete.GetString(0)
                        txt_Nom_Serveur.BoxText = Environment.MachineName & "\SQLEXPRESS_PELVATO"
                        txt_Nom_Base.BoxText = oFichier.FilePath
                        txt_Nom_Planning.BoxText = txt_NomPlanning_Ecraser.BoxText

                    End If
                End If
            End If
            ' The reader and the base are closed on every path through the selected-item branch,
            ' whether or not a row was read.
            requete.Close()
            oDatabase.Close()

        End If


    End Sub

End Class
