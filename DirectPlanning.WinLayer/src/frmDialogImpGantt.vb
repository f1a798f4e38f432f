' Lets the user pick a date range and resource groups or individual resources before the Gantt
' chart is printed or previewed. On OK, it builds a DataTable filter for each selected group or
' resource, adds the date bounds, and selects the matching task rows. It then marks the
' corresponding Gantt nodes and switches the chart to its marked-nodes filter. The full
' constructor wires the resource tree to the planning and Gantt. Formulaire_Configurer must then
' be called to set the resource scope, bound the date pickers and enable date validation.
Imports CalreVo.Kernel
Imports NETRONIC.XGantt
Public Class frmDialogImpGantt
    Inherits System.Windows.Forms.Form

    Private _oBag As claBag
    Private _oLocal As ClaLocalisation
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    ''' <summary>
    ''' Stays False until Formulaire_Configurer runs, so the date Validated handlers do nothing
    ''' before the form is configured.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    Private _ToolTip As New System.Windows.Forms.ToolTip
    Private _obj_Gantt As frmGantt
    ''' <summary>
    ''' True selects the print-preview title, False the print title.
    ''' </summary>
    Private _Apercu As Boolean = False

#Region "Constructeur"
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub
    Public Sub New(ByVal p_oBag As claBag, ByRef p_planning As DirectPlanning.AppLayer.ClaAppPlanning, ByRef p_obj_Gantt As frmGantt, ByVal p_Apercu As Boolean)
        MyBase.New()

        _oBag = p_oBag
        _oLocal = p_oBag.Local
        _oPlanning = p_planning
        _obj_Gantt = p_obj_Gantt
        _Apercu = p_Apercu
        'Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()
        ' Assigned after InitializeComponent because the tree control only exists once the
        ' designer code has run.
        tvw_Ressource.oPlanning = _oPlanning
        tvw_Ressource.obj_Gantt = _obj_Gantt
        tvw_Ressource.Filtrer_Ressources = True
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Formulaire_Localiser()
    End Sub
#End Region

    Public Sub Formulaire_Configurer()
        tvw_Ressource.PorteeRessource = ePorteeRessource.GlobalGroupe
        _FormulaireCharge = True
        ' When the active view filters out tasks before the planning start, neither picker may go
        ' earlier than that start date.
        If _obj_Gantt.FormStatus.AffichageActif.Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_AVANT = True Then
            dat_DateDebut.MinDate = _obj_Gantt.FormStatus.DateDebutPlanning
            dat_DateFIn.MinDate = _obj_Gantt.FormStatus.DateDebutPlanning
        End If
        ' Likewise, the planning end date becomes the upper bound of both pickers when the
        ' after-end filter is active.
        If _obj_Gantt.FormStatus.AffichageActif.Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_APRES = True Then
            dat_DateDebut.MaxDate = _obj_Gantt.FormStatus.DateFinPlanning
            dat_DateFIn.MaxDate = _obj_Gantt.FormStatus.DateFinPlanning
        End If
    End Sub

    Private Sub Formulaire_Localiser()
        If _Apercu = True Then
            Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0286", "Aperçu avant impression")
        Else
            Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0287", "Impression")
        End If
        lbl_Imprimer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2014", "Imprimer le planning")
        dat_DateDebut.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#0084", "Du")
        dat_DateFIn.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#0085", "Au")
        tvw_Ressource.grp_Choix.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2700", "Aperçu par")
        tvw_Ressource.opt_Global.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0939", "Global")
        btn_OK.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1026", "OK")
        btn_Annuler.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        ' The ellipsis signals that the button opens a further dialog.
        btn_Configurer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2015", "Configurer") & "..."
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Escape Then
            ' Escape closes the dialog with Abort rather than Cancel, so callers can tell it apart
            ' from the Annuler button.
            Me.DialogResult = DialogResult.Abort
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter runs the same marking logic as clicking OK.
            btn_OK_Click(btn_OK, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Appends an overlap test so only tasks intersecting the chosen range are kept: tasks ending
    ''' on or after the start date and whose transition starts on or before the end date. For input
    ''' "COD_RESSOURCE='X'" the result is "COD_RESSOURCE='X' AND DATE_FIN_TACHE &gt;= start AND
    ''' DATE_DEBUT_TRANSITION &lt;= end". An empty input gets no leading AND.
    ''' </summary>
    Private Function f_AjoutFiltreDates(ByVal p_filtreExistant As String) As String

        If String.IsNullOrEmpty(p_filtreExistant) = False Then
            p_filtreExistant = p_filtreExistant & " AND "
        End If

        p_filtreExistant = p_filtreExistant & _
                           _oPlanning.dsTache.TACHE.DATE_FIN_TACHEColumn.ColumnName & _
                           " >= " & SqlTools.PrepareDateTime(dat_DateDebut.BoxDate)

        If String.IsNullOrEmpty(p_filtreExistant) = False Then
            p_filtreExistant = p_filtreExistant & " AND "
        End If

        p_filtreExistant = p_filtreExistant & _
                          _oPlanning.dsTache.TACHE.DATE_DEBUT_TRANSITIONColumn.ColumnName & _
                          " <= " & SqlTools.PrepareDateTime(dat_DateFIn.BoxDate)

        Return (p_filtreExistant)

    End Function

    Private Sub dat_DateDebut_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_DateDebut.Validated
        If _FormulaireCharge = True Then
            ' An end date earlier than the new start date is pushed to the end picker's maximum,
            ' so the range is valid again.
            If dat_DateFIn.BoxDate < dat_DateDebut.BoxDate Then
                MessageBox.Show("La date de fin doit être supérieure à la date de début", "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                dat_DateFIn.BoxDate = dat_DateFIn.MaxDate
            End If
        End If
    End Sub

    Private Sub dat_DateFIn_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_DateFIn.Validated
        If _FormulaireCharge = True Then
            If dat_DateFIn.BoxDate < dat_DateDebut.BoxDate Then
                MessageBox.Show("La date de début doit être inférieure à la date de fin", "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ' Here the start date is reset to its minimum instead, keeping the end date the
                ' user just entered.
                dat_DateDebut.BoxDate = dat_DateDebut.MinDate
            End If
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim filtreTache As String = String.Empty

        If tvw_Ressource.opt_GroupeRessource.Checked = True Then
            ' filtreTache is rebuilt from scratch for each selected group, so every group gets its
            ' own query. Node marks accumulate across iterations, so the result is the union of
            ' all selected groups.
            For Each filtreGr As String In tvw_Ressource.Groupe_SelectedList
                filtreTache = _oPlanning.dsTache.TACHE.COD_GROUPE_RESSOURCEColumn.ColumnName & _
                                "=" & SqlTools.PrepareString(filtreGr)
                filtreTache = f_AjoutFiltreDates(filtreTache)
                Dim oTaches() As dsTache1.TACHERow = _oPlanning.dsTache.TACHE.Select(filtreTache, "", DataViewRowState.CurrentRows)
                Dim oNodeTache As VcNode
                For Each oTache As dsTache1.TACHERow In oTaches
                    ' Task rows with no node in the chart are skipped.
                    oNodeTache = _obj_Gantt.Gantt.GetNodeByID(oTache.ID_TACHE)
                    If IsNothing(oNodeTache) = False Then
                        oNodeTache.Marked = True
                    End If
                Next

            Next

            ' The chart now shows only the nodes marked above.
            _obj_Gantt.Gantt.ActiveNodeFilter = _obj_Gantt.Gantt.FilterCollection.MarkedNodesFilter
        ElseIf tvw_Ressource.opt_Ressource.Checked = True Then
            For Each filtreGr As String In tvw_Ressource.Ressource_SelectedList
                filtreTache = _oPlanning.dsTache.TACHE.COD_RESSOURCEColumn.ColumnName & _
                                "=" & SqlTools.PrepareString(filtreGr)
                filtreTache = f_AjoutFiltreDates(filtreTache)
                Dim oTaches() As dsTache1.TACHERow = _oPlanning.dsTache.TACHE.Select(filtreTache, "", DataViewRowState.CurrentRows)
                Dim oNodeTache As VcNode
                For Each oTache As dsTache1.TACHERow In oTaches
                    oNodeTache = _obj_Gantt.Gantt.GetNodeByID(oTache.ID_TACHE)
                    If IsNothing(oNodeTache) = False Then
                        oNodeTache.Marked = True
                    End If
                Next
            Next
            _obj_Gantt.Gantt.ActiveNodeFilter = _obj_Gantt.Gantt.FilterCollection.MarkedNodesFilter
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btn_Configurer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Configurer.Click
        ' Opens the Gantt control's own page setup dialog; the date and resource choices are
        ' unaffected.
        _obj_Gantt.Gantt.ShowPageSetupDialog()
    End Sub
End Class
