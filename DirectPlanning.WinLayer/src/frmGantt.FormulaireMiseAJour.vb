Imports System.Drawing.Drawing2D
Imports NETRONIC.XGantt
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer
Imports DirectPlanning.WinLayer.dsTache1
Imports System.ComponentModel
Imports VsOrdoDll

Partial Public Class frmGantt
    Inherits frmMDIRoot

    'XGantt - Seuls les objets Node et DateLimiteObject ont un KEY
    'xgantt

    'Objet node XGantt qui est courant
    'Tooltip
    'Le formulaire Xgantt actuel est gelé

#Region "Initialisations composant graphique XGantt"

#End Region

#Region "Propriétés"

    'Nouveaux objets pour temps de chargement (evol 11.5)
    'données de tri au niveau des tâches (groupe)
    ' (ex: pour une opération classique, le Groupe correspond à la ressource affectée principale)
    'donnéeTri correspond à une rupture dans la liste alors que donneeProTri est la même donnée mais triée par projection décroissante (donnée principale en premier)
    'donneeGrp correspond à la donnée de groupage (groupe et projection identiques)
    'donneePro correspond à la donnée de projection affichée

    'Spécification Complexité des couleurs (IHM 6)
#End Region

#Region "m_sub"

    ''' <summary>
    ''' Every layer is made fixed first. Then, for temporary and definitive plannings only, layers
    ''' whose name starts with NOM_LAYER_TACHE become horizontally resizable. Any other planning
    ''' type keeps all layers fixed.
    ''' </summary>
    Public Sub Formulaire_Active_Redimensionnement()

        Dim i As Integer
        Dim Layer As VcLayer
        For i = 0 To _obj_Gantt.LayerCollection.Count - 1
            _obj_Gantt.LayerCollection.LayerByIndex(i).Sizeable = VcLayerSizeability.vcLayerSizeabilityNONE
        Next
        Select Case _oPlanning.Type_Planning
            Case eTypePlanning.eTypeTemporaire
                'si le type de couche est Tâche
                For i = 0 To _obj_Gantt.LayerCollection.Count - 1
                    Layer = _obj_Gantt.LayerCollection.LayerByIndex(i)
                    If Layer.Name.StartsWith(NOM_LAYER_TACHE) Then
                        _obj_Gantt.LayerCollection.LayerByIndex(i).Sizeable = VcLayerSizeability.vcLayerSizeabilityHorizontal
                    End If
                Next

            Case eTypePlanning.eTypeDefinitif
                For i = 0 To _obj_Gantt.LayerCollection.Count - 1
                    Layer = _obj_Gantt.LayerCollection.LayerByIndex(i)
                    If Layer.Name.StartsWith(NOM_LAYER_TACHE) Then
                        _obj_Gantt.LayerCollection.LayerByIndex(i).Sizeable = VcLayerSizeability.vcLayerSizeabilityHorizontal
                    End If
                Next
        End Select
        ' Node creation is only ever switched off here; outside selection mode the current setting
        ' is kept.
        If _oPlanning.ModeSaisie = eModeSaisie.eSelection Then
            'si on est en mode selection, la création de tâche via le formulaire xgantt est interdite
            _obj_Gantt.NodeCreationAllowed = False
        End If

    End Sub
    ''' <summary>
    ''' Tears the form down in order: detaches handlers, empties the colour and data caches, deletes
    ''' every node, resets the chart, releases owned objects and closes the form. Any exception
    ''' shows its message and skips the remaining steps, including Close.
    ''' </summary>
    Public Sub Formulaire_Fermer(ByRef p_menuConfigurer As Object)
        Try

            RemoveHandler _obj_Gantt.VcWorldViewClosed, AddressOf XGantt_WorldView_Close

            'Récupération des sous-menus à partir du bouton "rbtDeplacerMachine"
            Dim item As System.Windows.Forms.RibbonItem

            ' This is an exact type check, so a subclass of RibbonButton or any other object
            ' leaves the menu handlers attached. p_menuConfigurer is an Object, so DropDownItems
            ' is reached by late binding.
            If Not p_menuConfigurer Is Nothing AndAlso p_menuConfigurer.GetType() Is GetType(System.Windows.Forms.RibbonButton) Then

                ' Sélectionne chaque bouton du menu déroulant de l'onglet "rbtDeplacerMachine" puis les supprime
                For Each item In p_menuConfigurer.DropDownItems
                    If TypeOf (item) Is RibbonButton Then
                        RemoveHandler item.Click, AddressOf rbtDeplacerMachine_Click
                    End If
                Next
            End If

            'Suppression des objets crées lors du chargement des couleurs et évitement de plantage après fermeture
            'Car les handle avec genre de IHM ne nettoie pas les dictionnaire
            If Not Me._lstCoulEntite Is Nothing Then
                Me._lstCoulEntite.Clear()
                Me._lstCoulEntite = Nothing
            End If
            If Not Me._lstCoulGrpRessource Is Nothing Then
                Me._lstCoulGrpRessource.Clear()
                Me._lstCoulGrpRessource = Nothing
            End If
            If Not Me._lstCoulOperation Is Nothing Then
                Me._lstCoulOperation.Clear()
                Me._lstCoulOperation = Nothing
            End If
            If Not Me._lstCoulRessource Is Nothing Then
                Me._lstCoulRessource.Clear()
                Me._lstCoulRessource = Nothing
            End If

            If Not Me._lstCoulTechnique Is Nothing Then
                Me._lstCoulTechnique.Clear()
                Me._lstCoulTechnique = Nothing
            End If
            If Not Me._lstCoulUnite Is Nothing Then
                Me._lstCoulUnite.Clear()
                Me._lstCoulUnite = Nothing
            End If
            Me._p = Nothing
            Me._CalendarCollection = Nothing

            Me._donneeGrp = Nothing
            Me._donneePro = Nothing
            Me._donneeProTri = Nothing
            Me._donneeTri = Nothing

            Me._WorkDayCollection = Nothing
            Me._WorkWeekCollection = Nothing
            Me._NodeColMarked = Nothing
            Me._tabLinkVisibles.Clear()

            'Test de libération mémoire
            Me._oAppTache.Dispose()

            ' Layout and drawing are suspended before the node deletions so the chart is not
            ' redrawn once per deleted node.
            Me._obj_Gantt.SuspendLayout()
            Me._obj_Gantt.SuspendUpdate(True)

            'Libération mémoire
            Me._obj_Gantt.NodeCollection.SelectNodes(VcSelectionType.vcAll)
            ' All nodes are selected first, as in the other whole-chart loops, so this loop works
            ' on every node.
            For Each node As VcNode In Me._obj_Gantt.NodeCollection
                node.Delete()
            Next

            'Suspension affichage
            Me._obj_Gantt.Hide()
            ' Calendar selection, data and links are reset only after the nodes are gone and the
            ' chart is hidden.
            Me._obj_Gantt.Reset(VcResetAction.vcResetCalendarSelection)
            Me._obj_Gantt.Reset(VcResetAction.vcResetData)
            Me._obj_Gantt.Reset(VcResetAction.vcResetLinks)

            Me._ToolTip.Dispose()
            Me._obj_Gantt.ContextMenuStrip = Nothing

            Me.AllowDrop = False
            Me._obj_Gantt.AllowDrop = False

            'Libération mémoire des objets de la classe
            Me._TacheCurr = Nothing

            Me._NodeCurr = Nothing

            Me._oPlanning = Nothing

            Me._oBag = Nothing

            If Not _ListEvidences Is Nothing Then
                _ListEvidences.Clear()
            End If

            If Not _ListNodeTache Is Nothing Then
                _ListNodeTache.Clear()
            End If

            ' gestion fermeture des formulaires d'evidence
            If Not _lstMiseEnEvidenceCourante Is Nothing Then
                _lstMiseEnEvidenceCourante.Clear()
            End If

            'libération mémoire de la classe
            _oFormStatus.Dispose()

            ' _oFormStatus is disposed before the chart reference is dropped.
            Me._obj_Gantt = Nothing


            ' Close comes last, after every field it could touch has been released.
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    Public Sub Formulaire_Geler_Application(ByVal p_Geler As Boolean)

        If p_Geler Then
            'Gelage de l'IHM
            'Sécurité , vu qu'un blocage arrive avec le mode droit
            _blnFormulaire_Geler = True
            Me.Cursor = Cursors.WaitCursor

            ' (evol 11.5)
            'redessin gantt
            Formulaire_Geler_Xgantt(True)
            Me.SuspendLayout()

        Else
            'Degelage de l'IHM
            Me.ResumeLayout(True)
            Formulaire_Geler_Xgantt(False)

            Me._obj_Gantt.CalendarGridCollection.Update()
            Me.Cursor = Cursors.Default
            _blnFormulaire_Geler = False
        End If
    End Sub
    Protected Sub Formulaire_Geler_Xgantt(ByVal p_Geler As Boolean)
        If p_Geler Then
            ' The flag makes freezing idempotent: a second freeze without an unfreeze changes
            ' nothing and is only logged in trace mode. The same holds for a second unfreeze.
            If Not _Formulaire_Xgantt_Gele Then
                Me.set_GanttEnable(False)
                ' SuspendUpdate and SuspendLayout are only called while the form is visible, but
                ' set_GanttEnable and the flag change either way. The resume below likewise
                ' depends on visibility at that moment.
                If Me.Visible Then
                    Me.getGantt.SuspendUpdate(True)

                    'suspend activé

                    'Patch qui marche
                    ' Ne pas être Onglet Caption, Sinon la fermeture veut un contrôle XGantt dispose, qui a déjà été disposé. 
                    Me.getGantt.SuspendLayout()
                End If

                _Formulaire_Xgantt_Gele = True
                If ModeTrace Then
                    _oBag.Journal.AjouterInfo("frmGantt : SUSPEND UPDATE ON")
                End If

            Else
                If ModeTrace Then
                    _oBag.Journal.AjouterInfo("frmGantt : Tentative de SuspendUpdate(true) alors que le suspend update est déjà activé")
                End If
            End If

        Else
            If _Formulaire_Xgantt_Gele Then
                If Me.Visible Then
                    Me.getGantt.SuspendUpdate(False)
                    Me.getGantt.ResumeLayout(True)

                    'SuspendUpdate dégelé
                    'SuspendLayout dégelé
                End If

                Me.set_GanttEnable(True)
                ' Update and Refresh redraw whatever piled up while updates were suspended.
                Me._obj_Gantt.Update()
                Me._obj_Gantt.Refresh()
                _Formulaire_Xgantt_Gele = False
                If ModeTrace Then
                    _oBag.Journal.AjouterInfo("frmGantt : SUSPEND UPDATE OFF")
                End If

            Else
                If ModeTrace Then
                    _oBag.Journal.AjouterInfo("frmGantt : Tentative de SuspendUpdate(false) alors que le suspend update est déjà désactivé")
                End If
            End If
        End If

    End Sub

    Public Overrides Sub Formulaire_Mettre_A_Jour_Taches_Modifiees()
        Dim blnChargementDonnees As Boolean
        Dim i As Integer
        Dim modif_tache As claModifTache


        Dim o_node As VcNode
        Dim MaTache As dsTache1.TACHERow
        Dim bln_touteModificationSansSupprTache As Boolean = False
        Dim blnAfficherTache As Boolean

        blnChargementDonnees = False
        ' The form is frozen here only if nobody froze it already. blnChargementDonnees records
        ' that this call owns the freeze, so only this call unfreezes it at the end, and a
        ' caller's freeze is left in place.
        If Not Me._blnFormulaire_Geler Then
            blnChargementDonnees = True
            Me.Formulaire_Geler_Application(True)
        End If

        Try
            If ModeTrace Then _oBag.Journal.AjouterChrono("frmGantt : Début Formulaire_Mettre_A_Jour_Taches_Modifiees")
            ' Set to 100 to match the i >= 100 test after the loop.
            Me._obj_Gantt.PartialLoadThreshold = 100
            For Each modif_tache In Me._oPlanning.ColModifTache.Values
                If modif_tache.Action = eTypeActionModification.eTacheSupprimer Then
                    o_node = Me._obj_Gantt.GetNodeByID(modif_tache.Id_Tache)
                    If Not o_node Is Nothing Then
                        ' The current node is cleared before deletion, so Node_Valide further down
                        ' never sees a deleted node as current.
                        If (Not Me._NodeCurr Is Nothing AndAlso o_node.ID = Me._NodeCurr.ID) Then Me._NodeCurr = Nothing

                        Me.Chargement_Supprimer_1_Node(o_node)
                        bln_touteModificationSansSupprTache = True
                        i += 1
                    End If
                Else
                    MaTache = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(modif_tache.Id_Tache)
                    o_node = Me._obj_Gantt.GetNodeByID(modif_tache.Id_Tache)

                    ' There are four cases. A visible task with no node gets its node and links
                    ' created, and a hidden task with a node has the node removed. A visible task
                    ' with a node only has the parts flagged in modif_tache refreshed. A hidden
                    ' task without a node is left alone.
                    blnAfficherTache = Me._oFormStatus.Tache_Est_Visible(MaTache, Nothing, Nothing)
                    If blnAfficherTache AndAlso o_node Is Nothing Then
                        o_node = Me.Chargement_Ajouter_1_Node(MaTache)
                        Me.Chargement_Ajouter_Liens_du_Node(MaTache)
                        bln_touteModificationSansSupprTache = True
                        i += 1

                    ElseIf (Not blnAfficherTache) AndAlso Not o_node Is Nothing Then
                        If (Not Me._NodeCurr Is Nothing AndAlso o_node.ID = Me._NodeCurr.ID) Then Me._NodeCurr = Nothing
                        Me.Chargement_Supprimer_1_Node(o_node)
                        bln_touteModificationSansSupprTache = True
                        i += 1
                    ElseIf (blnAfficherTache) Then

                        If modif_tache.ModifDates Then
                            Me.Node_SetDates(o_node, MaTache)
                            Me.Node_SetTailleMarqueurs(o_node, MaTache)
                        End If

                        If modif_tache.ModifProjection Then Me.Node_SetProjection(o_node, MaTache)

                        'Since v8.20 : la couleur de texte est modifiée de manière automatique
                        If modif_tache.ModifEtat Then Me.Node_SetEtatTache(o_node, MaTache)

                        If modif_tache.ModifAlerte Then Me.Node_SetAlerte(o_node, MaTache)

                        ' A state change also redraws lines, colours and markers, not only the
                        ' state itself.
                        If modif_tache.ModifLignes OrElse modif_tache.ModifEtat Then

                            Me.Node_SetLignesEtCouleurs(o_node, MaTache)
                        End If

                        If modif_tache.ModifMarqueur OrElse modif_tache.ModifEtat Then
                            Me.Node_SetMarqueurs(o_node, MaTache)
                        End If

                        'Evidence
                        If Not _frmMain.Evidence Is Nothing AndAlso _frmMain.Evidence.Actif Then
                            Dim bln_dansListe As Boolean = False
                            ' While highlighting is active, a node whose task is not in the
                            ' current highlight list is drawn inactive. When the list is Nothing,
                            ' no node is changed.
                            If Not Me._lstMiseEnEvidenceCourante Is Nothing Then
                                For Each itemEvidence As claItemEvidence In Me._lstMiseEnEvidenceCourante
                                    If itemEvidence.Id_Tache = o_node.DataField(eDataFieldNode.ID_Tache) Then bln_dansListe = True
                                Next
                                If bln_dansListe = False Then

                                    Me.f_Mise_En_Evidence_Noeud_Inactif(o_node)
                                End If

                            End If
                        End If
                        o_node.Update()
                    End If
                End If

            Next

            'UPDATE DES LIENS
            'Actif reste la valeur par défaut, car un lien ne peut pas changer d'état
            If bln_touteModificationSansSupprTache Then
                Me._obj_Gantt.EndLoading()
                ' The threshold matches the PartialLoadThreshold set above. All structure codes
                ' are recalculated only when at least 100 nodes were added or removed. For
                ' example, 120 deletions trigger it and 99 do not, and date or colour changes
                ' never count.
                If i >= 100 Then
                    Me._obj_Gantt.RecalculateAllStructureCodes()
                End If

            End If

            'Rafraichissement des totaux des opérations si une des opérations est sélectionnée
            If Me.Node_Valide(Me._NodeCurr) Then
                Dim AppTache As New claAppGestionTache(Me._oBag, Me._oPlanning)
                AppTache.Lecture_Seule = True
                If AppTache.Charger(Me._NodeCurr.ID, False) Then
                    Me.Xgantt_AfficherDatesLimites(AppTache)
                End If
                AppTache.Decharger()
            End If

            'Si il y'a un noeud courant, affichage de ces liens secondaires
            If Me.Node_Valide(Me._NodeCurr) Then

                'Affichage des liens de la tâche sélectionnée
                Me.Liens_Afficher_Connexes_Tache(Me._NodeCurr)
                Dim DateTmp As Date = Me._NodeCurr.DataField(eDataFieldNode.Date_Debut)

            End If

            If ModeTrace Then _oBag.Journal.AjouterChrono("frmGantt : Fin   Formulaire_Mettre_A_Jour_Taches_Modifiees")
        Catch
            MessageBox.Show("Internal error : Fatal error while updating tasks (Formulaire_Mettre_A_Jour_Taches_Modifiees)")
        End Try

        'Filtre
        If Not Me._frmMain.Evidence Is Nothing AndAlso Me._frmMain.Evidence.Filter Then
            Me.Action_Filtrer(Me._frmMain.Evidence.Filter, Me._frmMain.Evidence.Liste_Courante)
        End If

        ' This sits after the Try, so the freeze taken above is released even when the update
        ' failed. It also comes after the filter, so filtering still runs while frozen.
        If blnChargementDonnees Then Me.Formulaire_Geler_Application(False)

    End Sub

    ''' <summary>
    ''' Returns False in any of these cases: a missing link or AllData, a link lacking a predecessor
    ''' or successor node, AllData that is blank or only ';' and spaces, a missing DataRecord, or
    ''' any exception. Otherwise it returns True. For example, AllData " ; ;" is rejected because
    ''' removing ';' leaves only spaces. No return type is declared, so the Boolean comes back as an
    ''' Object.
    ''' </summary>
    Protected Function Lien_Valide(ByRef p_Lien As VcLink)
        Dim bln_ResultatTraitement As Boolean
        Dim bln_CompteurNonNul As Boolean
        Dim tab_ListeIdTache() As String
        Dim str_ChaineTmp As String

        bln_ResultatTraitement = False
        bln_CompteurNonNul = False

        Try
            'Fonctionnement normal, la composante XGantt et la description de la tache sont valides
            If p_Lien Is Nothing OrElse p_Lien.AllData Is Nothing Then
                Return False
            End If

            'Le lien n'est pas un lien de debut -> je ne vais pas chercher a savoir quelle est la liste des taches de depart
            If p_Lien.PredecessorNode Is Nothing OrElse p_Lien.SuccessorNode Is Nothing Then
                Return False
            End If

            'La liste des taches de depart ne doit pas être vide (autant au niveau AllData que lors du Split
            'Permet de supprimer les tous les ";" qui ne serait pas précédés de quoique ce soit
            If p_Lien.AllData Is Nothing OrElse p_Lien.AllData.ToString.Trim.Length = 0 OrElse p_Lien.AllData.ToString.Replace(";", "").Trim.Length = 0 Then
                Return False
            End If


            'Pas de DataRecord, le lien d'une tache de debut est inexistant
            If p_Lien.DataRecord Is Nothing Then
                Return False
            End If


            'Ici il y'a de forte chance que la description du lien soit correct
            str_ChaineTmp = p_Lien.AllData.ToString
            tab_ListeIdTache = str_ChaineTmp.Split(";")

            For Each str_ChaineTmp In tab_ListeIdTache
                If str_ChaineTmp.Trim.Length > 0 Then bln_CompteurNonNul = True
            Next
        Catch
            Return False
        End Try

        Return True


    End Function
    ''' <summary>
    ''' Runs the same checks as Lien_Valide, except that a node also needs a SuperGroup. The result
    ''' is True only if splitting AllData on ';' gives at least one non-blank entry: "12;;" yields
    ''' "12", "", "" and passes. Any exception gives False.
    ''' </summary>
    Protected Function Node_Valide(ByRef p_Node As VcNode)
        Dim bln_ResultatTraitement As Boolean
        Dim bln_CompteurNonNul As Boolean
        Dim tab_ListeIdTache() As String
        Dim str_ChaineTmp As String
        Dim ClefNode As Long

        bln_ResultatTraitement = False
        bln_CompteurNonNul = False

        Try
            'Fonctionnement normal, la composante XGantt et la description de la tache sont valides
            If p_Node Is Nothing OrElse p_Node.SuperGroup Is Nothing Then
                Return False
            End If

            If p_Node.AllData Is Nothing OrElse p_Node.AllData.ToString.Trim.Length = 0 OrElse p_Node.AllData.ToString.Replace(";", "").Trim.Length = 0 Then
                Return False
            End If

            If p_Node.DataRecord Is Nothing Then
                Return False
            End If


            ' Reading the ID inside the Try means a node whose ID cannot be read is reported
            ' invalid rather than throwing.
            ClefNode = p_Node.ID


            str_ChaineTmp = p_Node.AllData.ToString
            tab_ListeIdTache = str_ChaineTmp.Split(";")

            For Each str_ChaineTmp In tab_ListeIdTache
                If str_ChaineTmp.Trim.Length > 0 Then bln_CompteurNonNul = True
            Next


        Catch ex As System.AccessViolationException

            Return False
        Catch

            Return False
        End Try

        Return bln_CompteurNonNul

    End Function

    'Gestion des liens dans le planning
    Public Sub Formulaire_Mettre_A_Jour_Liens_Modifiees()
        Dim mon_lien_r As dsLien0.LIENRow = Nothing
        Dim mon_lien_modif As claModifLien

        'Gestion des Liens
        Try
            If Me._oPlanning.ColModifLiens.Count > 0 Then
                For Each mon_lien_modif In Me._oPlanning.ColModifLiens
                    'UPDATE DES LIENS
                    If Not mon_lien_modif.Action = eTypeActionModification.eTacheCreer Then
                        For Each o_link As VcLink In Me._obj_Gantt.LinkCollection
                            ' Only the first link with this source and destination is deleted or
                            ' modified, whatever its type. Exit For also stops enumerating
                            ' LinkCollection right after Delete has changed it.
                            If (o_link.PredecessorNode.ID() = mon_lien_modif.Noeud_Source AndAlso
                                o_link.SuccessorNode.ID() = mon_lien_modif.Noeud_Destination) Then
                                Select Case mon_lien_modif.Action()
                                    Case eTypeActionModification.eTacheSupprimer
                                        o_link.Delete()
                                        Exit For

                                    Case eTypeActionModification.eTacheModifier
                                        mon_lien_r = Me._oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(mon_lien_modif.Noeud_Source, mon_lien_modif.Noeud_Destination, mon_lien_modif.Type)
                                        If Not mon_lien_r Is Nothing Then
                                            ' Holds the link duration read from the row. If no row
                                            ' exists for this type, the link is still updated
                                            ' without it.
                                            o_link.DataField(eDataFieldLink.Informations_De_Tri) = mon_lien_r.DUREE_LIEN
                                        End If
                                        o_link.Update()
                                        Exit For
                                End Select
                            End If
                        Next
                    Else
                        'Creation d'un lien
                        mon_lien_r = Me._oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(mon_lien_modif.Noeud_Source, mon_lien_modif.Noeud_Destination, mon_lien_modif.Type)
                        If Not mon_lien_r Is Nothing Then
                            ' Chargement_Ajouter_1_Lien can return Nothing, in which case nothing
                            ' is recorded.
                            Dim lien_gantt As VcLink = Me.Chargement_Ajouter_1_Lien(mon_lien_r)
                            'pas forcément visible
                            If Not lien_gantt Is Nothing Then
                                'essentiel pour avoir la visibilité
                                lien_gantt.DataField(eDataFieldLink.Visibite) = 1
                                ' Visibility has to be set explicitly and followed by Update
                                ' before the link is tracked in _tabLinkVisibles.
                                lien_gantt.Update()
                                'end essentiel pour avoir la visibilité
                                Me._tabLinkVisibles.Add(lien_gantt)
                            End If
                        End If
                    End If
                Next

            End If
        Catch
            MessageBox.Show("Internal error : Fatal error while updating links(Formulaire_Mettre_A_Jour_Liens_Modifiees)")
        End Try

    End Sub

    'Changement de projection(5.4), changement de type de donnée(5.6), changement de filtre, affichage du chemin critique de criticité, ... 
    ' p_ModifTache : permet d'identifier 
    Public Overrides Sub Formulaire_Mettre_A_jour_Ensemble_Taches(ByVal p_ModifTache As claModifTache)
        Dim blnChargementDonnees As Boolean
        Dim colNodesTmp As VcNodeCollection
        Dim i As Integer
        Dim o_noeud As VcNode
        Dim MaTache As dsTache1.TACHERow = Nothing
        Dim NbMaxTaches As Integer
        Dim compteurTache As Integer = 0
        blnChargementDonnees = False
        If Not Me._blnFormulaire_Geler Then
            blnChargementDonnees = True
            Me.Formulaire_Geler_Application(True)
        End If
        If ModeTrace Then _oBag.Journal.AjouterChrono("frmGantt : Début Formulaire_Mettre_A_jour_Ensemble_Taches")
        Try
            'colNodesTmp est certainement beaucoup plus grand que la colNode normal (car il contient aussi toutes les taches filles
            'En effet, espace pour les utilisateurs limité (ils ne pourraient pas afficher de grosses opérations)
            colNodesTmp = Me._obj_Gantt.NodeCollection
            'Boucle sur toutes les enfants pour afficher les nodes effectivement affichées
            colNodesTmp.SelectNodes(VcSelectionType.vcAll)

            If _oBag.Progression.Visible Then
                ' NbMaxTaches stays 0 when no progress bar is shown, which also keeps the
                ' percentage below from dividing by zero.
                NbMaxTaches = colNodesTmp.Count
                _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2734", "Mise à jour de l'affichage des tâches"))
            End If
            For Each o_noeud In colNodesTmp
                MaTache = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(o_noeud.DataField(eDataFieldNode.ID_Tache))

                If p_ModifTache.ModifDates Then
                    Me.Node_SetDates(o_noeud, MaTache)
                    Me.Node_SetTailleMarqueurs(o_noeud, MaTache)
                End If

                If p_ModifTache.ModifProjection Then Me.Node_SetProjection(o_noeud, MaTache)

                'Since v8.20 : la couleur de texte est modifiée de manière automatique
                If p_ModifTache.ModifEtat Then Me.Node_SetEtatTache(o_noeud, MaTache)

                If p_ModifTache.ModifAlerte Then Me.Node_SetAlerte(o_noeud, MaTache)

                If p_ModifTache.ModifLignes OrElse p_ModifTache.ModifEtat Then Me.Node_SetLignesEtCouleurs(o_noeud, MaTache)

                o_noeud.Update()
                If _oBag.Progression.Visible AndAlso NbMaxTaches > 0 Then
                    compteurTache += 1
                    ' The percentage is compteurTache / NbMaxTaches * 100, so 50 of 200 nodes
                    ' gives 25. The last node is not reported, so the bar ends just below 100.
                    If compteurTache < NbMaxTaches Then _oBag.Progression.ModifierProgression1(compteurTache / NbMaxTaches * 100, "Mise à jour de l'affichage des taches")
                End If


            Next

            'UPDATE DES LIENS
            'Actif reste la valeur par défaut, car un lien ne peut pas changer d'état
            If blnChargementDonnees Then Me.Formulaire_Geler_Application(False)

            ' Unfreezing happens just above, before regrouping, so GroupNodes and EndLoading run
            ' on an unfrozen chart. Both grouping indexes are set before GroupNodes(True) applies
            ' them.
            Me._obj_Gantt.GroupingDataFieldIndex(0) = eDataFieldNode.ID_Groupe1
            Me._obj_Gantt.GroupingDataFieldIndex(1) = eDataFieldNode.ID_Groupe2

            Me._obj_Gantt.GroupNodes(True)
            Me._obj_Gantt.EndLoading()
            If ModeTrace Then _oBag.Journal.AjouterChrono("frmGantt : Fin   Formulaire_Mettre_A_jour_Ensemble_Taches")

        Catch
            If blnChargementDonnees AndAlso Me._blnFormulaire_Geler Then Me.Formulaire_Geler_Application(False)
            MessageBox.Show("Internal error : Fatal error while updating Tasks (Formulaire_Mettre_A_jour_Ensemble_Taches)")
        End Try


    End Sub
    ''' <summary>
    ''' Redraws only the lines and colours of every node. Nodes whose task row is no longer in
    ''' dsTache are skipped.
    ''' </summary>
    Public Sub Formulaire_Mettre_A_jour_Affichage_Tache()
        Dim blnChargementDonnees As Boolean
        Dim colNodesTmp As VcNodeCollection
        Dim o_noeud As VcNode
        Dim MaTache As dsTache1.TACHERow = Nothing

        'colNodesTmp est certainement beaucoup plus grand que la colNode normal (car il contient aussi toutes les taches filles
        'En effet, espace pour les utilisateurs limité (ils ne pourraient pas afficher de grosses opérations)
        colNodesTmp = Me._obj_Gantt.NodeCollection
        'Boucle sur toutes les enfants pour afficher les nodes effectivement affichées
        colNodesTmp.SelectNodes(VcSelectionType.vcAll)


        blnChargementDonnees = False
        If Not Me._blnFormulaire_Geler Then
            blnChargementDonnees = True
            Me.Formulaire_Geler_Application(True)
        End If

        For Each o_noeud In colNodesTmp

            MaTache = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(o_noeud.DataField(eDataFieldNode.ID_Tache))
            If Not MaTache Is Nothing Then
                Me.Node_SetLignesEtCouleurs(o_noeud, MaTache)
                o_noeud.Update()
            End If
        Next

        'UPDATE DES LIENS
        'Actif reste la valeur par défaut, car un lien ne peut pas changer d'état
        If blnChargementDonnees Then Me.Formulaire_Geler_Application(False)

    End Sub


    ''' <summary>
    ''' Reloads day types, week types and calendars, in that order. Progress is started and stopped
    ''' only when this call took the freeze; otherwise its messages go to a bar the caller already
    ''' runs. The bar reaches at most 20 here.
    ''' </summary>
    Public Sub Actualise_Calendrier()
        Dim blnChargementDonnees As Boolean
        Dim bln_progression As Boolean

        blnChargementDonnees = False
        If Not Me._blnFormulaire_Geler Then
            Me.Formulaire_Geler_Application(True)
            blnChargementDonnees = True
            Me._oBag.Progression.Start()
        End If

        'On charge les calendriers
        Me._oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#3231", "Chargement des jours types ..."))
        Me.Chargement_Charger_JoursType()

        Me._oBag.Progression.ModifierProgression1(10, _oBag.Local.GetText(My.Resources.ID_RES, "_#3232", "Chargement des semaines types ..."))
        Me.Chargement_Charger_SemainesType()

        'Spec calendrier machine
        Me._oBag.Progression.ModifierProgression1(20, _oBag.Local.GetText(My.Resources.ID_RES, "_#3233", "Chargement des calendriers ..."))
        Me.Chargement_Charger_Calendriers()

        If blnChargementDonnees Then

            Me.Formulaire_Geler_Application(False)
            Me._oBag.Progression.Stop()
        End If


    End Sub
    ''' <summary>
    ''' Moves the date line named "DateLine" to the current time and shows it. If no line has that
    ''' name, nothing happens. The line only moves when this is called again.
    ''' </summary>
    Public Sub Actualise_Ligne_Date_Courante()
        Dim ligne_date As VcDateLine
        ligne_date = Me._obj_Gantt.DateLineCollection.DateLineByName("DateLine")

        If Not ligne_date Is Nothing Then
            ligne_date.Visible = True
            ligne_date.Date = Now
        End If

    End Sub

#End Region

End Class
