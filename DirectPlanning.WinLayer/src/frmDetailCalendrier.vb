' Detail form for one calendar record, built on frmAdvDetailRoot with claAppGestionCalendrier as
' its management object. Formulaire_Configurer fixes the viewed date, sets up the window and grid,
' chooses the displayed year, then initialises, duplicates or loads the record according to the
' mode. The Jour_Type and Semaine_Type setters each open a day or week record read-only to fill a
' filter box, store its code and refill the week list. Closing the form saves through the
' management object.
Partial Public Class frmDetailCalendrier
	Inherits frmAdvDetailRoot

#Region "Constructeur"
	Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning, ByVal p_frmListeParent As frmAdvListeRoot)
		MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        Me.InitializeComponent()
		Me._strNomChampCode = ""
		Me._oClassGestion = New claAppGestionCalendrier(Me._oBag, Me._oPlanning)
		' Both filters start empty, so no day or week filter applies until the Jour_Type or
		' Semaine_Type setter stores a code.
		Me._strSemaineFiltre = String.Empty
        Me._strJourFiltre = String.Empty
        Me.btn_Suivant.Visible = False
        Me.btn_Annuler.Visible = False

    End Sub
#End Region 'Constructeur

#Region "Variables"

    ''' <summary>
    ''' False while Formulaire_Configurer loads the record, set True only after loading and
    ''' localisation are done.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
#End Region 'Variables

#Region "Propriétés"
    Protected ReadOnly Property ClasseGestion() As claAppGestionCalendrier
        Get
            Return DirectCast(Me._oClassGestion, claAppGestionCalendrier)
        End Get
    End Property

    Public Property Annee() As Integer
        Get
            Return CType(upd_Annee.Value, Integer)
        End Get
        Set(ByVal Value As Integer)
            upd_Annee.Value = CType(Value, Decimal)
        End Set
    End Property
    Public Property Jour_Type() As String
        Get
            Return Me.txt_FiltreJoursType.BoxText
        End Get
        Set(ByVal value As String)
            ' The day record is opened read-only just to read its label, and Decharger runs
            ' whether or not Charger found it. If Charger fails, the specific-day option is still
            ' checked, but the box, the filter code and the week list keep their previous values.
            Dim l_Jour As New claAppGestionJour(Me._oBag, Me._oPlanning)
            l_Jour.Lecture_Seule = True
            Me.rdo_Filtre_Jour_Specifique.Checked = True
            If l_Jour.Charger(value) Then
                Me.txt_FiltreJoursType.BoxText = l_Jour.Enregistrement.LIB_JOUR_TYPE
                Me.txt_FiltreJoursType.Validate()
                Me._strJourFiltre = value
                Me.f_Remplit_Liste_Semaines()
            End If
            l_Jour.Decharger()
        End Set
    End Property

    Public Property Semaine_Type() As String
        Get
            Return Me.txt_FiltreSemaineType.BoxText
        End Get
        Set(ByVal value As String)
            ' Same pattern as Jour_Type: a failed Charger still checks the specific-week option
            ' but leaves the box, the filter and the list unchanged.
            Dim l_Semaine As New claAppGestionSemaine(Me._oBag, Me._oPlanning)
            l_Semaine.Lecture_Seule = True
            Me.rdo_Filtre_Semaine_Specifique.Checked = True
            If l_Semaine.Charger(value) Then
                Me.txt_FiltreSemaineType.BoxText = l_Semaine.Enregistrement.LIB_SEMAINE_TYPE
                Me.txt_FiltreSemaineType.Validate()
                Me._strSemaineFiltre = value
                Me.f_Remplit_Liste_Semaines()
            End If
            l_Semaine.Decharger()
        End Set
    End Property

    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return Me._blnActualisePlanning
        End Get
    End Property


#End Region 'Propriétés


#Region "Evenements du Formulaire"
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Enregistrer runs on every close, and the handler never sets e.Cancel.
        Me.ClasseGestion.Enregistrer()
    End Sub
#End Region 'Evènements du Formulaire

#Region "Fonctions Publiques"
    Public Overloads Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_CodeCalendrier As Object = Nothing, Optional ByVal p_DateVisualisee As Date = Nothing) As Boolean
        If Not MyBase.Formulaire_Configurer(p_Mode, p_CodeCalendrier) Then Return False

        ' An omitted Date arrives as Date.MinValue, which equals Nothing, so the view falls back
        ' to the current date and time.
        If p_DateVisualisee = Nothing Then
            Me._DateVisualisee = Now()
        Else
            Me._DateVisualisee = p_DateVisualisee
        End If
        Me._FormulaireCharge = False
        Me._blnCheckEnCours = True

        Me.fm_InitFenetre()
        Me.fm_InitGrille()
        ' If week 1 of the viewed year starts after the viewed date, the date belongs to the
        ' previous year's weeks. For example, if week 1 starts on 3 January, a viewed date of 1
        ' January takes the first branch.
        If CalreVo.Kernel.DateTimeTools.GetFirstDayOfFirstWeek(Me._DateVisualisee.Year) > Me._DateVisualisee Then
            upd_Annee.Value = CDec(CalreVo.Kernel.DateTimeTools.GetFirstDayOfYear(Me._DateVisualisee).Year - 1)
        Else
            upd_Annee.Value = CDec(Me._DateVisualisee.Year)
        End If


        ' Duplication passes the code as a string, and any other mode, including Visualiser, loads
        ' the existing record.
        If p_Mode = eModeSaisie.Initialiser Then
            Me.Formulaire_Saisie_Initialiser()
        ElseIf p_Mode = eModeSaisie.Dupliquer Then
            Me.Formulaire_Saisie_Dupliquer(CStr(p_CodeCalendrier))
        Else
            Me.Formulaire_Saisie_Charger(p_CodeCalendrier)
        End If

        Me.Formulaire_Localiser()

        Me._FormulaireCharge = True

        ' The year is applied again after loading and localisation, so the spinner ends on the
        ' viewed date's year whatever those steps left in it.
        If CalreVo.Kernel.DateTimeTools.GetFirstDayOfFirstWeek(Me._DateVisualisee.Year) > Me._DateVisualisee Then
            upd_Annee.Value = CDec(CalreVo.Kernel.DateTimeTools.GetFirstDayOfYear(Me._DateVisualisee).Year - 1)
        Else
            upd_Annee.Value = CDec(Me._DateVisualisee.Year)
        End If

        lis_Semaines.Focus()

        Me._blnCheckEnCours = False

        Return True

    End Function

#End Region 'Fonctions Publiques

#Region "Fonctions privées"
    Protected Overrides Sub Formulaire_Agencer()
        MyBase.Formulaire_Agencer()

        ' In view-only mode the base layout is extended by disabling the right panel, the
        ' week-type button, the annual checkbox and the copy button.
        If Me._ModeSaisie = eModeSaisie.Visualiser Then
            Me.Panel_Droite.Enabled = False
            Me.txt_Semaines_Type.RbtnEnabled = False
            Me.chk_SemaineType_Annuelle.Enabled = False
            Me.btn_Copier.Enabled = False
        End If
    End Sub

#End Region 'Fonctions privées

End Class
