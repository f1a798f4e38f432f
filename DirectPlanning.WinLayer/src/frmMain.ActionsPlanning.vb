' Closes, saves and refreshes the open planning from the main ribbon window, and keeps the MDI
' Gantt child and the task search and list windows in step with it. Planning_Fermer asks whether
' to save or report changes, then tears down menu handlers, the processing object, the Gantt child
' and the planning; Planning_Enregistrer and Planning_EnregistrerSous are the save paths it calls.
' Several routines freeze the application or start the progress display only when nothing else
' has, and undo only what they started. MDI_Raffraichir_Affichage captures the view state,
' reapplies the active display and restores that state. MDI_Mettre_A_Jour_Taches_Modifiees pushes
' pending task and link changes to the open windows and then clears the planning's change
' collections.
Imports System.Windows.Forms.RibbonItem
Imports System.Runtime.InteropServices
Imports System.IO
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer
Imports DirectPlanning.Tools
Imports CalreVo.Kernel
Imports CalreVo.Kernel.claVersionLibrairies

Partial Public Class frmMain
    Inherits RibbonForm

#Region "Actions sur le planning"
#Region "Fermer"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Fermer le planning en cours.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function Planning_Fermer(Optional ByVal p_Forcer As Boolean = False, Optional p_Cancel_Possible As Boolean = True) As Boolean

        ' True means closing may go ahead, or there was nothing to close. False means the user
        ' cancelled or a save failed.
        Dim blnRetour As Boolean = False
        Dim datDebutAffichage As DateTime
        Dim datFinAffichage As DateTime

        ' The search and task list windows are closed first, even when no planning is open.
        f_Recherche_Tache_Fermer()
        f_Liste_Tache_Fermer()

        ' With no planning loaded there is nothing to save, so closing counts as done.
        If _oPlanning Is Nothing Then
            Return True
        End If

        ' The status is set before the re-entrancy guard, so a nested call also marks the planning
        ' as ending.
        _oPlanning.Statut = eStatutPlanning.Fin

        ' This is the re-entrancy guard. Planning_EnregistrerSous calls Planning_Fermer when the
        ' licence check fails, and while an outer close is running that nested call returns True
        ' at once without tearing anything down.
        If _Planning_En_Cours_Fermeture = True Then
            Return True
        End If

        ' A frozen application refuses to close. This return comes before the wait cursor and the
        ' closing flag are set, so neither is left behind.
        If _Application_Gelee Then
            Return False
        End If

        Me.Cursor = Cursors.WaitCursor

        ' This flag is cleared near the end. No return sits between here and there, so it cannot
        ' stay set.
        _Planning_En_Cours_Fermeture = True

        ' On a normal close, only the start of the Gantt's visible range is saved as the user's
        ' display date for the next opening.
        If Not p_Forcer Then
            _frmGantt.obj_gantt.GetCurrentViewDates(datDebutAffichage, datFinAffichage)
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.Consultation, eSousChapitreSysRegistreUtilisateur.Aucun, eCleSysRegistreUtilisateur_Preferences.Dates_D_Affichage, datDebutAffichage)
        End If

        'Cas où l'utilisateur doit enregistrer avant de fermer
        If (Not p_Forcer) And (Not Me.Planning_Consultation) And (Not Me.Planning_Restreint) Then
            ' A demo planning or a converted file always gets the prompt, because it can only be
            ' saved through Save As. Any other planning with no pending changes skips the prompt
            ' and is closed with True.
            If (_oPlanning.ModeSaisie = eModeSaisie.Demonstration OrElse _oPlanning.FileInfo.IsConverted()) Then
                'Rien à faire
            ElseIf Not _oPlanning.HasChanges Then
                blnRetour = True
                GoTo FermerPlanning_Suite
            End If

            _frmGantt.FormBorderStyle = FormBorderStyle.None

            Dim strMsg As String
            strMsg = _oLocal.GetText(My.Resources.ID_RES, "_#0572", "Voulez-vous enregistrer les modifications apportées au planning courant ?")
            Dim mBoxResult As Microsoft.VisualBasic.MsgBoxResult
            ' Without p_Cancel_Possible only Yes and No are offered, so the user cannot stop the
            ' close. The DialogResult is cast to MsgBoxResult; Yes, No and Cancel have the same
            ' numeric values in both enums.
            If p_Cancel_Possible Then
                mBoxResult = CType(MessageBox.Show(_frmGantt, strMsg, "DirectPlanning 2", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question), Microsoft.VisualBasic.MsgBoxResult)
            Else
                mBoxResult = CType(MessageBox.Show(_frmGantt, strMsg, "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Question), Microsoft.VisualBasic.MsgBoxResult)
            End If

            If mBoxResult = MsgBoxResult.Yes Then
                ' This repeats the demo or converted test. Such plannings go to the Save As
                ' dialog, and the others get a normal save with the closing flag set.
                If (_oPlanning.ModeSaisie = eModeSaisie.Demonstration OrElse _oPlanning.FileInfo.IsConverted()) Then
                    ' Planning_EnregistrerSous returns an untyped value, so CBool turns its boxed
                    ' Boolean back into the result.
                    blnRetour = CBool(Planning_EnregistrerSous())
                Else
                    blnRetour = Me.Planning_Enregistrer(True)
                End If
            ElseIf mBoxResult = MsgBoxResult.Cancel Then
                blnRetour = False
            Else
                ' No means close without saving.
                blnRetour = True
            End If
FermerPlanning_Suite:
            'Contrôle du mode consultation ou restreint (tout le monde, même l'admin)
        ElseIf Not p_Forcer And Me.Planning_Consultation And Me.Planning_Restreint Then
            ' This branch is reached only when both consultation and restricted modes are set.
            ' Only pending changes in the task or task marker datasets cause a prompt, and Yes
            ' reports the changes instead of saving them.
            If CalreVo.Kernel.DatasetTools.HasChanges(_oPlanning.dsTache) OrElse CalreVo.Kernel.DatasetTools.HasChanges(_oPlanning.dsTacheMarqueur) Then
                Dim strMsg As String
                strMsg = _oLocal.GetText(My.Resources.ID_RES, "_#1116", "Voulez-vous signaler les modifications apportées au planning courant ?")
                Dim mBoxResult As Microsoft.VisualBasic.MsgBoxResult
                If p_Cancel_Possible Then
                    mBoxResult = CType(MessageBox.Show(_frmGantt, strMsg, "DirectPlanning 2", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question), Microsoft.VisualBasic.MsgBoxResult)
                Else
                    mBoxResult = CType(MessageBox.Show(_frmGantt, strMsg, "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Question), Microsoft.VisualBasic.MsgBoxResult)
                End If

                If mBoxResult = MsgBoxResult.Yes Then
                    blnRetour = _oPlanning.Signaler_Modifications()
                ElseIf mBoxResult = MsgBoxResult.Cancel Then
                    blnRetour = False
                Else
                    blnRetour = True
                End If
            Else
                blnRetour = True
            End If
        Else
            ' Reached on a forced close, or when only one of consultation and restricted is set.
            ' The planning closes without any prompt.
            blnRetour = True
        End If

        ' Everything from here down to the teardown block runs even when the user cancelled. That
        ' covers ending the save, stopping processing, unloading the scheduling window, clearing
        ' the task lists and saving preferences.
        _oPlanning.FinSauvegarde()

        f_StopProcessusTraitement()

        If frmOrdonnancementV3.DefInstance IsNot Nothing Then
            frmOrdonnancementV3.UnloadDefInstance()
        End If

        _oclaEvidence = Nothing
        _ListeTaches_DernierImport.Clear()
        _ListeTaches_RechercheCourante.Clear()

        ' Window placement and user preferences are written only when a current user exists.
        If _oPlanning.Utilisateur_Courant IsNot Nothing Then
            _oPlanning.Utilisateur_Courant.SetPreferenceFenetrePrincipale(Me)

            _oPlanning.EnregistrerPreferencesUtilisateur()
        End If

        ' The teardown runs when closing was accepted. It also runs when the planning demands a
        ' forced close, even if the user chose Cancel.
        If blnRetour OrElse (_oPlanning.ForcerFermeture) Then

            If _frmGantt IsNot Nothing Then
                ' Click handlers are detached from the dynamically filled popup and ribbon menus
                ' before they are emptied, and the ribbon buttons are disposed. The next planning
                ' then starts with empty menus.
                For Each tsmi As ToolStripMenuItem In _frmGantt.pop_Tache_Etendre_Selection.DropDownItems
                    If TypeOf tsmi Is ToolStripMenuItem Then
                        RemoveHandler tsmi.Click, AddressOf rbtSelection_Click
                    End If
                Next
                _frmGantt.pop_Tache_Etendre_Selection.DropDownItems.Clear()

                For Each rbtItem As RibbonItem In rbtEdition_Etendre_selection.DropDownItems
                    If TypeOf rbtItem Is RibbonButton Then
                        RemoveHandler rbtItem.Click, AddressOf rbtSelection_Click
                        rbtItem.Dispose()
                    End If
                Next
                rbtEdition_Etendre_selection.DropDownItems.Clear()

                For Each rbtItem As RibbonItem In rbcAccueil_Contexte.DropDownItems
                    If TypeOf rbtItem Is RibbonButton Then
                        RemoveHandler rbtItem.Click, AddressOf rbtContexte_Click
                        rbtItem.Dispose()
                    End If
                Next
                rbcAccueil_Contexte.DropDownItems.Clear()

            End If

            _tab_cbo_Xgantt_Coloriser.Clear()

            ' MDI_Fermer disposes the Gantt child. It must come after the menu cleanup above,
            ' which still reads _frmGantt.
            Me.MDI_Fermer()

            If _claTraitement IsNot Nothing Then
                ' RemoveHandler with a new delegate works because delegates compare equal when
                ' their target and method match.
                RemoveHandler _claTraitement.AfficheFormulaire, New claTraitement.AfficheFormulaireEventHandler(AddressOf _claTraitement_AfficheFormulaire)
                RemoveHandler _claTraitement.AfficheMessage, New claTraitement.AfficheMessageEventHandler(AddressOf _claTraitement_AfficheMessage)
                RemoveHandler _claTraitement.AfficheMessageErreur, New claTraitement.AfficheMessageErreurEventHandler(AddressOf _claTraitement_AfficheMessageErreur)
                RemoveHandler _claTraitement.AfficheToolTip, New claTraitement.AfficheToolTipEventHandler(AddressOf _claTraitement_AfficheToolTip)
                RemoveHandler _claTraitement.MiseEnEvidence, New claTraitement.MiseEnEvidenceEventHandler(AddressOf _claTraitement_MiseEnEvidence)
                RemoveHandler _claTraitement.Notification, New claTraitement.NotificationEventHandler(AddressOf _claTraitement_Notification)
                RemoveHandler _claTraitement.StatutPlanning, New claTraitement.StatutPlanningEventHandler(AddressOf _claTraitement_StatutPlanning)
                RemoveHandler _claTraitement.ActualiserPlanning, New claTraitement.ActualiserPlanningEventHandler(AddressOf _claTraitement_ActualiserPlanning)
                _claTraitement.Dispose()
                _claTraitement = Nothing
            End If

            ' The planning is closed with its force flag, then disposed and cleared. A later call
            ' therefore takes the early return at the top of this method.
            _oPlanning.Fermer(_oPlanning.ForcerFermeture)
            _oPlanning.Dispose()
            _oPlanning = Nothing

            ' The active MDI type is reset so no stale type survives a forced close.
            _MDIType_Actif = "" 'dans le cas ou on force la fermeture.

            If Not IsNothing(_oclaEvidence) Then
                _oclaEvidence.Actif = False
            End If

            Formulaire_Agencer()
        End If

        ' Global settings are saved and the menus reconfigured whether or not the planning was
        ' actually closed.
        _oBag.UserGlobalSettings.Save()

        Me.Cursor = Cursors.Default

        ApplicationIdle1.Stop()
        Configuration_Menu_Initialiser()

        ' The guard is released so later closing requests are handled again.
        _Planning_En_Cours_Fermeture = False

        GC.Collect()

        Return blnRetour

    End Function
#End Region

#Region "Enregistrer Sous"

    ''' <summary>
    ''' Handles the Save As dialog's Actualise_Affichage event. When the planning is not a plain
    ''' file, it places a server lock, opens a modification session if the lock succeeds, and starts
    ''' processing. In every case it refreshes the menus, the title and the status bar.
    ''' </summary>
    Private Sub f_Actualise_Enregistrer_Sous()
        If Not _oPlanning.FileInfo.Est_Fichier Then
            If _oPlanning.Lock.Pose_Lock(eTypeLock.Serveur) Then
                If Not _oPlanning.Lock.Demarrage_Session(eTypeSession.Modification) Then

                End If
            End If
            f_StartProcessusTraitement()
        End If
        Configuration_Menu_Rapide()
        Configuration_Menu_Planification()

        Me.MDI_Mettre_A_Jour_Titre()
        Formulaire_Mettre_A_Jour_Infos_Barre_Status()
    End Sub

    ''' <summary>
    ''' Has no declared return type, so its Boolean is returned boxed. Three checks run in order
    ''' before the dialog: the licence control, the licence access mode, and whether the planning
    ''' type is allowed with transition times.
    ''' </summary>
    Private Function Planning_EnregistrerSous()

        If Not _oPlanning.Controler_Licence_EnregistrerSous() Then
            ' A failed licence control closes the planning. When called from Planning_Fermer, the
            ' closing guard makes this call return True at once. This method then returns False,
            ' so the outer close skips teardown unless a forced close is set.
            Planning_Fermer(False, True)
            Return False
        End If

        Dim strMsg As String
        ' Only the import-and-save-as access mode may save here; any other mode is refused with a
        ' stop message.
        If _oBag.Licence.Local.ModeAcces <> eModeAccesLicence.ModeImportEnregistrerSous Then
            strMsg = _oBag.Local.GetText(My.Resources.ID_RES, "_#2131", "Votre licence ne permet pas d'enregistrer ce planning.")
            MessageBox.Show(Me, strMsg, "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        If Not _oBag.Licence.Autoriser_TypePlanning(_oPlanning.Type_Planning, _oPlanning.SysRegistre.Mode_Temps_Transition) Then
            strMsg = _oBag.Local.GetText(My.Resources.ID_RES, "_#2132", "Ce planning met en œuvre les temps de transition. Pour pouvoir l'enregistrer, vous devez disposer d'une licence 'intégrale'.")
            strMsg &= Environment.NewLine & _oBag.Local.GetText(My.Resources.ID_RES, "_#2133", "Merci de contacter votre administrateur.")
            MessageBox.Show(Me, strMsg, "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        Dim dlgEnregistrerSous As frmDialogAssistantEnregistrer = New frmDialogAssistantEnregistrer(_oBag, _oPlanning)

        dlgEnregistrerSous.Fomulaire_Configurer()
        ' The handler lets the dialog refresh the main window during the save. It is not removed
        ' because the dialog is disposed right after it closes.
        AddHandler dlgEnregistrerSous.Actualise_Affichage, AddressOf f_Actualise_Enregistrer_Sous

        Dim blnRetour As Boolean

        ' Only an OK result counts as saved; any other dialog result returns False.
        If dlgEnregistrerSous.ShowDialog() = Windows.Forms.DialogResult.OK Then
            blnRetour = True
        Else
            blnRetour = False
        End If

        dlgEnregistrerSous.Close()
        dlgEnregistrerSous.Dispose()
        dlgEnregistrerSous = Nothing

        Return blnRetour

    End Function

#End Region

#Region "Enregistrer"

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Enregistrement du planning
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function Planning_Enregistrer(Optional ByVal p_blnFermeture As Boolean = False) As Boolean

        ' blnGele records whether this call froze the application, so that only this call
        ' unfreezes it. A caller that was already frozen stays frozen.
        Dim blnRetour As Boolean = False
        Dim blnGele As Boolean = False

        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            blnGele = True
        End If

        ' Timing entries go to the journal only in trace mode, and the chrono is reset at the
        ' start of each save.
        If claGlobalInfo.ModeTrace Then
            _oBag.Journal.ResetChrono()
            _oBag.Journal.StartChrono("frmMain  : Début Planning_Enregistrer")
        End If

        _oBag.Progression.Titre = _oLocal.GetText(My.Resources.ID_RES, "_#2134", "Enregistrement du planning")
        _oBag.Progression.EtatText = _oLocal.GetText(My.Resources.ID_RES, "_#0914", "Etat")
        ' The progress window has no cancel button, because the save cannot be interrupted.
        _oBag.Progression.AfficherBoutonAnnuler = False
        _oBag.Progression.Start()
        _oBag.Progression.ModifierProgression1(0, _oLocal.GetText(My.Resources.ID_RES, "_#2135", "Modification du fichier"))

        If claGlobalInfo.ModeTrace Then
            _oBag.Journal.StopChrono("frmMain  : Appel Enregistrement")
        End If

        ' p_blnFermeture is passed on unchanged; Planning_Fermer calls with True. The menus are
        ' reconfigured only after a successful save.
        If (_oPlanning.Enregistrer(p_blnFermeture)) Then

            If claGlobalInfo.ModeTrace Then
                _oBag.Journal.StopChrono("frmMain  : Mise à jour Menu")
            End If
            Me.Configuration_Menu_Rapide()
            Me.Configuration_Menu_Planification()
            blnRetour = True
        End If

        _oBag.Progression.Stop()

        If claGlobalInfo.ModeTrace Then
            _oBag.Journal.StopChrono("frmMain  : Fin Planning_Enregistrer")
        End If

        If blnGele Then
            Me.Formulaire_Geler_Application(False)
        End If

        Return blnRetour

    End Function

#End Region

#End Region

    ''' <summary>
    ''' Marks the open scheduling window as invalid, and does nothing when that window is not
    ''' loaded.
    ''' </summary>
    Public Sub Planning_rendreInvalideOrdonnancement()
        If frmOrdonnancementV3.DefInstance IsNot Nothing Then
            frmOrdonnancementV3.DefInstance.setInvalide()
        End If

    End Sub

    Public Sub Reporter_Taches(p_TypeReport As eTypeReport, Optional p_intValeurReport As Int32 = 0)

        ' Delegates to Action_DupliquerReporter_Taches with False as its second argument. The
        ' offset defaults to 0 when the caller omits it.
        Me.Action_DupliquerReporter_Taches(p_TypeReport, False, p_intValeurReport)

    End Sub

#Region "MDI"

#Region "Gantt"

#Region "Ouvrir"
    ''' <summary>
    ''' Creates the Gantt child hidden; MDI_Gantt_Actualiser shows it later. The start display comes
    ''' from the current user's default display mode, or 1 when there is no user.
    ''' </summary>
    Private Sub MDI_Gantt_Ouvrir()
        _frmGantt = New frmGanttIndus(_oBag, _oPlanning)
        _frmGantt.MdiParent = Me
        _frmGantt.Hide()

        If _oPlanning.Utilisateur_Courant IsNot Nothing Then
            _frmGantt.FormStatus.Changer_Affichage(_oPlanning.Utilisateur_Courant.ClasseGestion.Enregistrement.ID_MODE_AFFICHAGE_DEFAUT)
        Else
            _frmGantt.FormStatus.Changer_Affichage(1)
        End If


    End Sub
#End Region

    Public Sub MDI_Gantt_Aide_Planification()

        Dim blnGelePossible As Boolean

        ' The freeze and the progress start happen only when the application was not already
        ' frozen, so a frozen caller keeps control of both.
        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            blnGelePossible = True
        End If

        _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2137", "Application des modifications")

        If blnGelePossible Then
            _oBag.Progression.Start()
        End If

        _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2138", "Modification des tâches."))

        Try
            ' Runs the planning automaton with alerts updated and history recorded. If it raises
            ' claException, the message is shown, planning aid and calage are switched off, and
            ' the planning menus are rebuilt.
            _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, ClaAppPlanning.ePlanif_MajAlertes.Oui, ClaAppPlanning.ePlanif_Historisation.Oui, ClaAppPlanning.ePlanif_ActivationManuelle.Non, ClaAppPlanning.ePlanif_VerifVerrouillees.Non)
        Catch ex As claException
            MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            Me.Configuration_Menu_Planification()
        End Try

        ' The refresh runs whether or not the automaton failed, so tasks it already changed are
        ' still redrawn.
        _oBag.Progression.ModifierProgression1(50, _oBag.Local.GetText(My.Resources.ID_RES, "_#2139", "Actualisation des tâches."))

        Me.MDI_Mettre_A_Jour_Taches_Modifiees()

        If blnGelePossible Then
            _oBag.Progression.Stop()
            Me.Formulaire_Geler_Application(False)
        End If
    End Sub

    Private Sub MDI_Gantt_Actualiser()

        ' The order matters: configure, check tasks for overlaps with locked tasks verified, then
        ' show the form. Only after that are the changes pushed, the windows arranged and the
        ' ribbon activated for the Gantt.
        If _frmGantt IsNot Nothing Then
            _frmGantt.Formulaire_Configurer()

            If _oBag.Progression IsNot Nothing Then
                _oBag.Progression.ModifierProgression1(_oBag.Progression.Valeur_Courante1, _oBag.Local.GetText(My.Resources.ID_RES, "_#2140", "Contrôle de la cohérence des tâches."))
            End If
            _oPlanning.IndusTache_NonChevauchementDesTaches(ClaAppPlanning.ePlanif_MajAlertes.Oui, ClaAppPlanning.ePlanif_Historisation.Non, ClaAppPlanning.ePlanif_ActivationManuelle.Non, ClaAppPlanning.ePlanif_VerifVerrouillees.Oui)

            _frmGantt.Show()

            Me.MDI_Mettre_A_Jour_Taches_Modifiees()
            Me.Formulaire_Agencer()
            Me.MDI_Gantt_Activer()

        End If

    End Sub

    Public Sub MDI_Gantt_Activer()

        ' Returns without change when no MDI child is active. Otherwise it reloads the display,
        ' colour, browse, scale and pointer-mode menus from the active Gantt's status.
        Dim frmg As frmGantt = CType(Me.ActiveMdiChild, frmGantt)
        If frmg Is Nothing Then Exit Sub

        Me.Configuration_Menu_Charger_Affichages()
        Me.Configuration_Menu_Charger_Couleurs()
        Me.Configuration_Menu_Parcourir(False)
        Me.Configuration_Menu_Echelle(frmg.FormStatus)
        Me.Configuration_Menu_ModePointeur(frmg.FormStatus.Mode_Interaction)

    End Sub

#End Region

#Region "Fermer"
    Private Sub MDI_Fermer()

        If _frmGantt IsNot Nothing Then
            ' The Gantt form receives the move-to-machine ribbon button when it closes. It is then
            ' disposed and the field cleared.
            _frmGantt.Formulaire_Fermer(rbtEdition_Deplacer_Vers_Machine)

            _frmGantt.Dispose()
            _frmGantt = Nothing
        End If
    End Sub
#End Region

#Region "Actualiser"
    ''' <summary>
    ''' Saves the view state before reapplying the active display, then restores it afterwards. The
    ''' saved state covers zoom, visible dates, highlighting, sub-diagram filter, time scale and
    ''' direct links. The Gantt stays in normal window state during the work and is maximised at the
    ''' end.
    ''' </summary>
    Private Sub MDI_Raffraichir_Affichage(Optional ByVal p_blnReload As Boolean = True)

        Dim blnAffichageLiensDirect As Boolean

        Dim blnEvidenceActif As Boolean = False
        Dim blnSousDiagrammeActif As Boolean = False
        Dim blnGeleMaitre As Boolean
        Dim blnGeleLocal As Boolean

        Dim datDebut As DateTime
        Dim datFin As DateTime
        Dim strCleCouleur As claStrDonnee
        ' -1 means no FormStatus was found. In that case the time scale is not reapplied and the
        ' view is not moved back to the saved date.
        Dim num_EchelleTps As Integer = (-1)

        blnGeleMaitre = False
        blnGeleLocal = False

        Dim intFacteurZoom As Int16 = 0

        If _frmGantt IsNot Nothing Then

            'On se remet en normal avant de rafraichir l'affichage
            _frmGantt.WindowState = FormWindowState.Normal

            ' The zoom is read before the display change and applied again near the end, because
            ' reloading the display can alter it.
            intFacteurZoom = _frmGantt.obj_gantt.ZoomFactor

            If Not _Application_Gelee Then
                Me.Formulaire_Geler_Application(True)
                blnGeleMaitre = True
            End If

            ' blnGeleLocal records that this call started the progress window, so only this call
            ' stops it. A progress window that was already visible belongs to the caller.
            If Not _oBag.Progression.Visible Then
                _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2141", "Actualisation de l'affichage")
                _oBag.Progression.Start()
                blnGeleLocal = True
            End If

            _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2142", "Enregistrement de l'environnement"))

            ' Highlighting is turned off while the display reloads when no task is selected; its
            ' earlier state is restored afterwards.
            If Evidence IsNot Nothing Then
                blnEvidenceActif = Evidence.Actif()
                If _frmGantt.GetListeTacheSelectionnee.Count = 0 Then
                    Evidence.Actif = False
                End If
                blnSousDiagrammeActif = Evidence.Filter
            End If

            _frmGantt.GetDatesVisibles(datDebut, datFin)

            ' The visible start date is saved as the user's display date, as on closing, and is
            ' also used to scroll back below.
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.Consultation, eSousChapitreSysRegistreUtilisateur.Aucun, eCleSysRegistreUtilisateur_Preferences.Dates_D_Affichage, datDebut)

            If _frmGantt.FormStatus IsNot Nothing Then
                num_EchelleTps = _frmGantt.FormStatus.Num_Echelle_Temps
                blnAffichageLiensDirect = _frmGantt.FormStatus.AffichageLiensDirects
            End If

            ' The active display is reapplied by its key, and p_blnReload is passed through.
            _frmGantt.Action_Changer_Affichage(_frmGantt.FormStatus.AffichageActif.Cle, False, True, p_blnReload)

            ' The ribbon colour combo holds the value without the "COD_" prefix that the display's
            ' colour field uses. A combo value of X matches a field of COD_X, and any mismatch
            ' reapplies the combo colour as a temporary colouring.
            If _frmGantt.FormStatus.AffichageActif.Enregistrement.ZONE_COULEUR_TACHE <> ("COD_" & rcbAffichage_Couleur.Selected_Value) Then
                _oBag.Progression.ModifierProgression1(100, _oBag.Local.GetText(My.Resources.ID_RES, "_#2143", "Actualisation des couleurs temporaires"))
                strCleCouleur = New claStrDonnee(rcbAffichage_Couleur.Selected_Value)
                CType(Me.ActiveMdiChild, frmGantt).fa_gantt_Coloriser(strCleCouleur, True, True)
            End If

            If num_EchelleTps <> (-1) Then
                _oBag.Progression.ModifierProgression1(100, _oBag.Local.GetText(My.Resources.ID_RES, "_#2144", "Affectation de l'échelle de temps temporaire"))
                Me.Action_Changer_EchelleTemps(num_EchelleTps)
                _frmGantt.Action_Aller_UneDate(datDebut, 0)
            End If

            If Not Evidence Is Nothing Then
                _oBag.Progression.ModifierProgression1(100, _oBag.Local.GetText(My.Resources.ID_RES, "_#2145", "Actualisation de la mise en évidence"))
                ' With no selection, a diagram-type key restores the sub-diagram filter and reruns
                ' the highlighting. Any other key type turns the filter off, and the highlight
                ' toggle is restored in both cases. With a selection, only the filter is restored.
                If _frmGantt.GetListeTacheSelectionnee.Count = 0 Then
                    If Evidence.TypeCleCourante = eTypesCriteresRapides.Diagramme Then
                        Evidence.Filter = blnSousDiagrammeActif
                        Me.rbtAccueil_Sous_Diagramme.Checked = blnSousDiagrammeActif
                        Me.rbtAccueil_Sous_Diagramme.Enabled = True
                        Me.MDI_Mettre_En_Evidence()
                    Else
                        Evidence.Filter = False
                        Me.rbtAccueil_Sous_Diagramme.Checked = False
                        Me.rbtAccueil_Sous_Diagramme.Enabled = True
                    End If
                    Me.rbtAccueil_Mise_Evidence.Enabled = True
                    Evidence.Actif = blnEvidenceActif
                    Me.rbtAccueil_Mise_Evidence.Checked = blnEvidenceActif
                Else
                    Evidence.Filter = blnSousDiagrammeActif
                    Me.rbtAccueil_Sous_Diagramme.Checked = blnSousDiagrammeActif
                    Me.rbtAccueil_Sous_Diagramme.Enabled = True
                End If
            End If

            If blnGeleLocal Then
                _oBag.Progression.Stop()
            End If

            'Mise à jour du ruban en fonction de la sélection
            If _frmGantt.GetListeTacheSelectionnee.Count > 0 Then
                Me.Menu_Ruban_Selection_Tache_Unique(True)
            Else
                Me.Menu_Ruban_Selection_Tache_Unique(False)
            End If

            If frmListeTaches IsNot Nothing Then
                frmListeTaches.AffichageActif = _frmGantt.FormStatus.AffichageActif
            End If

            If frmRechercherTache IsNot Nothing Then
                frmRechercherTache.AffichageActif = _frmGantt.FormStatus.AffichageActif
            End If

            ' Applies the zoom factor saved before the display was reloaded.
            _frmGantt.obj_gantt.Zoom(intFacteurZoom)

            ' Direct links are restored only if the display reload changed them. They are drawn
            ' again only when a current node exists.
            If _frmGantt.FormStatus.AffichageLiensDirects <> blnAffichageLiensDirect Then
                _frmGantt.FormStatus.AffichageLiensDirects = blnAffichageLiensDirect
                rckAffichage_Liens_Directs.Checked = blnAffichageLiensDirect
                If _frmGantt.getCurrent_Node IsNot Nothing Then
                    Me.Action_Afficher_LiensDirects(blnAffichageLiensDirect)
                End If
            End If

            If blnGeleMaitre Then
                Me.Formulaire_Geler_Application(False)
            End If

            'Remise en plein écran
            _frmGantt.WindowState = FormWindowState.Maximized
        End If

    End Sub

    Public Sub MDI_Mettre_En_Evidence()
        If Evidence IsNot Nothing Then
            Evidence.Actualise_Evidence()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the key of the active display with claStrModeAffichage.BuildKey, and does a full
    ''' refresh only when the list of changed displays contains it.
    ''' </summary>
    Private Sub MDI_Raffraichir_Affichage(ByVal p_ListeAffichagesModifies As List(Of String))

        If _frmGantt Is Nothing Then Exit Sub

        Dim strCle_CurrentAffichage As String
        strCle_CurrentAffichage = claStrModeAffichage.BuildKey(_frmGantt.FormStatus.AffichageActif.Cle)

        If p_ListeAffichagesModifies.Contains(strCle_CurrentAffichage) Then
            MDI_Raffraichir_Affichage(True)
        End If

    End Sub

    Public Overloads Sub MDI_Raffraichir_Donnees(ByVal p_CleDonnee As String)
        ' A change set for task 0 that only flags line modifications; it is used to redraw all
        ' tasks.
        Dim objModifTache As New claModifTache(0)
        objModifTache.ModifLignes = True

        If _frmGantt IsNot Nothing Then

            ' A full display refresh is needed when the changed data drives the grouping or the
            ' projection, or when the combo's colour value starts with the data key.
            If _frmGantt.FormStatus.AffichageActif.ZoneGroupement.CleDonnee = p_CleDonnee OrElse _frmGantt.FormStatus.AffichageActif.ZoneProjection.CleDonnee = p_CleDonnee OrElse rcbAffichage_Couleur.Selected_Value.ToString.StartsWith(p_CleDonnee) Then
                MDI_Raffraichir_Affichage(True)
                Exit Sub
            End If

            ' Otherwise the tasks are redrawn only if the display shows this data. The line
            ' modifications flagged in objModifTache are applied to all tasks.
            If _frmGantt.FormStatus.Existe_Donnee_Affichage(p_CleDonnee) Then
                _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2146", "Actualisation des tâches")
                _oBag.Progression.Start()

                _frmGantt.Formulaire_Mettre_A_jour_Ensemble_Taches(objModifTache)

                _oBag.Progression.Stop()
            End If
        End If

    End Sub

#End Region

    Public Sub MDI_Mettre_A_Jour_Taches_Modifiees()

        ' _blnTraitementEnCours blocks re-entry while changes are being pushed. A nested call
        ' returns at once and leaves the pending changes in place.
        If _blnTraitementEnCours Then Exit Sub

        _blnTraitementEnCours = True

        If _frmGantt IsNot Nothing Then
            _frmGantt.Formulaire_Mettre_A_Jour_Taches_Modifiees()
            _frmGantt.Formulaire_Mettre_A_Jour_Liens_Modifiees()
        End If

        ' Errors in the search and list windows are swallowed. This lets the planning's change
        ' collections still be cleared below.
        If _frmRechercheTaches IsNot Nothing Then
            Try
                _frmRechercheTaches.Formulaire_Mettre_A_Jour_Taches_Modifiees()
            Catch
            End Try

        End If

        If _frmListeTaches IsNot Nothing Then
            Try
                _frmListeTaches.Formulaire_Mettre_A_Jour_Taches_Modifiees()
            Catch
            End Try
        End If

        ' The change collections are cleared only after every open window has received them, and
        ' the guard is released before the menus are refreshed.
        _oPlanning.ClearColModifTache()
        _oPlanning.ColModifLiens.Clear()
        _blnTraitementEnCours = False

        Me.Configuration_Menu_Checker_Marqueurs()

        ' The marker and move-to-machine menus are reconfigured from the new state, and focus
        ' returns to the Gantt chart.
        _frmGantt.MenusRibbonsDeplacerVers_Configurer(rbtEdition_Deplacer_Vers_Machine, True, 0)

        _frmGantt.Gantt.Focus()

    End Sub

    ''' <summary>
    ''' Refreshes the grids of the search and task list windows while keeping their visibility,
    ''' z-order and window state. The list window decides z-order from TopLevel, while the search
    ''' window uses Focused. Any error during a refresh is swallowed.
    ''' </summary>
    Public Sub MDI_Actualise_Recherche()
        Dim bln_Visible As Boolean
        Dim bln_Focus As Boolean
        Dim ws As FormWindowState

        If Not IsNothing(_frmRechercheTaches) Then
            Try
                bln_Visible = _frmRechercheTaches.Visible
                bln_Focus = _frmRechercheTaches.Focused
                ws = _frmRechercheTaches.WindowState

                _frmRechercheTaches.Formulaire_Grille_Actualiser()
                _frmRechercheTaches.Visible = bln_Visible
                If bln_Focus Then
                    _frmRechercheTaches.BringToFront()
                Else
                    _frmRechercheTaches.SendToBack()
                End If

                _frmRechercheTaches.WindowState = ws
            Catch

            End Try
        End If

        If Not IsNothing(_frmListeTaches) Then
            Try
                bln_Visible = _frmListeTaches.Visible
                bln_Focus = _frmListeTaches.TopLevel
                ws = _frmListeTaches.WindowState

                _frmListeTaches.Formulaire_Grille_Actualiser()
                _frmListeTaches.Visible = bln_Visible
                If bln_Focus Then
                    _frmListeTaches.BringToFront()
                Else
                    _frmListeTaches.SendToBack()
                End If

                _frmListeTaches.WindowState = ws
            Catch

            End Try
        End If

    End Sub

#End Region

End Class
