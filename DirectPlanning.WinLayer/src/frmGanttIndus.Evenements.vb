Imports DirectPlanning.AppLayer
Imports NETRONIC.XGantt

Partial Public Class frmGanttIndus
    Inherits frmGantt

#Region "Constructeur"

    ''' <summary>
    ''' Gantt du planning : le diagramme du concepteur devient le diagramme de frmGantt, les menus
    ''' des marqueurs sont rangés dans leur tableau et branchés, puis les menus sont localisés.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)

        InitializeComponent()

        ' Le champ de frmGantt : ici « _obj_Gantt » désigne le champ caché de obj_gantt (WithEvents)
        MyBase._obj_Gantt = obj_gantt

        ' Listes de travail des déplacements et des créations de tâches
        _TabNodeModifier = New List(Of sNodeModifier)
        _tabTacheAjoutee = New List(Of Integer)

        ' Marqueurs 1 à 10 : l'élément i du tableau est le menu Pop_Tache_Marqueur_(i+1)
        _tab_pop_Tache_Marqueur = New ToolStripMenuItem(9) {}
        Formulaire_Grouper_Controles()
        AddHandler _tab_pop_Tache_Marqueur(0).Click, AddressOf Pop_Tache_Marqueur_1_Click
        AddHandler _tab_pop_Tache_Marqueur(1).Click, AddressOf Pop_Tache_Marqueur_2_Click
        AddHandler _tab_pop_Tache_Marqueur(2).Click, AddressOf Pop_Tache_Marqueur_3_Click
        AddHandler _tab_pop_Tache_Marqueur(3).Click, AddressOf Pop_Tache_Marqueur_4_Click
        AddHandler _tab_pop_Tache_Marqueur(4).Click, AddressOf Pop_Tache_Marqueur_5_Click
        AddHandler _tab_pop_Tache_Marqueur(5).Click, AddressOf Pop_Tache_Marqueur_6_Click
        AddHandler _tab_pop_Tache_Marqueur(6).Click, AddressOf Pop_Tache_Marqueur_7_Click
        AddHandler _tab_pop_Tache_Marqueur(7).Click, AddressOf Pop_Tache_Marqueur_8_Click
        AddHandler _tab_pop_Tache_Marqueur(8).Click, AddressOf Pop_Tache_Marqueur_9_Click
        AddHandler _tab_pop_Tache_Marqueur(9).Click, AddressOf Pop_Tache_Marqueur_10_Click

        ' Textes des entrées du diagramme (frmGantt.TextesGantt) ; Dispose le débranche en premier
        AddHandler obj_gantt.VcTextEntrySupplying, AddressOf obj_gantt_VcTextEntrySupplying

        Formulaire_Localiser()
    End Sub

#End Region

#Region "Clics sur les tâches et le diagramme"

    Private Sub obj_gantt_VcNodeLeftClicking(ByVal sender As Object, ByVal e As VcNodeClickingEventArgs) Handles obj_gantt.VcNodeLeftClicking
        ' Le diagramme a déjà marqué la tâche (VcNodesMarked a renouvelé la sélection)
        e.ReturnStatus = VcReturnStatus.vcReturnStatusDefault
        f_Groupe_Courant(e.Node.SuperGroup)
        Xgantt_After_Clic_Tache(e.Node)
    End Sub

    Private Sub obj_Gantt_VcNodeLeftDoubleClicking(ByVal sender As Object, ByVal e As VcNodeClickingEventArgs) Handles obj_gantt.VcNodeLeftDoubleClicking
        ' Double clic : détail de la tâche, comme le bouton Détail du ruban ; la fiche du
        ' diagramme ne s'ouvre pas
        Action_Nodes_Detail(e.Node)
        e.ReturnStatus = VcReturnStatus.vcReturnStatusFailure
    End Sub

    Private Sub obj_Gantt_VcNodeRightClicking(ByVal sender As Object, ByVal e As VcNodeClickingEventArgs) Handles obj_gantt.VcNodeRightClicking
        e.ReturnStatus = VcReturnStatus.vcReturnStatusDefault

        ' La ligne de la tâche sert de destination au Coller du menu
        _DiagramClicPoint = New Point(e.X, e.Y)
        f_Groupe_Courant(e.Node.SuperGroup)

        MenusPopup_Tache_Configurer()
        ' Machines compatibles de la tâche (des tâches marquées), comme au menu du ruban
        MenusRibbonsDeplacerVers_Configurer(popr_Tache, _NodeColMarked IsNot Nothing AndAlso _NodeColMarked.Count > 1, CInt(e.Node.ID))
        popr_Tache.Show(Me, _DiagramClicPoint)
    End Sub

    Private Sub obj_Gantt_VcDiagramRightClicking(ByVal sender As Object, ByVal e As VcDiagramClickingEventArgs) Handles obj_gantt.VcDiagramRightClicking
        e.ReturnStatus = VcReturnStatus.vcReturnStatusDefault

        ' Le point cliqué donne la date (Coller, Créer une tâche, Calendrier) et la ligne
        _DiagramClicPoint = New Point(e.X, e.Y)
        f_Groupe_Courant(f_Groupe_A_Hauteur(e.Y))

        ' Le menu lit dans la collection du diagramme s'il a des tâches : toutes, le temps de le
        ' configurer, puis de nouveau les tâches marquées (_NodeColMarked)
        obj_gantt.NodeCollection.SelectNodes(VcSelectionType.vcAll)
        MenusPopup_Diagramme_Configurer()
        obj_gantt.NodeCollection.SelectNodes(VcSelectionType.vcMarked)
        popr_Diagramme.Show(Me, _DiagramClicPoint)
    End Sub

    ''' <summary>
    ''' Groupe courant (niveau, nom, nom du groupe parent) comme au clic droit sur un groupe ;
    ''' sans groupe, aucun groupe n'est courant.
    ''' </summary>
    Private Sub f_Groupe_Courant(ByVal p_oGroupe As VcGroup)
        If p_oGroupe Is Nothing Then
            _GroupLevelCurr = -1
            _GroupNameCurr = ""
            _SuperGroupNameCurr = ""
            Exit Sub
        End If

        _GroupLevelCurr = CShort(p_oGroupe.GroupingLevel)
        _GroupNameCurr = p_oGroupe.Name
        If _GroupLevelCurr = 1 AndAlso p_oGroupe.SuperGroup IsNot Nothing Then
            _SuperGroupNameCurr = p_oGroupe.SuperGroup.Name
        Else
            _SuperGroupNameCurr = ""
        End If
    End Sub

    ''' <summary>
    ''' Groupe de la ligne du diagramme située à la hauteur p_Y (pixels du diagramme Gantt) : celui
    ''' de la tâche visible dont la barre couvre cette hauteur, sinon de la plus proche.
    ''' </summary>
    Private Function f_Groupe_A_Hauteur(ByVal p_Y As Integer) As VcGroup
        Dim l_intGauche As Integer, l_intHaut As Integer, l_intLargeur As Integer, l_intHauteur As Integer
        Dim l_intX As Integer, l_intYHaut As Integer, l_intYBas As Integer
        Dim l_intEcart As Integer
        Dim l_intEcartMin As Integer = Integer.MaxValue
        Dim l_oGroupe As VcGroup = Nothing

        ' Le haut de la table est celui du diagramme
        obj_gantt.GetViewComponentSize(VcComponentType.vcTable, l_intGauche, l_intHaut, l_intLargeur, l_intHauteur)
        p_Y -= l_intHaut

        Try
            obj_gantt.NodeCollection.SelectNodes(VcSelectionType.vcAllVisible)
            For Each l_oNoeud As VcNode In obj_gantt.NodeCollection
                l_oNoeud.GetPositionInView(VcViewReferencePoint.BottomLeft, VcNodeReferencePoint.TopRight, l_intX, l_intYHaut)
                l_oNoeud.GetPositionInView(VcViewReferencePoint.BottomLeft, VcNodeReferencePoint.BottomLeft, l_intX, l_intYBas)
                If p_Y < l_intYHaut Then
                    l_intEcart = l_intYHaut - p_Y
                ElseIf p_Y > l_intYBas Then
                    l_intEcart = p_Y - l_intYBas
                Else
                    l_intEcart = 0
                End If
                If l_intEcart < l_intEcartMin Then
                    l_intEcartMin = l_intEcart
                    l_oGroupe = l_oNoeud.SuperGroup
                End If
            Next
        Finally
            ' La collection du diagramme redevient celle des tâches marquées (_NodeColMarked)
            obj_gantt.NodeCollection.SelectNodes(VcSelectionType.vcMarked)
        End Try

        Return l_oGroupe
    End Function

    ''' <summary>
    ''' Date du diagramme sous le dernier clic droit.
    ''' </summary>
    Private Function f_Date_Clic() As Date
        Return obj_gantt.GetDate(_DiagramClicPoint.X)
    End Function

#End Region

#Region "Menus contextuels : configuration"

    ''' <summary>
    ''' Menu d'une ligne de groupement (niveau 0) ou de projection (niveau 1) : l'élément de la
    ''' ligne, la liste de ses semblables, la recherche de ses tâches et, pour une ressource ou un
    ''' groupe de ressources, sa charge, son calendrier, ses opérations et ses temps de transition.
    ''' </summary>
    Private Sub MenusPopup_Projection_Configurer()
        Dim l_oZone As claZoneDonnee = Xgantt_Get_ZoneProjection_LevelCurr()
        Dim l_strCode As String = f_Code_Groupe_Courant(l_oZone)
        Dim l_blnGroupement As Boolean = (_GroupLevelCurr = 0)
        Dim l_blnAutres As Boolean = (l_oZone IsNot Nothing AndAlso l_strCode.Length = 0)
        Dim l_rowRes As dsRessource0.RESSOURCERow = Nothing
        Dim l_blnGroupeRes As Boolean = False

        If l_oZone IsNot Nothing AndAlso l_strCode.Length > 0 AndAlso l_oZone.NumDonnee <= 1 Then
            If l_oZone.TypeDonnee = "RESSOURCE" Then
                l_rowRes = _oAppDonnee.GetRessource_ByZone(l_oZone, f_Nom_Groupe_Courant())
            ElseIf l_oZone.TypeDonnee = "GROUPE_RESSOURCE" Then
                l_blnGroupeRes = _oAppDonnee.GetGroupeRessource_ByZone(l_oZone, f_Nom_Groupe_Courant()) IsNot Nothing
            End If
        End If

        ' Ligne des tâches sans valeur : seule leur recherche a un sens
        pop_Projection_Autres.Visible = l_blnAutres
        pop_Projection_Groupement.Visible = l_blnGroupement AndAlso Not l_blnAutres AndAlso l_oZone IsNot Nothing
        pop_Projection_Liste_Groupement.Visible = l_blnGroupement AndAlso l_oZone IsNot Nothing
        pop_Projection_Projection.Visible = Not l_blnGroupement AndAlso Not l_blnAutres AndAlso l_oZone IsNot Nothing
        pop_Projection_Liste_Projections.Visible = Not l_blnGroupement AndAlso l_oZone IsNot Nothing

        If l_oZone IsNot Nothing Then
            pop_Projection_Groupement.Text = l_oZone.Label & " : " & f_Nom_Groupe_Courant() & "…"
            pop_Projection_Projection.Text = l_oZone.Label & " : " & f_Nom_Groupe_Courant() & "…"
            pop_Projection_Autres.Text = l_oZone.Label & " : " & _oLocal.GetText(My.Resources.ID_RES, "_#2765", "Rechercher les tâches") & "…"
        End If

        pop_Projection_sep_Recherche.Visible = l_oZone IsNot Nothing AndAlso Not l_blnAutres
        pop_Projection_Rechercher.Visible = l_oZone IsNot Nothing AndAlso Not l_blnAutres

        ' Outils d'une ressource ou d'un groupe de ressources
        pop_Projection_Charge.Visible = l_rowRes IsNot Nothing OrElse l_blnGroupeRes
        pop_Projection_Calendrier.Visible = l_rowRes IsNot Nothing
        pop_Projection_Liste_Operations.Visible = l_rowRes IsNot Nothing
        pop_Projection_TempsTransition.Visible = l_rowRes IsNot Nothing
        If l_rowRes IsNot Nothing Then
            pop_Projection_Calendrier.Tag = l_rowRes.COD_CALENDRIER
            pop_Projection_Calendrier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0713", "Calendrier de '%1'…", l_rowRes.COD_RESSOURCE)
        Else
            pop_Projection_Calendrier.Tag = Nothing
        End If

        ' Les temps de transition et les opérations se modifient hors consultation
        pop_Projection_TempsTransition.Enabled = _oPlanning.ModeSaisie <> eModeSaisie.Consultation
        pop_Projection_Liste_Operations.Enabled = _oPlanning.ModeSaisie <> eModeSaisie.Consultation
    End Sub

    ''' <summary>
    ''' Menu de l'échelle de temps : l'échelle active est cochée ; les dates d'aide à la
    ''' planification se placent avec le droit de manipuler leurs lignes, hors consultation.
    ''' </summary>
    Private Sub MenusPopup_Echelle_Configurer()
        Dim l_blnDatesAide As Boolean
        Dim l_blnPlanification As Boolean

        pop_Echelle_1.Checked = (_oFormStatus.Num_Echelle_Temps = 1)
        pop_Echelle_2.Checked = (_oFormStatus.Num_Echelle_Temps = 2)
        pop_Echelle_3.Checked = (_oFormStatus.Num_Echelle_Temps = 3)
        pop_Echelle_4.Checked = (_oFormStatus.Num_Echelle_Temps = 4)
        pop_Echelle_5.Checked = (_oFormStatus.Num_Echelle_Temps = 5)

        ' Un planning BudgetTravail n'a pas de dates de planification (Action_Afficher_Formulaire_Dates)
        l_blnPlanification = (_oPlanning.Type_Planning <> eTypePlanning.BudgetTravail)
        l_blnDatesAide = l_blnPlanification _
                         AndAlso _oPlanning.ModeSaisie <> eModeSaisie.Consultation _
                         AndAlso _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.ManipulationLigneOrdo)

        pop_Echelle_AllerDebutPlanif.Visible = l_blnPlanification
        pop_Echelle_AllerFinPlanif.Visible = l_blnPlanification
        pop_Echelle_Editer.Visible = l_blnPlanification
        pop_Echelle_DebutOrdo.Visible = l_blnPlanification
        pop_Echelle_FinOrdo.Visible = l_blnPlanification
        pop_Echelle_sep_FinOrdo.Visible = l_blnPlanification

        pop_Echelle_Editer.Enabled = l_blnDatesAide
        pop_Echelle_DebutOrdo.Enabled = l_blnDatesAide
        pop_Echelle_FinOrdo.Enabled = l_blnDatesAide

        popCalendrierEchelle.Enabled = _CalendrierEchelle IsNot Nothing
    End Sub

    ''' <summary>
    ''' Nom du groupe courant sans la marque " [*]".
    ''' </summary>
    Private Function f_Nom_Groupe_Courant() As String
        If _GroupNameCurr Is Nothing Then Return ""
        Return _GroupNameCurr.Replace(" [*]", String.Empty)
    End Function

    ''' <summary>
    ''' Code de l'élément du groupe courant dans la zone donnée ("" sans zone ou sans valeur).
    ''' </summary>
    Private Function f_Code_Groupe_Courant(ByVal p_oZone As claZoneDonnee) As String
        Dim l_strCode As String
        If p_oZone Is Nothing OrElse f_Nom_Groupe_Courant().Trim.Length = 0 Then Return ""
        l_strCode = _oAppDonnee.GetCode_ByZone(p_oZone, f_Nom_Groupe_Courant())
        If l_strCode Is Nothing Then Return ""
        Return l_strCode
    End Function

#End Region

#Region "Menu de la tâche"

    Private Sub pop_Tache_Copier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Copier.Click
        Action_Nodes_Copier()
    End Sub

    Private Sub pop_Tache_Couper_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Couper.Click
        ' Couper : copie puis suppression, tant que la sélection est celle copiée
        Action_Nodes_Copier()
        Action_Nodes_Supprimer(True)
    End Sub

    Private Sub pop_Tache_Coller_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Coller.Click
        Action_Nodes_Coller(_SuperGroupNameCurr, _GroupNameCurr, f_Date_Clic())
    End Sub

    Private Sub pop_Tache_Supprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Supprimer.Click
        Action_Nodes_Supprimer(False)
    End Sub

    Private Sub pop_Tache_Detail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Detail.Click
        Action_Nodes_Detail(Nothing)
    End Sub

    Private Sub pop_Tache_Detail_XGantt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Detail_XGantt.Click
        ' Fiche brute du diagramme : les champs de la tâche courante tels que le Gantt les tient
        If _NodeCurr Is Nothing Then Exit Sub
        MessageBox.Show(Me, _NodeCurr.AllData, _oLocal.GetText(My.Resources.ID_RES, "_#1619", "Détail de la tâche") & " " & _NodeCurr.ID, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub pop_Tache_Diviser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Diviser.Click
        Action_Node_Subdiviser(Nothing)
    End Sub

    Private Sub pop_Tache_Lier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Lier.Click
        Action_Nodes_Lier()
    End Sub

    Private Sub pop_Tache_Caler_Gamme_A_Gauche_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Caler_Gamme_A_Gauche.Click
        Action_CalerAgaucheGamme()
    End Sub

    Private Sub pop_Tache_Caler_Gamme_A_Droite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Caler_Gamme_A_Droite.Click
        Action_CalerAdroiteGamme()
    End Sub

    ' Planifier / Terminer / Verrouiller : mêmes appels que les boutons du ruban (Planifier passe
    ' False à la bascule « à planifier »)
    Private Sub pop_Tache_Planifier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Planifier.Click
        Action_Nodes_Bascule_APlanifier(False, True)
    End Sub

    Private Sub pop_Tache_Non_Planifier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Non_Planifier.Click
        Action_Nodes_Bascule_APlanifier(True, True)
    End Sub

    Private Sub pop_Tache_Terminer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Terminer.Click
        Action_Nodes_Bascule_Termine(True)
    End Sub

    Private Sub pop_Tache_Non_Terminer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Non_Terminer.Click
        Action_Nodes_Bascule_Termine(False)
    End Sub

    Private Sub pop_Tache_Verrouiller_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Verrouiller.Click
        Action_Nodes_Bascule_Verrou(True)
    End Sub

    Private Sub pop_Tache_Non_Verrouiller_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Non_Verrouiller.Click
        Action_Nodes_Bascule_Verrou(False)
    End Sub

    ' Reporter / Dupliquer : mêmes appels que les boutons du ruban (valeur 0 = demandée)
    Private Sub pop_Tache_Reporter_24h00_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Reporter_24h00.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.HEURE, False, 24)
    End Sub

    Private Sub pop_Tache_Reporter_48h00_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Reporter_48h00.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.HEURE, False, 48)
    End Sub

    Private Sub pop_Tache_Reporter_1_Semaine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Reporter_1_Semaine.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, False, 1)
    End Sub

    Private Sub pop_Tache_Reporter_2_Semaines_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Reporter_2_Semaines.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, False, 2)
    End Sub

    Private Sub pop_Tache_Reporter_Date_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Reporter_Date.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.DATE_AAAAMMJJ, False, 0)
    End Sub

    Private Sub pop_Tache_Reporter_Plusieurs_Heures_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Reporter_Plusieurs_Heures.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.HEURE, False, 0)
    End Sub

    Private Sub pop_Tache_Reporter_Plusieurs_Jours_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Reporter_Plusieurs_Jours.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.JOUR, False, 0)
    End Sub

    Private Sub pop_Tache_Reporter_Plusieurs_Semaines_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Reporter_Plusieurs_Semaines.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, False, 0)
    End Sub

    Private Sub pop_Tache_Dupliquer_Immediat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_Immediat.Click
        ' AUCUN avec 1 : duplication sur place
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.AUCUN, True, 1)
    End Sub

    Private Sub pop_Tache_Dupliquer_24h00_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_24h00.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.HEURE, True, 24)
    End Sub

    Private Sub pop_Tache_Dupliquer_48h00_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_48h00.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.HEURE, True, 48)
    End Sub

    Private Sub pop_Tache_Dupliquer_1_Semaine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_1_Semaine.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, True, 1)
    End Sub

    Private Sub pop_Tache_Dupliquer_2_Semaines_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_2_Semaines.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, True, 2)
    End Sub

    Private Sub pop_Tache_Dupliquer_Date_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_Date.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.DATE_AAAAMMJJ, True, 0)
    End Sub

    Private Sub pop_Tache_Dupliquer_Plusieurs_Heures_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_Plusieurs_Heures.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.HEURE, True, 0)
    End Sub

    Private Sub pop_Tache_Dupliquer_Plusieurs_Jours_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_Plusieurs_Jours.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.JOUR, True, 0)
    End Sub

    Private Sub pop_Tache_Dupliquer_Plusieurs_Semaines_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Tache_Dupliquer_Plusieurs_Semaines.Click
        _frmMain.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, True, 0)
    End Sub

    ' Marqueurs : le menu i bascule le marqueur i de la tâche sélectionnée
    Private Sub Pop_Tache_Marqueur_1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(1)
    End Sub

    Private Sub Pop_Tache_Marqueur_2_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(2)
    End Sub

    Private Sub Pop_Tache_Marqueur_3_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(3)
    End Sub

    Private Sub Pop_Tache_Marqueur_4_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(4)
    End Sub

    Private Sub Pop_Tache_Marqueur_5_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(5)
    End Sub

    Private Sub Pop_Tache_Marqueur_6_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(6)
    End Sub

    Private Sub Pop_Tache_Marqueur_7_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(7)
    End Sub

    Private Sub Pop_Tache_Marqueur_8_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(8)
    End Sub

    Private Sub Pop_Tache_Marqueur_9_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(9)
    End Sub

    Private Sub Pop_Tache_Marqueur_10_Click(ByVal sender As Object, ByVal e As EventArgs)
        Action_Nodes_Modifier_Marqueur(10)
    End Sub

#End Region

#Region "Menu du lien"

    Private Sub pop_Lien_Modifier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Lien_Modifier.Click
        ' _LinkCurr : le lien du clic droit
        If _LinkCurr IsNot Nothing Then Action_Liens_Detail(_LinkCurr)
    End Sub

    Private Sub pop_Lien_Supprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Lien_Supprimer.Click
        Action_Liens_Supprimer()
    End Sub

#End Region

#Region "Menu du diagramme"

    Private Sub pop_Diagramme_Coller_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_Coller.Click
        ' Collées sur la ligne et à la date du clic
        Action_Nodes_Coller(_SuperGroupNameCurr, _GroupNameCurr, f_Date_Clic())
    End Sub

    Private Sub pop_Diagramme_Creer_Tache_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_Creer_Tache.Click
        Dim l_intIdNode As Integer = -1
        Dim l_strRessource As String = ""

        ' Tag : la ressource de la ligne cliquée (MenusPopup_Diagramme_Configurer)
        If pop_Diagramme_Creer_Tache.Tag IsNot Nothing Then l_strRessource = CStr(pop_Diagramme_Creer_Tache.Tag)

        _oPlanning.Historique.Ajouter_Groupe(_oLocal.GetText(My.Resources.ID_RES, "_#2150", "Ajout d'une tache"), eTypeGroupeHistorique.Manuel, eTypeActionGroupeHistorique.Ajout, GetDateGauche, GetListeTacheSelectionnee())
        Action_Node_Ajouter(Nothing, l_strRessource, l_intIdNode, f_Date_Clic())
        _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

        ' Sans tâche créée, le groupe d'historique est abandonné
        If l_intIdNode <> -1 Then
            Action_SelectionnerTout(False)
            Action_SelectionnerNoeud(l_intIdNode, False)
            _oPlanning.Historique.Valider_Groupe(GetDateGauche, GetListeTacheSelectionnee)
        Else
            _oPlanning.Historique.Annuler_Groupe()
        End If
        _frmMain.Configuration_Menu_Rapide()
    End Sub

    Private Sub pop_Diagramme_Calendrier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_Calendrier.Click
        ' Tag : le calendrier de la ressource de la ligne, montré à la date cliquée
        If pop_Diagramme_Calendrier.Tag IsNot Nothing Then _frmMain.Action_Afficher_1_Calendrier(CStr(pop_Diagramme_Calendrier.Tag), f_Date_Clic())
    End Sub

    Private Sub pop_Diagramme_Rechercher_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_Rechercher.Click
        _frmMain.Action_Rechercher_Taches(Nothing, "")
    End Sub

    Private Sub pop_Diagramme_Naviguer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_Naviguer.Click
        Active_Mode_Deplacement()
    End Sub

    Private Sub pop_Diagramme_NaviguerVueGlobale_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_NaviguerVueGlobale.Click
        Action_Afficher_VueGlobale(True)
        _frmMain.rckAffichage_Vue_Globale.Checked = True
    End Sub

    Private Sub pop_Diagramme_ModeSelection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_ModeSelection.Click
        Action_Changer_ModePointeur(VcInteractionMode.Pointer)
    End Sub

    Private Sub pop_Diagramme_ModeCreationTache_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_ModeCreationTache.Click
        Action_Changer_ModePointeur(VcInteractionMode.CreateNodes)
    End Sub

    Private Sub pop_Diagramme_ModeCreationLien_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Diagramme_ModeCreationLien.Click
        Action_Changer_ModePointeur(VcInteractionMode.CreateLinks)
    End Sub

#End Region

#Region "Menu de l'échelle"

    Private Sub pop_Echelle_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_1.Click
        f_Changer_Echelle(1)
    End Sub

    Private Sub pop_Echelle_2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_2.Click
        f_Changer_Echelle(2)
    End Sub

    Private Sub pop_Echelle_3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_3.Click
        f_Changer_Echelle(3)
    End Sub

    Private Sub pop_Echelle_4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_4.Click
        f_Changer_Echelle(4)
    End Sub

    Private Sub pop_Echelle_5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_5.Click
        f_Changer_Echelle(5)
    End Sub

    ''' <summary>
    ''' Comme le ruban : l'échelle change, la condensation suit la case du ruban, puis le ruban
    ''' montre l'échelle active.
    ''' </summary>
    Private Sub f_Changer_Echelle(ByVal p_NumEchelle As Integer)
        Action_Changer_EchelleTemps(p_NumEchelle, Date.MinValue, Date.MinValue)
        Action_Condenser_EchelleTemps(_frmMain.rckAffichage_Temps_Condenser.Checked)
        _frmMain.Configuration_Menu_Echelle(_oFormStatus)
    End Sub

    Private Sub pop_Echelle_Aller_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_Aller.Click
        _frmMain.Action_Aller_UneDate()
    End Sub

    Private Sub pop_Echelle_AllerDateJour_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_AllerDateJour.Click
        Action_Aller(eNavigationXgantt.Aujourdhui)
    End Sub

    Private Sub pop_Echelle_AllerDebutPlanif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_AllerDebutPlanif.Click
        Action_Aller(eNavigationXgantt.DebutPlanification)
    End Sub

    Private Sub pop_Echelle_AllerFinPlanif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_AllerFinPlanif.Click
        Action_Aller(eNavigationXgantt.FinPlanification)
    End Sub

    Private Sub pop_Echelle_Editer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_Editer.Click
        Action_Afficher_Formulaire_Dates()
    End Sub

    Private Sub pop_Echelle_DebutOrdo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_DebutOrdo.Click
        f_Placer_Date_Aide_Planification(True)
    End Sub

    Private Sub pop_Echelle_FinOrdo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Echelle_FinOrdo.Click
        f_Placer_Date_Aide_Planification(False)
    End Sub

    ''' <summary>
    ''' Place la date de début (ou de fin) d'aide à la planification à la date cliquée sur
    ''' l'échelle.
    ''' </summary>
    Private Sub f_Placer_Date_Aide_Planification(ByVal p_blnDebut As Boolean)
        Dim l_oGuide As VcDateLine = obj_gantt.DateLineCollection.DateLineByName("LigneGuide")

        l_oGuide.Visible = False
        ' Le clic droit sur l'échelle a placé la ligne guide 10 minutes après la date cliquée
        Change_Date_Ordonnancement(l_oGuide.Date.AddMinutes(-10), p_blnDebut)
    End Sub

    ''' <summary>
    ''' Change la date de début (p_blnDebut) ou de fin d'aide à la planification, comme le
    ''' glissement de sa ligne (obj_gantt_VcDateLineModifying) ; rend False si le planning la refuse.
    ''' </summary>
    Public Function Change_Date_Ordonnancement(ByVal p_Date As Date, ByVal p_blnDebut As Boolean) As Boolean
        Dim l_blnDatesOk As Boolean

        l_blnDatesOk = _oPlanning.IndusTache_ChangeDates(p_Date, p_blnDebut)
        If l_blnDatesOk Then
            _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
            _frmMain.Configuration_Menu_Planification()
        End If
        _frmMain.Planning_rendreInvalideOrdonnancement()

        ' Les lignes montrent les dates retenues par le planning
        obj_gantt.DateLineCollection.DateLineByName("LigneLimiteOrdo").Date = _oPlanning.IndusTache_GetDatesPlanification(True)
        obj_gantt.DateLineCollection.DateLineByName("LigneLimiteFinOrdo").Date = _oPlanning.IndusTache_GetDatesPlanification(False)
        Return l_blnDatesOk
    End Function

    Private Sub popCalendrierEchelle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles popCalendrierEchelle.Click
        _frmMain.Action_Affiche_Calendriers_Echelle()
    End Sub

#End Region

#Region "Menu des lignes de groupement et de projection"

    Private Sub pop_Projection_Groupement_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Groupement.Click
        f_Afficher_Element_Groupe()
    End Sub

    Private Sub pop_Projection_Projection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Projection.Click
        f_Afficher_Element_Groupe()
    End Sub

    Private Sub pop_Projection_Liste_Groupement_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Liste_Groupement.Click
        If Xgantt_Get_ZoneProjection_LevelCurr() IsNot Nothing Then _frmMain.Action_Lister_Donnees(Xgantt_Get_ZoneProjection_LevelCurr())
    End Sub

    Private Sub pop_Projection_Liste_Projections_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Liste_Projections.Click
        If Xgantt_Get_ZoneProjection_LevelCurr() IsNot Nothing Then _frmMain.Action_Lister_Donnees(Xgantt_Get_ZoneProjection_LevelCurr())
    End Sub

    Private Sub pop_Projection_Rechercher_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Rechercher.Click
        Dim l_oZone As claZoneDonnee = Xgantt_Get_ZoneProjection_LevelCurr()
        _frmMain.Action_Rechercher_Taches(l_oZone, f_Code_Groupe_Courant(l_oZone))
    End Sub

    Private Sub pop_Projection_Autres_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Autres.Click
        ' Tâches sans valeur dans la zone de la ligne
        _frmMain.Action_Rechercher_Taches(Xgantt_Get_ZoneProjection_LevelCurr(), "")
    End Sub

    Private Sub pop_Projection_Charge_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Charge.Click
        Dim l_oZone As claZoneDonnee = Xgantt_Get_ZoneProjection_LevelCurr()
        If l_oZone Is Nothing Then Exit Sub
        If l_oZone.TypeDonnee = "GROUPE_RESSOURCE" Then
            _frmMain.Action_Afficher_Histogramme(ePorteeRessource.Groupe, f_Code_Groupe_Courant(l_oZone))
        Else
            _frmMain.Action_Afficher_Histogramme(ePorteeRessource.Ressource, f_Code_Groupe_Courant(l_oZone))
        End If
    End Sub

    Private Sub pop_Projection_Calendrier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Calendrier.Click
        If pop_Projection_Calendrier.Tag IsNot Nothing Then _frmMain.Action_Afficher_1_Calendrier(CStr(pop_Projection_Calendrier.Tag))
    End Sub

    Private Sub pop_Projection_Liste_Operations_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_Liste_Operations.Click
        _frmMain.Action_Lister_Operations(f_Code_Groupe_Courant(Xgantt_Get_ZoneProjection_LevelCurr()))
    End Sub

    Private Sub pop_Projection_TempsTransition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pop_Projection_TempsTransition.Click
        _frmMain.Action_Configurer_TempsTransition(f_Code_Groupe_Courant(Xgantt_Get_ZoneProjection_LevelCurr()))
    End Sub

    ''' <summary>
    ''' Fiche de l'élément de la ligne : ressource ou groupe de ressources (en consultation si le
    ''' planning l'est) ; pour les autres données, leur liste.
    ''' </summary>
    Private Sub f_Afficher_Element_Groupe()
        Dim l_oZone As claZoneDonnee = Xgantt_Get_ZoneProjection_LevelCurr()
        Dim l_strCode As String = f_Code_Groupe_Courant(l_oZone)
        Dim l_eMode As eModeSaisie = eModeSaisie.Modification
        Dim l_frmDetail As frmAdvDetailRoot

        If l_oZone Is Nothing OrElse l_strCode.Length = 0 Then Exit Sub
        If _oPlanning.ModeSaisie = eModeSaisie.Consultation OrElse _oPlanning.Acces_Restreint Then l_eMode = eModeSaisie.Consultation

        Select Case l_oZone.TypeDonnee
            Case "RESSOURCE"
                l_frmDetail = New frmDetailRessource(_oBag, _oPlanning, Nothing, New claPaletteDP())
            Case "GROUPE_RESSOURCE"
                l_frmDetail = New frmDetailGroupe_Ressource(_oBag, _oPlanning, Nothing, New claPaletteDP())
            Case Else
                _frmMain.Action_Lister_Donnees(l_oZone)
                Exit Sub
        End Select

        l_frmDetail.Formulaire_Configurer(l_eMode, l_strCode)
        ' Une modification enregistrée redessine les tâches qui montrent cette donnée
        If l_frmDetail.ShowDialog(Me) = DialogResult.OK AndAlso l_eMode = eModeSaisie.Modification Then
            _frmMain.MDI_Raffraichir_Donnees(l_oZone.TypeDonnee)
        End If
        l_frmDetail.Dispose()
    End Sub

#End Region

End Class
