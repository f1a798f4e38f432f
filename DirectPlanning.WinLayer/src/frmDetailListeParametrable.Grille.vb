' Builds, rebuilds and filters the result grid of a configurable task list. Grille_Charger and
' Grille_Reorganiser follow the same sequence. They remember the current task, save the column
' layout into _dt_ChampRef and replace the dataset with an empty "dt_liste" table. They load it
' through Liste_Charger_Dataset, rebuild one column style per checked field and format those
' columns in saved order. Finally they rebind the grid to _dv_Liste, restore the per-column filter
' texts, and filter, sort and reselect. _dt_ChampRef is the shared state: its Order, Width,
' FilterText and Checked values carry the layout from one rebuild to the next. The
' Liste_Calculer_* helpers fill the resource and task lists of _oListeParam, and append " 1=2 " to
' its primary filter when nothing can match.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

Partial Public Class frmDetailListeParametrable
    Inherits DirectPlanning.WinLayer.frmDetailRoot

#Region "Liste - Calculer listes ressources"
    ''' <summary>
    ''' Returns False only when the resource restriction is checked and nothing is selected in the
    ''' tree, after showing an error. When checked, the result is the tree selection intersected
    ''' with the display restriction list, or the whole selection when that list is empty. Example:
    ''' selection {A,B} and restriction {B,C} give {B}. When unchecked, the restriction list is
    ''' copied as is.
    ''' </summary>
    Private Function Liste_Calculer_Ressources() As Boolean
        ' Both lists are recreated on each call, so values from an earlier computation never
        ' accumulate.
        _oListeParam.Liste_Groupes_Ressource = New List(Of String)
        _oListeParam.Liste_Ressources = New List(Of String)
        Dim l_Msg As String
        Dim l_Titre As String
        ' Groups are always copied from the display restriction, whatever the checkbox state.
        For Each l_Groupe As String In _list_Rest_Affichage_Groupe
            _oListeParam.Liste_Groupes_Ressource.Add(l_Groupe)
        Next
        If chk_Rest_Ressource.Checked = True Then
            If tvw_Ressources.Ressource_SelectedList.Count = 0 Then
                ' Only the message wording depends on the planning type; Individu plannings speak
                ' of machines.
                If _oPlanning.Type_Planning = eTypePlanning.Individu Then
                    l_Msg = _oLocal.GetText(My.Resources.ID_RES, "_#1665", "Veuillez choisir au moins une machine.")
                Else
                    l_Msg = _oLocal.GetText(My.Resources.ID_RES, "_#1666", "Veuillez choisir au moins une ressource.")
                End If
                l_Titre = Me.Text
                MessageBox.Show(Me, l_Msg, l_Titre, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                ' An empty restriction list is treated as no restriction, so every selected
                ' resource is kept.
                If _list_Rest_Affichage_Ressource.Count = 0 Then
                    For Each l_Ressource As Object In tvw_Ressources.Ressource_SelectedList
                        _oListeParam.Liste_Ressources.Add(l_Ressource)
                    Next
                Else
                    For Each l_Ressource As Object In tvw_Ressources.Ressource_SelectedList
                        If _list_Rest_Affichage_Ressource.Contains(l_Ressource) = True Then
                            _oListeParam.Liste_Ressources.Add(l_Ressource)
                        End If
                    Next
                    ' The selection and the restriction have no resource in common, for example
                    ' {A} against {C}. An always-false condition is added so the primary filter
                    ' matches no row.
                    If _oListeParam.Liste_Ressources.Count = 0 Then
                        SqlTools.addAnd(_oListeParam.Filtre_Primaire, " 1=2 ")
                    End If
                End If
            End If
        Else
            ' With the checkbox off, the restriction list is used as is and may be empty.
            For Each l_Ressource As String In _list_Rest_Affichage_Ressource
                _oListeParam.Liste_Ressources.Add(l_Ressource)
            Next
        End If
        Return True
    End Function
#End Region

#Region "Liste - Calculer dernier import"
    ''' <summary>
    ''' Liste_Taches is filled only when chk_Uniq_Import is checked, and otherwise stays empty. With
    ''' the box checked but no last-import list on the main form (Nothing or zero items), the
    ''' primary filter is made always false so no task is listed.
    ''' </summary>
    Private Sub Liste_Calculer_Dernier_Import()
        _oListeParam.Liste_Taches = New List(Of Integer)
        Dim l_ItemEvidence As claItemEvidence
        If chk_Uniq_Import.Checked = True Then
            If frmMain.DefInstance.ListeTaches_DernierImport Is Nothing OrElse frmMain.DefInstance.ListeTaches_DernierImport.Count = 0 Then
                SqlTools.addAnd(_oListeParam.Filtre_Primaire, " 1=2 ")
            Else
                For Each l_ItemEvidence In frmMain.DefInstance.ListeTaches_DernierImport
                    _oListeParam.Liste_Taches.Add(l_ItemEvidence.Id_Tache)
                Next
            End If
        End If
    End Sub
#End Region

#Region "Retourne le DataRow de la tâche"
    ''' <summary>
    ''' Searches the underlying table rather than the view, so a row hidden by the current row
    ''' filter can still be returned. Returns Nothing whenever the view is empty, even if the table
    ''' holds rows.
    ''' </summary>
    Private Function Liste_Get_Row_by_Id_Tache(ByVal p_Id_Tache As Integer) As DataRow
        If _dv_Liste.Count = 0 Then
            Return Nothing
        Else
            Dim l_RowList() As DataRow
            l_RowList = _ds_Liste.Tables(0).Select("ID_TACHE=" & p_Id_Tache)
            If l_RowList.Length > 0 Then
                Return l_RowList(0)
            Else
                Return Nothing
            End If
        End If
    End Function
#End Region

#Region "Grille - Initialiser"
    ''' <summary>
    ''' Read-only grid without row headers, with alternating light yellow rows and user-movable
    ''' columns.
    ''' </summary>
    Private Sub Grille_Initialiser()
        With gri_Liste
            .DataMember = ""
            .RowHeaderWidth = 16
            .ReadOnly = True
            .RowHeadersVisible = False
            .UseAlternateColor = True
            .AllowColumnMoving = True
            .AllowDrop = True
            .AlternatingBackColor = Color.LightYellow
            .CaptionText = ""
        End With
    End Sub
#End Region

#Region "Grille - Creer_TableStyle"
    ''' <summary>
    ''' Creates one blank column style per checked row of _dt_ChampRef. Mapping, header and format
    ''' are filled in afterwards by Grille_Generer_Colonnes, which addresses these styles by index.
    ''' The style maps to "dt_liste", the table name created by Grille_Creer_Dataset.
    ''' </summary>
    Private Sub Grille_Creer_TableStyle()
        Dim l_TableStyle As New DataGridTableStyle
        Dim l_ColStyle() As VSDataGridTextBoxColumn
        Dim l_i As Integer
        Dim l_nb_Col As Integer

        l_nb_Col = 0
        ' With no checked field the count is 0, so the ReDim below yields an empty array and
        ' AddRange is skipped.
        l_nb_Col = _dt_ChampRef.Compute("count(checked)", "checked=TRUE")
        ReDim l_ColStyle(l_nb_Col - 1)
        'Boucle sur les colonnes du recordset
        For l_i = 0 To l_nb_Col - 1 Step 1
            l_ColStyle(l_i) = New VSDataGridTextBoxColumn(l_i)
            ' Every column reports cell formatting and width changes back to this form.
            AddHandler l_ColStyle(l_i).CellFormat, AddressOf Grille_FormatterCellules
            AddHandler l_ColStyle(l_i).WidthChanged, AddressOf Grille_ColumnWidthChanged
        Next
        ' Cleared first so the grid holds a single style, which later code reaches as
        ' TableStyles(0).
        gri_Liste.TableStyles.Clear()
        With l_TableStyle
            If l_nb_Col > 0 Then
                .GridColumnStyles.AddRange(l_ColStyle)
            End If
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            .MappingName = "dt_liste"
            .ReadOnly = True
            .RowHeadersVisible = False
            .ColumnHeadersVisible = True
            .AllowSorting = True
            .GridLineStyle = DataGridLineStyle.Solid
        End With
        gri_Liste.TableStyles.Add(l_TableStyle)
    End Sub
#End Region

#Region "Grille - Get_Id_Tache_Courant"
    ''' <summary>
    ''' Returns -1 when there is no current row, or when the grid index is past the end of the view
    ''' (for example after the view shrank).
    ''' </summary>
    Private Function Grille_Get_Id_Tache_Courant() As Integer
        Dim l_RowView As DataRowView
        Dim l_DataRow As DataRow

        If gri_Liste.CurrentRowIndex = -1 _
                        OrElse gri_Liste.CurrentRowIndex > _dv_Liste.Count - 1 Then
            Return -1
        Else
            ' The index is taken in the view, so it follows the current sort and filter rather
            ' than table order.
            l_RowView = _dv_Liste.Item(gri_Liste.CurrentRowIndex)
            l_DataRow = l_RowView.Row
            Return l_DataRow.Item("ID_TACHE")
        End If
    End Function
#End Region

#Region "Grille - Selectionner l'Id_Tache"
    ''' <summary>
    ''' With one row, row 0 is selected whatever the id. With several rows, the row with the given
    ''' id is searched and row 0 is the fallback. With no row, nothing is selected.
    ''' </summary>
    Private Sub Grille_Selectionner_Id_Tache(ByVal p_Id_Tache As Integer)
        If _dv_Liste.Count = 1 Then
            gri_Liste.Select(0)
        ElseIf _dv_Liste.Count > 1 Then
            Dim l_i As Integer
            Dim l_Trouve As Boolean
            l_Trouve = False
            ' An id of -1, as returned when there was no current row, skips the search and falls
            ' back to row 0.
            If p_Id_Tache > -1 Then
                For l_i = 0 To _dv_Liste.Count - 1
                    If _dv_Liste.Item(l_i).Item("ID_TACHE") = p_Id_Tache Then
                        gri_Liste.Select(l_i)
                        l_Trouve = True
                        Exit For
                    End If
                Next
            End If
            If l_Trouve = False Then
                gri_Liste.Select(0)
            End If
        End If
    End Sub
#End Region

#Region "Grille - Charger"
    ''' <summary>
    ''' Full reload of the list. Nothing happens when form validation fails. When p_ChargerListeVide
    ''' is True, the grid is still rebuilt but the criteria tab is shown instead of the results.
    ''' </summary>
    Private Sub Grille_Charger(Optional ByVal p_ChargerListeVide As Boolean = False)
        Dim l_Id_Tache As Integer

        If Formulaire_Controler_Saisie() = False Then
            Return
        End If
        lbl_Compteur.Text = ""
        Cursor = Cursors.WaitCursor
        _oBag.Progression.Titre = _Lib_Fenetre
        _oBag.Progression.Start()
        _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#1667", "Calcul en cours"))
        ' Lets the progress window paint before the long computation starts.
        Application.DoEvents()
        ' Read before Grille_Creer_Dataset replaces _dv_Liste, since the id is looked up in the
        ' current view.
        l_Id_Tache = Grille_Get_Id_Tache_Courant()
        Grille_Creer_Dataset()
        ' On a failed load the cursor, counter and progress window are reset. The grid then keeps
        ' its previous table style.
        If Liste_Charger_Dataset(p_ChargerListeVide, eDemandeRequeteSQL.Non) = False Then
            lbl_Compteur.Text = ""
            Cursor = Cursors.Default
            _oBag.Progression.Stop()
            Return
        End If
        ' The old table style is still attached here, so the user's column order, widths and
        ' filter texts are saved before it is replaced.
        Grille_Memoriser_Colonnes()
        ' Unbound while the table style is rebuilt, then bound to the new view.
        gri_Liste.DataSource = Nothing
        Grille_Creer_TableStyle()
        Grille_Generer_Colonnes()
        gri_Liste.DataSource = _dv_Liste
        ' The filter and sum bars are attached to the grid again after rebinding.
        grf_Liste.DataGrid = gri_Liste
        grs_Liste.DataGrid = gri_Liste
        ' Saved filter texts are put back into the filter bar before its filter expression is
        ' built and applied.
        Grille_Restaurer_Filtres()
        grf_Liste.BuildFilter()
        Grille_Filtrer_Liste()
        Grille_Selectionner_Id_Tache(l_Id_Tache)
        _Flag_RecalculerListe = False
        If p_ChargerListeVide = True Then
            ongr_Liste.SelectedTab = ong_Criteres
            lbl_Compteur.Text = ""
        Else
            ongr_Liste.SelectedTab = ong_Resultat
        End If
        Cursor = Cursors.Default
        _oBag.Progression.Stop()
    End Sub
#End Region

#Region "Grille - Generer_Colonnes"
    ''' <summary>
    ''' Maps the checked fields onto the column styles in two passes. The first pass walks Order 0,
    ''' 1, 2 and so on, and stops at the first value held by no row. Example: Orders 0 (checked), 1
    ''' (unchecked) and 2 (checked) fill columns 0 and 1, and the walk stops at 3. The second pass
    ''' appends checked rows still at Order -1, sorted by pickerposition, and writes their column
    ''' index back into Order.
    ''' </summary>
    Private Sub Grille_Generer_Colonnes()
        Dim l_dtListeChampRow As dsListeConfig.dtListeChampRow
        Dim l_i_order As Integer
        Dim l_i_col As Integer
        Dim l_exist As Boolean
        Dim l_col_dest As VSDataGridTextBoxColumn
        Dim l_View As System.Data.DataView
        Dim l_RowView As System.Data.DataRowView
        Dim l_dtListeChampRow_Pickerposition As dsListeConfig.dtListeChampRow

        l_exist = False
        l_View = New System.Data.DataView()
        'Boucle sur les colonnes du recordset
        If _ds_Liste Is Nothing OrElse _ds_Liste.Tables.Count = 0 Then
            System.Windows.Forms.MessageBox.Show(Me, "Internal Error - the list dataset is empty", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        l_i_order = -1
        l_i_col = -1
        Do
            l_i_order += 1
            l_exist = False
            For Each l_dtListeChampRow In _dt_ChampRef.Rows()
                If l_dtListeChampRow.Order = l_i_order Then
                    l_exist = True
                    If l_dtListeChampRow.Checked = True Then
                        l_i_col += 1
                        ' Column indexes run in step with the checked rows, which matches the
                        ' number of styles created by Grille_Creer_TableStyle.
                        l_col_dest = gri_Liste.TableStyles(0).GridColumnStyles(l_i_col)
                        Grille_Formatter_Colonne(l_col_dest, l_dtListeChampRow)
                    End If
                    Exit For
                End If
            Next
        Loop While l_exist

        l_View.Table = _dt_ChampRef
        ' Checked fields not placed by the first pass are those without a saved position, such as
        ' fields just ticked in the picker.
        l_View.RowFilter = "order=-1 AND checked=TRUE"
        l_View.Sort = "pickerposition"
        For Each l_RowView In l_View
            l_dtListeChampRow_Pickerposition = l_RowView.Row
            l_i_col += 1
            l_dtListeChampRow_Pickerposition.Order = l_i_col
            l_col_dest = gri_Liste.TableStyles(0).GridColumnStyles(l_i_col)
            Grille_Formatter_Colonne(l_col_dest, l_dtListeChampRow_Pickerposition)
        Next
    End Sub
#End Region

#Region "Grille - Creer_Dataset"
    ''' <summary>
    ''' Creates a fresh dataset holding a single empty "dt_liste" table, plus a new view on it. The
    ''' loaded flag is cleared.
    ''' </summary>
    Private Sub Grille_Creer_Dataset()
        _ds_Liste = New DataSet()
        _ds_Liste.Tables.Add(New DataTable("dt_liste"))
        _dv_Liste = New DataView()
        _dv_Liste.Table = _ds_Liste.Tables(0)
        _Flag_DatasetListeCharge = False
    End Sub
#End Region

#Region "Grille - Formatter_Colonne"
    ''' <summary>
    ''' Configures one column from its field definition. If the field is missing from the loaded
    ''' table, an error is shown and the column is left blank. The format, unit, decimals and zero
    ''' display depend on id_Style.
    ''' </summary>
    Private Sub Grille_Formatter_Colonne(ByVal p_Col As VSDataGridTextBoxColumn,
                                         ByVal p_Row As dsListeConfig.dtListeChampRow)
        Dim l_RowView As System.Data.DataRowView
        Dim l_Unite_Mesure_Filtre As String
        Dim col As VSDataGridTextBoxColumn

        If _ds_Liste.Tables(0).Columns.Contains(p_Row.FieldName) = False Then
            System.Windows.Forms.MessageBox.Show(Me, "Internal Error - Column " & p_Row.FieldName & " not found in the list dataset", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        col = p_Col
        With col
            .HeaderText = p_Row.HeaderText
            .MappingName = p_Row.FieldName
            .Width = p_Row.Width
            .SumVisible = p_Row.SumVisible
            .ColumnType = Convert_IdStyle_to_ColumnType(p_Row.id_Style)

            Select Case p_Row.id_Style
                Case eSchemaStyleChampListe.SmallDateTime
                    .Format = "dd/MM/yyyy"
                    .MinDate = #12/31/1899#
                    .ExportFormat = _Format_Date_Tableur
                Case eSchemaStyleChampListe.Seconde
                    .Format = "dd/MM/yyyy HH:mm"
                    .MinDate = #12/31/1899#
                    .ExportFormat = _Format_Date_Tableur & " HH:mm"
                Case eSchemaStyleChampListe.Numerique
                    .TextAlignment = StringAlignment.Far
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.Affiche
                    ' In a plain numeric column whose field name ends with "_NS", zeros are
                    ' hidden.
                    If .MappingName.EndsWith("_NS") = True Then
                        .ZeroValue = eTextBoxZero.NonAffiche
                    End If
                Case eSchemaStyleChampListe.Numerique_decimal
                    .TextAlignment = StringAlignment.Far
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.Affiche
                Case eSchemaStyleChampListe.Volume
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "T"
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.Affiche
                Case eSchemaStyleChampListe.Poids
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "kg"
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.Affiche
                Case eSchemaStyleChampListe.Surface
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "m²"
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.Affiche
                Case eSchemaStyleChampListe.Pourcentage
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "%"
                    .DecimalDigits = p_Row.DecimalDigits
                    .ZeroValue = eTextBoxZero.Bloque
                Case eSchemaStyleChampListe.Numerique_Entier
                    .TextAlignment = StringAlignment.Far
                    .ZeroValue = eTextBoxZero.Affiche
                Case eSchemaStyleChampListe.Jour
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = _oLocal.GetText(My.Resources.ID_RES, "_#1668", "J")
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.Affiche
            End Select
        End With

        ' On ajoute la somme si l'unité d'oeuvre est identique pour tout le planning
        Select Case p_Row.FieldName.ToLower
            ' This runs before any row filter is applied to the new view, so every loaded row is
            ' compared. The first row's COD_UNITE_OEUVRE becomes the reference, and any different
            ' unit hides the column sum. Example: "KG","KG","M" hides the sum.
            Case "qte_prevue", "cadence_prevue", "qte_realisee", "cadence_realisee"
                l_Unite_Mesure_Filtre = ""
                For Each l_RowView In _dv_Liste
                    ' While the reference is still empty, for example because the first row had an
                    ' empty unit, the next row's unit becomes the reference.
                    If l_Unite_Mesure_Filtre.Length = 0 Then
                        l_Unite_Mesure_Filtre = l_RowView.Row.Item("COD_UNITE_OEUVRE")
                    Else
                        If l_Unite_Mesure_Filtre <> l_RowView.Row.Item("COD_UNITE_OEUVRE") Then
                            p_Col.SumVisible = False
                        End If
                    End If
                Next
        End Select
    End Sub
#End Region

#Region "Grille - Memoriser_Colonnes"
    ''' <summary>
    ''' Writes the current grid layout back into _dt_ChampRef. Every Order is first reset to -1.
    ''' Each shown column then gets its display index, width and filter text, so columns moved by
    ''' the user keep their place after the next rebuild. When the grid has no table style yet, the
    ''' stored layout is left untouched.
    ''' </summary>
    Private Sub Grille_Memoriser_Colonnes()
        Dim l_i As Integer
        Dim l_dtListeChampRow As dsListeConfig.dtListeChampRow
        Dim l_ColStyle As DataGridColumnStyle

        With _gri_Liste
            If .TableStyles.Count = 0 Then Return
            For Each l_dtListeChampRow In _dt_ChampRef.Rows()
                l_dtListeChampRow.Order = -1
            Next

            For l_i = 0 To .TableStyles.Item(0).GridColumnStyles.Count - 1
                l_ColStyle = .TableStyles.Item(0).GridColumnStyles.Item(l_i)
                l_dtListeChampRow = _dt_ChampRef.FindByFieldName(l_ColStyle.MappingName)
                If l_dtListeChampRow Is Nothing = False Then
                    l_dtListeChampRow.Order = l_i
                    l_dtListeChampRow.Width = l_ColStyle.Width
                    l_dtListeChampRow.FilterText = grf_Liste.FilterText(l_i)
                End If
            Next
        End With
    End Sub
#End Region

#Region "Grille - Restaurer_filtres"
    ''' <summary>
    ''' Puts saved filter texts back into the filter bar by column index. This needs the table style
    ''' that Grille_Creer_TableStyle builds before it in both callers.
    ''' </summary>
    Private Sub Grille_Restaurer_Filtres()
        Dim l_i As Integer
        Dim l_dtListeChampRow As dsListeConfig.dtListeChampRow
        Dim l_ColStyle As DataGridColumnStyle

        For l_i = 0 To _gri_Liste.TableStyles.Item(0).GridColumnStyles.Count - 1
            l_ColStyle = _gri_Liste.TableStyles.Item(0).GridColumnStyles.Item(l_i)
            l_dtListeChampRow = _dt_ChampRef.FindByFieldName(l_ColStyle.MappingName)
            If l_dtListeChampRow Is Nothing = False Then
                grf_Liste.SetFilterText(l_i, l_dtListeChampRow.FilterText)
            End If
        Next
    End Sub
#End Region

#Region "Grille - Filtrer_Liste"
    ''' <summary>
    ''' Applies the filter-bar expression to the view. It then sorts, recomputes sums and updates
    ''' the counter and buttons, and passes the visible tasks to the main form.
    ''' </summary>
    Private Sub Grille_Filtrer_Liste()
        Dim l_Sql As String = ""
        Dim l_FilterText As String
        Dim l_Msg As String
        Dim l_i_row As Integer
        Dim l_Titre As String
        Dim l_CodeSQL_Recalcul As String = ""
        Dim l_CodeSQL_Filtre As String = ""
        Dim l_status As Boolean

        l_FilterText = ""
        l_status = True

        Cursor = Cursors.WaitCursor

        ' Décocher toutes les lignes (au cas où)
        gri_Liste.UnSelectAllRows()

        ' Filtre personnalisé
        If l_status = True Then
            ' On a syntax error in the filter bar, the row filter is cleared and the list shows
            ' all rows.
            If grf_Liste.SyntaxError = True Then
                l_status = False
                _dv_Liste.RowFilter = ""
            Else
                SqlTools.addAnd(l_Sql, grf_Liste.Filter)
            End If
        End If

        If l_status = True Then
            Try
                _dv_Liste.RowStateFilter = DataViewRowState.CurrentRows
                ' Filter comparisons are made case-insensitive before the expression is applied.
                _dv_Liste.Table.CaseSensitive = False
                _dv_Liste.RowFilter = l_Sql
            Catch
                _dv_Liste.RowFilter = ""
                l_Msg = _oLocal.GetText(My.Resources.ID_RES, "_#0986", "La syntaxe d'une des expressions de filtrage est incorrecte.")
                l_Titre = Me.Text
                MessageBox.Show(Me, l_Msg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' The sort is applied even when filtering failed.
        _dv_Liste.Sort = Options_Construire_SQL_Sort()
        ' Sums are recomputed over the rows left after filtering.
        grs_Liste.Calculate()
        If _dv_Liste.Count > 1 Then
            lbl_Compteur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0387", "%1 tâches trouvées", _dv_Liste.Count)
        ElseIf _dv_Liste.Count = 1 Then
            lbl_Compteur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0987", "1 tâche trouvée")
        Else
            lbl_Compteur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0389", "Aucune tâche trouvée")
        End If

        ' The action buttons are usable only when at least one task is listed.
        If _dv_Liste.Count > 0 Then
            btn_MettreEnEvidence.Enabled = True
            btn_Filtrer.Enabled = True
            btn_Centrer.Enabled = True
            btn_Modifier.Enabled = True
            btn_Fermer.Enabled = True
        Else
            btn_MettreEnEvidence.Enabled = False
            btn_Filtrer.Enabled = False
            btn_Centrer.Enabled = False
            btn_Modifier.Enabled = False
            btn_Fermer.Enabled = False
        End If
        ' The row argument is 0 in search mode and 1 otherwise.
        If _Flag_ModeRecherche = True Then
            l_i_row = 0
        Else
            l_i_row = 1
        End If
        ' The main form receives the set of tasks currently visible.
        frmMain.DefInstance.Set_New_ListeTaches_RechercheCourante(Grille_To_Liste_ElementsEvidence(), l_i_row)
        _Flag_MettreEnEvidence = False
        _Flag_Filtrer = False
        Action_Node_MiseEnEvidence()
        Cursor = Cursors.Default
    End Sub
#End Region

#Region "Grille - Reorganiser"
    ''' <summary>
    ''' Rebuilds the grid after a column configuration change, always loading a non-empty list and
    ''' skipping form validation. Here the layout is saved before the dataset is replaced. The
    ''' filter and sum bars are refreshed rather than reattached.
    ''' </summary>
    Private Sub Grille_Reorganiser()
        Dim l_Id_Tache As Integer
        Dim l_Msg As String

        l_Msg = _oLocal.GetText(My.Resources.ID_RES, "_#1669", "Construction de la liste")
        lbl_Compteur.Text = ""
        Cursor = Cursors.WaitCursor
        _oBag.Progression.Titre = _Lib_Fenetre
        _oBag.Progression.Start()
        _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#1667", "Calcul en cours"))
        Application.DoEvents()
        l_Id_Tache = Grille_Get_Id_Tache_Courant()
        Grille_Memoriser_Colonnes()
        gri_Liste.DataSource = Nothing
        Grille_Creer_Dataset()
        If Liste_Charger_Dataset(False, eDemandeRequeteSQL.Non) = False Then
            lbl_Compteur.Text = ""
            Cursor = Cursors.Default
            _oBag.Progression.Stop()
            Return
        End If
        Grille_Creer_TableStyle()
        Grille_Generer_Colonnes()
        gri_Liste.DataSource = _dv_Liste
        grf_Liste.Refresh()
        grs_Liste.Refresh()
        Grille_Restaurer_Filtres()
        grf_Liste.BuildFilter()
        Grille_Filtrer_Liste()
        Grille_Selectionner_Id_Tache(l_Id_Tache)
        ongr_Liste.SelectedTab = ong_Resultat
        Cursor = Cursors.Default
        _oBag.Progression.Stop()
    End Sub
#End Region

#Region "Grille - To_Liste_ElementsEvidence"
    ''' <summary>
    ''' Returns the visible tasks as a set ordered by the OrderItemEvidence comparer, which decides
    ''' both the order and which items count as duplicates. The set is empty when the grid has no
    ''' current row.
    ''' </summary>
    Private Function Grille_To_Liste_ElementsEvidence() As SortedSet(Of claItemEvidence)
        Dim l_Liste_focusable As New SortedSet(Of claItemEvidence)(New OrderItemEvidence)
        Dim l_RowView As DataRowView
        Dim l_DataRow As DataRow

        If gri_Liste.CurrentRowIndex = -1 Then
            Return l_Liste_focusable
        Else
            For Each l_RowView In _dv_Liste
                l_DataRow = l_RowView.Row
                l_Liste_focusable.Add(New claItemEvidence(l_DataRow.Item("ID_TACHE"), l_DataRow.Item("DATE_DEBUT_TACHE")))
            Next
            Return l_Liste_focusable
        End If
    End Function
#End Region

#Region "FormatterCellules"
    ''' <summary>
    ''' Cell formatting is delegated to the grid's row brushes.
    ''' </summary>
    Private Sub Grille_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_Liste.SetRowBrushes(e)
    End Sub
#End Region

#Region "ColumnWidthChanged"
    ''' <summary>
    ''' Any column width change marks the form as needing a recalculation.
    ''' </summary>
    Private Sub Grille_ColumnWidthChanged(ByVal sender As Object, ByVal e As EventArgs)
        Formulaire_Demande_Recalcul()
    End Sub
#End Region


#Region "Grille - ColumnHeaderRightClick"
    ''' <summary>
    ''' Opens the field picker just above the grid at the clicked column, working on _dt_ChampRef
    ''' and _dt_Groupe. On OK the grid is rebuilt and a recalculation is requested.
    ''' </summary>
    Private Sub gri_ListeTache_ColumnHeaderRightClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.ColumnHeaderRightClick
        Dim l_form As frmPickerChampListe

        l_form = New frmPickerChampListe(_oBag)
        With l_form
            .Location = gri_Liste.PointToScreen(New Point(e.X, gri_Liste.Top - 4))
            .dt_Champ = _dt_ChampRef
            .dt_Groupe = _dt_Groupe
            .Formulaire_Configurer(_oPlanning.Type_Planning)

            If l_form.ShowDialog() = DialogResult.OK Then
                Grille_Reorganiser()
                Formulaire_Demande_Recalcul()
            End If
        End With
        ' The picker is disposed whatever the dialog result.
        l_form.Dispose()
    End Sub
#End Region

#Region "Grille - BackgroundRightClick"
    ''' <summary>
    ''' Same picker, opened at the click point. On OK the grid is rebuilt only once the list dataset
    ''' is loaded.
    ''' </summary>
    Private Sub gri_Liste_backgroundRightClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.BackgroundRightClick
        Dim l_form As frmPickerChampListe

        l_form = New frmPickerChampListe(_oBag)
        With l_form
            .Location = gri_Liste.PointToScreen(New Point(e.X, e.Y))
            .dt_Champ = _dt_ChampRef
            .dt_Groupe = _dt_Groupe
            .Formulaire_Configurer(_oPlanning.Type_Planning)
            If l_form.ShowDialog() = DialogResult.OK Then
                If _Flag_DatasetListeCharge = True Then
                    Grille_Reorganiser()
                    Formulaire_Demande_Recalcul()
                End If

            End If
        End With
        l_form.Dispose()
    End Sub
#End Region

#Region "Grille - DoubleClick"
    ''' <summary>
    ''' Opens the edit action for the current task, only once the list is loaded.
    ''' </summary>
    Private Sub gri_liste_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Liste.DoubleClick
        If _Flag_DatasetListeCharge = True Then
            Action_Node_Modifier()
        End If
    End Sub
#End Region

#Region "Grille - KeyDown"
    ''' <summary>
    ''' The Delete key removes one task, only once the list is loaded.
    ''' </summary>
    Private Sub gri_liste_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_Liste.KeyDown
        If e.KeyCode = Keys.Delete AndAlso _Flag_DatasetListeCharge = True Then
            Action_Node_Supprimer_1_Tache()
        End If
    End Sub
#End Region

End Class
