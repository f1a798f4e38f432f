Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer
Imports CalreVo.Kernel
Imports NETRONIC.XGantt

Partial Public Class frmGantt
    Inherits DirectPlanning.WinLayer.frmMDIRoot

    'Pour gérer l'état du diagramme de Gantt, on utilise une instance de la classe claGanttFormStatus
    'cette classe va permettre lors du changement d'onglet, de connaître l'état du Gantt pour l'onglet

    'Permettra de remplacer la variable utilisée par frmMDIRoot pour limiter la ré-entrance dans certaines routines

#Region "Actions Gestion Tache : Calendriers, Duplication, mode plifié, etc..."

#Region "Duplication / Report de tâches"
    Public Sub Action_Nodes_DupliquerReporter_Taches(ByVal p_TypeReport As eTypeReport, ByVal p_oValeurReport As Object, ByVal p_dupliquer As Boolean)
        Dim blnRetour As Boolean
        Dim blnTacheChargee As Boolean
        Dim i As Integer
        Dim iNbNodes As Integer
        Dim hashRefDuplication As SortedList(Of Integer, Integer)

        Dim drTacheNew As dsTache1.TACHERow
        Dim daoTacheNew As claAppGestionTache
        Dim oModifTache As claModifTache

        Dim Element_Historique As claAppHistorique

        'En cas de report suivant des intervalles définis sur l'échelle (de façon relative aux dates existante)
        Dim Modele_Lien_Source As dsLien0.LIENRow
        Dim Modele_Lien_Dest As dsLien0.LIENRow
        Dim Element_Lien_Historique As claAppHistorique
        Dim newLinkVC As VcLink

        Dim dtReportMin As DateTime
        Dim dtReportMax As DateTime

        'Pour la gestion des dates, si on utilise une valeur de type date, on stocke la date min.
        Dim dtMinAtteignable As Date

        daoTacheNew = New claAppGestionTache(_oBag, _oPlanning)

        drTacheNew = Nothing

        blnRetour = False
        i = 0

        dtReportMin = System.DateTime.MinValue
        dtReportMax = DateTime.MaxValue

        ' The value must be a Date for ReportEnDateHeure and an Integer for every other type.
        ' Anything else returns before the application is frozen.
        If p_oValeurReport Is Nothing Then
            Exit Sub
        Else
            If p_TypeReport = eTypeReport.ReportEnDateHeure Then
                If p_oValeurReport.GetType IsNot GetType(Date) Then
                    Exit Sub
                End If
            Else
                If p_oValeurReport.GetType IsNot GetType(Integer) Then
                    Exit Sub
                End If
            End If
        End If

        If _blnFormulaire_Geler = False Then
            _frmMain.Formulaire_Geler_Application(True)

            'Action : DUPLICATION REPORT
            _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2212", "Duplication / Report")

            'Pour effectuer la duplication, il faut stocker le node le plus en avant
            'pour ensuite utiliser la différence de durée par rapport à cette tache 
            'qui sert de référence de base
            _oBag.Progression.Start()
            ' Records that this call did the freezing, so only this call unfreezes and stops the
            ' progress bar at the end.
            blnRetour = True
        End If

        'Variables pour gestion du REPORT
        'Si on reporte par date et heure, il faut calculer le delta
        If p_TypeReport = eTypeReport.ReportEnDateHeure Then
            ' A date target becomes a relative shift: the type is rewritten to ReportEnDate and
            ' the value below to an Integer, so Reporter only ever receives an hour count here.
            ' When nothing is marked, the value stays a Date, but then the loop never calls
            ' Reporter.
            p_TypeReport = eTypeReport.ReportEnDate
            dtMinAtteignable = DateTime.MaxValue
            'On parcourt les tâches sélectionnées et on cherche la date de début la plus petite
            'c'est celle-ci qui sert de comparaison pour connaître l'interval entre chaque tâche
            For Each oNode In _NodeColMarked
                ' The earliest start over all marked tasks is the reference, so the tasks keep
                ' their relative spacing after the shift.
                If dtMinAtteignable > oNode.DataField(2S) Then
                    dtMinAtteignable = oNode.DataField(2S)
                End If
            Next
            If _NodeColMarked.FirstNode IsNot Nothing Then
                ' DateDiff with DateInterval.Hour counts hour boundaries crossed, and one hour is
                ' added. For example, an earliest start at 08:00 and a target of 14:30 give 6 + 1
                ' = 7 hours, and every marked task is shifted by that same amount.
                p_oValeurReport = CInt(DateDiff(DateInterval.Hour, dtMinAtteignable, p_oValeurReport, , )) + 1
            End If
        End If
        'Mise à jour de la barre de progression et status suivant que l'on duplique ou non
        iNbNodes = _NodeColMarked.Count
        'Création d'une collection de duplication
        'Cette collection facilite la création des liens
        hashRefDuplication = New SortedList(Of Integer, Integer)(iNbNodes + 1)

        Cursor = Cursors.WaitCursor

        'DUPLICATION : On effectue la duplication de la tâche
        For Each oNode In _NodeColMarked

            Element_Historique = New claAppHistorique()

            'Mise à jour barre progression
            _oBag.Progression.ModifierProgression1(CInt((i / iNbNodes) * 80), _oBag.Local.GetText(My.Resources.ID_RES, "_#2749", "Traitement des tâches en cours…"))

            'Duplication de la tâche à partir de celle présente dans le node et récupération de l'identifiant 
            If p_dupliquer Then
                blnTacheChargee = daoTacheNew.Dupliquer(oNode.DataField(0S))
            Else
                blnTacheChargee = daoTacheNew.Charger(oNode.DataField(0S))
            End If

            'Si on récupère une tâche on continue le calcul de duplication / report
            If blnTacheChargee Then

                If p_dupliquer Then
                    'Passage nouvel élement
                    Element_Historique.Initialiser(eTypeActionModification.CreationElement, eTypeElementModification.Tache, daoTacheNew.Enregistrement)
                Else
                    'Passage nouvel élement
                    Element_Historique.Initialiser(eTypeActionModification.ModificationElement, eTypeElementModification.Tache, daoTacheNew.Enregistrement)
                End If

                _oPlanning.Historique.Ajouter_Element(Element_Historique)

                'REPORT 
                'Report en nombre d'intervalles
                daoTacheNew.Reporter(p_TypeReport, p_oValeurReport)

                'Création ModifTache pour maj du planning
                oModifTache = New claModifTache(daoTacheNew.Identifiant)
                'Si on a dupliquer, on modifie tout
                If p_dupliquer Then
                    oModifTache.Action = eTypeActionModification.CreationElement
                    oModifTache.ModifierTout()
                    'Sinon si on reporte, on est obligé de modif l'alerte
                Else
                    ' A shift changes dates only, but the alert has to be recomputed from the new
                    ' dates.
                    oModifTache.ModifDates = True
                    oModifTache.ModifAlerte = True
                End If

                _oPlanning.ColModifTache.Add(oModifTache)

                'On valide, si problème on annule tout
                If Not daoTacheNew.Valider() Then
                    ' A failed validation stops the loop. Tasks saved in earlier iterations stay
                    ' saved and are still linked, rescheduled and reselected below. The history
                    ' entry and ModifTache for the failing task were already queued above.
                    Exit For
                End If
                'Enregistrement
                daoTacheNew.Enregistrer()


                'Récupération premier élément pour utilisation pour la mise à jour
                If drTacheNew Is Nothing Then
                    ' The first task saved is the starting point handed to the scheduling
                    ' automaton.
                    drTacheNew = daoTacheNew.Enregistrement
                End If

                'Stockage dans SortedList de la tâche clonnée 
                'identifiée par l'id de la tâche dupliquée
                hashRefDuplication.Add(oNode.DataField(0S), daoTacheNew.Identifiant)

                'On stocke la date maxi, utilisée de référence pour actualiser le planning
                dtReportMin = CalreVo.Kernel.DateTimeTools.GetMaxDate(daoTacheNew.Date_Fin_Tache, dtReportMin)
                dtReportMax = CalreVo.Kernel.DateTimeTools.GetMinDate(daoTacheNew.Date_Debut_Transition, dtReportMax)
            End If

            'On décharge
            daoTacheNew.Decharger()

            i = i + 1

        Next

        'DUPLICATION : LES LIENS
        'Si on duplique on fait les liens sinon pas besoin
        If p_dupliquer Then
            'Si on a tout dupliqué, il faut créer les liens
            i = 0

            ' Only links whose two ends are both marked are rebuilt between the copies. Links to
            ' tasks outside the selection are not copied.
            For Each oNodeVC As VcNode In _NodeColMarked
                'Mise à jour barre progression
                _oBag.Progression.ModifierProgression1(CInt(80 + ((i / iNbNodes) * 10)), _oBag.Local.GetText(My.Resources.ID_RES, "_#2213", "Traitement des liens en cours…"))
                'Si contient des liens source (Link entrant)
                If oNodeVC.IncomingLinks.Count > 0 Then
                    ' Each internal link is met twice, once as incoming on its successor and once
                    ' as outgoing on its predecessor. The Find on the copy pair prevents a second
                    ' row from being added.
                    For Each newLinkVC In oNodeVC.IncomingLinks
                        'Si le prédécesseur de la tâche est dans la liste de la nouvelle tâche
                        If hashRefDuplication.ContainsKey(newLinkVC.PredecessorNode.DataField(0)) Then
                            'On récupère le lien modèle pour la failitation du traitement
                            Modele_Lien_Source = _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(hashRefDuplication(newLinkVC.PredecessorNode.DataField(0)), hashRefDuplication(oNodeVC.DataField(0)), eTypeLien.Aucun)

                            Modele_Lien_Dest = _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(newLinkVC.PredecessorNode.DataField(0), oNodeVC.DataField(0), eTypeLien.Aucun)
                            'Si on ne trouve pas, il est nécessaire en effet d'ajouter le lien 
                            If Modele_Lien_Source Is Nothing Then
                                Modele_Lien_Source = _oPlanning.dsLien.LIEN.InitNewRow(hashRefDuplication(newLinkVC.PredecessorNode.DataField(0)), hashRefDuplication(oNodeVC.DataField(0)), eTypeLien.Aucun)
                                If Modele_Lien_Dest IsNot Nothing Then
                                    ' The new link takes its duration from the original link
                                    ' between the two source tasks, when that link exists with
                                    ' type Aucun.
                                    Modele_Lien_Source.DUREE_LIEN = Modele_Lien_Dest.DUREE_LIEN
                                End If
                                'Création ou Duplication
                                Element_Lien_Historique = New claAppHistorique()
                                'Passage nouvel élement
                                Element_Lien_Historique.Initialiser(eTypeActionModification.CreationElement, eTypeElementModification.Lien, Modele_Lien_Source)

                                _oPlanning.dsLien.LIEN.AddLIENRow(Modele_Lien_Source)
                                _oPlanning.Historique.Ajouter_Element(Element_Lien_Historique)
                            End If
                            'Propagation des contraintes
                            _oPlanning.IndusTache_PropagerContraintes(newLinkVC.PredecessorNode.DataField(0))
                        End If
                    Next
                End If
                'Si contient des liens successeur (Link sortant)
                If oNodeVC.OutgoingLinks.Count > 0 Then
                    For Each newLinkVC In oNodeVC.OutgoingLinks
                        'Si le successeur de la tâche est dans la liste de la nouvelle tâche
                        If hashRefDuplication.ContainsKey(newLinkVC.SuccessorNode.DataField(0)) Then
                            'On récupère le lien modèle pour la failitation du traitement
                            Modele_Lien_Source = _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(hashRefDuplication(oNodeVC.DataField(0)), hashRefDuplication(newLinkVC.SuccessorNode.DataField(0)), eTypeLien.Aucun)
                            Modele_Lien_Dest = _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(oNodeVC.DataField(0), newLinkVC.SuccessorNode.DataField(0), eTypeLien.Aucun)
                            'Si on ne trouve pas, il est nécessaire en effet d'ajouter le lien 
                            If Modele_Lien_Source Is Nothing Then

                                Modele_Lien_Source = _oPlanning.dsLien.LIEN.InitNewRow(hashRefDuplication(oNodeVC.DataField(0)), hashRefDuplication(newLinkVC.SuccessorNode.DataField(0)), eTypeLien.Aucun)
                                If Modele_Lien_Dest IsNot Nothing Then
                                    Modele_Lien_Source.DUREE_LIEN = Modele_Lien_Dest.DUREE_LIEN
                                End If
                                'Création ou Duplication
                                Element_Lien_Historique = New claAppHistorique()
                                'Passage nouvel élement
                                Element_Lien_Historique.Initialiser(eTypeActionModification.CreationElement, eTypeElementModification.Lien, Modele_Lien_Source)

                                _oPlanning.dsLien.LIEN.AddLIENRow(Modele_Lien_Source)
                                _oPlanning.Historique.Ajouter_Element(Element_Lien_Historique)
                            End If
                            'Propagation des contraintes
                            _oPlanning.IndusTache_PropagerContraintes(newLinkVC.SuccessorNode.DataField(0))
                        End If
                    Next
                End If

                i = i + 1
            Next
        End If 'fin du if duplication

        _oBag.Progression.ModifierProgression1(90, _oBag.Local.GetText(My.Resources.ID_RES, "_#2157", "Lissage du planning."))
        'AFFICHAGE DU PLANNING (une fois à la fin)

        'Mise à jour du planning pour qu'il affiche les nouvelles tâches

        Try
            'PLANNING : Mise à jour du planning à partir de la première tâche en date
            If p_dupliquer Then
                _oPlanning.IndusTache_AutomatePlanification(drTacheNew)
            ElseIf drTacheNew IsNot Nothing Then
                _oPlanning.IndusTache_AutomatePlanification(drTacheNew, drTacheNew.COD_RESSOURCE)
            End If

        Catch ExAuto As claException
            MessageBox.Show(ExAuto.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            _frmMain.Configuration_Menu_Planification()
        End Try
        Cursor = Cursors.Default

        ' The display is widened only when the shifted tasks fall outside the current scale. With
        ' a time filter, the horizon bound of the active display is used instead.
        If dtReportMax < _obj_Gantt.TimeScaleStart Then
            If _oFormStatus.AffichageActif.Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_AVANT Then
                Xgantt_Changer_Dates_Planning(_oFormStatus.AffichageActif.DateDebutHorizon.ToShortDateString(), _obj_Gantt.TimeScaleEnd)
            Else
                ' Without a time filter, the scale is widened six months beyond the shifted date,
                ' so a date of 15 March moves the start to 15 September of the previous year.
                Xgantt_Changer_Dates_Planning(dtReportMax.AddMonths(-6), _obj_Gantt.TimeScaleEnd)
            End If

        End If
        If dtReportMin > _obj_Gantt.TimeScaleEnd Then
            If _oFormStatus.AffichageActif.Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_APRES Then
                Xgantt_Changer_Dates_Planning(_obj_Gantt.TimeScaleStart, _oFormStatus.AffichageActif.DateFinHorizon.ToShortDateString())
            Else
                ' Likewise a task ending 15 March extends the scale end to 15 September.
                Xgantt_Changer_Dates_Planning(_obj_Gantt.TimeScaleStart, dtReportMin.AddMonths(6))
            End If

        End If
        'Mise à jour des taches modifiées
        _oBag.Progression.ModifierProgression1(95, _oBag.Local.GetText(My.Resources.ID_RES, "_#2130", "Actualisation du planning."))

        _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
        _frmMain.Planning_rendreInvalideOrdonnancement()

        'Itérer dans la col obligatoire, sinon exception
        'System.Exception: Collection was modified; enumeration operation may not execute.
        'Les nodes sont sélectionne avant dans le code quand on duplique on ne les ajouter 
        'lors de la mise à jour du planning
        Action_SelectionnerTout(False)

        'ICI Permet de mettre en sélection les tâches dupliquées/reportées
        For Each nIdTache As Integer In hashRefDuplication.Values
            Dim oNodeMarque As VcNode = _obj_Gantt.GetNodeByID(nIdTache)
            'Modif : 2883
            If Node_Valide(oNodeMarque) Then
                oNodeMarque.Marked = True
            End If
        Next

        Repositionne_Affichage()
        f_Selection_Premiere_Tache_Node(True)
        Xgantt_Nouvelle_Selection_Nodes()

        If blnRetour Then
            _frmMain.Formulaire_Geler_Application(False)
            _oBag.Progression.Stop()
        End If

        'MAJ des menus après duplication ou report
        _frmMain.Configuration_Menu_Rapide()
        _frmMain.Configuration_Menu_Fichier()
        'Fin procedure : Action_DupliquerReporter_NODEMarque
    End Sub

#End Region

#End Region

    Public Sub Repositionne_Affichage()
        Dim nodeTop As VcNode = Nothing
        Dim dtDate As Date
        Dim iPosTache As Integer
        iPosTache = f_Donne_Position_Affichage(dtDate, nodeTop)
        f_Positionne_Affichage(iPosTache, dtDate, nodeTop)

    End Sub

#Region "Affichage : Sélection/Action/Clipboard"

#Region "Action : Selection Tout/Rien"
    Public Sub Action_SelectionnerTout(ByVal p_Selectionner As Boolean)
        Dim oNodeCol As VcNodeCollection = _obj_Gantt.NodeCollection
        If p_Selectionner Then
            ' SelectNodes sets which nodes the collection enumerates. Selecting covers only nodes
            ' inside the active filter, while unselecting covers every visible node.
            oNodeCol.SelectNodes(VcSelectionType.vcAllInFilter)
        Else
            oNodeCol.SelectNodes(VcSelectionType.vcAllVisible)
        End If

        Dim oNode As VcNode
        For Each oNode In oNodeCol
            oNode.Marked = p_Selectionner
        Next

        Xgantt_Nouvelle_Selection_Nodes()

    End Sub

#End Region

    Sub Action_SelectionnerListe()

        Dim oNode As VcNode
        If Not IsNothing(_frmMain.Evidence.Liste_Courante) Then
            ' Every visible node is re-marked, so nodes absent from the current list are unmarked.
            ' If the list is Nothing, the selection is left untouched.
            _obj_Gantt.NodeCollection.SelectNodes(VcSelectionType.vcAllVisible)
            For Each oNode In _obj_Gantt.NodeCollection
                If _frmMain.Evidence.Liste_Courante.ToList().Exists(Function(p) p.IDTACHE = oNode.ID) Then
                    oNode.Marked = True
                Else
                    oNode.Marked = False
                End If
            Next
            Xgantt_Nouvelle_Selection_Nodes()
        End If
    End Sub

    Sub Action_EtendreSelection()

        Dim oNode As VcNode
        If Not IsNothing(_frmMain.Evidence.Liste_Etendue) Then
            ' Same rule as Action_SelectionnerListe, using the extended list.
            _obj_Gantt.NodeCollection.SelectNodes(VcSelectionType.vcAllVisible)
            For Each oNode In _obj_Gantt.NodeCollection
                If _frmMain.Evidence.Liste_Etendue.ToList().Exists(Function(p) p.IDTACHE = oNode.ID) Then
                    oNode.Marked = True
                Else
                    oNode.Marked = False
                End If
            Next
            Xgantt_Nouvelle_Selection_Nodes()
        End If

    End Sub


#Region "Action : Sélectionner Node"
    Public Sub Action_SelectionnerNoeud(ByVal p_IdNoeud As Integer, ByVal p_Centrer As Boolean)
        'VARIABLES : Selection de node
        Dim oNodeSel As VcNode = Nothing

        'Gel : Récupération status afin de restaurer en sortie (valeur de travail: blnGelStatus)
        Dim blnGelStuff As Boolean = False

        'Gel : Vérifier si l'application est gelée
        If Not _blnFormulaire_Geler Then
            'Gel : Geler l'application
            Formulaire_Geler_Application(True)
            blnGelStuff = True
        End If

        'ACTION : Recherche de la tache sélectionnée
        Dim oNodeCol As VcNodeCollection = _obj_Gantt.NodeCollection
        ' vcAll lets a node hidden by the filter still be found. Every other node is unmarked, so
        ' an unknown ID leaves nothing marked.
        oNodeCol.SelectNodes(VcSelectionType.vcAll)

        Dim oNode As VcNode
        For Each oNode In oNodeCol
            'Condition de sélection
            If oNode.ID = p_IdNoeud Then
                oNode.Marked = True
                oNodeSel = oNode
            Else
                oNode.Marked = False
            End If
        Next


        'ACTION : Centrage de l'affichage si paramétré ainsi
        If p_Centrer = True And oNodeSel Is Nothing = False Then
            ' The midpoint of DataField(1) and DataField(5) must fall inside the time scale. The
            ' scale is widened on the left or right, never narrowed.
            Dim dtDateCenter As Date

            'Détermination de la date à afficher en premier
            dtDateCenter = Xgantt_Get_DateMilieuTaches(oNodeSel.DataField(1), oNodeSel.DataField(5))

            'Déplacement sur une tache non visible : bouger le Gantt
            'Déplacement avant la borne minimale : réduire le Gantt
            If _obj_Gantt.TimeScaleStart > dtDateCenter Then
                'Réduit l'affichage par la gauche
                Xgantt_Changer_Dates_Planning(dtDateCenter, _obj_Gantt.TimeScaleEnd)
            End If

            'Déplacement après la borne maximale : étendre le Gantt (Set._obj_Gantt.TimeScaleEnd) si nécessaire vu l'introduction précédente
            'on sait : dtDate >= _obj_gantt.TimeScaleStart
            'Donc si on a : dtDate >_obj_gantt.TimeScaleEnd, alors l'affichage est déplacé vers la droite
            If _obj_Gantt.TimeScaleEnd < dtDateCenter Then
                Xgantt_Changer_Dates_Planning(_obj_Gantt.TimeScaleStart, dtDateCenter)
            End If

            'Centrage : Si la tâche est trop loin ou trop proche du bord droit, on positionne la tâche au milieu de l'affichage
            Repositionne_Affichage()
        End If

        'ACTION : Selection du node
        'Information : le déplacement sur la perspective permet de ne pas avoir de PURPLE VIEW
        'je n'ai pas trouvé pourquoi, mais même en forçant le Repaint, il fallait déplacer l'affichage pour
        'ne plus l'avoir. Je ne comprends pas pourquoi.
        Xgantt_Changer_Node_Courant(oNodeSel)
        Xgantt_Nouvelle_Selection_Nodes()
        _frmMain.Configuration_Menu_Parcourir(False)

        'GEL : Permettre la réactivation du Gantt dans tous les cas si bloqué
        If blnGelStuff Then
            ' Unfreezes only if this call did the freezing, so a caller that was already frozen
            ' keeps control.
            Formulaire_Geler_Application(False)
        End If
    End Sub

#End Region

#Region "Action : Selection Liste de Nodes"

    Public Sub Action_Signaler_Modification()

        Dim blnGelStuff As Boolean = False

        If _oPlanning IsNot Nothing Then
            If _Formulaire_Charge Then
                If Not _blnFormulaire_Geler Then
                    'Gel : Geler l'application
                    Formulaire_Geler_Application(True)
                    blnGelStuff = True
                End If
                If (DatasetTools.HasChanges(_oPlanning.dsTache) OrElse DatasetTools.HasChanges(_oPlanning.dsTacheMarqueur)) Then
                    Me.Cursor = Cursors.WaitCursor()
                    ' Changes are accepted only when signalling succeeds. Otherwise they stay
                    ' pending and are sent again on the next call.
                    If _oPlanning.Signaler_Modifications Then
                        _oPlanning.dsTache.AcceptChanges()
                        _oPlanning.dsTacheMarqueur.AcceptChanges()
                    End If
                    Me.Cursor = Cursors.Default()
                End If
                If blnGelStuff Then
                    'Gel : Permettre la réactivation du Gantt dans tous les cas si bloqué
                    Formulaire_Geler_Application(False)
                End If
            End If
        End If

    End Sub

#End Region

#Region "TIMETOWORK : propagation des modifications à partir d'une tâche"
#End Region

#Region "Déplacement de plusieurs nodes marqués sur les autres ressources"
#End Region


    Public Sub Action_CalerAgaucheGamme()

        Dim drTache As dsTache1.TACHERow = Nothing

        Dim oColTaches As New Collection
        Dim oAppTache As claAppTache
        Dim hashGamme As Hashtable

        Dim oModifTache As claModifTache

        oAppTache = New claAppTache(_oBag, _oPlanning)

        If _NodeColMarked Is Nothing Then
            Exit Sub
        End If

        'Global : si pas en mode aide à la planificaiton, ou en mode caler à gauche : sortie de la routine
        'IMPORTANT : il ne faut sur aucun cas que du blindage de code soit nécessaire ici
        'on doit pouvoir appeler cette routine sans risques de mise à jour en base non voulues.
        If Not _oPlanning.SysRegistre.Mode_Aide_Planification OrElse _oPlanning.SysRegistre.Mode_Calage_Gauche Then
            ' Runs only in planning-aid mode and never in left-align mode. Any other mode returns
            ' before a task is touched.
            Exit Sub
        End If

        ' One table shared across all marked tasks collects the tasks of their sequences, so a
        ' sequence reached from several marked tasks is gathered into the same table.
        hashGamme = New Hashtable

        For Each oNode As VcNode In _NodeColMarked

            drTache = _oPlanning.dsTache.TACHE.FindByID_TACHE(oNode.DataField(0))
            _oPlanning.IndusTache_trouverGamme(drTache, hashGamme)

        Next

        For Each drTache In hashGamme.Values
            ' The flag is set only for the duration of the automaton call and is cleared
            ' afterwards, even when the automaton raised a claException.
            drTache.SUP_TACHE_A_CALER = True
            'Maj Times
            oModifTache = New claModifTache(drTache.ID_TACHE)
            oModifTache.ModifDates = True
            _oPlanning.ColModifTache.Add(oModifTache)
            oColTaches.Add(drTache)

        Next

        'Positionnement dans la gamme
        If oColTaches.Count > 0 Then
            Try
                _oPlanning.IndusTache_AutomatePlanificationCollection(oColTaches)

            Catch ExAuto As claException
                MessageBox.Show(ExAuto.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                _frmMain.Configuration_Menu_Planification()
            End Try

            _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

            _frmMain.Planning_rendreInvalideOrdonnancement()

            For Each drTache In oColTaches
                drTache.SUP_TACHE_A_CALER = False
            Next

        End If

    End Sub

#End Region

#Region "Vérifications Gestion des Nodes Marqués"
    Public Function Selection_Contient_Noeud_Verrou() As Boolean
        If Not IsNothing(_NodeColMarked) Then
            If Not (_NodeColMarked.Count = 0) Then
                For Each oNode As VcNode In _NodeColMarked
                    'Verrou tâche
                    If CBool((oNode.DataField(25).ToString.Trim.Length > 0) AndAlso CBool(oNode.DataField(25))) Then
                        Return True
                    End If
                Next
            Else
                ' With an empty selection, the current task decides. A Nothing collection returns
                ' False.
                If Not IsNothing(_TacheCurr) Then
                    If _TacheCurr.FLAG_TACHE_VERROUILLEE Then
                        Return True
                    End If
                End If
            End If
        End If

        Return False

    End Function

#End Region
End Class
