' Sits between the calendar grids and the application-layer calendar objects. It loads either one
' calendar (single mode) or the calendar of every resource. From those it builds a DataSet of one
' row per week of a year for display, and it applies reads, edits, erasures and copy/paste to
' years, weeks and days. Calendrier_Unique and Code_Calendrier_Unique must be set before
' Initialiser, and Initialiser must run before Charger or any lookup, because get_Calendrier only
' returns calendars that Initialiser loaded. Reads and writes go through the Annees and Semaines
' cursors of claAppGestionCalendrier, which are positioned with SetAnneeCourante and Find before a
' record is touched. The _CurrentCopie fields hold the user's copy selection until a paste method
' reads it.
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel
Imports CalreVo.Controls

Public Class claControleurCalendriers


    ' Données
    Private _oBag As claBag
    Private _oPlanning As ClaAppPlanning
    Private _oDtSource As DataTable
    Private _oDsSource As DataSet
    ''' <summary>
    ''' Only calendar used in single mode, loaded by f_Charger_Calendrier; in that mode
    ''' get_Calendrier returns it whatever code is asked for.
    ''' </summary>
    Private _oGestionCalendrier As claAppGestionCalendrier
    ''' <summary>
    ''' JT_NT day type kept loaded read-only so its label can serve as the fallback day in
    ''' get_Jour_Calendrier.
    ''' </summary>
    Private _oclaJourNT As claAppGestionJour
    ''' <summary>
    ''' Calendars keyed by resource code (COD_RESSOURCE), filled only in multi-resource mode; its
    ''' keys also name the per-resource columns filled by f_Remplit_DataTable.
    ''' </summary>
    Private _olstClaCalendrier As Dictionary(Of String, claAppGestionCalendrier)
    ''' <summary>
    ''' Maps a calendar code to its resource code, so a calendar code is resolved in two steps: this
    ''' index gives the resource, then _olstClaCalendrier gives the calendar object.
    ''' </summary>
    Private _olstIndexCalendrier As Dictionary(Of String, String)
    Private _blnLectureSeule As Boolean
    Private _blnEchelleDeTemps As Boolean
    Private _blnCalendrierUnique As Boolean
    Private _strCodeCalendrierUnique As String
    ''' <summary>
    ''' Date filter set by SetfiltreDate: when a flag is on, weeks starting before _dteDebutFiltre
    ''' or ending after _dteFinFiltre are left out of the table at the next Charger.
    ''' </summary>
    Private _blnDebutFiltre As Boolean
    Private _blnFinFiltre As Boolean
    ''' <summary>
    ''' When True, Charger keeps only weeks whose content differs from the annual week type, as
    ''' signalled by blnInsertion in the fill methods.
    ''' </summary>
    Private _blnSemainesDiff As Boolean
    Private _dteDebutFiltre As Date
    Private _dteFinFiltre As Date
    ''' <summary>
    ''' Resource filter set by SetfiltreMachines; the list holds resource codes and is the caller's
    ''' list itself, kept by reference.
    ''' </summary>
    Private _blnFiltreMachine As Boolean
    Private _lstFiltreMachine As List(Of String)

    ''' <summary>
    ''' Copy selection: its type plus the selected weeks, days, dates or calendar code; every
    ''' Debute_* method and Copie_Calendrier reset all of them before a new selection is recorded.
    ''' </summary>
    Private _CurrentCopieType As CalreVo.Controls.eDataGridViewTypeSelection
    Private _CurrentCopieSemaines As List(Of sCopieSemaine)
    Private _CurrentCopieJours As List(Of sCopieSemaine)
    Private _CurrentCopieDates As List(Of Date)
    Private _CurrentCopieCalendrier As String

    ''' <summary>
    ''' Stores the shared bag and planning and prepares empty collections; calendars are not loaded
    ''' until Initialiser. Filters start off, with the end bound at Date.MaxValue so that no week
    ''' ends after it.
    ''' </summary>
    Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        _oBag = p_oBag
        _oPlanning = p_oPlanning
        _olstClaCalendrier = New Dictionary(Of String, claAppGestionCalendrier)
        _olstIndexCalendrier = New Dictionary(Of String, String)
        _blnLectureSeule = False
        _blnDebutFiltre = False
        _blnFinFiltre = False
        _dteDebutFiltre = Nothing
        _dteFinFiltre = Date.MaxValue
        _strCodeCalendrierUnique = String.Empty

        _CurrentCopieType = eDataGridViewTypeSelection.None
        _CurrentCopieSemaines = New List(Of sCopieSemaine)
        _CurrentCopieJours = New List(Of sCopieSemaine)
        _CurrentCopieDates = New List(Of Date)
        _CurrentCopieCalendrier = String.Empty
        'Initialiser le jour NT
        _oclaJourNT = New claAppGestionJour(_oBag, _oPlanning)
        ' Loaded once here so day lookups can show its label without a load per call.
        _oclaJourNT.Lecture_Seule = True
        _oclaJourNT.Charger("JT_NT")

    End Sub

    ''' <summary>
    ''' Each calendar in the multi-resource dictionary is validated, saved and unloaded, so pending
    ''' edits made through it are written here. The single-mode calendar in _oGestionCalendrier is
    ''' only dropped, not saved or unloaded. The object is not usable afterwards because _oBag and
    ''' _oPlanning are cleared.
    ''' </summary>
    Public Sub Dispose()
        Dim oclaCal As claAppGestionCalendrier

        _oBag = Nothing
        _oPlanning = Nothing
        _oGestionCalendrier = Nothing
        If _olstClaCalendrier IsNot Nothing Then
            For Each oclaCal In _olstClaCalendrier.Values
                If oclaCal IsNot Nothing Then
                    With oclaCal
                        .Valider()
                        oclaCal.Enregistrer()
                        oclaCal.Decharger()
                    End With
                End If
            Next
        End If
        _olstClaCalendrier.Clear()
        If _olstIndexCalendrier IsNot Nothing Then _olstIndexCalendrier.Clear()
        If _oclaJourNT IsNot Nothing Then _oclaJourNT.Decharger()
        _oclaJourNT = Nothing
        _CurrentCopieSemaines.Clear()
        _CurrentCopieJours.Clear()
        _CurrentCopieDates.Clear()


    End Sub

    ''' <summary>
    ''' The DataSet built by the last Charger; each Charger replaces it with a new object, so a grid
    ''' bound to the previous one must be rebound.
    ''' </summary>
    Public ReadOnly Property DataSource() As DataSet
        Get
            Return _oDsSource
        End Get
    End Property

    ''' <summary>
    ''' Copied into each calendar when Initialiser loads it, so changing it later does not affect
    ''' calendars already loaded.
    ''' </summary>
    Public Property Lecture_Seule() As Boolean
        Get
            Return _blnLectureSeule
        End Get
        Set(ByVal value As Boolean)
            _blnLectureSeule = value
        End Set
    End Property

    ''' <summary>
    ''' Read by most methods to choose between _oGestionCalendrier and the per-resource
    ''' dictionaries, so it must match the mode that Initialiser used to load the calendars.
    ''' </summary>
    Public Property Calendrier_Unique() As Boolean
        Get
            Return _blnCalendrierUnique
        End Get
        Set(ByVal value As Boolean)
            _blnCalendrierUnique = value
        End Set
    End Property

    ''' <summary>
    ''' Calendar code loaded by Initialiser in single mode; Copie_Dates also passes it to
    ''' get_Calendrier.
    ''' </summary>
    Public Property Code_Calendrier_Unique() As String
        Get
            Return _strCodeCalendrierUnique
        End Get
        Set(ByVal value As String)
            _strCodeCalendrierUnique = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and returned here.
    ''' </summary>
    Public Property EchelleDeTemps() As Boolean
        Get
            Return _blnEchelleDeTemps
        End Get
        Set(ByVal value As Boolean)
            _blnEchelleDeTemps = value
        End Set
    End Property

    Public ReadOnly Property CurrentCopyType() As CalreVo.Controls.eDataGridViewTypeSelection
        Get
            Return _CurrentCopieType
        End Get
    End Property

    ''' <summary>
    ''' Returns the live internal list, which the next Debute_* call or Efface_Copie_EnCours clears.
    ''' </summary>
    Public ReadOnly Property CurrentCopyWeeks() As List(Of sCopieSemaine)
        Get
            Return _CurrentCopieSemaines
        End Get

    End Property

    Public ReadOnly Property CurrentCopyDays() As List(Of sCopieSemaine)
        Get
            Return _CurrentCopieJours
        End Get

    End Property

    Public ReadOnly Property CurrentCopyCalendar() As String
        Get
            Return _CurrentCopieCalendrier
        End Get

    End Property

    Public ReadOnly Property CurrentCopyDates() As List(Of Date)
        Get
            Return _CurrentCopieDates
        End Get

    End Property

    'Initialiser les données, sur une base de tous les calendriers
    Public Sub Initialiser()
        ' In multi mode a second call only adds resources not yet present, because
        ' f_Charger_Calendriers skips keys already in the dictionary.
        If _blnCalendrierUnique = True Then
            f_Charger_Calendrier()
        Else
            f_Charger_Calendriers()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the table schema first, then fills one row per week of p_Annee. It returns False if
    ''' either step fails, in which case DataSource may be only partly built.
    ''' </summary>
    Public Function Charger(ByVal p_Annee As Integer) As Boolean
        If f_Efface_DataTable() = True Then
            If _blnCalendrierUnique = True Then
                If f_Remplit_DataTable_Unique(p_Annee) = False Then Return False
            Else
                If f_Remplit_DataTable(p_Annee) = False Then Return False
            End If
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' p_Code is compared with the resource codes given to SetfiltreMachines; True means the
    ''' resource is hidden.
    ''' </summary>
    Public Function RessourceFiltrer(ByVal p_Code As String) As Boolean
        If _blnFiltreMachine = True Then
            ' S'il existe un filtre machines actif
            If _lstFiltreMachine.Contains(p_Code) = False Then
                ' Si la machine passée en paramètre ne fait pas partie de la liste des machines du filtre actif, il faut retourner True
                Return True
            Else
                ' Si la machine passée en paramètre fait partie de la liste des machines du filtre actif, alors il ne faut pas la filtrer
                Return False
            End If
        Else
            ' Si aucun filtre machine n'est actif, alors il ne faut filtrer aucune machine
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the annual week-type code of p_Annee, or an empty string when the year has no
    ''' record. In multi mode p_strCodeCal is a calendar code resolved to a resource through the
    ''' index, and a blank code returns at once.
    ''' </summary>
    Public Function getCodeSemaineAnnuelle(ByVal p_strCodeCal As String, ByVal p_Annee As Integer) As String
        Dim strCL As String
        Dim strCode As String = String.Empty

        'Chercher la semaine annuelle dans le calendrier unique
        If _blnCalendrierUnique = True Then
            If _oGestionCalendrier.Annees.SetAnneeCourante(p_Annee) = True Then
                strCode = _oGestionCalendrier.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE
            End If
        Else
            If p_strCodeCal.Trim.Length = 0 Then Return String.Empty
            ' The indexer needs the calendar code to be indexed: an unknown non-blank code raises
            ' KeyNotFoundException instead of returning an empty string.
            strCL = _olstIndexCalendrier(p_strCodeCal)
            'Chercher la semaine annuelle dans les calendriers par ressource
            If _olstClaCalendrier.ContainsKey(strCL) = True Then
                If _olstClaCalendrier(strCL).Annees.SetAnneeCourante(p_Annee) = True Then
                    strCode = _olstClaCalendrier(strCL).Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE
                End If
            End If
        End If
        Return strCode

    End Function

    ''' <summary>
    ''' Same lookup as getCodeSemaineAnnuelle, but returns the label of the annual week type.
    ''' </summary>
    Public Function getLibSemaineAnnuelle(ByVal p_strCodeCal As String, ByVal p_Annee As Integer) As String
        Dim strCL As String
        Dim strLibelle As String = String.Empty
        'Chercher la semaine annuelle dans le calendrier unique
        If _blnCalendrierUnique = True Then
            If _oGestionCalendrier.Annees.SetAnneeCourante(p_Annee) = True Then
                ' In single mode a year record whose week-type row is missing is repaired on read.
                ' "ST_24H" is written as its annual code, validated and saved before the label is
                ' read, so this getter can change stored data.
                If _oGestionCalendrier.Annees.Enregistrement.SEMAINE_TYPERow Is Nothing Then
                    _oGestionCalendrier.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE = "ST_24H" ' Pour 4D
                    If _oGestionCalendrier.Annees.Valider = True Then
                        _oGestionCalendrier.Annees.Enregistrer()

                    End If
                End If
                strLibelle = _oGestionCalendrier.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
            End If
        Else
            'Chercher la semaine annuelle dans les calendriers par ressource
            strCL = _olstIndexCalendrier(p_strCodeCal)
            ' There is no blank-code check before the index lookup just above, so the calendar
            ' code must already be indexed.
            If _olstClaCalendrier.ContainsKey(strCL) = True Then
                If _olstClaCalendrier(strCL).Annees.SetAnneeCourante(p_Annee) = True Then
                    strLibelle = _olstClaCalendrier(strCL).Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
                End If
            End If
        End If
        Return strLibelle
    End Function

    ''' <summary>
    ''' Fills the hebdomadaire and exceptional week codes of the week starting p_dteDebut, using an
    ''' empty string for whichever is inactive. The by-ref outputs are left untouched when the
    ''' calendar or the week is not found, and the result is True on every path.
    ''' </summary>
    Public Function getStatutSemaine(ByVal p_strCal As String, ByVal p_dteDebut As Date, ByRef p_strCodeHedbo As String, ByRef p_strCodeExcep As String) As Boolean
        Dim claCal As claAppGestionCalendrier
        Dim blnTMP As Boolean = True

        'Chercher la semaine dans le calendrier
        claCal = get_Calendrier(p_strCal)
        If claCal Is Nothing = False Then
            If claCal.Semaines.Find(p_dteDebut) = True Then
                blnTMP = True
                If claCal.Semaines.SemaineHebdomadaireActive = True Then
                    p_strCodeHedbo = claCal.Semaines.CodeSemaineHebdomadaire
                Else
                    p_strCodeHedbo = String.Empty
                End If
                If claCal.Semaines.SemaineExceptionnelleActive = True Then
                    p_strCodeExcep = claCal.Semaines.CodeSemaineExceptionnelle
                Else
                    p_strCodeExcep = String.Empty
                End If
            End If
        End If
        Return blnTMP

    End Function

    ''' <summary>
    ''' Returns a newly loaded, read-only copy of the hebdomadaire week type of the week at
    ''' p_dteDebut. It returns Nothing when there is no calendar, no week record or no active hebdo,
    ''' or when the load fails. The returned object stays loaded; nothing here unloads it.
    ''' </summary>
    Public Function getSemaineHebdo(ByVal p_strCal As String, ByVal p_dteDebut As Date) As claAppGestionSemaine
        Dim claSem As claAppGestionSemaine = Nothing
        Dim claCal As claAppGestionCalendrier

        'Chercher la semaine dans le calendrier
        claCal = get_Calendrier(p_strCal)
        If claCal Is Nothing = False Then
            If claCal.Semaines.Find(p_dteDebut) = True Then

                If claCal.Semaines.SemaineHebdomadaireActive = True Then
                    claSem = New claAppGestionSemaine(_oBag, _oPlanning)
                    claSem.Lecture_Seule = True
                    If claSem.Charger(claCal.Semaines.CodeSemaineHebdomadaire) = False Then
                        Return Nothing
                    End If
                End If
            End If
        End If
        Return claSem

    End Function

    ''' <summary>
    ''' The result of Charger is ignored, so an unknown code still returns an instance, just one
    ''' that is not loaded.
    ''' </summary>
    Public Function getSemaineType(ByVal p_strCode As String) As claAppGestionSemaine
        Dim claSem As New claAppGestionSemaine(_oBag, _oPlanning)

        claSem.Lecture_Seule = True
        claSem.Charger(p_strCode)

        Return claSem

    End Function

    ''' <summary>
    ''' As in getSemaineType, the instance is returned whether or not Charger succeeded.
    ''' </summary>
    Public Function getJourType(ByVal p_strCode As String) As claAppGestionJour
        Dim clajour As New claAppGestionJour(_oBag, _oPlanning)

        clajour.Lecture_Seule = True
        clajour.Charger(p_strCode)

        Return clajour

    End Function

    ''' <summary>
    ''' Loads the resource only long enough to read its label; the result is empty when the load
    ''' fails.
    ''' </summary>
    Public Function getLibRessource(ByVal p_strCode As String) As String
        Dim claRess As New claAppGestionRessource(_oBag, _oPlanning)
        Dim strTMP As String = String.Empty
        claRess.Lecture_Seule = True
        If claRess.Charger(p_strCode) = True Then
            strTMP = claRess.Enregistrement.LIB_RESSOURCE
        End If
        claRess.Decharger()
        Return strTMP
    End Function

    ''' <summary>
    ''' Builds a 16×16 swatch filled with a colour stored as an ARGB integer. A value whose alpha
    ''' byte is 0 is made opaque. For example, 16711680 (hex 00FF0000) has alpha 0, so it is drawn
    ''' with alpha 255 as solid red rather than as an invisible square. The brush and graphics are
    ''' disposed here; the bitmap goes to the caller.
    ''' </summary>
    Public Function f_Create_Image(ByVal p_intCouleur As Integer) As Image

        ' Création d'une image à partir de la couleur du colorBox
        Dim monImage As New Bitmap(16, 16)
        Dim colorImage As Color
        Dim g As Graphics = Graphics.FromImage(monImage)
        colorImage = Color.FromArgb(p_intCouleur)
        If colorImage.A = 0 Then colorImage = Color.FromArgb(255, colorImage)
        Dim Brosse As New SolidBrush(colorImage)

        g.FillRectangle(Brosse, New Rectangle(0, 0, monImage.Width, monImage.Height))
        Brosse.Dispose()
        g.Dispose()
        Return monImage

    End Function

    ''' <summary>
    ''' Delegates to the calendar; also returns False when the calendar code does not resolve.
    ''' </summary>
    Public Function Supprimer_Annee_Possible(ByVal p_strCodeCalendrier As String, _
                                             ByVal p_intAnnee As Integer) As Boolean

        Dim claCal As claAppGestionCalendrier

        claCal = get_Calendrier(p_strCodeCalendrier)
        If claCal Is Nothing = False Then
            Return claCal.Supprime_Annee_Possible(p_intAnnee)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same delegation as Supprimer_Annee_Possible, for adding a year.
    ''' </summary>
    Public Function Ajouter_Annee_Possible(ByVal p_strCodeCalendrier As String, _
                                           ByVal p_intAnnee As Integer) As Boolean

        Dim claCal As claAppGestionCalendrier

        claCal = get_Calendrier(p_strCodeCalendrier)
        If claCal Is Nothing = False Then
            Return claCal.Ajoute_Annee_Possible(p_intAnnee)
        End If
        Return False

    End Function

    ''' <summary>
    ''' Week types of category 1, sorted by ORDRE, read directly from the shared planning DataSet.
    ''' </summary>
    Public Function getListeSemaineType() As dsCalendrier.SEMAINE_TYPERow()
        Dim drSem() As dsCalendrier.SEMAINE_TYPERow

        drSem = _oPlanning.dsCalendrier.SEMAINE_TYPE.Select("CATEGORIE_SEMAINE_TYPE =1", "ORDRE")

        Return drSem
    End Function

    ''' <summary>
    ''' Day types of category 1, sorted by ORDRE, from the same shared DataSet.
    ''' </summary>
    Public Function getListeJourType() As dsCalendrier.JOUR_TYPERow()
        Dim drJourT() As dsCalendrier.JOUR_TYPERow

        drJourT = _oPlanning.dsCalendrier.JOUR_TYPE.Select("CATEGORIE_JOUR_TYPE =1", "ORDRE")

        Return drJourT

    End Function

    ''' <summary>
    ''' Resolves the week type shown for a week: the hebdo week type if one is active, otherwise the
    ''' annual type of the year. An active exceptional week then replaces only the code, so the
    ''' label stays that of the hebdo or annual type. The outputs are emptied when the year is
    ''' missing and left untouched when the calendar is unknown.
    ''' </summary>
    Public Sub get_Semaine_Calendrier(ByVal p_strCodeCal As String, ByVal p_intAnnee As Integer, _
                                        ByVal p_DateSem As Date, ByRef p_CodeSem As String, ByRef p_LibSem As String)

        Dim claCal As claAppGestionCalendrier

        claCal = get_Calendrier(p_strCodeCal)
        If claCal Is Nothing Then Exit Sub

        'Setter l'annee
        If claCal.Annees.SetAnneeCourante(p_intAnnee) = False Then
            p_CodeSem = String.Empty
            p_LibSem = String.Empty
        Else
            If claCal.Semaines.Find(p_DateSem) = True Then

                If claCal.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True Then
                    p_CodeSem = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.COD_SEMAINE_TYPE
                    p_LibSem = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.LIB_SEMAINE_TYPE
                Else
                    p_CodeSem = claCal.Annees.Enregistrement.SEMAINE_TYPERow.COD_SEMAINE_TYPE
                    p_LibSem = claCal.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
                End If

                If claCal.Semaines.SemaineExceptionnelleActive = True Then
                    p_CodeSem = claCal.Semaines.CodeSemaineExceptionnelle
                End If
            Else
                p_CodeSem = claCal.Annees.Enregistrement.SEMAINE_TYPERow.COD_SEMAINE_TYPE
                p_LibSem = claCal.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
            End If
        End If

    End Sub

    ''' <summary>
    ''' Overload for a single date: it takes the week-based year from get_YearOfDate and the week
    ''' start and day number from DateTimeTools, then delegates.
    ''' </summary>
    Public Sub get_Jour_Calendrier(ByVal p_strCodeCal As String, ByVal p_Date As Date, ByRef p_CodeJour As String, ByRef p_LibJour As String, ByRef p_TypeJour As String)
        Dim dtePremierJourSemaine As DateTime
        Dim intAnnee As Integer
        Dim intJourDeLaSemaine As Integer
        intAnnee = get_YearOfDate(p_Date)
        dtePremierJourSemaine = DateTimeTools.GetFirstDayOfWeek(p_Date)
        intJourDeLaSemaine = DateTimeTools.GetDayOfWeek(p_Date)
        get_Jour_Calendrier(p_strCodeCal, intAnnee, dtePremierJourSemaine, intJourDeLaSemaine, p_CodeJour, p_LibJour, p_TypeJour)
    End Sub

    Public Sub get_Jour_Calendrier(ByVal p_strCodeCal As String, ByVal p_intAnnee As Integer, _
                                    ByVal p_DateSem As Date, ByVal p_intNumJour As Integer, _
                                    ByRef p_CodeJour As String, ByRef p_LibJour As String, _
                                    ByRef p_TypeJour As String)
        Dim blnHoraireType As Boolean = False
        Dim claCal As claAppGestionCalendrier

        ' In single-calendar mode, the calendar named by p_strCodeCal is loaded as its own
        ' read-only instance instead of using _oGestionCalendrier. It is unloaded at the end
        ' of this method.
        If _blnCalendrierUnique = False Then
            claCal = get_Calendrier(p_strCodeCal)
        Else
            claCal = New claAppGestionCalendrier(_oBag, _oPlanning)
            claCal.Lecture_Seule = True
            If claCal.Charger(p_strCodeCal) = False Then Exit Sub
        End If

        If claCal Is Nothing Then Exit Sub
        'Setter l'annee *******
        If claCal.Annees.SetAnneeCourante(p_intAnnee) = False OrElse p_intNumJour = -1 Then
            ' A day number of -1, or a year without a record, yields three empty strings.
            p_CodeJour = String.Empty
            p_LibJour = String.Empty
            p_TypeJour = String.Empty

        Else
            ' Si on a un horaire type Annuel
            If CBool(claCal.Annees.Enregistrement.SEMAINE_TYPERow.Item("FLAG_J" & p_intNumJour & "_JOUR_TYPE_ACTIF")) = True Then
                ' Récupération du Jour Type Annuel
                ' Si on a un Jour Type Annuel 
                p_CodeJour = claCal.Annees.Enregistrement.SEMAINE_TYPERow.Item("J" & p_intNumJour & "_COD_JOUR_TYPE")
                ' Column and relation names are built from the day number. For day 3 the flags are
                ' FLAG_J3_JOUR_TYPE_ACTIF and FLAG_J3_HORAIRE_EXCEPTIONNEL_ACTIF, the code is
                ' J3_COD_JOUR_TYPE, and the label comes through the parent relation
                ' JOUR_TYPE_SEMAINE_TYPE_J3.
                p_LibJour = claCal.Annees.Enregistrement.SEMAINE_TYPERow.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & p_intNumJour)("LIB_JOUR_TYPE")
                p_TypeJour = "S"
            ElseIf CBool(claCal.Annees.Enregistrement.SEMAINE_TYPERow.Item("FLAG_J" & p_intNumJour & "_HORAIRE_EXCEPTIONNEL_ACTIF")) = True Then
                ' Si on a un Jour Type Exceptionnel Annuel 
                p_CodeJour = claCal.Annees.Enregistrement.SEMAINE_TYPERow.Item("J" & p_intNumJour & "_COD_JOUR_TYPE")
                p_LibJour = claCal.Annees.Enregistrement.SEMAINE_TYPERow.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & p_intNumJour)("LIB_JOUR_TYPE")
                p_TypeJour = "SH"
            Else
                'Jour_Type pour horaire 24h par defaut
                p_CodeJour = "JT_NT"
                ' When neither annual flag is set for the day, the annual layer falls back to
                ' JT_NT with its preloaded label and type S.
                p_LibJour = _oclaJourNT.LIB_JOUR_TYPE
                p_TypeJour = "S"
            End If

            ' Avec une exception ?
            If claCal.Semaines.Find(p_DateSem) = True Then

                ' Avec une Hebdo ?
                If claCal.Semaines.SemaineHebdomadaireActive = True Then
                    ' Si on a un Jour Type Hebdomadaire
                    If CBool(claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("FLAG_J" & p_intNumJour & "_JOUR_TYPE_ACTIF")) = True Then
                        p_CodeJour = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("J" & p_intNumJour & "_COD_JOUR_TYPE")
                        Dim drParent As DataRow = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & p_intNumJour)
                        If drParent IsNot Nothing Then
                            p_LibJour = drParent("LIB_JOUR_TYPE")
                        Else
                            ' A missing parent day-type row gives the label text "Internal error"
                            ' instead of an exception.
                            p_LibJour = "Internal error"
                        End If

                        p_TypeJour = "I"
                    ElseIf CBool(claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("FLAG_J" & p_intNumJour & "_HORAIRE_EXCEPTIONNEL_ACTIF")) = True Then
                        ' Si on a un Jour Type Exceptionnel Hebdomadaire
                        p_CodeJour = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("J" & p_intNumJour & "_COD_JOUR_TYPE")
                        Dim drParent As DataRow = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & p_intNumJour)
                        If drParent IsNot Nothing Then
                            p_LibJour = drParent("LIB_JOUR_TYPE")
                        Else
                            p_LibJour = "Internal error"
                        End If

                        p_TypeJour = "IH"
                    Else
                        'Jour_Type pour horaire 24h par defaut
                        If p_CodeJour <> "JT_NT" Then
                            ' An active hebdo week that leaves the day unset resets it to JT_NT
                            ' with type I, but only when the annual layer had produced another
                            ' code; an annual JT_NT keeps its type S.
                            p_CodeJour = "JT_NT"
                            p_LibJour = _oclaJourNT.LIB_JOUR_TYPE
                            p_TypeJour = "I"
                        End If
                    End If

                End If


                ' Avec une Exceptionnelle ?
                If claCal.Semaines.SemaineExceptionnelleActive = True Then
                    ' Si on a un Jour Type Exceptionnel
                    If CBool(claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.Item("FLAG_J" & p_intNumJour & "_JOUR_TYPE_ACTIF")) = True Then
                        ' An exceptional week that sets neither flag for this day leaves the hebdo
                        ' or annual result in place; unlike the hebdo layer, it never resets the
                        ' day to JT_NT.
                        p_CodeJour = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.Item("J" & p_intNumJour & "_COD_JOUR_TYPE")
                        Dim drParent As DataRow = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & p_intNumJour)
                        If drParent IsNot Nothing Then
                            p_LibJour = drParent("LIB_JOUR_TYPE")
                        Else
                            p_LibJour = "Internal error"
                        End If
                        p_TypeJour = "F"
                    ElseIf CBool(claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.Item("FLAG_J" & p_intNumJour & "_HORAIRE_EXCEPTIONNEL_ACTIF")) = True Then
                        ' Si on a un horaire exceptionnel dans la semaine exceptionnelle
                        p_CodeJour = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.Item("J" & p_intNumJour & "_COD_JOUR_TYPE")
                        Dim drParent As DataRow = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & p_intNumJour)
                        If drParent IsNot Nothing Then
                            p_LibJour = drParent("LIB_JOUR_TYPE")
                        Else
                            p_LibJour = "Internal error"
                        End If
                        p_TypeJour = "FH"
                    End If

                End If
            End If

        End If
        If _blnCalendrierUnique = True Then
            ' The instance loaded for single mode is released here; the early Exit Sub after a
            ' failed Charger returns before this point.
            claCal.Decharger()
        End If


    End Sub

    ''' <summary>
    ''' Lookup behind the edit and copy methods. In single mode it returns _oGestionCalendrier for
    ''' any code. In multi mode it resolves calendar code, then resource code, then calendar, and
    ''' returns Nothing for an unknown or blank code instead of throwing.
    ''' </summary>
    Private Function get_Calendrier(ByVal p_strCodeCal As String) As claAppGestionCalendrier
        Dim claTMP As claAppGestionCalendrier
        Dim strCL As String = String.Empty
        claTMP = Nothing

        If _blnCalendrierUnique = True Then
            claTMP = _oGestionCalendrier
        Else
            If _olstIndexCalendrier.ContainsKey(p_strCodeCal) = True Then
                strCL = _olstIndexCalendrier(p_strCodeCal)
            End If
            If strCL.Trim.Length > 0 Then
                If _olstClaCalendrier.ContainsKey(strCL) = True Then
                    claTMP = _olstClaCalendrier(strCL)
                End If

            End If
        End If
        Return claTMP

    End Function

    ''' <summary>
    ''' Loads the week type only long enough to read its label; the result is empty when the code
    ''' does not load.
    ''' </summary>
    Public Function get_Libelle_Semaine(ByVal p_strCodeSemaine As String) As String
        Dim claSem As New claAppGestionSemaine(_oBag, _oPlanning)
        Dim strLibSem As String = String.Empty
        claSem.Lecture_Seule = True
        If claSem.Charger(p_strCodeSemaine) = True Then
            strLibSem = claSem.Enregistrement.LIB_SEMAINE_TYPE
        End If
        claSem.Decharger()
        Return strLibSem
    End Function

    ''' <summary>
    ''' Loads the day type only long enough to read its label; the result is empty when the code
    ''' does not load.
    ''' </summary>
    Public Function get_Libelle_Jour(ByVal p_strCodeJour As String) As String
        Dim claJour As New claAppGestionJour(_oBag, _oPlanning)
        Dim strLibJour As String = String.Empty
        claJour.Lecture_Seule = True
        If claJour.Charger(p_strCodeJour) = True Then
            strLibJour = claJour.LIB_JOUR_TYPE
        End If
        claJour.Decharger()
        Return strLibJour
    End Function

    ''' <summary>
    ''' In single mode the resource is found by searching the current RESSOURCE rows for the
    ''' calendar code, quoted by SqlTools.PrepareString, and the first match is taken. In multi mode
    ''' it comes from the index, so only calendars that loaded successfully are found.
    ''' </summary>
    Public Function get_Code_Ressource_Calendrier(ByVal p_CodeCalendrier As String) As String
        Dim drRes() As dsRessource0.RESSOURCERow
        Dim strCodeRes As String = String.Empty
        If _blnCalendrierUnique = True Then
            drRes = _oPlanning.dsRessource.RESSOURCE.Select("COD_CALENDRIER = " & SqlTools.PrepareString(p_CodeCalendrier), "", DataViewRowState.CurrentRows)
            If drRes.Length > 0 Then strCodeRes = drRes(0).COD_RESSOURCE
        Else
            If _olstIndexCalendrier.ContainsKey(p_CodeCalendrier) = True Then
                strCodeRes = _olstIndexCalendrier.Item(p_CodeCalendrier)
            End If
        End If
        Return strCodeRes
    End Function

    ''' <summary>
    ''' Always searches the RESSOURCE table, whatever the mode; the first current resource using
    ''' this calendar supplies the label.
    ''' </summary>
    Public Function get_Lib_Ressource_Calendrier(ByVal p_CodeCalendrier As String) As String
        Dim drRes() As dsRessource0.RESSOURCERow
        drRes = _oPlanning.dsRessource.RESSOURCE.Select("COD_CALENDRIER = " & SqlTools.PrepareString(p_CodeCalendrier), "", DataViewRowState.CurrentRows)
        If drRes.Length > 0 Then Return drRes(0).LIB_RESSOURCE
        Return String.Empty
    End Function

    ''' <summary>
    ''' Lookup from resource to calendar: the resource is loaded read-only to read COD_CALENDRIER,
    ''' and the result is empty when the load fails.
    ''' </summary>
    Public Function get_Calendrier_Ressource(ByVal p_strCodeRessource As String) _
                                                                            As String
        Dim claRess As New claAppGestionRessource(_oBag, _oPlanning)
        Dim strCodeCal As String
        claRess.Lecture_Seule = True
        If claRess.Charger(p_strCodeRessource) = True Then
            strCodeCal = claRess.Enregistrement.COD_CALENDRIER
        Else
            strCodeCal = String.Empty
        End If
        claRess.Decharger()

        Return strCodeCal
    End Function

    ''' <summary>
    ''' Returns the year that a date's week belongs to, which can differ from the calendar year only
    ''' in January and December. A January date earlier than the start of that year's first week
    ''' belongs to the previous year. A December date on or after the start of the next year's first
    ''' week belongs to the next year. For example, if the next year's first week starts on 30
    ''' December, then 31 December gives the next year and 29 December keeps its own year.
    ''' </summary>
    Public Shared Function get_YearOfDate(ByVal p_Date As DateTime) As Integer
        Dim intAnneeSemaine = p_Date.Year
        Dim dtePremierJourSemaine As DateTime
        If p_Date.Month = 1 Then
            dtePremierJourSemaine = DateTimeTools.GetFirstDayOfFirstWeek(intAnneeSemaine)
            'Si l'annee en cours n'a pas de premiere semaine, c'est la derniere semaine de l'annee derniere
            If dtePremierJourSemaine > p_Date Then intAnneeSemaine = intAnneeSemaine - 1
        ElseIf p_Date.Month = 12 Then
            'Si l'annee suivante a un jour dans cette semaine, c'est la premiere semaine de l'annee suivante
            dtePremierJourSemaine = DateTimeTools.GetFirstDayOfFirstWeek(intAnneeSemaine + 1)
            If dtePremierJourSemaine <= p_Date Then intAnneeSemaine = intAnneeSemaine + 1
        End If
        Return intAnneeSemaine
    End Function

    ''' <summary>
    ''' A blank calendar code counts as success with nothing done; an unresolved code gives Nothing,
    ''' which the overload also treats as success.
    ''' </summary>
    Public Function set_Semaine_Hebdomadaire(ByVal p_Cal As String, ByVal p_Date As Date, ByVal p_CodeSem As String) As Boolean
        Dim claCal As claAppGestionCalendrier

        If p_Cal.Trim.Length > 0 Then
            claCal = get_Calendrier(p_Cal)

            Return set_Semaine_Hebdomadaire(claCal, p_Date, p_CodeSem)
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Sets the hebdo week type of the week containing p_Date and creates the week record if
    ''' needed. The year comes from the calendar's GetCalendarYear and must already exist. The week
    ''' is validated and saved first, then the calendar, and False is returned at the first step
    ''' that fails. A calendar that is not loaded is skipped and True is returned.
    ''' </summary>
    Public Function set_Semaine_Hebdomadaire(ByRef p_claCal As claAppGestionCalendrier, ByVal p_Date As Date, ByVal p_CodeSem As String) As Boolean
        Dim intAnnee As Integer
        Dim blnEffacement As Boolean = False
        If p_claCal IsNot Nothing AndAlso p_claCal.EstCharger = True Then

            If p_claCal Is Nothing = True Then Return False '"Calendrier introuvable"

            'Setter l'annee
            intAnnee = p_claCal.GetCalendarYear(p_Date)
            If p_claCal.Annees.SetAnneeCourante(intAnnee) = False Then Return False '"Annee introuvable"

            'Setter la semaine
            If p_claCal.Semaines.Find(p_Date) = False Then
                If blnEffacement = True Then Return True
                If p_claCal.Semaines.Ajouter(p_claCal.CodeCalendrier, p_Date) = False Then Return False '"Impossible de créer la semaine"
            Else
                If blnEffacement = True Then
                    p_claCal.Semaines.CodeSemaineHebdomadaire = String.Empty
                    If p_claCal.Semaines.Est_Vide() = True Then
                        p_claCal.Semaines.Supprimer()
                    End If
                    Return True
                End If
            End If
            p_claCal.Semaines.CodeSemaineHebdomadaire = p_CodeSem
            If p_claCal.Semaines.Valider = True Then
                p_claCal.Semaines.Enregistrer()
            Else
                Return False '"Impossible de créer la semaine"
            End If

            'Valider le calendrier
            If p_claCal.Valider() = True Then
                p_claCal.Enregistrer()
            Else
                Return False '"Impossible d'enregistrer le calendrier"
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets the annual week type of p_intAnnee and creates the year record when SetAnneeCourante
    ''' finds none. The code is written into Annees.Enregistrement right after Ajouter, so Ajouter
    ''' must leave the new record current. A blank week code or an unknown calendar returns False.
    ''' </summary>
    Public Function set_Semaine_Annuelle(ByVal p_strCodeCal As String, ByVal p_intAnnee As Integer, _
                                ByVal w_CodeSem As String) As Boolean

        Dim claCal As claAppGestionCalendrier

        claCal = get_Calendrier(p_strCodeCal)
        If claCal Is Nothing = True Then Return False '"Calendrier introuvable"
        If w_CodeSem.Trim.Length = 0 Then Return False '"Semaine requise"
        'Setter l'annee
        If claCal.Annees.SetAnneeCourante(p_intAnnee) = False Then
            If claCal.Annees.Ajouter(p_strCodeCal, p_intAnnee) = False Then Return False '"Impossible de créer l'année"
        Else
            If w_CodeSem.Trim.Length = 0 AndAlso _
                claCal.Supprime_Annee_Possible(p_intAnnee) = False Then Return False
        End If
        claCal.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE = w_CodeSem
        'Valider le calendrier
        If claCal.Valider = True Then
            claCal.Enregistrer()
        Else
            Return False '"Impossible d'enregistrer le calendrier"
        End If


        Return True
    End Function

    ''' <summary>
    ''' Assigns a specific day schedule to one day of a week through the exceptional week, which is
    ''' created if absent. The chosen day type is reused as is only if it already belongs to this
    ''' calendar for that exact date. Otherwise it is copied into a new exceptional day type, and
    ''' that new code is assigned. The exceptional week is removed again if it ends up empty.
    ''' </summary>
    Public Function set_Horaire_Type(ByVal p_strCodeCalendrier As String, ByVal p_dteDateSemaine As DateTime, ByVal p_IntNumJour As Integer, ByVal p_strCodeJour As String) As Boolean

        Dim claCal As claAppGestionCalendrier
        Dim strCodeExcep As String
        Dim claJour As claAppGestionJour

        claCal = get_Calendrier(p_strCodeCalendrier)
        If claCal Is Nothing = False Then
            'Setter la semaine
            If claCal.Semaines.Find(p_dteDateSemaine) = False Then
                If claCal.Semaines.Ajouter(p_strCodeCalendrier, p_dteDateSemaine) = False Then Return False '"Impossible de créer la semaine"
            End If

            'Ajouter la semaine exceptionnelle au besoin
            If claCal.Semaines.SemaineExceptionnelleActive = False AndAlso claCal.Semaines.Ajoute_Semaine_Exceptionnelle = False Then Return False '"Impossible de créer la semaine exceptionnelle"

            'Avoir la semaine exceptionnelle
            strCodeExcep = claCal.Semaines.CodeSemaineExceptionnelle

            ' The reuse test: the code must start with the calendar code, and
            ' claAppGestionJour.GetDateJour must return the week start plus (day − 1). For day 3
            ' of a week starting on the 6th, that date is the 8th. Any other code leads to a copy.
            If p_strCodeJour.StartsWith(p_strCodeCalendrier) = False OrElse _
                                            DateTime.Compare(claAppGestionJour.GetDateJour(p_strCodeJour), _
                                                                p_dteDateSemaine.AddDays(p_IntNumJour - 1)) <> 0 _
                                            Then
                'Si le jour type choisi ne correspond pas à celui déjà affecté

                'Recoppier le jour type choisi
                Dim claJourModele As New claAppGestionJour(_oBag, _oPlanning)
                claJourModele.Lecture_Seule = True
                claJour = New claAppGestionJour(_oBag, _oPlanning)
                If claJourModele.Charger(p_strCodeJour) = False Then Return False '"Impossible de charger le jour type sélectionné"

                ' The new day is attached to the exceptional week code and day number as an
                ' exceptional day type. Copie fills it from the model, and on success its
                ' deletable flag is taken from the model.
                claJour.Ajouter(String.Empty, strCodeExcep, p_IntNumJour, eJourType.Exceptionnel)
                If claJour.Copie(claJourModele, False, True) = True Then
                    claJour.EST_SUPPRIMABLE = claJourModele.Enregistrement.FLAG_SUPPRIMABLE
                End If
                If claJour.Valider = True Then
                    'Enregistrer le jour exceptionnel
                    claJour.Enregistrer()
                    ' From here on the parameter holds the copy's code, which is what Definit_Jour
                    ' stores below.
                    p_strCodeJour = claJour.CODE_JOUR_TYPE
                Else
                    Return False
                End If
                claJourModele.Decharger()
                claJour.Decharger()
            Else
                ' The existing day type is loaded only to check that it exists; the method returns
                ' False if it does not.
                Dim claJour2 As New claAppGestionJour(_oBag, _oPlanning)
                claJour2.Lecture_Seule = True
                If claJour2.Charger(p_strCodeJour) = False Then Return False '"Impossible de charger le jour type sélectionné"
                claJour2.Decharger()
                claJour2 = Nothing
            End If

            'Enregistrer la semaine
            claCal.Semaines.Definit_Jour(p_IntNumJour, False, p_strCodeJour)
            If claCal.Semaines.Valider = True Then
                claCal.Semaines.Enregistrer()
            Else
                Return False '"Impossible de créer la semaine"
            End If


            ' The empty-week check runs only after the week has been saved; the save that follows
            ' it is attempted, but a failed validation there is not reported.
            If claCal.Semaines.Exceptionnelle_Est_Vide = True Then
                claCal.Semaines.Supprimer_Exceptionnelle()
                If claCal.Semaines.Valider() = True Then
                    claCal.Semaines.Enregistrer()
                End If
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Resolves the calendar and delegates to the overload below; returns False when the calendar
    ''' is unknown.
    ''' </summary>
    Public Function set_Jour_Type(ByVal p_strCodeCalendrier As String, ByVal p_dteDateSemaine As DateTime, ByVal p_IntNumJour As Integer, ByVal p_strCodeJour As String, Optional ByVal p_blnAffecteFerie As Boolean = True, Optional ByVal p_blnForce As Boolean = False) As Boolean
        Dim claCal As claAppGestionCalendrier
        Dim strTMP As String = String.Empty
        Dim blnTMP As Boolean = False
        Dim blnJourTypeChange As Boolean = True

        claCal = get_Calendrier(p_strCodeCalendrier)
        If claCal IsNot Nothing Then
            Return set_Jour_Type(claCal, p_dteDateSemaine, p_IntNumJour, p_strCodeJour, p_blnAffecteFerie, p_blnForce)
        End If

        Return False
    End Function
    ''' <summary>
    ''' Assigns day type p_strCodeJour to day p_IntNumJour of the week starting p_dteDateSemaine,
    ''' storing it in that week's exceptional week. The year, taken from get_YearOfDate, must exist;
    ''' the week record is created and saved if missing. An empty code with no exceptional week
    ''' returns True at once, since there is nothing to clear.
    ''' </summary>
    Public Function set_Jour_Type(ByRef p_Cal As claAppGestionCalendrier, ByVal p_dteDateSemaine As DateTime, ByVal p_IntNumJour As Integer, ByVal p_strCodeJour As String, Optional ByVal p_blnAffecteFerie As Boolean = True, Optional ByVal p_blnForce As Boolean = False) As Boolean
        Dim strTMP As String = String.Empty
        Dim blnTMP As Boolean = False
        Dim blnJourTypeChange As Boolean = True
        If p_Cal IsNot Nothing Then
            'Setter l'annee
            If p_Cal.Annees.SetAnneeCourante(get_YearOfDate(p_dteDateSemaine)) = False Then Return False '"Annee introuvable"

            'Setter la semaine
            If p_Cal.Semaines.Find(p_dteDateSemaine) = False Then
                If p_Cal.Semaines.Ajouter(p_Cal.CodeCalendrier, p_dteDateSemaine) = False Then Return False '"Impossible de créer la semaine"
                If p_Cal.Semaines.Valider = False Then Return False
                p_Cal.Semaines.Enregistrer()
            End If

            'Ajouter la semaine exceptionnelle au besoin
            If p_Cal.Semaines.SemaineExceptionnelleActive = False Then
                If p_strCodeJour.Trim.Length = 0 Then Return True
                If p_Cal.Semaines.Ajoute_Semaine_Exceptionnelle = False Then Return False '"Impossible de créer la semaine exceptionnelle"
            End If

            ' When p_blnAffecteFerie is False, a day already holding JT_FERIE is protected:
            ' blnJourTypeChange becomes False and the day is left alone, though the week is still
            ' saved below.
            If p_blnAffecteFerie = False AndAlso p_Cal.Semaines.Est_Jour_Definit(p_IntNumJour, strTMP, blnTMP, False) AndAlso strTMP = "JT_FERIE" Then blnJourTypeChange = False
            'Enregistrer la semaine
            If blnJourTypeChange = True Then
                ' An undefined day is written only when p_blnForce is set, or when the day type
                ' the calendar currently computes for that date (getJourType with an empty cache
                ' list) differs from the requested one. This way, assigning the type the day
                ' already shows adds no exceptional entry. A day that is already defined is always
                ' overwritten.
                If p_Cal.Semaines.Est_Jour_Definit(p_IntNumJour, strTMP, blnTMP, False) = False Then
                    If p_blnForce = True OrElse p_Cal.getJourType(p_Cal.Semaines.Enregistrement.DATE_DEBUT_SEMAINE.AddDays(p_IntNumJour - 1), New SortedList(Of String, claAppGestionSemaine)) <> p_strCodeJour Then
                        p_Cal.Semaines.Definit_Jour(p_IntNumJour, True, p_strCodeJour)
                    End If
                Else
                    p_Cal.Semaines.Definit_Jour(p_IntNumJour, True, p_strCodeJour)
                End If
            End If
            If p_Cal.Semaines.Valider = True Then
                p_Cal.Semaines.Enregistrer()
            Else
                Return False '"Impossible de créer la semaine"
            End If


            ' An exceptional week left without any day is removed; a failed validation of that
            ' removal is not reported.
            If p_Cal.Semaines.Exceptionnelle_Est_Vide = True Then
                p_Cal.Semaines.Supprimer_Exceptionnelle()
                If p_Cal.Semaines.Valider() = True Then
                    p_Cal.Semaines.Enregistrer()
                End If
            End If

        End If


        Return True
    End Function

    ''' <summary>
    ''' Marks or unmarks a date as a holiday (JT_FERIE) in the exceptional week of its week. The day
    ''' number is the date's offset from the week start plus one, so a date two days after the week
    ''' start is day 3. Unmarking clears the day only when it currently holds JT_FERIE, leaving
    ''' other exceptional day types untouched.
    ''' </summary>
    Public Function set_Ferie(ByVal p_strCodeCalendrier As String, ByVal p_dteDateJour As DateTime, ByVal p_Active As Boolean) As Boolean

        Dim strTMP As String = String.Empty
        Dim blnTMP As Boolean = False
        Dim dtePremierJourSemaine As DateTime = DateTimeTools.GetFirstDayOfWeek(p_dteDateJour)
        Dim intNuméroJour As Integer = DateDiff(Microsoft.VisualBasic.DateInterval.Day, dtePremierJourSemaine, p_dteDateJour, Microsoft.VisualBasic.FirstDayOfWeek.Monday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) + 1
        Dim claCal As claAppGestionCalendrier

        claCal = get_Calendrier(p_strCodeCalendrier)

        'Setter l'annee
        If claCal IsNot Nothing AndAlso claCal.Annees.SetAnneeCourante(get_YearOfDate(dtePremierJourSemaine)) = False Then Return False '"Annee introuvable"

        ' When the calendar code does not resolve, nothing happens and True is returned.
        If claCal Is Nothing = False Then

            'Setter la semaine
            If claCal.Semaines.Find(dtePremierJourSemaine) = False Then
                If claCal.Semaines.Ajouter(p_strCodeCalendrier, dtePremierJourSemaine) = False Then Return False '"Impossible de créer la semaine"
                If claCal.Semaines.Valider = False Then Return False
                claCal.Semaines.Enregistrer()
            End If

            'Ajouter la semaine exceptionnelle au besoin
            If claCal.Semaines.SemaineExceptionnelleActive = False Then
                If claCal.Semaines.Ajoute_Semaine_Exceptionnelle = False Then Return False '"Impossible de créer la semaine exceptionnelle"
            End If

            'Enregistrer la semaine
            If p_Active = True Then
                claCal.Semaines.Definit_Jour(intNuméroJour, True, "JT_FERIE")
            Else
                If claCal.Semaines.Est_Jour_Definit(intNuméroJour, strTMP, blnTMP, False) = True Then
                    If strTMP = "JT_FERIE" Then
                        claCal.Semaines.Definit_Jour(intNuméroJour, True, String.Empty)
                    End If
                End If
            End If
            If claCal.Semaines.Valider = True Then
                claCal.Semaines.Enregistrer()
            Else
                Return False '"Impossible de créer la semaine"
            End If


            If claCal.Semaines.Exceptionnelle_Est_Vide = True Then
                claCal.Semaines.Supprimer_Exceptionnelle()
                If claCal.Semaines.Valider() = True Then
                    claCal.Semaines.Enregistrer()
                End If
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Clears the hebdo week type of the week at p_Date and deletes the week record if nothing else
    ''' remains in it. No Valider or Enregistrer is called here, so the change stays in the calendar
    ''' object until another call or Dispose saves it.
    ''' </summary>
    Public Sub Efface_Semaine_Hebdomadaire(ByVal p_Cal As String, ByVal p_Date As Date)
        If p_Cal.Trim.Length > 0 Then
            Dim claCal As claAppGestionCalendrier = get_Calendrier(p_Cal)

            If claCal Is Nothing = True Then Exit Sub '"Calendrier introuvable"

            'Setter la semaine
            If claCal.Semaines.Find(p_Date) = True Then
                claCal.Semaines.CodeSemaineHebdomadaire = String.Empty
                If claCal.Semaines.Est_Vide() = True Then claCal.Semaines.Supprimer()
            End If
        End If

    End Sub
    ''' <summary>
    ''' A blank code is ignored; an unresolved code reaches the overload as Nothing, and the
    ''' overload skips it.
    ''' </summary>
    Public Sub Efface_Semaine(ByVal p_Cal As String, ByVal p_Date As Date)
        If p_Cal.Trim.Length > 0 Then
            Dim claCal As claAppGestionCalendrier = get_Calendrier(p_Cal)
            Efface_Semaine(claCal, p_Date)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the whole week record, hebdo and exceptional content alike, then validates and saves
    ''' the calendar. The calendar is saved even when the week was not found.
    ''' </summary>
    Public Sub Efface_Semaine(ByRef p_claCal As claAppGestionCalendrier, ByVal p_Date As Date)
        If p_claCal IsNot Nothing AndAlso p_claCal.EstCharger = True Then

            If p_claCal Is Nothing = True Then Exit Sub '"Calendrier introuvable"

            'Setter la semaine
            If p_claCal.Semaines.Find(p_Date) = True Then p_claCal.Semaines.Supprimer()

            'Valider le calendrier
            If p_claCal.Valider() = True Then
                p_claCal.Enregistrer()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes every week record of p_intAnnee, then its year record. Weeks are visited by stepping
    ''' 7 days from the first day of the year's first week up to, but not including, the first day
    ''' of the next year's first week. If those dates are 364 days apart, 52 week starts are tried.
    ''' A missing year returns True, and nothing here saves the calendar.
    ''' </summary>
    Public Function Efface_Semaine_Annuelle(ByVal p_strCodeCal As String, _
                                            ByVal p_intAnnee As Integer) As Boolean

        Dim claCal As claAppGestionCalendrier
        Dim dtePremierJourAnnee As DateTime
        Dim dtePremierJourAnneeSuivante As DateTime

        claCal = get_Calendrier(p_strCodeCal)
        If claCal Is Nothing = True Then Return False

        If claCal.Annees.SetAnneeCourante(p_intAnnee) = False Then Return True

        dtePremierJourAnnee = DateTimeTools.GetFirstDayOfFirstWeek(p_intAnnee)
        dtePremierJourAnneeSuivante = DateTimeTools.GetFirstDayOfFirstWeek(p_intAnnee + 1)
        Do
            If claCal.Semaines.Find(dtePremierJourAnnee) Then
                claCal.Semaines.Supprimer()
            End If
            dtePremierJourAnnee = dtePremierJourAnnee.AddDays(7)
        Loop While dtePremierJourAnnee < dtePremierJourAnneeSuivante
        ' The year record goes last, after its weeks.
        claCal.Annees.Supprimer()
        Return True
    End Function

    ''' <summary>
    ''' Clears the week starting w_dteDate in every calendar of the multi-resource index, according
    ''' to the parts selected in p_Options. When exceptional days, hebdo and holidays are all
    ''' selected, the week record is deleted outright. Otherwise each selected part is cleared in
    ''' place and the week is stored with Enregistrer.
    ''' </summary>
    Public Sub Efface_Contenu(ByVal w_dteDate As Date, ByVal p_Options As sOptionsCopie)
        Dim strJour As String
        Dim strCode As String
        Dim blnFerie As Boolean
        ' In single mode Initialiser leaves the index empty, so this loop clears nothing there.
        For Each strCode In _olstIndexCalendrier.Values
            'Setter la semaine
            If _olstClaCalendrier(strCode).Semaines.Find(w_dteDate) = True Then
                If p_Options.blnJoursExceptionnels AndAlso p_Options.blnSemaineHebdo AndAlso p_Options.blnJoursFeries Then
                    _olstClaCalendrier(strCode).Semaines.Supprimer()
                Else
                    ' Clearing exceptional days while keeping holidays: if the week contains
                    ' JT_FERIE, only days coded JT_FERIE with the holiday flag remain, and the
                    ' exceptional week is dropped if nothing is left. If the week has no JT_FERIE,
                    ' or holidays are being cleared too, the exceptional week is removed whole.
                    If p_Options.blnJoursExceptionnels = True Then
                        If p_Options.blnJoursFeries = False Then      'Enlever Jours Feries
                            If _olstClaCalendrier(strCode).Semaines.ContientJour("JT_FERIE") = True Then
                                For intNumJour As Integer = 1 To 7
                                    strJour = String.Empty
                                    If _olstClaCalendrier(strCode).Semaines.Est_Jour_Definit(intNumJour, strJour, blnFerie, False) = True Then
                                        If blnFerie = True Then
                                            If strJour <> "JT_FERIE" Then _olstClaCalendrier(strCode).Semaines.Definit_Jour(intNumJour, False, String.Empty)
                                        Else
                                            _olstClaCalendrier(strCode).Semaines.Definit_Jour(intNumJour, False, String.Empty)
                                        End If
                                    End If
                                Next
                                'Si SEMAINE_EXCEPTIONNELLE ne contient plus de Jour -> la supprimer
                                If _olstClaCalendrier(strCode).Semaines.Exceptionnelle_Est_Vide = True Then
                                    _olstClaCalendrier(strCode).Semaines.Supprimer_Exceptionnelle()
                                End If
                            Else
                                _olstClaCalendrier(strCode).Semaines.Supprimer_Exceptionnelle()
                            End If
                        Else
                            _olstClaCalendrier(strCode).Semaines.Supprimer_Exceptionnelle()
                        End If
                    End If
                    ' Puis la hebdo
                    If p_Options.blnSemaineHebdo = True Then
                        ' The hebdo week type is cleared by writing the flag and code directly on
                        ' the record rather than through CodeSemaineHebdomadaire.
                        _olstClaCalendrier(strCode).Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = False
                        _olstClaCalendrier(strCode).Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO = String.Empty
                    End If
                    ' Holiday clearing removes only days that are both holiday-flagged and coded
                    ' JT_FERIE, then drops the exceptional week if it became empty.
                    If p_Options.blnJoursFeries = True Then
                        Dim intJour As Integer
                        For intJour = 1 To 7
                            strJour = String.Empty
                            If _olstClaCalendrier(strCode).Semaines.Est_Jour_Definit(intJour, strJour, blnFerie, False) = True Then
                                If blnFerie = True AndAlso strJour = "JT_FERIE" Then
                                    _olstClaCalendrier(strCode).Semaines.Definit_Jour(intJour, False, String.Empty)
                                End If
                            End If
                        Next
                        If _olstClaCalendrier(strCode).Semaines.Exceptionnelle_Est_Vide = True Then
                            _olstClaCalendrier(strCode).Semaines.Supprimer_Exceptionnelle()
                        End If
                    End If


                    'Valider la semaine
                    _olstClaCalendrier(strCode).Semaines.Enregistrer()
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Clears a whole year of one calendar. When the annual option is set and
    ''' Supprime_Annee_Possible agrees, the year record and all its week records are deleted.
    ''' Otherwise each week record of the year is cleaned in place according to the hebdo,
    ''' exceptional-day and holiday options, saved, and deleted if it ended up empty.
    ''' </summary>
    Public Sub Efface_Contenu(ByVal p_strCodeCal As String, _
                             ByVal p_intAnnee As Integer, ByVal p_Options As sOptionsCopie)

        Dim claCal As claAppGestionCalendrier
        Dim dtePremierJourAnnee As DateTime
        Dim dtePremierJourAnneeSuivante As DateTime
        Dim strJour As String
        Dim intJour As Integer
        Dim blnFerie As Boolean

        claCal = get_Calendrier(p_strCodeCal)
        If claCal Is Nothing = True Then Exit Sub

        dtePremierJourAnnee = DateTimeTools.GetFirstDayOfFirstWeek(p_intAnnee)
        dtePremierJourAnneeSuivante = DateTimeTools.GetFirstDayOfFirstWeek(p_intAnnee + 1)


        'Est-il possible de supprimer l'année ? 
        If p_Options.blnSemaineAnnuelle = True AndAlso _
            claCal.Supprime_Annee_Possible(p_intAnnee) = True Then
            'supprimer l'année et ses semaines
            claCal.Annees.SetAnneeCourante(p_intAnnee)
            claCal.Annees.Supprimer()

            ' Same 7-day walk as Efface_Semaine_Annuelle, from the first day of the year's first
            ' week to the first day of the next year's.
            Do
                If claCal.Semaines.Find(dtePremierJourAnnee) Then
                    claCal.Semaines.Supprimer()
                End If
                dtePremierJourAnnee = dtePremierJourAnnee.AddDays(7)
            Loop While dtePremierJourAnnee < dtePremierJourAnneeSuivante

            'On parcourt toutes les semaines
        Else
            dtePremierJourAnnee = DateTimeTools.GetFirstDayOfFirstWeek(p_intAnnee)
            Do
                'On essaie de trouver la semaines
                If claCal.Semaines.Find(dtePremierJourAnnee) Then
                    If p_Options.blnSemaineHebdo Then
                        claCal.Semaines.CodeSemaineHebdomadaire = String.Empty
                    End If
                    ' Exceptional-day clearing keeps only days coded JT_FERIE with the holiday
                    ' flag; every other defined day is cleared. If the holiday option is also set,
                    ' the block below then removes those JT_FERIE days too.
                    If p_Options.blnJoursExceptionnels AndAlso claCal.Semaines.SemaineExceptionnelleActive Then
                        For intJour = 1 To 7
                            strJour = String.Empty
                            If claCal.Semaines.Est_Jour_Definit(intJour, strJour, blnFerie, False) = True Then
                                If blnFerie = True Then
                                    If strJour <> "JT_FERIE" Then claCal.Semaines.Definit_Jour(intJour, False, String.Empty)
                                Else
                                    claCal.Semaines.Definit_Jour(intJour, False, String.Empty)
                                End If
                            End If
                        Next
                    End If
                    If p_Options.blnJoursFeries AndAlso claCal.Semaines.SemaineExceptionnelleActive Then
                        For intJour = 1 To 7
                            strJour = String.Empty
                            If claCal.Semaines.Est_Jour_Definit(intJour, strJour, blnFerie, False) = True Then
                                If blnFerie = True AndAlso strJour = "JT_FERIE" Then
                                    claCal.Semaines.Definit_Jour(intJour, False, String.Empty)
                                End If
                            End If
                        Next
                    End If

                    ' Est_Vide is checked after the save, on the cleaned record, so a week emptied
                    ' by the options is then deleted.
                    If claCal.Semaines.Valider() = True Then
                        claCal.Semaines.Enregistrer()
                    End If
                    If claCal.Semaines.Est_Vide = True Then
                        claCal.Semaines.Supprimer()
                    End If
                End If
                dtePremierJourAnnee = dtePremierJourAnnee.AddDays(7)
            Loop While dtePremierJourAnnee < dtePremierJourAnneeSuivante


        End If

    End Sub

    ''' <summary>
    ''' Single-week version of the per-week cleaning in the yearly overload, applied to the week at
    ''' p_dteDate.
    ''' </summary>
    Public Sub Efface_Contenu(ByVal p_strCodeCal As String, _
                              ByVal p_dteDate As Date, ByVal p_Options As sOptionsCopie)

        Dim claCal As claAppGestionCalendrier
        Dim strJour As String
        Dim intJour As Integer
        Dim blnFerie As Boolean

        claCal = get_Calendrier(p_strCodeCal)
        If claCal Is Nothing = True Then Exit Sub

        'Setter la semaine
        If claCal.Semaines.Find(p_dteDate) = True Then
            If p_Options.blnSemaineHebdo Then
                claCal.Semaines.CodeSemaineHebdomadaire = String.Empty
            End If
            If p_Options.blnJoursExceptionnels AndAlso claCal.Semaines.SemaineExceptionnelleActive Then
                For intJour = 1 To 7
                    strJour = String.Empty
                    If claCal.Semaines.Est_Jour_Definit(intJour, strJour, blnFerie, False) = True Then
                        If blnFerie = True Then
                            If strJour <> "JT_FERIE" Then claCal.Semaines.Definit_Jour(intJour, False, String.Empty)
                        Else
                            claCal.Semaines.Definit_Jour(intJour, False, String.Empty)
                        End If
                    End If
                Next
            End If
            If p_Options.blnJoursFeries AndAlso claCal.Semaines.SemaineExceptionnelleActive Then
                For intJour = 1 To 7
                    strJour = String.Empty
                    If claCal.Semaines.Est_Jour_Definit(intJour, strJour, blnFerie, False) = True Then
                        If blnFerie = True AndAlso strJour = "JT_FERIE" Then
                            claCal.Semaines.Definit_Jour(intJour, False, String.Empty)
                        End If
                    End If
                Next
            End If
            If claCal.Semaines.Valider() = True Then
                claCal.Semaines.Enregistrer()
            End If
            If claCal.Semaines.Est_Vide = True Then
                claCal.Semaines.Supprimer()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Single-day version: only day p_intNumJour of the week is cleaned, and values outside 1 to 7
    ''' return at once. The hebdo option still clears the hebdo type of the whole week.
    ''' </summary>
    Public Sub Efface_Contenu(ByVal p_strCodeCal As String, _
                              ByVal p_dteDate As Date, _
                              ByVal p_intNumJour As Integer, ByVal p_Options As sOptionsCopie)
        If p_intNumJour < 1 OrElse p_intNumJour > 7 Then Exit Sub
        Dim claCal As claAppGestionCalendrier
        Dim strJour As String
        Dim blnFerie As Boolean

        claCal = get_Calendrier(p_strCodeCal)
        If claCal Is Nothing = True Then Exit Sub

        'Setter la semaine
        If claCal.Semaines.Find(p_dteDate) = True Then
            If p_Options.blnSemaineHebdo Then
                claCal.Semaines.CodeSemaineHebdomadaire = String.Empty
            End If
            If p_Options.blnJoursExceptionnels AndAlso claCal.Semaines.SemaineExceptionnelleActive Then
                strJour = String.Empty
                If claCal.Semaines.Est_Jour_Definit(p_intNumJour, strJour, blnFerie, False) = True Then
                    If blnFerie = True Then
                        If strJour <> "JT_FERIE" Then claCal.Semaines.Definit_Jour(p_intNumJour, False, String.Empty)
                    Else
                        claCal.Semaines.Definit_Jour(p_intNumJour, False, String.Empty)
                    End If
                End If
            End If
            If p_Options.blnJoursFeries AndAlso claCal.Semaines.SemaineExceptionnelleActive Then
                strJour = String.Empty
                If claCal.Semaines.Est_Jour_Definit(p_intNumJour, strJour, blnFerie, False) = True Then
                    If blnFerie = True AndAlso strJour = "JT_FERIE" Then
                        claCal.Semaines.Definit_Jour(p_intNumJour, False, String.Empty)
                    End If
                End If
            End If

            If claCal.Semaines.Valider() = True Then
                claCal.Semaines.Enregistrer()
            End If
            If claCal.Semaines.Est_Vide = True Then
                claCal.Semaines.Supprimer()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Records a whole calendar as the copy source; Coller_Calendrier later reads this code.
    ''' </summary>
    Public Function Copie_Calendrier(p_strCodeCalendrier As String) As Boolean
        _CurrentCopieType = eDataGridViewTypeSelection.Calendar
        _CurrentCopieSemaines.Clear()
        _CurrentCopieJours.Clear()
        _CurrentCopieDates.Clear()
        _CurrentCopieCalendrier = p_strCodeCalendrier
        Return True
    End Function

    ''' <summary>
    ''' Starts a week selection. The copy type follows the mode: WeeksByCalendar in multi mode,
    ''' Weeks in single mode. Add_Copie_Semaines accepts entries only while the type matches the
    ''' mode.
    ''' </summary>
    Public Function Debute_Semaines() As Boolean
        If _blnCalendrierUnique = False Then
            _CurrentCopieType = eDataGridViewTypeSelection.WeeksByCalendar
        Else
            _CurrentCopieType = eDataGridViewTypeSelection.Weeks
        End If
        _CurrentCopieSemaines.Clear()
        _CurrentCopieJours.Clear()
        _CurrentCopieDates.Clear()
        _CurrentCopieCalendrier = String.Empty
        Return True
    End Function

    ''' <summary>
    ''' Returns True in every case, including when the entry is ignored because no matching week
    ''' selection has been started.
    ''' </summary>
    Public Function Add_Copie_Semaines(p_Semaine As sCopieSemaine) As Boolean

        If (_blnCalendrierUnique AndAlso _CurrentCopieType = eDataGridViewTypeSelection.Weeks) OrElse (_blnCalendrierUnique = False AndAlso _CurrentCopieType = eDataGridViewTypeSelection.WeeksByCalendar) Then
            _CurrentCopieSemaines.Add(p_Semaine)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Days are recorded only under WeeksByCalendar, that is, after Debute_Copie_Jours, or after
    ''' Debute_Semaines in multi mode.
    ''' </summary>
    Public Function Add_Copie_Jour(p_Semaine As sCopieSemaine) As Boolean
        If _CurrentCopieType = eDataGridViewTypeSelection.WeeksByCalendar Then
            _CurrentCopieJours.Add(p_Semaine)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets WeeksByCalendar whatever the mode.
    ''' </summary>
    Public Function Debute_Copie_Jours() As Boolean
        _CurrentCopieType = eDataGridViewTypeSelection.WeeksByCalendar
        _CurrentCopieSemaines.Clear()
        _CurrentCopieJours.Clear()
        _CurrentCopieDates.Clear()
        _CurrentCopieCalendrier = String.Empty
        Return True
    End Function

    ''' <summary>
    ''' Sets Weeks whatever the mode. In single mode this is the type Debute_Semaines also sets, so
    ''' both Add_Copie_Semaines and Add_Copie_Dates are accepted after either call.
    ''' </summary>
    Public Function Debute_Copie_Dates() As Boolean
        _CurrentCopieType = eDataGridViewTypeSelection.Weeks
        _CurrentCopieSemaines.Clear()
        _CurrentCopieJours.Clear()
        _CurrentCopieDates.Clear()
        _CurrentCopieCalendrier = String.Empty
        Return True
    End Function

    Public Function Add_Copie_Dates(p_Date As Date) As Boolean
        If _CurrentCopieType = eDataGridViewTypeSelection.Weeks Then
            _CurrentCopieDates.Add(p_Date)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Resets the selection to None with empty lists and no calendar code.
    ''' </summary>
    Public Sub Efface_Copie_EnCours()
        _CurrentCopieType = eDataGridViewTypeSelection.None
        _CurrentCopieSemaines.Clear()
        _CurrentCopieJours.Clear()
        _CurrentCopieDates.Clear()
        _CurrentCopieCalendrier = String.Empty
    End Sub

    ''' <summary>
    ''' Copies the week starting p_DateSource onto the week starting p_DateDestination, in every
    ''' loaded calendar (multi mode) or in the single calendar. Where the source has no week record,
    ''' the destination record is deleted, so the destination also falls back to the annual type.
    ''' The annual week codes of both years go to Semaines.Copie. Each calendar is validated and
    ''' saved, and the result is True on every path.
    ''' </summary>
    Public Function Copie_Dates(p_DateSource As Date, p_DateDestination As Date, p_Options As sOptionsCopie) As Boolean
        Dim strCodeSemSource As String = String.Empty
        Dim strCodeSemDest As String = String.Empty
        Dim blnContientSource As Boolean
        Dim claCal As claAppGestionCalendrier
        If _blnCalendrierUnique = False Then
            For Each strCode As String In _olstIndexCalendrier.Values
                claCal = _olstClaCalendrier(strCode)
                If claCal.Semaines.Find(p_DateSource) Then
                    blnContientSource = True
                Else
                    blnContientSource = False
                End If

                If blnContientSource = True Then
                    strCodeSemSource = getCodeSemaineAnnuelle(claCal.CodeCalendrier, get_YearOfDate(p_DateSource))
                    strCodeSemDest = getCodeSemaineAnnuelle(claCal.CodeCalendrier, get_YearOfDate(p_DateDestination))
                    claCal.Semaines.Copie(claCal.Semaines.Enregistrement, p_DateDestination, p_Options, strCodeSemSource, strCodeSemDest)
                Else
                    If claCal.Semaines.Find(p_DateDestination) Then
                        claCal.Semaines.Supprimer()
                    End If
                End If
                If claCal.Valider = True Then
                    claCal.Enregistrer()
                End If
                claCal = Nothing
            Next
        Else
            ' In single mode get_Calendrier ignores the code and returns _oGestionCalendrier.
            claCal = get_Calendrier(Code_Calendrier_Unique)
            If claCal.Semaines.Find(p_DateSource) Then
                blnContientSource = True
            Else
                blnContientSource = False
            End If

            If blnContientSource = True Then
                strCodeSemSource = getCodeSemaineAnnuelle(claCal.CodeCalendrier, get_YearOfDate(p_DateSource))
                strCodeSemDest = getCodeSemaineAnnuelle(claCal.CodeCalendrier, get_YearOfDate(p_DateDestination))
                claCal.Semaines.Copie(claCal.Semaines.Enregistrement, p_DateDestination, p_Options, strCodeSemSource, strCodeSemDest)
            Else
                If claCal.Semaines.Find(p_DateDestination) Then
                    claCal.Semaines.Supprimer()
                End If
            End If
            If claCal.Valider = True Then
                claCal.Enregistrer()
            End If
            claCal = Nothing
        End If

        Return True
    End Function

    ''' <summary>
    ''' Copies one week of a source calendar onto a week of a destination calendar. In single mode,
    ''' a different destination code is loaded as a separate, writable instance and unloaded on
    ''' every exit; the same code reuses the source object. Both years must have records, otherwise
    ''' False is returned.
    ''' </summary>
    Public Function Copie_Semaines(ByVal w_strCalSource As String, ByVal w_dteDateSource As Date, ByVal w_strCalDest As String, ByVal w_dteDateDest As Date, ByVal p_Options As sOptionsCopie) As Boolean
        Dim blnOK As Boolean
        Dim claCalDest As claAppGestionCalendrier
        Dim claCalSosrce As claAppGestionCalendrier = get_Calendrier(w_strCalSource)

        If Calendrier_Unique = False Then
            claCalDest = get_Calendrier(w_strCalDest)
        ElseIf w_strCalSource <> w_strCalDest Then
            claCalDest = New claAppGestionCalendrier(_oBag, _oPlanning)
            claCalDest.Charger(w_strCalDest)

        Else
            claCalDest = claCalSosrce
        End If

        'Setter l'annee
        If claCalSosrce.Annees.SetAnneeCourante(get_YearOfDate(w_dteDateSource)) = False Then
            If Calendrier_Unique = True AndAlso w_strCalSource <> w_strCalDest Then claCalDest.Decharger()
            Return False '"Annee introuvable"
        End If
        If claCalDest.Annees.SetAnneeCourante(get_YearOfDate(w_dteDateDest)) = False Then
            If Calendrier_Unique = True AndAlso w_strCalSource <> w_strCalDest Then claCalDest.Decharger()
            Return False '"Annee introuvable"
        End If
        Dim strCodeSemSource As String
        Dim strCodeSemDest As String
        strCodeSemSource = getCodeSemaineAnnuelle(claCalSosrce.CodeCalendrier, get_YearOfDate(w_dteDateSource))
        ' The destination's annual code is read from the year record made current just above.
        strCodeSemDest = claCalDest.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE

        'Setter la semaine
        If claCalSosrce.Semaines.Find(w_dteDateSource) = False Then
            ' A source week without a record shows its annual type. With the hebdo option, the
            ' destination week gets that type as its hebdo when the destination year's annual type
            ' differs (source annual A, destination annual B gives hebdo A), or is erased when the
            ' types match. Without the option, blnOK stays False, so the destination is rolled
            ' back and False is returned.
            If p_Options.blnSemaineHebdo = True Then
                If strCodeSemSource <> strCodeSemDest Then
                    blnOK = set_Semaine_Hebdomadaire(claCalDest, w_dteDateDest, strCodeSemSource)
                Else
                    Efface_Semaine(claCalDest, w_dteDateDest)
                    blnOK = True
                End If
            End If
        Else
            blnOK = claCalDest.Semaines.Copie(claCalSosrce.Semaines.Enregistrement, w_dteDateDest, p_Options, strCodeSemSource, strCodeSemDest)
        End If
        If blnOK = True Then
            If claCalDest.Valider = True Then
                claCalDest.Enregistrer()
            End If
        Else
            ' On failure Annuler is called on the destination instead of saving it.
            claCalDest.Annuler()
        End If
        If Calendrier_Unique = True AndAlso w_strCalSource <> w_strCalDest Then claCalDest.Decharger()
        Return blnOK
    End Function

    ''' <summary>
    ''' Copies one day's effective day type onto another day, possibly in another calendar. Both
    ''' days are first resolved with get_Jour_Calendrier so their codes and layer types can be
    ''' compared. An S/SH or I/IH source is written only when the code or type differs; an F/FH
    ''' source is always written. Each write goes through set_Jour_Type with force set. A JT_FERIE
    ''' source is not copied without the holiday option.
    ''' </summary>
    Public Function Copie_Jour(ByVal p_strCalSource As String, ByVal p_dteDateSemaineSource As Date, ByVal p_intJourSource As Integer, _
                           ByVal p_strCalDest As String, ByVal p_dteDateSemaineeDest As Date, ByVal p_intJourDest As Integer, ByVal p_Options As sOptionsCopie) As Boolean
        Dim blnOK As Boolean
        Dim claCalSosrce As claAppGestionCalendrier
        Dim claCalDest As claAppGestionCalendrier
        Dim blnJourExiste As Boolean
        Dim strLibJourSource As String = String.Empty
        Dim strCodTypeSource As String = String.Empty

        Dim strCodJourSource As String = String.Empty
        Dim strCodJourDest As String = String.Empty
        Dim strCodTypeJDest As String = String.Empty
        Dim strLibJourDest As String = String.Empty
        blnOK = False
        claCalSosrce = get_Calendrier(p_strCalSource)

        If Calendrier_Unique = False Then
            claCalDest = get_Calendrier(p_strCalDest)
        ElseIf p_strCalSource <> p_strCalDest Then
            claCalDest = New claAppGestionCalendrier(_oBag, _oPlanning)
            claCalDest.Charger(p_strCalDest)
        Else
            claCalDest = claCalSosrce
        End If

        'Setter la semaine
        strCodJourSource = String.Empty
        get_Jour_Calendrier(p_strCalSource, get_YearOfDate(p_dteDateSemaineSource), p_dteDateSemaineSource, p_intJourSource, strCodJourSource, String.Empty, strCodTypeSource)
        get_Jour_Calendrier(p_strCalDest, get_YearOfDate(p_dteDateSemaineeDest), p_dteDateSemaineeDest, p_intJourDest, strCodJourDest, String.Empty, strCodTypeJDest)

        blnJourExiste = claCalDest.Semaines.Find(p_dteDateSemaineeDest)


        If strCodJourSource = "JT_FERIE" AndAlso p_Options.blnJoursFeries = False Then 'Jour Ferie et pas option Jour Ferie
            blnOK = False
        ElseIf strCodJourSource = String.Empty Then 'Jour 24 h

        Else


            Select Case strCodTypeSource
                Case "S", "SH" 'Jour type annuel, horaire exceptionnel annuel
                    If strCodJourDest <> strCodJourSource OrElse strCodTypeJDest <> strCodTypeSource Then
                        'Si le jour est différent ou le type du jour source et destination est different
                        blnOK = set_Jour_Type(claCalDest, p_dteDateSemaineeDest, p_intJourDest, strCodJourSource, p_Options.blnJoursFeries, True)
                    End If
                Case "I", "IH" 'Jour type Internal, Jour type Internal Exceptionnel
                    If strCodJourDest <> strCodJourSource OrElse strCodTypeJDest <> strCodTypeSource Then
                        'Si le jour est différent ou le type du jour source et destination est different
                        blnOK = set_Jour_Type(claCalDest, p_dteDateSemaineeDest, p_intJourDest, strCodJourSource, p_Options.blnJoursFeries, True)
                    End If
                Case "F", "FH" 'Jour ferie
                    blnOK = set_Jour_Type(claCalDest, p_dteDateSemaineeDest, p_intJourDest, strCodJourSource, p_Options.blnJoursFeries, True)
            End Select

        End If
        ' In single mode the destination is validated and saved here, and blnOK is replaced by
        ' that outcome, so the result can be True even when no day was written. In multi mode,
        ' set_Jour_Type has already saved the week.
        If Calendrier_Unique = True Then
            If claCalDest.Valider = True Then
                claCalDest.Enregistrer()
                blnOK = True
            Else
                claCalDest.Annuler()
                blnOK = False
            End If
            If p_strCalSource <> p_strCalDest Then claCalDest.Decharger()
        End If
        Return blnOK
    End Function
    ''' <summary>
    ''' Pastes with the default options set by sOptionsCopie.Defaut.
    ''' </summary>
    Public Function Coller_Calendrier(ByVal strCodeCal As String, ByVal p_intAnnee As Integer) As Boolean
        Dim options As sOptionsCopie
        options.Defaut()
        Return Coller_Calendrier(strCodeCal, p_intAnnee, options)
    End Function


    ''' <summary>
    ''' Copies year p_intAnnee from the calendar recorded by Copie_Calendrier into calendar
    ''' strCodeCal through claAppGestionCalendrier.Copie. In single mode the destination is loaded
    ''' separately and unloaded at the end. In multi mode the instance from get_Calendrier replaces
    ''' the one created above, and the code must resolve because it is used without a null check. A
    ''' failed copy or validation rolls back the destination and returns False.
    ''' </summary>
    Public Function Coller_Calendrier(ByVal strCodeCal As String, ByVal p_intAnnee As Integer, p_Options As sOptionsCopie) As Boolean

        Dim claCalSource As New claAppGestionCalendrier(_oBag, _oPlanning)
        Dim claCalDest As claAppGestionCalendrier
        claCalDest = New claAppGestionCalendrier(_oBag, _oPlanning)

        claCalSource.Lecture_Seule = True
        If claCalSource.Charger(_CurrentCopieCalendrier) = False Then
            Return False
        End If
        Select Case Me.Calendrier_Unique
            Case True
                If claCalDest.Charger(strCodeCal) = False Then
                    Return False
                End If
            Case Else
                claCalDest = get_Calendrier(strCodeCal)
        End Select

        If claCalDest.Copie(claCalSource, p_intAnnee, p_Options) = False Then
            claCalDest.Annuler()
            If Me.Calendrier_Unique = True Then claCalDest.Decharger()
            claCalSource.Decharger()
            Return False
        End If
        If claCalDest.Valider() = False Then
            claCalDest.Annuler()
            claCalSource.Decharger()
            If Me.Calendrier_Unique = True Then claCalDest.Decharger()
            Return False
        End If

        claCalDest.Enregistrer()
        claCalSource.Decharger()
        If Me.Calendrier_Unique = True Then
            claCalDest.Decharger()
        End If
        claCalDest = Nothing

        Return True
    End Function

    ''' <summary>
    ''' A failed load is not reported here; f_Remplit_DataTable_Unique checks EstCharger before
    ''' reading the calendar.
    ''' </summary>
    Private Sub f_Charger_Calendrier()

        _oGestionCalendrier = New claAppGestionCalendrier(_oBag, _oPlanning)
        _oGestionCalendrier.Lecture_Seule = _blnLectureSeule
        If _oGestionCalendrier.Charger(_strCodeCalendrierUnique) = False Then
            'message de  non existence de calendrier
        End If

    End Sub

    ''' <summary>
    ''' Loads the calendar of each current resource that has a non-blank calendar code and is not
    ''' yet in the dictionary. Failed loads are skipped and never indexed. Each calendar code may
    ''' belong to only one resource, because the index is filled with Dictionary.Add, which raises
    ''' ArgumentException for a repeated key.
    ''' </summary>
    Private Sub f_Charger_Calendriers()
        Dim claCal As claAppGestionCalendrier
        Dim drRes As dsRessource0.RESSOURCERow
        Dim i As Integer
        Dim dr() As DataRow


        dr = _oPlanning.dsRessource.RESSOURCE.Select("", "", DataViewRowState.CurrentRows)

        For i = 0 To dr.Length - 1
            drRes = dr(i)
            If drRes.COD_CALENDRIER.Trim.Length > 0 AndAlso _
                _olstClaCalendrier.ContainsKey(drRes.COD_RESSOURCE) = False Then
                claCal = New claAppGestionCalendrier(_oBag, _oPlanning)
                claCal.Lecture_Seule = _blnLectureSeule
                If claCal.Charger(drRes.COD_CALENDRIER) = False Then
                    'message de  non existence de calendrier
                Else
                    _olstClaCalendrier.Add(drRes.COD_RESSOURCE, claCal)
                    _olstIndexCalendrier.Add(drRes.COD_CALENDRIER, drRes.COD_RESSOURCE)
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Rebuilds the DataSet as a copy of the planning's calendar DataSet plus a new "Calendriers"
    ''' table. In multi mode the table has Date, Num_Sem, Du and Au, then, per resource ordered by
    ''' ORDRE, a week-type code column and a "_SEM" label column; each code column gets a relation
    ''' to SEMAINE_TYPE. In single mode it has the same four columns, the hebdo code and label, and
    ''' J1 to J7 with their _LIB and _TYP columns, each J column related to JOUR_TYPE. Any exception
    ''' returns False.
    ''' </summary>
    Private Function f_Efface_DataTable() As Boolean
        Dim lstRelations As New List(Of DataRelation)
        Try
            _oDsSource = Nothing
            _oDsSource = New DataSet
            ' Because this is a copy, the relations added below attach to the copy's SEMAINE_TYPE
            ' and JOUR_TYPE tables, not to the shared planning data.
            _oDsSource = _oPlanning.dsCalendrier.Copy
            _oDtSource = New DataTable("Calendriers")
            _oDsSource.Tables.Add(_oDtSource)
            If _blnCalendrierUnique = False Then
                _oDtSource.Columns.Add("Date", GetType(Date))
                _oDtSource.Columns.Add("Num_Sem", GetType(Integer))
                _oDtSource.Columns.Add("Du", GetType(String))
                _oDtSource.Columns.Add("Au", GetType(String))
                Dim drRes As dsRessource0.RESSOURCERow
                Dim i As Integer
                Dim dr() As DataRow
                dr = _oPlanning.dsRessource.RESSOURCE.Select("", "ORDRE", DataViewRowState.CurrentRows)
                For i = 0 To dr.Length - 1
                    drRes = dr(i)
                    'pour chaque ressource
                    _oDtSource.Columns.Add(drRes.COD_RESSOURCE, GetType(String))
                    _oDtSource.Columns.Add(drRes.COD_RESSOURCE & "_SEM", GetType(String))
                    _oDtSource.Columns(drRes.COD_RESSOURCE & "_SEM").MaxLength = 250

                    'Creer une relation entre le codeSemaine et son libelle
                    ' Même si le CODE_CALENDRIER_SEMAINE peut être null, la relation est parente

                    lstRelations.Add(New DataRelation(drRes.COD_RESSOURCE & "_SEM", _oDsSource.Tables("SEMAINE_TYPE").Columns("COD_SEMAINE_TYPE"), _oDtSource.Columns(drRes.COD_RESSOURCE), False))

                Next
                ' The relations are created with createConstraints False, so codes absent from the
                ' parent table raise no constraint error. They are added only after every column
                ' exists.
                Dim relation As DataRelation
                For Each relation In lstRelations
                    _oDsSource.Relations.Add(relation)

                Next
            Else
                _oDtSource.Columns.Add("Date", GetType(Date))
                _oDtSource.Columns.Add("Num_Sem", GetType(Integer))
                _oDtSource.Columns.Add("Du", GetType(String))
                _oDtSource.Columns.Add("Au", GetType(String))
                _oDtSource.Columns.Add("Sem_Hebdo", GetType(String))
                _oDtSource.Columns.Add("Lib_Sem_Hebdo", GetType(String))
                Dim i As Integer
                For i = 1 To 7
                    _oDtSource.Columns.Add("J" & i, GetType(String))
                    _oDtSource.Columns.Add("J" & i & "_LIB", GetType(String))
                    _oDtSource.Columns.Add("J" & i & "_TYP", GetType(String))
                    _oDtSource.Columns.Item("J" & i & "_LIB").MaxLength = 250
                    ' Two characters are enough for the layer codes S, SH, I, IH, F and FH.
                    _oDtSource.Columns.Item("J" & i & "_TYP").MaxLength = 2
                    'Creer une relation entre le codeSemaine et son libelle
                    ' Même si le COD_JOUR_TYPE peut être null, la relation est parente
                    lstRelations.Add(New DataRelation("J" & i & "_LIB", _oDsSource.Tables("JOUR_TYPE").Columns("COD_JOUR_TYPE"), _oDtSource.Columns("J" & i), False))

                Next

                Dim relation As DataRelation
                For Each relation In lstRelations
                    _oDsSource.Relations.Add(relation)
                Next

            End If

        Catch exc As Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Fills one row per week of p_Annee for the multi-resource table. Week starts come from an
    ''' unloaded helper calendar (Get1stDayOfYear, GetWeekOfYear), and the loop steps 7 days until a
    ''' week start leaves the year. For each resource, the code cell shows the exceptional week
    ''' code, otherwise the hebdo code, otherwise the annual code, with the label of the hebdo or
    ''' annual type. Any exception makes it return False.
    ''' </summary>
    Private Function f_Remplit_DataTable(ByVal p_Annee As Integer) As Boolean

        Dim Semaine1 As Int16
        Dim Semaine2 As Int16
        Dim blnInsertion As Boolean
        Dim claCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)

        Try
            ' Semaine1 and Semaine2 hold years, not week numbers: the requested year and the year
            ' after it.
            Semaine1 = p_Annee
            Semaine2 = p_Annee + 1
            Dim item As ListViewItem = Nothing
            Dim dteDebut As Date
            Dim dteFin As Date
            Dim strIntervalDu As String
            Dim strIntervalAu As String
            Dim intNumSem As Integer

            Dim drX As DataRow
            dteDebut = claCalendrier.Get1stDayOfYear(Semaine1)
            intNumSem = 1
            ' intNumSem starts at 1 and is passed to GetWeekOfYear along with the year; the stop
            ' test below reads it again after a similar call for the following year.
            claCalendrier.GetWeekOfYear(dteDebut, intNumSem, Semaine1)

            Do


                'Calcul de l'interval
                strIntervalDu = _oBag.Local.Format(dteDebut, "dd/MM")
                ' A week that starts in another year gets that year appended, so for p_Annee 2021
                ' a week starting on 28 December 2020 has " 2020" after its day and month.
                If dteDebut.Year <> Semaine1 Then strIntervalDu = strIntervalDu & " " & dteDebut.Year.ToString()

                dteFin = dteDebut.AddDays(6)
                strIntervalAu = _oBag.Local.Format(dteFin, "dd/MM")

                'La semaine se termine l'année suivante
                If dteFin.Year <> Semaine1 Then

                    strIntervalAu = strIntervalAu & " " & dteFin.Year.ToString()
                    claCalendrier.GetWeekOfYear(dteFin, intNumSem, Semaine2)

                    ' A week that ends in the next year stops the loop when GetWeekOfYear reports
                    ' it as week 1 of that year, so that week belongs to the next year's table.
                    If intNumSem = 1 Then
                        Exit Do
                    End If
                End If

                'Filtre la date de debut
                If _blnDebutFiltre = True AndAlso dteDebut < _dteDebutFiltre Then
                    ' Filtered weeks still advance dteDebut and intNumSem, so Num_Sem stays the
                    ' week's number in the year rather than its row position.
                    dteDebut = dteFin.AddDays(1)
                    intNumSem += Convert.ToInt16(1)
                    Continue Do
                End If

                'Filtre la date de fin
                If _blnFinFiltre = True AndAlso dteFin > _dteFinFiltre Then

                    dteDebut = dteFin.AddDays(1)
                    intNumSem += Convert.ToInt16(1)
                    Continue Do
                End If

                drX = _oDtSource.NewRow
                drX.Item("Date") = dteDebut
                drX.Item("Num_Sem") = intNumSem
                drX.Item("Du") = strIntervalDu
                drX.Item("Au") = strIntervalAu

                blnInsertion = False
                Dim strCL As String
                Dim claCal As claAppGestionCalendrier
                ' Only resources with a loaded calendar get values; other resource columns created
                ' by f_Efface_DataTable stay DBNull, and filtered-out resources are skipped the
                ' same way.
                For Each strCL In _olstClaCalendrier.Keys
                    claCal = _olstClaCalendrier(strCL)
                    If _blnFiltreMachine = True AndAlso _lstFiltreMachine.Contains(strCL) = False Then
                        Continue For
                    End If
                    'Setter l'annee
                    If claCal.EstCharger = True Then
                        If claCal.Annees.SetAnneeCourante(Semaine1) = True Then

                            If claCal.Semaines.Find(dteDebut) = True Then
                                'Si la date entrée est bien comprise dans une semaine du calendrier correspondat à la ressource correspondante et dans l'annee de la semaine
                                If claCal.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True AndAlso _
                                    claCal.Semaines.OnlyHollyday() = False Then

                                    'Mettre le code semaine Exceptionnelle dans la ligne qui correspond a la ressource correspondante
                                    drX.Item(strCL) = claCal.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE
                                    ' The exceptional week is shown only when OnlyHollyday returns
                                    ' False. In that case the cell holds the exceptional week's
                                    ' code, while the label still names the hebdo or annual type
                                    ' beneath it.
                                    If claCal.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True Then
                                        drX.Item(strCL & "_SEM") = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.LIB_SEMAINE_TYPE
                                    Else
                                        drX.Item(strCL & "_SEM") = claCal.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
                                    End If
                                    blnInsertion = True
                                ElseIf claCal.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True Then
                                    drX.Item(strCL) = claCal.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO
                                    drX.Item(strCL & "_SEM") = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.LIB_SEMAINE_TYPE
                                    blnInsertion = True
                                Else
                                    ' The annual case leaves blnInsertion False, which is what
                                    ' lets _blnSemainesDiff hide weeks with no hebdo or
                                    ' exceptional content.
                                    drX.Item(strCL) = claCal.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE
                                    drX.Item(strCL & "_SEM") = claCal.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE
                                End If

                            Else
                                drX.Item(strCL) = claCal.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE
                                drX.Item(strCL & "_SEM") = claCal.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE

                            End If

                        Else
                            ' A calendar with no record for the requested year gets empty cells.
                            drX.Item(strCL) = String.Empty
                            drX.Item(strCL & "_SEM") = String.Empty
                        End If
                    Else
                        'S'il n'y a pas de calendrier associé à la ressource

                        drX.Item(strCL) = String.Empty
                        drX.Item(strCL & "_SEM") = String.Empty
                    End If

                Next

                'Insérer une ligne à la matrice seulement si on a trouvé au moins 1 lignes diffgourantes pour les semaines
                If _blnSemainesDiff = False OrElse blnInsertion = True Then
                    ' Rows are added only here, so when _blnSemainesDiff is set, weeks that follow
                    ' only the annual type are missing from the table.
                    _oDtSource.Rows.Add(drX)
                End If

                dteDebut = dteFin.AddDays(1)
                intNumSem += Convert.ToInt16(1)

            Loop While dteDebut.Year = Semaine1

        Catch exc As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Same week loop for the single calendar, but each row holds seven day cells, resolved like
    ''' get_Jour_Calendrier: the annual week type first, then the hebdo week, then the exceptional
    ''' week. A separate JT_NT instance is loaded for the fallback label and unloaded in Finally.
    ''' Any hebdo week or exceptional day sets blnInsertion, so _blnSemainesDiff can hide
    ''' annual-only weeks.
    ''' </summary>
    Private Function f_Remplit_DataTable_Unique(ByVal p_Annee As Integer) As Boolean

        Dim Semaine1 As Int16
        Dim Semaine2 As Int16
        Dim blnInsertion As Boolean
        Dim claCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
        Dim oclaJourNT As New claAppGestionJour(_oBag, _oPlanning)
        oclaJourNT.Lecture_Seule = True
        oclaJourNT.Charger("JT_NT")

        Try
            Semaine1 = p_Annee
            Semaine2 = p_Annee + 1
            Dim item As ListViewItem = Nothing
            Dim dteDebut As Date
            Dim dteFin As Date
            Dim strIntervalDu As String
            Dim strIntervalAu As String
            Dim intNumSem As Integer
            Dim drX As DataRow
            dteDebut = claCalendrier.Get1stDayOfYear(Semaine1)
            intNumSem = 1
            claCalendrier.GetWeekOfYear(dteDebut, intNumSem, Semaine1)

            Do


                'Calcul de l'interval

                strIntervalDu = _oBag.Local.Format(dteDebut, "dd/MM")
                If dteDebut.Year <> Semaine1 Then strIntervalDu = strIntervalDu & " " & dteDebut.Year.ToString()

                dteFin = dteDebut.AddDays(6)
                strIntervalAu = _oBag.Local.Format(dteFin, "dd/MM")

                'La semaine se termine l'année suivante
                If dteFin.Year <> Semaine1 Then

                    strIntervalAu = strIntervalAu & " " & dteFin.Year.ToString()
                    claCalendrier.GetWeekOfYear(dteFin, intNumSem, Semaine2)

                    If intNumSem = 1 Then
                        Exit Do
                    End If
                End If

                'Filtre la date de debut
                If _blnDebutFiltre = True AndAlso dteDebut < _dteDebutFiltre Then
                    dteDebut = dteFin.AddDays(1)
                    intNumSem += Convert.ToInt16(1)
                    Continue Do
                End If

                'Filtre la date de fin
                If _blnFinFiltre = True AndAlso dteFin > _dteFinFiltre Then
                    dteDebut = dteFin.AddDays(1)
                    intNumSem += Convert.ToInt16(1)
                    Continue Do
                End If

                drX = _oDtSource.NewRow
                drX.Item("Date") = dteDebut
                drX.Item("Num_Sem") = intNumSem
                drX.Item("Du") = strIntervalDu
                drX.Item("Au") = strIntervalAu
                drX.Item("Sem_Hebdo") = String.Empty
                drX.Item("Lib_Sem_Hebdo") = String.Empty
                blnInsertion = False
                Dim i As Integer

                Dim claCal As claAppGestionCalendrier

                claCal = _oGestionCalendrier
                'Setter l'annee
                If claCal.EstCharger = True Then
                    If claCal.Annees.SetAnneeCourante(Semaine1) = True Then


                        For i = 1 To 7
                            ' Each day starts with type S. In the hebdo and exceptional layers
                            ' below, _LIB and _TYP change only when the parent day-type row is
                            ' found; otherwise only the code changes, and the previous layer's
                            ' label and type remain.
                            drX.Item("J" & i & "_TYP") = "S"
                            'Recherche dans les horaires types ssemaine et annuel (pas les exceptionnels
                            If CBool(claCal.Annees.Enregistrement.SEMAINE_TYPERow.Item("FLAG_J" & i & "_JOUR_TYPE_ACTIF")) = True Then
                                drX.Item("J" & i) = claCal.Annees.Enregistrement.SEMAINE_TYPERow.Item("J" & i & "_COD_JOUR_TYPE")

                                If claCal.Annees.Enregistrement.SEMAINE_TYPERow.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & i) IsNot Nothing Then _
                                    drX.Item("J" & i & "_LIB") = claCal.Annees.Enregistrement.SEMAINE_TYPERow.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & i).Item("LIB_JOUR_TYPE")
                            ElseIf CBool(claCal.Annees.Enregistrement.SEMAINE_TYPERow.Item("FLAG_J" & i & "_HORAIRE_EXCEPTIONNEL_ACTIF")) = True Then
                                drX.Item("J" & i) = claCal.Annees.Enregistrement.SEMAINE_TYPERow.Item("J" & i & "_COD_JOUR_TYPE")
                                If claCal.Annees.Enregistrement.SEMAINE_TYPERow.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & i) IsNot Nothing Then _
                                    drX.Item("J" & i & "_LIB") = claCal.Annees.Enregistrement.SEMAINE_TYPERow.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & i).Item("LIB_JOUR_TYPE")
                                drX.Item("J" & i & "_TYP") = "SH" 'Type de la semaine
                            Else
                                'Si le jour n'est pas trouvé , on supose qu'on le retrouvera dans la semaine
                                drX.Item("J" & i) = "JT_NT"
                                drX.Item("J" & i & "_LIB") = oclaJourNT.LIB_JOUR_TYPE
                            End If
                        Next

                        If claCal.Semaines.Find(dteDebut) = True Then
                            Dim j As Integer
                            For j = 1 To 7
                                'Si la date entrée est bien comprise dans une semaine du calendrier correspondat à la ressource correspondante et dans l'annee de la semaine
                                'Test semaine hebdomadaire
                                'FLAG_JOUR_HORAIRE_EXCEPTIONEL_ACTIF avant FLAG_JOUR_TYPE_ACTIF

                                If claCal.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True Then
                                    If CBool(claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("FLAG_J" & j & "_HORAIRE_EXCEPTIONNEL_ACTIF")) = True Then
                                        drX.Item("J" & j) = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("J" & j & "_COD_JOUR_TYPE")
                                        If claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & j) IsNot Nothing Then
                                            drX.Item("J" & j & "_LIB") = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & j).Item("LIB_JOUR_TYPE")
                                            drX.Item("J" & j & "_TYP") = "IH" 'Type de la semaine
                                        End If
                                    ElseIf CBool(claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("FLAG_J" & j & "_JOUR_TYPE_ACTIF")) Then
                                        drX.Item("J" & j) = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.Item("J" & j & "_COD_JOUR_TYPE")
                                        If claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & j) IsNot Nothing Then
                                            drX.Item("J" & j & "_LIB") = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & j).Item("LIB_JOUR_TYPE")
                                            drX.Item("J" & j & "_TYP") = "I" 'Type du Jour
                                        End If
                                    Else
                                        'Si on ne trouve rien --> verification qu'on a pas un horaire type dans une heddo nulle
                                        If drX.Item("J" & j) <> "JT_NT" Then
                                            ' An active hebdo week that leaves the day unset
                                            ' resets it to JT_NT with type I, unless the annual
                                            ' layer already gave JT_NT.
                                            drX.Item("J" & j) = "JT_NT"
                                            drX.Item("J" & j & "_LIB") = oclaJourNT.LIB_JOUR_TYPE
                                            drX.Item("J" & j & "_TYP") = "I"
                                        End If
                                    End If
                                End If

                                'Jour exceptionnelle
                                If claCal.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True Then
                                    If CBool(claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.Item("FLAG_J" & j & "_HORAIRE_EXCEPTIONNEL_ACTIF")) = True Then
                                        drX.Item("J" & j) = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.Item("J" & j & "_COD_JOUR_TYPE")
                                        If claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & j) IsNot Nothing Then
                                            drX.Item("J" & j & "_LIB") = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & j).Item("LIB_JOUR_TYPE")
                                            drX.Item("J" & j & "_TYP") = "FH" 'Type Jour Ferie 
                                        End If
                                        blnInsertion = True
                                    ElseIf CBool(claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.Item("FLAG_J" & j & "_JOUR_TYPE_ACTIF")) Then
                                        drX.Item("J" & j) = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.Item("J" & j & "_COD_JOUR_TYPE")
                                        If claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & j) IsNot Nothing Then
                                            drX.Item("J" & j & "_LIB") = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE.GetParentRow("JOUR_TYPE_SEMAINE_TYPE_J" & j).Item("LIB_JOUR_TYPE")
                                            drX.Item("J" & j & "_TYP") = "F" 'Type Jour Ferie 
                                        End If
                                        blnInsertion = True
                                    End If
                                End If


                            Next 'Jour
                            ' The hebdo code and label fill Sem_Hebdo and Lib_Sem_Hebdo, which
                            ' otherwise keep the empty strings set when the row was created.
                            If claCal.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True Then
                                drX.Item("Sem_Hebdo") = claCal.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO
                                drX.Item("Lib_Sem_Hebdo") = claCal.Semaines.Enregistrement.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.LIB_SEMAINE_TYPE
                                blnInsertion = True
                            End If

                        End If 'semaines

                    Else
                        ' When the year has no record, all day cells are set to empty strings;
                        ' when the calendar is not loaded at all, they are left DBNull.
                        For y As Integer = 1 To 7
                            drX.Item("J" & y) = String.Empty
                            drX.Item("J" & y & "_LIB") = String.Empty
                            drX.Item("J" & y & "_TYP") = String.Empty
                        Next
                    End If 'Annees
                End If 'Jour Charge

                'Insérer une ligne à la matrice seulement si on a trouvé au moins 1 lignes diffgourantes pour les semaines
                If _blnSemainesDiff = False OrElse blnInsertion = True Then
                    _oDtSource.Rows.Add(drX)
                End If

                dteDebut = dteFin.AddDays(1)
                intNumSem += Convert.ToInt16(1)

            Loop While dteDebut.Year = Semaine1

        Catch exc As Exception
            Return False
        Finally
            oclaJourNT.Decharger()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Each bound is optional: Nothing disables it, and any other value must be a boxed Date
    ''' because of DirectCast. An unset end bound returns to Date.MaxValue. The filter takes effect
    ''' at the next Charger.
    ''' </summary>
    Public Sub SetfiltreDate(ByVal p_DateDebut As Object, ByVal p_DateFin As Object, ByVal p_Semaines_Diff As Boolean)

        If p_DateDebut Is Nothing AndAlso p_DateFin Is Nothing Then
            _blnDebutFiltre = False
            _blnFinFiltre = False
            _dteDebutFiltre = Nothing
            _dteFinFiltre = Date.MaxValue
        Else
            If p_DateDebut IsNot Nothing Then
                _blnDebutFiltre = True
                _dteDebutFiltre = DirectCast(p_DateDebut, Date)
            Else
                _blnDebutFiltre = False
                _dteDebutFiltre = Nothing
            End If
            If p_DateFin IsNot Nothing Then
                _blnFinFiltre = True
                _dteFinFiltre = DirectCast(p_DateFin, Date)
            Else
                _blnFinFiltre = False
                _dteFinFiltre = Date.MaxValue
            End If

        End If
        ' Stored even when both date bounds are cleared.
        _blnSemainesDiff = p_Semaines_Diff
    End Sub
    ''' <summary>
    ''' Nothing removes the resource filter; a list activates it for RessourceFiltrer and for the
    ''' multi-resource fill at each Charger. Because the list is kept by reference, later changes to
    ''' the caller's list also apply.
    ''' </summary>
    Public Sub SetfiltreMachines(ByVal p_List As List(Of String))
        If p_List Is Nothing Then
            ' Si on ne passe rien en paramètre, c'est que l'on veut supprimer le filtre machine
            _blnFiltreMachine = False
            _lstFiltreMachine = Nothing
        Else
            ' Si on passe une liste de machine au paramètre
            _blnFiltreMachine = True
            _lstFiltreMachine = p_List
        End If
    End Sub

End Class
