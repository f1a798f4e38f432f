''' ---------------------------------------------------------------------------------------------
''' Class : frmDetailJourType
''' ---------------------------------------------------------------------------------------------
''' <summary>
''' Formulaire de saisie du Jour type
''' </summary>
''' <remarks>
''' </remarks>
''' ---------------------------------------------------------------------------------------------
Public Class frmDetailJourType
    Inherits WinLayer.frmAdvDetailRoot

#Region "Attributs"
    ''' <summary>
    ''' Week code set by the caller through CodeSemaine and passed as the second argument to Ajouter
    ''' when a new record is created. It is read only in add mode, so it must be set before
    ''' Formulaire_Configurer runs.
    ''' </summary>
    Private _strCodeSemaine As String
    ''' <summary>
    ''' Extra add option passed unchanged as the third argument to Ajouter. It is typed Object and
    ''' is not checked here.
    ''' </summary>
    Private _objOption As Object
    ''' <summary>
    ''' Category of the day type being edited. In add mode it is passed to Ajouter. It decides
    ''' whether plage 1 starts checked, whether btn_Suivant stays visible, and whether a Deplacement
    ''' record gets a default label.
    ''' </summary>
    Private _eCategorie As eJourType
#End Region

#Region "Constructeurs"
    ''' <summary>
    ''' The base constructor receives the bag, the planning and the parent list before
    ''' InitializeComponent runs. The designer controls therefore exist before this class uses them.
    ''' </summary>
    Sub New(ByRef p_oBag As DirectPlanning.claBag, _
            ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning, _
            ByRef p_frmListParent As WinLayer.frmAdvListeRoot)
        MyBase.New(p_oBag, p_oPlanning, p_frmListParent)
        InitializeComponent()
        ' ClasseGestion casts this base field back to claAppGestionJourOld. Storing any other type
        ' here would make every ClasseGestion access throw an InvalidCastException.
        _oClassGestion = New DirectPlanning.AppLayer.claAppGestionJourOld(p_oBag, p_oPlanning)
        _strTitreFenetre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1519", "Jour type")
        ' Formulaire_Gestion_Titre sets a title only when this column name is non-empty. This
        ' assignment is what lets the window title appear.
        _strNomChampCode = _oPlanning.dsCalendrier.JOUR_TYPE.COD_JOUR_TYPEColumn.ColumnName
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Gives a typed view of the base field _oClassGestion. The CType throws if the field holds
    ''' another management type.
    ''' </summary>
    Public ReadOnly Property ClasseGestion() As DirectPlanning.AppLayer.claAppGestionJourOld
        Get
            Return CType(_oClassGestion, DirectPlanning.AppLayer.claAppGestionJourOld)
        End Get
    End Property
    ''' <summary>
    ''' Category is read during configuration and data display. It is never read during validation.
    ''' </summary>
    Public Property Categorie() As eJourType
        Get
            Return _eCategorie
        End Get
        Set(ByVal Value As eJourType)
            _eCategorie = Value
        End Set
    End Property
    Public Property CodeSemaine() As String
        Get
            Return _strCodeSemaine
        End Get
        Set(ByVal Value As String)
            _strCodeSemaine = Value
        End Set
    End Property
    Public Property OptionAjout() As Object
        Get
            Return _objOption
        End Get
        Set(ByVal Value As Object)
            _objOption = Value
        End Set
    End Property
#End Region

#Region "Methodes"

    '-------------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Saisie_Initialiser
    '
    ' Description : Permet l'initialisation d'un nouvel enregistrement vide
    '
    ' Paramètre(s) :
    '       *aucun
    ' Retour :
    '       *aucun
    '-------------------------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Saisie_Initialiser()

        _oClassGestion.Annuler()
        _oClassGestion.Decharger()

        ' The first optional argument is left out. If Ajouter fails, the form closes itself.
        ' Formulaire_Configurer checks IsDisposed right after this call and stops there.
        If ClasseGestion.Ajouter(, CodeSemaine, OptionAjout, Me.Categorie) Then

            ' The base row is pointed at the new record before the controls are filled.
            ' Formulaire_Agencer then recomputes enabled states from the checkboxes that
            ' f_Positionne_Donnees_Formulaire has just set.
            _rowDetail = _oClassGestion.Enregistrement
            Me.f_Positionne_Donnees_Formulaire()
            Formulaire_Agencer()
            ' The new record is flagged as not yet saved.
            _SaisieEnregistree = False

        Else
            Me.Close()

        End If

    End Sub

    '-------------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Configurer
    '
    ' Description : Permet d'agencer la fenêtre de saisie en fonction du Mode permettant ainsi
    '               de gérer les états des contôles en fonction de mode de saisie
    '
    ' Paramètre(s) :
    '       *aucun
    ' Retour :
    '       *aucun
    '-------------------------------------------------------------------------------------------
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, _
                                                    Optional ByVal p_strCodeJour As Object = Nothing) As Boolean

        ' The base configuration must succeed first. Its failure is passed back to the caller
        ' unchanged.
        If Not MyBase.Formulaire_Configurer(p_Mode, p_strCodeJour) Then Return False

        If p_Mode = eModeSaisie.Ajout Then
            Formulaire_Saisie_Initialiser()
            ' If Ajouter failed in Formulaire_Saisie_Initialiser, the form has already closed, so
            ' configuration stops here and reports False.
            If Me.IsDisposed Then Return False

            'cocher la plage 1 par défaut
            If Me.Categorie <> eJourType.JourReference Then
                Me.chk_Plage_1.Checked = True
                Me.dte_Debut_Plage_1.Enabled = True
                Me.dte_Fin_Plage_1.Enabled = True
            End If

        ElseIf p_Mode = eModeSaisie.DupliquerEnregistrer Then
            ' Duplication loads the source record identified by the code passed in.
            Formulaire_Saisie_Dupliquer(p_strCodeJour)

        Else
            ' Every other mode, such as modification or consultation, loads the existing record by
            ' its code.
            Formulaire_Saisie_Charger(p_strCodeJour)
        End If

        ' Labels are localized after loading. Localizing also rebuilds the title, which depends on
        ' the record now being loaded.
        Me.Formulaire_Localiser()

        ' btn_Suivant is hidden for every category except JourReference.
        If Me.Categorie <> eJourType.JourReference Then
            Me.btn_Suivant.Visible = False
        End If

        ' From this point on, each checkbox change re-runs Formulaire_Agencer through the shared
        ' CheckedChanged handler.
        _FormulaireCharge = True

        Me.ActiveControl = Me.txt_Libelle

        Return True
    End Function

    ''' <summary>
    ''' Fills one plage from text of the form "start-end". For example, "08:30-12:00" with plage 2
    ''' checks chk_Plage_2 and shows 08:30 and 12:00 on 2000-01-01. Text without exactly one dash,
    ''' or a plage number with no matching date boxes, leaves the form unchanged. Unparsable times
    ''' make TimeSpan.Parse throw.
    ''' </summary>
    Public Sub SetPlage(ByVal p_strPlage As String, _
                        ByVal p_intNumPlage As Integer)
        Dim refDate As Date = New Date(2000, 1, 1)
        Dim lst As String() = p_strPlage.Split(CChar("-"))

        If Not lst.Length = 2 Then Exit Sub

        ' Controls are found by name among the form's direct children, so the number must match a
        ' designer control suffix from 1 to 5.
        Dim dteDebut As CalreVo.Controls.VSDateTimeBox = CType(Me.Controls("dte_Debut_Plage_" & p_intNumPlage), CalreVo.Controls.VSDateTimeBox)
        Dim dteFin As CalreVo.Controls.VSDateTimeBox = CType(Me.Controls("dte_Fin_Plage_" & p_intNumPlage), CalreVo.Controls.VSDateTimeBox)

        If dteDebut Is Nothing Or dteFin Is Nothing Then Exit Sub

        Dim spDebut As TimeSpan = TimeSpan.Parse(lst(0))
        Dim spFin As TimeSpan = TimeSpan.Parse(lst(1))

        ' Checking the box fires the shared CheckedChanged handler. For a plage above 1, that
        ' handler disables the previous checkbox. Checking never resets dates, so the times
        ' written below are kept.
        CType(Me.Controls("chk_Plage_" & p_intNumPlage), CheckBox).Enabled = True
        CType(Me.Controls("chk_Plage_" & p_intNumPlage), CheckBox).Checked = True

        ' Each time is shown as the reference day plus the span's seconds. For example, 08:30
        ' gives 30600 seconds and displays 2000-01-01 08:30:00.
        dteDebut.BoxDate = refDate.AddSeconds(spDebut.TotalSeconds)
        dteFin.BoxDate = refDate.AddSeconds(spFin.TotalSeconds)
    End Sub

    '-------------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Localiser
    '
    ' Description : Permet de gérer le multilangues pour tous les contrôles de la fenetre
    '
    ' Paramètre(s) :
    '       *aucun
    ' Retour :
    '       *aucun
    '-------------------------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Localiser()

        ' The base localization runs first, then the plage captions. The extra argument replaces
        ' %1 with the plage number, giving for example "Plage 3 : de".
        MyBase.Formulaire_Localiser()

        ' Without a bag there is no localization service, so the designer captions are kept.
        If Not _oBag Is Nothing Then

            Me.dte_Debut_Plage_1.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1520", "Plage %1 : de", 1)
            Me.dte_Debut_Plage_2.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1520", "Plage %1 : de", 2)
            Me.dte_Debut_Plage_3.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1520", "Plage %1 : de", 3)
            Me.dte_Debut_Plage_4.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1520", "Plage %1 : de", 4)
            Me.dte_Debut_Plage_5.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1520", "Plage %1 : de", 5)

            Me.dte_Fin_Plage_1.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0243", "à")
            Me.dte_Fin_Plage_2.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0243", "à")
            Me.dte_Fin_Plage_3.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0243", "à")
            Me.dte_Fin_Plage_4.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0243", "à")
            Me.dte_Fin_Plage_5.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0243", "à")

            Me.lbl_Designation.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0273", "Désignation")
            Me.lin_Horaires.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2878", "Horaires travaillés")

        End If

    End Sub

    '-------------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Gestion_Titre
    '
    ' Description : Permet de mettre à jour le titre de la fenetre en fonction du mode d'état de saisie
    '
    ' Paramètre(s) :
    '       *aucun
    ' Retour :
    '       *aucun
    '-------------------------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Gestion_Titre()

        ' The title changes only when a code column is known and a record is loaded. Otherwise,
        ' and for any mode not listed below, the current caption stays.
        If _strNomChampCode.Trim.Length > 0 AndAlso Not _oClassGestion Is Nothing AndAlso _oClassGestion.EstCharger Then

            Select Case _ModeSaisie
                Case eModeSaisie.Ajout
                    Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0105", "Création : %1", _strTitreFenetre)

                Case eModeSaisie.Modification
                    ' Modification and consultation show the loaded record's LIB_JOUR_TYPE.
                    ' Duplication shows Code_Dupliquer instead.
                    Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1521", "Modification : %1 < %2 >", _strTitreFenetre, _oClassGestion.Enregistrement("LIB_JOUR_TYPE").ToString)

                Case eModeSaisie.DupliquerEnregistrer
                    Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1522", "Duplication : %1 < %2 >", _strTitreFenetre, _oClassGestion.Code_Dupliquer)

                Case eModeSaisie.Consultation
                    Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1523", "Consultation : %1 < %2 >", _strTitreFenetre, _oClassGestion.Enregistrement("LIB_JOUR_TYPE").ToString)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Loads through the base class, then puts the focus on the label box.
    ''' </summary>
    Public Overloads Overrides Sub Formulaire_Saisie_Charger(ByVal p_strCodeJour As Object)
        MyBase.Formulaire_Saisie_Charger(p_strCodeJour)
        txt_Libelle.Focus()
    End Sub

    Protected Overrides Sub Formulaire_Saisie_Abandonner()
        ' Pending changes are cancelled only when a record is loaded, its category is not
        ' JourReference, and the close came from the escape button. The base abandon runs in every
        ' case.
        If ClasseGestion.EstCharger Then
            If Not ClasseGestion.Enregistrement.CATEGORIE_JOUR_TYPE = eJourType.JourReference Then
                If _Btn_Escape_clic Then ClasseGestion.Annuler()
            End If
        End If

        MyBase.Formulaire_Saisie_Abandonner()
    End Sub

    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean

        ' The typed values are copied into the record first, so Valider checks what the user sees
        ' rather than the last loaded values.
        Me.f_Positionne_Donnees_Enregistrement()

        Dim intMsgCas As Integer = -1
        ' Messages from the management object are switched off during validation. On failure, the
        ' last message is handed back through p_strMessage instead.
        _oClassGestion.Active_Evenement_Message = False
        If Not _oClassGestion.Valider(intMsgCas) Then

            ' Result codes 1 and 2 take no action of their own here. Both end in the same failure
            ' path, which returns Dernier_Message.
            Select Case intMsgCas
                Case 1
                    'le libelle existe deja

                Case 2
                    'libelle non saisi

            End Select
            ' Messages are switched back on in both branches, so the management object is left as
            ' it was before validation.
            _oClassGestion.Active_Evenement_Message = True
            p_strMessage = _oClassGestion.Dernier_Message
            Return False
        Else
            _oClassGestion.Active_Evenement_Message = True
            Return True
        End If
    End Function

    '-------------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Agencer
    '
    ' Description : Procédure de mise en forme du formulaire (gestion des tabindex ..etc)
    '
    ' Paramètre(s) :
    '       *aucun
    ' Retour :
    '       *aucun
    '-------------------------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Agencer()
        ' Chains the five plages: a checkbox is enabled only when the one before it is checked,
        ' unless the one after it is checked. With plages 1 and 2 checked, chk_Plage_2 and
        ' chk_Plage_3 are enabled, chk_Plage_4 and chk_Plage_5 are disabled, and chk_Plage_1 stays
        ' disabled from the handler. Only the last checked plage can be unchecked. Each date box
        ' is enabled exactly when its checkbox is checked.
        Dim intIndex As Integer

        MyBase.Formulaire_Agencer()

        Dte_Debut_Plage_1.Enabled = chk_Plage_1.Checked
        Dte_Fin_Plage_1.Enabled = chk_Plage_1.Checked

        ' When plage 3 is checked, chk_Plage_2 keeps the disabled state the handler gave it. This
        ' prevents a gap from being made in the middle of the chain.
        If Not chk_Plage_3.Checked Then
            chk_Plage_2.Enabled = chk_Plage_1.Checked
        End If
        Dte_Debut_Plage_2.Enabled = chk_Plage_2.Checked
        Dte_Fin_Plage_2.Enabled = chk_Plage_2.Checked

        If Not chk_Plage_4.Checked Then
            chk_Plage_3.Enabled = chk_Plage_2.Checked
        End If
        Dte_Debut_Plage_3.Enabled = chk_Plage_3.Checked
        Dte_Fin_Plage_3.Enabled = chk_Plage_3.Checked

        If Not chk_Plage_5.Checked Then
            chk_Plage_4.Enabled = chk_Plage_3.Checked
        End If
        Dte_Debut_Plage_4.Enabled = chk_Plage_4.Checked
        Dte_Fin_Plage_4.Enabled = chk_Plage_4.Checked

        ' Plage 5 has no next plage, so its checkbox always follows plage 4.
        chk_Plage_5.Enabled = chk_Plage_4.Checked
        Dte_Debut_Plage_5.Enabled = chk_Plage_5.Checked
        Dte_Fin_Plage_5.Enabled = chk_Plage_5.Checked

        ' In consultation mode, everything enabled above is then locked. Checkboxes are disabled,
        ' and the date boxes and the label become read-only.
        If Me._ModeSaisie = eModeSaisie.Consultation Then
            For intIndex = 1 To 5
                CType(Me.Controls("chk_Plage_" & intIndex), CheckBox).Enabled = False
                CType(Me.Controls("dte_Debut_Plage_" & intIndex), CalreVo.Controls.VSDateTimeBox).ReadOnly = True
                CType(Me.Controls("dte_Fin_Plage_" & intIndex), CalreVo.Controls.VSDateTimeBox).ReadOnly = True
            Next

            txt_Libelle.ReadOnly = True
        End If

    End Sub

    '---------------------------------------------------------------------------------------------
    ' Fonction : f_Positionne_Donnees_Formulaire
    '
    ' Description :	alimente le controle avec les données contenues dans l'objet
    '
    ' Parametre : aucuns
    '
    '	Retour : 
    '---------------------------------------------------------------------------------------------
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()
        ' Copies the record into the controls and exits if no record is loaded.
        Dim refDate As Date = New Date(2000, 1, 1)

        If ClasseGestion.Enregistrement Is Nothing Then Exit Sub

        ' A Deplacement record in add mode gets a localized default label instead of the record's
        ' own label.
        If Categorie = eJourType.Deplacement And _ModeSaisie = eModeSaisie.Ajout Then
            txt_Libelle.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0140", "Horaire spécifique")
        Else
            txt_Libelle.Text = ClasseGestion.Enregistrement.LIB_JOUR_TYPE
        End If

        ' Checkboxes are set before the times because unchecking a box fires the handler, which
        ' resets that plage's dates to midnight. Writing the times afterwards keeps the stored
        ' values.
        chk_Plage_1.Checked = ClasseGestion.Enregistrement.FLAG_PLAGE_1_ACTIVE
        chk_Plage_2.Checked = ClasseGestion.Enregistrement.FLAG_PLAGE_2_ACTIVE
        chk_Plage_3.Checked = ClasseGestion.Enregistrement.FLAG_PLAGE_3_ACTIVE
        chk_Plage_4.Checked = ClasseGestion.Enregistrement.FLAG_PLAGE_4_ACTIVE
        chk_Plage_5.Checked = ClasseGestion.Enregistrement.FLAG_PLAGE_5_ACTIVE

        ' Each stored span becomes the reference day plus its seconds. For example, 13:45 gives
        ' 49500 seconds and displays 2000-01-01 13:45:00.
        dte_Debut_Plage_1.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_1_DEBUT.TotalSeconds)
        dte_Debut_Plage_2.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_2_DEBUT.TotalSeconds)
        dte_Debut_Plage_3.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_3_DEBUT.TotalSeconds)
        dte_Debut_Plage_4.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_4_DEBUT.TotalSeconds)
        dte_Debut_Plage_5.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_5_DEBUT.TotalSeconds)

        dte_Fin_Plage_1.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_1_FIN.TotalSeconds)
        dte_Fin_Plage_2.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_2_FIN.TotalSeconds)
        dte_Fin_Plage_3.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_3_FIN.TotalSeconds)
        dte_Fin_Plage_4.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_4_FIN.TotalSeconds)
        dte_Fin_Plage_5.BoxDate = refDate.AddSeconds(ClasseGestion.Enregistrement.DP_PLAGE_5_FIN.TotalSeconds)

    End Sub

    '---------------------------------------------------------------------------------------------
    ' Fonction : f_Controle_Modification
    '
    ' Description : Permet de vérifier si les données saisies ont été modifiées ou non par rapport
    '               à celles enregistrées
    '
    ' Parametre :
    '       * aucuns
    '
    ' Retour : True si les données ont été modifiées
    '---------------------------------------------------------------------------------------------
    Protected Overrides Function f_Controle_Modification() As Boolean
        ' Returns True at the first difference between the record and the form. The order checked
        ' is label, the five flags, the five start times, then the five end times. Control times
        ' are rebuilt from hour, minute and second only, so the date part and milliseconds never
        ' count as changes.
        Dim spHeure As TimeSpan

        If ClasseGestion.Enregistrement.LIB_JOUR_TYPE <> Me.txt_Libelle.Text Then Return True

        If ClasseGestion.Enregistrement.FLAG_PLAGE_1_ACTIVE <> Me.chk_Plage_1.Checked Then Return True
        If ClasseGestion.Enregistrement.FLAG_PLAGE_2_ACTIVE <> Me.chk_Plage_2.Checked Then Return True
        If ClasseGestion.Enregistrement.FLAG_PLAGE_3_ACTIVE <> Me.chk_Plage_3.Checked Then Return True
        If ClasseGestion.Enregistrement.FLAG_PLAGE_4_ACTIVE <> Me.chk_Plage_4.Checked Then Return True
        If ClasseGestion.Enregistrement.FLAG_PLAGE_5_ACTIVE <> Me.chk_Plage_5.Checked Then Return True

        ' A null stored time counts as unchanged only if the box shows 00:00:00. For example, null
        ' compared with 08:00 returns True, while null compared with midnight moves on.
        If ClasseGestion.Enregistrement.IsPLAGE_1_DEBUTNull Then
            spHeure = New TimeSpan(dte_Debut_Plage_1.BoxDate.Hour, dte_Debut_Plage_1.BoxDate.Minute, dte_Debut_Plage_1.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_1_DEBUT <> New TimeSpan(dte_Debut_Plage_1.BoxDate.Hour, _
                                                                             dte_Debut_Plage_1.BoxDate.Minute, _
                                                                             dte_Debut_Plage_1.BoxDate.Second) Then Return True
        End If

        If ClasseGestion.Enregistrement.IsPLAGE_2_DEBUTNull Then
            spHeure = New TimeSpan(dte_Debut_Plage_2.BoxDate.Hour, dte_Debut_Plage_2.BoxDate.Minute, dte_Debut_Plage_2.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_2_DEBUT <> New TimeSpan(dte_Debut_Plage_2.BoxDate.Hour, _
                                                                             dte_Debut_Plage_2.BoxDate.Minute, _
                                                                             dte_Debut_Plage_2.BoxDate.Second) Then Return True
        End If

        If ClasseGestion.Enregistrement.IsPLAGE_3_DEBUTNull Then
            spHeure = New TimeSpan(dte_Debut_Plage_3.BoxDate.Hour, dte_Debut_Plage_3.BoxDate.Minute, dte_Debut_Plage_3.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_3_DEBUT <> New TimeSpan(dte_Debut_Plage_3.BoxDate.Hour, _
                                                                             dte_Debut_Plage_3.BoxDate.Minute, _
                                                                             dte_Debut_Plage_3.BoxDate.Second) Then Return True
        End If

        If ClasseGestion.Enregistrement.IsPLAGE_4_DEBUTNull Then
            spHeure = New TimeSpan(dte_Debut_Plage_4.BoxDate.Hour, dte_Debut_Plage_4.BoxDate.Minute, dte_Debut_Plage_4.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_4_DEBUT <> New TimeSpan(dte_Debut_Plage_4.BoxDate.Hour, _
                                                                             dte_Debut_Plage_4.BoxDate.Minute, _
                                                                             dte_Debut_Plage_4.BoxDate.Second) Then Return True
        End If

        If ClasseGestion.Enregistrement.IsPLAGE_5_DEBUTNull Then
            spHeure = New TimeSpan(dte_Debut_Plage_5.BoxDate.Hour, dte_Debut_Plage_5.BoxDate.Minute, dte_Debut_Plage_5.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_5_DEBUT <> New TimeSpan(dte_Debut_Plage_5.BoxDate.Hour, _
                                                                             dte_Debut_Plage_5.BoxDate.Minute, _
                                                                             dte_Debut_Plage_5.BoxDate.Second) Then Return True
        End If


        If ClasseGestion.Enregistrement.IsPLAGE_1_FINNull Then
            spHeure = New TimeSpan(dte_Fin_Plage_1.BoxDate.Hour, dte_Fin_Plage_1.BoxDate.Minute, dte_Fin_Plage_1.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_1_FIN <> New TimeSpan(dte_Fin_Plage_1.BoxDate.Hour, _
                                                                           dte_Fin_Plage_1.BoxDate.Minute, _
                                                                           dte_Fin_Plage_1.BoxDate.Second) Then Return True
        End If

        If ClasseGestion.Enregistrement.IsPLAGE_2_FINNull Then
            spHeure = New TimeSpan(dte_Fin_Plage_2.BoxDate.Hour, dte_Fin_Plage_2.BoxDate.Minute, dte_Fin_Plage_2.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_2_FIN <> New TimeSpan(dte_Fin_Plage_2.BoxDate.Hour, _
                                                                           dte_Fin_Plage_2.BoxDate.Minute, _
                                                                           dte_Fin_Plage_2.BoxDate.Second) Then Return True
        End If

        If ClasseGestion.Enregistrement.IsPLAGE_3_FINNull Then
            spHeure = New TimeSpan(dte_Fin_Plage_3.BoxDate.Hour, dte_Fin_Plage_3.BoxDate.Minute, dte_Fin_Plage_3.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_3_FIN <> New TimeSpan(dte_Fin_Plage_3.BoxDate.Hour, _
                                                                           dte_Fin_Plage_3.BoxDate.Minute, _
                                                                           dte_Fin_Plage_3.BoxDate.Second) Then Return True
        End If

        If ClasseGestion.Enregistrement.IsPLAGE_4_FINNull Then
            spHeure = New TimeSpan(dte_Fin_Plage_4.BoxDate.Hour, dte_Fin_Plage_4.BoxDate.Minute, dte_Fin_Plage_4.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_4_FIN <> New TimeSpan(dte_Fin_Plage_4.BoxDate.Hour, _
                                                                           dte_Fin_Plage_4.BoxDate.Minute, _
                                                                           dte_Fin_Plage_4.BoxDate.Second) Then Return True
        End If

        If ClasseGestion.Enregistrement.IsPLAGE_5_FINNull Then
            spHeure = New TimeSpan(dte_Fin_Plage_5.BoxDate.Hour, dte_Fin_Plage_5.BoxDate.Minute, dte_Fin_Plage_5.BoxDate.Second)
            If spHeure <> TimeSpan.Zero Then Return True
        Else
            If ClasseGestion.Enregistrement.DP_PLAGE_5_FIN <> New TimeSpan(dte_Fin_Plage_5.BoxDate.Hour, _
                                                                           dte_Fin_Plage_5.BoxDate.Minute, _
                                                                           dte_Fin_Plage_5.BoxDate.Second) Then Return True
        End If

        Return False

    End Function

    '-------------------------------------------------------------------------------------------
    ' Procedure : f_Positionne_Donnees_Enregistrement
    '
    ' Description : Permet de positionner les valeurs saisies dans le formulaire vers l'objet
    '               qui contiendra les données
    ' Paramètre(s) : 
    '               * Aucun
    '
    ' Retour :
    '               * Aucun
    '-------------------------------------------------------------------------------------------
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()

        ' Does the reverse of f_Positionne_Donnees_Formulaire and exits if no record is loaded.
        ' All five plages are written, including unchecked ones. Those were reset to midnight by
        ' the handler, so they are saved as TimeSpan.Zero.
        If ClasseGestion.Enregistrement Is Nothing Then Exit Sub

        ClasseGestion.Enregistrement.LIB_JOUR_TYPE = txt_Libelle.Text

        ClasseGestion.Enregistrement.FLAG_PLAGE_1_ACTIVE = Me.chk_Plage_1.Checked
        ClasseGestion.Enregistrement.FLAG_PLAGE_2_ACTIVE = Me.chk_Plage_2.Checked
        ClasseGestion.Enregistrement.FLAG_PLAGE_3_ACTIVE = Me.chk_Plage_3.Checked
        ClasseGestion.Enregistrement.FLAG_PLAGE_4_ACTIVE = Me.chk_Plage_4.Checked
        ClasseGestion.Enregistrement.FLAG_PLAGE_5_ACTIVE = Me.chk_Plage_5.Checked

        Dim refDate As Date = New Date(1900, 1, 1)

        ' Only hour, minute and second are kept. For example, a box showing 2000-01-01 08:30:15
        ' saves the span 08:30:15.
        ClasseGestion.Enregistrement.DP_PLAGE_1_DEBUT = New TimeSpan(Me.dte_Debut_Plage_1.BoxDate.Hour, _
                                                                     Me.dte_Debut_Plage_1.BoxDate.Minute, _
                                                                     Me.dte_Debut_Plage_1.BoxDate.Second)
        ClasseGestion.Enregistrement.DP_PLAGE_2_DEBUT = New TimeSpan(Me.dte_Debut_Plage_2.BoxDate.Hour, _
                                                                     Me.dte_Debut_Plage_2.BoxDate.Minute, _
                                                                     Me.dte_Debut_Plage_2.BoxDate.Second)
        ClasseGestion.Enregistrement.DP_PLAGE_3_DEBUT = New TimeSpan(Me.dte_Debut_Plage_3.BoxDate.Hour, _
                                                                     Me.dte_Debut_Plage_3.BoxDate.Minute, _
                                                                     Me.dte_Debut_Plage_3.BoxDate.Second)
        ClasseGestion.Enregistrement.DP_PLAGE_4_DEBUT = New TimeSpan(Me.dte_Debut_Plage_4.BoxDate.Hour, _
                                                                     Me.dte_Debut_Plage_4.BoxDate.Minute, _
                                                                     Me.dte_Debut_Plage_4.BoxDate.Second)
        ClasseGestion.Enregistrement.DP_PLAGE_5_DEBUT = New TimeSpan(Me.dte_Debut_Plage_5.BoxDate.Hour, _
                                                                     Me.dte_Debut_Plage_5.BoxDate.Minute, _
                                                                     Me.dte_Debut_Plage_5.BoxDate.Second)

        ClasseGestion.Enregistrement.DP_PLAGE_1_FIN = New TimeSpan(Me.dte_Fin_Plage_1.BoxDate.Hour, _
                                                                     Me.dte_Fin_Plage_1.BoxDate.Minute, _
                                                                     Me.dte_Fin_Plage_1.BoxDate.Second)
        ClasseGestion.Enregistrement.DP_PLAGE_2_FIN = New TimeSpan(Me.dte_Fin_Plage_2.BoxDate.Hour, _
                                                                     Me.dte_Fin_Plage_2.BoxDate.Minute, _
                                                                     Me.dte_Fin_Plage_2.BoxDate.Second)
        ClasseGestion.Enregistrement.DP_PLAGE_3_FIN = New TimeSpan(Me.dte_Fin_Plage_3.BoxDate.Hour, _
                                                                     Me.dte_Fin_Plage_3.BoxDate.Minute, _
                                                                     Me.dte_Fin_Plage_3.BoxDate.Second)
        ClasseGestion.Enregistrement.DP_PLAGE_4_FIN = New TimeSpan(Me.dte_Fin_Plage_4.BoxDate.Hour, _
                                                                     Me.dte_Fin_Plage_4.BoxDate.Minute, _
                                                                     Me.dte_Fin_Plage_4.BoxDate.Second)
        ClasseGestion.Enregistrement.DP_PLAGE_5_FIN = New TimeSpan(Me.dte_Fin_Plage_5.BoxDate.Hour, _
                                                                     Me.dte_Fin_Plage_5.BoxDate.Minute, _
                                                                     Me.dte_Fin_Plage_5.BoxDate.Second)

    End Sub

#End Region

    ''' <summary>
    ''' Shared by all five checkboxes. The plage number comes from the sender's Tag, so each Tag
    ''' must hold its number. A Tag of Nothing converts to 0, and only the layout step runs.
    ''' </summary>
    Private Sub chk_Plage_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Plage_5.CheckedChanged, chk_Plage_4.CheckedChanged, chk_Plage_3.CheckedChanged, chk_Plage_2.CheckedChanged, chk_Plage_1.CheckedChanged
        Dim refDate As Date = New Date(2000, 1, 1)
        Dim intPlage As Integer = CInt(CType(sender, CheckBox).Tag)

        ' Checking plage n above 1 disables checkbox n-1, so an earlier plage cannot be unchecked
        ' while a later one is on. Unchecking re-enables n-1 and resets plage n's dates to
        ' midnight. For example, unchecking plage 3 re-enables chk_Plage_2 and sets both plage 3
        ' boxes to 2000-01-01 00:00.
        If intPlage > 1 Then
            If CType(sender, CheckBox).Checked Then
                CType(Me.Controls("chk_Plage_" & (intPlage - 1)), CheckBox).Enabled = False
            Else
                CType(Me.Controls("chk_Plage_" & (intPlage - 1)), CheckBox).Enabled = True
                CType(Me.Controls("dte_Debut_Plage_" & intPlage), CalreVo.Controls.VSDateTimeBox).BoxDate = refDate
                CType(Me.Controls("dte_Fin_Plage_" & intPlage), CalreVo.Controls.VSDateTimeBox).BoxDate = refDate
            End If
        ElseIf intPlage = 1 Then
            ' Plage 1 has no previous checkbox, so unchecking it only resets its own dates to
            ' midnight.
            If Not CType(sender, CheckBox).Checked Then
                CType(Me.Controls("dte_Debut_Plage_" & intPlage), CalreVo.Controls.VSDateTimeBox).BoxDate = refDate
                CType(Me.Controls("dte_Fin_Plage_" & intPlage), CalreVo.Controls.VSDateTimeBox).BoxDate = refDate
            End If
        End If

        ' Layout runs only after configuration has finished, so the checkbox changes made while
        ' loading do not trigger it early.
        If _FormulaireCharge Then Formulaire_Agencer()

    End Sub

End Class
