' Manages the filter slots of a parameterised list form and turns them into the SQL that loads the
' list. Each slot is a VSFilterTextBox in _tab_txt_Filtre. Its Tag holds the field name taken from
' _dt_ChampRef, and its BoxText holds the typed or picked criterion. Fields are placed into slots
' either by the field picker or programmatically through Filtres_Remplir_Slot. Values come from
' typing, the generic code picker or the calendar picker. Liste_Charger_Dataset resets the primary
' and secondary filters, then builds them from the date restrictions, the options and every filled
' slot before calling Fill_Liste.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

Partial Public Class frmDetailListeParametrable
    Inherits frmDetailRoot

    ''' <summary>
    ''' Maps a field style to the grid column type; Combo is treated as an integer column, Boolean
    ''' as a list and Repere as a code, and any style not listed (including IdTiers) falls back to a
    ''' string column.
    ''' </summary>
    Public Function Convert_IdStyle_to_ColumnType(ByVal p_Id_Style As eSchemaStyleChampListe) As eTextBoxColumnType
        Select Case p_Id_Style
            Case eSchemaStyleChampListe.Seconde, eSchemaStyleChampListe.SmallDateTime
                Return eTextBoxColumnType.ColumnDate
            Case eSchemaStyleChampListe.Combo
                Return eTextBoxColumnType.ColumnInteger
            Case eSchemaStyleChampListe.Nbr
                Return eTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Numeric5dec
                Return eTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Numeric2dec
                Return eTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Numeric3dec
                Return eTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Percent
                Return eTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Money
                Return eTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Boolean
                Return eTextBoxColumnType.ColumnList
            Case eSchemaStyleChampListe.Repere
                Return eTextBoxColumnType.ColumnCode
            Case eSchemaStyleChampListe.CodeTemps
                Return eTextBoxColumnType.ColumnTime
            Case eSchemaStyleChampListe.Integer
                Return eTextBoxColumnType.ColumnInteger
            Case Else
                Return eTextBoxColumnType.ColumnString
        End Select
    End Function

    ''' <summary>
    ''' Filter-box counterpart of Convert_IdStyle_to_ColumnType, differing where filtering needs it:
    ''' Boolean gives ColumnBoolean, Repere is filtered as a number, and IdTiers gets ColumnId.
    ''' </summary>
    Public Function Convert_IdStyle_to_FilterColumnType(ByVal p_Id_Style As eSchemaStyleChampListe) As eFilterTextBoxColumnType
        Select Case p_Id_Style
            Case eSchemaStyleChampListe.Seconde, eSchemaStyleChampListe.SmallDateTime
                Return eFilterTextBoxColumnType.ColumnDate
            Case eSchemaStyleChampListe.Combo
                Return eFilterTextBoxColumnType.ColumnInteger
            Case eSchemaStyleChampListe.Nbr
                Return eFilterTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Numeric5dec
                Return eFilterTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Numeric2dec
                Return eFilterTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Numeric3dec
                Return eFilterTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Percent
                Return eFilterTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Money
                Return eFilterTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.Boolean
                Return eFilterTextBoxColumnType.ColumnBoolean
            Case eSchemaStyleChampListe.Repere
                Return eFilterTextBoxColumnType.ColumnNbr
            Case eSchemaStyleChampListe.IdTiers
                Return eFilterTextBoxColumnType.ColumnId
            Case eSchemaStyleChampListe.CodeTemps
                Return eFilterTextBoxColumnType.ColumnTime
            Case eSchemaStyleChampListe.Integer
                Return eFilterTextBoxColumnType.ColumnInteger
            Case Else
                Return eFilterTextBoxColumnType.ColumnString
        End Select
    End Function

    '---- Gestion des Filtres -------------------------------------------------------------------
    Private Sub Filtres_Ouvrir_Picker_Champ(ByVal p_Index As Integer)
        ' Opens the field picker as a modal dialog anchored on the slot's text box and, depending
        ' on the code returned, either frees the slot or binds the chosen field to it.
        Dim oPicker As New frmPickerTreeView(_oBag)
        Dim rect As Rectangle
        With oPicker
            rect = _tab_txt_Filtre(p_Index).RectangleToScreen(_tab_txt_Filtre(p_Index).ClientRectangle)
            ' Shifts the picker right by Width - BoxWidth so it opens at the edge of the box part
            ' rather than at the label.
            rect.X += _tab_txt_Filtre(p_Index).Width - _tab_txt_Filtre(p_Index).BoxWidth
            .Location = rect.Location
            .dt_Champ = _dt_ChampRef
            .dt_Groupe = _dt_Groupe
            .Flag_Picker_Filtre = True
            .Formulaire_Configurer(_oPlanning.Type_Planning)
            If .ShowDialog() = DialogResult.OK Then
                ' A returned code of "?" means the user asked to remove the field, so the slot is
                ' freed instead of being filled.
                If .Code_Choisi = "?" Then
                    Filtres_RAZ_Champ(_tab_txt_Filtre(p_Index))
                    Me.Select(True, True)
                Else
                    Filtres_Remplir_TextBox(p_Index, .Code_Choisi, "")
                    _tab_txt_Filtre(p_Index).Select()
                End If
            End If
            .Dispose()
        End With
        ' Layout and recalculation run even when the dialog was cancelled.
        Formulaire_Agencer()
        Formulaire_Demande_Recalcul()
    End Sub

    ''' <summary>
    ''' Returns a slot to the free state: clearing Tag is what lets the second pass of
    ''' Filtres_Remplir_Slot reuse it, and the buttons are reset to the same defaults
    ''' Filtres_Remplir_TextBox starts from.
    ''' </summary>
    Private Sub Filtres_RAZ_Champ(ByVal p_TextBox As VSFilterTextBox)
        p_TextBox.LabelText = ""
        p_TextBox.BoxText = ""
        p_TextBox.Tag = ""
        p_TextBox.LbtnVisible = True
        p_TextBox.RbtnVisible = False
        Formulaire_Agencer()
        Formulaire_Demande_Recalcul()
    End Sub

    ''' <summary>
    ''' Clears only the criterion and keeps the field bound, so under the third pass of
    ''' Filtres_Remplir_Slot the slot counts as replaceable but under the second it does not count
    ''' as free.
    ''' </summary>
    Private Sub Filtres_RAZ_Valeur(ByVal p_TextBox As VSFilterTextBox)
        p_TextBox.BoxText = ""
        Formulaire_Agencer()
        Formulaire_Demande_Recalcul()
    End Sub

    Private Sub Filtres_Remplir_ZoneDonnee_Forcee()
        ' The forced zone is looked up by its filter column rather than by field name; nothing is
        ' filled unless the field exists and allows filtering.
        Dim dr_champ As dsListeConfig.dtListeChampRow = _dt_ChampRef.FindByFilterColumn(_ZoneDonnee_Forcee.ColonneFiltre)
        If dr_champ IsNot Nothing AndAlso dr_champ.FilterEnabled Then
            Filtres_Remplir_Slot(dr_champ.FieldName, _Code_Force)
        End If
    End Sub
    ''' <summary>
    ''' Convenience overload for callers that do not need the previous value; the local variable
    ''' absorbs the ByRef output.
    ''' </summary>
    Private Function Filtres_Remplir_Slot(ByVal p_FieldName As String, ByVal p_New_Filter As String) As Boolean
        Dim pp_Old_Filter As String = ""
        Return Filtres_Remplir_Slot(p_FieldName, pp_Old_Filter, p_New_Filter)
    End Function
    ''' <summary>
    ''' Places p_New_Filter on a slot in three passes: the slot already bound to the field, then the
    ''' first unbound slot, then the last slot (searched from index 9 down) whose value is empty,
    ''' which is rebound to the new field. Returns False only when every pass fails.
    ''' </summary>
    Private Function Filtres_Remplir_Slot(ByVal p_FieldName As String, ByRef p_Old_Filter As String, ByRef p_New_Filter As String) As Boolean
        Dim flag_do_filterautomaticallysetting As Boolean = False
        ' p_Old_Filter only receives a value in the first pass; in every other case the caller
        ' gets an empty string.
        p_Old_Filter = ""
        ' An empty field name is reported as success without touching any slot.
        If String.IsNullOrEmpty(p_FieldName) Then Return True
        '---- rechercher si le champ est déjà positionné sur un slot de filtre
        For I As Integer = 0 To _ctMaxFiltres
            ' Example: if slot 3 already carries this field with "<100", p_Old_Filter becomes
            ' "<100" and only the value is replaced, so the field never appears in two slots.
            If Not String.IsNullOrEmpty(_tab_txt_Filtre(I).Tag) AndAlso _tab_txt_Filtre(I).Tag = p_FieldName Then
                p_Old_Filter = _tab_txt_Filtre(I).BoxText
                Filtres_Remplir_FilterTextBox_Valeur(I, p_New_Filter)
                flag_do_filterautomaticallysetting = True
                Exit For
            End If
        Next

        If flag_do_filterautomaticallysetting = False Then '---- Si l'attribut n'est pas déjà affecté à un filtre, tenter une affectation automatique
            '---- rechercher un slot libre pour affecter le champ dans ce filtre
            For I As Integer = 0 To _ctMaxFiltres
                ' A slot with an empty Tag has no field bound; Filtres_Remplir_TextBox binds the
                ' field and sets the value in one step.
                If String.IsNullOrEmpty(_tab_txt_Filtre(I).Tag) Then
                    Filtres_Remplir_TextBox(I, p_FieldName, p_New_Filter)
                    flag_do_filterautomaticallysetting = True
                    Exit For
                End If
            Next
        End If

        ' Every slot is bound, so a slot that is bound but has no criterion is sacrificed;
        ' scanning from the bottom leaves the upper slots, usually the first ones set, in place.
        If flag_do_filterautomaticallysetting = False Then '---- Si tous les slots de filtre sont déjà occupés
            '---- déplacement automatique du champ à un nouvel emplacement de filtre
            '---- rechercher un slot libre en partant du bas de la liste
            For I As Integer = 9 To 0 Step -1
                If String.IsNullOrEmpty(_tab_txt_Filtre(I).BoxText) Then
                    Filtres_Remplir_TextBox(I, p_FieldName, p_New_Filter)
                    flag_do_filterautomaticallysetting = True
                    Exit For
                End If
            Next
        End If

        Return flag_do_filterautomaticallysetting
    End Function
    Private Sub Filtres_Remplir_TextBox(ByVal p_Index As Integer, ByVal p_FieldName As String, ByVal p_New_Filter As String)
        ' The row is looked up by the field name passed in; when it is missing or not filterable,
        ' the slot is left untouched.
        Dim dr_champ As dsListeConfig.dtListeChampRow = _dt_ChampRef.Rows.Find(p_FieldName)
        If dr_champ IsNot Nothing AndAlso dr_champ.FilterEnabled Then
            With _tab_txt_Filtre(p_Index)
                .Tag = p_FieldName
                .BoxText = ""
                .SQLDateFormat = ""
                .LbtnVisible = True
                .RbtnVisible = False
                ' ColumnType must be set before Filtres_Remplir_FilterTextBox_Valeur, because that
                ' method decides how to write the value from it.
                .ColumnType = Convert_IdStyle_to_FilterColumnType(dr_champ.id_Style)
                .LabelText = dr_champ.LongName
                ' The right-hand button opens the value picker: it is always shown for dates and
                ' booleans, but for pickers and combos only when a join table exists and the
                ' picker is enabled.
                Select Case dr_champ.id_Style
                    Case eSchemaStyleChampListe.Seconde, eSchemaStyleChampListe.SmallDateTime, eSchemaStyleChampListe.Boolean
                        .RbtnVisible = True
                    Case eSchemaStyleChampListe.PickerGeneriqueRepere, eSchemaStyleChampListe.Combo
                        .RbtnVisible = Not String.IsNullOrEmpty(dr_champ.JoinTable) AndAlso dr_champ.PickerEnabled
                End Select
                Filtres_Remplir_FilterTextBox_Valeur(p_Index, p_New_Filter)
            End With
        ElseIf p_New_Filter.Length > 0 Then
            ' The warning is shown only when a value was actually requested for a field that
            ' cannot be used; binding a bare field fails silently.
            Dim l_titre As String = _oLocal.GetText(My.Resources.ID_RES, "_#1656", "Ouverture d'une liste")
            Dim l_msg As String = ""
            l_msg = _oLocal.GetText(My.Resources.ID_RES, "_#1658", _
            "La donnée '%1'%/n'est pas disponible.%/Un filtre de sélection sur cette donnée a été ignoré.", p_FieldName)
            MessageBox.Show(Me, l_msg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Writes a value into a bound slot; only boolean slots translate it, and every other type
    ''' receives the text unchanged.
    ''' </summary>
    Private Sub Filtres_Remplir_FilterTextBox_Valeur(ByVal p_Index As Integer, ByVal p_New_Filter As String)
        With _tab_txt_Filtre(p_Index)
            If .ColumnType = eFilterTextBoxColumnType.ColumnInteger Then
                .BoxText = p_New_Filter
            ElseIf .ColumnType = eFilterTextBoxColumnType.ColumnBoolean Then
                ' "0" and "1" become the localised NON and OUI, the same texts the boolean picker
                ' list offers, so preset and picked values look alike; any other text is kept as
                ' is.
                If p_New_Filter = "0" Then
                    .BoxText = _oLocal.GetText(My.Resources.ID_RES, "_#1659", "NON")
                ElseIf p_New_Filter = "1" Then
                    .BoxText = _oLocal.GetText(My.Resources.ID_RES, "_#1660", "OUI")
                Else
                    .BoxText = p_New_Filter
                End If
            Else
                .BoxText = p_New_Filter
            End If
        End With
    End Sub
    ''' <summary>
    ''' Opens the value picker suited to the style of the field bound to the slot; unbound slots,
    ''' unknown fields and other styles do nothing.
    ''' </summary>
    Private Sub Filtres_Ouvrir_Picker_Valeur(ByVal p_IndexFiltre As Integer)
        Dim p_champ As String = ""
        Dim p_filtre_picker As String = ""
        Dim p_Flag_Multiselection As Boolean = False
        Dim p_NomTable As String = ""

        If String.IsNullOrEmpty(_tab_txt_Filtre(p_IndexFiltre).Tag) Then Exit Sub

        Dim dr_Champ As dsListeConfig.dtListeChampRow = _dt_ChampRef.FindByFieldName(_tab_txt_Filtre(p_IndexFiltre).Tag.ToString)
        If dr_Champ Is Nothing Then Exit Sub

        ' Booleans have no join table, so a pseudo table name is given to them so that the
        ' empty-table guard below does not reject them.
        If dr_Champ.id_Style = eSchemaStyleChampListe.Boolean Then
            p_NomTable = "boolean"
        Else
            p_NomTable = dr_Champ.JoinTable
        End If

        Select Case dr_Champ.id_Style
            Case eSchemaStyleChampListe.Seconde, eSchemaStyleChampListe.SmallDateTime
                Filtres_Ouvrir_Picker_Date(p_IndexFiltre)
            Case eSchemaStyleChampListe.PickerGeneriqueRepere, eSchemaStyleChampListe.Boolean, eSchemaStyleChampListe.Combo
                ' p_filtre_picker is still empty when it is passed, so the picker opens without a
                ' pre-filter.
                If String.IsNullOrEmpty(p_NomTable) Then Exit Sub
                Filtres_Ouvrir_Picker_Generique(_tab_txt_Filtre(p_IndexFiltre), dr_Champ, p_filtre_picker)
        End Select
    End Sub

    Private Sub Filtres_Ouvrir_Picker_Generique(ByVal p_TextBox As VSFilterTextBox, ByVal p_ChampRef As dsListeConfig.dtListeChampRow, ByVal p_filtre_picker As String)

        ' Does nothing until the form has finished loading.
        If Not _FormulaireCharge Then Exit Sub
        Dim oPicker As New frmPickerFiltreListeParam(_oBag, _oPlanning)
        Dim rect As Rectangle
        With oPicker
            .Nom_DataTable = p_ChampRef.JoinTable
            .FiltreGrille = p_filtre_picker
            .TextBox = p_TextBox
            ' Booleans use a locally built three-row list with single selection, and the code
            ' column is given zero width so only the label is seen.
            If p_ChampRef.id_Style = eSchemaStyleChampListe.Boolean Then
                Filtres_Remplir_Liste_CodeLibelle_Boolean(.ds_ListeCodes)
                .Nom_DataTable = "boolean"
                .SelectionMultiplePermise = False
                .SelectionLibelle = False
                .Largeur_Colonne_Code = 0
            Else
                ' The code list comes from _oListeParam for the join table and NumDonnee; when no
                ' dataset is produced, an error is shown and the picker is disposed before
                ' leaving.
                _oListeParam.Fill_Picker_CodeLibelle(p_ChampRef.JoinTable, p_ChampRef.NumDonnee, .ds_ListeCodes, .Tri)
                If .ds_ListeCodes Is Nothing Then
                    MessageBox.Show(Me, "Internal Error - Picker List not found", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    .Dispose()
                    Exit Sub
                End If
                ' An explicit join code column takes priority over the field's own code column.
                If p_ChampRef.JoinCodColumn.Length > 0 Then
                    .Nom_Colonne_Code = p_ChampRef.JoinCodColumn
                Else
                    .Nom_Colonne_Code = p_ChampRef.CodColumn
                End If
                .Nom_Colonne_Libelle = p_ChampRef.JoinDataColumn
                .NumDonnee = p_ChampRef.NumDonnee
                .SelectionMultiplePermise = True
                ' Fields whose lowercase name starts with "cod", "id" or "num_" select by code
                ' rather than label; for example "Num_Ordre" gives "num_ordre" and so selects by
                ' code.
                .SelectionLibelle = Not (p_ChampRef.FieldName.ToLower.StartsWith("cod") OrElse p_ChampRef.FieldName.ToLower.StartsWith("id") OrElse p_ChampRef.FieldName.ToLower.StartsWith("num_"))
            End If
            ' Because these are prefix tests, any name starting with "id" gets the identifier
            ' title, and "id"/"num_" names also get integer code-column typing.
            If p_ChampRef.FieldName.ToLower.StartsWith("id") Then .Titre_Colonne_Code = _oLocal.GetText(My.Resources.ID_RES, "_#1661", "Identifiant")
            If p_ChampRef.FieldName.ToLower.StartsWith("id") OrElse p_ChampRef.FieldName.ToLower.StartsWith("num_") Then .Type_Colonne_Code = eTextBoxColumnType.ColumnInteger
            rect = p_TextBox.RectangleToScreen(p_TextBox.ClientRectangle)
            rect.X += p_TextBox.Width - 16
            .Location = rect.Location
            .Formulaire_Configurer()
            If .ShowDialog() = DialogResult.OK Then
                Me.Select(True, True)
            End If
            .Dispose()
        End With
        ' The recalculation request follows the dialog whatever its result; the picker works on
        ' the text box it was handed.
        Formulaire_Demande_Recalcul()
    End Sub

    Private Sub Filtres_Ouvir_Fenetre_FiltreAvance()
    End Sub

    ''' <summary>
    ''' Replaces ds with a new dataset whose table "boolean" holds OUI, NON and a blank entry; code
    ''' and label are the same localised text, so the picker writes the visible word.
    ''' </summary>
    Private Sub Filtres_Remplir_Liste_CodeLibelle_Boolean(ByRef ds As DataSet)
        ds = New DataSet
        ds.Tables.Add("boolean")
        ds.Tables(0).Columns.Add("code")
        ds.Tables(0).Columns.Add("libelle")
        Dim dr As DataRow
        dr = ds.Tables(0).NewRow
        dr("code") = _oLocal.GetText(My.Resources.ID_RES, "_#1660", "OUI")
        dr("libelle") = _oLocal.GetText(My.Resources.ID_RES, "_#1660", "OUI")
        ds.Tables(0).Rows.Add(dr)
        dr = ds.Tables(0).NewRow
        dr("code") = _oLocal.GetText(My.Resources.ID_RES, "_#1659", "NON")
        dr("libelle") = _oLocal.GetText(My.Resources.ID_RES, "_#1659", "NON")
        ds.Tables(0).Rows.Add(dr)
        dr = ds.Tables(0).NewRow
        ' A single space is the code for "indifférent", the choice that leaves the boolean
        ' unconstrained.
        dr("code") = " "
        dr("libelle") = _oLocal.GetText(My.Resources.ID_RES, "_#1662", "indifférent")
        ds.Tables(0).Rows.Add(dr)
    End Sub

    Private Sub Filtres_Ouvrir_Picker_Date(ByVal p_IndexFiltre As Integer)
        Dim cal As New VSPickerCalendar
        cal.ButtonsVisible = False
        '---- placement de la fenetre à gauche et en face de la saisie
        Dim rect As Rectangle = _tab_txt_Filtre(p_IndexFiltre).RectangleToScreen(_tab_txt_Filtre(p_IndexFiltre).ClientRectangle)
        ' The calendar opens 16 pixels left of the slot's right edge, lined up with its button.
        rect.X += _tab_txt_Filtre(p_IndexFiltre).Width - 16
        cal.Location = rect.Location
        '---- affectation de la valeur actuelle
        If _tab_txt_Filtre(p_IndexFiltre).Text.Length = 0 Then
            ' An empty slot starts the calendar on today, and text that DateTime.Parse rejects
            ' also falls back to today rather than failing.
            cal.CurrentDate = Today
        Else
            Try
                cal.CurrentDate = DateTime.Parse(_tab_txt_Filtre(p_IndexFiltre).Text)
            Catch ex As Exception
                cal.CurrentDate = Today
            End Try
        End If
        Dim formatted_value As String = ""
        If cal.ShowDialog() = DialogResult.OK Then
            ' Text ending in ":" is kept as a prefix and the date is appended after it; otherwise
            ' the date replaces the content, and CStr formats it with the current culture.
            If _tab_txt_Filtre(p_IndexFiltre).Text.EndsWith(":") Then
                formatted_value = _tab_txt_Filtre(p_IndexFiltre).Text + CStr(cal.CurrentDate)
            Else
                formatted_value = CStr(cal.CurrentDate)
            End If
        End If
        cal.Dispose()

        ' A cancelled dialog leaves formatted_value empty, so the slot and the recalculation are
        ' skipped.
        If formatted_value.Length > 0 Then
            _tab_txt_Filtre(p_IndexFiltre).BoxText = formatted_value
            _tab_txt_Filtre(p_IndexFiltre).SelectionStart = formatted_value.Length
            Formulaire_Demande_Recalcul()
        End If

    End Sub

    ''' <summary>
    ''' Builds SQL for every slot that has both a field and a value, appending each one to
    ''' Filtre_Secondaire; returns False if any slot's syntax failed.
    ''' </summary>
    Private Function Filtres_Construire_SQL_Complet() As Boolean
        Dim dr_champ As dsListeConfig.dtListeChampRow
        Dim ret As Boolean = True

        For I As Integer = 0 To _ctMaxFiltres
            If Not String.IsNullOrEmpty(_tab_txt_Filtre(I).Tag) AndAlso Not String.IsNullOrEmpty(_tab_txt_Filtre(I).BoxText) Then
                dr_champ = _dt_ChampRef.FindByFieldName(_tab_txt_Filtre(I).Tag.ToString)
                ' The call comes before the non-short-circuit And, so later slots are still built
                ' after a failure; for example a result of False for slot 1 and True for slot 2
                ' gives False overall.
                If dr_champ IsNot Nothing Then ret = Filtres_Construire_SQL_TextBox(_tab_txt_Filtre(I), dr_champ) And ret
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Turns one slot into an SQL condition on the field's filter column, or on its field name when
    ''' none is set, and adds it with AND to the secondary filter.
    ''' </summary>
    Private Function Filtres_Construire_SQL_TextBox(ByVal p_FilterTextBox As VSFilterTextBox, ByVal p_ChampRef As dsListeConfig.dtListeChampRow) As Boolean
        Dim p_filtre As String
        Dim ret_Filtre_SQL As Boolean = True
        ' Marks the field as required by the query; Liste_Charger_Dataset clears these marks
        ' through ClearRequired before each load.
        p_ChampRef.Required = True
        If p_ChampRef.FilterColumn.Length > 0 Then
            p_FilterTextBox.ColumnName = p_ChampRef.FilterColumn
        Else
            p_FilterTextBox.ColumnName = p_ChampRef.FieldName
        End If
        p_FilterTextBox.ColumnType = Convert_IdStyle_to_FilterColumnType(p_ChampRef.id_Style)
        p_FilterTextBox.DefaultOperatorIsEqual = True
        p_FilterTextBox.Engine = eFilterTextBoxEngine.EngineSQL
        ' The keyword n_a, in any case, means IS NULL; "<>n_a" with any spacing, such as "<> N_A",
        ' means IS NOT NULL; neither goes through BuildFilter.
        If p_FilterTextBox.BoxText.ToLower() = "n_a" Then
            p_filtre = p_FilterTextBox.ColumnName + " IS NULL"
        ElseIf p_FilterTextBox.BoxText.ToLower().Replace(" ", "") = "<>n_a" Then
            p_filtre = p_FilterTextBox.ColumnName + " IS NOT NULL"
        Else
            ret_Filtre_SQL = p_FilterTextBox.BuildFilter()
            ' On a syntax error nothing is appended, and the False result reaches
            ' Filtres_Construire_SQL_Complet.
            If ret_Filtre_SQL = False Then Return ret_Filtre_SQL
            p_filtre = p_FilterTextBox.Filter
        End If
        '---- Cas des zones ou le calcul du {JoinTable}.{JoinDataColumn} recquiert une formule specifique au lieu de reporter le champ {JoinDataColumn} de la table {JoinTable}
        If Not String.IsNullOrEmpty(p_ChampRef.CalcExpression) Then
            ' Every occurrence of the column name in the built filter is replaced with the
            ' parenthesised expression; for example "x = 5" with expression a+b becomes "(a+b) =
            ' 5".
            p_filtre = p_filtre.Replace(p_FilterTextBox.ColumnName, "(" + p_ChampRef.CalcExpression + ")")
        End If
        SqlTools.addAnd(_oListeParam.Filtre_Secondaire, p_filtre)
        Return ret_Filtre_SQL
    End Function
    ''' <summary>
    ''' Reloads _ds_Liste by rebuilding every criterion in a fixed order: reset, empty-list guard,
    ''' date period, resources, options, last import, slot filters, sort, then the query itself.
    ''' </summary>
    Public Function Liste_Charger_Dataset(ByVal p_ChargerListeVide As Boolean, ByVal p_Demande_Requete As eDemandeRequeteSQL) As Boolean
        Dim l_titre As String
        Dim l_msg As String
        Dim ret As Boolean = True
        ' The required marks and both filters are reset first, so nothing from a previous load
        ' leaks into this one.
        _dt_ChampRef.ClearRequired()
        _oListeParam.Filtre_Primaire = ""
        _oListeParam.Filtre_Secondaire = ""

        '---- analyse des restrictions sur la date (restriction temporelle) ----
        If p_ChargerListeVide Then
            ' " 1=2 " is a condition that is never true, so the query returns the column structure
            ' with no rows.
            _oListeParam.Filtre_Primaire = " 1=2 "
        End If
        Liste_Calculer_Periode()

        ' When the resource restriction cannot be computed, required marks are cleared and the
        ' list is forced empty the same way.
        If Not Liste_Calculer_Ressources() Then
            _dt_ChampRef.ClearRequired()
            _oListeParam.Filtre_Primaire = " 1=2 "
        End If
        '---- lecture des options supplémentaires ----
        _oListeParam.Options = New claXMLListeParamTacheOptions
        ' Options are read into a fresh object each load; a hidden "to plan" setting overrides the
        ' option to include unplanned items.
        Selection_Enregistrer_Options(_oListeParam.Options)

        If _blnMasquerAPlanifier Then
            _oListeParam.Flag_Inclure_Non_Planifie = False
        Else
            _oListeParam.Flag_Inclure_Non_Planifie = _oListeParam.Options.Inclure_Non_Planifie
        End If

        Liste_Calculer_Dernier_Import()

        ' A filter syntax error empties the list; whatever secondary conditions were already added
        ' stay in Filtre_Secondaire, but the primary " 1=2 " wins.
        If Not Filtres_Construire_SQL_Complet() Then
            l_msg = _oLocal.GetText(My.Resources.ID_RES, "_#1663", "La syntaxe d'une des expressions dans les filtres de l'onglet 'Sélection' est incorrecte.")
            l_titre = Me.Text
            MessageBox.Show(Me, l_msg, l_titre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            _dt_ChampRef.ClearRequired()
            _oListeParam.Filtre_Primaire = " 1=2 "
        End If
        Options_Require_SQL_Sort()

        ' ret starts True and only the Catch below sets it False, so Fill_Liste is always
        ' attempted.
        If ret Then
            Try
                _oListeParam.Fill_Liste(_ds_Liste, _dt_ChampRef, eDemandeRequeteSQL.Datas)
            Catch ex As Exception
                l_msg = _oLocal.GetText(My.Resources.ID_RES, "_#1664", "Echec de la lecture des données : ") + Environment.NewLine + ex.Message
                MessageBox.Show(Me, l_msg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ret = False
            End Try
            ' Accepting changes marks the loaded rows as unchanged, so they are not reported as
            ' edits later.
            _ds_Liste.AcceptChanges()
        End If

        ' The loaded flag is set even when reading failed; the caller must test the return value.
        _Flag_DatasetListeCharge = True

        Return ret
    End Function

    ''' <summary>
    ''' Computes the date window from the "before" and "after" controls and stores it in
    ''' Restriction_Date_Debut and Restriction_Date_Fin; an unchecked side stays open at MinValue or
    ''' MaxValue.
    ''' </summary>
    Private Sub Liste_Calculer_Periode()
        Dim iNumJour As Integer
        Dim date_min, date_max As Date
        '---- restriction par date avant (passé) ----
        iNumJour = txt_Rest_Avant_Periode.GetIntegerValue
        ' Index 1 counts back in weeks from the start of the current week, index 2 in months from
        ' the start of the month, and any other index in days from today; for example 2 weeks
        ' gives the first day of the week minus 14 days.
        If chk_Rest_Avant.Checked Then
            '---- casse la restriction en fonction de la valeur sélectionnée dans la liste ----
            If rad_Rest_Avant_Date.Checked Then
                '--- par date fixe
                If dat_Rest_Avant.IsNullDate Then
                    date_min = DateTime.MinValue
                Else
                    date_min = dat_Rest_Avant.BoxDate
                End If
            Else
                '--- par période
                Select Case cbo_Rest_Avant_Periode.SelectedIndex
                    Case 1 '---- semaine
                        date_min = DateTimeTools.GetFirstDayOfWeek(Today)
                        date_min = date_min.AddDays(-iNumJour * 7)
                    Case 2 '---- mois
                        date_min = DateTimeTools.GetFirstDayOfMonth(Today)
                        date_min = date_min.AddMonths(-iNumJour)
                    Case Else '---- jour
                        date_min = Today.AddDays(-iNumJour)
                End Select
            End If
        Else
            date_min = DateTime.MinValue
        End If
        '---- restriction par date après (futur) ----
        iNumJour = txt_Rest_Apres_Periode.GetIntegerValue + 1
        ' The after count is one more than entered, so whole periods are included; for example 0
        ' days gives tomorrow at midnight, covering all of today, and 0 weeks gives the first day
        ' of next week.
        If chk_Rest_Apres.Checked Then
            '---- casse la restriction en fonction de la valeur sélectionnée dans la liste ----
            If rad_Rest_Apres_Date.Checked Then
                '--- par date fixe
                If dat_Rest_Apres.IsNullDate Then
                    date_max = DateTime.MaxValue
                Else
                    ' A fixed end date gets one extra second so that entries stamped at 00:00:01
                    ' on that day are still included.
                    date_max = dat_Rest_Apres.BoxDate
                    '---- On rajoute 1 seconde à la date FIN, afin d'inclure dans la date de fin tous les jours fériés qui sont timés à 00:00:01 le jour de la date de fin ----
                    date_max = date_max.AddSeconds(1)
                End If
            Else
                '--- par période
                Select Case cbo_Rest_Apres_Periode.SelectedIndex
                    Case 1 '---- semaine
                        date_max = DateTimeTools.GetFirstDayOfWeek(Today)
                        date_max = date_max.AddDays(iNumJour * 7)
                    Case 2 '---- mois
                        date_max = DateTimeTools.GetFirstDayOfMonth(Today)
                        date_max = date_max.AddMonths(iNumJour)
                    Case Else '---- jour
                        date_max = Today.AddDays(iNumJour)
                End Select
            End If
        Else
            date_max = DateTime.MaxValue
        End If
        '---- Corrige les dates en fonction de l'horizon temporel de l'affichage ---
        If _oAffichageActif IsNot Nothing AndAlso _oAffichageActif.Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_AVANT Then
            ' When the active display enables its temporal filters, each bound is combined with
            ' the display horizon through GetMaxDate or GetMinDate.
            date_min = DateTimeTools.GetMaxDate(date_min, _oAffichageActif.DateDebutHorizon)
        End If
        If _oAffichageActif IsNot Nothing AndAlso _oAffichageActif.Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_APRES Then
            date_max = DateTimeTools.GetMinDate(date_max, _oAffichageActif.DateFinHorizon)
        End If

        ' These two bounds are read by the query built in Liste_Charger_Dataset.
        _oListeParam.Restriction_Date_Debut = date_min
        _oListeParam.Restriction_Date_Fin = date_max
    End Sub

End Class
