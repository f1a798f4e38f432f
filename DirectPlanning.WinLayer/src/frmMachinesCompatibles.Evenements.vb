Imports System.ComponentModel

Imports DirectPlanning.AppLayer

Imports CalreVo.Kernel

Partial Public Class frmMachinesCompatibles
    Inherits System.Windows.Forms.Form

#Region "Copie les informations de machine vers les autres machines étant compatibles avec l'opération"
    Private Sub btn_Copier_Vers_Click(sender As Object, e As EventArgs) Handles btn_Copier_Vers.Click
        'Copie les données du pane détail vers les machines choisie par l'utilisateur.


        'Determine si il y a plus d'une machine compatible.
        'Il faut au moins 2 machines compatibles pour que cela est un intêret de proposer cette fonctionnalité.
        Dim blnMachineAutreDisponible As Boolean
        Dim dlg As New frmPopUpRessource(_oBag, _oPlanning)

        Dim trvNodeFamille As TreeNode
        Dim trvNodeRessource As TreeNode

        blnMachineAutreDisponible = False

        'Collecte les informations de la ressourcesource
        Dim trvNodeSource As TreeNode = trv_Machines_Compatibles.SelectedNode

        'cherche si il existe une autre ressource de type dsRessource0.RESSOURCERow pour afficher le bouton
        If trvNodeSource.Tag.GetType Is GetType(dsRessource0.RESSOURCERow) Then
            'Le noeud sélectionné dans la vue est type de donnés dsRessource0.RESSOURCERow
            For Each trvNodeFamille In trv_Machines_Compatibles.Nodes
                For Each trvNodeRessource In trvNodeFamille.Nodes
                    ' This is a reference comparison over families and their machines. One machine
                    ' other than the source, in any family, is enough to offer the copy.
                    If trvNodeRessource IsNot trvNodeSource Then
                        blnMachineAutreDisponible = True
                    End If
                Next
            Next
            'Determine s'il existe d'autres ressources pour afficher le bouton
            If blnMachineAutreDisponible Then
                'Il existe au moin une autre ressource pour effecter la copie.

                'Il exite une autre ressource afin de copier les informations.
                Dim ressourceOrigine As dsRessource0.RESSOURCERow = CType(trvNodeSource.Tag, dsRessource0.RESSOURCERow)

                'Configure le pop up de copie
                dlg.Gestion_Reglages_Cadence = True
                dlg.Activite_Ressource = _oclaActivite
                dlg.ressourceOrigine = ressourceOrigine
                dlg.Formulaire_Configurer()
                dlg.Affiche_Panel_Filtres = True

                'Initialise le titre du formulaire
                dlg.Titre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1420", "Copie des informations de %1 vers les machines sélectionnées", ressourceOrigine.LIB_RESSOURCE)

                ' Exceptions raised while the copy dialog is open are reported in a message box
                ' instead of leaving the click handler. A DialogResult of OK triggers no further
                ' work in this method.
                Try
                    'Dans le cas de confirmation de la demande de copie
                    If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        'Termine le traitement de copie
                    End If

                Catch ex As Exception
                    MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1421", "Une erreur est survenue lors du traitement, aucune modification n'a été effectuée :%/%/%1", ex.Message), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Else
                'Il n'existe pas d'autre ressource

                'Informe l'utilisateur de l'absence de solution.
                MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1422", "Copie des informations impossible : il n'existe aucune autre machine compatible avec cette opération."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
            'Sinon il n'est pas possible d'utiliser cette fonction puisque le noeud n'est pas une ressource.
        End If
        dlg.Dispose()

    End Sub
#End Region

#Region "Voir commentaire pour qui est de l'origine"
    Private Sub btn_Nouvelle_Famille_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'L'origine de cette méthode vient de :
        '   ts_btn_Nouvelle_Famille_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        f_Action_Nouvelle_Famille()
    End Sub

    Private Sub btn_Modif_Famille_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'L'origine de cette méthode vient de :
        '   ts_btn_Modifier_famille_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        f_Action_Modification_Famille()
    End Sub

    Private Sub btn_Supp_Famille_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'L'origine de cette méthode vient de :
        '   ts_btn_Supprimer_Famille_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        f_Action_Suppression_Famille()
    End Sub

    Private Sub btn_Supprime_Machine_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'L'origine de cette méthode vient de :
        '   ts_btn_supprimer_Machine_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        f_Action_Supprime_Machine_Compatible(trv_Machines_Compatibles.SelectedNode)
    End Sub

    Private Sub btn_Ajoute_Machine_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'L'origine de cette méthode vient de :
        '   ts_btn_Ajouter_Machine_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        f_Action_Ajoute_Machine_Compatible(trv_Machine_Disponibles.SelectedNode, trv_Machines_Compatibles.SelectedNode)
    End Sub
#End Region

#Region "Paramétres de temps de reglages"
    Private Sub chk_Reglage_Impose_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Reglage_Impose.CheckedChanged
        f_Active_Option_Reglage(chk_Reglage_Impose.Checked)
    End Sub
    Private Sub chk_Cadence_Impose_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Cadence_Impose.CheckedChanged
        f_Active_Option_Cadence(chk_Cadence_Impose.Checked)
    End Sub

    ''' <summary>
    ''' Setup time mode codes: 1 is imposed, 2 is computed from one element, 3 is computed from two
    ''' elements. The If Checked test matters because CheckedChanged fires both on the button losing
    ''' the check and on the one gaining it. Only the newly checked button acts.
    ''' </summary>
    Private Sub rdo_Reglage_Imposer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Reglage_Imposer.CheckedChanged
        If rdo_Reglage_Imposer.Checked Then
            If Not f_Action_Option_Reglage_Change(1) Then
                ' The change was refused, so the button matching the stored
                ' TYPE_IMPOSITION_DUREE_REGLAGE is checked again. Checking it fires that button's
                ' own handler, which calls f_Action_Option_Reglage_Change again with the stored
                ' code. For a stored 0 no button matches, so the refused choice stays checked.
                Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE
                    Case 0
                    Case 1
                        rdo_Reglage_Imposer.Checked = True
                    Case 2
                        rdo_Reglage_1_Tech.Checked = True
                    Case 3
                        rdo_Reglage_2_Tech.Checked = True
                End Select
            End If
        End If
    End Sub

    Private Sub rdo_Reglage_1_Tech_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Reglage_1_Tech.CheckedChanged
        If rdo_Reglage_1_Tech.Checked Then
            If Not f_Action_Option_Reglage_Change(2) Then
                Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE
                    Case 0
                    Case 1
                        rdo_Reglage_Imposer.Checked = True
                    Case 2
                        rdo_Reglage_1_Tech.Checked = True
                    Case 3
                        rdo_Reglage_2_Tech.Checked = True
                End Select
            End If
        End If
    End Sub

    Private Sub rdo_Reglage_2_Tech_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Reglage_2_Tech.CheckedChanged
        If rdo_Reglage_2_Tech.Checked Then
            If Not f_Action_Option_Reglage_Change(3) Then
                Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE
                    Case 0
                    Case 1
                        rdo_Reglage_Imposer.Checked = True
                    Case 2
                        rdo_Reglage_1_Tech.Checked = True
                    Case 3
                        rdo_Reglage_2_Tech.Checked = True
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rate mode codes: 1 is imposed, 2 is a range, 3 is a range with one element, 4 is a range
    ''' with two elements. This is the same revert pattern as the setup time buttons, driven by
    ''' TYPE_IMPOSITION_CADENCE.
    ''' </summary>
    Private Sub rdo_Cadence_Impose_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Cadence_Impose.CheckedChanged
        If rdo_Cadence_Impose.Checked Then
            If Not f_Action_Option_Cadence_Change(1) Then
                ' Restores the button of the stored rate mode. Restoring it re-enters that
                ' button's handler. A stored 0 leaves the refused choice checked.
                Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE
                    Case 0
                    Case 1
                        rdo_Cadence_Impose.Checked = True
                    Case 2
                        rdo_Cadence_Plage.Checked = True
                    Case 3
                        rdo_Cadence_Plage_1_Tech.Checked = True
                    Case 4
                        rdo_Cadence_Plage_2_Tech.Checked = True
                End Select
            End If
        End If
    End Sub

    Private Sub rdo_Cadence_Plage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Cadence_Plage.CheckedChanged
        If rdo_Cadence_Plage.Checked Then
            If Not f_Action_Option_Cadence_Change(2) Then
                Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE
                    Case 0
                    Case 1
                        rdo_Cadence_Impose.Checked = True
                    Case 2
                        rdo_Cadence_Plage.Checked = True
                    Case 3
                        rdo_Cadence_Plage_1_Tech.Checked = True
                    Case 4
                        rdo_Cadence_Plage_2_Tech.Checked = True
                End Select
            End If
        End If
    End Sub

    Private Sub rdo_Cadence_Plage_1_Tech_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Cadence_Plage_1_Tech.CheckedChanged
        If rdo_Cadence_Plage_1_Tech.Checked Then
            If Not f_Action_Option_Cadence_Change(3) Then
                Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE
                    Case 0
                    Case 1
                        rdo_Cadence_Impose.Checked = True
                    Case 2
                        rdo_Cadence_Plage.Checked = True
                    Case 3
                        rdo_Cadence_Plage_1_Tech.Checked = True
                    Case 4
                        rdo_Cadence_Plage_2_Tech.Checked = True
                End Select
            End If
        End If
    End Sub

    Private Sub rdo_Cadence_Plage_2_Tech_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Cadence_Plage_2_Tech.CheckedChanged
        If rdo_Cadence_Plage_2_Tech.Checked Then
            If Not f_Action_Option_Cadence_Change(4) Then
                Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE
                    Case 0
                    Case 1
                        rdo_Cadence_Impose.Checked = True
                    Case 2
                        rdo_Cadence_Plage.Checked = True
                    Case 3
                        rdo_Cadence_Plage_1_Tech.Checked = True
                    Case 4
                        rdo_Cadence_Plage_2_Tech.Checked = True
                End Select
            End If
        End If
    End Sub
#End Region

#Region "Enregistrement des informations"
#Region "Gestion des cadences"
    Private Sub txt_Cadence_Impose_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Cadence_Impose.Validated
        'Sauvegarde la cadence imposée
        Dim dureeCadenceImpose As Integer

        ' Empty text is stored as 0. Validating already refuses empty or non-numeric text. So a 0
        ' normally reaches this point only when the user answered No and kept a zero rate. It
        ' stays marked in salmon.
        If txt_Cadence_Impose.Text.Trim.Length > 0 Then
            dureeCadenceImpose = txt_Cadence_Impose.Valeur
        Else
            dureeCadenceImpose = 0
        End If
        If dureeCadenceImpose = 0 Then
            txt_Cadence_Impose.BoxBackColor = Drawing.Color.Salmon
        Else
            txt_Cadence_Impose.BoxBackColor = Drawing.Color.White
        End If

        ' Setting these two controls can fire chk_Cadence_Impose_CheckedChanged and
        ' rdo_Cadence_Impose_CheckedChanged. Those handlers run before CADENCE is written below,
        ' so they still see the previous rate in the record.
        chk_Cadence_Impose.Checked = True
        rdo_Cadence_Impose.Checked = True

        txt_Cadence_Impose.Valeur = dureeCadenceImpose
        _oclaActiviteRessource.Enregistrement.CADENCE = dureeCadenceImpose
    End Sub

#End Region

#Region "Gestion des réglages"
    Private Sub txt_Reglage_Impose_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Reglage_Impose.Validated
        'Sauvegarde la durée du temps de reglage imposé
        Dim dureeReglageImposer As Integer  'Temps de reglage métier

        dureeReglageImposer = txt_Reglage_Impose.Valeur
        ' Typing an imposed setup time switches the mode to imposed. This can fire the option
        ' handlers before DUREE_REGLAGE is written. Unlike the rate box, there is no empty-text
        ' check here.
        chk_Reglage_Impose.Checked = True
        rdo_Reglage_Imposer.Checked = True
        txt_Reglage_Impose.Valeur = dureeReglageImposer
        _oclaActiviteRessource.Enregistrement.DUREE_REGLAGE = dureeReglageImposer
    End Sub

    Private Sub txt_Reglage_defaut_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Reglage_defaut.Validated
        'Sauvegarde dans le groupe de ressoruce
        If _oclaRessource.EstCharger Then
            _oclaRessource.Enregistrement.DUREE_REGLAGE = txt_Reglage_defaut.Valeur
        End If
    End Sub

    ''' <summary>
    ''' Nothing is saved unless the resource record is loaded. Empty text is stored as 0. Other text
    ''' is converted implicitly to the column type.
    ''' </summary>
    Private Sub txt_Cadence_Defaut_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cadence_Defaut.Validated
        If _oclaRessource.EstCharger Then
            If txt_Cadence_Defaut.Text.Trim.Length = 0 Then
                _oclaRessource.Enregistrement.CADENCE_MOYENNE = 0
            Else
                _oclaRessource.Enregistrement.CADENCE_MOYENNE = txt_Cadence_Defaut.Text
            End If
        End If
    End Sub
#End Region
#End Region

#Region "Enregistrement des calculs de temps de reglages"
    Private Sub btn_Saisie_Reglage_1_tech_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Saisie_Reglage_1_tech.Click
        Call f_Action_Formulaire_Reglage_1_Element()
    End Sub

    Private Sub btn_Saisie_Reglage_2_Tech_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Saisie_Reglage_2_Tech.Click
        Call f_Action_Formulaire_Reglage_2_Elements()
    End Sub

    Private Sub btn_Cadence_Plage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cadence_Plage.Click
        Call f_Action_Formulaire_Cadence_Plage()
    End Sub

    Private Sub btn_Cadence_Plage_1_Tech_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cadence_Plage_1_Tech.Click
        Call f_Action_Formulaire_Cadence_1_Element()
    End Sub

    Private Sub btn_Cadence_Plage_2_Tech_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cadence_Plage_2_Tech.Click
        Call f_Action_Formulaire_Cadence_2_Elements()
    End Sub
#End Region

#Region "Boutons standard"
    ''' <summary>
    ''' The form closes only after validation passes and the save runs. On failure it stays open
    ''' with the entries kept.
    ''' </summary>
    Private Sub btn_terminer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_terminer.Click
        'Vérifie que les informations saisies sont correct.

        If Formulaire_Valider() Then
            'Enregistre les informations de Matériels
            Formulaire_Enregistrer()
            'Ferme la fenetre
            Me.Close()
        End If
    End Sub
#End Region

#Region "Actions sur les objets de l'arbre des ressources"
    Private Sub trv_Machines_Compatibles_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles trv_Machines_Compatibles.DoubleClick
        Dim NodeNiveau As TreeNode
        ' Implicit conversion: if the event args are not MouseEventArgs, this throws
        ' InvalidCastException.
        Dim theMouseEvent As MouseEventArgs = e

        'Récupére le noeud sous le curseur de la souris
        NodeNiveau = trv_Machines_Compatibles.HitTest(theMouseEvent.X, theMouseEvent.Y).Node

        'Aucun noeud sous le curseur
        If NodeNiveau Is Nothing Then Exit Sub

        'Etend la vue du noeud double cliquer
        NodeNiveau.Expand()

        'selectionne le noeud
        trv_Machines_Compatibles.SelectedNode = NodeNiveau

        ' A double click on a family edits it only outside Consultation mode. A double click on a
        ' machine opens its detail in every mode.
        If NodeNiveau.Tag.GetType Is GetType(dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow) Then
            'Double clique sur une famille 
            If _oPlanning.ModeSaisie <> eModeSaisie.Consultation Then
                'Modifie la famille
                Call f_Action_Modification_Famille()
            End If
        Else
            'Double clique sur une ressource 
            'Affiche la fiche détail de type l'onglet "Réglages / Cadence" de la fenetre détail.
            Call f_Action_Formulaire_Detail_Ressource()
        End If

    End Sub

    Private Sub ts_btn_Supprimer_Machine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_btn_Supprimer_Machine.Click
        'Dissocie la ressource de la liste
        Dim nodeCompatible As TreeNode

        nodeCompatible = trv_Machines_Compatibles.SelectedNode

        If nodeCompatible IsNot Nothing Then
            Call f_Action_Supprime_Machine_Compatible(nodeCompatible)
        End If

    End Sub

    Private Sub ts_btn_Ajouter_Machine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_btn_Ajouter_Machine.Click
        'Associe la ressource de la liste
        Dim nodeCompatible As TreeNode 'Recupere le noeud selectionne
        Dim nodeDisponible As TreeNode 'Recupere le noeud selectionne

        nodeCompatible = trv_Machines_Compatibles.SelectedNode
        nodeDisponible = trv_Machine_Disponibles.SelectedNode

        If nodeCompatible Is Nothing Then Exit Sub
        If nodeDisponible Is Nothing Then Exit Sub

        ' When a machine is selected in the compatible tree, its parent family becomes the target.
        ' Machines are always added to a family.
        If nodeCompatible.Tag.GetType Is GetType(dsRessource0.RESSOURCERow) Then
            nodeCompatible = nodeCompatible.Parent
        End If

        If nodeDisponible IsNot Nothing Then
            'Associe la ressource
            Call f_Action_Ajoute_Machine_Compatible(nodeDisponible, nodeCompatible)
        End If
    End Sub

    Private Sub ts_btn_Modifier_Famille_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_btn_Modifier_Famille.Click
        'Modifie la liste de compétence
        Call f_Action_Modification_Famille()
    End Sub

    Private Sub ts_btn_Supprimer_Famille_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_btn_Supprimer_Famille.Click
        'Supprime la liste de compétence
        Call f_Action_Suppression_Famille()
    End Sub

    Private Sub ts_btn_Nouvelle_Famille_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_btn_Nouvelle_Famille.Click
        'Ajoute une nouvelle liste de compétence
        Call f_Action_Nouvelle_Famille()
    End Sub

    Private Sub ts_btn_Modifier_Machine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_btn_Modifier_Machine.Click
        'Affiche la fiche détail de la ressource
        If trv_Machines_Compatibles.SelectedNode.Tag.GetType IsNot GetType(dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow) Then
            'Affiche la fiche détail de type l'onglet "Réglages / Cadence" de la fenetre détail.
            Call f_Action_Formulaire_Detail_Ressource()
        End If
    End Sub
#End Region

#Region "Navigation dans la liste des ressources"
#Region "Liste des Ressources Disponibles"
    Private Sub Actualise_Barre_Bouton_Disponible(ByVal p_Node As TreeNode)
        'Contrôle les unités
        Dim pblnRes As Boolean = True

        'Controle l'element courant
        If p_Node Is Nothing OrElse p_Node.Tag.GetType Is GetType(dsRessource0.GROUPE_RESSOURCERow) Then
            'Empeche l'association des groupes de ressource et not defini
            ts_btn_Ajouter_Machine.Enabled = False
        Else
            ts_btn_Ajouter_Machine.Enabled = pblnRes And _blnDroitModification
        End If


    End Sub

    Private Sub trv_Machine_Disponibles_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles trv_Machine_Disponibles.AfterSelect
        Call Actualise_Barre_Bouton_Disponible(e.Node)
    End Sub

    ''' <summary>
    ''' _DragObjectName is set before DoDragDrop because DoDragDrop blocks until the drop finishes.
    ''' The DragDrop handlers run during that call and read the name to find the source tree. Group
    ''' nodes never start a drag, so they can never be dropped.
    ''' </summary>
    Private Sub trv_Machine_Disponibles_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trv_Machine_Disponibles.ItemDrag
        If MouseButtons = Windows.Forms.MouseButtons.Left Then
            Dim node As TreeNode = _
                CType(e.Item, TreeNode)

            Dim strName As String

            strName = node.Name
            If CType(e.Item, TreeNode).Tag.GetType IsNot GetType(dsRessource0.GROUPE_RESSOURCERow) Then
                _DragObjectName = trv_Machine_Disponibles.Name
                DoDragDrop(e.Item, DragDropEffects.Move)
            End If
        End If
    End Sub
#End Region

#Region "Liste des Ressources Compatibles"
    Private Sub Actualise_Barre_Bouton_Compatible(ByVal p_Node As TreeNode)
        'Utilisation des TAG ( Donnée ligné ) contenu dans le TreeView pour idéntifier le
        'type d'élement.
        '   Liste de compétence -> dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow
        '   Ressource           -> dsRessource0.RESSOURCERow
        'Force l'utilisation du treeview trv_Machines_Compatibles

        Dim pblnRes As Boolean = True

        ' A null selection is handled as a family selection: machine buttons are disabled and
        ' family deletion is refused.
        If p_Node Is Nothing OrElse p_Node.Tag.GetType Is GetType(dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow) Then
            'contient une liste de compétence
            'Controle (1.3)La sélection de modification du Famille de ressource, Modifier la liste , Supprimer une liste
            ts_btn_Modifier_Famille.Enabled = pblnRes And _blnDroitModification
            ts_btn_Supprimer_Machine.Enabled = False
            ts_btn_Modifier_Machine.Enabled = False

            'ressource inconnue
            f_Charger_Info_Machine_Compatible(String.Empty)

            'Controle si des ressource sont associer au Famille de ressource elle dans le cas échéant
            'la suppression de la liste de compétence n'est pas possible
            'Autorise la suppression de famille si elle ne possede pas de ressource ET <> 1
            If p_Node IsNot Nothing AndAlso CType(p_Node.Tag, dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow).NUM_FAMILLE_RESSOURCE <> 1 AndAlso p_Node.Nodes.Count = 0 Then
                ts_btn_Supprimer_Famille.Enabled = pblnRes And _blnDroitModification
            Else
                ts_btn_Supprimer_Famille.Enabled = False
            End If
        Else
            'Contient une ressource
            ts_btn_Supprimer_Famille.Enabled = False
            ts_btn_Modifier_Famille.Enabled = False
            ts_btn_Supprimer_Machine.Enabled = pblnRes And _blnDroitModification
            ' Read-only users still get an enabled machine button. Its caption becomes "Consulter
            ' machine" so they can open the detail in consultation. The caption is not switched
            ' back here.
            If Not _blnDroitModification Then
                'Controle la modification de la ressource
                '(1.4)Selection de la ressource Compétence modifier ou consulter
                'Active le bouton à la sélection de la ressource, le formulaire est appeler à '0520
                ts_btn_Modifier_Machine.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1423", "Consulter machine")
            End If
            ts_btn_Modifier_Machine.Enabled = True

            'Charge les informations de la ressource
            f_Charger_Info_Machine_Compatible(CType(p_Node.Tag, dsRessource0.RESSOURCERow).COD_RESSOURCE)
        End If
    End Sub

    Private Sub trv_Machines_Compatibles_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles trv_Machines_Compatibles.AfterSelect
        Call Actualise_Barre_Bouton_Compatible(e.Node)

    End Sub

    Private Sub trv_Machines_Compatibles_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trv_Machines_Compatibles.ItemDrag

        If MouseButtons = Windows.Forms.MouseButtons.Left Then
            Dim node As TreeNode = _
                CType(e.Item, TreeNode)
            Dim strName As String

            strName = node.Name
            If CType(e.Item, TreeNode).Tag.GetType IsNot GetType(dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow) Then
                ' Loads the dragged machine's details before the drag starts, so the pane shows
                ' the dragged machine and not the previous selection. Every node that is not a
                ' family is cast to RESSOURCERow.
                f_Charger_Info_Machine_Compatible(CType(CType(e.Item, TreeNode).Tag, dsRessource0.RESSOURCERow).COD_RESSOURCE)
                _DragObjectName = trv_Machines_Compatibles.Name
                DoDragDrop(e.Item, DragDropEffects.Move)
            End If

        End If
    End Sub
#End Region
#End Region

#Region "Gestion des drag and drop des treevi"
    Private Sub tvw_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_Machines_Compatibles.DragEnter, trv_Machine_Disponibles.DragEnter
        ' Accepts only data offered as a TreeNode. Any other drag shows no drop effect on entry.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Always reports Move, even for data that DragEnter refused. Because of this, both DragDrop
    ''' handlers must check GetDataPresent again and must not rely on the effect alone.
    ''' </summary>
    Private Sub trv_Machines_Compatibles_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_Machines_Compatibles.DragOver, trv_Machine_Disponibles.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Drops on the available tree act only when the drag started in the compatible tree. A drop on
    ''' a group or on a machine node dissociates the dragged machine. A drop on empty space is
    ''' ignored.
    ''' </summary>
    Private Sub trv_Machine_Disponibles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_Machine_Disponibles.DragDrop
        'Drop dans la liste des ressource potentillement associables
        'C'est a dire dissocie la ressource de la liste

        Dim ressource As TreeNode
        Dim p As Point
        Dim nodeDraged As TreeNode
        Dim arr As New ArrayList

        nodeDraged = Nothing

        If e.Data.GetDataPresent(GetType(TreeNode)) Then
            If e.Effect = DragDropEffects.Move Then
                If _DragObjectName = trv_Machines_Compatibles.Name Then

                    p.X = e.X
                    p.Y = e.Y

                    ' DragEventArgs gives screen coordinates, so they are converted to client
                    ' coordinates before HitTest. A drop on empty space gives no node and does
                    ' nothing.
                    ressource = trv_Machine_Disponibles.HitTest(trv_Machine_Disponibles.PointToClient(p)).Node

                    If ressource IsNot Nothing Then
                        If (ressource.Tag.GetType Is GetType(dsRessource0.GROUPE_RESSOURCERow)) Then
                            '1. Recupere la ressource début
                            nodeDraged = e.Data.GetData("System.Windows.Forms.TreeNode")

                            'Dissocie la ressource de la liste
                            Call f_Action_Supprime_Machine_Compatible(nodeDraged)

                        ElseIf ressource.Tag.GetType Is GetType(dsRessource0.RESSOURCERow) Then
                            'Récupere le noeud parent
                            '1. Recupere la ressource début
                            nodeDraged = e.Data.GetData("System.Windows.Forms.TreeNode")
                            ressource = ressource.Parent
                            'Dissocie la ressource de la liste
                            Call f_Action_Supprime_Machine_Compatible(nodeDraged)
                        End If

                        If nodeDraged IsNot Nothing Then
                            trv_Machine_Disponibles.SelectedNode = nodeDraged
                        End If

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles drops on the compatible tree. A drag that started in the available tree adds the
    ''' machine to the family under the cursor. A drag that started in the compatible tree moves the
    ''' machine to that family. _DragObjectName is the only thing that tells the two cases apart.
    ''' </summary>
    Private Sub trv_Machines_Compatibles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_Machines_Compatibles.DragDrop
        Dim ressource As TreeNode
        Dim p As Point
        Dim ressourceDraged As TreeNode
        Dim arr As New ArrayList
        If e.Data.GetDataPresent(GetType(TreeNode)) Then
            If e.Effect = DragDropEffects.Move Then
                If _DragObjectName = trv_Machine_Disponibles.Name Then
                    'Associe
                    'Autorise le drop seulement dans le cadre d'une liste
                    'pour une famille meme niveau
                    p.X = e.X
                    p.Y = e.Y
                    ressource = trv_Machines_Compatibles.HitTest(trv_Machines_Compatibles.PointToClient(p)).Node

                    If ressource IsNot Nothing Then

                        If (ressource.Tag.GetType Is GetType(dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow)) Then
                            '1. Recupere la ressource début
                            ressourceDraged = e.Data.GetData("System.Windows.Forms.TreeNode")

                        ElseIf ressource.Tag.GetType Is GetType(dsRessource0.RESSOURCERow) Then
                            'Récupere le noeud parent
                            '1. Recupere la ressource début
                            ressource = ressource.Parent
                            ressourceDraged = e.Data.GetData("System.Windows.Forms.TreeNode")
                        Else
                            Exit Sub
                        End If
                        'Associe la ressource
                        Call f_Action_Ajoute_Machine_Compatible(ressourceDraged, ressource)
                    End If
                    ' Cleared after the drop so that a later drop cannot match a leftover source
                    ' name. The Exit Sub branches above return before this line and leave the name
                    ' set.
                    _DragObjectName = ""
                ElseIf _DragObjectName = trv_Machines_Compatibles.Name Then
                    p.X = e.X
                    p.Y = e.Y
                    ressource = trv_Machines_Compatibles.HitTest(trv_Machines_Compatibles.PointToClient(p)).Node

                    If ressource IsNot Nothing Then

                        If (ressource.Tag.GetType Is GetType(dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow)) Then
                            '1. Recupere la ressource début
                            ressourceDraged = e.Data.GetData("System.Windows.Forms.TreeNode")

                        ElseIf ressource.Tag.GetType Is GetType(dsRessource0.RESSOURCERow) Then
                            'Récupere le noeud parent
                            '1. Recupere la ressource début
                            ressource = ressource.Parent
                            ressourceDraged = e.Data.GetData("System.Windows.Forms.TreeNode")
                        Else
                            Exit Sub
                        End If

                        'Supprime et Associe la ressource
                        Call f_Action_Deplace_Machine_Compatible(ressourceDraged, ressource)
                        trv_Machines_Compatibles.SelectedNode = ressourceDraged

                    End If
                    _DragObjectName = ""
                End If

            End If
        End If
    End Sub
#End Region


#Region "Gestion des composants class"
    ''' <summary>
    ''' The form shows the message on behalf of the business class and writes the user's choice into
    ''' p_Args.Retour, so the raiser can read the answer. MessageBox.Show takes the icon before the
    ''' default button and the options last, which is not the order of the event parameters.
    ''' </summary>
    Private Sub _oclaActivite_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaActivite.Message
        'Affiche la boite de messages
        '   1.Message à affciher définit par p_strMessage et compléter par l'argument p_strArguments
        '   2.Titre de la fenetre d'informations affichée
        '   3.Définition des boutons à utiliser
        '   4.Définition des option d'affichage
        '   5.Définition du bouton par défaut
        '   6.Définition de l'icone associé
        '   7.Retour de la réponse 

        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)

    End Sub

    Private Sub _oclaActivite_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaActivite.Message_Court
        'Affiche la boite de messages
        '   1.Message à affciher définit par p_strMessage
        '   2.Titre de la fenetre d'informations affichée
        '   3.Définition des boutons à utiliser
        '   4.Définition de l'icone associé
        '   5.Retour de la réponse 

        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)
    End Sub


#End Region

#Region "Déroulement du formulaire"
    ''' <summary>
    ''' Changing the operation first validates and saves the current operation. Then the form is
    ''' configured for the new one.
    ''' </summary>
    Private Sub lst_Operation_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lst_Operation.SelectedIndexChanged
        'Si le formulaire est chargé, déroule les opérations de sauvegarde et rechargement.
        Dim codeRessourceActuel As String
        If _blnFormulaireCharger Then
            'formulaire à 2 valeur de clé
            If Formulaire_Valider() Then
                Me.Formulaire_Enregistrer()
            Else
                'Ferme la fenetre 
                MessageBox.Show(Me, "Internal error : Unable to save the modifications")
                Me.Close()
                Exit Sub
            End If
            'Initilaisation de la ressource selectioné
            codeRessourceActuel = String.Empty
            If _oclaRessource IsNot Nothing Then
                If _oclaRessource.EstCharger Then
                    codeRessourceActuel = _oclaRessource.Enregistrement.COD_RESSOURCE
                End If
            End If

            Call Formulaire_Configurer(GetCodeOperationSelection(), _blnDroitModification, "")

            'réaffichage de la donnée précédente
            If codeRessourceActuel.Trim.Length > 0 Then
                ' Nodes.Find matches on node Name and searches all levels. Reselection therefore
                ' works only if machine nodes are named by COD_RESSOURCE. If a machine appears in
                ' several families, the first match is used.
                Dim nodeCompatible() As TreeNode = trv_Machines_Compatibles.Nodes.Find(codeRessourceActuel, True)
                If nodeCompatible.Length > 0 Then
                    trv_Machines_Compatibles.SelectedNode = nodeCompatible(0)
                    Call f_Charger_Info_Machine_Compatible(codeRessourceActuel)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Gestion des Uniteoeuvre et de l'opération"
    Private Sub txt_Operation_LeftButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Operation.LeftButtonClick
        'Affichage de la fiche détail d'une opération
        Dim theFenetreDetail As New frmDetailOperation(_oBag, _oPlanning, Nothing, New claPaletteDP)

        ' The detail opens in Consultation mode and only when an operation code is present.
        If txt_Operation.GetCode.Trim.Length > 0 Then
            theFenetreDetail.Formulaire_Configurer(eModeSaisie.Consultation, txt_Operation.GetCode)
            theFenetreDetail.ShowDialog(Me)
        End If
        theFenetreDetail.Dispose()

    End Sub

    Private Sub txt_Unite_Oeuvre_LeftButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Unite_Oeuvre.LeftButtonClick
        'Affichage de la fiche détail d'une unite d'oeuvre
        Dim theFenetreDetail As New frmDetailUnite_Oeuvre(_oBag, _oPlanning, Nothing, New claPaletteDP)

        If txt_Unite_Oeuvre.GetCode.Trim.Length > 0 Then
            theFenetreDetail.Formulaire_Configurer(eModeSaisie.Consultation, txt_Unite_Oeuvre.GetCode)
            theFenetreDetail.ShowDialog(Me)
        End If
        theFenetreDetail.Dispose()

    End Sub
#End Region

#Region "Contrôle de la cadence imposée"
    Private Sub txt_Cadence_Impose_Validating(sender As Object, e As CancelEventArgs) Handles txt_Cadence_Impose.Validating
        Dim strTitre As String = Me.Text
        Dim strMessage As String

        strMessage = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1424", "Vous devez saisir une valeur pour la cadence imposée.")
        If txt_Cadence_Impose.Text.Trim.Length = 0 OrElse Not IsNumeric(txt_Cadence_Impose.Text) Then
            MessageBox.Show(strMessage, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
            txt_Cadence_Impose.BoxBackColor = Drawing.Color.Salmon
        ElseIf CDbl(txt_Cadence_Impose.Text) = 0 Then
            txt_Cadence_Impose.BoxBackColor = Drawing.Color.Salmon
            strMessage = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1425", "Une cadence à zéro n'est pas une valeur correcte, elle ne sera pas prise en compte.%/Désirez-vous modifier cette donnée ?")
            If MessageBox.Show(strMessage, strTitre, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

#Region "Gestion des composants claclass"

    ''' <summary>
    ''' Relays messages from the activity-resource class the same way as _oclaActivite_Message,
    ''' returning the answer through p_Args.Retour.
    ''' </summary>
    Private Sub _oclaActiviteRessource_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaActiviteRessource.Message
        'Affiche la boite de messages
        '   1.Message à affciher définit par p_strMessage et compléter par l'argument p_strArguments
        '   2.Titre de la fenetre d'informations affichée
        '   3.Définition des boutons à utiliser
        '   4.Définition des option d'affichage
        '   5.Définition du bouton par défaut
        '   6.Définition de l'icone associé
        '   7.Retour de la réponse 

        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)

    End Sub

    Private Sub _oclaActiviteRessource_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaActiviteRessource.Message_Court
        'Affiche la boite de messages
        '   1.Message à affciher définit par p_strMessage
        '   2.Titre de la fenetre d'informations affichée
        '   3.Définition des boutons à utiliser
        '   4.Définition de l'icone associé
        '   5.Retour de la réponse 

        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)

    End Sub


#End Region

End Class
