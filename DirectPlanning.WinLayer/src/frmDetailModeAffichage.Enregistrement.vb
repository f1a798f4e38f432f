' Lays out and saves a display-mode detail form. The line count in upd_Nb_Ligne_Par_Tache decides
' which of five layer rows and ten markers are shown, and the same rule decides what is written to
' the record. _tab_key_zone_Layer holds the field code behind each layer text box, which shows
' only the label. The picker fills both, then Lignes_Agencer re-applies the enable and clear
' cascade. ModeAffichage_Modifier_Row copies every control into _RowModif, so _RowModif must be
' set first, as ModeAffichage_Ajouter_Row does with a fresh row; it ends by syncing group or
' resource link rows through the add and delete helpers.
Partial Public Class frmDetailModeAffichage
    Inherits frmDetailRoot

    ''' <summary>
    ''' Re-applies the layer-row rules after a change to the line count, a key or a color check box;
    ''' the tests run in zone order so that clearing cascades to the right.
    ''' </summary>
    Private Sub Lignes_Agencer()
        Dim i As Integer
        Dim TDH As Integer
        ' The arrays always have five rows. With upd_Nb_Ligne_Par_Tache at 3, rows 0 to 2 are
        ' shown and rows 3 and 4 are hidden. Their keys are kept in the array but are written as
        ' empty to the record on save.
        For i = 0 To 4
            If i < upd_Nb_Ligne_Par_Tache.Value Then
                _tab_lbl_Layer(i).Visible = True
                _tab_txt_Zone_Layer(i, 0).Visible = True
                _tab_txt_Zone_Layer(i, 1).Visible = True
                _tab_txt_Zone_Layer(i, 2).Visible = True
                _tab_chk_Couleur_Layer(i).Visible = True
                _tab_lbl_Couleur_Layer(i).Visible = True
                _tab_cbo_Couleur_Layer(i).Visible = True
                '---------
                If _tab_key_zone_Layer(i, 0).Length = 0 Then
                    ' A zone can hold a field only if the zone to its left does. An empty zone 0
                    ' clears zone 1, and because that test runs first, the next test then clears
                    ' zone 2 as well.
                    _tab_key_zone_Layer(i, 1) = ""
                    _tab_txt_Zone_Layer(i, 1).BoxText = ""
                End If
                If _tab_key_zone_Layer(i, 1).Length = 0 Then
                    _tab_key_zone_Layer(i, 2) = ""
                    _tab_txt_Zone_Layer(i, 2).BoxText = ""
                End If
                If _tab_key_zone_Layer(i, 0).Length > 0 Then
                    ' Enabled state follows the same rule, so zones can only be filled from left
                    ' to right; the back color marks which zones are open.
                    _tab_txt_Zone_Layer(i, 1).Enabled = True
                    _tab_txt_Zone_Layer(i, 1).RbtnEnabled = True
                    _tab_txt_Zone_Layer(i, 1).BoxRoBackColor = Color.LemonChiffon
                Else
                    _tab_txt_Zone_Layer(i, 1).Enabled = False
                    _tab_txt_Zone_Layer(i, 1).RbtnEnabled = False
                    _tab_txt_Zone_Layer(i, 1).BoxRoBackColor = SystemColors.ControlLight
                End If
                If _tab_key_zone_Layer(i, 1).Length > 0 Then
                    _tab_txt_Zone_Layer(i, 2).Enabled = True
                    _tab_txt_Zone_Layer(i, 2).RbtnEnabled = True
                    _tab_txt_Zone_Layer(i, 2).BoxRoBackColor = Color.LemonChiffon
                Else
                    _tab_txt_Zone_Layer(i, 2).Enabled = False
                    _tab_txt_Zone_Layer(i, 2).RbtnEnabled = False
                    _tab_txt_Zone_Layer(i, 2).BoxRoBackColor = SystemColors.ControlLight
                End If
                If _tab_chk_Couleur_Layer(i).Checked Then
                    ' The color combo is usable only while the row's force-color box is checked;
                    ' on save its value is ignored otherwise.
                    _tab_cbo_Couleur_Layer(i).Enabled = True
                Else
                    _tab_cbo_Couleur_Layer(i).Enabled = False
                End If
                ' Each visible row overwrites TDH, so it ends as the top of the last visible row
                ' plus 28 pixels. With zero lines it stays 0 and the panel collapses.
                TDH = _tab_txt_Zone_Layer(i, 0).Top + 28
            Else
                _tab_lbl_Layer(i).Visible = False
                _tab_txt_Zone_Layer(i, 0).Visible = False
                _tab_txt_Zone_Layer(i, 1).Visible = False
                _tab_txt_Zone_Layer(i, 2).Visible = False
                _tab_chk_Couleur_Layer(i).Visible = False
                _tab_lbl_Couleur_Layer(i).Visible = False
                _tab_cbo_Couleur_Layer(i).Visible = False
            End If
        Next i
        pan_Tache_Haut.Height = TDH
        'La ligne Alerte ne peut dépasser le nombre de lignes affichées
        If upd_Num_Ligne_Alerte.Value > upd_Nb_Ligne_Par_Tache.Value Then
            ' The value is lowered before the maximum shrinks, so the alert line never points past
            ' the last shown row; for example, alert 4 with 3 lines becomes 3.
            upd_Num_Ligne_Alerte.Value = upd_Nb_Ligne_Par_Tache.Value
        End If
        upd_Num_Ligne_Alerte.Maximum = upd_Nb_Ligne_Par_Tache.Value
    End Sub
    ''' <summary>
    ''' Opens the single-choice field picker for one layer zone, then stores the chosen field code
    ''' in _tab_key_zone_Layer and its label in the text box.
    ''' </summary>
    Private Sub Lignes_Ouvrir_Picker_Champs(ByVal p_Tag As String)
        Dim LigneLayer As Integer
        Dim ZoneLayer As Integer
        Dim frmPicker_Champ As New frmPickerChamp(_oBag)
        Dim Rect As Rectangle

        Dim RowListeChamp() As dsListeChamp.LISTECHAMPRow

        ' Does nothing while _FormulaireCharge is False.
        If _FormulaireCharge = False Then Exit Sub
        'p_Tag est constitué d'un n° de ligne layer et d'un N° de zone (ex: "0" et "2")
        If p_Tag.Length <> 2 Then Exit Sub

        ' The tag is two digits, row then zone; for example, "12" gives row 1, zone 2. Any other
        ' length was rejected above.
        LigneLayer = CInt(Val(p_Tag.Chars(0)))
        ZoneLayer = CInt(Val(p_Tag.Chars(1)))
        With frmPicker_Champ
            .ds_ListeChamps = _ds_ListeChamp
            ._SelectionMultiplePermise = False
            ._Titre = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1757", "Sélection d'une donnée à afficher")

            'Calcule la position du Picker de choix des champs de la Grille Resultat
            Rect = _tab_txt_Zone_Layer(LigneLayer, ZoneLayer).RectangleToScreen(_tab_txt_Zone_Layer(LigneLayer, ZoneLayer).ClientRectangle)
            ' The picker opens at the zone's screen position, moved right to 16 pixels short of
            ' the zone's right edge.
            Rect.X = Rect.X + (_tab_txt_Zone_Layer(LigneLayer, ZoneLayer).Width - 16)
            frmPicker_Champ.Location = Rect.Location


            ' The current key is passed as the initial choice; an empty zone is offered as the "?"
            ' code with the localized none label.
            If _tab_key_zone_Layer(LigneLayer, ZoneLayer).Trim.Length > 0 Then
                ._Code_Choisi = {_tab_key_zone_Layer(LigneLayer, ZoneLayer)}
                ._Libelle_Choisi = {_tab_txt_Zone_Layer(LigneLayer, ZoneLayer).BoxText}
            Else
                ._Code_Choisi = {"?"}
                ._Libelle_Choisi = {_oLocal.GetText(CInt(My.Resources.ID_RES), "_#1746", "< Aucun >")}
            End If

            .Formulaire_Configurer()

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' "?" coming back means none was chosen, so the zone is emptied; Lignes_Agencer
                ' below then clears any zones to its right.
                If frmPicker_Champ._Code_Choisi(0) = "?" Then
                    _tab_key_zone_Layer(LigneLayer, ZoneLayer) = ""
                    _tab_txt_Zone_Layer(LigneLayer, ZoneLayer).BoxText = ""
                    _tab_chk_Couleur_Layer(LigneLayer).Focus()
                Else
                    ' The chosen code is looked up in the field list. It is accepted only when
                    ' that row exists and has a non-zero id_Style; otherwise the zone stays
                    ' unchanged with no message.
                    RowListeChamp = _ds_ListeChamp.LISTECHAMP.Select("FieldName = '" & frmPicker_Champ._Code_Choisi(0) & "'")
                    With RowListeChamp
                        If .Length > 0 AndAlso RowListeChamp(0).id_Style <> 0 Then
                            _tab_key_zone_Layer(LigneLayer, ZoneLayer) = frmPicker_Champ._Code_Choisi(0)
                            _tab_txt_Zone_Layer(LigneLayer, ZoneLayer).BoxText = frmPicker_Champ._Libelle_Choisi(0)
                            ' Focus moves to the next zone of the row, or to the row's color check
                            ' box after the last zone (the upper bound of the second dimension).
                            If ZoneLayer < _tab_txt_Zone_Layer.GetUpperBound(1) Then
                                _tab_txt_Zone_Layer(LigneLayer, ZoneLayer + 1).Focus()
                            Else
                                _tab_chk_Couleur_Layer(LigneLayer).Focus()
                            End If
                        End If
                    End With
                End If
                ' Re-run so that enable states and cascading clears match the new keys.
                Lignes_Agencer()
            Else
                ' On cancel nothing changes and focus returns to the zone.
                _tab_txt_Zone_Layer(LigneLayer, ZoneLayer).Focus()
            End If
            ' The picker is created for each call and disposed here once its dialog closes.
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Decides which of the ten marker check boxes and schema markers are shown. Everything is
    ''' hidden first, so markers no longer eligible disappear.
    ''' </summary>
    Private Sub Marqueurs_Agencer()
        Dim i As Integer
        For i = 0 To 9
            _tab_chk_VisuMarqueur(i).Visible = False
            Ctl_SchemaTache.MarqueurVisible(i) = False
        Next i

        Dim rowConfigMarqueur As dsConfigMarqueur.CONFIG_MARQUEURRow
        Dim j As Integer
        Dim rows() As System.Data.DataRow
        rows = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)

        For j = 0 To rows.Length - 1
            rowConfigMarqueur = CType(rows(j), dsConfigMarqueur.CONFIG_MARQUEURRow)
            If rowConfigMarqueur.RowState <> DataRowState.Deleted Then
                ' Markers with an empty label stay hidden.
                If rowConfigMarqueur.LABEL_MARQUEUR <> String.Empty Then
                    ' Markers 1 to 5 are always eligible; marker n from 6 to 10 needs at least n-5
                    ' lines per task, so marker 7 shows only with 2 or more lines. NUM_MARQUEUR is
                    ' 1-based and the arrays are 0-based.
                    If rowConfigMarqueur.NUM_MARQUEUR < 6 OrElse (rowConfigMarqueur.NUM_MARQUEUR - 5) <= upd_Nb_Ligne_Par_Tache.Value Then
                        _tab_chk_VisuMarqueur(rowConfigMarqueur.NUM_MARQUEUR - 1).Visible = True
                        Ctl_SchemaTache.MarqueurVisible(rowConfigMarqueur.NUM_MARQUEUR - 1) = True
                    End If
                End If
            End If
        Next j
        ' The schema preview gets the same line count so its drawing matches the layer rows.
        Ctl_SchemaTache.NbLignes = upd_Nb_Ligne_Par_Tache.Value
    End Sub


    ''' <summary>
    ''' Fills the new row before adding it, so it enters the table with its columns already set.
    ''' </summary>
    Private Sub ModeAffichage_Ajouter_Row()
        _RowModif = _oPlanning.dsModeAffichage.MODE_AFFICHAGE.InitNewRow()
        ModeAffichage_Modifier_Row()
        _oPlanning.dsModeAffichage.MODE_AFFICHAGE.AddMODE_AFFICHAGERow(_RowModif)
    End Sub
    ''' <summary>
    ''' Copies every control of the form into _RowModif, which the caller must have set, and
    ''' finishes by recording the group and resource links.
    ''' </summary>
    Private Sub ModeAffichage_Modifier_Row()
        Dim i As Integer
        Dim j As Integer

        Dim rowConfigMarqueur As dsConfigMarqueur.CONFIG_MARQUEURRow
        Dim rows() As System.Data.DataRow

        With _RowModif

            'Configuration de l'onfglet Layer
            ''==================================
            .LIB_MODE_AFFICHAGE = txt_Lib.BoxText
            .ZONE_GROUPEMENT = CStr(cbo_Donnee_Groupement.SelectedValue)
            .ZONE_GROUPEMENT_AFFICHAGE = CStr(cbo_Zone_Groupement_Affichage.SelectedValue)
            .ZONE_GROUPEMENT_TRI = CStr(cbo_Zone_Groupement_Tri.SelectedValue)
            ' The sort combos map index 0 to False and any other index to True.
            .FLAG_TRI_ASC_GROUPEMENT = CBool(IIf(cbo_Zone_Groupement_Asc.SelectedIndex = 0, False, True))

            .ZONE_PROJECTION = CStr(cbo_Donnee_Projection.SelectedValue)
            .ZONE_PROJECTION_AFFICHAGE = CStr(cbo_Zone_Projection_Affichage.SelectedValue)
            .ZONE_PROJECTION_TRI = CStr(cbo_Zone_Projection_Tri.SelectedValue)
            .FLAG_TRI_ASC_PROJECTION = CBool(IIf(cbo_Zone_Projection_Asc.SelectedIndex = 0, False, True))

            ' The time scale is stored 1-based: combo index 0 gives scale 1.
            .NUM_ECHELLE_TEMPS = cbo_Echelle_Temps.SelectedIndex + 1
            .FLAG_AFFICHE_GRILLE = chk_Affiche_Grille.Checked
            .FLAG_ECHELLE_TEMPS_CONDENSEE = chk_Echelle_Temps_Condensee.Checked
            .NB_LIGNE_PAR_TACHE = upd_Nb_Ligne_Par_Tache.Value

            'Attention: ici j'ai un probleme de chargement du combo "cbo_Donnee_Couleur_Tache"
            'voir dans la procedure "Layer_Configure_CboDonnee_Couleur_Tache()"
            'rappel: le decalage a -1 permet de passer de 0 à -1 pour obtenir la donnée vide
            .ZONE_COULEUR_TACHE = CStr(IIf(cbo_Donnee_Couleur_Tache.SelectedValue Is Nothing, -1, cbo_Donnee_Couleur_Tache.SelectedValue))
            .FLAG_ACTIVE_COULEUR_DEGRADEE = rad_Couleur_Degrade.Checked
            ' Text size is read from _tab_Taille_Texte at the combo's index, so that table must
            ' follow the combo's item order.
            .TAILLE_TEXTE = _tab_Taille_Texte(cbo_Taille_Texte.SelectedIndex)

            ' Saisie des layers
            For j = 0 To 4
                ' Record columns are 1-based (layer i, zones 1 to 3) while the form arrays are
                ' 0-based (row j, zones 0 to 2). Layers beyond the line count are blanked, so
                ' hidden rows never keep old fields.
                i = j + 1
                If (i <= upd_Nb_Ligne_Par_Tache.Value) Then
                    .ZONE_LAYER(i, 1) = _tab_key_zone_Layer(j, 0)
                    .ZONE_LAYER(i, 2) = _tab_key_zone_Layer(j, 1)
                    .ZONE_LAYER(i, 3) = _tab_key_zone_Layer(j, 2)
                    .IMPOSE_COULEUR_LAYER(i) = _tab_chk_Couleur_Layer(j).Checked
                    ' A layer color is stored only when forcing is checked; otherwise it is saved
                    ' empty.
                    If _tab_chk_Couleur_Layer(j).Checked Then
                        .ZONE_COULEUR_LAYER(i) = CStr(_tab_cbo_Couleur_Layer(j).SelectedValue)
                    Else
                        .ZONE_COULEUR_LAYER(i) = ""
                    End If
                Else
                    .ZONE_LAYER(i, 1) = ""
                    .ZONE_LAYER(i, 2) = ""
                    .ZONE_LAYER(i, 3) = ""
                    .IMPOSE_COULEUR_LAYER(i) = False
                    .ZONE_COULEUR_LAYER(i) = ""
                End If
            Next

            .FLAG_AFFICHE_ALERTE = chk_Affiche_Alerte.Checked
            .FLAG_AFFICHE_JAUGE = chk_Affiche_Jauge.Checked
            .FLAG_AFFICHE_VERROU = chk_Affiche_Verrou.Checked
            .FLAG_AFFICHE_LIENS_DIRECTS_SEULEMENT = chk_Affiche_liens_directs.Checked
            .FLAG_ACTIVE_COULEUR_TRANSITION = chk_Affiche_Couleur_Transition.Checked
            If chk_Affiche_Alerte.Checked Then
                ' The alert line is clamped to the line count again, so 4 with 3 lines stores 3.
                ' With alerts off it defaults to 1.
                .NUM_LIGNE_ALERTE = CInt(Math.Min(upd_Num_Ligne_Alerte.Value, upd_Nb_Ligne_Par_Tache.Value))
            Else
                .NUM_LIGNE_ALERTE = 1
            End If


            'Gestion des marqueurs
            '=======================

            'Suppression de l'affichage des marqueurs
            For j = 0 To 9
                ' All ten marker flags are reset first, so markers no longer eligible are saved as
                ' hidden.
                .AFFICHE_MARQUEUR(j + 1) = False
            Next j

            'Récupération des marqueurs déjà créés
            rows = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)
            ' Uses the same eligibility rule as Marqueurs_Agencer, except that the label is not
            ' tested here; each eligible marker stores its check box state.
            For j = 0 To rows.Length - 1
                rowConfigMarqueur = CType(rows(j), dsConfigMarqueur.CONFIG_MARQUEURRow)
                If rowConfigMarqueur.RowState <> DataRowState.Deleted Then
                    If rowConfigMarqueur.NUM_MARQUEUR < 6 OrElse (rowConfigMarqueur.NUM_MARQUEUR - 5) <= upd_Nb_Ligne_Par_Tache.Value Then
                        'Affecte les choix utilisateur sur les marqueurs actifs
                        .AFFICHE_MARQUEUR(rowConfigMarqueur.NUM_MARQUEUR) = _tab_chk_VisuMarqueur(rowConfigMarqueur.NUM_MARQUEUR - 1).Checked
                    End If
                End If
            Next j

            'Configuration des options diverses
            '===================================
            _RowModif.FLAG_ACTIVE_FILTRE_TEMPOREL_AVANT = chk_Rest_Avant.Checked
            _RowModif.FLAG_ACTIVE_FILTRE_TEMPOREL_APRES = chk_Rest_Apres.Checked
            _RowModif.FLAG_ACTIVE_EXCLUSION_A_PLANIFIER = chk_Active_A_Planifier.Checked
            ' For each side of the time filter, date mode stores the date with period 0 and type
            ' 1. Period mode nulls the date and stores the count and the 1-based period type. A
            ' disabled filter stores a null date, 0 and 1. The period text must convert to Short,
            ' or CShort throws.
            If chk_Rest_Avant.Checked Then
                If rad_Rest_Avant_Date.Checked Then
                    _RowModif.DATE_FILTRE_TEMPOREL_AVANT = dat_Rest_Avant.BoxDate
                    _RowModif.NB_PERIODE_AVANT = 0
                    _RowModif.TYPE_PERIODE_AVANT = 1
                Else
                    _RowModif.SetDATE_FILTRE_TEMPOREL_AVANTNull()
                    _RowModif.NB_PERIODE_AVANT = CShort(txt_Rest_Avant_Periode.BoxText)
                    _RowModif.TYPE_PERIODE_AVANT = CShort(cbo_Rest_Avant_Periode.SelectedIndex + 1)
                End If
            Else
                _RowModif.SetDATE_FILTRE_TEMPOREL_AVANTNull()
                _RowModif.NB_PERIODE_AVANT = 0
                _RowModif.TYPE_PERIODE_AVANT = 1
            End If
            If chk_Rest_Apres.Checked Then
                If rad_Rest_Apres_Date.Checked Then
                    _RowModif.DATE_FILTRE_TEMPOREL_APRES = dat_Rest_Apres.BoxDate
                    _RowModif.NB_PERIODE_APRES = 0
                    _RowModif.TYPE_PERIODE_APRES = 1
                Else
                    _RowModif.SetDATE_FILTRE_TEMPOREL_APRESNull()
                    _RowModif.NB_PERIODE_APRES = CShort(txt_Rest_Apres_Periode.BoxText)
                    _RowModif.TYPE_PERIODE_APRES = CShort(cbo_Rest_Apres_Periode.SelectedIndex + 1)
                End If
            Else
                _RowModif.SetDATE_FILTRE_TEMPOREL_APRESNull()
                _RowModif.NB_PERIODE_APRES = 0
                _RowModif.TYPE_PERIODE_APRES = 1
            End If

            'Configuration des echelles
            '===========================
            _RowModif.COEFF_ECHELLE_1 = trk_Zoom_1.Value
            ' The scale 1 coefficient comes from its track bar, and scales 2 to 5 come from
            ' _tabCoeff at indices 2 to 5; their zoom ratios come from track bars.
            _RowModif.COEFF_ECHELLE_2 = CInt(_tabCoeff(2))
            _RowModif.COEFF_ECHELLE_3 = CInt(_tabCoeff(3))
            _RowModif.COEFF_ECHELLE_4 = CInt(_tabCoeff(4))
            _RowModif.COEFF_ECHELLE_5 = CInt(_tabCoeff(5))

            _RowModif.RAPPORT_ZOOM_ECHELLE_2 = trk_Zoom_2.Value
            _RowModif.RAPPORT_ZOOM_ECHELLE_3 = trk_Zoom_3.Value
            _RowModif.RAPPORT_ZOOM_ECHELLE_4 = trk_Zoom_4.Value
            _RowModif.RAPPORT_ZOOM_ECHELLE_5 = trk_Zoom_5.Value

            'Configuration de la couleur d'Inactivites
            '===========================================
            _RowModif.COULEUR_ZONES_INACTIVITE = txt_Couleur_Inactivite.BoxRoBackColor.ToArgb
            ' The inactivity color is saved as the ARGB integer of the sample box's back color;
            ' the gradient flag follows the radio button.
            If rdo_Couleur_Degrade_Inactivite.Checked Then
                _RowModif.FLAG_COULEUR_ZONES_INACTIVITE_DEGRADEE = True
            Else
                _RowModif.FLAG_COULEUR_ZONES_INACTIVITE_DEGRADEE = False
            End If


            ' Every link row is keyed on _RowModif.ID_MODE_AFFICHAGE, so the row must be in place
            ' before this runs.
            ModeAffichage_Ressource_Modifier()

        End With

    End Sub
    ''' <summary>
    ''' Turns the difference between the load-time selections (the _Origine lists) and the tree
    ''' view's current selections into link-row adds and deletes. Only one scope is kept: the option
    ''' checked in the tree decides which one, and all original links of the other scope are
    ''' deleted.
    ''' </summary>
    Private Sub ModeAffichage_Ressource_Modifier()

        'sauvegarde des modifs: groupes et ressources
        Dim StrCode As String

        If tvw_Ressource.opt_GroupeRessource.Checked Then
            '-----------------------------------------------------------------------
            '                                Groupes
            '-----------------------------------------------------------------------
            For Each StrCode In _Groupe_SelectedList_Origine
                ' Groups dropped from the selection lose their link row.
                If tvw_Ressource.Groupe_SelectedList.Contains(StrCode) = False Then
                    ModeAffichage_Ressource_Row_Delete(ePorteeRessource.GROUPE, StrCode)
                End If
            Next
            For Each StrCode In tvw_Ressource.Groupe_SelectedList
                ' Groups new to the selection are added. In creation or duplication mode, every
                ' selected group is added, even one already in the original list.
                If _Groupe_SelectedList_Origine.Contains(StrCode) = False OrElse (_ModeSaisie = eModeSaisie.Duplication Or _ModeSaisie = eModeSaisie.Creation) Then
                    ModeAffichage_Ressource_Row_Add(ePorteeRessource.GROUPE, StrCode)
                End If
            Next

            '-----------------------------------------------------------------------
            '                                Ressources
            '-----------------------------------------------------------------------
            For Each StrCode In _Ressource_SelectedList_Origine
                ' In group scope, every original resource link is removed.
                ModeAffichage_Ressource_Row_Delete(ePorteeRessource.RESSOURCE, StrCode)
            Next

        ElseIf tvw_Ressource.opt_Ressource.Checked Then
            '-----------------------------------------------------------------------
            '                                Ressources
            '-----------------------------------------------------------------------
            For Each StrCode In _Ressource_SelectedList_Origine
                ' Resource scope mirrors the group case: removed resources are deleted, new ones
                ' are added, and all original group links are dropped.
                If tvw_Ressource.Ressource_SelectedList.Contains(StrCode) = False Then
                    ModeAffichage_Ressource_Row_Delete(ePorteeRessource.RESSOURCE, StrCode)
                End If
            Next
            For Each StrCode In tvw_Ressource.Ressource_SelectedList
                If _Ressource_SelectedList_Origine.Contains(StrCode) = False OrElse (_ModeSaisie = eModeSaisie.Duplication Or _ModeSaisie = eModeSaisie.Creation) Then
                    ModeAffichage_Ressource_Row_Add(ePorteeRessource.RESSOURCE, StrCode)
                End If
            Next
            '-----------------------------------------------------------------------
            '                                Groupes
            '-----------------------------------------------------------------------
            For Each StrCode In _Groupe_SelectedList_Origine
                ModeAffichage_Ressource_Row_Delete(ePorteeRessource.GROUPE, StrCode)
            Next

        Else
            '-----------------------------------------------------------------------
            '                                Aucune ressource sélectionnée
            '-----------------------------------------------------------------------
            '                          Groupes
            '-----------------------------------------------------------------------
            For Each StrCode In _Groupe_SelectedList_Origine
                ' With neither option checked, all original links of both scopes are removed,
                ' leaving the record with none.
                ModeAffichage_Ressource_Row_Delete(ePorteeRessource.GROUPE, StrCode)
            Next

            '-----------------------------------------------------------------------
            '                          Ressources
            '-----------------------------------------------------------------------
            For Each StrCode In _Ressource_SelectedList_Origine
                ModeAffichage_Ressource_Row_Delete(ePorteeRessource.RESSOURCE, StrCode)
            Next

        End If

    End Sub
    Private Sub ModeAffichage_Ressource_Row_Add(ByVal p_Portee As ePorteeRessource, ByVal p_Code As String)
        'Ajoute un enregistrement
        Dim Row As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow

        ' Builds a link row for the current record from scope and code, then adds it to the table.
        Row = _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.InitNewRow(_RowModif.ID_MODE_AFFICHAGE, p_Portee, p_Code)
        _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.AddMODE_AFFICHAGE_RESSOURCERow(Row)
    End Sub
    Private Sub ModeAffichage_Ressource_Row_Delete(ByVal p_Portee As ePorteeRessource, ByVal p_Code As String)
        'Supprime l'enregistrement correspondant à la clé.
        'Si l'enregistrement n'existe pas -> aucun traitement résultant sans erreur.
        Dim Row As dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow

        ' Finds the row by the composite key of record ID, scope as Short, and code.
        ' DataRow.Delete removes an added row outright or marks an existing one as deleted for the
        ' next update.
        Row = _oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.FindByID_MODE_AFFICHAGETYPE_GROUPE_OU_RESSOURCECOD_GROUPE_OU_RESSOURCE(_RowModif.ID_MODE_AFFICHAGE, CShort(p_Portee), p_Code)
        If Row IsNot Nothing Then
            Row.Delete()
        End If
    End Sub

    'Zoom temporel
End Class
