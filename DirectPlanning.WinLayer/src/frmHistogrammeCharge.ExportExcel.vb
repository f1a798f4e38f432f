' Exports the form's load figures to a new Excel workbook through late-bound COM automation.
' Exporter_Excel attaches to a running Excel or starts one, then builds a list of resource rows
' according to p_selection (0, 1 or 2). For each resource it runs
' Diagramme_Calculer_Charge_Ressource twice and writes one sheet row per date with group,
' resource, date, capacity, charge, availability and the second calculation's charge. Progress is
' reported through _oBag.Progression, which is stopped on every exit path, and Excel is left
' visible with the workbook open and its COM references released.
#Region "Imports"

Imports DirectPlanning.DPAppData
Imports CalreVo.Kernel
Imports System.Globalization
Imports DirectPlanning.WinLayer.Ressource.ChargeCalendairePeriodes
Imports DirectPlanning.WinLayer.Ressource
Imports CalreVo.VSClasses.Model

#End Region

Partial Public Class frmHistogrammeCharge
    Inherits System.Windows.Forms.Form

#Region "Export Excel"

    ''' <summary>
    ''' p_echelle is handed unchanged to f_Set_Dates_Debut_Fin and to the charge calculation.
    ''' p_selection picks the resource source: 2 takes the selected resources, 1 takes every
    ''' resource of the selected groups, and 0 takes every resource of every group. Any other value
    ''' leaves the list empty, so only the header row is written.
    ''' </summary>
    Private Sub Exporter_Excel(ByVal p_echelle As Integer, ByVal p_selection As Integer)

        Dim ExcelApp As Object = Nothing
        Dim ExcelBook As Object = Nothing
        Dim ExcelSheet As Object = Nothing

        Dim t_Ressources_list As New Collection

        Dim t_index_code_ressource As String = Nothing
        Dim t_code_ressource As String
        Dim t_code_groupe As String
        Dim t_dat_debut As Date
        Dim t_dat_fin As Date
        Dim i As Integer
        Dim t_txt As String
        Dim t_message_erreur As String
        Dim t_ligne As Integer
        Dim t_ligne_range As String
        Dim t_index As Integer
        Dim t_RowRange As Object = Nothing
        Dim t_lig_deb_groupe As Integer = 1
        Dim t_compteur_traitement As Integer = 0
        Dim t_separateur_decimal As String
        Dim t_format_nombre_capacite As String

        Dim t_format_pourcentage As String
        Dim t_code_groupe_ressource As String
        Dim t_code_ressource_tab As String
        Dim t_RowGroupe As dsGroupeRessource.GROUPE_RESSOURCERow
        Dim t_RowRessource As dsRessource.RESSOURCERow

        'mettre "," pour un code controle windows francais
        t_separateur_decimal = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        ' Number formats are built from the current culture's decimal separator because
        ' NumberFormatLocal reads them in Excel's local syntax. With "," the capacity format
        ' becomes "0,00".
        t_format_nombre_capacite = "0" & t_separateur_decimal & "00"
        t_format_pourcentage = "0" & t_separateur_decimal & "0" & "%"

        Me.Cursor = Cursors.WaitCursor

        ' The arrays start with one element and are filled per resource by
        ' Diagramme_Calculer_Charge_Ressource. The write loop sizes itself on t_TabDate, so the
        ' charge, availability and reduced-charge arrays must be at least as long.
        Dim t_TabDate(0) As Date
        Dim t_TabCharge(0) As Double
        Dim t_TabDispo(0) As Double
        Dim t_TabLibelles(0) As String
        Dim t_TabChargeRedu(0) As Double
        Dim t_TabDispoRedu(0) As Double

        _oBag.Progression.Titre = _oLocal.GetText(My.Resources.ID_RES, "_#0929", "Export Excel")
        _oBag.Progression.EtatText = _oLocal.GetText(My.Resources.ID_RES, "_#0914", "Etat")
        _oBag.Progression.ModifierProgression1(0, _oLocal.GetText(My.Resources.ID_RES, "_#2080", "Initialisation de l'export"))

        Try
            ' GetObject with no path reuses a running Excel. Only if that fails is a new instance
            ' created.
            ExcelApp = GetObject(, "Excel.Application")
        Catch ex As Exception
            Try
                ExcelApp = CreateObject("Excel.Application")
            Catch ex2 As Exception
                ' If both attempts fail, the method leaves here, before the Try/Finally below. The
                ' cursor and progression are reset by hand because Finally will not run.
                Me.Cursor = Cursors.Default
                _oBag.Progression.Stop()
                t_message_erreur = _oLocal.GetText(My.Resources.ID_RES, "_#0929", "Export Excel")
                t_txt = _oLocal.GetText(My.Resources.ID_RES, "_#0930", "Impossible de lancer le programme '%1'", "Excel")
                MsgBox(t_txt, MsgBoxStyle.Critical, t_message_erreur)
                Exit Sub
            End Try
        End Try

        Try
            'ouverture d'une fennetre Excel
            ExcelApp.visible = False
            ExcelApp.ScreenUpdating = False
            ExcelBook = ExcelApp.Workbooks.Add
            ExcelSheet = ExcelBook.Worksheets(1)

            ' In service mode, the group and resource column headings come from the registry.
            ' Otherwise they are the localized "Section" and "Machine" texts.
            If _oPlanning.Mode_Service Then
                t_code_ressource_tab = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressource, eSousChapitreSysRegistre_General.Affichage, eCleSysRegistre_Ressource.LibelleService)
                t_code_groupe_ressource = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressource, eSousChapitreSysRegistre_General.Affichage, eCleSysRegistre_Ressource.LibelleGroupeService)
            Else
                t_code_ressource_tab = _oBag.Local.GetText(My.Resources.ID_RES, "_#1327", "Machine")
                t_code_groupe_ressource = _oBag.Local.GetText(My.Resources.ID_RES, "_#0087", "Section")
            End If

            'initialisation en dur de l'enetete des Colonnes
            ExcelSheet.Cells(1, 1).value = t_code_groupe_ressource
            ExcelSheet.Cells(1, 2).value = _oLocal.GetText(My.Resources.ID_RES, "_#0931", "Libellé")
            ExcelSheet.Cells(1, 3).value = t_code_ressource_tab
            ExcelSheet.Cells(1, 4).value = _oLocal.GetText(My.Resources.ID_RES, "_#0931", "Libellé")
            ExcelSheet.Cells(1, 5).value = _oLocal.GetText(My.Resources.ID_RES, "_#0932", "Date")
            ExcelSheet.Cells(1, 6).value = _oLocal.GetText(My.Resources.ID_RES, "_#0933", "Capacité")
            ExcelSheet.Cells(1, 7).value = _oLocal.GetText(My.Resources.ID_RES, "_#0934", "Charge")
            ExcelSheet.Cells(1, 8).value = _oLocal.GetText(My.Resources.ID_RES, "_#0935", "Disponibilité")
            ExcelSheet.Cells(1, 9).value = _oLocal.GetText(My.Resources.ID_RES, "_#0936", "Charge à planifier")

            ' The picker values are stripped of their time part, then passed with the scale to
            ' f_Set_Dates_Debut_Fin before any calculation uses them.
            t_dat_debut = dat_debut.Value.Date
            t_dat_fin = dat_fin.Value.Date
            f_Set_Dates_Debut_Fin(p_echelle, t_dat_debut, t_dat_fin)

            If (p_selection = 2) Then

                'tri des ressources
                Dim t_sortedList As New SortedList(Of Tuple(Of Integer, String, Integer, String), String)
                ' SortedList.Add throws on a duplicate key. The outer Catch then reports an export
                ' failure, and the same happens if a selected code has no matching row.
                For Each t_code_ressource In trv_Ressource.Ressource_SelectedList
                    t_RowRessource = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(t_code_ressource)
                    ' The key is the group ORDRE and code, then the resource ORDRE and code, so the
                    ' list is sorted by group and then by resource.
                    t_sortedList.Add(Tuple.Create(t_RowRessource.GROUPE_RESSOURCERow.ORDRE, t_RowRessource.GROUPE_RESSOURCERow.COD_GROUPE_RESSOURCE, t_RowRessource.ORDRE, t_RowRessource.COD_RESSOURCE), t_RowRessource.COD_RESSOURCE)
                Next

                'ajout des ressources dans la collection
                For Each t_code_ressource In t_sortedList.Values
                    ' Each row is looked up again from the sorted codes, so the collection order
                    ' follows the tuple key rather than the tree's selection order.
                    t_RowRessource = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(t_code_ressource)
                    t_Ressources_list.Add(t_RowRessource, Nothing, Nothing, Nothing)
                Next

            End If

            'sélection des ressources triées par groupe
            If (p_selection = 1) Then
                ' Groups are keyed by ORDRE alone. Two selected groups sharing an ORDRE make Add
                ' throw, and the whole export stops with the error message.
                Dim t_GroupesDic = New SortedList(Of Integer, String)

                For Each t_code_groupe In trv_Ressource.Groupe_SelectedList
                    t_RowGroupe = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(t_code_groupe)
                    t_GroupesDic.Add(t_RowGroupe.ORDRE, t_RowGroupe.COD_GROUPE_RESSOURCE)
                Next
                For Each t_code_groupe In t_GroupesDic.Values
                    t_RowGroupe = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(t_code_groupe)
                    Dim t_strfilter As String
                    Dim t_RowsRessources() As dsRessource.RESSOURCERow
                    t_strfilter = _oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & " = " & SqlTools.PrepareString(t_RowGroupe.COD_GROUPE_RESSOURCE)
                    ' Inside a group, resources are sorted by their ORDRE column.
                    t_RowsRessources = _oPlanning.dsRessource.RESSOURCE.Select(t_strfilter, "ORDRE")
                    For Each t_RowRessource In t_RowsRessources
                        If t_RowRessource.RowState <> DataRowState.Deleted Then
                            t_Ressources_list.Add(t_RowRessource, Nothing, Nothing, Nothing)
                        End If
                    Next
                Next

            End If

            'sélection des ressources de facon non triée
            If (p_selection = 0) Then
                Dim t_strfilterGroupe As String
                t_strfilterGroupe = ""
                Dim t_RowsGroupes() As dsGroupeRessource.GROUPE_RESSOURCERow
                ' An empty filter selects every group, taken in ORDRE order. Resources inside each
                ' group are taken without a sort argument, so they come in the order Select
                ' returns them.
                t_RowsGroupes = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.Select(t_strfilterGroupe, "ORDRE")
                For Each t_RowGroupe In t_RowsGroupes
                    If t_RowGroupe.RowState <> DataRowState.Deleted Then
                        Dim t_strfilter As String
                        Dim t_RowsRessources() As dsRessource.RESSOURCERow
                        t_strfilter = _oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & " = " & SqlTools.PrepareString(t_RowGroupe.COD_GROUPE_RESSOURCE)
                        t_RowsRessources = _oPlanning.dsRessource.RESSOURCE.Select(t_strfilter)
                        For Each t_RowRessource In t_RowsRessources
                            If t_RowRessource.RowState <> DataRowState.Deleted Then
                                t_Ressources_list.Add(t_RowRessource, Nothing, Nothing, Nothing)
                            End If
                        Next
                    End If

                Next

            End If

            'parcours de la collection
            'stockage résultat dans un tableau en commencant à la ligne 2
            i = 2

            For Each t_RowRessource In t_Ressources_list

                ' The percentage is computed before the counter is incremented. With 4 resources
                ' the bar shows 0, 25, 50 and 75, then 100 at finalisation. With no resources the
                ' loop body never runs, so there is no division by zero.
                _oBag.Progression.ModifierProgression1((t_compteur_traitement / t_Ressources_list.Count) * 100, _oLocal.GetText(My.Resources.ID_RES, "_#0937", "Traitement de") & " " & t_RowRessource.LIB_RESSOURCE)
                t_compteur_traitement += 1
                Diagramme_Calculer_Charge_Ressource(t_RowRessource, t_dat_debut, t_dat_fin, p_echelle, t_TabDate, t_TabCharge, t_TabDispo, t_TabLibelles, False)
                ' The second call shares t_TabDate with the first, passes Nothing for labels and
                ' True as last argument, and fills the arrays behind the "Charge à planifier"
                ' column.
                Diagramme_Calculer_Charge_Ressource(t_RowRessource, t_dat_debut, t_dat_fin, p_echelle, t_TabDate, t_TabChargeRedu, t_TabDispoRedu, Nothing, True)

                'si premiere itetaion ou si premier passage dans un nv groupe ressource : récupération des infos du groupe ressource
                'affichage des infos du Groupe Ressource
                t_RowGroupe = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(t_RowRessource.COD_GROUPE_RESSOURCE)

                ' Each resource takes t_TabDate.Length rows starting at row i. With 5 dates, the
                ' first resource fills rows 2 to 6 and i ends at 7.
                For t_index = 0 To t_TabDate.Length - 1
                    ExcelSheet.Cells(i, 1).value = t_RowGroupe.COD_GROUPE_RESSOURCE
                    ExcelSheet.Cells(i, 2).value = t_RowGroupe.LIB_GROUPE_RESSOURCE

                    ExcelSheet.Cells(i, 3).value = t_RowRessource.COD_RESSOURCE
                    ExcelSheet.Cells(i, 4).value = t_RowRessource.LIB_RESSOURCE

                    ExcelSheet.Cells(i, 5).value = t_TabDate(t_index)

                    ' Capacity is not stored; it is rebuilt as availability plus charge. For
                    ' example, 3.5 available plus 4.5 charged gives 8,00.
                    ExcelSheet.Cells(i, 6).value = t_TabDispo(t_index) + t_TabCharge(t_index)
                    ExcelSheet.Cells(i, 6).NumberFormatlocal = t_format_nombre_capacite

                    ExcelSheet.Cells(i, 7).value = t_TabCharge(t_index)
                    ExcelSheet.Cells(i, 7).NumberFormatlocal = t_format_nombre_capacite


                    ExcelSheet.Cells(i, 8).value = t_TabDispo(t_index)
                    ExcelSheet.Cells(i, 8).NumberFormatlocal = t_format_nombre_capacite


                    ExcelSheet.Cells(i, 9).value = t_TabChargeRedu(t_index)
                    ExcelSheet.Cells(i, 9).NumberFormatlocal = t_format_nombre_capacite

                    i = i + 1
                Next

                ' The rows just written for this resource are bounded by i - t_TabDate.Length and
                ' i - 1. Border 8 gets weight 2 here, lighter than the weight 4 used for groups.
                t_ligne_range = ExcelTools.GetRangeText(i - t_TabDate.Length, 1, i - 1, 9)
                t_RowRange = ExcelSheet.range(t_ligne_range)
                t_RowRange.borders(8).linestyle = 1
                t_RowRange.borders(8).weight = 2

                ' t_index_code_ressource holds the previous resource's group code and starts as
                ' Nothing, so the first resource always enters this branch. On a group change, the
                ' range from t_lig_deb_groupe to the last written row gets the heavier border, and
                ' the group start moves to the current resource's first row.
                If (t_index_code_ressource <> t_RowRessource.COD_GROUPE_RESSOURCE) Then
                    t_ligne_range = ExcelTools.GetRangeText(t_lig_deb_groupe, 1, i - 1, 9)
                    t_RowRange = ExcelSheet.range(t_ligne_range)
                    t_RowRange.borders(8).linestyle = 1
                    t_RowRange.borders(8).weight = 4
                    t_lig_deb_groupe = i - t_TabDate.Length
                End If
                t_index_code_ressource = t_RowRessource.COD_GROUPE_RESSOURCE

            Next

            _oBag.Progression.ModifierProgression1(100, _oLocal.GetText(My.Resources.ID_RES, "_#2081", "Finalisation"))
            ' After the loop, the range from the last recorded group start to the last data row
            ' gets the heavy border. If nothing was exported, this range is the header row.
            t_ligne_range = ExcelTools.GetRangeText(t_lig_deb_groupe, 1, i - 1, 9)
            t_RowRange = ExcelSheet.range(t_ligne_range)
            t_RowRange.borders(8).linestyle = 1
            t_RowRange.borders(8).weight = 4

            ' Columns are auto-fitted only after all values are in, so widths reflect the longest
            ' content.
            For t_ligne = 1 To 9
                ExcelSheet.Cells(1, t_ligne).EntireColumn.AutoFit()
            Next

        Catch ex As Exception

            ' Any failure after Excel is obtained, including missing rows or duplicate sort keys,
            ' ends up here. Rows already written stay in the workbook.
            t_message_erreur = _oLocal.GetText(My.Resources.ID_RES, "_#0929", "Export Excel")
            t_txt = _oLocal.GetText(My.Resources.ID_RES, "_#0938", "Impossible d'exporter sous '%1'", "Excel")
            MsgBox(t_txt, MsgBoxStyle.Critical, t_message_erreur)

        Finally

            Try
                ' Errors while restoring Excel's display are swallowed, so the COM releases,
                ' cursor reset and progression stop below still run. A window state of -4140 is
                ' switched to -4143.
                ExcelApp.visible = True
                ExcelApp.ScreenUpdating = True
                If ExcelApp.WindowState = -4140 Then ExcelApp.WindowState = -4143
            Catch ex2 As Exception
                'sinon laisse l'application sans changer l'état
            End Try

            ' References are released sheet first, then workbook, then application. Excel is not
            ' closed, so the new workbook stays open for the user.
            If Not ExcelSheet Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(ExcelSheet) Then
                Runtime.InteropServices.Marshal.ReleaseComObject(ExcelSheet)
                ExcelSheet = Nothing
            End If
            If Not ExcelBook Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(ExcelBook) Then
                Runtime.InteropServices.Marshal.ReleaseComObject(ExcelBook)
                ExcelBook = Nothing
            End If
            If Not ExcelApp Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(ExcelApp) Then
                Runtime.InteropServices.Marshal.ReleaseComObject(ExcelApp)
                ExcelApp = Nothing
            End If
            Me.Cursor = Cursors.Default

            _oBag.Progression.Stop()

        End Try

    End Sub

#End Region

End Class
