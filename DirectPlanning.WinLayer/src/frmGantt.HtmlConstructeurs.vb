' Builds the static HTML pages that export a Gantt planning as browsable images, and also holds
' the form's accessors, constructors and load sequence. For each image, WriteHtml fills the loaded
' page template with previous/next arrows, a zoom bar and an image map, and writes it to a file
' named after its zoom level and start date. The page dates come from Bouton_Pre, Bouton_table and
' Jour_considere_Zoom4, which align a date to the page grid of a zoom level, and Title builds the
' localized range heading. Lire_Template_Tache must run first, because the HTML builders read the
' template fields it fills. The Gantt accessors move their calls onto the UI thread, and
' Formulaire_Configurer loads the form in a fixed order.
#Region "Imports"

Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DSTypes
Imports DirectPlanning.dsTache1
Imports NETRONIC

#End Region

Partial Public Class frmGantt
    Inherits frmMDIRoot

#Region "Fonction HTML "


    ''' <summary>
    ''' Aligns a date to the half-month page grid used by zoom 4: days 1 to 15 give the 1st of the
    ''' month and days 16 onward give the 16th (1st plus 15 days). For example, the 20th gives the
    ''' 16th and the 15th gives the 1st.
    ''' </summary>
    Private Function Jour_considere_Zoom4(ByVal p_JourConside As Date) As Date
        Dim dt As Date = Nothing

        ' Adding zero days leaves the DateSerial result unchanged, so dt is midnight on the first
        ' of the month and any time of day in the input is dropped.
        dt = DateAdd("d", 0, DateSerial(p_JourConside.Year, p_JourConside.Month, 1))

        If p_JourConside.Day < 16 Then
            Jour_considere_Zoom4 = dt
        Else
            Jour_considere_Zoom4 = dt.AddDays(15)
        End If

    End Function


    'Zoom=1 - heure
    'Zoom=2 - Jour
    'Zoom=3 - semaine
    'Zoom=4 - mois
    'Zoom=5 - trimestre

    Private Function Bouton_table(ByVal p_zoom As Integer, _
                                    ByVal p_JourConside As Date) As Date 'Calcul des dates selon le zoom

        'retourne Une date pour le changement de gantt


        Dim dt As Date = Nothing
        Dim ecart As Integer

        ' Each case aligns p_JourConside to the page grid of level p_zoom, so a zoom button links
        ' to a page named after that aligned date. WriteHtml names its own files the same way.
        Select Case p_zoom
            Case 5
                ' Zoom 5 pages start on the first of the month.
                dt = DateAdd("d", 0, DateSerial(p_JourConside.Year, p_JourConside.Month, 1))
            Case 4
                dt = Jour_considere_Zoom4(p_JourConside)
            Case 3
                ' The Monday from Calcul_Lundi_Prochain is moved back one week to give the week
                ' page that holds the date.
                dt = Calcul_Lundi_Prochain(p_JourConside)
                dt = dt.AddDays(-7)
            Case 2 'zoom 2 jours

                ' Zoom 2 pages span two days, as Bouton_Pre's two-day step shows. An even
                ' calcul_Day_Ecart value keeps the date and an odd one steps back a day, so both
                ' days of a pair map to the same page.
                ecart = calcul_Day_Ecart(p_JourConside)
                If (ecart Mod 2 = 0) Then
                    dt = p_JourConside
                Else
                    dt = p_JourConside.AddDays(-1)
                End If


            Case 1
                dt = p_JourConside
        End Select

        ' Clamps the result so no link points before the planning start. For example, if the
        ' planning starts on the 10th, a zoom 5 date aligned to the 1st becomes the 10th. A p_zoom
        ' outside 1 to 5 leaves dt at the default Date value, and this clamp then turns it into
        ' _DateDebutPlanning.
        If _DateDebutPlanning >= dt Then
            dt = _DateDebutPlanning
        End If


        Return dt

    End Function


    ''' <summary>
    ''' Gives the start date of the page before p_JourConside at the same zoom level, which
    ''' WriteHtml uses for the left arrow.
    ''' </summary>
    Private Function Bouton_Pre(ByVal p_zoom As Integer, _
                                    ByVal p_JourConside As Date) As Date 'Calcul des dates selon le zoom

        'retourne Une date pour le changement de gantt


        Dim moisPrecedent As Date
        Dim dt As Date


        ' Zoom 1 steps back 24 hours, zoom 2 steps back two days, zoom 3 steps back seven days and
        ' zoom 5 steps back one month. These are the page lengths of those levels.
        Select Case p_zoom
            Case 1
                Bouton_Pre = p_JourConside.AddHours(-24)

            Case 2
                Bouton_Pre = p_JourConside.AddDays(-2)


            Case 3
                Bouton_Pre = p_JourConside.AddDays(-7)


            ' Zoom 4 expects a date already on the half-month grid, meaning the 1st or the 16th.
            ' Any other day matches no case, and the function then returns the default Date value.
            Case 4
                Dim jour As Integer = p_JourConside.Day
                Select Case jour
                    Case 1
                        ' The 1st of a month steps back to the 16th of the month before (the 1st
                        ' of that month plus 15 days). The 16th steps back 15 days to the 1st.
                        moisPrecedent = p_JourConside.AddMonths(-1)
                        dt = moisPrecedent.AddDays(15)
                        Bouton_Pre = dt
                    Case 16
                        Bouton_Pre = p_JourConside.AddDays(-15)
                End Select

            Case 5

                Bouton_Pre = p_JourConside.AddMonths(-1)

        End Select


    End Function

    ''' <summary>
    ''' Builds the localized heading for a page range. The words "Du" and "au" come from
    ''' _oLocal.GetText with French defaults, and month names come from _oLocal.Format with "MMMM".
    ''' </summary>
    Private Function Title(ByVal p_DateDebut As Date, ByVal p_DateFin As Date) As String

        ' When the start is exactly midnight, the end is treated as exclusive and moved back one
        ' day. For example, a range from the 3rd at 00:00 to the 4th at 00:00 gets a single-day
        ' title for the 3rd. Only the start's time is checked.
        If p_DateDebut.Hour = 0 And p_DateDebut.Minute = 0 Then
            p_DateFin = p_DateFin.AddDays(-1)
        End If
        ' The nested checks pick the shortest form. The same day gives "day month year" and the
        ' same month gives "Du d au d month year". The same year gives both days and months with
        ' one year, and otherwise both full dates are shown.
        If p_DateDebut.Year = p_DateFin.Year Then
            If p_DateDebut.Month = p_DateFin.Month Then
                If p_DateDebut.Day = p_DateFin.Day Then
                    Title = p_DateDebut.Day.ToString & "  " _
                    & _oLocal.Format(p_DateDebut, "MMMM") & "  " & CStr(p_DateDebut.Year)
                Else
                    Title = _oLocal.GetText(My.Resources.ID_RES, "#0000", "Du") _
                    & vbTab & p_DateDebut.Day.ToString & vbTab & _oLocal.GetText(My.Resources.ID_RES, "#0000", "au") _
                    & vbTab & p_DateFin.Day.ToString & "  " & _oLocal.Format(p_DateFin, "MMMM") & "  " _
                    & CStr(p_DateFin.Year)
                End If
            Else
                Title = _oLocal.GetText(My.Resources.ID_RES, "#0000", "Du") _
                & vbTab & p_DateDebut.Day.ToString & "  " _
                              & _oLocal.Format(p_DateDebut, "MMMM") _
                              & vbTab & _oLocal.GetText(My.Resources.ID_RES, "#0000", "au") _
                              & vbTab & p_DateFin.Day.ToString & "  " _
                              & _oLocal.Format(p_DateFin, "MMMM") & "  " _
                              & CStr(p_DateFin.Year)
            End If
        Else
            ' The title is built in three statements, but the result is the same as one long
            ' concatenation.
            Title = _oLocal.GetText(My.Resources.ID_RES, "#0000", "Du") _
            & vbTab & p_DateDebut.Day.ToString & "  " _
                          & _oLocal.Format(p_DateDebut, "MMMM") & "  " _
                          & CStr(p_DateDebut.Year)
            Title = Title _
                  & vbTab & _oLocal.GetText(My.Resources.ID_RES, "#0000", "au") _
                  & vbTab & p_DateFin.Day.ToString & "  "
            Title = Title & _oLocal.Format(p_DateFin, "MMMM") & "  " _
                             & CStr(p_DateFin.Year)
        End If

    End Function
#End Region

#Region "Lire_Template_Tache"


    ''' <summary>
    ''' Loads the three template files under _PathHtml\tpl into fields. This must run before
    ''' Contenu_js and WriteHtml, which read _CalendrierTemplate and _HtmlImgTemplate.
    ''' </summary>
    Private Sub Lire_Template_Tache()
        '** Objet: Recuperer les fichier template

        _DetailTacheTemplate = _LireTemplate.ReadTemplateFile(_PathHtml & "tpl\detail_tache.tpl")
        _CalendrierTemplate = _LireTemplate.ReadTemplateFile(_PathHtml & "tpl\Calendar.tpl")
        _HtmlImgTemplate = _LireTemplate.ReadTemplateFile(_PathHtml & "tpl\PlanningIMG.tpl")
    End Sub
    'contenu calender .js
    Private Function Contenu_js(ByVal p_DernierJour As Date) As String
        ' Fills the calendar script template. The start year, month and day come from
        ' _DateDebutPlanning. The end year and month come from _DateFinPlanning, but the end day
        ' comes from p_DernierJour. Each Replace changes every occurrence of its placeholder.
        Dim temp As String = _CalendrierTemplate

        temp = temp.Replace("{startYear}", _DateDebutPlanning.Year.ToString)
        temp = temp.Replace("{startMonth}", _DateDebutPlanning.Month.ToString)
        temp = temp.Replace("{startDay}", _DateDebutPlanning.Day.ToString)
        temp = temp.Replace("{endYear}", _DateFinPlanning.Year.ToString)
        temp = temp.Replace("{endMonth}", _DateFinPlanning.Month.ToString)
        temp = temp.Replace("{endDay}", p_DernierJour.Day.ToString)

        Return temp
    End Function

    ''' <summary>
    ''' Returns True only when the template holds every placeholder that WriteHtml replaces. InStr
    ''' returns 0 when a text is absent, and CompareMethod.Text makes the search case-insensitive.
    ''' </summary>
    Private Function Detecter_pattern(ByVal p_Ftemplate As String) As Boolean

        Detecter_pattern = False
        Dim temp As String = p_Ftemplate

        If (InStr(temp, "{nom_planning}", CompareMethod.Text) <> 0) And _
        (InStr(temp, "{title}", CompareMethod.Text) <> 0) And _
        (InStr(temp, "{smallfont}", CompareMethod.Text) <> 0) And _
        (InStr(temp, "{title}", CompareMethod.Text) <> 0) And _
        (InStr(temp, "{btprecedent}", CompareMethod.Text) <> 0) And _
        (InStr(temp, "{bttable}", CompareMethod.Text) <> 0) And _
        (InStr(temp, "{btsuivant}", CompareMethod.Text) <> 0) And _
        (InStr(temp, "{area}", CompareMethod.Text) <> 0) And _
        (InStr(temp, "{PlanningImg}", CompareMethod.Text) <> 0) _
      Then
            Detecter_pattern = True
        Else
            Detecter_pattern = False
        End If

    End Function


    ''' <summary>
    ''' Writes one page for one image. The file is _PathHtml\zoomN\zN_year_month_day.htm, built from
    ''' p_JourConside with no zero padding; for example, zoom 3 on day 7 of month 5 gives
    ''' zoom3/z3_year_5_7.htm. The page gets the heading, the previous arrow, the zoom bar, the next
    ''' arrow, the image name and the map areas, and is then written out.
    ''' </summary>
    Private Sub WriteHtml(ByRef p_NodeList() As claAppNodePositionImg, ByVal p_NomImg As String, ByVal p_zoom As Integer, ByVal p_JourConside As Date, _
    ByVal p_numeroImage As Integer, ByVal p_Title As String, ByVal p_last As Boolean)


        Dim contenu As String = Nothing
        Dim coord As String
        Dim dt As Date
        Dim nomHTM As String
        Dim i As Integer
        Dim href As String = "#"
        Dim strNomPlanning As String
        Dim fich_js As String = Nothing
        Dim temp As String
        Dim liste_coord As String = Nothing

        dt = Nothing
        ' CreerFichier opens the target in _HtmlImg, and WriteHtmlFichier at the end writes into
        ' it, so the two calls stay paired.
        fich_js = _PathHtml & "zoom" & p_zoom & "/z" & p_zoom & "_" & Year(p_JourConside) & "_" & Month(p_JourConside) & "_" & DateAndTime.Day(p_JourConside) & ".htm"
        _HtmlImg.CreerFichier(fich_js)

        temp = _HtmlImgTemplate
        strNomPlanning = _oPlanning.FileInfo.DataBaseName


        temp = temp.Replace("{nom_planning}", strNomPlanning)
        temp = temp.Replace("{title}", "DirectPlanning")
        temp = temp.Replace("{smallfont}", p_Title)

        'si image non nulle
        If p_numeroImage <> 0 Then
            If (p_numeroImage = 1) Then
                dt = _DateDebutPlanning
            Else
                dt = Bouton_Pre(p_zoom, p_JourConside)
            End If

            href = ".\z" & p_zoom & "_" & Year(dt) & "_" & Month(dt) & "_" & DateAndTime.Day(dt) & ".htm"
            liste_coord = "<A class=""button left""  onclick=""this.blur(); "" href=""" & href & """>"
        Else
            liste_coord = "<A class=""button activite left""  onclick=""this.blur(); "" href=""" & href & """>"
        End If

        liste_coord = liste_coord & Environment.NewLine & "<SPAN><img src=""../ressource/gauche.gif "" alt=""Precedent""; border=""0""; height=""14""; /></SPAN></a>"
        temp = temp.Replace("{btprecedent}", liste_coord)

        ' The zoom bar has one cell for each level from 1 to 5. Other levels link to the sibling
        ' folder ../zoomN, at the page Bouton_table aligns for that level. The current level gets
        ' the "activite" class and keeps href "#", because href is reset to "#" at the end of each
        ' pass.
        href = "#"
        liste_coord = Nothing
        liste_coord = "<table>" & Environment.NewLine & "<tr>" & Environment.NewLine
        For i = 1 To 5
            liste_coord = liste_coord & "<td> <div style=""MARGIN-BOTTOM: 26px"">" & Environment.NewLine
            If (i <> p_zoom) Then
                dt = Bouton_table(i, p_JourConside)
                href = "../zoom" & i
                href = href & "/z" & i & "_" & Year(dt) & "_" & Month(dt) & "_" & DateAndTime.Day(dt) & ".htm"
                liste_coord = liste_coord & "<A class=""button left"" onclick=""this.blur(); "" href=""" & href & """> " & Environment.NewLine

            Else

                liste_coord = liste_coord & "<A class=""button activite left"" onclick=""this.blur(); "" href=""" & href & """> " & Environment.NewLine

            End If
            liste_coord = liste_coord & "<SPAN><img src=""../ressource/vs_zoom_" & i & ".png "" alt=""zoom" & i & """; border=""0""; height=""14""; /></SPAN>"


            liste_coord = liste_coord & Environment.NewLine
            liste_coord = liste_coord & "</a>" & Environment.NewLine & "</div></td>" & Environment.NewLine
            href = "#"
        Next

        ' An extra cell holds a calendar button whose click runs fPopCalendar from the page's
        ' scripts, with fixed year arguments.
        liste_coord = liste_coord & "<td> <div style=""MARGIN-BOTTOM: 26px"">" & Environment.NewLine
        liste_coord = liste_coord & "<A class=""button left"" onclick=""fPopCalendar(event,this,this,2006,2006)"" href=""#""> " & Environment.NewLine

        liste_coord = liste_coord & "<SPAN><img src=""../ressource/Calendar.png"" alt=""Calendar""; border=""0""; height=""14""; /></SPAN>"
        liste_coord = liste_coord & Environment.NewLine
        liste_coord = liste_coord & "</a>" & Environment.NewLine & "</div></td>" & Environment.NewLine

        liste_coord = liste_coord & Environment.NewLine & "</tr></table>"
        temp = temp.Replace("{bttable}", liste_coord)


        'si image non nulle
        If Not p_last Then


            ' When this is not the last image, Calcul_Jour_Considere gives the start of the next
            ' page at this zoom level. The last page gets an inert right arrow instead.
            dt = Calcul_Jour_Considere(p_zoom, p_JourConside)  'Calcul de la date de la prochaine image
            href = "./z" & p_zoom & "_" & Year(dt) & "_" & Month(dt) & "_" & DateAndTime.Day(dt) & ".htm"
            liste_coord = "<A class=""button right""  onclick=""this.blur(); "" href=""" & href & """>"
        Else
            liste_coord = "<A class=""button activite right""  onclick=""this.blur(); "" href=""#"">"
        End If
        liste_coord = liste_coord & Environment.NewLine & "<SPAN><img src=""../ressource/droite.gif "" alt=""Suivant""; border=""0""; height=""14""; /></SPAN></a>"
        temp = temp.Replace("{btsuivant}", liste_coord)

        href = "#"

        temp = temp.Replace("{PlanningImg}", p_NomImg)


        ' Builds one rect map area per node. Nodes are read from index 0 until the array ends or
        ' the first Nothing entry, so later entries after a gap are ignored.
        If p_NodeList(0) Is Nothing Then
            contenu = ""
        Else
            i = 0
            While (i < p_NodeList.Length) AndAlso p_NodeList(i) IsNot Nothing

                ' The coordinates are written in the order BLPointe x, BLPointe y, TRPointe x,
                ' TRPointe y, which is the x1,y1,x2,y2 order of an HTML rect area.
                coord = p_NodeList(i).BLPointe._XBitMop.ToString & " ,"
                coord = coord & p_NodeList(i).BLPointe._YBitMop.ToString & " ,"
                coord = coord & p_NodeList(i).TRPointe._XBitMop.ToString & " ,"
                coord = coord & p_NodeList(i).TRPointe._YBitMop.ToString

                nomHTM = _NameHtmlText & p_NodeList(i)._ID.ToString & ".htm"

                ' Each area opens ../travail/ plus _NameHtmlText, the node _ID and ".htm" in a
                ' popupcentree window of 550 by 350. contenu starts as Nothing, and VB string
                ' concatenation treats Nothing as an empty string.
                contenu = contenu & "<area shape=""rect"" a="""" href='javascript:popupcentree(""../travail/" & nomHTM & """,550,350,""menubar=no,scrollbars=no,statusbar=no"")' coords= """ & coord & """/>"
                contenu = contenu & Environment.NewLine

                i = i + 1
            End While
        End If

        temp = temp.Replace("{area}", contenu)
        ' The finished page text goes to the file opened by CreerFichier above.
        _HtmlImg.WriteHtmlFichier(temp)

    End Sub

#End Region

#Region "Evenements"

#End Region

#Region "Proprietes"

    Public Shared ReadOnly Property ClassMDIType() As String
        Get
            Return CLASS_MDI_TYPE
        End Get
    End Property

    Public ReadOnly Property FormStatus() As claGanttFormStatus
        Get
            Return _oFormStatus
        End Get
    End Property

    Public ReadOnly Property getCurrent_Node() As NETRONIC.XGantt.VcNode
        Get
            Return _NodeCurr
        End Get
    End Property

    ''' <summary>
    ''' A deleted or detached row is returned as Nothing, because reading the fields of a deleted
    ''' DataRow throws. A caller therefore only ever gets a usable row or Nothing.
    ''' </summary>
    Public ReadOnly Property getCurrent_Tache() As dsTache1.TACHERow
        Get
            If _TacheCurr IsNot Nothing AndAlso (_TacheCurr.RowState = DataRowState.Deleted Or _TacheCurr.RowState = DataRowState.Detached) Then
                Return Nothing
            Else
                Return _TacheCurr
            End If
        End Get
    End Property

    Public ReadOnly Property Gantt() As NETRONIC.XGantt.VcGantt
        Get
            Return _obj_Gantt
        End Get
    End Property

    Public ReadOnly Property ListEvidences() As List(Of ListElementsEvidence)
        Get
            Return _ListEvidences
        End Get
    End Property

    ''' <summary>
    ''' Both constructors start this value at -1.
    ''' </summary>
    Public Property CouleurEvidence() As Integer
        Get
            Return _CouleurEvidence
        End Get
        Set(ByVal value As Integer)
            _CouleurEvidence = value
        End Set
    End Property

#End Region

#Region "Acces Gantt"

    ''' <summary>
    ''' Called from a thread other than the control's, the method calls itself again on the form's
    ''' UI thread through Invoke, which blocks until it returns, and gives back that result. The
    ''' three setters below use the same pattern.
    ''' </summary>
    Public Function getGantt() As NETRONIC.XGantt.VcGantt
        If _obj_Gantt.InvokeRequired Then
            Dim d As New delGantt(AddressOf getGantt)
            Return CType(Me.Invoke(d), NETRONIC.XGantt.VcGantt)
        Else
            Return _obj_Gantt
        End If
    End Function

    Public Sub set_GanttEnable(ByVal p_blnEnable As Boolean)
        If _obj_Gantt.InvokeRequired Then
            Dim d As New setGanttEnable(AddressOf set_GanttEnable)
            Me.Invoke(d, New Object() {p_blnEnable})
        Else
            _obj_Gantt.Enabled = p_blnEnable
        End If
    End Sub

    Public Sub set_GanttUpdate()
        If _obj_Gantt.InvokeRequired Then
            Dim d As New setGanttUpdate(AddressOf set_GanttUpdate)
            Me.Invoke(d)
        Else
            _obj_Gantt.Update()
        End If
    End Sub

    ''' <summary>
    ''' Passes the suspend flag through to XGantt.SuspendUpdate on the UI thread.
    ''' </summary>
    Public Sub set_GanttSuspendUpdate(ByVal p_blnSuspend As Boolean)
        If _obj_Gantt.InvokeRequired Then
            Dim d As New setGanttSuspendUpdate(AddressOf set_GanttSuspendUpdate)
            Me.Invoke(d, New Object() {p_blnSuspend})
        Else
            _obj_Gantt.SuspendUpdate(p_blnSuspend)
        End If
    End Sub

#End Region

#Region "Constructeurs"

    ''' <summary>
    ''' The parameterless constructor sets the same field defaults as the main constructor before
    ''' InitializeComponent. It does not create _oFormStatus or _oAppTache and does not configure
    ''' the tooltip.
    ''' </summary>
    Public Sub New()
        _PathImg = "C:\projetHTML\DirectPlanning\web\IMG\"
        _PathHtml = "C:\projetHTML\DirectPlanning\web\"
        _NameHtmlText = "travail_det"
        _TypeImage = ".png"
        _GroupLevelCurr = -1
        _GroupNameCurr = ""
        _SuperGroupNameCurr = ""
        _NodeOrder = New List(Of Integer)
        _tabLinkVisibles = New List(Of NETRONIC.XGantt.VcLink)
        _ToolTip = New ToolTip()
        _Formulaire_Charge = False
        _Formulaire_Xgantt_Gele = False
        _Nb_MarqueursH_Visibles = 0
        _Largeur_Ensemble_MarqueursH = 0
        ' VB array bounds are upper indexes, so these are 5 by 3, 5 and 5 elements.
        _tab_Zone_Layer = New String(4, 2) {}
        _tab_Impose_Couleur = New Boolean(4) {}
        _tab_Couleur_Layer = New String(4) {}
        _objLock = New Object()
        _CouleurEvidence = -1
        _p = New claPaletteDP()
        _lstCoulRessource = New Dictionary(Of String, String)
        _lstCoulGrpRessource = New Dictionary(Of String, String)
        _lstCoulEntite = New Dictionary(Of String, String)
        _lstCoulTechnique = New Dictionary(Of String, String)
        _lstCoulUnite = New Dictionary(Of String, String)
        _lstCoulOperation = New Dictionary(Of String, String)

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Passes the bag, the planning and the "Xgantt" key to the base form before the fields are
    ''' set.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning, "Xgantt")

        _PathImg = "C:\projetHTML\DirectPlanning\web\IMG\"
        _PathHtml = "C:\projetHTML\DirectPlanning\web\"
        _NameHtmlText = "travail_det"
        _TypeImage = ".png"
        _GroupLevelCurr = -1
        _GroupNameCurr = ""
        _SuperGroupNameCurr = ""
        _NodeOrder = New List(Of Integer)
        _tabLinkVisibles = New List(Of NETRONIC.XGantt.VcLink)
        _ToolTip = New ToolTip()
        _Formulaire_Charge = False
        _Formulaire_Xgantt_Gele = False
        _Nb_MarqueursH_Visibles = 0
        _Largeur_Ensemble_MarqueursH = 0
        _tab_Zone_Layer = New String(4, 2) {}
        _tab_Impose_Couleur = New Boolean(4) {}
        _tab_Couleur_Layer = New String(4) {}
        _objLock = New Object()
        _CouleurEvidence = -1
        _p = New claPaletteDP()
        _lstCoulRessource = New Dictionary(Of String, String)
        _lstCoulGrpRessource = New Dictionary(Of String, String)
        _lstCoulEntite = New Dictionary(Of String, String)
        _lstCoulTechnique = New Dictionary(Of String, String)
        _lstCoulUnite = New Dictionary(Of String, String)
        _lstCoulOperation = New Dictionary(Of String, String)

        InitializeComponent()

        ' This line uses the _oPlanning field, not the parameter, so that field must already be
        ' set when it runs, while claAppTache receives p_oPlanning directly.
        _oFormStatus = New claGanttFormStatus(_oPlanning)
        _oAppTache = New claAppTache(_oBag, p_oPlanning)

        ' The tooltip is set up as a balloon with a 200 ms delay but starts inactive.
        _ToolTip.AutomaticDelay = 200
        _ToolTip.ShowAlways = True
        _ToolTip.IsBalloon = True
        _ToolTip.Active = False

        _blnFormulaire_Geler = False
    End Sub

#End Region

#Region "Configuration du formulaire"

    ''' <summary>
    ''' Loads the form in a fixed order. The base setup and the title come first. The form is then
    ''' shown and messages pumped so it appears during the long load. Next the display is applied,
    ''' planning runs, loading ends, the filter is cleared and the application is unfrozen. After
    ''' that the time scale and the Gantt are refreshed, the loaded flag is set and resizing is
    ''' enabled.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer() As Boolean
        Dim blnGeler As Boolean = False

        MyBase.Formulaire_Configurer()

        If claGlobalInfo.ModeTrace Then _oBag.Journal.AjouterChrono("frmGantt : Début Formulaire_Configurer")

        Formulaire_Construire_Titre()

        _oBag.Progression.ModifierProgression1(30, _oLocal.GetText(My.Resources.ID_RES, "_#2197", "Chargement des calendriers"))

        Show()
        If Me.ParentForm IsNot Nothing Then Me.ParentForm.Refresh()
        Application.DoEvents()

        ' blnGeler records whether this call froze the application, so only a freeze it made
        ' itself is released further down. If the application is already frozen, only the Gantt's
        ' layout and updates are suspended.
        If Not _blnFormulaire_Geler Then
            Formulaire_Geler_Application(True)
            blnGeler = True
        Else
            _obj_Gantt.SuspendLayout()
            _obj_Gantt.SuspendUpdate(True)
        End If

        Action_Changer_Affichage(FormStatus.AffichageActif.Cle, True, False, True)

        _oBag.Progression.ModifierProgression1(97, _oLocal.GetText(My.Resources.ID_RES, "_#2157", "Lissage du planning."))

        ' A claException from planning stops the progress display, shows the error, turns off
        ' planning aid and alignment, refreshes the planning menu and restarts progress, and the
        ' load then carries on. Other exception types are not caught here.
        Try
            _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, _
                                                        ClaAppPlanning.ePlanif_MajAlertes.Oui, _
                                                        ClaAppPlanning.ePlanif_Historisation.Oui, _
                                                        ClaAppPlanning.ePlanif_ActivationManuelle.Non, _
                                                        ClaAppPlanning.ePlanif_VerifVerrouillees.Non)
        Catch ex As claException
            _oBag.Progression.Stop()
            MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            _frmMain.Configuration_Menu_Planification()
            _oBag.Progression.Start()
        End Try

        _oBag.Progression.ModifierProgression1(97, _oLocal.GetText(My.Resources.ID_RES, "_#2732", "Clôture du chargement"))

        If claGlobalInfo.ModeTrace Then _oBag.Journal.AjouterChrono("frmGantt : EndLoading Xgantt")
        ' EndLoading runs after planning, so the Gantt ends its loading state only once the
        ' display has been applied and planning has run.
        _obj_Gantt.EndLoading()

        If claGlobalInfo.ModeTrace Then _oBag.Journal.AjouterChrono("frmGantt : Update Xgantt")
        _oBag.Progression.ModifierProgression1(98, _oLocal.GetText(My.Resources.ID_RES, "_#2130", "Actualisation du planning"))

        If _obj_Gantt.ActiveNodeFilter IsNot Nothing Then _obj_Gantt.ActiveNodeFilter = Nothing

        If blnGeler Then Formulaire_Geler_Application(False)

        _oBag.Progression.ModifierProgression1(99, _oLocal.GetText(My.Resources.ID_RES, "_#2733", "Préférences utilisateur"))

        Xgantt_Initialiser_EchelleTemps()

        _obj_Gantt.Update()
        Application.DoEvents()

        ' On screens shorter than 850 pixels, the Gantt's Zoom method is called with 120.
        If My.Computer.Screen.Bounds.Height < 850 Then _obj_Gantt.Zoom(120)

        ' The loaded flag is set only after the whole sequence above has run.
        _Formulaire_Charge = True

        If claGlobalInfo.ModeTrace Then _oBag.Journal.AjouterChrono("frmGantt : Fin   Formulaire_Configurer")

        Formulaire_Active_Redimensionnement()

        Return True
    End Function

    ''' <summary>
    ''' The window title is the planning database name, with a localized demonstration suffix when
    ''' the planning is a demonstration one.
    ''' </summary>
    Public Sub Formulaire_Construire_Titre()
        Text = _oPlanning.FileInfo.DataBaseName
        If _oPlanning.Planning_Demonstration Then
            Text = Text & " - " & _oLocal.GetText(My.Resources.ID_RES, "_#2147", "Planning de démonstration")
        End If
    End Sub

#End Region

End Class
