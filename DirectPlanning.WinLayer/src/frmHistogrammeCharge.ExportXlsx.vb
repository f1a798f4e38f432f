' Exports the per-period load figures of a set of resources to an .xlsx workbook. The user first
' picks the target file; the workbook then gets a title on row 1 and nine column headers on row 3.
' The resources are gathered into one ordered collection, by the mode given in p_selection. For
' each resource, Diagramme_Calculer_Charge_Ressource is called twice to fill the per-period
' arrays, and one row is written per period from row 4 on. Borders are drawn as the group changes,
' and the columns are then autofitted before the file is saved and closed. Cursor and progress
' state are restored in the Finally block.
Imports System.Timers
Imports System.Globalization
Imports DirectPlanning.AppLayer
Imports System.Windows.Forms.DataVisualization.Charting
Imports CalreVo.Kernel
Imports CalreVo.Kernel.ToolsCS
Imports RES = DirectPlanning.WinLayer.My.Resources.Resources


Partial Public Class frmHistogrammeCharge
    Inherits System.Windows.Forms.Form

    '****************************
    ' Déclaration des objets
    '****************************


    '**************************************************************************************
    ' Nom : Exporter_Excel_Xlsx
    ' Rôle : Appelée lors d'une demande d'exportation vers EXCEL
    '**************************************************************************************
    Private Sub Exporter_Excel_Xlsx(ByVal p_echelle As Integer, ByVal p_selection As Integer)

        ' Workbook writer; it needs Repertoire set before Nouveau creates the file, and
        ' Enregistrer must come before Fermer.
        Dim l_oExportExcel As New claExportExcelXlsx

        Dim l_DSDebutPeriode As Date
        Dim l_DSFinPeriode As Date
        ' Index of the current period inside l_Date and the parallel data arrays.
        Dim l_NbrPeriode As Integer

        Dim l_strTitreDuPoste As String 'nom du poste de travail ou de la machine
        Dim l_Ressource As dsRessource0.RESSOURCERow 'row affecté durant la boucle
        ' Resource rows in export order, whichever selection mode filled it; its Count drives the
        ' progress percentage.
        Dim l_dsRessource As New Collection
        Dim l_RessourceGroupe As dsGroupeRessource0.GROUPE_RESSOURCERow 'row affecté durant la boucle
        ' Group code of the previously written resource; it starts as Nothing so the first
        ' resource is handled as the start of a group.
        Dim l_oCodeGroupe As String = Nothing

        ' Data rows start at row 4, below the title on row 1 and the headers on row 3.
        Dim l_PositiontableauExcel As Integer

        Dim l_separator As String

        Dim l_indice As Integer = 0

        Dim l_Format As String
        Dim l_FormatPourcentage As String

        l_separator = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

        ' Two-decimal number format applied to the four numeric columns, 6 to 9.
        l_Format = "0.00"
        l_FormatPourcentage = "0.0%"

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim l_strLibelleLocalise As String

        Dim ROW_dsRessource_RESSOURCE() As dsRessource0.RESSOURCERow
        Dim ROW_dsGroupeRessource_GROUPE_RESSOURCE() As dsGroupeRessource0.GROUPE_RESSOURCERow

        Dim l_strFiltre As String

        ' These start with one element; the calculation routine is given them to fill, and the row
        ' loop takes its period count from l_Date.Length.
        Dim l_Date(0) As Date
        Dim l_DataQuantiteCharge(0) As Double ' pour les quantités positives
        Dim l_DataQuantiteConsomme(0) As Double 'pour les quantités consommées
        Dim l_arrstrSymbolEvent(0) As String
        Dim l_Capa(0) As Double
        Dim l_DataQuantiteFloating(0) As Double
        Dim l_DataQuantiteLatest(0) As Double

        Dim l_sfd As New SaveFileDialog
        Dim l_Ligne As Integer
        Dim l_strExtension As String
        Dim l_strTypeDescription As String
        Dim l_strCleLangue As String

        ' Column counter used only for autofitting columns 1 to 9.
        Dim l_Indicemajeur As Integer


        '********************************************************************************************************************
        ' Initialiser la feuille EXCEL
        '********************************************************************************************************************
        l_PositiontableauExcel = 4

        ' Extension, description and localisation key all come from the XLSX entry of
        ' eTypeExportFichier, so the dialog filter and the default file name agree.
        l_strExtension = claEnumAcces.GetAttribut_Source(eTypeExportFichier.XLSX)
        l_strTypeDescription = claEnumAcces.GetDescription(eTypeExportFichier.XLSX)
        l_strCleLangue = claEnumAcces.GetCodeLocalisation(eTypeExportFichier.XLSX)

        With l_sfd

            .Title = _oBag.Local.GetText(RES.ID_RES, "_#3144", "Exporter dans un fichier", New String() {})
            l_strTitreDuPoste = _oBag.Local.GetText(RES.ID_RES, "_#3249", "Export de la charge", New String() {})
            ' The localized export title is turned into a valid file name and given the .xlsx
            ' extension.
            .FileName = FileTools.Convert_String_to_FileName(l_strTitreDuPoste) & "." & l_strExtension
            .DefaultExt = l_strExtension
            ' Two filter entries, xlsx files then all files; FilterIndex 1 preselects the xlsx
            ' entry.
            .Filter = _oBag.Local.GetText(RES.ID_RES, l_strCleLangue, l_strTypeDescription, New String() {}) & _
            "|*." & l_strExtension & "|" & _oBag.Local.GetText(RES.ID_RES, "_#1309", "Tous les fichiers", New String() {}) & " (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True
            ' On cancel the cursor is reset here, because this exit comes before the Try whose
            ' Finally would otherwise do it, and no progress or workbook exists yet.
            If .ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

        End With

        ' The progress display starts at 0 and is stopped in the Finally block.
        With _oBag.Progression
            .Titre = _oLocal.GetText(RES.ID_RES, "_#0929", "Export Excel", New String() {})
            .EtatText = _oLocal.GetText(RES.ID_RES, "_#0914", "Etat", New String() {})
            .ModifierProgression1(0, _oLocal.GetText(RES.ID_RES, "_#2080", "Initialisation de l'export", New String() {}))
        End With

        Try

            ' The chosen path is split: the directory goes to Repertoire and the bare file name to
            ' Nouveau, with the export title as second argument.
            l_oExportExcel.Repertoire = System.IO.Path.GetDirectoryName(l_sfd.FileName)
            l_oExportExcel.Nouveau(System.IO.Path.GetFileName(l_sfd.FileName), _oBag.Local.GetText(RES.ID_RES, "_#3249", "Export de la charge", New String() {}))

            With l_oExportExcel
                ' Title text placed over columns 1 to 9 of row 1.
                .SetValeur(1, 1, 9, 1, _oBag.Local.GetText(RES.ID_RES, "_#3249", "Export de la charge", New String() {}))
            End With

            ' In service mode the headers of columns 1 and 3 are read from system registry values
            ' for resource and group; otherwise the localized Section and Machine labels are used.
            If _oPlanning.Mode_Service Then
                l_strTitreDuPoste = CType(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressource, _
                    eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.GROUPE_RESSOURCE), String)
                l_strLibelleLocalise = CType(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressource, _
                    eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.RESSOURCE), String)
            Else
                l_strTitreDuPoste = _oBag.Local.GetText(RES.ID_RES, "_#1327", "Machine", New String() {})
                l_strLibelleLocalise = _oBag.Local.GetText(RES.ID_RES, "_#0087", "Section", New String() {})
            End If

            ' Row 3 headers for the nine columns that each period row fills.
            l_oExportExcel.SetValeur(1, 3, l_strLibelleLocalise)
            l_oExportExcel.SetValeur(2, 3, _oLocal.GetText(RES.ID_RES, "_#0931", "Libellé", New String() {}))
            l_oExportExcel.SetValeur(3, 3, l_strTitreDuPoste)
            l_oExportExcel.SetValeur(4, 3, _oLocal.GetText(RES.ID_RES, "_#0931", "Libellé", New String() {}))
            l_oExportExcel.SetValeur(5, 3, _oLocal.GetText(RES.ID_RES, "_#0932", "Date", New String() {}))
            l_oExportExcel.SetValeur(6, 3, _oLocal.GetText(RES.ID_RES, "_#0933", "Capacité", New String() {}))
            l_oExportExcel.SetValeur(7, 3, _oLocal.GetText(RES.ID_RES, "_#0934", "Charge", New String() {}))
            l_oExportExcel.SetValeur(8, 3, _oLocal.GetText(RES.ID_RES, "_#0935", "Disponibilité", New String() {}))
            l_oExportExcel.SetValeur(9, 3, _oLocal.GetText(RES.ID_RES, "_#0936", "Charge à planifier", New String() {}))

            'Lancement du transfert vers Excel
            l_DSDebutPeriode = dat_debut.Value.Date
            l_DSFinPeriode = dat_fin.Value.Date

            ' Called with the scale and both bounds taken from the date pickers, before any
            ' calculation uses them.
            Call f_Set_Dates_Debut_Fin(p_echelle, l_DSDebutPeriode, l_DSFinPeriode)

            ' The three If blocks are independent: 2 exports selected resources, 1 exports
            ' selected groups, and 0 exports all groups. Any other value leaves the collection
            ' empty, so only the headers and the final border are written.
            If p_selection = 2 Then 'par ressource

                'affectation du code des ressources sélectionnées à un Collection
                Dim l_codressource As String
                ' The key holds both codes, so two distinct resources never collide on Add.
                Dim l_oSLressourceselectionnee As New SortedList(Of Tuple(Of Integer, String, Integer, String), String)

                For Each l_codressource In trv_Ressource.Ressource_SelectedList

                    ' If a selected code is not in the table, the lookup returns Nothing and the
                    ' next line raises an exception, which ends in the error message below.
                    l_Ressource = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_codressource)
                    ' The key is the group ORDRE and code, then the resource ORDRE and code, so the
                    ' list is sorted by group and then by resource.
                    l_oSLressourceselectionnee.Add(Tuple.Create(l_Ressource.GROUPE_RESSOURCERow.ORDRE, l_Ressource.GROUPE_RESSOURCERow.COD_GROUPE_RESSOURCE, l_Ressource.ORDRE, l_Ressource.COD_RESSOURCE), l_Ressource.COD_RESSOURCE)

                Next

                'Transfert de chaque ressources
                For Each l_codressource In l_oSLressourceselectionnee.Values
                    ' The rows are looked up again by code so that they are added in the sorted
                    ' order of the list values.
                    l_Ressource = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_codressource)
                    l_dsRessource.Add(l_Ressource)
                Next


            End If

            If p_selection = 1 Then 'par groupes  ressources

                'affectation du code des ressources sélectionnées à un Collection
                Dim l_CodeGroupe As String
                ' The key is the group ORDRE alone; two selected groups with the same ORDRE make
                ' Add throw, which aborts the export with the error message.
                Dim l_oSLgroupeselectionnee As New SortedList(Of Integer, String)

                For Each l_CodeGroupe In trv_Ressource.Groupe_SelectedList

                    l_RessourceGroupe = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(l_CodeGroupe)
                    l_oSLgroupeselectionnee.Add(l_RessourceGroupe.ORDRE, l_RessourceGroupe.COD_GROUPE_RESSOURCE)

                Next

                'Transfert des ressources sélectionnées
                For Each l_CodeGroupe In l_oSLgroupeselectionnee.Values

                    l_RessourceGroupe = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(l_CodeGroupe)

                    ' Filter of the form "COD_GROUPE_RESSOURCE = <code>", with the code passed
                    ' through SqlTools.PrepareString to build the literal.
                    l_strFiltre = String.Concat(_oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName, " = ", SqlTools.PrepareString(l_RessourceGroupe.COD_GROUPE_RESSOURCE))

                    ' Current rows of the group, sorted by ORDRE, cast to the typed row array.
                    ROW_dsRessource_RESSOURCE = CType(CType(_oPlanning.dsRessource.RESSOURCE, DataTable).Select(l_strFiltre, _
                    "ORDRE", DataViewRowState.CurrentRows),  _
                    dsRessource0.RESSOURCERow())

                    For Each l_Ressource In ROW_dsRessource_RESSOURCE

                        If l_Ressource.RowState <> DataRowState.Deleted Then

                            l_dsRessource.Add(l_Ressource)

                        End If

                    Next

                Next

            End If

            If p_selection = 0 Then 'Toutes les ressources

                l_strFiltre = ""

                ' All current groups sorted by ORDRE, each then expanded into its resources.
                ROW_dsGroupeRessource_GROUPE_RESSOURCE = CType(CType(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE, DataTable).Select(l_strFiltre, _
                "ORDRE", DataViewRowState.CurrentRows), _
                dsGroupeRessource0.GROUPE_RESSOURCERow())

                For Each l_RessourceGroupe In ROW_dsGroupeRessource_GROUPE_RESSOURCE
                    If l_RessourceGroupe.RowState <> DataRowState.Deleted Then

                        l_strFiltre = String.Concat(_oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName, " = ", SqlTools.PrepareString(l_RessourceGroupe.COD_GROUPE_RESSOURCE))

                        ' No sort expression is given here, so resources keep the order Select
                        ' returns, unlike the ORDRE sort used in mode 1.
                        ROW_dsRessource_RESSOURCE = CType(CType(_oPlanning.dsRessource.RESSOURCE, DataTable).Select(l_strFiltre, _
                            "", DataViewRowState.CurrentRows), _
                            dsRessource0.RESSOURCERow())

                        For Each l_Ressource In ROW_dsRessource_RESSOURCE
                            If l_Ressource.RowState <> DataRowState.Deleted Then

                                l_dsRessource.Add(l_Ressource)

                            End If
                        Next

                    End If
                Next

            End If

            ' l_Ligne is the next row to write; l_LigneDebutMerge is the first row of the current
            ' group's first resource block.
            l_Ligne = l_PositiontableauExcel
            Dim l_LigneDebutMerge As Integer = l_PositiontableauExcel

            For Each l_Ressource In l_dsRessource

                l_PositiontableauExcel = l_Ligne

                ' The percentage is taken before l_indice is incremented; with 4 resources it
                ' reports 0, 25, 50, 75, and the finalisation step sets 100.
                _oBag.Progression.ModifierProgression1(CType(l_indice / l_dsRessource.Count * 100, Integer), _oLocal.GetText(RES.ID_RES, "_#0937", "Traitement de", New String() {}) & " " & l_Ressource.LIB_RESSOURCE)

                l_indice = l_indice + 1
                ' Both calls use the same resource, bounds and scale, so index i of every array
                ' refers to the same period; the True call fills the floating and latest arrays.
                Call Diagramme_Calculer_Charge_Ressource(l_Ressource, l_DSDebutPeriode, l_DSFinPeriode, p_echelle, l_Date, l_Capa, l_DataQuantiteCharge, l_arrstrSymbolEvent, False)

                Call Diagramme_Calculer_Charge_Ressource(l_Ressource, l_DSDebutPeriode, l_DSFinPeriode, p_echelle, l_Date, l_DataQuantiteFloating, l_DataQuantiteLatest, Nothing, True)

                ' The group row supplies the code and label for columns 1 and 2.
                l_RessourceGroupe = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(l_Ressource.COD_GROUPE_RESSOURCE)

                ' One worksheet row per period; 7 periods give 7 rows for this resource.
                For l_NbrPeriode = 0 To l_Date.Length - 1

                    l_oExportExcel.SetValeur(1, l_Ligne, l_RessourceGroupe.COD_GROUPE_RESSOURCE)
                    l_oExportExcel.SetValeur(2, l_Ligne, l_RessourceGroupe.LIB_GROUPE_RESSOURCE)
                    l_oExportExcel.SetValeur(3, l_Ligne, l_Ressource.COD_RESSOURCE)
                    l_oExportExcel.SetValeur(4, l_Ligne, l_Ressource.LIB_RESSOURCE)
                    l_oExportExcel.SetValeur(5, l_Ligne, l_Date(l_NbrPeriode))
                    ' Column 6 gets the sum of the two arrays from the first call, columns 7 and 8
                    ' get each of them alone, and column 9 gets the floating quantity.
                    l_oExportExcel.SetValeur(6, l_Ligne, l_DataQuantiteCharge(l_NbrPeriode) + l_Capa(l_NbrPeriode))
                    l_oExportExcel.SetFormatNumerique(6, l_Ligne, l_Format)
                    l_oExportExcel.SetValeur(7, l_Ligne, l_Capa(l_NbrPeriode))
                    l_oExportExcel.SetFormatNumerique(7, l_Ligne, l_Format)
                    l_oExportExcel.SetValeur(8, l_Ligne, l_DataQuantiteCharge(l_NbrPeriode))
                    l_oExportExcel.SetFormatNumerique(8, l_Ligne, l_Format)
                    l_oExportExcel.SetValeur(9, l_Ligne, l_DataQuantiteFloating(l_NbrPeriode))
                    l_oExportExcel.SetFormatNumerique(9, l_Ligne, l_Format)

                    l_Ligne = l_Ligne + 1

                Next
                ' On a group change the row where the previous group began is bordered. With 5
                ' periods, resource A fills rows 4 to 8, l_Ligne becomes 9 and the block start is
                ' 9 - 5 = 4; resource B of the same group fills 9 to 13 and takes the else branch
                ' on row 14.
                If l_oCodeGroupe <> l_Ressource.COD_GROUPE_RESSOURCE Then

                    l_oExportExcel.SelectionnePlage(1, l_LigneDebutMerge, 9, l_LigneDebutMerge)
                    l_oExportExcel.Bordures(1, 3)
                    l_LigneDebutMerge = l_Ligne - l_Date.Length

                Else

                    l_oExportExcel.SelectionnePlage(1, l_Ligne, 9, l_Ligne)
                    l_oExportExcel.Bordures(1, 1)

                End If

                ' Remembered so the next resource can detect a change of group.
                l_oCodeGroupe = l_Ressource.COD_GROUPE_RESSOURCE
            Next

            _oBag.Progression.ModifierProgression1(100, _oLocal.GetText(RES.ID_RES, "_#2081", "Finalisation", New String() {}))
            ' The loop borders a group's first row only when the next group starts, so the last
            ' group is handled here.
            l_oExportExcel.SelectionnePlage(1, l_LigneDebutMerge, 9, l_LigneDebutMerge)
            l_oExportExcel.Bordures(1, 3)
            For l_Indicemajeur = 1 To 9
                l_oExportExcel.AutoFitColonne(l_Indicemajeur)
            Next l_Indicemajeur
            ' Saving precedes Fermer so the file is written before the writer is released.
            l_oExportExcel.Enregistrer()
            l_oExportExcel.Fermer()

        Catch ex As Exception

            Dim l_strPrefixe As String
            Dim l_strText As String

            l_strPrefixe = _oLocal.GetText(RES.ID_RES, "_#0929", "Export Excel", New String() {})
            ' %1 is replaced by "Excel"; the exception details are not shown to the user.
            l_strText = _oLocal.GetText(RES.ID_RES, "_#0938", "Impossible d'exporter sous '%1'", New String() {"Excel"})
            MsgBox(l_strText, MsgBoxStyle.Critical, l_strPrefixe)

        Finally

            ' Runs after success or failure, resetting the cursor and closing the progress
            ' display.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            _oBag.Progression.Stop()

        End Try

    End Sub

End Class
