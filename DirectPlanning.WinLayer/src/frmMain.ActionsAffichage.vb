' Ribbon actions of the main window for creating a new planning, undoing and redoing history,
' creating a desktop shortcut, forwarding Gantt display toggles, and opening the calendar,
' standard-week, purge and load-histogram dialogs. Most actions freeze the application only when
' it is not already frozen and record that in a local flag, so they unfreeze only what they froze
' themselves. Dialogs that can change calendars or tasks are followed by the same sequence: clear
' the undo history, refresh the MDI display, rerun automatic planning, and on a claException show
' the error and turn off planning aid and calage. The menus are rebuilt at the end whatever the
' dialog returned.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.ToolsWin.Utilitaire
Imports NETRONIC.XGantt
Imports System.Windows.Forms.DataVisualization.Charting
Imports CalreVo.Kernel

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region "                        ACTION - Documents"


    ''' <summary>
    ''' Action - Créer un nouveau Planning
    ''' </summary>
    ''' <remarks>  Param : p_oPlanning   : Le planning</remarks>
    Private Sub Action_Nouveau_Planning()
        Dim l_FormDlg As frmDialogAssistantCreation
        ' True only when this method froze the application itself, so the unfreeze further down
        ' never releases a freeze held by a caller.
        Dim l_FomulaireGelee As Boolean = False

        'Fermer le planning courant et sauvegarder s'il le faut
        If Not Me.Planning_Fermer(False, True) Then Return

        'Récupérer une licence
        If Not _oBag.Licence.Charger_Nouveau() Then
            ' A refused licence is unloaded before leaving; the message box appears only when
            ' Message is non-empty, so a silent refusal simply returns.
            _oBag.Licence.Decharger()
            If _oBag.Licence.Message.Length > 0 Then
                MessageBox.Show(Me, _oBag.Licence.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If

            Return
        End If

        ' Geler le formulaire
        Me.SuspendLayout()

        ' The wizard is configured before it is shown modally; on OK it exposes the created
        ' planning and the password typed by the user.
        l_FormDlg = New frmDialogAssistantCreation(_oBag)
        l_FormDlg.Fomulaire_Configurer()
        If l_FormDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            'Geler le formulaire
            If Not _Application_Gelee Then
                ' Freezing happens only after the wizard is confirmed, so a cancelled wizard never
                ' freezes the application.
                Me.Formulaire_Geler_Application(True)
                l_FomulaireGelee = True
            End If


            'Retour du dialoque : _oPlanning est créé 
            _oPlanning = l_FormDlg.Planning
            ' The creator of a new planning is logged in under the fixed login Admin with the
            ' password from the wizard.
            _oBag.LoginUser = "Admin"
            _oBag.PasswordUser = l_FormDlg.Password

            ' The progress window has no cancel button and stays open until the Stop call at the
            ' very end, after the Gantt has been positioned.
            _oBag.Progression.Titre = _oLocal.GetText(My.Resources.ID_RES, "_#2120", "Ouverture du planning")
            _oBag.Progression.EtatText = _oLocal.GetText(My.Resources.ID_RES, "_#0914", "Etat")
            _oBag.Progression.AfficherBoutonAnnuler = False
            _oBag.Progression.Start()

            _oBag.Progression.ModifierProgression1(0, _oLocal.GetText(My.Resources.ID_RES, "_#2121", "Lecture du fichier"))

            ' The planning is initialised in memory and put in EnCours input mode before the Gantt
            ' child window is opened on it.
            _oPlanning.Initialisation_Memoire()

            _oPlanning.ModeSaisie = eModeSaisie.EnCours
            MDI_Gantt_Ouvrir()

            'Initialiser le menu
            Configuration_Menu()
            ' After the menus are configured and loaded, a fresh evidence object is built for the
            ' new planning and switched to the day/from/to context.
            Configuration_Menu_Charger()
            'Initialiser les évidences jour/de/à
            _oclaEvidence = New claAppEvidence(_oPlanning, _oBag, Me)
            'Changer le jeu d'évidences en jour/de/à
            Evidence.ContexteChange(eCleCriteresRapides.JourDeA)

        Else
            'libérer les composants par défaut
            Configuration_Menu()
            ' On cancel the menus are still rebuilt, so the window returns to its state with no
            ' planning open.
            Configuration_Menu_Charger()

        End If
        ' The wizard is disposed on both the OK and the cancel path.
        l_FormDlg.Dispose()
        l_FormDlg = Nothing
        '****************************************************************************
        '  A faire avant le dégel 
        If l_FomulaireGelee = True Then
            ' Unfreezing comes before ResumeLayout and Refresh so that the repaint shows the final
            ' state of the new planning.
            Me.Formulaire_Geler_Application(False)
        End If

        Me.ResumeLayout()
        Me.Refresh()
        MDI_Gantt_Actualiser()
        '******* Ajout de l'ensemble des tache à la creation d'un planning
        If (Not (_oPlanning Is Nothing) AndAlso _oPlanning.Est_Modele) Then
            ' For a planning created from a model, the scheduling date moves to now, every task is
            ' selected and the tasks are duplicated forward by whole hours. Example: an earliest
            ' transition start of 10:00 and a current time of 15:30 give DateDiff 5, plus 1, so a
            ' 6-hour shift.
            _frmGantt.Change_Date_Ordonnancement(Now, True)
            _frmGantt.Action_SelectionnerTout(True)
            ' Select with an empty filter and CurrentRows counts the rows that are not deleted;
            ' the test keeps MIN from running on a table with no current rows, where Compute would
            ' not return a date.
            If _oPlanning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows).Length > 0 Then
                Dim start As Date = _oPlanning.dsTache.TACHE.Compute("MIN(DATE_DEBUT_TRANSITION)", "")
                ' The duplication runs only when the earliest start is later than
                ' SqlDateTime.MinValue; a minimum at or below that floor leaves the tasks where
                ' they are.
                If start > SqlTypes.SqlDateTime.MinValue Then
                    Action_DupliquerReporter_Taches(eTypeReport.Duplicer, False, CType(DateDiff(Microsoft.VisualBasic.DateInterval.Hour, start, Now) + 1, Integer))
                End If
            End If
        ElseIf (Not (_oPlanning Is Nothing) AndAlso _oPlanning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows).Length = 0) Then

            ' A new planning without current tasks only has its scheduling date set to now.
            _frmGantt.Change_Date_Ordonnancement(Now, True)

        End If

        If Not _frmGantt Is Nothing Then
            ' The Gantt, when one exists, is scrolled to the project start and maximised before
            ' the progress window closes.
            _frmGantt.Action_Aller(eNavigationXgantt.DebutProjet)
            _frmGantt.WindowState = System.Windows.Forms.FormWindowState.Maximized
        End If

        _oBag.Progression.Stop()
    End Sub

#End Region

#Region "                        ACTION - Edition"

    ''' <summary>
    ''' Action - Défaire
    ''' </summary>
    Private Sub Action_Defaire()

        ' True only when this call froze the application and started the progress window; both are
        ' undone at the end under the same condition.
        Dim l_FomulaireGelee As Boolean = False

        ' Eviter les action concurente (annule reporte => Gelage => redraw => gere selection => historique => annule reporte => Gelage ...)
        If _blnActionDefaireRefaire Then Exit Sub
        ' Reentrancy guard: refreshing after an undo can trigger selection handling that asks for
        ' another undo or redo, and the flag makes those nested calls return at once. It is
        ' cleared as the last step.
        _blnActionDefaireRefaire = True

        'Geler le formulaire
        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            ' The progress window is started only together with the freeze, so a caller that
            ' already froze the application keeps its own progress display.
            _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2156", "Annulation des actions")
            _oBag.Progression.Start()

            l_FomulaireGelee = True
        End If

        'Appliquer l'action
        _oPlanning.Historique.Defaire(_oBag)

        'Annulation des changements de RDV (ne pas prendre ceux en attente)
        Planning_rendreInvalideOrdonnancement()

        ' The ordering is invalidated before smoothing so that pending appointment changes are not
        ' applied on top of the restored history.
        _oBag.Progression.ModifierProgression1(90, _oBag.Local.GetText(My.Resources.ID_RES, "_#2157", "Lissage du planning."))

        ' Only the tasks changed by the current history group are smoothed again, with
        ' Historisation.Non and VerifVerrouillees.Non.
        Try
            'lancer le lissage IDPL
            _oPlanning.IndusTache_AutomatePlanificationCollection(_oPlanning.Historique.Groupe_Courant.TacheModifiees, _
                ClaAppPlanning.ePlanif_MajAlertes.SansCasCompletion, _
                ClaAppPlanning.ePlanif_Historisation.Non,
                ClaAppPlanning.ePlanif_ActivationManuelle.SansAvance_SansArret, ClaAppPlanning.ePlanif_VerifVerrouillees.Non)

        Catch ex As claException
            'MAJ alertes
            MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A smoothing failure does not stop the undo: the error is shown, planning aid and
            ' calage are turned off, the planning menu is updated, and the refresh below still
            ' runs.
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            Configuration_Menu_Planification()

        End Try


        ' Everything is deselected first, so that the selection restored from history below
        ' replaces the previous one instead of adding to it.
        If Not _frmGantt Is Nothing Then _frmGantt.Action_SelectionnerTout(False)
        Configuration_Menu_Rapide()
        Configuration_Menu_Planification()

        'Remet les dates de selections et de visualisation en cohérence 
        _oBag.Progression.ModifierProgression1(95, _oBag.Local.GetText(My.Resources.ID_RES, "_#2130", "Actualisation du planning."))
        ' The MDI windows are updated from the modified tasks before the Gantt is scrolled, so the
        ' scroll lands on redrawn bars.
        MDI_Mettre_A_Jour_Taches_Modifiees()

        If Not _frmGantt Is Nothing Then
            ' The view scrolls back to the left-edge date stored in the history and reselects the
            ' tasks that were selected when that history step was recorded.
            _frmGantt.Action_Aller_UneDate(_oPlanning.Historique.DateDebutGauche, 0)
            _frmGantt.SetListeTacheSelectionnee(_oPlanning.Historique.TacheSelectionnee, True)
        End If

        ' Evidence is Nothing while no evidence object exists, so the highlight refresh is skipped
        ' in that case.
        If Evidence IsNot Nothing Then Evidence.Actualise_Evidence()

        If l_FomulaireGelee Then
            _oBag.Progression.Stop()
            Me.Formulaire_Geler_Application(False)
        End If

        ' Releasing the guard last means nested undo or redo requests raised during the refresh
        ' are still ignored.
        _blnActionDefaireRefaire = False
    End Sub

    ''' <summary>
    ''' Action - Refaire
    ''' </summary>
    Private Sub Action_Refaire()

        ' Mirror of the undo action: same freeze ownership, guard flag, smoothing and refresh, but
        ' it applies Refaire on the history.
        Dim l_FomulaireGelee As Boolean = False

        ' Eviter les action concurente (annule reporte => Gelage => redraw => gere selection => historique => annule reporte => Gelage ...)
        If _blnActionDefaireRefaire Then Exit Sub
        ' Shares the guard flag with Action_Defaire, so an undo and a redo can never run nested
        ' inside each other.
        _blnActionDefaireRefaire = True

        'Geler le formulaire
        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2158", "Application des actions")
            _oBag.Progression.Start()

            l_FomulaireGelee = True
        End If

        'Appliquer l'action
        _oPlanning.Historique.Refaire(_oBag)


        'Annulation des changements de RDV (ne pas prendre ceux en attente)
        Planning_rendreInvalideOrdonnancement()


        _oBag.Progression.ModifierProgression1(90, _oBag.Local.GetText(My.Resources.ID_RES, "_#2157", "Lissage du planning."))

        ' Smoothing is limited to the tasks of the current history group, and a failure only
        ' disables planning aid and calage, as in Action_Defaire.
        Try
            'lancer le lissage IDPL
            _oPlanning.IndusTache_AutomatePlanificationCollection(_oPlanning.Historique.Groupe_Courant.TacheModifiees, _
                ClaAppPlanning.ePlanif_MajAlertes.SansCasCompletion, _
                ClaAppPlanning.ePlanif_Historisation.Non, _
                ClaAppPlanning.ePlanif_ActivationManuelle.SansAvance_SansArret, ClaAppPlanning.ePlanif_VerifVerrouillees.Non)
        Catch ex As claException
            'MAJ alertes
            MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            Configuration_Menu_Planification()

        End Try

        ' Selection and view are reset and then restored from the history state reached by the
        ' redo.
        If Not _frmGantt Is Nothing Then _frmGantt.Action_SelectionnerTout(False)
        Configuration_Menu_Rapide()
        Configuration_Menu_Planification()

        'Remet les dates de selections et de visualisation en cohérence 
        _oBag.Progression.ModifierProgression1(95, _oBag.Local.GetText(My.Resources.ID_RES, "_#2130", "Actualisation du planning."))

        MDI_Mettre_A_Jour_Taches_Modifiees()
        If Not _frmGantt Is Nothing Then
            _frmGantt.Action_Aller_UneDate(_oPlanning.Historique.DateDebutGauche, 0)
            _frmGantt.SetListeTacheSelectionnee(_oPlanning.Historique.TacheSelectionnee, True)
        End If

        If Evidence IsNot Nothing Then Evidence.Actualise_Evidence()


        If l_FomulaireGelee Then
            _oBag.Progression.Stop()
            Me.Formulaire_Geler_Application(False)
        End If

        ' Released last, as in Action_Defaire.
        _blnActionDefaireRefaire = False
    End Sub

#End Region

#Region "                        ACTION - Affichage"

    'cree raccourci sur le bureau
    Private Sub Action_Creer_Raccourci()
        ' Every failure while building or saving the shortcut is caught and reported with its
        ' message; nothing is propagated to the ribbon.
        Try
            If _oPlanning IsNot Nothing Then
                If _oPlanning.Est_Ouvert Then

                    ' A planning still in EnCours mode that is not a file has never been saved and
                    ' has no location a shortcut could point to. Both operands are always
                    ' evaluated because the operator is And.
                    If _oPlanning.ModeSaisie = eModeSaisie.EnCours And _oPlanning.FileInfo.Est_Fichier = False Then

                        ' Le planning n'a jamais été sauvegardé (_oPlanning.ModeSaisie = eModeSaisie.EnCours)
                        ' INITIAL ou TRANSITOIRE 

                        MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2159", "Vous devez sauvegarder au préalable votre planning, avant de pouvoir créer un raccourci vers celui-ci."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If


                    Dim shellApp As IWshRuntimeLibrary.WshShell
                    Dim shortcut As IWshRuntimeLibrary.WshShortcut
                    Dim srShortcutFile As String
                    Dim pos() As String


                    shellApp = New IWshRuntimeLibrary.WshShell()

                    ' The shortcut is named after the planning's current name on the user's
                    ' desktop; when a .lnk of that name already exists, Save overwrites it.
                    srShortcutFile = My.Computer.FileSystem.SpecialDirectories.Desktop + "\" + _oPlanning.FileInfo.Nom_Courant + ".lnk"

                    shortcut = shellApp.CreateShortcut(srShortcutFile)

                    ' The shortcut starts this executable and passes the planning location in a
                    ' /P: argument.
                    shortcut.TargetPath = Application.ExecutablePath

                    If _oPlanning.FileInfo.Est_Fichier = False Then
                        ' For a planning that is not a file, only the part of HostName before the
                        ' first backslash is kept. Example: HostName SRV\INST and FilePath Plan1
                        ' give /P:SRV\Plan1.
                        pos = _oPlanning.FileInfo.HostName.Split(CType("\", Char))
                        shortcut.Arguments = "/P:" + pos(0) + "\" + _oPlanning.FileInfo.FilePath
                    Else
                        ' A file path is wrapped in double quotes so that a path with spaces stays
                        ' one argument, for example /P:"C:\Mes plannings\A.dp".
                        shortcut.Arguments = "/P:" + Chr(34) + _oPlanning.FileInfo.FilePath + Chr(34)
                    End If

                    shortcut.Save()

                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2160", "Le raccourci vers <%1> a été créé sur votre bureau.", _oPlanning.FileInfo.Nom_Courant), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2161", "Une erreur est survenue lors de la création du raccourci ( %1 ).", ex.Message), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub


    ''' <summary>
    ''' Action - Afficher/Masquer - Barre des menus standard
    ''' </summary>
    ''' <param name="p_Afficher">Afficher (True) ou Masquer ( False</param>
    ''' <remarks></remarks>
    Private Sub Action_Afficher_Barre_Standard(ByVal p_Afficher As Boolean)
    End Sub

    ''' <summary>
    ''' Action - Afficher/Masquer - Barre des menus Filtres
    ''' </summary>
    ''' <param name="p_Afficher">Afficher (True) ou Masquer ( False</param>
    ''' <remarks></remarks>
    Private Sub Action_Afficher_Barre_Filtres(ByVal p_Afficher As Boolean)
    End Sub

    ''' <summary>
    ''' Action - Afficher/Masquer - Barre d'état
    ''' </summary>
    ''' <param name="p_Afficher">Afficher (True) ou Masquer ( False</param>
    ''' <remarks></remarks>
    Private Sub Action_Afficher_Barre_Etat(ByVal p_Afficher As Boolean)
    End Sub

    ''' <summary>
    ''' Action - Plein ecran
    ''' </summary>
    ''' <param name="p_PleinEcran">Affichage : Plein Ecran (True) ou écran Normal ( False)</param>
    ''' <remarks></remarks>
    Private Sub Action_Afficher_PleinEcran(ByVal p_PleinEcran As Boolean)
    End Sub


    ''' <summary>
    ''' Action - Afficher/Masquer les liens directs
    ''' </summary>
    ''' <param name="p_Afficher">Afficher (True) ou Masquer ( False</param>
    ''' <remarks>  Param : p_Afficher   : </remarks>
    Private Sub Action_Afficher_LiensDirects(ByVal p_Afficher As Boolean)
        ' The call is forwarded only when the active MDI child is a Gantt, which is what makes the
        ' DirectCast of ActiveMdiChild valid; any other active child makes the toggle do nothing.
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(ActiveMdiChild, frmGantt).Action_Afficher_LiensDirects(p_Afficher)
        End If
    End Sub

    ''' <summary>
    ''' Action - Afficher/Masquer les alerte
    ''' </summary>
    ''' <param name="p_Afficher">Afficher (True) ou Masquer ( False</param>
    ''' <remarks>  Param : p_Afficher   : </remarks>
    Private Sub Action_Afficher_Alerte(ByVal p_Afficher As Boolean)
        ' Same forwarding rule as for direct links: only acts when the active MDI child is a
        ' Gantt.
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(ActiveMdiChild, frmGantt).Action_Afficher_Alerte(p_Afficher)
        End If
    End Sub


    ''' <summary>
    ''' Action - Afficher/Masquer la vue globale
    ''' </summary>
    ''' <param name="p_Afficher">Afficher (True) ou Masquer ( False</param>
    ''' <remarks>  Param : p_Afficher   : </remarks>
    Private Sub Action_Afficher_VueGlobale(ByVal p_Afficher As Boolean)
        ' Same forwarding rule as for direct links and alerts.
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(ActiveMdiChild, frmGantt).Action_Afficher_VueGlobale(p_Afficher)
        End If
    End Sub

    ''' <summary>
    ''' Action - Afficher tous les calendriers de travail
    ''' </summary>
    ''' <remarks>  Param : p_frmGantt   : </remarks>
    Private Sub Action_Afficher_Calendriers()

        ' Formulaire d'édition des calendriers de travail
        Dim l_FormEditCalendrier As New frmCalendrierTraitement(_oBag, _oPlanning)
        ' Editing mode V8_1 is granted only outside consultation and restricted mode, and only to
        ' a user with at least Moyen access or the Calendriers role; otherwise the dialog opens in
        ' InitialAvantMatu mode. Because And does not short-circuit, the user checks run even in
        ' consultation mode.
        Dim l_ModeConsult As Boolean = (Planning_Consultation Or Planning_Restreint)


        ' V8.1 BEGIN
        If Not l_ModeConsult And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Moyen) OrElse
             _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Calendriers)) Then
            l_FormEditCalendrier.Formulaire_Configurer(eModeSaisie.V8_1)
        Else
            l_FormEditCalendrier.Formulaire_Configurer(eModeSaisie.InitialAvantMatu)
        End If
        ' V8.1 END

        'Afficher alors le calendrier de travail
        l_FormEditCalendrier.ShowDialog(Me)

        ' Ajouter ici le code de rafraichissement ....
        If l_FormEditCalendrier.Actualise_Planning Then

            ' Vider l'historique 
            _oPlanning.Historique.Effacer_Tout()

            ' mettre à jour le planning .........
            MDI_Raffraichir_Affichage(True)

            ' Runs only when the dialog reports a change. The history is cleared first because
            ' earlier undo steps were recorded against the old calendars; planning then runs with
            ' Nothing for its first two arguments and VerifVerrouillees.Non.
            Try
                _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, ClaAppPlanning.ePlanif_MajAlertes.SansCasCompletion, _
                                                               ClaAppPlanning.ePlanif_Historisation.Non, _
                                                               ClaAppPlanning.ePlanif_ActivationManuelle.SansAvance_SansArret, ClaAppPlanning.ePlanif_VerifVerrouillees.Non)
            Catch ex As claException
                'MAJ alertes
                MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()

            End Try

            ' The modified tasks are pushed to the MDI windows even when planning failed, so the
            ' display matches whatever state the planning reached.
            MDI_Mettre_A_Jour_Taches_Modifiees()
        End If
        ' V8.1 multiple calendar

        Configuration_Menu_Rapide()
        ' Menus and quick criteria are reloaded whether or not the dialog changed anything, since
        ' calendars may have been added or removed.
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        l_FormEditCalendrier.Dispose()
        l_FormEditCalendrier = Nothing
    End Sub

    ''' <summary>
    ''' Action - Afficher tous les calendriers de travail (V2)
    ''' </summary>
    Private Sub Action_Afficher_Calendriers_V2()

        ' Formulaire d'édition des calendriers de travail
        Dim l_FormEditCalendrier As New frmCalendrier(_oBag, _oPlanning)
        ' Same access rule and refresh sequence as Action_Afficher_Calendriers, using the
        ' frmCalendrier dialog.
        Dim l_ModeConsult As Boolean = (Planning_Consultation Or Planning_Restreint)


        ' V8.1 BEGIN
        If Not l_ModeConsult And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Moyen) OrElse
             _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Calendriers)) Then
            l_FormEditCalendrier.Formulaire_Configurer(eModeSaisie.V8_1)
        Else
            l_FormEditCalendrier.Formulaire_Configurer(eModeSaisie.InitialAvantMatu)
        End If
        ' V8.1 END

        'Afficher alors le calendrier de travail
        l_FormEditCalendrier.ShowDialog(Me)

        ' Ajouter ici le code de rafraichissement ....
        If l_FormEditCalendrier.Actualise_Planning Then

            ' Vider l'historique 
            _oPlanning.Historique.Effacer_Tout()

            ' mettre à jour le planning .........
            MDI_Raffraichir_Affichage(True)

            Try
                ' Same automatic planning call as in the first calendar dialog, with
                ' VerifVerrouillees.Non.
                _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing,
                                                            ClaAppPlanning.ePlanif_MajAlertes.SansCasCompletion,
                                                            ClaAppPlanning.ePlanif_Historisation.Non,
                                                            ClaAppPlanning.ePlanif_ActivationManuelle.SansAvance_SansArret,
                                                            ClaAppPlanning.ePlanif_VerifVerrouillees.Non)
            Catch ex As claException
                'MAJ alertes
                MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()

            End Try

            MDI_Mettre_A_Jour_Taches_Modifiees()
        End If
        ' V8.1 multiple calendar

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        l_FormEditCalendrier.Dispose()
        l_FormEditCalendrier = Nothing
    End Sub

    ''' <summary>
    ''' Opens a single calendar by code. When p_dateVisualisation is omitted it holds Nothing, the
    ''' default Date value, and is passed on as it is.
    ''' </summary>
    Public Sub Action_Afficher_1_Calendrier(ByVal p_CodeCalendrier As String, Optional ByVal p_dateVisualisation As Date = Nothing)

        ' Formulaire d'édition d'un  calendrier de travail
        Dim l_FormEditUnCalendrier As New frmCalendrierUnique(_oBag, _oPlanning)
        Dim l_oCollCalend As New claAppCollectionGestionCalendrier(_oBag, _oPlanning)

        l_oCollCalend.Charger()

        '!! Moyen => non mdodifier
        If _oPlanning.ModeSaisie = eModeSaisie.InitialAvantMatu Then
            ' Unlike the calendar list dialogs, the mode follows the planning's own input mode
            ' rather than the user's rights: only InitialAvantMatu plannings open read-only.
            l_FormEditUnCalendrier.Formulaire_Configurer(eModeSaisie.InitialAvantMatu, p_CodeCalendrier, p_dateVisualisation)
        Else
            l_FormEditUnCalendrier.Formulaire_Configurer(eModeSaisie.V8_1, p_CodeCalendrier, p_dateVisualisation)
        End If

        l_FormEditUnCalendrier.ShowDialog(Me)

        If l_FormEditUnCalendrier.Actualise_Planning Then
            ' Vider l'historique 
            _oPlanning.Historique.Effacer_Tout()
            ' mettre à jour le planning par rfresh, sans actualiser les echelles et la grille
            MDI_Raffraichir_Affichage(True)
            ' The Gantt's current time-scale number is re-applied so the scale is rebuilt with the
            ' changed calendar. This line assumes _frmGantt is set.
            Action_Changer_EchelleTemps(_frmGantt.FormStatus.Num_Echelle_Temps)

            Try
                ' This path passes VerifVerrouillees.Oui, whereas the calendar list dialogs pass
                ' Non.
                _oPlanning.IndusTache_AutomatePlanification(Nothing, _
                                                            Nothing, _
                                                            ClaAppPlanning.ePlanif_MajAlertes.SansCasCompletion, _
                                                            ClaAppPlanning.ePlanif_Historisation.Non, _
                                                            ClaAppPlanning.ePlanif_ActivationManuelle.SansAvance_SansArret, _
                                                            ClaAppPlanning.ePlanif_VerifVerrouillees.Oui)
            Catch ex As claException
                'MAJ alertes
                MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()

            End Try

            ' mettre à jour le planning .........
            MDI_Mettre_A_Jour_Taches_Modifiees()

        End If
        ' V8.1 multiple calendar

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        l_FormEditUnCalendrier.Dispose()
        l_FormEditUnCalendrier = Nothing
    End Sub


    ''' <summary>
    ''' Action - Paramétrage des épurations
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Afficher_Epuration()

        ' The purge dialog reports changes through Actualiser_Planning, not Actualise_Planning as
        ' in the calendar dialogs.
        Dim l_FormEditEpuration As New frmEpurerPlanning(_oBag, _oPlanning)

        l_FormEditEpuration.Formulaire_Configurer()

        'Afficher le formulaire d'épuration
        l_FormEditEpuration.ShowDialog(Me)

        If l_FormEditEpuration.Actualiser_Planning Then

            ' Vider l'historique 
            _oPlanning.Historique.Effacer_Tout()
            ' After a purge, the history and the pending task copy are both discarded and Paste is
            ' disabled, so no copy taken before the purge can be pasted afterwards.
            _oPlanning.ClearCopie()
            Me.rbtEdition_Coller.Enabled = False
            Configuration_Menu_Rapide()

            ' mettre à jour le planning .........
            _frmGantt.Action_SelectionnerTout(False)
            MDI_Raffraichir_Affichage(True)
            ' After the refresh, the ribbon is set from the number of nodes still selected: 0
            ' disables single-task and browse menus, 1 enables single-task menus, more than 1
            ' enables multi-task menus.
            Dim l_SelectionCollection As VcNodeCollection = _frmGantt.Gantt.NodeCollection
            l_SelectionCollection.SelectNodes(VcSelectionType.Selected)

            If l_SelectionCollection.Count = 0 Then
                Menu_Ruban_Selection_Tache_Unique(False)
                Configuration_Menu_Parcourir(False)
            ElseIf l_SelectionCollection.Count = 1 Then
                Menu_Ruban_Selection_Tache_Unique(True)
            Else
                Menu_Ruban_Selection_Tache_Unique(False)
                Menu_Ruban_Selection_Tache_Multiple(True)
            End If

        End If

        ' The quick and file menus are rebuilt even when the purge was cancelled.
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()

        l_FormEditEpuration.Dispose()
        l_FormEditEpuration = Nothing
    End Sub

#End Region

#Region "                        ACTION - Outils"
    ''' <summary>
    ''' Action - Afficher l'histogramme des charges
    ''' </summary>
    Public Sub Action_Afficher_Histogramme(Optional ByVal p_ePortee As ePorteeRessource = 0,
                                           Optional ByVal p_strCode As String = "")
        ' The freeze covers only reading the visible dates and configuring the histogram, and it
        ' is lifted before the modal dialog is shown.
        Dim l_FormGelee As Boolean = False

        'Geler le formulaire
        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            l_FormGelee = True
        End If

        ' Both dates stay at the default Date value when the active MDI child is not a Gantt; the
        ' histogram then receives those defaults.
        Dim dtDateDébut As Date, dtDateFin As Date
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(ActiveMdiChild, frmGantt).GetDatesVisibles(dtDateDébut, dtDateFin)
        End If

        Dim l_FormHisto As New frmHistogrammeCharge(_oBag, _oPlanning)
        ' p_ePortee defaults to 0 and p_strCode to an empty string; both are passed to the
        ' histogram unchanged.
        l_FormHisto.Formulaire_Configurer(dtDateDébut, dtDateFin, p_ePortee, p_strCode)

        If l_FormGelee Then
            Me.Formulaire_Geler_Application(False)
        End If

        l_FormHisto.ShowDialog(Me)


        l_FormHisto.Dispose()
        l_FormHisto = Nothing

    End Sub

    ''' <summary>
    ''' Action : Afficher les semaines-types
    '''             Titre    : _#0118-Semaines-types
    ''' </summary>
    Private Sub Action_Afficher_Semaines_Type()
        ' The standard-week list opens with Mode_Selection False and is initialised before its
        ' mode is configured.
        Dim l_FormSemaineTypeEdit As New frmListeSemainesType(_oBag, _oPlanning)

        l_FormSemaineTypeEdit.Mode_Selection = False
        l_FormSemaineTypeEdit.Formulaire_Initialiser()


        ' V8.1
        Dim l_ModeConsult As Boolean = (Planning_Consultation Or Planning_Restreint)

        ' V8.1 BEGIN
        If Not l_ModeConsult And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Moyen) OrElse
             _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Calendriers)) Then
            l_FormSemaineTypeEdit.Formulaire_Configurer(eModeSaisie.V8_1)
        Else
            l_FormSemaineTypeEdit.Formulaire_Configurer(eModeSaisie.InitialAvantMatu)
        End If
        ' V8.1 END

        'Afficher la forme neuve
        l_FormSemaineTypeEdit.ShowDialog(Me)


        ' Ajouter ici le code de rafraichissement ....
        If l_FormSemaineTypeEdit.Actualise_Planning Then

            ' Vider l'historique 
            _oPlanning.Historique.Effacer_Tout()
            ' mettre à jour le planning .........
            MDI_Raffraichir_Affichage(True)

            Try
                ' After a change to standard weeks, the history is cleared, the display refreshed
                ' and automatic planning rerun with VerifVerrouillees.Oui; a claException turns
                ' off planning aid and calage.
                _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, ClaAppPlanning.ePlanif_MajAlertes.SansCasCompletion, _
                                                               ClaAppPlanning.ePlanif_Historisation.Non, _
                                                               ClaAppPlanning.ePlanif_ActivationManuelle.SansAvance_SansArret, ClaAppPlanning.ePlanif_VerifVerrouillees.Oui)
            Catch ex As claException
                'MAJ alertes
                MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()

            End Try

            MDI_Mettre_A_Jour_Taches_Modifiees()
        End If
        ' Menus and quick criteria are reloaded on every exit from the dialog, changed or not.
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        l_FormSemaineTypeEdit.Dispose()
        l_FormSemaineTypeEdit = Nothing

    End Sub


#End Region


End Class
