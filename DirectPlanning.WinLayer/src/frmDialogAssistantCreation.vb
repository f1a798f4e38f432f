' Runs a five-step wizard that builds a new planning in memory: pick a planning type, pick a model
' file or a blank planning, enter a name, set the "admin" password, then create. Each step has one
' panel in _tabPanelEtape, and the wizard tracks current, next and previous step numbers. A step's
' f_Controle_Etape_N check runs before leaving it, and its f_Action_Etape_N runs on entering it
' going forward; both are found by name through reflection. Step 5 builds the planning object, the
' admin user row, and either base records or an imported .mdpl2 model with progress callbacks. The
' caller reads the Planning and Password properties.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Graphics
Imports CalreVo.Kernel

Imports System.IO
Imports DirectPlanning.PrivilegeLayer


''' <summary>
''' The dialog owns the ClaAppPlanning it creates; it stays Nothing until step 5 has run
''' f_Creation_Planning.
''' </summary>
Public Class frmDialogAssistantCreation
    ''' <summary>
    ''' Shared bag that supplies localized text (Local), the licence and user settings. It is read
    ''' during construction by the step-1 title and action, so it must be assigned before
    ''' Formulaire_Initialiser.
    ''' </summary>
    Private _obag As claBag
    'Panel d'etapes
    Private _intEtapeCourante As Integer
    ''' <summary>
    ''' Step numbers are 1-based; 0 in _intEtapeCourante means no step has been shown yet.
    ''' </summary>
    Private _intEtapeSuivante As Integer
    Private _intEtapePrecedente As Integer
    ''' <summary>
    ''' Must equal the number of panels in _tabPanelEtape; reaching this step hides Next and offers
    ''' "Terminer".
    ''' </summary>
    Private Const _ctEtapeMaximum As Integer = 5

    ''' <summary>
    ''' Index i holds the panel of step i+1, so every lookup subtracts one from the step number.
    ''' </summary>
    Private _tabPanelEtape As New List(Of Panel)
    Private _lastPoint As Point
    ''' <summary>
    ''' Replaced by a new instance in f_Creation_Planning; WithEvents rebinds any handlers to the
    ''' new object.
    ''' </summary>
    Private WithEvents _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    Private _oclainfo As New claFileInfo


#Region "Gestion Forme / Evenements de la fiche"
    ''' <summary>
    ''' Order matters: controls must exist and _obag must be set before Formulaire_Initialiser shows
    ''' step 1, because that step's title and licence rules read _obag. Labels are localized
    ''' afterwards.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        '' Cette methode intègre le code de l initialisation de la fiche, affecte les styles et les interface du formulaire.
        _obag = p_oBag
        Formulaire_Initialiser()
        Formulaire_Localiser()

        ' Attached in code instead of with Handles; together with the MouseMove handler below, it
        ' lets the form be dragged by its title label.
        AddHandler lbl_Titre_Etape.MouseDown, AddressOf lbl_Titre_Etape_MouseDown
    End Sub
    ''' <summary>
    ''' Returns the raw text as typed, untrimmed and unencrypted, while the stored admin row holds
    ''' the encrypted form.
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return txt_Definir_Pwd.BoxText
        End Get
    End Property
    ''' <summary>
    ''' Nothing until the creation step has run; after a failed creation it may hold a partly built
    ''' planning.
    ''' </summary>
    Public ReadOnly Property Planning() As AppLayer.ClaAppPlanning
        Get
            Return _oPlanning
        End Get
    End Property
    ''' <summary>
    ''' Gives the form rounded top-right and bottom-left corners by clipping it to a path and
    ''' outlining that path on the background image.
    ''' </summary>
    Private Sub frmDialogAssistantCreation_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load


        ' Arrondi des angles de la fiche
        Me.SuspendLayout()

        ' Corner arcs use a 120x120 box. For a 500-wide form, the top-right arc sits in the
        ' rectangle (380,0,120,120) and sweeps 90 degrees from -90, which is the top of the
        ' circle, to the right edge.
        Dim lGP As GraphicsPath = New GraphicsPath
        lGP.AddLine(0, 0, Width, 0)
        lGP.AddArc(New Rectangle(Width - 120, 0, 120, 120), -90, 90)
        lGP.AddLine(Width, 0, Width, Height)
        lGP.AddLine(Width - 120, Height, 120, Height)
        lGP.AddArc(New Rectangle(0, Height - 120, 120, 120), 90, 90)
        lGP.AddLine(0, 0, Height, 0)

        ' Needs a BackgroundImage at load time, since Graphics.FromImage throws when given
        ' Nothing.
        Using g As Graphics = Graphics.FromImage(Me.BackgroundImage)
            Using pPen As New Pen(Brushes.Black, 2)
                g.DrawPath(pPen, lGP)
            End Using
            g.DrawImage(Me.BackgroundImage, New Point(0, 0))
        End Using

        ' Clipping to the path makes the cut-off corners neither painted nor clickable.
        Me.Region = New Region(lGP)

        ' Double buffering with all painting in WM_PAINT limits flicker from the Refresh calls on
        ' Activated and Move.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        lGP.Dispose()

        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Initialisation de la fiche
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Initialiser()

        ' Insertion order defines the step-to-panel mapping used by f_Affiche_Panel_Etape and
        ' f_Etape_Active_Controle.
        _tabPanelEtape.Insert(0, pnl_Etape1)
        _tabPanelEtape.Insert(1, pnl_Etape2)
        _tabPanelEtape.Insert(2, pnl_Etape3)
        _tabPanelEtape.Insert(3, pnl_Etape4)
        _tabPanelEtape.Insert(4, pnl_Etape5)

        ' Starting at 0 lets the first f_Etape_Suivante pass validation, because f_Controle_Etape
        ' accepts 0. No panel is hidden, since 0 is outside 1..5.
        _intEtapeCourante = 0

        ' Trace: current 0, previous clamped to 1, next 1. Panel 1 is shown, Back is hidden,
        ' current becomes 1, and f_Action_Etape_1 applies the licence restrictions.
        f_Etape_Suivante()

    End Sub
    ''' <summary>
    ''' Initialisation des menus
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Fomulaire_Configurer()


    End Sub
    ''' <summary>
    ''' Initialisation des libelles du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()
        ' Each text comes from _obag.Local by key under My.Resources.ID_RES, with the French
        ' wording passed as the third argument.
        lbl_Titre_Etape_1.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1851", "Bienvenue dans l'assistant de création d'un nouveau planning.")
        lbl_Titre_Etape_2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1852", "Vous avez choisi un planning préconfiguré se basant sur un modèle métier.")
        lbl_Titre_Etape_3.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1853", "Merci de saisir une description courte pour ce planning.")
        lbl_Titre_Etape_4.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1854", "Direct Planning dispose d'une gestion des habilitations par utilisateur.")
        lbl_Titre_Etape_5.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1855", "La création de votre planning est en cours, merci de patienter …")

        lbl_Selection_Etape_1.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1856", "Quel type de planning désirez-vous créer ?")
        rdo_Option_Type_Industrie.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1857", "Un planning de type « Industrie ».")
        rdo_Option_Type_Projet.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1858", "Un planning de type « Projet ».")
        rdo_Option_Type_Service.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1859", "Un planning de type « Service ».")
        lbl_Selection_Etape_2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1860", "Veuillez sélectionner votre modèle métier :")
        txt_Nom_Planning.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1201", "Nom du planning")

        lbl_Etape_4_2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1861", "Merci de définir un mot de passe pour l'administrateur de ce planning (Utilisateur « admin » ):")
        txt_Definir_Pwd.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1862", "Définir un mot de passe")
        txt_Confirmer_Pwd.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1863", "Confirmer ce mot de passe  ")

        btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        btnPrecedent.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0685", "Précédent")
        btnSuivant.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0686", "Suivant")

        Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1864", "Nouveau planning")

    End Sub
    ''' <summary>
    ''' Moves forward one step. It returns False without moving if the current step's check fails;
    ''' otherwise it shows the next step and returns that step's action result.
    ''' </summary>
    Private Function f_Etape_Suivante() As Boolean

        If Not f_Controle_Etape(_intEtapeCourante) Then
            Return False
        End If

        _intEtapePrecedente = _intEtapeCourante
        ' Back from step 1 is never offered, so the clamp only keeps previous at a valid panel
        ' number on the first call, where current is 0.
        If _intEtapePrecedente = 0 Then _intEtapePrecedente = 1
        _intEtapeSuivante = _intEtapeCourante + 1

        ' f_Etape_Active always returns True, so next is simply current+1; the loop only matters
        ' if steps become optional.
        While Not (f_Etape_Active(_intEtapeSuivante))
            _intEtapeSuivante = _intEtapeSuivante + 1
        End While


        ' These calls run before _intEtapeCourante is updated, because f_Affiche_Panel_Etape uses
        ' the old current value to hide the previous panel.
        Me.f_Affiche_Panel_Etape(_intEtapeSuivante)
        Me.f_Affiche_Titre_Etape(_intEtapeSuivante)
        Me.f_Positionne_Bouton_Etape(_intEtapeSuivante)

        ' Set before the action runs so that step 5 and btnAnnuler_Click see the new current step.
        _intEtapeCourante = _intEtapeSuivante

        ' For step 5 a False result means creation failed; the wizard still stays on step 5 with
        ' Cancel re-enabled.
        Return f_Action_Etape(_intEtapeSuivante)


    End Function
    ''' <summary>
    ''' Going back skips the current step's check and does not rerun the earlier step's action, so
    ''' step 1's licence rules and step 2's list keep their state.
    ''' </summary>
    Private Function f_Etape_Precedente() As Boolean


        While Not (f_Etape_Active(_intEtapePrecedente))
            _intEtapePrecedente -= 1
        End While
        Me.f_Affiche_Panel_Etape(_intEtapePrecedente)
        Me.f_Affiche_Titre_Etape(_intEtapePrecedente)
        Me.f_Positionne_Bouton_Etape(_intEtapePrecedente)


        ' Trace: on step 4, previous is 3. Back shows 3, sets current to 3 and previous to 2, so
        ' repeated Back walks 4, 3, 2, 1.
        _intEtapeCourante = _intEtapePrecedente
        _intEtapePrecedente += -1
        Return True

    End Function
    ''' <summary>
    ''' Hides the panel of the current step and shows the requested one; numbers outside 1..5,
    ''' including the initial 0, are ignored on either side.
    ''' </summary>
    Private Sub f_Affiche_Panel_Etape(ByVal p_intEtape As Integer)

        If _intEtapeCourante > 0 And _intEtapeCourante <= _ctEtapeMaximum Then
            _tabPanelEtape(_intEtapeCourante - 1).Visible = False
        End If
        If p_intEtape > 0 And p_intEtape <= _ctEtapeMaximum Then
            _tabPanelEtape(p_intEtape - 1).Visible = True
        End If

        f_Etape_Active_Controle(p_intEtape)
    End Sub
    ''' <summary>
    ''' Focuses the control with the lowest TabIndex on the step's panel. For indexes 3, 1 and 2 it
    ''' picks the one with 1; on a tie the first in Controls order wins because the test is strict.
    ''' The 10000 start means controls at or above that index are never chosen.
    ''' </summary>
    Private Sub f_Etape_Active_Controle(ByVal p_intEtape As Integer)
        Dim pFirstControl As Control = Nothing
        Dim pIndex As Int32 = 10000
        ' p_intEtape must be 1..5; any other value makes the List indexer throw
        ' ArgumentOutOfRangeException.
        For Each _c As Control In _tabPanelEtape(p_intEtape - 1).Controls
            If pIndex > _c.TabIndex Then
                pFirstControl = _c
                pIndex = _c.TabIndex
            End If
        Next

        If Not pFirstControl Is Nothing Then
            pFirstControl.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Accepts 6 as well as 1..5. Step 6 has no panel and is only used by f_Action_Etape_5 to show
    ''' the success title.
    ''' </summary>
    Private Sub f_Affiche_Titre_Etape(ByVal p_intEtape As Integer)
        If p_intEtape > 0 And p_intEtape <= 6 Then
            Select Case p_intEtape
                Case 1
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1865", "Sélection du type de planning")
                Case 2
                    ' If no type option is checked, the title keeps its previous text.
                    If rdo_Option_Type_Industrie.Checked Then
                        lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1866", "Sélection du modèle pour un planning de type « Industrie »")
                    ElseIf rdo_Option_Type_Projet.Checked Then
                        lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1867", "Sélection du modèle pour un planning de type « Projet »")
                    ElseIf rdo_Option_Type_Service.Checked Then
                        lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1868", "Sélection du modèle pour un planning de type « Service »")
                    End If
                Case 3
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1869", "Saisie du nom du planning")
                Case 4
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1870", "Saisie du mot de passe de l'administrateur")
                Case 5
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1871", "Création du planning en cours")
                Case 6
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1872", "Création terminée avec succès")
            End Select
        End If
    End Sub
    ''' <summary>
    ''' On step 5, f_Action_Etape_5 runs right after this and overrides the Cancel label and enabled
    ''' state until creation finishes.
    ''' </summary>
    Private Sub f_Positionne_Bouton_Etape(ByVal p_intEtape As Integer)
        If p_intEtape = 1 Then
            btnPrecedent.Visible = False
        Else
            btnPrecedent.Visible = True
        End If
        If p_intEtape = _ctEtapeMaximum Then
            btnSuivant.Visible = False
            btnAnnuler.Focus()
            btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1058", "Terminer")

        Else
            btnSuivant.Visible = True
            btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        End If
    End Sub

#End Region
#Region "Methodes de déléguées"
    ''' <summary>
    ''' Calls the private method named "f_Controle_Etape_" plus the step number, so step 3 calls
    ''' f_Controle_Etape_3. Renaming such a method makes InvokeMember throw MissingMethodException.
    ''' Steps outside 1..5 and non-Boolean results pass.
    ''' </summary>
    Private Function f_Controle_Etape(ByVal p_intEtape As Integer) As Boolean
        If p_intEtape <= 0 Then Return True
        If p_intEtape > 5 Then Return True
        Dim pObjet As Object
        pObjet = Me.GetType.InvokeMember("f_Controle_Etape_" & p_intEtape.ToString, Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, Me, New Object() {})
        If pObjet.GetType Is GetType(System.Boolean) Then
            Return DirectCast(pObjet, Boolean)
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Same name-based dispatch as f_Controle_Etape, for the "f_Action_Etape_" methods run on
    ''' entering a step going forward.
    ''' </summary>
    Private Function f_Action_Etape(ByVal p_intEtape As Integer) As Boolean
        If p_intEtape <= 0 Then Return True
        If p_intEtape > 5 Then Return True
        Dim pObjet As Object
        pObjet = Me.GetType.InvokeMember("f_Action_Etape_" & p_intEtape.ToString, Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, Me, New Object() {})
        If pObjet.GetType Is GetType(System.Boolean) Then
            Return DirectCast(pObjet, Boolean)
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Every step is active; both navigation loops rely on this to stop.
    ''' </summary>
    Private Function f_Etape_Active(ByVal p_intEtape As Integer)
        Return True
    End Function
    ' Méthodes de vérification des étapes
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_1() As Boolean
        Return True
    End Function
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_2() As Boolean
        ' The blank-planning entry is a real item, so this fails only when nothing at all is
        ' selected.
        If lst_Etape2.SelectedItem Is Nothing Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1873", "Vous devez sélectionner un modèle."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_3() As Boolean
        ' The name must have 1 to 250 characters after trimming; "   " trims to length 0 and is
        ' refused.
        If txt_Nom_Planning.BoxText.Trim.Length = 0 Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1874", "Vous devez saisir un nom pour ce planning."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        ElseIf txt_Nom_Planning.BoxText.Trim.Length > 250 Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1875", "Le nom saisi est trop long."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_4() As Boolean
        ' Length is checked on the untrimmed text, so "ab" fails but "ab " passes. The
        ' confirmation must match the definition exactly.
        If txt_Definir_Pwd.BoxText.Length < 3 Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1876", "Le mot de passe ne peut pas être composé de moins de 3 caractères."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        ElseIf txt_Definir_Pwd.BoxText <> txt_Confirmer_Pwd.BoxText Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1877", "Les deux mots de passe saisis ne correspondent pas."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_5() As Boolean
        Return True
    End Function
    ' Méthodes d'actions des étapes
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_1() As Boolean
        ' Licence offer rules: TPE disables Industrie and preselects Projet; Service disables
        ' Industrie and Projet and preselects Service; other offers leave every option enabled.
        Select Case _obag.Licence.Global.Type_Offre
            Case AppLayer.eTypeOffre.TPE
                rdo_Option_Type_Industrie.Enabled = False
                rdo_Option_Type_Projet.Checked = True
            Case AppLayer.eTypeOffre.Service
                rdo_Option_Type_Industrie.Enabled = False
                rdo_Option_Type_Projet.Enabled = False
                rdo_Option_Type_Service.Checked = True
        End Select
        Return True
    End Function
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_2() As Boolean

        ' Runs on each forward entry to step 2, so changing the type on step 1 reloads the model
        ' list for that type.
        Dim pRepertoire As String
        If rdo_Option_Type_Industrie.Checked Then
            pRepertoire = "industrie"
        ElseIf rdo_Option_Type_Projet.Checked Then
            pRepertoire = "projet"
        ElseIf rdo_Option_Type_Service.Checked Then
            pRepertoire = "service"
        Else
            pRepertoire = ""
        End If

        ' With language "fr" and Projet checked, this reads
        ' StartupPath\DataInitServer\Model\fr\projet. With no option checked, the folder is
        ' Model\fr\ itself.
        Dim p As New IO.DirectoryInfo(Application.StartupPath & "\DataInitServer\Model\" & _obag.Local.Language & "\" & pRepertoire)

        lst_Etape2.Items.Clear()
        lst_Etape2.ValueMember = "NomFichier"
        lst_Etape2.DisplayMember = "NomFichier"

        ' The blank entry is built with the bag because its display text is localized; file
        ' entries show their file name and need none.
        lst_Etape2.Items.Add(New Fichier(Nothing, _obag))
        If p.Exists Then

            ' on traite les fichiers .mdpl2
            For Each lFileInfo As IO.FileInfo In p.GetFiles("*.mdpl2")
                lst_Etape2.Items.Add(New Fichier(lFileInfo))
            Next

        End If

        ' The list always holds at least the blank entry, so index 0 is always selected and a
        ' blank planning is the default.
        If lst_Etape2.Items.Count > 0 Then
            lst_Etape2.SelectedIndex = 0
        End If

        Return True
    End Function
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_3() As Boolean
        Return True
    End Function
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_4() As Boolean
        Return True
    End Function
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_5() As Boolean

        ' Back and Cancel are locked while creation runs on the UI thread; Update repaints now so
        ' the locked state shows before the work starts.
        Me.lbl_Msg_Fin_Etape.Visible = False
        btnPrecedent.Visible = False
        btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        btnAnnuler.Enabled = False
        Me.Update()


        'Cette méthode creer le planning et le sauvegarde
        If Not f_Creation_Base() Then
            ' Cancel is re-enabled with the "Annuler" label, so btnAnnuler_Click asks for
            ' confirmation and closes with Cancel.
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1878", "Une erreur s'est produite lors de la création de la base : opération annulée."), _obag.Local.GetText(My.Resources.ID_RES, "_#1879", "Création d'un planning"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            btnAnnuler.Enabled = True
            Return False
        End If


        ' Step 6 only switches the title to the success text; _intEtapeCourante stays 5.
        f_Affiche_Titre_Etape(6)

        btnAnnuler.Enabled = True
        lbl_Msg_Fin_Etape.Visible = True

        prg_Database.Visible = False
        lbl_Etape_Progression_Courante.Visible = False
        lbl_Titre_Etape_5.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1881", "L'opération s'est déroulée avec succès.")
        lbl_Msg_Fin_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1882", "Votre planning est maintenant initialisé en mémoire.%1Utilisez la fonction « Enregistrer » lorsque vous souhaiterez enregistrer définitivement votre planning sur disque.", System.Environment.NewLine)
        ' The "Terminer" label is what btnAnnuler_Click checks to close with OK rather than ask
        ' for confirmation.
        btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1058", "Terminer")

        prg_Database.Visible = False
        lbl_Etape_Progression_Courante.Visible = False

        Return True

    End Function

    ''' <summary>
    ''' Création d'une base
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Creation_Base() As Boolean

        Dim oclainfo As New claFileInfo
        Dim p_eNiveauVue As eTypePlanning

        If rdo_Option_Type_Industrie.Checked Then
            p_eNiveauVue = eTypePlanning.Industrie
        ElseIf rdo_Option_Type_Projet.Checked Then
            p_eNiveauVue = eTypePlanning.Projet
        ElseIf rdo_Option_Type_Service.Checked Then
            p_eNiveauVue = eTypePlanning.Service
        End If

        ' The bar marks three fixed stages (1, 2, 3). A model import then raises Maximum to 3 plus
        ' its own count and advances past 3.
        prg_Database.Value = 1

        Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1883", "Création du planning")
        Me.lbl_Etape_Progression_Courante.Update()
        ' The planning type passed here comes from the step-1 option checked at this point.
        If f_Creation_Planning(p_eNiveauVue) = False Then
            Threading.Thread.Sleep(500)
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1884", "Erreur lors de la création de la base"), _obag.Local.GetText(My.Resources.ID_RES, "_#1879", "Création d'un planning"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If


        Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1885", "Création de l'utilisateur <Admin>")
        Me.lbl_Etape_Progression_Courante.Update()

        prg_Database.Value = 2

        ' A False result only delays; creation continues.
        If Not f_Creer_Utilisateur() Then
            Threading.Thread.Sleep(500)
        End If

        'On vérifie si l'on doit créer la base à partir d'un modèle ou non.
        If Me.lst_Etape2.SelectedItem Is Nothing OrElse IsNothing(DirectCast(lst_Etape2.SelectedItem, Fichier).PropFichier) Then
            ' Base records are generated only for a blank planning; a model import supplies its
            ' own data instead.
            If Not _oPlanning.Creation_Enregistrements_Base() Then
                Return False
            End If
        End If

        Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1886", "Configuration du planning")
        Me.lbl_Etape_Progression_Courante.Update()
        prg_Database.Value = 3

        Threading.Thread.Sleep(500)

        ' For a blank planning this returns True at once without loading anything.
        If Not f_Importe_Fichier_DP2() Then
            Return False
        End If

        ' Stores the name from step 3, as typed and untrimmed, under
        ' INFORMATION/BASE/NOM_DESCRIPTION in the planning's system registry.
        _oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.INFORMATION, SysRegistre.eSousChapitreSysRegistre_Information.BASE, SysRegistre.eCleSysRegistre_Information_Base.NOM_DESCRIPTION, txt_Nom_Planning.BoxText)
        _oPlanning.Recopie_Datasets()


        Return True
    End Function

#End Region
#Region " Gestion chargement fichier modèle "
    ''' <summary>
    ''' Gestion de la progression du chargement fichier d'init
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Etape_Progression(ByVal e As FichierEventArg)
        ' Maps loader progress codes to label text. Codes 2 and 1000 to 1002 are recognized but
        ' leave the label unchanged; unlisted codes are ignored.
        Select Case CInt(e.Valeur)
            Case 1
                lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1887", "Chargement du fichier principal")
            Case 2, 1000, 1001, 1002
            Case 2000
                Me.lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1888", "Décodage des informations")
            Case 2001
                lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1889", "Chargement de l'entête de fichier")
            Case 2002
                lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1068", "Chargement des données")
        End Select
        ' The load runs on the UI thread, so DoEvents lets the new label text paint during it.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Increment de 1 de l'etape de progression courante
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Increment_Progression(ByVal e As FichierEventArg)
        ' The cap stops extra increments from pushing Value past Maximum, which ProgressBar
        ' rejects with an exception.
        If prg_Database.Value < prg_Database.Maximum Then
            prg_Database.Value += 1
        End If
    End Sub
    ''' <summary>
    ''' Remise à zero de la valeur courante de l'etape de progression
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Raz_Progression(ByVal e As FichierEventArg)
        ' Resets to 3, the value reached after the fixed creation stages, not to zero.
        prg_Database.Value = 3
    End Sub
    ''' <summary>
    ''' Initialise la valeur Max de la barre de progression
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Set_Max_Progression(ByVal e As FichierEventArg)
        ' Example: a loader reporting 10 units makes Maximum 13, three fixed stages plus ten
        ' increments.
        prg_Database.Maximum = 3 + CInt(e.Valeur)
    End Sub
    ''' <summary>
    ''' Íntègre la création de la base à partir d'un modèle
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Importe_Fichier_DP2() As Boolean
        Dim pFichier As claFichierDP
        Dim oclainfo As New claFileInfo


        ' The loader is bound to the planning created earlier in f_Creation_Base, so it must run
        ' after f_Creation_Planning.
        pFichier = New claFichierDP(_oPlanning)
        ' No selection counts as failure here, which aborts creation.
        If lst_Etape2.SelectedItem Is Nothing Then
            Return False
        End If
        If IsNothing(DirectCast(lst_Etape2.SelectedItem, Fichier).PropFichier) Then
            Return True
        End If

        ' Progress events are wired only for the duration of the load and removed once it
        ' succeeds.
        AddHandler pFichier.Etape_Progression, AddressOf Me.Etape_Progression
        AddHandler pFichier.Increment_Progression, AddressOf Me.Increment_Progression
        AddHandler pFichier.Raz_Progression, AddressOf Me.Raz_Progression
        AddHandler pFichier.Set_Max_Progression, AddressOf Me.Set_Max_Progression

        ' Loads the chosen model by full path; on failure the loader's own error message is shown.
        If Not pFichier.Chargement(DirectCast(lst_Etape2.SelectedItem, Fichier).PropFichier.FullName) Then
            MessageBox.Show(Me, pFichier.Message_Erreur, _
                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        RemoveHandler pFichier.Etape_Progression, AddressOf Me.Etape_Progression
        RemoveHandler pFichier.Increment_Progression, AddressOf Me.Increment_Progression
        RemoveHandler pFichier.Raz_Progression, AddressOf Me.Raz_Progression
        RemoveHandler pFichier.Set_Max_Progression, AddressOf Me.Set_Max_Progression

        ' Marks the planning as coming from a file, flags it as a model when the file type says
        ' so, records the model path, and adds it to the user's recent documents.
        _oPlanning.FileInfo.Est_Fichier = True

        If pFichier.Type_Fichier = eTypeFichier.MODELE Then
            _oPlanning.Est_Modele = True
        Else
            _oPlanning.Est_Modele = False
        End If

        _oPlanning.FileInfo.FilePath = DirectCast(lst_Etape2.SelectedItem, Fichier).PropFichier.FullName
        _obag.UserGlobalSettings.AddDocRecent(_oPlanning.FileInfo)

        Return True
    End Function
#End Region
    ''' <summary>
    ''' Cette methode creer le planning
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Creation_Planning(Optional ByVal p_TypePlanning As eTypePlanning = eTypePlanning.Industrie) As Boolean
        '' Création d'un planning vierge
        Try
            ' Any exception from construction or Nouveau is turned into False; f_Creation_Base
            ' then shows the error.
            _oPlanning = New AppLayer.ClaAppPlanning(_obag)
            _oPlanning.Nouveau(p_TypePlanning)
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Fills the "admin" user row with ID 0. It returns True or throws when encryption fails, so
    ''' the Sleep branch in f_Creation_Base is never taken.
    ''' </summary>
    Private Function f_Creer_Utilisateur() As Boolean
        Dim pSysUser As dsSysUser.SYS_USERRow

        Dim pCreationUser As Boolean = False
        Dim oClaCryptage As New ClaCryptographie("<encryption-key>", "<encryption-iv>")

        ' Reuses row ID 0 if the new planning already contains it; otherwise a detached row is
        ' made and added at the end.
        pSysUser = _oPlanning.dsSysUser.SYS_USER.FindByID_USER(0)

        If pSysUser Is Nothing Then
            pSysUser = _oPlanning.dsSysUser.SYS_USER.NewSYS_USERRow
            pCreationUser = True
        End If

        pSysUser.ID_USER = 0
        pSysUser.FLAG_ACTIF = True
        pSysUser.NOM = "Administrateur"
        pSysUser.PRENOM = ""
        pSysUser.LOGIN = "admin"
        pSysUser.PASSWORD = txt_Definir_Pwd.BoxText.Trim
        pSysUser.PRIVILEGES = 31
        pSysUser.NIVEAU_ACCES_PLANNING = eNiveauAccesUtilisateur.AdministrateurSysteme
        pSysUser.EMAIL = ""
        pSysUser.ID_MODE_AFFICHAGE_DEFAUT = eTypeDefaultModeAffichage.eAffichageDefaut

        ' The password is replaced by its encrypted form, which is computed from the untrimmed
        ' text; the trimmed value set above does not survive.
        If oClaCryptage.EncrypteChaine(txt_Definir_Pwd.BoxText) Then
            pSysUser.PASSWORD = oClaCryptage.ChaineEncryptee
        Else
            Throw New Exception("Error While Cripting password")
        End If

        ' A reused row is already in the table and is edited in place; only a new row needs
        ' adding.
        If pCreationUser Then
            _oPlanning.dsSysUser.SYS_USER.AddSYS_USERRow(pSysUser)

        End If


        Return True
    End Function
#Region "Fonctions ou Procédures évènementielles"

    ''' <summary>
    ''' Focus is set again after the step action has run, since f_Etape_Suivante focuses the panel
    ''' before calling the action.
    ''' </summary>
    Private Sub btnSuivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuivant.Click
        f_Etape_Suivante()
        f_Etape_Active_Controle(_intEtapeCourante)
    End Sub
    Private Sub btnPrecedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrecedent.Click
        f_Etape_Precedente()
        f_Etape_Active_Controle(_intEtapeCourante)
    End Sub
    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        ' On step 1 the dialog closes without asking.
        If Not _intEtapeCourante = 1 Then
            Dim plibelleMsgBox As String
            Dim plibelleMsgBoxConfirm As String

            plibelleMsgBoxConfirm = _obag.Local.GetText(My.Resources.ID_RES, "_#1890", "Confirmation annulation")
            plibelleMsgBox = _obag.Local.GetText(My.Resources.ID_RES, "_#1891", "Etes-vous sûr de vouloir annuler la création du planning ?")

            ' On step 5 the label differs from "Annuler" only after a successful creation, so that
            ' case closes with OK and the planning is kept.
            If (_intEtapeCourante = 5) And btnAnnuler.Text <> _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler") Then
                DialogResult = Windows.Forms.DialogResult.OK

            ElseIf Not MessageBox.Show(plibelleMsgBox, plibelleMsgBoxConfirm, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then

                ' Answering No leaves the wizard open where it was.
                Return

            Else
                DialogResult = Windows.Forms.DialogResult.Cancel

            End If
        End If

        Close()
    End Sub
    Private Sub txt_Import_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Escape behaves like the Cancel button. Enter inside a VSTextBox moves focus to the next
    ''' control rather than advancing, so Enter in the first password box goes to the confirmation
    ''' box.
    ''' </summary>
    Private Sub frmDialogAssistantCreation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnAnnuler_Click(Me, EventArgs.Empty)
        ElseIf e.KeyCode() = Keys.Enter Then
            If ActiveControl.GetType Is GetType(CalreVo.Controls.VSTextBox) Then
                Me.SelectNextControl(ctl:=ActiveControl, _
                                     forward:=True _
                                     , tabStopOnly:=False _
                                     , nested:=True _
                                     , wrap:=False)
            ElseIf _intEtapeCourante < _ctEtapeMaximum Then
                f_Etape_Suivante()
                f_Etape_Active_Controle(_intEtapeCourante)
            End If
        End If
    End Sub
    Private Sub lbl_Titre_Etape_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbl_Titre_Etape.MouseMove
        If e.Button() = Windows.Forms.MouseButtons.Left Then
            Me.SuspendLayout()
            ' Example: with _lastPoint (10,5) and the cursor at (40,20) on the label, the form's
            ' top-left goes to the label-relative point (30,15) on screen, keeping the grab point
            ' under the cursor.
            Me.Location = lbl_Titre_Etape.PointToScreen(New Point(e.X - _lastPoint.X, e.Y - _lastPoint.Y))
            Me.ResumeLayout()
        End If

    End Sub
    Private Sub frmFichiersRecents_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Repaints the whole form, including the outline drawn on the background image, whenever
        ' it is activated or moved.
        Me.Refresh()
    End Sub

    Private Sub frmFichiersRecents_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Me.Refresh()

    End Sub


#End Region
#Region "Class interne décrivant le type fichier"
    ''' <summary>
    ''' Item type of the model list; a Nothing file means a blank planning with no model.
    ''' </summary>
    Private Class Fichier
        Private _obag As claBag
        Private _Fichier As FileInfo
        Public Sub New(ByVal Fichier As System.IO.FileInfo, Optional ByVal p_obag As claBag = Nothing)
            _Fichier = Fichier
            _obag = p_obag
        End Sub

        Public ReadOnly Property PropFichier() As FileInfo
            Get
                Return _Fichier
            End Get
        End Property

        ''' <summary>
        ''' Used as both the display and value member of the list. Example: "Atelier.mdpl2" shows as
        ''' "Atelier". The blank entry reads its text through the bag, so that entry must be built
        ''' with one.
        ''' </summary>
        Public ReadOnly Property NomFichier() As String
            Get
                If IsNothing(_Fichier) Then
                    Return _obag.Local.GetText(My.Resources.ID_RES, "_#2858", "Planning vierge - Aucun élément préconfiguré")
                Else
                    Return _Fichier.Name.Replace(_Fichier.Extension, "")
                End If
            End Get
        End Property
    End Class
#End Region
End Class
