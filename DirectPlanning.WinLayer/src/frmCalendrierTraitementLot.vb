' Applies or removes calendar settings on a batch of machines at once. The user checks machines in
' a two-level group/resource tree, picks one of six actions and, for most of them, a period and a
' week or day code; Execute then runs that action once for each checked machine. Machine codes
' pass from the tree into _lstMachineSelectionnee through f_GetCalendrierSuivant, which turns each
' one into its calendar code. Each action function loops over those codes, calls the calendar
' controller and appends failures to _strRapport. _blnActionEnCours is shared by the tree, the
' "all machines" box and the init and cancel code, so their change events do not set each other
' off. Cancelling puts the tree back to the selection saved by the last run.
Imports System.Windows.Forms
Imports CalreVo.Kernel

Public Class frmCalendrierTraitementLot

#Region " Declaration des variables "

    Private _oBag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning
    ' The window icon is made once and shared by every instance, so opening the form again
    ' creates no new icon handle.
    Private Shared _oIconeCalendrier As System.Drawing.Icon
    ''' <summary>
    ''' Selection state saved at the start of the last Execute; f_Annuler restores the tree from it.
    ''' It starts as True, so a cancel before any run checks every machine.
    ''' </summary>
    Private _blnToutSelectionner As Boolean                 'Indique si tous les elements sont sélectionner
    Private _lstMachineSelectionnee As List(Of String)      'Liste des machines sélectionnées dans l'arbre (sous la forme de code machine)
    ''' <summary>
    ''' Index into _lstMachineSelectionnee of the machine being processed. The action functions read
    ''' it to name that machine in report lines.
    ''' </summary>
    Private _intPosCur As Integer                           'Position courante dans boucle de recuperation des machine sélectionnées
    ''' <summary>
    ''' Set while code changes check states itself, so trv_List_AfterCheck and
    ''' chk_ToutesMachines_CheckedChanged return at once instead of reacting to those changes.
    ''' </summary>
    Private _blnActionEnCours As Boolean                    'Indique si une action est en cours | Permet de gérer les déclenchements d'évènements
    Private _octrlCalendrier As claControleurCalendriers
    Private _blnSelectionSemaineType As Boolean             'Indique si la sélection est une semaine type (true) ou un jour type (false)
    ''' <summary>
    ''' Week or day code chosen in a picker. f_Action_Change clears it, so a code picked for one
    ''' kind of action is never applied by another kind.
    ''' </summary>
    Private _strCodeCourant As String
    Private _blnActualisePlanning As Boolean                'Permet de savoir stocke si l'on doit actualiser (recharger) puis replanifier le planning
    ''' <summary>
    ''' One stored range for week actions and one for day actions. f_Action_Change loads the
    ''' matching pair into the date boxes, so switching between week and day actions brings back
    ''' each one's last range.
    ''' </summary>
    Private _dteDebutSem As DateTime
    Private _dteFinSem As DateTime
    Private _dteDebutJour As DateTime
    Private _dteFinJour As DateTime
    Private _oAnneeCourante As Integer                      ' Année sélectionnée
    ''' <summary>
    ''' Report text built during one Execute from lines returned by GetText; f_AfficheRapport shows
    ''' it.
    ''' </summary>
    Private _strRapport As String

#End Region

#Region " Constructeurs "

    Public Sub New(ByRef p_obag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        ' Controls must exist before Formulaire_Initialiser and Formulaire_Localiser touch them.
        ' The fields are set first because the tree is filled from _oPlanning.
        Me.InitializeComponent()

        _oBag = p_obag
        _oPlanning = p_oPlanning
        _blnToutSelectionner = True
        _lstMachineSelectionnee = New List(Of String)
        ' The calendar controller is built once per form and used by the label lookups and by
        ' every batch action.
        _octrlCalendrier = New claControleurCalendriers(_oBag, _oPlanning)
        _strCodeCourant = String.Empty
        _blnActualisePlanning = False

        Me.Formulaire_Initialiser()
        Me.Formulaire_Localiser()

    End Sub

#End Region


    ''' <summary>
    ''' Set to True by the first Execute click, even if every update then fails, and never set back.
    ''' The caller can read it after the dialog closes to know whether any batch ran.
    ''' </summary>
    Public ReadOnly Property Actualise_Planning
        Get
            Return _blnActualisePlanning
        End Get
    End Property

#Region " Interface "
    ''' <summary>
    ''' Escape sets DialogResult to Cancel before Close, so OnFormClosing runs f_Annuler.
    ''' ValidateChildren runs pending validation first, such as the date boxes' Validated handlers.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.ValidateChildren()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Needs a call after construction: it puts the current year in the year box, which f_getAnnee
    ''' later parses, and initialises the controller. It returns True on every path.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean

        Me.txt_Annee.Text = Now.Year
        ' If this changes the radio's state, its CheckedChanged handler runs f_Action_Change and
        ' sets up the panels and Execute button for the annual-week action.
        Me.rdo_Action_Modif_Annuelle.Checked = True
        Me.txt_Selection.LbtnEnabled = False
        Me.txt_Selection.BoxText = String.Empty
        _octrlCalendrier.Initialiser()
        ' The icon is built on the first call only; later forms reuse the shared instance.
        If _oIconeCalendrier Is Nothing Then _oIconeCalendrier = System.Drawing.Icon.FromHandle(My.Resources.Images.cal_calendrier16.GetHicon)
        Me.Icon = _oIconeCalendrier

        Formulaire_Configurer = True
    End Function

    Private Sub Formulaire_Initialiser()

        ' Raised during setup so that checking the "all" box and filling the tree do not start the
        ' cascade between the tree and the box.
        _blnActionEnCours = True

        ' Init tree
        Me.chk_ToutesMachines.Checked = True
        Me.Remplit_TreeView_Machine()
        Me.f_Force_Selection_Machines(True)
        ' The default week range is seven days counted from the date GetFirstDayOfWeek returns for
        ' today; the default day range is today only, with the time removed.
        _dteDebutSem = DateTimeTools.GetFirstDayOfWeek(Now)
        _dteFinSem = _dteDebutSem.AddDays(6)
        _dteDebutJour = Now
        _dteFinJour = Now
        _dteDebutJour = DateSeule(_dteDebutJour)
        _dteFinJour = DateSeule(_dteFinJour)

        Me.lbl_Liste_Actions.BackColor = Color.FromArgb(214, 228, 244)
        Me.lbl_Liste_Argument.BackColor = Color.FromArgb(214, 228, 244)
        Me.lbl_Liste_Machine.BackColor = Color.FromArgb(214, 228, 244)
        Me.lbl_Information_Argument.BackColor = Color.FromArgb(214, 228, 244)

        _blnActionEnCours = False

    End Sub

    ''' <summary>
    ''' Drops the time of day: 14:35 on some date becomes midnight of that same date. The day loops
    ''' compare with &lt; and AddDays(1), and those tests depend on values at midnight.
    ''' </summary>
    Private Function DateSeule(ByVal p_DteSource As DateTime) As DateTime
        Dim oDte As DateTime

        oDte = New DateTime(p_DteSource.Year, p_DteSource.Month, p_DteSource.Day)

        Return oDte

    End Function

    Private Sub Formulaire_Localiser()


        Me.lbl_Liste_Actions.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3078", "2. Sélectionner une action")
        Me.lbl_Liste_Argument.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3079", "3. Sélectionner un argument")
        Me.lbl_Liste_Machine.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3080", "1. Sélectionner les calendriers")

        Me.rdo_Action_Modif_Annuelle.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1459", "Modifier une semaine type annuelle.")
        Me.rdo_Action_Modif_Hebdomadaire.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1460", "Modifier une semaine type hebdomadaire.")
        Me.rdo_Action_Modif_Jour_Type.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1461", "Modifier un jour type.")
        Me.rdo_Action_Supprime_Annuelle.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3081", "Supprimer le calendrier pour cette année.")
        Me.rdo_Action_Supprime_Hebdomadaire.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3082", "Supprimer une semaine type hebdomadaire.")
        Me.rdo_Action_Supprime_Jour_Type.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3083", "Supprimer un jour type.")

        Me.chk_ToutesMachines.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1080", "Tous les calendriers")

        Me.btn_Fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")

        Me.lbl_Periode.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3084", "Sélectionner la période d'application :")
        Me.dat_debut.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0084", "Du")
        Me.dat_fin.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0085", "Au")
        Me.lbl_Annee.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1473", "Année :")

        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3085", "Traitement des calendriers par lot")

    End Sub

    ''' <summary>
    ''' f_Annuler runs only when DialogResult is Cancel, for example after Escape. It restores the
    ''' machine checks before the base class raises FormClosing.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)

        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then Call f_Annuler()

        MyBase.OnFormClosing(e)

    End Sub

#Region " Controles et Fomulaires "

    ''' <summary>
    ''' Runs on Validated, not on each value change, so the dates are adjusted once the box loses
    ''' focus. The static flag blocks re-entry when this handler sets BoxDate or calls
    ''' dat_fin_ValueChanged, which may call back here.
    ''' </summary>
    Private Sub dat_debut_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_debut.Validated
        Static _blnInZone As Boolean = False
        If Not _blnInZone Then
            _blnInZone = True
            ' In both weekly modes the start date moves back to the Monday of its week: a Thursday
            ' moves back 3 days, a Sunday 6. A Monday is left unchanged.
            If Me.rdo_Action_Modif_Hebdomadaire.Checked Or Me.rdo_Action_Supprime_Hebdomadaire.Checked Then
                Select Case Me.dat_debut.BoxDate.DayOfWeek
                    Case DayOfWeek.Tuesday
                        Me.dat_debut.BoxDate = Me.dat_debut.BoxDate.AddDays(-1)
                    Case DayOfWeek.Wednesday
                        Me.dat_debut.BoxDate = Me.dat_debut.BoxDate.AddDays(-2)
                    Case DayOfWeek.Thursday
                        Me.dat_debut.BoxDate = Me.dat_debut.BoxDate.AddDays(-3)
                    Case DayOfWeek.Friday
                        Me.dat_debut.BoxDate = Me.dat_debut.BoxDate.AddDays(-4)
                    Case DayOfWeek.Saturday
                        Me.dat_debut.BoxDate = Me.dat_debut.BoxDate.AddDays(-5)
                    Case DayOfWeek.Sunday
                        Me.dat_debut.BoxDate = Me.dat_debut.BoxDate.AddDays(-6)
                End Select

            End If
            ' Keeps start <= end by dragging the end to the start. The other box's Validated
            ' handler is then run, so its stored field is updated here too.
            If Me.dat_debut.BoxDate > Me.dat_fin.BoxDate Then
                Me.dat_fin.BoxDate = Me.dat_debut.BoxDate
                dat_fin_ValueChanged(Me.dat_fin, EventArgs.Empty)
            End If
            ' The date goes to the week range or the day range, depending on the kind of action
            ' last chosen in f_Action_Change.
            If _blnSelectionSemaineType Then
                _dteDebutSem = DateSeule(Me.dat_debut.BoxDate)
            Else
                _dteDebutJour = DateSeule(Me.dat_debut.BoxDate)
            End If
            Me.lbl_Dtedebut.Text = f_Numero_Semaine(Me.dat_debut.BoxDate)

            _blnInZone = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of dat_debut_ValueChanged for the end date, with its own static re-entry flag.
    ''' </summary>
    Private Sub dat_fin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_fin.Validated
        Static _blnInZone As Boolean = False
        If Not _blnInZone Then
            _blnInZone = True
            ' In weekly modes the end date moves forward to the Sunday of its week: a Wednesday
            ' gains 4 days, a Monday 6. A Sunday is left unchanged.
            If Me.rdo_Action_Modif_Hebdomadaire.Checked Or Me.rdo_Action_Supprime_Hebdomadaire.Checked Then
                Select Case Me.dat_fin.BoxDate.DayOfWeek
                    Case DayOfWeek.Tuesday
                        Me.dat_fin.BoxDate = Me.dat_fin.BoxDate.AddDays(5)
                    Case DayOfWeek.Wednesday
                        Me.dat_fin.BoxDate = Me.dat_fin.BoxDate.AddDays(4)
                    Case DayOfWeek.Thursday
                        Me.dat_fin.BoxDate = Me.dat_fin.BoxDate.AddDays(3)
                    Case DayOfWeek.Friday
                        Me.dat_fin.BoxDate = Me.dat_fin.BoxDate.AddDays(2)
                    Case DayOfWeek.Saturday
                        Me.dat_fin.BoxDate = Me.dat_fin.BoxDate.AddDays(1)
                    Case DayOfWeek.Monday
                        Me.dat_fin.BoxDate = Me.dat_fin.BoxDate.AddDays(6)
                End Select
            End If
            ' Keeps start <= end by pulling the start back to the end, then runs the start's
            ' handler so the stored start field and its label follow.
            If Me.dat_fin.BoxDate < Me.dat_debut.BoxDate Then
                Me.dat_debut.BoxDate = Me.dat_fin.BoxDate
                dat_debut_ValueChanged(Me.dat_debut, EventArgs.Empty)
            End If
            If _blnSelectionSemaineType Then
                _dteFinSem = DateSeule(Me.dat_fin.BoxDate)
            Else
                _dteFinJour = DateSeule(Me.dat_fin.BoxDate)
            End If
            Me.lbl_Dtefin.Text = f_Numero_Semaine(Me.dat_fin.BoxDate)
            _blnInZone = False
        End If
    End Sub

    ''' <summary>
    ''' Week number of the date with weeks starting on Monday and week 1 being the first week with
    ''' at least four days in the year. The number is padded to two digits, so week 3 shows as "03"
    ''' in the localised text.
    ''' </summary>
    Private Function f_Numero_Semaine(ByVal p_Date As DateTime) As String
        Dim iNumSem As Integer

        iNumSem = Windows.Forms.Application.CurrentCulture.Calendar.GetWeekOfYear(p_Date, System.Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)

        Return (_oBag.Local.GetText(My.Resources.ID_RES, "_#2946", "Sem. %1", iNumSem.ToString("00")))
    End Function

    ''' <summary>
    ''' A single handler serves all six action radios. It acts only for the radio that became
    ''' checked, because the one being unchecked also raises CheckedChanged.
    ''' </summary>
    Private Sub rdo_Action_Ajoute_Annuelle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Action_Modif_Hebdomadaire.CheckedChanged, rdo_Action_Supprime_Jour_Type.CheckedChanged, rdo_Action_Supprime_Hebdomadaire.CheckedChanged, rdo_Action_Supprime_Annuelle.CheckedChanged, rdo_Action_Modif_Jour_Type.CheckedChanged, rdo_Action_Modif_Annuelle.CheckedChanged

        With CType(sender, RadioButton)
            If CType(sender, RadioButton).Checked Then
                Call f_Action_Change()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Unchecking any node clears the "all" box. Checking a node sets it again only if every
    ''' top-level group node reports checked. The flag stops the box's own handler from then
    ''' checking or unchecking every machine.
    ''' </summary>
    Private Sub trv_List_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trv_List.AfterCheck

        Dim nodeCur As System.Windows.Forms.TreeNode
        Dim blnOK As Boolean = True

        If _blnActionEnCours Then Exit Sub
        _blnActionEnCours = True

        If Not Me.trv_List.IsNodeChecked(e.Node) Then

            If Me.chk_ToutesMachines.Checked Then Me.chk_ToutesMachines.Checked = False
        Else

            ' Only top-level nodes are tested here. Their checked state as reported by
            ' IsNodeChecked stands for the whole group.
            For Each nodeCur In Me.trv_List.Nodes
                If Not Me.trv_List.IsNodeChecked(nodeCur) Then

                    blnOK = False
                    Exit For
                End If
            Next

            If blnOK Then Me.chk_ToutesMachines.Checked = True
        End If

        _blnActionEnCours = False

    End Sub

    ''' <summary>
    ''' Applies the box's state to every machine node, unless the change came from code that has
    ''' raised _blnActionEnCours.
    ''' </summary>
    Private Sub chk_ToutesMachines_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_ToutesMachines.CheckedChanged
        If _blnActionEnCours Then Exit Sub
        If Me.chk_ToutesMachines.Checked Then
            Call Me.f_Force_Selection_Machines(True)
        Else
            Call Me.f_Force_Selection_Machines(False)
        End If
    End Sub

    ''' <summary>
    ''' Restores the tree from the state saved at the last Execute. With the "all" flag it checks
    ''' everything; otherwise it unchecks everything and rechecks each saved code. An empty saved
    ''' list falls back to checking all.
    ''' </summary>
    Private Sub f_Annuler()

        Dim blnTrouve As Boolean
        Dim strMachine As String
        Dim nodeMachine As System.Windows.Forms.TreeNode
        Dim nodeOU As System.Windows.Forms.TreeNode

        ' ********
        ' -> Restaure la sélection des machines
        ' ********
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' Setting chk_ToutesMachines and the node checks below must not set off the tree/box
        ' handlers, so the flag is raised first.
        _blnActionEnCours = True

        If _blnToutSelectionner Then

            Me.chk_ToutesMachines.Checked = True
            Me.f_Force_Selection_Machines(True)
            _lstMachineSelectionnee.Clear()
        Else

            Me.f_Force_Selection_Machines(False)

            If _lstMachineSelectionnee.Count = 0 Then

                Me.f_Force_Selection_Machines(True)
            Else

                ' Each saved code is searched group by group. The first resource node whose Tag
                ' equals it is checked, and both loops then stop, so later duplicates of the code
                ' stay unchecked.
                For Each strMachine In _lstMachineSelectionnee
                    blnTrouve = False

                    For Each nodeMachine In Me.trv_List.Nodes

                        For Each nodeOU In nodeMachine.Nodes
                            If nodeOU.Tag = strMachine Then

                                Me.trv_List.CheckNode(nodeOU)
                                blnTrouve = True
                                Exit For
                            End If
                        Next

                        If blnTrouve Then Exit For
                    Next
                Next
            End If

        End If

        _blnActionEnCours = False

    End Sub

    ''' <summary>
    ''' Rebuilds the tree in two levels. Group nodes come from GROUPE_RESSOURCE and have no Tag;
    ''' resource nodes under them carry their COD_RESSOURCE in Tag. Both levels are sorted by ORDRE
    ''' and skip rows marked deleted.
    ''' </summary>
    Private Sub Remplit_TreeView_Machine()

        Dim rowCur As dsRessource0.GROUPE_RESSOURCERow
        Dim nodeGroup As System.Windows.Forms.TreeNode
        Dim rowCurOU As dsRessource0.RESSOURCERow
        Dim nodeOU As System.Windows.Forms.TreeNode
        Dim tabRowGroupes() As DataRow
        Dim tabRowRessources() As DataRow
        Dim iNoGroupe, iNoRessource As Integer

        ' ********
        ' -> Vide les machines
        ' ********
        Me.trv_List.Nodes.Clear()

        ' ********
        ' -> Remplit les machines
        ' ********
        tabRowGroupes = Me._oPlanning.dsRessource.GROUPE_RESSOURCE.Select("", "ORDRE ASC", DataViewRowState.CurrentRows)

        For iNoGroupe = 0 To tabRowGroupes.Length - 1
            rowCur = CType(tabRowGroupes(iNoGroupe), dsRessource0.GROUPE_RESSOURCERow)
            nodeGroup = New System.Windows.Forms.TreeNode(rowCur.LIB_GROUPE_RESSOURCE)
            nodeGroup.Tag = Nothing
            nodeGroup.Checked = True
            Me.trv_List.Nodes.Add(nodeGroup)

            ' Only resources whose group code matches this group are listed, so a resource without
            ' a matching group row never shows in the tree.
            tabRowRessources = Me._oPlanning.dsRessource.RESSOURCE.Select("COD_GROUPE_RESSOURCE = " & SqlTools.PrepareString(rowCur.COD_GROUPE_RESSOURCE), "ORDRE ASC", DataViewRowState.CurrentRows)

            For iNoRessource = 0 To tabRowRessources.Length - 1
                rowCurOU = CType(tabRowRessources(iNoRessource), dsRessource0.RESSOURCERow)
                ' The node text shows the label followed by the code in brackets, and the Tag
                ' keeps the bare code for later lookups.
                nodeOU = New System.Windows.Forms.TreeNode(rowCurOU.LIB_RESSOURCE & "   [" & rowCurOU.COD_RESSOURCE & "]")
                nodeOU.Tag = rowCurOU.COD_RESSOURCE
                nodeOU.Checked = True
                nodeGroup.Nodes.Add(nodeOU)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Saves the current state for f_Annuler and refills _lstMachineSelectionnee with the checked
    ''' machine codes in tree order. Clearing first stops codes from piling up across runs.
    ''' </summary>
    Private Sub f_Enregistre_Selection()

        _lstMachineSelectionnee.Clear()
        _blnToutSelectionner = Me.chk_ToutesMachines.Checked
        Call Me.f_ParcoursNode()

    End Sub

    ''' <summary>
    ''' Only resource nodes, which have a Tag, are checked or unchecked here; group nodes are not
    ''' touched directly.
    ''' </summary>
    Private Sub f_Force_Selection_Machines(Optional ByVal p_blnForce As Boolean = True)

        Dim nodeGroup As System.Windows.Forms.TreeNode
        Dim nodeOU As System.Windows.Forms.TreeNode

        For Each nodeGroup In Me.trv_List.Nodes
            For Each nodeOU In nodeGroup.Nodes

                If nodeOU.Tag IsNot Nothing Then

                    If p_blnForce Then Me.trv_List.CheckNode(nodeOU) Else Me.trv_List.UncheckNode(nodeOU)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Appends the Tag of each checked resource node, group by group in display order. That order
    ''' decides the order in which the actions process machines.
    ''' </summary>
    Private Sub f_ParcoursNode()

        Dim nodeGroup As System.Windows.Forms.TreeNode
        Dim nodeOU As System.Windows.Forms.TreeNode

        For Each nodeGroup In Me.trv_List.Nodes
            For Each nodeOU In nodeGroup.Nodes

                If nodeOU.Tag IsNot Nothing Then

                    If Me.trv_List.IsNodeChecked(nodeOU) Then Me._lstMachineSelectionnee.Add(nodeOU.Tag)
                End If
            Next
        Next

    End Sub

#End Region

#Region " Gestion de la zone de saisie des annees "

    ''' <summary>
    ''' Integer.Parse throws on non-numeric text. txt_Annee_Validating rejects such text when focus
    ''' leaves the box.
    ''' </summary>
    Private Sub btn_Annee_Suiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annee_Suiv.Click

        Me.txt_Annee.Text = Integer.Parse(Me.txt_Annee.Text) + 1
    End Sub

    ''' <summary>
    ''' Only digit keys from the main row or the keypad, Enter and Backspace reach the box. Every
    ''' other key, such as Delete or the arrows, is swallowed through both Handled and
    ''' SuppressKeyPress.
    ''' </summary>
    Private Sub txt_Annee_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Annee.KeyDown


        If (Keys.D0 <= e.KeyCode) AndAlso (e.KeyCode <= Keys.D9) Then Exit Sub
        If (Keys.NumPad0 <= e.KeyCode) AndAlso (e.KeyCode <= Keys.NumPad9) Then Exit Sub
        If e.KeyCode = Keys.Enter Then Exit Sub
        If e.KeyCode = Keys.Back Then Exit Sub

        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the box until it holds a number above 1990: 1990 itself is
    ''' refused, 1991 is accepted.
    ''' </summary>
    Private Sub txt_Annee_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Annee.Validating

        Dim blnInValid As Boolean = False
        Dim iNumSem As Integer

        If IsNumeric(Me.txt_Annee.Text) Then

            iNumSem = Integer.Parse(Me.txt_Annee.Text)
            If iNumSem <= 1990 Then blnInValid = True
        Else

            blnInValid = True
        End If

        e.Cancel = blnInValid

    End Sub

    Private Sub btn_Annee_Prec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annee_Prec.Click

        Me.txt_Annee.Text = Integer.Parse(Me.txt_Annee.Text) - 1

    End Sub

    ''' <summary>
    ''' Clears the chosen code and sets up the form for the checked action. The four actions that
    ''' use a period reload their stored date pair into the boxes. Modifications keep Execute
    ''' disabled until a code is picked; deletions need no code, so it is enabled at once.
    ''' </summary>
    Private Sub f_Action_Change()
        _strCodeCourant = String.Empty
        Me.txt_Selection.BoxText = String.Empty
        If Me.rdo_Action_Modif_Annuelle.Checked Then
            lbl_Information_Argument.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3086", "Vous avez choisi d'appliquer une semaine type annuelle à la sélection de calendriers.")
            Me.btn_Execute.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1447", "Appliquer cette modification")
            Me.pnl_Periode.Visible = False
            Me.lbl_Selection.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3087", "Sélectionner la semaine type annuelle à appliquer")
            _blnSelectionSemaineType = True
            Me.pnl_Selection.Visible = True
            Me.btn_Execute.Enabled = False
        ElseIf Me.rdo_Action_Modif_Hebdomadaire.Checked Then
            lbl_Information_Argument.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3088", "Vous avez choisi d'appliquer une semaine type hebdomadaire à la sélection de calendriers.")
            Me.btn_Execute.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1447", "Appliquer cette modification")
            ' Setting BoxDate here does not raise Validated, so the stored dates are shown as they
            ' are, without snapping to Monday or Sunday.
            Me.dat_debut.BoxDate = _dteDebutSem
            Me.dat_fin.BoxDate = _dteFinSem
            Me.pnl_Periode.Visible = True
            Me.lbl_Selection.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3089", "Sélectionner la semaine type hebdomadaire à appliquer")
            _blnSelectionSemaineType = True
            Me.pnl_Selection.Visible = True
            Me.btn_Execute.Enabled = False
        ElseIf Me.rdo_Action_Modif_Jour_Type.Checked Then
            lbl_Information_Argument.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3090", "Vous avez choisi d'imposer un jour type à la sélection de calendriers.%/Les jours fériés ne sont pas affectés.")
            Me.btn_Execute.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1447", "Appliquer cette modification")
            Me.dat_debut.BoxDate = _dteDebutJour
            Me.dat_fin.BoxDate = _dteFinJour
            Me.pnl_Periode.Visible = True
            Me.lbl_Selection.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3091", "Sélectionner le jour type à appliquer")
            _blnSelectionSemaineType = False
            Me.pnl_Selection.Visible = True
            Me.btn_Execute.Enabled = False
        ElseIf Me.rdo_Action_Supprime_Annuelle.Checked Then
            lbl_Information_Argument.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3092", "Vous avez choisi de supprimer les semaines type annuelles sur la sélection de calendriers.")
            Me.btn_Execute.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3093", "Appliquer cette suppression")
            Me.pnl_Periode.Visible = False
            Me.pnl_Selection.Visible = False
            Me.btn_Execute.Enabled = True
        ElseIf Me.rdo_Action_Supprime_Hebdomadaire.Checked Then
            lbl_Information_Argument.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3094", "Vous avez choisi de supprimer les semaines type hebdomadaires sur la sélection de calendriers.")
            Me.btn_Execute.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3093", "Appliquer cette suppression")
            Me.dat_debut.BoxDate = _dteDebutSem
            Me.dat_fin.BoxDate = _dteFinSem
            Me.pnl_Periode.Visible = True
            Me.pnl_Selection.Visible = False
            _blnSelectionSemaineType = True
            Me.btn_Execute.Enabled = True
        ElseIf Me.rdo_Action_Supprime_Jour_Type.Checked Then
            lbl_Information_Argument.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3095", "Vous avez choisi de supprimer les jours type et les horaires exceptionnels sur la sélection de calendriers.%/Les jours fériés ne sont pas affectés.")
            Me.btn_Execute.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3093", "Appliquer cette suppression")
            Me.pnl_Periode.Visible = True
            Me.dat_debut.BoxDate = _dteDebutJour
            Me.dat_fin.BoxDate = _dteFinJour
            Me.pnl_Selection.Visible = False
            _blnSelectionSemaineType = False
            Me.btn_Execute.Enabled = True
        End If
        ' The week labels are refreshed on every path, because the dates may have just been
        ' reloaded from the other kind of range.
        Me.lbl_Dtedebut.Text = f_Numero_Semaine(Me.dat_debut.BoxDate)
        Me.lbl_Dtefin.Text = f_Numero_Semaine(Me.dat_fin.BoxDate)

    End Sub



#Region "Gestion de la sélection d'un jour type ou d'une semaine type via SNPickers"

    ''' <summary>
    ''' The left button opens a read-only view of the code chosen in the picker. It is enabled only
    ''' after a non-empty code has been chosen.
    ''' </summary>
    Private Sub txt_Selection_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Selection.LeftButtonClick
        If Not _blnSelectionSemaineType Then
            f_Action_Detail_Visu_Jour_Type(_strCodeCourant)
        Else
            f_Action_Detail_Visu_Semaine_Type(_strCodeCourant)
        End If

    End Sub
    ''' <summary>
    ''' The detail form opens only if it accepts the code, and it is disposed whether or not it was
    ''' shown.
    ''' </summary>
    Private Sub f_Action_Detail_Visu_Jour_Type(ByVal p_strCodeJour As String)
        With New frmDetailJourTypeV2(_oBag, _oPlanning, Nothing)
            If .Formulaire_Configurer(eModeSaisie.Read, p_strCodeJour) Then
                .ShowDialog(Me)
            End If
            .Dispose()
        End With


    End Sub

    Private Sub f_Action_Detail_Visu_Semaine_Type(ByVal p_strCodeSemaine As String)
        With New frmDetailSemaineTypeV2(_oBag, _oPlanning, Nothing)

            If .Formulaire_Configurer(eModeSaisie.Read, p_strCodeSemaine) Then

                .ShowDialog(Me)
            End If
            .Dispose()

        End With
    End Sub


    ''' <summary>
    ''' The picker gets _strCodeCourant ByRef and overwrites it only on OK, so a cancelled picker
    ''' leaves the previous choice in place. An OK with an empty code clears the box and disables
    ''' Execute again.
    ''' </summary>
    Private Sub txt_Selection_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Selection.RightButtonClick
        Dim strLib As String = String.Empty

        If _blnSelectionSemaineType Then
            If f_Affiche_Picker_Semaine_Type(_strCodeCourant) Then
                If _strCodeCourant.Trim.Length <> 0 Then
                    strLib = _octrlCalendrier.get_Libelle_Semaine(_strCodeCourant)
                    Me.txt_Selection.BoxText = strLib
                    Me.txt_Selection.LbtnEnabled = True
                    Me.btn_Execute.Enabled = True
                Else
                    Me.txt_Selection.BoxText = String.Empty
                    Me.txt_Selection.LbtnEnabled = False
                    Me.btn_Execute.Enabled = False
                End If
            End If
        Else
            If f_Affiche_Picker_Jour_Type(_strCodeCourant) Then
                If _strCodeCourant.Trim.Length <> 0 Then
                    strLib = _octrlCalendrier.get_Libelle_Jour(_strCodeCourant)
                    Me.txt_Selection.BoxText = strLib
                    Me.txt_Selection.LbtnEnabled = True
                    Me.btn_Execute.Enabled = True
                Else
                    Me.txt_Selection.BoxText = String.Empty
                    Me.txt_Selection.LbtnEnabled = False
                    Me.btn_Execute.Enabled = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Affiche le picker pour la sélection d'un "jour type"
    ''' </summary>
    ''' <param name="p_strCode">code jour à sélectionner</param>
    Private Function f_Affiche_Picker_Jour_Type(ByRef p_strCode As String) As Boolean

        ' The picker opens pre-set to the current code so the last choice stays highlighted.
        Dim oForm As frmListeJoursTypeV2
        oForm = New frmListeJoursTypeV2(_oBag, _oPlanning)
        oForm.Mode_Selection = True
        oForm.Affiche_Ferie = False
        oForm.Formulaire_Initialiser()
        oForm.Formulaire_Configurer(eModeSaisie.Read)
        oForm.Code_Jour_Selectionner = p_strCode


        oForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        ' The picker is centred across the mouse pointer and opens 15 pixels below it: with a
        ' width of 600 and the mouse at X 900, Left becomes 600.
        oForm.Left = System.Windows.Forms.Control.MousePosition.X - (oForm.Width / 2)
        oForm.Top = System.Windows.Forms.Control.MousePosition.Y + 15

        ' On OK the chosen code is copied out before Dispose, since the form's properties are read
        ' from the live instance.
        If oForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            p_strCode = oForm.Code_Jour_Selectionner
            oForm.Dispose()
            Return True
        Else
            oForm.Dispose()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Affiche le picker pour la sélection d'une "semaine type"
    ''' </summary>
    ''' <param name="p_strCode">code semaine à sélectionner</param>
    Private Function f_Affiche_Picker_Semaine_Type(ByRef p_strCode As String) As Boolean

        ' Same flow as the day-type picker, run against the week-type list.
        Dim oForm As frmListeSemainesType
        oForm = New frmListeSemainesType(_oBag, _oPlanning)
        oForm.Mode_Selection = True
        oForm.Formulaire_Initialiser()
        oForm.Formulaire_Configurer(eModeSaisie.Read)
        oForm.Code_Semaine_Selectionner = p_strCode


        oForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        oForm.Left = System.Windows.Forms.Control.MousePosition.X - (oForm.Width / 2)
        oForm.Top = System.Windows.Forms.Control.MousePosition.Y + 15

        If oForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            p_strCode = oForm.Code_Semaine_Selectionner
            oForm.Dispose()
            Return True
        Else
            oForm.Dispose()
            Return False
        End If

    End Function

#End Region

    Private Sub btn_Execute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Execute.Click
        Dim blnSucces As Boolean
        ' Set before any action runs, so the caller reloads even if every update in this run
        ' fails.
        _blnActualisePlanning = True
        ' The report only covers the current run. It is shown only if at least one update failed
        ' or a machine was skipped.
        _strRapport = String.Empty
        ' The annual actions use _oAnneeCourante, so the year box is read before the action is
        ' dispatched.
        Call f_getAnnee()
        If Me.rdo_Action_Modif_Annuelle.Checked Then
            blnSucces = f_Action_Modif_Annuelle()
        ElseIf Me.rdo_Action_Modif_Hebdomadaire.Checked Then
            blnSucces = f_Action_Modif_Hebdomadaire()
        ElseIf Me.rdo_Action_Modif_Jour_Type.Checked Then
            blnSucces = f_Action_Modif_Jour_Type()
        ElseIf Me.rdo_Action_Supprime_Annuelle.Checked Then
            blnSucces = f_Action_Supp_Annuelle()
        ElseIf Me.rdo_Action_Supprime_Hebdomadaire.Checked Then
            blnSucces = f_Action_Supp_Hebdomadaire()
        ElseIf Me.rdo_Action_Supprime_Jour_Type.Checked Then
            blnSucces = f_Action_Supp_Jour_Type()
        End If

        ' The report is shown on failure or when it holds a skipped machine. Otherwise a plain
        ' success message appears.
        If Not blnSucces OrElse _strRapport.Length <> 0 Then
            Call f_AfficheRapport()
        Else
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3096", "Opération terminée."), _oBag.Local.GetText(My.Resources.ID_RES, "_#3196", "Opération réussie"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Each batch action follows the same loop: the first f_GetCalendrierSuivant call, with
    ''' blnFirst True, resets the position and reads the tree; later calls move on. Inside the loop
    ''' _intPosCur names the machine whose calendar code was just returned.
    ''' </summary>
    Private Function f_Action_Modif_Annuelle() As Boolean
        Dim blnFirst As Boolean = True
        Dim strCodeCalendrier As String = String.Empty
        Dim strCodeSemaineAnnuelle As String = _strCodeCourant
        Dim blnSucces As Boolean = True

        While f_GetCalendrierSuivant(strCodeCalendrier, blnFirst)
            blnFirst = False
            ' Sets the chosen annual week code on the calendar for the year read from the year
            ' box.
            If Not _octrlCalendrier.set_Semaine_Annuelle(strCodeCalendrier, _oAnneeCourante, strCodeSemaineAnnuelle) Then
                ' The report line names the week by the label shown in the selection box, not by
                ' its code.
                _strRapport &= _oBag.Local.GetText(My.Resources.ID_RES, "_#3097", "Impossible d'affecter la semaine annuelle %1 sur '%2' pour l'année %3.%/", Me.txt_Selection.BoxText, _lstMachineSelectionnee.Item(_intPosCur), _oAnneeCourante)
                blnSucces = False
            End If
        End While

        Return blnSucces
    End Function

    Private Function f_Action_Supp_Annuelle() As Boolean
        Dim blnFirst As Boolean = True
        Dim strCodeCalendrier As String = String.Empty
        Dim strCodeSemaineAnnuelle As String = _strCodeCourant
        Dim blnSucces As Boolean = True

        While f_GetCalendrierSuivant(strCodeCalendrier, blnFirst)
            blnFirst = False
            ' Removes the annual setting for the year read from the year box. The message text
            ' places the year (%2) before the machine (%1).
            If Not _octrlCalendrier.Efface_Semaine_Annuelle(strCodeCalendrier, _oAnneeCourante) Then
                _strRapport &= _oBag.Local.GetText(My.Resources.ID_RES, "_#3098", "Impossible de supprimer l'année %2 sur '%1'.%/", _lstMachineSelectionnee.Item(_intPosCur), _oAnneeCourante)
                blnSucces = False
            End If
        End While

        Return blnSucces
    End Function
    ''' <summary>
    ''' For each machine, the chosen weekly code is applied to each week from the stored start. The
    ''' date steps by 7 days while it stays before the stored end: Monday 6 to Sunday 19 gives calls
    ''' for the 6th and 13th, then the 20th stops the loop.
    ''' </summary>
    Private Function f_Action_Modif_Hebdomadaire() As Boolean

        Dim blnFirst As Boolean = True
        Dim strCodeCalendrier As String = String.Empty
        Dim dteDebut As DateTime
        Dim strCodeSemaineHebdo As String = _strCodeCourant
        Dim blnSucces As Boolean = True

        While f_GetCalendrierSuivant(strCodeCalendrier, blnFirst)
            blnFirst = False
            dteDebut = _dteDebutSem
            While dteDebut < _dteFinSem
                If Not _octrlCalendrier.set_Semaine_Hebdomadaire(strCodeCalendrier, dteDebut, strCodeSemaineHebdo) Then
                    ' An empty annual week code for the year of dteDebut is read as "no
                    ' calendar for that year", and the report line says so. This uses
                    ' the year of dteDebut, not _oAnneeCourante.
                    If _octrlCalendrier.getCodeSemaineAnnuelle(strCodeCalendrier, dteDebut.Year) <> String.Empty Then
                        _strRapport &= _oBag.Local.GetText(My.Resources.ID_RES, "_#", "Impossible de modifier la semaine hebdomadaire  à la date du %2 sur '%1'.%/", _lstMachineSelectionnee.Item(_intPosCur), dteDebut)
                    Else
                        _strRapport &= _oBag.Local.GetText(My.Resources.ID_RES, "_#", "Le calendrier de '%1' sur l'année %2 n'existe pas.%/", _lstMachineSelectionnee.Item(_intPosCur), dteDebut.Year)
                    End If

                    blnSucces = False
                End If
                dteDebut = dteDebut.AddDays(7)

            End While
        End While

        Return blnSucces
    End Function
    ''' <summary>
    ''' Same weekly stepping as f_Action_Modif_Hebdomadaire, clearing each week instead. Each
    ''' clear's outcome is not tested, so only skipped machines reach the report and the result
    ''' stays True.
    ''' </summary>
    Private Function f_Action_Supp_Hebdomadaire() As Boolean
        Dim blnFirst As Boolean = True
        Dim strCodeCalendrier As String = String.Empty
        Dim dteDebut As DateTime
        Dim strCodeSemaineHebdo As String = _strCodeCourant
        Dim blnSucces As Boolean = True

        While f_GetCalendrierSuivant(strCodeCalendrier, blnFirst)
            blnFirst = False
            dteDebut = _dteDebutSem

            While dteDebut < _dteFinSem
                _octrlCalendrier.Efface_Semaine_Hebdomadaire(strCodeCalendrier, dteDebut)
                dteDebut = dteDebut.AddDays(7)
            End While
        End While

        Return blnSucces
    End Function
    ''' <summary>
    ''' Walks every day from the day-range start to its end inclusive; the limit end+1 is needed
    ''' because both dates sit at midnight. If start is after end, nothing runs for any machine.
    ''' </summary>
    Private Function f_Action_Modif_Jour_Type() As Boolean
        Dim blnFirst As Boolean = True
        Dim strCodeCalendrier As String = String.Empty
        Dim dte As DateTime
        Dim dteDebutSem As DateTime
        Dim iNoJour As Integer
        Dim strCodeJour As String = _strCodeCourant
        Dim blnSucces As Boolean = True

        While f_GetCalendrierSuivant(strCodeCalendrier, blnFirst)
            blnFirst = False
            dte = _dteDebutJour
            While dte < _dteFinJour.AddDays(1)
                ' Each date is expressed as a week start from GetFirstDayOfWeek plus a 1-based day
                ' number. If the week starts on the 6th and dte is the 8th, DateDiff gives 2 and
                ' iNoJour is 3. With a day interval, the first-day and first-week arguments do not
                ' change the count.
                dteDebutSem = DateTimeTools.GetFirstDayOfWeek(dte)
                iNoJour = CInt(DateDiff(DateInterval.Day, dteDebutSem, dte, vbMonday, FirstWeekOfYear.FirstFourDays) + 1)
                If Not _octrlCalendrier.set_Jour_Type(strCodeCalendrier, dteDebutSem, iNoJour, strCodeJour, False, False) Then
                    _strRapport &= _oBag.Local.GetText(My.Resources.ID_RES, "_#3099", "Impossible d'affecter le jour type '%1' sur '%2' à la date du %3.%/", strCodeJour, _lstMachineSelectionnee.Item(_intPosCur), dte)
                    blnSucces = False
                End If
                dte = dte.AddDays(1)
            End While
        End While
        Return blnSucces
    End Function
    ''' <summary>
    ''' Same day-by-day walk as f_Action_Modif_Jour_Type; passing an empty day code to set_Jour_Type
    ''' clears the day instead of setting one.
    ''' </summary>
    Private Function f_Action_Supp_Jour_Type() As Boolean
        Dim blnFirst As Boolean = True
        Dim strCodeCalendrier As String = String.Empty
        Dim dte As DateTime
        Dim dteDebutSem As DateTime
        Dim iNoJour As Integer
        Dim strCodeJour As String = _strCodeCourant
        Dim blnSucces As Boolean = True

        While f_GetCalendrierSuivant(strCodeCalendrier, blnFirst)
            blnFirst = False
            dte = _dteDebutJour

            While dte < _dteFinJour.AddDays(1)
                dteDebutSem = DateTimeTools.GetFirstDayOfWeek(dte)
                iNoJour = CInt(DateDiff(DateInterval.Day, dteDebutSem, dte, vbMonday, FirstWeekOfYear.FirstFourDays) + 1)
                If Not _octrlCalendrier.set_Jour_Type(strCodeCalendrier, dteDebutSem, iNoJour, String.Empty, False, False) Then
                    _strRapport &= _oBag.Local.GetText(My.Resources.ID_RES, "_#3100", "Impossible de supprimer le jour type '%1' à la date du %2.%/", _lstMachineSelectionnee.Item(_intPosCur), dte)
                    blnSucces = False
                End If
                dte = dte.AddDays(1)
            End While
        End While
        Return blnSucces
    End Function

    ''' <summary>
    ''' TryParse leaves the year at 0 if the box does not hold an integer.
    ''' </summary>
    Private Sub f_getAnnee()

        Integer.TryParse(Me.txt_Annee.Text, _oAnneeCourante)

    End Sub

    ''' <summary>
    ''' Shows the built report under a localised header line. The dialog is modal, so the form is
    ''' disposed only after the user closes it.
    ''' </summary>
    Private Sub f_AfficheRapport()
        Dim oForm As frmRapportFinal

        oForm = New frmRapportFinal(_oBag)
        oForm.Message = _oBag.Local.GetText(My.Resources.ID_RES, "_#1485", "Les ressources suivantes n'ont pas pu être mises à jour totalement") & " : "
        oForm.Rapport = _strRapport

        oForm.ShowDialog(Me)

        oForm.Dispose()
        oForm = Nothing

    End Sub

    ''' <summary>
    ''' Close does not set DialogResult here, so f_Annuler runs from OnFormClosing only if
    ''' DialogResult is already Cancel.
    ''' </summary>
    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False when the list is exhausted. A machine with no calendar code is added to the
    ''' report and skipped, so callers go on with the next machine. The True start call resets
    ''' the position and re-reads the tree into _lstMachineSelectionnee, which also becomes the
    ''' selection restored on cancel.
    ''' </summary>
    Private Function f_GetCalendrierSuivant(ByRef p_strCodeCalendrier As String, ByVal p_blnStart As Boolean) As Boolean

        ' A new read-only resource controller is built on every call. It is unloaded after each
        ' read whether or not Charger succeeded.
        Dim strCodeRessource As String
        Dim oCtrlRessource As New claAppGestionRessource(_oBag, _oPlanning)

        oCtrlRessource.Lecture_Seule = True

        ' Cleared first so that a failed load leaves an empty code, which the check below treats
        ' as a skip.
        p_strCodeCalendrier = String.Empty
        If p_blnStart Then
            _intPosCur = 0
            Me.f_Enregistre_Selection()
        Else
            _intPosCur = _intPosCur + 1
        End If

        ' Past the last machine, or with no machine checked at all, the caller's While loop ends.
        If _lstMachineSelectionnee.Count <= _intPosCur Then Return False

        strCodeRessource = _lstMachineSelectionnee.Item(_intPosCur)
        If oCtrlRessource.Charger(strCodeRessource) Then
            p_strCodeCalendrier = oCtrlRessource.Enregistrement.COD_CALENDRIER
        End If
        oCtrlRessource.Decharger()

        ' An empty code here comes from a failed Charger or from a resource with no
        ' COD_CALENDRIER; either one is reported and the next machine is read.
        If p_strCodeCalendrier.Trim.Length = 0 Then
            _strRapport &= _oBag.Local.GetText(My.Resources.ID_RES, "_#", "Le calendrier de '%1' n'existe pas.%/", strCodeRessource)
            Return f_GetCalendrierSuivant(p_strCodeCalendrier, False)
        End If

        Return True

    End Function

#End Region

#End Region

End Class
