' Fills the main window's ribbon menus from the open planning's configuration tables and keeps
' their check marks and enabled states in line with the active Gantt view. Each menu loader first
' detaches the Click handlers from the buttons it built before, disposes them and clears the
' drop-down, then adds one button per configuration row, storing the row number in the button's
' Value so one shared click handler can tell the buttons apart. The entity and technical-element
' loaders end by calling Configuration_Menu_Charger_Criteres_Rapides, so they belong after the
' planning data is loaded. The two file-opening methods check a path before passing it to
' Planning_Ouvrir with 0 as the second argument.
Option Explicit On

Imports DirectPlanning.DP_Constantes
Imports DirectPlanning.claFiltre
Imports DirectPlanning.claDonnee.eTypeDonnee
Imports System.Windows.Forms
Imports System.ComponentModel ''ajoute pour avoir les object d'update...
Imports System.Data ''ajout pour avoir les enum.
Imports CalreVo.Kernel
Imports System.IO

Imports System.ComponentModel.BackgroundWorker
Imports NETRONIC.XGantt
Imports DirectPlanning.WinLayer.frmGantt
Imports DirectPlanning.PlanningClasses
Imports CalreVo.DirectPlanning
Imports DirectPlanning.DP_Configuration
Imports DirectPlanning.HLP_Ribbon.eCriteresFiltres

Imports CalreVo.DirectPlanning.DP_Configuration.claConfiguration

Partial Public Class frmMain
    Inherits RibbonForm

    ''' <summary>
    ''' Rebuilds the entity drop-down. When _oPlanning is Nothing the drop-down is only emptied:
    ''' panel visibility is left unchanged and the quick criteria are not refreshed.
    ''' </summary>
    Public Overloads Sub Configuration_Menu_Charger_Entites()
        Dim b As RibbonButton
        Dim LigneEntite As dsConfigEntite.CONFIG_ENTITERow
        ' The handler is removed before Dispose so the form's delegate does not stay attached to a
        ' discarded button; the Clear that follows then drops the buttons from the collection.
        For Each b In rbtEntites_Entites.DropDownItems
            RemoveHandler b.Click, AddressOf rbtDonnee_Entite_Click
            b.Dispose()
        Next b
        rbtEntites_Entites.DropDownItems.Clear()
        If Not _oPlanning Is Nothing Then
            ' An empty filter, an ascending sort on NUM_ENTITE and CurrentRows give every
            ' non-deleted entity in number order, so rows numbered 3, 1, 2 produce buttons 1, 2,
            ' 3.
            For Each LigneEntite In _oPlanning.dsConfigEntite.CONFIG_ENTITE.Select("", "NUM_ENTITE ASC", DataViewRowState.CurrentRows)
                b = New RibbonButton
                b.Text = LigneEntite.LABEL_ENTITE
                b.Value = LigneEntite.NUM_ENTITE
                b.Style = RibbonButtonStyle.Normal
                rbtEntites_Entites.DropDownItems.Add(b)
                AddHandler b.Click, AddressOf rbtDonnee_Entite_Click
            Next LigneEntite
            ' The entities panel is hidden when there are no entities to offer.
            If rbtEntites_Entites.DropDownItems.Count = 0 Then
                rpl_Donnees_Entites.Visible = False
            Else
                rpl_Donnees_Entites.Visible = True
            End If
            Configuration_Menu_Charger_Criteres_Rapides()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the technical-element drop-down, which is filled only for a multi-project planning.
    ''' </summary>
    Public Overloads Sub Configuration_Menu_Charger_Elements_Techniques()
        Dim b As RibbonButton
        Dim LigneElTechnique As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow
        For Each b In rbtDonnees_Technique.DropDownItems
            RemoveHandler b.Click, AddressOf rbtDonnees_Technique_Click
            b.Dispose()
        Next b
        rbtDonnees_Technique.DropDownItems.Clear()
        ' For an open planning that is not multi-project, the method returns right after clearing,
        ' without changing Visible and without refreshing the quick criteria. Only when no
        ' planning is open does the Else branch below hide the button.
        If _oPlanning IsNot Nothing AndAlso _oPlanning.Type_Planning <> eTypePlanning.Multiprojet Then Exit Sub
        If Not _oPlanning Is Nothing Then
            For Each LigneElTechnique In _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.Select("", "NUM_ELEMENT_TECHNIQUE ASC", DataViewRowState.CurrentRows)
                b = New RibbonButton
                rbtDonnees_Technique.DropDownItems.Add(b)
                b.Text = LigneElTechnique.LABEL_ELEMENT_TECHNIQUE
                b.Value = LigneElTechnique.NUM_ELEMENT_TECHNIQUE
                b.MinSizeMode = RibbonElementSizeMode.None
                b.MaxSizeMode = RibbonElementSizeMode.None
                b.Style = RibbonButtonStyle.Normal
                b.DropDownArrowDirection = RibbonArrowDirection.Left
                AddHandler b.Click, AddressOf rbtDonnees_Technique_Click
            Next LigneElTechnique
            If rbtDonnees_Technique.DropDownItems.Count = 0 Then
                rbtDonnees_Technique.Visible = False
            Else
                rbtDonnees_Technique.Visible = True
            End If
            Configuration_Menu_Charger_Criteres_Rapides()
        Else
            rbtDonnees_Technique.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the marker menu. It fills the menu only when both a planning and a Gantt form
    ''' exist, because whether each marker is listed depends on the Gantt form's active display
    ''' record.
    ''' </summary>
    Public Overloads Sub Configuration_Menu_Charger_Marqueurs()

        Dim prems_sep_marq As Boolean
        Dim ib As Integer = 0
        Dim ibp As RibbonButton

        ' The loop indexes and tests the type because the drop-down can also hold the
        ' RibbonSeparator added below, and only the buttons carry a Click handler.
        For i As Integer = ib To rbtEdition_Marqueurs.DropDownItems.Count - 1
            If rbtEdition_Marqueurs.DropDownItems(i).[GetType]() Is GetType(RibbonButton) Then
                ibp = DirectCast(rbtEdition_Marqueurs.DropDownItems(i), RibbonButton)
                RemoveHandler ibp.Click, AddressOf rbtMarqueur_Click
                ibp.Dispose()

            End If
        Next

        rbtEdition_Marqueurs.DropDownItems.Clear()

        If Not _oPlanning Is Nothing AndAlso _frmGantt IsNot Nothing Then

            Dim Row_Marq As dsConfigMarqueur.CONFIG_MARQUEURRow
            ' Rows come sorted by NUM_MARQUEUR, and the separator logic below depends on that
            ' order.
            For Each Row_Marq In _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)
                If Row_Marq.RowState <> DataRowState.Deleted Then
                    ' A marker is listed only when its label is not blank after trimming and the
                    ' active display's AFFICHE_MARQUEUR flag for that marker number is set.
                    If Row_Marq.LABEL_MARQUEUR.Trim <> String.Empty AndAlso _frmGantt.FormStatus.AffichageActif.Enregistrement.AFFICHE_MARQUEUR(Row_Marq.NUM_MARQUEUR) Then

                        Dim b As New RibbonButton


                        b.Value = Row_Marq.NUM_MARQUEUR
                        ' Check-style buttons; the visible check mark is an image set later by
                        ' Configuration_Menu_Checker_Marqueurs.
                        b.Style = RibbonButtonStyle.Check
                        ' Named markers show their label as it is; markers of any other type get a
                        ' trailing ellipsis.
                        If Row_Marq.TYPE_MARQUEUR = TypeMarqueur.MarqueurNomme Then
                            b.Text = Row_Marq.LABEL_MARQUEUR

                        Else
                            b.Text = Row_Marq.LABEL_MARQUEUR & "…"
                        End If

                        ' The first listed marker whose number exceeds DP_Constantes.nb_Marq gets
                        ' a single separator in front of it, and because of the sort, all higher
                        ' numbers follow it. With nb_Marq at 5 and markers 2, 5, 7, 9, the menu
                        ' reads 2, 5, separator, 7, 9.
                        If Row_Marq.NUM_MARQUEUR > DP_Constantes.nb_Marq Then
                            If Not prems_sep_marq Then
                                prems_sep_marq = True
                                Dim sep As New RibbonSeparator
                                rbtEdition_Marqueurs.DropDownItems.Add(sep)
                            End If

                        End If
                        rbtEdition_Marqueurs.DropDownItems.Add(b)
                        AddHandler b.Click, AddressOf rbtMarqueur_Click
                    End If
                End If
            Next Row_Marq
        End If
    End Sub

    ''' <summary>
    ''' Shows which markers are active on the Gantt form's current task. It reads each button's
    ''' Value as a marker number, so it must run after Configuration_Menu_Charger_Marqueurs. It does
    ''' nothing when there is no Gantt form or no current task.
    ''' </summary>
    Private Sub Configuration_Menu_Checker_Marqueurs()
        If _frmGantt Is Nothing Then Exit Sub
        If _frmGantt.getCurrent_Tache Is Nothing Then Exit Sub
        Dim num_tache As Integer = _frmGantt.getCurrent_Tache.ID_TACHE

        Dim ib As Integer = 0
        Dim ibp As RibbonButton

        For i As Integer = ib To rbtEdition_Marqueurs.DropDownItems.Count - 1
            If rbtEdition_Marqueurs.DropDownItems(i).[GetType]() Is GetType(RibbonButton) Then
                ibp = DirectCast(rbtEdition_Marqueurs.DropDownItems(i), RibbonButton)

                ' Activity is looked up by the current task's ID_TACHE and the marker number held
                ' in the button.
                If _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(num_tache, CInt(ibp.Value)) Then
                    ' An active marker gets the blue check image and is always enabled.
                    ibp.SmallImage = My.Resources.Images.Check_16_bleu
                    ibp.Enabled = True
                Else
                    ' An inactive marker is disabled only in Planification mode for a user who is
                    ' not an administrator. A button disabled here is enabled again only once its
                    ' marker becomes active, or when the menu is rebuilt.
                    If _oPlanning.ModeSaisie = eModeSaisie.Planification And _oPlanning.Utilisateur_Courant.Niveau_Acces <> eNiveauAcces.Administrateur Then ibp.Enabled = False
                    ' The check is cleared by assigning an empty 16 by 16 bitmap, not Nothing.
                    ibp.SmallImage = New Bitmap(16, 16)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the task colorisation choices. It collects claStrDonnee entries in
    ''' _tab_cbo_Xgantt_Coloriser, turns each entry into a check-style button, then selects the one
    ''' matching the active display. Both lists and the combo are cleared even when no planning is
    ''' open.
    ''' </summary>
    Public Overloads Sub Configuration_Menu_Charger_Couleurs()

        Dim blnDonneeTechniqueActive As Boolean = False
        Dim blnEntiteActive As Boolean = False
        Dim blnAutreSectionActive As Boolean = False

        Dim blnPremiereCoTechnique As Boolean
        Dim str_Free As String

        str_Free = _oLocal.GetText(My.Resources.ID_RES, "_#0305", "Même") ''même

        rcbAffichage_Couleur.TextBoxText = String.Empty
        rcbAffichage_Couleur.DropDownItems.Clear()
        _tab_cbo_Xgantt_Coloriser.Clear()
        _tab_cbo_Xgantt_Parcourir.Clear()

        If _oPlanning Is Nothing Then Exit Sub

        Dim DonneeNonMono As claStrDonnee
        ' The resource-group and resource entries are always added, both with number 1. In service
        ' mode their labels come from the system registry's label settings; otherwise they come
        ' from localized text.
        If _oPlanning.Mode_Service Then
            DonneeNonMono = New claStrDonnee("GROUPE_RESSOURCE", 1, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Libellés, eCleSysRegistre_Ressource.GroupeRessource)))
            _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
        Else
            DonneeNonMono = New claStrDonnee("GROUPE_RESSOURCE", 1, _oBag.Local.GetText(My.Resources.ID_RES, "_#0196", "Section").Clone())
            _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
        End If
        If _oPlanning.Mode_Service Then
            DonneeNonMono = New claStrDonnee("RESSOURCE", 1, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Libellés, eCleSysRegistre_Ressource.Ressource)))
            _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
        Else
            DonneeNonMono = New claStrDonnee("RESSOURCE", 1, _oBag.Local.GetText(My.Resources.ID_RES, "_#1541", "Machines").Clone())
            _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
        End If
        Dim LigneEntite As dsConfigEntite.CONFIG_ENTITERow
        ' Entities are taken in table row order rather than sorted, and deleted rows are skipped.
        ' Each entry carries its NUM_ENTITE.
        For Each LigneEntite In _oPlanning.dsConfigEntite.CONFIG_ENTITE.Rows
            If LigneEntite.RowState <> DataRowState.Deleted Then
                DonneeNonMono = New claStrDonnee("ENTITE", LigneEntite.NUM_ENTITE, LigneEntite.LABEL_ENTITE)
                _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
                blnEntiteActive = True
            End If
        Next
        blnPremiereCoTechnique = True
        ' In a multi-project planning, UNITE_OEUVRE and OPERATION entries, both numbered 0, are
        ' added only when their tables hold rows. These are followed by one entry per non-deleted
        ' technical element, each carrying its number.
        If _oPlanning.Type_Planning = eTypePlanning.Multiprojet Then
            Dim LigneElTechnique As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow
            If _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Rows.Count > 0 Then
                DonneeNonMono = New claStrDonnee("UNITE_OEUVRE", 0, _oLocal.GetText(My.Resources.ID_RES, "_#1382", "Unité d'œuvre").Clone())
                _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
            End If
            If _oPlanning.dsActivite.ACTIVITE.Rows.Count > 0 Then
                DonneeNonMono = New claStrDonnee("OPERATION", 0, _oLocal.GetText(My.Resources.ID_RES, "_#1328", "Opération").Clone())
                _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
            End If
            For Each LigneElTechnique In _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.Rows
                If LigneElTechnique.RowState <> DataRowState.Deleted Then
                    If blnDonneeTechniqueActive And blnPremiereCoTechnique Then
                    End If
                    DonneeNonMono = New claStrDonnee("ELEMENT_TECHNIQUE", LigneElTechnique.NUM_ELEMENT_TECHNIQUE, LigneElTechnique.LABEL_ELEMENT_TECHNIQUE)
                    _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
                    blnDonneeTechniqueActive = True
                    blnEntiteActive = True
                End If
            Next
        End If
        blnPremiereCoTechnique = True
        If _tab_cbo_Xgantt_Coloriser.Count = 0 Then
            DonneeNonMono = New claStrDonnee("AUCUN", 0, _oLocal.GetText(My.Resources.ID_RES, "_#2114", "Aucune donnée activée").Clone())
            _tab_cbo_Xgantt_Coloriser.Add(DonneeNonMono)
        End If
        If blnAutreSectionActive Then
            DonneeNonMono = New claStrDonnee("TOUS", 0, _oLocal.GetText(My.Resources.ID_RES, "_#0306", "Toutes les tâches").Clone())
            _tab_cbo_Xgantt_Parcourir.Add(DonneeNonMono)
        End If
        ' Each entry becomes a check-style button whose Value is the entry's Key, and the
        ' selection step below matches against that Value.
        For Each DonneeCbo As claStrDonnee In _tab_cbo_Xgantt_Coloriser
            Dim b As New RibbonButton(DonneeCbo.Label)
            b.Value = DonneeCbo.Key
            b.Style = RibbonButtonStyle.Check

            rcbAffichage_Couleur.DropDownItems.Add(b)
        Next

        If _frmGantt IsNot Nothing Then
            DonneeNonMono = New claStrDonnee(_frmGantt.FormStatus.AffichageActif.Enregistrement.ZONE_COULEUR_TACHE)
            ' The value to select is the display's stored colour zone rebuilt as Element, plus "_"
            ' and NumDonnee when that number is positive. For example, ENTITE with number 3 gives
            ' "ENTITE_3", and number 0 gives the bare element name.
            rcbAffichage_Couleur.Selected_Value = CStr(DonneeNonMono.Element & IIf(DonneeNonMono.NumDonnee > 0, "_" & DonneeNonMono.NumDonnee, ""))
            ' An empty Selected_Value means no button matched, so the choice falls back to
            ' "RESSOURCE". The warning appears only while _blnAlerteCouleur is False, and the
            ' progress display is stopped around the modal box, then restarted at step 25.
            If rcbAffichage_Couleur.Selected_Value = String.Empty Then
                If _blnAlerteCouleur = False Then
                    _oBag.Progression.Stop()
                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3304", "La couleur utilisée par le mode d'affichage, pour la colorisation des tâches, n'est plus valide%/La couleur de la ressource sera utilisée à la place"), _oBag.Local.GetText(My.Resources.ID_RES, "_#2193", "Attention"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _oBag.Progression.Start()
                    _oBag.Progression.ModifierProgression1(25, _oLocal.GetText(My.Resources.ID_RES, "_#2119", "Préparation de l'interface"))
                End If
                rcbAffichage_Couleur.Selected_Value = "RESSOURCE"
                _blnAlerteCouleur = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies four display flags from the form status into their ribbon check boxes. The parameter
    ''' is only read.
    ''' </summary>
    Public Sub Configuration_Menu_Affichage_Options(ByRef p_FormStatus As claGanttFormStatus)


        rckAffichage_Temps_Condenser.Checked = p_FormStatus.Echelle_Condensee
        rckAffichage_Liens_Directs.Checked = p_FormStatus.AffichageLiensDirects
        rckAffichage_Messages_Alerte.Checked = p_FormStatus.AffichageAlerte
        rckAffichage_Vue_Globale.Checked = p_FormStatus.AffichageVueGlobale

    End Sub

    ''' <summary>
    ''' Enables the navigation and highlighting buttons from the state of Evidence, and every one of
    ''' them also requires Planning_Ouvert. First, previous and next follow PositionDebut,
    ''' PositionPrecedente and PositionSuivante directly, while last is enabled when the position is
    ''' not at the end.
    ''' </summary>
    Public Sub Configuration_Menu_Parcourir(Optional ByVal p_ChangeContext As Boolean = False)
        Dim blnCoPrec As Boolean = True
        Dim blnCoSuiv As Boolean = True
        Dim blnPremiereParcourir As Boolean = False
        Dim blnFiltre As Boolean = False

        ' With no Evidence, every navigation button is disabled except rbtAccueil_Selectionner,
        ' whose state is left as it was.
        If Evidence Is Nothing Then
            rbtAccueil_Selection_Premier.Enabled = False
            rbtAccueil_Selectionner_Precedent.Enabled = False
            rbtAccueil_Selectionner_Suivant.Enabled = False
            rbtAccueil_Selectionner_Dernier.Enabled = False
            rbtAccueil_Mise_Evidence.Enabled = False
            rbtAccueil_Sous_Diagramme.Enabled = False
        Else
            If Evidence.Active_Parcours Then
                rbtAccueil_Selection_Premier.Enabled = Planning_Ouvert AndAlso Evidence.PositionDebut
                rbtAccueil_Selectionner_Precedent.Enabled = Planning_Ouvert AndAlso Evidence.PositionPrecedente
                rbtAccueil_Selectionner_Suivant.Enabled = Planning_Ouvert AndAlso Evidence.PositionSuivante
                rbtAccueil_Selectionner_Dernier.Enabled = Planning_Ouvert AndAlso Not Evidence.PositionFin
                rbtAccueil_Selectionner.Enabled = Planning_Ouvert
            Else
                rbtAccueil_Selection_Premier.Enabled = False
                rbtAccueil_Selectionner_Precedent.Enabled = False
                rbtAccueil_Selectionner_Suivant.Enabled = False
                rbtAccueil_Selectionner_Dernier.Enabled = False
                rbtAccueil_Selectionner.Enabled = False
            End If
            rbtAccueil_Mise_Evidence.Enabled = Planning_Ouvert AndAlso Evidence.Active_Mise_En_Evidence
            rbtAccueil_Sous_Diagramme.Enabled = Planning_Ouvert AndAlso Evidence.Active_Filtrage

            ' The highlight check is only ever cleared here, when Evidence is inactive; it is
            ' never set.
            If Not Evidence.Actif Then rbtAccueil_Mise_Evidence.Checked = False

            ' The sub-diagram check mirrors Evidence.Filter converted to Boolean.
            rbtAccueil_Sous_Diagramme.Checked = CBool(Evidence.Filter)
        End If
    End Sub

    ''' <summary>
    ''' Clears all five time-scale checks, then checks the one matching Num_Echelle_Temps. A value
    ''' outside 1 to 5 leaves none of them checked.
    ''' </summary>
    Public Sub Configuration_Menu_Echelle(ByVal p_FormStatus As claGanttFormStatus)

        rbtAccueil_Echelle_1.Checked = False
        rbtAccueil_Echelle_2.Checked = False
        rbtAccueil_Echelle_3.Checked = False
        rbtAccueil_Echelle_4.Checked = False
        rbtAccueil_Echelle_5.Checked = False

        Select Case p_FormStatus.Num_Echelle_Temps
            Case 1
                rbtAccueil_Echelle_1.Checked = True
            Case 2
                rbtAccueil_Echelle_2.Checked = True
            Case 3
                rbtAccueil_Echelle_3.Checked = True
            Case 4
                rbtAccueil_Echelle_4.Checked = True
            Case 5
                rbtAccueil_Echelle_5.Checked = True
        End Select

        rckAffichage_Temps_Condenser.Checked = p_FormStatus.Echelle_Condensee

    End Sub

    ''' <summary>
    ''' For each of the three known interaction modes exactly one pointer button ends up checked;
    ''' any other mode leaves the checks as they were.
    ''' </summary>
    Public Sub Configuration_Menu_ModePointeur(ByVal p_Mode_Interaction As VcInteractionMode)
        Select Case p_Mode_Interaction
            Case VcInteractionMode.VcInteractionModeDefault
                rbtAccueil_ModeSelection.Checked = True
                rbtAccueil_ModeCreation_Tache.Checked = False
                rbtAccueil_ModeCreation_Lien.Checked = False
            Case VcInteractionMode.VcInteractionModeCreateTask
                rbtAccueil_ModeSelection.Checked = False
                rbtAccueil_ModeCreation_Tache.Checked = True
                rbtAccueil_ModeCreation_Lien.Checked = False
            Case VcInteractionMode.VcInteractionModeCreateLink
                rbtAccueil_ModeSelection.Checked = False
                rbtAccueil_ModeCreation_Tache.Checked = False
                rbtAccueil_ModeCreation_Lien.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Opens the file named on the command line. A missing file or an unsupported extension shows
    ''' an error box and stops without opening anything.
    ''' </summary>
    Public Sub Fichier_Ouvrir_Par_ArgumentLigneCommande()

        Dim p_File As New claFileInfo
        If Not System.IO.File.Exists(_oWinMain.Argument_Fichier) Then
            MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#0600", "Le fichier '%1' est introuvable.", _oWinMain.Argument_Fichier), _oLocal.GetText(My.Resources.ID_RES, "_#2115", "Erreur d'ouverture"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' The path is opened as given; only the extension test ignores case.
            p_File.FilePath = _oWinMain.Argument_Fichier
            ' Only .dpl, .dpl2 and .mdpl2 endings are accepted.
            If Not (p_File.FilePath.ToLower.EndsWith(".dpl") Or p_File.FilePath.ToLower.EndsWith(".dpl2") Or p_File.FilePath.ToLower.EndsWith(".mdpl2")) Then
                MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#2116", "Le fichier %1 n'est pas un fichier avec une extension valide", _oWinMain.Argument_Fichier), _oLocal.GetText(My.Resources.ID_RES, "_#2115", "Erreur d'ouverture"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Only the .dpl ending marks the file as converted. "plan.DPL" sets IsConverted, while
            ' "plan.dpl2" does not, because it ends in "2".
            p_File.IsConverted = p_File.FilePath.ToLower.EndsWith(".dpl")
            p_File.Est_Fichier = True
            Planning_Ouvrir(p_File, 0)
        End If
    End Sub

    ''' <summary>
    ''' Opens the given document or, when p_FileInfo is Nothing, the last opened one. When there are
    ''' no recent documents or the LastPlanning setting is off, it only arranges the form with
    ''' Formulaire_Agencer.
    ''' </summary>
    Public Sub Fichier_Ouvrir_DocumentRecent(ByVal p_FileInfo As claFileInfo)
        If p_FileInfo Is Nothing Then
            ' Or evaluates both conditions, so the setting is read even when the recent count is
            ' 0.
            If _oBag.UserGlobalSettings.NbBasesRecentes = 0 Or Not _oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.LastPlanning) Then
                Formulaire_Agencer()
                Exit Sub
            End If
            p_FileInfo = _oBag.UserGlobalSettings.Dernier_Document_Ouvert
        End If
        ' Existence is checked only for file-based documents. Documents with Est_Fichier False go
        ' straight to Planning_Ouvrir.
        If p_FileInfo.Est_Fichier AndAlso Not File.Exists(p_FileInfo.FilePath) Then
            MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#0600", "Le fichier '%1' est introuvable.", p_FileInfo.FilePath), _oLocal.GetText(My.Resources.ID_RES, "_#2115", "Erreur d'ouverture"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Formulaire_Agencer()
            Exit Sub
        End If
        Planning_Ouvrir(p_FileInfo, 0)
    End Sub

End Class
