' Sets the visibility, enabled state, check marks and captions of the Gantt form's context menus
' just before they are used: the task menu in read-only consultation, the task menu in editing
' (admin) mode, and the menu of the diagram background. All three read shared form state: the
' marked nodes in _NodeColMarked, the current task _TacheCurr, the current group _GroupNameCurr
' and its level, the marker configuration, the copy buffer dsCopieTache and the planning registry
' in _oPlanning. Each method first resets the items it owns and then overrides them branch by
' branch, so a later assignment always wins over an earlier one. The two task methods work on the
' same menu items, so each must set every item it depends on rather than rely on the other's last
' state.
Imports System.Windows.Forms
Imports DirectPlanning.AppLayer

Imports NETRONIC.XGantt

Partial Public Class frmGanttIndus
    Inherits frmGantt

#Region "   Declarations    "

    'Menus contextuels

#End Region

#Region "   Chargement Menu Contextuel de la Tache"

    ''' <summary>
    ''' Configuration du menu contextuel de la tache en mode Consultation
    ''' </summary>
    Private Sub MenusPop_Tache_Configurer_Consultation()

        ' Read-only variant: the markers are shown with their current state but cannot be toggled,
        ' and the editing actions are switched off or hidden whatever the selection.
        Dim strNodeDataTypeMarked As String
        Dim strTypeDataMarked As String
        Dim booMarqueurPrive As Boolean
        Dim booMarqueurPublic As Boolean
        Dim booMarqueur As Boolean
        Dim booPresenceExpl As Boolean

        Dim row As dsConfigMarqueur0.CONFIG_MARQUEURRow
        Dim idx As Integer

        '=================================
        'Valeurs par defaut
        '=================================
        booMarqueur = False
        booMarqueurPrive = False
        booMarqueurPublic = False
        booPresenceExpl = False

        strNodeDataTypeMarked = ""
        strTypeDataMarked = ""
        ' The ten marker slots start hidden; only the markers configured and displayed below are
        ' made visible again, so none is left over from a previous opening.
        For idx = 0 To 9
            _tab_pop_Tache_Marqueur(idx).Visible = False
        Next

        pop_Tache_Autres_Actions.Visible = False
        '=================================
        'Parametrage de la selection
        '=================================

        If _oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAcces.Reader Then
            f_DisableMenuItem(pop_Tache_Terminer_Liste, True)
        Else
            f_DisableMenuItem(pop_Tache_Terminer_Liste, True)
        End If
        pop_Tache_Copier.Enabled = False
        pop_Tache_Couper.Enabled = False
        pop_Tache_Coller.Enabled = False
        f_DisableMenuItem(pop_Tache_Etendre_Selection, False)
        f_DisableMenuItem(pop_Tache_Deplacer_Vers_Machine_Compatible, True)
        pop_Tache_Lier.Enabled = False
        f_DisableMenuItem(pop_Tache_Reporter, True)
        f_DisableMenuItem(pop_Tache_Dupliquer, True)

        f_DisableMenuItem(pop_Tache_Planifier_Liste, True)
        f_DisableMenuItem(pop_Tache_Verrouiller_Liste, True)
        f_DisableMenuItem(pop_Tache_Supprimer, True)
        f_DisableMenuItem(pop_Tache_Diviser, True)
        pop_Tache_Autres_Actions.Visible = False

        '================================================
        'Affectation des parametres d'environnement
        '================================================

        If Not (_NodeColMarked Is Nothing) AndAlso _NodeColMarked.Count = 1 AndAlso Not (_TacheCurr Is Nothing) Then

            ' Select with an empty filter returns the current rows sorted by NUM_MARQUEUR, so
            ' marker slots are filled in marker-number order.
            Dim tabRowMarqueur() As DataRow = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)
            Dim i As Integer
            For i = 0 To tabRowMarqueur.Length - 1
                row = DirectCast(tabRowMarqueur(i), dsConfigMarqueur0.CONFIG_MARQUEURRow)
                If Not (row.RowState = DataRowState.Deleted) Then
                    ' A configured marker whose label is blank or only spaces is never shown in
                    ' the menu.
                    If row.LABEL_MARQUEUR.Trim <> String.Empty Then
                        If _oFormStatus.AffichageActif.Enregistrement.AFFICHE_MARQUEUR(row.NUM_MARQUEUR) Then
                            ' Marker numbers map onto the ten-slot array by subtracting one:
                            ' marker 1 goes to slot 0, marker 10 to slot 9. A number outside 1..10
                            ' would index outside the array.
                            idx = row.NUM_MARQUEUR - 1
                            _tab_pop_Tache_Marqueur(idx).Visible = True
                            booMarqueur = True
                            ' Markers 1 to 5 count as private and 6 to 10 as public; the two flags
                            ' only decide whether the vertical separator between the two groups is
                            ' shown.
                            If row.NUM_MARQUEUR <= 5 Then
                                booMarqueurPrive = True
                            End If
                            If row.NUM_MARQUEUR > 5 Then
                                booMarqueurPublic = True
                            End If
                            ' On/off markers show their bare label; any other marker type gets a
                            ' trailing ellipsis, the usual sign that choosing it opens a further
                            ' prompt.
                            If row.TYPE_MARQUEUR = eTypeMarqueur.MarqueurON_OFF Then
                                _tab_pop_Tache_Marqueur(idx).Text = row.LABEL_MARQUEUR
                            Else
                                _tab_pop_Tache_Marqueur(idx).Text = row.LABEL_MARQUEUR & "…"
                            End If
                            ' The check mark reflects whether this marker is active on the current
                            ' task, as reported by IsActif for the task id and marker number.
                            _tab_pop_Tache_Marqueur(idx).Checked = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(_TacheCurr.ID_TACHE, row.NUM_MARQUEUR)
                            ' Disabled in consultation, so the user can see the marker state but
                            ' not change it.
                            _tab_pop_Tache_Marqueur(idx).Enabled = False
                        End If
                    End If
                End If
            Next
            pop_Tache_Detail.Visible = True
            pop_Tache_Marqueurs.Visible = booMarqueur
            pop_Tache_sep_Marqueurs.Visible = True
            ' Example: visible markers 2 and 7 set both flags and show the separator; visible
            ' markers 3 and 4 set only the private flag, so it stays hidden.
            pop_Tache_Marqueurs_sep_vertical.Visible = booMarqueurPublic And booMarqueurPrive
            pop_Tache_Etendre_Selection.Visible = True
            pop_Tache_Diviser.Visible = False
            f_DisableMenuItem(pop_Tache_Marqueurs, True)
            pop_Tache_Caler_Gamme_A_Droite.Visible = False
            pop_Tache_Caler_Gamme_A_Gauche.Visible = False
            f_DisableMenuItem(pop_Tache_Terminer_Liste, True)


        Else
            'aucune tache affichee ou plusieurs
            pop_Tache_Detail.Visible = False

            pop_Tache_Marqueurs.Visible = False
            pop_Tache_sep_Marqueurs.Visible = False
            pop_Tache_Etendre_Selection.Visible = False
            pop_Tache_Diviser.Visible = False

            pop_Tache_Autres_Actions.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Configuration du menu contextuel de la Tache en mode Admin
    ''' </summary>
    Private Sub MenusPop_Tache_Configurer_Admin()

        ' Editing variant: marker items are toggleable, and copy, cut, paste, lock, plan, finish,
        ' split, link and the routing alignment actions are enabled from counts taken over the
        ' whole marked selection and from the contents of the copy buffer.
        Dim strNodeDataTypeMarked As String
        Dim strTypeDataMarked As String
        Dim booMarqueurPrive As Boolean
        Dim booMarqueurPublic As Boolean
        Dim booMarqueur As Boolean
        Dim nbTacheVerrouillee As Integer
        Dim nbTachePlanifiee As Integer
        Dim nbTacheTerminee As Integer
        Dim booPresenceExpl As Boolean

        Dim row As dsConfigMarqueur0.CONFIG_MARQUEURRow
        Dim noeud As NETRONIC.XGantt.VcNode
        Dim rowDep As DataRow
        Dim idx As Integer
        Dim booLockTache As Boolean
        '=================================
        'Valeurs par defaut
        '=================================
        booMarqueur = False
        booMarqueurPrive = False
        booMarqueurPublic = False
        booPresenceExpl = False

        nbTacheVerrouillee = 0
        nbTachePlanifiee = 0
        nbTacheTerminee = 0
        strNodeDataTypeMarked = ""
        strTypeDataMarked = ""
        ' Passes False where the consultation setup passes True for the same item, since both
        ' methods configure the same shared marker menu.
        Me.f_DisableMenuItem(pop_Tache_Marqueurs, False)
        For idx = 0 To 9
            _tab_pop_Tache_Marqueur(idx).Visible = False
        Next


        '=================================
        'Parametrage de la selection
        '=================================

        'The selection contains only one task
        If Not (_NodeColMarked Is Nothing) AndAlso _NodeColMarked.Count = 1 AndAlso Not (_TacheCurr Is Nothing) Then

            Dim tabRowMarqueur() As DataRow
            Dim i As Integer
            tabRowMarqueur = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)

            For i = 0 To tabRowMarqueur.Length - 1
                row = DirectCast(tabRowMarqueur(i), dsConfigMarqueur0.CONFIG_MARQUEURRow)
                If Not (row.RowState = DataRowState.Deleted) Then
                    If row.LABEL_MARQUEUR.Trim <> String.Empty Then
                        If _oFormStatus.AffichageActif.Enregistrement.AFFICHE_MARQUEUR(row.NUM_MARQUEUR) Then
                            idx = row.NUM_MARQUEUR - 1
                            _tab_pop_Tache_Marqueur(idx).Visible = True
                            booMarqueur = True
                            If row.NUM_MARQUEUR <= 5 Then
                                booMarqueurPrive = True
                            End If
                            If row.NUM_MARQUEUR > 5 Then
                                booMarqueurPublic = True
                            End If
                            If row.TYPE_MARQUEUR = eTypeMarqueur.MarqueurON_OFF Then
                                _tab_pop_Tache_Marqueur(idx).Text = row.LABEL_MARQUEUR
                            Else
                                _tab_pop_Tache_Marqueur(idx).Text = row.LABEL_MARQUEUR & "…"
                            End If
                            _tab_pop_Tache_Marqueur(idx).Checked = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(_TacheCurr.ID_TACHE, row.NUM_MARQUEUR)
                            ' Unlike the consultation setup, marker items are enabled here so the
                            ' user can switch them on the current task.
                            _tab_pop_Tache_Marqueur(idx).Enabled = True
                        End If
                    End If
                End If
            Next

            pop_Tache_Marqueurs.Visible = booMarqueur
            pop_Tache_Detail.Visible = True
            pop_Tache_sep_Marqueurs.Visible = True
            pop_Tache_Marqueurs_sep_vertical.Visible = booMarqueurPublic And booMarqueurPrive '10/01/2009
            pop_Tache_Etendre_Selection.Visible = True
            pop_Tache_Lier.Enabled = True
            ' Splitting is offered for a single task except in SUIVI_TACHE plannings.
            If (_oPlanning.Type_Planning = eTypePlanning.SUIVI_TACHE) Then
                pop_Tache_Diviser.Visible = False
            Else
                pop_Tache_Diviser.Visible = True
            End If

            '21/12/2010 convergence Indus avec X Gantt
            If _oPlanning.Type_Planning <> eTypePlanning.SUIVI_TACHE Then
                pop_Tache_Autres_Actions.Visible = False
            End If

            '27/03/2012 TOM_V3
            '---------------------------
            If _oPlanning.Type_Planning = eTypePlanning.SUIVI_TACHE Then
                pop_Tache_Caler_Gamme_A_Droite.Enabled = False
                pop_Tache_Caler_Gamme_A_Gauche.Enabled = False
            ElseIf _oPlanning.SysRegistre.Mode_Aide_Planification Then
                If _oPlanning.SysRegistre.Mode_Calage_Droite OrElse _oPlanning.SysRegistre.Mode_Calage_Gauche Then
                    pop_Tache_Caler_Gamme_A_Droite.Enabled = True
                    pop_Tache_Caler_Gamme_A_Gauche.Enabled = True
                Else
                    pop_Tache_Caler_Gamme_A_Droite.Enabled = False
                    pop_Tache_Caler_Gamme_A_Gauche.Enabled = False
                End If
            Else
                pop_Tache_Caler_Gamme_A_Droite.Enabled = False
                pop_Tache_Caler_Gamme_A_Gauche.Enabled = False
            End If
            ' Linking is switched off at the end of this branch, so a single marked task always
            ' ends with linking disabled whatever was set just above.
            pop_Tache_Lier.Enabled = False

        Else
            'aucune tache affichee ou plusieurs
            pop_Tache_Detail.Visible = False

            pop_Tache_Marqueurs.Visible = False
            pop_Tache_sep_Marqueurs.Visible = False
            pop_Tache_Etendre_Selection.Visible = False
            pop_Tache_Diviser.Visible = False

            pop_Tache_Autres_Actions.Visible = False

            'Gestion de la contrainte Lier
            If _oPlanning.Type_Planning <> eTypePlanning.SUIVI_TACHE Then
                ' With no or several marked tasks, linking depends on the projection zone holding
                ' resources and on f_Nodes_Lier_Possible. In SUIVI_TACHE plannings the linking
                ' item keeps whatever state it already had.
                If FormStatus.AffichageActif.ZoneProjection.TypeDonnee = "RESSOURCE" Then
                    If f_Nodes_Lier_Possible() = True Then
                        pop_Tache_Lier.Enabled = True
                    Else
                        pop_Tache_Lier.Enabled = False
                    End If
                Else
                    pop_Tache_Lier.Enabled = False
                End If
            End If

        End If

        ' Becomes True as soon as one marked node lies entirely inside the scheduling window; it
        ' feeds the visibility of the routing alignment items below.
        booLockTache = False 'Controle de la possibilité de caller la gamme par les menus
        '--------------------------------------
        'Parcours de la selection de sous taches
        ' recherche des opertaions verrouillees, terminees ou planifiees
        '--------------------------------------
        If Not (_NodeColMarked Is Nothing) Then
            ' A single pass over the selection counts locked, finished and planned nodes and tests
            ' the scheduling window, so the later comparisons with _NodeColMarked.Count can tell
            ' "all", "none" and "some".
            For Each noeud In _NodeColMarked
                '- Indicateur Verrouillage
                If noeud.DataField(25) = 1 Then
                    nbTacheVerrouillee = nbTacheVerrouillee + 1
                    booPresenceExpl = True
                End If
                '- Indicateur Terminée
                If noeud.DataField(27) = "100" Then
                    nbTacheTerminee = nbTacheTerminee + 1
                End If
                '- Indicateur Planifiee
                If noeud.DataField(26) = 1 Then
                    nbTachePlanifiee = nbTachePlanifiee + 1
                End If
                'Test pour l'activation des options de caler gammes
                If booLockTache = False Then
                    ' The node passes only if its start is on or after the scheduling start and
                    ' its end on or before the scheduling end.
                    If noeud.DataField(eVCHierarchyCol.StartTime) >= _oPlanning.SysRegistre.Date_Debut_Ordonnancement _
                        AndAlso noeud.DataField(eVCHierarchyCol.EndTime) <= _oPlanning.SysRegistre.Date_Fin_Ordonnancement Then
                        booLockTache = True
                    End If
                End If

            Next
        End If

        ' The alignment items are shown only when some marked node is inside the scheduling window
        ' and neither alignment mode is active in the registry.
        If booLockTache = True AndAlso _oPlanning.SysRegistre.Mode_Calage_Gauche = False AndAlso _oPlanning.SysRegistre.Mode_Calage_Droite = False Then
            pop_Tache_Caler_Gamme_A_Gauche.Visible = True
            pop_Tache_Caler_Gamme_A_Droite.Visible = True
        Else
            pop_Tache_Caler_Gamme_A_Gauche.Visible = False
            pop_Tache_Caler_Gamme_A_Droite.Visible = False
        End If

        '------------------------------------------------------
        'si la planification ne contient que des 
        'taches verouillees ET/ou terminees
        'Il est donc impossible de verrouiller, dévérouiller, ... des taches
        '------------------------------------------------------

        If booPresenceExpl Then
            'Bouton executé capable
            pop_Tache_Copier.Enabled = True
            ' With at least one locked task the selection can be copied but not cut.
            pop_Tache_Couper.Enabled = False

            For idx = 0 To 9
                Me.f_DisableMenuItem(_tab_pop_Tache_Marqueur(idx), False)
            Next

            Me.f_DisableMenuItem(pop_Tache_Reporter, True)
            Me.f_DisableMenuItem(pop_Tache_Dupliquer, False)
            Me.f_DisableMenuItem(pop_Tache_Etendre_Selection, False)
            Me.f_DisableMenuItem(pop_Tache_Planifier_Liste, True)
            Me.f_DisableMenuItem(pop_Tache_Verrouiller_Liste, False)

            ' Lock is offered only if some marked task is not yet locked, while unlock stays
            ' available. Example: 3 marked and 3 locked gives lock off and unlock on; 2 locked out
            ' of 3 leaves both on.
            If nbTacheVerrouillee = _NodeColMarked.Count Then
                pop_Tache_Verrouiller.Enabled = False
                pop_Tache_Non_Verrouiller.Enabled = True
            Else
                pop_Tache_Verrouiller.Enabled = True
                pop_Tache_Non_Verrouiller.Enabled = True
            End If

            pop_Tache_Supprimer.Enabled = True
            Me.f_DisableMenuItem(pop_Tache_Diviser, True)

            '21/12/2010 convergence Indus avec X Gantt
            pop_Tache_Autres_Actions.Visible = False
            Me.f_DisableMenuItem(pop_Tache_Deplacer_Vers_Machine_Compatible, True)

        Else

            pop_Tache_Copier.Enabled = True
            pop_Tache_Couper.Enabled = True

            For idx = 0 To 9
                Me.f_DisableMenuItem(_tab_pop_Tache_Marqueur(idx), False)
            Next

            Me.f_DisableMenuItem(pop_Tache_Etendre_Selection, False)
            Me.f_DisableMenuItem(pop_Tache_Deplacer_Vers_Machine_Compatible, False)
            Me.f_DisableMenuItem(pop_Tache_Reporter, False)
            Me.f_DisableMenuItem(pop_Tache_Dupliquer, False)
            Me.f_DisableMenuItem(pop_Tache_Planifier_Liste, False)
            ' Three cases on the planned count: all marked tasks planned, none planned, or a mix.
            ' In the mixed case both plan and unplan are enabled.
            If nbTachePlanifiee = _NodeColMarked.Count Then
                Me.f_DisableMenuItem(pop_Tache_Planifier, False)
                Me.f_DisableMenuItem(pop_Tache_Non_Planifier, True)
            ElseIf nbTachePlanifiee = 0 Then
                pop_Tache_Planifier.Enabled = False
                pop_Tache_Non_Planifier.Enabled = True
            Else
                pop_Tache_Planifier.Enabled = True
                pop_Tache_Non_Planifier.Enabled = True
            End If

            Me.f_DisableMenuItem(pop_Tache_Terminer_Liste, False)
            ' Finish is offered unless every marked task is already finished; unfinish stays
            ' enabled in both cases.
            If nbTacheTerminee = _NodeColMarked.Count Then
                pop_Tache_Terminer.Enabled = False
                pop_Tache_Non_Terminer.Enabled = True
            Else
                pop_Tache_Terminer.Enabled = True
                pop_Tache_Non_Terminer.Enabled = True
            End If

            Me.f_DisableMenuItem(pop_Tache_Verrouiller_Liste, False)
            pop_Tache_Verrouiller.Enabled = True
            pop_Tache_Non_Verrouiller.Enabled = False

            pop_Tache_Supprimer.Enabled = True
            Me.f_DisableMenuItem(pop_Tache_Diviser, False)
            If _oPlanning.Type_Planning = eTypePlanning.SUIVI_TACHE Then
                pop_Tache_Lier.Enabled = False
            End If
        End If
        ''================================================
        'Affectation des parametres du presse-papier
        ''================================================


        pop_Tache_Coller.Visible = True
        ' Paste is decided from the copy buffer: it is enabled when all buffered tasks share one
        ' group value, or otherwise when at least one of them belongs to the group under the
        ' cursor.
        If _oPlanning.dsCopieTache.TACHE.Rows.Count > 0 Then
            'presence d'au moins une tache dans le presse-papier
            Dim booMemeGroupe As Boolean
            Dim booGroupDest As Boolean
            Dim rowTach As dsTache1.TACHERow

            booMemeGroupe = True
            booGroupDest = False

            For Each rowDep In _oPlanning.dsCopieTache.TACHE.Select("", "", DataViewRowState.CurrentRows)
                rowTach = DirectCast(rowDep, dsTache1.TACHERow)
                ' The group value of each buffered task is read through the key of the active
                ' projection zone, so the same buffer can give different results under another
                ' display.
                strTypeDataMarked = _oAppDonnee.GetDonnee_ByCleDonnee(rowTach, _oFormStatus.AffichageActif.ZoneProjection.Key)
                rowDep = rowTach

                ' The first buffered task's value becomes the reference; any later task with a
                ' different value clears booMemeGroupe.
                If strNodeDataTypeMarked.Length = 0 Then
                    strNodeDataTypeMarked = strTypeDataMarked
                Else
                    If strTypeDataMarked <> strNodeDataTypeMarked Then
                        booMemeGroupe = False
                    End If
                End If

                ' Records whether any buffered task belongs to the current group, which matters
                ' only when the buffer mixes groups.
                If strTypeDataMarked = _GroupNameCurr Then
                    booGroupDest = True
                End If
            Next
            'presence d'au moins une tache du groupe destinataire
            'ET
            'la demande de validation de destinataire n'est plus active. OK pour affichage du menu Paste
            If booMemeGroupe Then
                pop_Tache_Coller.Enabled = True
            Else
                pop_Tache_Coller.Enabled = booGroupDest
            End If

        Else
            '============================================
            ' le presse-papier est vide
            '============================================
            pop_Tache_Coller.Enabled = False
        End If
        ''================================================
        'Affectation des droits du niveau d'accès
        ''================================================

        If _oPlanning.Type_Planning = eTypePlanning.SUIVI_TACHE Then
            pop_Tache_Terminer_Liste.Visible = False
            pop_Tache_Etendre_Selection.Visible = True
            pop_Tache_Deplacer_Vers_Machine_Compatible.Visible = True
            pop_Tache_Lier.Visible = True
        End If

        '===============================
        'Option d'affichage de la fiche tache X-Gantt
        '--------------------------------------------------------
        pop_Tache_Autres_Actions.Visible = False

        ' These assignments run last, so the alignment items always end up hidden, overriding the
        ' visibility computed from booLockTache.
        pop_Tache_Caler_Gamme_A_Droite.Visible = False
        pop_Tache_Caler_Gamme_A_Gauche.Visible = False

        pop_Tache_Autres_Actions_Sep_1.Visible = False
        pop_Tache_Detail_XGantt.Visible = False
        ' The X-Gantt task detail item appears only when the user global setting is present and
        ' equals "true" after trimming, compared without regard to case; any other value keeps it
        ' hidden.
        If String.IsNullOrEmpty(_oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.IsTaskDetailXGanttAllowedInDirectPlaningGantt)) = False AndAlso _oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.IsTaskDetailXGanttAllowedInDirectPlaningGantt).ToString.Trim.ToLower = "true" Then
            pop_Tache_Autres_Actions_Sep_1.Visible = True
            pop_Tache_Detail_XGantt.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Configuration du Menu contextuel du diagramme
    ''' </summary>
    Private Sub MenusPopup_Diagramme_Configurer()

        ' Configures the background menu: paste from the copy buffer, direct task creation and the
        ' resource calendar for the group under the cursor, the interaction mode check marks, and
        ' restrictions from the access level, input mode and planning type.
        Dim strCopyTypeMarked As String
        Dim strTypeMarked As String
        Dim booTacheEnregistre As Boolean

        strTypeMarked = ""
        strCopyTypeMarked = ""
        booTacheEnregistre = False
        If Not (obj_gantt.NodeCollection Is Nothing) Then
            ' The chart counts as holding tasks when its node collection exists and is not empty;
            ' this picks which creation and calendar options are offered.
            booTacheEnregistre = (obj_gantt.NodeCollection.Count > 0)
        End If
        '06/01/2010
        pop_Diagramme_Creer_Tache.Tag = Nothing

        ' Paste is considered only on the top group level, and shown only with unrestricted access
        ' outside consultation mode.
        If _GroupLevelCurr = 1 Then
            If (_oPlanning.Acces_Restreint = False) And (_oPlanning.ModeSaisie <> eModeSaisie.Consultation) Then
                pop_Diagramme_Coller.Visible = True
            Else
                pop_Diagramme_Coller.Visible = False
            End If

            'Initialisation du test 
            '--------------------------------------------------
            If _oPlanning.dsCopieTache.TACHE.Rows.Count > 0 Then
                Dim rowDep As DataRow
                Dim rowTach As dsTache1.TACHERow
                Dim booMemeGroupe As Boolean
                Dim booGroupDest As Boolean

                booMemeGroupe = True
                booGroupDest = False

                ' Same rule as in the admin task menu: paste is enabled when all buffered tasks
                ' share one group value, otherwise only when one of them is in the current group.
                For Each rowDep In _oPlanning.dsCopieTache.TACHE.Select("", "", DataViewRowState.CurrentRows)
                    rowTach = DirectCast(rowDep, dsTache1.TACHERow)
                    strTypeMarked = _oAppDonnee.GetDonnee_ByCleDonnee(rowTach, _oFormStatus.AffichageActif.ZoneProjection.Key)

                    If strCopyTypeMarked.Length = 0 Then
                        strCopyTypeMarked = strTypeMarked
                    Else
                        If strTypeMarked <> strCopyTypeMarked Then
                            booMemeGroupe = False
                        End If
                    End If


                    If strTypeMarked = _GroupNameCurr Then
                        booGroupDest = True
                    End If
                Next

                ' Even with a suitable buffer, restricted access or consultation mode keeps paste
                ' disabled.
                If (_oPlanning.Acces_Restreint = False) And (_oPlanning.ModeSaisie <> eModeSaisie.Consultation) Then
                    If booMemeGroupe Then
                        pop_Diagramme_Coller.Enabled = True
                    Else
                        pop_Diagramme_Coller.Enabled = booGroupDest
                    End If
                Else
                    pop_Diagramme_Coller.Enabled = False
                End If
            Else
                pop_Diagramme_Coller.Enabled = False
            End If
        Else
            pop_Diagramme_Coller.Visible = False
        End If

        '--------------------------------------------------
        'Configuration des options 
        '   calendrier
        '   creation tache
        '--------------------------------------------------

        If booTacheEnregistre Then
            ' The calendar item starts hidden and is shown again only when the group resolves to a
            ' resource.
            pop_Diagramme_Calendrier.Visible = False
            Dim oZoneGroup As claZoneDonnee = Me.Xgantt_Get_ZoneProjection_LevelCurr

            If Not (oZoneGroup Is Nothing) Then
                Dim strGroupName As String
                Dim rowRes As dsRessource0.RESSOURCERow
                Dim rowGr As dsGroupeRessource0.GROUPE_RESSOURCERow

                strGroupName = _GroupNameCurr
                ' A group name ending in " [*]" has that suffix removed before the lookup, so the
                ' marked name still resolves to its record.
                If strGroupName.EndsWith(" [*]") Then
                    strGroupName = strGroupName.Replace(" [*]", String.Empty)

                End If
                ' Only a first-level resource zone gives a concrete resource. Its code goes into
                ' the create-task item's Tag and its calendar code into the calendar item's Tag,
                ' and the calendar caption is built from a localized text with the resource code
                ' in place of %1.
                If oZoneGroup.TypeDonnee = "RESSOURCE" AndAlso oZoneGroup.NumDonnee = 1 Then
                    rowRes = _oAppDonnee.GetRessource_ByZone(oZoneGroup, strGroupName)
                    If Not (rowRes Is Nothing) Then
                        pop_Diagramme_Creer_Tache.Visible = True
                        pop_Diagramme_Creer_Tache.Tag = rowRes.COD_RESSOURCE
                        pop_Diagramme_sep_tache.Visible = True
                        pop_Diagramme_Calendrier.Visible = True
                        pop_Diagramme_Calendrier.Enabled = True
                        pop_Diagramme_Calendrier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0713", "Calendrier de '%1'…", rowRes.COD_RESSOURCE)
                        pop_Diagramme_Calendrier.Tag = rowRes.COD_CALENDRIER
                    End If
                ElseIf oZoneGroup.TypeDonnee = "GROUPE_RESSOURCE" AndAlso oZoneGroup.NumDonnee = 1 Then
                    rowGr = _oAppDonnee.GetGroupeRessource_ByZone(oZoneGroup, strGroupName)
                    If Not (rowGr Is Nothing) Then
                        pop_Diagramme_Creer_Tache.Visible = False
                        pop_Diagramme_sep_tache.Visible = False
                        pop_Diagramme_Calendrier.Visible = False
                    End If
                End If

            End If

        Else
            ' On an empty chart, task creation is offered without a resource in the Tag and no
            ' calendar is shown.
            pop_Diagramme_Creer_Tache.Visible = True
            pop_Diagramme_sep_tache.Visible = True
            pop_Diagramme_Calendrier.Visible = False
        End If

        '--------------------------------------------------
        'Configuration des options 
        '   mode selection
        '   creation tache
        '   creation lien
        '--------------------------------------------------
        Select Case obj_gantt.InteractionMode
            Case VcInteractionMode.vcInteractionModeSelection
                pop_Diagramme_ModeCreationLien.Checked = False
                pop_Diagramme_ModeCreationTache.Checked = False
                pop_Diagramme_ModeSelection.Checked = True
            Case VcInteractionMode.vcInteractionModeNodeCreation
                pop_Diagramme_ModeCreationLien.Checked = False
                pop_Diagramme_ModeCreationTache.Checked = True
                pop_Diagramme_ModeSelection.Checked = False
            Case VcInteractionMode.vcInteractionModeLinkCreation
                pop_Diagramme_ModeCreationLien.Checked = True
                pop_Diagramme_ModeCreationTache.Checked = False
                pop_Diagramme_ModeSelection.Checked = False
        End Select
        '-------------------------------------------------
        'Parametres par niveau d'acces
        '-------------------------------------------------
        If Not (_oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAcces.Writer) And Not (_oPlanning.Utilisateur_Courant.Niveau_Acces = eNiveauAcces.Admin) Then
            pop_Diagramme_ModeCreationLien.Visible = False
            pop_Diagramme_ModeCreationTache.Visible = False
            pop_Diagramme_ModeSelection.Visible = True

            pop_Diagramme_Creer_Tache.Visible = False
            pop_Diagramme_sep_tache.Visible = False
        Else
            pop_Diagramme_ModeCreationLien.Visible = True
            pop_Diagramme_ModeCreationTache.Visible = True
            pop_Diagramme_ModeSelection.Visible = True
        End If

        ' All mode and creation items are re-enabled on each call before the input mode check, so
        ' a disabled state from consultation never carries over.
        pop_Diagramme_ModeCreationLien.Enabled = True
        pop_Diagramme_ModeCreationTache.Enabled = True
        pop_Diagramme_ModeSelection.Enabled = True
        pop_Diagramme_Creer_Tache.Enabled = True

        '-------------------------------------------------
        'Parametres par mode de saisie
        '-------------------------------------------------
        If _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
            pop_Diagramme_ModeCreationLien.Enabled = False
            pop_Diagramme_ModeCreationTache.Enabled = False
            pop_Diagramme_Creer_Tache.Enabled = False

        End If

        ' Link creation mode is hidden in SUIVI_TACHE plannings, whatever the access level set
        ' above.
        If _oPlanning.Type_Planning = eTypePlanning.SUIVI_TACHE Then
            pop_Diagramme_ModeCreationLien.Visible = False
        End If


    End Sub

#End Region

End Class
