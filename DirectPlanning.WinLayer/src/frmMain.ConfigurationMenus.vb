' Sets the visibility, enabled state, checked state, labels and icons of the ribbon's File, Home,
' Edit, Display and Planning controls to match the form's current state. Each Sub reads the form
' flags Planning_Ouvert, Planning_Consultation and Planning_Restreint, then refines the result
' using the open planning (_oPlanning): its type, input mode, current user's access level and
' registry settings. Localized labels come from _oBag.Local. In the shown code, _oPlanning is only
' read once Planning_Ouvert is known to be true, so these Subs can also run with no planning open.
' Within each Sub, later assignments override earlier ones, so the order of the blocks decides the
' final state.
#Region "Imports"

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.RibbonHelpers

Imports CalreVo.Kernel
Imports CalreVo.Data
Imports CalreVo.Win.CoreControls
Imports CalreVo.Win.DateControls
Imports CalreVo.Win.DataControls
Imports CalreVo.Win.Calendar
Imports CalreVo.Win.ResourceControls
Imports CalreVo.Win.TaskControls

Imports CalreVo.DirectPlanning.Kernel

#End Region
Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region "Attributs"
#Region "Déclarations"

#End Region

#Region "Membres"


#End Region

#End Region

#Region "Configuration_Menus"
#Region "Sub_Configuration_Menu_Fichier"
  Sub Configuration_Menu_Fichier()

    ' The status panel can only be used while a planning is open.
    rpl_Statut_Statut.Enabled = Planning_Ouvert

    'Visible
    rbtMenu_Signaler.Visible = True
    ' Default visibility for the open-planning case; the branches below hide or restore individual
    ' buttons.
    rbtMenu_Importer.Visible = True
    rbtMenu_Nouveau.Visible = True
    rbtMenu_Enregistrer.Visible = True
    rbtMenu_Basculer.Visible = True
    rbtMenu_Enregistrer_Sous.Visible = True
    rbtMenu_Signaler.Visible = True
    rbtMenu_Actualiser.Visible = False

    rpl_Statut_Actions.Visible = True

    ' The branches are checked in order: no planning, then read-only consultation without
    ' restriction, then restricted mode, then edit mode.
    If Not Planning_Ouvert Then
      rbtMenu_Signaler.Visible = False
      rbtMenu_Importer.Visible = False
      rbtMenu_Enregistrer.Visible = False
      rbtMenu_Basculer.Visible = False
      rbtMenu_Enregistrer_Sous.Visible = False
      rbt_Statut_Importer.Visible = False
      rbt_Statut_Journal.Visible = False
      rbt_Statut_Signaler.Visible = False
      rpl_Statut_Actions.Visible = False
      rbtMenu_Actualiser.Visible = False
      rbtMenu_Raccourci.Visible = False

    ElseIf Planning_Consultation And Not Planning_Restreint Then
      rbtMenu_Signaler.Visible = False
      rbtMenu_Importer.Visible = False
      rbtMenu_Enregistrer.Visible = False
      rbtMenu_Basculer.Visible = False
      ' In consultation, only users at publication level keep "Save as".
      rbtMenu_Enregistrer_Sous.Visible = _
       _oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.NAU_PUBLICATION
      rbt_Statut_Importer.Visible = False
      rbt_Statut_Journal.Visible = False
      rbt_Statut_Signaler.Visible = False
      ' Advanced-management and publication users may switch back to edit mode, so the switch
      ' buttons are relabelled and given the "modification" icon. Anyone else loses the whole
      ' status action panel.
      If Planning_Ouvert AndAlso (_oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.NAU_GESTION_AVANCEE OrElse _oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAccesUtilisateur.NAU_PUBLICATION) Then
        rbtMenu_Basculer.Visible = True
        rbt_Statut_Basculer.Visible = True
        rbt_Statut_Basculer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2107", "Basculer en mode modification")
        rbt_Statut_Basculer.SmallImage = My.Resources.Images.fichier_mode_modif16
        rbtMenu_Basculer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2107", "Basculer en mode modification")
        rbtMenu_Basculer.SmallImage = My.Resources.Images.fichier_mode_modif16
      Else
        rpl_Statut_Actions.Visible = False
      End If
      rbtMenu_Actualiser.Visible = True
    ElseIf Planning_Restreint Then
      rbtMenu_Signaler.Visible = True
      rbt_Statut_Signaler.Visible = True
      rbt_Statut_Importer.Visible = False
      rbt_Statut_Journal.Visible = False
      rbt_Statut_Basculer.Visible = False
      rbtMenu_Enregistrer.Visible = False
      rbtMenu_Enregistrer_Sous.Visible = False
      rbtMenu_Basculer.Visible = False
      rbtMenu_Importer.Visible = False
      rbtMenu_Actualiser.Visible = True
      Configuration_Menu_Apres_Tache()
    ElseIf Not Planning_Consultation Then
      ' Planning_Consultation and Planning_Restreint are both false in this branch, so the test
      ' reduces to: the planning is not file-based and the registry import key allows import.
      rbtMenu_Importer.Visible = Not ((Planning_Consultation OrElse Planning_Restreint) OrElse _oPlanning.FileInfo.Est_Fichier) AndAlso _oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.CsrPlanning, SysRegistre.eSousChapitreSysRegistre_General.CsrGeneralStart, SysRegistre.eCleSysRegistre_Import.CsrImportAutorise)
      ' The status import and journal buttons share the same registry import key, so they appear
      ' or disappear together.
      rbt_Statut_Importer.Visible = _oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.CsrPlanning, SysRegistre.eSousChapitreSysRegistre_General.CsrGeneralStart, SysRegistre.eCleSysRegistre_Import.CsrImportAutorise)
      rbt_Statut_Journal.Visible = _oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.CsrPlanning, SysRegistre.eSousChapitreSysRegistre_General.CsrGeneralStart, SysRegistre.eCleSysRegistre_Import.CsrImportAutorise)
      rbt_Statut_Basculer.Visible = True
      rbt_Statut_Signaler.Visible = False
      rbtMenu_Signaler.Visible = False
      rbtMenu_Actualiser.Visible = False
      ' Switching to consultation from the File menu needs at least advanced-management access,
      ' tested through Test_Niveau_Acces.
      rbtMenu_Basculer.Visible = _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.NAU_GESTION_AVANCEE)
      rbt_Statut_Basculer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2108", "Basculer en mode consultation")
      rbt_Statut_Basculer.SmallImage = My.Resources.Images.fichier_mode_consult16
      rbtMenu_Basculer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2108", "Basculer en mode consultation")
      rbtMenu_Basculer.SmallImage = My.Resources.Images.fichier_mode_consult16
    End If
    ' Runs after the branches so it overrides them. File-based plannings, and plannings still in
    ' MSA_INIT input mode, never show the switch button or the status action panel.
    If Planning_Ouvert _
    AndAlso (_oPlanning.FileInfo.Est_Fichier OrElse _oPlanning.ModeSaisie = eModeSaisie.MSA_INIT) Then
      rbtMenu_Basculer.Visible = False
      rpl_Statut_Actions.Visible = False
    End If

    ' In modification input mode, the save, save-as, new and import entries are enabled. The
    ' import entry ends up enabled whenever Planning_Ouvert is true, because the later assignment
    ' replaces the earlier one.
    If Planning_Ouvert AndAlso _oPlanning.ModeSaisie = eModeSaisie.MSA_MODIF Then
      rbtMenu_Importer.Enabled = Not (Planning_Consultation OrElse Planning_Restreint) AndAlso _oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.CsrPlanning, SysRegistre.eSousChapitreSysRegistre_General.CsrGeneralStart, SysRegistre.eCleSysRegistre_Import.CsrImportAutorise)
      rbtMenu_Nouveau.Enabled = True
      rbtMenu_Enregistrer.Enabled = Planning_Ouvert
      rbtMenu_Enregistrer_Sous.Enabled = Planning_Ouvert
      rbtMenu_Importer.Enabled = Planning_Ouvert
    End If

    ' The shortcut button is hidden only by the no-planning branch, so it has to be restored once
    ' a planning is open.
    If Planning_Ouvert Then
      rbtMenu_Raccourci.Visible = True
    End If

    rbtMenu_Fermer.Enabled = Planning_Ouvert
    rbtMenu_Impression_Configuration.Enabled = Planning_Ouvert
    rbtMenu_Impression_Apercu.Enabled = Planning_Ouvert
    rbtMenu_Imprimer.Enabled = Planning_Ouvert
    rbtMenu_Proprietes_Planning.Enabled = Planning_Ouvert

    ' These entries do not depend on a planning and are enabled in every state.
    rbtMenu_Options.Enabled = True
    rbtMenu_Ouvrir.Enabled = True
    rbtMenu_Quitter.Enabled = True
    rbtMenu_Recents.Enabled = True
    rbtMenu_Aide.Enabled = True

  End Sub
#End Region

#Region "Sub_Configuration_Menu_Accueil"
  Sub Configuration_Menu_Accueil()

    ' Whole Home groups follow Planning_Ouvert; individual buttons are refined below.
    rpl_Accueil_Aller.Enabled = Planning_Ouvert
    rpl_Accueil_Modes.Enabled = Planning_Ouvert
    rpl_Accueil_Recherche.Enabled = Planning_Ouvert
    rpl_Accueil_Echelle.Enabled = Planning_Ouvert
    rpl_Accueil_Criteres_Rapides.Enabled = Planning_Ouvert
    rbtAccueil_Sous_Diagramme.Enabled = Planning_Ouvert
    rbtAccueil_Mise_Evidence.Enabled = Planning_Ouvert

    If Planning_Ouvert Then
      rbtAccueil_Echelle_1.Enabled = True
      rbtAccueil_Echelle_2.Enabled = True
      rbtAccueil_Echelle_3.Enabled = True
      rbtAccueil_Echelle_4.Enabled = True
      rbtAccueil_Echelle_5.Enabled = True
      rbtAccueil_Aller_A.Enabled = True
      rbtAccueil_Aller_Debut.Enabled = True
      rbtAccueil_Aller_Fin.Enabled = True
      rbtAccueil_Aller_Debut.Visible = True
      rbtAccueil_Aller_Fin.Visible = True
      rbtAccueil_Gestion_Listes.Enabled = True

      rbtAccueil_Liste1.Visible = True

      ' Task and link creation modes are blocked in consultation and in restricted mode.
      rbtAccueil_ModeCreation_Lien.Enabled = Not (Planning_Consultation Or Planning_Restreint)
      rbtAccueil_ModeCreation_Tache.Enabled = Not (Planning_Consultation Or Planning_Restreint)
      rbtAccueil_ModeSelection.Enabled = True
      ' Search and selection navigation start disabled here.
      rbtAccueil_Recherche.Enabled = False
      rbtAccueil_Selection_Premier.Enabled = False
      rbtAccueil_Selectionner.Enabled = False
      rbtAccueil_Selectionner_Dernier.Enabled = False
      rbtAccueil_Selectionner_Precedent.Enabled = False
      rbtAccueil_Selectionner_Suivant.Enabled = False


      ' These overwrite the earlier Enabled = Planning_Ouvert, so an open planning leaves both
      ' toggles disabled at this point.
      rbtAccueil_Mise_Evidence.Enabled = False
      rbtAccueil_Sous_Diagramme.Enabled = False
      ' Task calendars have no links. The link-creation button is blanked with empty text and an
      ' empty 16x16 bitmap, and the planning-range and "finish tasks" buttons are hidden. Other
      ' planning types get the localized label and the link icon back.
      If _oPlanning.Type_Planning = eTypePlanning.CalendrierTaches Then
        rbtAccueil_ModeCreation_Lien.Enabled = False
        rbtAccueil_ModeCreation_Lien.Text = String.Empty
        rbtAccueil_ModeCreation_Lien.SmallImage = New Bitmap(16, 16)
        rbtAller_Debut_Planification.Visible = False
        rbtAller_Fin_Planification.Visible = False
        rbt_Terminer_Taches.Visible = False
      Else
        rbtAccueil_ModeCreation_Lien.Text = _oBag.Local.GetText(My.Resources.ID_RES, rbtAccueil_ModeCreation_Lien.Code_Localisation, "Création de liens")
        rbtAccueil_ModeCreation_Lien.SmallImage = My.Resources.Images.mode_lien16
        rbtAller_Debut_Planification.Visible = True
        rbtAller_Fin_Planification.Visible = True
        rbt_Terminer_Taches.Visible = True
      End If
    Else
      ' With no planning, both toggles are unchecked so that none stays pressed for the next
      ' planning. The planning buttons are made visible again, ready for a non-task-calendar
      ' planning.
      rbtAccueil_Sous_Diagramme.Checked = False
      rbtAccueil_Mise_Evidence.Checked = False
      rbtAller_Debut_Planification.Visible = True
      rbtAller_Fin_Planification.Visible = True
      rbt_Terminer_Taches.Visible = True
    End If

    ' Evaluated whether or not a planning is open. Scheduling and unscheduling need full edit
    ' rights, while finishing tasks is blocked only in consultation and stays allowed in
    ' restricted mode.
    rbt_Planifier_Taches.Enabled = Not (Planning_Consultation Or Planning_Restreint)
    rbt_Deplanifier_Taches.Enabled = Not (Planning_Consultation Or Planning_Restreint)
    rbt_Terminer_Taches.Enabled = Not (Planning_Consultation)
  End Sub
#End Region

#Region "Configuration_Menu_Edition"
  Sub Configuration_Menu_Edition()

    ' Edit groups follow Planning_Ouvert; individual buttons are refined below.
    rpl_Edition_Action_Tache.Enabled = Planning_Ouvert
    rpl_Edition_Edition.Enabled = Planning_Ouvert

    rpl_Edition_Selection_Deplacement.Enabled = Planning_Ouvert

    rbtEdition_Creer_Tache.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)
    ' In read-only modes, the detail button is relabelled as a plain "task detail" view.
    If Planning_Consultation OrElse Planning_Restreint Then
      rbtEdition_Detail_Tache.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1619", "Détail de la tâche")
    End If
    ' Clipboard, move, duplicate, postpone and extend-selection actions start disabled in every
    ' state here.
    rbtEdition_Copier.Enabled = False
    rbtEdition_Couper.Enabled = False
    rbtEdition_Coller.Enabled = False
    rbtEdition_Deplacer_Vers_Machine.Enabled = False
    rbtEdition_Dupliquer.Enabled = False
    rbtEdition_Reporter_A.Enabled = False
    rbtEdition_Etendre_selection.Enabled = False

    If Planning_Ouvert Then
      rbtEdition_Caler_A_Droite.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)
      rbtEdition_Caler_A_Gauche.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)

      ' Whatever the planning-aid and alignment settings, both alignment buttons end disabled at
      ' this stage.
      If _oPlanning.SysRegistre.Mode_Aide_Planification Then
        If Not (_oPlanning.SysRegistre.Mode_Calage_Gauche Or _oPlanning.SysRegistre.Mode_Calage_Droite) Then
          rbtEdition_Caler_A_Droite.Enabled = False
          rbtEdition_Caler_A_Gauche.Enabled = False
        Else
          rbtEdition_Caler_A_Droite.Enabled = False
          rbtEdition_Caler_A_Gauche.Enabled = False
        End If
      Else
        rbtEdition_Caler_A_Droite.Enabled = False
        rbtEdition_Caler_A_Gauche.Enabled = False
      End If

      rbtEdition_Detail_Tache.Enabled = False
      ' The marker button appears only if at least one current (non-deleted) CONFIG_MARQUEUR row
      ' has a label that is non-blank after trimming. For example, rows labelled "  " and "" alone
      ' keep it hidden.
      If _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("TRIM(LABEL_MARQUEUR) <> ''", "", DataViewRowState.CurrentRows).Length > 0 Then
        rbtEdition_Marqueurs.Visible = True
      Else
        rbtEdition_Marqueurs.Visible = False
      End If
      rbtEdition_Marqueurs.Enabled = False
      rbtEdition_Planifier_Liste.Enabled = False
      rbtEdition_Subdiviser.Enabled = False
      rbtEdition_Supprimer.Enabled = False
      rbtEdition_Terminer_Liste.Enabled = False
      rbtEdition_Verrouiller_Liste.Enabled = False
      rbtEdition_Autres_Actions_Liste.Enabled = False

      ' Selection and quick-criteria setup run only when a planning is open, because both depend
      ' on it.
      Configuration_Menu_Charger_Selection()
      Configuration_Menu_Charger_Criteres_Rapides()

      If _oPlanning.Type_Planning = eTypePlanning.CalendrierMachines Then
        rbtEdition_Deplacer_Vers_Machine.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2109", "Déplacer vers machine")
      Else
        ' For non-machine plannings, the resource name read from the registry fills the '%1'
        ' placeholder of the localized "move to" label.
        rbtEdition_Deplacer_Vers_Machine.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1629", "Déplacer vers '%1'", _oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.CsrPlanning, SysRegistre.eSousChapitreSysRegistre_General.CsrGeneralRessource, SysRegistre.eCleSysRegistre_Ressource.CsrRestriceNomRessource))
      End If

      ' Task calendars hide subdivision and list finishing. The separator after the action group
      ' is shown only while the marker button is visible, so no separator is left standing alone.
      If _oPlanning.Type_Planning = eTypePlanning.CalendrierTaches Then
        rbtEdition_Subdiviser.Visible = False
        rbtEdition_Autres_Actions_Liste.Visible = False
        If Not rbtEdition_Marqueurs.Visible Then
          rbsEdition_Action_Tache_Separator_2.Visible = False
        Else
          rbsEdition_Action_Tache_Separator_2.Visible = True
        End If
        rbtEdition_Terminer_Liste.Visible = False
      Else
        rbtEdition_Subdiviser.Visible = True
        rbtEdition_Autres_Actions_Liste.Visible = False
        rbsEdition_Action_Tache_Separator_2.Visible = True
        rbtEdition_Terminer_Liste.Visible = True
      End If
    End If

  End Sub
#End Region

#Region "Configuration_Menu_Coller"
  Sub Configuration_Menu_Coller()
    ' Paste is allowed only when the planning can be edited.
    rbtEdition_Coller.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)
  End Sub
#End Region

#Region "Sub_Configuration_Menu_Affichage"
  Sub Configuration_Menu_Affichage()

    rpl_Affichage_Modes.Enabled = Planning_Ouvert
    rpl_Affichage_Options.Enabled = Planning_Ouvert
    rpl_Affichage_Affichage.Enabled = Planning_Ouvert
    rcbAffichage_Affichage.Enabled = Planning_Ouvert
    rcbAffichage_Couleur.Enabled = Planning_Ouvert
    rckAffichage_Liens_Directs.Enabled = Planning_Ouvert
    ' Direct links are meaningless for task calendars, so the check box is hidden for them. With
    ' no planning it stays visible but disabled.
    If Planning_Ouvert AndAlso _oPlanning.Type_Planning = eTypePlanning.CalendrierTaches Then
      rckAffichage_Liens_Directs.Visible = False
    Else
      rckAffichage_Liens_Directs.Visible = True
    End If
    rckAffichage_Messages_Alerte.Enabled = Planning_Ouvert
    rckAffichage_Temps_Condenser.Enabled = Planning_Ouvert
    rckAffichage_Vue_Globale.Enabled = Planning_Ouvert

  End Sub
#End Region

#Region "Sub_Configuration_Menu_Planification"
  Sub Configuration_Menu_Planification()

    ' Becomes true only for users at publication level; it is one way to reach the scheduling
    ' group.
    Dim bTempDroitCalcul As Boolean = False

    rpl_Planification_Aide.Enabled = Planning_Ouvert
    rpl_Planification_Histogramme.Enabled = Planning_Ouvert
    rpl_Planification_Ordonnancement.Enabled = Planning_Ouvert

    If Planning_Ouvert Then
      ' Relies on the access-level enum order: any level at or below NAU_CONSULTATION hides the
      ' whole Planning tab, as does a task calendar.
      If _oPlanning.Type_Planning = eTypePlanning.CalendrierTaches OrElse _
        _oPlanning.Utilisateur_Courant.Niveau_Acces <= eNiveauAccesUtilisateur.NAU_CONSULTATION Then
        rtb_Planification.Visible = False
      Else
        rtb_Planification.Visible = True
        bTempDroitCalcul = _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.NAU_PUBLICATION)

        rbtPlanification_Aide_Planification.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)
        ' The checked state is synced from the registry only when the button is usable; otherwise
        ' it keeps its previous value.
        If rbtPlanification_Aide_Planification.Enabled Then
          rbtPlanification_Aide_Planification.Checked = _oPlanning.SysRegistre.Mode_Aide_Planification
        End If
        ' The alignment choices depend on planning aid being checked and on edit rights.
        rbtPlanification_Sans_Calage.Enabled = Not (Planning_Consultation OrElse Planning_Restreint) AndAlso _
          rbtPlanification_Aide_Planification.Checked
        rbtPlanification_Calage_Droite.Enabled = Not (Planning_Consultation OrElse Planning_Restreint) AndAlso _
          rbtPlanification_Aide_Planification.Checked
        rbtPlanification_Calage_Gauche.Enabled = Not (Planning_Consultation OrElse Planning_Restreint) AndAlso _
          rbtPlanification_Aide_Planification.Checked
        rbtPlanification_Configurer_Dates.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)
        rbtPlanification_Histogramme.Enabled = True
        ' Scheduling is offered only for machine calendars with a licence that allows it. The user
        ' also needs publication level or the scheduling role.
        rpl_Planification_Ordonnancement.Visible = _oPlanning.Type_Planning = eTypePlanning.CalendrierMachines AndAlso _oBag.Licence.Ordonnancement AndAlso (bTempDroitCalcul OrElse _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.ordonnancementPlanning))
        rtb_Planification.Visible = True
        rbtPlanification_Ordonnancement.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)

        ' Turns the two registry flags into one checked choice. If both are false, "no alignment"
        ' is checked. Otherwise left alignment wins over right: Gauche=True, Droite=True gives
        ' left checked and right unchecked. Right alignment alone disables the scheduling group.
        ' Left alignment or no alignment enables it again, unless in consultation or restricted
        ' mode.
        If rbtPlanification_Aide_Planification.Checked Then

          rbtPlanification_Sans_Calage.Checked = Not (_oPlanning.SysRegistre.Mode_Calage_Gauche Or _oPlanning.SysRegistre.Mode_Calage_Droite)
          If Not rbtPlanification_Sans_Calage.Checked Then
            rbtPlanification_Calage_Gauche.Checked = _oPlanning.SysRegistre.Mode_Calage_Gauche
            If Not rbtPlanification_Calage_Gauche.Checked Then
              rbtPlanification_Calage_Droite.Checked = _oPlanning.SysRegistre.Mode_Calage_Droite
              rpl_Planification_Ordonnancement.Enabled = False
            Else
              rbtPlanification_Calage_Droite.Checked = False
              rpl_Planification_Ordonnancement.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)
            End If
          Else
            rbtPlanification_Calage_Gauche.Checked = False
            rbtPlanification_Calage_Droite.Checked = False
            rpl_Planification_Ordonnancement.Enabled = Not (Planning_Consultation OrElse Planning_Restreint)
          End If
        Else
          ' Without planning aid, no alignment choice is usable.
          rbtPlanification_Sans_Calage.Enabled = False
        End If
      End If
    End If

  End Sub
#End Region
#End Region


End Class
