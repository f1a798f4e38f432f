' Validates the display-mode detail form and fills its combo boxes with data.
' Combos_Charger_Donnees fills the grouping, projection, task-colour and five layer-colour lists
' from the planning's entities and, for DPPLANV2 plannings, from operations, work units and
' technical elements. The Tri and Affichage zone combos for grouping and projection are then
' rebuilt from the value selected in those lists, using the labels that Combos_Lire_Label_zones
' resolves, so the main lists must be bound first. _CombosCharges is cleared while any list is
' rebuilt and set again once binding is done. Two helpers append node and field rows to
' _ds_ListeChamp.
Partial Public Class frmDetailModeAffichage
    Inherits DirectPlanning.WinLayer.frmDetailRoot

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first that fails: it shows a localized
    ''' error, puts focus on the offending control and returns False. True is returned only when
    ''' every check passes.
    ''' </summary>
    Private Function Formulaire_Saisie_Valider() As Boolean

        Dim l_Message As String


        ' The trimmed text is written back into the box, so the uniqueness check below and
        ' anything that later reads the box both see the label without surrounding spaces.
        Me.txt_Lib.BoxText = Trim(Me.txt_Lib.BoxText)

        ' Vérification obligatoire : le libellé.
        If Me.txt_Lib.BoxText.Length = 0 Then
            l_Message = _oLocal.GetText(My.Resources.ID_RES, "_#1736", "Le champ '%1' doit être saisi.", Me.txt_Lib.LabelText)
            MessageBox.Show(Me, l_Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txt_Lib.Focus()
            Formulaire_Saisie_Valider = False
            Exit Function
        End If

        ' ExistsLibelle receives the id of the record being edited, or 0 in creation mode,
        ' together with the trimmed label.
        Dim l_id_mode_affichage As Integer
        If _ModeSaisie = eModeSaisie.Creation Then
            l_id_mode_affichage = 0
        Else
            l_id_mode_affichage = _RowModif.ID_MODE_AFFICHAGE
        End If

        If _oPlanning.dsModeAffichage.MODE_AFFICHAGE.ExistsLibelle(Me.txt_Lib.BoxText, l_id_mode_affichage) = True Then
            l_Message = _oLocal.GetText(My.Resources.ID_RES, "_#1737", "Le libellé '%1' existe déjà.", Me.txt_Lib.BoxText)
            MessageBox.Show(Me, l_Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txt_Lib.Focus()
            Formulaire_Saisie_Valider = False
            Exit Function
        End If

        ' Groupement et Projection identiques.
        If Me.cbo_Donnee_Groupement.SelectedValue = Me.cbo_Donnee_Projection.SelectedValue Then
            l_Message = _oLocal.GetText(My.Resources.ID_RES, "_#1738", "Le groupement et la projection ne peuvent pas être identiques")
            MessageBox.Show(Me, l_Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.cbo_Donnee_Projection.Focus()
            Formulaire_Saisie_Valider = False
            Exit Function
        End If

        ' Groupement par ressource et Projection par groupe de ressource.
        Dim l_ZoneDonnee_Groupement As New claStrDonnee(CStr(Me.cbo_Donnee_Groupement.SelectedValue))
        Dim l_ZoneDonnee_Projection As New claStrDonnee(CStr(Me.cbo_Donnee_Projection.SelectedValue))
        If l_ZoneDonnee_Groupement.TypeDonnee = "RESSOURCE" AndAlso l_ZoneDonnee_Projection.TypeDonnee = "GROUPE_RESSOURCE" Then
            l_Message = _oLocal.GetText(My.Resources.ID_RES, "_#1739", "La projection par Groupe de ressource n'est pas compatible avec un groupement par Ressource")
            MessageBox.Show(Me, l_Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.cbo_Donnee_Projection.Focus()
            Formulaire_Saisie_Valider = False
            Exit Function
        End If

        ' Date obligatoire pour restriction avant.
        If Me.chk_Rest_Avant.Checked = True AndAlso Me.rad_Rest_Avant_Date.Checked = True AndAlso Me.dat_Rest_Avant.IsNullDate = True Then
            l_Message = _oLocal.GetText(My.Resources.ID_RES, "_#1572", "Le champ '%1' doit être saisi", Me.dat_Rest_Avant.LabelText)
            MessageBox.Show(Me, l_Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.dat_Rest_Avant.Focus()
            Formulaire_Saisie_Valider = False
            Exit Function
        End If

        ' Date obligatoire pour restriction après.
        If Me.chk_Rest_Apres.Checked = True AndAlso Me.rad_Rest_Apres_Date.Checked = True AndAlso Me.dat_Rest_Apres.IsNullDate = True Then
            l_Message = _oLocal.GetText(My.Resources.ID_RES, "_#1736", "Le champ '%1' doit être saisi.", Me.dat_Rest_Apres.LabelText)
            MessageBox.Show(Me, l_Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.dat_Rest_Apres.Focus()
            Formulaire_Saisie_Valider = False
            Exit Function
        End If

        ' Période de restriction.
        If Me.chk_Rest_Avant.Checked = True AndAlso Me.chk_Rest_Apres.Checked = True AndAlso _
                Me.rad_Rest_Avant_Date.Checked = True AndAlso Me.rad_Rest_Apres_Date.Checked = True AndAlso _
                Me.dat_Rest_Avant.BoxDate > Me.dat_Rest_Apres.BoxDate Then
            l_Message = _oLocal.GetText(My.Resources.ID_RES, "_#1740", "Les dates de restrictions ne définissent pas une période valide", Me.dat_Rest_Apres.LabelText)
            MessageBox.Show(Me, l_Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.chk_Rest_Avant.Focus()
            Formulaire_Saisie_Valider = False
            Exit Function
        End If

        Return True

    End Function

    ''' <summary>
    ''' Puts the five zoom trackbars back to fixed starting positions. Each value must lie between
    ''' that TrackBar's Minimum and Maximum, otherwise the setter raises
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub f_Initialiser_Coefficients()

        Me.trk_Zoom_1.Value = 22
        Me.trk_Zoom_2.Value = 2
        Me.trk_Zoom_3.Value = 3
        Me.trk_Zoom_4.Value = 2
        Me.trk_Zoom_5.Value = 2

    End Sub

    ''' <summary>
    ''' Builds a "COD" zone of type GROUPE_RESSOURCE for the given number, shown with the caller's
    ''' label. The resource, entity and technical-element builders below follow the same pattern
    ''' with their own type name.
    ''' </summary>
    Private Function Combos_NewZone_Groupe_Ressource(ByVal p_Num_Ressource As Integer, ByVal p_Label As String) As claZoneDonnee
        Dim l_ZoneDonnee As New claZoneDonnee("COD", "GROUPE_RESSOURCE", p_Num_Ressource, Nothing, p_Label)
        Return l_ZoneDonnee
    End Function

    Private Function Combos_NewZone_Ressource(ByVal p_Num_Ressource As Integer, ByVal p_Label As String) As claZoneDonnee
        Dim l_ZoneDonnee As New claZoneDonnee("COD", "RESSOURCE", p_Num_Ressource, Nothing, p_Label)
        Return l_ZoneDonnee
    End Function

    ''' <summary>
    ''' The entry is built through a claStrDonnee of type UNITE_OEUVRE, and its caption comes from
    ''' the localized resource text.
    ''' </summary>
    Private Function Combos_NewZone_UniteOeuvre(ByVal p_Num_Ressource As Integer, ByVal p_Label As String) As claZoneDonnee
        Dim l_ZoneDonnee As New claZoneDonnee(New claStrDonnee("UNITE_OEUVRE", _
                                                       Nothing, _
                                                       _oLocal.GetText(My.Resources.ID_RES, "_#1382", "Unité d'œuvre")))
        Return l_ZoneDonnee
    End Function

    ''' <summary>
    ''' Same construction as the work-unit entry, with type OPERATION and its own localized caption.
    ''' </summary>
    Private Function Combos_NewZone_Operation(ByVal p_Num_Ressource As Integer, ByVal p_Label As String) As claZoneDonnee
        Dim l_ZoneDonnee As New claZoneDonnee(New claStrDonnee("OPERATION", _
                                                       Nothing, _
                                                       _oLocal.GetText(My.Resources.ID_RES, "_#1328", "Opération")))
        Return l_ZoneDonnee
    End Function

    Private Function Combos_NewZone_Entite(ByVal p_Num_Entite As Integer, ByVal p_Label As String) As claZoneDonnee
        Dim l_ZoneDonnee As New claZoneDonnee("COD", "ENTITE", p_Num_Entite, Nothing, p_Label)
        Return l_ZoneDonnee
    End Function

    Private Function Combos_NewZone_Element_Technique(ByVal p_Num_Element_Technique As Integer, ByVal p_Label As String) As claZoneDonnee
        Dim l_ZoneDonnee As New claZoneDonnee("COD", "ELEMENT_TECHNIQUE", p_Num_Element_Technique, Nothing, p_Label)
        Return l_ZoneDonnee
    End Function

    ''' <summary>
    ''' Rebuilds every data-choice list from scratch. The order is: section, machine, one entry per
    ''' live entity row, then for DPPLANV2 the work unit, the operation and the technical elements.
    ''' Each list receives its own new claZoneDonnee instance for each entry.
    ''' </summary>
    Private Sub Combos_Charger_Donnees()

        Dim l_Label_Section As String
        Dim l_Label_Machine As String
        Dim l_Row_ConfigEntite As dsConfigEntite.CONFIG_ENTITERow
        Dim l_Row_ConfigElementTechnique As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow
        Dim n As Integer

        ' Stays False until the last line, so a failure part-way through leaves the flag cleared.
        _CombosCharges = False

        ' The combos are detached before their lists are cleared and reattached at the end.
        ' ArrayList raises no change notifications, and ListControl ignores being given the same
        ' DataSource again, so detaching first is what makes the rebinding take effect.
        Me.cbo_Donnee_Groupement.DataSource = Nothing
        Me.cbo_Donnee_Projection.DataSource = Nothing
        Me.cbo_Donnee_Couleur_Tache.DataSource = Nothing
        _tab_source_Groupement.Clear()
        _tab_source_Projection.Clear()
        _tab_source_Couleur_Tache.Clear()

        ' The five layer lists are replaced with new ArrayLists rather than cleared, then bound to
        ' the five combos in _tab_cbo_Couleur_Layer with the same index.
        For n = 0 To 4
            _tab_source_Couleur_Layer(n) = New ArrayList
        Next
        ' Outside DPPLANV2 the section caption is read from the system register, in DPPLANV2 it is
        ' fixed localized text. The machine caption below is resolved the same way.
        If _oPlanning.Type_Planning <> eTypePlanning.DPPLANV2 Then
            l_Label_Section = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, _
                                                                              eSousChapitreSysRegistre_General.Ressource_Libelle, _
                                                                              eCleSysRegistre_Ressource.Groupe_Ressource_11))
        Else
            l_Label_Section = _oBag.Local.GetText(My.Resources.ID_RES, "_#0196", "Section")
        End If
        If _oPlanning.Type_Planning <> eTypePlanning.DPPLANV2 Then
            l_Label_Machine = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, _
                                                                              eSousChapitreSysRegistre_General.Ressource_Libelle, _
                                                                              eCleSysRegistre_Ressource.Ressource_14))
        Else
            l_Label_Machine = _oBag.Local.GetText(My.Resources.ID_RES, "_#1327", "Machine")
        End If

        ' Section and machine are both created with number 1 and are added to every list, so they
        ' always head each combo.
        _tab_source_Groupement.Add(Combos_NewZone_Groupe_Ressource(1, l_Label_Section))
        _tab_source_Projection.Add(Combos_NewZone_Groupe_Ressource(1, l_Label_Section))
        _tab_source_Couleur_Tache.Add(Combos_NewZone_Groupe_Ressource(1, l_Label_Section))
        For n = 0 To 4
            _tab_source_Couleur_Layer(n).Add(Combos_NewZone_Groupe_Ressource(1, l_Label_Section))
        Next

        _tab_source_Groupement.Add(Combos_NewZone_Ressource(1, l_Label_Machine))
        _tab_source_Projection.Add(Combos_NewZone_Ressource(1, l_Label_Machine))
        _tab_source_Couleur_Tache.Add(Combos_NewZone_Ressource(1, l_Label_Machine))
        For n = 0 To 4
            _tab_source_Couleur_Layer(n).Add(Combos_NewZone_Ressource(1, l_Label_Machine))
        Next

        ' Entite
        For Each l_Row_ConfigEntite In _oPlanning.dsConfigEntite.CONFIG_ENTITE.Rows
            ' Rows marked Deleted are skipped, because reading their columns would raise
            ' DeletedRowInaccessibleException.
            If l_Row_ConfigEntite.RowState = DataRowState.Deleted Then Continue For

            _tab_source_Groupement.Add(Combos_NewZone_Entite(l_Row_ConfigEntite.NUM_ENTITE, l_Row_ConfigEntite.LABEL_ENTITE))
            _tab_source_Projection.Add(Combos_NewZone_Entite(l_Row_ConfigEntite.NUM_ENTITE, l_Row_ConfigEntite.LABEL_ENTITE))
            _tab_source_Couleur_Tache.Add(Combos_NewZone_Entite(l_Row_ConfigEntite.NUM_ENTITE, l_Row_ConfigEntite.LABEL_ENTITE))
            For n = 0 To 4
                _tab_source_Couleur_Layer(n).Add(Combos_NewZone_Entite(l_Row_ConfigEntite.NUM_ENTITE, l_Row_ConfigEntite.LABEL_ENTITE))
            Next
        Next

        If _oPlanning.Type_Planning = eTypePlanning.DPPLANV2 Then

            ' Unité d'oeuvre
            If _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Rows.Count > 0 Then
                _tab_source_Couleur_Tache.Add(Combos_NewZone_UniteOeuvre(Nothing, ""))
                For n = 0 To 4
                    _tab_source_Couleur_Layer(n).Add(Combos_NewZone_UniteOeuvre(Nothing, ""))
                Next
            End If


            ' Opération
            If _oPlanning.dsActivite.ACTIVITE.Rows.Count > 0 Then

                _tab_source_Couleur_Tache.Add(Combos_NewZone_Operation(Nothing, ""))
                _tab_source_Groupement.Add(Combos_NewZone_Operation(Nothing, ""))
                _tab_source_Projection.Add(Combos_NewZone_Operation(Nothing, ""))
                For n = 0 To 4
                    _tab_source_Couleur_Layer(n).Add(Combos_NewZone_Operation(Nothing, ""))
                Next

            End If

        End If

        ' Element technique
        If _oPlanning.Type_Planning = eTypePlanning.DPPLANV2 Then

            ' Each live technical-element row adds an entry to every list, after the entities and
            ' the DPPLANV2 entries above.
            For Each l_Row_ConfigElementTechnique In _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.Rows
                If l_Row_ConfigElementTechnique.RowState = DataRowState.Deleted Then Continue For

                _tab_source_Groupement.Add(Combos_NewZone_Element_Technique(l_Row_ConfigElementTechnique.NUM_ELEMENT_TECHNIQUE, l_Row_ConfigElementTechnique.LABEL_ELEMENT_TECHNIQUE))
                _tab_source_Projection.Add(Combos_NewZone_Element_Technique(l_Row_ConfigElementTechnique.NUM_ELEMENT_TECHNIQUE, l_Row_ConfigElementTechnique.LABEL_ELEMENT_TECHNIQUE))
                _tab_source_Couleur_Tache.Add(Combos_NewZone_Element_Technique(l_Row_ConfigElementTechnique.NUM_ELEMENT_TECHNIQUE, l_Row_ConfigElementTechnique.LABEL_ELEMENT_TECHNIQUE))
                For n = 0 To 4
                    _tab_source_Couleur_Layer(n).Add(Combos_NewZone_Element_Technique(l_Row_ConfigElementTechnique.NUM_ELEMENT_TECHNIQUE, l_Row_ConfigElementTechnique.LABEL_ELEMENT_TECHNIQUE))
                Next
            Next
        End If


        ' Association
        Me.cbo_Donnee_Groupement.DataSource = _tab_source_Groupement
        Me.cbo_Donnee_Projection.DataSource = _tab_source_Projection
        Me.cbo_Donnee_Couleur_Tache.DataSource = _tab_source_Couleur_Tache
        ' DisplayMember and ValueMember come from claStrDonnee. SelectedValue is therefore the
        ' string that the validation and zone-loading code parse back into a claStrDonnee or
        ' claZoneDonnee.
        Me.cbo_Donnee_Groupement.DisplayMember = claStrDonnee.DisplayMember
        Me.cbo_Donnee_Groupement.ValueMember = claStrDonnee.ValueMember
        Me.cbo_Donnee_Projection.DisplayMember = claStrDonnee.DisplayMember
        Me.cbo_Donnee_Projection.ValueMember = claStrDonnee.ValueMember
        Me.cbo_Donnee_Couleur_Tache.DisplayMember = claStrDonnee.DisplayMember
        Me.cbo_Donnee_Couleur_Tache.ValueMember = claStrDonnee.ValueMember


        For n = 0 To 4
            _tab_cbo_Couleur_Layer(n).DataSource = _tab_source_Couleur_Layer(n)
            _tab_cbo_Couleur_Layer(n).DisplayMember = claStrDonnee.DisplayMember
            _tab_cbo_Couleur_Layer(n).ValueMember = claStrDonnee.ValueMember
        Next

        _CombosCharges = True

    End Sub

    ''' <summary>
    ''' Returns, through the ByRef arguments, the captions for the code and label fields of a data
    ''' type. GROUPE_RESSOURCE and RESSOURCE use localized text in DPPLANV2 and register values
    ''' otherwise. ENTITE and ELEMENT_TECHNIQUE read the configuration row matching NumDonnee.
    ''' </summary>
    Private Sub Combos_Lire_Label_zones(ByVal p_ZoneDonnee As claZoneDonnee, _
                                        ByRef p_Label_Cod As String, _
                                        ByRef p_Label_Lib As String)

        Dim l_Row_ConfigEntite As dsConfigEntite.CONFIG_ENTITERow
        Dim l_Row_ConfigElementTechnique As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow

        Select Case p_ZoneDonnee.TypeDonnee
            Case "GROUPE_RESSOURCE"

                If _oPlanning.Type_Planning = eTypePlanning.DPPLANV2 Then
                    p_Label_Cod = _oBag.Local.GetText(My.Resources.ID_RES, "_#0197", "Code section")
                    p_Label_Lib = _oBag.Local.GetText(My.Resources.ID_RES, "_#0198", "Libellé section")
                Else
                    p_Label_Cod = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, _
                                                                                   eSousChapitreSysRegistre_General.Ressource_Libelle, _
                                                                                   eCleSysRegistre_Ressource.Label_Groupe_Ressource_Cod))
                    p_Label_Lib = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, _
                                                                                   eSousChapitreSysRegistre_General.Ressource_Libelle, _
                                                                                   eCleSysRegistre_Ressource.Label_Groupe_Ressource_Lib))
                End If

            Case "RESSOURCE"
                If _oPlanning.Type_Planning = eTypePlanning.DPPLANV2 Then
                    p_Label_Cod = _oBag.Local.GetText(My.Resources.ID_RES, "_#1741", "Code machine")
                    p_Label_Lib = _oBag.Local.GetText(My.Resources.ID_RES, "_#1742", "Libellé machine")
                Else
                    p_Label_Cod = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, _
                                                                                    eSousChapitreSysRegistre_General.Ressource_Libelle, _
                                                                                    eCleSysRegistre_Ressource.Label_Ressource_Cod))
                    p_Label_Lib = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, _
                                                                                  eSousChapitreSysRegistre_General.Ressource_Libelle, _
                                                                                  eCleSysRegistre_Ressource.Label_Ressource_Lib))
                End If

            Case "ENTITE"
                ' NumDonnee is converted with CShort, which raises OverflowException above 32767.
                ' The entity number must exist in CONFIG_ENTITE, since the returned row is
                ' dereferenced at once. The same holds for technical elements below.
                l_Row_ConfigEntite = _oPlanning.dsConfigEntite.CONFIG_ENTITE.FindByNUM_ENTITE(CShort(p_ZoneDonnee.NumDonnee))
                p_Label_Cod = l_Row_ConfigEntite.LABEL_COD_ENTITE
                p_Label_Lib = l_Row_ConfigEntite.LABEL_LIB_ENTITE
            Case "ELEMENT_TECHNIQUE"
                l_Row_ConfigElementTechnique = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUE(CShort(p_ZoneDonnee.NumDonnee))
                p_Label_Cod = l_Row_ConfigElementTechnique.LABEL_COD_ELEMENT_TECHNIQUE
                p_Label_Lib = l_Row_ConfigElementTechnique.LABEL_LIB_ELEMENT_TECHNIQUE

            ' Outside DPPLANV2 nothing is assigned here, so the arguments keep the values the
            ' caller passed in. Both callers pass empty strings.
            Case "OPERATION", "ACTIVITE"
                If _oPlanning.Type_Planning = eTypePlanning.DPPLANV2 Then
                    p_Label_Cod = _oBag.Local.GetText(My.Resources.ID_RES, "_#1743", "Code opération")
                    p_Label_Lib = _oBag.Local.GetText(My.Resources.ID_RES, "_#1744", "Libellé opération")
                End If

            ' Any unrecognised type yields empty captions for both fields.
            Case Else
                p_Label_Cod = ""
                p_Label_Lib = ""

        End Select


    End Sub

    ''' <summary>
    ''' Rebuilds the grouping Tri list (optional ORDRE, then COD, then LIB) and the Affichage list
    ''' (COD, LIB) for the data type selected in cbo_Donnee_Groupement. It then restores the
    ''' previously selected positions where they still fit.
    ''' </summary>
    Private Sub Combos_Charger_Zones_Groupement()
        Dim l_Label_COD As String = ""
        Dim l_Label_LIB As String = ""
        Dim l_Label_ORDRE As String = ""
        Dim l_Index_Tri As Integer
        Dim l_Index_Affichage As Integer
        Dim l_ZoneDonnee As claZoneDonnee
        Dim l_ZoneDonneeTemp As claZoneDonnee

        _CombosCharges = False

        ' The indexes are saved before the sources are detached, because detaching resets the
        ' selection.
        l_Index_Tri = Me.cbo_Zone_Groupement_Tri.SelectedIndex
        l_Index_Affichage = Me.cbo_Zone_Groupement_Affichage.SelectedIndex

        Me.cbo_Zone_Groupement_Tri.DataSource = Nothing
        Me.cbo_Zone_Groupement_Affichage.DataSource = Nothing
        _tab_source_Groupement_Tri.Clear()
        _tab_source_Groupement_Affichage.Clear()

        ' G1 - B - Init label des champs.
        l_ZoneDonnee = New claZoneDonnee(Me.cbo_Donnee_Groupement.SelectedValue.ToString())
        Combos_Lire_Label_zones(l_ZoneDonnee, l_Label_COD, l_Label_LIB)

        ' Gestion de l'affichage du libellé ordre et ajout des champs ordre.
        Select Case l_ZoneDonnee.TypeDonnee
            ' ORDRE is offered for sorting only for these four types, and it always comes first.
            ' For ENTITE, COD sits at index 0 of the Tri list instead of 1.
            Case "GROUPE_RESSOURCE", "RESSOURCE", "OPERATION", "ELEMENT_TECHNIQUE"
                l_Label_ORDRE = _oLocal.GetText(My.Resources.ID_RES, "_#1745", "Numéro d'ordre")
                l_ZoneDonneeTemp = New claZoneDonnee("ORDRE", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_ORDRE)
                _tab_source_Groupement_Tri.Add(l_ZoneDonneeTemp)
            Case Else
        End Select

        ' Ajout des champs code.
        l_ZoneDonneeTemp = New claZoneDonnee("COD", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_COD)
        _tab_source_Groupement_Tri.Add(l_ZoneDonneeTemp)
        l_ZoneDonneeTemp = New claZoneDonnee("COD", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_COD)
        _tab_source_Groupement_Affichage.Add(l_ZoneDonneeTemp)


        ' Ajout des champs libellé.
        l_ZoneDonneeTemp = New claZoneDonnee("LIB", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_LIB)
        _tab_source_Groupement_Tri.Add(l_ZoneDonneeTemp)
        l_ZoneDonneeTemp = New claZoneDonnee("LIB", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_LIB)
        _tab_source_Groupement_Affichage.Add(l_ZoneDonneeTemp)

        Me.cbo_Zone_Groupement_Tri.DataSource = _tab_source_Groupement_Tri
        Me.cbo_Zone_Groupement_Affichage.DataSource = _tab_source_Groupement_Affichage
        Me.cbo_Zone_Groupement_Tri.DisplayMember = claZoneDonnee.DisplayMember
        Me.cbo_Zone_Groupement_Tri.ValueMember = claZoneDonnee.ValueMember
        Me.cbo_Zone_Groupement_Affichage.DisplayMember = claZoneDonnee.DisplayMember
        Me.cbo_Zone_Groupement_Affichage.ValueMember = claZoneDonnee.ValueMember
        ' The position is restored, not the field. For example, index 1 is COD for RESSOURCE
        ' (ORDRE, COD, LIB) but LIB for ENTITE (COD, LIB). Index 2 on an ENTITE list exceeds Count
        ' - 1 = 1 and falls back to 0. A saved -1 passes the test and leaves the combo without a
        ' selection.
        If l_Index_Tri <= Me.cbo_Zone_Groupement_Tri.Items.Count - 1 Then
            Me.cbo_Zone_Groupement_Tri.SelectedIndex = l_Index_Tri
        Else
            Me.cbo_Zone_Groupement_Tri.SelectedIndex = 0
        End If
        If l_Index_Affichage <= Me.cbo_Zone_Groupement_Affichage.Items.Count - 1 Then
            Me.cbo_Zone_Groupement_Affichage.SelectedIndex = l_Index_Affichage
        Else
            Me.cbo_Zone_Groupement_Affichage.SelectedIndex = 0
        End If

        _CombosCharges = True


    End Sub

    ''' <summary>
    ''' Same construction as for grouping, applied to the projection combos, except that ORDRE is
    ''' offered only for GROUPE_RESSOURCE and RESSOURCE.
    ''' </summary>
    Private Sub Combos_Charger_Zones_Projection()

        Dim l_Label_COD As String = ""
        Dim l_Label_LIB As String = ""
        Dim l_Label_ORDRE As String = ""
        Dim l_Index_Tri As Integer
        Dim l_Index_Affichage As Integer
        Dim l_ZoneDonnee As claZoneDonnee
        Dim l_ZoneDonneeTemp As claZoneDonnee

        _CombosCharges = False

        l_Index_Tri = Me.cbo_Zone_Projection_Tri.SelectedIndex
        l_Index_Affichage = Me.cbo_Zone_Projection_Affichage.SelectedIndex

        Me.cbo_Zone_Projection_Tri.DataSource = Nothing
        Me.cbo_Zone_Projection_Affichage.DataSource = Nothing
        _tab_source_Projection_Tri.Clear()
        _tab_source_Projection_Affichage.Clear()

        ' G1 - B - Init label des champs.
        If Me.cbo_Donnee_Projection.SelectedValue Is Nothing Then
            For Each l_ZoneDonneeTemp In Me.cbo_Donnee_Projection.Items
                If l_ZoneDonneeTemp.ColonneDonnee = _RowModif.ZONE_PROJECTION Then
                    Me.cbo_Donnee_Projection.SelectedItem = l_ZoneDonneeTemp
                    Exit For
                End If
            Next
        End If
        l_ZoneDonnee = New claZoneDonnee(Me.cbo_Donnee_Projection.SelectedValue.ToString())
        Combos_Lire_Label_zones(l_ZoneDonnee, l_Label_COD, l_Label_LIB)

        ' Gestion de l'affichage du libellé ordre.
        Select Case l_ZoneDonnee.TypeDonnee
            Case "GROUPE_RESSOURCE", "RESSOURCE"
                l_Label_ORDRE = _oLocal.GetText(My.Resources.ID_RES, "_#1745", "Numéro d'ordre")
                l_ZoneDonneeTemp = New claZoneDonnee("ORDRE", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_ORDRE)
                _tab_source_Projection_Tri.Add(l_ZoneDonneeTemp)
            Case Else
        End Select

        l_ZoneDonneeTemp = New claZoneDonnee("COD", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_COD)
        _tab_source_Projection_Tri.Add(l_ZoneDonneeTemp)
        l_ZoneDonneeTemp = New claZoneDonnee("COD", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_COD)
        _tab_source_Projection_Affichage.Add(l_ZoneDonneeTemp)

        l_ZoneDonneeTemp = New claZoneDonnee("LIB", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_LIB)
        _tab_source_Projection_Tri.Add(l_ZoneDonneeTemp)
        l_ZoneDonneeTemp = New claZoneDonnee("LIB", l_ZoneDonnee.TypeDonnee, l_ZoneDonnee.NumDonnee, Nothing, l_Label_LIB)
        _tab_source_Projection_Affichage.Add(l_ZoneDonneeTemp)

        Me.cbo_Zone_Projection_Tri.DataSource = _tab_source_Projection_Tri
        Me.cbo_Zone_Projection_Affichage.DataSource = _tab_source_Projection_Affichage
        Me.cbo_Zone_Projection_Tri.DisplayMember = claZoneDonnee.DisplayMember
        Me.cbo_Zone_Projection_Tri.ValueMember = claZoneDonnee.ValueMember
        Me.cbo_Zone_Projection_Affichage.DisplayMember = claZoneDonnee.DisplayMember
        Me.cbo_Zone_Projection_Affichage.ValueMember = claZoneDonnee.ValueMember
        ' Same positional restore as for grouping, with the same fallback to index 0 when the old
        ' index no longer exists.
        If l_Index_Tri <= Me.cbo_Zone_Projection_Tri.Items.Count - 1 Then
            Me.cbo_Zone_Projection_Tri.SelectedIndex = l_Index_Tri
        Else
            Me.cbo_Zone_Projection_Tri.SelectedIndex = 0
        End If
        If l_Index_Affichage <= Me.cbo_Zone_Projection_Affichage.Items.Count - 1 Then
            Me.cbo_Zone_Projection_Affichage.SelectedIndex = l_Index_Affichage
        Else
            Me.cbo_Zone_Projection_Affichage.SelectedIndex = 0
        End If

        _CombosCharges = True

    End Sub

    ''' <summary>
    ''' When a Tri combo is on an ORDRE zone, its direction combo is forced to its second entry and
    ''' disabled. For other zones the direction combo is re-enabled, except in Consultation mode,
    ''' where its Enabled state is left unchanged.
    ''' </summary>
    Private Sub Combos_Tri_Agencer()

        Dim l_ZoneDonnee As claZoneDonnee

        ' Unlike the projection check below, there is no Nothing test here, so the grouping Tri
        ' combo must have a selected item.
        l_ZoneDonnee = CType(Me.cbo_Zone_Groupement_Tri.SelectedItem, claZoneDonnee)
        If l_ZoneDonnee.Prefixe = "ORDRE" Then
            Me.cbo_Zone_Groupement_Asc.Enabled = False
            Me.cbo_Zone_Groupement_Asc.SelectedIndex = 1
        Else
            If _ModeSaisie = eModeSaisie.Consultation Then
            Else
                Me.cbo_Zone_Groupement_Asc.Enabled = True
            End If
        End If

        l_ZoneDonnee = CType(Me.cbo_Zone_Projection_Tri.SelectedItem, claZoneDonnee)
        If l_ZoneDonnee Is Nothing OrElse l_ZoneDonnee.Prefixe = "ORDRE" Then
            Me.cbo_Zone_Projection_Asc.Enabled = False
            Me.cbo_Zone_Projection_Asc.SelectedIndex = 1
        Else
            If _ModeSaisie = eModeSaisie.Consultation Then
            Else
                Me.cbo_Zone_Projection_Asc.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds a LISTECHAMP row keyed by p_Key, with its caption in LongName and its parent's key in
    ''' JoinParent. A node differs from a field only in that id_Style is set to the string "0".
    ''' </summary>
    Private Sub Lignes_Ajouter_1_Noeud(ByVal p_Parent As String, _
                                        ByVal p_Key As String, _
                                        ByVal p_Lib As String)

        Dim l_Ligne As dsListeChamp.LISTECHAMPRow

        l_Ligne = _ds_ListeChamp.LISTECHAMP.InitNewRow(p_Key)
        l_Ligne.LongName = p_Lib
        l_Ligne.JoinParent = p_Parent
        ' CStr(CByte(0)) yields the string "0".
        l_Ligne.id_Style = CStr(CByte(0))
        _ds_ListeChamp.LISTECHAMP.Rows.Add(l_Ligne)

    End Sub

    ''' <summary>
    ''' Same as a node row, except that id_Style is left as InitNewRow set it.
    ''' </summary>
    Private Sub Lignes_Ajouter_1_Champ(ByVal p_Parent As String, _
                                        ByVal p_Key As String, _
                                        ByVal p_Lib As String)

        Dim l_Ligne As dsListeChamp.LISTECHAMPRow
        l_Ligne = _ds_ListeChamp.LISTECHAMP.InitNewRow(p_Key)
        l_Ligne.LongName = p_Lib
        l_Ligne.JoinParent = p_Parent
        _ds_ListeChamp.LISTECHAMP.Rows.Add(l_Ligne)
    End Sub

End Class
