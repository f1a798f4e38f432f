' Detects unsaved edits and reacts to user input on the form that edits a planning display mode.
' ModeAffichage_Row_Modifie compares the stored row _RowModif with the current control values,
' field by field, and returns True at the first difference. Most handlers do nothing until
' _FormulaireCharge is set. After that they hand off to the layout routines (Lignes_Agencer,
' Marqueurs_Agencer, Formulaire_Agencer_Alerte, Formulaire_Agencer_Restriction) or reload the
' dependent zone combos once _CombosCharges is set. Marker checkboxes and preview clicks keep the
' Ctl_SchemaTache preview in step with the marker choices. The five zoom trackbars feed
' f_Calcul_Coefficient, which fills _tabCoeff and the scale labels.
Imports CalreVo.Kernel
Imports CalreVo.Controls

Partial Public Class frmDetailModeAffichage
  Inherits frmDetailRoot

#Region "Controles"
#End Region

#Region "Attributs"

  'tableau de stockage de tous les combos et autres pour l'affichage des lignes de taches
#End Region

#Region "Enregistrement"

  ' Indique que le mode à été modifié
  Private Function ModeAffichage_Row_Modifie() As Boolean

    ' In creation mode the only test is whether the label has non-blank text, so a new mode with a
    ' blank label reports no change. In modification mode each saved field is compared with its
    ' control, and the first mismatch returns True without checking the rest.
    If _ModeSaisie = eModeSaisie.Creation Then
      '--- Creation --------------------------------------------------------------------------------------------
      If txt_Lib.BoxText.Trim.Length > 0 Then Return True

    Else
      '--- Modification ----------------------------------------------------------------------------------------
      With _RowModif

        'General
        If .LIB_MODE_AFFICHAGE <> txt_Lib.BoxText Then Return True

        'Ensemble de donnees
        If .ZONE_GROUPEMENT <> cbo_Donnee_Groupement.SelectedValue Then Return True
        If .ZONE_GROUPEMENT_AFFICHAGE <> cbo_Zone_Groupement_Affichage.SelectedValue Then Return True
        If .ZONE_GROUPEMENT_TRI <> cbo_Zone_Groupement_Tri.SelectedValue Then Return True
        ' The sort direction is stored as a flag but shown as a combo index: index 0 maps to False
        ' and any other index maps to True. For example, index 1 gives True.
        If .FLAG_TRI_ASC_GROUPEMENT <> IIf(cbo_Zone_Groupement_Asc.SelectedIndex = 0, False, True) Then Return True

        If .ZONE_PROJECTION <> cbo_Donnee_Projection.SelectedValue Then Return True
        If .ZONE_PROJECTION_AFFICHAGE <> cbo_Zone_Projection_Affichage.SelectedValue Then Return True
        If .ZONE_PROJECTION_TRI <> cbo_Zone_Projection_Tri.SelectedValue Then Return True
        If .FLAG_TRI_ASC_PROJECTION <> IIf(cbo_Zone_Projection_Asc.SelectedIndex = 0, False, True) Then Return True

        'Echelle de du temps
        If .NUM_ECHELLE_TEMPS <> cbo_Echelle_Temps.SelectedIndex + 1 Then Return True
        If .FLAG_AFFICHE_GRILLE <> chk_Affiche_Grille.Checked Then Return True
        If .FLAG_ECHELLE_TEMPS_CONDENSEE <> chk_Echelle_Temps_Condensee.Checked Then Return True

        'Ligne de tache dynamiques
        If .NB_LIGNE_PAR_TACHE <> upd_Nb_Ligne_Par_Tache.Value Then Return True
        If .ZONE_COULEUR_TACHE <> cbo_Donnee_Couleur_Tache.SelectedValue Then Return True
        If .FLAG_ACTIVE_COULEUR_DEGRADEE <> rad_Couleur_Degrade.Checked Then Return True
        ' The row stores the actual text size, not the combo position, so the selected index is
        ' looked up in _tab_Taille_Texte before comparing.
        If .TAILLE_TEXTE <> _tab_Taille_Texte(cbo_Taille_Texte.SelectedIndex) Then Return True
        Dim i As Integer
        Dim l_intNumLigne As Integer
        ' There are five task-line slots. The control arrays index them 0 to 4, while the row
        ' properties index them 1 to 5. Only slots up to the spin value are compared, so with 3
        ' lines per task, slots 4 and 5 are ignored even if they still hold zones.
        For i = 0 To 4
          l_intNumLigne = i + 1
          If l_intNumLigne <= upd_Nb_Ligne_Par_Tache.Value Then
            ' Each line has three zones (row column 1 to 3), matched against columns 0 to 2 of
            ' _tab_key_zone_Layer.
            If .ZONE_LAYER(l_intNumLigne, 1) <> _tab_key_zone_Layer(i, 0) Then Return True
            If .ZONE_LAYER(l_intNumLigne, 2) <> _tab_key_zone_Layer(i, 1) Then Return True
            If .ZONE_LAYER(l_intNumLigne, 3) <> _tab_key_zone_Layer(i, 2) Then Return True
            If .IMPOSE_COULEUR_LAYER(l_intNumLigne) <> _tab_chk_Couleur_Layer(i).Checked Then Return True
            ' The colour zone counts only when the line imposes its colour, so a leftover colour
            ' choice on an unchecked line is not a modification.
            If _tab_chk_Couleur_Layer(i).Checked Then
              If .ZONE_COULEUR_LAYER(l_intNumLigne) <> _tab_cbo_Couleur_Layer(i).SelectedValue Then Return True
            End If
          End If
        Next

        'Visualisations
        If .FLAG_AFFICHE_ALERTE <> chk_Affiche_Alerte.Checked Then Return True
        If .FLAG_AFFICHE_JAUGE <> chk_Affiche_Jauge.Checked Then Return True
        If .FLAG_AFFICHE_VERROU <> chk_Affiche_Verrou.Checked Then Return True
        If .FLAG_AFFICHE_LIENS_DIRECTS_SEULEMENT <> chk_Affiche_liens_directs.Checked Then Return True
        If .FLAG_ACTIVE_COULEUR_TRANSITION <> chk_Affiche_Couleur_Transition.Checked Then Return True

        If chk_Affiche_Alerte.Checked Then
          If .NUM_LIGNE_ALERTE <> Math.Min(upd_Num_Ligne_Alerte.Value, upd_Nb_Ligne_Par_Tache.Value) Then Return True
        End If

        Dim oRowCfg As dsConfigMarqueur0.CONFIG_MARQUEURRow
        ' Markers are read in NUM_MARQUEUR order. Marker number N is checked against checkbox N-1
        ' in _tab_chk_VisuMarqueur, so marker numbers must stay within that checkbox array (ten
        ' checkboxes are wired below).
        Dim aRow() As DataRow = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)
        For i = 0 To aRow.Length - 1
          oRowCfg = CType(aRow(i), dsConfigMarqueur0.CONFIG_MARQUEURRow)
          If oRowCfg.RowState <> DataRowState.Deleted Then
            If .AFFICHE_MARQUEUR(oRowCfg.NUM_MARQUEUR) <> _tab_chk_VisuMarqueur(oRowCfg.NUM_MARQUEUR - 1).Checked Then Return True
          End If
        Next

        'Filtres temporels
        If .FLAG_ACTIVE_FILTRE_TEMPOREL_AVANT <> chk_Rest_Avant.Checked Then Return True
        If .FLAG_ACTIVE_FILTRE_TEMPOREL_APRES <> chk_Rest_Apres.Checked Then Return True

        ' Date and period values are compared only while the filter is active. When the stored
        ' date is null, any non-null date in the picker counts as a change.
        If chk_Rest_Avant.Checked Then
          If .IsDATE_FILTRE_TEMPOREL_AVANTNull Then
            If dat_Rest_Avant.IsNullDate = False Then Return True
          Else
            If .DATE_FILTRE_TEMPOREL_AVANT <> dat_Rest_Avant.BoxDate Then Return True
          End If
          ' Val reads the leading numeric part of the text, so blank or non-numeric text compares
          ' as 0. The period type is stored 1-based, hence SelectedIndex + 1.
          If .NB_PERIODE_AVANT <> Val(txt_Rest_Avant_Periode.BoxText) Then Return True
          If .TYPE_PERIODE_AVANT <> cbo_Rest_Avant_Periode.SelectedIndex + 1 Then Return True
        End If
        If chk_Rest_Apres.Checked Then
          If .IsDATE_FILTRE_TEMPOREL_APRESNull Then
            If dat_Rest_Apres.IsNullDate = False Then Return True
          Else
            If .DATE_FILTRE_TEMPOREL_APRES <> dat_Rest_Apres.BoxDate Then Return True
          End If
          If .NB_PERIODE_APRES <> Val(txt_Rest_Apres_Periode.BoxText) Then Return True
          If .TYPE_PERIODE_APRES <> cbo_Rest_Apres_Periode.SelectedIndex + 1 Then Return True
        End If

        'Portee des ressources
        If _Groupe_SelectedList_Origine.Count <> tvw_Ressource.Groupe_SelectedList.Count Then Return True
        ' Equal counts are checked first. The loops below then require every original code to
        ' still be selected; together these mean the selection is unchanged whenever the lists
        ' hold no duplicates.
        If _Ressource_SelectedList_Origine.Count <> tvw_Ressource.Ressource_SelectedList.Count Then Return True
        If chk_Active_A_Planifier.Checked <> .FLAG_ACTIVE_EXCLUSION_A_PLANIFIER Then Return True

        '20100316 - Modif FicheBug [FNT-058] ----------------------------------------------------------------//
        If chk_Rest_Ressource.Checked Then
          ' With the resource restriction checked but nothing selected originally, the mode is
          ' reported as modified whatever the tree now shows.
          If _Groupe_SelectedList_Origine.Count = 0 And _Ressource_SelectedList_Origine.Count = 0 Then Return True
        End If

        For Each code_groupe As String In _Groupe_SelectedList_Origine
          If tvw_Ressource.Groupe_SelectedList.Contains(code_groupe) = False Then Return True
        Next
        For Each code_ressource As String In _Ressource_SelectedList_Origine
          If tvw_Ressource.Ressource_SelectedList.Contains(code_ressource) = False Then Return True
        Next

      End With
    End If

    ' Reached only in creation mode with a blank label, or when every compared field matches.
    Return False

  End Function

#End Region

#Region "Events"

  ''' <summary>
  ''' Filling controls during load raises these events. The _FormulaireCharge guard stops them from
  ''' acting early, and zone combos are reloaded only once _CombosCharges says the source combos are
  ''' filled.
  ''' </summary>
  Private Sub cbo_Donnee_Groupement_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Donnee_Groupement.SelectedIndexChanged
    If _FormulaireCharge = False Then Exit Sub
    If _CombosCharges Then Combos_Charger_Zones_Groupement()
  End Sub

  Private Sub cbo_Donnee_Projection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Donnee_Projection.SelectedIndexChanged
    If _FormulaireCharge = False Then Exit Sub
    If _CombosCharges Then Combos_Charger_Zones_Projection()
  End Sub

  ''' <summary>
  ''' One handler serves both sort combos, since Combos_Tri_Agencer re-arranges the sort choices for
  ''' grouping and projection together.
  ''' </summary>
  Private Sub cbo_Zone_x_tri_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Zone_Projection_Tri.SelectedIndexChanged, cbo_Zone_Groupement_Tri.SelectedIndexChanged
    If _FormulaireCharge = False Then Exit Sub
    If _CombosCharges Then Combos_Tri_Agencer()
  End Sub

  ''' <summary>
  ''' A new line count changes which line rows are active, so both the line rows and the markers are
  ''' laid out again.
  ''' </summary>
  Private Sub upd_Nb_Ligne_Par_Tache_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upd_Nb_Ligne_Par_Tache.ValueChanged
    If _FormulaireCharge = False Then Exit Sub
    Lignes_Agencer()
    Marqueurs_Agencer()
  End Sub

  Private Sub txt_Zone_Layer_x_x_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Zone_Layer_5_C.RightButtonClick, txt_Zone_Layer_5_B.RightButtonClick, txt_Zone_Layer_5_A.RightButtonClick, txt_Zone_Layer_4_C.RightButtonClick, txt_Zone_Layer_4_B.RightButtonClick, txt_Zone_Layer_4_A.RightButtonClick, txt_Zone_Layer_3_C.RightButtonClick, txt_Zone_Layer_3_B.RightButtonClick, txt_Zone_Layer_3_A.RightButtonClick, txt_Zone_Layer_2_C.RightButtonClick, txt_Zone_Layer_2_B.RightButtonClick, txt_Zone_Layer_2_A.RightButtonClick, txt_Zone_Layer_1_C.RightButtonClick, txt_Zone_Layer_1_B.RightButtonClick, txt_Zone_Layer_1_A.RightButtonClick
    ' sender is typed Object, so .tag is resolved at run time. Each of the fifteen zone textboxes
    ' must carry in its Tag the key that Lignes_Ouvrir_Picker_Champs expects.
    Lignes_Ouvrir_Picker_Champs(sender.tag)
  End Sub

  Private Sub chk_Couleur_Layer_x_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Couleur_Layer_5.CheckedChanged, chk_Couleur_Layer_4.CheckedChanged, chk_Couleur_Layer_3.CheckedChanged, chk_Couleur_Layer_2.CheckedChanged, chk_Couleur_Layer_1.CheckedChanged
    If _FormulaireCharge = False Then Exit Sub
    Lignes_Agencer()
  End Sub

  Private Sub chk_VisuMarqueur_x_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_VisuMarqueur_10.CheckedChanged, chk_VisuMarqueur_9.CheckedChanged, chk_VisuMarqueur_8.CheckedChanged, chk_VisuMarqueur_7.CheckedChanged, chk_VisuMarqueur_6.CheckedChanged, chk_VisuMarqueur_5.CheckedChanged, chk_VisuMarqueur_4.CheckedChanged, chk_VisuMarqueur_3.CheckedChanged, chk_VisuMarqueur_2.CheckedChanged, chk_VisuMarqueur_1.CheckedChanged
    ' Tag holds the 0-based marker index, so the configuration row is looked up with Tag + 1. This
    ' handler has no load guard, so the preview is also updated while the form fills. The brush is
    ' replaced only when the marker row exists, using COULEUR_ETAT(1) as an ARGB value, but the
    ' active state always follows the checkbox.
    Dim oRowMarqueur As dsConfigMarqueur0.CONFIG_MARQUEURRow
    '20100302 - Suppression de tous ce qui concerner blnFormulaireCharge. Test phase formulaire charge inutile
    oRowMarqueur = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(CShort(sender.tag + 1))
    If oRowMarqueur Is Nothing = False Then Ctl_SchemaTache.MarqueurBrush(CInt(sender.tag)) = New SolidBrush(Color.FromArgb(oRowMarqueur.COULEUR_ETAT(1)))
    Ctl_SchemaTache.MarqueurActif(CInt(sender.tag)) = sender.Checked
  End Sub

#Region " Ctl_SchemaTache "

  Private Sub Ctl_SchemaTache_Click(ByVal sender As Object, ByVal e As ctlSchemaTacheClicEventArgs) Handles Ctl_SchemaTache.Click
    If _FormulaireCharge = False Then Exit Sub
    Select Case e.Zone
      Case eSchemaTableZone.Marqueur
        ' NumMarqueur is 1-based. Flipping the checkbox raises chk_VisuMarqueur_x_CheckedChanged,
        ' which then updates the preview, so a click on the preview and a click on the checkbox
        ' end in the same state.
        _tab_chk_VisuMarqueur(e.NumMarqueur - 1).Checked = Not _tab_chk_VisuMarqueur(e.NumMarqueur - 1).Checked
    End Select
  End Sub

#End Region

#Region " Alerte "

  Private Sub chk_Affiche_Alerte_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Affiche_Alerte.CheckedChanged
    If _FormulaireCharge = False Then Exit Sub

    ' Restriction sur modif Alerte
    Formulaire_Agencer_Alerte()
  End Sub

#End Region

#Region " Restrictions temporelles "

  ''' <summary>
  ''' Checkbox changes and the period/date radio changes both go through
  ''' Formulaire_Agencer_Restriction, which recomputes which before/after inputs are usable.
  ''' </summary>
  Private Sub chk_Rest_xx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Rest_Avant.CheckedChanged, chk_Rest_Apres.CheckedChanged
    If _FormulaireCharge = False Then Exit Sub
    ' Restriction pour modif avant / apres
    Formulaire_Agencer_Restriction()
  End Sub

  Private Sub rad_Rest_xxx_xxx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_Rest_Avant_Periode.CheckedChanged, rad_Rest_Avant_Date.CheckedChanged, rad_Rest_Apres_Periode.CheckedChanged, rad_Rest_Apres_Date.CheckedChanged
    If _FormulaireCharge = False Then Exit Sub
    ' Restriction sur modif avant / apres
    Formulaire_Agencer_Restriction()
  End Sub

  ''' <summary>
  ''' This handler has no load guard, so the scope is also set while the form loads. If groups are
  ''' selected and no resources are, the scope is Groupe; any other selection, including none, gives
  ''' Ressource. Unchecking sets the scope to Aucune and disables the tree.
  ''' </summary>
  Private Sub chk_Rest_Ressource_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Rest_Ressource.CheckedChanged

    If chk_Rest_Ressource.Checked Then
      grp_Ressource.Enabled = True
      tvw_Ressource.Enabled = True
      If tvw_Ressource.Groupe_SelectedList.Count > 0 AndAlso tvw_Ressource.Ressource_SelectedList.Count = 0 Then
        tvw_Ressource.PorteeRessource = ePorteeRessource.Groupe
      Else
        tvw_Ressource.PorteeRessource = ePorteeRessource.Ressource
      End If
    Else
      tvw_Ressource.PorteeRessource = ePorteeRessource.Aucune
      grp_Ressource.Enabled = False
      tvw_Ressource.Enabled = False
    End If

  End Sub

#End Region

#End Region

#Region "Impression"

  Private Sub pnl_Echelles_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

  End Sub

  'Objectif : Coefficients de grandeur Heure / Jour / Mois / Trimestre / Annee
  Private Sub f_Calcul_Coefficient()

    '--- Coefficient -----------------------------------------------------------------------------------------

    _tabCoeff(1) = Me.trk_Zoom_1.Value
    ' Each level divides level 1's zoom by the product of the multipliers up to that level. Level
    ' 2 is scaled by COEFF_G1_VAL, and levels 3 to 5 by COEFF_G2_VAL.
    _tabCoeff(2) = (COEFF_G1_VAL * Me.trk_Zoom_1.Value) / 6 / Me.trk_Zoom_2.Value
    _tabCoeff(3) = (COEFF_G2_VAL * Me.trk_Zoom_1.Value) / 6 / (Me.trk_Zoom_2.Value * Me.trk_Zoom_3.Value)
    _tabCoeff(4) = (COEFF_G2_VAL * Me.trk_Zoom_1.Value) / 6 / (Me.trk_Zoom_2.Value * Me.trk_Zoom_3.Value * Me.trk_Zoom_4.Value)
    _tabCoeff(5) = (COEFF_G2_VAL * Me.trk_Zoom_1.Value) / 6 / (Me.trk_Zoom_2.Value * Me.trk_Zoom_3.Value * Me.trk_Zoom_4.Value * Me.trk_Zoom_5.Value)

    '--- Label -----------------------------------------------------------------------------------------------
    lbl_Coefficient_Zoom_1.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1758", "Coeff ") & Me.trk_Zoom_1.Value

    lbl_Coefficient_Zoom_2.Text = "x" & Me.trk_Zoom_2.Value
    lbl_Coefficient_Zoom_3.Text = "x" & Me.trk_Zoom_3.Value
    lbl_Coefficient_Zoom_4.Text = "x" & Me.trk_Zoom_4.Value
    lbl_Coefficient_Zoom_5.Text = "x" & Me.trk_Zoom_5.Value

    Dim val As Integer
    ' The span is worked out left to right as 535.5 divided by zoom 1, then multiplied by each
    ' further zoom, and CInt rounds it to whole hours. With the defaults (22, 2, 3, 2, 2): 24
    ' gives hours; 49 gives 2.0 days; 146 gives 6.1 days; 292 gives 12.2 days; 584 gives 24.3
    ' days.
    val = CInt((535.5 / Me.trk_Zoom_1.Value))
    ' Below 48 hours the span is shown in whole hours. From 48 up it is shown in days with one
    ' decimal, computed from the already rounded hour count.
    If val < 48 Then 'comme une grandeur de 2 jours
      lbl_Resultat_1.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1759", "%1 heures", val)
    Else
      lbl_Resultat_1.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1760", "%1 jours", String.Format("{0:0.0}", val / 24))
    End If

    val = CInt((535.5 / Me.trk_Zoom_1.Value * Me.trk_Zoom_2.Value))
    If val < 48 Then 'comme une grandeur de 2 jours
      lbl_Resultat_2.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1759", "%1 heures", val)
    Else
      lbl_Resultat_2.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1760", "%1 jours", String.Format("{0:0.0}", val / 24))
    End If

    val = CInt((535.5 / Me.trk_Zoom_1.Value * Me.trk_Zoom_2.Value * Me.trk_Zoom_3.Value))
    If val < 48 Then 'comme une grandeur de 2 jours
      lbl_Resultat_3.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1759", "%1 heures", val)
    Else
      lbl_Resultat_3.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1760", "%1 jours", String.Format("{0:0.0}", val / 24))
    End If

    val = CInt((535.5 / Me.trk_Zoom_1.Value * Me.trk_Zoom_2.Value * Me.trk_Zoom_3.Value * Me.trk_Zoom_4.Value))
    If val < 48 Then 'comme une grandeur de 2 jours
      lbl_Resultat_4.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1759", "%1 heures", val)
    Else
      lbl_Resultat_4.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1760", "%1 jours", String.Format("{0:0.0}", val / 24))
    End If

    val = CInt((535.5 / Me.trk_Zoom_1.Value * Me.trk_Zoom_2.Value * Me.trk_Zoom_3.Value * Me.trk_Zoom_4.Value * Me.trk_Zoom_5.Value))
    If val < 48 Then 'comme une grandeur de 2 jours
      lbl_Resultat_5.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1759", "%1 heures", val)
    Else
      lbl_Resultat_5.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1760", "%1 jours", String.Format("{0:0.0}", val / 24))
    End If

  End Sub

  Private Sub trk_Zoom_1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If _FormulaireCharge = False Then Exit Sub
    f_Calcul_Coefficient()
  End Sub

  Private Sub txt_Couleur_Inactivite_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim oPalette As New claPaletteDP
    Dim form As New frmColorPicker
    form.StartPosition = FormStartPosition.CenterScreen
    form.Formulaire_Configurer(oPalette, txt_Couleur_Inactivite.BoxRoBackColor)
    If form.ShowDialog = DialogResult.OK Then txt_Couleur_Inactivite.BoxRoBackColor = form.CouleurChoisie
  End Sub

#Region " RadioButton Type Couleur Inactivité "

  Private Sub rdo_Couleur_Uni_Inactivite_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    'Un seul des 2 peut etre check
    If _blnCheckChange Then Exit Sub
    ' The flag stops the two handlers from bouncing. Setting the other button raises its handler,
    ' which exits at the flag, so exactly one of plain or gradient stays checked.
    _blnCheckChange = True
    rdo_Couleur_Degrade_Inactivite.Checked = Not rdo_Couleur_Uni_Inactivite.Checked
    _blnCheckChange = False
  End Sub

  Private Sub rdo_Couleur_Degrade_Inactivite_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    'Un seul des 2 peut etre check
    If _blnCheckChange Then Exit Sub
    ' The same flag guard as the plain button, mirrored, so that toggling the gradient button
    ' cannot re-enter the plain handler.
    _blnCheckChange = True
    rdo_Couleur_Uni_Inactivite.Checked = Not rdo_Couleur_Degrade_Inactivite.Checked
    _blnCheckChange = False
  End Sub

#End Region

  Private Sub btn_Echelle_Defaut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Echelle_Defaut.Click
    ' Values set in code do not raise the trackbars' Scroll event, so the coefficients and labels
    ' are recomputed explicitly after the defaults are restored.
    Me.trk_Zoom_1.Value = 22
    Me.trk_Zoom_2.Value = 2
    Me.trk_Zoom_3.Value = 3
    Me.trk_Zoom_4.Value = 2
    Me.trk_Zoom_5.Value = 2
    f_Calcul_Coefficient()
  End Sub

  ''' <summary>
  ''' Scroll is raised by user movement of any of the five trackbars, and each movement recomputes
  ''' every level, since levels 2 to 5 depend on all the earlier zooms.
  ''' </summary>
  Private Sub trk_Zoom_1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trk_Zoom_1.Scroll, trk_Zoom_2.Scroll, trk_Zoom_3.Scroll, trk_Zoom_4.Scroll, trk_Zoom_5.Scroll
    f_Calcul_Coefficient()
  End Sub

  ''' <summary>
  ''' The picker opens on the current colour, and only OK replaces it. Cancelling keeps the old
  ''' colour, and the dialog is disposed in both cases.
  ''' </summary>
  Private Sub txt_Couleur_Inactivite_RightButtonClick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Couleur_Inactivite.RightButtonClick
    Dim oPalette As New claPaletteDP
    Dim form As New frmColorPicker
    form.StartPosition = FormStartPosition.CenterScreen
    form.Formulaire_Configurer(oPalette, txt_Couleur_Inactivite.BoxRoBackColor)
    If form.ShowDialog = DialogResult.OK Then txt_Couleur_Inactivite.BoxRoBackColor = form.CouleurChoisie
    form.Dispose()
  End Sub

#End Region

#Region " Variables "

#End Region

#Region " Constantes "

#End Region

#Region " Tableaux "

  ' Coefficients de grandeur Heure, Jour, Mois, Trimestre, Annee

#End Region


End Class
