' Pastes copied tasks into the Gantt planning at a clicked date and, optionally, a clicked
' resource group, and moves the marked nodes to another resource. Both actions follow the same
' frame: freeze the form unless it is already frozen, open a history group, change each task
' through a claAppGestionTache that is loaded, changed, validated, saved and unloaded, and collect
' the saved rows. They then run the scheduling automation on the collected rows, refresh the MDI,
' and close the history group. The form is unfrozen only if the same call froze it.
Imports NETRONIC.XGantt
Imports DirectPlanning.Common
Imports DirectPlanning.Data
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel

Partial Public Class frmGantt
    Inherits frmMDIRoot

    '----------------------------------------------------
    ' Membres de données privés
    '----------------------------------------------------

    '----------------------------------------------------
    ' Actions traitant les Nodes
    '----------------------------------------------------
    Public Sub Action_Nodes_Coller(ByVal p_SuperGroupName As String, ByVal p_GroupName As String, ByVal p_DateClic As Date)
        ' Used twice: first sorted by start date ascending to find the reference task for the date
        ' offset, then re-sorted descending to drive the paste loop.
        Dim _dataview As New DataView
        Dim _strTacheGroup As String = ""
        Dim _strColonneGroup As String = ""
        Dim _strValeurGroup As String = ""
        Dim _strValeurSuperGroup As String = ""

        ' Group value of the task being checked, compared with the reference value held in
        ' _strTacheGroup.
        Dim _strTempTacheGroup As String

        Dim _oColGantt As New Collection
        Dim _oAppTache As New AppLayer.claAppTache(_oBag, _oPlanning)
        Dim _oAppHisto As claAppHistorique = Nothing
        ' IDs of the pasted tasks, used at the end to mark their Gantt nodes so the new tasks come
        ' out selected.
        Dim _oColIdTache As New List(Of Integer)

        Dim _oElementTechniqueRow As dsTache1.TACHE_ELEMENT_TECHNIQUERow
        Dim _oElementTechniqueRowSource As dsTache1.TACHE_ELEMENT_TECHNIQUERow

        Dim _oTacheNewRow As dsTache1.TACHERow

        Dim _oTacheCopie As dsTacheMarqueur0
        Dim _oLienCopie As dsLien0

        Dim _oLienRowCopie As dsLien0.LIENRow

        Dim _oTacheActuelle As dsTache1.TACHERow
        Dim _oLienRow As dsLien0.LIENRow
        Dim _oTacheRow As dsTache1.TACHERow

        Dim _oAppGestionTache As claAppGestionTache

        Dim _TacheMarqueurRow() As dsTacheMarqueur0.TACHE_MARQUEURRow
        Dim _intLigne As Integer

        Dim _oTacheMarqueurVueCopie As dsTacheMarqueur0.TACHE_MARQUEURRow
        Dim _oTacheMarqueurCopie As dsTacheMarqueur0.TACHE_MARQUEURRow

        Dim _blnChangeRessourceOk As Boolean

        ' True only when this call froze the form, so the unfreeze at the end leaves a freeze
        ' owned by a caller in place.
        Dim _blnFormulaireLocalGeler As Boolean = False

        ' Si la copie est impossible, on ne change rien 
        If _oPlanning.dsCopieTache.TACHE.Rows.Count = 0 Then Return

        ' The freeze happens after the empty-clipboard check, so an early return never leaves the
        ' form frozen.
        If _blnFormulaire_Geler = False Then
            Me.Formulaire_Geler_Application(True)
            _blnFormulaireLocalGeler = True
        End If

        ' Création des contextes pour le copie
        _oTacheCopie = CType(_oPlanning.dsCopieTacheMarqueur.Copy, dsTacheMarqueur0)
        ' Pasting works on copies of the clipboard marker and link datasets, because the link rows
        ' are rewritten to the new task IDs below and the clipboard must stay reusable.
        ' AcceptChanges marks the copied rows as unchanged.
        _oLienCopie = CType(_oPlanning.dsCopieLien.Copy, dsLien0)
        _oTacheCopie.AcceptChanges()
        _oLienCopie.AcceptChanges()

        ' determine si on affecte a une ressource ou non 
        ' le residus du copier sert aussi a definir si on a le droit au changement de ressource du node. 
        ' si plusieurs tache ne sont pas de la meme ressource on ne doit pas permettre le couper 
        ' la taille doit etre un et seulement un 
        ' si il a plus de 2 tache on empeche le changement de ressource . 
        If p_GroupName.Length > 0 Then
            ' par defaut ca passe 
            _blnChangeRessourceOk = True
            Dim _rowsTache As DataRow()
            ' CurrentRows leaves out deleted rows. The first non-empty group value becomes the
            ' reference, and any later task with a different value disables the resource change.
            ' Example: values A, A, B stop the loop on the third task with _blnChangeRessourceOk =
            ' False.
            _rowsTache = _oPlanning.dsCopieTache.TACHE.Select("", "", DataViewRowState.CurrentRows)
            For intLn As Integer = 0 To _rowsTache.Length - 1
                _oTacheActuelle = CType(_rowsTache(intLn), dsTache1.TACHERow)
                _strTempTacheGroup = _oAppDonnee.GetDonnee_ByCleDonnee(_oTacheActuelle, _oFormStatus.AffichageActif.ZoneProjection.Key)
                If (_strTacheGroup Is Nothing OrElse _strTacheGroup.Length = 0) Then
                    _strTacheGroup = _strTempTacheGroup
                ElseIf _strTempTacheGroup <> _strTacheGroup Then
                    _blnChangeRessourceOk = False
                    Exit For
                End If
            Next
        Else
            ' ici l'utilisateur est en group sans tache on ne doit pas permettre de coller 
            _blnChangeRessourceOk = False
        End If

        If _blnChangeRessourceOk Then
            ' Group names shown in the Gantt are converted into codes of the projection zone, and
            ' super-group names into codes of the grouping zone. The projection code is the
            ' resource code passed later to ChangeCodeRessource.
            _strValeurGroup = _oAppDonnee.GetCode_ByZone(_oFormStatus.AffichageActif.ZoneProjection, p_GroupName)
            If p_SuperGroupName.Length > 0 Then
                _strValeurSuperGroup = _oAppDonnee.GetCode_ByZone(_oFormStatus.AffichageActif.ZoneGroupement, p_SuperGroupName)
            End If
        End If

        ' Opens the history group that collects every creation below. It is closed by
        ' Valider_Groupe near the end of the method.
        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(My.Resources.ID_RES, "_#2743", "Coller une ou plusieurs tâche(s)"), eTypeGroupeHistorique.Instantane, eTypeActionGroupeHistorique.Aucune, GetDateGauche, GetListeTacheSelectionnee)

        Dim _dtmDateDebut As DateTime

        _dtmDateDebut = p_DateClic
        _dataview.Table = _oPlanning.dsCopieTache.TACHE
        _dataview.Sort = _oPlanning.dsCopieTache.TACHE.DATE_DEBUT_TACHEColumn.ColumnName

        ' Vérifie la validité de la date
        Dim _intDifference As Integer
        ' Date.MinValue means no date was clicked, so tasks keep their start dates.
        If p_DateClic = Date.MinValue Then
            _intDifference = 0
        Else
            ' Date affichée par rapport à la date de transition
            _oTacheActuelle = CType(_dataview.Item(0).Row, dsTache1.TACHERow)
            ' Offset in minutes from the transition start of the earliest-starting copied task to
            ' the clicked date. The same offset is added to every pasted task. Example: transition
            ' 08:00 and click 10:30 give 150, so a task starting at 09:00 is pasted at 11:30 and
            ' the spacing between tasks is kept.
            _intDifference = CInt(DateDiff(DateInterval.Minute, _oTacheActuelle.DATE_DEBUT_TRANSITION, p_DateClic))


        End If

        ' The paste loop handles the copied tasks from latest start to earliest.
        _dataview.Sort = _oPlanning.dsCopieTache.TACHE.DATE_DEBUT_TACHEColumn.ColumnName & " DESC"


        'Récupère les taches sélectionnées
        For Each _oRowView As DataRowView In _dataview
            _oTacheActuelle = CType(_oRowView.Row, dsTache1.TACHERow)
            ' A new manager is created for each task. Each iteration that reaches the end unloads
            ' it through Decharger.
            _oAppGestionTache = New claAppGestionTache(_oBag, _oPlanning)

            'Duplique la tâche
            If Not _blnCouperEnCours Then

                ' In copy mode Dupliquer creates the new task, and Identifiant returns its ID. A
                ' failure skips only this task.
                If _oAppGestionTache.Dupliquer(_oTacheActuelle.ID_TACHE) = False Then
                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2205", "Impossible de copier la tâche %1 (Code erreur : '%2')", CStr(_oTacheActuelle.ID_TACHE), CStr(1)), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue For
                End If

                _oColIdTache.Add(_oAppGestionTache.Identifiant)

             Else
                ' On copie manuellement les nouvelles tâches
                _oTacheNewRow = _oPlanning.dsTache.TACHE.InitNewRow(0)

                ' Créer une nvlle tâche dans la BDD
                If _oAppGestionTache.Ajouter("") Then
                End If

                ' In cut mode the task is rebuilt by hand. Ajouter is used only to obtain a fresh
                ' ID, then that pending addition is cancelled and unloaded, and the source row's
                ' values are copied under the new ID.
                Dim _intNewId As Integer = _oAppGestionTache.Identifiant
                _oAppGestionTache.Annuler()
                _oAppGestionTache.Decharger()

                _oTacheNewRow.ItemArray = _oTacheActuelle.ItemArray
                _oTacheNewRow.ID_TACHE = _intNewId
                ' A pasted row that would share its ERP code with an existing current task gets
                ' ERP code "0" instead.
                If _oPlanning.dsTache.TACHE.Select("ID_TACHE_ERP = " & SqlTools.PrepareString(_oTacheNewRow.ID_TACHE_ERP), "", DataViewRowState.CurrentRows).Length > 0 Then
                    ' Il y a déjà une tâche avec ce code : investigation
                    _oTacheNewRow.ID_TACHE_ERP = "0"
                End If

                _oColIdTache.Add(_intNewId)

                ' Ajoute la tâche créée au dataset
                _oPlanning.dsTache.TACHE.AddTACHERow(_oTacheNewRow)

                ' Créer les associations
                For Each _oElementTechniqueRowSource In _oTacheActuelle.GetTACHE_ELEMENT_TECHNIQUERows
                    ' Technical-element rows are recreated under the new task ID, and each
                    ' creation is recorded in the history group.
                    _oElementTechniqueRow = _oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE.InitNewRow(_oElementTechniqueRowSource.NUM_ELEMENT_TECHNIQUE, _intNewId)
                    _oElementTechniqueRow.COD_ELEMENT_TECHNIQUE = _oElementTechniqueRowSource.COD_ELEMENT_TECHNIQUE
                    _oElementTechniqueRowSource.ID_TACHE = _intNewId

                    'Ajoute l'élément créé au dataset
                    _oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE.AddTACHE_ELEMENT_TECHNIQUERow(_oElementTechniqueRow)

                    _oAppHisto = New claAppHistorique
                    _oAppHisto.Initialiser(eTypeActionModification.Creation, eTypeElementModification.ElementTechnique, _oElementTechniqueRow)
                    _oPlanning.Historique.Ajouter_Element(_oAppHisto)
                Next

                ' Markers of the source task are read from the clipboard marker dataset, copied
                ' into the planning marker table under the new ID, and recorded in history.
                _TacheMarqueurRow = _oPlanning.dsCopieTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHE(_oTacheActuelle.ID_TACHE)

                For _intLigne = 0 To _TacheMarqueurRow.Length - 1

                    _oTacheMarqueurCopie = CType(_TacheMarqueurRow(_intLigne), dsTacheMarqueur0.TACHE_MARQUEURRow)
                    _oTacheMarqueurVueCopie = CType(_oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.NewRow, dsTacheMarqueur0.TACHE_MARQUEURRow)
                    _oTacheMarqueurVueCopie.ItemArray = _oTacheMarqueurCopie.ItemArray

                    _oTacheMarqueurVueCopie.ID_TACHE = _intNewId

                    _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.AddTACHE_MARQUEURRow(_oTacheMarqueurVueCopie)

                    _oAppHisto = New claAppHistorique
                    _oAppHisto.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Marqueur, _oTacheMarqueurVueCopie)
                    _oPlanning.Historique.Ajouter_Element(_oAppHisto)
                Next

                'Charge la nouvelle tâche
                If _oAppGestionTache.Charger(_intNewId) = False Then
                    ' The new task is loaded only after its row, technical elements and markers
                    ' are in the datasets, so Enregistrement below refers to the rebuilt task.
                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2206", "Impossible de charger la tâche %1 (Code erreur : '%2')", CStr(_oTacheActuelle.ID_TACHE), CStr(1)), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue For
                End If
            End If

            ' In both modes Enregistrement is the newly created task row. The date shift is
            ' applied through Chrono rather than written to the field directly.
            _oTacheRow = _oAppGestionTache.Enregistrement
            _oPlanning.Chrono.Tache_Modifier_DateDebut(_oTacheRow, _oTacheRow.DATE_DEBUT_TACHE.AddMinutes(_intDifference))

            'Si c'est un Changement de resssource
            If _blnChangeRessourceOk Then
                'Change la ressource
                If _oAppGestionTache.ChangeCodeRessource(_strValeurGroup, False, DialogResult.No) = False Then
                    ' Any refusal of the resource change skips validation and saving for this
                    ' task.
                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2744", "Impossible de copier la tâche %1 (Code erreur : '%2 : Changement de ressource non autorisé')", CStr(_oTacheActuelle.ID_TACHE), CStr(2)), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue For
                End If
                'Change le flag À Planifier
                If p_GroupName.EndsWith(" [*]") Then
                    ' A group name ending in " [*]" marks the task as still to be planned; any
                    ' other group clears that flag.
                    _oTacheRow.FLAG_TACHE_A_PLANIFIER = True
                Else
                    _oTacheRow.FLAG_TACHE_A_PLANIFIER = False
                End If
            End If

            'Met à jour les liens
            For Each _oLienRowCopie In _oLienCopie.LIEN.Rows
                ' Links in the working copy are redirected from the source task ID to the new one.
                ' Because of ElseIf, only one end of a link is rewritten per task.
                If _oLienRowCopie.ID_TACHE_SOURCE = _oTacheActuelle.ID_TACHE Then
                    _oLienRowCopie.ID_TACHE_SOURCE = _oTacheRow.ID_TACHE
                ElseIf _oLienRowCopie.ID_TACHE_DESTINATION = _oTacheActuelle.ID_TACHE Then
                    _oLienRowCopie.ID_TACHE_DESTINATION = _oTacheRow.ID_TACHE
                End If
            Next

            ' Validation must succeed before saving. Error codes 3 and 4 in the messages tell a
            ' failed save from a failed validation.
            If _oAppGestionTache.Valider() Then
                If _oAppGestionTache.Enregistrer() = False Then
                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2207", "Impossible d'enregistrer la tâche %1 (Code erreur : '%2 : %3')", CStr(_oTacheActuelle.ID_TACHE), CStr(3), _oAppGestionTache.Dernier_Message), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue For
                End If
            Else
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2208", "Impossible de valider la tâche %1 (Code erreur : '%2 : %3')", CStr(_oTacheActuelle.ID_TACHE), CStr(4), _oAppGestionTache.Dernier_Message), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Continue For
            End If

            ' Only tasks that reached this point are recorded as created, added to the collection
            ' sent to the scheduling automation, and logged in history.
            Dim _oModif As New claModifTache(_oTacheRow.ID_TACHE)
            _oModif.Action = eTypeActionModification.Creation

            _oModif.ModifierTout()
            _oPlanning.ColModifTache.Add(_oModif)
            _oColGantt.Add(_oTacheRow)
            _oAppHisto = New claAppHistorique
            _oAppHisto.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Tache, _oTacheRow)
            _oPlanning.Historique.Ajouter_Element(_oAppHisto)

            _oAppGestionTache.Decharger()

        Next

        'Insére les nouveaux liens
        For Each _oLienRowCopie In _oLienCopie.LIEN.Rows
            ' Links are inserted after the task loop, when both ends can carry the new IDs. Each
            ' link is copied from the working copy and recorded in history.
            _oLienRow = _oPlanning.dsLien.LIEN.NewLIENRow

            DatasetTools.CopyRow(_oLienRowCopie, _oLienRow)
            _oPlanning.dsLien.LIEN.AddLIENRow(_oLienRow)
            _oAppHisto = New claAppHistorique
            _oAppHisto.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Lien, _oLienRow)
            _oPlanning.Historique.Ajouter_Element(_oAppHisto)
        Next


        Try
            ' Runs the scheduling automation on the pasted rows only. On claException it shows the
            ' message, turns off planning help and alignment, and refreshes the planning menu, so
            ' the paste itself is kept.
            _oPlanning.IndusTache_AutomatePlanificationCollection(_oColGantt, ClaAppPlanning.ePlanif_MajAlertes.Aucune, ClaAppPlanning.ePlanif_Historisation.Aucune, ClaAppPlanning.ePlanif_ActivationManuelle.NonPlanifies, ClaAppPlanning.ePlanif_VerifVerrouillees.NonPlanifies)
        Catch ex As claException
            MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            _frmMain.Configuration_Menu_Planification()
        End Try

        _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
        Action_SelectionnerTout(False)
        'réafficher les tâches selectionnées apres le couper'

        For Each _intId As Integer In _oColIdTache
            ' Marks the nodes of the pasted tasks, then announces the new selection to the rest of
            ' the form.
            _obj_Gantt.GetNodeByID(_intId).Marked = True
        Next
        Xgantt_Nouvelle_Selection_Nodes()

        ' Repositionne l'affichage
        Repositionne_Affichage()
        ' Closes the history group opened at the start, with the current left date and selection,
        ' before the form is unfrozen.
        _oPlanning.Historique.Valider_Groupe(GetDateGauche(), GetListeTacheSelectionnee)
        _frmMain.Planning_rendreInvalideOrdonnancement()
        If _blnFormulaireLocalGeler Then Me.Formulaire_Geler_Application(False)
        _frmMain.Configuration_Menu_Rapide()
        _frmMain.Configuration_Menu_Fichier()

        ' Sélectionne la première tâche visible
        f_Selection_Premiere_Tache_Node(True)

        ' Rafraichis l'affichage
        Xgantt_Nouvelle_Selection_Nodes()
    End Sub


    ''' <summary>
    ''' Moves every marked node to the resource with code p_code. Warnings are gathered first, so
    ''' the user is asked only once before any task changes.
    ''' </summary>
    Public Sub Action_Nodes_Deplacer_vers_Machine(ByVal p_code As String)
        Dim _oNode As VcNode
        Dim _oModTache As claModifTache

        Dim _intErr As Integer
        Dim _blnErr As Boolean
        ' Filled by Message_Change_Ressource across all marked tasks and handed to the warning
        ' dialog to configure it.
        Dim _blnChangeAvertissement() As Boolean = {}
        Dim _oGantt As VcNode
        Dim _oColGantt As Collection

        Dim _Reponsse As System.Windows.Forms.DialogResult
        Dim _oFrmAvertissement As frmAvertissementTache
        Dim _oAppgestionTache As claAppGestionTache
        Dim _frmGeler As Boolean = False
        ' Stays -1 unless the user closes the warning dialog with OK. In that case it holds the
        ' first marked node's ID, whose details are opened at the end.
        Dim _iDSelNode As Integer

        Dim _intCount As Integer


        Dim _oHisto As claAppHistorique

        _blnErr = False
        _oColGantt = New Collection
        ' On affiche d'abord le formulaire pour modifier l'avertissement
        _oFrmAvertissement = New frmAvertissementTache(_oBag, _oPlanning)
        _oAppgestionTache = New claAppGestionTache(_oBag, _oPlanning)

        'Avant de commencer, geler le formulaire
        If Not _blnFormulaire_Geler Then
            Formulaire_Geler_Application(True)
            _frmGeler = True
        End If

        _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2209", "Traitement en cours …")
        _oPlanning.Historique.Ajouter_Groupe(_oBag.Local.GetText(My.Resources.ID_RES, "_#2745", "Déplacement d'une ou plusieurs tâches"), eTypeGroupeHistorique.Instantane, eTypeActionGroupeHistorique.Aucune, CObj(GetDateGauche), GetListeTacheSelectionnee)
        ' First pass, read-only: each marked task is loaded only to check whether moving it to
        ' p_code raises a warning. DataField(0) is used as the task ID.
        For Each _oGantt In _NodeColMarked
            If _oAppgestionTache.Charger(_oGantt.DataField(0)) Then
                If _oAppgestionTache.Message_Change_Ressource(p_code, _blnChangeAvertissement) = False Then
                    _blnErr = True
                End If
            End If
            _oAppgestionTache.Decharger()
        Next

        _iDSelNode = -1

        If _blnErr Then
            ' The dialog is told whether several tasks are involved. Yes and OK both continue with
            ' the dialog's result for "Y"; any other answer cancels the history group and
            ' unfreezes the form before leaving.
            _oFrmAvertissement.Formulaire_Configurer(_NodeColMarked.Count > 1, _blnChangeAvertissement)
            _Reponsse = _oFrmAvertissement.ShowDialog(Me)
            If _Reponsse = DialogResult.Yes Then
                _Reponsse = _oFrmAvertissement.Resultats(eChar.Y)
            ElseIf _Reponsse = DialogResult.OK Then
                _iDSelNode = _NodeColMarked.FirstNode.DataField(0)
                _Reponsse = _oFrmAvertissement.Resultats(eChar.Y)
            Else
                If _frmGeler Then Formulaire_Geler_Application(False)
                _oPlanning.Historique.Annuler_Groupe()
                Exit Sub
            End If
        Else
            ' With no warning, No is passed to ChangeCodeRessource so the move goes ahead.
            _Reponsse = DialogResult.No  ' pour historiser
        End If


        ' Démarrage de la barre de progression
        _oBag.Progression.Start()


        'On appelle le bonneFonction de déplacement
        _intCount = 0
        ' Holds the number of marked nodes, used as the denominator of the progress value.
        _intErr = _NodeColMarked.Count
        For Each _oNode In _NodeColMarked
            _oHisto = New claAppHistorique


            _oBag.Progression.ModifierProgression1((_intCount / _intErr) * 100 - 30, "Traitement des tâches")

            ' Each task is recorded in history and flagged as fully modified before its resource
            ' changes, so the history keeps its state before the move.
            If _oAppgestionTache.Charger(_oNode.DataField(0)) Then
                'Historise les tâches modifiées
                _oHisto.Initialiser(eTypeActionModification.Modification, eTypeElementModification.Tache, _oAppgestionTache.Enregistrement)
                _oPlanning.Historique.Ajouter_Element(_oHisto)

                _oModTache = New claModifTache((_oAppgestionTache.Enregistrement.ID_TACHE))
                _oModTache.ModifierTout()
                _oPlanning.ColModifTache.Add(_oModTache)
                ' A refused move stops the whole operation. The open history group is validated
                ' and, when that returns True, undone through Defaire. The method then returns
                ' without scheduling or final validation.
                If _oAppgestionTache.ChangeCodeRessource(p_code, False, _Reponsse) = False Then
                    MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2746", "Erreur lors du déplacement de la tâche %1 vers la ressource %2 :%/%3%/Les modifications sont annulées.", CStr(_oAppgestionTache.Enregistrement.ID_TACHE), p_code, _oAppgestionTache.Dernier_Message), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Anler l'historique en cours
                    If _oPlanning.Historique.Valider_Groupe Then _oPlanning.Historique.Defaire(_oBag)

                    _oAppgestionTache.Decharger()
                    If _frmGeler Then Formulaire_Geler_Application(False)
                    _oBag.Progression.Stop()
                    Return
                End If

                ' Only tasks whose resource change succeeded are sent to the scheduling
                ' automation.
                _oColGantt.Add(_oAppgestionTache.Enregistrement)
            Else
                ' A task that cannot be loaded is skipped: nothing to validate or save.
                Continue For
            End If

            ' A task that fails validation has its pending change cancelled, but the loop goes on
            ' with the next node.
            If _oAppgestionTache.Valider Then
                _oAppgestionTache.Enregistrer()
            Else
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2746", "Erreur lors du déplacement de la tâche %1 vers la ressource %2 :%/%3%/Les modifications sont annulées.", CStr(_oAppgestionTache.Enregistrement.ID_TACHE), p_code, _oAppgestionTache.Dernier_Message), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oAppgestionTache.Annuler()
            End If
            _oAppgestionTache.Decharger()
        Next


        ' Progress values 70 and 90 bracket the scheduling automation and the MDI refresh.
        _oBag.Progression.ModifierProgression1(70, "Lissage des tâches")

        Try

            ' Same scheduling call and claException handling as for pasting, here on the moved
            ' rows.
            _oPlanning.IndusTache_AutomatePlanificationCollection(_oColGantt, ClaAppPlanning.ePlanif_MajAlertes.Aucune, ClaAppPlanning.ePlanif_Historisation.Aucune, ClaAppPlanning.ePlanif_ActivationManuelle.NonPlanifies, ClaAppPlanning.ePlanif_VerifVerrouillees.NonPlanifies)
        Catch ex As claException
            MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            _frmMain.Configuration_Menu_Planification()
        End Try
        _oBag.Progression.ModifierProgression1(90, "Modification des tâches")
        _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

        ' Validated only on the normal path; the early exits above either cancel the group or
        ' validate and undo it themselves.
        _oPlanning.Historique.Valider_Groupe(GetDateGauche(), GetListeTacheSelectionnee)


        If _frmGeler Then Formulaire_Geler_Application(False)
        _oBag.Progression.Stop()
        _frmMain.Configuration_Menu_Rapide()
        _frmMain.Configuration_Menu_Fichier()
        ' Opens the detail view only when the user chose OK in the warning dialog.
        If _iDSelNode <> -1 Then Action_Nodes_Detail(Gantt.GetNodeByID(_iDSelNode))
    End Sub

End Class
