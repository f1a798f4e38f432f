Imports CalreVo.Controls
Imports CalreVo.Tools
Imports CalreVo.Kernel

Partial Public Class frmMachinesCompatibles
    Inherits System.Windows.Forms.Form

#Region " Méthode privée "

    Private Sub f_Charger_Liste_Machines_Disponible()
        Dim strFiltre As String = String.Empty
        Dim ndParent As TreeNode = Nothing
        Dim strCodeGroupe As String = String.Empty
        Dim ndNewNode As TreeNode

        trv_Machine_Disponibles.Nodes.Clear()
        ' The sorter is set before nodes are added, so nodes added later are placed by it rather
        ' than by insertion order.
        trv_Machine_Disponibles.TreeViewNodeSorter = New SectionRessourceNodeSorter()

        'on  ajoute les groupe vide dans la liste des groupes 
        _oPlanning.dsRessource.GROUPE_RESSOURCE.Clear()
        ' The table is cleared and then refilled from dsGroupeRessource so that every group gets a
        ' node, including groups with no machine for this unit of work.
        _oPlanning.dsRessource.GROUPE_RESSOURCE.Merge(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE)

        'On affiche tout les groupes
        Dim drGroupes As dsRessource.GROUPE_RESSOURCERow()
        drGroupes = _oPlanning.dsRessource.GROUPE_RESSOURCE.Select( _
                                                   "", _
                                                   _oPlanning.dsRessource.GROUPE_RESSOURCE.ORDREColumn.ColumnName, _
                                                   DataViewRowState.CurrentRows)

        For Each drGroupe As dsRessource.GROUPE_RESSOURCERow In drGroupes

            ' After this loop, strCodeGroupe and ndParent still hold the last group. The machine
            ' loop below reuses them, which is consistent because ndParent is that group's node.
            strCodeGroupe = drGroupe.COD_GROUPE_RESSOURCE
            'on créer un node tag = groupe ressource ( permet d'indenter plus tard ) 

            ndParent = New TreeNode(drGroupe.LIB_GROUPE_RESSOURCE)
            'on tag le node avec le groupe de ressource 
            ndParent.Tag = drGroupe
            trv_Machine_Disponibles.Nodes.Add(ndParent)
            ndParent.Expand()

        Next

        'on  filtre les ressources correspondantes à l'unité d'oeuvre de l'activité 
        strFiltre = _oPlanning.dsRessource.RESSOURCE.COD_UNITE_OEUVREColumn.ColumnName & " = " & SqlTools.PrepareString(_oclaActivite.Enregistrement.COD_UNITE_OEUVRE)
        Dim drRessource As dsRessource.RESSOURCERow() = _oPlanning.dsRessource.RESSOURCE.Select( _
                                                                              strFiltre, _
                                                                              _oPlanning.dsRessource.RESSOURCE.COD_RESSOURCEColumn.ColumnName, _
                                                                              DataViewRowState.CurrentRows)

        'pour chaque ressource on regarde si le groupe existe déja 
        For Each drMachine As dsRessource.RESSOURCERow In drRessource

            'si le groupe est différent de l'enregistrement précédent
            If strCodeGroupe <> drMachine.COD_GROUPE_RESSOURCE Then

                'on vérifie l'existance du node groupe dans la treeview 
                strCodeGroupe = drMachine.COD_GROUPE_RESSOURCE

                'on cherche si le node existe dans la treeview
                For Each ndChild As TreeNode In trv_Machine_Disponibles.Nodes
                    ' Every root node built above carries a group row as Tag, so GetType does not
                    ' meet a Nothing Tag here.
                    If ndChild.Tag.GetType Is GetType(dsRessource.GROUPE_RESSOURCERow) AndAlso _
                       DirectCast(ndChild.Tag, dsRessource.GROUPE_RESSOURCERow).COD_GROUPE_RESSOURCE = strCodeGroupe Then
                        'on a trouvé le Node  
                        ndParent = ndChild
                        'on stop la boucle foreach 
                        Exit For
                    End If
                Next


            End If


            'on doit obligatoirement avoir un groupe
            If Not ndParent Is Nothing Then

                'on créer le node ressource 
                ndNewNode = New TreeNode(drMachine.LIB_RESSOURCE)
                ndNewNode.Tag = drMachine
                ' Naming the node with COD_RESSOURCE lets Nodes.Find locate it by key. The check
                ' below relies on nodes in the compatible tree being named the same way.
                ndNewNode.Name = drMachine.COD_RESSOURCE

                'on vérifie l'absence de la ressource dans la treeview des machines compatible 
                If trv_Machines_Compatibles.Nodes.Find(drMachine.COD_RESSOURCE, True).Length = 0 Then
                    'on ajoute le Node dans les machines disponibles 
                    ndParent.Nodes.Add(ndNewNode)
                End If

            End If

        Next

        trv_Machine_Disponibles.ExpandAll()

        If trv_Machine_Disponibles.Nodes.Count > 0 Then
            ' The first root node is selected, which is the first group in sorter order.
            trv_Machine_Disponibles.SelectedNode = trv_Machine_Disponibles.Nodes(0)
        End If


    End Sub

    Private Sub f_Charger_Informations_Activite()
        Dim oclaUniteOeuvre As claAppGestionUniteOeuvre

        oclaUniteOeuvre = New claAppGestionUniteOeuvre(_oBag, _oPlanning)

        If _oclaActivite.EstCharger Then
            txt_Operation.SetCode(_oclaActivite.Enregistrement.COD_ACTIVITE)
            txt_Operation.SetLibelle(_oclaActivite.Enregistrement.LIB_ACTIVITE)

            ' The code and label fields and the rate unit labels are only filled when the unit of
            ' work loads. Otherwise they keep their previous text.
            If oclaUniteOeuvre.Charger(_oclaActivite.Enregistrement.COD_UNITE_OEUVRE) Then
                txt_Unite_Oeuvre.SetCode(oclaUniteOeuvre.Enregistrement.COD_UNITE_OEUVRE)
                txt_Unite_Oeuvre.SetLibelle(oclaUniteOeuvre.Enregistrement.LIB_UNITE_OEUVRE)

                'on mets à jour l'unité d'oeuvre
                txt_Cadence_Defaut.LabelUnite = oclaUniteOeuvre.Enregistrement.LIB_UNITE_OEUVRE & " / h"
                ' Both rate boxes show the unit per hour. For example, a unit named "pièces" gives
                ' "pièces / h".
                txt_Cadence_Impose.LabelUnite = oclaUniteOeuvre.Enregistrement.LIB_UNITE_OEUVRE & " / h"
            End If

        End If

    End Sub

#End Region

#Region " Actions sur les machines compatibles"

    Private Sub f_Action_Nouvelle_Famille()
        Dim oclaFamille As claAppGestionActiviteRessourceFamille
        Dim ndNode As TreeNode

        oclaFamille = New claAppGestionActiviteRessourceFamille(_oBag, _oPlanning)

        If oclaFamille.Ajouter(_oclaActivite.Enregistrement.COD_ACTIVITE) Then
            ' The family node is added only when both validation and save succeed. A failure shows
            ' no message.
            If oclaFamille.Valider() AndAlso oclaFamille.Enregistrer Then
                'on créer un node tag = famille ( permet d'indenter plus tard ) 
                ndNode = New TreeNode(oclaFamille.Enregistrement.LIB_ACTIVITE_FAMILLE_RESSOURCE)
                'on tag le node avec la famille 
                ndNode.Tag = oclaFamille.Enregistrement
                trv_Machines_Compatibles.Nodes.Add(ndNode)

            End If
        End If

    End Sub

    Private Sub f_Action_Modification_Famille()
        Dim oclaFamille As claAppGestionActiviteRessourceFamille
        Dim drFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow
        Dim strLibFamille As String

        oclaFamille = New claAppGestionActiviteRessourceFamille(_oBag, _oPlanning)

        ' AndAlso short-circuits so GetType is never called without a selected node.
        If Not trv_Machines_Compatibles.SelectedNode Is Nothing AndAlso trv_Machines_Compatibles.SelectedNode.Tag.GetType Is GetType(dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow) Then
            'on cast la ligne de la treeview en dataRow
            drFamille = trv_Machines_Compatibles.SelectedNode.Tag
            'on charge la famille
            oclaFamille.Charger(drFamille.ID_ACTIVITE_FAMILLE_RESSOURCE)

            'on demande à l'utilisateur un libellé pour la famille
            strLibFamille = Divers.InputBox( _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#2892", "Veuillez saisir le nouveau libellé de la famille"), _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#2893", "Modification de la famille"), _
                    drFamille.LIB_ACTIVITE_FAMILLE_RESSOURCE, _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#1401", "Modifier"), _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler"), 200)


            'on controle qu'il y a bien une saisie
            If strLibFamille.Trim.Length > 0 Then
                oclaFamille.Enregistrement.LIB_ACTIVITE_FAMILLE_RESSOURCE = strLibFamille

                If oclaFamille.Valider Then
                    'on enregistre le changement 
                    If oclaFamille.Enregistrer() Then
                        trv_Machines_Compatibles.SelectedNode.Text = strLibFamille
                    Else
                        MessageBox.Show(Me, oclaFamille.Dernier_Message, "DirectPlanning 2", MessageBoxButtons.OK)
                    End If
                Else
                    MessageBox.Show(Me, oclaFamille.Dernier_Message, "DirectPlanning 2", MessageBoxButtons.OK)
                End If
            End If

        End If

    End Sub

    Private Sub f_Action_Suppression_Famille()
        Dim oclaFamille As claAppGestionActiviteRessourceFamille
        Dim drFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow

        oclaFamille = New claAppGestionActiviteRessourceFamille(_oBag, _oPlanning)

        With trv_Machines_Compatibles

            If .SelectedNode Is Nothing Then
                Exit Sub
            End If

            'on supprime la famille seulement si elle ne compte pas de machine 
            If .SelectedNode.Tag.GetType Is GetType(dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow) Then
                ' Emptiness is judged from the child nodes in the tree, not from stored links.
                If .SelectedNode.Nodes.Count = 0 Then
                    drFamille = .SelectedNode.Tag
                    'on charge la famille
                    If oclaFamille.Charger(drFamille.ID_ACTIVITE_FAMILLE_RESSOURCE) Then
                        'si c'est la première famille on ne peut pas la supprimer 
                        If oclaFamille.Enregistrement.NUM_FAMILLE_RESSOURCE = 1 Then
                            MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1409", "Impossible de supprimer la 1ère famille"), _
                                            _oBag.Local.GetText(My.Resources.ID_RES, "_#1410", "Suppression d'une famille"), _
                                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                            oclaFamille.Decharger()
                            Exit Sub
                        End If

                        'on supprime la famille sélectionnée 
                        If oclaFamille.Valider Then

                            If Not oclaFamille.Supprimer Then
                                'erreur lors de la suppression 
                                MessageBox.Show(Me, oclaFamille.Dernier_Message, _oBag.Local.GetText(My.Resources.ID_RES, "_#1410", "Suppression d'une famille"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                'sinon suppression ok on supprime le node de la treeview
                                .SelectedNode.Remove()
                                ' The selection is cleared so that no reference remains to the
                                ' removed node.
                                .SelectedNode = Nothing
                            End If

                        End If

                    End If

                End If

            End If


        End With

    End Sub

    Private Sub f_Action_Supprime_Machine_Compatible(ByRef p_TreeSource As TreeNode)
        Dim oclaActiviteRessourceFamille As claAppGestionActiviteRessource
        Dim ndTreeSearch As TreeNode
        Dim ndParent As TreeNode
        Dim drRessource As dsRessource.RESSOURCERow
        Dim drFamilleRessource As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow
        Dim blnCopier As Boolean
        Dim strTitre As String
        Dim strMessage As String

        oclaActiviteRessourceFamille = New claAppGestionActiviteRessource(_oBag, _oPlanning)

        strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1411", "Confirmation")
        ' The confirmation names the machine currently loaded in _oclaRessource, which is the one
        ' loaded by f_Charger_Info_Machine_Compatible.
        strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1412", "Etes-vous sûr de vouloir supprimer la compatibilité entre '%1' et '%2' ?", _
                                                           _oclaRessource.Nom, _
                                                           _oclaActivite.Nom)

        ' Only an explicit No cancels the removal.
        If MessageBox.Show(Me, strMessage, strTitre, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
        ndParent = p_TreeSource.Parent

        drRessource = p_TreeSource.Tag
        ' p_TreeSource must be a machine node sitting under a family. A root node has no Parent,
        ' and its Tag is not a machine row.
        drFamilleRessource = p_TreeSource.Parent.Tag
        'on charge la compatibilité
        oclaActiviteRessourceFamille.Charger(_oclaActivite.Enregistrement.COD_ACTIVITE, drRessource.COD_RESSOURCE)

        'on désaffecte la ressource
        If oclaActiviteRessourceFamille.EstCharger AndAlso _
           oclaActiviteRessourceFamille.Valider() Then

            'on vérifie si le groupe existe dans la treeview
            For Each ndTreeSearch In trv_Machine_Disponibles.Nodes
                If ndTreeSearch.Tag.GetType Is GetType(dsRessource.GROUPE_RESSOURCERow) AndAlso _
                    DirectCast(ndTreeSearch.Tag, dsRessource.GROUPE_RESSOURCERow).COD_GROUPE_RESSOURCE = drRessource.COD_GROUPE_RESSOURCE Then
                    If oclaActiviteRessourceFamille.Supprimer() Then
                        ' The form-level link instance is unloaded after a delete so it no longer
                        ' holds the removed link.
                        _oclaActiviteRessource.Decharger()
                        'on déplace le node dans la treeview 
                        p_TreeSource.Remove()
                        ' The node keeps its Tag and Name when moved, so it can be dragged back into a
                        ' family later without being rebuilt.
                        ndTreeSearch.Nodes.Add(p_TreeSource)
                        ndTreeSearch.Expand()
                    End If
                    blnCopier = True

                    Exit For
                End If
            Next

            'si le groupe n'existe pas dans la treeview 
            If Not blnCopier Then
                'on supprime le record
                If oclaActiviteRessourceFamille.Supprimer() Then
                    _oclaActiviteRessource.Decharger()
                    'on retire le node de la treeview 
                    p_TreeSource.Remove()
                End If
            End If

        End If

        'si le parent n'a plus de node enfant alors reselection du node parent
        If Not ndParent Is Nothing AndAlso ndParent.Nodes.Count = 0 Then
            trv_Machines_Compatibles.SelectedNode = ndParent
        End If

        oclaActiviteRessourceFamille.Decharger()
        oclaActiviteRessourceFamille = Nothing

    End Sub

    Private Sub f_Action_Ajoute_Machine_Compatible(ByRef p_TreeSource As TreeNode, ByRef p_TreeDest As TreeNode)
        Dim oclaActiviteRessource As claAppGestionActiviteRessource
        Dim drMachine As dsRessource.RESSOURCERow
        Dim drFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow

        oclaActiviteRessource = New claAppGestionActiviteRessource(_oBag, _oPlanning)
        'si pas de source ( utile ) alors on quitte 
        If p_TreeSource Is Nothing Then Exit Sub
        'si pas de dest on le suppose en le selectedNode
        If p_TreeDest Is Nothing Then
            ' With no destination given, the compatible tree must have a selection. A selected
            ' machine resolves to its parent family.
            If trv_Machines_Compatibles.SelectedNode.Tag.GetType Is GetType(dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow) Then
                p_TreeDest = trv_Machines_Compatibles.SelectedNode
            Else
                p_TreeDest = trv_Machines_Compatibles.SelectedNode.Parent
            End If
        End If

        drMachine = p_TreeSource.Tag
        ' By this point p_TreeDest must be a family node. p_TreeDest is ByRef, so the caller's
        ' variable receives the resolved node.
        drFamille = p_TreeDest.Tag
        'si l'enregistrement est créé 
        If oclaActiviteRessource.Ajouter(_oclaActivite.Enregistrement.COD_ACTIVITE, drMachine.COD_RESSOURCE, drFamille.ID_ACTIVITE_FAMILLE_RESSOURCE) Then

            'on enregistre
            If oclaActiviteRessource.Valider AndAlso oclaActiviteRessource.Enregistrer() Then
                'on met à jour la liste des machine compatible en détruisant le dataset 
                _oclaActiviteRessource.Decharger()

                'on deplace la machine dans la famille destination 
                p_TreeSource.Remove()
                ' The node is moved only after validation and save succeed, so a rejected link
                ' leaves the machine in the available list.
                p_TreeDest.Nodes.Add(p_TreeSource)
                p_TreeDest.Expand()
            Else
                MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1413", "Erreur interne : %1 ", oclaActiviteRessource.Dernier_Message), _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#1414", "Ajout de la machine compatible"))
            End If

        Else
            'erreur lors de la création de l'enregistrement 
            MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1415", "Erreur lors de la création de l'enregistrement"), _
                            _oBag.Local.GetText(My.Resources.ID_RES, "_#1414", "Ajout de la machine compatible"))
        End If

        oclaActiviteRessource.Decharger()
        oclaActiviteRessource = Nothing

        'on fait la selection du noeud copier 
        trv_Machines_Compatibles.SelectedNode = p_TreeSource

    End Sub

    Private Sub f_Action_Deplace_Machine_Compatible(ByRef p_TreeSource As TreeNode, ByRef p_TreeDest As TreeNode)
        Dim oclaActiviteRessource As claAppGestionActiviteRessource
        Dim drMachine As dsRessource.RESSOURCERow
        Dim drFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow

        oclaActiviteRessource = New claAppGestionActiviteRessource(_oBag, _oPlanning)
        'si pas de source ( utile ) alors on quitte 
        If p_TreeSource Is Nothing Then Exit Sub
        'si la destination est une machine on prend sa famille
        If p_TreeDest.Tag.GetType Is GetType(dsRessource.RESSOURCERow) Then
            p_TreeDest = p_TreeDest.Parent
        End If

        drMachine = p_TreeSource.Tag
        drFamille = p_TreeDest.Tag
        'si l'enregistrement est trouvé 
        If oclaActiviteRessource.Charger(_oclaActivite.Enregistrement.COD_ACTIVITE, drMachine.COD_RESSOURCE) Then
            'si la famille est la méme en cas de déplacement alors on fait rien 
            If oclaActiviteRessource.Enregistrement.ID_ACTIVITE_FAMILLE_RESSOURCE <> drFamille.ID_ACTIVITE_FAMILLE_RESSOURCE Then
                oclaActiviteRessource.Enregistrement.ID_ACTIVITE_FAMILLE_RESSOURCE = drFamille.ID_ACTIVITE_FAMILLE_RESSOURCE
                If oclaActiviteRessource.Valider Then
                    'on enregistre
                    oclaActiviteRessource.Enregistrer()

                    'on deplace la machine dans la famille destination 
                    p_TreeSource.Remove()
                    p_TreeDest.Nodes.Add(p_TreeSource)
                    p_TreeDest.Expand()
                Else
                    MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1413", "Erreur interne : %1 ", oclaActiviteRessource.Dernier_Message), _
                                       _oBag.Local.GetText(My.Resources.ID_RES, "_#1414", "Ajout de la machine compatible"))
                End If
            End If

        Else
            'erreur lors du chargement de l'enregistrement 
            MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1415", "Erreur lors de la création de l'enregistrement"), _
                            _oBag.Local.GetText(My.Resources.ID_RES, "_#1414", "Ajout de la machine compatible"))
        End If

        'on fait la selection du noeud copier 
        trv_Machines_Compatibles.SelectedNode = p_TreeSource

    End Sub

#End Region

#Region "Charger les machines compatibles"
    ''' <summary>
    ''' Before switching machine, the loaded machine and its link are validated and saved. If either
    ''' fails, the method exits before anything is unloaded, so the current machine and its unsaved
    ''' edits stay on screen.
    ''' </summary>
    Private Sub f_Charger_Info_Machine_Compatible(ByVal p_strCodeRessource As String)
        'on verifie si la ressource existe 
        If _oclaRessource Is Nothing Then
            _oclaRessource = New claAppGestionRessource(_oBag, _oPlanning)
        Else
            'decharger après enregistrement 
            If _oclaRessource.EstCharger Then
                'on sauvegarde
                If _oclaRessource.Valider Then
                    'on enregistre si nessaire dans clarecord 
                    If Not _oclaRessource.Enregistrer Then
                        Exit Sub
                    End If
                Else
                    'on quitte 
                    Exit Sub
                End If
            End If
        End If

        'on chargera les gammes techniques relatives à l'activité
        If _oclaActiviteRessource Is Nothing Then
            _oclaActiviteRessource = New claAppGestionActiviteRessource(_oBag, _oPlanning)
        Else
            'decharger après enregistrement 
            If _oclaActiviteRessource.EstCharger Then
                'on sauvegarde
                If _oclaActiviteRessource.Valider Then
                    'on enregistre si nessaire dans clarecord 
                    If Not _oclaActiviteRessource.Enregistrer Then
                        Exit Sub
                    End If
                Else
                    'on quitte 
                    Exit Sub
                End If
            End If
        End If

        'on decharge la machine compatible
        _oclaRessource.Decharger()
        'on decharge la fiche technique de la ressource 
        _oclaActiviteRessource.Decharger()
        ' The flag stays False while the controls are refilled. The early exits above leave it
        ' untouched because they happen before this line.
        _blnFormulaireCharger = False

        'on raz l'affichage de droite 
        f_Raz_Affichage_Info_Machine()


        'si une ressource est passée alors on la charge 
        If p_strCodeRessource.Trim.Length > 0 Then
            _oclaRessource.Charger(p_strCodeRessource)

            'on charge la liaison entre l'activité et la ressource
            If _oclaActiviteRessource.Charger(_oclaActivite.Enregistrement.COD_ACTIVITE, p_strCodeRessource) And _
               _oclaRessource.EstCharger() Then

                lbl_Titre_Bas.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1416", "Temps de réglage et cadence de cette opération sur la machine « %1 »", _oclaRessource.Enregistrement.LIB_RESSOURCE)

                'on active les panels 
                f_Active_Panel_Reglage_Cadence(True)
                'on desactive les options
                f_Active_Option_Reglage(False)
                f_Active_Option_Cadence(False)
                'on lance les fonction d'affichage 
                f_Charger_Info_Machine_Compatible_Reglage()
                ' The setup loader just above sets _blnFormulaireCharger back to True on exit, so
                ' the flag is already True while the rate is loaded.
                f_Charger_Info_Machine_Compatible_Cadence()

            Else
                lbl_Titre_Bas.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1417", "Aucune machine trouvée")
            End If
        Else
            'on desactive les panels 
            f_Active_Panel_Reglage_Cadence(False)
        End If

        _blnFormulaireCharger = True

    End Sub

    Private Sub f_Raz_Affichage_Info_Machine()
        lbl_Titre_Bas.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1404", "Aucune machine sélectionnée")

        f_Raz_Affichage_Info_Machine_Reglage()
        f_Raz_Affichage_Info_Machine_Cadence()
    End Sub

    Private Sub f_Raz_Affichage_Info_Machine_Reglage()
        txt_Reglage_defaut.BoxText = String.Empty
        txt_Reglage_Impose.BoxText = String.Empty

        chk_Reglage_Impose.Checked = False
        rdo_Reglage_Imposer.Checked = False
        rdo_Reglage_1_Tech.Checked = False
        rdo_Reglage_2_Tech.Checked = False
    End Sub

    Private Sub f_Raz_Affichage_Info_Machine_Cadence()
        txt_Cadence_Defaut.BoxText = String.Empty
        txt_Cadence_Impose.BoxText = String.Empty

        chk_Cadence_Impose.Checked = False
        rdo_Cadence_Impose.Checked = False
        rdo_Cadence_Plage.Checked = False
        rdo_Cadence_Plage_1_Tech.Checked = False
        rdo_Cadence_Plage_2_Tech.Checked = False
    End Sub

    Private Sub f_Active_Panel_Reglage_Cadence(ByVal p_Actif As Boolean)
        pnl_Reglages.Visible = p_Actif
        pnl_Cadences.Visible = p_Actif

        btn_Copier_Vers.Visible = p_Actif

    End Sub

    Private Sub f_Charger_Info_Machine_Compatible_Reglage()
        ' blnActif is never changed, so the imposed option depends only on the modification right.
        Dim blnActif As Boolean = True
        Dim intNbElementTechnique As Integer = 0

        _blnFormulaireCharger = False

        If _oclaRessource Is Nothing Then
            intNbElementTechnique = 0
        Else
            ' The count of active technical elements gates the technician options. The
            ' one-technician option needs at least 1 and the two-technician option needs at least
            ' 2; for example, a count of 1 enables only the first.
            intNbElementTechnique = _oclaRessource.Elements_Techniques_Actifs.Count
        End If

        If _oclaActiviteRessource IsNot Nothing AndAlso _oclaActiviteRessource.EstCharger Then
            'ON GERE LA SAISIE DU REGLAGE

            Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE

                Case 0 'Réglage par defaut 
                    chk_Reglage_Impose.Checked = False
                    txt_Reglage_Impose.Valeur = Nothing

                    'on desactive tout 
                    rdo_Reglage_Imposer.Enabled = False
                    rdo_Reglage_1_Tech.Enabled = False
                    rdo_Reglage_2_Tech.Enabled = False
                    btn_Saisie_Reglage_1_tech.Enabled = False
                    btn_Saisie_Reglage_2_Tech.Enabled = False

                    txt_Reglage_Impose.Enabled = False

                Case 1 'Réglage Imposer 
                    chk_Reglage_Impose.Checked = True
                    rdo_Reglage_Imposer.Checked = True
                    txt_Reglage_Impose.Valeur = _oclaActiviteRessource.Enregistrement.DUREE_REGLAGE

                    rdo_Reglage_Imposer.Enabled = blnActif And _blnDroitModification
                    rdo_Reglage_1_Tech.Enabled = True And intNbElementTechnique >= 1 And _blnDroitModification
                    rdo_Reglage_2_Tech.Enabled = True And intNbElementTechnique >= 2 And _blnDroitModification

                    btn_Saisie_Reglage_1_tech.Enabled = False
                    btn_Saisie_Reglage_2_Tech.Enabled = False
                    rdo_Reglage_1_Tech.Checked = False
                    rdo_Reglage_2_Tech.Checked = False

                    'seul le reglage imposer peux etre saisi a la main
                    txt_Reglage_Impose.Enabled = True And _blnDroitModification

                Case 2 'Réglage 1 Tech 
                    chk_Reglage_Impose.Checked = True

                    rdo_Reglage_1_Tech.Checked = True
                    txt_Reglage_Impose.Valeur = Nothing

                    rdo_Reglage_Imposer.Enabled = blnActif And _blnDroitModification
                    rdo_Reglage_1_Tech.Enabled = True And intNbElementTechnique >= 1 And _blnDroitModification
                    rdo_Reglage_2_Tech.Enabled = True And intNbElementTechnique >= 2 And _blnDroitModification

                    btn_Saisie_Reglage_1_tech.Enabled = True
                    btn_Saisie_Reglage_2_Tech.Enabled = False
                    'saisie du reglage impossible, il est contenu dans la fiche technique
                    txt_Reglage_Impose.Enabled = False

                Case 3 'Réglage 2 Tech 
                    chk_Reglage_Impose.Checked = True

                    rdo_Reglage_Imposer.Checked = False
                    rdo_Reglage_1_Tech.Checked = False
                    rdo_Reglage_2_Tech.Checked = True

                    txt_Reglage_Impose.Valeur = Nothing

                    rdo_Reglage_Imposer.Enabled = blnActif And _blnDroitModification
                    rdo_Reglage_1_Tech.Enabled = True And intNbElementTechnique >= 1 And _blnDroitModification
                    rdo_Reglage_2_Tech.Enabled = True And intNbElementTechnique >= 2 And _blnDroitModification

                    btn_Saisie_Reglage_1_tech.Enabled = False
                    btn_Saisie_Reglage_2_Tech.Enabled = True
                    'saisie du reglage impossible, il est contenu dans la fiche technique
                    txt_Reglage_Impose.Enabled = False

            End Select

            'on charge le réglage par defaut 
            txt_Reglage_defaut.Valeur = _oclaRessource.Enregistrement.DUREE_REGLAGE

        End If

        _blnFormulaireCharger = True
    End Sub

#End Region

End Class
