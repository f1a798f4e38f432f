' Covers two tasks on the Gantt form: highlighting the dependency links around a selected task,
' and preparing the move of tasks from one resource to another. The link procedures share
' _tabLinkVisibles and each link's DataField(5) flag. Liens_Afficher_Connexes_Tache first calls
' Liens_Masquer_Tout to reset every link flagged earlier, then flags and redraws the links it
' reaches from the given node. The move helpers resolve resource rows through the active display's
' projection zone, test for a group change and for compatibility, and rewrite a task row's
' resource, calendar and durations. MenusRibbonsDeplacerVers_Configurer gathers candidate
' resources for the marked tasks or for a single task, keeps those shared as required, and passes
' the list to the ribbon or context-menu builder.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices
Imports NETRONIC.XGantt
Imports CalreVo.Kernel
Imports CalreVo.Component
Imports DirectPlanning.AppLayer
Imports CalreVo.Component.claGantt

Partial Public Class frmGantt
    ' External links Displaying proceedures
    Inherits frmMDIRoot
    ' ----------------

    ' External links displaying
    ' ---------------------------------
    Protected Sub Liens_Masquer_Tout()
        ' Clears the highlight set. Each valid link in _tabLinkVisibles whose DataField(5) holds 1
        ' is reset to 0 and redrawn, and the list is then emptied. The next highlight pass
        ' therefore starts with no flagged links.
        Dim VcLink_Courant As VcLink
        Dim ListLinkAModifier As New List(Of VcLink)
        Try
            ' The loop runs backwards so that RemoveAt on an invalid entry does not shift the
            ' indexes still to be visited.
            For Index As Integer = _tabLinkVisibles.Count - 1 To 0 Step -1
                VcLink_Courant = _tabLinkVisibles(Index)
                If Lien_Valide(VcLink_Courant) Then
                    If VcLink_Courant.DataField(5) = 1 Then
                        VcLink_Courant.DataField(5) = 0
                        ' Flag changes are collected first and sent to the chart in a second pass,
                        ' after the scan of _tabLinkVisibles is finished.
                        ListLinkAModifier.Add(VcLink_Courant)
                    End If
                Else
                    _tabLinkVisibles.RemoveAt(Index)
                End If
            Next
            For Each VcLink_Courant In ListLinkAModifier
                ' A link whose ID the chart no longer returns is not updated; its ID is shown in a
                ' message instead.
                If _obj_Gantt.GetLinkByID(VcLink_Courant.ID) Is Nothing Then
                    MessageBox.Show(VcLink_Courant.ID)
                Else
                    VcLink_Courant.Update()
                End If
            Next
            ' This also drops entries whose flag was not 1, so after a normal run _tabLinkVisibles
            ' is empty.
            _tabLinkVisibles.Clear()
        Catch
            MessageBox.Show("Internal error : Fatal error while updating Links (Liens_Masquer_Tout)")
        End Try
        ListLinkAModifier.Clear()
    End Sub

    ''' <summary>
    ''' Highlights the links around p_node. The value "1" in DataField(5) marks a link as shown and
    ''' also as visited: a link is taken only while its flag is not yet "1", so each link enters the
    ''' lists at most once. SortedListLinkVisibles indexes the taken links by ID, ListLinkAModifier
    ''' keeps the order in which they were taken, and _tabLinkVisibles records them for the next
    ''' Liens_Masquer_Tout.
    ''' </summary>
    Protected Sub Liens_Afficher_Connexes_Tache(ByVal p_node As VcNode)

        Dim SortedListLinkVisibles As New SortedList(Of String, VcLink)
        Dim ListLinkAModifier As New List(Of VcLink)
        Dim nbr_Link_Trouve As Integer
        Dim IndextabLink_Visibles As Integer
        Dim VcLink_Current As VcLink
        Dim VcLink_Current_LinkID As String

        ' External links displaying   -----------------------------
        ' Reset of all displayed links
        Liens_Masquer_Tout()
        ' ----------------------------------------------------------------------------

        '' Capacity planning, links are not displayed
        If _oPlanning.Type_Planning = eTypePlanning.CapacityPlanning Then
            ' The reset above has already run, so in capacity planning the links from an earlier
            ' selection are hidden and no new ones are shown. A null node or an empty link
            ' collection likewise leaves nothing highlighted.
            Exit Sub
        End If

        If p_node Is Nothing Then Exit Sub
        ' for found start nodes, we need to detect all node which are linked 

        If _obj_Gantt.LinkCollection.Count = 0 Then
            ' aucun Link geré dans le Gantt
            Return
        End If

        Dim VcLink_Pred As VcLink
        Dim VcLink_Succ As VcLink
        Dim VcLinkTmp As VcLink

        Try
            IndextabLink_Visibles = 0
            nbr_Link_Trouve = 0
            ' recuperer l'ensemble des lien liés à une tache (entant)
            ' -------------------------------------------------------
            For Each VcLink_Pred In p_node.IncomingLinks
                ' The flag is set before the Add calls. A link met a second time, for example as
                ' both incoming and outgoing, is skipped because its flag is already "1". This
                ' keeps SortedList.Add from throwing on a duplicate ID.
                If VcLink_Pred.DataField(5) <> "1" Then
                    VcLink_Pred.DataField(5) = "1"
                    SortedListLinkVisibles.Add(VcLink_Pred.ID, VcLink_Pred)
                    ListLinkAModifier.Add(VcLink_Pred)
                    _tabLinkVisibles.Add(VcLink_Pred)
                    nbr_Link_Trouve += 1
                End If
            Next
            ' recuperer l'ensemble des lien liés à une tache (sortant)
            ' -------------------------------------------------------
            For Each VcLink_Succ In p_node.OutgoingLinks
                If VcLink_Succ.DataField(5) <> "1" Then
                    VcLink_Succ.DataField(5) = "1"
                    SortedListLinkVisibles.Add(VcLink_Succ.ID, VcLink_Succ)
                    ListLinkAModifier.Add(VcLink_Succ)
                    _tabLinkVisibles.Add(VcLink_Succ)
                    nbr_Link_Trouve += 1
                End If
            Next
            ' recherche des autres links qui sont accessible vues les links directes
            ' link tous les liens trouvés jusqu'à la fin des traitements)
            If FormStatus.AffichageLiensDirects = False Then
                ' Runs only when more than direct links are wanted. ListLinkAModifier acts as a
                ' breadth-first queue with IndextabLink_Visibles as its head: for each taken link,
                ' the incoming and outgoing links of its predecessor and successor nodes are
                ' appended. The loop ends when the head reaches the end of the list. Example:
                ' selecting B with A->B, B->C and C->D takes A->B and B->C directly. Visiting B->C
                ' reaches C and appends C->D; visiting C->D adds nothing, so the loop ends with
                ' three links.
                While IndextabLink_Visibles < ListLinkAModifier.Count
                    VcLink_Current_LinkID = ListLinkAModifier(IndextabLink_Visibles).ID
                    VcLink_Current = SortedListLinkVisibles.Item(VcLink_Current_LinkID)

                    ' On recheche sur le link PREDECESSOR
                    IndextabLink_Visibles += 1
                    ' p_node is passed ByVal, so reusing it as the walking cursor leaves the
                    ' caller's node unchanged.
                    p_node = VcLink_Current.PredecessorNode

                    ' recherche des liens de la tache mere (incoming)
                    ' --------------------------------------------------
                    For Each VcLinkTmp In p_node.IncomingLinks
                        If VcLinkTmp.DataField(5) <> "1" Then
                            VcLinkTmp.DataField(5) = "1"
                            ' The ID check is a second guard against duplicate keys, in addition
                            ' to the flag test.
                            If SortedListLinkVisibles.ContainsKey(VcLinkTmp.ID) = False Then
                                SortedListLinkVisibles.Add(VcLinkTmp.ID, VcLinkTmp)
                                ListLinkAModifier.Add(VcLinkTmp)
                                _tabLinkVisibles.Add(VcLinkTmp)
                            End If
                        End If
                    Next
                    ' recherche des liens de la tache mere (Outgoting)
                    ' --------------------------------------------------
                    For Each VcLinkTmp In p_node.OutgoingLinks
                        If VcLinkTmp.DataField(5) <> "1" Then
                            VcLinkTmp.DataField(5) = "1"
                            If SortedListLinkVisibles.ContainsKey(VcLinkTmp.ID) = False Then
                                SortedListLinkVisibles.Add(VcLinkTmp.ID, VcLinkTmp)
                                ListLinkAModifier.Add(VcLinkTmp)
                                _tabLinkVisibles.Add(VcLinkTmp)
                            End If
                        End If
                    Next


                    '  SUCCESSOR
                    '-----------

                    p_node = VcLink_Current.SuccessorNode
                    ' recherche des liens de la tache mere (incoming)
                    ' --------------------------------------------------                  
                    For Each VcLinkTmp In p_node.IncomingLinks
                        If VcLinkTmp.DataField(5) <> "1" Then
                            VcLinkTmp.DataField(5) = "1"
                            If SortedListLinkVisibles.ContainsKey(VcLinkTmp.ID) = False Then
                                SortedListLinkVisibles.Add(VcLinkTmp.ID, VcLinkTmp)
                                ListLinkAModifier.Add(VcLinkTmp)
                                _tabLinkVisibles.Add(VcLinkTmp)
                            End If
                        End If
                    Next
                    '  recherche des liens de la tache mere (Outgoting)
                    '  --------------------------------------------------
                    For Each VcLinkTmp In p_node.OutgoingLinks
                        If VcLinkTmp.DataField(5) <> "1" Then
                            VcLinkTmp.DataField(5) = "1"
                            If SortedListLinkVisibles.ContainsKey(VcLinkTmp.ID) = False Then
                                SortedListLinkVisibles.Add(VcLinkTmp.ID, VcLinkTmp)
                                ListLinkAModifier.Add(VcLinkTmp)
                                _tabLinkVisibles.Add(VcLinkTmp)
                            End If
                        End If
                    Next

                End While
            End If

            '' Affichage des Links -----------------------------
            For Each VcLinkTmp In SortedListLinkVisibles.Values
                ' Links are redrawn once each, only after all flags are set, in ascending order of
                ' the ID strings used as keys.
                VcLinkTmp.Update()
            Next
        Catch
            ' Links flagged before the exception stay in _tabLinkVisibles, so the next
            ' Liens_Masquer_Tout still resets them.
            MessageBox.Show("Internal error : Fatal error while updating Links(Liens_Afficher_Connexes_Tache)")
        End Try
        SortedListLinkVisibles.Clear()
        ListLinkAModifier.Clear()
    End Sub

    ''' <summary>
    ''' Allows a move to another projection line in two cases. In the first, the projection zone
    ''' shows resources and the grouping zone shows resource groups with the same NumDonnee. In the
    ''' second, the projection shows resources and both nodes hold the same DataField(7) value. Any
    ''' other case, including a projection that does not show resources, is refused. The ByRef nodes
    ''' are only read.
    ''' </summary>
    Protected Function Deplacement_Autoriser_Changement_Projection(ByRef p_ancienNode As VcNode, ByRef p_nouveauNode As VcNode) As Boolean

        If _oFormStatus.AffichageActif.ZoneProjection.TypeDonnee = "RESSOURCE" AndAlso _
            _oFormStatus.AffichageActif.ZoneGroupement.TypeDonnee = "GROUPE_RESSOURCE" AndAlso _
            _oFormStatus.AffichageActif.ZoneProjection.NumDonnee = _oFormStatus.AffichageActif.ZoneGroupement.NumDonnee Then

            Deplacement_Autoriser_Changement_Projection = True
        ElseIf _oFormStatus.AffichageActif.ZoneProjection.TypeDonnee = "RESSOURCE" AndAlso p_ancienNode.DataField(7) = p_nouveauNode.DataField(7) Then

            Deplacement_Autoriser_Changement_Projection = True

            ' Interdiction
        Else

            Deplacement_Autoriser_Changement_Projection = False

        End If

    End Function

    ''' <summary>
    ''' Returns True only when both codes resolve to a resource through the active projection zone
    ''' and the two resources have different COD_GROUPE_RESSOURCE values. An unknown code on either
    ''' side counts as no change. Example: resources in groups G1 and G2 give True; two resources in
    ''' G1 give False.
    ''' </summary>
    Protected Function Deplacement_Detecter_Changement_Groupe_Ressource( _
                        ByVal p_ancienCode As String, _
                        ByVal p_nouveauCode As String) As Boolean

        Dim Row_Ancien As dsRessource0.RESSOURCERow
        Dim Row_Nouveau As dsRessource0.RESSOURCERow

        Row_Ancien = _oAppDonnee.GetRessource_ByZone( _
                                _oFormStatus.AffichageActif.ZoneProjection, _
                                p_ancienCode)
        Row_Nouveau = _oAppDonnee.GetRessource_ByZone( _
                               _oFormStatus.AffichageActif.ZoneProjection, _
                               p_nouveauCode)

        If Row_Ancien Is Nothing OrElse _
            Row_Nouveau Is Nothing OrElse _
            Row_Ancien.COD_GROUPE_RESSOURCE = Row_Nouveau.COD_GROUPE_RESSOURCE Then

            Deplacement_Detecter_Changement_Groupe_Ressource = False
        Else

            Deplacement_Detecter_Changement_Groupe_Ressource = True

        End If

    End Function

    ''' <summary>
    ''' Looks up the task by ID and the resource by code in the planning data sets, and lets
    ''' IndusTache_isRessourceCompatible decide. The typed FindBy lookups return Nothing for unknown
    ''' keys, and those values are passed on as they are.
    ''' </summary>
    Protected Function Deplacement_Detecter_Changement_Ressource_Compatible( _
                            ByVal p_idTache As Integer, _
                            ByVal p_codRessource As String) As Boolean

        Dim rowTache As dsTache1.TACHERow
        Dim rowRessource As dsRessource0.RESSOURCERow

        rowTache = _oPlanning.dsTache.TACHE.FindByID_TACHE(p_idTache)
        rowRessource = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_codRessource)
        Deplacement_Detecter_Changement_Ressource_Compatible = _
                    _oPlanning.IndusTache_isRessourceCompatible(rowTache, rowRessource)
    End Function

    ''' <summary>
    ''' Rewrites a task row for a new projection line: the to-plan flag, the resource and group
    ''' codes, the calendar and, for tasks not flagged, the planned and setup durations derived from
    ''' the old and new resources.
    ''' </summary>
    Protected Sub Deplacement_Maj_Tache_par_Projection_Ressource( _
                        ByVal p_RowTache As dsTache1.TACHERow, _
                        ByVal p_CodeProjection As String)
        Dim Code_Original As String
        Dim rowRessource_Ancienne As dsRessource0.RESSOURCERow
        Dim rowRessource_Nouvelle As dsRessource0.RESSOURCERow

        ' Read before COD_RESSOURCE is overwritten below. Reading it afterwards would give the
        ' same resource as both old and new in the duration calculation.
        Code_Original = p_RowTache.COD_RESSOURCE

        ' A projection code ending in " [*]" marks the task as still to be planned: "X [*]" sets
        ' the flag and "X" clears it. The full code, suffix included, is then passed to the
        ' resource lookup.
        If p_CodeProjection.EndsWith(" [*]") Then
            p_RowTache.FLAG_TACHE_A_PLANIFIER = True
        Else
            p_RowTache.FLAG_TACHE_A_PLANIFIER = False
        End If

        ' Mise à jour des champs rendus persistants
        rowRessource_Nouvelle = _oAppDonnee.GetRessource_ByZone(_oFormStatus.AffichageActif.ZoneProjection, p_CodeProjection)
        If Not rowRessource_Nouvelle Is Nothing Then
            p_RowTache.COD_RESSOURCE = rowRessource_Nouvelle.COD_RESSOURCE
            p_RowTache.COD_GROUPE_RESSOURCE = rowRessource_Nouvelle.COD_GROUPE_RESSOURCE
        Else
            ' The to-plan flag is already written when this exception is thrown, so on failure the
            ' row is left partly changed.
            Throw New CalreVo.Kernel.claException( _
                        "Internal Error - Ressource non trouvée, prefixe=" & _oFormStatus.AffichageActif.ZoneProjection.Prefixe & " code=" & p_CodeProjection, _
                        " Xgantt_Update_Tache_By_Projection_Ressource")
        End If
        ' Recalcul de la durée persistante (reglage/prod)
        ' --------------------------------------------------
        If p_RowTache.FLAG_TACHE_A_PLANIFIER Then
            ' Tasks still to be planned get the fixed calendar code and keep their stored
            ' durations.
            p_RowTache.SUP_COD_CALENDRIER = "BaseCalendar"
        Else
            p_RowTache.SUP_COD_CALENDRIER = rowRessource_Nouvelle.COD_CALENDRIER
            ' FindBy returns Nothing if the original code is no longer in the table, and that
            ' value goes to both duration helpers as it is.
            rowRessource_Ancienne = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(Code_Original)
            ' Recalcul de la durée but des buts du lot
            p_RowTache.DUREE_TACHE_PLANIFIEE = _oPlanning.IndusTache_CalculerDuree(p_RowTache, rowRessource_Ancienne, rowRessource_Nouvelle)
            ' Both helpers receive the row with the new resource and group codes already set.
            p_RowTache.DUREE_REGLAGE_PLANIFIEE = _oPlanning.IndusTache_getDureeReglage(p_RowTache, rowRessource_Ancienne, rowRessource_Nouvelle)
        End If


    End Sub
    '' Function utilisé pour filtrer les ressource machine ou groupe machine liés a un mode d'affichage 
    '' par rapport au mode d'affichage associés a la vue 
    Private Function f_Filtrage_Mode_Affichage() As String
        'Contruction du filtre par rapport aux critere du mode d'affichage
        'By the Displaying mode criteria 
        ' --------------------------------------------------------------
        Dim ArProwModeAffich() As DataRow
        ' Builds a DataTable filter expression on the TACHE columns from the active display mode.
        ' Group entries become an IN list on the group code and single-resource entries an IN list
        ' on the resource code. When both exist they are joined by OR inside parentheses, then the
        ' exclusion and date criteria are added with AND. An empty result means no criterion, and
        ' as a filter expression it keeps every row.
        Dim rowModeAffich As dsModeAffichageRessource0.MODE_AFFICHAGE_RESSOURCERow
        Dim j As Integer
        Dim Filtre_Mode As String
        Dim Filtre_Groupe_OU_Machine As String
        Dim Filtre_Groupe As String
        Dim Filtre_Machine As String

        ' Keeps only the mode rows whose ID matches the mode of the active display.
        ArProwModeAffich = _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.Select( _
                _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.ID_MODE_AFFICHAGEColumn.ColumnName _
                & " = " & Me._oFormStatus.AffichageActif.Enregistrement.ID_MODE_AFFICHAGE)
        ' --------------------------------------------------------------------------------------
        Filtre_Groupe_OU_Machine = ""
        Filtre_Groupe = ""
        Filtre_Machine = ""
        ' --------------------------------------------------------------------------------------
        ' Il faut associer un critere groupe de ressource et un critere machine 
        For j = 0 To ArProwModeAffich.Length - 1
            rowModeAffich = CType(ArProwModeAffich(j), dsModeAffichageRessource0.MODE_AFFICHAGE_RESSOURCERow)
            ' Each code is escaped by SqlTools.PrepareString and followed by a comma. The trailing
            ' comma is removed once all rows are read.
            If rowModeAffich.TYPE_GROUPE_OU_RESSOURCE = eTypeGroupeOuRessource.Groupe Then
                ' Is this a group
                ' ------------------
                Filtre_Groupe = Filtre_Groupe _
                            & CalreVo.Kernel.SqlTools.PrepareString(rowModeAffich.COD_GROUPE_OU_RESSOURCE) _
                            & ","
            Else
                ' so, that is only one particular machine
                ' --------------------------------------
                Filtre_Machine = Filtre_Machine _
                            & CalreVo.Kernel.SqlTools.PrepareString(rowModeAffich.COD_GROUPE_OU_RESSOURCE) _
                            & ","
            End If
        Next j
        If Filtre_Groupe.Length > 0 Then
            ' retirer la derniere virgule 
            ' Remove the end "," 
            ' ------
            Filtre_Groupe = Filtre_Groupe.Substring(0, Filtre_Groupe.Length - 1)
            Filtre_Groupe = _oPlanning.dsTache.TACHE.COD_GROUPE_RESSOURCEColumn.ColumnName _
                            & " IN (" & Filtre_Groupe & ")"
        End If
        If Filtre_Machine.Length > 0 Then
            ' retirer la derniere virgule 
            ' Remove the end "," 
            ' ------
            Filtre_Machine = Filtre_Machine.Substring(0, Filtre_Machine.Length - 1)
            Filtre_Machine = _oPlanning.dsTache.TACHE.COD_RESSOURCEColumn.ColumnName _
                            & " IN (" & Filtre_Machine & ")"
        End If
        'build the filter
        If Filtre_Groupe.Length > 0 And Filtre_Machine.Length > 0 Then
            ' Example: two group entries and one resource entry give "(group column IN (g1,g2) OR
            ' resource column IN (m1))", where g1, g2 and m1 are the escaped codes. The
            ' parentheses keep the OR together when the AND criteria below are appended.
            Filtre_Mode = "(" & Filtre_Groupe & " OR " & Filtre_Machine & ")"
        ElseIf Filtre_Groupe.Length > 0 Then
            Filtre_Mode = Filtre_Groupe
        ElseIf Filtre_Machine.Length > 0 Then
            Filtre_Mode = Filtre_Machine
        Else
            Filtre_Mode = ""
        End If

        ' Filtre sur les tache à planifier 
        If Me._oFormStatus.AffichageActif.Enregistrement.FLAG_ACTIVE_EXCLUSION_A_PLANIFIER Then
            ' retirer lorsque cette option est active 
            If String.IsNullOrEmpty(Filtre_Mode) = False Then Filtre_Mode &= " AND "
            ' With the option on, tasks flagged as still to be planned are left out. The column
            ' name is written literally here, so it must match the TACHE column.
            Filtre_Mode &= "FLAG_TACHE_A_PLANIFIER = 0"
        End If
        ' Filtre sur la date filtre temporel 
        If Not Me._oFormStatus.AffichageActif.Enregistrement.IsDATE_FILTRE_TEMPOREL_AVANTNull Then
            If String.IsNullOrEmpty(Filtre_Mode) = False Then Filtre_Mode &= " AND "
            ' Lower bound of the time window: only tasks ending on or after
            ' DATE_FILTRE_TEMPOREL_AVANT remain.
            Filtre_Mode = Filtre_Mode & _oPlanning.dsTache.TACHE.DATE_FIN_TACHEColumn.ColumnName _
                                      & " >= " & CalreVo.Kernel.SqlTools.PrepareDateTime(Me._oFormStatus.AffichageActif.Enregistrement.DATE_FILTRE_TEMPOREL_AVANT)
        End If

        If Not Me._oFormStatus.AffichageActif.Enregistrement.IsDATE_FILTRE_TEMPOREL_APRESNull Then
            ' retirer lorsque cette option est active 
            If String.IsNullOrEmpty(Filtre_Mode) = False Then Filtre_Mode &= " AND "
            ' Upper bound: only tasks whose transition starts on or before
            ' DATE_FILTRE_TEMPOREL_APRES remain. With both dates set, a task is kept when it
            ' overlaps the window.
            Filtre_Mode = Filtre_Mode & _oPlanning.dsTache.TACHE.DATE_DEBUT_TRANSITIONColumn.ColumnName _
                                      & " <= " & CalreVo.Kernel.SqlTools.PrepareDateTime(Me._oFormStatus.AffichageActif.Enregistrement.DATE_FILTRE_TEMPOREL_APRES)
        End If

        Return Filtre_Mode

    End Function
    ''' <summary>
    ''' Fills the "move to" ribbon button or context menu with destination resources. In Planning
    ''' mode the candidates come from each task's activity resources; in every other planning type
    ''' they are all resources, in group order. A candidate is kept when the group that FindAll
    ''' builds with its Comparaison_deplacement_Machine is as large as the marked-node count, or has
    ''' one member in single-task mode. Distances are then computed and the menu is built. Type
    ''' checks are exact, so only a RibbonButton or a ContextMenuStrip, not a subclass, is
    ''' configured.
    ''' </summary>
    Public Sub MenusRibbonsDeplacerVers_Configurer(ByRef p_menuConfigurer As Object, Optional ByVal p_PlusieursNoeuds As Boolean = True, Optional ByVal p_Id_Tache As Integer = 0)

        Dim MachinesCompatibles As New List(Of sTacheMachinesCompatibles)
        Dim appGestionTache As New claAppGestionTache(_oBag, _oPlanning)
        Dim Famille_Identique As Boolean
        Dim appGestionRessource As New claAppGestionRessource(_oBag, _oPlanning)
        Dim appGestionActiviteRessource As New claAppGestionActiviteRessource(_oBag, _oPlanning)

        Dim MachinesCompatibles_Mode_Affichage_Filtre As New List(Of sTacheMachinesCompatibles)
        Dim Groupement_MachinesCompatibles As List(Of sTacheMachinesCompatibles)
        Dim Groupe_Call_Back As sTacheMachinesCompatibles

        Dim appGestionRessourceHelp As New claAppGestionRessource(_oBag, _oPlanning)
        Dim lRessourceRef As String = String.Empty
        Famille_Identique = True
        appGestionTache.Lecture_Seule = True
        appGestionRessourceHelp.Lecture_Seule = True

        Dim Tache_compati As dsRessource0.RESSOURCERow()
        Dim OneGroup As dsRessource0.GROUPE_RESSOURCERow
        Dim OneRessource As dsRessource0.RESSOURCERow
        Dim MachineParams As sTacheMachinesCompatibles
        Dim node_Tache As VcNode

        ' The multi-node path needs a non-empty _NodeColMarked; otherwise it returns without
        ' touching the menu.
        If p_PlusieursNoeuds Then
            ' Traitement pour le lot de tache deplacer
            If _NodeColMarked Is Nothing OrElse _NodeColMarked.Count = 0 Then
                Exit Sub
            End If
            For Each node_Tache In _NodeColMarked
                ' traitement associé à une tache du lot
                ' traitement qui cherce  que toutes les taches du lot
                ' ont les mêmes machines compatibles 
                '' Detail of the process 
                ' Rechercher pour chaque Tache le groupe machine associé fonction AffichageActif.GetGroupeRessource()
                ' ==> Ce traitement est effectué lors de la prise en compte de la première tache encore recherché
                ' ==> function _oAppGantt.SetAttributFromTask() 
                ' Faire la liste des machines compatibles selon le GroupeMachine et  Famille opération de la premiere tache )
                ' puis vérifier que ces memes 
                ' machines sont compatibles avec toutes les autres taches du lot 
                '
                ' traitement associé à une tache du lot
                p_Id_Tache = CInt(_NodeColMarked.FirstNode.ID)
                ' The first task loaded sets lRessourceRef. A later task on another resource ends
                ' the method at once and configures the menu with the still-empty filtered list,
                ' so no destination is offered.
                If appGestionTache.Charger(node_Tache.ID, False) Then
                    If String.IsNullOrEmpty(lRessourceRef) Then
                        lRessourceRef = appGestionTache.Code_Ressource
                    ElseIf lRessourceRef <> appGestionTache.Code_Ressource Then
                        ' all task in the same group (respect the call Backs) 
                        ' If there is no Call back to execute just leave
                        ' -----------------------
                        If p_menuConfigurer.GetType Is GetType(RibbonButton) Then
                            Call ConfigureMenuDeplacementMachineRibbon(p_menuConfigurer, MachinesCompatibles_Mode_Affichage_Filtre)
                        ElseIf p_menuConfigurer.GetType Is GetType(ContextMenuStrip) Then
                            Call MenusPopup_Deplacement_Machine_Configurer(p_menuConfigurer, MachinesCompatibles_Mode_Affichage_Filtre, p_Id_Tache)
                        End If
                        appGestionTache.Decharger()
                        Exit Sub
                    End If
                    ' toutes les taches possede la meme ressource initiale
                    ' ---------------------------------------------------------
                    If _oPlanning.Type_Planning = eTypePlanning.Planning AndAlso _
                            Not IsNothing(appGestionTache.Activite.ActiviteRessource.Enregistrements) AndAlso _
                            appGestionTache.Activite.EstCharger() Then
                        ' Candidates are gathered only in Planning mode, and only when the
                        ' activity is loaded, has activity-resource rows, and has a record for the
                        ' task's activity and current resource. Each marked task appends its own
                        ' entries, so a resource listed for n tasks appears n times in
                        ' MachinesCompatibles.
                        If appGestionActiviteRessource.Charger(appGestionTache.Activite.Enregistrement.COD_ACTIVITE, _
                                                                appGestionTache.Code_Ressource) Then
                            ' Once any task yields candidates, the placeholder entry after the
                            ' loop is no longer added.
                            Famille_Identique = False
                            '
                            For Each RowActiviteRessource As dsActiviteRessource0.ACTIVITE_RESSOURCERow In appGestionTache.Activite.ActiviteRessource.Enregistrements
                                ' renseigner tout d'abord 
                                appGestionRessource.Charger(RowActiviteRessource.COD_RESSOURCE)
                                MachineParams = Nothing
                                MachineParams = New sTacheMachinesCompatibles
                                MachineParams.Cod_Ressource = RowActiviteRessource.COD_RESSOURCE

                                appGestionRessourceHelp.Charger(RowActiviteRessource.COD_RESSOURCE)
                                MachineParams.Lib_Ressource = appGestionRessourceHelp.Enregistrement.LIB_RESSOURCE
                                ' True when this activity resource has the same activity family as
                                ' the record loaded for the task's current resource.
                                MachineParams.Famille_Identique = RowActiviteRessource.ID_ACTIVITE_FAMILLE_RESSOURCE = appGestionActiviteRessource.Enregistrement.ID_ACTIVITE_FAMILLE_RESSOURCE
                                MachinesCompatibles.Add(MachineParams)
                                appGestionRessource.Decharger()
                                appGestionRessourceHelp.Decharger()
                            Next
                        End If
                        appGestionActiviteRessource.Decharger()
                    End If
                End If
                appGestionTache.Decharger()
            Next
            ' No task produced candidates, so a single entry is offered: the shared resource with
            ' the localized "no operation" label and Position True. MachinesCompatibles is empty
            ' in this case, so the grouping loop adds nothing next to it.
            If Famille_Identique Then
                ' Aucune compatibilité machine détectée 
                ' -----------------------------------------
                MachineParams = New sTacheMachinesCompatibles
                MachineParams.Cod_Ressource = lRessourceRef
                MachineParams.Famille_Identique = True
                MachineParams.Lib_Ressource = CStr(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#2751", "Aucune opération associée à la tâche").Clone)
                MachineParams.Position = True
                MachinesCompatibles_Mode_Affichage_Filtre.Add(MachineParams)
            End If
        Else
            '' Traitement pour une seule tache
            If (p_Id_Tache = 0 AndAlso Node_Valide(_NodeCurr)) Then
                ' With no explicit ID, the current node is used if Node_Valide accepts it. With
                ' neither, p_Id_Tache stays 0 and no task is loaded.
                p_Id_Tache = CInt(_NodeCurr.ID)
            End If
            If p_Id_Tache > 0 AndAlso appGestionTache.Charger(p_Id_Tache, False) Then
                If String.IsNullOrEmpty(lRessourceRef) Then
                    lRessourceRef = appGestionTache.Code_Ressource
                ElseIf lRessourceRef <> appGestionTache.Code_Ressource Then
                    ' Détection d'une ressource différente l'une de l'autre 
                    ' Detection of a differenr resource 
                    ' If there is no Call back to execute just leave
                    ' -----------------------
                    If p_menuConfigurer.GetType Is GetType(RibbonButton) Then
                        Call ConfigureMenuDeplacementMachineRibbon(p_menuConfigurer, MachinesCompatibles_Mode_Affichage_Filtre)
                    ElseIf p_menuConfigurer.GetType Is GetType(ContextMenuStrip) Then
                        Call MenusPopup_Deplacement_Machine_Configurer(p_menuConfigurer, MachinesCompatibles_Mode_Affichage_Filtre, p_Id_Tache)
                    End If
                    appGestionTache.Decharger()
                    Exit Sub
                End If
                ' Gathers candidates the same way as for marked tasks, but without the EstCharger
                ' check on the activity.
                If _oPlanning.Type_Planning = eTypePlanning.Planning Then
                    ' Changement de ressource que sur le planning 
                    ' si une ressource possede une meme famille que la ressource associée à la tache recuperer l'ensemble des ressources de 
                    ' cette famille pour obtenir les machines atlernatives que l'on peut déplacer cette tache vers 
                    ' --------------------------------------------------------------------------------------------
                    If Not IsNothing(appGestionTache.Activite.ActiviteRessource.Enregistrements) AndAlso _
                            appGestionActiviteRessource.Charger(appGestionTache.Activite.Enregistrement.COD_ACTIVITE, _
                                                                appGestionTache.Code_Ressource) Then
                        For Each RowActiviteRessource As dsActiviteRessource0.ACTIVITE_RESSOURCERow In appGestionTache.Activite.ActiviteRessource.Enregistrements
                            ' renseigner tout d'abord 
                            appGestionRessource.Charger(RowActiviteRessource.COD_RESSOURCE)
                            MachineParams = Nothing
                            MachineParams = New sTacheMachinesCompatibles
                            MachineParams.Cod_Ressource = RowActiviteRessource.COD_RESSOURCE

                            appGestionRessourceHelp.Charger(RowActiviteRessource.COD_RESSOURCE)
                            MachineParams.Lib_Ressource = appGestionRessourceHelp.Enregistrement.LIB_RESSOURCE
                            MachineParams.Famille_Identique = RowActiviteRessource.ID_ACTIVITE_FAMILLE_RESSOURCE = appGestionActiviteRessource.Enregistrement.ID_ACTIVITE_FAMILLE_RESSOURCE
                            MachinesCompatibles.Add(MachineParams)
                            appGestionRessource.Decharger()
                            appGestionRessourceHelp.Decharger()

                        Next
                        appGestionActiviteRessource.Decharger()
                        ' verifier les machines alternatives correctes 
                    ElseIf p_PlusieursNoeuds = False Then
                        ' Aucune compatibilité machine détectée 
                        ' -----------------------------------------
                        MachineParams = New sTacheMachinesCompatibles
                        ' Reached when the activity has no resource rows or no activity-resource
                        ' record matches. The task's own resource is then offered with the "no
                        ' operation" label.
                        MachineParams.Cod_Ressource = lRessourceRef
                        MachineParams.Famille_Identique = True
                        MachineParams.Lib_Ressource = CStr(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#2751", "Aucune opération associée à la tâche").Clone)
                        MachineParams.Position = True
                        MachinesCompatibles_Mode_Affichage_Filtre.Add(MachineParams)
                    End If
                End If
            End If
            appGestionTache.Decharger()
        End If

        ' In every type other than Planning, no activity-based candidates were gathered. The
        ' filtered list is emptied, which drops any placeholder. Every current resource is then
        ' offered with Famille_Identique True, grouped by resource group in ORDRE order and in
        ' ORDRE order within each group. Resources whose group code matches no group row are left
        ' out.
        If _oPlanning.Type_Planning <> eTypePlanning.Planning Then
            ' Affichage du groupe , Planning et capacity planning 
            ' Gestion par groupe on traite le planning et le capacity planning
            ' Offering featuring grouping by group 
            ' -----------------------------------------------------------------
            ' pour les autres types de planning : consulter l'ensemble des ressource d'un groupe par ressource 
            MachinesCompatibles_Mode_Affichage_Filtre.Clear()

            Tache_compati = CType(_oPlanning.dsRessource.RESSOURCE.Select( _
                                "" _
                                , "ORDRE" _
                                , DataViewRowState.CurrentRows), dsRessource0.RESSOURCERow())
            For Each OneGroup In _oPlanning.dsRessource.GROUPE_RESSOURCE.Select( _
                                "" _
                                , "ORDRE" _
                                , DataViewRowState.CurrentRows)
                ' For each OneGroup!
                For Each OneRessource In Tache_compati
                    ' For each Ressource in the group! 
                    If OneGroup.COD_GROUPE_RESSOURCE = OneRessource.COD_GROUPE_RESSOURCE Then

                        MachineParams = Nothing
                        MachineParams = New sTacheMachinesCompatibles
                        MachineParams.Cod_Ressource = OneRessource.COD_RESSOURCE

                        appGestionRessourceHelp.Charger(OneRessource.COD_RESSOURCE)
                        MachineParams.Lib_Ressource = appGestionRessourceHelp.Enregistrement.LIB_RESSOURCE
                        MachineParams.Famille_Identique = True
                        MachinesCompatibles.Add(MachineParams)
                        appGestionRessourceHelp.Decharger()
                    End If
                Next OneRessource
            Next OneGroup
        End If

        ' -----------------------------------------------
        ' Les actions mise en place par le filtrage 
        ' des machines compatible en consequence avec le mode d'affiachge 
        ' -----------------------------------------------
        Groupement_MachinesCompatibles = New List(Of sTacheMachinesCompatibles)

        For Each MachineParams In MachinesCompatibles
            Groupement_MachinesCompatibles.Clear()
            Groupe_Call_Back = Nothing
            Groupe_Call_Back = MachineParams
            ' Collects every candidate that the current candidate's
            ' Comparaison_deplacement_Machine accepts, itself included if it matches.
            Groupement_MachinesCompatibles = MachinesCompatibles.FindAll(AddressOf Groupe_Call_Back.Comparaison_deplacement_Machine)

            ' VB's And binds tighter than Or, so the test reads: group size equals the marked-node
            ' count, or single-task mode with a group of one. Example: with three marked tasks, a
            ' group of three is kept and a group of two is not.
            If (Groupement_MachinesCompatibles.Count = _NodeColMarked.Count) Or _
                (Groupement_MachinesCompatibles.Count = 1) And (p_PlusieursNoeuds = False) Then
                ' Validation de la condition sur tous les noeuds 
                ' On autorise la compatibilité machine 
                ' positionner le seul element dans les parametres globales 
                Groupe_Call_Back.Position = Groupement_MachinesCompatibles.TrueForAll(AddressOf VerifPosition)
                ' Aucune Present  
                If MachinesCompatibles_Mode_Affichage_Filtre.Contains(Groupe_Call_Back) = False Then
                    ' Position is True only when VerifPosition accepts every member of the group.
                    ' The Contains check keeps an equal candidate from being added twice.
                    MachinesCompatibles_Mode_Affichage_Filtre.Add(Groupe_Call_Back)
                End If
            End If
        Next

        ' Distances are computed on the final filtered list before the menu is built. In
        ' multi-node mode p_Id_Tache holds the ID of the first marked node.
        f_Calculer_Distances_Deplacement(MachinesCompatibles_Mode_Affichage_Filtre, p_Id_Tache)
        ' Appeller la procédure de configuration des bases des Menus des Ribbons 
        '------------------------------------------------------
        If p_menuConfigurer.GetType Is GetType(RibbonButton) Then
            ' The same list is handed to whichever builder matches the exact type of
            ' p_menuConfigurer; it is cleared only after the builder returns.
            Call ConfigureMenuDeplacementMachineRibbon(p_menuConfigurer, MachinesCompatibles_Mode_Affichage_Filtre)
        ElseIf p_menuConfigurer.GetType Is GetType(ContextMenuStrip) Then
            Call MenusPopup_Deplacement_Machine_Configurer(p_menuConfigurer, MachinesCompatibles_Mode_Affichage_Filtre, p_Id_Tache)
        End If


        'Libération des variables
        MachinesCompatibles_Mode_Affichage_Filtre.Clear()
        Groupement_MachinesCompatibles.Clear()


    End Sub



End Class
