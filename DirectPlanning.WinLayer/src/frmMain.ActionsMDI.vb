Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Threading
Imports CalreVo.Kernel
Imports Winforms.Components
Imports NETRONIC.XGantt
Imports DirectPlanning.WinLayer.Formulaire
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppLayer.Sauvegarde_Lot

Partial Public Class frmMain
    Inherits RibbonForm

#Region "déclarations"

#End Region 'DECLARATIONS

#Region "MENUS"

#Region "Menus ruban"

    ''' <summary>
    ''' The modification list is cleared last, after the Gantt has been updated, so the next update
    ''' starts from an empty list.
    ''' </summary>
    Public Sub MDI_Finir_Chargement_Planning()
        _frmGantt.Formulaire_Finir_Chargement()
        DirectCast(_frmGantt, frmGantt).Formulaire_Mettre_A_Jour_Taches_Modifiees()
        _oPlanning.ClearColModifTache()
    End Sub 'MDI_Finir_Chargement_Planning

    Private Sub MDI_Mettre_A_Jour_Titre()

        Dim strNomFichier As String = ""

        If (Not (_oPlanning Is Nothing)) Then
            If _oPlanning.Est_Ouvert Then
                ' The title comes from the registry on every call. With no open planning the
                ' window title becomes an empty string.
                _oPlanning.FileInfo.Nom_Courant = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Informations, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Titre)

                strNomFichier = _oPlanning.FileInfo.Nom_Courant

                If _oPlanning.Planning_Demonstration Then
                    strNomFichier += " - " & _oLocal.GetText(My.Resources.ID_RES, "_#2147", "Planning de démonstration")
                End If
            End If
        End If

        If Not _frmGantt Is Nothing Then
            _frmGantt.Text = strNomFichier
        End If

    End Sub 'MDI_Mettre_A_Jour_Titre

    ''' <summary>Met à jour les menus concernant la gestion des tâches.</summary>
    ''' <param name="p_Actif">True - Activer les menus. False - Désactiver les menus.</param>
    ''' <remarks></remarks>
    Public Sub Menu_Ruban_Selection_Tache_Unique(ByVal p_Actif As Boolean)

        ' Every path must reach ResumeUpdating at the end, so no early exit may be added between
        ' the two calls.
        ribMain.SuspendUpdating()

        rbtEdition_Etendre_selection.Enabled = p_Actif
        rbtEdition_Detail_Tache.Enabled = p_Actif
        rbtEdition_Marqueurs.Enabled = p_Actif

        ' Next and previous are only forced off here. When enabling, Configuration_Menu_Parcourir
        ' decides them.
        If p_Actif = False Then
            rbtAccueil_Selectionner_Suivant.Enabled = False
            rbtAccueil_Selectionner_Precedent.Enabled = False
        End If

        ' Les menus sont différents pour le niveau Ordonnancement.
        If (Not (_oPlanning Is Nothing)) AndAlso _oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAcces.Ordonnancement Then
            rbtEdition_Marqueurs.Enabled = p_Actif

            If p_Actif = True Then
                ' ===== Configuration des marqueurs =====
                Configuration_Menu_Checker_Marqueurs()
            End If

            ' For the Ordonnancement level, Terminer gets the caller's value before consultation
            ' mode can lower it. The assignment further down skips this level, so this value
            ' stands.
            rbtEdition_Terminer_Liste.Enabled = p_Actif
        End If

        ' ===== Configuration du menu Déplacer vers Machine =====
        If Not _frmGantt Is Nothing Then
            ' False marks a single selection. The multiple-selection handler passes True.
            _frmGantt.MenusRibbonsDeplacerVers_Configurer(rbtEdition_Deplacer_Vers_Machine, False, 0)
        End If

        ' ===== Configuration des menus Parcourir =====
        Configuration_Menu_Parcourir(False)

        ' Si le mode SAISIE n'est pas actif les menus sont désactivés.
        If _oPlanning Is Nothing OrElse _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
            ' From here p_Actif is lowered in steps. Commands set above keep the caller's value,
            ' those below also follow consultation mode, and those after the lock check also
            ' follow that check. Moving an assignment across a step changes its rule.
            p_Actif = False
        End If

        rbtEdition_Verrouiller_Liste.Enabled = p_Actif

        ' ===== Configuration des menus Caler à et Caler à DateFin =====
        If rbtPlanification_Aide_Planification.Checked = True _
            AndAlso rbtPlanification_Calage_Gauche.Checked = False _
                AndAlso rbtPlanification_Calage_Droite.Checked = False Then

            ' Align-left and align-right are offered only when planning aid is checked and neither
            ' alignment mode is active. Otherwise they are always off.
            rbtEdition_Caler_A_Gauche.Enabled = p_Actif
            rbtEdition_Caler_A_Droite.Enabled = p_Actif

        Else
            rbtEdition_Caler_A_Gauche.Enabled = False
            rbtEdition_Caler_A_Droite.Enabled = False
        End If

        ' === Configuration des marqueurs ===
        Configuration_Menu_Checker_Marqueurs()

        ' Every other level, and the case with no planning, gets Terminer with the consultation
        ' rule applied.
        If _oPlanning Is Nothing OrElse _oPlanning.Utilisateur_Courant.Niveau_Acces <> eNiveauAcces.Ordonnancement Then
            rbtEdition_Terminer_Liste.Enabled = p_Actif
        End If

        rbtEdition_Dupliquer.Enabled = p_Actif
        rbtEdition_Copier.Enabled = p_Actif
        rbtEdition_Supprimer.Enabled = p_Actif

        ' Si la tache est verouillée alors on ne peut pas la subdiviser
        If Not _frmGantt Is Nothing AndAlso _
            Not IsNothing(_frmGantt.getCurrent_Tache) AndAlso _
            _frmGantt.getCurrent_Tache.FLAG_TACHE_VERROUILLEE Then

            ' A locked current task disables only the commands assigned after this point.
            ' Duplicate, copy and delete were set above and stay available.
            p_Actif = False
        End If

        rbtEdition_Subdiviser.Enabled = p_Actif
        rbtEdition_Autres_Actions_Liste.Enabled = p_Actif
        rbtEdition_Couper.Enabled = p_Actif
        rbtEdition_Planifier_Liste.Enabled = p_Actif
        rbtEdition_Reporter_A.Enabled = p_Actif

        rbtEdition_Deplacer_Vers_Machine.Enabled = p_Actif

        ribMain.ResumeUpdating(True)

    End Sub 'Menu_Ruban_Selection_Tache_Unique


    ''' <summary>Met à jour les menus concernant la gestion de plusieurs tâches.</summary>
    ''' <param name="p_Actif">True - Activer les menus. False - Désactiver les menus.</param>
    ''' <remarks></remarks>
    Public Sub Menu_Ruban_Selection_Tache_Multiple(ByVal p_Actif As Boolean)
        ' Must stay paired with ResumeUpdating at the end of the method.
        ribMain.SuspendUpdating()

        ' ===== Configuration du menu Déplacer vers Machine =====
        If Not _frmGantt Is Nothing Then
            _frmGantt.MenusRibbonsDeplacerVers_Configurer(rbtEdition_Deplacer_Vers_Machine, True, 0)
        End If

        ' ===== Configuration des menus Parcourir =====
        Configuration_Menu_Parcourir(False)

        ' Si le mode SAISIE n'est pas actif les menus sont désactivés.
        If _oPlanning Is Nothing OrElse _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
            p_Actif = False
        End If

        rbtEdition_Copier.Enabled = p_Actif
        rbtEdition_Dupliquer.Enabled = p_Actif
        rbtEdition_Verrouiller_Liste.Enabled = p_Actif
        rbtEdition_Terminer_Liste.Enabled = p_Actif

        ' A locked node anywhere in the selection blocks cut, delete, plan and postpone. Copy,
        ' duplicate, lock and terminate were assigned before this check.
        If Not _frmGantt Is Nothing AndAlso _frmGantt.Selection_Contient_Noeud_Verrou() = True Then
            p_Actif = False
        End If

        rbtEdition_Couper.Enabled = p_Actif
        rbtEdition_Supprimer.Enabled = p_Actif
        rbtEdition_Planifier_Liste.Enabled = p_Actif
        rbtEdition_Reporter_A.Enabled = p_Actif

        ' Detail and markers apply to one task only, so they are off for any multiple selection
        ' whatever p_Actif is.
        rbtEdition_Detail_Tache.Enabled = False
        rbtEdition_Marqueurs.Enabled = False

        ribMain.ResumeUpdating(True)

    End Sub 'Menu_Ruban_Selection_Tache_Multiple

#End Region 'Menus Ruban

#End Region ' === MENUS ===

#Region "GESTION DES MARGUEURS"

#End Region ' === GESTION DES MARQUEURS ===

#Region "ACTIONS"

#Region "Actions sur le formulaire MDI"

    Private Sub Action_Configurer_Impression()

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_Configurer_Impression()
            _frmGantt.Gantt.Focus()
        End If

    End Sub 'Action_Configurer_Impression

    Private Sub Action_Imprimer(ByVal p_Apercu As Boolean)

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_Imprimer(p_Apercu)
            _frmGantt.Gantt.Focus()
        End If

    End Sub 'Action_Imprimer

    Private Sub Action_Copier()

        ' A restricted planning blocks copy, cut and paste. Delete is also blocked in consultation
        ' mode.
        If Planning_Restreint() Then Exit Sub

        ' Seulement sur la GANTT (PAS SUR DES CTRL DE SAISIE);
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_Nodes_Copier()
            _frmGantt.Gantt.Focus()
        End If

    End Sub 'Action_Copier

    Private Sub Action_Couper()

        If Planning_Restreint() Then Exit Sub

        ' Seulement sur la GANTT (PAS SUR DES CTRL DE SAISIE);
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            ' Cut is a copy followed by a delete. The copy must run first so it still sees the
            ' selected nodes.
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_Nodes_Copier()
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_Nodes_Supprimer(True)
            _frmGantt.Gantt.Focus()
        End If

    End Sub 'Action_Couper

    Private Sub Action_Coller()

        If Planning_Restreint() Then Exit Sub

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_Nodes_Coller()
            _frmGantt.Gantt.Focus()
        End If

    End Sub 'Action_Coller

    Public Sub Action_Supprimer()
        ' Seulement sur la GANTT  (PAS SUR DES CTRL DE SAISIE);

        If Planning_Restreint() Or Planning_Consultation() Then Exit Sub

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_Nodes_Supprimer(False)
            _frmGantt.Gantt.Focus()
        End If

        ' The menus are refreshed even when the active child is not the Gantt.
        Configuration_Menu_Fichier()
        Configuration_Menu_Rapide()

    End Sub 'Action_Supprimer

    Public Sub Action_SelectionnerTout()
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_SelectionnerTout(True)
        End If
    End Sub 'Action_SelectionnerTout

    Public Sub Action_DeselectionnerTout()

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_SelectionnerTout(False)
            _frmGantt.Gantt.Focus()
        End If

    End Sub 'Action_DeselectionnerTout

    Public Sub Action_Selectionner_Tache(ByVal p_Id_Tache As Integer, ByVal p_Centrer As Boolean)

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_SelectionnerNoeud(p_Id_Tache, p_Centrer)
            _frmGantt.Gantt.Focus()
        End If

    End Sub 'Action_Selectionner_Tache

    Public Sub Action_Selectionner_Liste_Taches(ByVal p_Liste As List(Of ListElementsEvidence))

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_SelectionnerListe()
            _frmGantt.Gantt.Focus()
        End If

    End Sub 'Action_Selectionner_Liste_Taches

    ''' <summary>
    ''' Demande si le mode de recherche est actif et met les tâches demandés par le formulaire de recherche en évidence.
    ''' </summary>
    ''' <param name="p_MettreEnEvidence">True - Mettre en évidence. False - Ne pas mettre en évidence</param>
    ''' <param name="p_Filtrer">True - Filtrer. False - Ne pas filtrer.</param>
    ''' <remarks>Sont filtrées les tâches à filtrer, les tâches fermées étant filtrées selon le choix.</remarks>
    Public Sub Action_Mettre_En_Evidence_Recherche(ByVal p_MettreEnEvidence As Boolean, ByVal p_Filtrer As Boolean)
        ' Par défaut le contexte est affiché.
        Dim intContexte As Integer

        ' -1 stands for no context selected. Integer.Parse throws if Selected_Value is not
        ' numeric.
        If IsNothing(rbcAccueil_Contexte.Selected_Item) Then
            intContexte = -1
        Else
            intContexte = Integer.Parse(rbcAccueil_Contexte.Selected_Value)
        End If

        ' Si on est pas sur la vue recherche, on passe dessus.
        If intContexte <> CInt(eCleCriteresRapides.VueRecherche_Evidence) Then
            rbcAccueil_Contexte.Selected_Value = CInt(eCleCriteresRapides.VueRecherche_Evidence)
        End If

        ' Si les cases à cocher ne sont pas à l'état demandé, on les coche.
        If rbtAccueil_Mise_Evidence.Checked <> p_MettreEnEvidence Then
            ' The click handler is called directly with Nothing for sender and arguments, so it
            ' must not use them. It runs only when the state actually changes.
            rbtAccueil_Mise_Evidence.Checked = p_MettreEnEvidence
            rbtMise_Evidence_Click(Nothing, Nothing)
        End If

        If rbtAccueil_Sous_Diagramme.Checked <> p_Filtrer Then
            rbtAccueil_Sous_Diagramme.Checked = p_Filtrer
            rbtAccueil_Sous_Diagramme_Click(Nothing, Nothing)
        End If

        f_Positionne_Contexte(eCleCriteresRapides.VueRecherche_Evidence)

        _frmGantt.Gantt.Focus()
    End Sub 'Action_Mettre_En_Evidence_Recherche

    ''' <summary>
    ''' Demande si le mode de recherche est actif et si c'est le cas désactive la mise en évidence et le filtrage.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Action_Annuler_Mise_En_Evidence_Recherche()
        Dim intContexte As Integer

        If IsNothing(rbcAccueil_Contexte.Selected_Item) Then
            intContexte = -1
        Else
            intContexte = Integer.Parse(rbcAccueil_Contexte.Selected_Value)
        End If

        ' On désactive la mise en évidence uniquement si elle est active.
        If intContexte = CInt(eCleCriteresRapides.VueRecherche_Evidence) Then
            ' Only done when the search view is the current context. Other contexts keep their
            ' highlighting and filtering.
            rbtAccueil_Mise_Evidence.Checked = False
            rbtAccueil_Sous_Diagramme.Checked = False
            rbtAccueil_Sous_Diagramme_Click(Nothing, Nothing)
            rbtMise_Evidence_Click(Nothing, Nothing)
        End If

    End Sub 'Action_Annuler_Mise_En_Evidence_Recherche

    ''' <summary>
    ''' Désactive la mise en évidence et le filtrage.
    ''' S'il y a lieu désactive aussi leurs cases à cocher.
    ''' </summary>
    ''' <param name="p_disable">True - Désactive les cases à cocher. False - N'est pas appliquée.</param>
    ''' <remarks></remarks>
    Public Sub Action_Desactiver_Mise_En_Evidence_Filtrage(ByVal p_disable As Boolean)

        ' Désactivation du filtre si activé
        rbtAccueil_Mise_Evidence.Checked = False
        ' Unlike the other methods here, no click handler is called. Evidence is updated directly
        ' instead.
        rbtAccueil_Sous_Diagramme.Checked = False

        If Not (Evidence Is Nothing) Then
            Evidence.Actif = False
            Evidence.Filter = False
        End If

        ' False leaves the Enabled state as it is. It never re-enables the check boxes.
        If p_disable Then
            rbtAccueil_Sous_Diagramme.Enabled = False
            rbtAccueil_Mise_Evidence.Enabled = False
        End If

    End Sub 'Action_Desactiver_Mise_En_Evidence_Filtrage

    ''' <summary>
    ''' Désactive le filtrage et décoche la case à cocher de filtrage.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Action_Desactiver_Filtrage()
        rbtAccueil_Sous_Diagramme.Checked = False

        If Not Evidence Is Nothing Then
            Evidence.Filter = False
        End If

    End Sub 'Action_Desactiver_Filtrage

#End Region 'Actions sur le formulaire MDI

#Region "Actions sur la fenêtre enfant active"

    ''' <summary>
    ''' Signale à la base de données toutes les modifications effectués par l'utilisateur.
    ''' </summary>
    Private Sub Action_Signaler_Modification()

        Dim blnEnvoiEnCours As Boolean
        Dim blnGeleApplication As Boolean

        If Not IsNothing(_frmGantt) Then

            ' The method freezes the application only if it is not already frozen, and it
            ' unfreezes only what it froze itself. A caller that froze first stays frozen.
            If _Application_Gelee = False Then
                Formulaire_Geler_Application(True)
                blnGeleApplication = True
            End If

            ' The progress display works the same way: it is started and stopped here only if it
            ' was not already visible.
            If Not _oBag.Progression.Visible Then
                _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2148", "Signalement des modifications")
                _oBag.Progression.Start()

                _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2149", "Envoi des modifications en cours …"))

                blnEnvoiEnCours = True
            End If

            DirectCast(_frmGantt, frmGantt).Action_Signaler_Modification()

            ' If either dataset still reports changes after the send, the undo history is cleared
            ' and the quick-access menu is refreshed.
            If DatasetTools.HasChanges(_oPlanning.dsTache) = True OrElse _
                DatasetTools.HasChanges(_oPlanning.dsTacheMarqueur) = True Then
                _oPlanning.Historique.Effacer_Tout()
                Configuration_Menu_Rapide()
            End If

            Configuration_Menu_Apres_Tache()

            If blnEnvoiEnCours = True Then
                _oBag.Progression.Stop()
            End If

            If blnGeleApplication = True Then
                Formulaire_Geler_Application(False)
            End If
        End If


    End Sub 'Action_Signaler_Modification

    ''' <summary>
    ''' Visualise le log d'import
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Visualiser_Journal_Import()
        Dim strJournalImport As String

        If Planning_Ouvert Then
            If CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.ExportLog_Actif)) Then
                strJournalImport = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.ExportLog_Chemin))
                strJournalImport += "\journal.log"

                ' Si le fichier de log existe alors on l'affiche...
                If File.Exists(strJournalImport) Then
                    ' The path is quoted so a folder containing spaces reaches notepad as one
                    ' argument.
                    Shell(String.Concat("notepad.exe ", Chr(34), strJournalImport, Chr(34)), AppWinStyle.NormalFocus)
                End If
            End If
        End If

    End Sub 'Action_Visualiser_Journal_Import


    ''' <summary>
    ''' Effectue l'import des TACHES et OF
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Importer_Nouveau_Elements(Optional ByVal p_blnActualiser As Boolean = True, Optional ByVal p_Initial As Boolean = False)

        Dim oImportExport As claImportExportFichier
        Dim oException As claException
        Dim intStatutImport As Int16
        Dim dtDateImport As DateTime
        Dim tsDureeImport As TimeSpan
        Dim lstTaches As List(Of Integer)
        Dim blnMessageLog As Boolean = False

        ' Plannings opened from a file never import.
        If _oPlanning.FileInfo.Est_Fichier Then
            Exit Sub
        End If

        ' The Import status is set back to Aucun near the end of the method.
        _oPlanning.Statut = eStatutPlanning.Import

        Cursor = Cursors.WaitCursor
        oImportExport = New claImportExportFichier(_oBag, _oPlanning)

        ' On sauvegarde la sélection GANTT
        lstTaches = CType(_frmGantt, frmGantt).GetListeTacheSelectionnee
        Action_DeselectionnerTout()

        ' On lance l'import du planning
        If oImportExport.lanceImport(Not p_Initial) = True Then
            blnMessageLog = True
        End If

        _oPlanning.IndusTache_Actualise_Alertes()
        Planning_rendreInvalideOrdonnancement()

        ' ===== On effectue la planification en cascade des tâches =====
        Try
            ' The cascade runs with alerts and without history or lock checks. On failure the
            ' error is shown, planning aid and alignment are turned off, and the import continues.
            _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, _
                                                    ClaAppPlanning.ePlanif_MajAlertes.AvecAlertes, _
                                                    ClaAppPlanning.ePlanif_Historisation.SansHistorisation, _
                                                    ClaAppPlanning.ePlanif_ActivationManuelle.SansBlocageAPlanifier, _
                                                    ClaAppPlanning.ePlanif_VerifVerrouillees.SansVerifVerrou)
        Catch oException
            MessageBox.Show(oException.Message, _
                            _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            Configuration_Menu_Planification()
        End Try
        ' ===== Fin de planification en cascade =====


        If p_blnActualiser Then
            MDI_Mettre_A_Jour_Taches_Modifiees()
        End If

        ' Mise à jours de la collection des taches impactées par l'import
        oImportExport.Maj_Liste_Mise_En_Evidence()

        ' An import that touched no task keeps the previous last-import list.
        If oImportExport.ListeTaches_DernierImport.Count <> 0 Then Set_New_ListeTaches_DernierImport(oImportExport.ListeTaches_DernierImport)

        ' The status is 0 when no problem was seen, 1 on error and 2 on warning. Error takes
        ' precedence over warning.
        intStatutImport = 0

        ' GESTION DES STATUTS
        If oImportExport.FichierTrouver Then

            If oImportExport.ErreurRencontre Then
                intStatutImport = 1
            ElseIf oImportExport.WarningRencontre Then
                intStatutImport = 2
            End If

            ' The server date, not the local clock, is stored as the import date.
            dtDateImport = _oPlanning.Lock.Date_Serveur
            _oPlanning.Lock.Set_Session_Date_Import(dtDateImport, intStatutImport, tsDureeImport)

        End If

        Configuration_Menu_Charger_Criteres_Rapides()
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()

        If blnMessageLog AndAlso Not _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.Sauvegarde_Auto) Then
            ' Sauvegarde le planning 
            Action_Sauvegarder()
        End If

        rtb_Statut.Etat = 0
        rbt_Statut_Importer.HighLight = False
        rbtQuick_Importer.HighLight = False
        ' modif pour que le message soit remis à vide
        rtxt_Statut_Notification.TextBoxText = String.Empty
        _strNotifications = String.Empty

        f_Active_Menu_Import(True)

        If Not _frmProcessus Is Nothing AndAlso _frmProcessus.Visible Then
            _frmProcessus.Hide()
        End If

        ' Recomputes the highlighted tasks so the newly imported tasks are included.
        If Not (Evidence Is Nothing) AndAlso Not (rbcAccueil_Contexte.Selected_Item Is Nothing) Then
            ' On force le calcul des tâches en évidence
            Evidence.ContexteChange(rbcAccueil_Contexte.Selected_Value)
        End If

        If p_blnActualiser Then
            ' The display is refreshed only when the import touched at least one task.
            If oImportExport.ListeTaches_DernierImport.Count > 0 Then
                MDI_Raffraichir_Affichage(False)
            End If
        End If

        Cursor = Cursors.Default

        _oPlanning.Statut = eStatutPlanning.Aucun

        DirectCast(_frmGantt, frmGantt).SetListeTacheSelectionnee(lstTaches, False)

    End Sub 'Action_Importer_Nouveau_Elements


    ''' <summary>
    ''' Active les menus d'import
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Active_Menu_Import(ByVal p_blnActif As Boolean)

        ' Les actions de menu sont activés....
        rbt_Statut_Importer.Enabled = p_blnActif
        ' The journal stays enabled even while the import menus are disabled.
        rbt_Statut_Journal.Enabled = True
        rbtQuick_Importer.Enabled = p_blnActif
        rbtMenu_Importer.Enabled = p_blnActif

    End Sub 'f_Active_Menu_Import

    ''' <summary>
    ''' Ajoute un nouveau nœud à partir du coin supérieur gauche du diagramme.
    ''' </summary>
    Public Sub Action_Node_Ajouter()

        ' -1 means no node was created. The check below relies on the add call setting this id.
        Dim intIdNode As Integer = -1

        If Not _frmGantt Is Nothing Then
                ' A history group is opened before the add. It is validated on success and
                ' cancelled when no node was created.
                _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(My.Resources.ID_RES, "_#2150", "Ajout d'une tache"), eTypeGroupeHistorique.Manuel, eTypeActionGroupeHistorique.Ajout, DirectCast(_frmGantt, frmGantt).GetDateGauche, DirectCast(_frmGantt, frmGantt).GetListeTacheSelectionnee())

                _frmGantt.Action_Node_Ajouter(Nothing, "", intIdNode, DateTime.MinValue)
                MDI_Mettre_A_Jour_Taches_Modifiees()

            If intIdNode <> -1 Then
                DirectCast(_frmGantt, frmGantt).Action_SelectionnerTout(False)
                DirectCast(_frmGantt, frmGantt).Action_SelectionnerNoeud(intIdNode, False)
                DirectCast(_frmGantt, frmGantt).Repositionne_Affichage()
                _oPlanning.Historique.Valider_Groupe(DirectCast(_frmGantt, frmGantt).GetDateGauche, DirectCast(_frmGantt, frmGantt).GetListeTacheSelectionnee)

                ' When this is the first task of the planning, the whole Gantt is refreshed.
                If _oPlanning.dsTache.TACHE.Rows.Count = 1 Then
                    MDI_Gantt_Actualiser()
                End If
            Else
                _oPlanning.Historique.Annuler_Groupe()
            End If
        End If

        Configuration_Menu_Fichier()
        Configuration_Menu_Rapide()

    End Sub

    ''' <summary>
    ''' Affiche le détail de la tâche sélectionnée.
    ''' </summary>
    Public Sub Action_Node_Detail()
        ' Afficher le détail de la tâche sélectionnée
        If Not _frmGantt Is Nothing Then
                DirectCast(_frmGantt, frmGantt).Action_Nodes_Detail(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Ajoute un marqueur à une tâche ou l'enlève la tâche sélectionnée.
    ''' </summary>
    ''' <param name="p_NumMarqueur">Niméro du marqueur.</param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Modifier_Marqueur(ByVal p_NumMarqueur As Short)

        If Not _frmGantt Is Nothing Then
            DirectCast(_frmGantt, frmGantt).Action_Nodes_Modifier_Marqueur(p_NumMarqueur)
        End If

    End Sub 'Action_Nodes_Modifier_Marqueur

    ''' <summary>
    ''' Enregistre les nouvelles statuts de A Planifier aux taches sélectionnées
    ''' </summary>
    ''' <param name="p_Aplanifier">NVS du statut A planifier</param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Basculer_Aplanifier(ByVal p_Aplanifier As Boolean)

        If Not _frmGantt Is Nothing Then
            DirectCast(_frmGantt, frmGantt).Action_Nodes_Bascule_APlanifier(p_Aplanifier, True)
        End If

    End Sub 'Action_Nodes_Basculer_Aplanifier

    ''' <summary>
    ''' Enregistre le nouveau statut de terminée aux tâches sélectionnées.
    ''' </summary>
    ''' <param name="p_Termine">NVS du statut terminée.</param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Basculer_Termine(ByVal p_Termine As Boolean)

        If Not _frmGantt Is Nothing Then
            DirectCast(_frmGantt, frmGantt).Action_Nodes_Bascule_Termine(p_Termine)
        End If

    End Sub 'Action_Nodes_Basculer_Termine

    ''' <summary>
    ''' Enregistre les nouveaux statuts de verrouillage aux taches sélectionnées
    ''' </summary>
    ''' <param name="p_Verrouille">NVS de l'état du verrou.</param>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Basculer_Verrou(ByVal p_Verrouille As Boolean)

        If Not _frmGantt Is Nothing Then
            DirectCast(_frmGantt, frmGantt).Action_Nodes_Bascule_Verrou(p_Verrouille)
        End If

    End Sub 'Action_Nodes_Basculer_Verrou

    ''' <summary>
    ''' Découpe une tâches en fonction des critères de la boite de dialogue de fractionnement.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Action_Nodes_Subdiviser()

        If Not _frmGantt Is Nothing Then
            DirectCast(_frmGantt, frmGantt).Action_Node_Subdiviser(Nothing)
        End If

    End Sub 'Action_Nodes_Subdiviser


    ''' <summary>
    ''' Action dupliquer, reporter une sélection de taches
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Action_DupliquerReporter_Taches(ByVal p_TypeReport As eTypeReport, ByVal p_dupliquer As Boolean, Optional ByVal p_intValeurReport As Integer = 0)

        Dim objValeurReport As Object = Nothing
        Dim frmDialog As frmDialogReporterTache

        ' The history group is opened before the dialog and validated after the action.
        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(My.Resources.ID_RES, "_#2151", "Reporter une ou plusieurs tâches"), eTypeGroupeHistorique.Manuel, eTypeActionGroupeHistorique.Ajout, DirectCast(_frmGantt, frmGantt).GetDateGauche, DirectCast(_frmGantt, frmGantt).GetListeTacheSelectionnee())

        'lancer l'appel d'un formulaire pour saisir la delta de report, ou la date
        If p_intValeurReport = 0 And p_TypeReport <> eTypeReport.Aucun Then
            frmDialog = New frmDialogReporterTache(_oBag)

            ' On récupère le type de report depuis la boite de dialogue
            frmDialog.Formulaire_Configurer(p_TypeReport)

            If frmDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If frmDialog.Type_Report = eTypeReport.DateDirecte Then

                    ' The limit is Today.AddYears(1), compared with the full Date_Report. One
                    ' message covers duplicate and the other covers postpone.
                    If frmDialog.Date_Report > (Date.Today.AddYears(1)) Then
                        If p_dupliquer Then
                            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2152", "Vous ne pouvez pas dupliquer une tâche dans plus de 365 jours"), _oBag.Local.GetText(My.Resources.ID_RES, "_#2153", "Impossible de dupliquer la tâche"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2154", "Vous ne pouvez pas reporter une tâche dans plus de 365 jours"), _oBag.Local.GetText(My.Resources.ID_RES, "_#2155", "Impossible de reporter la tâche"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                        frmDialog.Dispose()
                        _oPlanning.Historique.Annuler_Groupe()
                        Exit Sub
                    End If

                    objValeurReport = frmDialog.Date_Report
                Else
                    objValeurReport = frmDialog.Report
                End If
                ' The dialog may change the report type, so its choice replaces the argument.
                p_TypeReport = frmDialog.Type_Report
                frmDialog.Dispose()
            Else
                frmDialog.Dispose()
                _oPlanning.Historique.Annuler_Groupe()
                Exit Sub
            End If
            frmDialog = Nothing
        Else
            objValeurReport = p_intValeurReport
        End If

        ' On lance le report sur la GANTT (PAS SUR DES CTRL DE SAISIE);
        If _MDIType_Actif = frmGantt.ClassMDIType And objValeurReport IsNot Nothing Then
            DirectCast(Me.ActiveMdiChild, frmGantt).Action_Nodes_DupliquerReporter_Taches(p_TypeReport, objValeurReport, p_dupliquer)
        End If
        _oPlanning.Historique.Valider_Groupe(DirectCast(_frmGantt, frmGantt).GetDateGauche, DirectCast(_frmGantt, frmGantt).GetListeTacheSelectionnee)

        ' Undo and redo follow the history state after the group is validated.
        rbtQuick_Annuler.Enabled = _oPlanning.Historique.Defaire_Possible
        rbtQuick_Retablir.Enabled = _oPlanning.Historique.Refaire_Possible

    End Sub 'Action_DupliquerReporter_Taches

    ''' <summary>
    ''' Bascule vers le planning sélectionné dans le diagramme parent.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Planning_Basculer()
        Dim D_Debut As Date
        Dim D_Fin As Date

        ' The visible start date is saved as a user preference before switching, so the view can
        ' be restored.
        _frmGantt.obj_gantt.GetCurrentViewDates(D_Debut, D_Fin)

        ' Sauvegarde préférence niveau utilisateur pour le SNPLANNING Pour garder le focus sur l'utilisateur
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.Affichage, eSousChapitreSysRegistreUtilisateur.Affichage, eCleSysRegistreUtilisateur_Preferences.DebutGantt, D_Debut)

        ' Switching from consultation to edit is allowed only for Admin and SuperAdmin. Other
        ' levels stay read-only, but the menus below are still refreshed.
        If Planning_Ouvert AndAlso Planning_Consultation() Then

            If _oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAcces.Admin OrElse _
                _oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAcces.SuperAdmin Then
                If Planning_Basculer_Mode_Modification() = False Then Exit Sub
            End If

        ElseIf Planning_Ouvert AndAlso (Not Planning_Consultation() And Not Planning_Restreint) Then
            If Planning_Basculer_Mode_Consultation() = False Then Exit Sub
        End If

        With _frmGantt.obj_gantt.NodeCollection
            ' The selection handler matching the selected count is rerun so the ribbon reflects
            ' the new mode: none, one or several tasks.
            .SelectNodes(VcSelectionType.vcSelected)
            If .Count = 0 Then
                _frmGantt_Selection_Aucune_Tache(Nothing)
            ElseIf .Count = 1 Then
                _frmGantt_Selection_Tache_Unique(Nothing)
            Else
                _frmGantt_Selection_Tache_Multiples(Nothing)
            End If
        End With

        ' On ferme les fenetres de 'recherche, et liste de tache'
        f_Recherche_Tache_Fermer()
        ' The search and task list windows are closed on every switch.
        f_Liste_Tache_Fermer()

        ' RAZ du message apparaissant dans la barre de statuts
        _strNotifications = String.Empty
        rtxt_Statut_Notification.TextBoxText = String.Empty
        rtb_Statut.Etat = 0

    End Sub 'Action_Planning_Basculer
#End Region 'Actions sur la fenêtre enfant active

#Region "Capture sur le pavé numérique"

#End Region 'Capture sur le pavé numérique

#End Region ' === ACTIONS ===


End Class
