' Routes the main form's keyboard shortcuts to planning actions and keeps the ribbon buttons in
' step with the open planning's state. KeyDown handles Ctrl combinations and lone keys, and most
' actions are tied to whether the matching ribbon button is enabled, so a shortcut follows the
' same permission as the button. KeyUp handles Alt combinations for switching ribbon tabs,
' changing time scales and moving between main activities. Configuration_Menu is the full refresh:
' it sets the access status text and then calls each per-tab routine between SuspendUpdating and
' ResumeUpdating. Three flags drive which buttons are shown or enabled: Planning_Ouvert,
' Planning_Consultation and Planning_Restreint.
Imports CalreVo.Kernel
Imports CalreVo.Kernel.DatasetTools
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppDataLayer

Imports NETRONIC.XGantt

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region "ATTRIBUTS"

#End Region


#Region "FAIT 4.1.6"
    ''' <summary>
    ''' Runs on key press. Keys are split into Ctrl combinations, Alt combinations (which do nothing
    ''' here) and lone keys. Setting e.Handled on a branch marks the key as consumed.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' With no planning open, every key is consumed and nothing runs, including Ctrl+F10, F1
        ' and Escape.
        If Not Me.Planning_Ouvert Then
            e.Handled = True
            Exit Sub
        End If

        'Traitement des touches de raccourci de type Ctl + ...

        If e.Control Then
            ' Ctrl+F10 flips the global trace flag and refreshes the status bar so the new mode
            ' shows at once.
            If e.KeyCode = Keys.F10 Then
                claGlobalInfo.ModeTrace = Not claGlobalInfo.ModeTrace
                Formulaire_Mettre_A_Jour_Infos_Barre_Status()
                Me.Focus()
                e.Handled = True

            ElseIf e.KeyCode = Keys.D1 OrElse e.KeyCode = Keys.NumPad1 Then
                ' Ctrl plus a digit opens entity list 1 to 9. Ctrl+0 maps to 10 rather than 0, so
                ' the keys 1…9,0 cover ten lists.
                Action_Lister_Entites(1)
            ElseIf e.KeyCode = Keys.D2 OrElse e.KeyCode = Keys.NumPad2 Then
                Action_Lister_Entites(2)
            ElseIf e.KeyCode = Keys.D3 OrElse e.KeyCode = Keys.NumPad3 Then
                Action_Lister_Entites(3)
            ElseIf e.KeyCode = Keys.D4 OrElse e.KeyCode = Keys.NumPad4 Then
                Action_Lister_Entites(4)
            ElseIf e.KeyCode = Keys.D5 OrElse e.KeyCode = Keys.NumPad5 Then
                Action_Lister_Entites(5)
            ElseIf e.KeyCode = Keys.D6 OrElse e.KeyCode = Keys.NumPad6 Then
                Action_Lister_Entites(6)
            ElseIf e.KeyCode = Keys.D7 OrElse e.KeyCode = Keys.NumPad7 Then
                Action_Lister_Entites(7)
            ElseIf e.KeyCode = Keys.D8 OrElse e.KeyCode = Keys.NumPad8 Then
                Action_Lister_Entites(8)
            ElseIf e.KeyCode = Keys.D9 OrElse e.KeyCode = Keys.NumPad9 Then
                Action_Lister_Entites(9)
            ElseIf e.KeyCode = Keys.D0 OrElse e.KeyCode = Keys.NumPad0 Then
                Action_Lister_Entites(10)

            ElseIf e.KeyCode = Keys.Z Then
                ' Undo and redo run only when a planning object exists and its history reports the
                ' step is possible.
                If _oPlanning IsNot Nothing AndAlso _oPlanning.Historique.Defaire_Possible Then
                    Action_Defaire()
                End If

            ElseIf e.KeyCode = Keys.Y Then
                If _oPlanning IsNot Nothing AndAlso _oPlanning.Historique.Refaire_Possible Then
                    Action_Refaire()
                End If

            ElseIf e.KeyCode = Keys.X Then
                ' Cut, copy and paste use the Enabled state of their ribbon buttons as the
                ' permission, so Configuration_Menu must have run for these shortcuts to reflect
                ' the current selection.
                If rbtEdition_Couper.Enabled Then
                    Action_Couper()
                End If

            ElseIf e.KeyCode = Keys.C Then
                If rbtEdition_Copier.Enabled Then
                    Action_Copier()
                End If

            ElseIf e.KeyCode = Keys.V Then
                If rbtEdition_Coller.Enabled Then
                    Action_Coller()
                End If

            ElseIf e.KeyCode = Keys.A Then
                If Me._oPlanning IsNot Nothing Then
                    Action_SelectionnerTout()
                End If

            ElseIf e.KeyCode = Keys.S Then
                ' Ctrl+S saves outside restricted entry mode. In restricted mode it signals the
                ' modification instead, and only when Planning_Restreint is set; otherwise the key
                ' does nothing.
                If Me.Planning.ModeSaisie <> eModeSaisie.msRestreint Then
                    Action_Sauvegarder()
                Else
                    If Me.Planning_Restreint Then
                        Action_Signaler_Modification()
                    End If

                End If

            ElseIf e.KeyCode = Keys.F Then
                ' Opens the task search with no source object and an empty search text.
                Action_Rechercher_Taches(Nothing, "")

            ElseIf e.KeyCode = Keys.E Then
                Action_Changer_ModePointeur(VcInteractionMode.imEdit)

            ElseIf e.KeyCode = Keys.T Then
                ' Link-drawing mode is not offered in restricted entry mode.
                If Me.Planning.ModeSaisie <> eModeSaisie.msRestreint Then Action_Changer_ModePointeur(VcInteractionMode.imLink)

            ElseIf e.KeyCode = Keys.L Then
                ' Baseline mode is blocked for ttLot plannings and in restricted mode. Both tests
                ' use And, so both are always evaluated.
                If Not (Me._oPlanning.Type_Planning = eTypePlanning.ttLot) And Not (Me.Planning.ModeSaisie = eModeSaisie.msRestreint) Then Action_Changer_ModePointeur(VcInteractionMode.imSetBaseline)

            ElseIf e.KeyCode = Keys.M Then
                If rbtAccueil_Mise_Evidence.Enabled Then
                    ' Ctrl+M flips the highlight button itself and then calls its click handler
                    ' with Nothing arguments. The Checked state is changed first so the handler
                    ' runs after the new state is already set, as on a real click.
                    rbtAccueil_Mise_Evidence.Checked = Not rbtAccueil_Mise_Evidence.Checked
                    rbtMise_Evidence_Click(Nothing, Nothing)
                End If

            ElseIf e.KeyCode = Keys.Home Then
                ' Ctrl+Home/End/Left/Right select the first, last, previous or next item when the
                ' matching button allows it. The key is consumed even when the button is disabled.
                If rbtAccueil_Selection_Premier.Enabled Then
                    Action_Selectionner_Premier()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.End Then
                If rbtAccueil_Selectionner_Dernier.Enabled Then
                    Action_Selectionner_Dernier()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.Left Then
                If rbtAccueil_Selectionner_Precedent.Enabled Then
                    Action_Selectionner_Precedent()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.Right Then
                If rbtAccueil_Selectionner_Suivant.Enabled Then
                    Action_Selectionner_Suivant()
                End If
                e.Handled = True

            ElseIf e.KeyCode = Keys.Down Then
                ' Ctrl with Up, Down, Add, Subtract or Divide is consumed with no action.
                e.Handled = True
            ElseIf e.KeyCode = Keys.Up Then
                e.Handled = True

            ElseIf e.KeyCode = Keys.Add Then
                e.Handled = True

            ElseIf e.KeyCode = Keys.Subtract Then
                e.Handled = True

            ElseIf e.KeyCode = Keys.Divide Then
                e.Handled = True

            End If

            'Traitement des touches de raccourci de type Alt + ...

        ElseIf e.Alt Then

        Else

            'Traitement des touches de raccourci de type ... seule

            If e.KeyCode = Keys.Delete Then
                ' Delete always calls the removal action and consumes the key; any check on what
                ' is selected is left to Action_Supprimer.
                Action_Supprimer()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Escape Then
                ' Escape closes the ribbon's orb menu and is consumed only when the ribbon exists.
                If ribMain IsNot Nothing Then
                    ribMain.HideOrbDropDown()
                    e.Handled = True
                End If


                'Autres raccourcis classique
            ElseIf e.KeyCode = Keys.F1 Then
                Action_Affiche_Documentation()

            ElseIf e.KeyCode = Keys.F5 Then
                ' F5 refreshes the MDI display when the planning is editable. In consultation it
                ' reloads the planning instead; both calls pass False.
                If Not Me.Planning_Consultation Then MDI_Raffraichir_Affichage(False) Else Planning_Actualiser(False)

            ElseIf e.KeyCode = Keys.F3 Then
                ' F3 and F4 step the time scale back and forward.
                Action_Echelle_Precedente()

            ElseIf e.KeyCode = Keys.F4 Then
                Action_Echelle_Suivante()

            ElseIf e.KeyCode = Keys.F10 Then
                ' A lone F10 is consumed so it does nothing here.
                e.Handled = True

            ElseIf e.KeyCode = Keys.F11 Then

                ' F11 toggles the ribbon tab contents by passing the opposite of their current
                ' shown/hidden state.
                ribMain.HideTabsContents(Not ribMain.HideShowTabContents)

            ElseIf e.KeyCode = Keys.F12 Then
                Action_Affiche_Apropos()

            ElseIf e.KeyCode = Keys.Escape Then
                If ribMain IsNot Nothing Then
                    ribMain.HideOrbDropDown()
                    e.Handled = True
                End If
            ElseIf e.KeyCode = Keys.Home Then
                ' Home and End scroll to the start or end of the chart, except for ttLot
                ' plannings, where they jump to the first or last main activity.
                If _oPlanning.Type_Planning <> eTypePlanning.ttLot Then
                    Action_Aller(eNavigationXgantt.nxHome)
                Else
                    Action_Aller(eNavigationXgantt.nxMainActivityFirst)
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.End Then
                If _oPlanning.Type_Planning <> eTypePlanning.ttLot Then
                    Action_Aller(eNavigationXgantt.nxEnd)
                Else
                    Action_Aller(eNavigationXgantt.nxMainActivityLast)
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.Up Then
                ' Up and Down both go to the selected main activity; neither moves the selection.
                Action_Aller(eNavigationXgantt.nxMainActivitySelected)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Down Then
                Action_Aller(eNavigationXgantt.nxMainActivitySelected)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Left Then
                ' Left and Right move to the previous or next position in the chart.
                Action_Aller(eNavigationXgantt.nxPrevious)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Right Then
                Action_Aller(eNavigationXgantt.nxNext)
                e.Handled = True

            End If

        End If

    End Sub

    ''' <summary>
    ''' Alt shortcuts are read on key release. Control.ModifierKeys equal to Keys.Alt means Alt is
    ''' the only modifier still held, so Ctrl+Alt or Shift+Alt combinations are not matched.
    ''' </summary>
    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If Control.ModifierKeys = Keys.Alt Then
            Select Case e.KeyCode
                ' Letter keys pick a ribbon tab after closing the orb menu. Alt+F instead toggles
                ' the orb menu open or closed.
                Case Keys.A
                    Me.ribMain.HideOrbDropDown()
                    Me.ribMain.ActiveTab = Me.rtb_Accueil
                Case Keys.E
                    Me.ribMain.HideOrbDropDown()
                    Me.ribMain.ActiveTab = Me.rtb_Edition
                Case Keys.F
                    If Not Me.ribMain.OrbDropDown.Visible Then Me.ribMain.ShowOrbDropDown() Else Me.ribMain.HideOrbDropDown()
                Case Keys.P
                    Me.ribMain.HideOrbDropDown()
                    Me.ribMain.ActiveTab = Me.rtb_Planification
                Case Keys.I
                    Me.ribMain.HideOrbDropDown()
                    Me.ribMain.ActiveTab = Me.rtb_Affichage
                Case Keys.S
                    Me.ribMain.HideOrbDropDown()
                    Me.ribMain.ActiveTab = Me.rtb_Statut
                Case Keys.D
                    Me.ribMain.HideOrbDropDown()
                    Me.ribMain.ActiveTab = Me.rtb_Donnees
                Case Keys.C
                    Me.ribMain.HideOrbDropDown()
                    Me.ribMain.ActiveTab = Me.rtb_Configuration
                ' Alt+1 to Alt+5 select time scales 1 to 5. Unlike the Ctrl digits, there is no
                ' mapping for 0 or for 6 to 9.
                Case Keys.D1, Keys.NumPad1
                    Action_Changer_EchelleTemps(1)
                Case Keys.D2, Keys.NumPad2
                    Action_Changer_EchelleTemps(2)
                Case Keys.D3, Keys.NumPad3
                    Action_Changer_EchelleTemps(3)
                Case Keys.D4, Keys.NumPad4
                    Action_Changer_EchelleTemps(4)
                Case Keys.D5, Keys.NumPad5
                    Action_Changer_EchelleTemps(5)
                Case Keys.Left
                    ' Navigation is guarded by Planning_Ouvert here, because KeyUp, unlike
                    ' KeyDown, does not return early when no planning is open.
                    If Me.Planning_Ouvert Then Action_Aller(eNavigationXgantt.nxMainActivityPrevious)
                Case Keys.Right
                    If Me.Planning_Ouvert Then Action_Aller(eNavigationXgantt.nxMainActivityNext)
                Case Keys.Home
                    If Me.Planning_Ouvert Then Action_Aller(eNavigationXgantt.nxMainActivityFirst)
                Case Keys.End
                    If Me.Planning_Ouvert Then Action_Aller(eNavigationXgantt.nxMainActivityLast)
                Case Keys.Up, Keys.Down
                    If Me.Planning_Ouvert Then Action_Aller(eNavigationXgantt.nxGoTo)
                Case Keys.F4
                    ' Alt+F4 closes the open planning with the arguments False, True. With no
                    ' planning, the Else part runs both colon-separated statements: it hides the
                    ' orb menu and closes the form.
                    If Me.Planning_Ouvert Then Planning_Fermer(False, True) Else Me.ribMain.HideOrbDropDown() : Me.Close()

            End Select

            ' Every Alt release is consumed, including keys that match no case.
            e.Handled = True

        ElseIf e.Modifiers = Keys.Shift Then
            ' Shift+Up and Shift+Down are consumed; any other Shift key leaves by Exit Sub without
            ' being marked handled.
            Select Case e.KeyCode
                Case Keys.Up
                Case Keys.Down
                Case Else
                    Exit Sub
            End Select

            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Records the type of the active MDI child in _MDIType_Actif, or an empty string when there is
    ''' none. It does nothing while a planning is closing, so the recorded type survives the close
    ''' sequence.
    ''' </summary>
    Private Sub frmMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate

        Dim l_MDIType_Precedent As String = _MDIType_Actif

        If _Planning_En_Cours_Fermeture Then Exit Sub

        If Me.ActiveMdiChild Is Nothing Then
            _MDIType_Actif = ""
        Else
            ' Every MDI child is expected to derive from frmMDIRoot; CType throws
            ' InvalidCastException for any other form.
            Dim r_Planning_Actif As frmMDIRoot = CType(Me.ActiveMdiChild, frmMDIRoot)
            _MDIType_Actif = r_Planning_Actif.MDIType
        End If

    End Sub

    ''' <summary>
    ''' Opens a language-specific document with the shell. For example, with p_Fichier "aide_",
    ''' Language "en" and ".pdf", it tries StartupPath\doc\en\aide_en.pdf. Failing that, it tries
    ''' StartupPath\aide_fr.pdf. If neither file exists, nothing happens, and errors from
    ''' Process.Start are swallowed.
    ''' </summary>
    Private Sub Formulaire_Ouvrir_Doc(ByVal p_Fichier As String, ByVal p_Extension As String)

        Dim r_Fichier As String

        r_Fichier = Application.StartupPath & "\doc\" & _oLocal.Language & "\" & p_Fichier & _oLocal.Language & p_Extension
        If My.Computer.FileSystem.FileExists(r_Fichier) Then
            Try
                Process.Start(r_Fichier)
            Catch : End Try
        Else
            r_Fichier = Application.StartupPath & "\" & p_Fichier & "fr" & p_Extension
            If My.Computer.FileSystem.FileExists(r_Fichier) Then
                Try
                    Process.Start(r_Fichier)
                Catch : End Try
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Resets the ribbon toggles to their starting state: highlight and sub-diagram off, selection
    ''' mode on. It also disables the single and multiple task-selection buttons and clears the
    ''' status message.
    ''' </summary>
    Public Sub Configuration_Menu_Initialiser()

        'Permet de désactiver le menu mise en évidence a l'initialisation du Planning
        rbtAccueil_Mise_Evidence.Checked = False
        rbtAccueil_Sous_Diagramme.Checked = False
        rbtAccueil_ModeSelection.Checked = True

        Menu_Ruban_Selection_Tache_Unique(False)
        Menu_Ruban_Selection_Tache_Multiple(False)

        tss_Message.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Full ribbon refresh. The status text is chosen first, then each area is configured, with
    ''' updates suspended so the ribbon redraws once at the end.
    ''' </summary>
    Public Sub Configuration_Menu()

        Dim v_Avec_Marqueur As Boolean = False


        '1 . renseigner les element specifique au planning

        ribMain.SuspendUpdating()

        ' Access status comes from two flags: consultation without restriction, consultation with
        ' restriction, or anything else. Restricted without consultation therefore shows the
        ' modification text.
        If Me.Planning_Consultation AndAlso Not Me.Planning_Restreint Then
            rtxt_Statut_Acces.TextBoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0292", "En consultation")

        ElseIf Me.Planning_Consultation AndAlso Me.Planning_Restreint Then
            rtxt_Statut_Acces.TextBoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2101", "En modification restreinte")

        Else
            rtxt_Statut_Acces.TextBoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2102", "En modification")

        End If

        Formulaire_Mettre_A_Jour_Infos_Barre_Status()

        ' The quick-access bar and status tab are set before the tabs.
        ' Configuration_Menu_Apres_Tache is called again after all tabs so the signal buttons are
        ' settled last.
        Configuration_Menu_Rapide()
        Configuration_Menu_Statut()
        '4. configuration du menu Ruban
        Configuration_Menu_Fichier()
        Configuration_Menu_Accueil()
        Configuration_Menu_Edition()
        Configuration_Menu_Affichage()
        Configuration_Menu_Planification()
        Configuration_Menu_Donnees()
        Configuration_Menu_Configuration()
        Configuration_Menu_Charger_Marqueurs()

        Configuration_Menu_Apres_Tache()

        MDI_Mettre_A_Jour_Titre()

        ' Pairs with SuspendUpdating above; passing True asks the ribbon to repaint after the
        ' batch of changes.
        ribMain.ResumeUpdating(True)

    End Sub

    Public Sub Configuration_Menu_Initialise_ComboBox()

        If Me.Planning_Ouvert Then


            ' Restores the user's saved display-mode preference into the context combo box.
            rbcAccueil_Contexte.Selected_Value = _oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.ucPrefOngletAccueil, eSousChapitreSysRegistreUtilisateur.ucNone, eCleSysRegistreUtilisateur_Preferences.ucpvMode_Affichage)

            ' If the saved value matches no item, the second entry (index 1, zero-based) is used
            ' as the default.
            If IsNothing(rbcAccueil_Contexte.Selected_Item) Then
                rbcAccueil_Contexte.Selected_Value = CType(rbcAccueil_Contexte.DropDownItems.Item(1), System.Windows.Forms.RibbonItem).Value
            End If

            ' Calls the context click handler directly, with the selected item as sender, so the
            ' chosen mode is applied and not only shown.
            rbtContexte_Click(rbcAccueil_Contexte.Selected_Item, Nothing)


        End If

    End Sub

    Public Sub Configuration_Menu_Statut()

        ' The status tab's controls are enabled only for an open planning whose entry mode is not
        ' msAucun. Otherwise they are disabled, their texts cleared and the tab state reset to
        ' Normal.
        If Me.Planning_Ouvert AndAlso _oPlanning.ModeSaisie <> eModeSaisie.msAucun Then

            'activation Menu

            rbt_Statut_Acces.Enabled = True
            rbt_Statut_Notification.Enabled = True
            rtxt_Statut_Acces.Enabled = True
            rtxt_Statut_Notification.Enabled = True
            rtxt_Statut_Planning.Enabled = True

            If Not Me.Planning_Consultation Then
                rbt_Statut_Acces.ToolTip = _oBag.Local.GetText(My.Resources.ID_RES, "_#2103", "Enregistrer le planning")
                rbt_Statut_Acces.SmallImage = My.Resources.Images.fichier_enregistrer16
                ' In edit mode, the notification group is shown only to administrators and
                ' naResponsable_Sous_Eligne users.
                If _oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAcces.naAdministrateur OrElse _oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAcces.naResponsable_Sous_Eligne Then

                    rig_Statut_Notification.Visible = True
                Else
                    rig_Statut_Notification.Visible = False
                End If

            ElseIf Me.Planning_Restreint Then
                rbt_Statut_Acces.SmallImage = My.Resources.Images.fichier_actualiser16
                rbt_Statut_Acces.ToolTip = _oBag.Local.GetText(My.Resources.ID_RES, "_#2104", "Actualiser le planning")
            Else
                rbt_Statut_Acces.SmallImage = My.Resources.Images.fichier_actualiser16
                rbt_Statut_Acces.ToolTip = _oBag.Local.GetText(My.Resources.ID_RES, "_#2104", "Actualiser le planning")
            End If

        Else

            'desactivation Menu
            rbt_Statut_Acces.Enabled = False
            rbt_Statut_Notification.Enabled = False
            rtxt_Statut_Acces.Enabled = False
            rtxt_Statut_Notification.Enabled = False
            rtxt_Statut_Planning.Enabled = False

            rtxt_Statut_Acces.TextBoxText = String.Empty
            rtxt_Statut_Notification.TextBoxText = String.Empty
            rtxt_Statut_Planning.TextBoxText = String.Empty
            rtb_Statut.Etat = eTabEtat.Normal

        End If


        If Planning_Ouvert Then
            ' The status tab is hidden for file-based plannings and for msAucun mode. With no
            ' planning open, its visibility is left as it was.
            If _oPlanning.FileInfo.Est_Fichier Or _oPlanning.ModeSaisie = eModeSaisie.msAucun Then
                rtb_Statut.Visible = False
            Else
                rtb_Statut.Visible = True
            End If
        End If

    End Sub

    Public Sub Configuration_Menu_Apres_Tache()


        ' Acts only on open, restricted plannings; in every other case the three signal buttons
        ' are left untouched.
        If Planning_Ouvert = False OrElse Planning_Restreint = False Then
            Exit Sub
        End If

        ' The signal buttons are enabled when either the task dataset or the task-marker dataset
        ' holds pending changes, so any unsent edit can be reported.
        If DatasetTools.HasChanges(_oPlanning.dsTache) OrElse DatasetTools.HasChanges(_oPlanning.dsTacheMarqueur) Then
            rbtQuick_Signaler.Enabled = True
            rbt_Statut_Signaler.Enabled = True
            rbtMenu_Signaler.Enabled = True

        Else
            rbtQuick_Signaler.Enabled = False
            rbt_Statut_Signaler.Enabled = False
            rbtMenu_Signaler.Enabled = False


        End If

    End Sub

    Public Sub Configuration_Menu_Rapide()

        ' When called from a worker thread, the method re-runs itself on the UI thread through
        ' Invoke and returns. Exit Sub skips the final Configuration_Menu_Apres_Tache call on the
        ' calling thread, so that call runs only once, inside the invoked copy.
        If ribMain.InvokeRequired Then
            Dim lDelegate As New delConfiguration_Menu_Rapide(AddressOf Configuration_Menu_Rapide)
            Me.Invoke(lDelegate)
            Exit Sub
        Else

            If Me.Planning_Ouvert Then

                If _oPlanning.Historique.Defaire_Possible Then
                    rbtQuick_Annuler.Enabled = True
                    ' The tooltip names the action that would be undone, substituted for %1 in the
                    ' localized text.
                    rbtQuick_Annuler.ToolTip = _oBag.Local.GetText(My.Resources.ID_RES, "_#2105", "Annuler : %1", _oPlanning.Historique.Designation_Defaire)
                Else
                    rbtQuick_Annuler.Enabled = False
                End If
                If _oPlanning.Historique.Refaire_Possible Then
                    rbtQuick_Retablir.Enabled = True
                    rbtQuick_Retablir.ToolTip = _oBag.Local.GetText(My.Resources.ID_RES, "_#2106", "Rétablir : %1", _oPlanning.Historique.Designation_Refaire)
                Else
                    rbtQuick_Retablir.Enabled = False
                End If

                ' Save is enabled only when the planning reports unsaved changes.
                If _oPlanning.HasChanges() Then
                    rbtQuick_Sauver.Enabled = True
                Else
                    rbtQuick_Sauver.Enabled = False
                End If

                ' Pure consultation shows only print and refresh. Restricted consultation adds
                ' undo, redo, preview and signal. Editing shows save, undo, redo, preview and
                ' print but hides refresh and signal.
                If (Me.Planning_Consultation And Not Me.Planning_Restreint) Then
                    rbtQuick_Annuler.Visible = False
                    rbtQuick_Apercu.Visible = False
                    rbtQuick_Importer.Visible = False
                    rbtQuick_Impression.Visible = True
                    rbtQuick_Rafraichir.Visible = True
                    rbtQuick_Retablir.Visible = False
                    rbtQuick_Sauver.Visible = False
                    rbtQuick_Signaler.Visible = False
                ElseIf Me.Planning_Consultation And Me.Planning_Restreint Then
                    rbtQuick_Annuler.Visible = True
                    rbtQuick_Apercu.Visible = True
                    rbtQuick_Importer.Visible = False
                    rbtQuick_Impression.Visible = True
                    rbtQuick_Rafraichir.Visible = True
                    rbtQuick_Retablir.Visible = True
                    rbtQuick_Sauver.Visible = False
                    rbtQuick_Signaler.Visible = True
                ElseIf Not Me.Planning_Consultation Then
                    rbtQuick_Annuler.Visible = True
                    rbtQuick_Apercu.Visible = True
                    ' Import is shown only for database plannings whose general import registry
                    ' setting is on; the registry value is used directly as the Boolean.
                    rbtQuick_Importer.Visible = Not _oPlanning.FileInfo.Est_Fichier AndAlso _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.crGeneral, eSousChapitreSysRegistre_General.srParametres, eCleSysRegistre_Import.cfgImport)
                    rbtQuick_Impression.Visible = True
                    rbtQuick_Rafraichir.Visible = False
                    rbtQuick_Retablir.Visible = True
                    rbtQuick_Sauver.Visible = True
                    rbtQuick_Signaler.Visible = False
                End If

            Else


                ' With no planning open, every quick-access button is hidden.
                rbtQuick_Annuler.Visible = False
                rbtQuick_Apercu.Visible = False
                rbtQuick_Importer.Visible = False
                rbtQuick_Impression.Visible = False
                rbtQuick_Rafraichir.Visible = False
                rbtQuick_Retablir.Visible = False
                rbtQuick_Sauver.Visible = False
                rbtQuick_Signaler.Visible = False

            End If

        End If

        Configuration_Menu_Apres_Tache()

    End Sub

End Class
