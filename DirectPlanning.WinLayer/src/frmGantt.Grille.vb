Imports NETRONIC.XGantt
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel

Partial Public Class frmGantt
    Inherits frmMDIRoot

#Region "Grille des tâches"

    ''' <summary>
    ''' Rang du noeud parmi les lignes visibles du diagramme (0 pour la première), -1 s'il n'y
    ''' figure pas. La collection du diagramme redevient ensuite celle des tâches marquées.
    ''' </summary>
    Protected Function Grille_Node_Get_Index(ByVal p_Node As VcNode) As Integer
        Dim l_intIndex As Integer = 0

        If p_Node Is Nothing Then Return -1
        Try
            _obj_Gantt.NodeCollection.SelectNodes(VcSelectionType.vcAllVisible)
            For Each l_oNoeud As VcNode In _obj_Gantt.NodeCollection
                If l_oNoeud Is p_Node Then Return l_intIndex
                l_intIndex += 1
            Next
        Finally
            _obj_Gantt.NodeCollection.SelectNodes(VcSelectionType.vcMarked)
        End Try
        Return -1
    End Function

#End Region

#Region "Calage des gammes"

    ''' <summary>
    ''' Recale au plus tard les gammes des tâches marquées : en aide à la planification calée à
    ''' droite, l'automate replace chaque gamme entière (pendant de Action_CalerAgaucheGamme).
    ''' </summary>
    Public Sub Action_CalerAdroiteGamme()
        Dim l_oColTaches As New Collection
        Dim l_hashGamme As New Hashtable
        Dim l_oModifTache As claModifTache

        If _NodeColMarked Is Nothing Then Exit Sub
        If Not _oPlanning.SysRegistre.Mode_Aide_Planification OrElse Not _oPlanning.SysRegistre.Mode_Calage_Droite Then Exit Sub

        ' Une seule table pour toutes les gammes : une gamme atteinte par plusieurs tâches n'y est qu'une fois
        For Each l_oNode As VcNode In _NodeColMarked
            _oPlanning.IndusTache_trouverGamme(_oPlanning.dsTache.TACHE.FindByID_TACHE(CInt(l_oNode.DataField(0))), l_hashGamme)
        Next

        For Each l_rowTache As dsTache1.TACHERow In l_hashGamme.Values
            l_oModifTache = New claModifTache(l_rowTache.ID_TACHE)
            l_oModifTache.ModifDates = True
            _oPlanning.ColModifTache.Add(l_oModifTache)
            l_oColTaches.Add(l_rowTache)
        Next
        If l_oColTaches.Count = 0 Then Exit Sub

        Try
            _oPlanning.IndusTache_AutomatePlanificationCollection(l_oColTaches)
        Catch l_ex As claException
            MessageBox.Show(l_ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            _frmMain.Configuration_Menu_Planification()
        End Try

        _frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
        _frmMain.Planning_rendreInvalideOrdonnancement()
    End Sub

#End Region

#Region "Machines compatibles"

    ''' <summary>
    ''' Prédicat de TrueForAll : la machine est de la même famille pour la tâche de l'entrée.
    ''' </summary>
    Private Function VerifPosition(ByVal p_oMachine As sTacheMachinesCompatibles) As Boolean
        Return p_oMachine.Famille_Identique
    End Function

    ''' <summary>
    ''' Écart de rang de chaque machine avec la machine d'origine de la tâche p_Id_Tache dans la
    ''' liste (ordre des groupes puis des ressources) : les menus proposent avant elle les
    ''' machines à écart négatif, après elle celles à écart positif.
    ''' </summary>
    Private Sub f_Calculer_Distances_Deplacement(ByVal p_lstMachines As List(Of sTacheMachinesCompatibles), ByVal p_Id_Tache As Integer)
        Dim l_rowTache As dsTache1.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(p_Id_Tache)
        Dim l_intOrigine As Integer
        Dim l_oMachine As sTacheMachinesCompatibles

        If l_rowTache Is Nothing Then Exit Sub
        l_intOrigine = p_lstMachines.FindIndex(Function(p) p.Cod_Ressource = l_rowTache.COD_RESSOURCE)
        If l_intOrigine < 0 Then Exit Sub

        For l_intIndex As Integer = 0 To p_lstMachines.Count - 1
            l_oMachine = p_lstMachines(l_intIndex)
            l_oMachine.DistanceDeplacement = l_intIndex - l_intOrigine
            p_lstMachines(l_intIndex) = l_oMachine
        Next
    End Sub

#End Region

End Class
