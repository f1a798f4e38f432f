' Administration dialog for one planning database. It shows the file path, version and access-lock
' details, a filtered session history, per-file and per-table size statistics, and maintenance
' actions: lock removal, maintenance toggle, session purge and compaction. All data comes from the
' claAppAdminBase handed to Formulaire_Configurer, which must run after the claBag constructor.
' That method builds the three grids, binds them to DataViews over the datasets the admin object
' fills, and only then sets _FormulaireCharge so UI event handlers start acting. Successful
' maintenance actions re-read the lock details and re-lay the maintenance tab, and printing
' follows whichever tab is selected when the preview runs.
Imports CalreVo.Kernel
Imports CalreVo.Controls

Public Class frmAdminDetailBase
    Private _oBag As claBag
    ''' <summary>
    ''' Source of every caption and message on the form; it is taken from the claBag, so the
    ''' parameterless constructor leaves it Nothing.
    ''' </summary>
    Private _oLocal As CalreVo.Kernel.ClaLocalisation
    ''' <summary>
    ''' Admin object bound in Formulaire_Configurer; every load, lock, maintenance and purge call
    ''' goes through it.
    ''' </summary>
    Private _oBaseAdmin As DirectPlanning.AppLayer.claAppAdminBase
    Private _Win_Print As claWinPrint
    ''' <summary>
    ''' Used only when printing the info-base tab, to draw its data boxes.
    ''' </summary>
    Private _oVSCtlManager As New CalreVo.Controls.VSCtlManager
    ''' <summary>
    ''' Typed dataset created once in Session_Init_Grille and then refilled by each
    ''' Session_Charger_liste; the session detail form receives this same instance.
    ''' </summary>
    Private ds_ListeSession As dsSysSession
    Private ds_ListeTable, ds_ListeFichier As DataSet
    Private dv_ListeSession, dv_ListeTable, dv_ListeFichier As DataView
    ''' <summary>
    ''' True when the planning is open on this base; Formulaire_Agencer_Maintenance then disables
    ''' every maintenance control.
    ''' </summary>
    Private _flag_Base_ouverte As Boolean
    ''' <summary>
    ''' Stays False until Formulaire_Configurer has bound all grids and views; click, validation and
    ''' double-click handlers check it so that events raised during setup do not touch views that
    ''' are still Nothing.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard for ong_ListeX_Resize, which resizes the other tab pages and so raises
    ''' their Resize events in turn.
    ''' </summary>
    Private _FormulaireResize As Boolean = False

    ''' <summary>
    ''' Designer constructor: without a claBag, _oLocal stays Nothing, so Formulaire_Localiser is
    ''' skipped and Formulaire_Configurer cannot be used on an instance built this way.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' Runtime constructor: the bag and its localisation must be stored before InitializeComponent
    ''' and Formulaire_Localiser, because the localisation step reads _oLocal.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag)
        _oBag = p_oBag
        _oLocal = p_oBag.Local

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Formulaire_Initialiser()
        Formulaire_Localiser()
    End Sub

    Public Sub Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' Replaces each designer caption with its localised text; the third GetText argument is the
    ''' text used when the key has no translation.
    ''' </summary>
    Public Sub Formulaire_Localiser()
        ong_general.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1540", "Général")
        ong_sessions.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2326", "Sessions")
        ong_infosbase.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2327", "Infos base")
        ong_infosTables.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2328", "Infos tables")
        ong_maintenance.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2329", "Maintenance")
        grp_InfoBase.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2303", "Informations sur la base")
        grp_Verrou.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2330", "Verrou d'accès à la base")

        txt_NomBase.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2305", "Nom de la base")
        txt_DescriptionBase.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2306", "Description la base")
        txt_VersionBase.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2307", "Version de la base")
        txt_Verrou.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2308", "Verrou d'accès")
        txt_DateVerrou.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2331", "Date du verrou")
        txt_UserVerrou.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2332", "Auteur du verrou")

        lbl_ModeEmploi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2333", "Cliquez sur la case à cocher pour activer le bouton situé à sa droite.")
        lbl_SupprLock.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2334", "Utilisé suite à une anomalie où le verrou d'accès n'aurait pas été supprimé automatiquement.")
        lbl_PurgeHisto.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2335", "Epurer l'historique des sessions.")
        lbl_CompacterBase.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2336", "Compactage de la base de données.")

        txt_InfoSize.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2337", "Taille base")
        lbl_Fichiers.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2338", "Fichiers")
        txt_InfoReserved.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2339", "Alloué")
        txt_InfoUnallocated.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2340", "Non alloué")
        txt_InfoSize_Data.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2341", "Données")
        txt_InfoSize_Index.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2342", "Index")
        txt_InfoUnused.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2343", "Non utilisé")

        btn_SupprLock.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2344", "Supprimer le verrou d'accès")
        btn_EpurerSessions.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2345", "Epurer la base")
        btn_CompacterBase.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2346", "Compacter la base")

        btn_StatsImprimer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0691", "Imprimer")
        btn_Fermer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0684", "Fermer")

        pop_ts_ModifierSession.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2347", "Consulter une session")
    End Sub

    ''' <summary>
    ''' Must be called once before the form is shown. The order matters: Session_Init_Grille creates
    ''' ds_ListeSession, which the join columns and Session_Charger_liste both use. _Win_Print must
    ''' exist before any print button is used. _FormulaireCharge is set last so event handlers stay
    ''' inert during loading. It always returns True.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBaseAdmin As DirectPlanning.AppLayer.claAppAdminBase, ByVal p_flag_Base_ouverte As Boolean) As Boolean
        Me._oBaseAdmin = p_oBaseAdmin
        _flag_Base_ouverte = p_flag_Base_ouverte

        ' The %1 placeholder in the title receives the database file path.
        Text = _oLocal.GetText(My.Resources.ID_RES, "_#2348", "Administration de la base %1", _oBaseAdmin.FileInfo.FilePath)

        Base_Afficher_Info()

        Session_Init_Grille()
        Fichier_Init_Grille()
        Table_Init_Grille()

        _Win_Print = New claWinPrint(_oBag, PrintDocument1)

        ' Each load binds its grid to a new DataView and selects the first row when the view has
        ' rows.
        Session_Charger_liste()
        Fichier_Charger_liste()
        Table_Charger_liste()

        Base_Charger_Infos_base()

        Formulaire_Agencer_Maintenance()
        _FormulaireCharge = True

        Return True
    End Function

    ''' <summary>
    ''' Both check boxes are cleared first so that their CheckedChanged handlers disable the lock
    ''' and maintenance buttons; each button then needs an explicit tick before it can be clicked.
    ''' This runs again after each lock removal or maintenance toggle so the controls match the new
    ''' state.
    ''' </summary>
    Private Sub Formulaire_Agencer_Maintenance()
        'verrou
        chk_SupprLock.Checked = False
        chk_Maintenance.Checked = False
        ' With the planning open, every maintenance action is blocked whatever the admin object
        ' reports.
        If _flag_Base_ouverte Then
            lbl_Warning.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2349", "Veuillez fermer le planning pour accèder aux fonctions de maintenance.")
            chk_SupprLock.Enabled = False
            chk_Maintenance.Enabled = False
            btn_EpurerSessions.Enabled = False
            btn_CompacterBase.Enabled = False
        Else
            lbl_Warning.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2350", "Attention ! Les fonctions de maintenance ci-dessous sont à utiliser avec une extrème prudence et seulement par un administrateur confirmé.")
            ' When the base is closed, the two guarded actions depend on what the admin object
            ' allows, while purge and compaction are always enabled.
            chk_SupprLock.Enabled = _oBaseAdmin.SupprLock_Possible
            chk_Maintenance.Enabled = _oBaseAdmin.Maintenance_Possible
            btn_EpurerSessions.Enabled = True
            btn_CompacterBase.Enabled = True
        End If

        ' The same button both enters and leaves maintenance, so its caption and hint follow the
        ' current state.
        If _oBaseAdmin.En_Maintenance Then
            btn_Maintenance.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2351", "Mettre la base en service")
            lbl_Maintenance.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2352", "Pour autoriser l'accès au planning")
        Else
            btn_Maintenance.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2353", "Basculer la base en maintenance")
            lbl_Maintenance.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2354", "Pour empêcher tout accès au planning. Aucun verrou ne doit être présent.")
        End If
    End Sub

    ''' <summary>
    ''' Shows a row count only on the sessions tab. The count comes from the filtered view, while
    ''' the warning tests the unfiltered table. For example, 1000 loaded rows with 12 in error and
    ''' the error filter on show "12 enregistrements" plus the 1000-row warning.
    ''' </summary>
    Private Sub Formulaire_afficher_statut()
        If Ongr_Admin.SelectedTab Is ong_sessions Then
            bar_Statut.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2355", "%1 enregistrements", dv_ListeSession.Count)
            ' An exact count of 1000 loaded rows is taken as the sign that the read was cut off at
            ' that limit.
            If ds_ListeSession.SYS_SESSION.Rows.Count = 1000 Then 'limite du datagrid atteinte
                bar_Statut.Text &= "  (" & _oLocal.GetText(My.Resources.ID_RES, "_#2356", "Lecture limitée à %1 enregistrements !", 1000) & ")"
            End If
        Else
            bar_Statut.Text = ""
        End If
    End Sub

    Private Sub SetWaitCursor()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub
    Private Sub SetDefaultCursor()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Setting DialogResult on a form shown with ShowDialog closes it, so Escape ends the dialog
    ''' with Abort.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            DialogResult = DialogResult.Abort
        End If
    End Sub

    ''' <summary>
    ''' All five tab pages share this handler. The page that raised the event imposes its size on
    ''' the other four, then the three grids recompute their autosize columns and repaint.
    ''' </summary>
    Private Sub ong_ListeX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ong_infosbase.Resize, ong_sessions.Resize, ong_general.Resize, ong_infosTables.Resize, ong_maintenance.Resize
        If Not _FormulaireResize Then
            ' Set before the Size assignments below, because those assignments raise Resize on the
            ' other pages and would otherwise re-enter this handler without end.
            _FormulaireResize = True

            ong_general.Size = CType(sender, TabPage).Size
            ong_sessions.Size = CType(sender, TabPage).Size
            ong_maintenance.Size = CType(sender, TabPage).Size
            ong_infosbase.Size = CType(sender, TabPage).Size
            ong_infosTables.Size = CType(sender, TabPage).Size

            gri_ListeSession.CalcAutosize()
            gri_ListeTables.CalcAutosize()
            gri_ListeFichiers.CalcAutosize()

            gri_ListeSession.Refresh()
            gri_ListeTables.Refresh()
            gri_ListeFichiers.Refresh()

            _FormulaireResize = False
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the status bar and grids when the tab strip is clicked; before loading finishes,
    ''' dv_ListeSession is still Nothing and Formulaire_afficher_statut would fail.
    ''' </summary>
    Private Sub Ongr_Admin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ongr_Admin.Click
        If Not _FormulaireCharge Then
            Exit Sub
        End If

        Formulaire_afficher_statut()

        gri_ListeSession.Refresh()
        gri_ListeTables.Refresh()
        gri_ListeFichiers.Refresh()
    End Sub

#Region "Informations sur la base"

    ''' <summary>
    ''' Copies the identity and lock fields from the admin object into the boxes. It is also called
    ''' after lock removal and after a maintenance toggle, so it must reflect the object's current
    ''' state.
    ''' </summary>
    Private Sub Base_Afficher_Info()
        'infos base
        txt_NomBase.BoxText = _oBaseAdmin.FileInfo.FilePath
        txt_DescriptionBase.BoxText = _oBaseAdmin.FileInfo.Nom_Courant
        txt_VersionBase.BoxText = _oBaseAdmin.Version_Base

        'verrou
        txt_Verrou.BoxText = _oBaseAdmin.Lib_Lock
        txt_DateVerrou.BoxText = _oBaseAdmin.Date_Lock
        txt_UserVerrou.BoxText = _oBaseAdmin.User_Lock
    End Sub

    ''' <summary>
    ''' Fills the size boxes from the first row of the first table returned. If no table or no row
    ''' comes back, the method leaves and the boxes keep their previous text.
    ''' </summary>
    Private Sub Base_Charger_Infos_base()
        Dim ds As New DataSet
        Dim dr As DataRow

        _oBaseAdmin.Fill_Infos_Base(ds)

        If ds.Tables.Count = 0 Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        dr = ds.Tables(0).Rows(0)
        txt_InfoSize.BoxText = dr("size_base")
        txt_InfoUnallocated.BoxText = dr("unallocated_base")

        txt_InfoReserved.BoxText = dr("reserved")
        txt_InfoSize_Data.BoxText = dr("size_data")
        txt_InfoSize_Index.BoxText = dr("size_index")
        txt_InfoUnused.BoxText = dr("unused")
    End Sub

#End Region

#Region "Maintenance"

    ''' <summary>
    ''' Asks for confirmation first; answering No leaves the lock untouched. Only a True result from
    ''' Supprimer_Verrou refreshes the lock fields and the maintenance layout and shows the success
    ''' message.
    ''' </summary>
    Public Sub Base_Supprimer_Verrous()
        If MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#2324", "ATTENTION ! Etes-vous certain de vouloir supprimer le verrou sur cette base ?!"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
            Exit Sub
        End If

        If _oBaseAdmin.Supprimer_Verrou() Then
            Base_Afficher_Info()
            Formulaire_Agencer_Maintenance()

            MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#2325", "Le verrou a été supprimé avec succès."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Basculer_Maintenance returns -1 when the base is now in service and 1 when it is now in
    ''' maintenance. In both cases the display is refreshed and a message shown; any other value
    ''' leaves the form unchanged and shows nothing.
    ''' </summary>
    Public Sub Base_Basculer_Maintenance()
        Select Case _oBaseAdmin.Basculer_Maintenance
            Case -1 ' maintenant en service
                Base_Afficher_Info()
                Formulaire_Agencer_Maintenance()
                MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#2357", "La base de données est maintenant en service."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case 1 ' maintenant en maintenance
                Base_Afficher_Info()
                Formulaire_Agencer_Maintenance()
                MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#2358", "La base de données a été mise en maintenance."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Select
    End Sub

    ''' <summary>
    ''' Shows the wait cursor during the shrink and reorganisation of the database at the current
    ''' file path. The success message appears only when that call returns True.
    ''' </summary>
    Private Sub Base_Compacter()
        Me.Cursor = Cursors.WaitCursor

        If _oBaseAdmin.ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes(_oBaseAdmin.FileInfo.FilePath) Then
            MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#2359", "La compression et réorganisation de la base %1 s'est terminée avec succès.", _oBaseAdmin.FileInfo.FilePath), _oLocal.GetText(My.Resources.ID_RES, "_#2360", "Compactage de la base"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "Fichiers"

    ''' <summary>
    ''' Builds the five columns of the physical-file grid. The DataGrid applies a table style only
    ''' when its MappingName equals the bound table's name, so "datainfo" must match the table
    ''' produced by Fill_Liste_Fichier.
    ''' </summary>
    Private Sub Fichier_Init_Grille()
        Dim tabStyle As New System.Windows.Forms.DataGridTableStyle()
        Dim gridCols(4) As VSDataGridTextBoxColumn

        'création des colonnes de la table
        For i As Integer = 0 To 4
            gridCols(i) = New VSDataGridTextBoxColumn(i)
            ' Each column's CellFormat goes to the same handler, so every cell gets the grid's row
            ' brushes.
            AddHandler gridCols(i).CellFormat, AddressOf Fichier_FormatterCellules
        Next

        'réglage des attributs de la grille
        With gri_ListeFichiers
            .CaptionText = _oLocal.GetText(My.Resources.ID_RES, "_#2364", "Fichiers physiques")
            .TableStyles.Add(tabStyle)
        End With

        'Réglage des attributs de la table
        With tabStyle
            ' The columns must be in the style before the per-column settings below; AddRange
            ' keeps array order, so index i is display position i.
            .GridColumnStyles.AddRange(gridCols)
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "datainfo"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            .AlternatingBackColor = Color.Cyan
        End With

        'Réglage de l'affichage des colonnes
        With gridCols(0)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2365", "Nom Fichier")
            .MappingName = "name"
            .Width = 150
            .Autosize = True
        End With

        With gridCols(1)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0086", "Type")
            .MappingName = "type"
            .Width = 60
        End With

        With gridCols(2)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2366", "Taille fichier (Ko)")
            .MappingName = "size_base"
            .Width = 90
            .ColumnType = eTextBoxColumnType.ColInt
            .TextAlignment = StringAlignment.Far
            ' Zero handling differs from size_max, which uses ZeroSignificant, so the two size
            ' columns treat a zero value differently.
            .ZeroValue = eTextBoxZero.ZeroEmpty
            .ThousandsVisible = True
        End With

        With gridCols(3)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2367", "Taille maxi (Ko)")
            .MappingName = "size_max"
            .Width = 90
            .ColumnType = eTextBoxColumnType.ColInt
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroSignificant
            .ThousandsVisible = True
        End With

        With gridCols(4)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2368", "Incrément")
            .MappingName = "increment"
            .Width = 90
        End With

        gri_ListeFichiers.CalcAutosize()
    End Sub

    Private Sub Fichier_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeFichiers.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Binds the file list, then totals file sizes by kind for the data and log boxes. If the fill
    ''' yields no table, it returns before binding, and the grid and totals keep their previous
    ''' values.
    ''' </summary>
    Private Sub Fichier_Charger_liste()
        Dim dr As DataRow
        Dim lng_Size_data As Int32 = 0
        Dim lng_Size_log As Int32 = 0

        dv_ListeFichier = New DataView

        _oBaseAdmin.Fill_Liste_Fichier(ds_ListeFichier)
        If ds_ListeFichier.Tables.Count() = 0 Then
            Exit Sub
        End If

        dv_ListeFichier.Table = ds_ListeFichier.Tables(0)
        gri_ListeFichiers.DataSource = dv_ListeFichier
        gri_ListeFichiers.DataMember = ""

        Fichier_Filtrer_Liste()

        ' A type starting with "data" adds to the data total and one starting with "log" to the
        ' log total; the match is case-sensitive and other types are ignored. For example, rows
        ' data 1024, data 512 and log 256 give 1536 and 256.
        For Each dr In ds_ListeFichier.Tables(0).Rows
            If dr("type").ToString.StartsWith("data") Then
                ' Val reads the leading number of the cell text and yields 0 for an empty or
                ' non-numeric value; the Double sum is converted back to Int32 at each step.
                lng_Size_data += Val(dr("size_base"))
            ElseIf dr("type").ToString.StartsWith("log") Then
                lng_Size_log += Val(dr("size_base"))
            End If
        Next

        txt_InfoFileData.BoxText = lng_Size_data
        txt_InfoFileLog.BoxText = lng_Size_log
    End Sub

    ''' <summary>
    ''' Sorting by name means row 0 of the view, which is selected here, is the first file
    ''' alphabetically.
    ''' </summary>
    Private Sub Fichier_Filtrer_Liste()
        dv_ListeFichier.Sort = "name"

        If dv_ListeFichier.Count > 0 Then
            gri_ListeFichiers.Select(0)
        End If
    End Sub

#End Region

#Region "Sessions"

    ''' <summary>
    ''' Builds the thirteen columns of the session history grid and creates ds_ListeSession. That
    ''' dataset must exist before the join columns, because they are built from its TYPE_SESSION and
    ''' SYS_USER tables.
    ''' </summary>
    Private Sub Session_Init_Grille()
        Dim tabStyle As New System.Windows.Forms.DataGridTableStyle()
        Dim gridCols(12) As VSDataGridTextBoxColumn

        ds_ListeSession = New dsSysSession

        'création des colonnes de la table
        For i As Integer = 0 To 12
            ' Columns 1 and 2 keep the foreign keys type_session and id_user as MappingName. They
            ' show the label or user name reached through the named relation rather than the raw
            ' key.
            Select Case i
                Case 1 'type session
                    gridCols(i) = New VSDataGridJoinTextBoxColumn(i, "TYPE_SESSION_SYS_SESSION", ds_ListeSession.TYPE_SESSION.LIB_TYPE_SESSIONColumn)
                Case 2 'user
                    gridCols(i) = New VSDataGridJoinTextBoxColumn(i, "SYS_USER_SYS_SESSION", ds_ListeSession.SYS_USER.NOM_PRENOM_USERColumn)
                Case Else
                    gridCols(i) = New VSDataGridTextBoxColumn(i)
            End Select

            AddHandler gridCols(i).CellFormat, AddressOf Session_FormatterCellules
        Next

        'réglage des attributs de la grille
        With gri_ListeSession
            .CaptionText = _oLocal.GetText(My.Resources.ID_RES, "_#2369", "Historique des sessions sur le planning")
            .TableStyles.Add(tabStyle)
        End With

        'Réglage des attributs de la table
        With tabStyle
            .GridColumnStyles.AddRange(gridCols)
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "sys_session"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            .AlternatingBackColor = Color.Cyan
        End With

        'Réglage de l'affichage des colonnes
        With gridCols(0)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2846", "N°")
            .MappingName = "id_Session"
            .Width = 45
            .ColumnType = eTextBoxColumnType.ColInt
            .TextAlignment = StringAlignment.Far
        End With

        With gridCols(1)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0086", "Type")
            .MappingName = "type_session"
            .Width = 80
        End With

        With gridCols(2)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1817", "Utilisateur")
            .MappingName = "id_user"
            .Width = 80
        End With

        With gridCols(3)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1327", "Machine")
            .MappingName = "machine_name"
            .Width = 80
        End With

        With gridCols(4)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2370", "Terminée")
            .MappingName = "flag_session_terminee"
            .Width = 50
            .ColumnType = eTextBoxColumnType.ColBool
        End With

        With gridCols(5)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0644", "Début")
            .MappingName = "date_debut"
            .Width = 110
            .ColumnType = eTextBoxColumnType.ColDate
            ' All date columns use the same sortable year-month-day format with seconds.
            .Format = "yyyy-MM-dd HH:mm:ss"
        End With

        With gridCols(6)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2371", "Dernière sauvegarde")
            .MappingName = "date_derniere_sauvegarde"
            .Width = 110
            .ColumnType = eTextBoxColumnType.ColDate
            .Format = "yyyy-MM-dd HH:mm:ss"
        End With

        With gridCols(7)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#3288", "Nb. sauvegardes")
            .MappingName = "nb_sauvegardes"
            .Width = 110
            .ColumnType = eTextBoxColumnType.ColInt
        End With

        With gridCols(8)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2372", "Dernier import")
            .MappingName = "date_dernier_import"
            .Width = 110
            .ColumnType = eTextBoxColumnType.ColDate
            .Format = "yyyy-MM-dd HH:mm:ss"
        End With

        With gridCols(9)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#3289", "Nb. imports")
            .MappingName = "nb_imports"
            .Width = 110
            .ColumnType = eTextBoxColumnType.ColInt
        End With

        With gridCols(10)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0645", "Fin")
            .MappingName = "date_fin"
            .Width = 110
            .ColumnType = eTextBoxColumnType.ColDate
            .Format = "yyyy-MM-dd HH:mm:ss"
        End With

        With gridCols(11)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur")
            .MappingName = "flag_session_terminee_en_erreur"
            .Width = 50
            .ColumnType = eTextBoxColumnType.ColBool
        End With

        With gridCols(12)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2373", "Message d'erreur")
            .MappingName = "message_erreur"
            .Width = 60
            .Autosize = True
        End With

        gri_ListeSession.CalcAutosize()
    End Sub

    Private Sub Session_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeSession.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens that session's detail, but only once loading has finished.
    ''' </summary>
    Private Sub gri_ListeSession_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeSession.DoubleClick
        If Not _FormulaireCharge Then
            Exit Sub
        End If

        Session_Modifier()
    End Sub

    ''' <summary>
    ''' Reloads sessions for the id and date filters and rebinds a new view on the same typed table.
    ''' An empty end date means today. The id box goes through Val, so an empty box passes 0 and
    ''' "12abc" passes 12.
    ''' </summary>
    Private Sub Session_Charger_liste()
        Dim dat_min, dat_max As DateTime

        dat_min = dat_FiltreSessionDebut.BoxDate
        If dat_FiltreSessionFin.IsNullDate Then
            dat_max = Today
        Else
            dat_max = dat_FiltreSessionFin.BoxDate
        End If

        _oBaseAdmin.Fill_Liste_Session(ds_ListeSession, Val(txt_FiltreSessionId.BoxText), dat_min, dat_max)
        dv_ListeSession = New DataView
        dv_ListeSession.Table = ds_ListeSession.SYS_SESSION
        gri_ListeSession.DataSource = dv_ListeSession
        gri_ListeSession.DataMember = ""

        ' Reapplies the error filter and the descending sort to the new view, then refreshes the
        ' status bar.
        Session_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' Builds the row filter; the only condition is the error flag, combined through
    ''' SqlTools.addAnd. Case sensitivity is turned off on the table before the filter is set.
    ''' </summary>
    Private Sub Session_Filtrer_Liste()
        Dim strFiltre As String = ""

        If chk_FiltreSessionErreur.Checked Then
            SqlTools.addAnd(strFiltre, "flag_session_terminee_en_erreur=true")
        End If

        Try
            dv_ListeSession.Table.CaseSensitive = False
            dv_ListeSession.RowFilter = strFiltre
        Catch
            dv_ListeSession.RowFilter = ""
            MessageBox.Show(Me, "Internal error !", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Sorting by descending id puts the highest session number first, and that is the row
        ' selected next.
        dv_ListeSession.Sort = "id_Session desc"

        If dv_ListeSession.Count > 0 Then
            gri_ListeSession.Select(0)
        End If

        Formulaire_afficher_statut()
    End Sub

    ''' <summary>
    ''' Opens the detail of the selected session as a modal dialog. CurrentRowIndex is -1 when no
    ''' row is selected.
    ''' </summary>
    Public Sub Session_Modifier()
        If gri_ListeSession.CurrentRowIndex = -1 Then
            Exit Sub
        End If

        ' The grid index is a position in dv_ListeSession, which is the grid's data source, so it
        ' already accounts for the current filter and sort.
        Dim drv As DataRowView = dv_ListeSession(gri_ListeSession.CurrentRowIndex)
        Dim dr_Current As dsSysSession.SYS_SESSIONRow = drv.Row()
        Dim Form_SessionDetail As frmAdminDetailSession = New frmAdminDetailSession(_oBag)

        With Form_SessionDetail
            .StartPosition = FormStartPosition.CenterParent
            ' The detail form gets the whole dataset plus the session id. It is shown only if its
            ' own configuration succeeds, and it is disposed in every case.
            If .Formulaire_Configurer(ds_ListeSession, dr_Current.ID_SESSION) Then
                .ShowDialog()
            End If
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Asks how many months of history to keep, deletes older sessions through the admin object,
    ''' reports the deleted row count and reloads the list.
    ''' </summary>
    Private Sub Session_Epurer()
        Dim dat_Limite As DateTime
        Dim lng_nb_lignes As Int32 = 0
        Dim Form_Epurer As New frmEpurerMois(_oBag)

        With Form_Epurer
            .Text = _oLocal.GetText(My.Resources.ID_RES, "_#2374", "Epuration de l'historique des sessions")
            .StartPosition = FormStartPosition.CenterParent
            .Formulaire_Configurer(_oLocal.GetText(My.Resources.ID_RES, "_#2375", "Nombre de mois d'historique de session à conserver") & " :", 2)

            ' Cancelling the dialog or keeping 0 months ends the purge without deleting anything;
            ' the dialog is disposed on each path.
            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                .Dispose()
                Exit Sub
            End If

            If .NbMois = 0 Then
                .Dispose()
                Exit Sub
            Else
                ' The limit is today at midnight minus NbMois months; for example, NbMois 3 keeps
                ' sessions from the last three calendar months.
                dat_Limite = Today.AddMonths(.NbMois * -1)
                .Dispose()
            End If
        End With

        lng_nb_lignes = _oBaseAdmin.Epurer_Sessions(dat_Limite)

        MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#2376", "%1 enregistrements ont été supprimés de la table sys_session", lng_nb_lignes), _oLocal.GetText(My.Resources.ID_RES, "_#2374", "Epuration de l'historique des sessions"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Session_Charger_liste()
    End Sub
#End Region

#Region "Tables"

    ''' <summary>
    ''' Builds the six columns of the per-table statistics grid; it uses the same "datainfo"
    ''' table-style name as the file grid.
    ''' </summary>
    Private Sub Table_Init_Grille()
        Dim tabStyle As New System.Windows.Forms.DataGridTableStyle()
        Dim gridCols(5) As VSDataGridTextBoxColumn

        'création des colonnes de la table
        For i As Integer = 0 To 5
            gridCols(i) = New VSDataGridTextBoxColumn(i)
            AddHandler gridCols(i).CellFormat, AddressOf Table_FormatterCellules
        Next

        'réglage des attributs de la grille
        With gri_ListeTables
            .CaptionText = _oLocal.GetText(My.Resources.ID_RES, "_#2377", "Tables")
            .TableStyles.Add(tabStyle)
        End With

        'Réglage des attributs de la table
        With tabStyle
            .GridColumnStyles.AddRange(gridCols)
            .GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "datainfo"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            .AlternatingBackColor = Color.Cyan
        End With

        'Réglage de l'affichage des colonnes
        With gridCols(0)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2378", "Nom table")
            .MappingName = "name"
            .Width = 140
            .Autosize = True
        End With

        With gridCols(1)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2379", "Nombre enregistrements")
            .MappingName = "rows"
            .Width = 140
            .ColumnType = eTextBoxColumnType.ColInt
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroEmpty
            ' The row-count column autosizes like the name column.
            .Autosize = True
        End With

        With gridCols(2)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2380", "Espace alloué (Ko)")
            .MappingName = "reserved"
            .Width = 120
            .ColumnType = eTextBoxColumnType.ColInt
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroEmpty
            .ThousandsVisible = True
        End With

        With gridCols(3)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2381", "Taille données (Ko)")
            .MappingName = "size_data"
            .Width = 120
            .ColumnType = eTextBoxColumnType.ColInt
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroEmpty
            .ThousandsVisible = True
        End With

        With gridCols(4)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2382", "Taille index (Ko)")
            .MappingName = "size_index"
            .Width = 120
            .ColumnType = eTextBoxColumnType.ColInt
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroEmpty
            .ThousandsVisible = True
        End With

        With gridCols(5)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#2383", "Espace inutilisé (Ko)")
            .MappingName = "unused"
            .Width = 120
            .ColumnType = eTextBoxColumnType.ColInt
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroEmpty
            .ThousandsVisible = True
        End With

        gri_ListeTables.CalcAutosize()
    End Sub

    Private Sub Table_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeTables.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Same pattern as Fichier_Charger_liste: a new view is bound only if the fill returns at least
    ''' one table.
    ''' </summary>
    Private Sub Table_Charger_liste()
        dv_ListeTable = New DataView

        _oBaseAdmin.Fill_Liste_Table(ds_ListeTable)

        If ds_ListeTable.Tables.Count() = 0 Then
            Exit Sub
        End If

        dv_ListeTable.Table = ds_ListeTable.Tables(0)
        gri_ListeTables.DataSource = dv_ListeTable
        gri_ListeTables.DataMember = ""

        Table_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' strFiltre stays empty, so setting RowFilter clears any previous filter. The guard, the case
    ''' setting and the error fallback follow Session_Filtrer_Liste, then the view is sorted by
    ''' table name.
    ''' </summary>
    Private Sub Table_Filtrer_Liste()
        Dim strFiltre As String = ""

        If ds_ListeTable.Tables.Count = 0 Then
            Exit Sub
        End If

        Try
            dv_ListeTable.Table.CaseSensitive = False
            dv_ListeTable.RowFilter = strFiltre
        Catch
            dv_ListeTable.RowFilter = ""
            MessageBox.Show(Me, "Internal error !", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        dv_ListeTable.Sort = "name"

        If dv_ListeTable.Count > 0 Then
            gri_ListeTables.Select(0)
        End If
    End Sub

#End Region

#Region "Impression"

    ''' <summary>
    ''' Each printed page gets a new page start and a footer. Only the info-base and info-tables
    ''' tabs put content between them, so other tabs print an empty page body.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        _Win_Print.NewPage()

        If Ongr_Admin.SelectedTab Is ong_infosbase Then
            Impression_Stats(e)
        ElseIf Ongr_Admin.SelectedTab Is ong_infosTables Then
            gri_ListeTables.PrintPage(e)
        End If

        _Win_Print.Imprimer_bas_page(e, False)
    End Sub

    ''' <summary>
    ''' Prints the info-base tab: title, then its data boxes, then the file grid.
    ''' </summary>
    Private Sub Impression_Stats(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim pointControlesUp As New Point

        _Win_Print.Imprimer_Titre(e, ong_infosbase.Text)

        ' The offset is chosen so that txt_InfoSize.Left plus X equals the left margin, and
        ' txt_InfoSize_Data.Top plus Y lies 50 below the top margin. For example, margin (100,
        ' 100) with Left 12 and Top 80 gives (88, 70).
        pointControlesUp.X = e.MarginBounds.X - txt_InfoSize.Left
        pointControlesUp.Y = e.MarginBounds.Y - txt_InfoSize_Data.Top + 50

        'on imprime les box
        _oVSCtlManager.Imprimer_Controles_DataBox(e, ong_infosbase.Controls, pointControlesUp)

        'on imprime la liste des Elements
        gri_ListeFichiers.PrintFrame(e, New Point(pointControlesUp.X, 300), 20)
    End Sub

#End Region

#Region "Actions"

    ''' <summary>
    ''' The button can be used only while its check box is ticked, which makes lock removal a
    ''' two-step action.
    ''' </summary>
    Private Sub chk_SupprLock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_SupprLock.CheckedChanged
        btn_SupprLock.Enabled = chk_SupprLock.Checked
    End Sub

    ''' <summary>
    ''' Same two-step rule for the maintenance toggle button.
    ''' </summary>
    Private Sub chk_Maintenance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Maintenance.CheckedChanged
        btn_Maintenance.Enabled = chk_Maintenance.Checked
    End Sub

    ''' <summary>
    ''' Changing the error filter only refilters the loaded rows; it does not re-read the database.
    ''' </summary>
    Private Sub chk_FiltreSessionErreur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_FiltreSessionErreur.Click
        If Not _FormulaireCharge Then
            Exit Sub
        End If

        Session_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' Keeps the date range ordered: a start date later than the end date pushes the end date up to
    ''' it. The check applies only when both dates are filled.
    ''' </summary>
    Private Sub dat_FiltreSessionDebut_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_FiltreSessionDebut.Validated
        If Not _FormulaireCharge Then
            Exit Sub
        End If

        If Not dat_FiltreSessionDebut.IsNullDate And Not dat_FiltreSessionFin.IsNullDate Then
            If dat_FiltreSessionFin.BoxDate < dat_FiltreSessionDebut.BoxDate Then
                dat_FiltreSessionFin.BoxDate = dat_FiltreSessionDebut.BoxDate
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mirror case: an end date earlier than the start date pulls the start date down to it.
    ''' </summary>
    Private Sub dat_FiltreSessionFin_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_FiltreSessionFin.Validated
        If Not _FormulaireCharge Then
            Exit Sub
        End If

        If Not dat_FiltreSessionDebut.IsNullDate And Not dat_FiltreSessionFin.IsNullDate Then
            If dat_FiltreSessionFin.BoxDate < dat_FiltreSessionDebut.BoxDate Then
                dat_FiltreSessionDebut.BoxDate = dat_FiltreSessionFin.BoxDate
            End If
        End If
    End Sub

    Private Sub pop_ts_modifierSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_ts_ModifierSession.Click
        Session_Modifier()
    End Sub

    Private Sub btn_SupprLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SupprLock.Click
        Base_Supprimer_Verrous()
    End Sub

    Private Sub btn_Maintenance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Maintenance.Click
        Base_Basculer_Maintenance()
    End Sub

    Private Sub btn_EpurerSessions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_EpurerSessions.Click
        Session_Epurer()
    End Sub

    Private Sub btn_CompacterBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_CompacterBase.Click
        Base_Compacter()
    End Sub

    Private Sub btn_RechercherSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_RechercherSession.Click
        Session_Charger_liste()
    End Sub

    ''' <summary>
    ''' Clearing the id box makes Val give 0 on reload; the date filters are left as they are.
    ''' </summary>
    Private Sub btn_InitRechercherSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitRechercherSession.Click
        txt_FiltreSessionId.BoxText = ""
        Session_Charger_liste()
    End Sub

    ''' <summary>
    ''' Only the first toolbar button has an action; clicks on other buttons are ignored.
    ''' </summary>
    Private Sub bar_Sessions_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles bar_Session.ButtonClick
        Dim intButtonIndex As Integer = Me.bar_Session.Buttons.IndexOf(e.Button)

        Select Case intButtonIndex
            Case 0 ' modifier
                Session_Modifier()
        End Select
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both print buttons open the same preview. PrintDocument1_PrintPage decides what to print
    ''' from the selected tab.
    ''' </summary>
    Private Sub btn_StatsImprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_StatsImprimer.Click
        _Win_Print.Ouvrir_Apercu()
    End Sub

    Private Sub btn_TablesImprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_TablesImprimer.Click
        _Win_Print.Ouvrir_Apercu()
    End Sub
#End Region

End Class
