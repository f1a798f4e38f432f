Imports CalreVo.Kernel
Imports CalreVo.DirectPlanning.Kernel
Imports DirectPlanning.AppLayer
Imports CalreVo.WinForms.Components

Imports System.Management

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm


#Region "Declaration"

    'Objets generiques

    'Gestion des evenements du planning

    'CLASSES POUR LA GESTION DES EVIDENCES

    'Pour la gestion et le suivi des formulaires MDI enfants

    'Indicateur de gel pour éviter des gestion en cascade aueoement au niveau ribbon

    'Pour la recherche et les listes de tâches

    'Pour l'affichage des notifications

    'Indicateur de traitement en cours permettant d'éviter les réentrances au niveau des boutons !


#End Region

#Region "Controles"

#End Region

#Region "Actions"

    ''' <summary>
    ''' Opens the modal transition-time dialog for one resource, then re-plans the whole schedule
    ''' and refreshes the screen. The re-plan runs whatever button closed the dialog, because the
    ''' dialog's result is never read. An empty p_strRessource is handed to Formulaire_Configurer
    ''' unchanged, and the data-menu handler passes exactly that value. The work is bracketed by a
    ''' freeze and a progress window, with the progress bar moved from 0 to 50 between the re-plan
    ''' and the task refresh.
    ''' </summary>
    Public Sub Action_Configurer_TempsTransition(Optional ByVal p_strRessource As String = "")
        Dim blnGel As Boolean
        ' The form gets the shared bag and the current planning, so any edits it makes act on the
        ' same objects that the re-plan below then reads.
        Dim frm As New frmTempsTransition(_oBag, _oPlanning)
        frm.Formulaire_Configurer(p_strRessource)
        frm.ShowDialog()

        ' The freeze is taken only when the application isn't already frozen, and blnGel records
        ' that this call took it. Only the call that froze the application unfreezes it, so an
        ' outer freeze held by a caller is never released early.
        If Not _Application_Gelee Then
            Formulaire_Geler_Application(True)
            blnGel = True
        End If

        ' The progress window title and step labels are looked up through the localisation service
        ' by resource key, and the French string is the fallback text.
        _oBag.Progression.Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2167", "Actualisation des données")
        _oBag.Progression.Start()
        _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2169", "Lissage du planning"))

        Try
            ' Both scope arguments are Nothing and every flag is spelled out: alerts are updated,
            ' no history entry is written, manual activation is off and locked tasks are checked.
            _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, ClaAppPlanning.ePlanif_MajAlertes.Oui, ClaAppPlanning.ePlanif_Historisation.Non, ClaAppPlanning.ePlanif_ActivationManuelle.Non, ClaAppPlanning.ePlanif_VerifVerrouillees.Oui)
        Catch ex As claException
            MessageBox.Show(ex.Message, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            Configuration_Menu_Planification()
        End Try

        ' Step two of the progress window, at 50, pushes the changed tasks into the open MDI child
        ' windows.
        _oBag.Progression.ModifierProgression1(50, _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2170", "Actualisation des tâches"))
        MDI_Mettre_A_Jour_Taches_Modifiees()

        ' The quick, file and planning menus are rebuilt in this order after the data has changed,
        ' so their enabled and checked states are read from the updated planning.
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        Configuration_Menu_Planification()

        _oBag.Progression.Stop()

        ' Undoes the freeze only when this call took it, and only after the progress window has
        ' been stopped.
        If blnGel Then Formulaire_Geler_Application(False)

        ' The dialog was shown modally, so it stays alive until this point and is disposed only
        ' once its work has been used.
        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub Action_Ordonnancer()
        Dim frm As frmOrdonnancementV3

        ' A history group titled with the current date and time is opened before the scheduling
        ' window appears, so the changes made in that window can fall under one Ordonnancement
        ' group.
        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2171", "Ordonnancement du %1", Now.ToString()), eTypeGroupeHistorique.Ordonnancement, eTypeActionGroupeHistorique.Aucune, Nothing, Nothing)

        ' DefInstance keeps this scheduling window to one instance. A second request re-shows and
        ' focuses the existing window and does not create a new one, and a history group is still
        ' added each time.
        If frmOrdonnancementV3.DefInstance Is Nothing Then
            frm = New frmOrdonnancementV3(_oBag, _oPlanning)
            ' The back-reference to this main form is set before Formulaire_Configurer runs. The
            ' window is shown modelessly, so it is not disposed here.
            frm.frmMain = Me
            frm.Formulaire_Configurer()
            frm.Show()
        Else
            frmOrdonnancementV3.DefInstance.Show()
            frmOrdonnancementV3.DefInstance.Focus()
        End If

        ' Only the quick menu is rebuilt here, because the scheduling window stays open and works
        ' on its own after this method returns.
        Configuration_Menu_Rapide()
    End Sub

    Private Sub Action_Ouvrir_Recents()
        ' The orb drop-down is closed before the modal dialog opens. The menu handler also does
        ' this, so the call repeats when it arrives from there.
        ribMain.HideOrbDropDown()

        Dim frm As New frmFichiersRecents(_oBag)
        frm.Formulaire_Configurer()

        Dim intErreur As Integer
        If frm.ShowDialog(Me) = DialogResult.OK Then
            ' When the chosen entry is a file whose extension is exactly ".dpl", the login is set
            ' to "admin" before opening. The extension test is case-sensitive, so ".DPL" leaves
            ' the login as it was.
            If frm.Fichier.Est_Fichier AndAlso System.IO.Path.GetExtension(frm.Fichier.FilePath) = ".dpl" Then _oBag.LoginUser = "admin"

            ' Planning_Ouvrir reports its outcome through a Boolean result and writes an error
            ' code into intErreur by reference.
            If Not Planning_Ouvrir(frm.Fichier, intErreur) Then
                ' Only a negative error code leads to the offer to drop the entry from the recent
                ' list. A failure with a zero or positive code closes quietly and leaves the list
                ' as it was.
                If intErreur < 0 Then
                    If MessageBox.Show(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2172", "Désirez-vous supprimer le document '%1' de la liste des documents récents ?", frm.Fichier.Nom_Courant), "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Dim oFichier As claFileInfo = frm.Fichier
                        _oBag.UserGlobalSettings.RemoveDocRecent(oFichier)
                    End If
                End If
            Else
                ' The window title is refreshed only after a successful open, so the new
                ' document's name appears in it.
                MDI_Mettre_A_Jour_Titre()
            End If
        End If

        Me.Refresh()

        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub Action_Ouvrir_Planning()
        Dim intErreur As Integer
        Dim frm As frmDialogAssistantOuvrir

        ribMain.HideOrbDropDown()

        frm = New frmDialogAssistantOuvrir(_oBag)
        frm.Fomulaire_Configurer()
        ' Nothing happens unless the wizard closes with OK, and on cancel the login and password
        ' in the bag are left untouched.
        If frm.ShowDialog() = DialogResult.OK Then
            Dim oFichier As claFileInfo = frm.InfoFichier
            ' The credentials typed in the wizard are written to the shared bag before
            ' Planning_Ouvrir is called, and they stay there even when the open fails.
            _oBag.LoginUser = frm.Utilisateur
            _oBag.PasswordUser = frm.Password
            If Planning_Ouvrir(oFichier, intErreur) Then
                MDI_Mettre_A_Jour_Titre()
            End If
        End If

        Me.Refresh()

        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub Action_Administrer_Bases()
        Dim frm As New frmAdminBases(_oBag, _oPlanning)
        ' The administration dialog opens only when Formulaire_Configurer returns True, and the
        ' form is disposed in both cases.
        If frm.Formulaire_Configurer() Then frm.ShowDialog(Me)
        frm.Dispose()
        frm = Nothing
    End Sub

#End Region

#Region "Evenements menu"

    Private Sub mnu_TestsExportGraphicsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This handler acts only when the active MDI child is a Gantt window. The cast relies on
        ' that check, since ActiveMdiChild is typed as a plain Form.
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            Dim frm As frmGantt = CType(Me.ActiveMdiChild, frmGantt)
            frm.Test2_Export_HTML(_frmGantt)
        End If
    End Sub

    Private Sub rbtMenu_Importer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Importer.Click
        ribMain.HideOrbDropDown()
    End Sub

    Private Sub rbtMenu_Enregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Enregistrer.Click
        ribMain.HideOrbDropDown()
        Me.SuspendLayout()
        ' A planning still in creation mode has no file yet, so saving goes through Save As. The
        ' menus are rebuilt only when that returns a value that converts to True. Any other mode
        ' saves in place.
        If _oPlanning.ModeSaisie = eModeSaisie.Creation Then
            ' CBool turns the result of Planning_EnregistrerSous into the test. For example, a
            ' numeric 0 counts as failure, and any non-zero value rebuilds the menus.
            If CBool(Planning_EnregistrerSous()) Then Configuration_Menu()
        Else
            Planning_Enregistrer(False)
        End If
        Me.ResumeLayout()
        Me.Refresh()
    End Sub

    Private Sub rbtMenu_Enregistrer_Sous_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Enregistrer_Sous.Click
        ribMain.HideOrbDropDown()
        Me.SuspendLayout()
        If CBool(Planning_EnregistrerSous()) Then Configuration_Menu()
        Me.ResumeLayout()
        Me.Refresh()
    End Sub

    Private Sub rbtMenu_Rafraichir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Actualiser.Click
        ribMain.HideOrbDropDown()
        ' Refreshing is offered only in consultation or restricted mode. In any other mode the
        ' click just closes the orb.
        If Planning_Consultation OrElse Planning_Restreint Then Planning_Actualiser(False)
    End Sub

    Private Sub rbtMenu_Signaler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Signaler.Click
        ribMain.HideOrbDropDown()
        Dim blnGel As Boolean
        ' Reporting changes is done only in restricted mode, with the same freeze pattern: the
        ' freeze is taken only when none is held, and it is released only by the call that took
        ' it.
        If Planning_Restreint Then
            If Not _Application_Gelee Then
                Formulaire_Geler_Application(True)
                blnGel = True
            End If
            _oPlanning.Signaler_Modifications()
            If blnGel Then Formulaire_Geler_Application(False)
        End If
    End Sub

    Private Sub rbtMenu_Ouvrir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Ouvrir.Click
        ribMain.HideOrbDropDown()
        Action_Ouvrir_Planning()
    End Sub

    Private Sub rbtMenu_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Fermer.Click
        ribMain.HideOrbDropDown()
        Planning_Fermer(False, True)
    End Sub

    Private Sub rbtMenu_Administrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Administrer.Click
        ribMain.HideOrbDropDown()
        Action_Administrer_Bases()
    End Sub

    Private Sub rbtMenu_Basculer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Basculer.Click
        ribMain.HideOrbDropDown()
        Action_Planning_Basculer()
    End Sub

    Private Sub rbtMenu_Documentation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Documentation.Click
        ribMain.HideOrbDropDown()
        Action_Affiche_Documentation()
    End Sub

    Private Sub rbtMenu_Impression_Apercu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Impression_Apercu.Click
        ribMain.HideOrbDropDown()
        Action_Imprimer(True)
    End Sub

    Private Sub rbtMenu_Impression_Configuration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Impression_Configuration.Click
        ribMain.HideOrbDropDown()
        Action_Configurer_Impression()
    End Sub

    Private Sub rbtMenu_Proprietes_Planning_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Proprietes_Planning.Click
        ribMain.HideOrbDropDown()
        Dim frm As frmInformationsPlanning
        frm = New frmInformationsPlanning(_oBag, _oPlanning)
        frm.Formulaire_Configurer()
        frm.ShowDialog(Me)
        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub rbtMenu_Raccourci_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Raccourci.Click
        ribMain.HideOrbDropDown()
        Action_Creer_Raccourci()
    End Sub

    Private Sub rbtMenu_Aide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Aide.Click
        ribMain.HideOrbDropDown()
        Action_Affiche_Apropos()
    End Sub

    Private Sub rbtMenu_Imprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Imprimer.Click
        ribMain.HideOrbDropDown()
        Action_Imprimer(False)
    End Sub

    Private Sub rbtMenu_Recents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Recents.Click
        ribMain.HideOrbDropDown()
        Action_Ouvrir_Recents()
    End Sub

    Private Sub rbtMenu_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Nouveau.Click
        ribMain.HideOrbDropDown()
        Action_Nouveau_Planning()
    End Sub

    Private Sub rbtMenu_Quitter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Quitter.Click
        ribMain.HideOrbDropDown()
        Me.Close()
    End Sub

#End Region

#Region "Evenements accueil"

    Private Sub rbtAccueil_Recherche_Liste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Recherche_Liste.Click
        ' Opens the task search with no preset criteria, shown here as Nothing and an empty
        ' string.
        Action_Rechercher_Taches(Nothing, "")
    End Sub

    Private Sub rbtAccueil_ModeSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_ModeSelection.Click
        ' The three pointer-mode buttons map directly onto the XGantt interaction modes Pointer,
        ' CreateNodes and CreateLinks.
        Action_Changer_ModePointeur(NETRONIC.XGantt.VcInteractionMode.Pointer)
    End Sub

    Private Sub rbtAccueil_ModeCreation_Tache_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_ModeCreation_Tache.Click
        Action_Changer_ModePointeur(NETRONIC.XGantt.VcInteractionMode.CreateNodes)
    End Sub

    Private Sub rbtAccueil_ModeCreation_Lien_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_ModeCreation_Lien.Click
        Action_Changer_ModePointeur(NETRONIC.XGantt.VcInteractionMode.CreateLinks)
    End Sub

    ''' <summary>
    ''' This handler serves two ribbon buttons. It does nothing unless a Gantt window is the active
    ''' MDI child.
    ''' </summary>
    Private Sub rbtAccueil_Selectionner_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Selectionner.Click, rbt_Selectionner.Click
        If _MDIType_Actif = frmGantt.ClassMDIType Then CType(Me.ActiveMdiChild, frmGantt).Action_SelectionnerListe()
    End Sub

    Private Sub rbtMise_Evidence_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Mise_Evidence.Click
        Dim blnGel As Boolean = False
        ' "1" is the context used when the context combo has no selected item. It is later
        ' converted with CInt and cast to eCleCriteresRapides.
        Dim strContexte As String = "1"

        ' The whole handler is skipped when Evidence is Nothing. Inside it, the work is done
        ' through _oclaEvidence.
        If Evidence IsNot Nothing Then
            If Not _Application_Gelee Then
                Formulaire_Geler_Application(True)
                blnGel = True
            End If

            ' The combo's selected value must be numeric text, because CInt converts it below. A
            ' value such as "3" becomes context 3.
            If rbcAccueil_Contexte.Selected_Item IsNot Nothing Then strContexte = rbcAccueil_Contexte.Selected_Value

            ' When the button is checked, the highlighting object is switched to the selected
            ' context before it is turned on, so it becomes active with the new criteria.
            ' Unchecking only turns it off and keeps the last context.
            If rbtAccueil_Mise_Evidence.Checked Then
                _oclaEvidence.ContexteChange(CType(CInt(strContexte), eCleCriteresRapides))
                _oclaEvidence.Actif = True
            Else
                _oclaEvidence.Actif = False
            End If

            ' Each open task window, the search window and the list window, receives the new
            ' active flag and triggers a highlight refresh. When both are open, the refresh runs
            ' twice with the same context.
            If _frmRechercheTaches IsNot Nothing Then
                _frmRechercheTaches.Mise_En_Evidence_Active = _oclaEvidence.Actif
                f_Recherche_Tache_Agencer_MAJ_Evidence(CInt(strContexte))
            End If

            If _frmListeTaches IsNot Nothing Then
                _frmListeTaches.Mise_En_Evidence_Active = _oclaEvidence.Actif
                f_Recherche_Tache_Agencer_MAJ_Evidence(CInt(strContexte))
            End If

            ' The freeze is released before the browse menu is rebuilt, so that rebuild runs with
            ' the application unfrozen.
            If blnGel Then Formulaire_Geler_Application(False)

            Configuration_Menu_Parcourir(False)
        End If
    End Sub

    Private Sub rbtAccueil_Sous_Diagramme_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Sous_Diagramme.Click
        If _oclaEvidence IsNot Nothing Then
            ' The sub-diagram filter follows the button's checked state. Only the search window
            ' receives the new filter value, and the list window is not updated here.
            _oclaEvidence.Filter = rbtAccueil_Sous_Diagramme.Checked
            Configuration_Menu_Parcourir(False)
            If _frmRechercheTaches IsNot Nothing Then _frmRechercheTaches.Mise_En_Evidence_Filter = _oclaEvidence.Filter
        End If
    End Sub

    Private Sub rbtAccueil_Selection_Premier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Selection_Premier.Click
        Action_Selectionner_Premier()
    End Sub

    Private Sub rbtAccueil_Selectionner_Precedent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Selectionner_Precedent.Click
        Action_Selectionner_Precedent()
    End Sub

    Private Sub rbtAccueil_Selectionner_Suivant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Selectionner_Suivant.Click
        Action_Selectionner_Suivant()
    End Sub

    Private Sub rbtAccueil_Selectionner_Dernier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Selectionner_Dernier.Click
        Action_Selectionner_Dernier()
    End Sub

    Private Sub rbtAccueil_Echelle_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Echelle_1.Click
        ' The five scale buttons pass their own position, from 1 to 5, as the time-scale index.
        Action_Changer_EchelleTemps(1)
    End Sub

    Private Sub rbtAccueil_Echelle_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Echelle_2.Click
        Action_Changer_EchelleTemps(2)
    End Sub

    Private Sub rbtAccueil_Echelle_3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Echelle_3.Click
        Action_Changer_EchelleTemps(3)
    End Sub

    Private Sub rbtAccueil_Echelle_4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Echelle_4.Click
        Action_Changer_EchelleTemps(4)
    End Sub

    Private Sub rbtAccueil_Echelle_5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Echelle_5.Click
        Action_Changer_EchelleTemps(5)
    End Sub

    Private Sub rbtAller_Debut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Aller_Debut.Click
        ' The start button and the step-back button both send Reculer. The end button and the
        ' step-forward button both send Avancer, and the go-to button and the today button both
        ' send Aujourdhui.
        Action_Aller(eNavigationXgantt.Reculer)
    End Sub

    Private Sub rbtAller_Reculer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Reculer.Click
        Action_Aller(eNavigationXgantt.Reculer)
    End Sub

    Private Sub rbtAller_Debut_Planification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Debut_Planification.Click
        Action_Aller(eNavigationXgantt.DebutPlanification)
    End Sub

    Private Sub rbtAller_Premiere_Tache_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Premiere_Tache.Click
        Action_Aller(eNavigationXgantt.PremiereTache)
    End Sub

    Private Sub rbtAller_A_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Aller_A.Click
        Action_Aller(eNavigationXgantt.Aujourdhui)
    End Sub

    Private Sub rbtAller_Aujourdhui_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Aujourdhui.Click
        Action_Aller(eNavigationXgantt.Aujourdhui)
    End Sub

    Private Sub rbtAller_Date_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Date.Click
        Action_Aller_UneDate()
    End Sub

    Private Sub rbtAller_Tache_Selectionnee_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Tache_Selectionnee.Click
        Action_Aller(eNavigationXgantt.TacheSelectionnee)
    End Sub

    Private Sub rbtAller_Fin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Aller_Fin.Click
        Action_Aller(eNavigationXgantt.Avancer)
    End Sub

    Private Sub rbtAller_Avancer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Avancer.Click
        Action_Aller(eNavigationXgantt.Avancer)
    End Sub

    Private Sub rbtAller_Fin_Planification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Fin_Planification.Click
        Action_Aller(eNavigationXgantt.FinPlanification)
    End Sub

    Private Sub rbtAller_Derniere_Tache_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_Derniere_Tache.Click
        Action_Aller(eNavigationXgantt.DerniereTache)
    End Sub

    Private Sub rbtAccueil_Navigation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Navigation.Click, rbtAller_navigation.Click
        ' Switches the Gantt window held in _frmGantt into move mode for both navigation buttons,
        ' then closes the drop-down. Turning Enabled off and back on leaves the button enabled.
        _frmGantt.Active_Mode_Deplacement()
        rbtAccueil_Navigation.CloseDropDown()
        rbtAccueil_Navigation.Enabled = False
        rbtAccueil_Navigation.Enabled = True
    End Sub

    Private Sub rbtContexte_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The type is matched exactly with GetType Is, so a control that derives from RibbonButton
        ' is ignored. A Nothing sender is also rejected before it could be cast.
        If sender IsNot Nothing AndAlso sender.GetType() Is GetType(System.Windows.Forms.RibbonButton) Then
            Dim rbt As System.Windows.Forms.RibbonButton = CType(sender, System.Windows.Forms.RibbonButton)
            ' Clicks that arrive while the application is frozen are ignored, so a context change
            ' can't run in the middle of another frozen action.
            If Not _Application_Gelee Then
                f_Positionne_Contexte(CInt(rbt.Value))
                ' The chosen context is saved as a user preference only while a planning is open.
                ' Without an open planning, the change applies to the ribbon but is not stored.
                If Planning_Ouvert Then _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.Preferences, eSousChapitreSysRegistreUtilisateur.Menu_Accueil, eCleSysRegistreUtilisateur_Preferences.Contexte, rbt.Value)
            End If
        End If
    End Sub

#End Region

#Region "Evenements edition"

    Private Sub rbtEdition_Couper_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Couper.Click
        Action_Couper()
    End Sub

    Private Sub rbtEdition_Copier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Copier.Click
        Action_Copier()
    End Sub

    Private Sub rbtEdition_Coller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Coller.Click
        Action_Coller()
    End Sub

    Private Sub rbtEdition_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Supprimer.Click
        Action_Supprimer()
    End Sub

    Private Sub rbtEdition_Planifier_A_Planifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_A_Planifier.Click
        ' The first argument picks the direction of the switch, True for "to be planned" and False
        ' for "planned". The second argument is True for both buttons.
        _frmGantt.Action_Nodes_Bascule_APlanifier(True, True)
    End Sub

    Private Sub rbtEdition_Planifier_Planifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Planifier.Click
        _frmGantt.Action_Nodes_Bascule_APlanifier(False, True)
    End Sub

    Private Sub rbtEdition_Terminer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Terminer.Click
        ' Finished and not-started share one method, selected by the Boolean flag. The two lock
        ' buttons below follow the same pattern.
        _frmGantt.Action_Nodes_Bascule_Termine(True)
    End Sub

    Private Sub rbtEdition_Non_Commencer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Non_Commencer.Click
        _frmGantt.Action_Nodes_Bascule_Termine(False)
    End Sub

    Private Sub rbtEdition_Verrrouiller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Verrrouiller.Click
        _frmGantt.Action_Nodes_Bascule_Verrou(True)
    End Sub

    Private Sub rbtEdition_Non_Verrouiller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Non_Verrouiller.Click
        _frmGantt.Action_Nodes_Bascule_Verrou(False)
    End Sub

    Private Sub rbtAction_Detail_Tache_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Detail_Tache.Click
        ' Passing Nothing lets the Gantt window choose the task itself instead of receiving a
        ' specific node.
        _frmGantt.Action_Nodes_Detail(Nothing)
    End Sub

    Private Sub rbtAction_Subdiviser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Subdiviser.Click
        _frmGantt.Action_Node_Subdiviser(Nothing)
    End Sub

    Private Sub rbtAction_Caler_A_Gauche_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Caler_A_Gauche.Click
        MsgBox("TODO", MsgBoxStyle.OkOnly)
    End Sub

    Private Sub rbtAction_Caler_A_Droite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Caler_A_Droite.Click
        MsgBox("TODO", MsgBoxStyle.OkOnly)
    End Sub

    Private Sub rbtRecherche_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Recherche.Click
        MsgBox("TODO", MsgBoxStyle.OkOnly)
    End Sub

    Private Sub rbtGestion_Listes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAccueil_Gestion_Listes.Click
        MsgBox("TODO", MsgBoxStyle.OkOnly)
    End Sub

    Private Sub rbtMenu_Options_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMenu_Options.Click
        ribMain.HideOrbDropDown()
        Action_Affiche_Options_Utilisateur()
    End Sub

    Private Sub rbtSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender can be a ribbon button, whose choice is read from Value, or a menu item,
        ' whose choice is read from Tag. Either value must convert to an integer, and any other
        ' sender type is ignored.
        If sender.GetType() Is GetType(System.Windows.Forms.RibbonButton) Then
            Dim rbt As System.Windows.Forms.RibbonButton = CType(sender, System.Windows.Forms.RibbonButton)
            f_Selectionne_Choix(CInt(rbt.Value))
        ElseIf sender.GetType() Is GetType(System.Windows.Forms.ToolStripMenuItem) Then
            Dim mnu As System.Windows.Forms.ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
            f_Selectionne_Choix(CInt(mnu.Tag))
        End If
    End Sub

#End Region

#Region "Evenements affichage"

    Private Sub rckOptions_Liens_Directs_CheckBoxCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rckAffichage_Liens_Directs.CheckBoxCheckChanged
        ' Each display checkbox passes its new checked state straight through, so the shown option
        ' always follows the box.
        Action_Afficher_LiensDirects(rckAffichage_Liens_Directs.Checked)
    End Sub

    Private Sub rckOptions_Messages_Alerte_CheckBoxCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rckAffichage_Messages_Alerte.CheckBoxCheckChanged
        Action_Afficher_Alerte(rckAffichage_Messages_Alerte.Checked)
    End Sub

    Private Sub rckOptions_Vue_Globale_CheckBoxCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rckAffichage_Vue_Globale.CheckBoxCheckChanged
        Action_Afficher_VueGlobale(rckAffichage_Vue_Globale.Checked)
    End Sub

    Private Sub rckEchelle_Temps_Condenser_CheckBoxCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rckAffichage_Temps_Condenser.CheckBoxCheckChanged
        Action_Condenser_EchelleTemps(rckAffichage_Temps_Condenser.Checked)
    End Sub

    Private Sub rbtEchelle_Configurer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub rcbAffichage_Affichage_Selection_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles rcbAffichage_Affichage.Selection_Changed
        Dim blnGel As Boolean = False
        ' The change is ignored while the application is frozen, while the planning is closing, or
        ' while other processing is running, so changing the combo in code during those phases
        ' does not start a second refresh.
        If Not _Application_Gelee And Not _Planning_En_Cours_Fermeture And Not _blnTraitementEnCours Then
            ' The outer test has already ruled out a frozen application, so this branch always
            ' freezes and blnGel is always True on this path.
            If Not _Application_Gelee Then
                Formulaire_Geler_Application(True)
                blnGel = True
            End If

            _oBag.Progression.Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2141", "Actualisation de l'affichage")
            _oBag.Progression.Start()

            ' Selected_Value is passed as it stands, so the display mode follows the key stored on
            ' the combo item.
            Action_Changer_Affichage(rcbAffichage_Affichage.Selected_Value)

            ' The freeze is released before the progress window is stopped, which is the reverse
            ' of the order used in Action_Configurer_TempsTransition.
            If blnGel Then Formulaire_Geler_Application(False)
            _oBag.Progression.Stop()
        End If
    End Sub

    Private Sub rcbAffichage_Couleur_Selection_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles rcbAffichage_Couleur.Selection_Changed
        ' Uses the same three guards as the display combo, but with no freeze and no progress
        ' window around the colour change.
        If Not _Application_Gelee And Not _Planning_En_Cours_Fermeture And Not _blnTraitementEnCours Then Action_Changer_Couleur(rcbAffichage_Couleur.Selected_Value)
    End Sub

#End Region

#Region "Evenements planification"

    Private Sub rbtAide_Planification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtPlanification_Aide_Planification.Click
        ' Each planning toggle passes the button's checked state and then rebuilds the quick and
        ' planning menus, the same pair of menus rebuilt after a failed re-plan.
        Action_Changer_AideAlaPlanification(rbtPlanification_Aide_Planification.Checked)
        Configuration_Menu_Rapide()
        Configuration_Menu_Planification()
    End Sub

    Private Sub rbtPlanification_Sans_Calage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtPlanification_Sans_Calage.Click
        Action_Changer_Sans_Calage(rbtPlanification_Sans_Calage.Checked)
        Configuration_Menu_Rapide()
        Configuration_Menu_Planification()
    End Sub

    Private Sub rbtAide_Calage_Gauche_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtPlanification_Calage_Gauche.Click
        Action_Changer_CalageGauche(rbtPlanification_Calage_Gauche.Checked)
        Configuration_Menu_Rapide()
        Configuration_Menu_Planification()
    End Sub

    Private Sub rbtAide_Calage_Droite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtPlanification_Calage_Droite.Click
        Action_Changer_CalageDroite(rbtPlanification_Calage_Droite.Checked)
        Configuration_Menu_Rapide()
        Configuration_Menu_Planification()
    End Sub

    Private Sub rbtAide_Configurer_Dates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtPlanification_Configurer_Dates.Click
        _frmGantt.Action_Afficher_Formulaire_Dates()
    End Sub

    Private Sub rbtOrdonnancement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtPlanification_Ordonnancement.Click
        Action_Ordonnancer()
    End Sub

    Private Sub rbtHistogramme_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtPlanification_Histogramme.Click
        ' The histogram opens over all resources, with an empty resource name because no single
        ' resource is selected.
        Action_Afficher_Histogramme(ePorteeRessource.Toutes, "")
    End Sub

#End Region

#Region "Evenements statut"

    Private Sub rbt_Statut_Acces_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Statut_Acces.Click
        ' The status access button does one of two things depending on mode: in modification mode
        ' it saves in place, and in any other mode it refreshes from the stored data.
        If _oPlanning.ModeSaisie = eModeSaisie.Modification Then
            Planning_Enregistrer(False)
        Else
            Planning_Actualiser(False)
        End If
    End Sub

    Private Sub rbt_Statut_Notification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Statut_Notification.Click
        ' Clearing a notification empties both the visible text and the stored _strNotifications
        ' string, so they stay in step.
        rtxt_Statut_Notification.TextBoxText = String.Empty
        _strNotifications = String.Empty
        ' The process window is hidden only when it exists and is currently visible.
        If _frmProcessus IsNot Nothing AndAlso _frmProcessus.Visible Then _frmProcessus.Hide()
        ' The status tab goes back to the Normal state once its notifications have been cleared.
        rtb_Statut.Etat = eTabEtat.Normal
    End Sub

    Private Sub rbt_Statut_Basculer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Statut_Basculer.Click
        Action_Planning_Basculer()
    End Sub

    Private Sub rtxt_Statut_Notification_ClickImage(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtxt_Statut_Notification.ClickImage
        f_Affiche_Notification()
    End Sub

#End Region

#Region "Evenements donnees"

    Private Sub rbtDonnees_Jour_Type_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtCalendriers_Jour_Type.Click
        Action_Afficher_Jours_Type()
    End Sub

    Private Sub rbtDonnees_Semaines_Type_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtCalendriers_Semaines_Type.Click
        Action_Afficher_Semaines_Type()
    End Sub

    Private Sub rbtDonnees_Calendrier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtCalendriers_Divers.Click
        Action_Afficher_Calendriers_V2()
    End Sub

    Private Sub rbtDonnees_Ressources_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtDonnees_Ressources.Click
        Action_Lister_Ressources()
    End Sub

    Private Sub rbtDonnees_GroupeRessource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtDonnees_GroupeRessource.Click
        Action_Lister_Groupe_Ressources()
    End Sub

    Private Sub rbtDonnees_UniteOeuvres_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtDonnees_UniteOeuvres.Click
        Action_Lister_Unites_Oeuvre()
    End Sub

    Private Sub rbtDonnees_Operations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtDonnees_Operations.Click
        ' An empty string opens the operation list with no preset value.
        Action_Lister_Operations("")
    End Sub

    Private Sub rbtDonnees_Transition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtDonnees_Transition.Click
        ' Passes an empty resource name, the same value as the optional default, so the dialog
        ' opens with no particular resource preset.
        Action_Configurer_TempsTransition("")
    End Sub

    Private Sub rbtDonnees_Epuration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtDonnees_Epuration.Click
        Action_Afficher_Epuration()
    End Sub

    Private Sub rbtDonnees_Compatible_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtDonnees_Compatible.Click
        Action_Lister_Machines_Compatible()
    End Sub

#End Region

#Region "Evenements configuration"

    Private Sub rbtConfiguration_Entites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtConfiguration_Entites.Click
        Action_Configurer_Entites()
    End Sub

    Private Sub rbtConfiguration_Technique_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtConfiguration_Technique.Click
        Action_Configurer_Elements()
    End Sub

    Private Sub rbtConfiguration_Zone_Libre_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub rbtConfiguration_Affichage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtConfiguration_Affichage.Click
        Action_Configurer_ModesAffichage()
    End Sub

    Private Sub rbtConfiguration_Echelles_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub rbtConfiguration_Utilisateurs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtConfiguration_Utilisateurs.Click
        Dim frm As New frmListeUtilisateur(_oBag, _oPlanning)
        ' The user list always opens in modification mode, and its dialog result is not checked.
        frm.Formulaire_Configurer(eModeSaisie.Modification)
        frm.ShowDialog(Me)
        ' The planning's user list is reloaded and the quick menu rebuilt after the dialog closes,
        ' whatever button was used to close it.
        _oPlanning.RechargeListe_Utilisateurs()
        Configuration_Menu_Rapide()
        frm.Dispose()
        frm = Nothing
    End Sub

#End Region

End Class
