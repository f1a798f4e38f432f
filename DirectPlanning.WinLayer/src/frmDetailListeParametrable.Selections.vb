#Region " Imports "

Option Strict On

Imports System
Imports CalreVo.Kernel
Imports CalreVo.Controls

#End Region

Partial Public Class frmDetailListeParametrable
    Inherits frmDetailRoot


#Region " Options "
    ''' <summary>
    ''' Agence les contrôles selon les options retenues
    ''' </summary>
    ''' <remarks>Par sécurité, il faut que chaque option soit traitée par une procédure 
    ''' indépendante de l'état des autres options</remarks>
    Private Sub Options_Agencer_Restriction()
        '*******************************************************
        '* Restriction : restrictions temporelles antérieures
        If chk_Rest_Avant.Checked Then ' Restriction Avant : active
            ' Activer les contrôles de saisie
            grp_Rest_Avant.Enabled = True
            ' Only one input is enabled at a time: the date picker, or the period count with
            ' its unit.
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
            ' Désactiver les contrôles de saisie, juste avant d'activer les contrôles de 
            ' saisie des restrictions temporelles postérieures.
            grp_Rest_Avant.Enabled = False
        End If

        '*******************************************************
        '* Restriction : restrictions temporelles postérieures
        If chk_Rest_Apres.Checked Then ' Restriction Après : active
            ' Activer les contrôles de saisie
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
            ' Désactiver les contrôles de saisie
            grp_Rest_Apres.Enabled = False
        End If

        '*******************************************************
        '* Restriction : ressources
        If chk_Rest_Ressource.Checked Then ' Restriction : actives
            ' Activer les contrôles de saisie
            grp_Ressource.Enabled = True
            ' The tree is enabled and disabled together with its group box.
            tvw_Ressources.Enabled = True
        Else
            grp_Ressource.Enabled = False
            tvw_Ressources.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Agence les contrôles selon les options retenues
    ''' </summary>
    ''' <remarks>Par sécurité, il faut que chaque option soit traitée par une procédure 
    ''' indépendante de l'état des autres options</remarks>
    Private Sub Options_Agencer_Uniquement()

        ' Only the Enabled state follows the parent here. The Checked values stay as they are
        ' and are cleared at save and load time.
        chk_Uniq_Alerte_RisqueRetard.Enabled = chk_Uniq_Alerte.Checked
        chk_Uniq_Alerte_Retard.Enabled = chk_Uniq_Alerte.Checked
        chk_Uniq_Alerte_TropTot.Enabled = chk_Uniq_Alerte.Checked
        chk_Uniq_Alerte_Marqueur.Enabled = chk_Uniq_Alerte.Checked
        chk_Uniq_Alerte_Manuelle.Enabled = chk_Uniq_Alerte.Checked
        chk_Uniq_Alerte_CycleSysteme.Enabled = chk_Uniq_Alerte.Checked
    End Sub

    ''' <summary>
    ''' Agence les contrôles selon les options retenues
    ''' </summary>
    ''' <remarks>Par sécurité, il faut que chaque option soit traitée par une procédure 
    ''' indépendante de l'état des autres options</remarks>
    Private Sub Options_Agencer_Impression()
        If chk_PageBreak.Checked Then
            txt_PageBreak.Enabled = True
            chk_BreakSumPrinted.Enabled = True
        Else
            ' Only the visible text is cleared here. The Tag still holds the field name.
            txt_PageBreak.BoxText = ""
            txt_PageBreak.Enabled = False
            chk_BreakSumPrinted.Enabled = False
        End If
    End Sub
#End Region


#Region " Méthodes de gestion des restrictions selon les affichages "

    ''' <summary>
    ''' Sélectionner la liste des ressources admissibles selon le mode d'affichage
    ''' </summary>
    ''' <remarks>
    ''' La liste des sélections revient avec les codes ressources 1er sur un groupe d'affichage
    ''' puis 2eme en sens inverse sur des ressources au sein d'un affichage (hors aff de groupe)
    ''' </remarks>
    Private Sub Selection_Initialiser_Mode_Affichage()

        ' Effacer les libellés décrivant les effets "visibles" des restrictions selon le mode d'affichage
        lbl_Rest_Avant_Affichage.Text = ""
        lbl_Rest_Apres_Affichage.Text = ""
        lbl_Rest_Ressource_Affichage.Text = ""

        ' Effacer la liste des ressources admissibles selon le mode d'affichage, et avec l''état "non restreint" 
        _list_Rest_Affichage_Groupe = New ArrayList
        _list_Rest_Affichage_Ressource = New ArrayList
        ' Effacer la restriction "non lié / non planifié / non visible selon l'affichage" 
        _blnMasquerAPlanifier = False

        ' Charger les libellés décrivant les effets "visibles" des restrictions selon le mode d'affichage
        If _oAffichageActif IsNot Nothing Then
            ' Effet sur la date de début des tâches
            If _oAffichageActif.Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_AVANT Then
                ' %1 in the default text is replaced by the horizon start date in short
                ' format.
                lbl_Rest_Avant_Affichage.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1653", _
                                                            "Le mode d'affichage masque déjà les tâches situées avant le %1", _
                                                            _oAffichageActif.DateDebutHorizon.ToShortDateString)
            End If
            If _oAffichageActif.Enregistrement.FLAG_ACTIVE_FILTRE_TEMPOREL_APRES Then
                lbl_Rest_Apres_Affichage.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1654", _
                                            "Le mode d'affichage masque déjà les tâches situées après le %1", _
                                            _oAffichageActif.DateFinHorizon.ToShortDateString)
            End If

            ' Effet sur la liste des ressources admissibles selon le mode d'affichage

            ' Charger la liste des ressources admissibles selon le mode d'affichage, et avec l''état "non restreint" 
            _list_Rest_Affichage_Groupe = Me._oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.GetCodByModeAffichage( _
                CInt(_oAffichageActif.Cle), ePorteeRessource.Groupe)
            _list_Rest_Affichage_Ressource = Me._oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE.GetCodByModeAffichage( _
                CInt(_oAffichageActif.Cle), ePorteeRessource.Ressource)

            ' This flag was reset to False above, so without an active display mode it stays
            ' False.
            _blnMasquerAPlanifier = _oAffichageActif.Enregistrement.FLAG_ACTIVE_EXCLUSION_A_PLANIFIER
        End If

        ' The notice is shown if either the group list or the resource list is restricted.
        If _list_Rest_Affichage_Groupe.Count > 0 OrElse _list_Rest_Affichage_Ressource.Count > 0 Then
            lbl_Rest_Ressource_Affichage.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1655", _
                                                        "La liste proposée est déjà restreinte par le mode d'affichage courant.")
        End If
    End Sub

#End Region

#Region " Méthodes de sauvegarde des sélections "

    ''' <summary>
    ''' Enregistre les  restrictions temporelles
    ''' </summary>
    Private Sub Selection_Enregistrer_Restrictions(ByRef p_oRestriction As claXMLListeParamTacheRestriction)
        With p_oRestriction

            ' With forced data, the method leaves before touching any field, so the
            ' restriction object keeps whatever values it already held.
            If Me._ZoneDonnee_Forcee IsNot Nothing Then
                ' Dans ce cas, pas de restriction sur aucun filtre ....
                Exit Sub
            End If

            ' The active flag is saved even when the details are reset to their defaults
            ' below.
            .Flag_Active_Filtre_Temporel_Avant = Me.chk_Rest_Avant.Checked

            If Me.chk_Rest_Avant.Checked Then
                If Me.rad_Rest_Avant_Date.Checked Then
                    .Date_Filtre_Temporel_Avant = Me.dat_Rest_Avant.BoxDate
                    ' When a date is given, the period fields always get the same neutral
                    ' values, so the saved output is the same whatever the combo showed.
                    .Type_Periode_Avant = CShort(eTypePeriode.Annee) 'ne sert pas, quand une date est indiquée
                    .Nb_Periode_Avant = 0
                Else
                    .Date_Filtre_Temporel_Avant = Nothing
                    ' The unit is stored as the combo position plus one, so the first entry is
                    ' saved as 1. The load subtracts one again, and any value that gives an
                    ' invalid position falls back to index 1.
                    .Type_Periode_Avant = CShort(1 + Me.cbo_Rest_Avant_Periode.SelectedIndex)
                    .Nb_Periode_Avant = Me.txt_Rest_Avant_Periode.GetIntegerValue()
                End If
            Else
                .Date_Filtre_Temporel_Avant = Nothing
                .Type_Periode_Avant = CShort(eTypePeriode.Annee)
                .Nb_Periode_Avant = 0
            End If

            .Flag_Active_Filtre_Temporel_Apres = Me.chk_Rest_Apres.Checked

            If Me.chk_Rest_Apres.Checked Then
                If Me.rad_Rest_Apres_Date.Checked Then
                    .Date_Filtre_Temporel_Apres = Me.dat_Rest_Apres.BoxDate
                    .Type_Periode_Apres = CShort(eTypePeriode.Annee) 'ne sert pas, quand une date est indiquée
                    .Nb_Periode_Apres = 0
                Else
                    .Date_Filtre_Temporel_Apres = Nothing
                    ' Same encoding as the earlier restriction: the stored unit is
                    ' SelectedIndex + 1, and the load reverses it with - 1.
                    .Type_Periode_Apres = CShort(1 + Me.cbo_Rest_Apres_Periode.SelectedIndex)
                    .Nb_Periode_Apres = Me.txt_Rest_Apres_Periode.GetIntegerValue()
                End If
            Else
                .Date_Filtre_Temporel_Apres = Nothing
                .Type_Periode_Apres = CShort(eTypePeriode.Annee)
                .Nb_Periode_Apres = 0
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sauvegarde les critères de restriction sur les ressources
    ''' </summary>
    Private Sub Selection_Enregistrer_Ressources(ByRef p_Liste_Ressources As List(Of String))
        If Me._ZoneDonnee_Forcee IsNot Nothing Then ' Dans ce cas, pas de restriction sur aucun filtre ....
            Exit Sub
        End If

        If Me.chk_Rest_Ressource.Checked Then
            ' Only resource codes are saved, not group codes.
            For Each Code_Ressource As String In Me.tvw_Ressources.Ressource_SelectedList
                p_Liste_Ressources.Add(Code_Ressource)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Enregistre les options d'affichage
    ''' </summary>
    Private Sub Selection_Enregistrer_Options(ByRef p_oOPtions As claXMLListeParamTacheOptions)
        If Me._ZoneDonnee_Forcee IsNot Nothing Then Exit Sub ' Dans ce cas, pas d'option à définir .... 

        With p_oOPtions
            ' Options de lecture
            .Inclure_Non_Planifie = Me.chk_Inclure_NonPlanifie.Checked
            '.Inclure_Planifie prend toujours une valeur positive
            .Inclure_Termine = Me.chk_Inclure_Termine.Checked

            ' Options d'affichage

            ' Mise en évidence des tâches verrouillées
            .Uniq_Verrouille = Me.chk_Uniq_Verrouille.Checked

            .Uniq_Alerte = Me.chk_Uniq_Alerte.Checked
            ' When the alert option is off, the subtypes are written as False whatever the
            ' disabled checkboxes still show.
            If .Uniq_Alerte Then
                .Uniq_Alerte_Marqueur = Me.chk_Uniq_Alerte_Marqueur.Checked
                .Uniq_Alerte_Cycle_Systeme = Me.chk_Uniq_Alerte_CycleSysteme.Checked
                .Uniq_Alerte_Manuelle = Me.chk_Uniq_Alerte_Manuelle.Checked
                .Uniq_Alerte_Retard = Me.chk_Uniq_Alerte_Retard.Checked
                .Uniq_Alerte_Risque_Retard = Me.chk_Uniq_Alerte_RisqueRetard.Checked
                .Uniq_Alerte_Trop_Tot = Me.chk_Uniq_Alerte_TropTot.Checked
            Else
                .Uniq_Alerte_Marqueur = False
                .Uniq_Alerte_Cycle_Systeme = False
                .Uniq_Alerte_Manuelle = False
                .Uniq_Alerte_Retard = False
                .Uniq_Alerte_Risque_Retard = False
                .Uniq_Alerte_Trop_Tot = False
            End If
            .Uniq_AControler = Me.chk_Uniq_AControler.Checked
        End With
    End Sub

    ''' <summary>
    ''' Enregistre les filtres sur les champs
    ''' </summary>
    Private Sub Selection_Enregistrer_Filtres(ByRef p_Tableau_Filtres As List(Of claXMLListeParamFiltre))
        If Me._ZoneDonnee_Forcee IsNot Nothing Then Exit Sub ' Dans ce cas, pas de filtre à définir ....

        Dim oFiltre As claXMLListeParamFiltre
        ' There are ten filter slots. A slot is saved only when its Tag holds a field name,
        ' even if its text is empty.
        For i As Integer = 0 To _ctMaxFiltres
            If Not String.IsNullOrEmpty(CStr(Me._tab_txt_Filtre(i).Tag)) Then
                oFiltre = New claXMLListeParamFiltre
                oFiltre.FieldName = CStr(Me._tab_txt_Filtre(i).Tag)
                oFiltre.FilterText = CType(Me._tab_txt_Filtre(i), VSTextBox).BoxText
                p_Tableau_Filtres.Add(oFiltre)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Enregistre les critères de tri et les options d'impression
    ''' </summary>
    Private Sub Selection_Enregistrer_Tri_Impression(ByRef p_Tableau_tri As List(Of claXMLListeParamTri), _
                                                     ByRef p_Impression As claXMLListeParamImpression)
        ' Unlike the other save steps, sort and print settings are saved even when a data zone
        ' is forced.
        Dim oTri As claXMLListeParamTri
        For i As Integer = 0 To 2
            If Not String.IsNullOrEmpty(CStr(Me._tab_txt_Sort(i).Tag)) Then
                oTri = New claXMLListeParamTri
                ' The slot position is kept with the sort criterion, so gaps survive a save.
                ' If slots 0 and 2 are filled, the saved indexes are 0 and 2.
                oTri.Index = CShort(i)
                oTri.FieldName = CStr(Me._tab_txt_Sort(i).Tag)
                oTri.Ascending = Me._tab_rad_SortAsc(i).Checked
                p_Tableau_tri.Add(oTri)
            End If
        Next

        ' Options d'impression
        p_Impression = New claXMLListeParamImpression
        ' The break field is read from the Tag, not the text. Options_Agencer_Impression
        ' clears only the text, so a field name can still be saved with PageBreak False.
        p_Impression.BreakFieldName = CStr(Me.txt_PageBreak.Tag)
        p_Impression.PageBreak = Me.chk_PageBreak.Checked
        p_Impression.BreakSumPrinted = Me.chk_BreakSumPrinted.Checked
        p_Impression.ReportSumPrinted = Me.chk_ReportSumPrinted.Checked
        p_Impression.Landscape = Me._Flag_Landscape
    End Sub

    ''' <summary>
    ''' Enregistre les colonnes affichées et leur largeur
    ''' </summary>
    Private Sub Selection_Enregistrer_Champs(ByRef p_Tableau_Champs As List(Of claXMLListeParamChamp))
        Dim oColonne As DataGridColumnStyle
        Dim i As Integer
        Dim oChamp As claXMLListeParamChamp

        ' If the grid has a table style, its column styles give the order and widths shown on
        ' screen. Otherwise the reference table is used. Checked fields with an Order come
        ' first, sorted by Order. Checked fields with Order = -1 follow, sorted by
        ' PickerPosition.
        If Me._gri_Liste.TableStyles.Count > 0 Then
            ' Colonnes de la grille, dans leur ordre d'affichage
            For i = 0 To Me._gri_Liste.TableStyles(0).GridColumnStyles.Count - 1
                oColonne = Me._gri_Liste.TableStyles(0).GridColumnStyles(i)
                oChamp = New claXMLListeParamChamp
                oChamp.FieldName = oColonne.MappingName
                oChamp.Width = oColonne.Width
                p_Tableau_Champs.Add(oChamp)
            Next
        Else
            ' Champs ordonnés, puis champs cochés sans ordre
            For Each oRowOrdonne As dsListeConfig.dtListeChampRow In Me._dt_ChampRef.Select("Order > -1 and Checked=True", "Order")
                oChamp = New claXMLListeParamChamp
                oChamp.FieldName = oRowOrdonne.FieldName
                oChamp.Width = oRowOrdonne.Width
                p_Tableau_Champs.Add(oChamp)
            Next
            For Each oRowNonOrdonne As dsListeConfig.dtListeChampRow In Me._dt_ChampRef.Select("Order = -1 and Checked=True", "PickerPosition")
                oChamp = New claXMLListeParamChamp
                oChamp.FieldName = oRowNonOrdonne.FieldName
                oChamp.Width = oRowNonOrdonne.Width
                p_Tableau_Champs.Add(oChamp)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Enregistre la position de la fenêtre
    ''' </summary>
    Private Sub Selection_Enregistrer_Fenetre(ByRef p_oFenetre As claXMLListeParamFenetre)
        ' The _Last_ fields are refreshed just before they are read, so the saved position is
        ' the current one.
        Formulaire_Sauver_Position()
        With p_oFenetre
            .WindowState = CInt(Me._Last_WindowState)
            .Left = Me._Last_Left
            .Top = Me._Last_Top
            .Width = Me._Last_Width
            .Height = Me._Last_Height
        End With
    End Sub

#End Region

#Region " Méthodes de chargement des sélections "

    ''' <summary>
    ''' Position les restrictions temporelles
    ''' </summary>
    Private Sub Selection_Positionner_Restrictions_Temporelles(ByRef p_oRestriction As claXMLListeParamTacheRestriction)
        With p_oRestriction
            '*******************************************************
            '* Option par défaut
            If Me._ZoneDonnee_Forcee Is Nothing Then ' Pas de restriction sur aucun filtre ....
                Me.chk_Rest_Avant.Checked = .Flag_Active_Filtre_Temporel_Avant
                Me.chk_Rest_Apres.Checked = .Flag_Active_Filtre_Temporel_Apres
            Else
                ' Dans ce cas, pas de restriction sur aucun filtre ....
                Me.chk_Rest_Avant.Checked = False
                Me.chk_Rest_Apres.Checked = False
            End If

            '*******************************************************
            '* Restriction : restrictions temporelles antérieures
            If Me.chk_Rest_Avant.Checked Then
                ' Si active, charger les données sauvegardées
                If .Date_Filtre_Temporel_Avant = Nothing _
                Then ' Cas restriction par période
                    Me.rad_Rest_Avant_Date.Checked = False
                    Me.dat_Rest_Avant.SetNullDate()
                    Me.rad_Rest_Avant_Periode.Checked = True
                    Me.txt_Rest_Avant_Periode.SetValue(.Nb_Periode_Avant)
                    Try
                        ' on ne charge le combo que si la position ne génère pas d'erreur
                        Me.cbo_Rest_Avant_Periode.SelectedIndex = (.Type_Periode_Avant - 1)
                    Catch
                        ' Unité jours : unité par défaut.
                        Me.cbo_Rest_Avant_Periode.SelectedIndex = 1
                    End Try
                Else ' Cas restriction par date
                    Me.rad_Rest_Avant_Date.Checked = True
                    Me.dat_Rest_Avant.BoxDate = .Date_Filtre_Temporel_Avant
                    Me.rad_Rest_Avant_Periode.Checked = False
                    ' With a date restriction, the period inputs go back to 0 and index 1, the
                    ' same defaults as an inactive restriction.
                    Me.txt_Rest_Avant_Periode.SetValue(0)
                    Me.cbo_Rest_Avant_Periode.SelectedIndex = 1
                End If
            Else
                ' Si inactive, positionner les valeurs par défaut
                Me.rad_Rest_Avant_Date.Checked = True
                Me.dat_Rest_Avant.SetNullDate()
                Me.rad_Rest_Avant_Periode.Checked = False
                Me.txt_Rest_Avant_Periode.SetValue(0)
                Me.cbo_Rest_Avant_Periode.SelectedIndex = 1
            End If

            '*******************************************************
            '* Restriction : restrictions temporelles postérieures
            If Me.chk_Rest_Apres.Checked Then
                ' Si active, charger les données sauvegardées
                If .Date_Filtre_Temporel_Apres = Nothing _
                Then ' Cas restriction par période
                    Me.rad_Rest_Apres_Date.Checked = False
                    Me.dat_Rest_Apres.SetNullDate()
                    Me.rad_Rest_Apres_Periode.Checked = True
                    Me.txt_Rest_Apres_Periode.SetValue(.Nb_Periode_Apres)
                    Try
                        ' on ne charge le combo que si la position ne génère pas d'erreur
                        Me.cbo_Rest_Apres_Periode.SelectedIndex = (.Type_Periode_Apres - 1)
                    Catch
                        ' Unité jours : unité par défaut.
                        Me.cbo_Rest_Apres_Periode.SelectedIndex = 1
                    End Try
                Else ' Cas restriction par date
                    Me.rad_Rest_Apres_Date.Checked = True
                    Me.dat_Rest_Apres.BoxDate = .Date_Filtre_Temporel_Apres
                    Me.rad_Rest_Apres_Periode.Checked = False
                    Me.txt_Rest_Apres_Periode.SetValue(0)
                    Me.cbo_Rest_Apres_Periode.SelectedIndex = 1
                End If
            Else
                ' Si inactive, positionner les valeurs par défaut
                Me.rad_Rest_Apres_Date.Checked = True
                Me.dat_Rest_Apres.SetNullDate()
                Me.rad_Rest_Apres_Periode.Checked = False
                Me.txt_Rest_Apres_Periode.BoxText = "0"
                Me.cbo_Rest_Apres_Periode.SelectedIndex = 1
            End If
        End With
    End Sub

    ''' <summary>
    ''' Positionne les critères de restriction sur les ressources
    ''' </summary>
    ''' <param name="p_Liste_Ressources">Préliminaire: tableau des codes</param>
    Private Sub Selection_Positionner_Ressources(ByRef p_Liste_Ressources As List(Of String))
        ' Both selections are emptied first so a previous load does not add up with this one.
        Me.tvw_Ressources.Groupe_SelectedList.Clear()
        Me.tvw_Ressources.Ressource_SelectedList.Clear()

        If Me._ZoneDonnee_Forcee IsNot Nothing Then
            'Cas d'une ressource donnée
            If Me._ZoneDonnee_Forcee.TypeDonnee = "GROUPE_RESSOURCE" Then

                ' The filter expression puts the forced code through SqlTools.PrepareString
                ' before adding it to the column comparison.
                Dim Cr_Groupe As String = Me._oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName _
                 & " = " & SqlTools.PrepareString(Me._Code_Force)
                ' Récupération des ressources du   groupe Force
                Dim Liste_Ress As dsRessource.RESSOURCERow() _
                    = CType(Me._oPlanning.dsRessource.RESSOURCE.Select(Cr_Groupe, "", DataViewRowState.CurrentRows),  _
                    dsRessource.RESSOURCERow())
                For Each Ress As dsRessource.RESSOURCERow In Liste_Ress
                    Me.tvw_Ressources.Ressource_SelectedList.Add(Ress.COD_RESSOURCE)
                Next

            ElseIf Me._ZoneDonnee_Forcee.TypeDonnee = "RESSOURCE" Then
                Me.tvw_Ressources.Ressource_SelectedList.Add(Me._Code_Force)
            End If

        Else
            ' Cas normal
            Dim Code_Ressource As String
            For Each Code_Ressource In p_Liste_Ressources
                Me.tvw_Ressources.Ressource_SelectedList.Add(Code_Ressource)
            Next
        End If

        ' Restriction sur les  ressources (groupe et ressources) selon le mode d'affichage actif
        If Me._list_Rest_Affichage_Groupe.Count > 0 OrElse Me._list_Rest_Affichage_Ressource.Count > 0 Then
            Me.tvw_Ressources.Groupe_ReducedList = Me._list_Rest_Affichage_Groupe
            Me.tvw_Ressources.Ressource_ReducedList = Me._list_Rest_Affichage_Ressource
            Me.tvw_Ressources.Charger(True, True)
        Else
            Me.tvw_Ressources.Charger(True, False)
        End If

        ' The checkbox follows the selection that was actually loaded, not a saved flag. A
        ' forced group with no resources leaves it unchecked, and so does forced data of any
        ' other type.
        Me.chk_Rest_Ressource.Checked = Me.tvw_Ressources.Ressource_SelectedList.Count > 0
    End Sub

    ''' <summary>
    ''' Positionne les options d'affichage
    ''' </summary>
    Private Sub Selection_Positionner_Options(ByRef p_oOPtions As claXMLListeParamTacheOptions)
        With p_oOPtions
            ' The options object passed in is changed itself, so these forced values stay in
            ' it after the call. Completed tasks are always included in this planning type.
            If Me._oPlanning.Type_Planning = eTypePlanning.Organisationnel Then
                .Uniq_Alerte_Retard = False
                .Uniq_Alerte_Risque_Retard = False
                .Uniq_Alerte_Trop_Tot = False
                .Uniq_Alerte_Cycle_Systeme = False

                ' Pas de changement sur la n'affichage des tâches terminées en mode organisationnel ....
                .Inclure_Termine = True
            End If

            If Me._ZoneDonnee_Forcee Is Nothing Then ' Pas de restriction sur aucun filtre ....
                ' Options de lecture
                Me.chk_Inclure_NonPlanifie.Checked = .Inclure_Non_Planifie
                '.Inclure_Planifie prend toujours une valeur positive
                Me.chk_Inclure_Termine.Checked = .Inclure_Termine

                ' Options d'affichage

                ' Mise en évidence des tâches verrouillées
                Me.chk_Uniq_Verrouille.Checked = .Uniq_Verrouille

                Me.chk_Uniq_Alerte.Checked = .Uniq_Alerte
            Else ' Dans ce cas, pas de restriction sur aucun filtre ....
                Me.chk_Inclure_NonPlanifie.Checked = True
                Me.chk_Inclure_Termine.Checked = True
                Me.chk_Uniq_Verrouille.Checked = False
                Me.chk_Uniq_Alerte.Checked = False
            End If

            ' This test reads the checkbox after the forced-data branch, so with forced data
            ' every alert subtype ends up unchecked whatever was saved.
            If Me.chk_Uniq_Alerte.Checked Then
                Me.chk_Uniq_Alerte_Marqueur.Checked = .Uniq_Alerte_Marqueur
                Me.chk_Uniq_Alerte_CycleSysteme.Checked = .Uniq_Alerte_Cycle_Systeme
                Me.chk_Uniq_Alerte_Manuelle.Checked = .Uniq_Alerte_Manuelle
                Me.chk_Uniq_Alerte_Retard.Checked = .Uniq_Alerte_Retard
                Me.chk_Uniq_Alerte_RisqueRetard.Checked = .Uniq_Alerte_Risque_Retard
                Me.chk_Uniq_Alerte_TropTot.Checked = .Uniq_Alerte_Trop_Tot
            Else
                Me.chk_Uniq_Alerte_Marqueur.Checked = False
                Me.chk_Uniq_Alerte_CycleSysteme.Checked = False
                Me.chk_Uniq_Alerte_Manuelle.Checked = False
                Me.chk_Uniq_Alerte_Retard.Checked = False
                Me.chk_Uniq_Alerte_RisqueRetard.Checked = False
                Me.chk_Uniq_Alerte_TropTot.Checked = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Positionne les filtres sur les champs
    ''' </summary>
    Private Sub Selection_Positionner_Filtres(ByRef p_Tableau_Filtres As List(Of claXMLListeParamFiltre))
        ' Effacer les zones de filtre
        For i As Integer = 0 To _ctMaxFiltres
            ' An empty Tag marks the slot as free, which is what the save tests before writing
            ' a filter.
            Me._tab_txt_Filtre(i).Tag = ""
            CType(Me._tab_txt_Filtre(i), VSTextBox).LabelText = ""
            CType(Me._tab_txt_Filtre(i), VSTextBox).BoxText = ""
            CType(Me._tab_txt_Filtre(i), VSTextBox).LbtnVisible = True
            CType(Me._tab_txt_Filtre(i), VSTextBox).RbtnVisible = False
        Next

        ' Forced resources or groups go through the resource tree. Only other forced data
        ' types fill a filter slot.
        If Me._ZoneDonnee_Forcee IsNot Nothing Then
            ' Cas d'une donnée imposée, hors ressources
            If Me._ZoneDonnee_Forcee.TypeDonnee <> "GROUPE_RESSOURCE" AndAlso _
               Me._ZoneDonnee_Forcee.TypeDonnee <> "RESSOURCE" Then
                Filtres_Remplir_ZoneDonnee_Forcee()
            End If
        Else
            ' Cas normal
            For Each oFiltre As claXMLListeParamFiltre In p_Tableau_Filtres
                Filtres_Remplir_Slot(oFiltre.FieldName, oFiltre.FilterText)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Positionne les critères de tri et les options d'impression
    ''' </summary>
    Private Sub Selection_Positionner_Tri_Impression(ByRef p_Tableau_Tri As List(Of claXMLListeParamTri), _
                                                     ByRef p_Impression As claXMLListeParamImpression)
        Options_Initialiser_Tri_Impression()

        Dim oChamp As dsListeConfig.dtListeChampRow

        If Me._ZoneDonnee_Forcee IsNot Nothing Then
            ' Cas d'une donnée imposée : tri par défaut
            If Me._ZoneDonnee_Forcee.TypeDonnee = "GROUPE_RESSOURCE" OrElse _
               Me._ZoneDonnee_Forcee.TypeDonnee = "RESSOURCE" Then
                Options_Remplir_TextBox(0, "LIB_GROUPE_RESSOURCE")
                Options_Remplir_TextBox(1, "LIB_RESSOURCE")
                Options_Remplir_TextBox(2, "DATE_DEBUT_TACHE")
            Else
                Options_Remplir_TextBox(0, "DATE_DEBUT_TACHE")
            End If
        Else
            ' Cas normal
            For Each oTri As claXMLListeParamTri In p_Tableau_Tri
                ' Only indexes 0 to 2 match the three sort slots. Entries with an empty name,
                ' an index outside that range or a field missing from the reference table are
                ' dropped.
                If oTri.FieldName.Length > 0 AndAlso oTri.Index >= 0 AndAlso oTri.Index <= 2 Then
                    oChamp = CType(Me._dt_ChampRef.Rows.Find(oTri.FieldName), dsListeConfig.dtListeChampRow)
                    If oChamp IsNot Nothing Then
                        Options_Remplir_TextBox(oTri.Index, oTri.FieldName)
                        ' Both radio buttons are set explicitly, so the load does not depend
                        ' on their grouping.
                        Me._tab_rad_SortAsc(oTri.Index).Checked = oTri.Ascending
                        Me._tab_rad_SortDesc(oTri.Index).Checked = Not oTri.Ascending
                    End If
                End If
            Next
        End If

        ' Options d'impression
        If p_Impression IsNot Nothing Then
            ' The break field saved from txt_PageBreak.Tag comes back through slot 3 of
            ' Options_Remplir_TextBox. Slots 0 to 2 hold the sort fields.
            Options_Remplir_TextBox(3, p_Impression.BreakFieldName)
            Me.chk_PageBreak.Checked = p_Impression.PageBreak
            Me.chk_BreakSumPrinted.Checked = p_Impression.BreakSumPrinted
            Me.chk_ReportSumPrinted.Checked = p_Impression.ReportSumPrinted
            Me._Flag_Landscape = p_Impression.Landscape
        End If

        ' This must run after the print flags are loaded. When PageBreak is off, it empties
        ' the break text and disables the related controls.
        Options_Agencer_Impression()
    End Sub

    ''' <summary>
    ''' Positionne les colonnes affichées et leur largeur
    ''' </summary>
    ''' <returns>Vrai si au moins une colonne a été retenue</returns>
    Private Function Selection_Positionner_Champs(ByRef p_Tableau_Champs As List(Of claXMLListeParamChamp)) As Boolean
        Dim strMessage As String
        Dim nOrdre As Integer = 0
        Dim oRow As dsListeConfig.dtListeChampRow
        Dim strTitre As String = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1656", "Ouverture d'une liste")
        Dim blnTrouve As Boolean

        For Each oChamp As claXMLListeParamChamp In p_Tableau_Champs
            blnTrouve = False
            ' Only fields that exist in the reference table and are GridEnabled get an Order.
            ' The counter grows only for those fields, so rejected fields leave no gap. If A,
            ' B and C are saved and B is rejected, A gets 0 and C gets 1.
            If Me._dt_ChampRef.Rows.Contains(oChamp.FieldName) Then
                oRow = Me._dt_ChampRef.FindByFieldName(oChamp.FieldName)
                If oRow.GridEnabled Then
                    oRow.Checked = True
                    oRow.Order = CShort(nOrdre)
                    nOrdre += 1
                    ' A saved width above 32767 makes CShort throw an OverflowException.
                    oRow.Width = CShort(oChamp.Width)
                    blnTrouve = True
                End If
            End If

            ' One message box is shown for each rejected column, and loading then goes on with
            ' the rest.
            If Not blnTrouve Then
                strMessage = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1657", _
                                             "La donnée '%1'%/n'est pas disponible, la colonne a été ignorée.", _
                                             oChamp.FieldName)
                MessageBox.Show(Me, strMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Next

        ' False means no saved column was accepted, not that the list was empty.
        Return nOrdre > 0
    End Function

    ''' <summary>
    ''' Positionne la fenêtre, en la recentrant si elle n'est visible sur aucun écran
    ''' </summary>
    Private Sub Selection_Positionner_Fenetre(ByRef p_oFenetre As claXMLListeParamFenetre)
        Dim blnVisible As Boolean

        With p_oFenetre
            Me.WindowState = CType(.WindowState, FormWindowState)
            Me.Left = .Left
            Me.Top = .Top
            Me.Width = .Width
            Me.Height = .Height
        End With

        ' A Left of -1 means no saved position. The form is placed at 0,0 and centred by
        ' StartPosition.
        If Me.Left = -1 Then
            Me.Left = 0
            Me.Top = 0
            Me.StartPosition = FormStartPosition.CenterScreen
        Else
            blnVisible = False
            For Each oEcran As Screen In Screen.AllScreens
                ' Only the top-left corner is tested, so a window whose corner is on some
                ' screen counts as visible.
                If oEcran.Bounds.Contains(New Point(Me.Left, Me.Top)) Then
                    blnVisible = True
                    Exit For
                End If
            Next

            If Not blnVisible Then
                ' Off-screen positions are reset to the -1 marker and an 832 x 666 normal
                ' window centred on screen. This is also what the next save will record.
                Me.Left = -1
                Me.Top = -1
                Me.Height = 666
                Me.Width = 832
                ' StartPosition has an effect only if the form has not been shown yet.
                Me.StartPosition = FormStartPosition.CenterScreen
                Me.WindowState = FormWindowState.Normal
            Else
                Me.StartPosition = FormStartPosition.Manual
            End If
        End If

        ' A window is never restored minimized.
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
    End Sub
#End Region

End Class
