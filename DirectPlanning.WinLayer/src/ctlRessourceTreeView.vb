' Shows a tree of resource groups, optionally with their resources beneath them, and keeps the
' lists of checked codes in step with the user's ticks. The planning object supplies the group and
' resource tables, the registry labels and the display-mode filter codes. The three scope options
' drive the control: the global option hides the tree, and the group or resource options rebuild
' it through f_charger_Ressources. The _ControleCharge flag is false while the tree is being
' rebuilt, so tvw_Select_AfterCheck only records changes made after loading. Callers set
' oPlanning, and optionally obj_Gantt and the lists, before calling Charger.
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel.SqlTools

Public Class ctlRessourceTreeView


#Region " membres "

    ''' <summary>
    ''' Must be set before Charger or f_Agencer runs, because the labels and tables are read from it
    ''' without a null check there.
    ''' </summary>
    Private _oPlanning As ClaAppPlanning
    Private _obj_Gantt As frmGantt

    ''' <summary>
    ''' Codes of the checked resources and groups, matched against row codes when the tree is built
    ''' and updated by tvw_Select_AfterCheck.
    ''' </summary>
    Private _Ressource_SelectedList As New ArrayList
    Private _Groupe_SelectedList As New ArrayList

    ''' <summary>
    ''' Codes allowed in the tree when _Avec_Liste_Reduite is true; a resource is kept if either its
    ''' own code or its group's code is listed.
    ''' </summary>
    Private _Ressource_ReducedList As New ArrayList
    Private _Groupe_ReducedList As New ArrayList

    ''' <summary>
    ''' False during f_charger_Ressources so that check changes made while building nodes are not
    ''' written back into the selected lists.
    ''' </summary>
    Private _ControleCharge As Boolean = False
    Private _Avec_Liste_Reduite As Boolean = False
    Private _strLibelleGroupeRessource As String
    Private _strLibelleRessource As String

    ''' <summary>
    ''' When true and obj_Gantt is set, nodes are limited to the codes of the Gantt's active display
    ''' mode; an empty code list for a level means no limit at that level.
    ''' </summary>
    Private _FiltreRessource As Boolean = False

#End Region

#Region " propriétés "

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _strLibelleRessource = String.Empty
        _strLibelleGroupeRessource = String.Empty
    End Sub

    ''' <summary>
    ''' The list properties hand out and accept the ArrayList instances themselves, so a caller
    ''' holding one sees later ticks made in the tree.
    ''' </summary>
    Public Property Ressource_SelectedList() As ArrayList
        Get
            Return _Ressource_SelectedList
        End Get
        Set(ByVal value As ArrayList)
            _Ressource_SelectedList = value
        End Set
    End Property

    Public Property Groupe_SelectedList() As ArrayList
        Get
            Return _Groupe_SelectedList
        End Get
        Set(ByVal value As ArrayList)
            _Groupe_SelectedList = value
        End Set
    End Property

    Public Property Ressource_ReducedList() As ArrayList
        Get
            Return _Ressource_ReducedList
        End Get
        Set(ByVal value As ArrayList)
            _Ressource_ReducedList = value
        End Set
    End Property

    Public Property Groupe_ReducedList() As ArrayList
        Get
            Return _Groupe_ReducedList
        End Get
        Set(ByVal value As ArrayList)
            _Groupe_ReducedList = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the scope from whichever option is checked, defaulting to Globale when none is; the
    ''' setter ignores any other enum value.
    ''' </summary>
    Public Property PorteeRessource() As ePorteeRessource
        Get
            If opt_Global.Checked Then Return ePorteeRessource.Globale
            If opt_GroupeRessource.Checked Then Return ePorteeRessource.Groupe_Ressource
            If opt_Ressource.Checked Then Return ePorteeRessource.Ressource
            Return ePorteeRessource.Globale
        End Get
        Set(ByVal value As ePorteeRessource)
            ' Checking an option here raises its CheckedChanged handler, which may rebuild the
            ' tree and raise OptionChanged.
            Select Case value
                Case ePorteeRessource.Globale
                    opt_Global.Checked = True
                Case ePorteeRessource.Groupe_Ressource
                    opt_GroupeRessource.Checked = True
                Case ePorteeRessource.Ressource
                    opt_Ressource.Checked = True
            End Select

        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility. _
    Hidden)> _
    Public Property oPlanning() As ClaAppPlanning
        Get
            Return _oPlanning
        End Get
        Set(ByVal Value As ClaAppPlanning)

            ' Applies the labels and tree visibility only; the nodes are not loaded until an
            ' option handler or Charger runs.
            Me._oPlanning = Value
            f_Agencer()
            f_Agencer_Treeview()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility. _
    Hidden), System.ComponentModel.Browsable(False)>
    Public Property obj_Gantt() As frmGantt
        Get
            Return _obj_Gantt
        End Get
        Set(ByVal Value As frmGantt)
            _obj_Gantt = Value
        End Set
    End Property

    ''' <summary>
    ''' The text is shown at once; f_Agencer later keeps it, or uses the registry label instead if
    ''' it is empty or only spaces.
    ''' </summary>
    Property Libelle_Option_Ressource() As String
        Get
            Return _strLibelleRessource
        End Get
        Set(ByVal value As String)
            _strLibelleRessource = value
            opt_Ressource.Text = _strLibelleRessource
        End Set
    End Property

    Property Libelle_Option_Groupe_Ressource() As String
        Get
            Return _strLibelleGroupeRessource
        End Get
        Set(ByVal value As String)
            _strLibelleGroupeRessource = value
            opt_GroupeRessource.Text = _strLibelleGroupeRessource
        End Set
    End Property

    Public Property Filtrer_Ressources() As Boolean
        Get
            Return _FiltreRessource

        End Get
        Set(ByVal value As Boolean)
            _FiltreRessource = value
        End Set
    End Property
#End Region

#Region " méthodes "

    ''' <summary>
    ''' Chooses the scope, rebuilds the tree and enables it; p_Avec_Liste_Reduite decides whether
    ''' the reduced lists limit the nodes.
    ''' </summary>
    Public Sub Charger(ByVal p_Avec_Ressource As Boolean, ByVal p_Avec_Liste_Reduite As Boolean)

        If p_Avec_Ressource Then
            PorteeRessource = ePorteeRessource.Ressource
        Else
            PorteeRessource = ePorteeRessource.Groupe_Ressource
        End If

        ' The scope change above can already rebuild the tree through the option handler, using
        ' the previous value of this flag; the explicit load below rebuilds it with the new value.
        _Avec_Liste_Reduite = p_Avec_Liste_Reduite

        f_Agencer()
        f_Agencer_Treeview()

        f_charger_Ressources(p_Avec_Ressource)

        tvw_Select.Enabled = True

    End Sub


    ''' <summary>
    ''' Each option label comes from the caller-supplied text, or from the resource section of the
    ''' planning registry when that text is blank.
    ''' </summary>
    Private Sub f_Agencer()

        If _strLibelleRessource.Trim.Length = 0 Then
            opt_Ressource.Text = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Planification, _
                                                           eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LibSingulier)
        Else
            opt_Ressource.Text = _strLibelleRessource
        End If

        If _strLibelleGroupeRessource.Trim.Length = 0 Then
            opt_GroupeRessource.Text = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Planification, _
                                                           eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LibGroupeRessource)
        Else
            opt_GroupeRessource.Text = _strLibelleGroupeRessource
        End If


    End Sub

    ''' <summary>
    ''' The tree is hidden only for the global scope.
    ''' </summary>
    Private Sub f_Agencer_Treeview()
        If opt_Global.Checked Then
            tvw_Select.Visible = False
        Else
            tvw_Select.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Builds one node per current group in ORDRE order; in resource mode each group gets its
    ''' resource children, and groups left with no children are dropped. For example, with groups G1
    ''' and G2, a filter of {R1} and only G1 owning R1, the tree holds G1 with child R1, and G2 is
    ''' removed.
    ''' </summary>
    Private Sub f_charger_Ressources(ByVal p_Avec_Ressource As Boolean)

        Dim node As TreeNode = Nothing
        Dim nodeRessource As TreeNode = Nothing
        Dim nodePremier As TreeNode = Nothing

        ' With no planning object, the existing nodes are left as they are.
        If _oPlanning Is Nothing Then Exit Sub
        _ControleCharge = False

        Dim dr As dsGroupeRessource0.GROUPE_RESSOURCERow
        Dim drR As dsRessource0.RESSOURCERow

        Dim strCriteres As String
        Dim strTri As String
        Dim drGroupeRessource() As dsGroupeRessource0.GROUPE_RESSOURCERow
        Dim drRessource() As dsRessource0.RESSOURCERow

        Dim listeGroupeRessourceFiltre As New ArrayList
        Dim listeRessourceFiltre As New ArrayList

        strTri = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.ORDREColumn.ColumnName & " ASC"
        ' If the flag is set but obj_Gantt is Nothing, both filter lists stay empty, so nothing is
        ' filtered.
        If (_FiltreRessource) And (Not IsNothing(_obj_Gantt)) Then
            listeGroupeRessourceFiltre = _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.GetCodByModeAffichage(_obj_Gantt.FormStatus.AffichageActif.Cle, ePorteeRessource.Groupe_Ressource)
            listeRessourceFiltre = _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.GetCodByModeAffichage(_obj_Gantt.FormStatus.AffichageActif.Cle, ePorteeRessource.Ressource)
        End If


        tvw_Select.BeginUpdate()
        tvw_Select.Nodes.Clear()


        ' CurrentRows leaves out deleted rows; the sort puts groups in ascending ORDRE.
        drGroupeRessource = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.Select("", strTri, DataViewRowState.CurrentRows)
        For Each dr In drGroupeRessource
            ' A group is skipped only when filtering is on, the group filter list is not empty and
            ' it lacks this code.
            If (_FiltreRessource) And (listeGroupeRessourceFiltre.Count <> 0) AndAlso (Not listeGroupeRessourceFiltre.Contains(dr.COD_GROUPE_RESSOURCE)) Then
            Else
                node = New TreeNode
                node.Text = dr.LIB_GROUPE_RESSOURCE
                tvw_Select.Nodes.Add(node)
                If nodePremier Is Nothing Then
                    nodePremier = node
                End If
                If p_Avec_Ressource Then

                    ' An empty tag marks a group node in resource mode, so tvw_Select_AfterCheck
                    ' ignores ticks on it.
                    node.Tag = ""
                    strCriteres = _oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & " = " & PrepareString(dr.COD_GROUPE_RESSOURCE)
                    strTri = _oPlanning.dsRessource.RESSOURCE.ORDREColumn.ColumnName & " ASC"
                    drRessource = _oPlanning.dsRessource.RESSOURCE.Select(strCriteres, strTri, DataViewRowState.CurrentRows)

                    For Each drR In drRessource

                        If (_FiltreRessource) And (listeRessourceFiltre.Count <> 0) AndAlso (Not listeRessourceFiltre.Contains(drR.COD_RESSOURCE)) Then
                        Else
                            ' With the reduced list on, a resource whose code and group code are
                            ' both absent from the reduced lists is left out and also taken out of
                            ' the selection, so no hidden resource stays selected.
                            If _Avec_Liste_Reduite Then
                                If Not _Ressource_ReducedList.Contains(drR.COD_RESSOURCE) AndAlso Not _Groupe_ReducedList.Contains(drR.COD_GROUPE_RESSOURCE) Then
                                    If _Ressource_SelectedList.Contains(drR.COD_RESSOURCE) Then
                                        _Ressource_SelectedList.Remove(drR.COD_RESSOURCE)
                                    End If
                                    Continue For
                                End If
                            End If

                            nodeRessource = New TreeNode
                            nodeRessource.Text = drR.LIB_RESSOURCE
                            node.Nodes.Add(nodeRessource)

                            nodeRessource.Tag = drR.COD_RESSOURCE
                            If _Ressource_SelectedList.Contains(drR.COD_RESSOURCE) Then
                                ' Checked state is restored from the selected list, so ticks
                                ' survive a rebuild.
                                tvw_Select.CheckNode(nodeRessource)
                            Else
                                tvw_Select.UncheckNode(nodeRessource)
                            End If
                        End If
                    Next

                    ' A group whose resources were all filtered out is removed; if it was the
                    ' first group, the next group added takes its place as first.
                    If node.Nodes.Count = 0 Then
                        tvw_Select.Nodes.Remove(node)
                        If nodePremier Is node Then nodePremier = Nothing
                    End If
                Else

                    ' In group mode with the reduced list on, only groups named in
                    ' Groupe_ReducedList stay in the tree.
                    If _Avec_Liste_Reduite Then
                        If Not _Groupe_ReducedList.Contains(dr.COD_GROUPE_RESSOURCE) Then
                            tvw_Select.Nodes.Remove(node)
                            If nodePremier Is node Then nodePremier = Nothing
                            Continue For
                        End If
                    End If

                    ' Group nodes carry their group code in this mode, which tvw_Select_AfterCheck
                    ' adds to or removes from Groupe_SelectedList.
                    node.Tag = dr.COD_GROUPE_RESSOURCE

                    If _Groupe_SelectedList.Contains(dr.COD_GROUPE_RESSOURCE) Then
                        tvw_Select.CheckNode(node)
                    Else
                        tvw_Select.UncheckNode(node)
                    End If
                End If
            End If
        Next

        ' The first group still shown becomes the selected node.
        tvw_Select.SelectedNode = nodePremier
        tvw_Select.EndUpdate()

        ' From here on, check changes are treated as user actions.
        _ControleCharge = True

    End Sub

    Private Function f_AjoutFiltreRessource(ByVal p_filtreActuel As String) As String

        Dim dt As dsModeAffichageRessource0 = _oPlanning.dsModeAffichageRessource
        Dim drAr() As DataRow
        Dim dr As dsModeAffichageRessource0.MODE_AFFICHAGE_RESSOURCERow
        Dim strFiltreRG As String
        Dim strFiltreR As String
        Dim i As Integer

        strFiltreRG = ""
        strFiltreR = ""

        drAr = dt.MODE_AFFICHAGE_RESSOURCE.Select(dt.MODE_AFFICHAGE_RESSOURCE.ID_MODE_AFFICHAGEColumn.ColumnName & " = " & _obj_Gantt.FormStatus.AffichageActif.Enregistrement.ID_MODE_AFFICHAGE)
        For i = 0 To drAr.Length - 1
            dr = drAr(i)
            If dr.TYPE_GROUPE_OU_RESSOURCE = ePorteeRessource.Groupe Then
                strFiltreRG = strFiltreRG & PrepareString(dr.COD_GROUPE_OU_RESSOURCE) & ","
            Else
                strFiltreR = strFiltreR & PrepareString(dr.COD_GROUPE_OU_RESSOURCE) & ","
            End If
        Next

        If strFiltreRG.Length > 0 Then
            strFiltreRG = strFiltreRG.Substring(0, strFiltreRG.Length - 1)
            strFiltreRG = _oPlanning.dsTache.TACHE.COD_GROUPE_RESSOURCEColumn.ColumnName & " IN (" & strFiltreRG & ")"
        End If
        If strFiltreR.Length > 0 Then
            strFiltreR = strFiltreR.Substring(0, strFiltreR.Length - 1)
            strFiltreR = _oPlanning.dsTache.TACHE.COD_RESSOURCEColumn.ColumnName & " IN (" & strFiltreR & ")"
        End If

        If strFiltreRG.Length > 0 And strFiltreR.Length > 0 Then
            p_filtreActuel = "(" & strFiltreRG & " OR " & strFiltreR & ")"
        ElseIf strFiltreRG.Length > 0 Then
            p_filtreActuel = strFiltreRG
        ElseIf strFiltreR.Length > 0 Then
            p_filtreActuel = strFiltreR
        Else
            p_filtreActuel = ""
        End If

        Return p_filtreActuel

    End Function

#End Region

#Region "Evenements"

    ''' <summary>
    ''' Raised by all three option handlers after the tree has been updated for the new scope.
    ''' </summary>
    Public Event OptionChanged As System.EventHandler

    ''' <summary>
    ''' Runs both when the global option is checked and when it is unchecked, clearing and disabling
    ''' the tree each time; the other handlers reload and enable it for their own scope.
    ''' </summary>
    Private Sub opt_global_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt_Global.CheckedChanged
        tvw_Select.Nodes.Clear()
        tvw_Select.Enabled = False
        f_Agencer_Treeview()
        RaiseEvent OptionChanged(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Loads groups only, with no resource children, and only when this option has just become
    ''' checked.
    ''' </summary>
    Private Sub opt_GroupeRessource_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt_GroupeRessource.CheckedChanged
        f_Agencer_Treeview()
        If opt_GroupeRessource.Checked Then
            f_charger_Ressources(False)
            tvw_Select.Enabled = True
        End If

        RaiseEvent OptionChanged(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Loads groups with their resources beneath them when this option has just become checked.
    ''' </summary>
    Private Sub opt_Ressource_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt_Ressource.CheckedChanged
        f_Agencer_Treeview()
        If opt_Ressource.Checked Then
            f_charger_Ressources(True)
            tvw_Select.Enabled = True
        End If

        RaiseEvent OptionChanged(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Adds a newly checked code to the list for the current scope, without duplicates, and removes
    ''' an unchecked code if it is there; ticking resource R1 adds R1 once, and unticking it removes
    ''' it.
    ''' </summary>
    Private Sub tvw_Select_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Select.AfterCheck

        If _ControleCharge Then

            ' Nodes with an empty tag, such as group nodes in resource mode, never change either
            ' list.
            If e.Node.Tag.ToString.Length > 0 Then

                If opt_GroupeRessource.Checked Then

                    If tvw_Select.IsNodeChecked(e.Node) Then
                        If Not _Groupe_SelectedList.Contains(e.Node.Tag) Then
                            _Groupe_SelectedList.Add(e.Node.Tag)
                        End If
                    Else
                        If _Groupe_SelectedList.Contains(e.Node.Tag) Then
                            _Groupe_SelectedList.Remove(e.Node.Tag)
                        End If
                    End If

                ElseIf opt_Ressource.Checked Then
                    If tvw_Select.IsNodeChecked(e.Node) Then
                        If Not _Ressource_SelectedList.Contains(e.Node.Tag) Then
                            _Ressource_SelectedList.Add(e.Node.Tag)
                        End If
                    Else
                        If _Ressource_SelectedList.Contains(e.Node.Tag) Then
                            _Ressource_SelectedList.Remove(e.Node.Tag)
                        End If
                    End If


                End If

            End If

        End If

    End Sub

#End Region

End Class
