''' <summary>
''' Input: Paramètres pour la Recherche Tabou + Génération de coefficients
''' </summary>
''' <remarks></remarks>
Public Class frmOrdonnancementExpert
    ''' <summary>
    ''' Localisation service taken from the bag in the constructor; every caption is fetched through
    ''' its GetText with a resource id, a text key and a French text.
    ''' </summary>
    Private _oLocal As CalreVo.Kernel.ClaLocalisation
    ''' <summary>
    ''' Kept so that the coefficient detail dialogs opened from the toolbar actions can be built
    ''' with the same bag.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' Its SysRegistre is where every value shown here is read from and written to, keyed by the
    ''' current QUALITE_RECHERCHE level.
    ''' </summary>
    Private _oPlanning As AppLayer.ClaAppPlanning

    Private _vueCoeff As DataView

    'Formulaire relatif à l'ODV3
    Private _frmOrdo As frmOrdonnancementV3

    Public ReadOnly Property VueCoeff()
        Get
            Return _vueCoeff
        End Get
    End Property

    ''' <summary>
    ''' The value is cast with CType, so anything that is not a frmOrdonnancementV3 raises an
    ''' InvalidCastException instead of being stored.
    ''' </summary>
    Public WriteOnly Property frmOrdo()
        Set(ByVal value)
            _frmOrdo = CType(value, frmOrdonnancementV3)
        End Set
    End Property

#Region "Gestion du Formulaire"

    ''' <summary>
    ''' Constructeur du formulaire de configuration experte.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef p_bag As claBag, ByRef p_planning As DirectPlanning.AppLayer.ClaAppPlanning, ByRef p_frmOrdo As frmOrdonnancementV3)
        ' The fields are set before InitializeComponent and localisation runs after it, because
        ' Formulaire_Localiser needs both _oLocal and the designer-created controls.
        _oBag = p_bag
        _oLocal = p_bag.Local
        _oPlanning = p_planning
        _frmOrdo = p_frmOrdo

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Grouper les controles d'un meme proprietes.
        Me.Formulaire_Grouper_Controles()

        ' Affecte les labels et autres textes des controles 
        Me.Formulaire_Localiser()
    End Sub

    ''' <summary>
    ''' Regroupe plusieurs controles par epxression régulière et leur affecte un commun traitement
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Grouper_Controles()
    End Sub

    ''' <summary>
    ''' Traduit chaque controle et parametre en objet par rapport au fichier de langue
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()
        ' Each pair of arguments is a text key and its French text; several keys (_#0999, _#1000,
        ' _#1002, _#1003) are reused further down so that checkboxes and definition labels show
        ' the same wording.
        Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2413", _
                                       "Configuration experte")
        'Ordonnancement Genetique
        Me.group_AG.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2414", _
                                       "Algorithme Génétique")
        Me.chk_EUi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1003", _
                                       "Nombre d'OF en retard")
        Me.chk_ETi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1002", _
                                       "Somme des retards")
        Me.chk_Cmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1000", _
                                       "Date de fin de la dernière tâche")
        Me.chk_Lmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0999", _
                                     "Plus grand retard")
        Me.Label5.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2415", _
                                       "Taux de mutation maximum")
        Me.Label4.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2416", _
                                       "Nombre de générations maximum")
        Me.Label3.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2417", _
                                       "Nombre de générations sans amélioration maximum")
        Me.Label2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2418", _
                                       "Taille de la population")

        'Ordonnancement Tabou
        Me.group_tabou.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2398", _
                                  "Recherche Tabou")
        Me.chk_reprise.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2419", _
                                       "Reprise à chaud")
        Me.chk_grandVoisinage.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2420", _
                                     "Grand voisinage")
        Me.Label1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2421", _
                                       "Nombre d'itérations maximum sans amélioration")
        Me.lbl_nbIterMax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2422", _
                                       "Nombre d'itérations maximum")
        Me.grp_AG.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2423", _
                                         "Critères à optimiser par l'Algorithme Génétique")

        Me.grp_tabou.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2424", _
                                         "Coefficients de la recherche Tabou")
        ' Each definition label joins a short symbol and the long criterion name with " : ", for
        ' example "Lmax : Plus grand retard", using the same key as the matching checkbox.
        Me.lbl_defLmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2425", _
                                       "Lmax") & " : " & _
                                       _oLocal.GetText(My.Resources.ID_RES, "_#0999", _
                                       "Plus grand retard")
        Me.lbl_defCmax.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2426", _
                                       "Cmax") & " : " & _
                                      _oLocal.GetText(My.Resources.ID_RES, "_#1000", _
                                       "Date de fin de la dernière tâche")
        Me.lbl_defETi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2427", _
                                      "∑Ti") & " : " & _
                                      _oLocal.GetText(My.Resources.ID_RES, "_#1002", _
                                       "Somme des retards")
        Me.lbl_defEUi.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2428", _
                                      "∑Ui") & " : " & _
                                      _oLocal.GetText(My.Resources.ID_RES, "_#1003", _
                                       "Nombre d'OF en retard")

        Me.btn_valeurDefaut.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2429", _
                                       "Valeurs par défaut")
        Me.btn_fermer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0684", _
                                           "Fermer")
        Me.chk_choisirAG.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2430", _
                                               "Choisir les critères")
        Me.chk_choisirCoeff.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2431", _
                                               "Choisir les coefficients")
        ' Each toolbar button gets the same localised string for its Text and its ToolTipText.
        Me.ts_btn_Liste_Dupliquer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1640", "Dupliquer")
        Me.ts_btn_Liste_Dupliquer.ToolTipText = _oLocal.GetText(My.Resources.ID_RES, "_#1640", "Dupliquer")
        Me.ts_btn_Liste_Modifier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1401", "Modifier")
        Me.ts_btn_Liste_Modifier.ToolTipText = _oLocal.GetText(My.Resources.ID_RES, "_#1401", "Modifier")
        Me.ts_btn_Liste_Nouveau.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0606", "Nouveau")
        Me.ts_btn_Liste_Nouveau.ToolTipText = _oLocal.GetText(My.Resources.ID_RES, "_#0606", "Nouveau")
        Me.ts_btn_Liste_Supprimer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1169", "Supprimer")
        Me.ts_btn_Liste_Supprimer.ToolTipText = _oLocal.GetText(My.Resources.ID_RES, "_#1169", "Supprimer")
    End Sub

    ''' <summary>
    ''' Configure le formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Function Formulaire_Configurer() As Boolean
        '1: Faible, etc.
        Dim chap As eSousChapitreSysRegistre_Ordonnancement

        ' QUALITE_RECHERCHE is 1-based (1 to 5) and selects the registry sub-chapter that holds
        ' that level's settings; any other value leaves chap at the enum's default value.
        Select Case (_oPlanning.SysRegistre.QUALITE_RECHERCHE)
            Case 1
                chap = eSousChapitreSysRegistre_Ordonnancement.OPTIMISATION_QUALITE_FAIBLE
            Case 2
                chap = eSousChapitreSysRegistre_Ordonnancement.OPTIMISATION_QUALITE_MOYENNE
            Case 3
                chap = eSousChapitreSysRegistre_Ordonnancement.OPTIMISATION_QUALITE_INTERMEDIAIRE
            Case 4
                chap = eSousChapitreSysRegistre_Ordonnancement.OPTIMISATION_QUALITE_HAUTE
            Case 5
                chap = eSousChapitreSysRegistre_Ordonnancement.OPTIMISATION_QUALITE_TRES_HAUTE
        End Select

        'Mise en forme des coefficients de la recherche tabou
        Me.upd_nbIterMax.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.NB_ITER_MAX_TS)
        Me.upd_nbIterSansAmelMax.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.NB_ITER_SANS_AMEL_MAX_TS)
        'pas besoin de passage de string à boolean car l'enregistrement se fait en bouléen "true/false" et non pas "Vrai/Faux"
        Me.chk_grandVoisinage.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.GRAND_VOISINAGE_TS)
        Me.chk_reprise.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.REPRISE_A_CHAUD_TS)
        'itération de Génération de départ
        Me.upd_taillePopulation.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.NB_GEN_DEPART)
        Me.upd_genMax.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.NB_GEN_MAX)
        Me.upd_genSansAmel.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.NB_GEN_SANS_AMEL_MAX)
        Me.upd_mutation.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.TAUX_MUTATION)

        ' The genetic-algorithm criteria are read here from the per-quality sub-chapter, whereas
        ' restoreChkAg reads the same flags from CONFIG_ORDONNANCEMENT; each assignment also fires
        ' chk_Lmax_CheckedChanged.
        Me.chk_Cmax.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.CMAX_ACTIF)
        Me.chk_Lmax.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.LMAX_ACTIF)
        Me.chk_ETi.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.ETI_ACTIF)
        Me.chk_EUi.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, chap, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.EUI_ACTIF)

        ' The grid is bound to the coefficient collection of the current quality level, the same
        ' collection that the add, modify, duplicate and delete actions re-fetch afterwards.
        Me.gri_Coefficient.DataSource = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)

        ' The coefficient panel is editable only while manual coefficient choice is checked; the
        ' method then reports success unconditionally.
        Me.pan_coefficients.Enabled = Me.chk_choisirCoeff.Checked
        Return True
    End Function

    ''' <summary>
    ''' Change le titre du formulaire en indiquant la hiérarchie
    ''' </summary>
    ''' <remarks></remarks>
    Sub Formulaire_ChangerTitre()
        ' The title is rebuilt from scratch each call as "Configuration experte - Qualité "
        ' followed by the level name, so repeated calls do not accumulate suffixes.
        Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2413", _
                                                 "Configuration experte") & " - " & _oLocal.GetText(My.Resources.ID_RES, "_#0994", "Qualité") & " "
        ' The parent's trb_qualite is 0-based (0 to 4), one less than QUALITE_RECHERCHE; a
        ' position outside 0 to 4 leaves the title ending in "Qualité ".
        Select Case (Me._frmOrdo.trb_qualite.Value)
            Case 0
                Me.Text = Me.Text & _oLocal.GetText(My.Resources.ID_RES, "_#2432", "Faible")
            Case 1
                Me.Text = Me.Text & _oLocal.GetText(My.Resources.ID_RES, "_#2433", "Moyenne")
            Case 2
                Me.Text = Me.Text & _oLocal.GetText(My.Resources.ID_RES, "_#2434", "Intermédiaire")
            Case 3
                Me.Text = Me.Text & _oLocal.GetText(My.Resources.ID_RES, "_#2435", "Elevée")
            Case 4
                Me.Text = Me.Text & _oLocal.GetText(My.Resources.ID_RES, "_#2436", "Très élevée")
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Supprimer  un coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_SupprimerCoefficient()
        ' Nothing happens without a selection; only the first selected row is deleted even if
        ' several are selected.
        If (Me.gri_Coefficient.SelectedRows.Count > 0) Then

            Dim oLigne As DataGridViewRow
            oLigne = gri_Coefficient.SelectedRows(0)

            ' A fresh copy of the collection is fetched from the registry and the selected row's
            ' bound object is removed from it, so the result depends on how the collection matches
            ' that object.
            Dim oCollCoeff As COL_COEFF_ORDO_V3 = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)

            oCollCoeff.Remove(oLigne.DataBoundItem)
            ' The shortened collection is written back to the registry before the grid is rebound,
            ' so the registry and the display hold the same set.
            _oPlanning.SysRegistre.Set_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE, oCollCoeff)


            Me.gri_Coefficient.DataSource = oCollCoeff

            ' After rebinding, the first remaining row is selected so the toolbar actions have a
            ' target; an empty grid is left without a selection.
            If (Me.gri_Coefficient.Rows.Count > 0) Then
                Me.gri_Coefficient.Rows(0).Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Modifier un coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_ModifierCoefficient()
        ' The detail dialog is created before the selection check, so with no row selected it is
        ' built but never configured or shown.
        Dim oFrm As frmDetailRoot = New frmDetailOrdoPoidsTabou(_oBag, _oPlanning, _frmOrdo)

        If (Me.gri_Coefficient.SelectedRows.Count > 0) Then
            Dim oLigne As DataGridViewRow

            oLigne = gri_Coefficient.SelectedRows(0)

            ' The first cell of the selected row is read as the coefficient's integer identifier
            ' and handed to the dialog in MODIFICATION mode.
            CType(oFrm, frmDetailOrdoPoidsTabou).Formulaire_Configurer_Coeff(eModeSaisie.MODIFICATION, CInt(oLigne.Cells.Item(0).Value))

            ' Only an OK result triggers a reload; the dialog itself is expected to have stored
            ' the change, and the grid is simply rebound to the registry's current collection.
            If (oFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                'Rafraichir le tableau.   
                Dim oCollCoeff As COL_COEFF_ORDO_V3 = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)

                Me.gri_Coefficient.DataSource = oCollCoeff

            End If
        End If
    End Sub

    ''' <summary>
    ''' dupliquer un coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_DupliquerCoefficient()
        Dim oFrm As frmDetailRoot = New frmDetailOrdoPoidsTabou(_oBag, _oPlanning, _frmOrdo)

        If (Me.gri_Coefficient.SelectedRows.Count > 0) Then
            Dim oLigne As DataGridViewRow

            oLigne = gri_Coefficient.SelectedRows(0)

            ' Same flow as modification, but in DUPLICATION mode, so the dialog starts from the
            ' selected coefficient and an OK result adds a new entry to the list.
            CType(oFrm, frmDetailOrdoPoidsTabou).Formulaire_Configurer_Coeff(eModeSaisie.DUPLICATION, CInt(oLigne.Cells.Item(0).Value))

            If (oFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                'Rafraichir le tableau.
                Dim oCollCoeff As COL_COEFF_ORDO_V3 = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)

                Me.gri_Coefficient.DataSource = oCollCoeff
            End If
        End If
    End Sub


    ''' <summary>
    ''' Modifier un coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub gri_Coefficient_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Action_ModifierCoefficient()
    End Sub

    ''' <summary>
    ''' Ajouter un coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_AjouterCoefficient()

        Dim oFrm As New frmDetailOrdoPoidsTabou(_oBag, _oPlanning, _frmOrdo)
        ' CREATION mode with identifier 0 opens an empty entry; no row needs to be selected.
        oFrm.Formulaire_Configurer_Coeff(eModeSaisie.CREATION, 0)

        If (oFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            'Rafraichir le tableau.
            Dim oCollCoeff As COL_COEFF_ORDO_V3 = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)

            Me.gri_Coefficient.DataSource = oCollCoeff
        End If
    End Sub
    ''' <summary>
    ''' Fermer le formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_fermerFormulaire()
        ' Closing is refused while the coefficient grid is empty, because at least one set of
        ' coefficients is required.
        If Me.gri_Coefficient.Rows.Count = 0 Then
            MsgBox(_oLocal.GetText(My.Resources.ID_RES, "_#2437", _
                                       "Veuillez saisir au moins un jeu de coefficients"), MsgBoxStyle.Exclamation, _
                        _oLocal.GetText(My.Resources.ID_RES, "_#0184", _
                                        "Erreur"))
        Else
            ' When the genetic algorithm is switched on in the parent form, at least one of the
            ' four criteria must be checked; otherwise only the coefficient rule applies.
            If Me._frmOrdo.chk_activerAG.Checked Then
                If Me.chk_Cmax.Checked = False And Me.chk_Lmax.Checked = False And _
                    Me.chk_ETi.Checked = False And Me.chk_EUi.Checked = False Then
                    MsgBox(_oLocal.GetText(My.Resources.ID_RES, "_#2438", _
                                       "Veuillez sélectionner au moins un critère à optimiser dans l'AG"), MsgBoxStyle.Exclamation, _
                       _oLocal.GetText(My.Resources.ID_RES, "_#0184", _
                                       "Erreur"))
                Else
                    ' Hiding is the only signal of success: FormClosing cancels the close whenever
                    ' the form is still visible after this call.
                    Me.Hide()
                End If
            Else
                Me.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Change la valeur du numeric en enregistrant la session
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub upd_xxx_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upd_genSansAmel.ValueChanged, upd_genMax.ValueChanged, upd_taillePopulation.ValueChanged, upd_mutation.ValueChanged, upd_nbIterMax.ValueChanged, upd_nbIterSansAmelMax.ValueChanged
        'Enregistrement de la session dans le registre, en évitant de boucler
        If Me._frmOrdo._batch = True Then Return
        ' The parent's _batch flag is a shared re-entrancy guard: saving the session can change
        ' controls whose events would call back into these handlers, and while the flag is set
        ' they return at once.
        Me._frmOrdo._batch = True

        ' Every numeric change is persisted immediately through the parent form's session save.
        Me._frmOrdo.fm_enregistrerSession()
        Me._frmOrdo._batch = False
    End Sub

    Private Sub gri_Coefficient_CellDoubleClick1(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_Coefficient.CellDoubleClick
        Action_ModifierCoefficient()
    End Sub

    Private Sub ts_btn_Liste_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Supprimer.Click
        Action_SupprimerCoefficient()
    End Sub

    Private Sub ts_btn_Liste_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Modifier.Click
        Action_ModifierCoefficient()
    End Sub

    Private Sub ts_btn_Liste_Dupliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Dupliquer.Click
        Action_DupliquerCoefficient()
    End Sub

    Private Sub ts_btn_Liste_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Nouveau.Click
        Action_AjouterCoefficient()
    End Sub


    'Restoration des valeurs des coefficients
    Public Sub Action_RestoreParametres(ByVal p_intNumero As Integer)

        ' Each case is the preset for one quality level, 1 (lowest) to 5 (highest); a number
        ' outside 1 to 5 changes no value but still runs the resets below.
        Select Case p_intNumero
            Case 1 'Faible
                ' The two tabu iteration limits are set through Text while the genetic settings
                ' use Value; the large neighbourhood is off only at level 1, and the mutation rate
                ' is 0.5 at every level.
                upd_nbIterMax.Text = 100
                upd_nbIterSansAmelMax.Text = 100
                chk_grandVoisinage.Checked = False
                upd_taillePopulation.Value = 50
                upd_genMax.Value = 50
                upd_genSansAmel.Value = 50
                upd_mutation.Value = 0.5
            Case 2 'Moyenne
                upd_nbIterMax.Text = 100
                upd_nbIterSansAmelMax.Text = 100
                chk_grandVoisinage.Checked = True
                upd_taillePopulation.Value = 50
                upd_genMax.Value = 50
                upd_genSansAmel.Value = 50
                upd_mutation.Value = 0.5
            Case 3 'Intermédiaire --> valeur par défaut
                upd_nbIterMax.Text = 300
                upd_nbIterSansAmelMax.Text = 100
                chk_grandVoisinage.Checked = True
                upd_taillePopulation.Value = 100
                upd_genMax.Value = 500
                upd_genSansAmel.Value = 100
                upd_mutation.Value = 0.5
            Case 4 'Haute
                upd_nbIterMax.Text = 1000
                upd_nbIterSansAmelMax.Text = 500
                chk_grandVoisinage.Checked = True
                upd_taillePopulation.Value = 150
                upd_genMax.Value = 1000
                upd_genSansAmel.Value = 200
                upd_mutation.Value = 0.5
            Case 5 'Très haute
                upd_nbIterMax.Text = 2000
                upd_nbIterSansAmelMax.Text = 1000
                chk_grandVoisinage.Checked = True
                upd_taillePopulation.Value = 200
                upd_genMax.Value = 2000
                upd_genSansAmel.Value = 500
                upd_mutation.Value = 0.5
        End Select
        ' Clearing both choice boxes fires their CheckedChanged handlers (the coefficient panel is
        ' disabled even in batch mode), then majChkAG makes the genetic criteria copy the tabu
        ' criteria of the parent form.
        chk_choisirAG.Checked = False
        chk_choisirCoeff.Checked = False
        majChkAG()
    End Sub

    Public Sub Action_restoreParametre()
        ' The parent's 0-based quality position is shifted by one to match the 1-to-5 numbering
        ' expected by Action_RestoreParametres.
        Action_RestoreParametres(Me._frmOrdo.trb_qualite.Value + 1)
    End Sub

    'Calcul automatique des coeffients
    Public Sub calculerCoeff()
        ' Indexes are fixed across the arrays: 0 is Lmax, 1 is Cmax, 2 is ETi and 3 is EUi,
        ' matching the trackbars placed in tabTrb below.
        Dim tabActif(3) As Boolean
        tabActif(0) = False
        tabActif(1) = False
        tabActif(2) = False
        tabActif(3) = False

        Dim tabAlph(3) As Double
        tabAlph(0) = 0
        tabAlph(1) = 0
        tabAlph(2) = 0
        tabAlph(3) = 0

        Dim tabTrb(3) As TrackBar 'Tableau de trackbar (Valeur des curseurs)
        Dim trb As Integer


        ' Coefficients are generated only while manual choice is off; when it is on, the panel is
        ' simply enabled and the stored list is left as it is.
        If Me.chk_choisirCoeff.Checked = False Then
            'Désactive le panel
            Me.pan_coefficients.Enabled = False

            Dim oVue As COL_COEFF_ORDO_V3 = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)

            ' Items are removed from the last index down so that each RemoveAt leaves the
            ' remaining indexes valid; the list is then refilled and written back, and if no
            ' criterion is active it is saved empty.
            For j As Integer = oVue.Count - 1 To 0 Step -1
                oVue.RemoveAt(j)
            Next
            Dim i As Integer
            Dim nbActif As Integer
            nbActif = 0

            ' The active criteria come from the tabu checkboxes of the parent form, not from this
            ' form's genetic checkboxes, and nbActif counts them.
            If Me._frmOrdo.chk_TSCmax.Checked = True Then
                nbActif = nbActif + 1
                tabActif(1) = True
            End If

            If Me._frmOrdo.chk_TSLmax.Checked = True Then
                nbActif = nbActif + 1
                tabActif(0) = True
            End If

            If Me._frmOrdo.chk_TSETi.Checked = True Then
                nbActif = nbActif + 1
                tabActif(2) = True
            End If

            If Me._frmOrdo.chk_TSEUi.Checked = True Then
                nbActif = nbActif + 1
                tabActif(3) = True
            End If

            'S'il y a au moins un critère a minimisé
            If nbActif > 0 Then
                'coeff mono 
                Dim oCoeff As COEFF_ORDO_V3
                oCoeff = New COEFF_ORDO_V3
                'Change les coefficients de la trackbar
                tabTrb(0) = Me._frmOrdo.trb_Lmax
                tabTrb(1) = Me._frmOrdo.trb_Cmax
                tabTrb(2) = Me._frmOrdo.trb_ETi
                tabTrb(3) = Me._frmOrdo.trb_EUi

                tabAlph(0) = 0
                tabAlph(1) = 0
                tabAlph(2) = 0
                tabAlph(3) = 0
                Dim mom As Boolean = True
                ' After this loop trb holds the slider value of the last active criterion in index
                ' order, used as the reference for the equality test below.
                For i = 0 To 3 Step 1
                    If tabActif(i) = True Then
                        trb = tabTrb(i).Value
                    End If
                Next

                ' Each active weight is its slider value divided by the slider maximum; inactive
                ' ones stay 0. For example, with Cmax at 5 of 10 and ETi at 10 of 10, the weights
                ' are Lmax 0, Cmax 0.5, ETi 1 and EUi 0.
                For i = 0 To 3 Step 1
                    If tabActif(i) = True Then
                        tabAlph(i) = tabTrb(i).Value / tabTrb(i).Maximum
                        ' mom stays True only when every active slider equals the reference value;
                        ' in the example 5 differs from 10, so mom becomes False.
                        If trb <> tabTrb(i).Value Then
                            mom = False
                        End If
                    End If

                    ' All four user weights, including the zeros, are copied into the parent's
                    ' _alphasUtilisateur on each pass, so inactive criteria are reset there too.
                    Me._frmOrdo._alphasUtilisateur(i) = tabAlph(i)
                Next
                oCoeff.COEFF_LMAX = tabAlph(0)
                oCoeff.COEFF_CMAX = tabAlph(1)
                oCoeff.COEFF_ETI = tabAlph(2)
                oCoeff.COEFF_EUI = tabAlph(3)

                ' The first entry is always the weighted mix from the sliders, for example (0,
                ' 0.5, 1, 0).
                oVue.Add(oCoeff)

                'coeff multi-utilité
                If mom = False Then
                    ' When the sliders differ, an equal-weight entry is added as well, with 1 /
                    ' nbActif (a Double) for each active criterion; two active criteria give 0.5
                    ' each.
                    oCoeff = New COEFF_ORDO_V3
                    For i = 0 To 3 Step 1
                        If tabActif(i) = True Then
                            Select Case i
                                Case 0
                                    oCoeff.COEFF_LMAX = 1 / nbActif
                                Case 1
                                    oCoeff.COEFF_CMAX = 1 / nbActif
                                Case 2
                                    oCoeff.COEFF_ETI = 1 / nbActif
                                Case 3
                                    oCoeff.COEFF_EUI = 1 / nbActif
                            End Select
                        End If
                    Next
                    oVue.Add(oCoeff)
                End If

                'on ajoute au tableau de coefficient les coeff multicriteres pour garder les autres critères en memoire
                If nbActif > 1 Then
                    ' With two or more active criteria, one single-criterion entry of weight 1 is
                    ' added for each. The example gives four entries in total; equal sliders give
                    ' three, and one active criterion gives only the mix.
                    For i = 0 To 3 Step 1
                        If tabActif(i) = True Then
                            oCoeff = New COEFF_ORDO_V3
                            Select Case i
                                Case 0
                                    oCoeff.COEFF_LMAX = 1
                                Case 1
                                    oCoeff.COEFF_CMAX = 1
                                Case 2
                                    oCoeff.COEFF_ETI = 1
                                Case 3
                                    oCoeff.COEFF_EUI = 1
                            End Select
                            oVue.Add(oCoeff)
                        End If
                    Next
                End If


            End If

            'ajout a la Block de l'état avant
            Me._oPlanning.SysRegistre.Set_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE, oVue)
        Else
            Me.pan_coefficients.Enabled = True
        End If


    End Sub

    Public Sub majChkAG()

        ' When the user chooses the criteria, the checkboxes are enabled and their stored values
        ' are reloaded; otherwise they are locked and mirror the parent form's tabu criteria.
        If Me.chk_choisirAG.Checked = True Then
            Me.chk_Cmax.Enabled = True
            Me.chk_Lmax.Enabled = True
            Me.chk_ETi.Enabled = True
            Me.chk_EUi.Enabled = True

            Me.restoreChkAg()
        Else
            Me.chk_Cmax.Enabled = False
            Me.chk_Lmax.Enabled = False
            Me.chk_ETi.Enabled = False
            Me.chk_EUi.Enabled = False

            ' Each assignment fires chk_Lmax_CheckedChanged, which saves the session unless the
            ' parent's _batch flag is set.
            Me.chk_Cmax.Checked = Me._frmOrdo.chk_TSCmax.Checked
            Me.chk_Lmax.Checked = Me._frmOrdo.chk_TSLmax.Checked
            Me.chk_ETi.Checked = Me._frmOrdo.chk_TSETi.Checked
            Me.chk_EUi.Checked = Me._frmOrdo.chk_TSEUi.Checked
        End If
    End Sub

    Public Sub restoreChkAg()
        ' These flags are read from the CONFIG_ORDONNANCEMENT sub-chapter with the general V3
        ' keys, not from the per-quality sub-chapter used by Formulaire_Configurer.
        Me.chk_Cmax.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, eSousChapitreSysRegistre_Ordonnancement.CONFIG_ORDONNANCEMENT, eCleSysRegistre_Ordonnancement_V3.CMAX_ACTIF)
        Me.chk_Lmax.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, eSousChapitreSysRegistre_Ordonnancement.CONFIG_ORDONNANCEMENT, eCleSysRegistre_Ordonnancement_V3.LMAX_ACTIF)
        Me.chk_ETi.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, eSousChapitreSysRegistre_Ordonnancement.CONFIG_ORDONNANCEMENT, eCleSysRegistre_Ordonnancement_V3.ETI_ACTIF)
        Me.chk_EUi.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT_TS, eSousChapitreSysRegistre_Ordonnancement.CONFIG_ORDONNANCEMENT, eCleSysRegistre_Ordonnancement_V3.EUI_ACTIF)

    End Sub

    Private Sub btn_fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_fermer.Click
        ' Close goes through FormClosing, which applies the validation and keeps the form open if
        ' the validation fails.
        Me.Close()
    End Sub

    Private Sub frmOrdonnancementExpert_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is routed through the validation, which hides the form when it passes; it is
        ' cancelled while the form stays shown. A modal display is not disposed on closing, so the
        ' same instance and its state stay alive for the next display (a modal form that is only
        ' hidden never ends its dialog on Mono, and leaves the other windows disabled).
        Me.Action_fermerFormulaire()
        e.Cancel = Me.Visible
    End Sub


    Private Sub btn_valeurDefaut_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_valeurDefaut.Click
        ' The guard is raised before restoring, so the many control changes below do not each save
        ' the session; a single save is made at the end.
        If Me._frmOrdo._batch = True Then Return
        Me._frmOrdo._batch = True

        Me.Action_restoreParametre()
        ' The parent rebuilds its default coefficients for the same 1-to-5 level, so the registry
        ' is current before the grid reloads it.
        Me._frmOrdo.Action_Coefficient_Par_Defaut(Me._frmOrdo.trb_qualite.Value + 1)

        'Enregistrement de la session dans le registre
        Me._frmOrdo.fm_enregistrerSession()

        ' The grid is rebound only after the save, so it shows the coefficient list as it now
        ' stands in the registry.
        Dim oCollCoeff As COL_COEFF_ORDO_V3 = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)

        Me.gri_Coefficient.DataSource = oCollCoeff

        'fin de la modification
        Me._frmOrdo._batch = False
    End Sub

    Private Sub chk_Lmax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Lmax.CheckedChanged, chk_Cmax.CheckedChanged, chk_EUi.CheckedChanged, chk_ETi.CheckedChanged
        'Enregistrement de la session dans le registre, en évitant de boucler
        If Me._frmOrdo._batch = True Then Return
        ' Any of the four genetic criteria checkboxes saves the session immediately, unless a
        ' batch change is under way.
        Me._frmOrdo._batch = True

        Me._frmOrdo.fm_enregistrerSession()
        Me._frmOrdo._batch = False
    End Sub


    Private Sub chk_choisirCoeff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_choisirCoeff.CheckedChanged
        ' The panel state is updated before the batch check, so it follows the checkbox even
        ' during a restore, while the save below is skipped in that case.
        If Me.chk_choisirCoeff.Checked Then
            Me.pan_coefficients.Enabled = True
        Else
            Me.pan_coefficients.Enabled = False
        End If

        'Enregistrement de la session dans le registre, en évitant de boucler
        If Me._frmOrdo._batch = True Then Return
        Me._frmOrdo._batch = True

        Me._frmOrdo.fm_enregistrerSession()
        Me._frmOrdo._batch = False
    End Sub

    Private Sub chk_choisirAG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_choisirAG.CheckedChanged
        'Enregistrement de la session dans le registre, en évitant de boucler
        If Me._frmOrdo._batch = True Then Return
        ' Unlike majChkAG, this handler only enables or disables the four criteria checkboxes and
        ' does not copy or reload their values; during a batch it does nothing, so callers such as
        ' Action_RestoreParametres rely on majChkAG.
        Me._frmOrdo._batch = True

        If Me.chk_choisirAG.Checked Then
            Me.chk_Cmax.Enabled = True
            Me.chk_Lmax.Enabled = True
            Me.chk_ETi.Enabled = True
            Me.chk_EUi.Enabled = True
        Else
            Me.chk_Cmax.Enabled = False
            Me.chk_Lmax.Enabled = False
            Me.chk_ETi.Enabled = False
            Me.chk_EUi.Enabled = False
        End If

        ' The session is saved with the guard still raised, and the flag is cleared only after the
        ' save returns.
        Me._frmOrdo.fm_enregistrerSession()
        Me._frmOrdo._batch = False
    End Sub

End Class
