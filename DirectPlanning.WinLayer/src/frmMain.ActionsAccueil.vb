' Ribbon handlers for the Home, Display and File tabs of the main window, each forwarding its
' command to the active Gantt child form and then refreshing the ribbon to match. Most handlers
' freeze the application before working and unfreeze it only if they froze it themselves, so a
' call made while a caller already holds the freeze leaves it in place. Mode switches stop the
' background processing, switch the planning, restart the processing and reload the menus, and
' close the planning if the switch fails. Highlight browsing and the search-list setters share the
' Evidence object and the ribbon context combo.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppLayer.Module_Initialisations
Imports DirectPlanning.AppLayer.VsDate
Imports DirectPlanning.Export
Imports DirectPlanning.Export.claExportPlanning
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports CalreVo.Kernel
Imports System.Drawing.Printing
Imports DirectPlanning.Export.claExportPlanning.claExportParamsGantt
Imports DirectPlanning.UpgradeDescriptif
Imports CalreVo.Kernel.claVsDate
Imports DirectPlanning.Export.claExportPlanning.claExportHistoGantt
Imports ToolsCS

Partial Public Class frmMain
    Inherits RibbonForm

    ''' <summary>
    ''' Turns right-alignment on or off for the planning. Turning it on runs a full replanning
    ''' inside one history group. Turning it off only clears the flags and does not replan. In both
    ''' cases the single or multiple selection ribbon groups are then reset from the Gantt
    ''' selection.
    ''' </summary>
    Private Sub Action_Changer_CalageDroite(ByVal p_actif As Boolean)
        Dim l_Gele As Boolean = False

        ' The local flag remembers whether this call did the freezing, so the unfreeze at the end
        ' never releases a freeze that an outer caller still relies on.
        If _Application_Gelee = False Then
            Me.Formulaire_Geler_Application(True)
            l_Gele = True
        End If

        ' The history group is opened before any change so the replanning below is recorded as one
        ' undoable step. If left-alignment was active, the group is typed as a cancel action
        ' rather than a direct action, because switching modes reverses the previous alignment.
        If p_actif Then
            If Not _oPlanning.SysRegistre.Mode_Calage_Gauche Then
                _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText( _
                                                                          CInt(My.Resources.ID_RES),
                                                       "_#2165",
                                                       "Caler les tâches à droite"),
                                                       eTypeGroupeHistorique.Tache_Deplacement_Intertache,
                                                       eTypeActionGroupeHistorique.Action_Direct,
                                                       Nothing,
                                                       Nothing)
            Else
                _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText( _
                                                             CInt(My.Resources.ID_RES),
                                          "_#2165",
                                          "Caler les tâches à droite"),
                                          eTypeGroupeHistorique.Tache_Deplacement_Intertache,
                                          eTypeActionGroupeHistorique.Action_Annuler,
                                          Nothing,
                                          Nothing)
            End If

            ' Both registry modes are set before replanning, so the automaton sees right-alignment
            ' only, never both at once.
            _oPlanning.CalageDroite = 1
            _oPlanning.SysRegistre.Mode_Calage_Gauche = False
            _oPlanning.SysRegistre.Mode_Calage_Droite = True
            ' A planning error raised as claException is shown to the user, after which planning
            ' aid and alignment are both switched off and the planning menu is rebuilt, so the
            ' ribbon no longer shows an alignment that failed. Exceptions of other types are not
            ' caught here.
            Try
                _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing,
                                                            ClaAppPlanning.ePlanif_MajAlertes.Oui,
                                                            ClaAppPlanning.ePlanif_Historisation.Oui,
                                                            ClaAppPlanning.ePlanif_ActivationManuelle.Oui,
                                                           ClaAppPlanning.ePlanif_VerifVerrouillees.NonVerifier)
            Catch ex As claException
                MessageBox.Show(ex.Message,
                                _oLocal.GetText(CInt(My.Resources.ID_RES),
                           "_#0184",
                           "Erreur"),
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Me.Configuration_Menu_Planification()
            End Try
            ' These steps run whether or not replanning failed, so the history group opened above
            ' is always validated together with the current left date and selection.
            Me.MDI_Mettre_A_Jour_Taches_Modifiees()
            _frmGantt.Repositionne_Affichage()
            _oPlanning.Historique.Valider_Groupe(_frmGantt.GetDateGauche(), _frmGantt.GetListeTacheSelectionnee())
        Else
            ' Switching off only resets the value and the registry flag; task dates are left where
            ' the last alignment put them.
            _oPlanning.CalageDroite = 0
            _oPlanning.SysRegistre.Mode_Calage_Droite = False
        End If

        ' With one selected task only the single-selection group is enabled and the
        ' multiple-selection group keeps its previous state. With zero tasks both groups are
        ' disabled, and with two or more the multiple group is enabled and the single group
        ' disabled.
        Select Case _frmGantt.GetListeTacheSelectionnee().Count
            Case 0
                Menu_Ruban_Selection_Tache_Unique(False)
                Menu_Ruban_Selection_Tache_Multiple(False)
            Case 1

                Menu_Ruban_Selection_Tache_Unique(True)
            Case Else
                Menu_Ruban_Selection_Tache_Unique(False)
                Menu_Ruban_Selection_Tache_Multiple(True)
        End Select

        If l_Gele Then
            Me.Formulaire_Geler_Application(False)
        End If
        _frmGantt.Gantt.Focus()
    End Sub


#Region "Accueil : zoom et mode pointeur"

    ''' <summary>
    ''' Modifie le mode de saisie des pointeurs
    ''' </summary>
    ''' <param name="p_Mode_Interaction">Mode à positionner</param>
    Private Sub Action_Changer_ModePointeur(ByVal p_Mode_Interaction As NETRONIC.XGantt.VcInteractionMode)
        Dim l_Gele As Boolean = False
        ' Nothing happens, focus included, unless the active MDI child is a Gantt form, because
        ' the cast below would fail on any other child type.
        If _MDIType_Actif = frmGantt.ClassMDIType Then

            If _Application_Gelee = False Then
                Me.Formulaire_Geler_Application(True)
                l_Gele = True
            End If

            CType(Me.ActiveMdiChild, frmGantt).Action_Changer_ModePointeur(p_Mode_Interaction)

            If l_Gele Then
                Me.Formulaire_Geler_Application(False)
            End If
            _frmGantt.Gantt.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Modifie l'échelle de temps et r-affiche le planning
    ''' </summary>
    ''' <param name="p_Num_Echelle">Numéro de l'échelle à positionner</param>
    Private Sub Action_Changer_EchelleTemps(ByVal p_Num_Echelle As Integer)
        Dim l_Gele As Boolean = False

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            ' Passing Date.MinValue for both bounds lets the Gantt form pick the displayed range
            ' itself. The condensed state from the ribbon checkbox is then applied again, so
            ' changing the scale keeps the current condensing. Unlike its neighbours, this handler
            ' does not freeze the application.
            CType(Me.ActiveMdiChild, frmGantt).Action_Changer_EchelleTemps(p_Num_Echelle, Date.MinValue, Date.MinValue)
            CType(Me.ActiveMdiChild, frmGantt).Action_Condenser_EchelleTemps(Me.rckAffichage_Temps_Condenser.Checked)
            _frmGantt.Gantt.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Condense / Decondense l'échelle de temps et re-affiche le planning
    ''' </summary>    
    Private Sub Action_Condenser_EchelleTemps(ByVal p_Condenser As Boolean)
        Dim l_Gele As Boolean = False

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            If _Application_Gelee = False Then
                Me.Formulaire_Geler_Application(True)
                l_Gele = True
            End If

            ' The freeze is taken only around the re-render of the Gantt, and focus returns to the
            ' chart afterwards so keyboard navigation keeps working.
            CType(Me.ActiveMdiChild, frmGantt).Action_Condenser_EchelleTemps(p_Condenser)

            If l_Gele Then
                Me.Formulaire_Geler_Application(False)
            End If
            _frmGantt.Gantt.Focus()
        End If
    End Sub

#End Region


#Region "Accueil : Navigation dans le planning"

    ''' <summary>
    ''' Déplace la sélection de l'affichage
    ''' </summary>
    ''' <param name="p_Navigation">Vers où doit aller la séléction</param>
    Private Sub Action_Aller(ByVal p_Navigation As eNavigationXgantt)
        Dim l_Gele As Boolean = False

        ' s'il s'agit d'un planning
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            If _Application_Gelee = False Then
                Me.Formulaire_Geler_Application(True)
                l_Gele = True
            End If
            ' The navigation target is handled entirely by the Gantt form; this wrapper only adds
            ' the freeze and restores focus.
            CType(Me.ActiveMdiChild, frmGantt).Action_Aller(p_Navigation)
            If l_Gele Then
                Me.Formulaire_Geler_Application(False)
            End If
            _frmGantt.Gantt.Focus()
        End If
    End Sub

#End Region


#Region "Fichier : enregistrement et mode de saisie"

    ''' <summary>
    ''' Enregistre le planning courant
    ''' </summary>
    Private Sub Action_Sauvegarder()
        ' A planning that is new or was converted has no usable file yet, so it goes through Save
        ' As, and the menu is reconfigured only if that returned true.
        If _oPlanning.ModeSaisie = eModeSaisie.Creation OrElse _oPlanning.FileInfo.IsConverted Then
            If CBool(Planning_EnregistrerSous()) Then
                Me.Configuration_Menu()
            End If
        ElseIf Not Planning_Enregistrer(False) AndAlso _oPlanning.ForcerFermeture Then
            Planning_Fermer(True, True)
        End If
    End Sub

    ''' <summary>
    ''' Passe le planning en mode modification
    ''' </summary>
    Private Function Planning_Basculer_Mode_Modification() As Boolean
        Dim l_Gele As Boolean = False

        If _Application_Gelee = False Then
            Me.Formulaire_Geler_Application(True)
            l_Gele = True
        End If

        ' Background processing is stopped before the mode switch and restarted only on success.
        ' The failure path closes the planning instead.
        f_StopProcessusTraitement()

        If Not _oPlanning.Basculer_Mode_Modification() Then
            MessageBox.Show(Me,
                            _oBag.Local.GetText(CInt(My.Resources.ID_RES),
                                             "_#2166",
                                             "Le planning va se fermer"),
                            "DirectPlanning 2",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
            ' The unfreeze happens before Planning_Fermer, so the closing code runs with the
            ' application unfrozen when this call did the freezing.
            If l_Gele Then
                Me.Formulaire_Geler_Application(False)
            End If
            Planning_Fermer(False, True)
            Return False
        Else
            f_StartProcessusTraitement()
            ' The display and menus are rebuilt only if the planning actually ended up in Planning
            ' mode. Any other resulting mode still returns True without a refresh.
            If _oPlanning.ModeSaisie = eModeSaisie.Planning Then
                Dim l_Cle_Affichage As String
                If rcbAffichage_Affichage.Selected_Item Is Nothing Then
                    ' With nothing selected in the display combo, the key is built from display
                    ' number 1.
                    l_Cle_Affichage = ClaStrModeAffichage.BuildKey(CInt("1"))
                Else
                    l_Cle_Affichage = ClaStrModeAffichage.BuildKey(CInt(rcbAffichage_Affichage.Selected_Value))
                End If
                ' A new claGanttAffichage is built on the chosen key so the Gantt shows the
                ' modification-mode display before the menus are reconfigured and the planning is
                ' refreshed.
                _frmGantt.FormStatus.AffichageActif = New claGanttAffichage(_oPlanning, l_Cle_Affichage)
                Me.Configuration_Menu()
                Me.Configuration_Menu_Charger()
                Planning_Actualiser(True)
            End If
            If l_Gele Then
                Me.Formulaire_Geler_Application(False)
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Passe le planning en mode consultation
    ''' </summary>
    Private Function Planning_Basculer_Mode_Consultation() As Boolean
        Dim l_Continuer As Boolean
        Dim l_Gele As Boolean = False

        If _Application_Gelee = False Then
            Me.Formulaire_Geler_Application(True)
            l_Gele = True
        End If

        f_StopProcessusTraitement()

        ' Unsaved changes are checked only in Planning mode. Yes saves (Save As for new or
        ' converted plannings), Cancel stops, and No continues and drops the changes.
        If _oPlanning.ModeSaisie = eModeSaisie.Planning AndAlso _oPlanning.HasChanges() Then
            ' The Gantt border is removed before the question, which is shown with the Gantt form
            ' as its owner.
            _frmGantt.FormBorderStyle = FormBorderStyle.None
            Dim l_Reponse As MsgBoxResult = CType(MessageBox.Show(_frmGantt,
                                                                  _oLocal.GetText(CInt(My.Resources.ID_RES),
                                                                                  "_#0572",
                                                                                  "Voulez-vous enregistrer les modifications apportées au planning courant ?"),
                                                                  "DirectPlanning 2",
                                                                  MessageBoxButtons.YesNoCancel,
                                                                  MessageBoxIcon.Question), MsgBoxResult)
            If l_Reponse = MsgBoxResult.Yes Then
                If _oPlanning.ModeSaisie = eModeSaisie.Creation OrElse _oPlanning.FileInfo.IsConverted Then
                    l_Continuer = CBool(Planning_EnregistrerSous())
                Else
                    l_Continuer = Planning_Enregistrer(False)
                End If
            ElseIf l_Reponse = MsgBoxResult.Cancel Then
                l_Continuer = False
            Else
                l_Continuer = True
            End If
        Else
            l_Continuer = True
        End If

        ' On Cancel or a failed save, processing restarts and the mode is left as it was. True is
        ' still returned, so False from this function only means the planning was closed.
        If Not l_Continuer Then
            If l_Gele Then
                Me.Formulaire_Geler_Application(False)
            End If
            f_StartProcessusTraitement()
            Return True
        Else
            ' User settings are saved before the switch, so they are kept even if the switch fails
            ' and the planning closes.
            _oBag.UserGlobalSettings.Save()
            If Not _oPlanning.Basculer_Mode_Consultation() Then
                MessageBox.Show(Me,
                                _oBag.Local.GetText(CInt(My.Resources.ID_RES),
                                                 "_#2166",
                                                 "Le planning va se fermer"),
                                "DirectPlanning 2",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                If l_Gele Then
                    Me.Formulaire_Geler_Application(False)
                End If
                Planning_Fermer(False, True)
                Return False
            Else
                f_StartProcessusTraitement()
                If _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
                    ' In consultation mode the undo history is cleared, so no edit made before the
                    ' switch can be undone or redone afterwards.
                    _oPlanning.Historique.Effacer_Tout()
                    Me.MDI_Raffraichir_Affichage(True)
                    Me.Configuration_Menu()
                    Me.Configuration_Menu_Charger()
                End If
                If l_Gele Then
                    Me.Formulaire_Geler_Application(False)
                End If
                Return True
            End If
        End If
    End Function

#End Region


#Region "Accueil : Aller à une date"

    ''' <summary>
    ''' Affiche une boîte de dialogue dans laquelle l'utilisateur peut choisir une date
    ''' La date uniquement est prise en compte
    ''' </summary>
    Public Sub Action_Aller_UneDate()
        Dim l_Gele As Boolean

        If _Application_Gelee = False Then
            Me.Formulaire_Geler_Application(True)
            l_Gele = True
        End If

        ' The picker range spans from January 1 of the year before the planning start to December
        ' 31 of the year after the planning end. For example, a planning running from one year
        ' into the next allows three or four whole calendar years in all. The dialog opens on
        ' today, which may lie outside the planning.
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            Dim l_picker As New frmPickerDate(_oLocal)
            With CType(Me.ActiveMdiChild, frmGantt)
                Dim l_MinDate As Date = .FormStatus.DateDebutPlanning
                Dim l_MaxDate As Date = .FormStatus.DateFinPlanning

                l_picker.MinDate = New Date(l_MinDate.Year - 1, 1, 1)
                l_picker.MaxDate = New Date(l_MaxDate.Year + 1, 12, 31)
                l_picker.DateChoisie = Today
                If l_picker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' Only a confirmed choice moves the Gantt, and the picker is disposed on every
                    ' path through this block.
                    .Action_Aller_UneDate(l_picker.DateChoisie, 0.02D)
                End If
                l_picker.Dispose()
                l_picker = Nothing
            End With

            ' Retour le focus à l'affichage Gantt
            _frmGantt.Gantt.Focus()
        End If

        If l_Gele Then
            Me.Formulaire_Geler_Application(False)
        End If

    End Sub

#End Region


#Region "Accueil : Mise en évidence"

    ''' <summary>
    ''' Permet la suppression de la mise en évidence sur l'affichage Gantt
    ''' </summary>
    Public Sub Mise_En_Evidence_Efface()
        ' Any exception from the Gantt form is caught and shown as a warning. The exception
        ' message replaces the %1 placeholder of the localized text.
        Try
            If _MDIType_Actif = frmGantt.ClassMDIType Then
                CType(Me.ActiveMdiChild, frmGantt).Action_Efface_Mise_En_Evidence()
                _frmGantt.Gantt.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(Me,
                            _oBag.Local.GetText(CInt(My.Resources.ID_RES),
                                             "_#3312",
                                             "Une erreur est survenue lors de la suppression de la mise en évidence%/%1",
                                             ex.Message),
                            "DirectPlanning 2",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Re-Met en surlignante les noeuds déjà en surlignage
    ''' </summary>
    Public Sub Mise_En_Evidence_Actualise()
        Try
            If _MDIType_Actif = frmGantt.ClassMDIType Then
                CType(Me.ActiveMdiChild, frmGantt).Action_Mettre_En_Evidence()
                _frmGantt.Gantt.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(Me,
                            _oBag.Local.GetText(CInt(My.Resources.ID_RES),
                                             "_#3313",
                                             "Une erreur est survenue lors de la mise en évidence%/%1",
                                             ex.Message),
                            "DirectPlanning 2",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Ré-applique le filtrage de la mise en évidence
    ''' </summary>
    Public Sub Mise_En_Evidence_Actualise_Filtrage()
        Try
            If _MDIType_Actif = frmGantt.ClassMDIType Then
                ' The filter is applied again with the Evidence filter and its current list. This
                ' handler catches every exception and shows it as a warning, like the two above.
                CType(Me.ActiveMdiChild, frmGantt).Action_Filtrer(Evidence.Filter, Evidence.Liste_Courante)
                _frmGantt.Gantt.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(Me,
                            _oBag.Local.GetText(CInt(My.Resources.ID_RES),
                                             "_#3314",
                                             "Une erreur est survenue lors de l'actualisation du filtrage%/%1",
                                             ex.Message),
                            "DirectPlanning 2",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Re-Configure le menu accueil onglet Parcourir
    ''' </summary>
    Public Sub Mise_En_Evidence_Configuration_Menu()
        ' The Browse group is refreshed with False, as in the four selection handlers below.
        Configuration_Menu_Accueil()
        Configuration_Menu_Parcourir(False)
        _frmGantt.Gantt.Focus()
    End Sub

    Private Sub Action_Selectionner_Premier()
        ' Each browse handler moves the Evidence cursor (first, previous, next or last), selects
        ' the node it returns and then refreshes the Browse group from the new position. Nothing
        ' happens while Evidence is Nothing.
        If Not Evidence Is Nothing Then
            _frmGantt.Action_SelectionnerNoeud(Evidence.Positionne_Premier_Element(),
                                                   True)
            Me.Configuration_Menu_Parcourir(False)
            _frmGantt.Gantt.Focus()
        End If
    End Sub

    Private Sub Action_Selectionner_Precedent()
        If Not Evidence Is Nothing Then
            _frmGantt.Action_SelectionnerNoeud(Evidence.Positionne_Element_Precedent(),
                                                   True)
            Me.Configuration_Menu_Parcourir(False)
            _frmGantt.Gantt.Focus()
        End If
    End Sub

    Private Sub Action_Selectionner_Suivant()
        If Not Evidence Is Nothing Then
            _frmGantt.Action_SelectionnerNoeud(Evidence.Positionne_Element_Suivant(),
                                                           True)
            Me.Configuration_Menu_Parcourir(False)
            _frmGantt.Gantt.Focus()
        End If
    End Sub

    Private Sub Action_Selectionner_Dernier()
        If Not Evidence Is Nothing Then
            _frmGantt.Action_SelectionnerNoeud(Evidence.Positionne_Dernier_Element(),
                                                   True)
            Me.Configuration_Menu_Parcourir(False)
            _frmGantt.Gantt.Focus()
        End If
    End Sub

#End Region

#Region "Affichage : Type d'affichage"
    Private Sub Action_Changer_Affichage(ByVal p_Key As String)
        Dim l_Gele As Boolean
        Dim l_zon As claStrDonnee
        Dim l_Value As String = String.Empty
        l_Gele = False
        If _MDIType_Actif = frmGantt.ClassMDIType Then
            If _Application_Gelee = False Then
                Me.Formulaire_Geler_Application(True)
                l_Gele = True
            End If
            ' The key is converted to an integer to look up the display row; a non-numeric key
            ' throws here. If no row is found, the colour combo is left unchanged but the display
            ' is still switched below.
            Dim l_Row_ModeAffichage As dsModeAffichage0.MODE_AFFICHAGERow = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(CInt(p_Key))
            If Not l_Row_ModeAffichage Is Nothing Then
                ' This tests the colour zone of the new row, not the display that is still
                ' active. Action_Changer_Affichage further down is what replaces it. When the
                ' new display colours by COD_RESSOURCE, COD_RESSOURCE_1 is used.
                If l_Row_ModeAffichage.ZONE_COULEUR_TACHE = "COD_RESSOURCE" Then
                    l_zon = New claStrDonnee("COD_RESSOURCE_1")
                Else
                    l_zon = New claStrDonnee(l_Row_ModeAffichage.ZONE_COULEUR_TACHE)
                End If
                ' The data type of the zone is mapped to the value used by the colour combo. For
                ' example, a zone typed COD_ENTITE with number 3 gives "ENTITE_3".
                ' Action_Changer_Couleur puts "COD_" back in front of this value.
                Select Case l_zon.TypeDonnee
                    Case "COD_RESSOURCE"
                        l_Value = "RESSOURCE"
                    Case "COD_ENTITE"
                        l_Value = "ENTITE_" & l_zon.NumDonnee
                    Case "COD_ELEMENT_TECHNIQUE"
                        l_Value = "ELEMENT_TECHNIQUE_" & l_zon.NumDonnee
                    Case "UNITE_OEUVRE"
                        l_Value = "UNITE_OEUVRE"
                    Case "OPERATION"
                        l_Value = "OPERATION"
                    ' An empty type, or any type not listed, leaves the value empty, so the colour
                    ' combo is set to an empty value.
                    Case ""
                End Select
                Me.rcbAffichage_Couleur.Selected_Value = l_Value
            End If
            ' The Gantt form switches the display first, then the time scale stored in the new
            ' display record is applied. That call also applies the condensing checkbox again.
            CType(Me.ActiveMdiChild, frmGantt).Action_Changer_Affichage(p_Key, False, False, True)
            Action_Changer_EchelleTemps(_frmGantt.FormStatus.AffichageActif.Enregistrement.NUM_ECHELLE_TEMPS)
            If _frmGantt.GetListeTacheSelectionnee.Count > 0 Then
                Me.Menu_Ruban_Selection_Tache_Unique(True)
            Else
                Me.Menu_Ruban_Selection_Tache_Unique(False)
            End If
            If Not Me.frmListeTaches Is Nothing Then
                Me.frmListeTaches.AffichageActif = _frmGantt.FormStatus.AffichageActif
            End If
            If Not Me.frmRechercherTache Is Nothing Then
                Me.frmRechercherTache.AffichageActif = _frmGantt.FormStatus.AffichageActif
            End If
            Me.Formulaire_Mettre_A_Jour_Infos_Barre_Status()
            ' The active display is passed to the task list and search windows a second time after
            ' the status bar update, and each assignment runs only if the window exists.
            If Not Me.frmListeTaches Is Nothing Then
                Me.frmListeTaches.AffichageActif = _frmGantt.FormStatus.AffichageActif
            End If
            If Not Me.frmRechercherTache Is Nothing Then
                Me.frmRechercherTache.AffichageActif = _frmGantt.FormStatus.AffichageActif
            End If
            If l_Gele Then
                Me.Formulaire_Geler_Application(False)
            End If
        End If
    End Sub
#End Region

#Region "Affichage : Couleur"
    Private Sub Action_Changer_Couleur(ByVal p_Key As String)
        Dim l_Gele As Boolean
        Dim l_zon As claStrDonnee
        Dim l_Value As String = String.Empty
        l_Gele = False

        If _MDIType_Actif = frmGantt.ClassMDIType Then
            If _Application_Gelee = False Then
                Me.Formulaire_Geler_Application(True)
                l_Gele = True
            End If
            ' The highlight and sub-diagram ribbon toggles are unchecked before colouring, so
            ' neither stays shown as active over the new colouring.
            rbtAccueil_Mise_Evidence.Checked = False
            rbtAccueil_Sous_Diagramme.Checked = False
            ' The combo key is prefixed with "COD_" to rebuild the zone name. For example,
            ' "ENTITE_3" becomes "COD_ENTITE_3" and "RESSOURCE" becomes "COD_RESSOURCE".
            l_zon = New claStrDonnee("COD_" & p_Key)
            CType(Me.ActiveMdiChild, frmGantt).fa_gantt_Coloriser(l_zon, True, True)
            If l_Gele Then
                Me.Formulaire_Geler_Application(False)
            End If
            _frmGantt.Gantt.Focus()
        End If
    End Sub
#End Region

#Region "Fichier"
    Public Sub Action_Configurer_Entites()
        Dim frmConfigEntites As frmConfigEntites
        ' The display key is built before the dialog opens, so the same display can be applied
        ' again afterwards even if the entity configuration changed it.
        Dim l_cle_affichage As String = ClaStrModeAffichage.BuildKey(CInt(_frmGantt.FormStatus.AffichageActif.Cle))
        Me.Cursor = Cursors.WaitCursor
        frmConfigEntites = New frmConfigEntites(_oBag, _oPlanning)
        frmConfigEntites.Formulaire_Configurer(eModeSaisie.Planning)
        Me.Cursor = Cursors.Default
        If frmConfigEntites.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Formulaire_Geler_Application(True)
            Configuration_Menu_Charger_Entites()
            Configuration_Menu_Charger_Couleurs()
            Formulaire_Geler_Application(False)
            ' After OK the entity and colour menus are reloaded under a freeze. On both paths the
            ' display is applied again, and search and the task list are shut down when
            ' Changer_Affichage returns True.
            If _frmGantt.FormStatus.Changer_Affichage(l_cle_affichage) Then
                DefInstance.Action_Desactiver_Recherche_et_Liste_Taches()
            End If
        Else
            If _frmGantt.FormStatus.Changer_Affichage(l_cle_affichage) Then
                DefInstance.Action_Desactiver_Recherche_et_Liste_Taches()
            End If
        End If
        ' The task list and search windows get the display again. The cached lists of the Gantt
        ' data are reset so they are rebuilt from the new configuration.
        If Not _frmListeTaches Is Nothing Then _frmListeTaches.AffichageActif = _frmGantt.FormStatus.AffichageActif
        If Not _frmRechercheTaches Is Nothing Then _frmRechercheTaches.AffichageActif = _frmGantt.FormStatus.AffichageActif
        _frmGantt.Donnees.ResetListes()
        Me.Configuration_Menu_Rapide()
        Me.Configuration_Menu_Fichier()
        frmConfigEntites.Dispose()
        frmConfigEntites = Nothing
    End Sub

    Public Sub Action_Configurer_Elements()
        Dim frmConfigElt As frmConfigElementTechnique
        Me.Cursor = Cursors.WaitCursor
        frmConfigElt = New frmConfigElementTechnique(_oBag, _oPlanning)
        frmConfigElt.Formulaire_Configurer(eModeSaisie.Planning)
        Me.Cursor = Cursors.Default
        If frmConfigElt.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.Configuration_Menu_Charger_Elements_Techniques()
        End If
        Me.Configuration_Menu_Rapide()
        Me.Configuration_Menu_Fichier()
        frmConfigElt.Dispose()
        frmConfigElt = Nothing
    End Sub

    Public Sub Action_Configurer_ModesAffichage()
        Dim l_Key As String = String.Empty
        Dim formAff As frmListeModesAffichage
        Dim l_listeAffichagesGelesActifs As New List(Of String)
        Me.Cursor = Cursors.WaitCursor
        ' When a Gantt form is open, its active display key is passed in a list to the
        ' configuration dialog.
        If Not _frmGantt Is Nothing Then
            l_listeAffichagesGelesActifs.Add(_frmGantt.FormStatus.AffichageActif.Cle)
        End If
        formAff = New frmListeModesAffichage(_oBag, _oPlanning)
        formAff.Formulaire_Configurer(eModeSaisie.Planning,
                                               l_listeAffichagesGelesActifs)
        Me.Cursor = Cursors.Default
        If formAff.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Here the freeze flag is set directly instead of calling
            ' Formulaire_Geler_Application, so the menu reloads run with the flag raised but
            ' without the freeze that method applies.
            Me._Application_Gelee = True
            Me.Configuration_Menu_Charger_Affichages()
            Me.Configuration_Menu_Charger_Couleurs()
            Me._Application_Gelee = False
            ' Only the displays the dialog reports as modified are refreshed. If any were
            ' modified, search and the task list are closed.
            If formAff.ListeAffichagesModifies.Count > 0 Then
                Me.MDI_Raffraichir_Affichage(formAff.ListeAffichagesModifies)
                Me.Action_Desactiver_Recherche_et_Liste_Taches()
            End If
        End If
        Me.Configuration_Menu_Rapide()
        Me.Configuration_Menu_Fichier()
        Me.Configuration_Menu_Charger_Marqueurs()
        formAff.Dispose()
        formAff = Nothing
    End Sub

    Private Sub Action_Configurer_ListesParametrables()
        Dim formAff As frmListeListesParametrables
        Me.Cursor = Cursors.WaitCursor
        formAff = New frmListeListesParametrables(_oBag, _oPlanning)
        If Not _frmGantt Is Nothing Then
            formAff.AffichageActif = _frmGantt.FormStatus.AffichageActif
        End If
        formAff.Formulaire_Configurer(eModeSaisie.Planning)
        Me.Cursor = Cursors.Default
        If formAff.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me._Application_Gelee = True
            Me.Configuration_Menu_Charger_ListesParametrables()
            Me._Application_Gelee = False
        End If
        Me.Configuration_Menu_Rapide()
        Me.Configuration_Menu_Fichier()
        formAff.Dispose()
        formAff = Nothing
    End Sub
#End Region

#Region "Recherche de taches"

    ''' <summary>
    ''' Modifie la liste des tâches de recherche courante
    '''   et met à jour la mise en évidence si elle est activée
    ''' </summary>
    ''' <param name="p_Liste">Nouvelle liste de tâches trouvées par la recherche courante</param>
    ''' <param name="p_IndexFenetreListe">Index de la fenêtre de listes</param>
    Public Sub Set_New_ListeTaches_RechercheCourante(ByVal p_Liste As SortedSet(Of claItemEvidence),
                                                     ByVal p_IndexFenetreListe As Integer)

        ' A Nothing list is replaced by an empty sorted set with the OrderItemEvidence comparer,
        ' so Evidence always receives a usable list, empty included.
        If p_Liste Is Nothing Then p_Liste = New SortedSet(Of claItemEvidence)(New AppLayer.OrderItemEvidence)
        _ListeTaches_RechercheCourante = p_Liste
        If Not Evidence Is Nothing Then
            Evidence.Liste_Tache_Recherche_Courante = _ListeTaches_RechercheCourante
            Evidence.IndexFenetreListe = p_IndexFenetreListe
        End If

        Dim ItemContexte As Integer
        If IsNothing(rbcAccueil_Contexte.Selected_Item) Then
            ItemContexte = -1
        Else
            ItemContexte = Integer.Parse(rbcAccueil_Contexte.Selected_Value)
        End If
        ' The context combo value is parsed as an integer, and -1 is used when nothing is
        ' selected. Highlighting is refreshed only when the value equals 100; the last-import
        ' setter below uses 101.
        If ItemContexte = 100 Then
            Me.MDI_Mettre_En_Evidence()
        End If
    End Sub

    ''' <summary>
    ''' dernier import
    ''' </summary>
    Public Sub Set_New_ListeTaches_DernierImport(ByVal p_Liste As SortedSet(Of claItemEvidence))
        ' Unlike the search setter, this one stores a Nothing list unchanged and passes it to
        ' Evidence as it is.
        _ListeTaches_DernierImport = p_Liste
        If Not Evidence Is Nothing Then
            Evidence.Liste_Tache_Dernier_Import = _ListeTaches_DernierImport
        End If

        Dim ItemContexte As Integer
        If IsNothing(rbcAccueil_Contexte.Selected_Item) Then
            ItemContexte = -1
        Else
            ItemContexte = Integer.Parse(rbcAccueil_Contexte.Selected_Value)
        End If
        If ItemContexte = 101 Then
            Me.MDI_Mettre_En_Evidence()
        End If
    End Sub

    ''' <summary>
    ''' Désactive la recherche de tâches
    ''' </summary>    
    Public Sub Action_Desactiver_Recherche_et_Liste_Taches()
        ' Resetting the search list with Nothing stores an empty list and an index of -1 in
        ' Evidence, and may refresh highlighting, before the search and task list windows are
        ' closed.
        Set_New_ListeTaches_RechercheCourante(Nothing, -1)
        f_Recherche_Tache_Fermer()
        f_Liste_Tache_Fermer()
    End Sub

#End Region

End Class
