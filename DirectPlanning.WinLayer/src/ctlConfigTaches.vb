' Edits the task-related planning settings: ten named, typed configurable zones, progress
' tracking, transition times, default times of day, default task duration and the movement step.
' Controle_Initialiser and Controle_Localiser prepare and label the child controls.
' Controle_Charger copies values from the planning's SysRegistre into them and keeps the planning
' in _oplanning. Controle_Sauvegarder writes them back and may blank zone data on every current
' task row. The two CheckedChanged handlers read _oplanning to check existing task rows before an
' option may be switched off, so loading must happen before the user edits anything.
Option Explicit On

Imports DirectPlanning.AppLayer.ClaAppPlanning

''' <summary>
''' Gets Bag, the Controle_* lifecycle and _frmFormConteneur from ctlConfigBase; each override calls
''' the base version first and then handles only the task settings.
''' </summary>
Public Class ctlConfigTaches
    Inherits ctlConfigBase

    ''' <summary>
    ''' Planning passed to the last Controle_Charger call. Both CheckedChanged handlers dereference
    ''' it without a Nothing check, so it must be assigned before any Checked value changes.
    ''' </summary>
    Private _oplanning As DirectPlanning.AppLayer.ClaAppPlanning

    ''' <summary>
    ''' The parameterless overload implicitly calls the base's parameterless constructor, so no bag
    ''' is handed to the base here.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().


    End Sub

    ''' <summary>
    ''' Forwards the bag to the base constructor before InitializeComponent builds the child
    ''' controls, so the base holds the bag before any of them exist.
    ''' </summary>
    Public Sub New(ByVal p_oBag As DirectPlanning.claBag)
        MyBase.New(p_oBag)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    ''' <summary>
    ''' ZP_1 is initialised before the title is set and ZP_2 to ZP_10 after it; every one of them
    ''' receives the same Bag.
    ''' </summary>
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()

        ZP_1.Controle_Initialiser(Bag)


        ' The localisation code and the title's resource key are the same string, so both refer to
        ' one entry.
        _strCode_Localisation = "_#2855"
        _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2855", "Configuration des tâches")

        ZP_2.Controle_Initialiser(Bag)
        ZP_3.Controle_Initialiser(Bag)
        ZP_4.Controle_Initialiser(Bag)
        ZP_5.Controle_Initialiser(Bag)
        ZP_6.Controle_Initialiser(Bag)
        ZP_7.Controle_Initialiser(Bag)
        ZP_8.Controle_Initialiser(Bag)
        ZP_9.Controle_Initialiser(Bag)
        ZP_10.Controle_Initialiser(Bag)
    End Sub

    ''' <summary>
    ''' The same resource key "_#1194" is used for all ten zone labels. Its array argument fills the
    ''' %1 placeholder with that zone's Numero_Zone, so the labels differ only by number. For
    ''' example, if ZP_3.Numero_Zone is 3, the label becomes the text for "Zone configurable 3".
    ''' </summary>
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()
        ln_ZoneConfigurables.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1291", "Zones configurables du détail de tâche")
        ZP_1.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_1.Numero_Zone)})
        ZP_2.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_2.Numero_Zone)})
        ZP_3.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_3.Numero_Zone)})
        ZP_4.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_4.Numero_Zone)})
        ZP_5.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_5.Numero_Zone)})
        ZP_6.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_6.Numero_Zone)})
        ZP_7.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_7.Numero_Zone)})
        ZP_8.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_8.Numero_Zone)})
        ZP_9.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_9.Numero_Zone)})
        ZP_10.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", {CStr(ZP_10.Numero_Zone)})

        ln_Machines.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1292", "Caractéristiques de la tâche")
        ' Only LabelText is set on the checkboxes and date boxes, while plain labels and radio
        ' buttons use Text.
        chk_Activer_Qte_Realiser.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1293", "Activer l'onglet «Etat d'avancement» permettant la saisie des éléments réalisés.")
        lbl_Activer_Realiser.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1294", "Lors de l'actualisation de la durée d'une tâche, la durée restante est par défaut calculée en se basant sur :")
        rdo_Duree_Effective.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1295", "le réalisé déjà constaté (hors arrêt)")
        rdo_Duree_Theorique.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1296", "le théorique prévu")

        chk_Activer_Transition.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1297", "Activer l'utilisation des temps de transition entre les tâches.")

        lin_Date_au_plus.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1298", "Eléments horaires")
        dte_Plus_Tot.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1299", "Heure par défaut d'une date de début au plus tôt :")
        dte_Plus_Tard.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1300", "Heure par défaut d'une date de fin plus tard :")
        dte_Reception_prevue.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1301", "Heure par défaut d'une date de réception prévue :")
        dte_Pas_Elementaire.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1302", "Grille de déplacement élémentaire des tâches :")
        dte_Duree_Tache_Defaut.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1303", "Durée par défaut des tâches créées :")

    End Sub

    ''' <summary>
    ''' Fills the controls from the registry. The base call's result is ignored, and the function
    ''' always returns True. _oplanning is assigned before any Checked value is set, because setting
    ''' Checked can raise the CheckedChanged handlers below, and those read _oplanning.
    ''' </summary>
    Public Overrides Function Controle_Charger(ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(p_oPlanning)
        _oplanning = p_oPlanning
        ' Visibility depends on the planning type. PJ shows the characteristics panel and hides
        ' service hours. PPPLUS shows both and always hides the transition checkbox. PSE hides the
        ' characteristics and constraint panels and shows service hours. Any other type leaves the
        ' designer's visibility unchanged.
        Select Case p_oPlanning.Type_Planning
            Case eTypePlanning.PJ
                pnl_Caract.Visible = True
                ' For PJ, the transition checkbox is shown only when the licence's global offer
                ' type is GLOBAL.
                If Bag.Licence.Global.Type_Offre = AppLayer.eTypeOffre.GLOBAL Then
                    chk_Activer_Transition.Visible = True
                Else
                    chk_Activer_Transition.Visible = False
                End If
                pnl_Heure_Service.Visible = False
            Case eTypePlanning.PPPLUS
                pnl_Caract.Visible = True
                chk_Activer_Transition.Visible = False
                pnl_Heure_Service.Visible = True
            Case eTypePlanning.PSE
                pnl_Caract.Visible = False
                pnl_Contraintes.Visible = False
                pnl_Heure_Service.Visible = True
        End Select

        ' The transition box is loaded whatever its visibility, and Controle_Sauvegarder writes it
        ' back, so a hidden box keeps its stored value. A change here can raise
        ' chk_Activer_Transition_CheckedChanged.
        chk_Activer_Transition.Checked = p_oPlanning.SysRegistre.Mode_Temps_Transition
        ' The registry key stores the opposite of the checkbox: a stored True unchecks the box,
        ' and Controle_Sauvegarder writes Not Checked back. Setting Checked here can raise the
        ' CheckedChanged handler, which runs its realised-data query if the box ends up unchecked.
        chk_Activer_Qte_Realiser.Checked = CBool(Not p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Activer_Tache_Reel_Cumul))
        ' Only the stored value 1 selects the effective-duration option. Any other value,
        ' including 0, selects the theoretical one, and it is saved back as 2.
        If p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.DUREE_DEFAUT_NB_CLIC) = 1 Then
            rdo_Duree_Effective.Checked = True
        Else
            rdo_Duree_Theorique.Checked = True
        End If

        ' Both duration radios are usable only while progress entry is enabled. The CheckedChanged
        ' handler keeps this rule after loading.
        rdo_Duree_Effective.Enabled = chk_Activer_Qte_Realiser.Checked
        rdo_Duree_Theorique.Enabled = chk_Activer_Qte_Realiser.Checked

        ' Heures par défaut des dates contrainte
        dte_Plus_Tot.BoxDate = dte_Plus_Tot.MinDate.AddMinutes(CDbl(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Date_Plus_Tot_Defaut_Heure)))
        ' Each default time is stored as minutes and shown as MinDate plus that many minutes. If
        ' MinDate falls at midnight, a stored 510 displays as 08:30, and saving computes 8*60+30 =
        ' 510 again. Only hour and minute are written back, so a stored 1500 would display as
        ' 01:00 the next day and save as 60.
        dte_Plus_Tard.BoxDate = dte_Plus_Tard.MinDate.AddMinutes(CDbl(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Date_Plus_Tard_Defaut_Heure)))
        dte_Reception_prevue.BoxDate = dte_Reception_prevue.MinDate.AddMinutes(CDbl(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Date_Reception_Prevue_DEfaut_Heure)))

        ' Both values are passed to and read from Valeur without conversion, and
        ' Controle_Sauvegarder writes Valeur back under the same keys.
        dte_Duree_Tache_Defaut.Valeur = p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.DUREE_TACHE_CREEE_DEFAUT)
        dte_Pas_Elementaire.Valeur = p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.PAS_ELEMENTAIRE)

        '************************************
        Dim i As Integer
        ' The two locals are reused by every zone and overwritten at each step, so nothing carries
        ' over from one zone to the next.
        Dim l_strValeur_Zone As String = String.Empty, l_intTypes_Zone As Integer = 0
        ' Each pass through the loop handles exactly one zone, 1 to 10 in order. Zone n reads the
        ' keys Nom_Zone_Paramerable_n and Type_Zone_Paramerable_n and fills ZP_n.
        For i = 1 To 10
            Select Case i
                '*** 1 : Zone configurable 1 ***'
                Case 1
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_1), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_1), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_1.Text = l_strValeur_Zone
                    ' A VB enum conversion does not check that the value is defined, so any stored
                    ' integer is passed on unchanged as the zone type.
                    ZP_1.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ' The loaded name is given to ZP_1 twice: as its editable Text and as
                    ' Valeur_Initiale.
                    ZP_1.Valeur_Initiale = l_strValeur_Zone
                    '*** 2 : Zone configurable 2 ***'
                Case 2
                    ' Zone 2 follows the same pattern with its own pair of keys; zones 3 to 10
                    ' repeat it with the number changed.
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_2), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_2), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_2.Text = l_strValeur_Zone
                    ZP_2.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_2.Valeur_Initiale = l_strValeur_Zone
                    '*** 3 : Zone configurable 3 ***'
                Case 3
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_3), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_3), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_3.Text = l_strValeur_Zone
                    ZP_3.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_3.Valeur_Initiale = l_strValeur_Zone
                    '*** 4 : Zone configurable 4 ***'
                Case 4
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_4), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_4), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_4.Text = l_strValeur_Zone
                    ZP_4.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_4.Valeur_Initiale = l_strValeur_Zone
                    '*** 5 : Zone configurable 5 ***'
                Case 5
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_5), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_5), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_5.Text = l_strValeur_Zone
                    ZP_5.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_5.Valeur_Initiale = l_strValeur_Zone
                    '*** 6 : Zone configurable 6 ***'
                Case 6
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_6), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_6), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_6.Text = l_strValeur_Zone
                    ZP_6.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_6.Valeur_Initiale = l_strValeur_Zone
                    '*** 7 : Zone configurable 7 ***'
                Case 7
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_7), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_7), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_7.Text = l_strValeur_Zone
                    ZP_7.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_7.Valeur_Initiale = l_strValeur_Zone
                    '*** 8 : Zone configurable 8 ***'
                Case 8
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_8), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_8), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_8.Text = l_strValeur_Zone
                    ZP_8.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_8.Valeur_Initiale = l_strValeur_Zone
                    '*** 9 : Zone configurable 9 ***'
                Case 9
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_9), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_9), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_9.Text = l_strValeur_Zone
                    ZP_9.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_9.Valeur_Initiale = l_strValeur_Zone
                    '*** 10 : Zone configurable 10 ***'
                Case 10
                    ' Last zone. A zone added later would need its own keys here, its own case in
                    ' Controle_Sauvegarder and a higher loop bound in both methods.
                    l_strValeur_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_10), String)
                    l_intTypes_Zone = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_10), Integer)
                    '** On les attribure au 2...10 valeurs **'
                    ZP_10.Text = l_strValeur_Zone
                    ZP_10.TypeDeZone = CType(l_intTypes_Zone, eNumTypeZone)
                    ZP_10.Valeur_Initiale = l_strValeur_Zone
            End Select
        Next i
        '************************************
        Return True
    End Function

    ''' <summary>
    ''' Writes every control back to the registry and may clear zone data on task rows. The base
    ''' call's result is ignored, and the function always returns True.
    ''' </summary>
    Public Overrides Function Controle_Sauvegarder(ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning) As Boolean
        Dim i As Integer
        Dim l_lstTaches_Zone() As dsTache1.TACHERow
        '******************************************
        MyBase.Controle_Sauvegarder(p_oPlanning)

        ' Written even when the checkbox is hidden; in that case it holds whatever
        ' Controle_Charger loaded, possibly changed by the transition handler.
        p_oPlanning.SysRegistre.Mode_Temps_Transition = chk_Activer_Transition.Checked
        ' Stored inverted, matching the Not applied when loading.
        p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Activer_Tache_Reel_Cumul, Not chk_Activer_Qte_Realiser.Checked)
        ' Writes 1 for effective and 2 for theoretical, so the value always ends up as 1 or 2.
        If rdo_Duree_Effective.Checked Then
            p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.DUREE_DEFAUT_NB_CLIC, 1)
        Else
            p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.DUREE_DEFAUT_NB_CLIC, 2)
        End If

        ' Heures par défaut
        p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Date_Plus_Tot_Defaut_Heure, (dte_Plus_Tot.BoxDate.Hour * 60 + dte_Plus_Tot.BoxDate.Minute))
        ' Like the line above, it converts the displayed time back to minutes past midnight. For
        ' example, 17:45 becomes 17*60+45 = 1065. Seconds and the date are dropped.
        p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Date_Plus_Tard_Defaut_Heure, (dte_Plus_Tard.BoxDate.Hour * 60 + dte_Plus_Tard.BoxDate.Minute))
        p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Date_Reception_Prevue_DEfaut_Heure, (dte_Reception_prevue.BoxDate.Hour * 60 + dte_Reception_prevue.BoxDate.Minute))

        ' The same keys that Controle_Charger reads, so the values round-trip through Valeur.
        p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.DUREE_TACHE_CREEE_DEFAUT, dte_Duree_Tache_Defaut.Valeur)
        p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.PAS_ELEMENTAIRE, dte_Pas_Elementaire.Valeur)


        '**********************************************
        l_lstTaches_Zone = p_oPlanning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows)

        ' The task rows are selected once, before the loop, with an empty filter and CurrentRows,
        ' so every zone sees the same set of non-deleted rows.
        For i = 1 To 10
            Select Case i
                '*** 1 ***'
                Case 1
                    ' The stored zone type is read before the Set_Valeur_Registre calls below
                    ' overwrite it. RAZZoneParametrable therefore receives the previously saved
                    ' type, not the one now in ZP_1. Writing the type first would pass the new
                    ' type instead.
                    If ZP_1.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_1), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            ' The DONNEE_PARAM index is the zone number, so clearing zone 1
                            ' empties index 1 on every selected row and leaves the other zones'
                            ' data alone.
                            l_oTache.DONNEE_PARAM(1) = String.Empty
                        Next
                    End If
                    ' Name and type are saved for the zone whether or not its data was cleared.
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_1, ZP_1.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_1, ZP_1.TypeDeZone)
                    '*** 2 ***'
                Case 2
                    ' Same order as zone 1: the old type is read for RAZZoneParametrable before
                    ' the new type is stored.
                    If ZP_2.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_2), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            l_oTache.DONNEE_PARAM(2) = String.Empty
                        Next
                    End If
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_2, ZP_2.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_2, ZP_2.TypeDeZone)
                    '*** 3 ***'
                Case 3
                    If ZP_3.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_3), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            l_oTache.DONNEE_PARAM(3) = String.Empty
                        Next
                    End If
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_3, ZP_3.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_3, ZP_3.TypeDeZone)
                    '*** 4 ***'
                Case 4
                    If ZP_4.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_4), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            l_oTache.DONNEE_PARAM(4) = String.Empty
                        Next
                    End If
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_4, ZP_4.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_4, ZP_4.TypeDeZone)
                    '*** 5 ***'
                Case 5
                    If ZP_5.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_5), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            l_oTache.DONNEE_PARAM(5) = String.Empty
                        Next
                    End If
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_5, ZP_5.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_5, ZP_5.TypeDeZone)
                    '*** 6 ***'
                Case 6
                    If ZP_6.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_6), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            l_oTache.DONNEE_PARAM(6) = String.Empty
                        Next
                    End If
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_6, ZP_6.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_6, ZP_6.TypeDeZone)
                    '*** 7 ***'
                Case 7
                    If ZP_7.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_7), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            l_oTache.DONNEE_PARAM(7) = String.Empty
                        Next
                    End If
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_7, ZP_7.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_7, ZP_7.TypeDeZone)
                    '*** 8 ***'
                Case 8
                    If ZP_8.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_8), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            l_oTache.DONNEE_PARAM(8) = String.Empty
                        Next
                    End If
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_8, ZP_8.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_8, ZP_8.TypeDeZone)
                    '*** 9 ***'
                Case 9
                    If ZP_9.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_9), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            l_oTache.DONNEE_PARAM(9) = String.Empty
                        Next
                    End If
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_9, ZP_9.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_9, ZP_9.TypeDeZone)
                    '*** 10 ***'
                Case 10
                    ' Zone 10 ends the sequence. Because of the read-then-write order, saving
                    ' twice in a row passes the just-saved type the second time.
                    If ZP_10.RAZZoneParametrable(CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_10), eNumTypeZone)) Then
                        Dim l_oTache As DirectPlanning.dsTache.TACHERow
                        For Each l_oTache In l_lstTaches_Zone
                            ' Index 10 matches zone 10, the highest index this method writes.
                            l_oTache.DONNEE_PARAM(10) = String.Empty
                        Next
                    End If
                    ' Ends the save. The task rows are only edited in memory here; nothing in this
                    ' method persists dsTache.
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Nom_Zone_Paramerable_10, ZP_10.Text)
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.Type_Zone_Paramerable_10, ZP_10.TypeDeZone)
            End Select
        Next i
        '**********************************************
        Return True
    End Function

    ''' <summary>
    ''' Handles the progress-entry checkbox, including the Checked assignment in Controle_Charger.
    ''' Turning it off is refused while any current task row already holds realised data. Otherwise
    ''' the duration radios follow the checkbox.
    ''' </summary>
    Private Sub chk_Activer_Qte_Realiser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Activer_Qte_Realiser.CheckedChanged
        Dim l_lstOrdres() As dsTache1.TACHERow, l_strRequete_Donnees_Realisees As String = String.Empty
        ' Only unchecking is checked against the data; checking is always allowed.
        If Not chk_Activer_Qte_Realiser.Checked Then
            ' Builds a DataTable filter that ORs four "> 0" tests, with column names taken from
            ' the typed table. A row with realised quantity 0 but stopped duration 15 still
            ' matches.
            l_strRequete_Donnees_Realisees = _oplanning.dsTache.TACHE.QTE_REALISEEColumn.ColumnName + "> 0 "
            l_strRequete_Donnees_Realisees += " OR " + _oplanning.dsTache.TACHE.DUREE_PASSAGE_REALISEEColumn.ColumnName + " > 0 "
            l_strRequete_Donnees_Realisees += " OR " + _oplanning.dsTache.TACHE.DUREE_ARRETS_REALISEEColumn.ColumnName + " > 0 "
            l_strRequete_Donnees_Realisees += " OR " + _oplanning.dsTache.TACHE.DUREE_REGLAGE_REALISEEColumn.ColumnName + " > 0 "
            ' CurrentRows leaves out deleted rows, so tasks already deleted in this session do not
            ' block the change.
            l_lstOrdres = CType(_oplanning.dsTache.TACHE.Select(l_strRequete_Donnees_Realisees, "", DataViewRowState.CurrentRows), dsTache1.TACHERow())
            If l_lstOrdres.Length > 0 Then
                MessageBox.Show(Bag.Local.GetText(My.Resources.ID_RES, "_#1304", "Votre planning utilise déjà les quantités et durées réalisées. Vous devrez supprimer les tâches incriminées avant de pouvoir désactiver cette option."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Re-checking raises this handler again. That nested run sees Checked True, skips
                ' the query and enables both radios; Exit Sub then stops this outer run.
                chk_Activer_Qte_Realiser.Checked = True
                Exit Sub
            End If
        End If
        ' Reached when the box is checked, or unchecked with no realised data, so the radios
        ' always end up matching the box.
        rdo_Duree_Effective.Enabled = chk_Activer_Qte_Realiser.Checked
        rdo_Duree_Theorique.Enabled = chk_Activer_Qte_Realiser.Checked
    End Sub

    ''' <summary>
    ''' Handles the transition checkbox, including the Checked assignment in Controle_Charger.
    ''' Unchecking it when some task's transition start differs from its task start asks for
    ''' confirmation, and on Yes it rewrites those tasks at once. Checking it only flags the
    ''' container for a refresh.
    ''' </summary>
    Private Sub chk_Activer_Transition_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Activer_Transition.CheckedChanged
        Dim l_lstTache() As dsTache1.TACHERow, l_strRequete As String = String.Empty, l_oRep As DialogResult
        If Not chk_Activer_Transition.Checked Then
            ' Builds a filter comparing two columns of the same row, so it matches only tasks
            ' whose transition start differs from their task start.
            l_strRequete = _oplanning.dsTache.TACHE.DATE_DEBUT_TRANSITIONColumn.ColumnName + "<>" + _oplanning.dsTache.TACHE.DATE_DEBUT_TACHEColumn.ColumnName
            l_lstTache = CType(_oplanning.dsTache.TACHE.Select(l_strRequete, "", DataViewRowState.CurrentRows), dsTache1.TACHERow())
            If l_lstTache.Length > 0 Then
                ' On No the box is checked again. On Yes the matched rows are changed before
                ' anything is saved, and the warning text says this cannot be undone.
                l_oRep = MessageBox.Show(Bag.Local.GetText(My.Resources.ID_RES, "_#1305", "Votre planning utilise déjà les durées de transition.%/Etes-vous sûr de vouloir désactiver la gestion des temps de transition, si oui toutes les tâches concernées seront modifiées.%/Attention cette modification ne peut pas être annulée."), "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                If l_oRep = DialogResult.No Then
                    ' Re-checking raises this handler again and goes through the Else branch,
                    ' which sets Force_Actualisation if a container exists.
                    chk_Activer_Transition.Checked = True
                Else
                    Dim l_oTache As DirectPlanning.dsTache.TACHERow
                    For Each l_oTache In l_lstTache
                        ' BeginEdit and EndEdit apply the three field changes to each row as one
                        ' edit.
                        l_oTache.BeginEdit()
                        ' The task start moves back to the transition start, and the transition
                        ' duration is set to 0. For example, a task with transition start 08:00,
                        ' task start 08:30 and a transition of 30 minutes now starts at 08:00 with
                        ' no transition.
                        l_oTache.DATE_DEBUT_TACHE = l_oTache.DATE_DEBUT_TRANSITION
                        l_oTache.FLAG_IMPOSE_DUREE_TRANSITION_IMPOSEE = False
                        l_oTache.DUREE_TRANSITION = 0
                        l_oTache.EndEdit()
                    Next
                    ' Set after the rows are modified, so the container refreshes with the new
                    ' dates.
                    _frmFormConteneur.Force_Actualisation = True
                End If
            End If
        Else
            ' Guarded here because this branch also runs when Controle_Charger checks the box.
            If _frmFormConteneur IsNot Nothing Then
                _frmFormConteneur.Force_Actualisation = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Validates the elementary movement step before the control accepts it. Accepted values return
    ''' early and leave Cancel untouched. Rejected values fall through to the warning and set
    ''' e.Cancel.
    ''' </summary>
    Private Sub dte_Pas_Elementaire_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles dte_Pas_Elementaire.ValidatingValue
        ' CInt rounds a fractional value to the nearest integer, with halves going to the even
        ' one, so 7.5 is checked as 8.
        Dim l As Integer = CInt(e.Value)
        ' Accepts positive values that divide 60 or are multiples of 60, excluding 31 to 59. 15
        ' passes because 60 Mod 15 = 0, and 120 passes because 120 Mod 60 = 0. 45 fails the range
        ' test, 7 and 90 fail both Mod tests, and 0 fails at l > 0, which through AndAlso also
        ' stops 60 Mod 0 from being evaluated.
        If (l > 0) AndAlso Not (l > 30 AndAlso l < 60) AndAlso (60 Mod l = 0 OrElse l Mod 60 = 0) Then
            Return
        End If
        Dim l_strTexte As String = Bag.Local.GetText(My.Resources.ID_RES, "_#1306", "La valeur du pas élémentaire doit être un diviseur de 60.%/Vous ne pouvez pas appliquer cette modification.")
        MessageBox.Show(l_strTexte, "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' Cancelling is the only effect on the event arguments; the value itself is not corrected
        ' here.
        e.Cancel = True
    End Sub
End Class
