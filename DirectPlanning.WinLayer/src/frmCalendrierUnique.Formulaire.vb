' Shows a single calendar as a year grid with one row per week, or shows the condensed time-scale
' calendar when the code passed in is "BaseCalendar". The constructor links the bag and the
' planning to a calendar controller flagged as single-calendar. Formulaire_Configurer must then be
' called before the form is shown, because it sets read-only mode, picks the calendar, builds the
' grid and loads the year. f_Visualiser_Annee rebuilds the columns, re-applies the week filter,
' reloads the data from the controller and refreshes the annual-week box. f_Actualiser_Liste
' pushes the machine and week dialog filters before reloading.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer
Imports NDP.UICtrl
Imports DPAWinCtrl

Partial Public Class frmCalendrierUnique
    Inherits System.Windows.Forms.Form

    ' The window icon is made once and shared by every instance, so opening the form again
    ' creates no new icon handle.
    Private Shared _oIconeCalendrier As Icon


    ''' <summary>
    ''' The order of steps matters: _oBag must be assigned before Formulaire_Localiser, which reads
    ''' _oBag.Local for every caption. claWinPrint is created last because it needs PrintDocument1,
    ''' which exists only after InitializeComponent.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        MyBase.New()


        InitializeComponent()

        _oBag = p_oBag
        _oPlanning = p_oPlanning
        ' The controller is told it serves one calendar; the calendar code itself is set later by
        ' Formulaire_Configurer.
        _oCtrlCalendriers = New claControleurCalendriers(_oBag, _oPlanning)
        _oCtrlCalendriers.Calendrier_Unique = True


        ' Copy options start from their defaults for each new form.
        _OptionsCopieCourante.Defaut()

        Formulaire_Initialiser()
        Formulaire_Localiser()

        _WinPrint = New claWinPrint(_oBag, PrintDocument1)

    End Sub

    ''' <summary>
    ''' The two selection dialogs are also disposed and set to Nothing in FormClosed, so when the
    ''' form was closed first these checks find Nothing and skip them. The controller and the grid
    ''' are disposed unconditionally, which relies on the constructor having created the controller.
    ''' </summary>
    Public Overloads Sub Dispose()

        If Not _frmSelectionMachine Is Nothing Then
            _frmSelectionMachine.Dispose()
        End If


        If Not _frmSelectionSemaine Is Nothing Then
            _frmSelectionSemaine.Dispose()
        End If

        _oBag = Nothing
        _oPlanning = Nothing

        _oCtrlCalendriers.Dispose()
        _oCtrlCalendriers = Nothing
        gri_Calendrier.Dispose()

        MyBase.Dispose()
    End Sub


    ''' <summary>
    ''' Formulaire_Configurer overwrites the backing flag from the calendar code, so a value set
    ''' before that call does not survive it.
    ''' </summary>
    Public Property Calendrier_Echelle() As Boolean
        Get
            Return (_blnEchelleDeTemps)
        End Get

        Set(ByVal value As Boolean)
            _blnEchelleDeTemps = value
        End Set
    End Property

    Public ReadOnly Property Actualise_Planning
        Get
            Return (_blnActualisePlanning)
        End Get
    End Property

    ''' <summary>
    ''' Starts on the current year with the week detail hidden and time-scale mode off; the toolbar
    ''' and the week-detail panel share one light blue.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        _oAnneeCourante = Now.Year
        _blnAfficheDetail = False
        _blnEchelleDeTemps = False
        tsm_Principal.BackColor = Color.FromArgb(214, 228, 244)
        pan_Detail_Semaines.BackColor = Color.FromArgb(214, 228, 244)

    End Sub


    ''' <summary>
    ''' Each caption is looked up by resource key, with the French text used as the fallback.
    ''' txt_Calendrier and txt_Echelle share one key; txt_Echelle gets its box text later, in
    ''' Formulaire_Configurer.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        'Text                       
        tsb_Selection_Periode.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3046", "Sélection période")
        tsb_Jours_Type.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2631", "Jours types")
        tsb_Semaines_Type.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2632", "Semaines types")
        txt_SemaineHebdomadaire.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3047", "Semaine type hebdomadaire :")
        txt_SemaineAnnuelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1512", "Semaine type annuelle :")
        txt_JourType.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1515", "Jour type :")

        'ToolTipText                
        tsb_Jours_Type.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1527", "Liste des jours types")
        tsb_Semaines_Type.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1528", "Liste des semaines types")

        tsb_Apercu.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0683", "Aperçu avant impression")
        tsb_Coller.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3048", "Coller les éléments copiés")
        tsb_Copier.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3049", "Copier la sélection courante")
        tsb_Effacer.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3050", "Effacer la sélection courante")
        tsb_Export.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3051", "Exporter la grille de données")
        tsb_Imprimer.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3052", "Imprimer la grille de données")
        tsb_Selection_Periode.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3054", "Sélection des semaines visibles")
        tsb_Legende.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3206", "Légende de la grille")

        'Text                       
        btn_CopierVers.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3101", "Copier vers ...")
        lbl_Annee.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1473", "Année :")
        lbl_Legende.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3055", "Légende des jours types :")
        lbl_Legende_Herite.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3056", "Hérité")
        lbl_Legende_Impose.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3057", "Imposé")
        lbl_Legende_Exception.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3058", "Horaire exceptionnel")
        lbl_Selection_Multiple.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3102", "Le détail de la semaine n'est pas disponible pour sélection multiple.")
        lbl_JourNonTravaille.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3103", "Jour non travaillé.")
        btn_Fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
        txt_Calendrier.Label_Texte = _oBag.Local.GetText(My.Resources.ID_RES, "_#0810", "Calendrier")
        txt_Echelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0810", "Calendrier")

        'Text                       
        Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3104", "Vue détaillée d'un calendrier")

    End Sub

    ''' <summary>
    ''' Returns True on every path. The default date equals the Date default, which the code treats
    ''' as "show today".
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, _
                                            ByVal p_strCodeCalendrier As String, _
                                            Optional ByVal p_dteVisu As Date = #12:00:00 AM#) As Boolean

        ' Only Modification makes the calendar editable; LectureSeule, Creation, Supression and
        ' any other value leave it read-only.
        Select Case p_Mode

            Case eModeSaisie.LectureSeule, eModeSaisie.Creation
                _oCtrlCalendriers.Lecture_Seule = True
            Case eModeSaisie.Modification
                _oCtrlCalendriers.Lecture_Seule = False
            Case eModeSaisie.Supression
                _oCtrlCalendriers.Lecture_Seule = True
            Case Else
                _oCtrlCalendriers.Lecture_Seule = True
        End Select


        gri_Calendrier.ShowEditingIcon = False

        ' The calendar box is bound to the planning's resource data but is read-only with both
        ' buttons hidden, so this form never switches to another calendar through it.
        txt_Calendrier.Source = _oPlanning.dsRessource
        txt_Calendrier.ReadOnly = True
        txt_Calendrier.RbtnVisible = False
        txt_Calendrier.LbtnVisible = False

        ' In read-only mode the clipboard buttons, their separator and "Copy to" are hidden; in
        ' editable mode they keep their designer visibility.
        If _oCtrlCalendriers.Lecture_Seule = True Then
            tsb_Coller.Visible = False
            tsb_Copier.Visible = False
            tsb_Effacer.Visible = False
            tss_Separateur1.Visible = False
            btn_CopierVers.Visible = False
        End If

        'Calendrier si le controle est configué pour BaseCalendar 
        'alors il s'agit du paramètrage de l'echelle du temps
        If p_strCodeCalendrier = "BaseCalendar" Then
            _blnEchelleDeTemps = True
        Else
            _blnEchelleDeTemps = False
        End If
        ' The controller needs the time-scale flag before Initialiser runs further down.
        _oCtrlCalendriers.EchelleDeTemps = _blnEchelleDeTemps


        If _blnEchelleDeTemps = False Then
            'On positionne la code du Jour type dans la Textbox
            txt_Calendrier.SetCode(_oCtrlCalendriers.get_Code_Ressource_Calendrier(p_strCodeCalendrier))

            'Configurer le calendrier               
            _oCtrlCalendriers.Code_Calendrier_Unique = p_strCodeCalendrier
            ' In normal mode only the calendar box is visible, and the time-scale explanation
            ' panel is hidden.
            txt_Calendrier.Visible = True
            txt_Echelle.Visible = False
            pan_Echelle_Temps.Visible = False
        Else
            If _blnEchelleDeTemps = True Then
                ' In time-scale mode the calendar box and "Copy to" are hidden, and the
                ' explanatory panel replaces them.
                txt_Echelle.Visible = True
                txt_Calendrier.Visible = False
                btn_CopierVers.Visible = False
                txt_Echelle.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3105", "Echelle des temps condensée")
                txt_Calendrier.RbtnVisible = False
                pan_Echelle_Temps.Visible = True
                lbl_Echelle_Temps.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3106", "Direct Planning dispose d'une échelle des temps modulable. Vous pouvez choisir de masquer certains jours (typiquement les week-end) ou certains horaires (masquer de 21:00 à 05:00 si vous ne travaillez pas de nuit).%/Dans le calendrier dédié à l'échelle des temps condensée, les horaires de fermeture correspondent aux périodes que vous souhaitez masquer à l'écran.")
                lbl_Echelle_Temps.Visible = True
                _oCtrlCalendriers.Code_Calendrier_Unique = "BaseCalendar"
            End If
        End If

        Formulaire_Configurer_Export()

        'Initialise le control
        _oCtrlCalendriers.Initialiser()

        ' The week detail starts hidden until a week is selected.
        f_Afficher_Detail(False)

        ' Example: when the caller omits the date, p_dteVisu is #12:00:00 AM#, which equals
        ' Nothing, so it becomes Now and the year box shows the current year.
        If p_dteVisu = Nothing Then p_dteVisu = Now
        txt_Annee.Text = p_dteVisu.Year


        'Mettre le focus sur la grille               
        gri_Calendrier.Focus()

        ' The flag is raised for the whole year load and lowered afterwards, the same pattern
        ' f_Actualise_Cellule uses around its programmatic cell writes.
        _blnActionEncours = True

        f_Visualiser_Annee(p_dteVisu.Year)

        _blnActionEncours = False
        ' Both rows are looked up only after the year is loaded, because they are rows of the
        ' newly built grid: one for the week containing the requested date and one for the current
        ' week.
        _intRowVisu = f_getLigneDate(DateTimeTools.GetFirstDayOfWeek(p_dteVisu))
        _intRowToDay = f_getLigneDate(DateTimeTools.GetFirstDayOfWeek(Now))

        ' The bitmap is disposed once its icon handle has been taken; the shared Icon is built
        ' only on the first configuration.
        If _oIconeCalendrier Is Nothing Then
            Using pBmpIcone As Bitmap = My.Resources.Images.cal_calendrier16
                _oIconeCalendrier = Icon.FromHandle(pBmpIcone.GetHicon())
            End Using
        End If
        Me.Icon = _oIconeCalendrier



        Return (True)

    End Function

    ''' <summary>
    ''' Clearing the fields here lets the later Dispose skip the dialogs instead of disposing them a
    ''' second time.
    ''' </summary>
    Private Sub frmCalendrierUnique_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        If Not _frmSelectionMachine Is Nothing Then
            _frmSelectionMachine.Dispose()
            _frmSelectionMachine = Nothing
        End If


        If Not _frmSelectionSemaine Is Nothing Then
            _frmSelectionSemaine.Dispose()
            _frmSelectionSemaine = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The requested week is selected only after the form is shown, and only when the stored index
    ''' is a real row; a negative or too-large index is ignored.
    ''' </summary>
    Private Sub frmCalendrierUnique_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If _intRowVisu >= 0 AndAlso _intRowVisu < gri_Calendrier.Rows.Count Then
            gri_Calendrier.RowSelectionChange(_intRowVisu)
        End If

    End Sub

    ''' <summary>
    ''' Delete is consumed in every case, but it clears cells only when the grid has focus and the
    ''' calendar is editable. Escape closes the form.
    ''' </summary>
    Private Sub frmCalendrierRessouces_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Delete Then
            e.Handled = True
            If Me.ActiveControl Is gri_Calendrier AndAlso Not _oCtrlCalendriers.Lecture_Seule Then
                Me.f_Efface_Contenu()
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub


    Private Sub frmCalendrierRessouces_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyBase.KeyPress
    End Sub


    ''' <summary>
    ''' Centres the year panel, but never further left than 550 px. Example: with a width of 1400
    ''' and a panel width of 300, (1400-300)/2 = 550; with a width of 1600 the panel moves to 650.
    ''' The annual-week box is centred on the panel with a minimum of 546, the eraser sits 5 px to
    ''' its right and "Copy to" sits 20 px past the eraser. The divisions give fractional values
    ''' that are rounded when assigned to Left.
    ''' </summary>
    Private Sub frmCalendrierRessouces_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        pan_Annee.Left = Math.Max((Me.Width - pan_Annee.Width) / 2, 550)

        txt_SemaineAnnuelle.Left = Math.Max(546, pan_Annee.Left - (txt_SemaineAnnuelle.Width - pan_Annee.Width) / 2)
        pic_Efface_Annuelle.Left = txt_SemaineAnnuelle.Left + txt_SemaineAnnuelle.Width + 5
        btn_CopierVers.Left = pic_Efface_Annuelle.Right + 20
    End Sub

    ''' <summary>
    ''' Calls must come in pairs, True then False, because the grid's SuspendLayout and ResumeLayout
    ''' must balance and the panels and the cursor are only restored by the False call.
    ''' </summary>
    Private Sub Formulaire_Suspendre(ByVal p_Suspendu As Boolean)
        If p_Suspendu = True Then
            pan_Annee.Enabled = False
            pan_Detail_Semaines.Enabled = False
            gri_Calendrier.SuspendLayout()
            Me.Cursor = Cursors.WaitCursor
        Else
            pan_Annee.Enabled = True
            pan_Detail_Semaines.Enabled = True
            gri_Calendrier.ResumeLayout(True)
            Me.Cursor = Cursors.Default
        End If
    End Sub


    ''' <summary>
    ''' Resolves the calendar attached to a resource, then reinitialises the controller and reloads
    ''' the current year into it. Unlike f_Visualiser_Annee, it does not rebuild the grid columns.
    ''' </summary>
    Private Sub f_Action_ChangementCalendrier(ByVal p_strCodeRessource As String)
        _oCtrlCalendriers.Code_Calendrier_Unique = _oCtrlCalendriers.get_Calendrier_Ressource(p_strCodeRessource)
        _oCtrlCalendriers.Initialiser()
        _oCtrlCalendriers.Charger(_oAnneeCourante)
    End Sub

    ''' <summary>
    ''' Takes the smallest column and the smallest row among the selected cells separately, so the
    ''' result need not be a selected cell. Example: cells (6,3) and (9,1) give column 6, row 1.
    ''' With nothing selected it returns (-1,-1).
    ''' </summary>
    Private Function f_getTopCellCurrentSelection() As sDataGridViewCellCoordinate
        Dim pintColumnMin As Integer = Integer.MaxValue
        Dim pintRowMin As Integer = Integer.MaxValue

        If gri_Calendrier.SelectedCells.Count > 0 Then
            'détermine la première cellule de la sélection
            For Each Cell As VsDataGridViewCell In gri_Calendrier.SelectedCells
                If Cell.ColumnIndex < pintColumnMin Then pintColumnMin = Cell.ColumnIndex
                If Cell.RowIndex < pintRowMin Then pintRowMin = Cell.RowIndex
            Next
        Else
            'pas de sélection, mais méthode appelée pendant un collage
            'passe par la coordonnée minimale

            f_getTopCellCurrentSelection.Column = -1
            f_getTopCellCurrentSelection.Row = -1
            Exit Function
        End If

        f_getTopCellCurrentSelection.Column = pintColumnMin
        f_getTopCellCurrentSelection.Row = pintRowMin
    End Function


    ''' <summary>
    ''' An active dialog filter is pushed to the controller; an inactive filter, or a dialog never
    ''' opened, clears it with Nothing. Integer.Parse throws if the year box does not hold an
    ''' integer.
    ''' </summary>
    Private Sub f_Actualiser_Liste()

        'filtrage par machine
        If Not _frmSelectionMachine Is Nothing Then
            If _frmSelectionMachine.FiltreActif Then
                _oCtrlCalendriers.SetfiltreMachines(_frmSelectionMachine.Selection)
            Else
                _oCtrlCalendriers.SetfiltreMachines(Nothing)
            End If
        Else
            _oCtrlCalendriers.SetfiltreMachines(Nothing)
        End If

        'filtrer par période        
        If Not _frmSelectionSemaine Is Nothing Then
            If _frmSelectionSemaine.FiltreActif Then
                _oCtrlCalendriers.SetfiltreDate(_frmSelectionSemaine.DateDebut, _frmSelectionSemaine.DateFin, _frmSelectionSemaine.Semaines_Differentes)
            Else
                _oCtrlCalendriers.SetfiltreDate(Nothing, Nothing, False)
            End If
        Else
            _oCtrlCalendriers.SetfiltreDate(Nothing, Nothing, False)
        End If

        'raffraichir le control           
        f_Visualiser_Annee(Integer.Parse(txt_Annee.Text))

    End Sub

    ''' <summary>
    ''' Day types other than "JT_FERIE" become the drop-down items, each shown with an image made
    ''' from its colour, so that one code cannot be picked from the grid.
    ''' </summary>
    Private Sub f_Configurer_Grille()

        Dim poColumn As VSDataGridViewColumn
        Dim poDataSource As New List(Of CalreVo.Controls.VSDataGridViewItemDataSource)


        Dim poDataTable As dsCalendrier.JOUR_TYPERow
        For Each poDataTable In _oCtrlCalendriers.getListeJourType()
            If poDataTable.COD_JOUR_TYPE <> "JT_FERIE" Then
                poDataSource.Add(New CalreVo.Controls.VSDataGridViewItemDataSource(poDataTable.COD_JOUR_TYPE, poDataTable.LIB_JOUR_TYPE, _
                                                                                    _oCtrlCalendriers.f_Create_Image(poDataTable.COULEUR), "", -1))
            End If
        Next

        'REINITIALISE LA GRILLE  
        gri_Calendrier.Columns.Clear()


        ' Any copy held by the controller is dropped before the grid is rebound to fresh data.
        _oCtrlCalendriers.Efface_Copie_EnCours()
        gri_Calendrier.Datasource = _oCtrlCalendriers.DataSource
        gri_Calendrier.DataMember = "Calendriers"


        gri_Calendrier.AllowUserToOrderColumns = False
        gri_Calendrier.SelectionMode = DataGridViewSelectionMode.CellSelect
        gri_Calendrier.ReadOnly = False
        gri_Calendrier.ActivateColumnSelectionOnClick = True
        gri_Calendrier.AutomaticSelectionOnRightClick = True
        ' The grid's built-in copy and paste is turned off, so copying goes through the form's own
        ' toolbar buttons.
        gri_Calendrier.AllowGridManageCopyPasteCut = False


        'Colonne Date       
        poColumn = gri_Calendrier.AddColumn("Date", "Date", eTextBoxColumnType.Date, eDataGridViewTypeSaisie.CelluleTexte, 100, True, Nothing, 0)
        poColumn.TextAlignment = StringAlignment.Center
        poColumn.Visible = False
        poColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        poColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        'Colonne Semaine       
        poColumn = gri_Calendrier.AddHeaderColumn("Sem", "Num_Sem", eTextBoxColumnType.Entier, 25)
        poColumn.TextAlignment = StringAlignment.Center
        poColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        poColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        'Colonne jour de début       
        poColumn = gri_Calendrier.AddHeaderColumn("Du", "Du", eTextBoxColumnType.Texte, 70)
        poColumn.TextAlignment = StringAlignment.Near
        poColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        poColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        'Colonne jour de de fin           
        poColumn = gri_Calendrier.AddHeaderColumn("Au", "Au", eTextBoxColumnType.Texte, 70)
        poColumn.TextAlignment = StringAlignment.Near
        poColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        poColumn.SortMode = DataGridViewColumnSortMode.NotSortable


        'Code Semaine type hebdomadaire     
        poColumn = gri_Calendrier.AddColumn("Sem_Hebdo", "Sem_Hebdo", eTextBoxColumnType.Texte, eDataGridViewTypeSaisie.CelluleTexte, 100, True, Nothing, 0)
        poColumn.TextAlignment = StringAlignment.Near
        poColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        poColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        poColumn.Visible = False
        poColumn.ExportVisible = False

        'Colonne Semaine type hebdomadaire              
        poColumn = gri_Calendrier.AddHeaderColumn("Semaine Type", "Lib_Sem_Hebdo", eTextBoxColumnType.Texte, 200)
        poColumn.TextAlignment = StringAlignment.Near
        poColumn.CellTemplate.Style.BackColor = Color.LightSalmon
        poColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        'Ajoute les colonnes de éditables       
        For pintI As Integer = 1 To 7

            'Colonne Libellé du jour type
            poColumn = gri_Calendrier.AddColumn(f_getLibelleJour(pintI), "J" & pintI & "_LIB", eTextBoxColumnType.Texte, eDataGridViewTypeSaisie.ComboBoxDropDownImage, 175, False, poDataSource, 0)
            poColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            poColumn.AutoSizeWidth = True
            poColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            poColumn.Selectable = True
            If _oCtrlCalendriers.Lecture_Seule = True Then
                poColumn.AllowUserInput = False
            Else
                poColumn.AllowUserInput = True
            End If

            'Colonne code du jour type
            poColumn = gri_Calendrier.AddColumn("J" & pintI, "J" & pintI, eTextBoxColumnType.Texte, eDataGridViewTypeSaisie.CelluleTexte, 175, True, poDataSource, 0)
            poColumn.AllowUserInput = False
            poColumn.Selectable = False
            poColumn.Visible = False
            poColumn.ExportVisible = False
            poColumn.SortMode = DataGridViewColumnSortMode.NotSortable

            'Colonne de stockage des apparences état heritage
            poColumn = gri_Calendrier.AddColumn("J" & pintI & "_TYP", "J" & pintI & "_TYP", eTextBoxColumnType.Texte, eDataGridViewTypeSaisie.CelluleTexte, 175, True, poDataSource, 0)
            poColumn.AllowUserInput = False
            poColumn.Selectable = False
            poColumn.Visible = False
            poColumn.ExportVisible = False
            poColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

    End Sub

    ''' <summary>
    ''' Réinitialiser la grille semaines par sem
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Visualiser_Annee(ByVal p_Annee As Integer)

        ' The grid is disabled and its layout suspended while the columns are rebuilt and the data
        ' reloaded, and both are restored at the end of this method.
        Cursor = Cursors.WaitCursor
        SuspendLayout()
        gri_Calendrier.SuspendLayout()
        gri_Calendrier.Enabled = False

        _oAnneeCourante = p_Annee

        'configurer la grille 
        f_Configurer_Grille()


        ' When the week dialog exists, its year follows the displayed year and its range is handed
        ' to the controller. The toolbar button gains its image while that filter is active.
        If Not _frmSelectionSemaine Is Nothing Then
            'configure le control des calendriers       
            _frmSelectionSemaine.Annee = _oAnneeCourante
            _oCtrlCalendriers.SetfiltreDate(_frmSelectionSemaine.DateDebut, _frmSelectionSemaine.DateFin, _frmSelectionSemaine.Semaines_Differentes)

            If _frmSelectionSemaine.FiltreActif Then
                tsb_Selection_Periode.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            Else
                tsb_Selection_Periode.DisplayStyle = ToolStripItemDisplayStyle.Text
            End If
        End If

        ' The grid is rebound after Charger so that it shows the data just loaded into the
        ' controller.
        _oCtrlCalendriers.Charger(_oAnneeCourante)
        gri_Calendrier.Datasource = _oCtrlCalendriers.DataSource

        gri_Calendrier.ResumeLayout(True)
        ' Column widths are recalculated after layout resumes, so they take the loaded values into
        ' account.
        gri_Calendrier.CalcAutosize()

        gri_Calendrier.Enabled = True


        txt_Calendrier.Validate()

        txt_SemaineAnnuelle.BoxText = _oCtrlCalendriers.getLibSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante)

        ' Example: with an editable calendar and no annual week set, the right button is enabled
        ' and the left one disabled; once an annual week exists, both are enabled. The eraser
        ' appears only when the controller allows deleting the year and editing is allowed. With
        ' no calendar code outside time-scale mode, the box and "Copy to" are disabled.
        If _oCtrlCalendriers.Code_Calendrier_Unique.Trim.Length > 0 OrElse _blnEchelleDeTemps Then
            If txt_SemaineAnnuelle.BoxText.Trim.Length = 0 Then
                txt_SemaineAnnuelle.RbtnEnabled = _oCtrlCalendriers.Lecture_Seule = False
                txt_SemaineAnnuelle.LbtnEnabled = False
            Else
                txt_SemaineAnnuelle.RbtnEnabled = _oCtrlCalendriers.Lecture_Seule = False
                txt_SemaineAnnuelle.LbtnEnabled = True
            End If
            txt_SemaineAnnuelle.Enabled = True
            btn_CopierVers.Enabled = True
            pic_Efface_Annuelle.Visible = _oCtrlCalendriers.Supprimer_Annee_Possible(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante) And Not _oCtrlCalendriers.Lecture_Seule
        Else
            txt_SemaineAnnuelle.Enabled = False
            btn_CopierVers.Enabled = False
        End If

        ' The week detail is refreshed last, after the grid holds the new year.
        f_Rafraichir_Detail()

        ResumeLayout(True)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Only the visible day columns (6, 9, … 24) are handled. Example: column 12 gives (12-6)/3+1 =
    ''' day 3, while column 13 gives a remainder of 1 and returns at once.
    ''' </summary>
    Private Sub f_Actualise_Cellule(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer)

        Dim pstrNextColumn As String = String.Empty
        Dim pcolColumn As VSDataGridViewColumn
        Dim pdteDate As Date
        Dim pintNum_Jour As Integer = 0
        Dim pstrCodeTypeJour As String = String.Empty
        Dim pstrLibJourType As String = String.Empty

        pcolColumn = gri_Calendrier.Columns(p_intColonne)
        If (p_intColonne < 6) OrElse ((p_intColonne - 6) Mod 3 <> 0) Then
            Return
        Else
            pintNum_Jour = ((p_intColonne - 6) / 3) + 1
        End If

        _blnActionEncours = True
        pdteDate = f_getDateLigne(p_intLigne)

        ' A row without a date is skipped. Otherwise the three values from get_Jour_Calendrier
        ' fill this column and the two hidden columns after it, in the order they come back.
        If pdteDate > Nothing Then
            _oCtrlCalendriers.get_Jour_Calendrier(_oCtrlCalendriers.Code_Calendrier_Unique, _
                                                           _oAnneeCourante, pdteDate, pintNum_Jour, _
                 pstrNextColumn, pstrCodeTypeJour, pstrLibJourType)
            gri_Calendrier.Rows(p_intLigne).Cells(p_intColonne).Value = pstrCodeTypeJour
            gri_Calendrier.Rows(p_intLigne).Cells(p_intColonne + 1).Value = pstrNextColumn
            gri_Calendrier.Rows(p_intLigne).Cells(p_intColonne + 2).Value = pstrLibJourType
        End If
        _blnActionEncours = False

        ' The column is repainted so the new values and their appearance show at once.
        gri_Calendrier.InvalidateColumn(p_intColonne)

    End Sub

End Class
