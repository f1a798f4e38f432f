' Runs a seven-step wizard for choosing a planning to open and hands the choice back through
' read-only properties once DialogResult is OK. The user can pick a base on a SQL instance of a
' chosen computer, a demonstration file from the application's example folders, or a file from an
' open-file dialog. The current, next and previous step numbers are kept in fields.
' f_Etape_Suivante runs the check of the step being left, skips the steps f_Etape_Active rules out
' for the chosen option, shows the new panel, title and buttons, and then runs that step's action;
' checks and actions are found by reflection from the names f_Controle_Etape_N and
' f_Action_Etape_N. Step 2's check loads the bases for step 3 and step 6's action loads the demo
' list, and both swap Next for Open, whose click builds the final claFileInfo.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports CalreVo.Data
Imports CalreVo.Kernel

''' <summary>
''' The caller reads Planning, InfoFichier, Utilisateur and Password after the form has closed or
''' hidden itself with DialogResult OK.
''' </summary>
Public Class frmDialogAssistantOuvrir

    ''' <summary>
    ''' Shared bag for localisation (Local.GetText, Local.Language) and user settings (last server,
    ''' last folder, recent documents). It is set in the constructor and read by most methods, so it
    ''' must not be Nothing.
    ''' </summary>
    Private _obag As claBag

    ''' <summary>
    ''' Step currently shown. It is 1 to 7 once the constructor has run, and 0 only before the first
    ''' move, which f_Affiche_Panel_Etape treats as no panel to hide.
    ''' </summary>
    Private _intEtapeCourante As Integer
    ''' <summary>
    ''' Scratch value for the step being moved to in f_Etape_Suivante.
    ''' </summary>
    Private _intEtapeSuivante As Integer
    ''' <summary>
    ''' Step that Previous returns to. f_Etape_Precedente walks it down past inactive steps and then
    ''' lowers it by one, so repeated presses keep stepping back.
    ''' </summary>
    Private _intEtapePrecedente As Integer

    ''' <summary>
    ''' Number of steps and panels. Step N shows _tabPanelEtape(N - 1), so this must match the seven
    ''' panels added in Formulaire_Initialiser and the f_Controle_Etape_N and f_Action_Etape_N
    ''' methods looked up by name.
    ''' </summary>
    Private Const _ctEtapeMaximum As Integer = 7
    Private _tabPanelEtape As New List(Of Panel)

    ''' <summary>
    ''' Offset read by the title-label drag in lbl_Titre_Etape_MouseMove, where it is subtracted
    ''' from the cursor position.
    ''' </summary>
    Private _lastPoint As Point
    ''' <summary>
    ''' Events of this script object drive prg_Database; it is created in f_Creation_Base.
    ''' </summary>
    Private WithEvents _oScript As DirectPlanning.DataLayer.claDataScriptDP
    ''' <summary>
    ''' Blank planning created by f_Creation_Base_Vierge and exposed through Planning; its import
    ''' events also drive prg_Database.
    ''' </summary>
    Private WithEvents _oPlanning As AppLayer.ClaAppPlanning

    ''' <summary>
    ''' Result descriptor returned by InfoFichier. The file-selection functions and the server
    ''' branch of btnOuvrir_Click replace it with a new object, while the demo branch edits it in
    ''' place.
    ''' </summary>
    Private _oclainfo As New claFileInfo

    ''' <summary>
    ''' Set once the server list has been filled, so cbo_ListeServeur_DropDown scans for servers
    ''' only on the first drop-down.
    ''' </summary>
    Private _blnlstCharge As Boolean = False
    ''' <summary>
    ''' Set after step 2's action first runs, so the last-used server is prefilled only once and
    ''' later visits keep what the user typed.
    ''' </summary>
    Private _blnEtape2 As Boolean = False

    ''' <summary>
    ''' Credentials handed back with the result. Each selection path sets both, empty for plain
    ''' .dpl2 files and demos.
    ''' </summary>
    Private _strUser As String
    Private _strPwd As String

    ''' <summary>
    ''' Initialisation runs before localisation: Formulaire_Initialiser already moves to step 1, and
    ''' Formulaire_Localiser then sets the button and label texts on top of that.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _obag = p_oBag
        Formulaire_Initialiser()
        Formulaire_Localiser()

        AddHandler lbl_Titre_Etape.MouseDown, AddressOf lbl_Titre_Etape_MouseDown
    End Sub

    ''' <summary>
    ''' Nothing unless f_Creation_Base has run, since only f_Creation_Base_Vierge assigns
    ''' _oPlanning.
    ''' </summary>
    Public ReadOnly Property Planning As AppLayer.ClaAppPlanning
        Get
            Return _oPlanning
        End Get
    End Property

    ''' <summary>
    ''' Returns whichever _oclainfo object is current; several methods replace it, so it should be
    ''' read after the dialog has ended.
    ''' </summary>
    Public ReadOnly Property InfoFichier As claFileInfo
        Get
            Return _oclainfo
        End Get
    End Property

    Public ReadOnly Property Utilisateur As String
        Get
            Return _strUser
        End Get
    End Property

    Public ReadOnly Property Password As String
        Get
            Return _strPwd
        End Get
    End Property

    ''' <summary>
    ''' Clips the window to a shape with rounded top-right and bottom-left corners and traces that
    ''' outline on the background image. Each corner arc lies in a 120 by 120 box, giving a 60-pixel
    ''' radius. The top-right arc starts at -90 degrees (top) and sweeps 90 to the right edge; the
    ''' bottom-left arc starts at 90 (bottom) and sweeps to the left edge.
    ''' </summary>
    Private Sub frmDialogAssistantOuvrir_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.SuspendLayout()
        Dim GP_Body As New GraphicsPath()
        GP_Body.AddLine(0, 0, Me.Width, 0)
        GP_Body.AddArc(New Rectangle(Me.Width - 120, 0, 120, 120), -90, 90)
        GP_Body.AddLine(Me.Width, 0, Me.Width, Me.Height)
        GP_Body.AddLine(Me.Width - 120, Me.Height, 120, Me.Height)
        GP_Body.AddArc(New Rectangle(0, Me.Height - 120, 120, 120), 90, 90)
        GP_Body.AddLine(0, 0, Me.Height, 0)
        ' Graphics.FromImage needs BackgroundImage to be set, otherwise the call throws.
        Dim g As Graphics = Graphics.FromImage(Me.BackgroundImage)
        Using oPen As New Pen(Brushes.Black, 2)
            g.DrawPath(oPen, GP_Body)
        End Using
        g.DrawImage(Me.BackgroundImage, New Point(0, 0))
        g.Dispose()

        ' The region, not the drawn line, is what removes the corners from the window; the path is
        ' disposed only after the region has been built from it.
        Me.Region = New Region(GP_Body)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        GP_Body.Dispose()
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Initialisation du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Initialiser()
        ' Panels are stored in step order, so index = step - 1; f_Affiche_Panel_Etape and
        ' f_Etape_Active_Controle both rely on that.
        _tabPanelEtape.Insert(0, pnl_Etape1)
        _tabPanelEtape.Insert(1, pnl_Etape2)
        _tabPanelEtape.Insert(2, pnl_Etape3)
        _tabPanelEtape.Insert(3, pnl_Etape4)
        _tabPanelEtape.Insert(4, pnl_Etape5)
        _tabPanelEtape.Insert(5, pnl_Etape6)
        _tabPanelEtape.Insert(6, pnl_Etape7)
        ' Step 0 means before the first step. f_Controle_Etape(0) returns True without calling
        ' anything and f_Affiche_Panel_Etape hides nothing, so the f_Etape_Suivante call below
        ' lands on step 1.
        _intEtapeCourante = 0
        ' The example language defaults to the interface language; it picks the root folder
        ' scanned by f_Action_Etape_6.
        If _obag.Local.Language = "fr" Then
            rdo_Exemple_fr.Checked = True
            rdo_Exemple_en.Checked = False
        Else
            rdo_Exemple_fr.Checked = False
            rdo_Exemple_en.Checked = True
        End If
        f_Etape_Suivante()
    End Sub

    Public Sub Fomulaire_Configurer()

    End Sub

    ''' <summary>
    ''' Texts are fetched by key from the resource set. lbl_Titre_Etape is left out because
    ''' f_Affiche_Titre_Etape sets it per step, and f_Positionne_Bouton_Etape gives btnAnnuler
    ''' another text at the last step.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler") 'Annuler"
        btnPrecedent.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0685", "Précédent") 'Précédent"
        btnSuivant.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0686", "Suivant") 'Suivant"

        btnOuvrir.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1962", "Ouvrir ce planning") 'Ouvrir ce planning"
        Me.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1963", "Ouvrir un planning")


        rdo_Ouvrir_Demo.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1964", "Ouvrir un planning de démonstration")
        rdo_Ouvrir_1_2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1965", "Importer un planning DirectPlanning 1.2 %1", "(.dpl)")
        rdo_Ouvrir_Export.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1966", "Ouvrir un fichier DirectPlanning 2 %1", "(.dpl2, .mdpl2)")
        rdo_Ouvrir_Planning.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1963", "Ouvrir un planning") 'Ouvrir un planning.    
        Label3.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1893", "Que souhaitez-vous faire ?") 'Que souhaitez-vous faire ?
        lbl_Titre_Etape_1.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1967", "Bienvenue dans l'assistant d'ouverture d'un planning.") '"Bienvenue dans l'assistant d'ouverture d'un planning. "

        ' The local option shows this machine's name, which is the server name used whenever
        ' rdo_local is checked.
        rdo_local.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1968", "Sur mon ordinateur (%1)", System.Environment.MachineName)
        rdo_choix.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1969", "Sur l'ordinateur : ") 'Sur l'ordinateur : 
        Label2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1970", "Ouvrir un planning situé :") 'Ouvrir un planning situé :"
        Label1.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1971", "Veuillez sélectionner l'ordinateur hébergeant le planning que vous souhaitez ouvrir.")
        lbl_Titre_Etape2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1972", "Sélection de l'ordinateur hôte")

        lbl_Etape_Progression_Courante.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1973", "Etape courante") 'Etape courante
        lbl_Titre_Etape_7.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1855", "La création de votre planning est en cours, merci de patienter …")
        lbl_Titre_Etape_6.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1974", "Choix du planning de démonstration à ouvrir")
        lbl_Titre_Etape_5.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1975", "Choix du type de planning de démonstration à ouvrir")

        txt_NomPlanning.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1912", "Nom du planning associé")
        cbo_ListeBases.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1913", "Identifiant du planning%1", "                        ")
        lbl_Titre_Etape_3.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1976", "Veuillez sélectionnez le planning à ouvrir.")
        rdo_Option_Type_Industrie.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1977", "Un planning de démonstration de type « Industrie ».")
        rdo_Option_Type_Projet.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1978", "Un planning de démonstration de type « Projet ».")
        rdo_Option_Type_Service.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1979", "Un planning de démonstration de type « Service ».")
        lbl_choix_typePlanning.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1980", "Quel type de planning désirez-vous ouvrir ?")
        lbl_choix_PlanningDemo.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1981", "Quel planning de démonstration désirez-vous ouvrir ?")
        rdo_Exemple_en.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#2941", "Exemples en anglais")
        rdo_Exemple_fr.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1992", "Exemples en français")

    End Sub

    ''' <summary>
    ''' Escape goes through btnAnnuler_Click, so the confirmation rules of that method apply. Enter
    ''' moves focus on from a VSTextBox; the test is an exact type match, so derived types don't
    ''' count. Otherwise Enter presses Open when it is shown, or else Next.
    ''' </summary>
    Private Sub frmDialogAssistantCreation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnAnnuler_Click(Me, EventArgs.Empty)
        ElseIf e.KeyCode = Keys.Enter Then
            If Object.Equals(Me.ActiveControl.GetType(), GetType(CalreVo.Controls.VSTextBox)) Then
                Me.SelectNextControl(Me.ActiveControl, True, False, True, False)

            ElseIf btnOuvrir.Visible Then
                btnOuvrir_Click(Nothing, Nothing)
            ElseIf btnSuivant.Visible Then
                f_Etape_Suivante()
                f_Etape_Active_Controle(_intEtapeCourante)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Se prépare à l'affichage de l'étape suivante
    ''' </summary>
    ''' <returns> Vrai si le controle de saisie est vrai Faux si celui-ci a échoué</returns>
    ''' <remarks></remarks>
    Private Function f_Etape_Suivante() As Boolean
        ' The step being left is validated first, and a False result keeps the wizard where it is.
        ' For step 2, this check also fills the list of bases that step 3 shows.
        If Not f_Controle_Etape(_intEtapeCourante) Then
            Return False
        End If
        'Initialisation de l'étape méthode précédente
        _intEtapePrecedente = _intEtapeCourante
        ' The first move starts from step 0, so the return target is raised to 1 to keep it a real
        ' step.
        If _intEtapePrecedente = 0 Then
            _intEtapePrecedente = 1
        End If
        ' Steps that don't apply to the chosen option are skipped. For example, with
        ' rdo_Ouvrir_Demo checked at step 1, steps 2, 3 and 4 test False, so the loop stops at 5.
        _intEtapeSuivante = _intEtapeCourante + 1
        While Not f_Etape_Active(_intEtapeSuivante)
            _intEtapeSuivante += 1
        End While
        ' The panel must be swapped before _intEtapeCourante is updated, because
        ' f_Affiche_Panel_Etape hides the panel of the step still recorded as current.
        f_Affiche_Panel_Etape(_intEtapeSuivante)
        f_Affiche_Titre_Etape(_intEtapeSuivante)
        ' Buttons are placed before the action runs, so an action that swaps Next for Open (step
        ' 6) has the last word.
        f_Positionne_Bouton_Etape(_intEtapeSuivante)
        _intEtapeCourante = _intEtapeSuivante
        ' The action runs only after the move is complete, so an action that steps back (step 4
        ' after a cancelled dialog) sees the new step as current.
        Return f_Action_Etape(_intEtapeSuivante)
    End Function

    ''' <summary>
    ''' Se prépare à l'affichage de l'étape précédente
    ''' </summary>
    ''' <returns>Vrai si la modification d'activation des boutons OK et SUIVANT est effectué faux dans le cas contraire</returns>
    ''' <remarks></remarks>
    Private Function f_Etape_Precedente() As Boolean
        ' Open is shown only at the last step of a path (3 or 6). Leaving that step restores Next
        ' and moves Previous back 14 pixels, undoing the shift made when Open appeared.
        If btnOuvrir.Visible Then
            btnOuvrir.Visible = False
            btnSuivant.Visible = True
            btnPrecedent.Left += 14
        End If
        ' Walks down to the nearest step that applies to the chosen option. For example, on the
        ' demo path at step 5 with _intEtapePrecedente = 4, steps 4, 3 and 2 are inactive, so step
        ' 1 is shown.
        While Not f_Etape_Active(_intEtapePrecedente)
            _intEtapePrecedente -= 1
        End While
        f_Affiche_Panel_Etape(_intEtapePrecedente)
        f_Affiche_Titre_Etape(_intEtapePrecedente)
        f_Positionne_Bouton_Etape(_intEtapePrecedente)
        _intEtapeCourante = _intEtapePrecedente
        ' Lowered after the move, so a further Previous starts searching below the step now shown.
        _intEtapePrecedente -= 1
        Return True
    End Function

    ''' <summary>
    ''' Affiche l'interface de l'étape passé en paramètre
    ''' </summary>
    ''' <param name="p_intEtape">Etape suivante ou precedente que l'on souhaite afficher</param>
    ''' <remarks></remarks>
    Private Sub f_Affiche_Panel_Etape(ByVal p_intEtape As Integer)
        ' Both range checks guard the list index; at start-up the current step is 0 and nothing is
        ' hidden.
        If _intEtapeCourante > 0 And _intEtapeCourante <= _ctEtapeMaximum Then
            _tabPanelEtape(_intEtapeCourante - 1).Visible = False
        End If
        If p_intEtape > 0 And p_intEtape <= _ctEtapeMaximum Then
            _tabPanelEtape(p_intEtape - 1).Visible = True
        End If
        ' Focus then goes to the first control of the new panel.
        f_Etape_Active_Controle(p_intEtape)
    End Sub

    ''' <summary>
    ''' Focuses the panel's child with the lowest TabIndex. 10000 is only a starting bound, so a
    ''' child with a TabIndex of 10000 or more is never chosen, and an empty panel leaves focus
    ''' unchanged. p_intEtape must be 1 to 7, because the list index is p_intEtape - 1.
    ''' </summary>
    Private Sub f_Etape_Active_Controle(ByVal p_intEtape As Integer)
        Dim ctrcourant As Control = Nothing
        Dim indice As Integer = 10000
        For Each ctr As Control In _tabPanelEtape(p_intEtape - 1).Controls
            If indice > ctr.TabIndex Then
                ctrcourant = ctr
                indice = ctr.TabIndex
            End If
        Next
        If ctrcourant IsNot Nothing Then
            ctrcourant.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Fonction permettant d'afficher le titre précédent 
    ''' </summary>
    ''' <param name="p_intEtape">Numéro de l'étape</param>
    ''' <remarks></remarks>
    Private Sub f_Affiche_Titre_Etape(ByVal p_intEtape As Integer)
        ' Same range as the panels; a number outside 1 to 7 leaves the current title unchanged.
        If p_intEtape > 0 And p_intEtape <= _ctEtapeMaximum Then
            Select Case p_intEtape
                Case 1
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1982", "Sélection du type de média à ouvrir") 'Sélection du type de média à ouvrir
                Case 2
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1972", "Sélection de l'ordinateur hôte") 'Sélection de l'ordinateur hôte
                Case 3
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1983", "Sélection du planning") 'Sélection du planning
                Case 4
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1870", "Saisie du mot de passe de l'administrateur") 'Saisie du mot de passe de l'administrateur
                Case 5
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1865", "Sélection du type de planning") 'Sélection du type de planning
                Case 6
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1984", "Sélection du planning de démonstration") 'Sélection du planning de démonstration
                Case 7
                    lbl_Titre_Etape.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1985", "Création en cours …") ' "Création en cours…"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Positione les bouttons en fonction de l'étape
    ''' </summary>
    ''' <param name="p_intEtape">Numéro de l'étape à afficher</param>
    ''' <remarks></remarks>
    Private Sub f_Positionne_Bouton_Etape(ByVal p_intEtape As Integer)
        'Le bouton précédent n'est pas visibile à l'étape 1
        If p_intEtape = 1 Then
            ' Previous is hidden only on step 1.
            btnPrecedent.Visible = False
        Else
            btnPrecedent.Visible = True
        End If
        'Modification du texte si l'on est à l'étape 7
        If p_intEtape = _ctEtapeMaximum Then
            ' At the last step Cancel becomes the Finish button, and btnAnnuler_Click returns
            ' DialogResult OK when it is pressed there.
            btnSuivant.Visible = False
            btnAnnuler.Focus()
            btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1058", "Terminer") 'Terminer
        Else
            ' On steps 1 to 6, Next shows only while Open is hidden, so the visibility set by step
            ' 2's check or step 6's action decides which of the two the user sees.
            btnSuivant.Visible = Not btnOuvrir.Visible
            btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler") 'Annuler"
        End If
    End Sub

    ''' <summary>
    ''' Contrôle automatique de l'étape
    ''' </summary>
    ''' <param name="p_intEtape">Etape que nous souhaitons contrôler</param>
    ''' <returns> vrai ou faux en foction de 'exécution de la fonction</returns>
    ''' <remarks>Le nom du sub est 'f_Controle_Etape_" + numéro de l'étape</remarks>
    Private Function f_Controle_Etape(ByVal p_intEtape As Integer) As Boolean
        ' The method name is built from the step number (step 2 calls f_Controle_Etape_2) and
        ' looked up among private instance methods, so renaming one of them breaks the lookup at
        ' run time. Steps outside 1 to 7 and non-Boolean results count as success.
        If p_intEtape > 0 AndAlso p_intEtape <= _ctEtapeMaximum Then
            Dim vObjet As Object
            vObjet = Me.GetType.InvokeMember("f_Controle_Etape_" + p_intEtape.ToString, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod, Nothing, Me, New Object() {})
            If vObjet.GetType() Is GetType(Boolean) Then
                Return CBool(vObjet)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same name-based dispatch as f_Controle_Etape, here for the f_Action_Etape_N methods.
    ''' </summary>
    Private Function f_Action_Etape(ByVal p_intEtape As Integer) As Boolean
        If p_intEtape > 0 AndAlso p_intEtape <= _ctEtapeMaximum Then
            Dim vObjet As Object
            vObjet = Me.GetType.InvokeMember("f_Action_Etape_" + p_intEtape.ToString, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod, Nothing, Me, New Object() {})
            If vObjet.GetType() Is GetType(Boolean) Then
                Return CBool(vObjet)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Decides which steps belong to the path chosen at step 1. Opening a planning uses 1-2-3, the
    ''' two file options use 1-4-7, and the demo uses 1-5-6-7. Step 1 and any number outside 2 to 7
    ''' are always active.
    ''' </summary>
    Private Function f_Etape_Active(ByVal p_intEtape As Integer)
        Select Case p_intEtape
            Case 2
                Return rdo_Ouvrir_Planning.Checked
            Case 3
                Return rdo_Ouvrir_Planning.Checked
            Case 4
                Return rdo_Ouvrir_1_2.Checked Or rdo_Ouvrir_Export.Checked
            Case 5
                Return rdo_Ouvrir_Demo.Checked
            Case 6
                Return rdo_Ouvrir_Demo.Checked
            Case 7
                Return Not rdo_Ouvrir_Planning.Checked
            Case Else
                Return True
        End Select
    End Function

#Region "Controle"


    ''' <summary>
    ''' Contrôle de l'étape 1 : Nom du planning
    ''' </summary>
    ''' <returns> Retourne vrai</returns>
    ''' <remarks></remarks>

    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_1() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Contrôle de si le serveur/ instance /base passée en paramètre est valide et contient la base sélectionamée par l'utilisateur
    ''' </summary>
    ''' <returns> Renvoie vrai si la selection du l'utilisateur est valide</returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_2() As Boolean
        ' Runs when leaving step 2. It validates the host, checks that its instance answers, loads
        ' the bases into cbo_ListeBases for step 3 and then swaps Next for Open. Each return made
        ' after the wait cursor is set restores the default cursor.
        Dim oInstanceSQL As New claInstanceSQLSERVER
        'Si le texte de cbo_teListeServeur est une adresse ip et que l'on arrive à trouver une valeur ou du texte dans la cbo_ListeServeur
        Dim strNomServeur As String = cbo_ListeServeur.Text


        ' If the user edited the text after picking an item, the selection is dropped so the typed
        ' name wins. The text is saved first and written back because clearing SelectedIndex
        ' clears the text.
        If Not IsNothing(cbo_ListeServeur.SelectedItem) And rdo_choix.Checked Then
            If CType(cbo_ListeServeur.SelectedItem, cboItem).Affichage <> cbo_ListeServeur.Text Then
                cbo_ListeServeur.SelectedIndex = -1
                cbo_ListeServeur.Text = strNomServeur
            End If

        End If

        ' A typed name that is not a valid host name or IP address is accepted only if the
        ' selected item's value is valid. Uri.CheckHostName returns Unknown for such a name, for
        ' example an empty box or a name containing a space.
        If rdo_choix.Checked And Uri.CheckHostName(cbo_ListeServeur.Text) = UriHostNameType.Unknown Then
            If cbo_ListeServeur.SelectedValue = Nothing OrElse Uri.CheckHostName(cbo_ListeServeur.SelectedValue) = UriHostNameType.Unknown Then
                MessageBox.Show(_obag.Local.GetText(My.Resources.ID_RES, "_#1986", "Le nom de poste ou l'adresse IP saisie n'est pas correct"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

        End If
        Me.Cursor = Cursors.WaitCursor
        ' The server is this machine for the local option; for the other option it is the selected
        ' value, or the typed text when nothing is selected.
        If rdo_local.Checked Then
            oInstanceSQL.NomServeur = System.Environment.MachineName
        ElseIf rdo_choix.Checked Then
            oInstanceSQL.NomServeur = cbo_ListeServeur.SelectedValue
            If IsNothing(cbo_ListeServeur.SelectedValue) Then
                Try
                    oInstanceSQL.NomServeur = cbo_ListeServeur.Text
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    Return False
                End Try

            End If
        End If


        ' The instance name is fixed; only the server varies.
        oInstanceSQL.NomInstance = "SQLEXPRESS_VSW"
        oInstanceSQL.Id = 0

        ' Création d'un fichier info File base planning (anomalie système/SQL )
        Dim o_FileInfo As New claFileInfo
        ' FilePath carries the database name here; the server-level "Master" base is used only to
        ' test the connection and list the bases.
        o_FileInfo.HostName = oInstanceSQL.Serveur_Instance
        o_FileInfo.FilePath = "Master"

        ' verification que la connexion au serveur via SQL fonctionne   
        Dim oBasePlanning As New DirectPlanning.DataLayer.claDataBasePlanning(o_FileInfo)
        If oBasePlanning.Test_Serveur = False Then
            ' la base test est mal configurer
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1987", "La connexion au serveur a échoué."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Cursor = Cursors.Default
            Return False
        End If

        ' Recuperation de la liste des bases du serveur
        Dim oListeBase As claCollectionBasesSQLSERVER


        ' affichage des bases
        cbo_ListeBases.DataSource = Nothing

        oListeBase = oBasePlanning.collectionBases
        ' An empty server is rejected, so step 3 starts with at least one base selected, which
        ' btnOuvrir_Click needs for its cast of SelectedItem.
        If oListeBase.ListeBases.Count = 0 Then
            ' aucune base
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1927", "Le serveur ne contient aucune base Direct Planning."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Cursor = Cursors.Default
            Return False
        Else
            cbo_ListeBases.ValueMember = "Id"
            cbo_ListeBases.DisplayMember = "Nom_Base"
            cbo_ListeBases.DataSource = oListeBase.ListeBases
            ' The change of selection is handled by cbo_ListeBases_SelectedIndexChanged, which
            ' reads the planning's name from the base into txt_NomPlanning.
            cbo_ListeBases.SelectedValue = oListeBase.ListeBases(0).Id

            ' Step 3 ends this path, so Open replaces Next and Previous moves 14 pixels left;
            ' f_Etape_Precedente undoes both.
            btnSuivant.Visible = False
            btnOuvrir.Visible = True
            btnPrecedent.Left -= 14
            Me.Cursor = Cursors.Default
            Return True
        End If
    End Function

    ''' <summary>
    ''' Controle de selection du planning
    ''' </summary>
    ''' <returns>Retourne vrai </returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_3() As Boolean
        ' Selection du planning
        Return True
    End Function

    ''' <summary>
    ''' Crée une base
    ''' </summary>
    ''' <returns>Retourne vrai ou faux en fonction du résultat de l'opération</returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_4() As Boolean
        ' Runs only when Next is pressed at step 4; if base creation fails, the wizard stays on
        ' step 4.
        If Not f_Creation_Base() Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1988", "Une erreur s'est produite lors de la création de la base : opération annulée"), _obag.Local.GetText(My.Resources.ID_RES, "_#1879", "Création d'un planning"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Controle du type du planning selectionné
    ''' </summary>
    ''' <returns>Retourne vrai la sélection de l'utilisateur</returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_5() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Verifie la selection du planning a ouvrir 
    ''' </summary>
    ''' <returns>retourne vrai ou faux en fonction de la selection de l'utilisateur</returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_6() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Contrôle de l'étape pendant la création automatique de la base de données
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Controle_Etape_7() As Boolean
        Return True
    End Function

#End Region

#Region "Action"

    ''' <summary>
    ''' Gestion du type de planning choisi à l'utilisateur
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_1() As Boolean
        ' Selection de la source
        Return True
    End Function

    ''' <summary>
    ''' Affiche la liste des serveurs 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_2() As Boolean
        ' Runs once per form, so returning to step 2 keeps the user's current server choice.
        If _blnEtape2 Then
            Return True
        End If
        ' The stored server is prefilled unless it is empty or "localhost". btnOuvrir_Click stores
        ' "localhost" when the local option was used, so in that case the local option stays
        ' checked.
        If Not String.IsNullOrEmpty(_obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Last_Server_Used)) _
        AndAlso _
        _obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Last_Server_Used) <> "localhost" Then
            cbo_ListeServeur.Text = _obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Last_Server_Used)
            rdo_choix.Checked = True
        End If
        _blnEtape2 = True
        Return True
    End Function

    ''' <summary>
    ''' Gestion de la sauvegarde
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_3() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Selection du planning
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_4() As Boolean
        ' Opens the file dialog that matches the option from step 1. After a cancelled dialog, the
        ' selection functions step back to step 1 themselves and still return True; after a wrong
        ' extension they also step back but return False.
        If rdo_Ouvrir_1_2.Checked Then
            If Not f_SelectionFichierImport() Then Return False
        ElseIf rdo_Ouvrir_Export.Checked Then
            If Not f_SelectionFichier() Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 'Selection du modele
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_5() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Gestion de la liste des démos
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_6() As Boolean
        Dim dirplanning As DirectoryInfo
        Dim strtypePlanning As String
        ' The type option picks a subfolder and the example language picks a root folder under the
        ' start-up path. With no type checked, the subfolder name is empty and the root folder
        ' itself is listed.
        If rdo_Option_Type_Industrie.Checked Then
            strtypePlanning = "industrie"
        ElseIf rdo_Option_Type_Projet.Checked Then
            strtypePlanning = "projet"
        ElseIf rdo_Option_Type_Service.Checked Then
            strtypePlanning = "service"
        Else
            strtypePlanning = ""
        End If
        If rdo_Exemple_fr.Checked Then
            dirplanning = New System.IO.DirectoryInfo(Application.StartupPath + "\Exemples en Francais\" + strtypePlanning)
        Else
            dirplanning = New System.IO.DirectoryInfo(Application.StartupPath + "\Examples in English\" + strtypePlanning)
        End If

        'On vide la liste
        lst_Etape6.Items.Clear()
        lst_Etape6.ValueMember = "NomFichier"
        lst_Etape6.DisplayMember = "NomFichier"
        'Verification que le rep existe bien
        If dirplanning.Exists Then
            Dim oFichier As FileInfo
            ' Only .dpl2 files are listed; each item shows its file name without the extension, so
            ' "plan.dpl2" appears as "plan".
            For Each oFichier In dirplanning.GetFiles("*.dpl2")
                lst_Etape6.Items.Add(New Fichier(oFichier))
            Next
        End If
        'afin de ne pas oublié un clique sur la liste afin d'activer le bouton
        'on selectionne le premier document dans la liste
        If lst_Etape6.Items.Count > 0 Then
            ' Selecting the first file lets Open work without a click on the list.
            lst_Etape6.SelectedIndex = 0
        End If

        ' Same swap as at the end of f_Controle_Etape_2. rdo_Exemple_fr_CheckedChanged re-runs
        ' this action and adds the 14 pixels back, so the offset is applied only once.
        btnSuivant.Visible = False
        btnOuvrir.Visible = True
        btnPrecedent.Left -= 14
        Me.Cursor = Cursors.Default
        Return True

    End Function

    ''' <summary>
    ''' Création de la base
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Feature:="preserve-name-binding")> _
    Private Function f_Action_Etape_7() As Boolean
        ' The progress bar and its caption are hidden when the last step is reached.
        prg_Database.Visible = False
        lbl_Etape_Progression_Courante.Visible = False
        Return True
    End Function

#End Region

#Region "Creation de la base"


    ''' <summary>
    ''' Procedure de création d'une base de données
    ''' </summary>
    ''' <returns>True si le planning a bien été crée sinon false</returns>
    ''' <remarks>Création du planning
    ''' </remarks>
    Private Function f_Creation_Base() As Boolean
        ' Prepares the script object with fixed credentials and builds a blank in-memory planning.
        ' It then swaps _oclainfo for the matching recent-document entry when one exists, and
        ' returns False only if f_Creation_Base_Vierge does.
        Dim o_FileInfo_export As New claFileInfo
        ' Creation de la base via le batch 
        ' Chargement des donnees SQL

        _oScript = New DirectPlanning.DataLayer.claDataScriptDP(_obag)
        _oScript.setNomUtilisateur("directplanning", "<db-password>")

        'Creation de la base vierge ; 
        If Not f_Creation_Base_Vierge() Then
            MessageBox.Show(Me, _obag.Local.GetText(My.Resources.ID_RES, "_#1884", "Erreur lors de la création de la base"), _obag.Local.GetText(My.Resources.ID_RES, "_#1879", "Création d'un planning"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            'On test si le planning existe déjà
            If Not _oclainfo Is Nothing Then
                Dim clainfo As claFileInfo
                clainfo = _obag.UserGlobalSettings.FindDocRecent(_oclainfo)
                If clainfo Is Nothing Then
                Else
                    _oclainfo = _obag.UserGlobalSettings.FindDocRecent(_oclainfo)
                End If
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creation de la base vierge
    ''' </summary>
    ''' <returns>retourne vrai si la creation base vierge s'est bien passé </returns>
    ''' <remarks></remarks>
    Private Function f_Creation_Base_Vierge() As Boolean
        ' Assigning the WithEvents field connects the import events to prg_Database before the
        ' planning is initialised.
        _oPlanning = New AppLayer.ClaAppPlanning(_obag)
        ' Création d'un planning vierge 
        _oPlanning.Initialisation_Memoire()

        Return True
    End Function
#End Region


#Region "Evenement form"

    Private Sub btnSuivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuivant.Click
        ' Focus is set again after the move, since the step's action may have filled the panel or
        ' stepped back.
        f_Etape_Suivante()
        f_Etape_Active_Controle(_intEtapeCourante)
    End Sub

    Private Sub btnPrecedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrecedent.Click
        f_Etape_Precedente()
        f_Etape_Active_Controle(_intEtapeCourante)
    End Sub

    ''' <summary>
    ''' Ouvre le planning
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOuvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOuvrir.Click
        ' test la selection une base et si test base OK!
        If rdo_Ouvrir_Demo.Checked Then
            ' Demo path: the chosen file is returned as a plain file with empty credentials, and
            ' nothing happens when no file is selected.
            If lst_Etape6.SelectedItem Is Nothing Then
                Exit Sub
            Else
                If IsNothing(DirectCast(lst_Etape6.SelectedItem, Fichier).PropFichier) Then
                    Exit Sub
                End If
                ' This branch edits the existing _oclainfo instead of creating one, so any fields
                ' not assigned here keep their earlier values.
                _oclainfo.FilePath = DirectCast(lst_Etape6.SelectedItem, Fichier).PropFichier.FullName
                _oclainfo.Est_Fichier = True
                _oclainfo.Nom_Courant = txt_NomPlanning.BoxText
                _strUser = ""
                _strPwd = ""
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Hide()
            End If
        Else
            Dim oInstanceSQL As New claInstanceSQLSERVER

            ' The server is resolved as in f_Controle_Etape_2 and remembered for step 2's prefill,
            ' with "localhost" standing for this machine.
            If rdo_local.Checked Then
                oInstanceSQL.NomServeur = System.Environment.MachineName
                _obag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.Last_Server_Used, "localhost")
            ElseIf rdo_choix.Checked Then
                If IsNothing(cbo_ListeServeur.SelectedValue) Then
                    oInstanceSQL.NomServeur = cbo_ListeServeur.Text
                    _obag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.Last_Server_Used, cbo_ListeServeur.Text)
                Else
                    oInstanceSQL.NomServeur = cbo_ListeServeur.SelectedValue
                    _obag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.Last_Server_Used, cbo_ListeServeur.SelectedValue)
                End If
            End If


            oInstanceSQL.NomInstance = "SQLEXPRESS_VSW"
            oInstanceSQL.Id = 0

            Dim oCollectionSQL As New claCollectionBasesSQLSERVER(oInstanceSQL, "directplanning")

            ' retourne la base souhaité
            'On teste si le planning existe déjà s'il n'existe pas on renvoie un objet claFileInfo
            _oclainfo = New claFileInfo

            ' A new descriptor names the base by server instance and base name; step 2's check
            ' ensures a base is selected here.
            _oclainfo.HostName = oInstanceSQL.Serveur_Instance
            _oclainfo.FilePath = CType(cbo_ListeBases.SelectedItem, claBaseSQLSERVER).Nom_Base
            _oclainfo.IsConverted = False
            Dim clainfo As claFileInfo
            ' If the base is already among the recent documents, that entry is returned instead.
            clainfo = _obag.UserGlobalSettings.FindDocRecent(_oclainfo)
            If clainfo Is Nothing Then
            Else
                _oclainfo = _obag.UserGlobalSettings.FindDocRecent(_oclainfo)
            End If
            ' Setting DialogResult and hiding the form ends the wizard; the caller then reads the
            ' result properties.
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click

        ' Step 1 closes at once without asking. At the last step the button reads Finish and
        ' returns OK. Elsewhere the user must confirm, and answering No keeps the wizard open.
        If _intEtapeCourante <> 1 Then
            Dim strTitre As String
            Dim strMessage As String

            strTitre = _obag.Local.GetText(My.Resources.ID_RES, "_#1890", "Confirmation annulation") 'Confirmation annulation"
            strMessage = _obag.Local.GetText(My.Resources.ID_RES, "_#1989", "Etes-vous sûr de vouloir annuler l'ouverture du planning ?")


            If _intEtapeCourante <> 7 Then

                If MessageBox.Show(strMessage, strTitre, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    Exit Sub
                End If
            Else
                DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
        Close()
    End Sub

    Private Sub txt_Import_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Gere la séllection de fichier d'import
    ''' </summary>
    ''' <returns>Retourne vrai si le fichier est 'dpl', faux sinon</returns>
    ''' <remarks></remarks>
    Private Function f_SelectionFichierImport() As Boolean
        ' Lets the user pick a .dpl file to import and fills a fresh _oclainfo marked as
        ' converted, with fixed import credentials. The descriptor is replaced before the dialog
        ' opens, so a cancelled dialog leaves InfoFichier as a blank object. The extension test is
        ' case-sensitive, so "plan.DPL" gets the error and a step back.
        Dim strErreurFichier As String = _obag.Local.GetText(My.Resources.ID_RES, "_#1990", "Erreur de fichier") 'Erreur de fichier
        Dim strErreurExtension As String = _obag.Local.GetText(My.Resources.ID_RES, "_#1991", "L'extension du fichier sélectionné n'est pas conforme à celle attendue %1", "(*.dpl)")
        Dim InfoFichier As FileInfo
        Dim fichierbureau As FileDialog
        _oclainfo = New claFileInfo

        fichierbureau = New OpenFileDialog
        ' The dialog starts in the last folder used, or else in the user's documents folder; the
        ' chosen folder is saved after a valid pick.
        If Not String.IsNullOrEmpty(_obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Last_Paths)) Then
            fichierbureau.InitialDirectory = _obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Last_Paths)
        Else
            fichierbureau.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        fichierbureau.Filter = "Fichiers DPL (*.dpl) | *.dpl"
        fichierbureau.RestoreDirectory = True
        If fichierbureau.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'Seuls les fichiers portant l'extension "DPL" sont acceptés.
            If Path.GetExtension(fichierbureau.FileName) = ".dpl" Then
                _oclainfo.FilePath = fichierbureau.FileName
                _oclainfo.Nom_Courant = txt_NomPlanning.BoxText
                _oclainfo.Est_Fichier = True
                _oclainfo.IsConverted = True
                _strUser = "Admin"
                _strPwd = "admin"
            Else
                MessageBox.Show(strErreurExtension, strErreurFichier, MessageBoxButtons.OK, MessageBoxIcon.Error)
                f_Etape_Precedente()
                Return False
            End If
            InfoFichier = New FileInfo(fichierbureau.FileName)
            _obag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.Last_Paths, InfoFichier.DirectoryName)
            ' Setting DialogResult on a form shown with ShowDialog ends the dialog.
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            'Si aucun fichier n'a été sélectionné on se remet à l'étape
            f_Etape_Precedente()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Selectionne le fichier DPL2 à ouvrir
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_SelectionFichier() As Boolean
        ' Same pattern for files to open. .dpl2 files come back with empty credentials and .mdpl2
        ' files with fixed credentials. Any other extension, including upper-case forms, shows an
        ' error and steps back; an accepted file hides the form at once.
        Dim strErreurFichier As String = _obag.Local.GetText(My.Resources.ID_RES, "_#1990", "Erreur de fichier") 'Erreur de fichier
        Dim strErreurExtension As String = _obag.Local.GetText(My.Resources.ID_RES, "_#1991", "L'extension du fichier sélectionné n'est pas conforme à celle attendue %1", "(*.dpl2), (*.mdpl2)")
        Dim InfoFichier As FileInfo
        Dim fichierbureau As FileDialog
        _oclainfo = New claFileInfo

        fichierbureau = New OpenFileDialog
        If Not String.IsNullOrEmpty(_obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Last_Paths)) Then
            fichierbureau.InitialDirectory = _obag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Last_Paths)
        Else
            fichierbureau.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        fichierbureau.Filter = "Fichiers DirectPlanning 2 (*.dpl2;*.mdpl2)|*.dpl2;*.mdpl2|Fichiers DPL2 (*.dpl2)|*.dpl2|Modèles MDPL2 (*.mdpl2)|*.mdpl2"
        fichierbureau.RestoreDirectory = True
        If fichierbureau.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'Seuls les fichiers portant l'extension "DPL2" pour les fichiers et "MDPL2" pour les modèles sont acceptés.
            If Path.GetExtension(fichierbureau.FileName) = ".dpl2" Then
                _oclainfo.FilePath = fichierbureau.FileName
                _oclainfo.Est_Fichier = True
                _oclainfo.Nom_Courant = txt_NomPlanning.BoxText
                _strUser = ""
                _strPwd = ""
            ElseIf Path.GetExtension(fichierbureau.FileName) = ".mdpl2" Then
                ' c'est un modèle
                ' lance la creation d'un planning temporaire 
                _oclainfo.FilePath = fichierbureau.FileName
                _oclainfo.Nom_Courant = txt_NomPlanning.BoxText
                _oclainfo.Est_Fichier = True
                _strUser = "Admin"
                _strPwd = "admin"
            Else
                MessageBox.Show(strErreurExtension, strErreurFichier, MessageBoxButtons.OK, MessageBoxIcon.Error)
                f_Etape_Precedente()
                Return False
            End If
            InfoFichier = New FileInfo(fichierbureau.FileName)
            _obag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.Last_Paths, InfoFichier.DirectoryName)
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Else
            'Si aucun fichier n'a été sélectionné on se remet à l'étape
            f_Etape_Precedente()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Picks a demo file through a dialog. Its starting folder follows the interface language, not
    ''' the example-language option that f_Action_Etape_6 uses; otherwise it behaves like
    ''' f_SelectionFichier for .dpl2 files.
    ''' </summary>
    Private Function f_AfficheListeDemo() As Boolean
        'Code gerant l'ouverture d'un planning de démonstration
        Dim strErreurFichier As String = _obag.Local.GetText(My.Resources.ID_RES, "_#1990", "Erreur de fichier") 'Erreur de fichier
        Dim strErreurExtension As String = _obag.Local.GetText(My.Resources.ID_RES, "_#1991", "L'extension du fichier sélectionné n'est pas conforme à celle attendue %1", "(*.dpl2)")
        Dim fichierbureau As FileDialog
        _oclainfo = New claFileInfo

        fichierbureau = New OpenFileDialog
        'Modification de l'emplacement en fonction de la langue
        Dim chemin As String
        If _obag.Local.Language = "fr" Then
            chemin = Application.StartupPath + "\Exemples en Francais\"
        Else
            chemin = Application.StartupPath + "\Examples in English\"
        End If

        fichierbureau.InitialDirectory = chemin

        fichierbureau.Filter = "Fichiers de démonstration (*.dpl2)|*.dpl2"
        fichierbureau.RestoreDirectory = True
        If fichierbureau.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'Seuls les fichiers portant l'extension "DPL2" sont acceptés.
            If Path.GetExtension(fichierbureau.FileName) = ".dpl2" Then
                _oclainfo.FilePath = fichierbureau.FileName
                _oclainfo.Est_Fichier = True
                _oclainfo.Nom_Courant = txt_NomPlanning.BoxText
                _strUser = ""
                _strPwd = ""
            Else
                MessageBox.Show(strErreurExtension, strErreurFichier, MessageBoxButtons.OK, MessageBoxIcon.Error)
                f_Etape_Precedente()
                Return False
            End If
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Else
            'Si aucun fichier n'a été sélectionné on se remet à l'étape
            f_Etape_Precedente()
        End If
        Return True

    End Function

    Private Sub _oScript_AddProgression() Handles _oScript.AddProgression
        ' Each script progress event advances the bar by one; Increment stops at Maximum.
        Me.prg_Database.Increment(1)
    End Sub

    Private Sub _oScript_RazProgression() Handles _oScript.RazProgression
        Me.prg_Database.Value = 0
    End Sub

    Private Sub _oScript_SetDescription(ByRef e As CalreVo.Data.DataScriptEventArg) Handles _oScript.SetDescription
    End Sub

    Private Sub _oScript_SetMaxValue(ByRef e As CalreVo.Data.DataScriptEventArg) Handles _oScript.SetMaxValue
        ' Maximum is taken from the script's total in e.Valeur.
        Me.prg_Database.Maximum = e.Valeur
    End Sub
    Private Sub txt_Import_RightButtonClick_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Repeats the import picker while it returns False, which happens only after a wrong
        ' extension; a cancel or a valid .dpl ends the loop.
        While Not f_SelectionFichierImport()

        End While

    End Sub

    Private Sub _oPlanning_Import_DataSetSuivant(ByVal e As CalreVo.Data.DataScriptEventArg) Handles _oPlanning.Import_DataSetSuivant
        Me.prg_Database.Value += 1
    End Sub

    Private Sub _oPlanning_Import_Max_Datasets(ByVal e As CalreVo.Data.DataScriptEventArg) Handles _oPlanning.Import_Max_Datasets
        ' Three more than the dataset count, so 10 datasets give a Maximum of 13, leaving room
        ' beyond one step per dataset.
        Me.prg_Database.Maximum = e.Valeur + 3
    End Sub

    Private Sub _oPlanning_Import_RAZ(ByVal e As CalreVo.Data.DataScriptEventArg) Handles _oPlanning.Import_RAZ
        Me.prg_Database.Value = 0
    End Sub

    ''' <summary>
    ''' Shows the planning name stored in the selected base. It resolves the server as in
    ''' f_Controle_Etape_2, opens the base and reads the label value from SYS_REGISTRE, whose
    ''' chapter, sub-chapter and key are the descriptions of the enum values. Nothing is read while
    ''' no base is selected, and with no matching row txt_NomPlanning keeps its previous text.
    ''' </summary>
    Private Sub cbo_ListeBases_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_ListeBases.SelectedIndexChanged
        ' test la selection une base et si test base OK!
        Dim oInstanceSQL As New claInstanceSQLSERVER

        If rdo_local.Checked Then
            oInstanceSQL.NomServeur = System.Environment.MachineName
        ElseIf rdo_choix.Checked Then
            If IsNothing(cbo_ListeServeur.SelectedValue) Then
                oInstanceSQL.NomServeur = cbo_ListeServeur.Text
            Else
                oInstanceSQL.NomServeur = cbo_ListeServeur.SelectedValue
            End If
        End If

        oInstanceSQL.NomInstance = "SQLEXPRESS_VSW"
        oInstanceSQL.Id = 0

        Dim o_FileInfo As New claFileInfo
        o_FileInfo.HostName = oInstanceSQL.Serveur_Instance
        If Not cbo_ListeBases.SelectedItem Is Nothing Then
            o_FileInfo.FilePath = CType(cbo_ListeBases.SelectedItem, CalreVo.Data.claBaseSQLSERVER).Nom_Base
            Dim oBasePlanning As New DirectPlanning.DataLayer.claDataBasePlanning(o_FileInfo)
            oBasePlanning.Open()
            Dim oProvider As New claDataObjectProvider(oBasePlanning.DataConnection)
            Dim oCommand As claDataReader = oProvider.NewDataReader
            oCommand.CommandText = String.Format("SELECT VALEUR FROM SYS_REGISTRE WHERE CHAPITRE = '{0}' AND SOUS_CHAPITRE = '{1}' AND CLE = '{2}'", claEnumAcces.GetDescription(eChapitreSysRegistre.Information), claEnumAcces.GetDescription(eSousChapitreSysRegistre_Information.Information_base), claEnumAcces.GetDescription(eCleSysRegistre_Information_Base.Libelle))
            ' ExecuteReader, HasRows and Read are chained with AndAlso, so GetString runs only
            ' when a first row exists.
            If oCommand.ExecuteReader AndAlso oCommand.HasRows AndAlso oCommand.Read() Then
                txt_NomPlanning.BoxText = oCommand.GetString(0)
            End If
        End If
    End Sub

#End Region

#Region "Autres"

    Private Sub frmDialogAssistantOuvrir_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each activation puts focus back on the first control of the current step; the
        ' constructor has already moved to step 1, so the list index is valid.
        f_Etape_Active_Controle(_intEtapeCourante)
    End Sub

    Private Sub lbl_Titre_Etape_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbl_Titre_Etape.MouseMove
        ' Lets the window be dragged by its title label with the left button: the form's top-left
        ' corner goes to the screen position of the cursor minus _lastPoint, in the label's
        ' coordinates.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.SuspendLayout()
            Me.Location = lbl_Titre_Etape.PointToScreen(New Point(e.X - _lastPoint.X, e.Y - _lastPoint.Y))
            Me.ResumeLayout()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Fills the server list on the first drop-down only, with remote computers that run the
    ''' expected instance name. This machine is left out because the local option covers it.
    ''' </summary>
    Private Sub cbo_ListeServeur_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_ListeServeur.DropDown
        Dim strInstance As String = cbo_ListeServeur.Text
        Dim ListeItem As List(Of cboItem)
        Dim blnfind As Boolean = False
        If _blnlstCharge Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ListeItem = New List(Of cboItem)
        Dim strTitre As String = lbl_Titre_Etape2.Text
        ' A searching message replaces the step title, and DoEvents repaints it before the
        ' instance scan runs.
        lbl_Titre_Etape2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1993", "Recherche en cours …") ' "Recherche en cours…"
        Application.DoEvents()

        Dim oCol As New claCollectionSQLSERVER
        cbo_ListeServeur.DataSource = Nothing
        For Each instance As claInstanceSQLSERVER In oCol.Instances
            ' [#2096] : Ajout de la gestion des postes distants
            If instance.NomInstance = "SQLEXPRESS_VSW" AndAlso instance.NomServeur <> System.Environment.MachineName Then
                ListeItem.Add(New cboItem(instance.NomServeur, instance.NomServeur))
                If instance.NomServeur = strInstance Then
                    blnfind = True
                End If
            End If
        Next

        lbl_Titre_Etape2.Text = strTitre
        ' Value and display are both the server name.
        cbo_ListeServeur.ValueMember = "Valeur"
        cbo_ListeServeur.DisplayMember = "Affichage"
        cbo_ListeServeur.DataSource = ListeItem
        cbo_ListeServeur.Visible = True
        _blnlstCharge = True
        Me.Cursor = Cursors.Default
        Application.DoEvents()
        ' The typed text is written back after binding. When it matched a found server it is also
        ' selected, so SelectedValue is set for step 2's check.
        cbo_ListeServeur.Text = strInstance
        If blnfind Then
            cbo_ListeServeur.SelectedValue = strInstance
        End If

    End Sub

    Private Sub rdo_local_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_choix.CheckedChanged, rdo_local.CheckedChanged
        ' The server box can be used only while the other-computer option is checked; both radios
        ' share this handler.
        cbo_ListeServeur.Enabled = rdo_choix.Checked
    End Sub

    Private Sub rdo_Exemple_fr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Exemple_fr.CheckedChanged
        ' While the demo list is shown, a change of example language reloads it. The action moves
        ' Previous 14 pixels left again, so the pixels are added back here.
        If _intEtapeCourante = 6 Then
            f_Action_Etape_6()
            btnPrecedent.Left += 14
        End If
    End Sub

#Region "Class fichier"
    ''' <summary>
    ''' Item for the demo list: it keeps the FileInfo for btnOuvrir_Click and supplies the display
    ''' text.
    ''' </summary>
    Private Class Fichier
        Private _obag As claBag
        Private _Fichier As FileInfo
        Public Sub New(ByVal Fichier As FileInfo, Optional ByVal p_obag As claBag = Nothing)
            _Fichier = Fichier
            _obag = p_obag
        End Sub
        Public ReadOnly Property PropFichier() As FileInfo
            Get
                Return _Fichier
            End Get
        End Property
        Public ReadOnly Property NomFichier() As String
            Get
                ' Removes the extension text from the name, so "plan.dpl2" becomes "plan".
                Return _Fichier.Name.Replace(_Fichier.Extension, "")
            End Get
        End Property
    End Class
#End Region

End Class
