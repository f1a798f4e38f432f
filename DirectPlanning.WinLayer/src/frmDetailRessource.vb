' Lets a user create, duplicate, view or edit one resource record. In service mode the resource is
' called a service, otherwise a machine. Formulaire_Configurer sets the order of work: it builds
' the unit-of-work list, lays out the form, localises the labels, loads or initialises the record,
' and then syncs the technical-element checkboxes and the enable states. Edited values stay in the
' controls until f_Positionne_Donnees_Enregistrement copies them into
' ClasseGestion.Enregistrement; validation and saving then run through the management object, and
' in forecast planning the save also recomputes the durations of the resource's tasks. The
' Action_Valider_* functions check the group, unit-of-work and operation codes against the
' planning datasets and chain enable states, so a missing unit of work disables the cadence,
' set-up and operation fields. The shared flags _FormulaireCharge and _blnActionEnCours mute event
' handlers and validations while the form sets up or reads itself.
Imports CalreVo
Imports CalreVo.Controls
Imports CalreVo.Kernel

''' <summary>
''' Detail form for a single resource. The constructor that takes the bag, planning, parent list and
''' palette is the one that creates the management object and sets the window title; every later
''' call goes through ClasseGestion.
''' </summary>
Public Class frmDetailRessource

#Region "Attributs privés"
    ''' <summary>
    ''' Palette handed to the colour picker and to the group, unit-of-work and operation detail
    ''' windows. The constructor replaces it with the caller's palette when one is given.
    ''' </summary>
    Private _oPalette As New claPaletteDP
    ''' <summary>
    ''' Reference colour for the second colour button. White means no reference yet, so the next
    ''' click asks the management object for the next free colour and keeps it; any other value is
    ''' the colour a click restores.
    ''' </summary>
    Private _Couleur_Initiale As Color = Color.White

    ''' <summary>
    ''' Group imposed on a new resource. It must be set before Formulaire_Configurer, which checks
    ''' it and empties it when GROUPE_RESSOURCE has no such code.
    ''' </summary>
    Private _Cod_Groupe_Ressource_Force As String = ""
    ''' <summary>
    ''' Label of the forced group, taken from its row when the forced code exists, and written into
    ''' the group label box when a new record opens.
    ''' </summary>
    Private _Lib_Groupe_Ressource_Force As String = ""
    Private _FormulaireModifie As Boolean
    '...AppDonnee
    Private _AppDonnee As AppLayer.claAppDonnee

    ''' <summary>
    ''' Local sorted copy of the units of work, headed by a placeholder row.
    ''' Formulaire_Charger_ComboBox fills it on each configure call.
    ''' </summary>
    Private _dt_UniteOeuvre As New dsUniteOeuvre.UNITE_OEUVREDataTable

    '...Paramètres
    Private _intHauteurParam As Integer

    '...Activité
    Private _blnActiviteRessource As Boolean

    ''' <summary>
    ''' Standard tooltip for the colour field; the same text is also set on the control's own
    ''' ToolTipTexte property.
    ''' </summary>
    Private _ToolTip As New ToolTip

    '... on veut savoir si la cadence a changé
    Private _intOldCadence As Integer
#End Region

#Region "Attributs publiques"

    '...Groupe de ressource forcé à la création d'une nouvelle ressource
    Public Property Cod_Groupe_Ressource_Force() As String
        Get
            Return _Cod_Groupe_Ressource_Force
        End Get
        Set(ByVal value As String)
            _Cod_Groupe_Ressource_Force = value
        End Set
    End Property

    ''' <summary>
    ''' Typed view of _oClassGestion. The argument constructor assigns a claAppGestionRessource, so
    ''' after that constructor the cast holds; every record access in this form goes through it.
    ''' </summary>
    Public ReadOnly Property ClasseGestion() As claAppGestionRessource
        Get
            Return CType(_oClassGestion, claAppGestionRessource)
        End Get
    End Property

#End Region

#Region "Méthodes publiques"
    '''<summary>
    ''' Méthode constructeur de 'frmDetailRessource'
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Builds only the designer controls. It creates no management object and sets no code
        ' column or title, so everything that reads ClasseGestion depends on the other
        ' constructor.
        MyBase.New()
        InitializeComponent()
    End Sub

    '''<summary>
    ''' Méthode constructeur de 'frmDetailRessource'
    ''' </summary>
    ''' <param name="p_oBag"></param>
    ''' <param name="p_oPlanning"></param>
    ''' <param name="p_frmListeParent"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_oBag As claBag, _
                                ByVal p_oPlanning As AppLayer.ClaAppPlanning, _
                                ByVal p_frmListeParent As frmAdvListeRoot, _
                                ByVal p_oPalette As kernel.claPalette)
        ' The base constructor receives the bag, planning and parent list; the lines below then
        ' rely on _oPlanning and _oBag being available.
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        ' With no palette a fresh default is used. A palette of any other type than claPaletteDP
        ' makes the CType throw InvalidCastException.
        If p_oPalette Is Nothing Then
            _oPalette = New claPaletteDP
        Else
            _oPalette = CType(p_oPalette, claPaletteDP)
        End If

        '...Gestion
        _oClassGestion = New AppLayer.claAppGestionRessource(p_oBag, p_oPlanning)

        ' Met à jour les tables des activités
        _oPlanning.dsActivite.UNITE_OEUVRE.Merge(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE, False)

        '...Initialise les variables propre à chaque paramètre / INIT
        InitializeComponent()

        ' Gives the base form the name of the resource key column.
        _strNomChampCode = _oPlanning.dsRessource.RESSOURCE.COD_RESSOURCEColumn.ColumnName
        ' In service mode the window title comes from the system registry (plural service title);
        ' otherwise it is the localised plural machine text. Formulaire_Localiser later sets this
        ' title again.
        If _oPlanning.Mode_Service Then
            _strTitreFenetre = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre( _
                                                Enumere.eChapitreSysRegistre.Planning, _
                                                eSousChapitreSysRegistre_General.Vue, _
                                                eCleSysRegistre_Ressource.Titre_Service_Pluriel))
        Else
            _strTitreFenetre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1541", "Machines")
        End If
    End Sub

#End Region

#Region "Méthodes privées"
#Region "Méthodes partagées"
    '''<summary>
    ''' Localisation du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Formulaire_Localiser()
        ' Runs the base localisation first, so the texts set here override it.
        MyBase.Formulaire_Localiser()

        ' The general tab shows the localised "Machine" text outside service mode and the
        ' registry's plural service title in service mode.
        If Not _oPlanning.Mode_Service Then
            ong_General.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1327", "Machine")
        Else
            ong_General.Text = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre( _
                                                Enumere.eChapitreSysRegistre.Planning, _
                                                eSousChapitreSysRegistre_General.Vue, _
                                                eCleSysRegistre_Ressource.Titre_Service_Pluriel))
        End If

        txt_Note.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1378", "Notes")
        ' The memo tab and the note field's label use the same resource entry.
        ong_Memo.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1378", "Notes")
        ong_Param.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1062", "Eléments techniques")
        txt_Couleur.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0677", "Couleur")

        txt_Cod_Unite_Oeuvre.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1778", "Unité d'œuvre (Quantités exprimées en)")

        txt_Cadence.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1779", "Cadence moyenne")
        txt_Duree_Reglage.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1780", "Durée moyenne de réglage")
        txt_Cod_Activite.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1781", "Opération par défaut")

        '... Max Length des codes et libellés du paramétrage
        txt_Cod.MaxLength = 50
        ' Typed input is limited to 50 characters for the code and 200 for the label.
        txt_Lib.MaxLength = 200

        ' This sets the window title again: in service mode it is the plural registry title,
        ' otherwise the singular machine text, which replaces the plural text set by the
        ' constructor. In service mode the code, group and label captions also come from registry
        ' keys.
        If _oPlanning.Mode_Service Then
            _strTitreFenetre = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre( _
                                                Enumere.eChapitreSysRegistre.Planning, _
                                                eSousChapitreSysRegistre_General.Vue, _
                                                eCleSysRegistre_Ressource.Titre_Service_Pluriel))
            txt_Cod.LabelText = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre( _
                                                Enumere.eChapitreSysRegistre.Planning, _
                                                eSousChapitreSysRegistre_General.Vue, _
                                                eCleSysRegistre_Ressource.Code_Service))
            txt_Cod_Groupe.LabelText = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre( _
                                                Enumere.eChapitreSysRegistre.Planning, _
                                                eSousChapitreSysRegistre_General.Vue, _
                                                eCleSysRegistre_Ressource.Libelle_Niveau_Ecart))
            txt_Lib.LabelText = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre( _
                                                Enumere.eChapitreSysRegistre.Planning, _
                                                eSousChapitreSysRegistre_General.Vue, _
                                                eCleSysRegistre_Ressource.Titre_Service_Singulier))
        Else
            _strTitreFenetre = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1327", "Machine")
            txt_Cod.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1741", "Code machine")
            txt_Cod_Groupe.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0196", "Section")
            txt_Lib.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1742", "Libellé machine")
        End If

        '...ToolTip
        _ToolTip.SetToolTip(txt_Couleur, _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible"))
        ' The same localised text goes on the standard tooltip and on the control's own tooltip
        ' property.
        txt_Couleur.ToolTipTexte = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible")

        '...Label
        ln_Donnees_Technique.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1782", "Données techniques")
        ln_Zones_Param.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1676", "Données complémentaires")
        lin_donne_comp_2.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1783", "Pour saisir les données techniques ci-dessous, vous devez saisir une unité d'œuvre pour cette machine :")
        lbl_Element_technique.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1784", "Veuillez décocher les éléments techniques qui n'ont pas d'intérêt ou pas de sens pour cette machine :")

        ' Localisation of the note editor's toolbar is handed to the main window.
        frmMain.DefInstance.WinMain.Localiser_NotePad(txt_Note)
    End Sub

    '''<summary>
    ''' Configure du formulaire
    ''' </summary>
    ''' <remarks></remarks>
  Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_CodeDonnee As Object = Nothing) As Boolean
        ' Order of work: base configuration, check of the forced group, unit-of-work list, layout,
        ' labels, data load, checkbox sync, activity and unit-of-work enable states, and finally
        ' _FormulaireCharge. Layout must come before loading because loading writes into the
        ' dynamic parameter zones and the checkboxes that Formulaire_Agencer creates.
        MyBase.Formulaire_Configurer(p_Mode, p_CodeDonnee)

        ' A forced group code that no longer exists is dropped without a message, so the new
        ' record opens with an empty group rather than an unknown one.
        If Me._Cod_Groupe_Ressource_Force.Length > 0 Then
            Dim LigneGroupe As dsGroupeRessource.GROUPE_RESSOURCERow
            LigneGroupe = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(_Cod_Groupe_Ressource_Force)
            If LigneGroupe Is Nothing Then
                _Cod_Groupe_Ressource_Force = ""
            Else
                _Lib_Groupe_Ressource_Force = LigneGroupe.LIB_GROUPE_RESSOURCE
            End If
        End If

        '...nécessaire car utilisé par la ComboBox des Unités d'œuvre par la méthode 'Formulaire_Saisie_Initialiser_Ouverture'
        Formulaire_Charger_ComboBox()

        ' Creates the parameter zones, the technical-element checkboxes and the tab set that the
        ' loading steps below fill.
        Formulaire_Agencer()

        ' Runs after layout and before loading, so the labels and maximum lengths are in place
        ' when values are written.
        Formulaire_Localiser()

        '...Chargement 
        If p_Mode = eModeSaisie.Ajout Then
            ' In add mode, initialisation closes the form when the management object cannot create
            ' a record; the IsDisposed test turns that into a False result.
            Formulaire_Saisie_Initialiser_Ouverture()
            If Me.IsDisposed Then
                Return False
            End If
        ElseIf p_Mode = eModeSaisie.Duplication Then
            ' Duplication is delegated to the base with the source record's code; no load check
            ' follows on this path.
            Formulaire_Saisie_Dupliquer(p_CodeDonnee)
        Else
            ' Consultation and modification load the record by code; a failed load reported by
            ' EstCharger makes configuration return False.
            Formulaire_Saisie_Charger(p_CodeDonnee)
            If Not ClasseGestion.EstCharger Then
                Return False
            End If
        End If

        '...Elements Techniques
        f_Formulaire_Charge_Ressource_Elements_Technique()

        '...Activités
        Formulaire_Agencer_Activite()

        ' Runs after loading because it depends on the unit-of-work text now in the fields and on
        ' the mode.
        Formulaire_Agencer_Unite_Oeuvre()

        ' A non-empty note puts the memo tab in its alert state, so a saved note is visible from
        ' the general tab.
        If Not String.IsNullOrEmpty(txt_Note.BoxText) Then
            ong_Memo.TabState = VSCustomTabPage.eTabState.Point_Alerte
        End If

        ' Set only now. Pickers, detail windows and the checkbox handler test this flag, so
        ' anything triggered during loading is ignored.
        _FormulaireCharge = True
        If Not Me.IsDisposed Then
            ' The code is editable only in add and duplication modes; otherwise the label field
            ' takes the focus.
            If Not txt_Cod.ReadOnly Then
                ActiveControl = txt_Cod
            Else
                ActiveControl = txt_Lib
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills _dt_UniteOeuvre: first a placeholder row with the localised "not filled" text, because
    ''' a typed table cannot hold an empty line, then every unit of work imported in label order.
    ''' </summary>
    Private Sub Formulaire_Charger_ComboBox()
        '... Feinte car pas de ligne vide possible dans une table typée
        Dim row_uo As dsUniteOeuvre.UNITE_OEUVRERow

        ' The placeholder row comes first so that it heads the list.
        row_uo = _dt_UniteOeuvre.InitNewRow(0)
        row_uo.LIB_UNITE_OEUVRE = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1769", "<Non renseigné>")
        _dt_UniteOeuvre.AddUNITE_OEUVRERow(row_uo)

        ' An empty filter selects every row, and the second argument sorts them by label.
        For Each row_uo In _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Select("", _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.LIB_UNITE_OEUVREColumn.ColumnName)
            _dt_UniteOeuvre.ImportRow(row_uo)
        Next
    End Sub

    '''<summary>
    ''' Agencement du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Formulaire_Agencer()
        Dim _strNom As String

        Dim intNumParam As Integer = 0       ' Nombre de paramètres attribués à la famille de la ressource
        ' Read once here; the same test is repeated on _oPlanning.Mode_Service further down.
        Dim blnModeService As Boolean = _oPlanning.Mode_Service

        '...Zone de texte
        txt_Cod.ReadOnly = Not (_ModeSaisie = eModeSaisie.Ajout OrElse _ModeSaisie = eModeSaisie.Duplication)

        ' The code field above is editable only in add and duplication modes. Consultation
        ' additionally locks every other input and disables the colour, picker and detail buttons.
        If _ModeSaisie = eModeSaisie.Consultation Then
            txt_Lib.ReadOnly = True
            txt_Note.ReadOnly = True
            txt_Couleur.RbtnEnabled = False
            txt_Couleur.Rbtn2Enabled = False

            txt_Cod_Groupe.ReadOnly = True
            txt_Cod_Activite.ReadOnly = True
            txt_Cod_Unite_Oeuvre.ReadOnly = True
            txt_Lib_Activite.RbtnEnabled = False
            txt_Lib_Groupe.RbtnEnabled = False
            txt_Lib_Unite_Oeuvre.RbtnEnabled = False

            txt_Cadence.ReadOnly = True
            txt_Duree_Reglage.ReadOnly = True
        End If

        '   Gestion des champs paramétrables de la fiche ressource
        tabpan_Param.SuspendLayout()
        ' The parameter layout is suspended and its row styles cleared before the zones are added,
        ' and resumed after the loop.
        tabpan_Param.RowStyles.Clear()

        ' Counts only the slots that have a label, so the shown zones are packed with no gaps.
        intNumParam = 0     ' on initialise le nombre de paramètres par défaut
        _strNom = ""
        Dim typeZone As eNumTypeZone
        ' Ten fixed registry slots, each with a label key and a zone-type key. A slot is shown
        ' only when its label is not blank; its slot number stays the zone number used for
        ' DONNEE_PARAM, while intNumParam gives its row. Example: labels only in slots 2 and 5
        ' make slot 2 row 1 (top 26) and slot 5 row 2 (top 52), and leave the panel 78 pixels
        ' high.
        For i_par As Integer = 1 To 10
            Select Case i_par
                Case 1
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                eSousChapitreSysRegistre_General.Vue, _
                                                eCleSysRegistre_Ressource.Libelle_Zone_Parametre_1))
                    ' The registry value is converted with CInt and then cast to eNumTypeZone; a
                    ' value that CInt cannot convert throws here, even for a slot whose label is
                    ' blank.
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                                eSousChapitreSysRegistre_General.Vue, _
                                                                eCleSysRegistre_Ressource.Type_Zone_Parametre_1)), eNumTypeZone)
                Case 2
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                           eSousChapitreSysRegistre_General.Vue, _
                                                           eCleSysRegistre_Ressource.Libelle_Zone_Parametre_2))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                                eSousChapitreSysRegistre_General.Vue, _
                                                                eCleSysRegistre_Ressource.Type_Zone_Parametre_2)), eNumTypeZone)
                Case 3
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                           eSousChapitreSysRegistre_General.Vue, _
                                                           eCleSysRegistre_Ressource.Libelle_Zone_Parametre_3))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                                eSousChapitreSysRegistre_General.Vue, _
                                                                eCleSysRegistre_Ressource.Type_Zone_Parametre_3)), eNumTypeZone)
                Case 4
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                            eSousChapitreSysRegistre_General.Vue, _
                                                            eCleSysRegistre_Ressource.Libelle_Zone_Parametre_4))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                               eSousChapitreSysRegistre_General.Vue, _
                                                               eCleSysRegistre_Ressource.Type_Zone_Parametre_4)), eNumTypeZone)
                Case 5
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                           eSousChapitreSysRegistre_General.Vue, _
                                                           eCleSysRegistre_Ressource.Libelle_Zone_Parametre_5))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                                eSousChapitreSysRegistre_General.Vue, _
                                                                eCleSysRegistre_Ressource.Type_Zone_Parametre_5)), eNumTypeZone)
                Case 6
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                           eSousChapitreSysRegistre_General.Vue, _
                                                           eCleSysRegistre_Ressource.Libelle_Zone_Parametre_6))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                               eSousChapitreSysRegistre_General.Vue, _
                                                               eCleSysRegistre_Ressource.Type_Zone_Parametre_6)), eNumTypeZone)
                Case 7
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                           eSousChapitreSysRegistre_General.Vue, _
                                                           eCleSysRegistre_Ressource.Libelle_Zone_Parametre_7))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                              eSousChapitreSysRegistre_General.Vue, _
                                                              eCleSysRegistre_Ressource.Type_Zone_Parametre_7)), eNumTypeZone)
                Case 8
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                            eSousChapitreSysRegistre_General.Vue, _
                                                            eCleSysRegistre_Ressource.Libelle_Zone_Parametre_8))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                               eSousChapitreSysRegistre_General.Vue, _
                                                               eCleSysRegistre_Ressource.Type_Zone_Parametre_8)), eNumTypeZone)
                Case 9
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                           eSousChapitreSysRegistre_General.Vue, _
                                                           eCleSysRegistre_Ressource.Libelle_Zone_Parametre_9))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                               eSousChapitreSysRegistre_General.Vue, _
                                                               eCleSysRegistre_Ressource.Type_Zone_Parametre_9)), eNumTypeZone)
                Case 10
                    _strNom = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                           eSousChapitreSysRegistre_General.Vue, _
                                                           eCleSysRegistre_Ressource.Libelle_Zone_Parametre_10))
                    typeZone = CType(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.Planning, _
                                                                eSousChapitreSysRegistre_General.Vue, _
                                                                eCleSysRegistre_Ressource.Type_Zone_Parametre_10)), eNumTypeZone)
            End Select
            ' The zone type is read for every slot, but only labelled slots get a control, and
            ' they get the trimmed label.
            If _strNom.Trim.Length > 0 Then
                intNumParam += 1
                f_Formulaire_Ajouter_TextBox_LibParam(i_par, intNumParam, _strNom.Trim, typeZone)
            End If
        Next i_par

        ' With no labelled slot the whole parameter panel is hidden. _intHauteurParam then keeps
        ' whatever value it had, 0 on the first call.
        If intNumParam = 0 Then
            pnl_Zones_Param.Visible = False
        End If

        tabpan_Param.ResumeLayout()

        ' Adds a 13-pixel margin below the parameter zones before the height calculation.
        _intHauteurParam += 13

        Dim intHauteurMinimale As Integer
        ' Minimum height = 20 + tab header height + general panel + technical panel (outside
        ' service mode only) + parameter height + bottom panel + 10. Example: 22 + 200 + 150 + 91
        ' + 40 around the fixed 30 gives 533 pixels.
        intHauteurMinimale = CInt(20 + _
        ongr_Ressource.ItemSize.Height + _
        pnl_General.Height + _
        IIf(Not _oPlanning.Mode_Service, pnl_Donnees_Technique.Height, 0) + _
        _intHauteurParam + pan_Bas.Height + 10)

        ' The form is only enlarged here, never shrunk.
        If intHauteurMinimale > Me.Height Then
            Me.Height = intHauteurMinimale
        End If

        '...Ajout des contrôles pour les éléments techniques
        f_Formulaire_Ajouter_Elements_Technique()

        '...Positionne les tabs
        With ongr_Ressource.TabPages
            ' Tabs are rebuilt from scratch: the general and memo tabs always, the technical tab
            ' only outside service mode.
            .Clear()
            .Add(ong_General)
            .Add(ong_Memo)
            If Not _oPlanning.Mode_Service Then
                .Add(ong_Param)
            End If
        End With

        '...Positionne le focus
        txt_Cod.Focus()
    End Sub

    ''' <summary>
    ''' Without a unit-of-work label, cadence and set-up duration are disabled and the unit text is
    ''' removed. Otherwise the cadence unit reads "&lt;unit label&gt; / &lt;localised hour&gt;",
    ''' e.g. "pieces / hour".
    ''' </summary>
    Private Sub Formulaire_Agencer_Activite()
        If txt_Lib_Unite_Oeuvre.BoxText.Trim.Length = 0 Then
            txt_Cadence.LabelUnite = ""
            txt_Cadence.Enabled = False
            txt_Duree_Reglage.Enabled = False
        Else
            txt_Cadence.LabelUnite = txt_Lib_Unite_Oeuvre.BoxText & " / " & _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1785", "heure")
            txt_Cadence.Enabled = True
            txt_Duree_Reglage.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A new or duplicated record with no unit of work yet leaves the unit code freely editable.
    ''' Every other case checks whether the resource already appears in an operation's compatible
    ''' resources, and that link locks the code field.
    ''' </summary>
    Private Sub Formulaire_Agencer_Unite_Oeuvre()
        If (_ModeSaisie = eModeSaisie.Ajout OrElse _ModeSaisie = eModeSaisie.Duplication) AndAlso txt_Lib_Unite_Oeuvre.BoxText.Trim.Length = 0 Then
            txt_Lib_Unite_Oeuvre.RbtnEnabled = True
            txt_Cod_Unite_Oeuvre.ReadOnly = False
            txt_Cod_Unite_Oeuvre.LbtnEnabled = False
        Else
            ' _blnActiviteRessource is recomputed only in this branch. It also blocks the
            ' unit-of-work picker in txt_Lib_Unite_Oeuvre_RightButtonClick.
            _blnActiviteRessource = _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.ExistsActiviteByRessource(ClasseGestion.Enregistrement.COD_RESSOURCE)
            txt_Cod_Unite_Oeuvre.LbtnEnabled = True
            txt_Lib_Unite_Oeuvre.RbtnEnabled = Not (_ModeSaisie = eModeSaisie.Consultation)
            ' Read-only when in consultation or when the resource is already linked to an
            ' operation; editable only when neither holds.
            txt_Cod_Unite_Oeuvre.ReadOnly = Not (_ModeSaisie <> eModeSaisie.Consultation AndAlso Not _blnActiviteRessource)
        End If

        ' The detail button beside the unit code is enabled only while a code is present, whatever
        ' the branch above decided.
        If txt_Cod_Unite_Oeuvre.BoxText.Trim.Length = 0 Then
            txt_Cod_Unite_Oeuvre.LbtnEnabled = False
        Else
            txt_Cod_Unite_Oeuvre.LbtnEnabled = True
        End If
    End Sub

#Region "Paramètres pour la gestion d'un champ dynamique"
    '''<summary>
    ''' Ajout d'un textbox par paramètre
    ''' </summary>
    ''' <param name="p_NumParam"></param>
    ''' <param name="p_NumPanel"></param>
    ''' <param name="p_Label"></param>
    ''' <remarks></remarks>
    Private Sub f_Formulaire_Ajouter_TextBox_LibParam(ByVal p_NumParam As Integer, _
                                                      ByVal p_NumPanel As Integer, _
                                                      ByVal p_Label As String, _
                                                      ByVal p_typeZone As eNumTypeZone)

        ' The control is created first, but the method stops if a control for this slot already
        ' exists anywhere in the panel (Find searches recursively by name), so laying out again
        ' adds no duplicate.
        Dim ctlSaisieZoneParam As New ctlSaisieZoneParametrable
        If pnl_Zones_Param.Controls.Find("ctlSaisieZoneParametrable_" & p_NumParam, True).Length > 0 Then
            Exit Sub
        End If
        ctlSaisieZoneParam.Name = "ctlSaisieZoneParametrable_" & p_NumParam
        ' Every zone receives the general phone-country setting from the registry, whatever its
        ' type.
        ctlSaisieZoneParam.PaysTelephone = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(Enumere.eChapitreSysRegistre.SystemeGeneral, _
        eSousChapitreSysRegistre_General.Tous, _
        eCleSysRegistre_General.Pays_Telephone))
        ctlSaisieZoneParam.Type = p_typeZone
        ctlSaisieZoneParam.Numero_Zone = p_NumParam
        With ctlSaisieZoneParam
            ' Rows are 26 pixels apart and each zone is 20 high, leaving a 6-pixel gap. Each zone
            ' is aligned on the label field's left edge and width, and PositionGauche 243 is
            ' handed to the control.
            .Top = p_NumPanel * 26
            .Height = 20
            .Visible = True
            .Label = p_Label
            .Left = txt_Lib.Left
            .PositionGauche = 243
            .Width = txt_Lib.Width
        End With
        pnl_Zones_Param.Controls.Add(ctlSaisieZoneParam)
        ' Panel height leaves one spare row: the third shown zone gives (3 + 1) × 26 = 104. Rows
        ' are added in increasing order, so the last call leaves the largest value in
        ' _intHauteurParam.
        pnl_Zones_Param.Height = (p_NumPanel + 1) * 26
        _intHauteurParam = (p_NumPanel + 1) * 26

        ' In consultation each zone is also made read-only, matching the other fields.
        If _ModeSaisie = eModeSaisie.Consultation Then
            ctlSaisieZoneParam.LectureSeule = True
        End If
    End Sub
#End Region

#Region "Elements techniques"

    ''' <summary>
    ''' Adds one checkbox per configured technical element, in NUM_ELEMENT_TECHNIQUE order. Each
    ''' starts checked and carries its element number in Tag, which
    ''' f_Formulaire_Charge_Ressource_Elements_Technique and the change handler rely on.
    ''' </summary>
    Private Sub f_Formulaire_Ajouter_Elements_Technique()
        Dim intTopReference As Integer
        Dim intCompteLigne As Integer
        Dim checkbo_Element_technique As VSCheckBox = Nothing

        ' Panel height is taken before any checkbox is added; it is the reference for the growth
        ' below.
        intTopReference = pnl_Element_technique.Height

        For Each dr As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow _
            In _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.Select("", "NUM_ELEMENT_TECHNIQUE")
            intCompteLigne += 1
            checkbo_Element_technique = New VSCheckBox
            checkbo_Element_technique.LabelText = dr.LABEL_ELEMENT_TECHNIQUE
            checkbo_Element_technique.Tag = dr.NUM_ELEMENT_TECHNIQUE
            checkbo_Element_technique.Width = pnl_Element_technique.Width
            ' Rows start at 26 and step by 26, so the first checkbox sits one row below the
            ' panel's top.
            checkbo_Element_technique.Top = intCompteLigne * 26
            checkbo_Element_technique.Left = 3
            checkbo_Element_technique.Checked = True
            checkbo_Element_technique.Visible = True
            pnl_Element_technique.Controls.Add(checkbo_Element_technique)

            ' In consultation no handler is attached, so these boxes never reach the management
            ' object.
            If _ModeSaisie = eModeSaisie.Consultation Then
                checkbo_Element_technique.Enabled = False
            Else
                AddHandler checkbo_Element_technique.CheckedChanged, AddressOf Element_Technique_CheckChanged
            End If

        Next

        ' Grows the form when the last checkbox lies below the panel: panel height 100 with six
        ' elements puts the last at 156, and the form grows by 156 + 26 − 100 = 82. With no
        ' elements nothing changes.
        If checkbo_Element_technique IsNot Nothing AndAlso pnl_Element_technique.Height < checkbo_Element_technique.Top Then
            Me.Height += checkbo_Element_technique.Top + 26 - intTopReference
        End If
    End Sub

    ''' <summary>
    ''' Sélectionne ou désélectionne la vue des éléments techniques pour ce familles de ressources
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Formulaire_Charge_Ressource_Elements_Technique()
        ' Unchecks the box of every element that the management object reports as inactive; every
        ' other box keeps its current state, which is checked after creation or after
        ' initialisation.
        Dim tab_Ressource_Elements As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow() = CType(_oClassGestion, claAppGestionRessource).Enregistrement.GetRESSOURCE_ELEMENT_TECHNIQUERows()

        ' on boucle sur les éléments techniques devant être masqués
        For Each dr As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow In ClasseGestion.Elements_Techniques_Inactifs()
            ' et on boucle sur les checkbox de la vue
            For Each ctrl_Controls As Control In pnl_Element_technique.Controls
                ' On ne cherche que les contrôles de type case à cocher
                If ctrl_Controls.GetType Is GetType(VSCheckBox) Then
                    ' Only VSCheckBox controls are examined, and the inner loop stops at the first
                    ' box whose Tag matches.
                    Dim checkbo_Element_technique As VSCheckBox
                    ' on cherche celui qui a le même code dans le tag de la checkbox
                    checkbo_Element_technique = CType(ctrl_Controls, VSCheckBox)
                    ' Tag is an Object, so this comparison with the element number is resolved at
                    ' run time.
                    If checkbo_Element_technique.Tag = dr.NUM_ELEMENT_TECHNIQUE Then
                        ' This runs during Formulaire_Configurer, before _FormulaireCharge is
                        ' True, so the change handler ignores it and no check by the management
                        ' object takes place.
                        checkbo_Element_technique.Checked = False
                        'on arrête la boucle
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sauvegarde du paramètre en base lors du changement de sélection d'une checkbox des éléments techniques
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Element_Technique_CheckChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Each user change is submitted to the management object with the element number and the
        ' new state. On refusal the box is flipped back; _FormulaireCharge is dropped around the
        ' flip so the CheckedChanged it raises is not submitted again.
        Dim checkbo_Element_technique As VSCheckBox = CType(sender, VSCheckBox)
        If Me._FormulaireCharge Then
            If Not ClasseGestion.Controle_Element_Technique_Change(CInt(checkbo_Element_technique.Tag), checkbo_Element_technique.Checked) Then
                'on bloque l'action
                _FormulaireCharge = False
                'on inverse la sélection de la checkbox
                checkbo_Element_technique.Checked = Not checkbo_Element_technique.Checked
                ' Restored right away, so later user clicks are checked again.
                _FormulaireCharge = True
            End If
        End If
    End Sub

#End Region
#End Region

#Region " Gestion de la saisie/modification de la donnée "

    '''<summary>
    ''' Initialisation des données du formulaire lors de l'ouverture
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Saisie_Initialiser_Ouverture()
        ' The forced group is written before initialisation. Initialiser does not clear the group
        ' field, and its silent group validation then fills the label or marks an unknown code.
        txt_Cod_Groupe.BoxText = _Cod_Groupe_Ressource_Force
        txt_Lib_Groupe.BoxText = _Lib_Groupe_Ressource_Force

        Formulaire_Saisie_Initialiser()
    End Sub

    ''' <summary>
    ''' Discards any pending or loaded record, then asks the management object for a new empty one;
    ''' failure closes the form. The controls are reset to the new record's defaults afterwards.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Initialiser()
        Dim ctl_Controle As Control
        Dim ctlSaisiChampLibre As ctlSaisieZoneParametrable
        Dim checkbo_Element_technique As VSCheckBox

        _oClassGestion.Annuler()
        _oClassGestion.Decharger()

        If Not _oClassGestion.Ajouter("") Then
            ' Formulaire_Configurer detects the close through IsDisposed and reports failure.
            Me.Close()
            Exit Sub
        End If

        '...Initialise la couleur de la donnée
        txt_Couleur.BoxRoBackColor = Color.White

        '...Initialise la zone "Principal"
        txt_Cod.BoxText = ""
        ' Code and label are emptied; the group field is left alone so a forced group survives.
        txt_Lib.BoxText = ""

        '...Initialise les champs dans l'onglet "Mémo"
        txt_Note.BoxRtf = ""

        '...Initialise les champs paramétrables
        For Each ctl_Controle In pnl_Zones_Param.Controls
            ' Every dynamic zone is emptied and given the localised over-length message it shows
            ' when a value exceeds the field capacity.
            If ctl_Controle.GetType() Is GetType(ctlSaisieZoneParametrable) Then
                ctlSaisiChampLibre = CType(ctl_Controle, ctlSaisieZoneParametrable)
                ctlSaisiChampLibre.Valeur = ""
                ctlSaisiChampLibre.Texte_Longueur_Champ = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3311", "La valeur dépasse la capacité de stockage du champ de donnée.%/Vous ne pouvez pas enregistrer cette valeur")
            End If
        Next

        '... on coche chaque élément technique
        For Each ctl_control As Control In pnl_Element_technique.Controls
            ' Every technical checkbox goes back to checked, the default for a new resource.
            If ctl_control.GetType() Is GetType(VSCheckBox) Then
                checkbo_Element_technique = CType(ctl_control, VSCheckBox)
                checkbo_Element_technique.Checked = True
            End If
        Next

        ' The colour comes from the new record's COULEUR, stored as an ARGB integer. The same
        ' colour becomes the reference for the second colour button; if it is white, that button
        ' fetches the next free colour instead.
        txt_Couleur.BoxRoBackColor = Color.FromArgb(CInt(_oClassGestion.Enregistrement("COULEUR")))
        _Couleur_Initiale = Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)

        ' The unit-of-work label is cleared; the silent unit validation below then decides which
        ' dependent fields stay usable.
        txt_Lib_Unite_Oeuvre.BoxText = String.Empty

        '...Initialise l'activité / les résources compatibles
        txt_Cadence.BoxText = "0"
        ' Defaults: cadence 0 and set-up 00:00.
        txt_Duree_Reglage.BoxText = "00:00"

        ' With an empty unit code, the silent validation clears and disables operation, cadence
        ' and set-up. Group validation then fills the label of a forced group or marks it salmon.
        Action_Valider_Unite_Oeuvre(True)
        Action_Valider_Groupe_Ressource(True)

        ' Each new entry starts on the general tab.
        ongr_Ressource.SelectTab(ong_General)

        txt_Cod.Focus()

        ' Marks the new record as not yet saved.
        _SaisieEnregistree = False

    End Sub

    Public Overrides Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)
        ' After the base load, remembers the stored average cadence. On save it tells whether the
        ' cadence changed, which decides whether task passage durations are recomputed.
        MyBase.Formulaire_Saisie_Charger(p_Code)
        _intOldCadence = ClasseGestion.Enregistrement.CADENCE_MOYENNE
        ' Resets the colour reference, so the second colour button on a loaded record first
        ' fetches the next free colour.
        _Couleur_Initiale = Color.White
    End Sub

    ''' <summary>
    ''' Copies the current record into the controls. It is the counterpart of
    ''' f_Positionne_Donnees_Enregistrement, and both must cover the same fields for change
    ''' detection to work.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()
        Dim ctlSaisiChampLibre As ctlSaisieZoneParametrable

        ' Without a record nothing is written, and the controls keep their previous values.
        If ClasseGestion.Enregistrement Is Nothing Then Exit Sub

        '...Codes
        txt_Couleur.BoxRoBackColor = Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)

        ' The group label is looked up in GROUPE_RESSOURCE from the stored code.
        txt_Cod_Groupe.BoxText = ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE
        txt_Lib_Groupe.BoxText = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.GetLibelle(ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE)
        txt_Cod.BoxText = ClasseGestion.Enregistrement.COD_RESSOURCE
        txt_Lib.BoxText = ClasseGestion.Enregistrement.LIB_RESSOURCE

        txt_Note.BoxRtf = ClasseGestion.Enregistrement.MEMO_RESSOURCE

        '... Unite Oeuvre + Cadence + Duree Reglage + Activite
        txt_Cod_Unite_Oeuvre.BoxText = ClasseGestion.Enregistrement.COD_UNITE_OEUVRE
        ' The unit label is set only when the record's related unit row exists; otherwise the box
        ' keeps its earlier text until the validation below clears it.
        If ClasseGestion.Enregistrement.UNITE_OEUVRERow IsNot Nothing Then
            txt_Lib_Unite_Oeuvre.BoxText = ClasseGestion.Enregistrement.UNITE_OEUVRERow.LIB_UNITE_OEUVRE
        End If

        txt_Cod_Activite.BoxText = ClasseGestion.Enregistrement.COD_ACTIVITE_DEFAUT
        ' The operation label is set only when the default operation code is found in ACTIVITE.
        If _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(ClasseGestion.Enregistrement.COD_ACTIVITE_DEFAUT) IsNot Nothing Then
            txt_Lib_Activite.BoxText = _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(ClasseGestion.Enregistrement.COD_ACTIVITE_DEFAUT).LIB_ACTIVITE
        End If
        ' Cadence is shown as plain text; set-up goes through the duration control's Valeur.
        txt_Cadence.BoxText = CStr(ClasseGestion.Enregistrement.CADENCE_MOYENNE)
        txt_Duree_Reglage.Valeur = ClasseGestion.Enregistrement.DUREE_REGLAGE

        ' Each zone shows DONNEE_PARAM at its slot number. The zone's Valeur is then written back
        ' into the matching SUP_DONNEE_PARAM_n column (e.g. slot 3 → "SUP_DONNEE_PARAM_3"), and a
        ' Nothing value becomes DBNull.
        For Each ctl As Control In pnl_Zones_Param.Controls
            If ctl.GetType Is GetType(ctlSaisieZoneParametrable) Then
                ctlSaisiChampLibre = CType(ctl, ctlSaisieZoneParametrable)
                ctlSaisiChampLibre.Valeur = ClasseGestion.Enregistrement.DONNEE_PARAM(ctlSaisiChampLibre.Numero_Zone)
                If ctlSaisiChampLibre.Valeur Is Nothing Then
                    ClasseGestion.Enregistrement("SUP_DONNEE_PARAM_" & ctlSaisiChampLibre.Numero_Zone) = DBNull.Value
                Else
                    ClasseGestion.Enregistrement("SUP_DONNEE_PARAM_" & ctlSaisiChampLibre.Numero_Zone) = ctlSaisiChampLibre.Valeur
                End If
            End If
        Next

        '...Initialise les groupes par défaut
        Action_Valider_Unite_Oeuvre(True)
        ' Silent validations refresh labels, colours and enable states. Unit of work runs first
        ' because an empty unit clears the operation that Action_Valider_Activite then checks.
        Action_Valider_Groupe_Ressource(True)
        Action_Valider_Activite(True)

        ' Focus goes to the label, because in modification and consultation the code is read-only.
        txt_Lib.Focus()
    End Sub

    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean
        ' -1 is the starting error code; Valider replaces it with the code of the failing field.
        Dim intErreur As Integer = -1

        ' Controls are copied into the record first, so validation sees what the user typed.
        f_Positionne_Donnees_Enregistrement()

        ' Messages from the management object are switched off during validation; the error text
        ' comes back through Dernier_Message and p_strMessage instead.
        _oClassGestion.Active_Evenement_Message = False
        If Not _oClassGestion.Valider(intErreur) Then

            ' Error codes 1, 2 and 3 move the focus to code, label and group; any other code
            ' leaves the focus where it is.
            Select Case intErreur
                Case 1      '...Focus sur Code
                    txt_Cod.Focus()
                Case 2      '...Focus sur Libellé
                    txt_Lib.Focus()
                Case 3      '...Focus sur le groupe
                    txt_Cod_Groupe.Focus()
            End Select

            ' Messaging is switched back on in both the failure and the success branch.
            _oClassGestion.Active_Evenement_Message = True

            '...Récupère le dernier message
            p_strMessage = _oClassGestion.Dernier_Message

            Return False
        Else
            _oClassGestion.Active_Evenement_Message = True
        End If

        Return True
    End Function

    ''' <summary>
    ''' Saves through the base, then, only when that returns Ok, updates the durations of the
    ''' resource's tasks in forecast planning and links the resource to its default operation. On
    ''' any other base result that result is returned unchanged.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As MsgBoxResult
        Dim intIdentifiant As Integer
        Dim blnEnregistrer As Boolean = True
        Dim listeTachesImaginaire As New List(Of Integer)
        Dim strWhere As String
        Dim strMessage As String
        Dim intDureeReglage As Integer
        Dim intDureePassage As Integer
        Dim intCadence As Integer
        ' Helpers for linking the resource to its default operation after the task update.
        Dim claAppGActiviteRessource As New claAppGestionActiviteRessource(_oBag, _oPlanning)
        Dim claAppGActivite As New claAppGestionActivite(_oBag, _oPlanning)

        ' The value assigned to the function name is what is returned when the Ok branch below is
        ' skipped.
        Formulaire_Saisie_Enregistrer = MyBase.Formulaire_Saisie_Enregistrer(p_Confirmer)

        If Formulaire_Saisie_Enregistrer = MsgBoxResult.Ok Then
            'mettre à jour les durées de réglages de toutes les tâches de la ressource
            '                contenant la durée de réglage par défaut
            '                si elles ne sont pas imposées
            strWhere = ""
            ' Tasks are touched only in forecast planning, and then only those of this resource
            ' among the current rows.
            If _oPlanning.Type_Planning = eTypePlanning.Previsionnel Then
                ' PrepareString formats the resource code for the Select filter.
                strWhere = "COD_RESSOURCE = " & SqlTools.PrepareString(ClasseGestion.Enregistrement.COD_RESSOURCE)
                Dim row_tache_previ() As dsTache.TACHERow = CType(_oPlanning.dsTache.TACHE.Select(strWhere, "", DataViewRowState.CurrentRows), dsTache.TACHERow())
                Dim claAppGestTache As New AppLayer.claAppGestionTache(_oBag, _oPlanning)
                Dim claModifTache As AppLayer.claModifTache
                Dim blnModificationTache As Boolean

                ' blnEnregistrer and blnModificationTache are reset per task; one task gestion
                ' object is reused for every row and unloaded at the end of each pass.
                For Each row_tache As dsTache.TACHERow In row_tache_previ
                    blnModificationTache = False
                    blnEnregistrer = False
                    claModifTache = New AppLayer.claModifTache(row_tache.ID_TACHE)
                    ' Loaded with False as second argument; a task that fails to load is skipped
                    ' without a message.
                    If claAppGestTache.Charger(row_tache.ID_TACHE, False) Then
                        If claAppGestTache.Mode = eModeSaisie.Ajout Or claAppGestTache.Mode = eModeSaisie.Duplication Then
                            ' modification de la durée de réglage si: non imposée et non impactée par saisie locale
                            If Not claAppGestTache.Enregistrement.FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE Then
                                ' A set-up time not marked as imposed is recomputed automatically;
                                ' an imposed one keeps its current value.
                                intDureeReglage = claAppGestTache.Calcul_Temps_Reglage_Automatique()
                            Else
                                intDureeReglage = claAppGestTache.Duree_Reglage_Prevue
                            End If

                            If Not claAppGestTache.Enregistrement.FLAG_IMPOSE_DUREE_PASSAGE_PREVUE Then
                                ' Same rule for the passage time, with its own imposed flag.
                                intDureePassage = claAppGestTache.Calcul_Temps_Passage_Automatique()
                            Else
                                intDureePassage = claAppGestTache.Duree_Passage_Prevue
                            End If

                            ' If either duration is positive, both are applied. If both are zero,
                            ' both are marked imposed, the task is flagged SUP_A_CONTROLER = 1 and
                            ' its identifier is listed once, so it keeps its old durations instead
                            ' of collapsing to zero and the user is warned below.
                            If intDureeReglage > 0 OrElse intDureePassage > 0 Then
                                claAppGestTache.Duree_Reglage_Prevue = intDureeReglage
                                claAppGestTache.Duree_Passage_Prevue = intDureePassage

                                blnEnregistrer = True
                            Else
                                'on indique qu'il faudra signaler la tache
                                claAppGestTache.Imposer_Duree_Reglage_Prevue = True
                                claAppGestTache.Imposer_Duree_Passage_Prevue = True
                                claAppGestTache.Enregistrement.SUP_A_CONTROLER = 1
                                If Not (listeTachesImaginaire.Contains(claAppGestTache.Identifiant)) Then
                                    listeTachesImaginaire.Add(claAppGestTache.Identifiant)
                                End If

                            End If

                            ' Only for tasks in add mode that were given durations above: a
                            ' non-imposed set-up takes the resource's default set-up. The passage
                            ' is revisited only when not imposed and the resource cadence differs
                            ' from the one remembered at load.
                            If blnEnregistrer And claAppGestTache.Mode = eModeSaisie.Ajout Then
                                If Not claAppGestTache.Enregistrement.FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE Then
                                    claAppGestTache.Duree_Reglage_Prevue = ClasseGestion.Enregistrement.DUREE_REGLAGE
                                    blnModificationTache = True
                                End If
                                If Not claAppGestTache.Enregistrement.FLAG_IMPOSE_DUREE_PASSAGE_PREVUE And Not (_intOldCadence = ClasseGestion.Enregistrement.CADENCE_MOYENNE) Then
                                    ' A zero passage is simply recomputed.
                                    If claAppGestTache.Duree_Passage_Prevue = 0 Then
                                        claAppGestTache.Duree_Passage_Prevue = claAppGestTache.Calcul_Temps_Passage_Automatique()
                                    Else
                                        If claAppGestTache.Enregistrement.QTE_PREVUE > 0 Then
                                            If claAppGestTache.Enregistrement.DUREE_PASSAGE_PREVUE > 0 Then
                                                ' Cadence implied by the task: quantity divided by
                                                ' the passage duration over 60. Example: QTE_PREVUE
                                                ' 120 and DUREE_PASSAGE_PREVUE 90 give 120 / 1.5 =
                                                ' 80. A zero duration gives 0; a quantity of 0 or
                                                ' less gives -1.
                                                intCadence = CInt(claAppGestTache.Enregistrement.QTE_PREVUE / (claAppGestTache.Enregistrement.DUREE_PASSAGE_PREVUE / 60))
                                            Else
                                                intCadence = 0
                                            End If
                                        Else
                                            intCadence = -1
                                        End If

                                        ' If the implied cadence equals the new or the old
                                        ' resource cadence, the task still follows the resource,
                                        ' so its passage is recomputed and unimposed. Otherwise it
                                        ' has its own pace and is marked imposed so later
                                        ' recalculations leave it alone.
                                        If intCadence = ClasseGestion.Enregistrement.CADENCE_MOYENNE Or intCadence = _intOldCadence Then
                                            claAppGestTache.Duree_Passage_Prevue = claAppGestTache.Calcul_Temps_Passage_Automatique()
                                            claAppGestTache.Enregistrement.FLAG_IMPOSE_DUREE_PASSAGE_PREVUE = False
                                        Else
                                            claAppGestTache.Enregistrement.FLAG_IMPOSE_DUREE_PASSAGE_PREVUE = True
                                        End If
                                        blnModificationTache = True
                                    End If
                                End If

                            End If

                        End If
                        ' Validation and save run for every task that loaded, including ones whose
                        ' mode skipped the recalculation. Saved tasks are recorded as fully
                        ' modified in ColModifTache; tasks that fail validation are cancelled.
                        If claAppGestTache.Valider(-1) Then
                            ' enregistrement de la tâche
                            claAppGestTache.Enregistrer()
                            claModifTache.ModifierTout()
                            _oPlanning.ColModifTache.Add(claModifTache)

                        Else
                            claAppGestTache.Annuler()
                        End If

                    End If
                    ' Unloaded each pass so the next task starts from a clean gestion object.
                    claAppGestTache.Decharger()
                Next
                'si la durée de réglage par défaut est nulle, alors on a potentiellement une tache imagunaire'
                '                    donc, si la tache était plannifiée alors il faut imposer la durée pour lui laisser'
                '                    sa place => on affiche un message'
                If listeTachesImaginaire.Count > 0 Then
                    ' One message lists the count of tasks whose durations were imposed: the
                    ' singular text for one task, the plural text with the count as %3 for more.
                    ' %1 and %2 are the resource code and label.
                    Dim titre As String
                    titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1786", "Contrôle de cohérence des tâches.")
                    If listeTachesImaginaire.Count = 1 Then
                        strMessage = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2856", " Sur la ressource « %1 - %2 », suite à un calcul automatique des durées, une tâche a vu ses durées imposées à leurs anciennes valeurs, plutôt que de voir ses durées réduites à zéro.%/%/Utilisez la fonction de mise en évidence pour visualiser et contrôler cette tâche.", ClasseGestion.Enregistrement.COD_RESSOURCE, ClasseGestion.Enregistrement.LIB_RESSOURCE)
                    Else
                        strMessage = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2857", " Sur la ressource « %1 - %2 », suite à un calcul automatique des durées, %3 tâches ont vu leurs durées imposées à leurs anciennes valeurs, plutôt que de voir leurs durées réduites à zéro.%/%/Utilisez la fonction de mise en évidence pour visualiser et contrôler ces tâches.", ClasseGestion.Enregistrement.COD_RESSOURCE, ClasseGestion.Enregistrement.LIB_RESSOURCE, CStr(listeTachesImaginaire.Count))
                    End If
                    MessageBox.Show(strMessage, titre, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If

            End If
            ' Without a default operation the save is complete.
            If ClasseGestion.Enregistrement.COD_ACTIVITE_DEFAUT.Trim.Length = 0 Then
                Return MsgBoxResult.Ok
            End If
            ' The default operation is loaded with its families, and the identifier returned for
            ' argument 1 is used. A result of -1 skips the link; failures of Ajouter or Valider
            ' are not reported, and Ok is returned anyway.
            If claAppGActivite.Charger(ClasseGestion.Enregistrement.COD_ACTIVITE_DEFAUT) Then
                claAppGActivite.Charger_RessourceFamille(False)
                intIdentifiant = claAppGActivite.ActiviteFamille.getIdentifiantFamille(1)
                If intIdentifiant <> -1 Then
                    If claAppGActiviteRessource.Ajouter(ClasseGestion.Enregistrement.COD_ACTIVITE_DEFAUT, ClasseGestion.Enregistrement.COD_RESSOURCE, intIdentifiant) Then
                        If claAppGActiviteRessource.Valider(-1) Then
                            claAppGActiviteRessource.Enregistrer()
                        End If
                    End If
                End If
            End If
            Return MsgBoxResult.Ok
        End If
    End Function

    ''' <summary>
    ''' Tells the base whether the form holds unsaved edits by comparing controls with the record
    ''' field by field; the first difference returns True. Validate is forced on the main fields
    ''' with _blnActionEnCours raised, so the Action_Valider_* functions return at once without
    ''' messages or colour changes.
    ''' </summary>
    Protected Overrides Function f_Controle_Modification() As Boolean
        Dim ctl_Controle As Control
        Dim ctlSaisiChampLibre As ctlSaisieZoneParametrable

        _blnActionEnCours = True
        txt_Lib.Validate()
        txt_Cod_Activite.Validate()
        txt_Cod_Groupe.Validate()
        txt_Duree_Reglage.Validate()
        txt_Cadence.Validate()
        _blnActionEnCours = False
        ' Each comparison is exact, so a code differing only by surrounding spaces counts as a
        ' change.
        If ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE <> txt_Cod_Groupe.BoxText Then Return True
        If ClasseGestion.Enregistrement.COD_RESSOURCE <> txt_Cod.BoxText Then Return True
        If ClasseGestion.Enregistrement.LIB_RESSOURCE <> txt_Lib.BoxText Then Return True
        ' Memo: an empty stored memo counts as changed only if the box has visible text, so the
        ' RTF markup of an empty editor is not a change. A non-empty memo is compared as RTF.
        If ClasseGestion.Enregistrement.MEMO_RESSOURCE.Trim.Length = 0 AndAlso txt_Note.BoxText.Trim.Length > 0 Then
            Return True
        ElseIf ClasseGestion.Enregistrement.MEMO_RESSOURCE.Trim.Length > 0 AndAlso ClasseGestion.Enregistrement.MEMO_RESSOURCE <> txt_Note.BoxRtf Then
            Return True
        End If

        ' For a new or duplicated record, colour is compared only while code and label are still
        ' empty. Once either is typed, the code or label comparison above has already returned
        ' True.
        If _ModeSaisie = eModeSaisie.Ajout Or _ModeSaisie = eModeSaisie.Duplication Then
            If txt_Cod.BoxText.Trim.Length = 0 AndAlso txt_Lib.BoxText.Trim.Length = 0 Then
                If ClasseGestion.Enregistrement.COULEUR <> txt_Couleur.BoxRoBackColor.ToArgb Then Return True
            End If
        Else
            If ClasseGestion.Enregistrement.COULEUR <> txt_Couleur.BoxRoBackColor.ToArgb Then Return True
        End If

        ' A unit-of-work code change counts even when cadence and set-up are unchanged.
        If ClasseGestion.Enregistrement.COD_UNITE_OEUVRE <> txt_Cod_Unite_Oeuvre.BoxText Then Return True

        '...Cadence
        If ClasseGestion.Enregistrement.CADENCE_MOYENNE <> txt_Cadence.Valeur Then Return True

        '...DUREE de reglage
        If ClasseGestion.Enregistrement.DUREE_REGLAGE <> txt_Duree_Reglage.Valeur Then Return True

        ' Default operation code is compared as typed; a differing label alone is not checked.
        If ClasseGestion.Enregistrement.COD_ACTIVITE_DEFAUT <> txt_Cod_Activite.BoxText Then Return True

        For Each ctl_Controle In pnl_Zones_Param.Controls
            If ctl_Controle.GetType() Is GetType(ctlSaisieZoneParametrable) Then
                ctlSaisiChampLibre = CType(ctl_Controle, ctlSaisieZoneParametrable)
                ' Each zone is validated first so its value is final, then compared with the
                ' stored DONNEE_PARAM of its slot.
                ctlSaisiChampLibre.Validate()
                If ctlSaisiChampLibre.ControleChangementDonnee(ClasseGestion.Enregistrement.DONNEE_PARAM(ctlSaisiChampLibre.Numero_Zone)) Then Return True
            End If
        Next

        ' Returns the management object's own modified state when no field differs.
        If _oClassGestion.EstModifie Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the controls into the record before validation and save. _blnActionEnCours is raised
    ''' so the Validate calls do not trigger the Action_Valider_* checks.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()
        Dim ctl As Control
        Dim ctlSaisiChampLibre As ctlSaisieZoneParametrable

        _blnActionEnCours = True

        txt_Cod.Validate()
        txt_Lib.Validate()
        txt_Cod_Unite_Oeuvre.Validate()
        txt_Cod_Activite.Validate()


        ' Code and label are trimmed on the way in; the group, unit and operation codes are copied
        ' as they are.
        ClasseGestion.Enregistrement.COD_RESSOURCE = txt_Cod.BoxText.Trim
        ClasseGestion.Enregistrement.LIB_RESSOURCE = txt_Lib.BoxText.Trim
        ClasseGestion.Enregistrement.COULEUR = txt_Couleur.BoxRoBackColor.ToArgb
        ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE = txt_Cod_Groupe.BoxText
        ClasseGestion.Enregistrement.MEMO_RESSOURCE = txt_Note.BoxRtf

        ClasseGestion.Enregistrement.COD_UNITE_OEUVRE = txt_Cod_Unite_Oeuvre.BoxText
        ClasseGestion.Enregistrement.COD_ACTIVITE_DEFAUT = txt_Cod_Activite.BoxText


        ' Without a unit of work, cadence and set-up are forced to 0 whatever the disabled
        ' controls hold.
        If ClasseGestion.Enregistrement.COD_UNITE_OEUVRE.Trim.Length = 0 Then
            ClasseGestion.Enregistrement.CADENCE_MOYENNE = 0
            ClasseGestion.Enregistrement.DUREE_REGLAGE = 0
        Else
            ' Val reads the leading number of the text, and CInt rounds half to even: "12abc"
            ' gives 12, "" gives 0, "12.5" gives 12 and "13.5" gives 14.
            ClasseGestion.Enregistrement.CADENCE_MOYENNE = CInt(Val(txt_Cadence.BoxText))
            ClasseGestion.Enregistrement.DUREE_REGLAGE = CInt(txt_Duree_Reglage.Valeur)
        End If

        '...Positionne
        For Each ctl In pnl_Zones_Param.Controls
            If ctl.GetType Is GetType(ctlSaisieZoneParametrable) Then
                ctlSaisiChampLibre = CType(ctl, ctlSaisieZoneParametrable)
                ' DONNEE_PARAM receives the zone's text form from ToString, while the
                ' SUP_DONNEE_PARAM_n column receives its Valeur, or DBNull when that is Nothing.
                ClasseGestion.Enregistrement.DONNEE_PARAM(ctlSaisiChampLibre.Numero_Zone) = ctlSaisiChampLibre.ToString
                If ctlSaisiChampLibre.Valeur Is Nothing Then
                    ClasseGestion.Enregistrement("SUP_DONNEE_PARAM_" & ctlSaisiChampLibre.Numero_Zone) = DBNull.Value
                Else
                    ClasseGestion.Enregistrement("SUP_DONNEE_PARAM_" & ctlSaisiChampLibre.Numero_Zone) = ctlSaisiChampLibre.Valeur
                End If
            End If

        Next

        ' Lowered again so later user edits are validated.
        _blnActionEnCours = False
    End Sub

#Region " Palette de couleur "
    ''' <summary>
    ''' Opens the colour picker modally, primed with the form's palette and current colour. Only OK
    ''' replaces the colour, and the picker is disposed in every case.
    ''' </summary>
    Private Sub Action_Ouvrir_ColorPicker()
        Dim frmColorPicker As New kernel.frmColorPicker

        frmColorPicker.StartPosition = FormStartPosition.CenterScreen
        frmColorPicker.ShowInTaskbar = False

        '...Récupère la palette
        frmColorPicker.Formulaire_Configurer(_oPalette, txt_Couleur.BoxRoBackColor)

        '...Positionne la couleur dans la textebox                   
        If frmColorPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txt_Couleur.BoxRoBackColor = frmColorPicker.CouleurChoisie
        End If
        frmColorPicker.Dispose()
    End Sub
#End Region

#Region " Applique le filtre pour les champs avec pickers. Seul le classe application est autorisée à gérer le filtre car il y a des filtres par défaut."
    ''' <summary>
    ''' Group picker: single selection from GROUPE_RESSOURCE, no filter, sorted by ORDRE,
    ''' preselected on the current code. It opens only once the form is loaded.
    ''' </summary>
    Private Sub Action_Ouvrir_PickerCodeLib()
        Dim frmPickerCode As New frmPickerCodeLib(_oBag)

        If Not _FormulaireCharge Then Exit Sub

        With frmPickerCode
            .ds_ListeCodes = _oPlanning.dsGroupeRessource
            .Nom_DataTable = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.TableName
            .Nom_Colonne_Code = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName
            .Nom_Colonne_Libelle = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.LIB_GROUPE_RESSOURCEColumn.ColumnName


            .Largeur_Colonne_Code = txt_Cod_Groupe.Width - txt_Cod_Groupe.BoxWidth
            .FiltreGrille = ""

            .Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1787", "Sélection d'une section")


            .Options_Visible = False
            .SelectionMultiplePermise = False       ' Le résultat ne pourra retourner qu'une seule ligne
            .Tri = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.ORDREColumn.ColumnName

            ' The picker opens just above the group label box, shifted right by the box width
            ' minus 16 pixels. Example: box at screen (400, 300), width 200, picker height 250 →
            ' location (584, 50).
            Dim rect As New Rectangle(Me.txt_Lib_Groupe.RectangleToScreen(Me.txt_Lib_Groupe.ClientRectangle).X, Me.txt_Lib_Groupe.RectangleToScreen(Me.txt_Lib_Groupe.ClientRectangle).Y - frmPickerCode.Height, Me.txt_Lib_Groupe.Width, Me.txt_Lib_Groupe.Height)
            'Positionnement à droite
            rect.X = rect.X + (Me.txt_Lib_Groupe.Width - 16)
            frmPickerCode.Location = rect.Location

            .Code_Initial = txt_Cod_Groupe.BoxText
            .Formulaire_Configurer()
        End With

        If frmPickerCode.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' OK with a selection writes code and label and moves the focus on; OK with no
            ' selection clears the code. Either way a silent validation follows. Cancel just
            ' returns the focus to the code.
            If frmPickerCode._Code_Choisi.Length > 0 Then
                txt_Cod_Groupe.BoxText = frmPickerCode._Code_Choisi(0)
                txt_Lib_Groupe.BoxText = frmPickerCode._Libelle_Choisi(0)
                Me.Select(True, True)
            Else
                txt_Cod_Groupe.BoxText = ""
            End If
            Action_Valider_Groupe_Ressource(True)
        Else
            txt_Cod_Groupe.Focus()
        End If

        'Libération des ressources graphiques
        frmPickerCode.Dispose()
        frmPickerCode = Nothing
    End Sub

    ''' <summary>
    ''' Unit-of-work picker, same pattern as the group picker: single selection sorted by ORDRE,
    ''' preselected on the current unit code, shown only once the form is loaded.
    ''' </summary>
    Private Sub Action_Ouvrir_Picker_Unite_Oeuvre()
        Dim frmPickerCodeLib As New frmPickerCodeLib(_oBag)

        If Not _FormulaireCharge Then Exit Sub

        With frmPickerCodeLib
            .ds_ListeCodes = _oPlanning.dsUniteOeuvre
            .Nom_DataTable = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.TableName
            .Nom_Colonne_Code = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.COD_UNITE_OEUVREColumn.ColumnName
            .Nom_Colonne_Libelle = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.LIB_UNITE_OEUVREColumn.ColumnName


            ' The code column width is taken from the group field's dimensions.
            .Largeur_Colonne_Code = txt_Cod_Groupe.Width - txt_Cod_Groupe.BoxWidth
            .FiltreGrille = ""

            .SelectionMultiplePermise = False

            .Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1770", "Sélection d'une unité d'œuvre")

            .Options_Visible = False

            .Tri = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.ORDREColumn.ColumnName

            Dim rect As New Rectangle(Me.txt_Lib_Unite_Oeuvre.RectangleToScreen(Me.txt_Lib_Unite_Oeuvre.ClientRectangle).X, Me.txt_Lib_Unite_Oeuvre.RectangleToScreen(Me.txt_Lib_Unite_Oeuvre.ClientRectangle).Y - frmPickerCodeLib.Height, Me.txt_Lib_Unite_Oeuvre.Width, Me.txt_Lib_Unite_Oeuvre.Height)
            'Positionnement à droite
            rect.X = rect.X + (Me.txt_Lib_Unite_Oeuvre.Width - 16)
            frmPickerCodeLib.Location = rect.Location

            .Code_Initial = txt_Cod_Unite_Oeuvre.BoxText
            .Formulaire_Configurer()
        End With

        If frmPickerCodeLib.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If frmPickerCodeLib._Code_Choisi.Length > 0 Then
                txt_Cod_Unite_Oeuvre.BoxText = frmPickerCodeLib._Code_Choisi(0)
                txt_Lib_Unite_Oeuvre.BoxText = frmPickerCodeLib._Libelle_Choisi(0)
                Me.Select(True, True)
            Else
                txt_Cod_Unite_Oeuvre.BoxText = ""
            End If
            ' A silent validation after selection re-enables cadence, set-up and the operation
            ' field when the unit exists.
            Action_Valider_Unite_Oeuvre(True)
        Else
            txt_Cod_Unite_Oeuvre.Focus()
        End If

        'Libération des ressources graphiques
        frmPickerCodeLib.Dispose()
        frmPickerCodeLib = Nothing
    End Sub

    ''' <summary>
    ''' Operation picker. It needs a loaded form and a unit-of-work code that the unit management
    ''' object can load, because the picker header shows that unit's label.
    ''' </summary>
    Private Sub Action_Ouvrir_Picker_Operation()
        Dim frmPickerCodeLib As New frmPickerCodeLib(_oBag)
        Dim claAppGrUnitOeuvre As New claAppGestionUniteOeuvre(_oBag, _oPlanning)

        If Not _FormulaireCharge OrElse txt_Cod_Unite_Oeuvre.BoxText.Trim.Length = 0 Then Exit Sub
        If Not claAppGrUnitOeuvre.Charger(txt_Cod_Unite_Oeuvre.BoxText) Then
            'Erreur d'exécution
            Exit Sub
        End If

        With frmPickerCodeLib
            .ds_ListeCodes = _oPlanning.dsActivite
            .Nom_DataTable = _oPlanning.dsActivite.ACTIVITE.TableName
            .Nom_Colonne_Code = _oPlanning.dsActivite.ACTIVITE.COD_ACTIVITEColumn.ColumnName
            .Nom_Colonne_Libelle = _oPlanning.dsActivite.ACTIVITE.LIB_ACTIVITEColumn.ColumnName

            .Largeur_Colonne_Code = txt_Cod_Activite.Width - txt_Cod_Activite.BoxWidth
            ' Only operations whose unit-of-work column equals the current unit code are listed,
            ' so the choice is compatible with the resource.
            .FiltreGrille = _oPlanning.dsActivite.ACTIVITE.COD_UNITE_OEUVREColumn.ColumnName & " = " & SqlTools.PrepareString(txt_Cod_Unite_Oeuvre.BoxText)

            .Titre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1788", "Sélection d'une opération")

            .Ajoute_Label(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1789", "Liste des opérations compatibles avec l'unité d'œuvre « %1 » :", claAppGrUnitOeuvre.Enregistrement.LIB_UNITE_OEUVRE))
            .Tri = _oPlanning.dsActivite.ACTIVITE.ORDREColumn.ColumnName

            .SelectionMultiplePermise = False

            ' Placed above the operation label box and shifted right by its width minus 16 pixels,
            ' like the other pickers.
            Dim rect As New Rectangle(Me.txt_Lib_Activite.RectangleToScreen(Me.txt_Lib_Unite_Oeuvre.ClientRectangle).X, Me.txt_Lib_Activite.RectangleToScreen(Me.txt_Lib_Unite_Oeuvre.ClientRectangle).Y - frmPickerCodeLib.Height, Me.txt_Lib_Activite.Width, Me.txt_Lib_Activite.Height)
            'Positionnement à droite
            rect.X = rect.X + (Me.txt_Lib_Activite.Width - 16)
            frmPickerCodeLib.Location = rect.Location

            .Code_Initial = txt_Cod_Activite.BoxText

            .Formulaire_Configurer()
        End With

        If frmPickerCodeLib.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If frmPickerCodeLib._Code_Choisi.Length > 0 Then
                txt_Cod_Activite.BoxText = frmPickerCodeLib._Code_Choisi(0)
                txt_Lib_Activite.BoxText = frmPickerCodeLib._Libelle_Choisi(0)
                Me.Select(True, True)
            Else
                txt_Cod_Activite.BoxText = ""
            End If
            ' A silent operation validation follows a choice, confirming its unit of work matches.
            Action_Valider_Activite(True)
        Else
            txt_Cod_Activite.Focus()
        End If
        'Libération des ressources graphiques
        frmPickerCodeLib.Dispose()
        frmPickerCodeLib = Nothing
    End Sub

#End Region

#End Region

#Region "GROUPE " 'Procédures de gestion du groupe 
    ''' <summary>
    ''' Opens the group's own detail form in consultation mode, 30 pixels below and to the right of
    ''' this form. Nothing opens before loading, for an empty code, or when silent validation
    ''' rejects the code.
    ''' </summary>
    Private Sub Action_Ouvrir_Fenetre_Detail_Groupe()
        Dim frmDetailGroupe_Ressource As frmDetailGroupe_Ressource

        If Not _FormulaireCharge Then Exit Sub
        ' Silent validation returns False for an unknown code, and also whenever _blnActionEnCours
        ' is raised.
        If Not Action_Valider_Groupe_Ressource(True) Then Exit Sub

        If txt_Cod_Groupe.BoxText.Length = 0 Then
            Exit Sub
        End If

        frmDetailGroupe_Ressource = New frmDetailGroupe_Ressource(_oBag, _oPlanning, Nothing, _oPalette)
        With CType(frmDetailGroupe_Ressource, Form)
            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left + 30
            .Top = Me.Top + 30

        End With
        frmDetailGroupe_Ressource.Formulaire_Configurer(eModeSaisie.Consultation, txt_Cod_Groupe.BoxText)
        frmDetailGroupe_Ressource.ShowDialog(Me)
        frmDetailGroupe_Ressource.Dispose()
    End Sub

    ''' <summary>
    ''' Same pattern for the unit of work: a read-only detail window, only for a code that passes
    ''' silent validation.
    ''' </summary>
    Private Sub Action_Ouvrir_Fenetre_Detail_Unite_Oeuvre()
        Dim frmDetail As frmDetailUnite_Oeuvre

        If Not _FormulaireCharge Then Exit Sub
        If Not Action_Valider_Unite_Oeuvre(True) Then Exit Sub

        If txt_Cod_Unite_Oeuvre.BoxText.Length = 0 Then
            Exit Sub
        End If

        frmDetail = New frmDetailUnite_Oeuvre(_oBag, _oPlanning, Nothing, _oPalette)
        With CType(frmDetail, Form)
            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left + 30
            .Top = Me.Top + 30

        End With
        frmDetail.Formulaire_Configurer(eModeSaisie.Consultation, txt_Cod_Unite_Oeuvre.BoxText)
        frmDetail.ShowDialog(Me)
        frmDetail.Dispose()
    End Sub

    ''' <summary>
    ''' Same pattern for the default operation, gated by the operation validation, which also
    ''' requires a matching unit of work.
    ''' </summary>
    Private Sub Action_Ouvrir_Fenetre_Detail_Operation()
        Dim frmDetail As frmDetailOperation

        If Not _FormulaireCharge Then Exit Sub
        If Not Action_Valider_Activite(True) Then Exit Sub

        If txt_Cod_Activite.BoxText.Length = 0 Then
            Exit Sub
        End If

        frmDetail = New frmDetailOperation(_oBag, _oPlanning, Nothing, _oPalette)
        With CType(frmDetail, Form)
            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left + 30
            .Top = Me.Top + 30

        End With
        frmDetail.Formulaire_Configurer(eModeSaisie.Consultation, txt_Cod_Activite.BoxText)
        frmDetail.ShowDialog(Me)
        frmDetail.Dispose()
    End Sub


    ''' <summary>
    ''' Checks the group code against GROUPE_RESSOURCE. An empty code is valid; an unknown one is
    ''' marked salmon and returns False; a known one fills the label. p_Muet suppresses the error
    ''' box, which otherwise appears only while the box is not already salmon, so it does not
    ''' repeat.
    ''' </summary>
    Private Function Action_Valider_Groupe_Ressource(ByVal p_Muet As Boolean) As Boolean
        Dim strMessage As String
        Dim blnRetour As Boolean
        Dim drGroupe As dsGroupeRessource.GROUPE_RESSOURCERow

        ' While the form validates its own controls, Exit Function returns the default False and
        ' nothing is touched.
        If _blnActionEnCours Then Exit Function

        ' Consultation only refreshes the detail button and always reports success.
        If _ModeSaisie = eModeSaisie.Consultation Then
            txt_Cod_Groupe.LbtnEnabled = txt_Cod_Groupe.BoxText.Trim.Length > 0
            Return True
        End If

        If txt_Cod_Groupe.BoxText.Trim.Length = 0 Then            '...Pas code groupe
            txt_Lib_Groupe.BoxText = ""
            txt_Cod_Groupe.LbtnEnabled = False
            txt_Cod_Groupe.BoxBackColor = Color.White

            blnRetour = True
        Else
            drGroupe = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(txt_Cod_Groupe.BoxText)
            If drGroupe Is Nothing Then
                ' The silent path marks the box without a message and also disables the detail
                ' button.
                If p_Muet And txt_Cod_Groupe.BoxText.Trim.Length > 0 Then
                    txt_Lib_Groupe.BoxText = ""
                    txt_Cod_Groupe.LbtnEnabled = False
                    txt_Cod_Groupe.BoxBackColor = Color.Salmon
                Else
                    ' The salmon colour doubles as an "already reported" marker.
                    If txt_Cod_Groupe.BoxBackColor <> Color.Salmon Then
                        strMessage = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1790", "Le code %1 '%2' n'existe pas.", txt_Cod_Groupe.LabelText, txt_Cod_Groupe.BoxText)
                        MessageBox.Show(Me, strMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    txt_Lib_Groupe.BoxText = ""
                    txt_Cod_Groupe.BoxBackColor = Color.Salmon
                End If

                blnRetour = False
            Else
                txt_Lib_Groupe.BoxText = drGroupe.LIB_GROUPE_RESSOURCE
                txt_Cod_Groupe.LbtnEnabled = True
                txt_Cod_Groupe.BoxBackColor = Color.White

                blnRetour = True
            End If
        End If
        Return blnRetour
    End Function


    ''' <summary>
    ''' Checks the unit-of-work code and then propagates the result. An empty or unknown code
    ''' returns False and disables cadence, set-up, the operation field and its picker; a known code
    ''' sets the cadence unit label and moves the focus to the operation code.
    ''' </summary>
    Private Function Action_Valider_Unite_Oeuvre(ByVal p_Muet As Boolean) As Boolean
        Dim blnRetour As Boolean
        Dim strMessage As String
        Dim drUniteOeuvre As dsUniteOeuvre.UNITE_OEUVRERow = Nothing

        ' Returns False at once while the form validates its own controls.
        If _blnActionEnCours Then Exit Function

        If _ModeSaisie = eModeSaisie.Consultation Then
            txt_Cod_Unite_Oeuvre.LbtnEnabled = txt_Cod_Unite_Oeuvre.BoxText.Trim.Length > 0
            Return True
        End If

        ' The detail button starts disabled and is re-enabled near the end only when the code
        ' exists.
        txt_Cod_Unite_Oeuvre.LbtnEnabled = False
        If txt_Cod_Unite_Oeuvre.BoxText.Trim.Length = 0 Then            '...Pas code unité d'oeuvre
            txt_Lib_Unite_Oeuvre.BoxText = ""
            txt_Cod_Unite_Oeuvre.LbtnEnabled = False
            txt_Cod_Unite_Oeuvre.BoxBackColor = Color.White

            ' Unlike the group, an empty unit of work is not a valid state for the dependent
            ' fields.
            blnRetour = False
        Else
            drUniteOeuvre = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(txt_Cod_Unite_Oeuvre.BoxText)
            If drUniteOeuvre Is Nothing Then
                If p_Muet And txt_Cod_Unite_Oeuvre.BoxText.Trim.Length > 0 Then
                    txt_Lib_Unite_Oeuvre.BoxText = ""
                    txt_Cod_Unite_Oeuvre.LbtnEnabled = False
                    txt_Cod_Unite_Oeuvre.BoxBackColor = Color.Salmon
                Else
                    If txt_Cod_Unite_Oeuvre.BoxBackColor <> Color.Salmon Then
                        strMessage = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1771", "L'unité d'œuvre '%1' n'existe pas.", txt_Cod_Unite_Oeuvre.BoxText)
                        MessageBox.Show(Me, strMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    txt_Cod_Unite_Oeuvre.LbtnEnabled = False
                    txt_Cod_Unite_Oeuvre.BoxBackColor = Color.Salmon
                    txt_Lib_Unite_Oeuvre.BoxText = ""
                End If

                blnRetour = False
            Else

                txt_Lib_Unite_Oeuvre.BoxText = drUniteOeuvre.LIB_UNITE_OEUVRE
                txt_Cod_Unite_Oeuvre.BoxBackColor = Color.White
                blnRetour = True

            End If
        End If

        ' An empty code also wipes the operation, cadence and set-up, and runs their validation on
        ' the cleared values. An unknown code keeps them but disables them through blnRetour.
        If txt_Cod_Unite_Oeuvre.BoxText.Trim.Length = 0 Then
            txt_Cod_Activite.BoxText = ""
            txt_Lib_Activite.BoxText = ""
            txt_Cadence.BoxText = ""
            txt_Cadence.LabelUnite = ""
            txt_Duree_Reglage.Valeur = 0
            txt_Cadence.Validate()
            txt_Duree_Reglage.Validate()
        ElseIf Not drUniteOeuvre Is Nothing Then
            txt_Cadence.LabelUnite = drUniteOeuvre.LIB_UNITE_OEUVRE & " / " & _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1785", "heure")
        End If
        txt_Cadence.Enabled = blnRetour
        txt_Duree_Reglage.Enabled = blnRetour

        'Gestion bouton picker Activite
        If txt_Cod_Activite.BoxText.Trim.Length > 0 Then
            ' The operation detail button needs both an operation code and a valid unit of work.
            txt_Cod_Activite.LbtnEnabled = blnRetour
        Else
            txt_Cod_Activite.LbtnEnabled = False
        End If
        txt_Cod_Activite.ReadOnly = Not blnRetour
        txt_Lib_Activite.RbtnEnabled = blnRetour
        txt_Cod_Unite_Oeuvre.LbtnEnabled = blnRetour
        ' After a valid unit, the operation code is the next field to fill.
        If blnRetour Then txt_Cod_Activite.Focus()

        Return blnRetour
    End Function

    ''' <summary>
    ''' Checks the operation code exists and uses the same unit-of-work code as the resource.
    ''' Example: an operation on unit KG is refused for a resource on PCS. Empty is valid.
    ''' </summary>
    Private Function Action_Valider_Activite(ByVal p_Muet As Boolean) As Boolean
        Dim drActivite As dsActivite.ACTIVITERow
        Dim blnRetour As Boolean
        Dim strMessage As String

        ' Returns False at once while the form validates its own controls.
        If _blnActionEnCours Then Exit Function

        If _ModeSaisie = eModeSaisie.Consultation Then
            txt_Cod_Activite.LbtnEnabled = txt_Cod_Activite.BoxText.Trim.Length > 0
            Return True
        End If

        If txt_Cod_Activite.BoxText.Trim.Length = 0 Then
            txt_Lib_Activite.BoxText = ""
            txt_Cod_Activite.LbtnEnabled = False
            txt_Cod_Activite.BoxBackColor = Color.White
            blnRetour = True
        Else
            drActivite = _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(txt_Cod_Activite.BoxText)
            If drActivite Is Nothing Then
                ' The silent path marks an unknown code salmon without a message.
                If p_Muet And txt_Cod_Activite.BoxText.Trim.Length > 0 Then
                    txt_Lib_Activite.BoxText = ""
                    txt_Cod_Activite.LbtnEnabled = False
                    txt_Cod_Activite.BoxBackColor = Color.Salmon
                Else
                    If txt_Cod_Activite.BoxBackColor <> Color.Salmon Then
                        strMessage = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1791", "L'opération '%1' n'existe pas.", txt_Cod_Activite.BoxText)
                        MessageBox.Show(Me, strMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    txt_Lib_Activite.BoxText = ""
                    txt_Cod_Activite.LbtnEnabled = False
                    txt_Cod_Activite.BoxBackColor = Color.Salmon
                End If

                blnRetour = False
            ElseIf drActivite.COD_UNITE_OEUVRE = txt_Cod_Unite_Oeuvre.BoxText Then
                txt_Lib_Activite.BoxText = drActivite.LIB_ACTIVITE
                txt_Cod_Activite.LbtnEnabled = True
                txt_Cod_Activite.BoxBackColor = Color.White
                blnRetour = True
            Else
                ' The mismatch message is shown regardless of p_Muet, once while the box is not
                ' already salmon. The label is cleared and the button disabled only together with
                ' that message.
                If txt_Cod_Activite.BoxBackColor <> Color.Salmon Then
                    strMessage = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1792", "L'opération '%1' n'a pas la même unité d'œuvre que la machine.", txt_Cod_Activite.BoxText)
                    MessageBox.Show(Me, strMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txt_Lib_Activite.BoxText = ""
                    txt_Cod_Activite.LbtnEnabled = False
                    txt_Cod_Activite.BoxBackColor = Color.Salmon
                End If
                blnRetour = False
            End If
        End If

        Return blnRetour
    End Function
#End Region

#Region " Gestion des événements du fichier " 'gestion des événements / validation saisie dans les controles 

    ''' <summary>
    ''' Right button of the colour field opens the picker.
    ''' </summary>
    Private Sub txt_Couleur_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur.RightButtonClick
        Action_Ouvrir_ColorPicker()
    End Sub

    ''' <summary>
    ''' The left button next to each code opens the matching read-only detail window.
    ''' </summary>
    Private Sub txt_Cod_Groupe_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Groupe.LeftButtonClick
        Action_Ouvrir_Fenetre_Detail_Groupe()
    End Sub

    Private Sub txt_Cod_Operation_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Activite.LeftButtonClick
        Action_Ouvrir_Fenetre_Detail_Operation()
    End Sub

    Private Sub txt_Cod_Unite_Oeuvre_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Unite_Oeuvre.LeftButtonClick
        Action_Ouvrir_Fenetre_Detail_Unite_Oeuvre()
    End Sub

    ''' <summary>
    ''' Leaving the group field validates with messages.
    ''' </summary>
    Private Sub txt_Cod_Groupe_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Groupe.Validated
        Action_Valider_Groupe_Ressource(False)
    End Sub

    Private Sub txt_Cod_Groupe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cod_Groupe.KeyDown
        ' Escape while modifying a loaded record restores the stored group, provided the
        ' management object accepts that group for this resource.
        If e.KeyCode = Keys.Escape AndAlso _ModeSaisie = eModeSaisie.Modification AndAlso ClasseGestion.EstCharger Then
            If ClasseGestion.Controle_Groupe_Ressource_Change(ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE) Then
                txt_Cod_Groupe.BoxText = ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE
                txt_Lib_Groupe.BoxText = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.GetLibelle(ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE)
            End If
        End If
    End Sub

    Private Sub txt_Lib_Groupe_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Groupe.RightButtonClick
        Action_Ouvrir_PickerCodeLib()
    End Sub

    ''' <summary>
    ''' Example: on a loaded record the reference is white, so the first click takes the next free
    ''' colour and keeps it. Later clicks restore that colour only when the user has since picked
    ''' another.
    ''' </summary>
    Private Sub txt_Couleur_RightButton2Click() Handles txt_Couleur.RightButton2Click

        If _Couleur_Initiale.ToArgb = Color.White.ToArgb Then
            txt_Couleur.BoxRoBackColor = ClasseGestion.Get_Couleur_Suivante
            _Couleur_Initiale = txt_Couleur.BoxRoBackColor
        ElseIf txt_Couleur.BoxRoBackColor <> _Couleur_Initiale Then
            txt_Couleur.BoxRoBackColor = _Couleur_Initiale
        End If
    End Sub

    ''' <summary>
    ''' Once loaded, refreshes the cadence unit label and enable states.
    ''' </summary>
    Private Sub cbo_UniteOeuvre_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _FormulaireCharge Then
            Formulaire_Agencer_Activite()
        End If
    End Sub

    Private Sub txt_Lib_Operation_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Activite.RightButtonClick
        Action_Ouvrir_Picker_Operation()
    End Sub

    Private Sub txt_Lib_Unite_Oeuvre_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lib_Unite_Oeuvre.RightButtonClick
        Dim strMessage As String
        Dim strTitre As String
        ' A resource already linked to an operation cannot change its unit of work; an error box
        ' explains this instead of opening the picker.
        If _blnActiviteRessource Then
            strMessage = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1793", "Cette machine est déjà présente dans la liste des machines compatibles d'une opération.%/%/Veuillez supprimer cette association avant de pouvoir modifier l'unité d'œuvre.")
            strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1794", "Modification de la machine")
            MessageBox.Show(Me, strMessage, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Action_Ouvrir_Picker_Unite_Oeuvre()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the unit or operation code field validates with messages.
    ''' </summary>
    Private Sub txt_Cod_Unite_Oeuvre_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Unite_Oeuvre.Validated
        Action_Valider_Unite_Oeuvre(False)
    End Sub

    Private Sub txt_Cod_Operation_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Activite.Validated
        Action_Valider_Activite(False)
    End Sub

#Region "Gestion Durée"
    ''' <summary>
    ''' Parses a duration. TimeSpan.TryParse is tried first; on failure an "h:m" text is read as
    ''' hours and minutes: "25:30", which TryParse rejects, gives 25 × 60 + 30 = 1530 minutes. Any
    ''' other shape gives zero, and a non-numeric part makes CInt throw.
    ''' </summary>
    Private Function getTimeSpan(ByVal p_text As String) As TimeSpan
        Dim result As TimeSpan
        If TimeSpan.TryParse(p_text, result) = False Then
            Dim str_Array() As String = p_text.Split(CType(":", Char))
            If str_Array.Length = 2 Then
                result = TimeSpan.FromMinutes(CInt(str_Array(0)) * 60 + CInt(str_Array(1)))
            Else
                result = TimeSpan.FromMinutes(0)
            End If
        End If
        Return result
    End Function
#End Region

    Private Sub frmDetailRessource_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' On each activation the technical-data panel is shown outside service mode and hidden in
        ' service mode.
        pnl_Donnees_Technique.Visible = Not _oPlanning.Mode_Service
    End Sub

    ''' <summary>
    ''' Gère la selection de l'onglet
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ongr_Ressource_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ongr_Ressource.SelectedIndexChanged

        ' Opening the memo tab focuses the note and places the caret after its last character.
        If ongr_Ressource.SelectedTab Is ong_Memo Then
            txt_Note.Select()
            txt_Note.Focus()
            txt_Note.VsRichTextBox1.SelectionStart = txt_Note.BoxText.Length
        End If
    End Sub
#End Region

#End Region

End Class
