' Lists the planning's display modes in a read-only grid sorted by their order column, lets a
' filter control narrow that grid, and lets the user create, edit, duplicate or delete modes
' through a detail dialog. Formulaire_Configurer must be called first. It stores the caller's list
' of active display keys and resets the list of modified keys. It then builds the grid columns,
' binds a DataView over the MODE_AFFICHAGE table and applies the initial filter. The filter, the
' status bar count and the current-row lookups all read that same DataView. Keys of modes saved
' through the dialog collect in ListeAffichagesModifies for the caller to read.
Imports DirectPlanning.WinLayer.claFctFiltresGrillesPerso
Imports System.Data.SqlClient
Imports DirectPlanning.AppLayer
Imports CalreVo.Controls
Imports CalreVo.Kernel _
, ClaFcts = CalreVo.Kernel.ToolsVB


Public Class frmListeModesAffichage
    Inherits frmListeRoot

    Private _oPalette As claPaletteDP
    ''' <summary>
    ''' Base row filter that Grille_Filtrer_Liste combines with the filter control's expression;
    ''' Formulaire_Configurer resets it to empty.
    ''' </summary>
    Private _FiltreListe As String
    ''' <summary>
    ''' Name of the ID column, set when the grid is built; the edit, delete and selection handlers
    ''' use it to read the id of the current row.
    ''' </summary>
    Private _ColumnName_Code As String

    ''' <summary>
    ''' Display keys supplied by the caller; a mode whose key is in this list cannot be deleted.
    ''' </summary>
    Private _ListeAffichagesActifs As List(Of String)
    ''' <summary>
    ''' Keys of modes saved through the detail dialog, each added at most once; a new mode adds an
    ''' empty entry instead.
    ''' </summary>
    Private _ListeAffichagesModifies As List(Of String)
    Public ReadOnly Property ListeAffichagesModifies() As List(Of String)
        Get
            Return _ListeAffichagesModifies
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Unlike the parameterless constructor, this one also creates the palette.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As AppLayer.ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)
        InitializeComponent()
        _oPalette = New claPaletteDP
    End Sub

    ''' <summary>
    ''' Call order matters: the grid and DataView are built before the first filter runs, and
    ''' _FormulaireCharge is set last, so FilterChanged events raised during setup do not filter a
    ''' half-built list.
    ''' </summary>
    Public Overloads Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByVal p_ListeAffichagesActifs As List(Of String)) As Boolean

        MyBase.Formulaire_Configurer(p_Mode)

        _FiltreListe = String.Empty
        _ListeAffichagesActifs = p_ListeAffichagesActifs
        _ListeAffichagesModifies = New List(Of String)

        ' The filter control starts hidden; the base form may show it later.
        grf_Liste.Visible = False
        Formulaire_Localiser()

        Formulaire_Liste_Charger()
        Formulaire_Raffraichir_Liste()

        Grille_Filtrer_Liste()

        _FormulaireCharge = True

        Return True
    End Function

    Private Sub Formulaire_Raffraichir_Barre_Status()

        ' Three messages cover plural, singular and empty; the plural count uses the "#,###" group
        ' format, so 1234 shows as 1,234 with the culture's separator.
        If _dv_Liste.Count > 1 Then
            bar_Status_pan_0.Text = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2792", "%1 éléments trouvés", New String() {_dv_Liste.Count.ToString("#,###")})
        ElseIf _dv_Liste.Count = 1 Then
            bar_Status_pan_0.Text = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2793", "1 élément trouvé", New String() {})
        Else
            bar_Status_pan_0.Text = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2794", "Aucun élément trouvé", New String() {})
        End If

        ' The second panel is blanked on each refresh.
        bar_Status_pan_1.Text = ""

    End Sub

    Protected Overrides Sub Formulaire_Localiser()

        MyBase.Formulaire_Localiser()

        Me.Text = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2262", "Liste des modes d'affichage", New String() {})

        ts_btn_Liste_Nouveau.ToolTipText = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2263", "Nouveau mode d'affichage", New String() {})
        ts_btn_Liste_Dupliquer.ToolTipText = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2264", "Dupliquer le mode d'affichage", New String() {})
        ts_btn_Liste_Modifier.ToolTipText = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2265", "Modifier le mode d'affichage", New String() {})
        ts_btn_Liste_Supprimer.ToolTipText = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2266", "Supprimer le mode d'affichage", New String() {})

    End Sub

    Protected Overrides Sub Formulaire_Liste_Charger()

        ' The grid style must exist before the DataView is bound, so the mapped columns are
        ' applied when binding happens.
        Affichage_Init_Grille()
        Affichage_Charger_Liste()
        Affichage_Ajouter_MenusBoutons()

    End Sub

    ''' <summary>
    ''' Refreshing the list here only recomputes the status bar count, since the DataView follows
    ''' its table.
    ''' </summary>
    Public Overrides Sub Formulaire_Raffraichir_Liste()

        Formulaire_Raffraichir_Barre_Status()

    End Sub

    Private Sub Affichage_Init_Grille()

        ' One table style with two columns: the order number and the label. Each column routes its
        ' CellFormat event to Grille_FormatterCellules.
        Dim lTableStyle As New DataGridTableStyle
        Dim lColumnsStyle(1) As VSDataGridTextBoxColumn
        For c As Integer = 0 To 1
            lColumnsStyle(c) = New VSDataGridTextBoxColumn(c)
            AddHandler lColumnsStyle(c).CellFormat, AddressOf Grille_FormatterCellules
        Next
        gri_Liste.TableStyles.Add(lTableStyle)
        With lTableStyle
            .GridColumnStyles.AddRange(DirectCast(lColumnsStyle, DataGridColumnStyle()))
            .GridLineStyle = DataGridLineStyle.None
            ' The mapping name must equal the bound table's name, or the DataGrid ignores this
            ' style.
            .MappingName = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.TableName
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With
        With lColumnsStyle(0)
            .HeaderText = "#"
            .MappingName = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.ORDREColumn.ColumnName
            .Width = 35
            .ColumnType = eTextBoxColumnType.Number
        End With
        With lColumnsStyle(1)
            .HeaderText = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#1727", "Mode d'affichage", New String() {})
            .MappingName = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.LIB_MODE_AFFICHAGEColumn.ColumnName
            .Width = 150
            .Autosize = True
        End With
        gri_Liste.CalcAutosize()

        _ColumnName_Code = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.ID_MODE_AFFICHAGEColumn.ColumnName

    End Sub

    Private Sub Affichage_Ajouter_MenusBoutons()

        ' Up and down buttons are shown here because display modes carry an explicit order.
        ts_btn_Liste_Down.Visible = True
        ts_btn_Liste_Up.Visible = True

    End Sub

    Private Sub Affichage_Charger_Liste()

        ' A new DataView on each load, sorted by ORDRE, so the grid shows the modes in their
        ' stored order.
        _dv_Liste = New DataView
        With _dv_Liste
            .Table = _oPlanning.dsModeAffichage.MODE_AFFICHAGE
            .Sort = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.ORDREColumn.ColumnName
        End With

        With gri_Liste
            .DataSource = _dv_Liste
            .DataMember = ""
        End With

        ' Attaching the grid lets the filter control build its expression from these columns.
        grf_Liste.DataGrid = gri_Liste

    End Sub

    ''' <summary>
    ''' Refuses the delete and returns False if the mode's key is active, if any user has it as
    ''' default mode, or if the user answers No. Otherwise it asks the application layer to delete
    ''' the mode and shows that layer's refusal message on failure.
    ''' </summary>
    Private Function Affichage_Supprimer(ByVal p_Id_Affichage As Integer) As Boolean

        ' Active modes are matched by the key BuildKey makes from the id, not by the raw id.
        Dim lCleAffichage As String = claStrModeAffichage.BuildKey(p_Id_Affichage)
        Dim lRowAffichage As dsModeAffichage0.MODE_AFFICHAGERow
        lRowAffichage = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(p_Id_Affichage)

        If _ListeAffichagesActifs.Contains(lCleAffichage) Then
            MsgBox(_oLocal.GetText(CType(My.Resources.ID_RES, Integer), _
                    "_#2798", _
                    "Le mode d'affichage '%1' est utilisé et ne peut donc pas être supprimé", _
                    New String() {lRowAffichage.LIB_MODE_AFFICHAGE}) _
                    , MsgBoxStyle.Exclamation _
                    , _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2267", "Suppression d'un mode d'affichage", New String() {}))
            Return False
        ElseIf _oPlanning.dsSysUser.SYS_USER.Select(_oPlanning.dsSysUser.SYS_USER.ID_MODE_AFFICHAGE_DEFAUTColumn.ColumnName _
                & " = " & p_Id_Affichage).Length > 0 Then
            MsgBox(_oLocal.GetText(CType(My.Resources.ID_RES, Integer), _
                    "_#2799", _
                    "Le mode d'affichage '%1' est utilisé comme mode d'affichage par défaut.", _
                    New String() {lRowAffichage.LIB_MODE_AFFICHAGE}) _
                    , MsgBoxStyle.Exclamation _
                    , _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2267", "Suppression d'un mode d'affichage", New String() {}))
            Return False
        ElseIf MsgBox(_oLocal.GetText(CType(My.Resources.ID_RES, Integer), _
                "_#2800", _
                "êtes-vous sûr de vouloir supprimer le mode d'affichage '%1' ?", _
                New String() {lRowAffichage.LIB_MODE_AFFICHAGE}) _
                , MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Critical _
                , _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2267", "Suppression d'un mode d'affichage", New String() {})) = _
                MsgBoxResult.No Then
            Return False
        Else
            ' Only after every check and the confirmation does the application layer perform the
            ' delete.
            Dim lAppModeAffichage As New AppLayer.claAppModeAffichage(_oBag, _oPlanning)

            If Not lAppModeAffichage.SupprimerModeAffichage(p_Id_Affichage) Then
                ' Suppression refusée
                MsgBox(lAppModeAffichage.MessageRefus _
                        , MsgBoxStyle.Exclamation _
                        , _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#2267", "Suppression d'un mode d'affichage", New String() {}))
                Return False
            End If

            Return True
        End If

    End Function

    ''' <summary>
    ''' Applies _FiltreListe ANDed with the filter control's expression to the DataView, then
    ''' recounts and selects the first row.
    ''' </summary>
    Private Sub Grille_Filtrer_Liste()

        Dim lFiltre As String = ""
        Dim lErrMsg As String
        Dim lErrTitle As String
        Dim lOk As Boolean = True

        Me.Cursor = Cursors.WaitCursor
        gri_Liste.UnSelectAllRows()

        lFiltre = _FiltreListe

        If lOk Then
            ' On a syntax error in the control, the DataView is shown unfiltered rather than with
            ' a partial expression.
            If grf_Liste.SyntaxError Then
                lOk = False
                _dv_Liste.RowFilter = ""
            Else
                SqlTools.addAnd(lFiltre, grf_Liste.Filter)
            End If
        End If

        If lOk Then
            Try
                ' Comparisons in the row filter ignore case.
                _dv_Liste.Table.CaseSensitive = False
                _dv_Liste.RowFilter = lFiltre
            Catch
                _dv_Liste.RowFilter = ""
                lErrMsg = _oLocal.GetText(CType(My.Resources.ID_RES, Integer), "_#0986", "La syntaxe d'une des expressions de filtrage est incorrecte.", New String() {})
                lErrTitle = Me.Text
                MsgBox(lErrMsg, MsgBoxStyle.Exclamation, lErrTitle)
            End Try
        End If

        Formulaire_Raffraichir_Barre_Status()

        ' Selecting row 0 only when rows exist keeps the grid from selecting an index that does
        ' not exist.
        If _dv_Liste.Count > 0 Then
            gri_Liste.Select(0)
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Grille_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)

        ' Formatte les cellules une à une (ie au fur et à mesure de leur affichage)
        ' C'est un événement fréquent donc le code de la méthode est crucial en matière de performances
        gri_Liste.SetRowBrushes(e)

    End Sub

    ''' <summary>
    ''' A double-click edits rather than duplicates the current mode.
    ''' </summary>
    Private Sub gri_Liste_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.DoubleClick

        Action_Modifier(False)

    End Sub

    Private Sub grf_Liste_FilterChanged() Handles grf_Liste.FilterChanged

        ' Ignores filter changes raised before configuration has finished.
        If _FormulaireCharge Then
            Grille_Filtrer_Liste()
        End If

    End Sub

    Protected Overrides Sub Action_Nouveau()

        Dim lFiche As frmDetailRoot
        lFiche = New frmDetailModeAffichage(_oBag, _oPlanning, Me)
        ' -1 as the identifier opens an empty form for a new mode.
        lFiche.Formulaire_Configurer_Identifiant(eModeSaisie.eNouvelElement, -1)

        Select Case lFiche.ShowDialog(Me)

            Case Windows.Forms.DialogResult.OK

                _SaisieEnregistree = True
                ' An empty entry is added because no id is read back from the dialog.
                _ListeAffichagesModifies.Add("")

        End Select

        lFiche.Dispose()
        lFiche = Nothing

    End Sub

    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean)

        Dim lIdAffichage As Integer
        Dim lCleAffichage As String

        ' -1 means no current row, so nothing is opened.
        If gri_Liste.CurrentRowIndex = -1 Then Return

        Dim lModeApplication As eModeSaisie
        If p_Dupliquer Then
            lModeApplication = eModeSaisie.eDuplication
        Else
            lModeApplication = eModeSaisie.eModification
        End If

        Dim lFiche As frmDetailRoot
        lFiche = New frmDetailModeAffichage(_oBag, _oPlanning, Me)

        Dim lRow As DataRowView = _dv_Liste.Item(gri_Liste.CurrentRowIndex)
        lIdAffichage = CInt(lRow.Row.Item(_ColumnName_Code))
        lCleAffichage = claStrModeAffichage.BuildKey(lIdAffichage)

        ' The default mode is opened in display mode for plain edits, while duplicating it is
        ' still allowed.
        If lIdAffichage = eTypeDefaultModeAffichage.eAffichageDefaut And Not p_Dupliquer Then
            lModeApplication = eModeSaisie.eAffichage
        End If

        lFiche.Formulaire_Configurer_Identifiant(lModeApplication, lIdAffichage)

        Select Case lFiche.ShowDialog(Me)

            Case Windows.Forms.DialogResult.OK

                _SaisieEnregistree = True

                ' Flagger la ligne qui a été modifiée si elle n'a pas été préalablement flaggée
                If Not _ListeAffichagesModifies.Contains(lCleAffichage) Then
                    _ListeAffichagesModifies.Add(lCleAffichage)
                End If

        End Select

        lFiche.Dispose()
        lFiche = Nothing

    End Sub

    Protected Overrides Sub Action_Supprimer()

        Dim lRow As DataRowView
        Dim lIdAffichage As Integer
        Dim lOrdreAffichage As Integer

        If gri_Liste.CurrentRowIndex = -1 Then Return

        lRow = _dv_Liste.Item(gri_Liste.CurrentRowIndex)
        lIdAffichage = CInt(lRow.Row.Item(_ColumnName_Code))
        ' Active modes are compared here to the id's plain text, whereas Affichage_Supprimer
        ' compares against the BuildKey form.
        lOrdreAffichage = CInt(lRow.Row.Item("ORDRE"))

        'Test si l'affichage est en cours
        Dim lCleAffichage As String
        For Each lCleAffichage In _ListeAffichagesActifs
            If lCleAffichage = lIdAffichage.ToString Then
                MessageBox.Show( _
                        _oBag.Local.GetText(CType(My.Resources.ID_RES, Integer), "_#2268", "Vous ne pouvez pas supprimer le mode d'affichage en cours.", New String() {}), _
                        Me.Text, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
                Return
            End If
        Next


        ' The status bar and saved flag are updated only when the delete went through.
        If Affichage_Supprimer(lIdAffichage) Then
            Formulaire_Raffraichir_Liste()
            _SaisieEnregistree = True
        End If

    End Sub

    Private Sub frmListeModesAffichage_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Repaints the owner form each time this list is activated.
        If Me.Owner IsNot Nothing Then Me.Owner.Refresh()
    End Sub

    Protected Overrides Sub Grille_Selection_Changed()
        MyBase.Grille_Selection_Changed()

        ' The current row index is read without a -1 check here.
        Dim lRow As DataRowView = _dv_Liste.Item(gri_Liste.CurrentRowIndex)
        Dim lIdAffichage As Integer = CInt(lRow.Row.Item(_ColumnName_Code))

        'Suppression interdite pour l'affichage standard
        ts_btn_Liste_Supprimer.Enabled = lIdAffichage <> eTypeDefaultModeAffichage.eAffichageDefaut
        ts_pop_Liste_Supprimer.Enabled = lIdAffichage <> eTypeDefaultModeAffichage.eAffichageDefaut

    End Sub


End Class
