' Menu handlers of the main ribbon form for the Tools menu (day types, resource calendars, scale
' calendar, calendar list, batch calendars, public holidays) and the Calage menu (planning aid, no
' alignment, left alignment). Each Tools handler opens a modal dialog, usually in Modification or
' Consultation mode depending on the planning state and the user's rights. If the dialog reports
' Actualise_Planning, the handler clears the history, refreshes the display, reruns automatic
' planning and updates modified tasks. The Calage handlers freeze the application, open a history
' group, switch the mode flags in SysRegistre, replan, then validate the group against the Gantt's
' left date and task selection.
Imports CalreVo.Kernel
Imports System.Drawing.Printing
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppLayer.ClaAppPlanning

Partial Public Class frmMain
    Inherits RibbonForm

#Region " Procedures liees a une action toolbar/menu "

#Region " Menu Outils "

    ''' <summary>
    ''' Opens the day-type list for management rather than picking, then replans if the dialog
    ''' changed anything; menus are reconfigured and the dialog disposed whether or not it did.
    ''' </summary>
    Private Sub Action_Afficher_Jours_Type()

        Dim oFormulaire As frmListeJoursTypeV2
        Dim oException As claException

        ' Affiche le formulaire
        oFormulaire = New frmListeJoursTypeV2(_oBag, _oPlanning)
        ' Set before Formulaire_Initialiser so that initialisation sees the non-selection mode.
        oFormulaire.Mode_Selection = False
        oFormulaire.Formulaire_Initialiser()

        ' Editing is allowed only when the planning is neither in consultation nor restricted, and
        ' the user has Modification access or the Planificateur role; e.g. a restricted planning
        ' opened by a planner still gives Consultation. And/Or here do not short-circuit, so both
        ' rights tests always run.
        If (Not Planning_Consultation And Not Planning_Restreint) _
        And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Modification) _
        Or _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Planificateur)) Then
            oFormulaire.Formulaire_Configurer(eModeSaisie.Modification)
        Else
            oFormulaire.Formulaire_Configurer(eModeSaisie.Consultation)
        End If
        ' ShowDialog blocks until the dialog closes, so Actualise_Planning is read only after the
        ' user is done.
        oFormulaire.ShowDialog(Me)

        ' Refresh the planification
        If oFormulaire.Actualise_Planning Then
            ' The whole undo history is emptied before the display refresh and replanning that
            ' follow.
            _oPlanning.Historique.Effacer_Tout()
            MDI_Raffraichir_Affichage(True)

            Try
                ' Called with no arguments, whereas the calendar handlers below pass their
                ' planning options explicitly.
                _oPlanning.IndusTache_AutomatePlanification()
            Catch oException
                ' On a planning failure the message is shown under the localized "Erreur" title,
                ' planning aid and alignment are switched off, and the planning menu is rebuilt so
                ' its state matches those switched-off modes.
                MessageBox.Show(oException.Message, _
                    _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try

            ' Runs after the Try block, so modified tasks are refreshed even when replanning
            ' failed.
            MDI_Mettre_A_Jour_Taches_Modifiees()
        End If

        ' These menus are rebuilt on every exit path, including when the dialog was closed without
        ' changes.
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        ' Libere les ressources
        oFormulaire.Dispose()
        ' The dialog is disposed before the reference is cleared; it is not reused between calls.
        oFormulaire = Nothing

    End Sub

    ''' <summary>
    ''' Opens the resource calendar editor positioned on the Gantt's current left date and replans
    ''' with explicit options when the editor reports changes.
    ''' </summary>
    Public Sub Action_Affiche_Calendriers_Ressource()

        Dim oFormulaire As frmCalendrierRessouces
        Dim oException As claException

        oFormulaire = New frmCalendrierRessouces(_oBag, _oPlanning)
        ' The wait cursor covers only the configuration of the form, which may load data for the
        ' given date; it is restored before the dialog is shown.
        Me.Cursor = Cursors.WaitCursor

        ' Same rights rule as for day types, but OrElse skips the role test once Modification
        ' access is confirmed.
        If (Not (Planning_Consultation Or Planning_Restreint)) _
        And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Modification) _
        OrElse _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Planificateur)) Then
            oFormulaire.Formulaire_Configurer(eModeSaisie.Modification, _frmGantt.GetDateGauche)
        Else
            oFormulaire.Formulaire_Configurer(eModeSaisie.Consultation, _frmGantt.GetDateGauche)
        End If
        Me.Cursor = Cursors.Default

        oFormulaire.ShowDialog(Me)

        ' Mise a jour du planning
        If CBool(oFormulaire.Actualise_Planning) Then

            _oPlanning.Historique.Effacer_Tout()
            MDI_Raffraichir_Affichage(True)

            Try
                ' The two leading Nothing arguments are followed by options requesting alert
                ' updates, detailed history, manual activation and a check of locked tasks.
                _oPlanning.IndusTache_AutomatePlanification( _
                    Nothing, _
                    Nothing, _
                    ePlanif_MajAlertes.Oui, _
                    ePlanif_Historisation.Detaillee, _
                    ePlanif_ActivationManuelle.Oui, _
                    ePlanif_VerifVerrouillees.Oui)
            Catch oException
                ' Same recovery as the other handlers: report, switch off planning aid and
                ' alignment, rebuild the planning menu.
                MessageBox.Show(oException.Message, _
                    _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try

            ' Placed after the Try so it also runs when replanning threw.
            MDI_Mettre_A_Jour_Taches_Modifiees()

        End If

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        ' Libere les ressources
        oFormulaire.Dispose()
        oFormulaire = Nothing

    End Sub

    ''' <summary>
    ''' Opens the single-calendar form in scale mode on the base calendar, with the same rights
    ''' rule, replanning and menu refresh as the resource calendar handler.
    ''' </summary>
    Public Sub Action_Affiche_Calendriers_Echelle()

        Dim oFormulaire As frmCalendrierUnique
        Dim oException As claException

        oFormulaire = New frmCalendrierUnique(_oBag, _oPlanning)
        Me.Cursor = Cursors.WaitCursor
        ' Must be set before Formulaire_Configurer, which receives the "BaseCalendar" code and the
        ' Gantt's left date.
        oFormulaire.Calendrier_Echelle = True

        If (Not (Planning_Consultation Or Planning_Restreint)) _
        And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Modification) _
        OrElse _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Planificateur)) Then
            ' The calendar code is fixed to "BaseCalendar", so this handler always edits that one
            ' calendar.
            oFormulaire.Formulaire_Configurer(eModeSaisie.Modification, "BaseCalendar", _frmGantt.GetDateGauche)
        Else
            oFormulaire.Formulaire_Configurer(eModeSaisie.Consultation, "BaseCalendar", _frmGantt.GetDateGauche)
        End If
        Me.Cursor = Cursors.Default

        oFormulaire.ShowDialog(Me)

        ' Mise a jour du planning
        If CBool(oFormulaire.Actualise_Planning) Then

            _oPlanning.Historique.Effacer_Tout()
            MDI_Raffraichir_Affichage(True)

            Try
                ' Same explicit planning options as the other calendar handlers, including the
                ' locked-task check.
                _oPlanning.IndusTache_AutomatePlanification( _
                    Nothing, _
                    Nothing, _
                    ePlanif_MajAlertes.Oui, _
                    ePlanif_Historisation.Detaillee, _
                    ePlanif_ActivationManuelle.Oui, _
                    ePlanif_VerifVerrouillees.Oui)
            Catch oException
                MessageBox.Show(oException.Message, _
                    _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try

            MDI_Mettre_A_Jour_Taches_Modifiees()

        End If

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        ' Libere les ressources
        oFormulaire.Dispose()
        oFormulaire = Nothing

    End Sub

    ''' <summary>
    ''' Opens the calendar list form with the usual Modification/Consultation choice and replans
    ''' when it reports changes.
    ''' </summary>
    Public Sub Action_Affiche_Calendriers_Detail(Optional ByVal p_strCodeCalendrier As String = "")

        Dim oFormulaire As frmListeCalendriers
        Dim oException As claException

        oFormulaire = New frmListeCalendriers(_oBag, _oPlanning)

        If (Not (Planning_Consultation Or Planning_Restreint)) _
        And (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Modification) _
        OrElse _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Planificateur)) Then
            ' The Gantt's left date is passed so the form starts on the period currently
            ' displayed.
            oFormulaire.Formulaire_Configurer(eModeSaisie.Modification, _frmGantt.GetDateGauche)
        Else
            oFormulaire.Formulaire_Configurer(eModeSaisie.Consultation, _frmGantt.GetDateGauche)
        End If

        oFormulaire.ShowDialog(Me)

        ' Mise a jour du planning
        If oFormulaire.Actualise_Planning Then

            _oPlanning.Historique.Effacer_Tout()
            MDI_Raffraichir_Affichage(True)

            Try
                ' Replanning uses the same option set as the resource and scale calendar handlers.
                _oPlanning.IndusTache_AutomatePlanification( _
                    Nothing, _
                    Nothing, _
                    ePlanif_MajAlertes.Oui, _
                    ePlanif_Historisation.Detaillee, _
                    ePlanif_ActivationManuelle.Oui, _
                    ePlanif_VerifVerrouillees.Oui)
            Catch oException
                MessageBox.Show(oException.Message, _
                    _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try

            ' Modified tasks are refreshed after the Try, whatever its outcome.
            MDI_Mettre_A_Jour_Taches_Modifiees()
        End If

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        ' Libere les ressources
        oFormulaire.Dispose()
        oFormulaire = Nothing

    End Sub

    ''' <summary>
    ''' Opens the batch calendar processing form, always in Modification mode with no consultation
    ''' or rights check, then replans if the form reports changes.
    ''' </summary>
    Public Sub Action_Affiche_Calendriers_Lots()

        Dim oFormulaire As frmCalendrierTraitementLot
        Dim oException As claException

        oFormulaire = New frmCalendrierTraitementLot(_oBag, _oPlanning)
        ' The main form takes focus before the modal dialog is created and shown with this form as
        ' owner.
        Me.Focus()

        ' Unlike the other calendar handlers, no mode choice is made here and no date is passed.
        oFormulaire.Formulaire_Configurer(eModeSaisie.Modification)

        oFormulaire.ShowDialog(Me)

        ' Mise a jour du planning
        If CBool(oFormulaire.Actualise_Planning) Then

            _oPlanning.Historique.Effacer_Tout()
            MDI_Raffraichir_Affichage(True)

            Try
                ' Replanning follows the same option set and failure handling as the other
                ' calendar handlers.
                _oPlanning.IndusTache_AutomatePlanification( _
                    Nothing, _
                    Nothing, _
                    ePlanif_MajAlertes.Oui, _
                    ePlanif_Historisation.Detaillee, _
                    ePlanif_ActivationManuelle.Oui, _
                    ePlanif_VerifVerrouillees.Oui)
            Catch oException
                MessageBox.Show(oException.Message, _
                    _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try

            MDI_Mettre_A_Jour_Taches_Modifiees()

        End If

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        ' Libere les ressources
        oFormulaire.Dispose()
        oFormulaire = Nothing

    End Sub

    ''' <summary>
    ''' Opens the public holiday editor, always in Modification mode, centred on screen, and replans
    ''' when it reports changes.
    ''' </summary>
    Public Sub Action_Affiche_Gestion_Jour_Feries()
        Dim oFormulaire As frmCalendrierJoursFeries
        Dim oException As claException

        oFormulaire = New frmCalendrierJoursFeries(_oBag, _oPlanning)
        Me.Cursor = Cursors.WaitCursor
        ' Configured for the Gantt's current left date under a wait cursor, with no check of
        ' planning state or user rights.
        oFormulaire.Formulaire_Configurer(eModeSaisie.Modification, _frmGantt.GetDateGauche)
        Me.Cursor = Cursors.Default
        oFormulaire.StartPosition = FormStartPosition.CenterScreen
        ' Shown without an owner, so its placement relies on the CenterScreen position set just
        ' before.
        oFormulaire.ShowDialog()

        ' Mise a jour du planning
        If CBool(oFormulaire.Actualise_Planning) Then

            _oPlanning.Historique.Effacer_Tout()
            MDI_Raffraichir_Affichage(True)

            Try
                ' Same planning options and error recovery as the other calendar handlers.
                _oPlanning.IndusTache_AutomatePlanification( _
                    Nothing, _
                    Nothing, _
                    ePlanif_MajAlertes.Oui, _
                    ePlanif_Historisation.Detaillee, _
                    ePlanif_ActivationManuelle.Oui, _
                    ePlanif_VerifVerrouillees.Oui)
            Catch oException
                MessageBox.Show(oException.Message, _
                    _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try

            MDI_Mettre_A_Jour_Taches_Modifiees()

        End If

        ' Menus are refreshed whether or not the holiday editor changed anything.
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Charger_Criteres_Rapides()

        ' Libere les ressources
        oFormulaire.Dispose()
        oFormulaire = Nothing
    End Sub

#End Region

#Region " Menu Calage "

    ''' <summary>
    ''' Turns the planning aid on or off inside one history group. The group's action type records
    ''' which alignment mode was active when switching off. Replanning then runs without the
    ''' locked-task check before the group is validated.
    ''' </summary>
    Private Sub Action_Changer_AideAlaPlanification(ByVal p_actif As Boolean)

        Dim blnReactivationNecessaire As Boolean
        Dim oException As claException

        ' Geler l'application
        blnReactivationNecessaire = False
        ' Freezes only if nobody has yet, and remembers it, so only the call that froze the
        ' application unfreezes it; an outer caller that already froze keeps control.
        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            blnReactivationNecessaire = True
        End If

        ' Traitement
        If p_actif = True Then
            ' Historisation
            _oPlanning.Historique.Ajouter_Groupe( _
                _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2162", "Changer l'état de l'aide à la planification"), _
                eTypeGroupeHistorique.Parametre, _
                eTypeActionGroupeHistorique.ActiverAidePlanification, _
                Nothing, _
                Nothing)
            ' Activation de l'aide a la planification
            _oPlanning.SysRegistre.Mode_Aide_Planification = True
        Else
            ' Historisation
            If _oPlanning.SysRegistre.Mode_Calage_Gauche Then
                ' When switching off, left alignment is tested first, so if both alignment flags
                ' were set the group is recorded as "with left alignment".
                _oPlanning.Historique.Ajouter_Groupe( _
                    _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2162", "Changer l'état de l'aide à la planification"), _
                    eTypeGroupeHistorique.Parametre, _
                    eTypeActionGroupeHistorique.DesactiverAidePlanificationAvecCalageGauche, _
                    Nothing, _
                    Nothing)
            ElseIf _oPlanning.SysRegistre.Mode_Calage_Droite Then
                _oPlanning.Historique.Ajouter_Groupe( _
                    _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2162", "Changer l'état de l'aide à la planification"), _
                    eTypeGroupeHistorique.Parametre, _
                    eTypeActionGroupeHistorique.DesactiverAidePlanificationAvecCalageDroite, _
                    Nothing, _
                    Nothing)
            Else
                _oPlanning.Historique.Ajouter_Groupe( _
                    _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2162", "Changer l'état de l'aide à la planification"), _
                    eTypeGroupeHistorique.Parametre, _
                    eTypeActionGroupeHistorique.DesactiverAidePlanification, _
                    Nothing, _
                    Nothing)
            End If
            ' Desactivation de l'aide a la planification
            _oPlanning.SysRegistre.Mode_Aide_Planification = False
            ' Switching off also resets CalageDroite to 0 after the mode flag is cleared.
            _oPlanning.CalageDroite = 0
        End If

        ' Mise a jour de la liste des taches non respectees
        Try
            ' Re-planification
            _oPlanning.IndusTache_AutomatePlanification( _
                Nothing, _
                Nothing, _
                ePlanif_MajAlertes.Oui, _
                ePlanif_Historisation.Detaillee, _
                ePlanif_ActivationManuelle.Oui, _
                ePlanif_VerifVerrouillees.Non)
        Catch oException
            ' A replanning failure shows the error, switches off planning aid and alignment, and
            ' rebuilds the planning menu; execution then continues to group validation.
            MessageBox.Show(oException.Message, _
                _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            Configuration_Menu_Planification()
        End Try
        ' Runs whether or not replanning succeeded, before the history group is validated.
        MDI_Mettre_A_Jour_Taches_Modifiees()

        ' Valide le groupe historise
        _oPlanning.Historique.Valider_Groupe(_frmGantt.GetDateGauche, _frmGantt.GetListeTacheSelectionnee)

        ' Deblocage de l'application
        If blnReactivationNecessaire Then
            ' Releases the freeze only when this call set it.
            Me.Formulaire_Geler_Application(False)
        End If

        ' Positionnement sur le planning
        _frmGantt.Gantt.Focus()

    End Sub

    ''' <summary>
    ''' Switches off both left and right alignment inside one history group and replans; a false
    ''' argument changes nothing except the ribbon's task-selection menus and the focus.
    ''' </summary>
    Private Sub Action_Changer_Sans_Calage(ByVal p_actif As Boolean)

        ' Tracks whether this call froze the application, so that it is unfrozen only by this
        ' call.
        Dim blnReactivationNecessaire As Boolean
        Dim oException As claException

        ' Geler l'application
        blnReactivationNecessaire = False
        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            blnReactivationNecessaire = True
        End If

        ' Traitement
        If p_actif = True Then
            ' Historisation
            If _oPlanning.SysRegistre.Mode_Calage_Droite Then
                ' The history action records which alignment is being dropped: right if it was
                ' active, otherwise left, even when neither flag was set.
                _oPlanning.Historique.Ajouter_Groupe( _
                    _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2163", "Aucun calage de tâche"), _
                    eTypeGroupeHistorique.Parametre, _
                    eTypeActionGroupeHistorique.DesactiverCalageDroite, _
                    Nothing, _
                    Nothing)
            Else

                _oPlanning.Historique.Ajouter_Groupe( _
                    _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2163", "Aucun calage de tâche"), _
                    eTypeGroupeHistorique.Parametre, _
                    eTypeActionGroupeHistorique.DesactiverCalageGauche, _
                    Nothing, _
                    Nothing)
            End If
            ' Gestion des modes
            _oPlanning.SysRegistre.Mode_Calage_Gauche = False
            ' Both flags are cleared and the right-alignment value reset to 0 before replanning,
            ' so the planning run sees no alignment at all.
            _oPlanning.SysRegistre.Mode_Calage_Droite = False
            _oPlanning.CalageDroite = 0

            ' Replans without the locked-task check; a failure is reported and also switches off
            ' planning aid and alignment.
            Try
                ' Re-planification
                _oPlanning.IndusTache_AutomatePlanification( _
                    Nothing, _
                    Nothing, _
                    ePlanif_MajAlertes.Oui, _
                    ePlanif_Historisation.Detaillee, _
                    ePlanif_ActivationManuelle.Oui, _
                    ePlanif_VerifVerrouillees.Non)
            Catch oException
                MessageBox.Show(oException.Message, _
                    _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try
            ' Refreshes modified tasks after the Try, and before the group is validated with the
            ' Gantt's left date and selection.
            MDI_Mettre_A_Jour_Taches_Modifiees()

            ' Valide le groupe historise
            _oPlanning.Historique.Valider_Groupe(_frmGantt.GetDateGauche, _frmGantt.GetListeTacheSelectionnee)
        Else
            ' Nothing to do
        End If

        ' Configuration selon le nombre de tache selectionnee
        Select Case _frmGantt.GetListeTacheSelectionnee.Count
            ' No task selected disables both the single-task and multi-task ribbon menus.
            Case 0
                Me.Menu_Ruban_Selection_Tache_Unique(False)
                Me.Menu_Ruban_Selection_Tache_Multiple(False)
            ' Exactly one task enables the single-task menu and leaves the multi-task menu as it
            ' was.
            Case 1
                Me.Menu_Ruban_Selection_Tache_Unique(True)
            ' Two or more tasks, e.g. three, disable the single-task menu and enable the
            ' multi-task menu.
            Case Else
                Me.Menu_Ruban_Selection_Tache_Unique(False)
                Me.Menu_Ruban_Selection_Tache_Multiple(True)
        End Select

        ' Deblocage de l'application
        If blnReactivationNecessaire Then
            ' Unfreezes only if this call froze the application at the start.
            Me.Formulaire_Geler_Application(False)
        End If

        ' Positionnement sur le planning
        _frmGantt.Gantt.Focus()

    End Sub

    ''' <summary>
    ''' Turning left alignment on records a history group, clears right alignment, replans,
    ''' repositions the Gantt and validates the group. Turning it off only clears the flag, with no
    ''' history and no replanning.
    ''' </summary>
    Private Sub Action_Changer_CalageGauche(ByVal p_actif As Boolean)

        Dim blnReactivationNecessaire As Boolean
        Dim oException As claException

        ' Geler l'application
        blnReactivationNecessaire = False
        ' Same freeze guard as the other Calage handlers.
        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            blnReactivationNecessaire = True
        End If

        ' Traitement
        If p_actif = True Then
            ' Historisation
            If _oPlanning.SysRegistre.Mode_Calage_Droite Then
                ' If right alignment was active the group is recorded as deactivating it;
                ' otherwise it is recorded as activating left alignment.
                _oPlanning.Historique.Ajouter_Groupe( _
                    _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2164", "Caler les tâches à gauche"), _
                    eTypeGroupeHistorique.Parametre, _
                    eTypeActionGroupeHistorique.DesactiverCalageDroite, _
                    Nothing, _
                    Nothing)
            Else

                _oPlanning.Historique.Ajouter_Groupe( _
                    _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2164", "Caler les tâches à gauche"), _
                    eTypeGroupeHistorique.Parametre, _
                    eTypeActionGroupeHistorique.ActiverCalageGauche, _
                    Nothing, _
                    Nothing)

            End If
            ' Gestion des modes
            _oPlanning.SysRegistre.Mode_Calage_Gauche = True
            ' Left and right alignment are mutually exclusive here: enabling left clears right and
            ' resets CalageDroite to 0.
            _oPlanning.SysRegistre.Mode_Calage_Droite = False
            _oPlanning.CalageDroite = 0

            ' Replans without the locked-task check; on failure planning aid and alignment are
            ' switched off, which also undoes the left alignment just set.
            Try
                ' Re-planification
                _oPlanning.IndusTache_AutomatePlanification( _
                    Nothing, _
                    Nothing, _
                    ePlanif_MajAlertes.Oui, _
                    ePlanif_Historisation.Detaillee, _
                    ePlanif_ActivationManuelle.Oui, _
                    ePlanif_VerifVerrouillees.Non)
            Catch oException
                MessageBox.Show(oException.Message, _
                    _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try
            MDI_Mettre_A_Jour_Taches_Modifiees()
            ' Repositioning runs before Valider_Groupe, so the left date stored with the group is
            ' the one after repositioning.
            _frmGantt.Repositionne_Affichage()

            ' Valide le groupe historise
            _oPlanning.Historique.Valider_Groupe(_frmGantt.GetDateGauche, _frmGantt.GetListeTacheSelectionnee)

        Else
            ' Only the flag changes; planning is not rerun and nothing is recorded in the history.
            _oPlanning.SysRegistre.Mode_Calage_Gauche = False
        End If

        ' Configuration selon le nombre de tache selectionnee
        Select Case _frmGantt.GetListeTacheSelectionnee.Count
            ' The ribbon menus are reconfigured from the current selection count, as in the
            ' no-alignment handler.
            Case 0
                Me.Menu_Ruban_Selection_Tache_Unique(False)
                Me.Menu_Ruban_Selection_Tache_Multiple(False)
            Case 1
                Me.Menu_Ruban_Selection_Tache_Unique(True)
            Case Else
                Me.Menu_Ruban_Selection_Tache_Unique(False)
                Me.Menu_Ruban_Selection_Tache_Multiple(True)
        End Select

        ' Deblocage de l'application
        If blnReactivationNecessaire Then
            ' Releases the freeze only if this call set it, then focus returns to the Gantt.
            Me.Formulaire_Geler_Application(False)
        End If

        ' Positionnement sur le planning
        _frmGantt.Gantt.Focus()

    End Sub


#End Region

#End Region
End Class
