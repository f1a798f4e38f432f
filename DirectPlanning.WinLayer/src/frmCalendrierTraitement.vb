' Windows form that lists every resource's calendar in a left tree grouped by resource group and
' lets the user move resources into a right tree. It then applies one bulk change to each calendar
' collected from the right tree: set or remove an annual week type, set or remove a weekly week
' type or a day type over a date range, or add or remove French public holidays for one year. The
' constructor loads all calendars into _CollectionCalendriers, and the Load handler builds the
' left tree. btn_appliquer_Click gathers the right tree's node tags into
' v_collectionCalendriersImpactes, dispatches on the selected mode radio button, collects
' per-calendar failures in v_Erreurs and shows them in a report. Each worker loads a calendar,
' changes its year or week records, validates, saves and unloads it, while _blnActualisePlanning
' tells the caller whether the planning must be refreshed.
Imports CalreVo.Kernel
Imports CalreVo.DirectPlanning.DataLayer
Imports System.Windows.Forms.Control
Imports CalreVo.Controls

Public Class frmCalendrierTraitement
    Private v_Me_Loaded As Boolean = False
    Private v_Detail_Loaded As Boolean = False
    Private v_Check_En_cours As Boolean = False

    Public v_Mode As String = ""
    Public v_AnneeSelected As Short = Today.Year
    Public v_NumSemaineSelected As Short = 0
    Public v_DateSelected As Date = #12/31/1899#
    Private v_Index_JourType As Short = 0
    Private v_Index_SemaineType As Short = 0
    Private v_Texte_NonTravaille As String
    Private v_Splitter_Droite As Boolean = True
    Private v_Saisie_Validee As Boolean = False
    ''' <summary>
    ''' Tags (Type_calendrier) of the tagged nodes of the right tree, rebuilt at each click on
    ''' apply; every bulk worker iterates it and skips entries whose calendar code is blank, which
    ''' are the heading and group nodes.
    ''' </summary>
    Private v_collectionCalendriersImpactes As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' All calendars known to the form, indexed by calendar code; indexing with an absent code
    ''' yields Nothing, which the tree loader and the calendar-opening handlers test before use.
    ''' </summary>
    Private _CollectionCalendriers As claAppCollectionGestionCalendrier
    ''' <summary>
    ''' Error messages of the current apply run, keyed by a string built from the resource key plus
    ''' a year, date or label; adds are guarded by ContainsKey because Hashtable.Add throws on a
    ''' duplicate key, so only the first message per key is kept.
    ''' </summary>
    Private v_Erreurs As Hashtable
    ''' <summary>
    ''' True while the form shows its wide batch layout; toggled by btn_avance.
    ''' </summary>
    Private v_etendu As Boolean
    ''' <summary>
    ''' Tree that raised the last AfterSelect; btn_modifier opens the calendar of that tree's
    ''' selected node.
    ''' </summary>
    Private v_lastTreeview As TreeView
    Private _oBag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning
    ''' <summary>
    ''' Codes last chosen in the pickers; the annual and weekly week-type codes are kept apart so
    ''' each picker reopens on its own previous choice, and the workers write these codes into the
    ''' calendar records.
    ''' </summary>
    Private _strCodeJourSelectionner As String
    Private _strCodeSemaineSelectionner As String
    Private _strCodeSemaineAnnuelleSelectionner As String
    ''' <summary>
    ''' Set when a detail form reports a change or after any apply click; combined with Or so a
    ''' later form that changed nothing cannot clear it.
    ''' </summary>
    Private _blnActualisePlanning As Boolean
    Private _ModeSaisie As eModeSaisie


    ''' <summary>
    ''' Lets the caller know, after the form closes, whether calendars were changed and the planning
    ''' must be reloaded.
    ''' </summary>
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property
    ''' <summary>
    ''' Creates the calendar collection before the designer controls exist, loads it read-only,
    ''' copies the resource groups into dsRessource so the tree loader can select them from there,
    ''' installs the node sorters and localizes captions. Formulaire_Configurer must still be called
    ''' to apply the entry mode.
    ''' </summary>
    Public Sub New(ByRef p_bag As claBag, ByRef p_Planning As AppLayer.ClaAppPlanning)
        _oBag = p_bag
        _oPlanning = p_Planning
        _CollectionCalendriers = New claAppCollectionGestionCalendrier(_oBag, _oPlanning)
        InitializeComponent()
        _CollectionCalendriers.Lecture_Seule = True
        ' Read-only load: the bulk workers and detail forms use their own calendar managers to
        ' change calendars.
        _CollectionCalendriers.Charger()

        ' Ajouter les groupes dans les ressources
        _oPlanning.dsRessource.GROUPE_RESSOURCE.Merge(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE)

        _strCodeSemaineAnnuelleSelectionner = String.Empty
        _strCodeSemaineSelectionner = String.Empty
        _strCodeJourSelectionner = String.Empty

        tvw_stock.TreeViewNodeSorter = New SortTreeItem_Cal
        tvw_ressources.TreeViewNodeSorter = New SortTreeItem_Cal

        Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' Stores the entry mode read by the double-click and modify handlers; in Consultation the wide
    ''' batch layout cannot be opened and the modify button opens calendars read-only.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_eModeSaisie As eModeSaisie)
        _ModeSaisie = p_eModeSaisie
        Formulaire_Agencer()
    End Sub

    Public Sub Formulaire_Initialiser()
        Formulaire_Localiser()
    End Sub

    ''' <summary>
    ''' Sets every caption through the bag's localization lookup, passing the resource id, a text
    ''' key and a default text; a few keys are shared between a radio button and its option group.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        lbl_Ressource_Source.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0599", "Calendriers")
        lbl_Ressource_Destination.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1445", "Calendriers modifiés")
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0599", "Calendriers")

        btn_modifier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1446", "Modifier le calendrier")
        btn_appliquer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1447", "Appliquer cette modification")

        btn_fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
        btn_avance.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1022", "Avancé >>")

        chk_11novembre.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1448", "11 Novembre")
        chk_14juillet.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1449", "14 Juillet")
        chk_1janvier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1450", "1er Janvier")
        chk_1mai.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1451", "1er Mai")
        chk_8mai.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1452", "8 Mai")
        chk_ascension.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1453", "Ascension")
        chk_assomption.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1454", "Assomption (15/08)")
        chk_noel.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1455", "Noël (25/12)")
        chk_paques.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1456", "Lundi de Pâques")
        chk_pentecote.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1457", "Lundi de Pentecôte")
        chk_toussaint.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1458", "Toussaint (01/11)")

        rdo_SemAnu.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1459", "Modifier une semaine type annuelle")
        rdo_semHebdo.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1460", "Modifier une semaine type hebdomadaire")
        rdo_jour.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1461", "Modifier un jour type")
        rdo_jourFeries.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1462", "Modifier des jours fériés (français)")

        rdo_appliquerJourType.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1463", "Appliquer le jour type :")
        rdo_suppJourType.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1464", "Supprimer le jour type ")

        rdo_appliquerHebdo.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1465", "Appliquer la semaine type hebdomadaire :")

        rdo_supp_hebdo.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1466", "Supprimer la semaine type hebdomadaire existante")
        rdo_appliquerSemTypeAnu.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1467", "Appliquer la semaine type annuelle :")
        rdo_suppSemTypeAnu.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1468", "Supprimer la semaine type annuelle")

        rdo_Ferie_Ajouter.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1469", "Ajouter")
        rdo_Ferie_Supprimer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1169", "Supprimer")

        gpr_action.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1470", "Action")
        gpr_feries.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1471", "Choix des jours fériés")
        gpr_feries2.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1328", "Opération")
        gpr_horizon.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1472", "Période d'application")
        gpr_jourType.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1461", "Modifier un jour type")
        gpr_semaineTypeHebdo.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1460", "Modifier une semaine type hebdomadaire")
        gpr_semAnu.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1459", "Modifier une semaine type annuelle")

        dat_debut.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0084", "du")
        dat_fin.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0085", "au")

        lbl_deAnnee.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1473", "Année :")
    End Sub

    Private Sub Formulaire_Agencer()
        If _ModeSaisie = eModeSaisie.Consultation Then
            btn_avance.Enabled = False
            btn_modifier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1474", "Consulter")
        End If
    End Sub

    ''' <summary>
    ''' Escape closes the form without applying anything.
    ''' </summary>
    Private Sub frmCalendrierTraitement_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyValue = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens the week-type picker in annual mode and, on confirmation, shows the chosen week type's
    ''' label; that label text is what fm_actionSemaineAnnuelle checks, so a code that fails to load
    ''' leaves an empty grey label and blocks applying.
    ''' </summary>
    Private Sub btn_choixSemaineAnu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_choixSemaineAnu.Click
        v_Index_SemaineType = 0
        Dim oSemaine As New claAppGestionSemaine(_oBag, _oPlanning)
        If fm_SelectSemaineType(True) Then
            If oSemaine.Charger(_strCodeSemaineAnnuelleSelectionner) Then
                Me.lbl_SemaineTypeAnnuelle.Text = oSemaine.Enregistrement.LIB_SEMAINE_TYPE
                Me.lbl_SemaineTypeAnnuelle.BackColor = SystemColors.Window
            Else
                Me.lbl_SemaineTypeAnnuelle.Text = String.Empty
                Me.lbl_SemaineTypeAnnuelle.BackColor = SystemColors.Control
            End If
            oSemaine.Decharger()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the annual chooser but for the weekly code, with the loader opened read-only;
    ''' lbl_SemaineTypeHebdo is the guard read by fm_actionSemaineHebdo.
    ''' </summary>
    Private Sub btn_Action_SemaineTypeHebdo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Action_SemaineTypeHebdo.Click
        v_Index_SemaineType = 1
        Dim oSemaine As New claAppGestionSemaine(_oBag, _oPlanning)
        oSemaine.Lecture_Seule = True
        If fm_SelectSemaineType(False) Then
            If oSemaine.Charger(_strCodeSemaineSelectionner) Then
                Me.lbl_SemaineTypeHebdo.Text = oSemaine.Enregistrement.LIB_SEMAINE_TYPE
                Me.lbl_SemaineTypeHebdo.BackColor = SystemColors.Window
            Else
                Me.lbl_SemaineTypeHebdo.Text = String.Empty
                Me.lbl_SemaineTypeHebdo.BackColor = SystemColors.Control
            End If
            oSemaine.Decharger()
        End If
    End Sub

    ''' <summary>
    ''' Picks a day type and shows its label; fm_actionJourType refuses to run while lbl_JourType is
    ''' empty.
    ''' </summary>
    Private Sub btn_ActionJourType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ActionJourType.Click
        Dim oJour As New claAppGestionJour(_oBag, _oPlanning)
        oJour.Lecture_Seule = True
        If fm_SelectJourType() Then
            If oJour.Charger(_strCodeJourSelectionner) Then
                Me.lbl_JourType.Text = oJour.Enregistrement.LIB_JOUR_TYPE
                Me.lbl_JourType.BackColor = SystemColors.Window
            Else
                Me.lbl_JourType.Text = String.Empty
                Me.lbl_JourType.BackColor = SystemColors.Control
            End If
            oJour.Decharger()
        End If
    End Sub

    ''' <summary>
    ''' Each of the four mode radios shows only its own option group; the annual and holiday modes
    ''' work on a whole year chosen in upd_anneeDepart, the weekly and day-type modes on the
    ''' dat_debut to dat_fin range.
    ''' </summary>
    Private Sub rdb_SemAnu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_SemAnu.CheckedChanged
        If Me.rdo_SemAnu.Checked Then
            Me.gpr_jourType.Visible = False
            Me.gpr_semaineTypeHebdo.Visible = False
            Me.gpr_semAnu.Visible = True
            Me.gpr_feries.Visible = False
            Me.gpr_feries2.Visible = False
            Me.dat_debut.Visible = False
            Me.dat_fin.Visible = False
            Me.lbl_Dtedebut.Visible = False
            Me.lbl_Dtefin.Visible = False
            Me.upd_anneeDepart.Visible = True
            Me.lbl_deAnnee.Visible = True
        End If
    End Sub

    Private Sub rdb_semHebdo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_semHebdo.CheckedChanged
        If Me.rdo_semHebdo.Checked Then
            Me.gpr_jourType.Visible = False
            Me.gpr_semaineTypeHebdo.Visible = True
            Me.gpr_semAnu.Visible = False
            Me.gpr_feries.Visible = False
            Me.gpr_feries2.Visible = False
            Me.dat_debut.Visible = True
            Me.dat_fin.Visible = True
            Me.lbl_Dtedebut.Visible = True
            Me.lbl_Dtefin.Visible = True
            Me.upd_anneeDepart.Visible = False
            Me.lbl_deAnnee.Visible = False
            ' Re-runs both date handlers so that a range typed in another mode is snapped to whole
            ' Monday-to-Sunday weeks as soon as weekly mode is entered.
            dat_debut_ValueChanged(Nothing, Nothing)
            dat_fin_ValueChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub rdb_jour_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_jour.CheckedChanged
        If Me.rdo_jour.Checked Then
            Me.gpr_jourType.Visible = True
            Me.gpr_semaineTypeHebdo.Visible = False
            Me.gpr_semAnu.Visible = False
            Me.gpr_feries.Visible = False
            Me.gpr_feries2.Visible = False
            Me.dat_debut.Visible = True
            Me.dat_fin.Visible = True
            Me.lbl_Dtedebut.Visible = True
            Me.lbl_Dtefin.Visible = True
            Me.upd_anneeDepart.Visible = False
            Me.lbl_deAnnee.Visible = False
        End If
    End Sub

    Private Sub rdb_jourFeries_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_jourFeries.CheckedChanged
        If Me.rdo_jourFeries.Checked Then
            Me.gpr_feries.Visible = True
            Me.gpr_feries2.Visible = True
            Me.gpr_semaineTypeHebdo.Visible = False
            Me.gpr_semAnu.Visible = False
            Me.gpr_jourType.Visible = False
            Me.dat_debut.Visible = False
            Me.dat_fin.Visible = False
            Me.lbl_Dtedebut.Visible = False
            Me.lbl_Dtefin.Visible = False
            Me.upd_anneeDepart.Visible = True
            Me.lbl_deAnnee.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the left tree, selects the annual mode and the apply and add options, defaults the
    ''' year and both dates to today and opens in the narrow layout, with hard-coded positions
    ''' multiplied by the factors returned by SetScaleFactor.
    ''' </summary>
    Private Sub frmCalendarTraitement_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iFactorX As Single, iFactorY As Single
        SystemTools.SetScaleFactor(Me.FindForm, iFactorX, iFactorY)

        Call fm_chargeListeCalendriers()
        ' Checking rdo_SemAnu raises its CheckedChanged handler, which sets the initial visibility
        ' of the option groups.
        Me.rdo_SemAnu.Checked = True
        Me.rdo_appliquerHebdo.Checked = True
        Me.rdo_appliquerJourType.Checked = True
        Me.rdo_appliquerSemTypeAnu.Checked = True
        Me.rdo_Ferie_Ajouter.Checked = True
        Me.upd_anneeDepart.Value = Date.Now.Year
        ' dat_fin is set first and dat_debut copied from it, giving a one-day range on today.
        Me.dat_fin.BoxDate = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)
        Me.dat_debut.BoxDate = Me.dat_fin.BoxDate
        v_etendu = False
        btn_avance.Left = CInt(168 * iFactorX)
        btn_fermer.Left = CInt(160 * iFactorX)
        Me.Width = CInt(264 * iFactorX)
    End Sub

    ''' <summary>
    ''' Opens frmListeSemainesType in selection mode with the current code of the requested kind
    ''' preselected, and on OK copies the returned code into the annual or weekly field; returns
    ''' True only on OK, so callers refresh their label only then.
    ''' </summary>
    Private Function fm_SelectSemaineType(ByVal p_blnAnnuel As Boolean) As Boolean
        Dim frm As New frmListeSemainesType(_oBag, _oPlanning), lresult As DialogResult
        Dim blnResultat As Boolean = False
        Dim drwSemaine As dsCalendrier.SEMAINE_TYPERow = Nothing, intNumColourSemaineTypeAnnuelle As Integer = 0

        ' Afficher la liste des semaines type . Permettre a l'utilisateur de la choisir
        frm.Formulaire_Initialiser()

        If p_blnAnnuel = True Then
            frm.Code_Semaine_Selectionner = _strCodeSemaineAnnuelleSelectionner
        Else
            frm.Code_Semaine_Selectionner = _strCodeSemaineSelectionner
        End If

        frm.Mode_Selection = True
        frm.Formulaire_Configurer(eModeSaisie.Selection)


        lresult = frm.ShowDialog(Me)
        If lresult = Windows.Forms.DialogResult.OK Then
            If p_blnAnnuel = True Then
                _strCodeSemaineAnnuelleSelectionner = frm.Code_Semaine_Selectionner
            Else
                _strCodeSemaineSelectionner = frm.Code_Semaine_Selectionner
            End If
            blnResultat = True
        End If

        ' Disposed explicitly because a form shown with ShowDialog is not disposed when it closes.
        frm.Dispose()
        frm = Nothing

        Return blnResultat
    End Function

    ''' <summary>
    ''' Same pattern for day types: the previous code is preselected and replaced only when the
    ''' dialog returns OK.
    ''' </summary>
    Private Function fm_SelectJourType() As Boolean
        Dim frm As New frmListeJoursType(_oBag, _oPlanning), lresult As DialogResult
        Dim blnResultat As Boolean = False

        ' Afficher la liste des jours type . Permettre a l'utilisateur de la choisir
        frm.Mode_Selection = True
        frm.Formulaire_Initialiser()
        frm.Mode_Selection = True

        frm.Code_Jour_Selectionner = _strCodeJourSelectionner

        frm.Formulaire_Configurer(eModeSaisie.Selection)
        lresult = frm.ShowDialog(Me)
        If lresult = Windows.Forms.DialogResult.OK Then
            ' Au retour du formulaire , récupérer le code jour retourné
            _strCodeJourSelectionner = frm.Code_Jour_Selectionner
        End If

        frm.Dispose()
        blnResultat = True
        Return blnResultat
    End Function

    Private Sub btn_fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_fermer.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' In weekly mode moves the start back to the Monday of its week, e.g. a Thursday goes back 3
    ''' days and a Sunday 6, then refreshes the week-number label. The static flag makes any nested
    ''' call during these assignments return at once.
    ''' </summary>
    Private Sub dat_debut_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_debut.Validated

        Static blnAlreadyRunning As Boolean = False

        If blnAlreadyRunning Then Exit Sub
        blnAlreadyRunning = True

        If rdo_semHebdo.Checked Then
            Select Case dat_debut.BoxDate.DayOfWeek()
                Case DayOfWeek.Tuesday
                    dat_debut.BoxDate = dat_debut.BoxDate.AddDays(-1)
                Case DayOfWeek.Wednesday
                    dat_debut.BoxDate = dat_debut.BoxDate.AddDays(-2)
                Case DayOfWeek.Thursday
                    dat_debut.BoxDate = dat_debut.BoxDate.AddDays(-3)
                Case DayOfWeek.Friday
                    dat_debut.BoxDate = dat_debut.BoxDate.AddDays(-4)
                Case DayOfWeek.Saturday
                    dat_debut.BoxDate = dat_debut.BoxDate.AddDays(-5)
                Case DayOfWeek.Sunday
                    dat_debut.BoxDate = dat_debut.BoxDate.AddDays(-6)
            End Select
        End If

        ' Keeps start not after end by moving the other bound, so the range is never inverted.
        If dat_debut.BoxDate > dat_fin.BoxDate Then dat_fin.BoxDate = dat_debut.BoxDate
        Me.lbl_Dtedebut.Text = Me.f_Numero_Semaine(dat_debut.BoxDate)
        blnAlreadyRunning = False
    End Sub
    ''' <summary>
    ''' Week number from the current culture's calendar with weeks starting Monday and week 1 being
    ''' the first week with at least four days in the new year; so a 1 January falling on a Friday
    ''' gets the previous year's last week number, 52 or 53.
    ''' </summary>
    Private Function f_Numero_Semaine(ByVal p_Date As Date) As String
        Dim intSemaine As Integer
        Dim strResult As String

        intSemaine = System.Windows.Forms.Application.CurrentCulture.Calendar.GetWeekOfYear(p_Date, System.Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
        ' CStr(1) builds the placeholder "%1", which receives the number padded to two digits,
        ' e.g. "05" for week 5.
        strResult = _oBag.Local.GetText(My.Resources.ID_RES, "_#2946", "Sem. %" + CStr(1), intSemaine.ToString("00")) '"Sem. %1" 
        Return strResult
    End Function
    ''' <summary>
    ''' Mirror of the start handler: in weekly mode the end moves forward to the Sunday of its week
    ''' (a Wednesday gains 4 days, a Monday 6), so a weekly range covers whole Monday-to-Sunday
    ''' weeks; a start after the end is pulled back to it.
    ''' </summary>
    Private Sub dat_fin_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dat_fin.Validated

        Static blnAlreadyRunning As Boolean = False

        If blnAlreadyRunning Then Exit Sub
        blnAlreadyRunning = True

        If rdo_semHebdo.Checked Then
            Select Case dat_fin.BoxDate.DayOfWeek()
                Case DayOfWeek.Tuesday
                    dat_fin.BoxDate = dat_fin.BoxDate.AddDays(5)
                Case DayOfWeek.Wednesday
                    dat_fin.BoxDate = dat_fin.BoxDate.AddDays(4)
                Case DayOfWeek.Thursday
                    dat_fin.BoxDate = dat_fin.BoxDate.AddDays(3)
                Case DayOfWeek.Friday
                    dat_fin.BoxDate = dat_fin.BoxDate.AddDays(2)
                Case DayOfWeek.Saturday
                    dat_fin.BoxDate = dat_fin.BoxDate.AddDays(1)
                Case DayOfWeek.Monday
                    dat_fin.BoxDate = dat_fin.BoxDate.AddDays(6)
            End Select
        End If

        If dat_fin.BoxDate < dat_debut.BoxDate Then dat_debut.BoxDate = dat_fin.BoxDate
        Me.lbl_Dtefin.Text = Me.f_Numero_Semaine(dat_fin.BoxDate)
        blnAlreadyRunning = False
    End Sub

    ''' <summary>
    ''' Toggles between the narrow single-calendar layout and the wide batch layout. Widening places
    ''' the buttons from the new right edge and grows the form past gpr_action.Left if the scaled
    ''' width would hide that group; the add and remove buttons exist only in the wide layout.
    ''' </summary>
    Private Sub btn_avance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_avance.Click
        Dim iFactorX As Single, iFactorY As Single
        SystemTools.SetScaleFactor(Me.FindForm, iFactorX, iFactorY)

        v_etendu = Not v_etendu
        If v_etendu Then
            btn_avance.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0321", "<< Simple")
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0322", "Traitement des calendriers par lots")
            Me.Width = 880 * iFactorX
            If Me.Width < gpr_action.Left Then
                Me.Width = gpr_action.Left + 10
            End If
            btn_avance.Left = Me.Width - 96 * iFactorX
            btn_fermer.Left = Me.Width - 104 * iFactorX
            btn_appliquer.Left = Me.Width - 324 * iFactorX
        Else
            btn_avance.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1022", "Avancé >>")
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0599", "Calendriers")

            ' Collapsing sends the first top-level node of the right tree, with its whole subtree,
            ' back to the left tree.
            If tvw_ressources.Nodes.Count > 0 Then
                Me.fm_deplacerNode(tvw_ressources.Nodes(0), tvw_stock)
            End If
            btn_avance.Left = 168 * iFactorX
            btn_fermer.Left = 160 * iFactorX
            Me.Width = 264 * iFactorX
        End If
        btn_ajouter.Visible = v_etendu
        btn_retirer.Visible = v_etendu
    End Sub

    ''' <summary>
    ''' Opens the double-clicked calendar in frmDetailCalendrier, read-only in Consultation mode and
    ''' editable otherwise; heading and group nodes carry a blank calendar code and open nothing.
    ''' The detail form is disposed at the end whether or not it was shown.
    ''' </summary>
    Private Sub tvw_stock_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvw_stock.DoubleClick
        Dim frm As New frmDetailCalendrier(_oBag, _oPlanning, Nothing)

        If (tvw_stock.SelectedNode.Tag Is Nothing) = False Then
            Dim strCodeCalendrier As String
            Dim oRessourcenfo As Type_calendrier = CType(tvw_stock.SelectedNode.Tag, Type_calendrier)

            strCodeCalendrier = oRessourcenfo.calendrier
            If strCodeCalendrier.Trim.Length > 0 Then

                If _ModeSaisie = eModeSaisie.Consultation Then
                    frm.Formulaire_Configurer(eModeSaisie.Consultation, _CollectionCalendriers(strCodeCalendrier).CodeCalendrier, Date.MinValue)
                Else
                    frm.Formulaire_Configurer(eModeSaisie.Modification, _CollectionCalendriers(strCodeCalendrier).CodeCalendrier, Date.MinValue)
                End If

                If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                End If
                ' Or-accumulated so that one detail form that changed a calendar keeps the refresh
                ' request set.
                _blnActualisePlanning = _blnActualisePlanning Or frm.Actualise_Planning
            End If
        End If
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Same as the left tree's double-click, but it requires a selected node and a calendar present
    ''' in _CollectionCalendriers, and it opens the detail form in Modification mode.
    ''' </summary>
    Private Sub tvw_ressources_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvw_ressources.DoubleClick
        Dim frm As New frmDetailCalendrier(_oBag, _oPlanning, Nothing)
        If Not tvw_ressources.SelectedNode Is Nothing Then
            If (tvw_ressources.SelectedNode.Tag Is Nothing) = False Then
                Dim strCodeCalendrier As String
                Dim oRessourcenfo As Type_calendrier = CType(tvw_ressources.SelectedNode.Tag, Type_calendrier)

                strCodeCalendrier = oRessourcenfo.calendrier
                If _CollectionCalendriers(strCodeCalendrier) Is Nothing = False Then
                    frm.Formulaire_Configurer(eModeSaisie.Modification, _CollectionCalendriers(strCodeCalendrier).CodeCalendrier, Date.MinValue)
                    If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' Ensuite prise en compte des modifications 
                    End If
                    _blnActualisePlanning = _blnActualisePlanning Or frm.Actualise_Planning
                End If
            End If
        End If
        frm.Dispose()
        frm = Nothing
    End Sub

    ''' <summary>
    ''' Opens the calendar selected in whichever tree was clicked last, honouring the entry mode
    ''' like the left tree's double-click; nothing happens before any tree has been selected.
    ''' </summary>
    Private Sub btn_modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_modifier.Click
        Dim frm As New frmDetailCalendrier(_oBag, _oPlanning, Nothing)

        If Not Me.v_lastTreeview Is Nothing AndAlso v_lastTreeview.SelectedNode Is Nothing = False Then
            If (v_lastTreeview.SelectedNode.Tag Is Nothing) = False Then
                Dim strCodeCalendrier As String
                Dim oRessourcenfo As Type_calendrier = CType(v_lastTreeview.SelectedNode.Tag, Type_calendrier)

                strCodeCalendrier = oRessourcenfo.calendrier
                If _CollectionCalendriers(strCodeCalendrier) Is Nothing = False Then
                    If _ModeSaisie = eModeSaisie.Consultation Then
                        frm.Formulaire_Configurer(eModeSaisie.Consultation, _CollectionCalendriers(strCodeCalendrier).CodeCalendrier, Date.MinValue)
                    Else
                        frm.Formulaire_Configurer(eModeSaisie.Modification, _CollectionCalendriers(strCodeCalendrier).CodeCalendrier, Date.MinValue)
                    End If
                    If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' Ensuite prise en compte des modifications 
                    End If
                    _blnActualisePlanning = _blnActualisePlanning Or frm.Actualise_Planning
                End If
            End If
        End If
        frm.Dispose()
        frm = Nothing
    End Sub

    ''' <summary>
    ''' Walks the year in 7-day steps from the calendar's first day of p_annee up to, not including,
    ''' the first day of the next year, and returns True at the first week record with an active
    ''' exceptional or weekly week type; a week without a record counts as clear.
    ''' </summary>
    Private Function fm_testerPresenceSemaineJourTypes(ByRef p_calendrier As claAppGestionCalendrier, _
                                                ByVal p_annee As Integer) As Boolean
        ' L'année n'a pas de semaines spéciales ou non travailles
        Dim premierJour, dernierJour, jourCourant As Date

        premierJour = p_calendrier.Get1stDayOfYear(p_annee)
        dernierJour = p_calendrier.Get1stDayOfYear(p_annee + 1)
        jourCourant = premierJour
        While jourCourant < dernierJour
            Dim semaineCourante As dsCalendrier.CALENDRIER_SEMAINERow = Nothing
            ' Find selects the week containing the day as Semaines.Enregistrement; semaineCourante
            ' is reset to Nothing at each step so a previous week's record is never read again.
            If p_calendrier.Semaines.Find(jourCourant) Then
                semaineCourante = p_calendrier.Semaines.Enregistrement
            End If
            If semaineCourante Is Nothing = False Then
                With semaineCourante
                    If .FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True OrElse .FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True Then
                        Return True
                    End If
                End With
            End If
            jourCourant = jourCourant.AddDays(7)
        End While
        Return False
    End Function

    ''' <summary>
    ''' True when the calendar has no year yet or p_annee equals or adjoins an existing year; e.g.
    ''' with 2023 and 2024, both 2022 and 2025 pass but 2026 fails, which keeps the years an
    ''' unbroken run when one is added.
    ''' </summary>
    Private Function fm_testerContinuiteAnnee(ByRef p_calendrier As claAppGestionCalendrier, _
                                                ByVal p_annee As Integer) As Boolean
        If p_calendrier.Annees.Enregistrements.Length = 0 Then Return True

        For Each oAnnee As dsCalendrier.CALENDRIER_ANNEERow In p_calendrier.Annees.Enregistrements
            If oAnnee.ANNEE = p_annee Then Return True
            If (oAnnee.ANNEE - 1) = p_annee Then Return True
            If (oAnnee.ANNEE + 1) = p_annee Then Return True
        Next

        Return False

    End Function


    ''' <summary>
    ''' Allows removing p_annee only if it is not strictly between the lowest and highest existing
    ''' years; e.g. with 2022 to 2025, 2022 and 2025 may go but 2023 or 2024 would split the run. A
    ''' calendar without years, or a year outside the range, is allowed.
    ''' </summary>
    Private Function fm_testerAutorisationSuppression(ByRef p_calendrier As claAppGestionCalendrier, _
                                            ByVal p_annee As Integer) As Boolean
        Dim anneeMin As Integer = Integer.MaxValue
        Dim anneeMax As Integer = Integer.MinValue

        If p_calendrier.Annees.Enregistrements.Length = 0 Then Return True

        For Each oAnnee As dsCalendrier.CALENDRIER_ANNEERow In p_calendrier.Annees.Enregistrements
            If oAnnee.ANNEE > anneeMax Then
                anneeMax = oAnnee.ANNEE
            End If

            If oAnnee.ANNEE < anneeMin Then
                anneeMin = oAnnee.ANNEE
            End If

        Next
        ' L'année à detruire doit être comprise entre anneeMin et anneeMax
        If p_annee > anneeMin AndAlso p_annee < anneeMax Then Return False

        Return True

    End Function

    ''' <summary>
    ''' For each collected calendar: load it, check continuity for the year in upd_anneeDepart,
    ''' select that year or create it, write the chosen annual week type code into the year record,
    ''' then validate and save. Failures are recorded in v_Erreurs and the loop moves on to the next
    ''' calendar.
    ''' </summary>
    Private Sub fm_appliquerSemaineTypeAnnuelle()
        For Each ocalendriers As Type_calendrier In v_collectionCalendriersImpactes
            ' Chaque calendrier est impacté 
            Dim codeCalendrier As String
            Dim keyCalendrier As String
            ' A fresh manager per calendar, so one calendar's state cannot leak into the next.
            Dim oCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
            Dim messageErreur As String

            codeCalendrier = ocalendriers.calendrier
            ' Heading and group node tags have a blank calendar code.
            If codeCalendrier.Trim.Length = 0 Then
                Continue For
            End If

            ' The load-failure key uses the resource label rather than a year, so it stays apart
            ' from the year errors of the same resource.
            If oCalendrier.Charger(codeCalendrier) = False Then
                keyCalendrier = ocalendriers.keyRessource & "/" & ocalendriers.libelleRessource
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1475", "Le calendrier pour «%1» n'a pas été chargé.", ocalendriers.libelleRessource)
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If
                Continue For
            End If
            ' Vérifier la continuité de l'année
            If fm_testerContinuiteAnnee(oCalendrier, upd_anneeDepart.Value) = False Then
                If codeCalendrier = "BaseCalendar" Then
                    keyCalendrier = "BaseCalendar" & "/" & upd_anneeDepart.Value.ToString
                Else
                    keyCalendrier = ocalendriers.keyRessource & "/" & upd_anneeDepart.Value.ToString
                End If

                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1142", "L'année %1 n'est pas contigue à une année existante", upd_anneeDepart.Value.ToString)
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If
                Continue For
            End If
            ' Créer l'année (ou la sélectionner)
            If oCalendrier.Annees.SetAnneeCourante(upd_anneeDepart.Value) = False Then
                If oCalendrier.Annees.Ajouter(oCalendrier.CodeCalendrier, upd_anneeDepart.Value) = False Then
                    keyCalendrier = ocalendriers.keyRessource & "/" & upd_anneeDepart.Value.ToString
                    If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                        messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1476", "L'année %1 n'a pas été créée", upd_anneeDepart.Value.ToString)
                        v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                    End If
                    ' Unloaded here because Continue For skips the unload at the end of the loop
                    ' body.
                    oCalendrier.Decharger()
                    Continue For
                End If
            End If

            ' Affecter la semaine type annuelle
            oCalendrier.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE = _strCodeSemaineAnnuelleSelectionner

            ' The year record is validated first, then the whole calendar, and only a valid
            ' calendar is saved.
            oCalendrier.Annees.Valider()

            ' Forcer l'enregistrement du calendrier
            If oCalendrier.Valider() Then
                oCalendrier.Enregistrer()
            End If
            oCalendrier.Decharger()
        Next
    End Sub

    ''' <summary>
    ''' Removing the annual week type means deleting the year record itself, and only when the year
    ''' sits at either end of the calendar's run of years and none of its weeks has an active
    ''' exceptional or weekly week type; each refusal is reported under the resource and year.
    ''' </summary>
    Private Sub fm_supprimerSemaineTypeAnnuelle()
        For Each ocalendriers As Type_calendrier In v_collectionCalendriersImpactes
            ' Chaque calendrier est impacté 
            Dim codeCalendrier As String
            Dim keyCalendrier As String
            Dim oCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
            Dim messageErreur As String

            codeCalendrier = ocalendriers.calendrier
            If codeCalendrier.Trim.Length = 0 Then
                Continue For
            End If

            If oCalendrier.Charger(codeCalendrier) = False Then
                keyCalendrier = ocalendriers.keyRessource & "/" & ocalendriers.libelleRessource
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1475", "Le calendrier pour «%1» n'a pas été chargé.", ocalendriers.libelleRessource)
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If
                Continue For
            End If

            ' Vérifier si la suppression est autorisee (vis a vis de la continuité des années)
            If fm_testerAutorisationSuppression(oCalendrier, upd_anneeDepart.Value) = False Then
                keyCalendrier = ocalendriers.keyRessource & "/" & upd_anneeDepart.Value.ToString
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1477", "La suppression de la semaine type %1 entrainera une discontinuité des années", upd_anneeDepart.Value.ToString)
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If
                ' Vérifier si il n'y a pas encore de semaines types des journées types dans l'année
            ElseIf fm_testerPresenceSemaineJourTypes(oCalendrier, upd_anneeDepart.Value) = False Then
                ' A missing year record is not reported: there is nothing to delete.
                If oCalendrier.Annees.SetAnneeCourante(upd_anneeDepart.Value) = True Then
                    ' Supprimer l'année 
                    If oCalendrier.Annees.Supprimer() = False Then
                        keyCalendrier = ocalendriers.keyRessource & "/" & upd_anneeDepart.Value.ToString
                        If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                            messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1478", "La suppression de l'année %1 a échoué", upd_anneeDepart.Value.ToString)
                            v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                        End If

                    End If
                End If
            Else
                ' message d'erreur car il y reste des semaines types ou des jours types 
                keyCalendrier = ocalendriers.keyRessource & "/" & upd_anneeDepart.Value.ToString
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1129", "Il existe au moins une semaine type, un jour type ou un horaire spécial pour l'année %1", upd_anneeDepart.Value.ToString)
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If
            End If


            ' Forcer l'enregistrement du calendrier
            If oCalendrier.Valider() Then
                oCalendrier.Enregistrer()
            End If
            oCalendrier.Decharger()
        Next
    End Sub

    ''' <summary>
    ''' Returns False only when applying is chosen with no annual week type picked, which makes
    ''' btn_appliquer_Click stop before the dataset repair and the report; deletion needs no code.
    ''' </summary>
    Private Function fm_actionSemaineAnnuelle() As Boolean
        If rdo_appliquerSemTypeAnu.Checked Then
            If Me.lbl_SemaineTypeAnnuelle.Text <> "" Then
                Me.fm_appliquerSemaineTypeAnnuelle()
                Return True
            Else
                MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#0985", "Aucune semaine type annuelle sélectionnée"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        ElseIf rdo_suppSemTypeAnu.Checked Then
            Me.fm_supprimerSemaineTypeAnnuelle()
            Return True
        End If
        Return True
    End Function
    ''' <summary>
    ''' For each calendar, walks the range in 7-day steps and gives each week the chosen weekly week
    ''' type, creating the week record when missing. With the range snapped to Monday..Sunday every
    ''' step lands on a Monday: Monday 1 to Sunday 14 visits the 1st and the 8th and stops at the
    ''' 15th.
    ''' </summary>
    Private Sub fm_appliquerSemaineTypeHebdo()
        Dim codeCalendrier As String
        Dim keyCalendrier As String
        Dim oCalendrier As claAppGestionCalendrier
        Dim messageErreur As String
        Dim jourCourant As Date
        Dim intAnnee As Integer
        Dim oSemaine As dsCalendrier.CALENDRIER_SEMAINERow

        For Each ocalendriers As Type_calendrier In v_collectionCalendriersImpactes

            codeCalendrier = ocalendriers.calendrier
            oCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)
            If codeCalendrier.Trim.Length = 0 Then
                Continue For
            End If
            If oCalendrier.Charger(codeCalendrier) = False Then
                keyCalendrier = ocalendriers.keyRessource & "/" & ocalendriers.libelleRessource
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1475", "Le calendrier pour «%1» n'a pas été chargé.", ocalendriers.libelleRessource)
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If
                Continue For
            End If


            jourCourant = dat_debut.BoxDate
            While jourCourant < dat_fin.BoxDate
                ' Créer toutes  semaines sélectionnées
                intAnnee = oCalendrier.GetCalendarYear(jourCourant)
                If oCalendrier.Annees.SetAnneeCourante(intAnnee) = False Then
                    keyCalendrier = ocalendriers.keyRessource & "/" & intAnnee.ToString
                    If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                        messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1130", "La semaine type n'est pas définie pour l'année %1", intAnnee.ToString)
                        v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                    End If
                Else
                    oSemaine = Nothing
                    ' Chercher si la semaine n'est pas déjà créée
                    If oCalendrier.Semaines.Find(jourCourant) Then
                        oSemaine = oCalendrier.Semaines.Enregistrement
                    End If

                    If oSemaine Is Nothing Then
                        ' Créer une semaine typée exceptionnelle applicable à la semaine
                        If oCalendrier.Semaines.Ajouter(oCalendrier.CodeCalendrier, jourCourant) = False Then
                            keyCalendrier = ocalendriers.keyRessource & "/" & intAnnee.ToString
                            If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                                messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1479", "La semaine type n'a pas été créée pour l'année %1", intAnnee.ToString)
                                v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                            End If
                            jourCourant = jourCourant.AddDays(7)
                            Continue While
                        End If
                    End If

                    ' Both the flag and the code are set; the presence test used before deleting a
                    ' year and the removal code read the flag.
                    oCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True
                    oCalendrier.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO = _strCodeSemaineSelectionner

                    If oCalendrier.Semaines.Valider() Then
                        oCalendrier.Semaines.Enregistrer()
                    End If
                End If
                jourCourant = jourCourant.AddDays(7)
            End While
            If oCalendrier.Valider() Then
                oCalendrier.Enregistrer()
            End If
            oCalendrier.Decharger()
        Next
    End Sub
    ''' <summary>
    ''' For each week in the range that has a record: when its exceptional part is empty the whole
    ''' week record is deleted, otherwise only the weekly code and flag are cleared so the
    ''' exceptional days survive. Weeks without a record are left alone.
    ''' </summary>
    Private Sub fm_supprimerSemaineTypeHebdo()
        Dim codeCalendrier As String
        Dim keyCalendrier As String
        Dim oCalendrier As claAppGestionCalendrier
        Dim messageErreur As String
        Dim jourCourant As Date
        For Each ocalendriers As Type_calendrier In v_collectionCalendriersImpactes

            codeCalendrier = ocalendriers.calendrier
            oCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)
            If codeCalendrier.Trim.Length = 0 Then
                Continue For
            End If
            If oCalendrier.Charger(codeCalendrier) = False Then
                keyCalendrier = ocalendriers.keyRessource & "/" & ocalendriers.libelleRessource
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1475", "Le calendrier pour «%1» n'a pas été chargé.", ocalendriers.libelleRessource)
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If

                Continue For
            End If

            jourCourant = dat_debut.BoxDate
            While jourCourant < dat_fin.BoxDate
                If oCalendrier.Semaines.Find(jourCourant) Then
                    If oCalendrier.Semaines.Exceptionnelle_Est_Vide Then
                        If oCalendrier.Semaines.Supprimer() = False Then
                            keyCalendrier = ocalendriers.keyRessource & "/" & upd_anneeDepart.Value.ToString
                            If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                                messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1142", "L'année %1 n'est pas contigue à une année existante", upd_anneeDepart.Value.ToString)
                                v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                            End If
                        End If
                    Else
                        oCalendrier.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO = String.Empty
                        oCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = False
                        If oCalendrier.Semaines.Valider() Then
                            oCalendrier.Semaines.Enregistrer()
                        End If
                    End If
                End If
                jourCourant = jourCourant.AddDays(7)
            End While
            If oCalendrier.Valider() Then
                oCalendrier.Enregistrer()
            End If
            oCalendrier.Decharger()
        Next
    End Sub

    ''' <summary>
    ''' Same contract as fm_actionSemaineAnnuelle: False only when applying without a chosen weekly
    ''' week type.
    ''' </summary>
    Private Function fm_actionSemaineHebdo() As Boolean
        If rdo_appliquerHebdo.Checked Then
            ' Le code semaine type doit être renseignée
            If Me.lbl_SemaineTypeHebdo.Text <> "" Then
                Me.fm_appliquerSemaineTypeHebdo()
                Return True
            Else
                MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1076", "Aucune semaine type hebdomadaire sélectionnée"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        ElseIf rdo_supp_hebdo.Checked Then

            Me.fm_supprimerSemaineTypeHebdo()
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Walks the range one day at a time, end date included, and sets each day to the chosen day
    ''' type inside its week's exceptional week type, creating that week type and the week record
    ''' when missing. The base calendar is never changed.
    ''' </summary>
    Private Function fm_appliquerJourType() As Boolean
        Dim codeCalendrier As String
        Dim keyCalendrier As String
        Dim oCalendrier As claAppGestionCalendrier
        Dim messageErreur As String
        Dim jourCourant As DateTime
        Dim intAnnee As Integer
        Dim premierJourDeLaSemaine As DateTime
        Dim numJour As Integer
        For Each ocalendriers As Type_calendrier In v_collectionCalendriersImpactes

            codeCalendrier = ocalendriers.calendrier
            oCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)
            If codeCalendrier.Trim.Length = 0 Then
                Continue For
            End If
            If oCalendrier.Charger(codeCalendrier) = False Then
                keyCalendrier = ocalendriers.keyRessource
                messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1480", "Le calendrier %1 n'a pas été trouvé", ocalendriers.calendrier)
                v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                Continue For
            End If
            If oCalendrier.CodeCalendrier = "BaseCalendar" Then
                keyCalendrier = "BaseCalendar"
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    ' With several calendars collected the base calendar is skipped silently, so
                    ' it is reported only when it was the only one chosen.
                    If v_collectionCalendriersImpactes.Count = 1 Then
                        messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1131", "Le jour type ne peut pas être appliqué")
                        v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                    End If
                End If
                ' Le calendrier base ne doit pas être modifié
                Continue For
            End If

            jourCourant = dat_debut.BoxDate
            While jourCourant <= dat_fin.BoxDate

                ' Créer toutes les semaines sélectionnées

                intAnnee = oCalendrier.GetCalendarYear(jourCourant)
                ' numJour is the 1-based position of the day within the calendar's week: if the
                ' week starts on a Monday, a Wednesday is 2 days later and gets 3.
                premierJourDeLaSemaine = oCalendrier.Get1stDayOfWeek(jourCourant)
                numJour = DateDiff(DateInterval.Day, premierJourDeLaSemaine, jourCourant) + 1

                If oCalendrier.Annees.SetAnneeCourante(intAnnee) = False Then
                    keyCalendrier = ocalendriers.keyRessource & "/" & intAnnee.ToString
                    If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                        messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1130", "La semaine type n'est pas définie pour l'année %1", intAnnee.ToString)
                        v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                    End If
                Else
                    ' Chercher si la semaine n'est pas déjà créé
                    If oCalendrier.Semaines.Find(premierJourDeLaSemaine) = False Then
                        Dim nouveauCodeSemaine As New claAppGestionSemaine(_oBag, _oPlanning)

                        nouveauCodeSemaine.Ajouter((nouveauCodeSemaine.GetCodeSemaine(eSemaineType.eSemaineException, oCalendrier.CodeCalendrier, premierJourDeLaSemaine)), eSemaineType.eSemaineException)
                        If nouveauCodeSemaine.Valider() = False Then
                            keyCalendrier = ocalendriers.keyRessource & "/" & intAnnee.ToString
                            If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                                messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1481", "La semaine type %1 n'est pas valide : %2", nouveauCodeSemaine.Enregistrement.COD_SEMAINE_TYPE, _
                                                                                 nouveauCodeSemaine.Dernier_Message)
                                v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                            End If
                            ' Return False abandons the remaining days and calendars of this run.
                            Return False
                        End If
                        nouveauCodeSemaine.Enregistrer()

                        If oCalendrier.Semaines.Ajouter(oCalendrier.CodeCalendrier, premierJourDeLaSemaine) Then
                            oCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True
                            oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = nouveauCodeSemaine.Enregistrement.COD_SEMAINE_TYPE
                            oCalendrier.Semaines.Valider()
                            oCalendrier.Semaines.Enregistrer()
                        End If
                        ' Décharge la semaine
                        nouveauCodeSemaine.Decharger()
                    ElseIf oCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False Then
                        Dim nouveauCodeSemaine As New claAppGestionSemaine(_oBag, _oPlanning)
                        nouveauCodeSemaine.Ajouter((nouveauCodeSemaine.GetCodeSemaine(eSemaineType.eSemaineException, oCalendrier.CodeCalendrier, premierJourDeLaSemaine)), eSemaineType.eSemaineException)
                        If nouveauCodeSemaine.Valider() = False Then
                            keyCalendrier = ocalendriers.keyRessource & "/" & intAnnee.ToString
                            If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                                messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1481", "La semaine type %1 n'est pas valide : %2", nouveauCodeSemaine.Enregistrement.COD_SEMAINE_TYPE, _
                                                                                 nouveauCodeSemaine.Dernier_Message)
                                v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                            End If
                            Return False
                        End If
                        nouveauCodeSemaine.Enregistrer()
                        oCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True
                        oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = nouveauCodeSemaine.Enregistrement.COD_SEMAINE_TYPE
                        oCalendrier.Semaines.Valider()
                        oCalendrier.Semaines.Enregistrer()
                        nouveauCodeSemaine.Decharger()
                    End If


                    ' Runs for all three cases above: True with the day-type code sets that day in
                    ' the week's exceptional type.
                    oCalendrier.Semaines.Definit_Jour(numJour, True, _strCodeJourSelectionner)
                    oCalendrier.Semaines.Valider()
                    oCalendrier.Semaines.Enregistrer()
                End If
                jourCourant = jourCourant.AddDays(1)
            End While

            oCalendrier.Valider()
            oCalendrier.Enregistrer()
            oCalendrier.Decharger()
        Next
        Return True
    End Function
    ''' <summary>
    ''' One manager is reused for all calendars and reloaded by Charger at each pass. For every day
    ''' of the range, end included, that has a week record, a defined day is cleared and the
    ''' exceptional type is detached once no day is left in it; the week record itself is kept.
    ''' </summary>
    Private Sub fm_supprimerJourType()
        Dim oCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
        For Each ocalendriers As Type_calendrier In v_collectionCalendriersImpactes
            Dim codeCalendrier As String
            Dim keyCalendrier As String
            Dim messageErreur As String
            Dim jourCourant As Date
            Dim premierJourDeLaSemaine As Date
            Dim numJour As Integer

            codeCalendrier = ocalendriers.calendrier
            If codeCalendrier.Trim.Length = 0 Then
                Continue For
            End If
            If oCalendrier.Charger(codeCalendrier) = False Then
                keyCalendrier = ocalendriers.keyRessource & "/" & ocalendriers.libelleRessource
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1475", "Le calendrier pour «%1» n'a pas été chargé.", ocalendriers.libelleRessource)
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If
                Continue For
            End If


            jourCourant = dat_debut.BoxDate
            While jourCourant <= dat_fin.BoxDate
                premierJourDeLaSemaine = oCalendrier.Get1stDayOfWeek(jourCourant)
                numJour = DateDiff(DateInterval.Day, premierJourDeLaSemaine, jourCourant) + 1
                If oCalendrier.Semaines.Find(premierJourDeLaSemaine) Then
                    If oCalendrier.Semaines.Est_Jour_Definit(numJour, "", False, False) Then
                        oCalendrier.Semaines.Definit_Jour(numJour, False, "")
                    End If
                    If oCalendrier.Semaines.Exceptionnelle_Est_Vide Then
                        oCalendrier.Semaines.Supprimer_Exceptionnelle()
                    End If
                End If

                ' Validation and save run for every day of the range, including days whose week
                ' had no record.
                If oCalendrier.Semaines.Valider Then
                    oCalendrier.Semaines.Enregistrer()
                End If

                jourCourant = jourCourant.AddDays(1)
            End While
            If oCalendrier.Valider Then
                oCalendrier.Enregistrer()
            End If
            oCalendrier.Decharger()
        Next
    End Sub

    ''' <summary>
    ''' Same contract as the other actions: False only when applying without a chosen day type.
    ''' </summary>
    Private Function fm_actionJourType() As Boolean
        If rdo_appliquerJourType.Checked Then
            ' Le code jour type doit être renseignée
            If Me.lbl_JourType.Text <> "" Then
                Me.fm_appliquerJourType()
                Return True
            Else
                MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1077", "Aucun jour type sélectionné"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        ElseIf rdo_suppJourType.Checked Then
            Me.fm_supprimerJourType()
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Date of Easter Sunday in the Gregorian calendar from the golden number, century terms and
    ''' epact; jour encodes month and day as month*31 + day - 1. For 2024: nombreOr 10, siecle 20,
    ''' part_siecle 24, epacte 4, dimanche 5, jour 123, so month 123\31 = 3 and day 123 Mod 31 + 1 =
    ''' 31, i.e. 31 March.
    ''' </summary>
    Private Function fm_paques(ByVal annee As Integer) As Date
        Dim nombreOr As Integer
        Dim siecle As Integer
        Dim part_siecle As Integer
        Dim epacte As Integer
        Dim dimanche As Integer
        Dim jour As Integer

        ' Calcul nombre d'or
        nombreOr = annee Mod 19

        ' Calcul nombre siecle 
        siecle = annee \ 100

        ' Calcul des annees du siecle
        part_siecle = annee Mod 100

        ' Calcul epacte
        epacte = (19 * nombreOr + siecle - siecle \ 4 - (siecle - (siecle + 8) \ 25 + 1) \ 3 + 15) Mod 30

        ' Calcul Dimanche
        dimanche = (32 + 2 * (siecle Mod 4 + part_siecle \ 4) - epacte - part_siecle Mod 4) Mod 7

        ' Calcul jour et mois
        jour = epacte + dimanche - 7 * ((nombreOr + 11 * epacte + 22 * dimanche) \ 451) + 114

        fm_paques = New Date(annee, jour \ 31, (jour Mod 31) + 1)
    End Function

    ''' <summary>
    ''' Marks p_date with the day type JT_FERIE in every collected calendar except the base one,
    ''' using the same three week cases as fm_appliquerJourType. Most failures are reported or shown
    ''' and the loop goes on to the next calendar, but an invalid new week type in the no-record
    ''' case ends the whole run.
    ''' </summary>
    Private Function fm_appliquerUnJourFerie(ByVal p_date As Date, ByVal p_Lib_JourFerie As String) As Boolean
        Dim codeCalendrier As String
        Dim keyCalendrier As String
        Dim messageErreur As String
        ' One manager reused across calendars; each pass reloads it with Charger.
        Dim oCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
        Dim intAnnee As Integer
        Dim premierJourDeLaSemaine As DateTime
        Dim numJour As Integer
        Dim strMessagePrefixe As String

        For Each ocalendriers As Type_calendrier In v_collectionCalendriersImpactes
            codeCalendrier = ocalendriers.calendrier
            If codeCalendrier.Trim.Length = 0 Then
                Continue For
            End If
            ' Every message for this holiday carries the resource label and the holiday caption,
            ' so reports for several holidays stay distinguishable.
            strMessagePrefixe = ocalendriers.libelleRessource & " [" & p_Lib_JourFerie & "] : "
            If oCalendrier.Charger(codeCalendrier) = False Then
                ' Keyed by calendar code and resource key without a date, so a calendar that fails
                ' to load is reported once even when several holidays are applied.
                keyCalendrier = ocalendriers.calendrier & "/" & ocalendriers.keyRessource
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1482", "Le calendrier n'a pas été chargé.")
                    v_Erreurs.Add(keyCalendrier, strMessagePrefixe & messageErreur)
                End If
                Continue For
            End If

            If ocalendriers.calendrier = "BaseCalendar" Then
                keyCalendrier = "BaseCalendar"
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    If v_collectionCalendriersImpactes.Count = 1 Then
                        messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1133", "Les jours fériés ne peuvent pas être ajoutés")
                        v_Erreurs.Add(keyCalendrier, strMessagePrefixe & messageErreur)
                    End If
                End If
                Continue For
            End If

            ' Créer toutes les semaines sélectionnées

            intAnnee = oCalendrier.GetCalendarYear(p_date)
            premierJourDeLaSemaine = oCalendrier.Get1stDayOfWeek(p_date)
            numJour = DateDiff(DateInterval.Day, premierJourDeLaSemaine, p_date) + 1

            ' Holidays are never added to a year the calendar lacks; the year must exist first,
            ' e.g. through the annual mode.
            If oCalendrier.Annees.SetAnneeCourante(intAnnee) = False Then
                keyCalendrier = ocalendriers.keyRessource & "/" & intAnnee.ToString
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1130", "La semaine type n'est pas définie pour l'année %1", intAnnee.ToString)
                    v_Erreurs.Add(keyCalendrier, strMessagePrefixe & messageErreur)
                End If
                Continue For
            End If

            ' Chercher si la semaine n'est pas déjà créée
            If oCalendrier.Semaines.Find(premierJourDeLaSemaine) = False Then

                ' La semaine n'existe pas
                Dim nouveauCodeSemaine As New claAppGestionSemaine(_oBag, _oPlanning)

                If nouveauCodeSemaine.Ajouter((nouveauCodeSemaine.GetCodeSemaine(eSemaineType.eSemaineException, oCalendrier.CodeCalendrier, premierJourDeLaSemaine)), eSemaineType.eSemaineException) = False Then
                    MsgBox("Internal Error 231 : " & nouveauCodeSemaine.GetCodeSemaine(eSemaineType.eSemaineException, oCalendrier.CodeCalendrier, premierJourDeLaSemaine))
                End If
                If nouveauCodeSemaine.Valider() = False Then
                    MsgBox("Internal Error 231-1 : " & oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE)
                    Return False
                End If
                If nouveauCodeSemaine.Enregistrer() = False Then
                    MsgBox("Internal Error 231-2 : " & oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE)
                End If
                ' Créer la semaine 
                keyCalendrier = ocalendriers.keyRessource & "/" & premierJourDeLaSemaine.ToString
                If oCalendrier.Semaines.Ajouter(oCalendrier.CodeCalendrier, premierJourDeLaSemaine) Then

                    ' Assigner la semaine type à la semaine 
                    oCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True
                    oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = nouveauCodeSemaine.Enregistrement.COD_SEMAINE_TYPE
                    If oCalendrier.Semaines.Valider() Then
                        ' Mettre à jour la semaine 

                        If oCalendrier.Semaines.Enregistrer() = False Then
                            MsgBox("Internal Error 232 : " & oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE)
                        End If
                    Else
                        ' Error
                        If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                            messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1483", "La semaine du %1 n'a pas été créée.", premierJourDeLaSemaine.ToString)
                            v_Erreurs.Add(keyCalendrier, strMessagePrefixe & messageErreur)
                        End If

                    End If
                Else
                    ' Error
                    If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                        messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1483", "La semaine du %1 n'a pas été créée.", premierJourDeLaSemaine.ToString)
                        v_Erreurs.Add(keyCalendrier, strMessagePrefixe & messageErreur)
                    End If
                End If
                ' Décharge la semaine 
                nouveauCodeSemaine.Decharger()
            ElseIf oCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False Then

                ' La semaine existe mais il n'y a pas de semaine type assignée 
                Dim nouveauCodeSemaine As New claAppGestionSemaine(_oBag, _oPlanning)

                If nouveauCodeSemaine.Ajouter((nouveauCodeSemaine.GetCodeSemaine(eSemaineType.eSemaineException, oCalendrier.CodeCalendrier, premierJourDeLaSemaine)), eSemaineType.eSemaineException) = False Then
                    MsgBox("Internal Error 233 : " & nouveauCodeSemaine.GetCodeSemaine(eSemaineType.eSemaineException, oCalendrier.CodeCalendrier, premierJourDeLaSemaine))
                End If

                If nouveauCodeSemaine.Valider() = False Then
                    ' Here a failure unloads both managers and moves to the next calendar without
                    ' marking the day.
                    keyCalendrier = ocalendriers.keyRessource & "/" & p_date.ToShortDateString
                    If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                        messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1481", "La semaine type %1 n'est pas valide : %2", nouveauCodeSemaine.Enregistrement.COD_SEMAINE_TYPE, _
                                                                         nouveauCodeSemaine.Dernier_Message)
                        v_Erreurs.Add(keyCalendrier, strMessagePrefixe & messageErreur)
                    End If
                    nouveauCodeSemaine.Decharger()
                    oCalendrier.Decharger()
                    Continue For
                End If
                If nouveauCodeSemaine.Enregistrer() = False Then
                    MsgBox("Internal Error 234 : " & nouveauCodeSemaine.GetCodeSemaine(eSemaineType.eSemaineException, oCalendrier.CodeCalendrier, premierJourDeLaSemaine))
                End If

                ' Assigner la semaine type à la semaine 

                oCalendrier.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True
                oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = nouveauCodeSemaine.Enregistrement.COD_SEMAINE_TYPE
                If oCalendrier.Semaines.Valider() Then

                    ' Mettre à jour la semaine 
                    If oCalendrier.Semaines.Enregistrer() = False Then
                        MsgBox("Internal Error 235 : " & oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE)
                    End If
                Else
                    ' Error
                    keyCalendrier = ocalendriers.keyRessource & "/" & p_date.ToShortDateString
                    If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                        messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1483", "La semaine du %1 n'a pas été créée.", premierJourDeLaSemaine.ToString)
                        v_Erreurs.Add(keyCalendrier, strMessagePrefixe & messageErreur)
                    End If
                End If

                ' Décharge la semaine 
                nouveauCodeSemaine.Decharger()
            Else
                ' Semaine exceptionnelle déjà créée 
            End If
            ' Reached in all three cases: the day gets JT_FERIE in the current week's exceptional
            ' type.
            oCalendrier.Semaines.Definit_Jour(numJour, True, "JT_FERIE")

            If oCalendrier.Semaines.Valider() Then
                If oCalendrier.Semaines.Enregistrer() = False Then
                    MsgBox("Internal Error 236 : " & oCalendrier.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE)
                End If
            Else

                ' Keyed per resource and date so each failed holiday gets its own report line.
                keyCalendrier = ocalendriers.keyRessource & "/" & p_date.ToShortDateString
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1484", "Le jour férié '%1' n'a pas été défini pour la date du %2", p_Lib_JourFerie, p_date.ToShortDateString)
                    v_Erreurs.Add(keyCalendrier, strMessagePrefixe & messageErreur)
                End If

            End If

            If oCalendrier.Valider Then
                If oCalendrier.Enregistrer() = False Then
                    MsgBox("Internal Error 237 : " & ocalendriers.calendrier)
                End If
            Else
                MsgBox("Internal Error 238 : " & ocalendriers.calendrier)
            End If

            ' Décharge le calendrier 
            oCalendrier.Decharger()

        Next
        Return True
    End Function

    ''' <summary>
    ''' For every collected calendar with a week record at p_date, clears the day only when its day
    ''' type is JT_FERIE, so a day set to another day type is kept; then detaches the exceptional
    ''' type if it became empty, or deletes the week record when the whole week is empty.
    ''' </summary>
    Private Function fm_supprimerUnJourFerie(ByVal p_date As Date) As Boolean
        Dim oCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
        For Each ocalendriers As Type_calendrier In v_collectionCalendriersImpactes
            Dim codeCalendrier As String
            Dim keyCalendrier As String
            Dim messageErreur As String
            Dim premierJourDeLaSemaine As Date
            Dim numJour As Integer

            codeCalendrier = ocalendriers.calendrier
            If codeCalendrier.Trim.Length = 0 Then
                Continue For
            End If

            If oCalendrier.Charger(codeCalendrier) = False Then
                keyCalendrier = ocalendriers.calendrier & "/" & ocalendriers.keyRessource
                If v_Erreurs.ContainsKey(keyCalendrier) = False Then
                    messageErreur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1482", "Le calendrier n'a pas été chargé.")
                    v_Erreurs.Add(keyCalendrier, ocalendriers.libelleRessource & " : " & messageErreur)
                End If
                Continue For
            End If
            premierJourDeLaSemaine = oCalendrier.Get1stDayOfWeek(p_date)
            numJour = DateDiff(DateInterval.Day, premierJourDeLaSemaine, p_date) + 1
            If oCalendrier.Semaines.Find(premierJourDeLaSemaine) Then
                Dim libJourFerie As String = String.Empty
                Dim blnExisteException As Boolean

                ' Only a day whose code read back into libJourFerie is JT_FERIE is cleared.
                If oCalendrier.Semaines.Est_Jour_Definit(numJour, libJourFerie, blnExisteException, False) Then
                    If libJourFerie = "JT_FERIE" Then
                        oCalendrier.Semaines.Definit_Jour(numJour, False, "")
                    End If
                End If
                If oCalendrier.Semaines.Est_Vide = False Then

                    If oCalendrier.Semaines.Exceptionnelle_Est_Vide Then
                        oCalendrier.Semaines.Supprimer_Exceptionnelle()
                        If oCalendrier.Semaines.Valider Then
                            oCalendrier.Semaines.Enregistrer()
                        End If
                    End If
                Else
                    oCalendrier.Semaines.Supprimer()
                End If
            End If

            If oCalendrier.Valider Then
                oCalendrier.Enregistrer()
            End If

            ' Décharge toutes les semaines sélectionnées

            oCalendrier.Decharger()

        Next
        Return True
    End Function
    ''' <summary>
    ''' Handles each checked holiday for the year in upd_anneeDepart, adding or removing it in every
    ''' collected calendar. Easter Monday, Ascension and Whit Monday are 1, 39 and 50 days after
    ''' Easter Sunday; for 2024 (Easter 31 March) they fall on 1 April, 9 May and 20 May. Each
    ''' holiday is handled independently, and the result is always True.
    ''' </summary>
    Private Function fm_actionJourFerie() As Boolean
        Dim jourPaques As Date

        jourPaques = fm_paques(upd_anneeDepart.Value)

        If chk_1janvier.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                ' The checkbox caption doubles as the holiday label in error messages.
                fm_appliquerUnJourFerie(New Date(upd_anneeDepart.Value, 1, 1), chk_1janvier.Text)
            Else
                fm_supprimerUnJourFerie(New Date(upd_anneeDepart.Value, 1, 1))
            End If
        End If

        If chk_1mai.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(New Date(upd_anneeDepart.Value, 5, 1), chk_1mai.Text)
            Else
                fm_supprimerUnJourFerie(New Date(upd_anneeDepart.Value, 5, 1))
            End If
        End If

        If chk_8mai.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(New Date(upd_anneeDepart.Value, 5, 8), chk_8mai.Text)
            Else
                fm_supprimerUnJourFerie(New Date(upd_anneeDepart.Value, 5, 8))
            End If
        End If

        If chk_14juillet.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(New Date(upd_anneeDepart.Value, 7, 14) _
                                              , chk_14juillet.Text)
            Else
                fm_supprimerUnJourFerie(New Date(upd_anneeDepart.Value, 7, 14))
            End If
        End If

        If chk_11novembre.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(New Date(upd_anneeDepart.Value, 11, 11) _
                                              , chk_11novembre.Text)
            Else
                fm_supprimerUnJourFerie(New Date(upd_anneeDepart.Value, 11, 11))
            End If
        End If

        If chk_paques.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(jourPaques.AddDays(1) _
                                              , chk_paques.Text)
            Else
                fm_supprimerUnJourFerie(jourPaques.AddDays(1))
            End If
        End If

        If chk_pentecote.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(jourPaques.AddDays(50) _
                                              , chk_pentecote.Text)
            Else
                fm_supprimerUnJourFerie(jourPaques.AddDays(50))
            End If
        End If

        If chk_ascension.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(jourPaques.AddDays(39) _
                                              , chk_ascension.Text)
            Else
                fm_supprimerUnJourFerie(jourPaques.AddDays(39))
            End If
        End If

        If chk_assomption.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(New Date(upd_anneeDepart.Value, 8, 15) _
                                              , chk_assomption.Text)
            Else
                fm_supprimerUnJourFerie(New Date(upd_anneeDepart.Value, 8, 15))
            End If
        End If

        If chk_toussaint.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(New Date(upd_anneeDepart.Value, 11, 1) _
                                              , chk_toussaint.Text)
            Else
                fm_supprimerUnJourFerie(New Date(upd_anneeDepart.Value, 11, 1))
            End If
        End If

        If chk_noel.CheckState = CheckState.Checked Then
            If rdo_Ferie_Ajouter.Checked Then
                fm_appliquerUnJourFerie(New Date(upd_anneeDepart.Value, 12, 25) _
                                              , chk_noel.Text)
            Else
                fm_supprimerUnJourFerie(New Date(upd_anneeDepart.Value, 12, 25))
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Joins the messages of v_Erreurs, one per line, below a localized heading in frmRapportFinal;
    ''' Hashtable enumeration order is unspecified, so lines need not follow processing order.
    ''' </summary>
    Private Sub fm_construireRapport()
        Dim message As String = ""
        Dim builder As New System.Text.StringBuilder
        Dim lister As System.Collections.IDictionaryEnumerator

        Dim frm As New frmRapportFinal(_oBag)

        lister = v_Erreurs.GetEnumerator()
        While lister.MoveNext()
            builder.AppendLine(CType(lister.Value, String))
        End While

        message = builder.ToString

        frm.Message = _oBag.Local.GetText(My.Resources.ID_RES, "_#1485", "Les ressources suivantes n'ont pas pu être mises à jour totalement") & " : "

        frm.Rapport = message
        frm.ShowDialog(Me)
        frm.Dispose()
        frm = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the calendar list and the error table at each click so nothing carries over from a
    ''' previous run; with an empty right tree nothing is changed. An action returning False stops
    ''' the click before the dataset repair and the report; otherwise the repair runs and then the
    ''' error report or a success message is shown.
    ''' </summary>
    Private Sub btn_appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_appliquer.Click
        v_collectionCalendriersImpactes = New Microsoft.VisualBasic.Collection
        v_Erreurs = New Hashtable
        Me.Cursor = Cursors.WaitCursor
        If tvw_ressources.GetNodeCount(False) > 0 Then
            ' Collects the tagged nodes of every top-level node of the right tree and all their
            ' descendants. A calendar shared by several resources is collected once per resource,
            ' so it is loaded and updated that many times.
            For Each tnRacine As TreeNode In tvw_ressources.Nodes
                fm_construireListeCalendrierImpactes(tnRacine)
            Next
            If rdo_SemAnu.Checked Then
                If Me.fm_actionSemaineAnnuelle() = False Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            ElseIf rdo_semHebdo.Checked Then
                If Me.fm_actionSemaineHebdo() = False Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            ElseIf rdo_jour.Checked Then
                If Me.fm_actionJourType() = False Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            ElseIf rdo_jourFeries.Checked Then
                If Me.fm_actionJourFerie() = False Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If

            Me.f_Reparer_Dataset()
            Me.Cursor = Cursors.Default

            If v_Erreurs.Count > 0 Then
                Me.fm_construireRapport()
            Else
                MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#1079", "Modifications effectuées avec succès"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        Me.Cursor = Cursors.Default
        ' Set even when the right tree was empty, so any completed apply click asks the caller to
        ' refresh the planning.
        _blnActualisePlanning = True
    End Sub
    ''' <summary>
    ''' Rebuilds SEMAINE_TYPE from a copy that keeps each row's state: added rows stay Added,
    ''' unchanged rows are accepted, modified rows are accepted and flagged Modified again, so their
    ''' current values also become their original ones, and deleted rows are imported as deleted.
    ''' The table is then cleared and refilled from the copy.
    ''' </summary>
    Private Sub f_Reparer_Dataset()
        Dim oDatatable As DataTable

        ' Clone copies only the schema, so the copy starts empty and the early exit is taken only
        ' when SEMAINE_TYPE has no rows.
        oDatatable = _oPlanning.dsCalendrier.SEMAINE_TYPE.Clone
        If oDatatable.Rows.Count = _oPlanning.dsCalendrier.SEMAINE_TYPE.Rows.Count Then
            Exit Sub
        End If

        oDatatable.Clear()

        Dim row As DataRow, rowPropagation As DataRow, newDataRow As DataRow
        For Each rowPropagation In _oPlanning.dsCalendrier.SEMAINE_TYPE.Rows
            row = oDatatable.NewRow
            Try
                ' A deleted row's values cannot be read through ItemArray, so deleted rows go
                ' through ImportRow, which keeps their state.
                If rowPropagation.RowState <> DataRowState.Deleted Then
                    newDataRow = oDatatable.Rows.Add(rowPropagation.ItemArray)
                    Select Case rowPropagation.RowState
                        Case DataRowState.Unchanged
                            newDataRow.AcceptChanges()
                        Case DataRowState.Modified
                            newDataRow.AcceptChanges()
                            newDataRow.SetModified()
                    End Select
                Else
                    oDatatable.ImportRow(rowPropagation)
                End If
            Catch ex As Exception
                ' A row that cannot be copied is shown in a message box and left out; the loop
                ' carries on.
                MsgBox(ex.Message)
            End Try

        Next

        _oPlanning.dsCalendrier.SEMAINE_TYPE.Clear()
        Dim drwSemaineTypeAvecProblemeDeSuppressionDansParent As dsCalendrier.SEMAINE_TYPERow
        ' Eviter de réinserer une semaine type supprimèe dans le dataset parent
        For Each drwSemaineTypeAvecProblemeDeSuppressionDansParent In oDatatable.Rows
            If drwSemaineTypeAvecProblemeDeSuppressionDansParent.RowState = DataRowState.Deleted Then
                ' Propagation deja effectuee , il suffit de conserver la suppression du dataset enfant
                _oPlanning.dsCalendrier.SEMAINE_TYPE.ImportRow(drwSemaineTypeAvecProblemeDeSuppressionDansParent)
            ElseIf _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(drwSemaineTypeAvecProblemeDeSuppressionDansParent.COD_SEMAINE_TYPE) Is Nothing Then
                ' La ligne supprimee dans le dataset parent (planning) n'est plus presente dans le dataset enfant (calendrier)
                _oPlanning.dsCalendrier.SEMAINE_TYPE.ImportRow(drwSemaineTypeAvecProblemeDeSuppressionDansParent)
            End If
        Next
        oDatatable.Reset()
        oDatatable.Dispose()
        oDatatable = Nothing
    End Sub

    ''' <summary>
    ''' Builds the left tree: a first heading holding the base calendar, then a heading holding one
    ''' node per resource group, each with its resources. Every node's tag is a Type_calendrier, but
    ''' only resource and base-calendar nodes carry a calendar code, which is what the apply and
    ''' open handlers use.
    ''' </summary>
    Private Sub fm_chargeListeCalendriers()
        Dim intNumNode As Integer
        Dim intNumJour As Integer = 0
        Dim oCalendrier As claAppGestionCalendrier
        Dim oGroupeRessource As dsRessource0.GROUPE_RESSOURCERow
        Dim intNumN0 As Integer
        Dim treeChildGroupe As System.Windows.Forms.TreeNode
        Dim treeChildRessource As TreeNode
        Dim tnGroupe As TreeNode
        Dim oRessource As dsRessource0.RESSOURCERow

        tvw_stock.BeginUpdate()
        tvw_stock.Nodes.Clear()

        tnGroupe = New TreeNode(_oBag.Local.GetText(My.Resources.ID_RES, "_#2947", "Calendrier spécial"))
        Dim tinfo As New Type_calendrier
        tinfo.keyRessource = ""
        tinfo.libelleRessource = ""
        tinfo.calendrier = ""
        tinfo.ordre = 1
        tnGroupe.Tag = tinfo
        intNumN0 = tvw_stock.Nodes.Add(tnGroupe)
        ' Creates the base calendar when the collection is empty or lacks it: one year for the
        ' current date with the annual week type ST_24H, saved when valid and added to the
        ' collection.
        If True = (_CollectionCalendriers.Count = 0) OrElse (_CollectionCalendriers("BaseCalendar") Is Nothing) Then
            oCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)
            oCalendrier.Ajouter("BaseCalendar")
            oCalendrier.AjouteAnnee(Now)
            oCalendrier.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE = "ST_24H"
            If oCalendrier.Valider() Then
                oCalendrier.Enregistrer()
            End If
            _CollectionCalendriers.Add(oCalendrier)
        Else
            oCalendrier = _CollectionCalendriers("BaseCalendar")
        End If
        tnGroupe = New System.Windows.Forms.TreeNode(_oBag.Local.GetText(My.Resources.ID_RES, "_#1486", "Echelle des temps condensée"))
        tinfo = New Type_calendrier
        tinfo.keyRessource = oCalendrier.CodeCalendrier
        tinfo.libelleRessource = _oBag.Local.GetText(My.Resources.ID_RES, "_#1486", "Echelle des temps condensée")
        tinfo.calendrier = "BaseCalendar"
        ' Heading tags use ordre 1 and 2, the base calendar node -1, groups and resources their
        ' ORDRE column.
        tinfo.ordre = -1
        tnGroupe.Tag = tinfo
        tvw_stock.Nodes(intNumN0).Nodes.Add(tnGroupe)

        tnGroupe = New TreeNode(_oBag.Local.GetText(My.Resources.ID_RES, "_#1080", "Tous les calendriers"))
        tinfo = New Type_calendrier
        tinfo.keyRessource = ""
        tinfo.libelleRessource = ""
        tinfo.calendrier = ""
        tinfo.ordre = 2
        tnGroupe.Tag = tinfo
        intNumN0 = tvw_stock.Nodes.Add(tnGroupe)
        treeChildGroupe = tvw_stock.Nodes(intNumN0)
        tvw_stock.Sorted = False
        If _CollectionCalendriers.Count > 0 Then
            ' Only current rows are listed, so groups or resources deleted in the dataset are
            ' skipped; both levels are ordered by ORDRE.
            For Each oGroupeRessource In _oPlanning.dsRessource.GROUPE_RESSOURCE.Select("", "ORDRE", DataViewRowState.CurrentRows)
                tnGroupe = New TreeNode(oGroupeRessource.LIB_GROUPE_RESSOURCE)
                tinfo = New Type_calendrier
                tinfo.keyRessource = String.Empty
                tinfo.libelleRessource = String.Empty
                tinfo.calendrier = String.Empty
                tinfo.ordre = oGroupeRessource.ORDRE
                tnGroupe.Tag = tinfo
                treeChildRessource = tnGroupe
                intNumNode = treeChildGroupe.Nodes.Add(tnGroupe)
                ' Resources are filtered by their group code, so a resource whose group is absent
                ' from GROUPE_RESSOURCE does not appear.
                For Each oRessource In _oPlanning.dsRessource.RESSOURCE.Select("COD_GROUPE_RESSOURCE = " & SqlTools.PrepareString(oGroupeRessource.COD_GROUPE_RESSOURCE), "ORDRE", DataViewRowState.CurrentRows)
                    tnGroupe = New System.Windows.Forms.TreeNode(oRessource.LIB_RESSOURCE)
                    tinfo = New Type_calendrier
                    tinfo.keyRessource = oRessource.COD_RESSOURCE
                    tinfo.libelleRessource = oRessource.LIB_RESSOURCE
                    tinfo.calendrier = oRessource.COD_CALENDRIER
                    tinfo.ordre = oRessource.ORDRE
                    tnGroupe.Tag = tinfo
                    treeChildRessource.Nodes.Add(tnGroupe)
                    ' A calendar shared by several resources is loaded once; all its resource
                    ' nodes carry the same code.
                    If _CollectionCalendriers(oRessource.COD_CALENDRIER) Is Nothing Then
                        oCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)
                        oCalendrier.Charger(oRessource.COD_CALENDRIER)
                        _CollectionCalendriers.Add(oCalendrier)
                    End If

                Next
            Next
        End If
        tvw_stock.ExpandAll()
        tvw_stock.EndUpdate()
        If tvw_stock.Nodes.Count > 0 Then
            tvw_stock.SelectedNode = tvw_stock.Nodes.Item(0)
            tvw_stock.SelectedNode.EnsureVisible()
        End If

    End Sub

    ''' <summary>
    ''' Depth of a node: 0 for a top-level node, 2 for a resource under its group under the
    ''' calendars heading.
    ''' </summary>
    Private Function trouverNiveau(ByRef p_node As System.Windows.Forms.TreeNode) As Integer
        Dim tnWork As System.Windows.Forms.TreeNode
        Dim niveau As Integer = 0

        tnWork = p_node
        While tnWork.Parent Is Nothing = False
            niveau = niveau + 1
            tnWork = tnWork.Parent
        End While
        Return niveau
    End Function

    ''' <summary>
    ''' Finds a node by text. With no p_node it compares only the top-level nodes of p_tree,
    ''' whatever the level. Otherwise it searches depth-first below p_node, treating p_node's
    ''' children as level p_niveauCourant and their children one deeper, and returns the first node
    ''' at level p_niveauRecherche whose text is p_texte.
    ''' </summary>
    Private Function trouverNode(ByVal p_niveauRecherche As Integer, _
                                    ByVal p_texte As String, _
                                    ByVal p_niveauCourant As Integer, _
                                ByVal p_node As System.Windows.Forms.TreeNode, _
                                ByVal p_tree As System.Windows.Forms.TreeView) As System.Windows.Forms.TreeNode
        Dim tnDst As System.Windows.Forms.TreeNode, tnResult As System.Windows.Forms.TreeNode

        tnResult = Nothing
        If p_node Is Nothing Then
            If p_tree Is Nothing Then Return Nothing
            ' Parcourir tous les noeuds voir
            For Each tnDst In p_tree.Nodes
                If tnDst.Text = p_texte Then
                    Return tnDst
                End If
            Next
            Return Nothing
        End If
        tnDst = p_node.FirstNode
        ' Stops on the first matching sibling or as soon as a recursive call found a match; the
        ' test after the loop tells which of the two happened.
        While Not tnDst Is Nothing AndAlso (p_niveauRecherche <> p_niveauCourant OrElse tnDst.Text <> p_texte) AndAlso tnResult Is Nothing
            tnResult = trouverNode(p_niveauRecherche, p_texte, p_niveauCourant + 1, tnDst, p_tree)
            tnDst = tnDst.NextNode
        End While
        If Not tnDst Is Nothing AndAlso p_niveauRecherche = p_niveauCourant AndAlso tnDst.Text = p_texte Then
            Return tnDst
        End If
        Return tnResult
    End Function

    ''' <summary>
    ''' Moves p_node into p_dst, matching ancestors by text. When p_dst has no node of the same text
    ''' and depth below the same top-level heading, missing ancestors are created, p_node is moved
    ''' under the deepest one and source ancestors left empty are removed. When an equivalent
    ''' exists, each child is moved on its own so subtrees merge.
    ''' </summary>
    Private Function fm_deplacerNode(ByVal p_node As TreeNode, ByRef p_dst As TreeView) As Boolean
        Dim nodePath(-1) As TreeNode
        Dim pathLength As Integer = 0
        Dim indexPath As Integer
        Dim currentParent As TreeNode
        Dim destinationParent As TreeNode
        Dim nodeDst As TreeNode = Nothing
        Dim previousNode As TreeNode = Nothing
        Dim niveauRecherche As Integer

        niveauRecherche = trouverNiveau(p_node)

        destinationParent = Nothing
        If p_dst.GetNodeCount(False) > 0 Then
            ' For a top-level node the match is any top-level node of p_dst with the same text.
            If niveauRecherche = 0 Then
                ' Dans ce cas , on ne connait pas le groupe de ressources pour creer 
                ' les noeuds intermediaires 
                destinationParent = trouverNode(niveauRecherche, p_node.Text, 1, Nothing, p_dst)
            Else
                ' Trouver le parentParent
                destinationParent = p_node
                Do While destinationParent.Parent Is Nothing = False
                    destinationParent = destinationParent.Parent
                Loop
                ' Trouver le parent équivalence dans p_dst
                destinationParent = trouverNode(niveauRecherche, destinationParent.Text, _
                                                                    1, Nothing, p_dst)
                ' Trouver le parent équivalence dans p_dst
                destinationParent = trouverNode(niveauRecherche, p_node.Text, _
                                                                    1, destinationParent, Nothing)
            End If
        End If

        ' Vérifier que l'équivalence du node n'est pas déjà sur la destination
        ' Créer soit une node , soit tout un ensemble de noeuds

        If destinationParent Is Nothing Then
            ' nodePath lists the ancestors from the direct parent up to the top-level heading; it
            ' is walked backwards so ancestors are matched or created from the top down.
            currentParent = p_node.Parent
            Do While currentParent Is Nothing = False
                ReDim Preserve nodePath(pathLength)
                nodePath(pathLength) = currentParent
                pathLength += 1
                currentParent = currentParent.Parent
            Loop

            ' Parcourir la pile en sens inverse pour vérifier que les noeuds
            ' n'existent pas déjà
            indexPath = pathLength - 1
            ' Example: moving resource R under group G under heading T into an empty tree gives
            ' nodePath = {G, T}; T is created at top level, then G under T, and R is added under
            ' G. Created ancestors copy only the text and carry no tag, so calendar collection
            ' skips them.
            While indexPath >= 0
                currentParent = nodePath(indexPath)
                If p_dst.GetNodeCount(False) = 0 Then
                    nodeDst = Nothing
                Else
                    ' Vérifier  si le node existe 
                    If pathLength - 1 - indexPath = 0 Then
                        nodeDst = trouverNode(niveauRecherche, currentParent.Text, 1, Nothing, p_dst)
                    Else
                        nodeDst = trouverNode(niveauRecherche, nodeDst.Text, 1, Nothing, p_dst)
                        nodeDst = trouverNode(pathLength - 1 - indexPath, currentParent.Text, 1, nodeDst, Nothing)
                    End If
                End If
                If nodeDst Is Nothing Then
                    ' créer le noeud 
                    nodeDst = New TreeNode(currentParent.Text)
                    ' pathLength - 1 - indexPath is the depth of currentParent, 0 for the heading.
                    If pathLength - 1 - indexPath = 0 Then
                        p_dst.Nodes.Add(nodeDst)
                    Else
                        previousNode.Nodes.Add(nodeDst)
                    End If
                End If
                previousNode = nodeDst
                indexPath = indexPath - 1
            End While
            ' Copier le groupe

            If p_node.Parent Is Nothing Then
                ' Remove detaches the node with its subtree first, since a TreeNode can belong to
                ' only one tree at a time.
                p_node.Remove()
                p_dst.Nodes.Add(p_node)
            Else
                p_node.Remove()
                previousNode.Nodes.Add(p_node)
            End If

            currentParent = p_node.Parent
            Do While currentParent Is Nothing = False
                currentParent.Expand()
                currentParent = currentParent.Parent
            Loop

            ' Source ancestors are checked from the direct parent upwards, so a group emptied by
            ' the move is removed first and its heading follows if that left it empty.
            For indexPath = 0 To pathLength - 1
                currentParent = nodePath(indexPath)
                If currentParent.GetNodeCount(False) = 0 Then
                    currentParent.Remove()
                End If
            Next
            Return True
        End If

        Dim currentNode As TreeNode
        Dim nextNode As TreeNode
        ' Rechercher la ressource à insérer dans destinationParent par son libelle et son type descr 
        currentNode = p_node.FirstNode
        While currentNode Is Nothing = False
            nextNode = currentNode.NextNode
            fm_deplacerNode(currentNode, p_dst)
            currentNode = nextNode
        End While

        Return True
    End Function

    ''' <summary>
    ''' Moves the left tree's selected node into the right tree and enables apply only while the
    ''' right tree has nodes; selecting a heading or group moves everything below it at once.
    ''' </summary>
    Private Sub btn_ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ajouter.Click
        tvw_ressources.BeginUpdate()
        tvw_stock.BeginUpdate()

        Dim nodeSrc As TreeNode
        nodeSrc = tvw_stock.SelectedNode
        If nodeSrc Is Nothing = False Then
            fm_deplacerNode(nodeSrc, tvw_ressources)
        End If


        tvw_stock.EndUpdate()
        tvw_ressources.EndUpdate()
        If tvw_ressources.GetNodeCount(False) > 0 Then
            btn_appliquer.Enabled = True
        Else
            btn_appliquer.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Moves the right tree's selected node back to the left tree, rebuilding its ancestors there
    ''' the same way, and updates the apply button.
    ''' </summary>
    Private Sub btn_retirer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_retirer.Click
        Dim nodeSrc As TreeNode

        tvw_ressources.BeginUpdate()
        tvw_stock.BeginUpdate()

        nodeSrc = tvw_ressources.SelectedNode
        If nodeSrc Is Nothing = False Then
            fm_deplacerNode(nodeSrc, tvw_stock)
        End If

        tvw_stock.EndUpdate()
        tvw_ressources.EndUpdate()

        If tvw_ressources.GetNodeCount(False) > 0 Then
            btn_appliquer.Enabled = True
        Else
            btn_appliquer.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Adds the tag of p_node and of all its descendants, depth-first in tree order; nodes without
    ''' a tag, such as ancestors created by fm_deplacerNode, add nothing, and tags with a blank code
    ''' are dropped later by the workers.
    ''' </summary>
    Private Sub fm_construireListeCalendrierImpactes(ByVal p_node As System.Windows.Forms.TreeNode)
        Dim tnWork As System.Windows.Forms.TreeNode

        If (p_node.Tag Is Nothing) = False Then
            v_collectionCalendriersImpactes.Add(p_node.Tag)
        End If
        tnWork = p_node.FirstNode
        While tnWork Is Nothing = False
            ' Récursion
            fm_construireListeCalendrierImpactes(tnWork)
            tnWork = tnWork.NextNode
        End While
    End Sub
    ''' <summary>
    ''' Remembers the tree used last for btn_modifier and enables that button only for tagged nodes.
    ''' </summary>
    Private Sub tvw_ressources_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_ressources.AfterSelect
        v_lastTreeview = tvw_ressources
        If v_lastTreeview.SelectedNode.Tag Is Nothing = False Then
            btn_modifier.Enabled = True
        Else
            btn_modifier.Enabled = False
        End If
    End Sub

    Private Sub tvw_stock_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_stock.AfterSelect
        v_lastTreeview = tvw_stock
        If v_lastTreeview.SelectedNode.Tag Is Nothing = False Then
            btn_modifier.Enabled = True
        Else
            btn_modifier.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Both trees start a move drag of the dragged node while the left button is down, read through
    ''' the imported Control.MouseButtons.
    ''' </summary>
    Private Sub tvw_stock_ressource_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvw_stock.ItemDrag, tvw_ressources.ItemDrag
        If MouseButtons = MouseButtons.Left Then
            sender.DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub
    ''' <summary>
    ''' The drag is accepted only when the data holds a TreeNode.
    ''' </summary>
    Private Sub tvw_stock_ressource_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_stock.DragEnter, tvw_ressources.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' The drop position is ignored: fm_deplacerNode places the node by matching its ancestors'
    ''' texts.
    ''' </summary>
    Private Sub tvw_resource_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_ressources.DragDrop
        Dim node_drop As TreeNode

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            node_drop = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            fm_deplacerNode(node_drop, tvw_ressources)
            If tvw_ressources.GetNodeCount(False) > 0 Then
                btn_appliquer.Enabled = True
            Else
                btn_appliquer.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' DragOver always reports Move whatever DragEnter decided; the DragDrop handlers check the
    ''' data format again.
    ''' </summary>
    Private Sub tvw_stock_ressources_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_stock.DragOver, tvw_ressources.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Dropping on the left tree moves the node back, and the apply button follows the right tree's
    ''' node count.
    ''' </summary>
    Private Sub tvw_stock_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_stock.DragDrop
        Dim node_drop As TreeNode

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            node_drop = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            fm_deplacerNode(node_drop, tvw_stock)
            If tvw_ressources.GetNodeCount(False) > 0 Then
                btn_appliquer.Enabled = True
            Else
                btn_appliquer.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' A delete option is highlighted in salmon while selected; the next three handlers do the same
    ''' for their own delete option.
    ''' </summary>
    Private Sub rdo_suppJourType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_suppJourType.CheckedChanged
        If Me.rdo_suppJourType.Checked Then
            Me.rdo_suppJourType.BackColor = Color.LightSalmon
        Else
            Me.rdo_suppJourType.BackColor = SystemColors.Control
        End If
    End Sub

    Private Sub rdo_supp_hebdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_supp_hebdo.CheckedChanged
        If Me.rdo_supp_hebdo.Checked Then
            Me.rdo_supp_hebdo.BackColor = Color.LightSalmon
        Else
            Me.rdo_supp_hebdo.BackColor = SystemColors.Control
        End If
    End Sub

    Private Sub rdo_suppSemTypeAnu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_suppSemTypeAnu.CheckedChanged
        If Me.rdo_suppSemTypeAnu.Checked Then
            Me.rdo_suppSemTypeAnu.BackColor = Color.LightSalmon
        Else
            Me.rdo_suppSemTypeAnu.BackColor = SystemColors.Control
        End If
    End Sub

    Private Sub rdo_Ferie_Supprimer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Ferie_Supprimer.CheckedChanged
        If Me.rdo_Ferie_Supprimer.Checked Then
            Me.rdo_Ferie_Supprimer.BackColor = Color.LightSalmon
        Else
            Me.rdo_Ferie_Supprimer.BackColor = SystemColors.Control
        End If
    End Sub
End Class
