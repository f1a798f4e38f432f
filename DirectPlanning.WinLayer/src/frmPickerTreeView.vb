Public Class frmPickerTreeView

    '---
    'Variable Objets
    '---
    Private _oBag As claBag
    Private _oLocal As CalreVo.Kernel.ClaLocalisation

    '---
    'Variables locales
    '---
    Private _Type_Planning As eTypePlanning          'Type de planning : Industrie,Service, ...
    Private _dt_Champ As dsListeConfig.dtListeChampDataTable   'Structure des champs (invisible et types)
    Private _dt_Groupe As dsListeConfig.dtListeGroupeDataTable 'Structure de la liste
    Private _tab_Cat_Tabou As New ArrayList          'Liste des codes catalogues qui pourraient etre présentés mais qu'il faut exclure du fait de la présentation sous forme d'arbre
    Private _flag_Picker_Filtre As Boolean = False   'Flag pour savoir si la liste de sélection des code est construite pour le grid ou pour le filtre

    Private _Code_Choisi As String = "" '---Code selectionné 
    Public ReadOnly Property Code_Choisi() As String
        Get
            Return _Code_Choisi
        End Get
    End Property
    Private _Libelle_Choisi As String = "" '---Libellé du code selectionné

    Private _FormulaireCharge As Boolean = False

    Private _ToolTip As System.Windows.Forms.ToolTip = New ToolTip

    Private _CurrentRowSelected As Integer = -1

    Public Property dt_Champ() As dsListeConfig.dtListeChampDataTable
        Get
            Return _dt_Champ
        End Get
        Set(ByVal value As dsListeConfig.dtListeChampDataTable)
            _dt_Champ = value
        End Set
    End Property

    Public Property dt_Groupe() As dsListeConfig.dtListeGroupeDataTable
        Get
            Return _dt_Groupe
        End Get
        Set(ByVal value As dsListeConfig.dtListeGroupeDataTable)
            _dt_Groupe = value
        End Set
    End Property

    Public Property Flag_Picker_Filtre() As Boolean
        Get
            Return _flag_Picker_Filtre
        End Get
        Set(ByVal value As Boolean)
            _flag_Picker_Filtre = value
        End Set
    End Property

    Private _Code_Origine As String = ""

#Region "Formulaire"

    Public Sub New()
        'Appel de l'initialisation de la classe de dialogue
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Use this constructor, because Formulaire_Configurer reads _oLocal from the bag.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag)

        'Appel de l'initialisation de la classe de dialogue
        InitializeComponent()

        'Initialisation des contrôles de l'objet DialogBox
        Call Formulaire_Initialiser()

        '---
        'Les objets
        '---
        _oBag = p_oBag
        _oLocal = p_oBag.Local

    End Sub
    Private Sub Formulaire_Initialiser()
        With _ToolTip
            .AutoPopDelay = 2000
            .InitialDelay = 1000
            .ReshowDelay = 500
            .ShowAlways = True
        End With
    End Sub
    ''' <summary>
    ''' Set dt_Champ, dt_Groupe and Flag_Picker_Filtre first, and call this once before showing the
    ''' form. Nodes are never cleared, so a second call would add a second "none" node and a second
    ''' copy of the tree.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_Type_Planning As eTypePlanning)
        '--- 
        'Contrôle et Repositionnement automatique du formulaire
        '---
        Dim l_ScreenDimension As Rectangle = Screen.GetWorkingArea(Me.Location)
        ' Keeps the borderless form inside the working area. StartPosition is Manual, so the
        ' caller must set Location before this call.
        If (Me.Left + Me.Width > l_ScreenDimension.Right) Then
            Me.Left = l_ScreenDimension.Right - Me.Width
        End If
        If (Me.Top + Me.Height > l_ScreenDimension.Bottom) Then
            Me.Top = l_ScreenDimension.Bottom - Me.Height
        End If

        '---
        'Variables locales
        '---
        _Type_Planning = p_Type_Planning

        '---
        'La localisation du formulaire
        '---
        Call Formulaire_Localiser()

        '---Sauvegarde du code origine
        _Code_Origine = _Code_Choisi

        '---
        'Ajout du choix nul
        '---
        Dim objNode As TreeNode
        ' The "none" node takes Tag "" like a field, so it can be selected, and confirming it
        ' returns its name "?" as the chosen code. It is added before the groups, so it stays at
        ' index 0, which the Activated handler selects.
        objNode = tvw_ListeCodes.Nodes.Add("?", "< " + _oLocal.GetText(My.Resources.Resources.ID_RES, "_#2493", "Aucune") + " >")
        objNode.Tag = "" 'Indicateur de fin de l'arbre


        '---
        'Les données
        '---
        Call Champ_Charger_Groupe(tvw_ListeCodes.Nodes, "")
        tvw_ListeCodes.ExpandAll()

        '---
        'Les variables de choix
        '---
        _Code_Choisi = ""
        _Libelle_Choisi = ""
        btn_OK.Enabled = False

    End Sub
    Private Sub Formulaire_Localiser()
        '---
        'Titre du formulaire
        '---
        lbl_Titre.Text = _oLocal.GetText(My.Resources.Resources.ID_RES, "_#2834", "Liste des données")

        '---
        'Les boutons
        '---
        btn_OK.Text = _oLocal.GetText(My.Resources.Resources.ID_RES, "_#2556", "Sélectionner")
        btn_Annuler.Text = _oLocal.GetText(My.Resources.Resources.ID_RES, "_#0684", "Fermer")

    End Sub
    Private Sub frmPickerTreeView_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        With Me.tvw_ListeCodes
            .Focus()
            ' This runs on every activation, so the selection returns to the "none" node whenever
            ' the form regains focus.
            .SelectedNode = .Nodes(0)
        End With
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            ' KeyPreview is set, so Escape reaches this handler from any control. Setting
            ' DialogResult closes the modal dialog.
            Me.DialogResult = DialogResult.Abort
        End If
    End Sub
    Private Sub Champ_Charger_Groupe(ByVal p_ColNodes As TreeNodeCollection, ByVal p_GroupName As String)
        Dim l_strWhere As String = ""
        ' Quotes are doubled for the DataTable filter syntax. isnull(...,'') lets groups with a
        ' null parent match the "" passed for the root level.
        Dim l_dtrGroupe() As dsListeConfig.dtListeGroupeRow = Me._dt_Groupe.Select("isnull(parentname,'')='" & Replace(p_GroupName, "'", "''") & "'", "position")
        Dim l_dtrChamp() As dsListeConfig.dtListeChampRow
        'Ajoute la sous-condition sur le type de planning en cours
        'Ajoute la condition sur la visibilité dans la grille, selon le type de picker
        Select Case Me._Type_Planning
            Case eTypePlanning.Planning_Industrie
                l_strWhere = Me._dt_Champ.Planning_IndustrieColumn.ColumnName & "=true"
            Case eTypePlanning.Planning_Projet
                l_strWhere = Me._dt_Champ.Planning_ProjetColumn.ColumnName & "=true"
            Case eTypePlanning.Planning_Service
                l_strWhere = Me._dt_Champ.Planning_ServiceColumn.ColumnName & "=true"
            Case Else
                ' An unknown plan type matches no field, so every group is removed and only the
                ' "none" node remains.
                l_strWhere = "1=2"
        End Select
        CalreVo.Kernel.SqlTools.addAnd(l_strWhere, "isnull(groupname,'')='" & Replace(p_GroupName, "'", "''") & "'")
        If Me._flag_Picker_Filtre Then
            CalreVo.Kernel.SqlTools.addAnd(l_strWhere, "FilterEnabled=True")
        Else
            CalreVo.Kernel.SqlTools.addAnd(l_strWhere, "GridEnabled=True")
        End If

        l_dtrChamp = Me._dt_Champ.Select(l_strWhere, "PickerPosition")

        Dim objNode As TreeNode

        ' At each level, groups (ordered by position) come before fields (ordered by
        ' PickerPosition).
        For Each l_Row As dsListeConfig.dtListeGroupeRow In l_dtrGroupe
            objNode = p_ColNodes.Add(l_Row.GroupName, l_Row.LongName)
            ' A non-empty Tag marks a group, and "" marks a selectable field. Every node needs a
            ' string Tag, because the Tag.length checks fail on Nothing.
            objNode.Tag = "groupe"
            Call Champ_Charger_Groupe(objNode.Nodes, l_Row.GroupName)
            ' A group is dropped when its whole subtree holds no matching field. Empty groups
            ' therefore never appear, at any depth.
            If objNode.Nodes.Count = 0 Then p_ColNodes.Remove(objNode)
        Next

        For Each l_Row As dsListeConfig.dtListeChampRow In l_dtrChamp
            If Not _tab_Cat_Tabou.Contains(l_Row.FieldName) Then
                objNode = p_ColNodes.Add(l_Row.FieldName, l_Row.LongName)
                objNode.Tag = "" 'Indicateur de fin de l'arbre
            End If
        Next

    End Sub
#End Region

#Region "Selection - Controle de saisie"

    Private Function Codes_Valider_Selection() As Boolean

        '--- 
        'Controle si un noeud est selectionne 
        '--- 
        If tvw_ListeCodes.SelectedNode Is Nothing Then Return False

        '--- 
        'Controle le caractère non terminal du code catalogue
        '--- 
        If tvw_ListeCodes.SelectedNode.Tag.length > 0 Then
            Return False
        End If

        Me._Code_Choisi = tvw_ListeCodes.SelectedNode.Name
        Me._Libelle_Choisi = tvw_ListeCodes.SelectedNode.Text

        Return True

    End Function
#End Region

#Region "Evts"

    Private Sub tvw_ListeCodes_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_ListeCodes.AfterSelect
        If e.Node.Tag.length = 0 Then
            btn_OK.Enabled = True
        Else
            btn_OK.Enabled = False
        End If

    End Sub

    Private Sub tvw_ListeCodes_NodeMouseDoubleClick1(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvw_ListeCodes.NodeMouseDoubleClick

        ' Double-clicking a group selects nothing, because the validation rejects non-empty Tags.
        Call btn_OK_Click(Me, New System.EventArgs)

    End Sub

    Private Sub tvw_listecodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvw_ListeCodes.KeyDown

        If e.KeyCode = Keys.Escape Then
            Call btn_Annuler_Click(Me, New System.EventArgs)
        ElseIf e.KeyCode = Keys.Enter Then
            Call btn_OK_Click(Me, New System.EventArgs)
        End If

    End Sub
#End Region

#Region " Clic "

    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        ' The form stays open when a group or no node is selected.
        If Me.Codes_Valider_Selection() Then
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        Me.DialogResult = DialogResult.Abort
        Me.Close()

    End Sub
#End Region

End Class
