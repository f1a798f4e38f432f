''' <summary>
''' Dialog for choosing the destination machines or resources of a calendar copy and which calendar
''' parts to copy. The caller sets CodeRessourceCopiee and then calls Formulaire_Configurer, which
''' rebuilds a two-level tree (groups, then resources except the copied one) and syncs the option
''' checkboxes from the given options. OK records the checked resource codes and the state of the
''' all-items box. Cancel and closing call f_Annuler, which rechecks the tree from that record. The
''' form hides itself rather than closing, so one instance keeps its selection between uses, and
''' _blnActionEnCours stops check events from triggering each other.
''' </summary>
Public Class frmSelectionCopieVers

    Private _oBag As claBag
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning

    ''' <summary>
    ''' Starts True and is overwritten from the all-items box on OK; f_Annuler reads it to decide
    ''' how to restore the tree.
    ''' </summary>
    Private _blnToutSelectionner As Boolean
    ''' <summary>
    ''' Codes of the resources checked at the last OK, in tree order; empty until OK is first
    ''' pressed, and cleared again when f_Annuler restores an all-items state.
    ''' </summary>
    Private _lstMachineSelectionnee As Generic.List(Of String)
    ''' <summary>
    ''' Guard flag: set while code changes checks itself, so AfterCheck and the all-items
    ''' CheckedChanged handler return at once instead of reacting to those changes.
    ''' </summary>
    Private _blnActionEnCours As Boolean
    Private _sOptions As sOptionsCopie
    ''' <summary>
    ''' The resource whose calendar is copied; Remplit_TreeView_Machine leaves it out of the tree,
    ''' so it must be set before Formulaire_Configurer.
    ''' </summary>
    Private _strCodeRessourceCopiee As String
    ' The window icon is made once and shared by every instance, so configuring the form again
    ' creates no new icon handle.
    Private Shared _oIcone As Drawing.Icon


    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)
        Me._oBag = p_oBag
        Me._oPlanning = p_oPlanning
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me._blnToutSelectionner = True
        Me._lstMachineSelectionnee = New Generic.List(Of String)
        ' Defaut is called on the field so that Options returns defaults even if
        ' Formulaire_Configurer is never called.
        Me._sOptions.Defaut()
        ' Localisation reads _oPlanning and _oBag, which is why both are assigned before
        ' InitializeComponent and this call.
        Formulaire_Localiser()
    End Sub


    Public ReadOnly Property Selection() As Generic.List(Of String)
        Get
            Return Me._lstMachineSelectionnee
        End Get
    End Property

    Public ReadOnly Property Toutes_Machines() As Boolean
        Get
            Return Me._blnToutSelectionner
        End Get
    End Property
    ''' <summary>
    ''' False only when the all-items flag is True and the list is empty, as at start or after
    ''' f_Annuler restores all. After OK with every resource checked the list still holds every
    ''' code, so this returns True.
    ''' </summary>
    Public ReadOnly Property FiltreActif() As Boolean
        Get
            Return f_Filtrage_Actif()
        End Get
    End Property

    Public ReadOnly Property Options As sOptionsCopie
        Get
            Return Me._sOptions
        End Get
    End Property

    Public Property CodeRessourceCopiee As String
        Get
            Return Me._strCodeRessourceCopiee
        End Get
        Set(ByVal value As String)
            Me._strCodeRessourceCopiee = value
        End Set
    End Property


    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' The options are stored first and then adjusted to the visible boxes before
    ''' Formulaire_Agencer copies them onto the checkboxes.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_Options As sOptionsCopie, Optional ByVal p_blnAffiche_Annuelle As Boolean = True, Optional ByVal p_blnAffiche_Feries As Boolean = True)
        Me._sOptions = p_Options

        chk_Semaine_Annuelle.Visible = p_blnAffiche_Annuelle
        If p_blnAffiche_Annuelle = False Then
            Me._sOptions.blnSemaineAnnuelle = False
        End If

        chk_Jour_Feries.Visible = p_blnAffiche_Feries
        ' The holiday option is set to the visibility, not kept from p_Options: with
        ' p_blnAffiche_Feries = True the box starts checked even if p_Options.blnJoursFeries was
        ' False.
        Me._sOptions.blnJoursFeries = p_blnAffiche_Feries

        Formulaire_Initialiser()
        Formulaire_Agencer()

        If _oIcone Is Nothing Then _oIcone = Drawing.Icon.FromHandle(My.Resources.Images.cal_calendrier16.GetHicon)
        Me.Icon = _oIcone
    End Sub

    Private Sub Formulaire_Initialiser()
        ' The guard stops the unchecking of the all-items box below from running
        ' f_Force_Selection_Machines. The rebuilt tree has every node checked while that box stays
        ' unchecked.
        _blnActionEnCours = True
        chk_ToutesMachines.Checked = False
        Remplit_TreeView_Machine()
        _blnActionEnCours = False
    End Sub

    Private Sub Formulaire_Localiser()
        If Me._oPlanning.Type_Planning = eTypePlanning.PLANNING_MACHINE Then
            Me.lbl_Titre_Machines.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3228", "Sélectionner les calendriers des machines de destination :")
            Me.chk_ToutesMachines.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1319", "Sélectionner toutes les machines")
            Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3180", "Sélection des machines")
        Else
            ' Label of the resource kind, read from the system registry and put in place of %1 in
            ' the texts below.
            Dim strLIB_RES As String = CType(Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.DEFAUT, eSousChapitreSysRegistre_General.INFORMATION_RC, eCleSysRegistre_Ressource.LIB_RESSOURCE_C), String)

            Me.lbl_Titre_Machines.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3229", "Sélectionner les calendriers des ressources '%1' de destination :", strLIB_RES)
            Me.chk_ToutesMachines.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3242", "Sélectionner toutes les ressources '%1'", strLIB_RES)
            Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3240", "Sélection des ressources '%1'", strLIB_RES)
        End If

        Me.lbl_Titre_Options.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3137", "Sélectionner les éléments à copier :")

        Me.chk_Semaine_Annuelle.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3131", "Semaine type annuelle")
        Me.chk_Semaine_Hebdo.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3133", "Semaine type hebdomadaire")
        Me.chk_Horaires_Jours_Imposes.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3134", "Horaire journalier imposé (jour type ou horaire exceptionnel)")
        Me.chk_Jour_Feries.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3135", "Jour férié")

        Me.btn_OK.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1026", "OK")
        Me.btn_Annuler.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
    End Sub

    Private Sub Formulaire_Agencer()
        Me.chk_Semaine_Annuelle.Checked = Me._sOptions.blnSemaineAnnuelle
        Me.chk_Semaine_Hebdo.Checked = Me._sOptions.blnSemaineHebdo
        Me.chk_Horaires_Jours_Imposes.Checked = Me._sOptions.blnJoursExceptionnels
        Me.chk_Jour_Feries.Checked = Me._sOptions.blnJoursFeries
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        f_Annuler()
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' f_Enregistre_Selection reads the same box again, so this assignment gives the same
        ' value.
        Me._blnToutSelectionner = chk_ToutesMachines.Checked
        f_Enregistre_Selection()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub


    Private Sub trv_List_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trv_List.AfterCheck
        Dim blnToutCoche As Boolean = True

        ' Changes to the all-items box below would raise its CheckedChanged; the guard keeps that
        ' handler from forcing every node on or off.
        If Me._blnActionEnCours = True Then Exit Sub

        Me._blnActionEnCours = True

        If trv_List.IsNodeChecked(e.Node) = False Then
            If chk_ToutesMachines.Checked = True Then chk_ToutesMachines.Checked = False
        Else
            ' Only top-level group nodes are tested here, with IsNodeChecked deciding what a
            ' checked group means.
            For Each ndN As TreeNode In trv_List.Nodes
                If trv_List.IsNodeChecked(ndN) = False Then
                    blnToutCoche = False
                    Exit For
                End If
            Next
            If blnToutCoche Then chk_ToutesMachines.Checked = True
        End If

        Me._blnActionEnCours = False
    End Sub

    ''' <summary>
    ''' Applies the box to every resource node, unless the change came from code under the guard.
    ''' </summary>
    Private Sub chk_ToutesMachines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_ToutesMachines.CheckedChanged
        If Me._blnActionEnCours = True Then Exit Sub

        If chk_ToutesMachines.Checked Then
            f_Force_Selection_Machines(True)
        Else
            f_Force_Selection_Machines(False)
        End If
    End Sub


    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' A Cancel result restores the tree from the last confirmed selection before the form
        ' closes.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            f_Annuler()
        End If

        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Puts the tree back to the last OK. If the all-items flag is set, every node is checked and
    ''' the list is cleared. Otherwise every node is unchecked, then either all are checked again
    ''' when the list is empty (no OK yet) or only the stored codes are rechecked. Option checkbox
    ''' changes are not undone here.
    ''' </summary>
    Private Sub f_Annuler()
        Dim blnTrouve As Boolean
        Dim strCOD_RES As String
        Dim ndC As TreeNode
        Dim ndN As TreeNode

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me._blnActionEnCours = True

        If Me._blnToutSelectionner Then
            chk_ToutesMachines.Checked = True
            f_Force_Selection_Machines(True)
            Me._lstMachineSelectionnee.Clear()
        Else
            f_Force_Selection_Machines(False)
            If Me._lstMachineSelectionnee.Count = 0 Then
                f_Force_Selection_Machines(True)
            Else
                For Each strCOD_RES In Me._lstMachineSelectionnee
                    ' Each stored code is searched across all groups; the search stops at its
                    ' first matching node, and a code with no node is skipped.
                    blnTrouve = False

                    For Each ndC In Me.trv_List.Nodes
                        For Each ndN In ndC.Nodes
                            If ndN.Tag = strCOD_RES Then
                                trv_List.CheckNode(ndN)
                                blnTrouve = True
                                Exit For
                            End If
                        Next
                        If blnTrouve Then
                            Exit For
                        End If
                    Next
                Next
            End If
        End If

        Me._blnActionEnCours = False

        Me.Hide()
    End Sub


    Private Sub Remplit_TreeView_Machine()

        Dim ndC As TreeNode
        Dim ndN As TreeNode
        Dim oR_Groupe As dsRessource0.GROUPE_RESSOURCERow
        Dim oR_Machine As dsRessource0.RESSOURCERow

        ' Clearing first lets Formulaire_Configurer rebuild the tree on each call without
        ' duplicate nodes.
        Me.trv_List.Nodes.Clear()

        For Each oR_Groupe In _
            Me._oPlanning.dsRessource.GROUPE_RESSOURCE.Select("", "ORDRE ASC", DataViewRowState.CurrentRows)

            ' Group nodes keep a Nothing tag; that tag is how the other walks tell groups from
            ' resources.
            ndC = New TreeNode(oR_Groupe.LIB_GROUPE_RESSOURCE)
            ndC.Tag = Nothing
            ndC.Checked = True
            Me.trv_List.Nodes.Add(ndC)

            For Each oR_Machine In _
                Me._oPlanning.dsRessource.RESSOURCE.Select("COD_GROUPE_RESSOURCE = " & CalreVo.Kernel.SqlTools.PrepareString(oR_Groupe.COD_GROUPE_RESSOURCE), "ORDRE ASC", DataViewRowState.CurrentRows)

                If Me._strCodeRessourceCopiee = oR_Machine.COD_RESSOURCE Then
                    'ne pas mettre la machine d'origine
                Else
                    ' The code is shown in brackets after the label, for example a resource P01
                    ' labelled Press appears as "Press   [P01]".
                    ndN = New TreeNode(oR_Machine.LIB_RESSOURCE & "   [" & oR_Machine.COD_RESSOURCE & "]")
                    ndN.Tag = oR_Machine.COD_RESSOURCE
                    ndN.Checked = True
                    ndC.Nodes.Add(ndN)
                End If

            Next
        Next
    End Sub

    Private Sub f_Enregistre_Selection()
        ' The list is rebuilt from scratch, so it holds only what is checked at this OK.
        Me._lstMachineSelectionnee.Clear()
        Me._blnToutSelectionner = chk_ToutesMachines.Checked

        f_ParcoursNode()
    End Sub

    ''' <summary>
    ''' Walks only second-level nodes and skips any with a Nothing tag, so group nodes are never
    ''' checked or unchecked directly here.
    ''' </summary>
    Private Sub f_Force_Selection_Machines(Optional ByVal p_blnForce As Boolean = True)
        For Each ndC As TreeNode In Me.trv_List.Nodes
            For Each ndN As TreeNode In ndC.Nodes
                If ndN.Tag Is Nothing Then
                Else
                    If p_blnForce Then
                        trv_List.CheckNode(ndN)
                    Else
                        trv_List.UncheckNode(ndN)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends the tag of every checked resource node to _lstMachineSelectionnee without clearing
    ''' it first; f_Enregistre_Selection clears it before calling.
    ''' </summary>
    Private Sub f_ParcoursNode()
        For Each ndC As TreeNode In Me.trv_List.Nodes
            For Each ndN As TreeNode In ndC.Nodes
                If ndN.Tag Is Nothing Then
                Else
                    If trv_List.IsNodeChecked(ndN) Then
                        Me._lstMachineSelectionnee.Add(ndN.Tag)
                    End If
                End If
            Next
        Next
    End Sub

    Private Function f_Filtrage_Actif() As Boolean
        If Me._blnToutSelectionner = False Then
            Return True
        ElseIf Me._lstMachineSelectionnee.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' These handlers write each box straight into _sOptions as it changes, so Options reflects the
    ''' boxes at once, not only after OK.
    ''' </summary>
    Private Sub chk_Semaine_Annuelle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Semaine_Annuelle.CheckedChanged
        Me._sOptions.blnSemaineAnnuelle = Me.chk_Semaine_Annuelle.Checked
    End Sub

    Private Sub chk_Semaine_Hebdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Semaine_Hebdo.CheckedChanged
        Me._sOptions.blnSemaineHebdo = Me.chk_Semaine_Hebdo.Checked
    End Sub

    Private Sub chk_Horaires_Jours_Imposes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Horaires_Jours_Imposes.CheckedChanged
        Me._sOptions.blnJoursExceptionnels = Me.chk_Horaires_Jours_Imposes.Checked
    End Sub

    Private Sub chk_Jour_Feries_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Jour_Feries.CheckedChanged
        Me._sOptions.blnJoursFeries = Me.chk_Jour_Feries.Checked
    End Sub
End Class
