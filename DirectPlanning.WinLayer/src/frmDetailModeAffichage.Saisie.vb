' Fills, resets, loads and saves the entry form for one display mode (MODE_AFFICHAGE row) of the
' planning. Formulaire_Charger_Valeurs_Fixes fills the fixed combo entries, the text-size
' thresholds, the layer text box tags and the marker captions and brushes, and
' Formulaire_Saisie_Charger reads those combos and the threshold table.
' Formulaire_Saisie_Initialiser resets every control to creation defaults,
' Formulaire_Saisie_Charger copies a row found by ID into the controls and keeps it in _RowModif,
' and Formulaire_Saisie_Dupliquer loads a row and then switches _ModeSaisie to Duplication.
' Formulaire_Saisie_Enregistrer asks for confirmation, validates, then adds or updates a row and
' refreshes the parent list. The Agencer methods only enable or disable controls from the current
' checkbox and radio states.
Imports System.Windows.Forms
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports CalreVo.Kernel.claParseExpression

Partial Public Class frmDetailModeAffichage
    Inherits DirectPlanning.WinLayer.frmDetailRoot

#Region "Méthodes du module de formulaire"

    ''' <summary>
    ''' Switches the editable state of the label, period boxes, zoom sliders, diagram preview and
    ''' default scale button together; text boxes are made read-only while the inactivity colour
    ''' box, sliders, preview and button are disabled instead.
    ''' </summary>
    Private Sub Formulaire_Agencer_Controles_Text( _
             ByVal p_blnActif As Boolean)

        txt_Couleur_Inactivite.Enabled = p_blnActif
        txt_Lib.ReadOnly = Not p_blnActif
        txt_Rest_Apres_Periode.ReadOnly = Not p_blnActif
        txt_Rest_Avant_Periode.ReadOnly = Not p_blnActif
        trk_Zoom_1.Enabled = p_blnActif
        trk_Zoom_2.Enabled = p_blnActif
        trk_Zoom_3.Enabled = p_blnActif
        trk_Zoom_4.Enabled = p_blnActif
        trk_Zoom_5.Enabled = p_blnActif
        Ctl_SchemaTache.Enabled = p_blnActif
        btn_Echelle_Defaut.Enabled = p_blnActif
    End Sub

    Private Sub Formulaire_Agencer_Alerte()

        ' The alert line number can only be changed while alerts are shown.
        upd_Num_Ligne_Alerte.Enabled = chk_Affiche_Alerte.Checked

    End Sub

    ''' <summary>
    ''' The before and after restrictions follow the same rule: the group is enabled only when its
    ''' checkbox is ticked, and inside it the date radio enables the date picker while the period
    ''' radio enables the count box and unit combo; e.g. before checked with period radio chosen
    ''' gives date off, count and unit on. When the checkbox is off only the group is disabled and
    ''' the inner controls keep their last state.
    ''' </summary>
    Private Sub Formulaire_Agencer_Restriction()

        If chk_Rest_Avant.Checked Then
            grp_Rest_Avant.Enabled = True
            If rad_Rest_Avant_Date.Checked Then
                dat_Rest_Avant.Enabled = True
                txt_Rest_Avant_Periode.Enabled = False
                cbo_Rest_Avant_Periode.Enabled = False
            Else
                dat_Rest_Avant.Enabled = False
                txt_Rest_Avant_Periode.Enabled = True
                cbo_Rest_Avant_Periode.Enabled = True
            End If
        Else
            grp_Rest_Avant.Enabled = False
        End If

        If chk_Rest_Apres.Checked Then
            grp_Rest_Apres.Enabled = True
            If rad_Rest_Apres_Date.Checked Then
                dat_Rest_Apres.Enabled = True
                txt_Rest_Apres_Periode.Enabled = False
                cbo_Rest_Apres_Periode.Enabled = False
            Else
                dat_Rest_Apres.Enabled = False
                txt_Rest_Apres_Periode.Enabled = True
                cbo_Rest_Apres_Periode.Enabled = True
            End If
        Else
            grp_Rest_Apres.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Every list here is filled with Items.Add, so a second call would append a second copy of
    ''' each entry; the later SelectedIndex settings in the other methods depend on these entries
    ''' already existing.
    ''' </summary>
    Private Sub Formulaire_Charger_Valeurs_Fixes()

        ' DESC sits at index 0 and ASC at index 1, which is why the default index 1 means
        ' ascending and the load maps a true ascending flag to 1.
        cbo_Zone_Groupement_Asc.Items.Add("DESC")
        cbo_Zone_Groupement_Asc.Items.Add("ASC")
        cbo_Zone_Projection_Asc.Items.Add("DESC")
        cbo_Zone_Projection_Asc.Items.Add("ASC")

        ' Five scale entries whose index is the stored scale number minus one, so scale 1 is index
        ' 0.
        cbo_Echelle_Temps.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1728", "Echelle 1"))
        cbo_Echelle_Temps.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1729", "Echelle 2"))
        cbo_Echelle_Temps.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1730", "Echelle 3"))
        cbo_Echelle_Temps.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1731", "Echelle 4"))
        cbo_Echelle_Temps.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1732", "Echelle 5"))

        ' One threshold per text-size entry below, in the same order; the load picks the first
        ' entry whose threshold is at least the stored text size.
        _tab_Taille_Texte(0) = 220
        _tab_Taille_Texte(1) = 260
        _tab_Taille_Texte(2) = 300
        _tab_Taille_Texte(3) = COEFF_G1_VAL
        _tab_Taille_Texte(4) = 420

        cbo_Taille_Texte.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#0916", "Très petit"))
        cbo_Taille_Texte.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#0917", "Petit"))
        cbo_Taille_Texte.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#0919", "Normal"))
        cbo_Taille_Texte.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#0920", "Grand"))
        cbo_Taille_Texte.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1733", "Très grand"))


        ' Three period units per side; the stored period type minus one gives the index, so type 1
        ' selects days.
        cbo_Rest_Avant_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1642", "Jours avant le jour courant"))
        cbo_Rest_Avant_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1643", "Semaines avant la semaine courante"))
        cbo_Rest_Avant_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1644", "Mois avant le mois courant"))

        cbo_Rest_Apres_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1645", "Jours après le jour courant"))
        cbo_Rest_Apres_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1646", "Semaines après la semaine courante"))
        cbo_Rest_Apres_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1647", "Mois après le mois courant"))


        Dim l_intIndexLayer As Integer
        Dim l_intIndexLibelle As Integer
        ' Each layer label box gets a tag made of its layer index followed by its label index,
        ' e.g. layer 1, label 0 gives "10".
        For l_intIndexLayer = 0 To _cst_Nb_Layer_max - 1
            For l_intIndexLibelle = 0 To _cst_Nb_Libelle_max - 1
                _tab_txt_Zone_Layer(l_intIndexLayer, l_intIndexLibelle).Tag = l_intIndexLayer.ToString("0") & l_intIndexLibelle.ToString("0")
            Next l_intIndexLibelle
        Next l_intIndexLayer

        Dim l_intIndex As Integer

        ' All markers start inactive in the preview, and each marker checkbox is tagged with its
        ' zero-based position.
        For l_intIndex = 0 To cst_PAGE_MARQUEUR_NB_MARQUEUR_MAX - 1
            Ctl_SchemaTache.MarqueurActif(l_intIndex) = False

            _tab_chk_VisuMarqueur(l_intIndex).Tag = l_intIndex
        Next l_intIndex

        Dim l_oRowConfig As dsConfigMarqueur0.CONFIG_MARQUEURRow
        Dim l_intIndexRow As Integer

        ' Select with an empty filter returns all rows ordered by marker number; the array is
        ' built again for each row read.
        For l_intIndexRow = 0 To _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR").Length - 1
            l_oRowConfig = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR")(l_intIndexRow)

            ' Deleted rows are skipped because reading the fields of a deleted DataRow throws.
            If Not l_oRowConfig.RowState = DataRowState.Deleted Then
                ' NUM_MARQUEUR is 1-based while the checkbox and preview arrays are 0-based, so
                ' marker 1 uses slot 0.
                _tab_chk_VisuMarqueur(l_oRowConfig.NUM_MARQUEUR - 1).LabelText =
                    _oLocal.GetText(My.Resources.ID_RES, "_#1734", "Voir le marqueur '%1'", l_oRowConfig.LABEL_MARQUEUR)
                Ctl_SchemaTache.SetToolTipMarqueur(l_oRowConfig.NUM_MARQUEUR - 1, l_oRowConfig.LABEL_MARQUEUR)
                ' A simple marker shows its single colour and pattern; any other type is previewed
                ' with its first state's colour and pattern.
                If l_oRowConfig.TYPE_MARQUEUR = eTypeMarqueur.marqueur_simple Then
                    ' Marqueur simple

                    Dim l_oCouleur As New claCouleur(l_oRowConfig.COULEUR_SIMPLE)
                    Ctl_SchemaTache.MarqueurBrush(l_oRowConfig.NUM_MARQUEUR - 1) = l_oCouleur.GetBrush(l_oRowConfig.MOTIF_SIMPLE)
                Else
                    ' Marqueur multi-état
                    Dim l_oCouleur As New claCouleur(l_oRowConfig.COULEUR_ETAT_1)
                    Ctl_SchemaTache.MarqueurBrush(l_oRowConfig.NUM_MARQUEUR - 1) = l_oCouleur.GetBrush(l_oRowConfig.MOTIF_ETAT_1)
                End If
            End If
        Next l_intIndexRow

    End Sub


#End Region

    ''' <summary>
    ''' Opening a new entry is just the reset below.
    ''' </summary>
    Private Sub Formulaire_Saisie_Initialiser_Ouverture()

        Formulaire_Saisie_Initialiser()

    End Sub

    ''' <summary>
    ''' Resets every control to creation defaults; _RowModif is not touched here, only the title
    ''' says creation.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Initialiser()

        Dim l_intIndexLayer As Integer
        Dim l_intIndexLibelle As Integer
        Dim l_intIndexRow As Integer
        Dim l_intIndex As Integer
        Dim l_oRowConfig As dsConfigMarqueur0.CONFIG_MARQUEURRow

        txt_Lib.BoxText = ""
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0105", "Création : %1 ", _oBag.Local.GetText(My.Resources.ID_RES, "_#1727", "Mode d'affichage"))


        ' The zone combos are loaded first because the index settings below need their items.
        Combos_Charger_Zones_Groupement()
        Combos_Charger_Zones_Projection()

        cbo_Zone_Groupement_Tri.SelectedIndex = 0
        cbo_Zone_Groupement_Affichage.SelectedIndex = 0
        ' Index 1 is ASC.
        cbo_Zone_Groupement_Asc.SelectedIndex = 1

        cbo_Zone_Projection_Tri.SelectedIndex = 0
        cbo_Zone_Projection_Affichage.SelectedIndex = 0
        cbo_Zone_Projection_Asc.SelectedIndex = 1

        cbo_Echelle_Temps.SelectedIndex = 0
        chk_Affiche_Grille.Checked = True
        chk_Echelle_Temps_Condensee.Checked = False


        upd_Nb_Ligne_Par_Tache.Value = 1
        ' The default task colour field key; the load uses the same key for layers that do not
        ' impose their own colour.
        cbo_Donnee_Couleur_Tache.SelectedValue = claZoneDonnee.BuildUniqueKey("COD", "RESSOURCE", 1, 0)
        rad_Couleur_Uni.Checked = True
        rad_Couleur_Degrade.Checked = False

        ' COEFF_G1 is used directly as the text-size index.
        cbo_Taille_Texte.SelectedIndex = COEFF_G1

        ' Clears every layer label key and text, unticks the layer colour override and aligns each
        ' layer colour combo with the task colour combo just set.
        For l_intIndexLayer = 0 To _cst_Nb_Layer_max - 1
            For l_intIndexLibelle = 0 To _cst_Nb_Libelle_max - 1
                _tab_key_zone_Layer(l_intIndexLayer, l_intIndexLibelle) = ""
                _tab_txt_Zone_Layer(l_intIndexLayer, l_intIndexLibelle).BoxText = ""

            Next l_intIndexLibelle

            _tab_chk_Couleur_Layer(l_intIndexLayer).Checked = False
            _tab_cbo_Couleur_Layer(l_intIndexLayer).SelectedIndex = cbo_Donnee_Couleur_Tache.SelectedIndex
        Next l_intIndexLayer

        chk_Affiche_Alerte.Checked = True
        chk_Affiche_Jauge.Checked = True
        chk_Affiche_Verrou.Checked = True
        chk_Affiche_liens_directs.Checked = True
        chk_Affiche_Couleur_Transition.Checked = True

        upd_Num_Ligne_Alerte.Value = 1

        ' Every marker is cleared, then each configured, non-deleted marker is ticked, so a new
        ' mode shows all existing markers.
        For l_intIndex = 0 To cst_PAGE_MARQUEUR_NB_MARQUEUR_MAX - 1
            _tab_chk_VisuMarqueur(l_intIndex).Checked = False
            Ctl_SchemaTache.MarqueurActif(l_intIndex) = False
        Next l_intIndex

        For l_intIndexRow = 0 To _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR").Length - 1
            l_oRowConfig = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR")(l_intIndexRow)

            If Not l_oRowConfig.RowState = DataRowState.Deleted Then
                _tab_chk_VisuMarqueur(l_oRowConfig.NUM_MARQUEUR - 1).Checked = True
                Ctl_SchemaTache.MarqueurActif(l_oRowConfig.NUM_MARQUEUR - 1) = True
            End If
        Next l_intIndexRow

        ' Both time restrictions start off with the date choice selected, a null date and a period
        ' of "0" in the first unit.
        chk_Rest_Avant.Checked = False
        rad_Rest_Avant_Date.Checked = True
        dat_Rest_Avant.SetNullDate()
        rad_Rest_Avant_Periode.Checked = False
        txt_Rest_Avant_Periode.BoxText = "0"
        cbo_Rest_Avant_Periode.SelectedIndex = 0

        chk_Rest_Apres.Checked = False
        rad_Rest_Apres_Date.Checked = True
        dat_Rest_Apres.SetNullDate()
        rad_Rest_Apres_Periode.Checked = False
        txt_Rest_Apres_Periode.BoxText = "0"
        cbo_Rest_Apres_Periode.SelectedIndex = 0

        tvw_Ressource.PorteeRessource = ePorteeRessource.Aucun
        chk_Rest_Ressource.Checked = False

        ' Origin lists and tree view selections each get their own empty list, matching the "no
        ' resource scope" state set above.
        _Groupe_SelectedList_Origine = New ArrayList()
        _Ressource_SelectedList_Origine = New ArrayList()
        tvw_Ressource.Groupe_SelectedList = New ArrayList()
        tvw_Ressource.Ressource_SelectedList = New ArrayList()

        ' Coefficients are reset before the label box takes focus.
        f_Initialiser_Coefficients()
        txt_Lib.Focus()


    End Sub

    ''' <summary>
    ''' Loads the source row first because the load writes a modification title and state; the
    ''' duplication title and mode are then set over it.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Dupliquer(ByVal p_IdAffichage As Object)

        Formulaire_Saisie_Charger(p_IdAffichage)

        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1735", "Duplication : %1 '%2'", _oBag.Local.GetText(My.Resources.ID_RES, "_#1727", "Mode d'affichage"), txt_Lib.BoxText)

        _ModeSaisie = eModeSaisie.Duplication

        ' When the source is the default display mode, the inactivity colour box gets a fixed
        ' light blue background (170,170,255).
        If p_IdAffichage = eTypeDefaultModeAffichage.eAffichageDefaut Then
            txt_Couleur_Inactivite.BoxRoBackColor = Color.FromArgb(170, 170, 255)
        End If

        txt_Lib.Focus()
    End Sub

    ''' <summary>
    ''' Looks up the row by primary key and keeps it in _RowModif; when no row matches, the method
    ''' returns at once, leaving the controls and coefficients unchanged.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Charger(ByVal p_IdAffichage As Object)
        Dim l_intIndexLayer As Integer
        Dim l_intIndexLibelle As Integer
        Dim l_intIndex As Integer
        Dim l_strZone As String
        Dim l_intIndexRow As Integer
        Dim l_oRowConfig As dsConfigMarqueur0.CONFIG_MARQUEURRow

        _RowModif = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.FindByID_MODE_AFFICHAGE(p_IdAffichage)

        If _RowModif Is Nothing Then
            Exit Sub
        Else
            txt_Lib.BoxText = _RowModif.LIB_MODE_AFFICHAGE

            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1521", "Modification : %1 < %2 >", _oBag.Local.GetText(My.Resources.ID_RES, "_#1727", "Mode d'affichage"), txt_Lib.BoxText)

            ' Data source choices are set before the zone combos are reloaded, and the stored zone
            ' selections are applied only after the reload.
            cbo_Donnee_Groupement.SelectedValue = _RowModif.ZONE_GROUPEMENT
            cbo_Donnee_Projection.SelectedValue = _RowModif.ZONE_PROJECTION

            Combos_Charger_Zones_Groupement()
            Combos_Charger_Zones_Projection()

            cbo_Zone_Groupement_Tri.SelectedValue = _RowModif.ZONE_GROUPEMENT_TRI
            cbo_Zone_Groupement_Affichage.SelectedValue = _RowModif.ZONE_GROUPEMENT_AFFICHAGE
            ' A true ascending flag selects index 1 (ASC), false selects 0 (DESC).
            cbo_Zone_Groupement_Asc.SelectedIndex = IIf(_RowModif.FLAG_TRI_ASC_GROUPEMENT, 1, 0)

            cbo_Zone_Projection_Tri.SelectedValue = _RowModif.ZONE_PROJECTION_TRI
            cbo_Zone_Projection_Affichage.SelectedValue = _RowModif.ZONE_PROJECTION_AFFICHAGE
            cbo_Zone_Projection_Asc.SelectedIndex = IIf(_RowModif.FLAG_TRI_ASC_PROJECTION, 1, 0)

            ' NUM_ECHELLE_TEMPS runs from 1, so scale 3 selects index 2.
            cbo_Echelle_Temps.SelectedIndex = _RowModif.NUM_ECHELLE_TEMPS - 1
            chk_Affiche_Grille.Checked = _RowModif.FLAG_AFFICHE_GRILLE
            chk_Echelle_Temps_Condensee.Checked = _RowModif.FLAG_ECHELLE_TEMPS_CONDENSEE

            upd_Nb_Ligne_Par_Tache.Value = _RowModif.NB_LIGNE_PAR_TACHE
            cbo_Donnee_Couleur_Tache.SelectedValue = _RowModif.ZONE_COULEUR_TACHE
            rad_Couleur_Uni.Checked = Not _RowModif.FLAG_ACTIVE_COULEUR_DEGRADEE
            rad_Couleur_Degrade.Checked = _RowModif.FLAG_ACTIVE_COULEUR_DEGRADEE

            ' Fallback entry kept when no threshold below reaches the stored size.
            cbo_Taille_Texte.SelectedIndex = COEFF_G5

            'Rechercher l'index de cbo_Taille_Texte correspondant à cette procédure
            For l_intIndexRow = 0 To cst_LARGEUR_MAX - 1
                ' Stops at the first threshold at or above the stored size; e.g. a stored size of
                ' 250 fails 220 at index 0, passes 260 at index 1 and selects "Petit".
                If _RowModif.TAILLE_TEXTE <= _tab_Taille_Texte(l_intIndexRow) Then
                    cbo_Taille_Texte.SelectedIndex = l_intIndexRow
                    Exit For
                End If
            Next l_intIndexRow

            For l_intIndexLayer = 0 To _cst_Nb_Layer_max - 1
                For l_intIndexLibelle = 0 To _cst_Nb_Libelle_max - 1
                    ' ZONE_LAYER takes 1-based layer and label numbers; the key is kept and the
                    ' box shows the field's long name.
                    l_strZone = _RowModif.ZONE_LAYER(l_intIndexLayer + 1, l_intIndexLibelle + 1)
                    _tab_key_zone_Layer(l_intIndexLayer, l_intIndexLibelle) = l_strZone

                    If l_strZone.Length > 0 Then
                        ' The realised quantity field is blanked in both key and text when the
                        ' registry does not allow realised task durations.
                        If l_strZone = "QTE_REALISEE_TACHE" AndAlso
                           Not _oPlanning.SysRegistre.Get_Valeur_Registre(
                               eChapitreSysRegistre.General_Taches,
                               eSousChapitreSysRegistre_General.Taches,
                               eCleSysRegistre_Taches.Autoriser_gestion_des_Durees_realisees_des_Taches) Then
                            _tab_txt_Zone_Layer(l_intIndexLayer, l_intIndexLibelle).BoxText = ""
                            _tab_key_zone_Layer(l_intIndexLayer, l_intIndexLibelle) = ""
                        Else
                            _tab_txt_Zone_Layer(l_intIndexLayer, l_intIndexLibelle).BoxText = _ds_ListeChamp.LISTECHAMP.GetLongName(l_strZone)
                        End If
                    End If
                Next l_intIndexLibelle

                ' With the override ticked the layer shows its stored colour field; otherwise it
                ' falls back to the default resource key.
                _tab_chk_Couleur_Layer(l_intIndexLayer).Checked = _RowModif.IMPOSE_COULEUR_LAYER(l_intIndexLayer + 1)
                If _tab_chk_Couleur_Layer(l_intIndexLayer).Checked Then
                    _tab_cbo_Couleur_Layer(l_intIndexLayer).SelectedValue = _RowModif.ZONE_COULEUR_LAYER(l_intIndexLayer + 1)
                Else
                    _tab_cbo_Couleur_Layer(l_intIndexLayer).SelectedValue = claZoneDonnee.BuildUniqueKey("COD", "RESSOURCE", 1, 0)
                End If
            Next l_intIndexLayer

            chk_Affiche_Alerte.Checked = _RowModif.FLAG_AFFICHE_ALERTE
            chk_Affiche_Jauge.Checked = _RowModif.FLAG_AFFICHE_JAUGE
            chk_Affiche_Verrou.Checked = _RowModif.FLAG_AFFICHE_VERROU
            chk_Affiche_liens_directs.Checked = _RowModif.FLAG_AFFICHE_LIENS_DIRECTS_SEULEMENT
            chk_Affiche_Couleur_Transition.Checked = _RowModif.FLAG_ACTIVE_COULEUR_TRANSITION

            upd_Num_Ligne_Alerte.Value = _RowModif.NUM_LIGNE_ALERTE

            ' Markers are all cleared, then only non-deleted ones that this mode flags as shown
            ' are ticked and activated.
            For l_intIndex = 0 To cst_PAGE_MARQUEUR_NB_MARQUEUR_MAX - 1
                _tab_chk_VisuMarqueur(l_intIndex).Checked = False
                Ctl_SchemaTache.MarqueurActif(l_intIndex) = False
            Next l_intIndex

            For l_intIndexRow = 0 To _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR").Length - 1
                l_oRowConfig = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR")(l_intIndexRow)

                If Not l_oRowConfig.RowState = DataRowState.Deleted Then
                    ' AFFICHE_MARQUEUR takes the 1-based marker number.
                    If _RowModif.AFFICHE_MARQUEUR(l_oRowConfig.NUM_MARQUEUR) Then
                        _tab_chk_VisuMarqueur(l_oRowConfig.NUM_MARQUEUR - 1).Checked = True
                        Ctl_SchemaTache.MarqueurActif(l_oRowConfig.NUM_MARQUEUR - 1) = True
                    End If
                End If
            Next l_intIndexRow

            chk_Rest_Avant.Checked = _RowModif.FLAG_ACTIVE_FILTRE_TEMPOREL_AVANT
            chk_Rest_Apres.Checked = _RowModif.FLAG_ACTIVE_FILTRE_TEMPOREL_APRES

            chk_Active_A_Planifier.Checked = _RowModif.FLAG_ACTIVE_EXCLUSION_A_PLANIFIER

            ' For an active restriction, a null date means period mode and a stored date means
            ' date mode; the count and unit are loaded in both cases, e.g. type 2 selects weeks at
            ' index 1. An inactive restriction gets the same defaults as a new entry.
            If chk_Rest_Avant.Checked Then
                If _RowModif.IsDATE_FILTRE_TEMPOREL_AVANTNull Then
                    dat_Rest_Avant.SetNullDate()
                    rad_Rest_Avant_Date.Checked = False
                    rad_Rest_Avant_Periode.Checked = True
                Else
                    dat_Rest_Avant.BoxDate = _RowModif.DATE_FILTRE_TEMPOREL_AVANT
                    rad_Rest_Avant_Date.Checked = True
                    rad_Rest_Avant_Periode.Checked = False
                End If
                txt_Rest_Avant_Periode.BoxText = _RowModif.NB_PERIODE_AVANT
                cbo_Rest_Avant_Periode.SelectedIndex = _RowModif.TYPE_PERIODE_AVANT - 1
            Else
                dat_Rest_Avant.SetNullDate()
                txt_Rest_Avant_Periode.BoxText = "0"
                cbo_Rest_Avant_Periode.SelectedIndex = 0
                rad_Rest_Avant_Date.Checked = True
                rad_Rest_Avant_Periode.Checked = False
            End If


            If chk_Rest_Apres.Checked Then
                If _RowModif.IsDATE_FILTRE_TEMPOREL_APRESNull Then
                    dat_Rest_Apres.SetNullDate()
                    rad_Rest_Apres_Date.Checked = False
                    rad_Rest_Apres_Periode.Checked = True
                Else
                    dat_Rest_Apres.BoxDate = _RowModif.DATE_FILTRE_TEMPOREL_APRES
                    rad_Rest_Apres_Date.Checked = True
                    rad_Rest_Apres_Periode.Checked = False
                End If
                txt_Rest_Apres_Periode.BoxText = _RowModif.NB_PERIODE_APRES
                cbo_Rest_Apres_Periode.SelectedIndex = _RowModif.TYPE_PERIODE_APRES - 1
            Else
                dat_Rest_Apres.SetNullDate()
                txt_Rest_Apres_Periode.BoxText = "0"
                cbo_Rest_Apres_Periode.SelectedIndex = 0
                rad_Rest_Apres_Date.Checked = True
                rad_Rest_Apres_Periode.Checked = False
            End If

            ' Stored group and resource selections for this mode become the origin lists.
            _Groupe_SelectedList_Origine = _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.GetCodByModeAffichage(_RowModif.ID_MODE_AFFICHAGE, ePorteeRessource.Groupe)
            _Ressource_SelectedList_Origine = _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.GetCodByModeAffichage(_RowModif.ID_MODE_AFFICHAGE, ePorteeRessource.Ressource)

            ' The tree view works on clones, so edits in it do not change the origin lists.
            tvw_Ressource.Groupe_SelectedList = _Groupe_SelectedList_Origine.Clone()
            tvw_Ressource.Ressource_SelectedList = _Ressource_SelectedList_Origine.Clone()

            ' Groups take precedence: any stored group sets group scope even if resources are also
            ' stored; with neither the resource restriction is off.
            If _Groupe_SelectedList_Origine.Count > 0 Then
                tvw_Ressource.PorteeRessource = ePorteeRessource.Groupe
                chk_Rest_Ressource.Checked = True
            ElseIf _Ressource_SelectedList_Origine.Count > 0 Then
                tvw_Ressource.PorteeRessource = ePorteeRessource.Ressource
                chk_Rest_Ressource.Checked = True
            Else
                tvw_Ressource.PorteeRessource = ePorteeRessource.Aucun
                chk_Rest_Ressource.Checked = False
            End If

            ' After the reset, slots 1 to 5 receive the stored scale coefficients; slot 0 is left
            ' as the reset set it.
            f_Initialiser_Coefficients()
            _tabCoeff(1) = _RowModif.COEFF_ECHELLE_1
            _tabCoeff(2) = _RowModif.COEFF_ECHELLE_2
            _tabCoeff(3) = _RowModif.COEFF_ECHELLE_3
            _tabCoeff(4) = _RowModif.COEFF_ECHELLE_4
            _tabCoeff(5) = _RowModif.COEFF_ECHELLE_5

            ' Slider 1 takes the first scale's coefficient itself, while sliders 2 to 5 take the
            ' stored zoom ratios, each converted to Integer by CInt.
            trk_Zoom_1.Value = CInt(_RowModif.COEFF_ECHELLE_1)
            trk_Zoom_2.Value = CInt(_RowModif.RAPPORT_ZOOM_ECHELLE_2)
            trk_Zoom_3.Value = CInt(_RowModif.RAPPORT_ZOOM_ECHELLE_3)
            trk_Zoom_4.Value = CInt(_RowModif.RAPPORT_ZOOM_ECHELLE_4)
            trk_Zoom_5.Value = CInt(_RowModif.RAPPORT_ZOOM_ECHELLE_5)

            ' The stored colour is an ARGB integer.
            txt_Couleur_Inactivite.BoxRoBackColor = Color.FromArgb(_RowModif.COULEUR_ZONES_INACTIVITE)
            If _RowModif.FLAG_COULEUR_ZONES_INACTIVITE_DEGRADEE Then
                rdo_Couleur_Degrade_Inactivite.Checked = True
            Else
                rdo_Couleur_Uni_Inactivite.Checked = True
            End If
        End If

        ' Recomputes coefficients from the loaded values; this is reached only when a row was
        ' found.
        f_Calcul_Coefficient()
        txt_Lib.Focus()

    End Sub


    ''' <summary>
    ''' Returns False when the user cancels or validation fails, and True when the entry was saved,
    ''' declined or unchanged.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        Dim l_blnEstModifie As Boolean = False

        ' In duplication the label edit is committed first; with confirmation requested, an
        ' unchanged copy returns True without saving.
        If _ModeSaisie = eModeSaisie.Duplication Then
            txt_Lib.Validate()
            If p_Confirmer Then
                If Not ModeAffichage_Row_Modifie() Then Return True
            End If
        End If

        If p_Confirmer Then
            ' A duplicate that got this far always counts as changed; other modes compare against
            ' the row.
            If _ModeSaisie = eModeSaisie.Duplication Then
                l_blnEstModifie = True
            Else
                l_blnEstModifie = ModeAffichage_Row_Modifie()
            End If
            If l_blnEstModifie Then
                Dim l_Msg As String = _oLocal.GetText(My.Resources.ID_RES, "_#1560", "Voulez-vous enregistrer les modifications apportées ?")
                ' Yes goes on to validate and save, No returns True without saving, Cancel returns
                ' False.
                Dim l_Rep As DialogResult = MessageBox.Show(Me, l_Msg, Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If l_Rep = DialogResult.No Then
                    Return True
                ElseIf l_Rep = DialogResult.Cancel Then
                    Return False
                End If

            End If
        End If


        ' Without confirmation, saving goes straight to validation; a failed check returns False
        ' before any row is written.
        If Formulaire_Saisie_Valider() = False Then Return False

        ' Duplication adds a new row; every other mode calls ModeAffichage_Modifier_Row.
        If _ModeSaisie = eModeSaisie.Duplication Then
            ModeAffichage_Ajouter_Row()
        Else
            ModeAffichage_Modifier_Row()
        End If

        ' Marks the entry as saved only after the row was written, then refreshes the parent list
        ' when the form was opened from one.
        _SaisieEnregistree = True

        If Not _frmListeParent Is Nothing Then
            _frmListeParent.Formulaire_Raffraichir_Liste()
        End If
        Return True
    End Function

End Class
