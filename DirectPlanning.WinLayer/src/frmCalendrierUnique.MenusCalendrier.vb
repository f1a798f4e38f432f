Imports DirectPlanning.AppLayer
Imports CalreVo.Controls

Partial Public Class frmCalendrierUnique
    Inherits System.Windows.Forms.Form

    '-- Déclaration des variables Locales

#Region " ACTUALISER FORMULAIRE : GRILLE, DETAIL JOURS,SEMAINES"

    '****************************************************************
    'Procédure : f_Actualise_Colonne
    'Action    : Actualise une colonne précise du calendrier
    'Paramètre : p_intColonne : l'index de la colonne à actualiser
    '****************************************************************
    Private Sub f_Actualise_Colonne(ByVal p_intColonne As Integer)
        Dim strCodeCal As String = String.Empty
        Dim Calendrier As VSDataGridViewColumn = gri_Calendrier.Columns(p_intColonne)
        Dim strLibelle As String = String.Empty
        Dim dteDateSem As DateTime
        Dim strCodeSem As String

        ' This routine sets the flag back to False at its end rather than restoring the earlier
        ' value. A caller that set it beforehand finds it cleared on return.
        _blnActionEncours = True
        'Actualiser en-tête semaine
        Calendrier.HeaderText = _oCtrlCalendriers.getLibSemaineAnnuelle(CType(_oCtrlCalendriers.Calendrier_Unique, String), _oAnneeCourante)
        For Each oRow As VSDataGridViewRow In gri_Calendrier.Rows
            f_Actualise_Cellule(Calendrier.Index, oRow.Index)
        Next
        _blnActionEncours = False

        ' The column is redrawn after the flag is released.
        Me.gri_Calendrier.InvalidateColumn(p_intColonne)

    End Sub
    '****************************************************************
    'Procédure : f_Actualise_Ligne
    'Action    : Actualise une ligne du calendrier donnée par son index
    'Arguments : p_intLigne : index de la ligne à actualiser
    '****************************************************************
    Private Sub f_Actualise_Ligne(ByVal p_intLigne As Integer)
        Dim oSemaine As claAppGestionSemaine
        Dim strLibelle As String = String.Empty
        Dim dteDateSem As DateTime
        Dim strCodeSem As String = String.Empty

        ' Si l'index de ligne pointe en dehors du tableau de la grille
        'on sort
        If p_intLigne < 0 OrElse p_intLigne > Me.gri_Calendrier.Rows.Count - 1 Then
            Exit Sub
        End If

        dteDateSem = f_getDateLigne(p_intLigne)

        ' Unlike f_Actualise_Colonne, the flag is given back the value the caller had set on
        ' exit.
        Dim blnActionEncoursPrec As Boolean = _blnActionEncours
        _blnActionEncours = True
        oSemaine = _oCtrlCalendriers.getSemaineHebdo(_oCtrlCalendriers.Code_Calendrier_Unique, dteDateSem)


        If Not oSemaine Is Nothing Then
            Me.gri_Calendrier.Rows(p_intLigne).Cells(4).Value = oSemaine.Enregistrement.COD_SEMAINE_TYPE
            Me.gri_Calendrier.Rows(p_intLigne).Cells(5).Value = oSemaine.Enregistrement.LIB_SEMAINE_TYPE
        Else
            Me.gri_Calendrier.Rows(p_intLigne).Cells(4).Value = String.Empty
            Me.gri_Calendrier.Rows(p_intLigne).Cells(5).Value = String.Empty
        End If

        'Actualisation du calendrier machine
        For Each oColumn As VSDataGridViewColumn In gri_Calendrier.Columns
            f_Actualise_Cellule(oColumn.Index, p_intLigne)
        Next
        _blnActionEncours = blnActionEncoursPrec

        Me.gri_Calendrier.InvalidateRow(p_intLigne)

    End Sub

#End Region

#Region " GESTION DES MENUS DU CALENDRIER "

    Private Sub f_Ajoute_Menu_Cellule(ByRef p_Menu As ContextMenuStrip)
        Dim MenuModifierJourType As ToolStripMenuItem
        Dim Separator As ToolStripItem = Nothing


        ' Si pas en lecture seule et un code semaine existe pour l'année et que la semaine n'est ni vide ni JF.
        If (Not _oCtrlCalendriers.Lecture_Seule) AndAlso _oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante).Trim().Length <> 0 _
            AndAlso Not _blnEchelleDeTemps Then

            'add at runtime
            MenuModifierJourType = DirectCast(p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3186", "Modifier Jour Type")), ToolStripMenuItem)
            ' Each sub-menu item carries its day type code in Tag, which f_Menu_Modifier_Jour_Type
            ' reads back.
            f_Ajoute_Sous_Menu_JourType(MenuModifierJourType, AddressOf f_Menu_Modifier_Jour_Type)

            ' Ajoute du menu froid pour affichage du détail des jours
            MenuModifierJourType = DirectCast(p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3073", "Afficher détail"), Nothing, AddressOf f_Menu_Afficher_Detail), ToolStripMenuItem)
            MenuModifierJourType.Checked = _blnAfficheDetail

            If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Cell Then
                Separator = p_Menu.Items.Add("-")
                p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3157", "Copier sélection"), Nothing, AddressOf f_Menu_Copier_Cellules)
            End If

            If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Cell Then
                p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3158", "Copier sélection vers machine ..."), Nothing, AddressOf f_Menu_Copier_Cellules_Machines)
            End If

            ' Paste depends on what the controller holds from the last copy, not on the current
            ' selection type.
            If (_oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Cell) Then
                ' A separator is added before the paste entry only if the copy entries did not
                ' already add one.
                If Separator Is Nothing Then
                    Separator = p_Menu.Items.Add("-")
                End If
                p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3159", "Coller sélection"), Nothing, AddressOf f_Menu_Coller_Cellules)
            End If
            p_Menu.Items.Add("-")

            p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3187", "Sélectionner tout"), Nothing, AddressOf f_Menu_Tout_Selectionner)
            p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1169", "Supprimer"), Nothing, AddressOf f_Menu_Effacer_Contenu_Cellule)
        Else
            ' Ajoute du menu froid pour affichage du détail des jours
            MenuModifierJourType = DirectCast(p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3073", "Afficher détail"), Nothing, AddressOf f_Menu_Afficher_Detail), ToolStripMenuItem)
            MenuModifierJourType.Checked = _blnAfficheDetail
        End If
    End Sub

    '****************************************************************
    'Procédure  : f_Menu_Modifier_Jour_Type
    'Action     : Affecte un jour type à une cellule de la grille
    'Signature  : Private Sub f_Menu_Modifier_Jour_Type(ByVal sender As Object, _
    '                                            ByVal e As System.EventArgs) _
    'Paramètres : sender : l'objet ayant déclenché l'évènement
    '****************************************************************
    Private Sub f_Menu_Modifier_Jour_Type(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strJourType As String = CStr(CType(sender, ToolStripMenuItem).Tag)
        Dim dteDate As DateTime
        Dim intJour As Integer

        'on utilise ce flag pour empêcher toute actualisation de la grille
        'intempestive lors de la mise à jour de la base.
        'En effet cet évènement déclenche celui de la modification de 
        'cellule, or celui-ci actualise la cellule à la fin de son code 
        'via la procédure f_Actualise_Etat_Cellule
        'Voir aussi la procédure gri_Calendrier_CellValueChanging
        _blnActionEncours = True

        'Accès au jour à modifier
        Select Case gri_Calendrier.CurrentSelectionType
            Case eDataGridViewTypeSelection.Cell
                For Each coordonnees As sDataGridViewCellCoordinate In gri_Calendrier.CurrentSelectionCells.Values
                    'Si la colonne n'est pas dans les colonnes des codes jour 
                    If coordonnees.Column < 6 OrElse (coordonnees.Column - 6) Mod 3 <> 0 Then
                        Continue For
                    End If
                    ' Day-code columns start at 6 and repeat every 3 columns. Day = (column - 6) /
                    ' 3 + 1, so column 6 is day 1, column 9 is day 2 and column 24 is day 7.
                    intJour = CInt((coordonnees.Column - 6) / 3 + 1)
                    dteDate = f_getDateLigne(coordonnees.Row)
                    ' The "SUPP" menu tag becomes an empty day type. strJourType is overwritten
                    ' here, so every later cell in this loop also gets the empty value.
                    If strJourType = "SUPP" Then
                        strJourType = String.Empty
                    End If
                    _oCtrlCalendriers.set_Jour_Type(_oCtrlCalendriers.Code_Calendrier_Unique, dteDate, intJour, strJourType, False, True)

                    f_Actualise_Ligne(coordonnees.Row)
                    _blnActualisePlanning = True

                Next
            ' A row selection assigns no day type.
            Case eDataGridViewTypeSelection.Rows
            Case eDataGridViewTypeSelection.Columns
                For Each intColumn As Integer In gri_Calendrier.CurrentSelectionColumns.Values
                    'Si la colonne n'est pas dans les colonnes des codes jour 
                    If intColumn < 6 OrElse (intColumn - 6) Mod 3 <> 0 Then
                        Continue For
                    End If
                    ' A column selection sets that day for every row, then redraws the column once
                    ' instead of row by row.
                    intJour = CInt((intColumn - 6) / 3 + 1)
                    For intRow As Integer = 0 To (Me.gri_Calendrier.RowCount - 1)
                        dteDate = f_getDateLigne(intRow)

                        _oCtrlCalendriers.set_Jour_Type(_oCtrlCalendriers.Code_Calendrier_Unique, dteDate, intJour, If(strJourType = "SUPP", String.Empty, strJourType), False, False)
                    Next

                    f_Actualise_Colonne(intColumn)
                    _blnActualisePlanning = True
                Next

        End Select
        ' Actualisation du détail
        f_Rafraichir_Detail()

        'déblocage pour de nouveau permettre toute actualisation de la grille
        Me._blnActionEncours = False
    End Sub
    Private Sub f_Menu_Modifier_Semaine_Type(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oSemaineHebdo As claAppGestionSemaine
        Dim strCodeSem As String = CStr(CType(sender, ToolStripMenuItem).Tag)
        Dim dteDate As DateTime
        Dim row As Integer


        'on utilise ce flag pour empêcher toute actualisation de la grille
        'intempestive lors de la mise à jour de la base.
        'En effet cet évènement déclenche celui de la modification de 
        'cellule, or celui-ci actualise la cellule à la fin de son code 
        'via la procédure f_Actualise_Etat_Cellule
        'Voir aussi la procédure gri_Calendrier_CellValueChanging
        _blnActionEncours = True

        'Accès au jour à modifier
        Select Case gri_Calendrier.CurrentSelectionType
            ' A cell selection assigns no week type.
            Case eDataGridViewTypeSelection.Cell
            Case eDataGridViewTypeSelection.Rows
                For Each row In gri_Calendrier.CurrentSelectionRows.Values
                    dteDate = f_getDateLigne(row)
                    ' The week type code comes from the menu item's Tag.
                    _oCtrlCalendriers.set_Semaine_Hebdomadaire(_oCtrlCalendriers.Code_Calendrier_Unique, dteDate, strCodeSem)
                    oSemaineHebdo = _oCtrlCalendriers.getSemaineHebdo(_oCtrlCalendriers.Code_Calendrier_Unique, dteDate)
                    If Not oSemaineHebdo Is Nothing Then
                        Me.gri_Calendrier.Rows(row).Cells(4).Value = oSemaineHebdo.Enregistrement.COD_SEMAINE_TYPE
                        Me.gri_Calendrier.Rows(row).Cells(5).Value = oSemaineHebdo.Enregistrement.LIB_SEMAINE_TYPE
                    End If
                    ' The planning is flagged for refresh whether or not the assignment changed
                    ' anything.
                    _blnActualisePlanning = True
                    f_Actualise_Ligne(row)
                Next

        End Select
        'déblocage pour de nouveau permettre toute actualisation de la grille
        Me._blnActionEncours = False
        ' Actualisation du détail
        f_Rafraichir_Detail()

    End Sub

    Private Sub f_Menu_Copier_Cellules(ByVal sender As Object, ByVal e As System.EventArgs)
        f_Copier_Selection(False)
    End Sub

    Private Sub f_Menu_Coller_Cellules(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim OptionsDefaut As sOptionsCopie = New sOptionsCopie
        OptionsDefaut.Defaut()
        ' Same rule as the cell case in f_Coller_Element: no week type is pasted onto a public
        ' holiday.
        OptionsDefaut.blnJoursFeries = False
        f_Coller_Cellules(OptionsDefaut)
    End Sub

    Private Sub f_Coller_Cellules(ByVal p_Options As sOptionsCopie)
        Dim Coordonnees As sDataGridViewCellCoordinate = f_getTopCellCurrentSelection()

        'mémorisation des coordonnées de la cellule en cours
        _intCurrentColumnLocation = Coordonnees.Column 'origine de la destination de la copie
        _intCurrentRowLocation = Coordonnees.Row 'origine de la destination de la copie

        ' Refusal exits before the form is suspended, so no resume is needed on this path.
        If Not f_Controle_Destination_Copie() Then
            f_Affiche_MessageCopieImpossible()
            Exit Sub
        End If

        ' Paired with Formulaire_Suspendre(False) below. Any new early exit between the two must
        ' also resume the form.
        Me.Formulaire_Suspendre(True)

        ' Collage des cellules
        If _oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.Cell Then
            'lancement de la copie
            If _oCtrlCalendriers.CurrentCopyDays.Count = 1 Then
                f_Coller_Cellule_Unique(p_Options)
            Else
                f_Coller_Cellules_Multiples(p_Options)
            End If
        End If

        'Actualisation du détail de la semaine
        f_Rafraichir_Detail()

        Me.Formulaire_Suspendre(False)

    End Sub

    Private Sub f_Rafraichir_Detail()
        ' The week detail must be recomputed before it is displayed, or f_Actualise_Detail shows
        ' the previous values.
        Me._sDetailSemaineCourante = Me.f_Calcul_Detail_Semaine()
        'Affichage du détail de la semaine 
        f_Actualise_Detail()

    End Sub


    Private Sub f_Coller_Cellule_Unique(ByVal p_Options As sOptionsCopie)
        Dim dteDateSemDest As Date
        Dim dteDateSemOrig As DateTime
        Dim intColDest As Integer
        Dim intColOrig As Integer
        Dim intLigDest As Integer
        Dim intLigOrig As Integer
        Dim intColOrigine As Integer
        Dim intLigOrigine As Integer
        Dim intJourOrig As Integer
        Dim intJourDest As Integer
        Dim intLigDestination As Integer
        Dim intColDestination As Integer
        ' Source and destination are both the form's single calendar, so a paste differs only by
        ' week date and day number.
        Dim strCodeCalDest As String = _oCtrlCalendriers.Code_Calendrier_Unique
        Dim strCodeCalOrig As String = _oCtrlCalendriers.Code_Calendrier_Unique

        'La destination est constituées de la grille de destination 
        'cààdu calendrier en cours 

        'Si le type de la copie en cours est Cell
        Select Case gri_Calendrier.GetCopieEnCours.CopyType
            Case eDataGridViewTypeSelection.Cell
                ' Only a single-element copy is handled here. Larger copies go through
                ' f_Coller_Cellules_Multiples.
                If gri_Calendrier.GetCopieEnCours.Count > 1 Then Exit Sub

                intColOrig = gri_Calendrier.GetCopieEnCours.OriginColumn
                intLigOrig = gri_Calendrier.GetCopieEnCours.OriginRow
                intColDest = _intCurrentColumnLocation
                intLigDest = _intCurrentRowLocation

                intColOrigine = intColOrig
                intLigOrigine = intLigOrig

                'la date de la semaine de départ
                dteDateSemOrig = f_getDateLigne(intLigOrigine)

                For Each coordDest As sDataGridViewCellCoordinate In gri_Calendrier.CurrentSelectionCells.Values
                    intColDestination = coordDest.Column
                    intLigDestination = coordDest.Row

                    'la date de la semaine de destination
                    dteDateSemDest = f_getDateLigne(intLigDestination)

                    'le jour de départ et de destination
                    intJourOrig = CInt((intColOrigine - 6) / 3 + 1)
                    intJourDest = CInt((intColDestination - 6) / 3 + 1)

                    'lancement de la copie
                    If _oCtrlCalendriers.Copie_Jour(strCodeCalDest, dteDateSemOrig, intJourOrig, strCodeCalOrig, dteDateSemDest, intJourDest, p_Options) Then
                        f_Actualise_Cellule(intColDestination, intLigDestination)
                        _blnActualisePlanning = True

                    End If

                Next

        End Select
    End Sub

    Private Sub f_Coller_Cellules_Multiples(ByVal p_Options As sOptionsCopie)
        Dim dteDateSemDest As Date
        Dim dteDateSemOrig As DateTime
        Dim intColDest As Integer
        Dim intColOrig As Integer
        Dim intLigDest As Integer
        Dim intLigOrig As Integer
        Dim intColOrigine As Integer
        Dim intLigOrigine As Integer
        Dim intJourOrig As Integer
        Dim intJourDest As Integer
        Dim intLigDestination As Integer
        Dim intColDestination As Integer
        Dim strCodeCalDest As String
        Dim strCodeCalOrig As String

        If gri_Calendrier.GetCopieEnCours.CopyType = eDataGridViewTypeSelection.Cell Then
            intColOrig = gri_Calendrier.GetCopieEnCours.OriginColumn
            intLigOrig = gri_Calendrier.GetCopieEnCours.OriginRow
            intColDest = _intCurrentColumnLocation
            intLigDest = _intCurrentRowLocation
            strCodeCalDest = _oCtrlCalendriers.Code_Calendrier_Unique
            strCodeCalOrig = _oCtrlCalendriers.Code_Calendrier_Unique

            For Each coordOrig As VsDataGridViewCopyElement In gri_Calendrier.GetCopieEnCours
                ' Each copied element keeps its offset from the copy origin, and the paste
                ' reproduces it from the top-left selected cell. Example: origin column 6 row 2,
                ' offset X 3 Y 1 gives source column 9 row 3. With the destination top cell at
                ' column 12 row 5, the target is column 15 row 6, which is day 4 of that row's
                ' week.
                intColOrigine = intColOrig + coordOrig.Decalage_Reference_X
                intLigOrigine = intLigOrig + coordOrig.Decalage_Reference_Y
                intColDestination = intColDest + coordOrig.Decalage_Reference_X
                intLigDestination = intLigDest + coordOrig.Decalage_Reference_Y

                'les dates de la semaines de départ et de ligne de destination
                dteDateSemOrig = f_getDateLigne(intLigOrigine)
                dteDateSemDest = f_getDateLigne(intLigDestination)

                'le jour de départ et de destination
                intJourOrig = (intColOrigine - 6) Mod 3
                If intJourOrig <> 0 Then Continue For
                intJourDest = (intColDestination - 6) Mod 3

                If intJourDest <> 0 Then Continue For

                intJourOrig = CInt((intColOrigine - 6) / 3 + 1)
                intJourDest = CInt((intColDestination - 6) / 3 + 1)

                'lancement de la copie
                If _oCtrlCalendriers.Copie_Jour(strCodeCalDest, dteDateSemOrig, intJourOrig, strCodeCalOrig, dteDateSemDest, intJourDest, p_Options) Then
                    f_Actualise_Cellule(intColDestination, intLigDestination)
                    _blnActualisePlanning = True
                End If
            Next

        End If
    End Sub

    Private Sub f_Menu_Coller_Cellules_Options(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmCopie As New frmOptionsCopie(_oBag)
        frmCopie.Formulaire_Configurer(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3062", "Coller avec options ..."), _
                                            _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3063", "Sélectionnez les éléments à coller :"), _
                                             _OptionsCopieCourante, False, False, False)
        ' Cancelling pastes nothing and keeps the previous options. On OK the options are kept, so
        ' the next dialog opens with them.
        If frmCopie.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _OptionsCopieCourante = frmCopie.Options
            f_Coller_Cellules(_OptionsCopieCourante)
        End If
    End Sub


    Private Sub f_Menu_Tout_Selectionner(sender As Object, e As System.EventArgs)
        gri_Calendrier.SelectAll()
    End Sub

    Private Sub f_Menu_Coller_Cellules_Machines(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FormSelectionCopieVers As New frmSelectionCopieVers(_oBag, _oPlanning)
        Dim listCalendrierTriés As New List(Of DateTime)
        Dim strCodeCalendrierSource As String = String.Empty
        Dim intIndex As Integer

        ' The dialog receives the resource of the calendar currently held in the copy.
        FormSelectionCopieVers.CodeRessourceCopiee = _oCtrlCalendriers.get_Code_Ressource_Calendrier(_oCtrlCalendriers.CurrentCopyCalendar)

        FormSelectionCopieVers.Formulaire_Configurer(_OptionsCopieCourante, True, True)

        If FormSelectionCopieVers.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            ' Recopie de la seleciton dans la copie en cours attention 
            For Each semaine As sCopieSemaine In _oCtrlCalendriers.CurrentCopyWeeks
                listCalendrierTriés.Add(semaine.dteDateSemaine)
                strCodeCalendrierSource = semaine.strCodeCalendrier
            Next semaine

            Me.gri_Calendrier.ClearSelection()
            For Each codeRessource As String In FormSelectionCopieVers.Selection
                ' Cette boucle permet de copier sur un calendrier avec le même code ressource.
                ' Ceci suppose qu'il ne peut exister qu'un seul code ressource sur toutes les colonnes. 
                For intIndex = 0 To gri_Calendrier.Columns.Count - 1
                    Dim oCalendrier As sTagCalendrier = f_getColonneTag(intIndex)
                    ' Skips columns with a blank calendar code, columns of other resources, and
                    ' the source calendar itself, so a calendar is never copied onto itself.
                    If oCalendrier.strCodeCal.Trim().Length > 0 AndAlso oCalendrier.strCodeRes = codeRessource AndAlso strCodeCalendrierSource <> oCalendrier.strCodeCal Then
                        For Each dteDateSem As DateTime In listCalendrierTriés
                            'Pour chaque semaine à recopier on lance _oCtrlCalendriers.Copie_Semaine
                            'liste des semaines à copier
                            If _oCtrlCalendriers.Copie_Semaines(strCodeCalendrierSource, dteDateSem, oCalendrier.strCodeCal, dteDateSem, FormSelectionCopieVers.Options) Then
                                _blnActualisePlanning = True
                            End If
                        Next dteDateSem
                    End If
                Next intIndex
            Next

            ' Only the rows of the copied weeks are refreshed, not the whole grid.
            For Each dteDateSem As DateTime In listCalendrierTriés
                ' Actualisation des lignes
                f_Actualise_Ligne(f_getLigneDate(dteDateSem))
            Next dteDateSem

        End If

    End Sub
    Private Sub f_Menu_Effacer_Contenu_Cellule(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'on le sait déjà à cet endroit, la cellule courante est valide
        f_Efface_Contenu()

    End Sub

    Private Sub f_Ajoute_Menu_Colonne(ByRef p_Menu As ContextMenuStrip)
        Dim MenuAfficheDetail As ToolStripMenuItem
        Dim Separator As ToolStripItem = Nothing
        'Ajout du menu froid permettant l'affichage du détail des semaines
        ' Si pas en lecture seule et un code semaine existe pour l'année
        ' et que la semaine n'est ni vide ni JF.
        If (Not _oCtrlCalendriers.Lecture_Seule) AndAlso _oCtrlCalendriers.getCodeSemaineAnnuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante).Trim().Length <> 0 _
            AndAlso Not _blnEchelleDeTemps Then

            MenuAfficheDetail = DirectCast(p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3073", "Afficher détail"), Nothing, AddressOf f_Menu_Afficher_Detail), ToolStripMenuItem)
            MenuAfficheDetail.Checked = _blnAfficheDetail

            Separator = p_Menu.Items.Add("-")
            p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3166", "Sélectionner toutes les colonnes"), Nothing, AddressOf f_Menu_Select_Colonnes)

        Else
            ' Ajout du menu froid pour affichage du détail des semaines
            MenuAfficheDetail = DirectCast(p_Menu.Items.Add(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3073", "Afficher détail"), Nothing, AddressOf f_Menu_Afficher_Detail), ToolStripMenuItem)
            MenuAfficheDetail.Checked = _blnAfficheDetail
        End If

    End Sub

    Private Sub f_Menu_Modifier_Semaine_Type_Annuelle(ByVal p_strCodeSem As String)

        ' Cas ou la semaine type n'est pas sélectionnée par l'utilisateur

        ' On attribue la semaine à la place du jour férié
        _oCtrlCalendriers.set_Semaine_Annuelle(_oCtrlCalendriers.Code_Calendrier_Unique, _oAnneeCourante, p_strCodeSem)
        ' The planning is flagged for refresh before the full reload, because the change of week
        ' type clears the day types.
        _blnActualisePlanning = True

        ' Actualisation complète, car les valeurs de jour type ont été
        ' effacées par le changement de semaine type.

        ' Actualisation de la liste et de la grille et des libellés.
        f_Actualiser_Liste()


    End Sub


    Private Sub f_Menu_Copier_Calendrier(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'avant tout ajout d'un calendrier à la copie en cours
        'il faut d'abord créer un nouveau copie dans le contrôleur

        ' Menu copie
        f_Copier_Selection()

    End Sub

    'Procédure : f_Copier_Selection
    'Action    : Transfère la sélection en cours dans le contrôleur pour copie
    '            Gère les cas jours, semaines et colonnes.
    'Paramètre : p_blnSansMessage
    Private Sub f_Copier_Selection(Optional p_blnSansMessage As Boolean = False)
        Dim blnUnCalendrierCopie As Boolean = False
        Dim oColumn As VSDataGridViewColumn
        Dim oCopySemaine As sCopieSemaine = Nothing
        Dim Coordinates As sDataGridViewCellCoordinate

        Select Case gri_Calendrier.CurrentSelectionType
            Case eDataGridViewTypeSelection.Columns

                'si la grille est maintenant en mode sélection de type colonnes
                'alors certaines colonnes sont concernées par l'action en cours
                If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Columns Then

                    'on parcourt toutes les colonnes de la sélection de colonnes
                    _oCtrlCalendriers.Debute_Semaines()
                    For Each intColumn As Integer In gri_Calendrier.CurrentSelectionColumns.Values
                        For Each Coordinates In gri_Calendrier.CurrentSelectionCells.Values
                            If Coordinates.Column <> intColumn Then
                                Continue For
                            End If
                            ' le code calendrier est déterminé à la volée
                            'en fonction de la date de la ligne.
                            oCopySemaine.dteDateSemaine = f_getDateLigne(Coordinates.Row)

                            'le code calendrier est déterminé à la volée
                            'en fonction de colonne. (Raison : colonne groupée)
                            oCopySemaine.strCodeCalendrier = f_getColonneTag(Coordinates.Column).strCodeCal

                            _oCtrlCalendriers.Add_Copie_Semaines(oCopySemaine)
                        Next

                        gri_Calendrier.Copier()

                        'on ajoute le calendrier au contrôleur de calendrier
                        'pour pouvoir le retrouver lors du collage
                        oColumn = gri_Calendrier.Columns(intColumn)
                        If Not oColumn.Tag Is Nothing Then
                            ' The calendar is also registered so the calendar paste can find it by
                            ' code.
                            _oCtrlCalendriers.Copie_Calendrier(CType(oColumn.Tag, sTagCalendrier).strCodeCal)
                            gri_Calendrier.Copier()
                            blnUnCalendrierCopie = True
                        End If
                    Next
                End If
            Case eDataGridViewTypeSelection.Rows

                If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Rows _
                        AndAlso gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Rows _
                        AndAlso _
                    _oCtrlCalendriers.Debute_Semaines() Then
                    'on parcourt toutes les lignes de la sélection de lignes
                    For Each intRow As Integer In gri_Calendrier.CurrentSelectionRows.Values
                        ' le code calendrier est déterminé à la volée
                        'en fonction de la date de la ligne.
                        oCopySemaine.dteDateSemaine = f_getDateLigne(intRow)

                        'le code calendrier est déterminé à la volée
                        'en fonction de colonne. (Raison : une seule colonne)
                        oCopySemaine.strCodeCalendrier = _oCtrlCalendriers.Code_Calendrier_Unique
                        _oCtrlCalendriers.Add_Copie_Semaines(oCopySemaine)
                    Next
                    gri_Calendrier.Copier()
                End If

            Case eDataGridViewTypeSelection.Cell

                'si la grille à exactemement 1 cellule de sélectionnée then
                'faire le traitement de copie

                'on utilise un controleur de calendriers ne devant que servir
                'pour les copies et rien d'autre. C'est pourquoi on le 
                'passe en "lecture seule".
                Dim oCtrlCalendriers As New claAppGestionSemaine(_oBag, _oPlanning)
                oCtrlCalendriers.Lecture_Seule = True

                'Copie Jour
                If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Cell Then
                    ' Day copying goes ahead only if the controller accepts starting a new day
                    ' copy.
                    If _oCtrlCalendriers.Debute_Copie_Jours() Then

                        'on parcourt toutes les cellules de la sélection et on lance la 
                        'copie de chaque cellule
                        Dim oCopyJour As sCopieSemaine

                        For Each Coordinates In gri_Calendrier.CurrentSelectionCells.Values
                            If (Coordinates.Column - 6) Mod 3 <> 0 Then
                                Continue For
                            End If

                            ' Le code semaine  est déterminé à la volée ne
                            'dépend pas de la colonne
                            'en fonction de la date de la ligne.
                            oCopyJour.dteDateSemaine = f_getDateLigne(Coordinates.Row)

                            'le numéro du jour domine sur la colonne car il 
                            'est déterminé en fonction de la colonne
                            oCopyJour.shtNumJour = CShort((Coordinates.Column - 6) / 3 + 1)
                            oCopyJour.strCodeCalendrier = _oCtrlCalendriers.Code_Calendrier_Unique

                            _oCtrlCalendriers.Add_Copie_Jour(oCopyJour)
                        Next
                        gri_Calendrier.Copier()
                    End If
                End If
        End Select

        'on active tout de suite la possibilité de coller puisque l'information
        'à coller est immédiatement accessible en mémoire
        tsb_Coller.Enabled = True

    End Sub

    Private Sub f_Menu_Coller_Calendrier(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OptionsDefaut As sOptionsCopie = New sOptionsCopie
        OptionsDefaut.Defaut()
        f_Coller_Calendrier(OptionsDefaut)
    End Sub

    Private Sub f_Menu_Coller_Calendrier_Options(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmCopie As New frmOptionsCopie(_oBag)
        frmCopie.Formulaire_Configurer(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3062", "Coller avec options ..."), _
                                            _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3063", "Sélectionnez les éléments à coller :"), _
                                             _OptionsCopieCourante, True, True, True)
        If frmCopie.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The chosen options are kept for the next paste with options.
            _OptionsCopieCourante = frmCopie.Options
            f_Coller_Calendrier(_OptionsCopieCourante)
        End If
    End Sub

    Private Sub f_Coller_Element()
        Dim OptionsDefaut As sOptionsCopie = New sOptionsCopie

        OptionsDefaut.Defaut()
        'En fonction du type sélectionné on sait s'il y a des cellules, 
        'des lignes ou des colonnes à coller
        Select Case _oCtrlCalendriers.CurrentCopyType
            Case eDataGridViewTypeSelection.Cell
                'Il faut positionner l'option de collage des jours fériés
                'à False afin de s'assurer qu'aucune semaine type ne sera 
                'collée à une date de jours férié
                OptionsDefaut.blnJoursFeries = False
                f_Coller_Cellules(OptionsDefaut)
            Case eDataGridViewTypeSelection.Rows
                OptionsDefaut.blnJoursFeries = False
                f_Coller_Lignes(OptionsDefaut)
            ' Calendar pastes keep the default options, including holidays, unlike the cell and
            ' row cases.
            Case eDataGridViewTypeSelection.Columns
                f_Coller_Calendrier(OptionsDefaut)
        End Select
    End Sub

    Private Sub f_Coller_Calendrier(ByVal p_sOptions As sOptionsCopie)
        Dim Calendrier As VSDataGridViewColumn
        Dim oCalendrier As sTagCalendrier

        If Not f_Controle_Destination_Copie() Then
            f_Affiche_MessageCopieImpossible()
            Exit Sub
        End If

        Me.Formulaire_Suspendre(True)

        ' Only a column selection pastes anything. For other selections, only the detail is
        ' refreshed.
        If gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.Columns Then
            'parcourt de toutes les colonnes sélectionnées
            For Each intColumn As Integer In gri_Calendrier.CurrentSelectionColumns.Values
                'Vérifier que la colonne sélectionnée indexe un calendrier

                Calendrier = gri_Calendrier.Columns(intColumn)
                ' Columns without a Tag hold no calendar and are skipped.
                If Not Calendrier.Tag Is Nothing Then

                    'on va chercher le tag associé à la colonne
                    oCalendrier = CType(Calendrier.Tag, sTagCalendrier)
                    'lancement de la copie dans le contrôleur
                    If _oCtrlCalendriers.Coller_Calendrier(oCalendrier.strCodeCal, _oAnneeCourante, p_sOptions) Then
                        f_Actualise_Colonne(intColumn)
                        _blnActualisePlanning = True
                    End If

                End If
            Next
        End If

        'Actualisation du détail dans la grille ou reste vide s'il n'y a qu'une cellule sélectionnée.
        f_Rafraichir_Detail()

        Me.Formulaire_Suspendre(False)
    End Sub

#End Region

End Class
