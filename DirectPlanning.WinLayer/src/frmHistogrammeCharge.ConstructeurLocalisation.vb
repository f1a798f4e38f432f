' Builds and drives the load histogram window: the constructor stores the shared bag, localisation
' and planning objects, creates the designer controls, attaches a print helper to PrintDocument1
' and translates every visible text. Export menu entries are generated from the export file type
' enumeration, and the first entry is then relabelled from the user's saved export setting before
' Action_Exporter is called with it. On closing, the display checkboxes and time scale are always
' written back as user preferences under General/Histogramme. The resource scope and selection are
' written back only while _blnSauvegarde is set, which happens at the end of the constructor.
' Pressing Escape closes the form and so triggers the same save.
Partial Public Class frmHistogrammeCharge
    Inherits System.Windows.Forms.Form

    Protected WithEvents ts_bar_bouton As System.Windows.Forms.ToolStrip

#Region "Déclarations"
    Private _oBag As claBag
    Private _oLocal As CalreVo.Kernel.ClaLocalisation
    Private _oPlanning As AppLayer.ClaAppPlanning
    ''' <summary>
    ''' Series colours kept as fields; the charge colour is built from RGB components while the
    ''' others use named colours, and all are assigned before the constructor body runs.
    ''' </summary>
    Private v_couleurCharge As Color = Color.FromArgb(65, 140, 240)
    Private v_couleurChargeAplanif As Color = Color.Orange
    Private v_couleurDispo As Color = Color.YellowGreen
    Private v_couleurCapacite As Color = Color.LightGreen
    Private v_couleurSurChargeAplanif As Color = Color.Red
    Private _printNumGraphEnCours As Integer = 0
#End Region

    ''' <summary>
    ''' Formulaire de configuration des parametres d'exports
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Configurer_Export()
        Dim p_oEnum As [Enum] = Nothing
        Dim oEnum As eTypeExportFichier
        Dim oItem As ToolStripItem
        Dim sTexte As String
        Dim sImage As String
        Dim sCodeLocalisation As String
        Dim iSourceLocalisation As String
        'DP-427 (Bug): Fichier de sauvegarde paramètre d'export
        Dim oParametreExportCourant As Integer

        ' Distinct matters because GetValues returns one entry per enum name, so two names sharing
        ' a value would otherwise produce two identical menu items; for example, two names both
        ' worth 3 appear twice in GetValues but leave one item here.
        For Each oEnum In [Enum].GetValues(GetType(eTypeExportFichier)).Cast(Of eTypeExportFichier).Distinct
            sTexte = claEnumAcces.GetDescription(oEnum)
            sCodeLocalisation = claEnumAcces.GetCodeLocalisation(oEnum)
            ' The second argument 0 is passed as is, and the returned source is given to GetText
            ' together with the localisation code and the enum description as default text.
            iSourceLocalisation = claEnumAcces.GetSourceLocalisation(oEnum, 0)
            sImage = claEnumAcces.GetImageCritere(oEnum)
            ' Add(text, image, handler) creates a menu item whose Click runs f_Exporte;
            ' ResourceManager.GetObject returns Nothing for an unknown resource name, which leaves
            ' that item without an image.
            oItem = btn_ts_Actions_Export.DropDownItems.Add(_oBag.Local.GetText(iSourceLocalisation, sCodeLocalisation, sTexte), My.Resources.Images.ResourceManager.GetObject(sImage), AddressOf f_Exporte)
            ' Since every generated item shares the same click handler, the enum name and the enum
            ' value stored in Tag are the only data that tell the items apart.
            oItem.Name = oEnum.ToString
            oItem.ToolTipText = oItem.Text
            oItem.Tag = oEnum
        Next
        'DP-427 (Bug): Fichier de sauvegarde paramètre d'export
        oParametreExportCourant = _oBag.UserGlobalSettings.Get_Valeur( _
            eUserGlobalSettings.ParametreExportCourant)
        ' Whatever entry sits first in the drop-down is overwritten with the saved format's label
        ' and icon, so its original text and image are replaced.
        oItem = btn_ts_Actions_Export.DropDownItems.Item(0)
        ' Only OPENOFFICE selects the OpenOffice label and icon; any other stored value, including
        ' one that is not a defined export type, falls through to Excel.
        Select Case oParametreExportCourant
            Case eTypeExportFichier.OPENOFFICE
                With oItem
                    ' In resource "_#1648", the %1 placeholder receives the product name, giving
                    ' "Export OpenOffice" when no translation overrides it.
                    .Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1648", "Export %1", "OpenOffice")
                    .ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1648", "Export %1", "OpenOffice")
                    .Image = My.Resources.Images.fichier_OpenOfficeCalc16
                End With
            Case Else
                With oItem
                    .Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1648", "Export %1", "Excel")
                    .ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1648", "Export %1", "Excel")
                    .Image = My.Resources.Images.fichier_Excel16
                End With
        End Select
        ' Runs only after the item's text and image are final, passing the generic spreadsheet
        ' type along with that relabelled item.
        Call Action_Exporter(eTypeExportFichier.Tableur, oItem)
    End Sub

    Private Sub frmHistogrammeCharge_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Closing through Escape raises FormClosing, so the preferences below are saved the same
        ' way as with any other close.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frmHistogrammeCharge_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim ePorteeRessource_Courant As ePorteeRessource
        ' Each of these eight checkbox states is stored as a boolean under its own Histogramme key
        ' on every close, whatever the value of _blnSauvegarde.
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.Charge, chk_charge.Checked)
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.Disponibilite, chk_disponibilite.Checked)
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.Capacite, chk_capacite.Checked)
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.ChargeAplanif, chk_chargeAplanif.Checked)
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.AfficheValeurCapacite, chk_afficheValeurCapacite.Checked)
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.AfficheValeurCharge, chk_afficheValeurCharge.Checked)
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.AfficheValeurChargeAplanif, chk_afficheValeurChargeAplanif.Checked)
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.AfficheValeurDispo, chk_afficheValeurDispo.Checked)

        ' The scale is stored as the integer value of eTVPZoom; if neither the day nor the week
        ' option is checked, Mois is stored without opt_mois itself being tested.
        If opt_jour.Checked Then
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.Echelle, CInt(eTVPZoom.Jour))
        ElseIf opt_semaine.Checked Then
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.Echelle, CInt(eTVPZoom.Semaine))
        Else
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.Echelle, CInt(eTVPZoom.Mois))
        End If
        ' Because _blnSauvegarde is set only as the last constructor step, the scope and selection
        ' below are skipped unless it is true.
        If _blnSauvegarde Then
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.ModeVisualisation, trv_Ressource.PorteeRessource)
            ' The stored selection depends on the scope: group scope saves the selected group
            ' list, while resource scope and Tous both save the selected resource list.
            Select Case trv_Ressource.PorteeRessource
                Case ePorteeRessource.Ressource
                    _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.RessourceSelection, trv_Ressource.Ressource_SelectedList)
                Case ePorteeRessource.Groupe
                    _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.RessourceSelection, trv_Ressource.Groupe_SelectedList)
                Case ePorteeRessource.Tous
                    _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.General, eSousChapitreSysRegistreUtilisateur.Histogramme, eCleSysRegistreUtilisateur_Histogramme.RessourceSelection, trv_Ressource.Ressource_SelectedList)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The order matters: the three fields must be set before Formulaire_Localiser reads _oLocal
    ''' and _oPlanning, and InitializeComponent must run before anything touches trv_Ressource, the
    ''' checkboxes or PrintDocument1.
    ''' </summary>
    Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As AppLayer.ClaAppPlanning)
        _oBag = p_oBag
        _oLocal = p_oBag.Local
        _oPlanning = p_oPlanning
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Call Formulaire_Grouper_Controles()
        ' The print helper receives the designer's PrintDocument1, which exists only once
        ' InitializeComponent has run.
        _Win_Print = New claWinPrint(_oBag, PrintDocument1)
        Call Formulaire_Localiser()
        _blnSauvegarde = True
    End Sub

#Region "GROUPE CONTROLE"

    ''' <summary>
    ''' Regroupe les contrôles. 
    ''' </summary>
    Private Sub Formulaire_Grouper_Controles()
    End Sub
#End Region

#Region "LOCALISATION"

    ''' <summary>
    ''' Traduit les textes sur l'interface
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()

        ' Text des boutons
        trv_Ressource.grp_Choix.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2071", "Affichage par")
        trv_Ressource.opt_Global.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2072", "Tout")
        ' Construction plannings get fixed translated labels (Section, Machine); the other
        ' planning types read the group and resource names from the system registry.
        If _oPlanning.Type_Planning = eTypePlanning.Construction Then
            trv_Ressource.opt_GroupeRessource.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0196", "Section")
            trv_Ressource.opt_Ressource.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1327", "Machine")
            chk_diagrammeSection.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2073", "Ajouter un histogramme par section")
            chk_diagrammeMachine.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2074", "Ajouter un histogramme par ressource")
        Else
            trv_Ressource.opt_GroupeRessource.Text = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.General_Suivi, eCleSysRegistre_Ressource.nomGroupe)
            trv_Ressource.opt_Ressource.Text = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.General_Suivi, eCleSysRegistre_Ressource.nomRessource)
            ' Reuses the option labels just read from the registry through %1, so a registry group
            ' name such as "Atelier" yields "Ajouter un histogramme par Atelier"; these lines must
            ' therefore stay after the two assignments above.
            chk_diagrammeSection.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2075", "Ajouter un histogramme par %1", trv_Ressource.opt_GroupeRessource.Text)
            chk_diagrammeMachine.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2075", "Ajouter un histogramme par %1", trv_Ressource.opt_Ressource.Text)
        End If
        btn_fermer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0684", "Fermer")

        btn_actualiser.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2076", "Actualiser")
        gpr_echelle.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1689", "Echelle de temps")
        opt_mois.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0701", "Mois")
        opt_semaine.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0808", "Semaine")
        opt_jour.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0649", "Jour")
        grp_donneesAffichees.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2077", "Données affichées")
        lbl_valeur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2078", "Valeurs")
        chk_capacite.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0933", "Capacité")
        chk_disponibilite.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0935", "Disponibilité")
        chk_chargeAplanif.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0936", "Charge à planifier")
        chk_charge.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0934", "Charge")

        btn_Apercu.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0286", "Aperçu avant impression...")
        btn_imprimer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0691", "Imprimer")

        btn_exportExcel.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2079", "Exporter vers Excel")
        Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0941", "Histogrammes de charge")
        lbl_du.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0084", "Du")
        lbl_au.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0085", "Au")

        ' Text du titre de la fenêtre
        Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0940", "Histogramme de charge")

        'TEXTES DES VOLETS GAUCHE
        Dim sTitre As String
        Dim iCar As Char

        'Volet Sélection
        sTitre = _oLocal.GetText(My.Resources.ID_RES, "_#2512", "Sélection")
        ' Side-panel titles are shown vertically: the label is cleared, then each character is
        ' appended followed by a line break, so "Sélection" becomes nine one-letter lines with a
        ' trailing break, and an empty title leaves the label empty.
        lbl_voletSelection.Text = String.Empty
        For Each iCar In sTitre
            With lbl_voletSelection
                .Text &= iCar.ToString & Environment.NewLine
            End With
        Next

        'Volet Construction
        sTitre = _oLocal.GetText(My.Resources.ID_RES, "_#3246", "Construction")
        ' The construction panel title goes through the same vertical layout, one character per
        ' line, after its own label is cleared.
        lbl_voletConstruction.Text = String.Empty
        For Each iCar In sTitre
            With lbl_voletConstruction
                .Text &= iCar.ToString & Environment.NewLine
            End With
        Next
    End Sub

#End Region

End Class
