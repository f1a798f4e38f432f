' Builds the load histograms for a planning. Formulaire_Configurer restores the user's saved
' options, scale and resource scope, can narrow the selection to a single code, and then draws the
' first set of charts. Diagramme_Actualiser reads the checkboxes and scale buttons and stores them
' in form fields. It then empties the flow panel with Diagramme_Vider and calls
' Diagramme_Construire, which adds charts per resource, per group and overall, depending on the
' scope. Each chart comes from Diagramme_Nouveau, which wires its Print event and stacks it in
' flp_Graphique. Action_Exporter_Excel uses the same date and task guard and the same scale
' mapping, then passes the work to the exporter for the chosen file type.
Imports NETRONIC.XGantt
Imports CalreVo.Kernel

Imports DirectPlanning.AppLayer
Imports DirectPlanning.dsTache0
Imports DirectPlanning.dsGroupeRessource0
Imports DirectPlanning.dsRessource0
Imports System.Windows.Forms.DataVisualization.Charting
Imports CalreVo.Kernel.SysRegistre0

Partial Public Class frmHistogrammeCharge
    Inherits System.Windows.Forms.Form

#Region "Attributs"

#End Region

    ''' <summary>
    ''' Needs _oPlanning to be set first, because the tree, the preferences and the guards all read
    ''' it, and it always returns True. A non-empty p_Code replaces the saved scope and selection
    ''' with that single group or resource code and sets _blnSauvegarde to False.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_DateDebut As Date, ByVal p_DateFin As Date, Optional ByVal p_Portee As Integer = 0, Optional ByVal p_Code As String = "") As Boolean

        ' The tree gets the planning and a provisional scope before the selection lists are filled
        ' below; the scope is assigned again further down once its final value is known.
        trv_Ressource.oPlanning = Me._oPlanning
        trv_Ressource.PorteeRessource = p_Portee

        'Initialiser les paramètres du planning
        dat_debut.Value = p_DateDebut
        dat_fin.Value = p_DateFin
        ' Only the charge and availability value labels can be toggled by the user; the capacity
        ' and to-plan value checkboxes are disabled but still receive their saved Checked state
        ' below.
        chk_afficheValeurCapacite.Enabled = False
        chk_afficheValeurCharge.Enabled = True
        chk_afficheValeurChargeAplanif.Enabled = False
        chk_afficheValeurDispo.Enabled = True

        ' Each display option is read from the current user's preferences under the Gantt / New_
        ' chapter, one key per checkbox, so the form reopens with the user's last choices.
        chk_charge.Checked = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_Charge)
        chk_disponibilite.Checked = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_Disponibilite)
        chk_capacite.Checked = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_Capacite)
        chk_chargeAplanif.Checked = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_ChargeAPlanifier)
        chk_afficheValeurCapacite.Checked = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_AffichageValeurCapacite)
        chk_afficheValeurCharge.Checked = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_AffichageValeurCharge)
        chk_afficheValeurChargeAplanif.Checked = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_AffichageValeurChargeAplanif)
        chk_afficheValeurDispo.Checked = Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_AffichageValeurDispo)

        ' A saved scale of 0, 1 or 2 selects day, week or month; any other value leaves the radio
        ' buttons as they were. The drawing and export code maps the same buttons to 1, 2 and 3
        ' instead.
        Select Case Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_Echelle)
            Case 0
                opt_jour.Checked = True
            Case 1
                opt_semaine.Checked = True
            Case 2
                opt_mois.Checked = True
        End Select

        ' Calls the selection label's click handler directly with throwaway sender and arguments
        ' to run its logic at startup.
        Call Me.lbl_selection_Click(New Object, New EventArgs)

        Me.Formulaire_Configurer_Export()

        Dim v_portee As ePorteeRessource

        ' With a code supplied, the list for the tree's current scope (taken from p_Portee above)
        ' is cleared and holds only that code; any other scope leaves both lists unchanged.
        If p_Code.Trim.Length > 0 Then
            Me._blnSauvegarde = False
            If Me.trv_Ressource.PorteeRessource = ePorteeRessource.Groupe Then
                Me.trv_Ressource.Groupe_SelectedList.Clear()
                Me.trv_Ressource.Groupe_SelectedList.Add(p_Code)
            ElseIf Me.trv_Ressource.PorteeRessource = ePorteeRessource.Ressource Then
                Me.trv_Ressource.Ressource_SelectedList.Clear()
                Me.trv_Ressource.Ressource_SelectedList.Add(p_Code)
            End If

            ' CByte raises an OverflowException when p_Portee is outside 0 to 255.
            v_portee = CByte(p_Portee)
        Else
            ' Without a code, the scope and its selection list come from saved preferences; scope
            ' Aucune leaves both lists untouched, and the CType requires the stored preference to
            ' be an ArrayList.
            v_portee = CByte(Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_Portee))
            Select Case v_portee
                Case ePorteeRessource.Aucune

                Case ePorteeRessource.Groupe

                    Me.trv_Ressource.Groupe_SelectedList = CType(Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_Selection_Groupes), ArrayList)
                Case ePorteeRessource.Ressource

                    Me.trv_Ressource.Ressource_SelectedList = CType(Me._oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Gantt, eSousChapitreSysRegistreUtilisateur.New_, eCleSysRegistreUtilisateur_Histogramme.Histo_Selection_Groupes), ArrayList)


            End Select
        End If

        ' The final scope is assigned before init_nodes runs, so the nodes are set up for that
        ' scope.
        Me.trv_Ressource.PorteeRessource = v_portee
        Me.init_nodes()

        ' The tree is reloaded here only when a code was passed; the first Charger argument is
        ' False for a group and True for anything else.
        If p_Code.Trim.Length > 0 Then
            If v_portee = ePorteeRessource.Groupe Then
                Me.trv_Ressource.Charger(False, False)
            Else
                Me.trv_Ressource.Charger(True, False)
            End If
        End If
        ' Invoked directly, as on an option change, before the chrono object is created and the
        ' first histogram is drawn.
        trv_Ressource_OptionChanged(Me, New EventArgs)
        _chrono = New claAppChronoDP(_oBag, _oPlanning)
        _chrono.Initialise()

        ' Draws nothing when the start date is not before the end date or the planning has no
        ' current task rows.
        Diagramme_Actualiser()

        Return True

    End Function
    ''' <summary>
    ''' Uses the same guard as Diagramme_Actualiser, so nothing is exported when the period is empty
    ''' or inverted or there are no tasks.
    ''' </summary>
    Private Sub Action_Exporter_Excel(ByVal p_TypeExport As eTypeExportFichier)

        If dat_debut.Value < dat_fin.Value AndAlso Me._oPlanning.dsTache.TACHE.GetCurrentRowsCount > 0 Then
            Dim v_echelle As Integer
            ' Day, week and month become 1, 2 and 3; month is the fallback whenever neither of the
            ' first two is checked.
            If opt_jour.Checked = True Then
                v_echelle = 1
            ElseIf opt_semaine.Checked = True Then
                v_echelle = 2
            Else
                v_echelle = 3
            End If

            Dim v_portee As Integer = trv_Ressource.PorteeRessource


            ' Both semicolon CSV types call Exporter_Csv with ';' and the pipe type uses '|'; an
            ' export type not listed here does nothing.
            If p_TypeExport = eTypeExportFichier.Excel Then

                Exporter_Excel(v_echelle, v_portee)
            ElseIf p_TypeExport = eTypeExportFichier.Excel_Xlsx Then
                Exporter_Excel_Xlsx(v_echelle, v_portee)
            ElseIf p_TypeExport = eTypeExportFichier.Csv_Histo_virgule_Excel Then
                Exporter_Csv(v_echelle, v_portee, ";")
            ElseIf p_TypeExport = eTypeExportFichier.CSV_export Then
                Exporter_Csv(v_echelle, v_portee, ";")
            ElseIf p_TypeExport = eTypeExportFichier.CCV_Histo_pipe Then
                Exporter_Csv(v_echelle, v_portee, "|")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds every chart from the current control states; Formulaire_Configurer calls it at the
    ''' end to produce the first drawing.
    ''' </summary>
    Private Sub Diagramme_Actualiser()

        ' Returns before anything is cleared, so the previous charts stay on screen when the dates
        ' are equal or inverted or the task table is empty.
        If dat_debut.Value >= dat_fin.Value OrElse _oPlanning.dsTache.TACHE.GetCurrentRowsCount < 1 Then
            Exit Sub
        End If

        'count=0, arrete l'histogramme
        Dim v_charge As Boolean
        Dim v_dispo As Boolean
        Dim v_capacite As Boolean
        Dim v_chargeAplanif As Boolean

        v_charge = chk_charge.Checked
        v_dispo = chk_disponibilite.Checked
        v_capacite = chk_capacite.Checked
        v_chargeAplanif = chk_chargeAplanif.Checked

        Dim v_echelle As Integer
        If opt_jour.Checked = True Then
            v_echelle = 1
        ElseIf opt_semaine.Checked = True Then
            v_echelle = 2
        Else
            v_echelle = 3
        End If

        Dim v_portee As Integer = trv_Ressource.PorteeRessource

        ' The chosen options are also copied into form fields, so the settings of the last build
        ' stay readable by other members of this partial class.
        Me.v_charge = v_charge
        Me.v_dispo = v_dispo
        Me.v_capacite = v_capacite
        Me.v_chargeAplanif = v_chargeAplanif
        Me.v_echelle = v_echelle
        Me.v_afficheValeurCharge = chk_afficheValeurCharge.Checked
        Me.v_afficheValeurChargeAplanif = chk_afficheValeurChargeAplanif.Checked
        Me.v_afficheValeurDispo = chk_afficheValeurDispo.Checked
        Me.v_afficheValeurCapacite = chk_afficheValeurCapacite.Checked

        ' Layout is suspended while the old charts are removed and the new ones added, so the
        ' panel lays out once at ResumeLayout instead of after every chart.
        Me.flp_Graphique.SuspendLayout()
        Me.Diagramme_Vider()
        ' The scope integer is passed as p_selection; the machine and section checkboxes decide
        ' whether per-resource and per-group charts are added.
        Me.Diagramme_Construire(v_charge, v_dispo, v_echelle, v_portee, Me.chk_diagrammeMachine.Checked, Me.chk_diagrammeSection.Checked, v_chargeAplanif)
        Me.flp_Graphique.ResumeLayout(True)
    End Sub

    Private Sub Diagramme_Vider()
        ' Loops over an array copy because disposing a child control removes it from the panel's
        ' Controls collection, which would otherwise change the collection during the loop.
        For Each chart As CtlChart In flp_Graphique.Controls.Cast(Of Control)().ToArray()

            Try
                ' The Print handler is detached before disposal so the chart keeps no reference to
                ' this form; exceptions are swallowed so one failing chart does not stop the
                ' others from being released.
                RemoveHandler chart.Print, AddressOf Me.Diagramme_evt_Print
                chart.Dispose()
                chart = Nothing

            Catch ex As Exception

            End Try

        Next
        ' Clears whatever is left, so the next build starts from an empty panel and Controls(0) is
        ' the first chart it adds.
        flp_Graphique.Controls.Clear()

    End Sub

    ''' <summary>
    ''' Creates one chart control, hooks its Print event to this form and appends it to the flow
    ''' panel; the caller then adds the area and the title.
    ''' </summary>
    Private Function Diagramme_Nouveau() As Chart


        Dim v_chart As CtlChart = New CtlChart(_oBag)

        v_chart.Height = 400
        ' The width follows the panel's width at creation time; the height is a fixed 400.
        v_chart.Width = flp_Graphique.Width
        AddHandler v_chart.Print, AddressOf Me.Diagramme_evt_Print
        v_chart.Initialiser()
        v_chart.Impression_Active = True

        ' The unit label is localised, with "Heures" as the fallback text.
        v_chart.Lib_Unite = _oBag.Local.GetText(My.Resources.ID_RES, "_#0698", "Heures")

        flp_Graphique.Controls.Add(v_chart)
        ' A flow break after each chart puts every chart on its own row.
        flp_Graphique.SetFlowBreak(v_chart, True)

        Return v_chart

    End Function

    ''' <summary>
    ''' p_selection 2 draws one chart per selected resource. p_selection 1 draws one chart per
    ''' selected group, plus per-resource charts when p_subMachine is set. p_selection 0 walks every
    ''' group, adds per-resource charts when p_subMachine is set and per-group charts when
    ''' p_subSection is set, and always ends with a global chart.
    ''' </summary>
    Private Sub Diagramme_Construire(ByVal p_charge As Boolean, ByVal p_dispo As Boolean, ByVal p_echelle As Integer, ByVal p_selection As Integer, ByVal p_subMachine As Boolean, ByVal p_subSection As Boolean, ByVal p_inclureAplanifier As Boolean)

        Dim v_chart As CtlChart = Nothing
        Dim strCodeRes As String
        Dim v_ressource As dsRessource0.RESSOURCERow
        Dim v_color_Machine As Color = Color.LightGreen
        Dim v_color_Section As Color = Color.Cornsilk
        Dim v_color_Global As Color = Color.Orchid

        Dim v_area As System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim strTitreChart As String

        Dim v_groupeRessource As dsGroupeRessource0.GROUPE_RESSOURCERow
        Dim v_listRessource() As dsRessource0.RESSOURCERow
        Dim v_listGroupeSup As List(Of String)
        Dim v_clePrefix As String

        ' These one-element arrays are placeholders. After each
        ' Diagramme_Calculer_Charge_Ressource call, the code treats v_listDate.Length as the
        ' number of periods and indexes every value array by the same positions.
        Dim v_listDate() As Date = {Nothing}

        Dim v_listChargeSpec() As Double = {0}
        Dim v_listCapaciteSpec() As Double = {0}
        Dim v_listLegend() As String = {Nothing}

        Dim v_listChargeGenerique() As Double = {0}
        Dim v_listCapaciteGenerique() As Double = {0}

        ' The Ground arrays accumulate one group's totals and the Global arrays accumulate all
        ' groups in scope 0. Each is set to Nothing and then sized by ReDim at the first resource,
        ' which fills the Double arrays with zeros so the += below starts from 0.
        Dim v_listDateGround() As Date = {Nothing}
        Dim v_listChargeGround() As Double = {0}
        Dim v_listCapaciteGround() As Double = {0}
        Dim v_listChargeGeneriqueGround() As Double = {0}

        Dim v_listDateGlobal() As Date
        Dim v_listChargeGlobal() As Double = {0}
        Dim v_listCapaciteGlobal() As Double = {0}
        Dim v_listChargeGeneriqueGlobal() As Double = {0}
        Dim vi As Integer
        ' A form field reset to True at the start of every build; it is read outside this method.
        Me._blnPremierArea = True

        Dim v_datePrec As Date = Nothing


        Dim v_dateDebut As Date = dat_debut.Value.Date
        Dim v_dateFin As Date = dat_fin.Value.Date

        Dim v_chartCount = 0
        Dim culture As New System.Globalization.CultureInfo("fr-FR")

        Dim calendar As System.Globalization.Calendar = culture.Calendar
        ' Called with the scale and both dates before any computation; the same two variables are
        ' passed for every resource and appear in the general title at the end.
        Call Me.f_Set_Dates_Debut_Fin(p_echelle, v_dateDebut, v_dateFin)


        ' Collects selected codes that are no longer in the dataset, so they can be removed from
        ' the tree's selection after the loop rather than during it.
        v_listGroupeSup = New List(Of String)

        ' Diagramme pour chaque ressource sélectionnée
        If p_selection = 2 Then

            'Diagramme pour chaque ressource
            If Me.trv_Ressource.Ressource_SelectedList.Count < 1 Then
                ' An empty selection returns with no chart and no general title.
                Exit Sub
            End If

            ' The key is the group ORDRE and code, then the resource ORDRE and code, so the list
            ' is sorted by group and then by resource. SortedList.Add throws on a repeated key, so
            ' a code selected twice stops the build.
            Dim v_dic As SortedList(Of Tuple(Of Integer, String, Integer, String), String) = New SortedList(Of Tuple(Of Integer, String, Integer, String), String)
            'Récup détail ressource
            For v_index As Integer = 0 To Me.trv_Ressource.Ressource_SelectedList.Count - 1
                strCodeRes = CStr(Me.trv_Ressource.Ressource_SelectedList(v_index))

                v_ressource = Me._oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(strCodeRes)
                'Si une ressource ne se trouve pas dans le dataset
                'voir si elle n'y a pas choit
                If v_ressource IsNot Nothing Then
                    ' Example: resource R2 (ORDRE 5) in group A (ORDRE 1) gets the key (1, A, 5,
                    ' R2) and is drawn before R1 (ORDRE 1) in group B (ORDRE 2), whose key is (2,
                    ' B, 1, R1).
                    v_dic.Add(Tuple.Create(v_ressource.GROUPE_RESSOURCERow.ORDRE, v_ressource.GROUPE_RESSOURCERow.COD_GROUPE_RESSOURCE, v_ressource.ORDRE, v_ressource.COD_RESSOURCE), v_ressource.COD_RESSOURCE)
                Else
                    v_listGroupeSup.Add(strCodeRes)
                End If
            Next
            'Suppression des ressources hors groupes
            For Each strCodeRes In v_listGroupeSup
                ' Removal happens after the index loop so the indices being walked do not shift.
                Me.trv_Ressource.Ressource_SelectedList.Remove(strCodeRes)
            Next
            For Each strCodeRes In v_dic.Values
                v_ressource = Me._oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(strCodeRes)

                ' In service mode the title prefix comes from the registry's machine name setting;
                ' otherwise it is the localised "Machine" text.
                If Me._oPlanning.Mode_Service Then
                    strTitreChart = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Generique, eSousChapitreSysRegistre_General.Style, eCleSysRegistre_Ressource.Nom_Machine)
                Else
                    strTitreChart = _oBag.Local.GetText(My.Resources.ID_RES, "_#1327", "Machine")
                End If

                strTitreChart = strTitreChart & " : " & v_ressource.LIB_RESSOURCE
                ' COULEUR is stored as a packed ARGB integer.
                v_color_Machine = Color.FromArgb(v_ressource.COULEUR)

                ' Computed twice over the same dates and scale. The False call fills the specific
                ' charge, the capacity and the legend; the True call fills the generic charge and
                ' capacity without a legend. Both calls reuse v_listDate.
                Me.Diagramme_Calculer_Charge_Ressource(v_ressource, v_dateDebut, v_dateFin, p_echelle, v_listDate, v_listChargeSpec, v_listCapaciteSpec, v_listLegend, False)
                Me.Diagramme_Calculer_Charge_Ressource(v_ressource, v_dateDebut, v_dateFin, p_echelle, v_listDate, v_listChargeGenerique, v_listCapaciteGenerique, Nothing, True)

                v_chart = Diagramme_Nouveau
                v_area = v_chart.Ajouter_Diagramme(False)
                v_chart.Nom_Diagramme = strTitreChart
                v_chart.Ajouter_Titre(v_area, strTitreChart, v_color_Machine)
                ' Each chart receives, in this order, the specific charge, the generic charge, the
                ' specific capacity and the legend.
                Me.Diagramme_Ajouter_Area(v_chart, v_area, v_listDate, v_listChargeSpec, v_listChargeGenerique, v_listCapaciteSpec, v_listLegend)
                v_chartCount += 1
            Next
        End If
        'Diagramme par groupe par rapport à la sélection
        If p_selection = 1 Then
            If Me.trv_Ressource.Groupe_SelectedList.Count < 1 Then
                Exit Sub
            End If

            ' Keyed by group ORDRE only, so groups are drawn in ORDRE order; SortedList.Add throws
            ' if two selected groups share an ORDRE or the same code is selected twice.
            Dim v_dic As SortedList(Of Integer, String) = New SortedList(Of Integer, String)
            'Groupe dans le dataset
            For Each v_strCodeGroupe As String In Me.trv_Ressource.Groupe_SelectedList
                v_groupeRessource = Me._oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(v_strCodeGroupe)
                If v_groupeRessource IsNot Nothing Then
                    v_dic.Add(v_groupeRessource.ORDRE, v_groupeRessource.COD_GROUPE_RESSOURCE)
                Else
                    v_listGroupeSup.Add(v_strCodeGroupe)
                End If
            Next

            For Each strCodeRes In v_listGroupeSup
                Me.trv_Ressource.Groupe_SelectedList.Remove(strCodeRes)
            Next

            For Each v_strCodeGroupe As String In v_dic.Values
                v_groupeRessource = Me._oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(v_strCodeGroupe)
                ' Resetting to Nothing restarts the totals for each group; the first resource
                ' below resizes the arrays.
                v_listDateGround = Nothing
                ' Filters rows on the group code, quoted by SqlTools.PrepareString, sorts them by
                ' ORDRE and returns only current rows.
                v_clePrefix = _oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & " = " & SqlTools.PrepareString(v_groupeRessource.COD_GROUPE_RESSOURCE)
                v_listRessource = _oPlanning.dsRessource.RESSOURCE.Select(v_clePrefix, "ORDRE", DataViewRowState.CurrentRows)

                For Each v_ressource In v_listRessource
                    If v_ressource.RowState <> DataRowState.Deleted Then
                        Me.Diagramme_Calculer_Charge_Ressource(v_ressource, v_dateDebut, v_dateFin, p_echelle, v_listDate, v_listChargeSpec, v_listCapaciteSpec, v_listLegend, False)
                        Me.Diagramme_Calculer_Charge_Ressource(v_ressource, v_dateDebut, v_dateFin, p_echelle, v_listDate, v_listChargeGenerique, v_listCapaciteGenerique, Nothing, True)
                        ' All resources in one build share the same dates and scale, so arrays
                        ' sized from the first resource also fit the later ones.
                        If v_listDateGround Is Nothing Then
                            ReDim v_listDateGround(v_listDate.Length - 1)
                            ReDim v_listChargeGround(v_listDate.Length - 1)
                            ReDim v_listCapaciteGround(v_listDate.Length - 1)
                            ReDim v_listChargeGeneriqueGround(v_listDate.Length - 1)
                        End If

                        ' Example: two resources with a specific charge of 3 and 5 in the same
                        ' period give 8 in that period of the group total; the dates are simply
                        ' overwritten with equal values.
                        For vi = 0 To v_listDate.Length - 1
                            v_listDateGround(vi) = v_listDate(vi)
                            v_listChargeGround(vi) += v_listChargeSpec(vi)
                            v_listCapaciteGround(vi) += v_listCapaciteSpec(vi)
                            v_listChargeGeneriqueGround(vi) += v_listChargeGenerique(vi)


                        Next

                        ' In group scope, per-resource charts appear only when the machine
                        ' checkbox is set, and they come before their group's chart in the panel.
                        If p_subMachine = True Then
                            If Me._oPlanning.Mode_Service Then
                                strTitreChart = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Generique, eSousChapitreSysRegistre_General.Style, eCleSysRegistre_Ressource.Nom_Machine)
                            Else
                                strTitreChart = _oBag.Local.GetText(My.Resources.ID_RES, "_#1327", "Machine")
                            End If

                            strTitreChart = strTitreChart & " : " & v_ressource.LIB_RESSOURCE
                            v_color_Machine = Color.FromArgb(v_ressource.COULEUR)

                            v_chart = Diagramme_Nouveau

                            v_chart.Nom_Diagramme = strTitreChart
                            v_area = v_chart.Ajouter_Diagramme(False)

                            v_chart.Ajouter_Titre(v_area, strTitreChart, v_color_Machine)
                            Me.Diagramme_Ajouter_Area(v_chart, v_area, v_listDate, v_listChargeSpec, v_listChargeGenerique, v_listCapaciteSpec, v_listLegend)
                            v_chartCount += 1
                        End If
                    End If


                Next

                ' In this scope the group chart is added whatever p_subSection is. If the group
                ' has no current resource, the Ground arrays are still Nothing when passed on, and
                ' v_listLegend holds whatever the last computed resource left in it.
                v_color_Section = Color.FromArgb(v_groupeRessource.COULEUR)

                ' The group title prefix always comes from the registry here, with no service-mode
                ' branch.
                strTitreChart = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Generique, eSousChapitreSysRegistre_General.Style, eCleSysRegistre_Ressource.Nom_Groupe_Ressource) & " : " & v_groupeRessource.LIB_GROUPE_RESSOURCE

                v_chart = Diagramme_Nouveau
                v_chart.Nom_Diagramme = strTitreChart
                v_area = v_chart.Ajouter_Diagramme(False)
                v_chart.Ajouter_Titre(v_area, strTitreChart, v_color_Section)
                Me.Diagramme_Ajouter_Area(v_chart, v_area, v_listDateGround, v_listChargeGround, v_listChargeGeneriqueGround, v_listCapaciteGround, v_listLegend)
                v_chartCount += 1
            Next
        End If

        'Diagramme de toutes les ressources
        If p_selection = 0 Then

            ' The global arrays stay Nothing until the first resource of any group, so they add up
            ' all groups together.
            v_listDateGlobal = Nothing
            v_clePrefix = ""
            Dim v_listGroupeRessource() As dsGroupeRessource0.GROUPE_RESSOURCERow
            ' An empty filter returns every current group, sorted by ORDRE.
            v_listGroupeRessource = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.Select(v_clePrefix, "ORDRE", DataViewRowState.CurrentRows)

            ' Constitution d'un nouveau diagramme pour chaque groupe de ressources
            For Each v_groupeRessource In v_listGroupeRessource
                If v_groupeRessource.RowState <> DataRowState.Deleted Then

                    v_listDateGround = Nothing
                    v_clePrefix = _oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & " = " & SqlTools.PrepareString(v_groupeRessource.COD_GROUPE_RESSOURCE)
                    ' Unlike the group scope, resources here are selected without a sort order.
                    v_listRessource = _oPlanning.dsRessource.RESSOURCE.Select(v_clePrefix, "", DataViewRowState.CurrentRows)

                    For Each v_ressource In v_listRessource
                        If v_ressource.RowState <> DataRowState.Deleted Then
                            Me.Diagramme_Calculer_Charge_Ressource(v_ressource, v_dateDebut, v_dateFin, p_echelle, v_listDate, v_listChargeSpec, v_listCapaciteSpec, v_listLegend, False)
                            Me.Diagramme_Calculer_Charge_Ressource(v_ressource, v_dateDebut, v_dateFin, p_echelle, v_listDate, v_listChargeGenerique, v_listCapaciteGenerique, Nothing, True)


                            'Initialisation des listes pour chaque groupe de ressource (diagramme par groupe) 
                            If v_listDateGround Is Nothing Then
                                ReDim v_listDateGround(v_listDate.Length - 1)
                                ReDim v_listChargeGround(v_listDate.Length - 1)
                                ReDim v_listCapaciteGround(v_listDate.Length - 1)
                                ReDim v_listChargeGeneriqueGround(v_listDate.Length - 1)
                            End If

                            If v_listDateGlobal Is Nothing Then
                                ReDim v_listDateGlobal(v_listDate.Length - 1)
                                ReDim v_listChargeGlobal(v_listDate.Length - 1)
                                ReDim v_listCapaciteGlobal(v_listDate.Length - 1)
                                ReDim v_listChargeGeneriqueGlobal(v_listDate.Length - 1)
                            End If
                            For vi = 0 To v_listDate.Length - 1

                                v_listDateGround(vi) = v_listDate(vi)
                                v_listChargeGround(vi) += v_listChargeSpec(vi)
                                v_listCapaciteGround(vi) += v_listCapaciteSpec(vi)
                                v_listChargeGeneriqueGround(vi) += v_listChargeGenerique(vi)

                                v_listDateGlobal(vi) = v_listDate(vi)
                                v_listChargeGlobal(vi) += v_listChargeSpec(vi)
                                v_listCapaciteGlobal(vi) += v_listCapaciteSpec(vi)
                                v_listChargeGeneriqueGlobal(vi) += v_listChargeGenerique(vi)

                            Next

                            'Constitution des diagrammes par machine
                            If p_subMachine = True Then
                                If Me._oPlanning.Mode_Service Then
                                    strTitreChart = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Generique, eSousChapitreSysRegistre_General.Style, eCleSysRegistre_Ressource.Nom_Machine)
                                Else
                                    strTitreChart = _oBag.Local.GetText(My.Resources.ID_RES, "_#1327", "Machine")
                                End If

                                strTitreChart = strTitreChart & " : " & v_ressource.LIB_RESSOURCE
                                v_color_Machine = Color.FromArgb(v_ressource.COULEUR)

                                v_chart = Diagramme_Nouveau
                                v_chart.Nom_Diagramme = strTitreChart
                                v_area = v_chart.Ajouter_Diagramme(False)
                                v_chart.Ajouter_Titre(v_area, strTitreChart, v_color_Machine)

                                Me.Diagramme_Ajouter_Area(v_chart, v_area, v_listDate, v_listChargeSpec, v_listChargeGenerique, v_listCapaciteSpec, v_listLegend)
                                v_chartCount += 1
                            End If

                        End If
                    Next


                    'Création Nouveau graphique groupe
                    If p_subSection = True AndAlso v_listRessource.Length > 0 Then
                        strTitreChart = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Generique, eSousChapitreSysRegistre_General.Style, eCleSysRegistre_Ressource.Nom_Groupe_Ressource) & " : " & v_groupeRessource.LIB_GROUPE_RESSOURCE


                        v_color_Section = Color.FromArgb(v_groupeRessource.COULEUR)
                        v_chart = Diagramme_Nouveau
                        v_chart.Nom_Diagramme = strTitreChart
                        v_area = v_chart.Ajouter_Diagramme(False)
                        v_chart.Ajouter_Titre(v_area, strTitreChart, v_color_Section)

                        Me.Diagramme_Ajouter_Area(v_chart, v_area, v_listDateGround, v_listChargeGround, v_listChargeGeneriqueGround, v_listCapaciteGround, v_listLegend)

                        v_chartCount += 1

                    End If
                End If
            Next

            'ajoute donnees global
            v_chart = Diagramme_Nouveau
            ' The global chart is always added in scope 0, coloured Orchid, after every machine
            ' and group chart.
            v_chart.Nom_Diagramme = _oLocal.GetText(My.Resources.ID_RES, "_#0939", "Global")

            v_area = v_chart.Ajouter_Diagramme(False)
            v_chart.Ajouter_Titre(v_area, _oLocal.GetText(My.Resources.ID_RES, "_#0939", "Global"), v_color_Global)

            Me.Diagramme_Ajouter_Area(v_chart, v_area, v_listDateGlobal, v_listChargeGlobal, v_listChargeGeneriqueGlobal, v_listCapaciteGlobal, v_listLegend)
            v_chartCount += 1
        End If

        ' The general title goes only on the first chart in the panel. It uses plural wording when
        ' more than one chart was added, followed by a second line with both dates in short date
        ' format.
        If v_chartCount > 0 Then
            v_chart = DirectCast(Me.flp_Graphique.Controls.Item(0), CtlChart)
            If v_chartCount > 1 Then
                v_chart.Titre_General = _oLocal.GetText(My.Resources.ID_RES, "_#0941", "Histogrammes de charge")
            Else
                v_chart.Titre_General = _oLocal.GetText(My.Resources.ID_RES, "_#0940", "Histogramme de charge")
            End If

            v_chart.Titre_General &= Environment.NewLine &
                                         _oLocal.GetText(My.Resources.ID_RES, "_#0942", "du %1 au %2", {v_dateDebut.ToString("d"), v_dateFin.ToString("d")})

        End If


    End Sub

End Class
