' Shows the configurable lists in a read-only grid sorted by their order column, with a filter
' bar, a row count in the status bar and toolbar buttons to create, duplicate, modify and delete
' lists. Formulaire_Configurer runs the setup in a fixed order: it localizes the texts, builds the
' grid and its DataView, refreshes the status bar and applies the filter, and only then sets
' _FormulaireCharge so that later filter changes are re-applied. Creating, viewing, modifying and
' duplicating all go through one frmDetailListeParametrable held in
' frmMain.DefInstance.frmListeTaches, which is shown modally and then disposed. Deletion asks for
' confirmation and is then delegated to claAppListeParamTache, and every successful save or delete
' sets _SaisieEnregistree.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

Imports DirectPlanning.WinLayer.My.Resources

Public Class frmListeListesParametrables
    Inherits DirectPlanning.WinLayer.frmListeRoot

    ''' <summary>
    ''' Created only by the two-argument constructor, so it stays Nothing when the parameterless
    ''' constructor is used.
    ''' </summary>
    Private _oPalette As claPaletteDP
    ''' <summary>
    ''' Handed to each detail form opened by Action_Nouveau and Action_Modifier.
    ''' </summary>
    Private _oAffichageActif As claGanttAffichage
    ''' <summary>
    ''' Base filter that Grille_Filtrer_Liste combines with the filter bar's expression;
    ''' Formulaire_Configurer empties it, so only the filter bar's expression applies.
    ''' </summary>
    Private _FiltreListe As String
    ''' <summary>
    ''' Set in ListeParametrable_Init_Grille, so the grid must be initialized before Action_Modifier
    ''' or Action_Supprimer reads the selected list's id through this column name.
    ''' </summary>
    Private _ColumnName_Code As String                      ' Nom du champ des codes des listes

#Region "Propriétés"

    ' Gestion de l'affichage actif
    Public Property AffichageActif() As claGanttAffichage
        Get
            Return _oAffichageActif
        End Get
        Set(value As claGanttAffichage)
            _oAffichageActif = value
        End Set
    End Property
#End Region

#Region "Initialisation"
    ''' <summary>
    ''' Parameterless constructor: no bag or planning is passed to the base form and no palette is
    ''' created.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The bag and planning go to the base form, and the list data, the rights mode and the detail
    ''' forms all use them later.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As claAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)

        InitializeComponent()   ' Obligatoire

        ' Instanciations et/ou personnalisations supplémentaires
        _oPalette = New claPaletteDP
    End Sub

    ' Paramétrage de l'écran
    Public Overloads Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        ' The base configuration runs first, before this form builds its own grid and view.
        MyBase.Formulaire_Configurer(p_Mode)

        _FiltreListe = String.Empty
        Me.grf_Liste.Visible = False                            ' Pour éviter les scintillements

        Formulaire_Localiser()

        ' Must come before the status refresh and the filter, because it creates _dv_Liste, which
        ' both of them read.
        Formulaire_Liste_Charger()
        Formulaire_Raffraichir_Liste()
        ' This runs while _FormulaireCharge is still False, so any FilterChanged raised during
        ' loading is ignored and the filter is applied once, here.
        Grille_Filtrer_Liste()

        ' From this point on, grf_Liste_FilterChanged re-applies the filter whenever the filter
        ' bar changes.
        _FormulaireCharge = True                                ' Formulaire chargé et prêt
        Return True
    End Function

    ' Rafraichissement des éléments de la barre de status
    ' Entrées :
    ' Sorties :
    Private Sub Formulaire_Raffraichir_Barre_Status()

        ' Personnalisation du libellé de la barre de status
        If _dv_Liste.Count > 1 Then
            ' _dv_Liste.Count counts only the rows that pass RowFilter, so this is the number of
            ' visible rows; for example 1234 rows are shown as "1,234", or with the separator of
            ' the current culture.
            bar_Status_pan_0.Text = _oLocal.GetText(ID_RES, "_#2792", "%1 éléments trouvés", _dv_Liste.Count.ToString("#,###"))     ' n rows found
        ElseIf _dv_Liste.Count = 1 Then
            bar_Status_pan_0.Text = _oLocal.GetText(ID_RES, "_#2793", "1 élément trouvé")   ' 1 row found
        Else
            bar_Status_pan_0.Text = _oLocal.GetText(ID_RES, "_#2794", "Aucun élément trouvé")   ' No rows found
        End If
        ' The second panel is cleared every time.
        bar_Status_pan_1.Text = ""

    End Sub

#End Region

#Region "Implémentation du frmListeRoot"
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        Me.Text = _oLocal.GetText(ID_RES, "_#2639", "Listes paramétrables")     ' Listes paramétrables

        ts_btn_Liste_Nouveau.Text = _oLocal.GetText(ID_RES, "_#2258", "Nouvelle")          ' Nouvelle
        ts_btn_Liste_Nouveau.ToolTipText = _oLocal.GetText(ID_RES, "_#0974", "Nouvelle liste")       ' Nouvelle liste
        ts_btn_Liste_Dupliquer.ToolTipText = _oLocal.GetText(ID_RES, "_#2259", "Dupliquer la liste")  ' Dupliquer la liste paramétrable
        ts_btn_Liste_Modifier.ToolTipText = _oLocal.GetText(ID_RES, "_#2260", "Modifier la liste")  ' Modifier la liste param
        ts_btn_Liste_Supprimer.ToolTipText = _oLocal.GetText(ID_RES, "_#2261", "Supprimer la liste") ' Supprimer la liste param
    End Sub

    ' Initialisation de la liste : colonnes de la grille, requête de chargement de la grille
    ' Entrées :
    ' Sorties : 
    Protected Overrides Sub Formulaire_Liste_Charger()
        ' The grid is styled first so that _ColumnName_Code is known, then the view is bound, then
        ' the extra toolbar buttons are shown.
        ListeParametrable_Init_Grille()
        ListeParametrable_Charger_Liste()

        ListeParametrable_Ajouter_MenusBoutons()
    End Sub

    ' Rafraichissement du contenu de la liste : barre de status
    ' Entrées :
    ' Sorties : 
    Public Overrides Sub Formulaire_Raffraichir_Liste()
        Formulaire_Raffraichir_Barre_Status()
    End Sub
#End Region

#Region "Liste de sélection"
    ' Initialisation de la grille :  style, colonnes
    ' Entrées :
    ' Sorties :
    Private Sub ListeParametrable_Init_Grille()
        Dim _gts As New DataGridTableStyle
        ' With an upper bound of 1 the array holds two columns, indexes 0 and 1, which match the
        ' loop below.
        Dim _cts(1) As VSDataGridTextBoxColumn
        Dim _Col As Integer

        ' Colonnes
        For _Col = 0 To 1
            _cts(_Col) = New VSDataGridTextBoxColumn(_Col)
            AddHandler _cts(_Col).CellFormat, AddressOf Grille_FormatterCellules
        Next
        gri_Liste.TableStyles.Add(_gts)
        With _gts
            .GridColumnStyles.AddRange(_cts)
            .GridLineStyle = DataGridLineStyle.None
            ' The style is applied only because its MappingName equals the name of the table
            ' behind the bound DataView.
            .MappingName = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.TableName
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        ' #
        With _cts(0)
            .HeaderText = "#"
            .MappingName = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.ORDREColumn.ColumnName
            .Width = 35
            .ColumnType = eTextBoxColumnType.tctINTEGER
        End With
        ' Liste paramétrable
        With _cts(1)
            .HeaderText = _oLocal.GetText(ID_RES, "_#2795", "Liste paramétrable")
            .MappingName = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.LIB_LISTE_PARAMETRABLEColumn.ColumnName
            .Width = 150
            .Autosize = True
        End With
        gri_Liste.CalcAutosize()

        ' Récup des noms des colonnes
        _ColumnName_Code = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.ID_LISTE_PARAMETRABLEColumn.ColumnName

    End Sub

    Private Sub ListeParametrable_Ajouter_MenusBoutons()

        ' The buttons are only made visible here; gri_Liste_Selection_Change decides whether they
        ' are enabled.
        ts_btn_Liste_Down.Visible = True
        ts_btn_Liste_Up.Visible = True

    End Sub

    ' Initialisation de la liste : requête de chargement de la liste
    ' Entrées :
    ' Sorties :
    Private Sub ListeParametrable_Charger_Liste()
        ' A new view is built on every call and sorted by ORDRE, so grid row indexes follow that
        ' order and the actions use them as indexes into this view.
        _dv_Liste = New DataView
        With _dv_Liste
            .Table = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE
            .Sort = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.ORDREColumn.ColumnName
        End With

        ' An empty DataMember binds the grid to the view itself.
        gri_Liste.DataSource = _dv_Liste
        gri_Liste.DataMember = ""

        ' Connects the filter bar to the grid, and its expression is read back in
        ' Grille_Filtrer_Liste.
        grf_Liste.DataGrid = gri_Liste
    End Sub

    ''' <summary>
    ''' Returns True only when the user answers Yes and SupprimerListe succeeds; answering No
    ''' returns False without deleting, and a refusal shows the business layer's MessageRefus.
    ''' </summary>
    Private Function ListeParametrable_Supprimer(ByVal p_Id_Liste As Integer) As Boolean
        Dim _oRow As dsListeParametrable0.LISTE_PARAMETRABLERow
        ' validation
        _oRow = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.FindByID_LISTE_PARAMETRABLE(p_Id_Liste)
        Dim _Message As String = _oLocal.GetText(ID_RES, "_#2796", _
                                                 "êtes-vous sûr de vouloir supprimer la liste paramétrable '%1' ?", _
                                                 _oRow.LIB_LISTE_PARAMETRABLE)  ' "êtes-vous sûr de vouloir supprimer cette liste paramétrable ?"

        Dim _MsgCaption As String = _oLocal.GetText(ID_RES, "_#2797", "Suppression d'une liste paramétrable")
        ' The question uses the form title as its caption, while the refusal message below uses
        ' _MsgCaption.
        If MessageBox.Show(Me, _Message, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then Return False

        Dim _Liste As New claAppListeParamTache(_oBag, _oPlanning)
        If Not _Liste.SupprimerListe(p_Id_Liste) Then
            MessageBox.Show(Me, _Liste.MessageRefus, _MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function

    ' Affichage du grille : filtre
    ' Entrées :
    ' Sorties :
    Private Sub Grille_Filtrer_Liste()
        Dim _Filter As String = ""
        Dim _NoError As Boolean = True
        Dim _Message As String
        '
        Me.Cursor = Cursors.WaitCursor
        ' Rows are deselected before the row set changes under a new filter.
        gri_Liste.UnSelectAllRows()
        _Filter = _FiltreListe
        '
        If _NoError Then
            ' When the filter bar reports a syntax error, the view filter is cleared, all rows are
            ' shown and no message appears.
            If grf_Liste.SyntaxError Then
                _NoError = False
                _dv_Liste.RowFilter = ""
            Else
                ' Appends the filter bar's expression to the base filter in _Filter.
                SqlTools.addAnd(_Filter, grf_Liste.Filter)
            End If
        End If
        '
        If _NoError Then
            Try
                ' Makes filter comparisons ignore case, so 'abc' matches 'ABC'.
                _dv_Liste.Table.CaseSensitive = False
                ' An invalid expression throws here; the Catch clears the filter and warns the
                ' user.
                _dv_Liste.RowFilter = _Filter
            Catch
                ' La syntaxe d'un des filtres est incorrecte
                _dv_Liste.RowFilter = ""
                _Message = _oLocal.GetText(ID_RES, "_#0986", "La syntaxe d'une des expressions de filtrage est incorrecte.")    ' The syntax of one of the applicable filter expression is incorrect. Try to change it to work properly.
                MessageBox.Show(Me, _Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

        ' Rafraichissement de la barre de status 
        Formulaire_Raffraichir_Barre_Status()
        ' The first visible row is selected only if the filter left any rows.
        If _dv_Liste.Count > 0 Then
            gri_Liste.Select(0)
        End If
        '
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Grille_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)

        ' Called for each cell so that the grid applies its row colouring.
        gri_Liste.SetRowBrushes(e)

    End Sub
#End Region

#Region "Events"
    Private Sub gri_Liste_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.DoubleClick
        ' A double-click opens the detail form in modification mode, or read-only when the
        ' planning is in visualisation mode.
        Action_Modifier(False)
    End Sub

    Private Sub grf_Liste_FilterChanged() Handles grf_Liste.FilterChanged
        ' Ignores filter changes raised before the form has finished loading.
        If _FormulaireCharge Then Grille_Filtrer_Liste()
    End Sub

    Private Sub gri_Liste_Selection_Change() Handles gri_Liste.SelectionChanged
        ' A CurrentRowIndex of -1 means no row is selected, so every list action is disabled.
        If gri_Liste.CurrentRowIndex >= 0 Then
            ' Il y a au moins une liste de sélectionnée
            ' -----------------------------------------
            ' Modifier, supprimer, etc. la liste active
            If _dv_Liste.Table.Rows.Count > 1 Then
                ts_btn_Liste_Down.Enabled = True
                ts_btn_Liste_Up.Enabled = True
            Else
                ts_btn_Liste_Down.Enabled = False
                ts_btn_Liste_Up.Enabled = False
            End If
            ts_btn_Liste_Dupliquer.Enabled = True
            ts_btn_Liste_Modifier.Enabled = True
            ts_btn_Liste_Supprimer.Enabled = True
        Else
            ' Non : aucune liste sélectionnée
            ' ------------------------------
            ts_btn_Liste_Down.Enabled = False
            ts_btn_Liste_Up.Enabled = False
            ts_btn_Liste_Dupliquer.Enabled = False
            ts_btn_Liste_Modifier.Enabled = False
            ts_btn_Liste_Supprimer.Enabled = False
        End If
    End Sub
#End Region

#Region "Actions"
    Protected Overloads Overrides Sub Action_Nouveau()
        ' Any detail form still open is closed and disposed first, so frmMain holds only one
        ' instance.
        If frmMain.DefInstance.frmListeTaches IsNot Nothing Then
            frmMain.DefInstance.frmListeTaches.Close()
            frmMain.DefInstance.frmListeTaches.Dispose()
        End If
        frmMain.DefInstance.frmListeTaches = New frmDetailListeParametrable(_oBag, _oPlanning, Me)
        frmMain.DefInstance.frmListeTaches.StartPosition = FormStartPosition.CenterScreen
        frmMain.DefInstance.frmListeTaches.AffichageActif = _oAffichageActif
        frmMain.DefInstance.frmListeTaches.Portee_Forcee = ePorteeRessource.ALL_RES
        frmMain.DefInstance.frmListeTaches.Code_Force = ""

        ' The id -1 is passed because a new list has no existing row.
        If frmMain.DefInstance.frmListeTaches.Formulaire_Configurer(False, eModeSaisie.CREATION, False, False, -1) Then
            If frmMain.DefInstance.frmListeTaches.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                _SaisieEnregistree = True
            End If
        End If

        ' Button states are recomputed after the dialog closes, whatever its result.
        gri_Liste_Selection_Change()

        ' The dialog is disposed and its reference cleared whether or not it was configured or
        ' confirmed.
        frmMain.DefInstance.frmListeTaches.Dispose()
        frmMain.DefInstance.frmListeTaches = Nothing
    End Sub

    ' Modification ou duplication de la liste
    ' Entrées : mode duplication ou non
    ' Sorties :
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean)
        ' Without a selected row there is nothing to open.
        If gri_Liste.CurrentRowIndex = -1 Then Exit Sub
        '
        Dim _ViewRow As DataRowView
        Dim _Id As Integer
        Dim _Mode As eModeSaisie
        '
        ' Récupération du mode (visualisation, modification ou duplication)
        If _oPlanning.ModeSaisie = eModeSaisie.VISUALISATION Then
            _Mode = eModeSaisie.VISUALISATION
        ElseIf p_Dupliquer Then
            _Mode = eModeSaisie.DUPLICATION
        Else
            _Mode = eModeSaisie.MODIFICATION
        End If

        ' Récupération de l'élément à afficher ou du modèle à dupliquer
        _ViewRow = _dv_Liste(gri_Liste.CurrentRowIndex)
        _Id = CInt(_ViewRow.Row.Item(_ColumnName_Code))

        If frmMain.DefInstance.frmListeTaches IsNot Nothing Then
            frmMain.DefInstance.frmListeTaches.Close()
            frmMain.DefInstance.frmListeTaches.Dispose()
        End If
        frmMain.DefInstance.frmListeTaches = New frmDetailListeParametrable(_oBag, _oPlanning, Me)
        frmMain.DefInstance.frmListeTaches.StartPosition = FormStartPosition.CenterScreen
        frmMain.DefInstance.frmListeTaches.AffichageActif = _oAffichageActif
        frmMain.DefInstance.frmListeTaches.Portee_Forcee = ePorteeRessource.ALL_RES
        frmMain.DefInstance.frmListeTaches.Code_Force = ""

        ' The same dialog is reused for view, modify and duplicate; only the mode and the source
        ' id differ.
        If frmMain.DefInstance.frmListeTaches.Formulaire_Configurer(False, _Mode, False, False, _Id) Then
            If frmMain.DefInstance.frmListeTaches.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                _SaisieEnregistree = True
            End If
        End If

        frmMain.DefInstance.frmListeTaches.Dispose()
        frmMain.DefInstance.frmListeTaches = Nothing
    End Sub

    ' Suppression de la liste
    ' Entrées :
    ' Sorties :
    Protected Overrides Sub Action_Supprimer()
        If gri_Liste.CurrentRowIndex = -1 Then Exit Sub
        '
        Dim _ViewRow As DataRowView
        Dim _Id As Integer
        Dim _Ord As Integer
        '
        ' Récupération de l'élément à supprimer
        _ViewRow = _dv_Liste(gri_Liste.CurrentRowIndex)
        _Id = CInt(_ViewRow.Row.Item(_ColumnName_Code))
        _Ord = CInt(_ViewRow.Row.Item("ORDRE"))
        ' Suppresion 
        If ListeParametrable_Supprimer(_Id) Then
            ' La suppression est effective 
            Formulaire_Raffraichir_Liste()
            _SaisieEnregistree = True
        End If
        '
        gri_Liste_Selection_Change()
    End Sub

#End Region

#Region "Form"
    Private Sub frmListeListesParametrables_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The owner form is repainted each time this form is activated.
        If Me.Owner IsNot Nothing Then Me.Owner.Refresh()
    End Sub
#End Region

End Class
