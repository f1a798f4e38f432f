Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppLayer.dsRessource0

''' <summary>
''' Controle de configuration des ressources
''' </summary>
''' <remarks></remarks>
Public Class ctlConfigRessource
    Inherits ctlConfigBase

#Region "Variable locale"

    ''' <summary>Nom courant de la ressource</summary>
    ''' <remarks></remarks>
    Private _strNomCourant As String

    ''' <summary>Nom courant de la famille</summary>
    ''' <remarks></remarks>
    Private _strFamilleCourant As String

    ''' <summary>Tableau de boolean de la configuration de affichage des colonnes</summary>
    ''' <remarks></remarks>
    Private _tabColonneSup() As Boolean
#End Region

#Region "Variable"
    ''' <summary>
    ''' These three keys together select where the column visibility array is read and written. They
    ''' are not used unless all three are non-Nothing.
    ''' </summary>
    Protected _eChapitreSauvegarde As System.Enum
    Protected _eSousChapitreSauvegarde As System.Enum
    Protected _eCleSauvegarde As System.Enum
#End Region

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    Public Sub New(ByRef p_obag As ClaBag)
        MyBase.New(p_obag)
        InitializeComponent()
    End Sub

    ''' <summary>Initialisation du controle</summary>
    ''' <remarks></remarks>
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()

        ' These values are the resource defaults; Controle_Charger switches to the machine title
        ' for production plannings.
        _strCode_Localisation = "_#2853"
        _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2853", "Configuration des ressources")

        ' Each zone receives the bag here, before Controle_Charger sets its values and types.
        Zp_1.Controle_Initialiser(Bag)
        Zp_2.Controle_Initialiser(Bag)
        Zp_3.Controle_Initialiser(Bag)
        Zp_4.Controle_Initialiser(Bag)
        Zp_5.Controle_Initialiser(Bag)
        Zp_6.Controle_Initialiser(Bag)
        Zp_7.Controle_Initialiser(Bag)
        Zp_8.Controle_Initialiser(Bag)
        Zp_9.Controle_Initialiser(Bag)
        Zp_10.Controle_Initialiser(Bag)
    End Sub

    ''' <summary>
    ''' Localise le controle en fonction du multi-langue
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()

        ' %1 is replaced by Numero_Zone, which the designer sets from 1 to 10. For example, Zp_3
        ' shows "Zone configurable 3".
        Zp_1.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_1.Numero_Zone)
        Zp_2.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_2.Numero_Zone)
        Zp_3.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_3.Numero_Zone)
        Zp_4.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_4.Numero_Zone)
        Zp_5.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_5.Numero_Zone)
        Zp_6.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_6.Numero_Zone)
        Zp_7.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_7.Numero_Zone)
        Zp_8.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_8.Numero_Zone)
        Zp_9.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_9.Numero_Zone)
        Zp_10.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_10.Numero_Zone)
        chk_Operation.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2928", "Attribuer automatiquement une couleur à chaque création d'une opération")
        chk_Unite_Oeuvre.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2929", "Attribuer automatiquement une couleur à chaque création d'une unité d'œuvre")

    End Sub

#Region "Declaration de fonction public"
    ''' <summary>Chargement des données</summary>
    ''' <remarks></remarks>
    Public Overrides Function Controle_Charger(ByRef p_oPlanning As AppLayer.ClaAppPlanning) As Boolean
        ' The base result is ignored, and this method always returns True.
        MyBase.Controle_Charger(p_oPlanning)

        ' In production the name, identifier and designation boxes are hidden, but they are still
        ' loaded and saved unchanged. Controle_Valider still requires both names, so the stored
        ' names must not be empty or the panel can never be saved.
        If p_oPlanning.Type_Planning = eTypePlanning.Production Then

            Panel1.Visible = False
            pnl_Famille.Visible = False

            ln_Machines.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1264", "Propriétés de la machine")
            ln_Famille.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1265", "Propriétés de la section")
            ln_Unite_Oeuvre.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1266", "Propriétés de l'unité d'œuvre")
            ln_Operation.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1267", "Propriétés de l'opération")
            txt_Nom_Famille.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1268", "Nommer la famille de machines")
            chk_Couleur_Auto_Famille.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1269", "Attribuer automatiquement une couleur à chaque création d'une section")
            chk_Couleur_Auto_Ressource.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1270", "Attribuer automatiquement une couleur à chaque création d'une machine")
            _strCode_Localisation = "_#2926"
            _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2926", "Configuration des machines")

            ' 79 is the designer height of pnl_Famille, which is hidden just above. Each call in
            ' production shrinks the control again.
            Me.Height -= 79
        Else
            ln_Machines.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1271", "Propriétés de la ressource")
            ln_Famille.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1272", "Propriétés de la famille de ressources")
            txt_Nom_Famille.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1273", "Nommer la famille de ressources")
            chk_Couleur_Auto_Famille.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1274", "Attribuer automatiquement une couleur à chaque création de famille de ressources")
            chk_Couleur_Auto_Ressource.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1275", "Attribuer automatiquement une couleur à chaque création d'une ressource")
            txt_Nom_Ressource.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2917", "Nommer la ressource")
            txt_Identifiant_Ressource.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2918", "Identifiant unique de la ressource")
            txt_Designation_Ressource.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2919", "Désignation de la ressource")
            txt_Nom_Famille.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2920", "Nommer la famille de ressource")
            txt_Identifiant_Famille.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2921", "Identifiant unique de la famille")
            txt_Designation_Famille.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2922", "Désignation de la famille")

            _strCode_Localisation = "_#2853"
            _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2853", "Configuration des ressources")
        End If

        ' The unit-of-work and operation colour options apply only to production plannings.
        If p_oPlanning.Type_Planning <> eTypePlanning.Production Then
            pnl_Couleurs_Unite_Ope.Visible = False
        End If

        ' The colour flags are read from the AttributionCouleur sub-chapter and written back under
        ' the same keys in Controle_Sauvegarder.
        chk_Unite_Oeuvre.Checked = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.AttributionCouleur_UniteOeuvre)
        chk_Operation.Checked = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.AttributionCouleur_Operation)

        chk_Couleur_Auto_Famille.Checked = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.AttributionCouleur_Famille)
        chk_Couleur_Auto_Ressource.Checked = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.AttributionCouleur_NewComposant)

        txt_Nom_Ressource.BoxText = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Nom_Ressource)
        ' The loaded name is trimmed and upper-cased, as in f_Controle_Nom_Modifier, so a stored
        ' name with surrounding spaces does not count as changed at the first validation.
        _strNomCourant = txt_Nom_Ressource.BoxText.Trim().ToUpper()
        txt_Identifiant_Ressource.BoxText = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Identifiant_Ressource)
        txt_Designation_Ressource.BoxText = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Designation_Ressource)

        txt_Nom_Famille.BoxText = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Nom_Famille)
        ' Same rule as the resource name: f_Controle_Famille_Modifier compares against this
        ' upper-cased value.
        _strFamilleCourant = txt_Nom_Famille.BoxText.Trim().ToUpper()
        txt_Identifiant_Famille.BoxText = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Identifiant_Famille)
        txt_Designation_Famille.BoxText = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Designation_Famille)

        Zp_1.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_1)
        Zp_1.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_1)

        Zp_2.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_2)
        Zp_2.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_2)

        Zp_3.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_3)
        Zp_3.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_3)

        Zp_4.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_4)
        Zp_4.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_4)

        Zp_5.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_5)
        Zp_5.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_5)

        Zp_6.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_6)
        Zp_6.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_6)

        Zp_7.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_7)
        Zp_7.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_7)

        Zp_8.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_8)
        Zp_8.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_8)

        Zp_9.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_9)
        Zp_9.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_9)

        Zp_10.Valeur_Initiale = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_10)
        Zp_10.TypeDeZone = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Zone_Type_10)

        ' f_Lecture_Colonne_Registre reads the column array only when the chapter and sub-chapter
        ' keys are also set. Otherwise _tabColonneSup receives an empty array.
        _eCleSauvegarde = eCleSysRegistre_Liste_Colonnes.Composant
        _tabColonneSup = f_Lecture_Colonne_Registre(p_oPlanning)
        Return True
    End Function

    ''' <summary>
    ''' Sauvegarde les données
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function Controle_Sauvegarder(ByRef p_oPlanning As AppLayer.ClaAppPlanning) As Boolean
        ' The base result is ignored, and this method always returns True.
        MyBase.Controle_Sauvegarder(p_oPlanning)

        ' Pending edits are run through validation before the BoxText values are read below. The
        ' name boxes come last, and their Validated handlers can rewrite the identifier and
        ' designation when a name has changed.
        txt_Designation_Famille.Validate()
        txt_Identifiant_Famille.Validate()
        txt_Identifiant_Ressource.Validate()
        txt_Designation_Ressource.Validate()
        txt_Nom_Famille.Validate()
        txt_Nom_Ressource.Validate()

        Dim strFiltre As String = String.Empty

        'Traitement de la liste de composant
        Dim i As Integer
        For i = 1 To 10
            ' The key is computed from the zone number and assumes Zone_1 to Zone_10 sit on
            ' consecutive enum values starting at 6. For example, i = 3 gives key 8. Renumbering
            ' eCleSysRegistre_Ressource breaks this without any compile error.
            Dim eCle As eCleSysRegistre_Ressource = 6 + i - 1
            ' The stored value is read here before the save loop further down overwrites it, so
            ' this compares the old zone name with the new one. Spaces-only text counts as empty
            ' on both sides. The zone is found by its Name inside Panel2. A renamed zone, or one
            ' moved to another panel, makes the lookup return Nothing, and .Text then throws.
            If p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCle).ToString().Trim.Length = 0 AndAlso _
            DirectCast(Me.Panel2.Controls("Zp_" & i), ctlZoneParametrable).Text.Trim.Length > 0 Then
                'Rien à faire 
            ElseIf p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCle).ToString().Trim.Length > 0 AndAlso _
            DirectCast(Me.Panel2.Controls("Zp_" & i), ctlZoneParametrable).Text.Trim.Length = 0 Then
                ' Annulation de l'affichage des colonnes
                Reset_Colonne_Registre()
            End If

            'Mettre à jour les données du planning avec le changement de nom de zone configurable
            Dim Idx As Integer
            For Idx = 1 To 10
                ' When zone i is empty, its value is blanked on every resource row. This runs on
                ' every save while the zone stays empty, not only on the save that emptied it.
                If DirectCast(Me.Panel2.Controls("Zp_" & i), ctlZoneParametrable).Text.Trim.Length = 0 Then
                    'Supprimer la donnée du planning
                    strFiltre = " DONNEE_PARAM_" & i & " <> ''"
                    Dim oListeComposant As dsRessource0.RESSOURCERow
                    ' For i = 4 the filter is " DONNEE_PARAM_4 <> ''". The column names must
                    ' follow that pattern. CurrentRows leaves out deleted rows, and rows that are
                    ' already blank are not selected.
                    Dim res() As System.Data.DataRow = p_oPlanning.dsRessource.RESSOURCE.Select(strFiltre, "", DataViewRowState.CurrentRows)
                    Dim ii As Integer
                    For ii = 0 To res.Length - 1
                        oListeComposant = res(ii)
                        oListeComposant.DONNEE_PARAM(i) = String.Empty
                    Next
                End If
            Next
        Next

        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.AttributionCouleur_Famille, chk_Couleur_Auto_Famille.Checked)
        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.AttributionCouleur_NewComposant, chk_Couleur_Auto_Ressource.Checked)

        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Nom_Ressource, txt_Nom_Ressource.BoxText)
        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Identifiant_Ressource, txt_Identifiant_Ressource.BoxText)
        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Designation_Ressource, txt_Designation_Ressource.BoxText)

        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Nom_Famille, txt_Nom_Famille.BoxText)
        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Identifiant_Famille, txt_Identifiant_Famille.BoxText)
        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Designation_Famille, txt_Designation_Famille.BoxText)


        For i = 1 To 10
            'correspondant à la valeur de la zone
            Dim eCleValeur As eCleSysRegistre_Ressource = 6 + i - 1
            'correspondant au typedezone
            Dim eCleType As eCleSysRegistre_Ressource = 16 + i - 1
            ' The trimmed text is stored, so on the next save the comparison above sees exactly
            ' what was written here.
            p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleValeur, DirectCast(Me.Panel2.Controls("Zp_" & i), ctlZoneParametrable).Text.Trim())
            p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleType, DirectCast(Me.Panel2.Controls("Zp_" & i), ctlZoneParametrable).TypeDeZone)
        Next

        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.AttributionCouleur_UniteOeuvre, chk_Unite_Oeuvre.Checked)
        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.AttributionCouleur_Operation, chk_Operation.Checked)

        Return True
    End Function

    ''' <summary>
    ''' Contrôle la validité des données dans le controle.
    ''' Ne retourne pas True si les données sont invalides. Affiche également un message d'erreur.
    ''' </summary>
    ''' <remarks>Le nom de la ressource et le nom de la famille doivent être renseignés.</remarks>
    Public Overrides Function Controle_Valider(ByRef _oPlanning As ClaAppPlanning) As Boolean

        ' Only the first missing name is reported. Identifiers and designations are not checked
        ' here because the Validated handlers refill them when they are empty.
        If txt_Nom_Ressource.BoxText.Trim.Length = 0 Then
            MessageBox.Show(Me.ParentForm, Bag.Local.GetText(My.Resources.ID_RES, "_#1276", "Le nom de la ressource doit être renseigné"), Bag.Local.GetText(My.Resources.ID_RES, "_#1277", "Contrôle de validation"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
        ElseIf txt_Nom_Famille.BoxText.Trim.Length = 0 Then
            MessageBox.Show(Me.ParentForm, Bag.Local.GetText(My.Resources.ID_RES, "_#1278", "Le nom de la famille doit être renseigné"), Bag.Local.GetText(My.Resources.ID_RES, "_#1277", "Contrôle de validation"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Else
            Return True
        End If

        ' Reached only after a message has been shown.
        Return False
    End Function


#End Region

#Region "Declaration d'evenements"
    ''' <summary>Modifie le nom de la famille selon le libelle est modifie</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Nom_Famille_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Nom_Famille.Validated
        ' A real change of name overwrites the identifier and designation, even if the user edited
        ' them. With the default texts, the name "Presse" gives "Code Presse" and "Libellé
        ' Presse".
        If f_Controle_Famille_Modifier(txt_Nom_Famille.BoxText) Then
            txt_Identifiant_Famille.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0018", "Code %1", txt_Nom_Famille.BoxText)
            txt_Designation_Famille.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0019", "Libellé %1", txt_Nom_Famille.BoxText)
        End If
    End Sub

    ''' <summary>Appliquer le default value de l'identifiant de la famille</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Identifiant_Famille_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Identifiant_Famille.Validated
        ' An emptied identifier is rebuilt from the current family name rather than left blank.
        If txt_Identifiant_Famille.BoxText.Trim.Length = 0 Then
            txt_Identifiant_Famille.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0018", "Code %1", txt_Nom_Famille.BoxText)
        End If
    End Sub

    ''' <summary>Appliqué le default value de la designation de la famille</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Designation_Famille_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Designation_Famille.Validated
        If txt_Designation_Famille.BoxText.Trim.Length = 0 Then
            txt_Designation_Famille.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0019", "Libellé %1", txt_Nom_Famille.BoxText)
        End If
    End Sub

    ''' <summary>Modifie le nom de la ressource selon le libelle est modifie</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Nom_Ressource_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Nom_Ressource.Validated
        If f_Controle_Nom_Modifier(txt_Nom_Ressource.BoxText) Then
            txt_Identifiant_Ressource.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0018", "Code %1", txt_Nom_Ressource.BoxText)
            txt_Designation_Ressource.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0019", "Libellé %1", txt_Nom_Ressource.BoxText)
        End If
    End Sub

    ''' <summary>Appliquer le default value de l'identifiant de la ressource</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Identifiant_Ressource_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Identifiant_Ressource.Validated
        ' An emptied identifier is rebuilt from the current resource name rather than left blank.
        If txt_Identifiant_Ressource.BoxText.Trim.Length = 0 Then
            txt_Identifiant_Ressource.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0018", "Code %1", txt_Nom_Ressource.BoxText)
        End If
    End Sub

    ''' <summary>Appliqué le default value de la designation de la ressource</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_Designation_Ressource_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Designation_Ressource.Validated
        If txt_Designation_Ressource.BoxText.Trim.Length = 0 Then
            txt_Designation_Ressource.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0019", "Libellé %1", txt_Nom_Ressource.BoxText)
        End If
    End Sub
#End Region

#Region "Declaration de fonction privee"
    ''' <summary>Permet de connaitre si le nom de la ressource a ete modifier</summary>
    ''' <param name="p_strNom">Nom de la ressource</param>
    ''' <returns> True: Le nom de la ressource est modifie / False: Le nom de la ressource est identique</returns>
    ''' <remarks></remarks>
    Private Function f_Controle_Nom_Modifier(ByVal p_strNom As String) As Boolean
        ' The comparison ignores case and surrounding spaces, and it records the new name, so each
        ' change returns True only once. Changing "Presse" to "PRESSE " returns False, and the
        ' code and label are kept.
        If _strNomCourant <> p_strNom.Trim().ToUpper() Then
            _strNomCourant = p_strNom.Trim().ToUpper()
            Return True
        End If
        Return False
    End Function

    ''' <summary>Permet de connaitre si le nom de la famille a ete modifier</summary>
    ''' <param name="p_strNom">Nom de la famille</param>
    ''' <returns> True: Le nom de la famille est modifie / False: Le nom de la famille est identique</returns>
    ''' <remarks></remarks>
    Private Function f_Controle_Famille_Modifier(ByVal p_strNom As String) As Boolean
        ' Same rule as f_Controle_Nom_Modifier, applied to the family name.
        If _strFamilleCourant <> p_strNom.Trim().ToUpper() Then
            _strFamilleCourant = p_strNom.Trim().ToUpper()
            Return True
        End If
        Return False
    End Function

    ''' <summary>Lecture de la configuration de la visualisation des colonnes dans le registre</summary>
    ''' <param name="p_oPlanning">Objet planning</param>
    ''' <returns>Tableau de configuration des colonnes</returns>
    ''' <remarks></remarks>
    Protected Function f_Lecture_Colonne_Registre(ByRef p_oPlanning As AppLayer.ClaAppPlanning) As Boolean()
        ' The array starts with zero length rather than Nothing, so callers get an empty array
        ' when the keys are missing.
        Dim pRes(-1) As Boolean

        If _eChapitreSauvegarde IsNot Nothing AndAlso _eSousChapitreSauvegarde IsNot Nothing AndAlso _eCleSauvegarde IsNot Nothing Then
            ' DirectCast throws if the stored value is not a Boolean array.
            pRes = DirectCast(p_oPlanning.SysRegistre.Get_Valeur_Registre(CType(_eChapitreSauvegarde, SysRegistre.eChapitreSysRegistre), _eSousChapitreSauvegarde, _eCleSauvegarde), Boolean())
        End If

        Return pRes
    End Function

    ''' <summary>Sauvegarde de la configuration de la visualisation des colonnes dans le registre</summary>
    ''' <param name="p_oPlanning">Objet planning</param>
    ''' <param name="p_tab">Tableau avec la configuration des colonnes</param>
    ''' <remarks></remarks>
    Protected Sub f_Sauvegarde_Colonne_Registre(ByRef p_oPlanning As AppLayer.ClaAppPlanning, ByRef p_tab() As Boolean)
        If _eChapitreSauvegarde IsNot Nothing AndAlso _eSousChapitreSauvegarde IsNot Nothing AndAlso _eCleSauvegarde IsNot Nothing Then
            ' Nothing is written unless all three keys are set.
            p_oPlanning.SysRegistre.Set_Valeur_Registre(CType(_eChapitreSauvegarde, SysRegistre.eChapitreSysRegistre), _eSousChapitreSauvegarde, _eCleSauvegarde, p_tab)
        End If
    End Sub

    ''' <summary>Initailisation du tableau de configuration des colonnes- A reinitialiser à chaque suppression d'une zone commune</summary>
    ''' <remarks></remarks>
    Public Sub Reset_Colonne_Registre()
        'Redimensionner le tableau
        ReDim _tabColonneSup(1)
    End Sub
#End Region

End Class
