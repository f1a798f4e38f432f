Imports VSOrdo3

Partial Public Class frmDetailListeParametrable
    Inherits frmDetailRoot

#Region "MEMBRES"

#End Region
    Private Sub Grille_Configurer_MenusPopup(ByVal p_Row As dsTache1.TACHERow)
        '------------------------------------------------------------------
        'ROLE : Ajuster l'aspect des menus pour le noeud courant
        '------------------------------------------------------------------
        'MODIFS : 	
        '	Date :    Auteur :  Raison : 
        ' 04/04/06  Menus marqueurs
        '------------------------------------------------------------------
        Dim reader As dsConfigMarqueur0.CONFIG_MARQUEURRow
        Dim Flag_Afficher As Boolean
        Dim Flag_Sep As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim row() As DataRow

        Flag_Afficher = False
        Flag_Sep = False

        ' All ten marker items are hidden first so that only markers still configured and shown
        ' are made visible below. The array must hold at least ten entries.
        For i = 0 To 9
            _tab_pop_Tache_Marqueur(i).Visible = False
        Next

        '--- Liste de choix par defaut
        row = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)
        For j = 0 To row.Length - 1
            reader = row(j)

            ' Reading a field of a deleted row throws, so the row state is tested before
            ' LABEL_MARQUEUR is read.
            If reader.RowState <> DataRowState.Deleted Then
                ' A marker with a blank or whitespace-only label gets no menu entry.
                If reader.LABEL_MARQUEUR.Trim <> String.Empty Then
                    '--- exclure les marqueurs masqués
                    If _oAffichageActif Is Nothing OrElse _
                        _oAffichageActif.Enregistrement.AFFICHE_MARQUEUR(reader.NUM_MARQUEUR) Then
                        '--- Afficher le marqueur 
                        i = reader.NUM_MARQUEUR - 1
                        ' NUM_MARQUEUR maps to the menu slot one below it, so marker 3 uses
                        ' _tab_pop_Tache_Marqueur(2). Marker numbers must lie between 1 and 10, or
                        ' this indexing throws.
                        _tab_pop_Tache_Marqueur(i).Visible = True
                        ' Any shown marker makes the marker entry visible. The vertical separator
                        ' is shown only when a marker numbered above 5 is shown.
                        Flag_Afficher = True
                        '---
                        If reader.NUM_MARQUEUR > 5 Then
                            '--- Séparateur sauf pour le premier marqueur
                            Flag_Sep = True
                        End If
                        '--- Titre du menu
                        If reader.TYPE_MARQUEUR = eTypeMarqueur.marqueur_simple Then
                            ' Simple markers keep their label as it is; every other type gets an
                            ' ellipsis appended.
                            _tab_pop_Tache_Marqueur(i).Text = reader.LABEL_MARQUEUR
                        Else
                            '--- Ajouter des ... pour les marqueurs autres que sur-charge
                            _tab_pop_Tache_Marqueur(i).Text = reader.LABEL_MARQUEUR & "…"
                        End If
                        '--- Actif ?
                        _tab_pop_Tache_Marqueur(i).Checked = _
                            _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(p_Row.ID_TACHE, reader.NUM_MARQUEUR)
                        '--- Acces : Affichage actif - Le flag pour le marqueur de type Sur-charge
                        If Me._Flag_ModeConsultation And Not _oPlanning.Utilisateur_Courant.Test_Acces_Restreint() Then
                            ' In consultation mode without restricted access, a marker item is
                            ' enabled only when the marker is already active on the task, so it
                            ' can only be unchecked. Both sides of the And above are always
                            ' evaluated.
                            _tab_pop_Tache_Marqueur(i).Enabled = _tab_pop_Tache_Marqueur(i).Checked
                        Else
                            _tab_pop_Tache_Marqueur(i).Enabled = True
                        End If

                    End If
                End If
            End If
        Next

        ' The marker header and its separator appear only when at least one marker was shown.
        pop_Tache_Marqueurs.Visible = Flag_Afficher
        pop_Tache_sep_Marqueurs.Visible = Flag_Afficher
        pop_Tache_Marqueurs_sep_vertical.Visible = Flag_Sep

        ' Nothing in this method makes these two items visible again.
        If _oPlanning.Type_Planning = eTypePlanning.ePlanningMulti Then
            pop_Tache_Terminer_Liste.Visible = False
            pop_Tache_Diviser.Visible = False
        End If

        ' Consultation mode disables every editing action. Finishing stays available only to users
        ' with restricted access.
        If Me._Flag_ModeConsultation = True Then '--- Consultation de la commande --- '
            Me.f_DisableMenuItem(Me.pop_Tache_Planifier_Liste, True)

            If _oPlanning.Utilisateur_Courant.Test_Acces_Restreint() Then
                Me.f_DisableMenuItem(Me.pop_Tache_Terminer_Liste, False)
            Else
                Me.f_DisableMenuItem(Me.pop_Tache_Terminer_Liste, True)
            End If

            Me.f_DisableMenuItem(Me.pop_Tache_Verrouiller_Liste, True)
            Me.f_DisableMenuItem(Me.pop_Tache_Deplacer_Vers_Machine_Compatible, True)
            Me.f_DisableMenuItem(Me.pop_Tache_Reporter, True)
            Me.f_DisableMenuItem(Me.pop_Tache_Dupliquer, True)
            Me.f_DisableMenuItem(Me.pop_Tache_Supprimer, True)
            Me.f_DisableMenuItem(Me.pop_Tache_Diviser, True)
        Else
            ' Only a progress of exactly 100 counts as finished, and then only the undo entry is
            ' offered.
            If p_Row.DEGRE_AVANCEMENT = 100 Then
                Me.f_DisableMenuItem(Me.pop_Tache_Terminer, True)
                Me.f_DisableMenuItem(Me.pop_Tache_Non_Terminer, False)
            Else
                Me.f_DisableMenuItem(Me.pop_Tache_Terminer, False)
                Me.f_DisableMenuItem(Me.pop_Tache_Non_Terminer, True)
            End If

            Me.f_DisableMenuItem(Me.pop_Tache_Dupliquer, False)
            Me.f_DisableMenuItem(Me.pop_Tache_Supprimer, False)

            ' A locked task can only be unlocked: planning, moving, postponing and splitting are
            ' disabled.
            If p_Row.FLAG_TACHE_VERROUILLEE Then '--- Tache verrouillee --- '
                '---          
                Me.f_DisableMenuItem(Me.pop_Tache_Planifier_Liste, True)
                '---
                Me.f_DisableMenuItem(Me.pop_Tache_Verrouiller, True)
                Me.f_DisableMenuItem(Me.pop_Tache_Non_Verrouiller, False)
                '---
                Me.f_DisableMenuItem(Me.pop_Tache_Deplacer_Vers_Machine_Compatible, True)
                Me.f_DisableMenuItem(Me.pop_Tache_Reporter, True)
                '---
                Me.f_DisableMenuItem(Me.pop_Tache_Diviser, True)
            Else '--- Tache non verrouillee --- '
                '---
                Me.f_DisableMenuItem(Me.pop_Tache_Planifier_Liste, False)
                '---
                If p_Row.FLAG_TACHE_A_PLANIFIER Then
                    ' Enabling the parent list item above makes both entries visible. Only their
                    ' enabled state is chosen here, so whichever of plan or unplan applies is
                    ' offered.
                    Me.f_DisableMenuItem(Me.pop_Tache_Planifier, False)
                    Me.f_DisableMenuItem(Me.pop_Tache_Non_Planifier, True)
                Else
                    Me.f_DisableMenuItem(Me.pop_Tache_Planifier, True)
                    Me.f_DisableMenuItem(Me.pop_Tache_Non_Planifier, False)
                End If
                '---
                Me.f_DisableMenuItem(Me.pop_Tache_Verrouiller, False)
                Me.f_DisableMenuItem(Me.pop_Tache_Non_Verrouiller, True)
                '---
                Me.f_DisableMenuItem(Me.pop_Tache_Deplacer_Vers_Machine_Compatible, False)
                frmMain.DefInstance.MenusRibbonsDeplacerVers_Configurer(Me.popr_Tache, False, p_Row.ID_TACHE)
                Me.f_DisableMenuItem(Me.pop_Tache_Reporter, False)
                '---
                Me.f_DisableMenuItem(Me.pop_Tache_Diviser, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Disabling an item also hides all of its sub-items, and enabling it shows them all again. Any
    ''' sub-item visibility set before this call is overwritten, so set it afterwards.
    ''' </summary>
    Private Sub f_DisableMenuItem(ByRef p_menuItem As ToolStripMenuItem, ByVal p_disable As Boolean)
        '------------------------------------------------------------------
        'MODIFS : 	
        '	Date :    Auteur :  Raison : 
        '------------------------------------------------------------------
        Dim oSubItem As Object
        '--- Le menu item
        If p_disable Then
            '--- DESACTIVER Le menu item (Enabled = false)
            ' disable le menu item
            p_menuItem.Enabled = False

            ' cacher les sous menus
            For Each oSubItem In p_menuItem.DropDownItems
                oSubItem.Visible = False
            Next
        Else
            '--- ACTIVER Le menu item (Enabled = true)
            ' enable le menu item
            p_menuItem.Enabled = True

            ' afficher les sous menus
            For Each oSubItem In p_menuItem.DropDownItems
                oSubItem.Visible = True
            Next
        End If
    End Sub
    Private Sub f_Actualise_Boutons_Evidence()
        '----------------------------------------------------------------------------
        'ROLE : Afficher un texte adapté à l'état affiché
        '
        'MODIF	:
        '	Date :    Auteur :  Raison :
        ' 30/08/05  Gestion_Carte
        '----------------------------------------------------------------------------
        If _Flag_MettreEnEvidence = False Then
            btn_MettreEnEvidence.Text = _oBag.Local.GetText( _
            My.Resources.ID_RES, "_#1592", _
             "Mettre en évidence")
        Else
            btn_MettreEnEvidence.Text = _oBag.Local.GetText( _
             My.Resources.ID_RES, "_#1670", _
             "Annuler mise en évidence")
        End If
        If _Flag_Filtrer = False Then
            btn_Filtrer.Text = _oBag.Local.GetText( _
            My.Resources.ID_RES, "_#1593", _
            "Filtrer")
        Else
            btn_Filtrer.Text = _oBag.Local.GetText( _
             My.Resources.ID_RES, "_#1671", _
             "Annuler filtrage")
        End If
    End Sub
    Private Sub f_Me_Placer_au_Premier_Plan()
        '----------------------------------------
        'ROLE: Retrouver le FOCUS et restaurer le précédent état de la fenetre
        '----------------------------------------
        'MODIFS: 
        '.Date    .Qui  .Raison
        '----------------------------------------
        Me.Visible = True
        ' The saved state is restored; if _Last_WindowState was never set, its default is Normal.
        Me.WindowState = _Last_WindowState
        Me.BringToFront()
    End Sub
#Region "EVENTS_HANDLERS"
    Private Sub gri_liste_RightClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.RightClick
        '----------------------------------------------------------------------------
        'ROLE : Positionnement de la sélection sur la cellule survolée puis
        '       - affichage du menu contextuel
        '       - exploration de la structure hierarchique
        '----------------------------------------------------------------------------
        Dim xLocalPosition As Point
        Dim Id_Tache As Integer


        Id_Tache = Grille_Get_Id_Tache_Courant()
        ' -1 means no task row is current, and no menu is shown then.
        If Id_Tache = -1 Then Exit Sub
        ' No menu is offered before the list dataset is loaded.
        If _Flag_DatasetListeCharge = False Then Exit Sub

        Dim acell As dsTache1.TACHERow
        acell = _oPlanning.dsTache.TACHE.FindByID_TACHE(Id_Tache) '--- La tache selectionnee ---'
        ' The task may no longer exist in the planning dataset, and then no menu is shown.
        If acell Is Nothing Then Exit Sub
        Grille_Configurer_MenusPopup(acell)

        ' Grid coordinates are turned into screen coordinates and then into this form's client
        ' coordinates, because the menu is shown relative to the form.
        xLocalPosition = gri_Liste.PointToScreen(New Point(e.X, e.Y))
        popr_Tache.Show(Me, Me.PointToClient(xLocalPosition))
    End Sub
    Private Sub gri_Liste_ProcessingStep(ByVal sender As Object, ByRef e As CalreVo.Controls.VSProcessingStepEventArgs) Handles gri_Liste.ProcessingStep
        ' A stop requested in the progress window cancels the grid's processing; otherwise each
        ' step is forwarded to the progress display.
        If _oBag.Progression.ArretDemande Then
            e.Cancel = True
        Else
            _oBag.Progression.ModifierProgression1(e.StepPourcent, e.StepText)
        End If
    End Sub
    Private Sub grf_Liste_FilterChanged() Handles grf_Liste.FilterChanged
        ' Filter changes during form loading are ignored. Afterwards the list is flagged for
        ' recalculation before it is filtered again.
        If _FormulaireCharge Then
            Formulaire_Demande_Recalcul()
            Grille_Filtrer_Liste()
        End If
    End Sub
    Private Sub gri_Liste_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles gri_Liste.PreviewKeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F5 Then
            Grille_Charger(False)
        End If
    End Sub
#End Region
#Region "ACTIONS"
    Private Sub Action_Node_MiseEnEvidence()
        '--------------------------------------------------
        'ROLE : Bascule l'état de mise en évidence dans la grille
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        '--------------------------------------------------
        Me.TopMost = True
        ' This window stays topmost while the main form applies or cancels the highlight, then is
        ' released and takes the focus back. Either flag set applies highlight or filter; both
        ' cleared cancel it.
        If _Flag_MettreEnEvidence OrElse _Flag_Filtrer Then
            frmMain.DefInstance.Action_Mettre_En_Evidence_Recherche(_Flag_MettreEnEvidence, _Flag_Filtrer)
        Else
            frmMain.DefInstance.Action_Annuler_Mise_En_Evidence_Recherche()
        End If
        Me.TopMost = False
        Me.Focus()
    End Sub
    Private Sub Action_Node_Modifier()
        '--------------------------------------------------
        'ROLE : ouvre le détail du noeud actif 
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        ' 22/03/06  Ne modifier que si une tache est selectionnee
        ' 24/04/06  Réactivation de la liste si modif
        '--------------------------------------------------
        If Me.Action_Node_SelectionnerTache(False) Then
            ' Listeners are told to refresh the list after the task detail was edited, before this
            ' window comes back to the front.
            frmMain.DefInstance.Action_Node_Detail()

            '--- 
            RaiseEvent Actualise_Liste(Me, EventArgs.Empty)
            '---
            f_Me_Placer_au_Premier_Plan()
        End If
    End Sub
    Private Sub Action_Node_Modifier_Marqueur(ByVal p_NumMarqueur As Short)
        '----------------------------------------
        'ROLE: Appelle la même méthode du formulaire principal
        '----------------------------------------
        'MODIFS: 
        '.Date    .Qui  .Raison
        '----------------------------------------
        If Me.Action_Node_SelectionnerTache(False) Then
            frmMain.DefInstance.Action_Nodes_Modifier_Marqueur(p_NumMarqueur)
            f_Me_Placer_au_Premier_Plan()
        End If
    End Sub
    Private Sub Action_Node_Basculer_Aplanifier(ByVal p_Aplanifier As Boolean)
        '--------------------------------------------------
        'ROLE : bascule le noeud courant à planifier (générer des interruptions)
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        '--------------------------------------------------
        If Me.Action_Node_SelectionnerTache(False) Then
            frmMain.DefInstance.Action_Nodes_Basculer_Aplanifier(p_Aplanifier)
            f_Me_Placer_au_Premier_Plan()
        End If
    End Sub
    Private Sub Action_Node_Basculer_Termine(ByVal p_Termine As Boolean)
        '--------------------------------------------------
        'ROLE : bascule le noeud courant à terminé (accomplir à hauteur de 100%)
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        '--------------------------------------------------
        If Me.Action_Node_SelectionnerTache(False) Then
            frmMain.DefInstance.Action_Nodes_Basculer_Termine(p_Termine)
            f_Me_Placer_au_Premier_Plan()
        End If
    End Sub
    Private Sub Action_Node_Basculer_Verrou(ByVal p_Verrouiller As Boolean)
        '--------------------------------------------------
        'ROLE : bascule le noeud courant en état verrouillé/non verrouillé
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        '--------------------------------------------------
        If Me.Action_Node_SelectionnerTache(False) Then
            frmMain.DefInstance.Action_Nodes_Basculer_Verrou(p_Verrouiller)
            f_Me_Placer_au_Premier_Plan()
        End If
    End Sub
    Private Sub Action_Node_Reporter(ByVal p_TypeReport As eTypeReport, Optional ByVal p_intValeurReport As Integer = 0)
        '--------------------------------------------------
        'ROLE : effectue un report sur les noeuds selectionnés, 
        '       ET ceux situés sous le curseur
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        '--------------------------------------------------
        If Me.Action_Node_SelectionnerTache(False) Then
            ' Postponing and duplicating share one main-form call. The second argument is False
            ' here and True in Action_Node_Dupliquer.
            frmMain.DefInstance.Action_DupliquerReporter_Taches(p_TypeReport, False, p_intValeurReport)
            f_Me_Placer_au_Premier_Plan()
        End If
    End Sub
    Private Sub Action_Node_Dupliquer(ByVal p_TypeReport As eTypeReport, Optional ByVal p_intValeurReport As Integer = 0)
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        '--------------------------------------------------
        If Me.Action_Node_SelectionnerTache(False) Then
            frmMain.DefInstance.Action_DupliquerReporter_Taches(p_TypeReport, True, p_intValeurReport)
            f_Me_Placer_au_Premier_Plan()
        End If
    End Sub
    Private Sub Action_Node_Subdiviser()
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        '--------------------------------------------------
        If Me.Action_Node_SelectionnerTache(False) Then
            frmMain.DefInstance.Action_Nodes_Subdiviser()
            f_Me_Placer_au_Premier_Plan()
        End If
    End Sub
    Private Sub Action_Node_Supprimer_1_Tache()
        '--------------------------------------------------
        'MODIF 	
        '.date    .qui  .quoi
        '--------------------------------------------------
        Dim ligneSelect As Integer
        If Me.Action_Node_SelectionnerTache(False) Then
            ' The row index is saved before the deletion and set back afterwards, so the cursor
            ' returns to the same position in the list.
            ligneSelect = Me.gri_Liste.CurrentRowIndex
            frmMain.DefInstance.Action_Supprimer()
            f_Me_Placer_au_Premier_Plan()
            Me.gri_Liste.CurrentRowIndex = ligneSelect
        End If
    End Sub
    Private Function Action_Node_SelectionnerTache(ByVal p_Centrer As Boolean) As Boolean
        '----------------------------------------
        'ROLE: Appelle la méthode du formulaire principal qui sert à transmettre 
        '      la sélection d'une tâche et à la faire afficher dans la planning
        '----------------------------------------
        'RETOUR: True si la tache est detectee.
        '----------------------------------------
        'MODIFS: 
        '.Date    .Qui  .Raison
        '----------------------------------------
        Dim Id_Tache As Integer

        Id_Tache = Me.Grille_Get_Id_Tache_Courant()
        ' Any id from 0 up counts as a task. The main form's task actions work on this selection,
        ' so callers act only when True is returned.
        If Id_Tache > -1 Then
            frmMain.DefInstance.Action_Selectionner_Tache(Id_Tache, p_Centrer)
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub Action_Exporter(ByVal p_Id_Export As eTypeExportFichier, ByVal p_Item As ToolStripItem)
        '----------------------------------------------------------------------------------------------------
        'MODIF : 
        '   Le 02/01/2008 : message d'erreur si arret demandé pendant l'export à la place 
        '   de la boite de filtre
        ' 30/08/05  Gestion_Carte
        '----------------------------------------------------------------------------------------------------
        Me.btn_ts_Actions_Export.HideDropDown()
        ' The drop-down is closed before the export starts, and the layout is updated afterwards
        ' whatever the export did.
        _Id_TypeExport = p_Id_Export
        Select Case _Id_TypeExport

            Case eTypeExportFichier.eExportTableur
                Me.Grille_Exporter_Tableur()
            Case Else
                Me.Grille_Exporter_Fichier()
        End Select

        Me.Formulaire_Agencer_Export(p_Id_Export, p_Item)
    End Sub
#End Region
#Region "OPTIONS"
    Private Sub Options_Initialiser_Tri_Impression()
        Dim i As Integer

        For i = 0 To 2
            ' Tag is set to an empty string rather than left as Nothing, because later code reads
            ' Tag.length late-bound and would fail on Nothing. An empty Tag means no field is
            ' chosen.
            _tab_txt_Sort(i).BoxText = ""
            _tab_txt_Sort(i).Tag = ""
            _tab_rad_SortAsc(i).Checked = True
            _tab_rad_SortDesc(i).Checked = False
        Next

        txt_PageBreak.BoxText = ""
        txt_PageBreak.Tag = ""
        chk_PageBreak.Checked = False
        chk_BreakSumPrinted.Checked = False
        chk_ReportSumPrinted.Checked = False
    End Sub

    Private Sub Options_Ouvrir_Picker_Champ(ByVal p_Index As Integer)
        '------------------------------------------------------------------
        'ROLE : Ouvrir un picker allant taper dans le dataset de definition des champs.
        '	Remplir la textbox correspondante avec le champ sélectionné
        '			
        'MODIFS : 	
        '------------------------------------------------------------------
        Dim picker As frmPickerTreeView
        Dim oTxt As CalreVo.Controls.VSTextBox
        Dim xRect As Rectangle
        Dim xPoint As Point

        picker = New frmPickerTreeView(_oBag)
        ' Index 0 to 2 selects a sort slot; any higher index selects the page-break box.
        If p_Index < 3 Then
            oTxt = _tab_txt_Sort(p_Index)
        Else
            oTxt = txt_PageBreak
        End If

        With picker
            '--- Positions TopLeft de la grille (Décalés de la largeur du displatext box) ---
            If p_Index < 3 Then
                xRect = _tab_txt_Sort(p_Index).RectangleToScreen(_tab_txt_Sort(p_Index).ClientRectangle)
                ' The picker opens at the left edge of the input part of the box. With Width 200
                ' and BoxWidth 120, X moves right by 80.
                xRect.X += _tab_txt_Sort(p_Index).Width - _tab_txt_Sort(p_Index).BoxWidth
            Else
                xRect = txt_PageBreak.RectangleToScreen(txt_PageBreak.ClientRectangle)
                xRect.X += txt_PageBreak.Width - txt_PageBreak.BoxWidth
            End If

            .Location = xRect.Location

            '--- Assignation des datasets dt_Champ/dt_Groupe et drapeau spécifiant "Filtrage" ---
            .dt_Champ = _dt_ChampRef
            .dt_Groupe = _dt_Groupe
            .Flag_Picker_Filtre = False
            '--- Configuration de l'aspect de la grille et ouverture
            .Formulaire_Configurer(_oPlanning.Type_Planning)
            '--- Afficher l'ecran et si sélection faite remplir la case 
            If .ShowDialog = DialogResult.OK Then
                ' Code "?" clears the slot, and clearing the page-break field also unticks page
                ' break.
                If .Code_Choisi = "?" Then
                    oTxt.BoxText = ""
                    oTxt.Tag = ""
                    If p_Index = 3 Then
                        chk_PageBreak.Checked = False
                        Options_Agencer_Impression()

                    End If
                    Me.Select(True, True)
                Else
                    '--- On ne remplit que si le code existe
                    Options_Remplir_TextBox(p_Index, .Code_Choisi)
                    oTxt.Select()
                End If
            End If
        End With

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        picker.Dispose()
        picker = Nothing
        Formulaire_Agencer()

        ' A recalculation is requested even when the picker was cancelled.
        Formulaire_Demande_Recalcul()
    End Sub
    Private Sub Options_Remplir_TextBox(ByVal p_Index As Integer, ByVal p_FieldName As String)
        '----------------------------------------------------------------------------
        'ROLE : Vérifier l'implémentation du champ dans la base de données,
        '       puis assigner le dit champ au textbox spécifié
        '----------------------------------------------------------------------------
        'MODIFS : 	
        '	Date :    Auteur :  Raison : 
        ' 30/08/05  Gestion_Carte
        '----------------------------------------------------------------------------
        Dim drListeChamp As dsListeConfig.dtListeChampRow
        Dim msg As String
        Dim txt_caption As String
        Dim oTxt As CalreVo.Controls.VSTextBox

        If p_Index < 3 Then
            oTxt = _tab_txt_Sort(p_Index)
        Else
            oTxt = txt_PageBreak
        End If

        ' An empty or missing field name is ignored without a message.
        If p_FieldName Is Nothing OrElse p_FieldName.Length = 0 Then
            Exit Sub
        End If

        ' Rows.Find needs a primary key on _dt_ChampRef. Only fields marked GridEnabled are
        ' accepted; for any other field a warning is shown and the box keeps its previous field.
        drListeChamp = _dt_ChampRef.Rows.Find(p_FieldName)
        If drListeChamp IsNot Nothing AndAlso drListeChamp.GridEnabled Then
            With oTxt
                .Tag = p_FieldName
                .BoxText = drListeChamp.LongName
            End With
        Else
            '--- Afficher un avertissement où de toute façon cette donnée n'existe pas 
            txt_caption = _oLocal.GetText(My.Resources.ID_RES, "_#1656", _
                                "Ouverture d'une liste")
            msg = ""
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#1672", _
            "La donnée '%1'%/n'est pas disponible." & _
            "%/Une option de tri sur cette donnée a été ignoré.", p_FieldName)
            MessageBox.Show(Me, msg, Me.Text, _
            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
    Private Sub Options_Agencer_Tri(ByVal p_IndexSort As Integer)
        '-----------------------------------------------------------------------------
        'ROLE : Rendre les objets utiles pour la sélection de l'ordre du tri visibles
        '-----------------------------------------------------------------------------
        'MODIFS : 	
        '	Date :    Auteur :  Raison : 
        '-----------------------------------------------------------------------------
        Select Case p_IndexSort
            Case 0
                ' The first sort direction is always available; the second and third only once a
                ' field is chosen for them.
                pan_SortSens0.Enabled = True
            Case 1
                pan_SortSens1.Enabled = (txt_Sort1.Tag.length > 0)
            Case 2
                pan_SortSens2.Enabled = (txt_Sort2.Tag.length > 0)
        End Select
    End Sub
    Private Sub Options_Require_SQL_Sort()
        Dim i As Integer
        For i = 0 To 2
            If _tab_txt_Sort(i).Tag.length > 0 Or i = 0 Then
                '--- Ajout des champs sur lesquels on effectue Le tri
                _dt_ChampRef.RequireField(_tab_txt_Sort(i).Tag)
            End If
        Next

        If txt_PageBreak.Tag.length > 0 Then
            '--- Ajout des champs sur lesquels on effectue Le tri
            _dt_ChampRef.RequireField(txt_PageBreak.Tag)
        End If
    End Sub
    Private Function Options_Construire_SQL_Sort() As String
        '------------------------------------------------------------------
        'ROLE : Construit la phrase du SORT de la requete via les ordres
        '				de choix du tri
        'MODIFS : 	
        '	Date :		Auteur :	Raison : 
        '------------------------------------------------------------------
        Dim SQLSort As String
        Dim i As Integer

        SQLSort = ""
        For i = 0 To 2
            ' Empty slots are skipped, so no stray comma appears. Fields A, none and C descending
            ' give "A , C DESC"; no field at all gives an empty string.
            If _tab_txt_Sort(i).Tag.length > 0 Then
                If SQLSort.Length > 0 Then
                    SQLSort &= " , "
                End If
                SQLSort &= _tab_txt_Sort(i).Tag
                If _tab_rad_SortDesc(i).Checked Then SQLSort &= " DESC"
            End If
        Next
        Options_Construire_SQL_Sort = SQLSort
    End Function
#End Region
#Region "GRILLE"
    Private Sub Grille_Exporter_Tableur()
        '------------------------------------------------------------------
        'ROLE : Export vers le fichier tableur
        '------------------------------------------------------------------
        'MODIFS : 	
        '	Date :    Auteur :  Raison : 
        '------------------------------------------------------------------
        If _Id_Tableur = eTypeTableurExport.OpenOffice Then
            ' The OpenOffice setting exports in OpenOffice format; any other value uses Excel.
            _oBag.Progression.Titre = _oLocal.GetText(My.Resources.ID_RES, "_#1673", _
                        "Export %1 de la liste", "OpenOffice")
        Else
            _oBag.Progression.Titre = _oLocal.GetText(My.Resources.ID_RES, "_#1673", _
                "Export %1 de la liste", "Excel")
        End If
        _oBag.Progression.EtatText = _oLocal.GetText(My.Resources.ID_RES, "_#0914", _
                            "Etat")

        ' The cancel button sets the same stop request that gri_Liste_ProcessingStep checks to
        ' cancel the grid's processing.
        _oBag.Progression.AfficherBoutonAnnuler = True
        _oBag.Progression.Start()

        '--- Construire L'etiquette
        If _Flag_RecalculerListe Then
            ' The list is rebuilt first only when it is flagged for recalculation. A stop
            ' requested during the rebuild closes the progress window and skips the export.
            _oBag.Progression.ModifierProgression1(2, _oLocal.GetText(My.Resources.ID_RES, "_#1669", _
               "Construction de la liste"))

            Grille_Charger(False)
            If _oBag.Progression.ArretDemande Then
                _oBag.Progression.Stop()
                Exit Sub
            End If
        End If

        ' The list name is set as the grid caption before the export call.
        Me.gri_Liste.CaptionText = Me.txt_Nom_liste.BoxText     '--- Assigner un label a la grille
        If _Id_Tableur = eTypeTableurExport.OpenOffice Then
            gri_Liste.ExportOpenOffice()
        Else
            gri_Liste.ExportExcel()
        End If

        ' An error while closing the progress window is swallowed; the export has already run by
        ' then.
        Try
            _oBag.Progression.Stop()
        Catch
        End Try
    End Sub

#End Region
End Class
