Imports DirectPlanning.DirectPlanning.Gantt
Imports System.ComponentModel

Partial Public Class frmDetailCalendrier
    Inherits frmAdvDetailRoot

#Region "Page - Personnalisation des libellés"
    '''""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    '''
    ''' Personnalisation des libellés
    '''
    '''""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    Protected Overrides Sub Formulaire_Localiser()
        '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        'titre de la fiche 
        '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        MyBase.Formulaire_Localiser()
        Select Case _ModeSaisie
            ' Creation and duplication share the same title. Any other mode closes the form.
            Case eModeSaisie.Creer
                Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0080", "Création : Calendrier")
            Case eModeSaisie.Dupliquer
                Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0080", "Création : Calendrier")
            Case eModeSaisie.Modifier
                Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0082", "Modification : Calendrier")
            Case eModeSaisie.Consulter
                Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1504", "Consultation : Calendrier")
            Case Else
                Me.Close()
        End Select
        ' In service mode the label text comes from the system registry instead of the resource
        ' file.
        If _oPlanning.Mode_Service Then
            Me.txt_Libelle.LabelText = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.LIBELLES, eCleSysRegistre_Ressource.SERVICE))
        Else
            Me.txt_Libelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1327", "Machine")
            'Machine
        End If

        '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        'Panel des filtres
        '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        rdo_Filtre_Tout_Voir.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1505", "Voir toutes les semaines")
        'Toutes les semaines
        rdo_Filtre_Jour_Specifique.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1506", "Voir uniquement les semaines utilisant le jour type :")
        'Les semaines utilisant le jour type
        rdo_Filtre_Semaine_Diff.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1507", "Voir uniquement les semaines aux horaires différents de ceux de la semaine type annuelle")
        'Les semaines dont la semaine type est différente de la type annuelle
        rdo_Filtre_Semaine_Specifique.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1508", "Voir uniquement les semaines utilisant la semaine type : ")
        'Les semaines utilisant la semaine type
        lbl_Annees.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1473", "Année :")
        'Année

        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        'Toolbar
        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        btn_ModeListe.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1509", "Mode liste")
        'Mode Liste
        btn_ModeSaisie.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1510", "Mode saisie")
        'Mode saisie


        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        ' Panel "Description des semaines"
        '"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""

        lbl_Semaine_Type1.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0809", "Semaine type :")
        'Semaine type:
        lin_Jours.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1511", "Jours travaillés")
        'Jours travaillés
        lbl_Type_Semaine.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1512", "Semaine type annuelle :")
        'Semaine type annuelle:

        ' Boutons d'actions
        btn_JoursType.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1513", "Jours Types...")
        'Jours types...
        btn_SemainesType.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1514", "Semaines Types...")
        'Informations sur les semaines types...
        btn_Copier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1057", "Copier vers...")
        'Copier vers..
        btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1058", "Terminer")

        '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        'Panel de droite
        '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
        For varType As Integer = 0 To 6
            If varType = 6 Then
                Panel_Droite.Controls("lbl_Jour" & varType).Text = _oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Sunday)
            Else
                ' DayOfWeek counts Sunday as 0, so varType + 1 maps control 0 to Monday through
                ' control 5 to Saturday. Control 6 is set to Sunday separately because 7 is not a
                ' DayOfWeek value.
                Panel_Droite.Controls("lbl_Jour" & varType).Text = _oBag.Local.DateTimeInfo.GetDayName(CType(varType + 1, DayOfWeek))
            End If
            Panel_Droite.Controls("lbl_Titre_JourType_" & varType).Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1515", "Jour type :")
            'Jour type : 
            Panel_Droite.Controls("lbl_Titre_Horaire_" & varType).Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1516", "Horaire spécifique :")
            'Horaire spécifique : 
        Next varType
    End Sub
#End Region

    '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    '"Formulaire_Saisie_Charger" :
    '     -Mise à jour des données de l'enregistrement saisie
    '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    Public Overrides Sub Formulaire_Saisie_Charger(ByVal p_strCodeCalendrier As Object)
        MyBase.Formulaire_Saisie_Charger(p_strCodeCalendrier)
        Me.txt_Libelle.Focus()
    End Sub

    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()
        MyBase.f_Positionne_Donnees_Enregistrement()
    End Sub


    Protected Overrides Sub f_Positionne_Donnees_Formulaire()
        Dim b_Annee_Suivante_Creee As Boolean
        MyBase.f_Positionne_Donnees_Formulaire()

        b_Annee_Suivante_Creee = False

        'test si l'enregistrement est chargé (première utilsation du calendrier)
        If Me.ClasseGestion.EstCharger Then
            Me.f_Affiche_informations_Calendrier()
            Me.f_Efface_Semaine_Courante()

            ' Consultation disables every editing control. The seven day rows use control indexes
            ' 0 to 6.
            If _ModeSaisie = eModeSaisie.Consulter Then
                chk_SemaineType_Annuelle.Enabled = False
                Panel_Droite.Enabled = False

                Me.chk_SemaineType1.Enabled = False
                Me.lbl_Semaine_Type1.Enabled = False
                Me.btn_Action_SemaineType1.Enabled = False

                For i As Integer = 0 To 6
                    Panel_Droite.Controls("lbl_Jour" & i).Enabled = False
                    Panel_Droite.Controls("btn_Action" & i).Enabled = False
                    Panel_Droite.Controls("btn_HoraireX" & i).Enabled = False

                    Panel_Droite.Controls("lbl_Titre_JourType_" & i).Enabled = False
                    Panel_Droite.Controls("lbl_Titre_Horaire_" & i).Enabled = False

                    Panel_Droite.Controls("chk_JourType" & i).Enabled = False
                    Panel_Droite.Controls("chk_HoraireX" & i).Enabled = False
                Next
            Else
                chk_SemaineType_Annuelle.Enabled = True
            End If


            If Me.ClasseGestion.Annees.Enregistrements.Length > 0 Then
                'cherche si 2 annees sont crées (si oui deja modifiées)
                'pour la modif de la semaine type annuelle 

                Dim bln_Annee_Precedente_Existe As Boolean = Me.ClasseGestion.Annees.SetAnneeCourante(CInt(Me.upd_Annee.Value) - 1)
                Dim bln_Annee_Suivante_Existe As Boolean = Me.ClasseGestion.Annees.SetAnneeCourante(CInt(Me.upd_Annee.Value) + 1)
                If _ModeSaisie = eModeSaisie.Consulter Then
                    chk_SemaineType_Annuelle.Enabled = False
                Else
                    ' When exactly one neighbouring year exists, neither test matches, so the
                    ' checkbox keeps the enabled state set above.
                    If bln_Annee_Precedente_Existe = False AndAlso bln_Annee_Suivante_Existe = False Then
                        'on peut modifier ce parametre pour les anne courante 
                        chk_SemaineType_Annuelle.Enabled = True
                    End If
                    If bln_Annee_Precedente_Existe = True And bln_Annee_Suivante_Existe = True Then
                        'l'ens des années sont deja crées on ne peurt plus toucher au parametre général 
                        chk_SemaineType_Annuelle.Enabled = False
                    End If
                End If

                If Me.ClasseGestion.Annees.SetAnneeCourante(CInt(Me.upd_Annee.Value) + 1) Then
                    If Me.ClasseGestion.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE.Trim.Length > 0 Then
                        b_Annee_Suivante_Creee = True
                    End If
                End If

                'action dans le cas d'un calendrier crée depuis longtemps 
                'mise ne memoire année selectionnee dans cbo ...
                If Not Me.ClasseGestion.Annees.SetAnneeCourante(CInt(Me.upd_Annee.Value)) Then
                    Me.ClasseGestion.Annees.Ajouter(ClasseGestion.CodeCalendrier, CInt(Me.upd_Annee.Value))
                End If

                'on supprime toutes les selections et on met a jour silence 
                'les controls 
                Me.f_Efface_Semaine_Courante()
                Me.f_Affiche_informations_Annee()
                ' Layout is suspended while the week list is rebuilt. ResumeLayout follows the
                ' refill below.
                Me.lis_Semaines.SuspendLayout()
            End If


            Me.f_Remplit_Liste_Semaines()

            'on appréhende véritablement les évènements sur les controles 
            Me.lis_Semaines.ResumeLayout()

            ' Runs after the list is filled, because filling the list may select a week and change
            ' the current week record.
            Me.f_Charger_Semaine_Courante()
        End If
    End Sub

    Private Sub fm_Bascule_Splitter()
        Me._blnSplitter_Droite = Not Me._blnSplitter_Droite
        If Me._blnSplitter_Droite = True Then
            'splitter place sur la droite 
            Me.Splitter1.SplitPosition = Me.Width - Me.Splitter1.MinExtra
            'On met a jour le bouton du ribbon 
            Me.btn_ModeListe.Enabled = False
            Me.btn_ModeSaisie.Enabled = True
        Else
            'Splitter place sur la gauche 
            Me.Splitter1.SplitPosition = Me.Splitter1.MinSize
            'On met a jour le bouton du ribbon 
            Me.btn_ModeSaisie.Enabled = False
            Me.btn_ModeListe.Enabled = True
        End If
    End Sub

    Private Sub fm_InitFenetre()
        'Mise a jour des Images du panel de droit 
        Me.btn_Action_SemaineType1.Image = My.Resources.Images.picker
        Me.btn_Action0.Image = My.Resources.Images.picker
        Me.btn_Action1.Image = My.Resources.Images.picker
        Me.btn_Action2.Image = My.Resources.Images.picker
        Me.btn_Action3.Image = My.Resources.Images.picker
        Me.btn_Action4.Image = My.Resources.Images.picker
        Me.btn_Action5.Image = My.Resources.Images.picker
        Me.btn_Action6.Image = My.Resources.Images.picker
        Me.btn_HoraireX0.Image = My.Resources.Images.zoom
        Me.btn_HoraireX1.Image = My.Resources.Images.zoom
        Me.btn_HoraireX2.Image = My.Resources.Images.zoom
        Me.btn_HoraireX3.Image = My.Resources.Images.zoom
        Me.btn_HoraireX4.Image = My.Resources.Images.zoom
        Me.btn_HoraireX5.Image = My.Resources.Images.zoom
        Me.btn_HoraireX6.Image = My.Resources.Images.zoom
    End Sub

    Private Sub fm_InitGrille()

        Dim n_col As ColumnHeader
        ' Index 0 is the week number width, index 1 the "from" and "to" widths, and index 2 the
        ' type and day widths.
        Dim largeur_Colonne(2) As Int16

        'definition des propriétés des colonnes de la grille 
        largeur_Colonne(0) = 50
        largeur_Colonne(1) = 72
        largeur_Colonne(2) = 72

        With Me.lis_Semaines
            .HideSelection = False
            'attribution UICulture 
            .Columns.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#0083", "Sem"), largeur_Colonne(0), HorizontalAlignment.Center)
            'semaine 
            .Columns.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#0084", "Du"), largeur_Colonne(1), HorizontalAlignment.Left)
            'du 
            .Columns.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#0085", "Au"), largeur_Colonne(1), HorizontalAlignment.Left)
            'au 
            n_col = .Columns.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#0086", "Type"), largeur_Colonne(2), HorizontalAlignment.Left)
            'type

            n_col = .Columns.Add(_oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Monday), largeur_Colonne(2), HorizontalAlignment.Left)
            n_col = .Columns.Add(_oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Tuesday), largeur_Colonne(2), HorizontalAlignment.Left)
            n_col = .Columns.Add(_oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Wednesday), largeur_Colonne(2), HorizontalAlignment.Left)
            n_col = .Columns.Add(_oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Thursday), largeur_Colonne(2), HorizontalAlignment.Left)
            n_col = .Columns.Add(_oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Friday), largeur_Colonne(2), HorizontalAlignment.Left)
            n_col = .Columns.Add(_oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Saturday), largeur_Colonne(2), HorizontalAlignment.Left)
            ' Only the Saturday column is resized to its header; the other day columns keep the
            ' fixed width.
            n_col.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            n_col = .Columns.Add(_oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Sunday), largeur_Colonne(2), HorizontalAlignment.Left)
        End With
    End Sub
    Private Sub f_Efface_Liste_Semaines()
        Me.lis_Semaines.Items.Clear()
        Me.Panel_Droite.Enabled = False
    End Sub
    Private Sub f_Remplit_Liste_Semaines()
        Dim n_et_date_Debut As Date
        Dim n_et_date_Fin As Date

        Dim n_et_Semaine_Debut As Short
        Dim n_et_Semaine_Fin As Short

        Dim lvi_Item As ListViewItem
        Dim lvi_Semaine_Selected As ListViewItem = Nothing

        Dim str_DATE_DEBUT As String
        Dim str_DATE_FIN As String

        Dim n_et_Semaine_Cpt As Short
        Dim enr_Semaine As dsCalendrier.CALENDRIER_SEMAINERow

        Dim enr_JourType_Exceptionnel As dsCalendrier.SEMAINE_TYPERow
        Dim enr_JourType_Standard As dsCalendrier.SEMAINE_TYPERow
        Dim enr_JourType_Select As dsCalendrier.SEMAINE_TYPERow

        Me.f_Efface_Liste_Semaines()



        ' n_et_Semaine_Debut holds the selected year, not a week number. It is the year passed to
        ' the week computations and the year the loop runs in.
        n_et_Semaine_Debut = CShort(Me.upd_Annee.Value)
        n_et_Semaine_Fin = n_et_Semaine_Debut + 1S

        With Me.lis_Semaines
            '"""""""""""""""""""""""""""""""""""""""
            'on détecte la date de debut d'année 
            '"""""""""""""""""""""""""""""""""""""""

            n_et_date_Debut = Me.ClasseGestion.Get1stDayOfYear(n_et_Semaine_Debut)

            'on fait coincider le jour de la date 
            'de début et le nombre de jour depuis
            'le début d ela semaine 
            n_et_Semaine_Cpt = 1S
            Me.ClasseGestion.GetWeekOfYear(n_et_date_Debut, n_et_Semaine_Cpt, n_et_Semaine_Debut)

            Do
                'détermination du label pour la semaine
                str_DATE_DEBUT = _oBag.Local.Format(n_et_date_Debut, "dd/MM")
                ' Dates outside the selected year get their year appended. A week starting 29/12
                ' of the previous year shows "29/12 2014" when 2015 is selected.
                If n_et_date_Debut.Year <> n_et_Semaine_Debut Then
                    str_DATE_DEBUT = str_DATE_DEBUT & " " & n_et_date_Debut.Year.ToString
                End If

                ' Weeks are always seven days: the end is start + 6, and the next start is end +
                ' 1.
                n_et_date_Fin = n_et_date_Debut.AddDays(6)

                str_DATE_FIN = _oBag.Local.Format(n_et_date_Fin, "dd/MM")
                If n_et_date_Fin.Year <> n_et_Semaine_Debut Then
                    str_DATE_FIN = str_DATE_FIN & " " & n_et_date_Fin.Year.ToString
                    'la semaine passe le nouvelle année 
                    Me.ClasseGestion.GetWeekOfYear(n_et_date_Fin, n_et_Semaine_Cpt, n_et_Semaine_Fin)
                    ' The week holding the end date counts as week 1, so this crossing week
                    ' belongs to the next year and is left out. Otherwise the crossing week is
                    ' listed as the last week of the selected year (52 or 53).
                    If n_et_Semaine_Cpt = 1S Then
                        'termine la semaine est incluse dans l'année 
                        'ca veut dire que l'année vaut 52 ou 53 
                        'Incrément de semaine et passe a l'année suivante 
                        Exit Do
                    End If
                End If

                enr_Semaine = Nothing
                If Me.ClasseGestion.Semaines.Find(n_et_date_Debut) Then
                    'on récupere tous les jours travaillés de la semaine 
                    enr_Semaine = Me.ClasseGestion.Semaines.Enregistrement
                End If

                '"""""""""""""""""""""""""""""""""""""""
                'gestion du mode d'affichages
                'Ajout de la semaine dans la listview 
                ' ou pas 
                'selon le cas 
                '"""""""""""""""""""""""""""""""""""""""
                If Me.rdo_Filtre_Semaine_Diff.Checked = True Then
                    'on n'inclut une semaine que si elle n eest pas normale ==> différente de la semaine type annuelle 
                    If enr_Semaine Is Nothing Then
                        'La semaine n'est pas inclus dans la semaine type annuelle 
                        'par défaut elle n'est donc pas différente 
                        n_et_date_Debut = n_et_date_Fin.AddDays(1)
                        n_et_Semaine_Cpt = n_et_Semaine_Cpt + System.Convert.ToInt16(1)
                        Continue Do
                    End If
                ElseIf Me.rdo_Filtre_Jour_Specifique.Checked = True Then
                    'Inclut uniquement les semaines utilisant le jour type spécifié 
                    If enr_Semaine Is Nothing OrElse Me.ClasseGestion.Semaines.ContientJour(Me._strJourFiltre) = False Then
                        n_et_date_Debut = n_et_date_Fin.AddDays(1)
                        n_et_Semaine_Cpt = n_et_Semaine_Cpt + System.Convert.ToInt16(1)
                        Continue Do
                    End If
                ElseIf Me.rdo_Filtre_Semaine_Specifique.Checked = True Then
                    'Inclut uniquement les semaines utilisant la semaine type spécifié 
                    If enr_Semaine Is Nothing OrElse Me.ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO <> Me._strSemaineFiltre Then
                        n_et_date_Debut = n_et_date_Fin.AddDays(1)
                        n_et_Semaine_Cpt = n_et_Semaine_Cpt + System.Convert.ToInt16(1)
                        Continue Do
                    End If
                End If
                'phase d'ajout de la semaine a la liste 
                '---------------------------------------
                lvi_Item = .Items.Add(New ListViewItem)
                'on positionne la date de debut de semaine 
                'sur le tag ce cet item de la listview 
                lvi_Item.Tag = n_et_date_Debut

                ' Two-digit week number, so week 5 shows "05".
                lvi_Item.Text = String.Format("{0:00}", n_et_Semaine_Cpt)
                lvi_Item.SubItems.Add(str_DATE_DEBUT)
                lvi_Item.SubItems.Add(str_DATE_FIN)

                If Not enr_Semaine Is Nothing Then
                    'on ajoute les informations supplémenatires 

                    Dim b_LibelleType_Present As Boolean = False
                    'Gestion du type de semaine 
                    If enr_Semaine.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
                        ' The exceptional typical week is used only for the day cells. The type
                        ' column shows the weekly typical week label or an empty string.
                        enr_JourType_Exceptionnel = enr_Semaine.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE
                        Me.lis_Semaines.Columns(3).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
                    Else
                        enr_JourType_Exceptionnel = Nothing
                    End If


                    If enr_Semaine.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE Then
                        enr_JourType_Standard = enr_Semaine.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO
                        lvi_Item.SubItems.Add(enr_JourType_Standard.LIB_SEMAINE_TYPE)
                        Me.lis_Semaines.Columns(3).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
                    Else
                        enr_JourType_Standard = Nothing
                        lvi_Item.SubItems.Add("")
                    End If

                    'Gestion des jours 
                    For i As Integer = 1 To 7
                        ' The exceptional week takes precedence for a day only when its J{i} code
                        ' is non-blank. Otherwise both inner branches add an empty cell and the
                        ' GoTo skips the label lookup, so the standard week never fills a day cell
                        ' here.
                        If Not enr_JourType_Exceptionnel Is Nothing AndAlso enr_JourType_Exceptionnel("J" & i & "_COD_JOUR_TYPE").ToString.Trim.Length > 0 Then
                            'le jour type exceptionnel est actif 
                            enr_JourType_Select = enr_JourType_Exceptionnel
                        Else
                            'le jour tapse type exepttionel est inactif 
                            'on vérifie si le jour type standard est actif
                            If Not enr_JourType_Standard Is Nothing AndAlso enr_JourType_Standard("J" & i & "_COD_JOUR_TYPE").ToString.Trim.Length > 0 Then
                                'on récupere le libelle du jour
                                lvi_Item.SubItems.Add("")
                            Else
                                'on ajoute une vide 
                                lvi_Item.SubItems.Add("")
                            End If
                            GoTo next_item
                        End If

                        If enr_JourType_Select("J" & i & "_COD_JOUR_TYPE").ToString.Trim.Length > 0 Then
                            'le jour type standard est actif 
                            If enr_JourType_Select.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & i) Is Nothing = False AndAlso enr_JourType_Select.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & i).Length > 0 Then
                                lvi_Item.SubItems.Add(CType(enr_JourType_Select.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & i)(0), dsCalendrier.JOUR_TYPERow).LIB_JOUR_TYPE)
                                ' Column 3 + i is the day's column: i = 1 gives column 4, the
                                ' Monday column.
                                Me.lis_Semaines.Columns(3 + i).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
                            Else
                                lvi_Item.SubItems.Add("")
                            End If
                        Else
                            lvi_Item.SubItems.Add("")
                            'Le libéllé n'est pas dispo 

                        End If
next_item:
                        'gestion par tranche semaine type 
                    Next i
                Else
                    'pas de jour type journalier 
                    '----------------------------
                    'on simule des vides 
                    For i3 As Integer = 0 To 7
                        lvi_Item.SubItems.Add("")
                    Next
                End If

                '"""""""""""""""""""""""""""""""
                ' Mise en forbe 
                '"""""""""""""""""""""""""""""""
                If n_et_date_Debut <= Today And Today <= n_et_date_Fin Then
                    'on met en surbrillance la semaine courante 
                    lvi_Item.BackColor = Color.Red
                    lvi_Item.ForeColor = Color.White
                End If

                ' The end date is midnight of the seventh day, so adding 24 hours stretches the
                ' match to the whole of that day; a _DateVisualisee of Sunday 15:00 still selects
                ' its week. At exactly the next Monday 00:00 both weeks match, and the later week
                ' wins because the assignment is repeated.
                If n_et_date_Debut <= Me._DateVisualisee And Me._DateVisualisee <= n_et_date_Fin.AddHours(24) Then
                    'c'est cet item qu'il faut selectionner 
                    lvi_Semaine_Selected = lvi_Item
                End If

                'incrémente la semaine 
                '---------------------
                n_et_date_Debut = n_et_date_Fin.AddDays(1)
                n_et_Semaine_Cpt = n_et_Semaine_Cpt + System.Convert.ToInt16(1)

            Loop While n_et_date_Debut.Year = n_et_Semaine_Debut

        End With

        ' In consultation mode the day panel stays as disabled earlier, even when weeks are
        ' listed.
        If Me.lis_Semaines.Items.Count > 0 Then

            If Me._ModeSaisie <> eModeSaisie.Consulter Then
                'mise a jour du formulaire 
                '=========================
                Me.Panel_Droite.Enabled = True
            End If

            ' When the displayed date lies in another year, a week is always selected, falling
            ' back to the first row. In the same year, nothing is selected if no listed week holds
            ' the date, for example when a filter removed it.
            If Me._DateVisualisee.Year <> Me.upd_Annee.Value Then
                If Not lvi_Semaine_Selected Is Nothing Then
                    lvi_Semaine_Selected.Selected = True
                    lvi_Semaine_Selected.EnsureVisible()
                Else
                    Me.lis_Semaines.Items(0).Selected = True
                    Me.lis_Semaines.EnsureVisible(0)
                End If
            Else
                If Not lvi_Semaine_Selected Is Nothing Then
                    'on selectionne la semaine et on remet a nouveau a jour l'objet 
                    'de donnée de semaine 
                    lvi_Semaine_Selected.Selected = True
                    lvi_Semaine_Selected.EnsureVisible()
                End If
            End If
        Else
            'pas de semaine listée 
            Me.Panel_Droite.Enabled = False
        End If
    End Sub

#Region "traitement "

    Private Sub f_Action_Copier_Calendrier()
        'affichage de l'assistant de copie 
        Dim frm_Action As frmCopieCalendrier = New frmCopieCalendrier(Me._oBag, Me._oPlanning)
        With frm_Action
            ' The copy dialog is shown only when Formulaire_Configurer returns True. The resource
            ' code passed may be "" when no resource uses this calendar.
            If .Formulaire_Configurer(f_GetCodeRessource(), CInt(Me.upd_Annee.Value)) Then .ShowDialog(Me)
        End With

    End Sub


    Private Function f_GetCodeRessource() As String
        Dim enr() As dsRessource0.RESSOURCERow
        ' Only the first resource using this calendar is returned; an empty or missing result
        ' gives "".
        enr = Me._oPlanning.dsRessource.RESSOURCE.FindByCodCalendrier(Me.ClasseGestion.CodeCalendrier)

        If Not enr Is Nothing AndAlso enr.Length > 0 Then
            Return enr(0).COD_RESSOURCE
        Else
            Return ""
        End If
    End Function


#End Region

#Region "Gestion des evenements de la fenetre"
    Private Sub upd_Annee_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upd_Annee.ValueChanged
        ' ValueChanged also fires while the form is being set up. Only changes made after loading
        ' are acted on.
        If Me._FormulaireCharge = True Then

            Me._blnCheckEnCours = True
            ' The pending year and week records are saved before the form is repositioned on the
            ' new year. _blnCheckEnCours is raised only for the duration of that reload.
            If Me.ClasseGestion.Annees.Valider(-1) Then
                Me.ClasseGestion.Annees.Enregistrer()
            End If

            If Me.ClasseGestion.Semaines.Valider(-1) Then
                Me.ClasseGestion.Semaines.Enregistrer()
            End If
            Me.f_Positionne_Donnees_Formulaire()
            Me._blnCheckEnCours = False

        End If
    End Sub

    Private Sub btn_ModeListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ModeListe.Click
        Me.fm_Bascule_Splitter()
    End Sub
    Private Sub btn_ModeSaisie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ModeSaisie.Click
        Me.fm_Bascule_Splitter()
    End Sub

    Private Sub lis_Semaines_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lis_Semaines.ItemSelectionChanged
        Dim dat_Semaine As Date

        ' ItemSelectionChanged is raised for the deselected item too. Only the newly selected item
        ' is handled.
        If e.IsSelected = False Then Exit Sub
        Me._blnActionEnCours = True

        'on enlève le précédent drapeau de distinction pour la semaine 
        'enrivegistrée en mémoire 
        Me.f_Efface_Semaine_Courante()

        If Not e.Item Is Nothing Then
            dat_Semaine = CType(e.Item.Tag, Date)
        Else
            Exit Sub
        End If

        Me.f_Affiche_Information_Semaine(dat_Semaine)

        If Me.ClasseGestion.Semaines.Find(dat_Semaine) Then
            Me.f_Charger_Semaine_Courante()
        Else
            ' A week without its own record shows the annual typical week.
            Me.f_Charger_Semaine_Type_Annuelle()
        End If
        Me._blnActionEnCours = False
    End Sub


    Private Sub btn_Action_SemaineType1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Action_SemaineType1.Click
        ' The picker is opened on the current weekly code and its result is written back. EndEdit
        ' commits the row before the week is reloaded from it.
        Me.ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO = Me.f_Affiche_Picker_Semaine_Type(Me.ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO, False)
        Me._blnActualisePlanning = True

        Me.ClasseGestion.Semaines.Enregistrement.EndEdit()
        Me.f_Charger_Semaine_Courante()
    End Sub


    '**********************************************************************************************************************************************
    ' Choix du jour type d'un jour de la semaine
    '**********************************************************************************************************************************************
    Private Sub btn_Action0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Action6.Click, btn_Action5.Click, btn_Action4.Click, btn_Action3.Click, btn_Action2.Click, btn_Action1.Click, btn_Action0.Click
        Dim n_jour As Integer
        Dim lbl_Nom_Jour As Label
        Dim str_Code_Type_Jour As String = String.Empty

        Dim enr_Jour As dsCalendrier.SEMAINE_TYPERow = Nothing

        '- determine le jour en cours de saisie 
        '--------------------------------------
        Dim btn_Action As Button = CType(sender, Button)
        n_jour = CInt(btn_Action.Tag)

        'Nom du jour
        lbl_Nom_Jour = CType(Panel_Droite.Controls("lbl_JourType" & n_jour - 1), Label)
        'n_jour - 1 car lundi =0 dans la DB 

        '- determine si le label jour existe 
        str_Code_Type_Jour = Me.Recherche_Code_Jour_Type(n_jour)
        If Not lbl_Nom_Jour Is Nothing Then    'Jour ouvré
            '- cherche s'il existe une valeur dans le label jour 

            str_Code_Type_Jour = Me.f_Affiche_Picker_Jour_Type(str_Code_Type_Jour)
            Me.f_Change_Code_Jour_Type(n_jour, str_Code_Type_Jour, True)
            Me._blnActualisePlanning = True
        End If

    End Sub

    Private Sub lis_Semaines_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lis_Semaines.DoubleClick
        Me.fm_Bascule_Splitter()
    End Sub


    '**********************************************************************************************************************************************
    ' Choix de la semaine type annuelle
    '**********************************************************************************************************************************************
    Private Sub txt_Semaines_Type_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Semaines_Type.RightButtonClick

        ' A new year record is saved before the picker is shown.
        If Me.ClasseGestion.Annees.EstNouveau Then
            'enregistre le précédent enregistrement 
            If Me.ClasseGestion.Annees.Valider(-1) Then
                Me.ClasseGestion.Annees.Enregistrer()
            End If
        End If

        ' With no current year record, the selected year is looked up and is created only if it
        ' does not exist.
        If Me.ClasseGestion.Annees.Enregistrement Is Nothing Then
            'pas d'enregistrement en cours donc on en créait un
            If Not Me.ClasseGestion.Annees.SetAnneeCourante(CInt(Me.upd_Annee.Value)) Then
                Me.ClasseGestion.Annees.Ajouter(ClasseGestion.CodeCalendrier, CInt(Me.upd_Annee.Value))

            End If
        End If

        'affichage du picker pour le jour 
        Me.ClasseGestion.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE = Me.f_Affiche_Picker_Semaine_Type(Me.ClasseGestion.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE, False)

        'venifie si l'enregistrement est valide 
        If Me.ClasseGestion.Annees.Valider(-1) Then
            Me.ClasseGestion.Annees.Enregistrer()
        End If

        Me._blnActualisePlanning = True

        'affichage du libelle de la semaine type annuelle 
        If Not Me.ClasseGestion.Annees.Enregistrement.SEMAINE_TYPERow Is Nothing Then
            Me.txt_Semaines_Type.BoxText = Me.ClasseGestion.Annees.Enregistrement.SEMAINE_TYPERow.LIB_SEMAINE_TYPE

            If Me.ClasseGestion.Annees.Valider(-1) Then
                Me.ClasseGestion.Annees.Enregistrer()
            End If

            ' Copying needs an annual typical week, so the copy button follows whether one is set.
            ' In consultation mode it is never enabled here.
            If Me._ModeSaisie <> eModeSaisie.Consulter Then
                Me.btn_Copier.Enabled = True
            End If
        Else
            ' Clearing the annual typical week also unchecks the annual checkbox.
            Me.txt_Semaines_Type.BoxText = String.Empty
            Me.chk_SemaineType_Annuelle.Checked = False
            Me.btn_Copier.Enabled = False
        End If

        Me.f_Active_Controles_Semaine()
        ' The selected row's Tag is cast to Date, so a week must be selected when this runs.
        Me.f_Affiche_Information_Semaine(CDate(f_getSelectedItem.Tag))
        If Me.ClasseGestion.Semaines.Find(CDate(f_getSelectedItem.Tag)) Then
            Me.f_Charger_Semaine_Courante()
        Else
            Me.f_Charger_Semaine_Type_Annuelle()
        End If


    End Sub
    '''""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    '''
    ''' Gestion du jour type par défaut
    '''
    ''' """"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    Private Sub chk_JourType0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_JourType5.Click, chk_JourType6.Click, chk_JourType4.Click, chk_JourType3.Click, chk_JourType2.Click, chk_JourType1.Click, chk_JourType0.Click
        Dim str_Code_Jour_Type As String
        Dim str_Code_Jour_Type_Defini As String
        Dim n_et_Jour As Integer
        Dim bln_Semaine_Exceptionnelle_Creee As Boolean = False
        Dim bln_FLAG_JOUR_CHOME_Semaine_Type As Boolean

        Dim cbo_JourType As CheckBox = CType(sender, CheckBox)

        'Récup le numéro du jour concerné
        n_et_Jour = System.Convert.ToInt32(cbo_JourType.Tag)

        ' A click on a checkbox that is not enabled is flipped back, and the code below then acts
        ' on that restored state.
        If Not cbo_JourType.Enabled = True Then
            'on bloque toute action si le controle n'est pas en mode de saisie 
            cbo_JourType.Checked = Not (cbo_JourType.Checked)
        End If

        If cbo_JourType.Checked = True Then
            'Si c'est  checké, alors activation du jour type
            '------------------------------
            If Me.ClasseGestion.Semaines.Enregistrement Is Nothing OrElse Me.ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False Then
                'pas de jour type exceptionnel actif , on le créer donc 
                '=======================================================

                'Si non, création de la semaine execptionnelle
                If Me.f_Creation_Semaine_Exceptionnelle() = False Then Exit Sub

                'Détection que le jour type pour cette semaine a été crée
                '**************************************************************************
                bln_Semaine_Exceptionnelle_Creee = True
            End If

            'cas ou semaine exceptionnel pas actif donc pas de jour d'existant 
            str_Code_Jour_Type_Defini = String.Empty
            ' Reset before the call so that a day with nothing defined in the exceptional week
            ' reads as blank and not worked.
            bln_FLAG_JOUR_CHOME_Semaine_Type = False

            'on récupere le code de ce jour type depuis la semaine exceptionnelle 
            '********************************************************************
            Me.ClasseGestion.Semaines.Est_Jour_Definit(n_et_Jour, str_Code_Jour_Type_Defini, bln_FLAG_JOUR_CHOME_Semaine_Type, False)


            'prompt pour le choix du jour type 
            '*********************************
            str_Code_Jour_Type = Me.f_Affiche_Picker_Jour_Type(String.Empty)

            If str_Code_Jour_Type.Trim.Length > 0 Then
                'pour ajout dans la semaine exceptionnelle 
                If str_Code_Jour_Type_Defini.Trim.Length > 0 Then
                    'un jour est déjà défini pour ce jour dans la semaine exceptionnelle 
                    'on le redéfinit avant d'appliquer le nouveau jour type 
                    Me.ClasseGestion.Semaines.Definit_Jour(n_et_Jour, True, "")

                End If
                Me.f_Change_Code_Jour_Type(n_et_Jour, str_Code_Jour_Type, True)

                Me.f_Actualise_Liste(Me.f_getSelectedItem(), Me.ClasseGestion.Semaines.Enregistrement)

            Else
                'on force le control a level donc a changer la valeur en cours 
                'et ce qui est consitement avec l'enregistrement de semaine 
                cbo_JourType.Checked = False

                If bln_Semaine_Exceptionnelle_Creee Then
                    Me.f_Suppression_Semaine_Exceptionnelle("")
                    Me.ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False
                    Me.ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = ""
                    Me.ClasseGestion.Semaines.Valider(-1)
                    Me.ClasseGestion.Semaines.Enregistrer()
                End If
            End If

        Else

            'supprime le jour type associé 
            Me.f_Change_Code_Jour_Type(n_et_Jour, "", True)
            Me.f_Actualise_Liste(Me.f_getSelectedItem(), Me.ClasseGestion.Semaines.Enregistrement)

            Me.f_Supprime_Semaine_Courante()
        End If

        'Action terminés, on rajoute le plan concerné
        Me._blnActualisePlanning = True

    End Sub


#End Region

End Class
