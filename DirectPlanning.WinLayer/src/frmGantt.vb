' Exports the planning chart as a set of web pages. For each of five zoom levels it walks the
' planning date range one window at a time, narrows the chart to that window, saves a bitmap of
' it, and records the on-screen rectangle of every visible task so WriteHtml can build clickable
' areas. At zoom 5 it also writes one detail page per task. Test2_Export_HTML drives the run: it
' switches the display, saves the chart state, recreates the output folders and calls
' Planning_Vertical, then Planning_Horizon for zoom 5 down to 1, and restores the saved state in
' both the success and the Catch paths. Value_Assignment_Date must run first, because it sets the
' date bounds and creates the journal and the task-id list that Export_Nodes reads.
Imports System.IO
Imports NETRONIC.XGantt
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGantt
    Inherits frmMDIRoot

#Region "Attribut"

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' Le Path Image 
    Private _PathImg As String

    ' Le Path Html 
    Private _PathHtml As String

    ' Le nom de fichier
    Private _NameHtmlText As String

    ' Date Debut dans le path en parameter
    Private _DateDebutPlanning As Date

    ' Date Fin de Processus du planning
    Private _DateFinPlanning As Date

    ' Regroups les colonnes
    Private _CondenserTemps As Boolean

    ' le Template de Tache 
    Private _DetailTacheTemplate As String

    ' le Template de Tache 
    Private _HtmlImgTemplate As String

    ' le Template de Calendrier 
    Private _CalendrierTemplate As String

    ''' <summary>
    ''' Created in Value_Assignment_Date, so it is replaced each time the export date bounds are
    ''' set.
    ''' </summary>
    Private _LireTemplate As claAppReadTemplate

    ' Ecrire le Journal des Operation
    Private _oJournal As claJournal

    ''' <summary>
    ''' Also recreated by Value_Assignment_Date.
    ''' </summary>
    Private _HtmlImg As claAppCreateHtml

    ' Taille de haut des time axe
    Private _TimeHeight As Integer

    ' Tricide le tache exported
    Private _ListNodeTache As ArrayList

    ' Le type d'image
    Private _TypeImage As String

    Private _oAffichageActif As claGanttAffichage

#End Region

#Region " Variables "
    ''' <summary>
    ''' Chart control that every export step drives; its time scale bounds, zoom factor and node
    ''' collection are read, changed and restored during an export.
    ''' </summary>
    Protected _obj_Gantt As VcGantt
    Protected _oFormStatus As claGanttFormStatus
    Protected _NodeCurr As VcNode
    Protected _LinkCurr As VcLink
    Protected _TacheCurr As dsTache1.TACHERow

    Protected _GroupLevelCurr As Int16
    Protected _GroupNameCurr As String
    Protected _SuperGroupNameCurr As String

    ' Stocke les taches marquées
    Protected _NodeColMarked As VcNodeCollection
    ' Retourne l'ordre de la valeur dans la list des axes
    Protected _NodeOrder As List(Of Int32)
    ' Stocke les liens visibles du planning
    Protected _tabLinkVisibles As List(Of VcLink)
    Protected _CalendrierEchelle As VcCalendar

    ' Gestion des Taches du planning dans le gantt
    Protected _oAppTache As claAppTache
    ' Gestion des toolTip qui donne les informations sur le Node
    Protected _ToolTip As ToolTip

    ' Booleen flag spécifique à l'indicateur permettant de déterminer si l'initialisation de la form est finie
    Protected _Formulaire_Charge As Boolean
    ' Booleen flag spécifique à l'indicateur supplémentaire permettant de déterminer si l'xgantt est bloqué	
    Protected _Formulaire_Xgantt_Gele As Boolean
    Protected _Nb_MarqueursH_Visibles As Integer
    Protected _Largeur_Ensemble_MarqueursH As Integer
    ' tableaux des noms des layers utilises par le Gantt
    Protected _tab_Zone_Layer(,) As String
    Protected _tab_Impose_Couleur() As Boolean
    Protected _tab_Couleur_Layer() As String
    ''' <summary>
    ''' Shared, so a single value is seen by every instance of this form.
    ''' </summary>
    Public Shared bln_Attente As Boolean
    Private _objLock As Object
    Private _ListEvidences As List(Of ListElementsEvidence)
    Private _CouleurEvidence As Int32
    ''' <summary>
    ''' liste de la mise en evidence courante
    ''' </summary>
    Private _lstMiseEnEvidenceCourante As SortedSet(Of claItemEvidence)

    ' Indique que l'on a besoin a la fin du coller de couper les lignes
    Private _blnCouperEnCours As Boolean

    ' Booleen flag spécifique Xgantt gele ou pas
    ' Par défaut l'xgantt est gele dès l'instanciation.
    Protected _blnFormulaire_Geler As Boolean

    Private _ElementDetail As claAppHistorique
#End Region

#Region "Evenements"

    Public Event Selection_Aucune_Tache As Selection_Aucune_TacheEventHandler

    Public Event Selection_Tache_Unique As Selection_Tache_UniqueEventHandler

    Public Event Selection_Tache_Multiples As Selection_Tache_MultiplesEventHandler

#End Region

#Region " Constantes près du Gantt "

    Private Const CLASS_MDI_TYPE As String = "Xgantt"
    ' Définit les noms de champs associés aux colonnes (0 à ...)
    Protected Const NODE_ID As Short = 0
    ''' <summary>
    ''' The NODE_* constants are indexes into a node's DataField record; Export_Nodes reads NODE_ID
    ''' (0) to key each task's detail page.
    ''' </summary>
    Protected Const NODE_DATE_DEBUT_TRANSITION As Short = 1
    Protected Const NODE_DATE_DEBUT_TACHE As Short = 2
    Protected Const NODE_DUREE_TACHE As Short = 3
    Protected Const NODE_DUREE_TACHE_MAJOREE As Short = 4
    Protected Const NODE_DATE_FIN_TACHE As Short = 5
    Protected Const NODE_COD_CALENDRIER As Short = 6
    Protected Const NODE_COD_GROUPEMENT As Short = 7
    Protected Const NODE_LIB_GROUPEMENT As Short = 8
    Protected Const NODE_COD_PROJECTION As Short = 9
    Protected Const NODE_LIB_PROJECTION As Short = 10
    Protected Const NODE_LIB_LIGNE1 As Short = 11
    Protected Const NODE_LIB_LIGNE2 As Short = 12
    Protected Const NODE_LIB_LIGNE3 As Short = 13
    Protected Const NODE_LIB_LIGNE4 As Short = 14
    Protected Const NODE_LIB_LIGNE5 As Short = 15
    Protected Const NODE_MAP_TACHE As Short = 16
    Protected Const NODE_MAP_LIGNE1 As Short = 17
    Protected Const NODE_MAP_LIGNE2 As Short = 18
    Protected Const NODE_MAP_LIGNE3 As Short = 19
    Protected Const NODE_MAP_LIGNE4 As Short = 20
    Protected Const NODE_MAP_LIGNE5 As Short = 21
    Protected Const NODE_MAP_TRANSITION As Short = 22
    Protected Const NODE_LIB_ALERTE As Short = 23
    Protected Const NODE_MAP_ALERTE As Short = 24
    Protected Const NODE_VERROUILLE As Short = 25
    Protected Const NODE_A_PLANIFIER As Short = 26
    Protected Const NODE_DEGRE_AVANCEMENT As Short = 27
    Protected Const NODE_DATE_DEBUT_MARQUEUR2 As Short = 28
    Protected Const NODE_DATE_DEBUT_MARQUEUR3 As Short = 29
    Protected Const NODE_DATE_DEBUT_MARQUEUR4 As Short = 30
    Protected Const NODE_DATE_DEBUT_MARQUEUR5 As Short = 31
    Protected Const NODE_DATE_DEBUT_MARQUEURV As Short = 32
    Protected Const NODE_TAILLE_MARQUEURH As Short = 33
    Protected Const NODE_TAILLE_MARQUEURV As Short = 34
    Protected Const NODE_MAP_MARQUEUR1 As Short = 35
    Protected Const NODE_MAP_MARQUEUR2 As Short = 36
    Protected Const NODE_MAP_MARQUEUR3 As Short = 37
    Protected Const NODE_MAP_MARQUEUR4 As Short = 38
    Protected Const NODE_MAP_MARQUEUR5 As Short = 39
    Protected Const NODE_MAP_MARQUEUR6 As Short = 40
    Protected Const NODE_MAP_MARQUEUR7 As Short = 41
    Protected Const NODE_MAP_MARQUEUR8 As Short = 42
    Protected Const NODE_MAP_MARQUEUR9 As Short = 43
    Protected Const NODE_MAP_MARQUEUR10 As Short = 44
    Protected Const NODE_PATTERN_MARQUEUR1 As Short = 45
    Protected Const NODE_PATTERN_MARQUEUR2 As Short = 46
    Protected Const NODE_PATTERN_MARQUEUR3 As Short = 47
    Protected Const NODE_PATTERN_MARQUEUR4 As Short = 48
    Protected Const NODE_PATTERN_MARQUEUR5 As Short = 49
    Protected Const NODE_PATTERN_MARQUEUR6 As Short = 50
    Protected Const NODE_PATTERN_MARQUEUR7 As Short = 51
    Protected Const NODE_PATTERN_MARQUEUR8 As Short = 52
    Protected Const NODE_PATTERN_MARQUEUR9 As Short = 53
    Protected Const NODE_PATTERN_MARQUEUR10 As Short = 54
    Protected Const NODE_ID_SOURCE As Short = 55
    ''' <summary>
    ''' Equal to NODE_ID_SOURCE, so it is the highest valid field index rather than a count of
    ''' fields.
    ''' </summary>
    Protected Const MAX_CHAMPS_NODE As Short = 55

    ''' <summary>
    ''' The LINK_* constants index a link's data fields in the same way; MAX_CHAMPS_LINK is again
    ''' the highest index.
    ''' </summary>
    Protected Const LINK_ID As Short = 0
    Protected Const LINK_PREDECESSEUR As Short = 1
    Protected Const LINK_SUCCESSEUR As Short = 2
    Protected Const LINK_TYPE As Short = 3
    Protected Const LINK_DUREE As Short = 4
    Protected Const LINK_VISIBLE As Short = 5
    Protected Const MAX_CHAMPS_LINK As Short = 5

    Protected Const MAP_COULEUR As String = "Map Couleur"
    Protected Const MAP_PATTERN_MARQUEUR As String = "Map Pattern Marqueur"
    Protected Const NOM_LAYER_TACHE As String = "Tache"
    Protected Const NOM_LAYER_TRANSITION As String = "Transition"
    Protected Const NOM_LAYER_AVANCEMENT As String = "Avancement"
    Protected Const NOM_LAYER_VERROU As String = "Verrou"
    Protected Const NOM_LAYER_ALERTE As String = "Alerte"
    ''' <summary>
    ''' The suffix and layer-name constants are combined with other text to form the names of chart
    ''' layers and filters.
    ''' </summary>
    Protected Const SUFFIXE_LAYER_COULEUR As String = "Ligne_Couleur_"
    Protected Const SUFFIXE_LAYER_MARQUEUR As String = "Marqueur_"
    Protected Const SUFFIXE_FILTER_MARQUEUR As String = "Marqueur"
    Protected Const MARGE_MARQUEURS_V As Integer = 1
    Protected Const INACTIF As Integer = -4144690

#End Region

    Private _p As claPaletteDP

#Region "GetSet Panel et clskml"
    Private _CalendarCollection As VcCalendarCollection
    Private _WorkWeekCollection As VcWorkweekCollection
    Private _WorkDayCollection As VcWorkdayCollection
#End Region

#Region "Panel de filtrage"
    Private _donneeTri As claStrDonnee
    Private _donneeProTri As claStrDonnee
#End Region

#Region "Panel de Groupement"
    Private _donneeGrp As claStrDonnee
#End Region

#Region "Panel de Projection"
    Private _donneePro As claStrDonnee
#End Region

    Private _lstCoulRessource As Dictionary(Of String, String)
    Private _lstCoulGrpRessource As Dictionary(Of String, String)
    Private _lstCoulEntite As Dictionary(Of String, String)
    Private _lstCoulTechnique As Dictionary(Of String, String)
    Private _lstCoulUnite As Dictionary(Of String, String)
    Private _lstCoulOperation As Dictionary(Of String, String)

#Region "Constantes"
    ''' <summary>
    ''' Win32 SendMessage import (ANSI alias); it takes the window handle as an Integer.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
#End Region

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer components are released only when disposing is True; the base class
        ' receives the call in every case.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
                Me.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmGantt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.ClientSize = New System.Drawing.Size(891, 580)
        Me.ControlBox = False
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmGantt"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmGantt"
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region "Contructor"
    ''' <summary>
    ''' Sets the export window and builds fresh helpers. A new _ListNodeTache means that detail
    ''' pages are written again on the next zoom 5 pass. Test2_Export_HTML calls this with the
    ''' chart's current time scale bounds.
    ''' </summary>
    Public Sub Value_Assignment_Date(ByVal p_datedebut As Date, ByVal p_datefin As Date)
        _DateDebutPlanning = p_datedebut
        _DateFinPlanning = p_datefin
        _LireTemplate = New claAppReadTemplate
        _oJournal = New claJournal("WdirectPlanning.txt", False)
        _HtmlImg = New claAppCreateHtml
        _ListNodeTache = New ArrayList
    End Sub
#End Region

#Region "Export HTML"
    ''' <summary>
    ''' Runs the full export against the given form's display. The user chooses the display number,
    ''' and the previous display is restored afterwards.
    ''' </summary>
    Public Sub Test2_Export_HTML(ByRef p_frmGantt As frmGanttIndus)
        Dim _CleAffichage As String
        Dim _DateDebut, _DateFin As Date
        Dim _Hauteur, _Largeur, _X, _Y As Integer
        Dim _IdAffichage, _MessageFermer, _MessageErreur As String
        Dim _LargeurTemps, _XTemps, _YTemps As Integer
        Dim _zoom As Integer = 0
        Dim _ZoomFactor As Integer
        Dim _EchelleTemps As Integer = 0

        ' The key of the active display is kept so that both exit paths can switch back to it.
        _CleAffichage = p_frmGantt.FormStatus.AffichageActif.Cle
        ' The answer is turned into a display key, for example "3" becomes "AFFICHAGE_3". The
        ' default answer is "1".
        _IdAffichage = InputBox("id affichage ?", "", "1")
        _IdAffichage = "AFFICHAGE_" & _IdAffichage
        p_frmGantt.Action_Changer_Affichage(_IdAffichage, False, False, True)
        ' These values are read after the display switch, so they are the chosen display's time
        ' scale bounds. They serve both as the export range and as the values restored at the end.
        _DateDebut = _obj_Gantt.TimeScaleStart
        _DateFin = _obj_Gantt.TimeScaleEnd
        Value_Assignment_Date(_obj_Gantt.TimeScaleStart, _obj_Gantt.TimeScaleEnd)
        ' Sauvegarde de l'etat du planning
        _EchelleTemps = _oFormStatus.Num_Echelle_Temps
        ' Only section 0's collapse setting is saved. Planning_Horizon turns collapsing off, so
        ' this value is put back afterwards.
        _CondenserTemps = _obj_Gantt.TimeScaleCollection.Active.Section(0).NonWorkIntervalsCollapsed
        _ZoomFactor = _obj_Gantt.ZoomFactor
        Try
            _oBag.Progression.Titre = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2727", "Création Web Direct Planning")
            _oBag.Progression.EtatText = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#0914", "Etat")
            _oBag.Progression.AfficherBoutonAnnuler = False
            _oBag.Progression.Start()
            _oBag.Progression.ModifierProgression1(0, _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2195", "Suppression d'un fichier"))

            ' Recreer les repertoires de travail et de zoom
            If My.Computer.FileSystem.DirectoryExists(_PathHtml & "travail") Then My.Computer.FileSystem.DeleteDirectory(_PathHtml & "travail", FileIO.DeleteDirectoryOption.DeleteAllContents)
            ' The "travail" folder, which receives the task detail pages, is recreated empty.
            My.Computer.FileSystem.CreateDirectory(_PathHtml & "travail")
            ' For each zoom level, the HTML and image folders are emptied and recreated. If a
            ' deletion fails, for instance because a file is open, the Catch reports the _zoom
            ' value this loop had reached.
            For _zoom = 5 To 1 Step -1
                If My.Computer.FileSystem.DirectoryExists(_PathHtml & "zoom" & _zoom) Then My.Computer.FileSystem.DeleteDirectory(_PathHtml & "zoom" & _zoom, FileIO.DeleteDirectoryOption.DeleteAllContents)
                My.Computer.FileSystem.CreateDirectory(_PathHtml & "zoom" & _zoom)
                If My.Computer.FileSystem.DirectoryExists(_PathImg & "zoom" & _zoom) Then My.Computer.FileSystem.DeleteDirectory(_PathImg & "zoom" & _zoom, FileIO.DeleteDirectoryOption.DeleteAllContents)
                My.Computer.FileSystem.CreateDirectory(_PathImg & "zoom" & _zoom)
            Next
            ' Removed here so that the only copy is the one the zoom 1 pass writes.
            If File.Exists(_PathHtml & "ressource\Calendar.js") Then My.Computer.FileSystem.DeleteFile(_PathHtml & "ressource\Calendar.js")

            _oBag.Progression.ModifierProgression1(10, _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2196", "Fichier Template"))
            ' Loads the templates. A failed pattern check on the image template only shows a
            ' warning, and the export goes on.
            Lire_Template_Tache()
            If Not Detecter_pattern(_HtmlImgTemplate) Then MessageBox.Show(Me, _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#2728", "Vous avez changé le variable du fichier template."))
            _obj_Gantt.GetViewComponentSize(VcComponentType.vcTable, _X, _Y, _Largeur, _Hauteur)
            ' Scales the zoom so that the table part becomes about 190 pixels wide. Example: a
            ' table 380 pixels wide at zoom factor 100 gives 190 / 380 * 100 = 50.
            _obj_Gantt.ZoomFactor = CShort(190 / _Largeur * _obj_Gantt.ZoomFactor)
            ' The time scale height is kept in _TimeHeight. Export_Nodes adds it to node Y
            ' positions to turn chart coordinates into bitmap coordinates.
            _obj_Gantt.GetViewComponentSize(VcComponentType.vcTimeScale, _XTemps, _YTemps, _LargeurTemps, _TimeHeight)
            _oBag.Progression.ModifierProgression1(30, _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2729", "Préparation export graphics"))
            ' Brings nodes that lie above the view into sight before any image is taken.
            Planning_Vertical()
            WindowState = FormWindowState.Minimized
            ' Zoom 5 runs first because Export_Nodes writes detail pages only at zoom 5. Zoom 1
            ' runs last, and its pass writes Calendar.js.
            For _zoom = 5 To 1 Step -1
                Planning_Horizon(_zoom)
            Next

            ' Remise en etat du planning
            _oBag.Progression.ModifierProgression1(90, _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2730", "Remise les état de planning"))
            ' The same restore steps appear in the Catch; any new saved state has to be restored
            ' in both places.
            _oFormStatus.Num_Echelle_Temps = _EchelleTemps
            _obj_Gantt.TimeScaleCollection.Active.Section(0).NonWorkIntervalsCollapsed = _CondenserTemps
            Xgantt_Changer_Dates_Planning(_DateDebut, _DateFin)
            _obj_Gantt.ZoomFactor = CShort(_ZoomFactor)
            _oJournal.StopChrono("stopWatch")
            _oJournal.AfficherJournal()
            p_frmGantt.Action_Changer_Affichage(_CleAffichage, False, False, True)
            _oBag.Progression.Stop()
            WindowState = FormWindowState.Maximized
        Catch ex As Exception
            ' Both messages use the same resource key. The text shown ends with the last _zoom
            ' value, which may come from the folder loop or from the export loop.
            _MessageFermer = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "#0000", "Veuillez fermer tous les fichier et répertoires relatifs.")
            _MessageErreur = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "#0000", "Erreur : dans le répertoire zoom")
            MessageBox.Show(Me, _MessageFermer & Environment.NewLine & _MessageErreur & _zoom)
            _oBag.Progression.Stop()
            WindowState = FormWindowState.Maximized
            _oFormStatus.Num_Echelle_Temps = _EchelleTemps
            _obj_Gantt.TimeScaleCollection.Active.Section(0).NonWorkIntervalsCollapsed = _CondenserTemps
            Xgantt_Changer_Dates_Planning(_DateDebut, _DateFin)
            _obj_Gantt.ZoomFactor = CShort(_ZoomFactor)
            p_frmGantt.Action_Changer_Affichage(_CleAffichage, False, False, True)
        End Try
    End Sub
#End Region

#Region "Export Vertical"
    ''' <summary>
    ''' Permet de visualiser les tache en haut de Xantt
    ''' </summary>
    ''' <remarks> </remarks>
    Private Sub Planning_Vertical()
        Dim oc As VcNodeCollection
        Dim n As VcNode
        Dim uX As Integer = 0
        Dim uY As Integer = 0
        ' Selects every node, not only the visible ones. Each node whose bottom-left corner has a
        ' negative Y, meaning it lies above the view, is scrolled to the top. The view therefore
        ' ends on the last such node in collection order.
        oc = _obj_Gantt.NodeCollection
        oc.SelectNodes(VcSelectionType.vcAll)
        If oc.Count > 0 Then
            For Each n In oc
                n.GetPositionInView(VcViewReferencePoint.BottomLeft, VcNodeReferencePoint.BottomLeft, uX, uY)
                If uY < 0 Then
                    _obj_Gantt.ScrollToNode(n, VcVerticalAlignment.Top)
                End If
            Next n
        End If

    End Sub
#End Region

#Region "Exporter set des HTML Horizon"
    ''' <summary>
    ''' Généré les légendes d'HTML
    ''' </summary>
    ''' <remarks> </remarks>
    Private Sub Planning_Horizon(ByVal p_zoom As Integer)
        Dim tim As Date
        Dim tim_date_fin_derniere_tache As Date
        Dim tim_fin As Date
        Dim _LastDay As Date
        Dim i = 0
        Dim _lastStep As Boolean = False
        Dim _DayImgName As String
        Dim _Sw As System.IO.StreamWriter
        Dim _title As String
        ' cette variable doit etre definie dans le fichier config
        Dim maxJour As Integer = 40
        Dim _DebugGantt As VcGantt = _obj_Gantt
        maxJour = maxJour + (5 - p_zoom) * 10
        _oBag.Progression.ModifierProgression1(maxJour, _oLocal.GetText(CType(My.Resources.Resources.ID_RES, Integer), "_#2731", "Création les fichier Html de zoom" & p_zoom.ToString))
        _oJournal.StartChrono("Planning_Horizon")

        ' Applies the time scale for this zoom level. Non-work intervals are shown uncollapsed so
        ' that each image covers continuous calendar time.
        Action_Changer_EchelleTemps(p_zoom, Nothing, Nothing)
        _obj_Gantt.TimeScaleCollection.Active.Section(0).NonWorkIntervalsCollapsed = False
        tim = _DateDebutPlanning
        ' Each pass exports one window that starts at tim. The loop stops once tim reaches the
        ' planning end.
        While (tim < _DateFinPlanning)
            _oJournal.AjouterChrono("changer le temps commence")
            ' The name has no zero padding. For example, zoom 3 on 5 March 2024 gives
            ' "zoom3/z3_2024_3_5" followed by _TypeImage.
            _DayImgName = "zoom" & p_zoom & "/z" & p_zoom & "_" & Year(tim) & "_" & Month(tim) & "_" & DateAndTime.Day(tim) & _TypeImage
            tim_date_fin_derniere_tache = Calcul_Date_Fin(p_zoom, tim)

            ' Verifier si le temps arrive à la derniere tache, et assigner le date debut
            ' et date de fin a dernier tache
            If tim_date_fin_derniere_tache >= _DateFinPlanning Then
                If tim_date_fin_derniere_tache.Day = tim.Day And p_zoom = 1 Then
                    _LastDay = tim_date_fin_derniere_tache
                Else
                    _LastDay = tim_date_fin_derniere_tache.AddDays(-1)
                End If
                tim_date_fin_derniere_tache = _DateFinPlanning
                _lastStep = True
            End If
            ' The first window starts exactly at the planning start. Later windows may start
            ' earlier than tim through calcul_Date_Debut, for example one day earlier at zoom 3,
            ' so neighbouring images overlap. The result is never before the planning start.
            If tim <> _DateDebutPlanning Then
                tim_fin = calcul_Date_Debut(p_zoom, tim)
            Else
                tim_fin = _DateDebutPlanning
            End If
            _oJournal.AjouterChrono("changer le temps mileu")
            ' permet de changer la dimension du planning
            Me.Xgantt_Changer_Dates_Planning(tim_fin, tim_date_fin_derniere_tache)
            With _obj_Gantt
                ' Pour envoyer à la debut du planning, tenant compte le weekend 
                ' et deplacer le temps a la fin de chaque export pour aller au suivant
                .ScrollToDate(tim_fin, VcHorizontalAlignment.Left, 1)
                .Update()
                .ExportGraphicsToFile(_PathImg & _DayImgName, VcPrintOutputFormat.Bmp)

                'Recupere que la premiere et dernier jour d'affichage 
                ' pour afficher les titres
                _title = Title(tim_fin, tim_date_fin_derniere_tache)
            End With
            _oJournal.AjouterChrono("changer le temps finit")
            ' The last-step flag is passed through Export_Nodes to WriteHtml.
            If _lastStep Then
                Export_Nodes(_DayImgName, p_zoom, tim, i, _title, True)

            Else
                Export_Nodes(_DayImgName, p_zoom, tim, i, _title, False)
            End If

            ' Moves to the next window start. This matches Calcul_Date_Fin at every zoom except
            ' the second half of the month at zoom 4, where the end runs one day past the next
            ' start. i numbers the images from 0.
            tim = Calcul_Jour_Considere(p_zoom, tim)
            i = i + 1
        End While

        ' Only the zoom 1 pass writes Calendar.js, and it uses _LastDay from that pass's final
        ' window.
        If p_zoom = 1 Then
            _Sw = File.CreateText(_PathHtml & "ressource\Calendar.js")
            _Sw.Write(Contenu_js(_LastDay))
            _Sw.Close()

        End If
        ' Restores the full planning range after the last window.
        Xgantt_Changer_Dates_Planning(_DateDebutPlanning, _DateFinPlanning)

        _DebugGantt = Nothing
    End Sub

    ' Exporter les nodes qu'on trouve dans X-Gant
    ''' <summary>
    ''' Sauvegarde les coordonnées de position de Nodes avec une class -claPositionImg-
    ''' </summary>
    ''' <remarks> </remarks>
    Private Sub Export_Nodes(ByVal p_NomImg As String, ByVal p_zoom As Integer, ByVal p_JourConside As Date, ByVal p_numeroImage As Integer, ByVal p_Title As String, _
        ByVal p_last As Boolean)
        Dim tX As Integer = 0
        Dim tY As Integer = 0
        Dim bX As Integer = 0
        Dim bY As Integer = 0

        Dim _PathAndFile As String = Nothing
        _oJournal.AjouterChrono("Calcul coordonnée")
        Dim oc As VcNodeCollection = _obj_Gantt.NodeCollection
        ' Only visible nodes are selected. The array has oc.Count + 1 slots because the VB bound
        ' is an upper index. i advances only for kept nodes, so the slots after them stay Nothing.
        oc.SelectNodes(VcSelectionType.vcAllVisible)
        Dim _Tableau_Ctrl_Img(oc.Count) As claAppNodePositionImg
        If oc.Count > 0 Then
            Dim i As Integer = 0
            For Each n As VcNode In oc
                ' Reads two corners, relative to the view's bottom-left: the node's bottom-left
                ' goes into tX,tY and its top-right into bX,bY.
                n.GetPositionInView(VcViewReferencePoint.BottomLeft, VcNodeReferencePoint.BottomLeft, tX, tY)
                n.GetPositionInView(VcViewReferencePoint.BottomLeft, VcNodeReferencePoint.TopRight, bX, bY)

                ' A node is kept when either corner lies right of the view's left edge, so nodes
                ' cut off on the left still get a rectangle.
                If tX > 0 Or bX > 0 Then
                    _Tableau_Ctrl_Img(i) = New claAppNodePositionImg()

                    With _Tableau_Ctrl_Img(i)
                        .BLPointe._XGantt = tX
                        .BLPointe._YGantt = tY
                        .TRPointe._XGantt = bX
                        .TRPointe._YGantt = bY
                        ._ID = CType(n.DataField(NODE_ID), Integer)

                        ' Chart coordinates become bitmap coordinates by adding 187 to X and
                        ' _TimeHeight to Y. Example: tX = 100, tY = 60 and _TimeHeight = 40 give
                        ' the bitmap point (287, 100).
                        .TRPointe._XBitMop = _
                        .TRPointe._XGantt + 187

                        .TRPointe._YBitMop = _
                        .TRPointe._YGantt + _TimeHeight


                        .BLPointe._XBitMop = _
                        .BLPointe._XGantt + 187


                        .BLPointe._YBitMop = _
                        .BLPointe._YGantt + _TimeHeight

                        ' Detail pages are written only at zoom 5, and once per task id because of
                        ' _ListNodeTache. Task 42, for example, gives travail\ followed by
                        ' _NameHtmlText, "42" and ".htm".
                        If (p_zoom = 5 AndAlso Not _ListNodeTache.Contains(._ID)) Then

                            Dim _Tache As New claAppTacheHtml(_oBag, _oPlanning)
                            _PathAndFile = _PathHtml & "travail\" & _NameHtmlText & ._ID & ".htm"
                            _Tache.Creer_Detail_Tache(_PathAndFile, n, _DetailTacheTemplate)
                            _ListNodeTache.Add(._ID)
                        End If

                    End With

                    i = i + 1
                End If

            Next n
            _oJournal.AjouterChrono("Write Html")

            ' Reached only when the view has at least one visible node; otherwise no HTML is
            ' written for this image.
            WriteHtml(_Tableau_Ctrl_Img, p_NomImg, p_zoom, p_JourConside, p_numeroImage, p_Title, p_last)
            _oJournal.AjouterChrono("Write Html finit")

        End If


    End Sub

#End Region

#Region "Gestion Heure d'HTML pour Gantt"
    ''' <summary>
    ''' Returns the next Monday strictly after the given date, so a Monday gives the following
    ''' Monday, seven days later.
    ''' </summary>
    Private Function Calcul_Lundi_Prochain(ByVal p_DateOrigin As Date) As Date
        Select Case p_DateOrigin.DayOfWeek
            Case DayOfWeek.Monday
                Return p_DateOrigin.AddDays(7)
            Case DayOfWeek.Tuesday
                Return p_DateOrigin.AddDays(6)
            Case DayOfWeek.Wednesday
                Return p_DateOrigin.AddDays(5)
            Case DayOfWeek.Thursday
                Return p_DateOrigin.AddDays(4)
            Case DayOfWeek.Friday
                Return p_DateOrigin.AddDays(3)
            Case DayOfWeek.Saturday
                Return p_DateOrigin.AddDays(2)
            Case DayOfWeek.Sunday
                Return p_DateOrigin.AddDays(1)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' calcul le fin de le date de exportation
    ''' </summary>
    ''' <remarks> </remarks>
    Private Function Calcul_Jour_Considere(ByVal p_zoom As Integer, ByVal p_JourConside As Date) As Date
        Dim t As Date
        Dim _Date_fin_Mois As Date
        Dim _dayEcart As Integer
        ' This is the first day of the next month. DateSerial rolls month 13 into January of the
        ' next year, and adding 0 days leaves the date unchanged.
        _Date_fin_Mois = DateAdd("d", 0, DateSerial(p_JourConside.Year, p_JourConside.Month + 1, 1))
        Select Case p_zoom
            Case 1
                'Hour Next day pour ajouter 1 jour
                t = p_JourConside.AddHours(24)
            Case 2
                'Day Next Second, pour ajouter 2 jours
                ' Parceq'on ne doit commencer que Mardi et Vendredi
                ' Si on a une erreur d'incrementation on peut planter une erreur
                t = p_JourConside.AddDays(2)
            Case 3
                'Cycle Week au Lundi
                t = Calcul_Lundi_Prochain(p_JourConside)
            Case 4
                'Cycle quinze au 15 de Mois ou premiere Mois
                If p_JourConside.Day > 15 Then
                    If _Date_fin_Mois.Month = 1 Then
                        If p_JourConside.Year Mod 4 = 0 Then
                            _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear + 366
                        Else
                            _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear + 365
                        End If
                    Else
                        _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear
                    End If
                    t = p_JourConside.AddDays(_dayEcart)
                Else
                    ' First half of the month: going back one month gives the 1st of this month,
                    ' and adding 15 gives the 16th. Example: 3 March moves 13 days to 16 March.
                    _Date_fin_Mois = _Date_fin_Mois.AddMonths(-1)
                    _Date_fin_Mois = _Date_fin_Mois.AddDays(15)
                    _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear
                    t = p_JourConside.AddDays(_dayEcart)
                End If

            ' Example: 10 May moves to 1 June; the January case adds the year length in the same
            ' way as zoom 4.
            Case 5
                'Cycle Mois a prochain mois
                If _Date_fin_Mois.Month = 1 Then
                    If p_JourConside.Year Mod 4 = 0 Then
                        _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear + 366
                    Else
                        _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear + 365
                    End If
                Else
                    _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear
                End If
                t = p_JourConside.AddDays(_dayEcart)

        End Select
        Return t
    End Function

    ''' <summary>
    ''' Returns the end of the window that starts at the given date, using the same rules as
    ''' Calcul_Jour_Considere.
    ''' </summary>
    Private Function Calcul_Date_Fin(ByVal p_zoom As Integer, ByVal p_JourConside As Date) As Date
        Dim t As Date
        Dim _Date_fin_Mois As Date
        Dim _dayEcart As Integer
        _Date_fin_Mois = DateAdd("d", 0, DateSerial(p_JourConside.Year, p_JourConside.Month + 1, 1))
        Select Case p_zoom
            Case 1
                'Hour Next day pour ajouter 1 jour
                t = p_JourConside.AddHours(24)
            Case 2
                'Day Next Second, deux jours pour ajouter 2 jours
                ' Parceq'on ne doit commencer que Mardi et Vendredi
                ' Si on a une erreur d'incrementation on peut planter une erreur
                t = p_JourConside.AddDays(2)
            Case 3
                'Cycle Week au Lundi
                t = Calcul_Lundi_Prochain(p_JourConside)
            Case 4
                'Cycle quinze au 15 de Mois ou premiere Mois
                If p_JourConside.Day > 15 Then
                    If _Date_fin_Mois.Month = 1 Then
                        If p_JourConside.Year Mod 4 = 0 Then
                            _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear + 366
                        Else
                            _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear + 365
                        End If
                    Else
                        _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear
                    End If
                    'Ajout d'un jour pour arreter à J+1
                    t = p_JourConside.AddDays(_dayEcart + 1)
                Else
                    _Date_fin_Mois = _Date_fin_Mois.AddMonths(-1)
                    _Date_fin_Mois = _Date_fin_Mois.AddDays(15)
                    _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear
                    t = p_JourConside.AddDays(_dayEcart)
                End If

            Case 5
                'Cycle Mois a prochain mois
                If _Date_fin_Mois.Month = 1 Then
                    If p_JourConside.Year Mod 4 = 0 Then
                        _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear + 366
                    Else
                        _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear + 365
                    End If
                Else
                    _dayEcart = _Date_fin_Mois.DayOfYear - p_JourConside.DayOfYear
                End If
                t = p_JourConside.AddDays(_dayEcart)

        End Select
        Return t
    End Function

    ''' <summary>
    ''' Returns the start of the window shown in the image, which can be earlier than the step
    ''' start. It is clamped to the planning start.
    ''' </summary>
    Private Function calcul_Date_Debut(ByVal p_zoom As Integer, ByVal p_JourConside As Date) As Date
        Dim t As Date
        Select Case p_zoom
            Case 3
                '- Week to Prochain lundi to lundi precedent
                t = p_JourConside.AddDays(-1)
            ' The Monday of the week that contains the date. Example: Thursday the 16th gives next
            ' Monday the 20th, minus 7, which is Monday the 13th. A Monday returns itself.
            Case 4
                'Cycle quinze au 15 de Mois ou premiere Mois
                t = Calcul_Lundi_Prochain(p_JourConside)
                t = t.AddDays(-7)
            Case 5
                t = p_JourConside.AddDays(-1)
            Case Else
                t = p_JourConside
        End Select
        If _DateDebutPlanning >= t Then
            t = _DateDebutPlanning
        End If
        Return t
    End Function

    ''' <summary>
    ''' Counts the days from the planning start to the given date. The result starts as the
    ''' difference in DayOfYear, and one year length is added for each year that t is stepped back
    ''' until it reaches the start year. The date must therefore be in the same year as the start or
    ''' a later one. Example: 10 Feb to 1 Mar in the same year gives 60 - 41 = 19.
    ''' </summary>
    Private Function calcul_Day_Ecart(ByVal p_JourConside As Date) As Integer
        Dim t As Date
        Dim _DayEcart As Integer = 0
        t = p_JourConside
        _DayEcart = p_JourConside.DayOfYear - _DateDebutPlanning.DayOfYear
        While (t.Year <> _DateDebutPlanning.Year)
            If Date.IsLeapYear(t.Year) Then
                _DayEcart = _DayEcart + 366

            Else
                _DayEcart = _DayEcart + 365

            End If
            t = t.AddYears(-1)
        End While
        Return _DayEcart
    End Function

#End Region

End Class
