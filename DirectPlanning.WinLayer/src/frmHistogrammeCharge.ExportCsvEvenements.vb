' Writes the load histogram to a delimited text file with one row per resource and date. The same
' part of the form also routes export commands and handles the form's interface events.
' Exporter_Csv asks for a file and writes a header row. It then gathers resource rows according to
' the selection scope. For each resource it passes date, capacity, unavailability and load arrays
' to two calls of Diagramme_Calculer_Charge_Ressource and writes those arrays out, while the
' progression window in _oBag shows progress until the Finally block stops it. The print handlers
' reset the shared _print fields before calling _Win_Print, and the side-panel handlers keep the
' construction and selection panels from being shown together.
#Region "   IMPORTS"
Imports System.Globalization
Imports System.Xml.Serialization
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer


#End Region

Partial Public Class frmHistogrammeCharge
    Inherits System.Windows.Forms.Form

#Region "   CHAMPS"

#End Region

#Region "   TYPES"

    ''' <summary>
    ''' Groups a task row with a resource number, a duration, a start date, an end date and an
    ''' index.
    ''' </summary>
    Private Structure TYPE_NODE
        Public Indice As Integer
        Public RowTache As dsTache1.TACHERow
        Public Ressource As Integer
        Public Duree As Integer
        Public DateDebut As Date
        Public DateFin As Date
    End Structure

    ''' <summary>
    ''' Histogram time scale, numbered from 1: day, week, month.
    ''' </summary>
    Private Enum eHistogramme_echelle As Integer
        Jour = 1
        Semaine = 2
        Mois = 3
    End Enum

    ''' <summary>
    ''' Histogram scope, numbered from 0: whole load, by group, by resource.
    ''' </summary>
    Private Enum eHistogramme_mode As Integer
        Tout = 0
        Groupe = 1
        Ressource = 2
    End Enum

#End Region

#Region "   METHODE"

    ''' <summary>
    ''' p_echelle is passed on to the date and load calculations, and p_selection is compared with
    ''' ePorteeRessource values to choose the resources. p_strSeparateur is the field separator
    ''' given to the writer. Any exception inside the Try ends the export with a critical message
    ''' box.
    ''' </summary>
    Private Sub Exporter_Csv(ByVal p_echelle As Integer, ByVal p_selection As Integer, ByVal p_strSeparateur As String)
        Dim I As Integer = 0
        Dim oCol As New Collection
        Dim datDateCour As Date
        Dim datDateFin As Date
        Dim oWriter As claCsvStreamWriter
        Dim strMortplus As String
        Dim strCodeRess As String
        Dim oGRow As dsGroupeRessource0.GROUPE_RESSOURCERow
        Dim strCodeGroupe As String = Nothing
        Dim numOngletBase As Integer
        Dim tLst_RESOURCE() As dsRessource0.RESSOURCERow
        Dim numOngletCourant As Integer
        Dim indiceRessource As Integer = 1
        Dim strTempo As String
        Dim strDecimalSeparator As String = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Dim strFormat As String = "0.00"
        Dim strFormatPourcent As String = "0.0%"
        Me.Cursor = Cursors.WaitCursor
        ' Each array starts with one element. They are handed to
        ' Diagramme_Calculer_Charge_Ressource for every resource and read back when the rows are
        ' written, so the length of listeDates sets the number of rows per resource.
        Dim listeDates(0) As DateTime
        Dim listeCapacites(0) As Double
        Dim listeNonDispo(0) As Double
        Dim listeTaux_Charge(0) As Double
        Dim tLst_Ressources(0) As String
        Dim listeCharge(0) As Double
        Dim listeChargeAplanif(0) As Double

        Dim oSaveFileDialog As New SaveFileDialog

        Dim strNomModele As String
        Dim strCodeLocalisation As String
        Dim strChampClef As String
        Dim lstTriRessource As SortedList(Of Tuple(Of Integer, String, Integer, String), String)
        Dim lstTriGroupeRessource As SortedList(Of Integer, String)
        Dim strError As String
        Dim strMessage As String

        numOngletBase = 4

        ' The separator chooses which export type supplies the file extension, the filter label
        ' and its localisation code. Any separator other than ';', ',' or '|' falls back to the
        ' semicolon settings, but the writer still receives p_strSeparateur itself.
        If p_strSeparateur = ";" Then
            strNomModele = claEnumAcces.GetAttribut_Source(eTypeExportFichier.CSV_pointvirgule)
            strChampClef = claEnumAcces.GetDescription(eTypeExportFichier.CSV_pointvirgule)
            strCodeLocalisation = claEnumAcces.GetCodeLocalisation(eTypeExportFichier.CSV_pointvirgule)

        ElseIf p_strSeparateur = "," Then
            strNomModele = claEnumAcces.GetAttribut_Source(eTypeExportFichier.CSV_virgule)
            strChampClef = claEnumAcces.GetDescription(eTypeExportFichier.CSV_virgule)
            strCodeLocalisation = claEnumAcces.GetCodeLocalisation(eTypeExportFichier.CSV_virgule)

        ElseIf p_strSeparateur = "|" Then
            strNomModele = claEnumAcces.GetAttribut_Source(eTypeExportFichier.CSV_barre)
            strChampClef = claEnumAcces.GetDescription(eTypeExportFichier.CSV_barre)
            strCodeLocalisation = claEnumAcces.GetCodeLocalisation(eTypeExportFichier.CSV_barre)

        Else
            strNomModele = claEnumAcces.GetAttribut_Source(eTypeExportFichier.CSV_pointvirgule)
            strChampClef = claEnumAcces.GetDescription(eTypeExportFichier.CSV_pointvirgule)
            strCodeLocalisation = claEnumAcces.GetCodeLocalisation(eTypeExportFichier.CSV_pointvirgule)

        End If

        'Boite de dialogue de slection du répertoire
        With oSaveFileDialog
            .Title = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3144", "Exporter dans un fichier")
            strTempo = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3249", "Export de la charge")
            .FileName = FileTools.Convert_String_to_FileName(strTempo) & "." & strNomModele
            .DefaultExt = strNomModele
            ' The filter holds two description/pattern pairs, in the form "label|*.ext|Tous les
            ' fichiers (*.*)|*.*". FilterIndex 1 preselects the first pair.
            .Filter = _oBag.Local.GetText(CInt(My.Resources.ID_RES), strCodeLocalisation, strChampClef) & _
                      "|*." & strNomModele & _
                      "|" & _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1309", "Tous les fichiers") & " (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True
            ' Cancelling leaves before the Try, so no file is opened and the progression window is
            ' not touched.
            If .ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
        End With

        _oBag.Progression.Titre = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0929", "Export Excel")
        _oBag.Progression.EtatText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0914", "Etat")
        _oBag.Progression.ModifierProgression1(0, _
            _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2080", "Initialisation de l'export"))

        Try
            ' Opening the writer is inside the Try, so a path that cannot be opened ends in the
            ' message box of the Catch.
            oWriter = New claCsvStreamWriter(oSaveFileDialog.FileName, p_strSeparateur)

            ' In service mode the two resource-level captions come from the system registry;
            ' otherwise they are localised defaults. They head the first and third columns.
            If _oPlanning.Mode_Service Then
                strMortplus = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Divers, eSousChapitreSysRegistre_General.Libelle_Ressource, eCleSysRegistre_Ressource.Service))
                strCodeRess = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Divers, eSousChapitreSysRegistre_General.Libelle_Ressource, eCleSysRegistre_Ressource.Ressource))
            Else
                strMortplus = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1327", "Machine")
                strCodeRess = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0087", "Section")
            End If

            'Entete ligne
            oWriter.AddValue(strCodeRess)
            ' The header has nine cells, the same count as the values written for each data row.
            oWriter.AddValue(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#0931", "Libellé"))
            oWriter.AddValue(strMortplus)
            oWriter.AddValue(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#0931", "Libellé"))
            oWriter.AddValue(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#0932", "Date"))
            oWriter.AddValue(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#0933", "Capacité"))
            oWriter.AddValue(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#0934", "Charge"))
            oWriter.AddValue(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#0935", "Disponibilité"))
            oWriter.AddValue(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#0936", "Charge à planifier"))

            oWriter.NewLine()

            ' Dates de début et de fin
            datDateCour = dat_debut.Value.Date
            ' Only the date part of each picker is kept. f_Set_Dates_Debut_Fin then receives the
            ' scale together with both bounds.
            datDateFin = dat_fin.Value.Date
            f_Set_Dates_Debut_Fin(p_echelle, datDateCour, datDateFin)

            'REMPLISSAGE DE LA LISTE D'EXPORT
            'Par Ressource
            If p_selection = ePorteeRessource.Individu Then
                lstTriRessource = New SortedList(Of Tuple(Of Integer, String, Integer, String), String)
                ' A code selected twice gives a duplicate key, and SortedList.Add throws, which
                ' ends in the Catch. A code not found returns Nothing and fails on the property
                ' access.
                For Each strCodeRessource As String In trv_Ressource.Ressource_SelectedList
                    Dim oRessource As dsRessource0.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(strCodeRessource)
                    ' The key is the group ORDRE and code, then the resource ORDRE and code, so the
                    ' list is sorted by group and then by resource.
                    lstTriRessource.Add(Tuple.Create(oRessource.GROUPE_RESSOURCERow.ORDRE, oRessource.GROUPE_RESSOURCERow.COD_GROUPE_RESSOURCE, oRessource.ORDRE, oRessource.COD_RESSOURCE), oRessource.COD_RESSOURCE)
                Next
                ' Values come out in key order, so oCol receives the resources already ordered by
                ' group and then by resource.
                For Each strCodeRessource As String In lstTriRessource.Values()
                    Dim oRessource As dsRessource0.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(strCodeRessource)
                    oCol.Add(oRessource)
                Next
            End If

            If p_selection = ePorteeRessource.groupe Then
                ' Groups are keyed by ORDRE alone, so two selected groups sharing an ORDRE make
                ' Add throw and the export stops in the Catch. The groups are then read back by
                ' ascending ORDRE.
                lstTriGroupeRessource = New SortedList(Of Integer, String)
                For Each strCodeGroupeRessource As String In trv_Ressource.Groupe_SelectedList
                    Dim oGroupeRessource As dsGroupeRessource0.GROUPE_RESSOURCERow = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(strCodeGroupeRessource)
                    lstTriGroupeRessource.Add(oGroupeRessource.ORDRE, oGroupeRessource.COD_GROUPE_RESSOURCE)
                Next
                For Each strCodeGroupeRessource As String In lstTriGroupeRessource.Values()
                    oGRow = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(strCodeGroupeRessource)
                    'Traiter la liste de ressource
                    strTempo = (_oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & " = " & _
                                    SqlTools.PrepareString(oGRow.COD_GROUPE_RESSOURCE))

                    tLst_RESOURCE = CType(_oPlanning.dsRessource.RESSOURCE.Select(strTempo, "ORDRE", DataViewRowState.CurrentRows), dsRessource0.RESSOURCERow())

                    For Each oRessRow In tLst_RESOURCE
                        If oRessRow.RowState <> DataRowState.Deleted Then
                            oCol.Add(oRessRow)
                        End If
                    Next
                Next
            End If
            'Pour toute la charge selectionne
            If p_selection = ePorteeRessource.tous Then
                ' An empty filter selects every current group, sorted by ORDRE. The resources
                ' inside each group are then selected with no sort expression, unlike in the group
                ' scope.
                strTempo = ""
                Dim resgroup() As dsGroupeRessource0.GROUPE_RESSOURCERow
                resgroup = CType(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.Select(strTempo, "ORDRE", DataViewRowState.CurrentRows), dsGroupeRessource0.GROUPE_RESSOURCERow())

                For Each oGRow In resgroup
                    If oGRow.RowState <> DataRowState.Deleted Then
                        strTempo = (_oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & " = " & _
            SqlTools.PrepareString(oGRow.COD_GROUPE_RESSOURCE))
                        'Traiter la liste de ressource
                        tLst_RESOURCE = CType(_oPlanning.dsRessource.RESSOURCE.Select(strTempo, "", DataViewRowState.CurrentRows), dsRessource0.RESSOURCERow())
                        For Each oRessRow In tLst_RESOURCE
                            If oRessRow.RowState <> DataRowState.Deleted Then
                                oCol.Add(oRessRow)
                            End If
                        Next
                    End If
                Next
            End If

            numOngletCourant = numOngletBase
            indiceRessource = numOngletBase

            ' oCol holds only resource rows, filled by whichever scope branch matched. With any
            ' other scope value it stays empty and only the header is written.
            For Each oRessource As dsRessource0.RESSOURCERow In oCol

                numOngletBase = numOngletCourant

                _oBag.Progression.ModifierProgression1(I / oCol.Count * 100, _
                _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0937", "Traitement de") & _
                " " & oRessource.LIB_RESSOURCE)
                I = I + 1

                'Calcul de la capacité de base de la ressource  et Chaque indispo est aussitôt soustraite à la capacité de base
                Diagramme_Calculer_Charge_Ressource(oRessource, datDateCour, datDateFin, p_echelle, listeDates, listeCapacites, listeNonDispo, tLst_Ressources, False)

                'Calcul de la charge des tâches planifiées
                Diagramme_Calculer_Charge_Ressource(oRessource, datDateCour, datDateFin, p_echelle, listeDates, listeCharge, listeChargeAplanif, Nothing, True)

                ' The group is looked up per resource because consecutive resources may belong to
                ' different groups. Its code and label fill the first two cells of every row.
                oGRow = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(oRessource.COD_GROUPE_RESSOURCE)
                ' One row is written per entry of listeDates, and the same N indexes the other
                ' arrays. The capacity, unavailability and load arrays must therefore have at
                ' least as many entries as listeDates.
                For N As Integer = 0 To listeDates.Length - 1
                    oWriter.AddValue(oGRow.COD_GROUPE_RESSOURCE)
                    oWriter.AddValue(oGRow.LIB_GROUPE_RESSOURCE)
                    oWriter.AddValue(oRessource.COD_RESSOURCE)
                    oWriter.AddValue(oRessource.LIB_RESSOURCE)
                    oWriter.AddValue(listeDates(N))
                    ' The sixth cell is unavailability plus capacity; for example, 2 and 5.5 give
                    ' 7.5. The next three cells are capacity, unavailability and load, in that
                    ' order.
                    oWriter.AddValue(listeNonDispo(N) + listeCapacites(N), strFormat)
                    oWriter.AddValue(listeCapacites(N), strFormat)
                    oWriter.AddValue(listeNonDispo(N), strFormat)
                    oWriter.AddValue(listeCharge(N), strFormat)
                    oWriter.NewLine()

                Next

            Next

            _oBag.Progression.ModifierProgression1(100, _
                _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2081", "Finalisation"))

            ' Close is reached only when every row was written without an exception.
            oWriter.Close()

        Catch ex As Exception

            ' Any failure, from opening the file to writing a row, shows the same critical
            ' message, and the exception text is not displayed.
            strError = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0929", "Export Excel")
            strMessage = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0938", "Impossible d'exporter sous '%1'", "Excel")
            MsgBox(strMessage, MsgBoxStyle.Critical, strError)

            Exit Sub
        Finally
            ' This runs after success and also after the Exit Sub in the Catch, so the cursor and
            ' the progression window are reset in both cases.
            Me.Cursor = Cursors.Default
            _oBag.Progression.Stop()

        End Try

    End Sub


    ''' <summary>
    ''' Handler for the export menu items. The sender's Tag, read late-bound, is converted to
    ''' eTypeExportFichier, and a Nothing sender is ignored.
    ''' </summary>
    Private Sub f_Exporte(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If sender IsNot Nothing Then
            Me.Action_Exporte(CType(sender.tag, eTypeExportFichier))
        End If

    End Sub

    ''' <summary>
    ''' Shows the progression window with a cancel button. Every export type then goes to
    ''' Action_Exporter_Excel with the same value, and any error raised while stopping the window is
    ''' swallowed.
    ''' </summary>
    Private Sub Action_Exporte(ByVal p_typeExport As eTypeExportFichier)
        _oBag.Progression.EtatText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0914", "Etat")
        _oBag.Progression.AfficherBoutonAnnuler = True
        _oBag.Progression.Start()

        Select Case p_typeExport
            Case eTypeExportFichier.CSV, eTypeExportFichier.Excel2007
                Action_Exporter_Excel(p_typeExport)
            Case Else
                Action_Exporter_Excel(p_typeExport)
        End Select
        Try
            _oBag.Progression.Stop()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Hides the split button's drop-down and copies the chosen item's text, tooltip and image onto
    ''' the button, so the button shows the last export chosen.
    ''' </summary>
    Private Sub Action_Exporter(ByVal p_Id_Export As eTypeExportFichier, ByVal p_Item As ToolStripItem)
        btn_ts_Actions_Export.HideDropDown()
        Select Case p_Id_Export
            Case eTypeExportFichier.Excel2007
        End Select

        If p_Item Is Nothing = False Then
            btn_ts_Actions_Export.Text = p_Item.Text
            btn_ts_Actions_Export.ToolTipText = p_Item.ToolTipText
            btn_ts_Actions_Export.Image = p_Item.Image
        End If
    End Sub

#End Region

#Region "   EVENEMENTS"

    ''' <summary>
    ''' Adapts the diagram check boxes and the tree height to the scope. Tous shows both boxes at
    ''' height 106, groupe shows only the machine box at 352, and Individu shows neither at 352. Any
    ''' other value is replaced by tous and the handler returns without changing the controls.
    ''' </summary>
    Private Sub trv_Ressource_OptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trv_Ressource.OptionChanged
        Select Case trv_Ressource.PorteeRessource
            Case ePorteeRessource.tous
                'Toute la charge
                chk_diagrammeMachine.Visible = True
                chk_diagrammeSection.Visible = True
                trv_Ressource.Height = 106
            Case ePorteeRessource.groupe
                'Les groupes de machines
                chk_diagrammeMachine.Visible = True
                chk_diagrammeSection.Visible = False
                trv_Ressource.Height = 352
            Case ePorteeRessource.Individu
                'Les ressources
                chk_diagrammeMachine.Visible = False
                chk_diagrammeSection.Visible = False
                trv_Ressource.Height = 352
            Case Else
                trv_Ressource.PorteeRessource = ePorteeRessource.tous
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' This handler and the three below enable the matching "show value" box only while its series
    ''' box is checked.
    ''' </summary>
    Private Sub chk_capacite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_capacite.CheckedChanged
        chk_afficheValeurCapacite.Enabled = chk_capacite.Checked
    End Sub

    Private Sub chk_charge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_charge.CheckedChanged
        chk_afficheValeurCharge.Enabled = chk_charge.Checked
    End Sub

    Private Sub chk_chargeAplanif_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_chargeAplanif.CheckedChanged
        chk_afficheValeurChargeAplanif.Enabled = chk_chargeAplanif.Checked
    End Sub

    Private Sub chk_disponibilite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_disponibilite.CheckedChanged
        chk_afficheValeurDispo.Enabled = chk_disponibilite.Checked
    End Sub

    ''' <summary>
    ''' Toggles the construction panel and always hides the selection panel, so the two are never
    ''' open together. The open width is label + panel + 5 (for example, 20 and 200 give 225), and
    ''' the closed width is label + 2.
    ''' </summary>
    Private Sub lbl_voletConstruction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_voletConstruction.Click
        If pan_construction.Visible = True Then
            'Masquage du panneau de construction
            pan_construction.Visible = False
            lbl_voletConstruction.ImageIndex = 0
            If pan_selection.Visible = False Then
                pan_gauche.Width = lbl_voletConstruction.Width + 2
            End If
        Else
            'Affichage du panneau de construction
            pan_construction.Visible = True
            lbl_voletConstruction.ImageIndex = 1
            pan_gauche.Width = lbl_voletConstruction.Width + pan_construction.Width + 5
        End If

        'Dans tous les cas, masquage du panneau de sélection
        pan_selection.Visible = False
        lbl_voletSelection.ImageIndex = 0
    End Sub

    ''' <summary>
    ''' Mirrors the construction handler, with the roles of the two panels swapped.
    ''' </summary>
    Private Sub lbl_selection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_voletSelection.Click
        If pan_selection.Visible = True Then
            'Masquage du panneau de sélection
            pan_selection.Visible = False
            lbl_voletSelection.ImageIndex = 0
            If pan_construction.Visible = False Then
                pan_gauche.Width = lbl_voletSelection.Width + 2
            End If
        Else
            'Affichage du panneau de sélection
            pan_selection.Visible = True
            lbl_voletSelection.ImageIndex = 1
            pan_gauche.Width = lbl_voletSelection.Width + pan_selection.Width + 5
        End If

        'Dans tous les cas, masquage du panneau de construction
        pan_construction.Visible = False
        lbl_voletConstruction.ImageIndex = 0
    End Sub

    ''' <summary>
    ''' The shared print fields are reset to zero before every preview. _printChart is left Nothing
    ''' here, while Diagramme_evt_Print sets it to the chart that raised the event.
    ''' </summary>
    Private Sub btn_Apercu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Apercu.Click
        'Lancement du print
        _printNumGraphEnCours = 0
        _printYcourant = 0
        _printChart = Nothing

        _Win_Print.PageSettings.Landscape = True
        _Win_Print.Ouvrir_Apercu()
    End Sub

    ''' <summary>
    ''' Applies the same reset as the preview, but prints directly in landscape.
    ''' </summary>
    Private Sub btn_imprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_imprimer.Click
        'Lancement du print
        _printNumGraphEnCours = 0
        _printYcourant = 0
        _printChart = Nothing

        _Win_Print.PageSettings.Landscape = True
        _Win_Print.Impression_Directe()
    End Sub

    Private Sub btn_exportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_exportExcel.Click
    End Sub

    Private Sub btn_actualiser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_actualiser.Click
        Diagramme_Actualiser()
    End Sub

    Private Sub btn_fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The sender must be a CtlChart, or CType throws.
    ''' </summary>
    Private Sub Diagramme_evt_Print(ByVal sender As Object, ByVal e As System.EventArgs)
        'Lancement du print
        _printNumGraphEnCours = 0
        _printYcourant = 0
        _printChart = CType(sender, CtlChart)

        _Win_Print.PageSettings.Landscape = True
        _Win_Print.Impression_Directe()
    End Sub

    ''' <summary>
    ''' Each child control is stretched to the panel's width on every resize. The Width access is
    ''' late-bound.
    ''' </summary>
    Private Sub flp_Graphique_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles flp_Graphique.Resize
        For Each Ctl In Me.flp_Graphique.Controls
            Ctl.width = Me.flp_Graphique.Width
        Next
    End Sub

    ''' <summary>
    ''' Clicking the main part of the split button exports to Excel2007 directly, without the
    ''' progression setup done in Action_Exporte.
    ''' </summary>
    Private Sub btn_ts_Actions_Export_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Export.ButtonClick
        Action_Exporter_Excel(eTypeExportFichier.Excel2007)

    End Sub


#End Region
End Class
