' Builds the "move task to another machine" choices on the Gantt form, both as the dropdown of a
' ribbon button and as a submenu of a task's context menu, from a list of compatible machines.
' Each clickable entry stores the target resource code in its Tag. Both click handlers pass that
' code to Action_Nodes_Deplacer_vers_Machine. Non-flexible plannings lay entries out by resource
' group with separators between groups. Flexible plannings split machines by the sign of
' DistanceDeplacement around a separator. Both builders can remove the origin machine from the
' list they are given, so the caller's list is changed.
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports DirectPlanning.BusinessLayer
Imports DirectPlanning.WinLayer.Tools.frmWindowsHelper
Imports DirectPlanning.WinLayer.Controls


Partial Public Class frmGantt
    Inherits frmMDIRoot

    Private Sub ConfigureMenuDeplacementMachineRibbon(ByRef p_rbtEditionDeplacer As RibbonButton, p_MachinesCompatibles As List(Of sTacheMachinesCompatibles))
        Dim oMenuDeplacer As RibbonButton
        Dim oGdRAppGestion As claAppGestionRessource
        Dim sOldRes As String = String.Empty

        ' Handlers are detached from the old buttons before the dropdown is cleared, so each
        ' rebuild does not leave discarded buttons still wired to rbtDeplacerMachine_Click.
        For Each oRImenu As RibbonItem In p_rbtEditionDeplacer.DropDownItems
            If TypeOf (oRImenu) Is RibbonButton Then
                'seules les rbt sont associés à un click
                RemoveHandler oRImenu.Click, AddressOf rbtDeplacerMachine_Click
            End If
        Next

        p_rbtEditionDeplacer.DropDownItems.Clear()

        'Si aucune machine compatible -> Disabled
        If p_MachinesCompatibles.Count = 0 Then
            p_rbtEditionDeplacer.Enabled = False
        Else

            p_rbtEditionDeplacer.Enabled = True
            ' The first task node is selected before getCurrent_Tache is read; if there is still
            ' no current task, the method leaves with the button enabled but its dropdown empty.
            f_Selection_Premiere_Tache_Node(False)

            If getCurrent_Tache Is Nothing Then Exit Sub

            ''1er Menu : Machine d'origine
            Dim oMachineOrigine As sTacheMachinesCompatibles = p_MachinesCompatibles.Find(Function(p) p.Cod_Ressource = getCurrent_Tache.COD_RESSOURCE)
            ' When the task's current resource is not in the list, the value returned by Find has
            ' no Cod_Ressource, so no origin entry is added.
            If oMachineOrigine.Cod_Ressource IsNot Nothing Then
                oMenuDeplacer = New RibbonButton(oMachineOrigine.Lib_Ressource)
                oMenuDeplacer.Enabled = False
                p_rbtEditionDeplacer.DropDownItems.Add(oMenuDeplacer)
            End If
            'Suppression de la machine d'origine dans les machines compatibles
            p_MachinesCompatibles.Remove(oMachineOrigine)

            ' Non-flexible plannings load each machine's resource record only to read its group
            ' code, which decides where separators go.
            If _oPlanning.Type_Planning <> eTypePlanning.Flexible Then
                ' On sépare en groupe
                '-------------------
                oGdRAppGestion = New claAppGestionRessource(_oBag, _oPlanning)
                oGdRAppGestion.Lecture_Seule = True
                'Menu regroupé par groupe de ressource : entre 2 groupes -> insertion d'un séparateur 
                For Each oMachine In p_MachinesCompatibles.FindAll(Function(p) p.Cod_Ressource <> getCurrent_Tache.COD_RESSOURCE)
                    If oGdRAppGestion.Charger(oMachine.Cod_Ressource) Then
                        ' A separator is added when the group changes and a previous group exists.
                        ' For machines listed in groups A, A, B, the separator goes only before B.
                        ' The list is not sorted here, so the order A, B, A gives two separators.
                        If sOldRes <> oGdRAppGestion.Enregistrement.COD_GROUPE_RESSOURCE AndAlso sOldRes.Trim.Length <> 0 Then p_rbtEditionDeplacer.DropDownItems.Add(New RibbonSeparator())
                        sOldRes = oGdRAppGestion.Enregistrement.COD_GROUPE_RESSOURCE
                        oMenuDeplacer = New RibbonButton(oMachine.Lib_Ressource)
                        AddHandler oMenuDeplacer.Click, AddressOf rbtDeplacerMachine_Click
                        oMenuDeplacer.Tag = oMachine.Cod_Ressource
                        p_rbtEditionDeplacer.DropDownItems.Add(oMenuDeplacer)
                    End If
                    ' Unloading happens whether or not Charger succeeded. A machine whose record
                    ' fails to load gets no menu entry.
                    oGdRAppGestion.Decharger()
                Next
                oGdRAppGestion = Nothing
            Else
                'Planning flexible
                'Attention au compte à rebour : on ne tiens pas compte de la machine d'origine
                For Each oMachine In p_MachinesCompatibles.FindAll(Function(p) p.Cod_Ressource <> getCurrent_Tache.COD_RESSOURCE And p.DistanceDeplacement < 0)
                    oMenuDeplacer = New RibbonButton(oMachine.Lib_Ressource)
                    AddHandler oMenuDeplacer.Click, AddressOf rbtDeplacerMachine_Click
                    oMenuDeplacer.Tag = oMachine.Cod_Ressource
                    p_rbtEditionDeplacer.DropDownItems.Add(oMenuDeplacer)
                Next
            End If
            ' This separator is added for both planning types, between the block above and the
            ' machines with a positive distance below.
            p_rbtEditionDeplacer.DropDownItems.Add(New RibbonSeparator())

            'Menu à la suite
            For Each oMachine In p_MachinesCompatibles.FindAll(Function(p) p.Cod_Ressource <> getCurrent_Tache.COD_RESSOURCE AndAlso p.DistanceDeplacement > 0)
                oMenuDeplacer = New RibbonButton(oMachine.Lib_Ressource)
                AddHandler oMenuDeplacer.Click, AddressOf rbtDeplacerMachine_Click
                oMenuDeplacer.Tag = oMachine.Cod_Ressource
                p_rbtEditionDeplacer.DropDownItems.Add(oMenuDeplacer)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Fills or creates the context-menu entry that moves task p_Id_Tache to another machine. The
    ''' task's current resource is read from a claAppGestionTache loaded for that task.
    ''' </summary>
    Private Sub MenusPopup_Deplacement_Machine_Configurer(ByRef p_MenuAjoutDeplacer As ContextMenuStrip, _
                                                          p_MachinesCompatibles As List(Of sTacheMachinesCompatibles), _
                                                          p_Id_Tache As Integer)

        Dim oGroupeRessources() As dsRessource0.GROUPE_RESSOURCERow
        Dim oResRessources() As dsRessource0.RESSOURCERow
        Dim oTacheAppGestion As claAppGestionTache
        Dim oMenuDeplacer As ToolStripMenuItem
        Dim oMenuHeader As ToolStripMenuItem = Nothing
        Dim oMachineOrigine As sTacheMachinesCompatibles

        ' Interdire le Déplacement de tâche si ModeSaisie = MoveSlot !
        If _oPlanning.ModeSaisie = eModeSaisie.MoveSlot Then Exit Sub

        ' Looking up the header by its name lets repeated calls reuse the same submenu instead of
        ' adding a second one.
        For Each oItem In p_MenuAjoutDeplacer.Items
            If oItem.Name = "pop_Tache_Deplacer_Vers_Machine_Compatible" Then
                oMenuHeader = CType(oItem, ToolStripMenuItem)
                Exit For
            End If
        Next

        'Definition du code de deplacement
        oTacheAppGestion = New claAppGestionTache(_oBag, _oPlanning)

        'Si nouvelle integration
        If IsNothing(oMenuHeader) Then
            'MENU deplacer resource de la tache: Ajout ligne POP : Menu parent deplacer machine
            If _oPlanning.Type_Planning <> eTypePlanning.Flexible Then
                ' The label is a localized text whose placeholder is filled with the resource
                ' label stored in the planning's registry settings.
                oMenuHeader = New ToolStripMenuItem(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#1629", _
                            "Déplacer vers '%1'", _
                            _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, _
                                                                       eSousChapitreSysRegistre_General.Ressources, _
                                                                        eCleSysRegistre_Ressource.Lib_Ressource).Clone()),
                        My.Resources.Images.move_ressource16)
            Else
                oMenuHeader = New ToolStripMenuItem(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#1628", _
                            "Déplacer vers machine compatible").Clone(), My.Resources.Images.move_ressource16)
            End If

            ' This name is what the lookup above matches on the next call.
            oMenuHeader.Name = "pop_Tache_Deplacer_Vers_Machine_Compatible"
            p_MenuAjoutDeplacer.Items.Add(oMenuHeader)
        End If

        'Tache
        oMenuHeader.DropDownItems.Clear()
        ' The task is loaded so that Code_Ressource gives its current machine for the comparisons
        ' below.
        oTacheAppGestion.Charger(p_Id_Tache)

        If _oPlanning.Type_Planning = eTypePlanning.Flexible Then
            '------------------------------------------------------
            'Ajout de la Machine d'Origine en enable = false
            If p_MachinesCompatibles.Count = 0 Then
                ' With no compatible machine, the header stays visible but is disabled and left
                ' with an empty submenu.
                oMenuHeader.Enabled = False
                Exit Sub
            End If
            oMenuHeader.Enabled = True

            oMachineOrigine = p_MachinesCompatibles.Find(Function(p) p.Cod_Ressource = oTacheAppGestion.Code_Ressource)
            If oMachineOrigine.Cod_Ressource IsNot Nothing Then
                oMenuDeplacer = New ToolStripMenuItem(oMachineOrigine.Lib_Ressource)
                oMenuDeplacer.Enabled = False
                oMenuHeader.DropDownItems.Add(oMenuDeplacer)
                ' Unlike the ribbon builder, the origin machine is removed from the list only when
                ' it was found.
                p_MachinesCompatibles.Remove(oMachineOrigine)
            End If

            'Menus à décaler rapidement
            For Each oMachineCompatible In p_MachinesCompatibles.FindAll(Function(p) p.Cod_Ressource <> oTacheAppGestion.Code_Ressource And p.DistanceDeplacement < 0)
                oMenuDeplacer = New ToolStripMenuItem(oMachineCompatible.Lib_Ressource)
                AddHandler oMenuDeplacer.Click, AddressOf Pop_Tache_Deplacer_Click
                oMenuDeplacer.Tag = oMachineCompatible.Cod_Ressource
                oMenuHeader.DropDownItems.Add(oMenuDeplacer)
            Next

            oMenuHeader.DropDownItems.Add(New ToolStripSeparator)

            'Menus à la suite
            For Each oMachineCompatible In p_MachinesCompatibles.FindAll(Function(p) p.Cod_Ressource <> oTacheAppGestion.Code_Ressource And p.DistanceDeplacement > 0)
                oMenuDeplacer = New ToolStripMenuItem(oMachineCompatible.Lib_Ressource)
                AddHandler oMenuDeplacer.Click, AddressOf Pop_Tache_Deplacer_Click
                oMenuDeplacer.Tag = oMachineCompatible.Cod_Ressource
                oMenuHeader.DropDownItems.Add(oMenuDeplacer)
            Next

        Else
            '----------------
            'planning non flexible
            '----------------
            'parcours des groupes de ressource ajout d'un menu ressource par groupe
            oGroupeRessources = _oPlanning.dsRessource.GROUPE_RESSOURCE.Select("", "ORDRE", Data.DataViewRowState.CurrentRows)
            Dim sOldRes As String = String.Empty
            For Each oGroupeRessource In oGroupeRessources

                ' sOldRes is set only by the first group and never changes afterwards. So for
                ' groups G1, G2, G3 a separator is added before G2 and before G3, even when a
                ' group contributes no item.
                If sOldRes.Trim.Length > 0 AndAlso sOldRes <> oGroupeRessource.COD_GROUPE_RESSOURCE Then
                    oMenuHeader.DropDownItems.Add(New ToolStripSeparator)
                Else
                    sOldRes = oGroupeRessource.COD_GROUPE_RESSOURCE
                End If

                ' Apostrophes in the group code are doubled so that the code cannot break the
                ' DataTable filter expression.
                oResRessources = _oPlanning.dsRessource.RESSOURCE.Select("COD_GROUPE_RESSOURCE = '" & oGroupeRessource.COD_GROUPE_RESSOURCE.Replace("'", "''") & "'", _
                                                                         "ORDRE", _
                                                                         Data.DataViewRowState.CurrentRows)
                For Each oResRessource In oResRessources

                    oMenuDeplacer = New ToolStripMenuItem(oResRessource.LIB_RESSOURCE)
                    AddHandler oMenuDeplacer.Click, AddressOf Pop_Tache_Deplacer_Click
                    oMenuDeplacer.Tag = oResRessource.COD_RESSOURCE
                    ' The task's own machine still appears, but disabled, provided it is in the
                    ' compatible list.
                    If oResRessource.COD_RESSOURCE = oTacheAppGestion.Code_Ressource Then
                        oMenuDeplacer.Enabled = False
                    End If

                    ' Test si la ressource est une ressource compatible 
                    For Each oMachineCompatible In p_MachinesCompatibles
                        If oMachineCompatible.Cod_Ressource = oResRessource.COD_RESSOURCE Then

                            oMenuHeader.DropDownItems.Add(oMenuDeplacer)
                            Exit For
                        End If
                    Next

                Next
            Next
        End If

        ' The task is unloaded here on the non-flexible path and the normal flexible path.
        oTacheAppGestion.Decharger()

    End Sub

    Private Sub rbtDeplacerMachine_Click(sender As Object, e As EventArgs)
        ' The Tag set by the ribbon builder holds the target resource code.
        Action_Nodes_Deplacer_vers_Machine(CStr(CType(sender, RibbonButton).Tag))
    End Sub

    Private Sub Pop_Tache_Deplacer_Click(sender As Object, e As EventArgs)
        Action_Nodes_Deplacer_vers_Machine(CStr(CType(sender, ToolStripMenuItem).Tag))
        ' After a move from the context menu, the main form is also refreshed; the ribbon handler
        ' does not do this.
        _frmMain.Refresh()
    End Sub

End Class
