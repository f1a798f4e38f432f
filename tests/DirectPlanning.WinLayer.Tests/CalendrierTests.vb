Imports System.IO
Imports System.Reflection
Imports Xunit
Imports CalreVo.Controls
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer

''' <summary>
''' Les travaux du ruban Calendrier, conduits par leurs fenêtres sur le planning de démonstration
''' de l'atelier (une semaine type STANDARD, les jours types TRAVAIL et CHOME, un calendrier par
''' machine ; la tâche 2 de TOUR1, commencée, est du lundi 5 janvier 2026).
''' </summary>
Public Class CalendrierTests
    Inherits ProgrammeTests

    ''' <summary>
    ''' Each row of the calendar grids starts on a Monday; f_Ligne finds rows by this exact date at
    ''' midnight.
    ''' </summary>
    Private Shared ReadOnly LUNDI As New Date(2026, 1, 5)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts in modification with an
    ''' empty window record.
    ''' </summary>
    Public Sub New()
        ' Le planning en modification, comme une base passée en modification (le fichier
        ' .dpl2 s'ouvre en consultation)
        _frmMain.Planning.ModeSaisie = eModeSaisie.Modification
        ' The record is cleared so that the Take and Contains checks see only the windows of the
        ' current test.
        _colFenetres.Clear()
    End Sub

    <Fact>
    Public Sub J51_Semaine_Type_D_Une_Machine_Replanifie_Ses_Taches()
        ' FERMEE must exist before the menus open, because they list week types by code in their
        ' Tag.
        f_Ajouter_Semaine_Fermee()
        ' This is task 2's row, read again after the changes to see whether it was replanned.
        Dim l_oTache As dsTache.TACHERow = _frmMain.Planning.dsTache.TACHE.FindByID_TACHE(2)
        ' Precondition: TOUR1 works at 15:00 on LUNDI, so the later False comes from the change.
        Assert.True(f_Travaille("TOUR1", LUNDI.AddHours(15)))

        ' La semaine du 5 janvier de TOUR1 passe en semaine fermée par le menu de sa cellule
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Calendrier_Generale"),
                   Sub(l_oForm As Form)
                       ' The general calendar grid has one row per week and a column per machine
                       ' named with its code followed by _SEM.
                       Dim l_oGrille As VSDataGridView = f_Membre(Of VSDataGridView)(l_oForm, "gri_Calendrier")
                       ' A right-click on TOUR1's cell for the LUNDI week opens the grid's menu,
                       ' whose "Modifier Semaine Type" item has one subitem per week type.
                       Dim l_oMenu As ToolStripMenuItem = f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, "TOUR1_SEM")).
                           Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Modifier Semaine Type")
                       l_oMenu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) CStr(i.Tag) = "FERMEE").PerformClick()
                       ' La même semaine de FRAISE1 par la liste de sa cellule, ouverte d'un second clic
                       For l_intClic As Integer = 1 To 2
                           ' The first click selects the cell and the second opens its editor,
                           ' here a combo box.
                           f_Clic_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, "FRAISE1_SEM"), MouseButtons.Left)
                       Next
                       ' The combo receives the week type code, and EndEdit commits it to the row.
                       CType(l_oGrille.EditingControl, ComboBox).SelectedValue = "FERMEE"
                       l_oGrille.EndEdit()
                       ' La semaine suivante de FRAISE1, cliquée, et celle de POSTE1 (Ctrl+clic), fermées
                       ' par le menu de la première
                       Dim l_intSuivante As Integer = f_Ligne(l_oGrille, LUNDI.AddDays(7))
                       f_Clic_Cellule(l_oGrille, l_intSuivante, f_Colonne(l_oGrille, "FRAISE1_SEM"), MouseButtons.Left)
                       ' Also marking POSTE1's cell as selected stands for a Ctrl+click, so both
                       ' cells are selected when the menu opens.
                       l_oGrille.Rows(l_intSuivante).Cells("POSTE1_SEM").Selected = True
                       ' The menu of the first cell acts on all selected cells, which the POSTE1
                       ' checks below confirm.
                       l_oMenu = f_Menu_Cellule(l_oGrille, l_intSuivante, f_Colonne(l_oGrille, "FRAISE1_SEM")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Modifier Semaine Type")
                       l_oMenu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) CStr(i.Tag) = "FERMEE").PerformClick()
                       ' The form is closed after all three edits.
                       f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                   End Sub)

        Assert.Empty(_colErreurs)
        ' Single requires TOUR1 to have exactly one week row, the LUNDI week, now set to FERMEE.
        Assert.Equal("FERMEE", _frmMain.Planning.dsCalendrier.CALENDRIER_SEMAINE.Select("COD_CALENDRIER = 'TOUR1'").Cast(Of dsCalendrier.CALENDRIER_SEMAINERow).Single.COD_SEMAINE_TYPE_HEBDO)
        Assert.False(f_Travaille("TOUR1", LUNDI.AddHours(15)))
        Assert.False(f_Travaille("FRAISE1", LUNDI.AddHours(15)))
        ' POSTE1 works on LUNDI and is closed the week after, so only the two selected cells of
        ' that row changed.
        Assert.True(f_Travaille("POSTE1", LUNDI.AddHours(15)))
        Assert.False(f_Travaille("POSTE1", LUNDI.AddDays(7).AddHours(15)))
        ' Replanifiée : la tâche commencée de TOUR1 passe à la semaine suivante
        Assert.True(l_oTache.DATE_DEBUT_TACHE >= LUNDI.AddDays(7))

        ' La semaine de TOUR1 copiée, collée sur FRAISE1, puis copiée vers la machine POSTE1 :
        ' leurs tâches de la semaine (3 sur FRAISE1, 5 sur POSTE1) passent à la suivante
        For Each l_strMachine As String In {"FRAISE1", "POSTE1"}
            ' The lambda reads this copy to know which pass it is in.
            Dim l_strCible As String = l_strMachine
            f_Repondre(Sub() f_Cliquer("rbtCalendriers_Calendrier_Generale"),
                       Sub(l_oForm As Form)
                           ' Only the POSTE1 pass opens this dialog, through "Copier sélection
                           ' vers machine ...".
                           If TypeOf l_oForm Is frmSelectionCopieVers Then
                               Dim l_oArbre As VSTriStateTreeview = f_Membre(Of VSTriStateTreeview)(l_oForm, "trv_List")
                               ' Machines are the second level of the tree, tagged by code, and
                               ' only POSTE1 stays checked.
                               For Each l_oNoeud As TreeNode In l_oArbre.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode))
                                   If CStr(l_oNoeud.Tag) = "POSTE1" Then l_oArbre.CheckNode(l_oNoeud) Else l_oArbre.UncheckNode(l_oNoeud)
                               Next
                               f_Membre(Of Button)(l_oForm, "btn_OK").PerformClick()
                               ' This dialog has no calendar grid, so the handler stops here.
                               Exit Sub
                           End If
                           Dim l_oGrille As VSDataGridView = f_Membre(Of VSDataGridView)(l_oForm, "gri_Calendrier")
                           ' The copy source is TOUR1's LUNDI week, which is now FERMEE.
                           Dim l_intLigne As Integer = f_Ligne(l_oGrille, LUNDI)
                           If l_strCible = "FRAISE1" Then
                               ' On the FRAISE1 pass, the cell is copied and then pasted in the
                               ' same row.
                               f_Menu_Cellule(l_oGrille, l_intLigne, f_Colonne(l_oGrille, "TOUR1_SEM")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Copier sélection").PerformClick()
                               f_Menu_Cellule(l_oGrille, l_intLigne, f_Colonne(l_oGrille, "FRAISE1_SEM")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Coller sélection").PerformClick()
                           Else
                               ' On the POSTE1 pass, the target machine is chosen in
                               ' frmSelectionCopieVers.
                               f_Menu_Cellule(l_oGrille, l_intLigne, f_Colonne(l_oGrille, "TOUR1_SEM")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Copier sélection vers machine ...").PerformClick()
                           End If
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       End Sub)
        Next

        Assert.Empty(_colErreurs)
        ' The copy dialog must have opened.
        Assert.Contains("frmSelectionCopieVers", _colFenetres)
        Assert.False(f_Travaille("FRAISE1", LUNDI.AddHours(15)))
        ' POSTE1 is also closed on Tuesday, LUNDI + 1, so the whole FERMEE week was copied and not
        ' just one day.
        Assert.False(f_Travaille("POSTE1", LUNDI.AddDays(1).AddHours(15)))
        ' Task 3 on FRAISE1 and task 5 on POSTE1 now start at least a week later.
        Assert.True(f_Tache(3).DATE_DEBUT_TACHE >= LUNDI.AddDays(7))
        Assert.True(f_Tache(5).DATE_DEBUT_TACHE >= LUNDI.AddDays(7))
    End Sub

    <Fact>
    Public Sub J52_Jour_Type_Impose_Dans_Le_Calendrier_D_Une_Machine()
        ' Task 2 starts on LUNDI.
        Dim l_oTache As dsTache.TACHERow = _frmMain.Planning.dsTache.TACHE.FindByID_TACHE(2)

        ' Liste des calendriers, calendrier de TOUR1 : le lundi 5 janvier devient chômé ; puis
        ' celui de FRAISE1 : le mardi 6 janvier
        Dim l_colJours As New Queue(Of String)({"J1_LIB", "J2_LIB"})
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Calendrier_Detail"),
                   Sub(l_oForm As Form)
                       ' The list opens one calendar form per click of ts_btn_Calendrier, in the
                       ' order of selection.
                       If TypeOf l_oForm Is frmListeCalendriers Then
                           f_Selectionner_Ligne(l_oForm, "COD_CALENDRIER", "TOUR1")
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Calendrier").PerformClick()
                           f_Selectionner_Ligne(l_oForm, "COD_CALENDRIER", "FRAISE1")
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Calendrier").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmCalendrierUnique Then
                           Dim l_oGrille As VSDataGridView = f_Membre(Of VSDataGridView)(l_oForm, "gri_Calendrier")
                           ' La liste du lundi ouverte d'un second clic, puis laissée sans choix
                           For l_intClic As Integer = 1 To 2
                               f_Clic_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, "J1_LIB"), MouseButtons.Left)
                           Next
                           ' The column comes from the queue, and the subitems of "Modifier Jour
                           ' Type" are tagged by day type code.
                           Dim l_oMenu As ToolStripMenuItem = f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, l_colJours.Dequeue)).
                               Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Modifier Jour Type")
                           l_oMenu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) CStr(i.Tag) = "CHOME").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' The first two windows are the list and then a calendar.
        Assert.Equal({"frmListeCalendriers", "frmCalendrierUnique"}, _colFenetres.Take(2))
        Assert.False(f_Travaille("TOUR1", LUNDI.AddHours(15)))
        ' TOUR1 still works on Tuesday, while FRAISE1 shows the opposite pattern on Monday and
        ' Tuesday.
        Assert.True(f_Travaille("TOUR1", LUNDI.AddDays(1).AddHours(15)))
        Assert.True(f_Travaille("FRAISE1", LUNDI.AddHours(15)))
        Assert.False(f_Travaille("FRAISE1", LUNDI.AddDays(1).AddHours(15)))
        ' Task 2 has left the chômé Monday.
        Assert.True(l_oTache.DATE_DEBUT_TACHE >= LUNDI.AddDays(1))
        ' Le lundi de FRAISE1, dont la liste a été laissée sans choix, n'a pas de jour exceptionnel
        Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = Planning.dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE("FRAISE1", LUNDI)
        ' Monday's day type code is an empty string, so the combo left without a choice wrote no
        ' code.
        Assert.Equal("", Planning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_oSemaine.COD_SEMAINE_EXCEPTIONNELLE).J1_COD_JOUR_TYPE)

        ' Le lundi chômé copié, puis collé sur le lundi suivant
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Calendrier_Detail"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmListeCalendriers Then
                           ' Only TOUR1 is opened this time.
                           f_Selectionner_Ligne(l_oForm, "COD_CALENDRIER", "TOUR1")
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Calendrier").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmCalendrierUnique Then
                           Dim l_oGrille As VSDataGridView = f_Membre(Of VSDataGridView)(l_oForm, "gri_Calendrier")
                           ' The J1 cell of LUNDI's row is copied and then pasted into J1 of the
                           ' next week's row.
                           f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, "J1_LIB")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Copier sélection").PerformClick()
                           f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI.AddDays(7)), f_Colonne(l_oGrille, "J1_LIB")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Coller sélection").PerformClick()
                           ' Puis sa ligne, sélectionnée par son en-tête, copiée par le menu de sa cellule
                           ' courante et collée sur la semaine du 19 janvier
                           f_Clic_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), -1, MouseButtons.Left)
                           f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, "J1_LIB")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Copier lignes").PerformClick()
                           ' The target row, LUNDI + 14, is selected the same way before "Coller
                           ' lignes".
                           f_Clic_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI.AddDays(14)), -1, MouseButtons.Left)
                           f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI.AddDays(14)), f_Colonne(l_oGrille, "J1_LIB")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Coller lignes").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.False(f_Travaille("TOUR1", LUNDI.AddDays(7).AddHours(15)))
        ' Tuesday of the second week still works, so only the Monday cell was pasted there.
        Assert.True(f_Travaille("TOUR1", LUNDI.AddDays(8).AddHours(15)))
        ' The pasted whole row makes Monday of the third week chômé as well.
        Assert.False(f_Travaille("TOUR1", LUNDI.AddDays(14).AddHours(15)))
    End Sub

    <Fact>
    Public Sub J52_Horaire_Exceptionnel_Montre_Sa_Plage()
        ' Le lundi 5 janvier de TOUR1 en horaire exceptionnel sur le jour type TRAVAIL (de 8 h à
        ' 17 h), vu dans le détail de son calendrier
        With Planning.dsCalendrier
            Dim l_oExcept As dsCalendrier.SEMAINE_TYPERow = .SEMAINE_TYPE.NewSEMAINE_TYPERow
            ' EXCEPT copies STANDARD, so only Monday differs.
            l_oExcept.ItemArray = .SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("STANDARD").ItemArray
            l_oExcept.COD_SEMAINE_TYPE = "EXCEPT"
            l_oExcept.J1_COD_JOUR_TYPE = "TRAVAIL"
            ' Monday uses no day type and relies instead on the exceptional schedule of TRAVAIL.
            l_oExcept.FLAG_J1_JOUR_TYPE_ACTIF = False
            l_oExcept.FLAG_J1_HORAIRE_EXCEPTIONNEL_ACTIF = True
            .SEMAINE_TYPE.AddSEMAINE_TYPERow(l_oExcept)
            ' TOUR1's week row at LUNDI is created if absent, with its weekly type left inactive.
            Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = .CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE("TOUR1", LUNDI)
            If l_oSemaine Is Nothing Then
                l_oSemaine = .CALENDRIER_SEMAINE.NewCALENDRIER_SEMAINERow
                l_oSemaine.COD_CALENDRIER = "TOUR1"
                l_oSemaine.DATE_DEBUT_SEMAINE = LUNDI
                l_oSemaine.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = False
                .CALENDRIER_SEMAINE.AddCALENDRIER_SEMAINERow(l_oSemaine)
            End If
            ' The exceptional week is attached and made active.
            l_oSemaine.COD_SEMAINE_EXCEPTIONNELLE = "EXCEPT"
            l_oSemaine.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True
        End With
        Using l_oForm As New frmDetailCalendrier(_oBag, Planning, Nothing)
            ' The form opens in consultation for TOUR1 at LUNDI 10:00, and True means it was
            ' configured.
            Assert.True(l_oForm.Formulaire_Configurer(eModeSaisie.Consultation, "TOUR1", LUNDI.AddHours(10)))
            l_oForm.Show()
            ' DoEvents lets the form lay out its panel before the labels are read.
            Application.DoEvents()
            Dim l_oPanneau As Control = f_Membre(Of Control)(l_oForm, "Panel_Droite")
            ' La plage de journée du lundi est montrée
            Assert.Equal("08:00-17:00", l_oPanneau.Controls("lbl_Plage0_0").Text)
            Assert.True(l_oPanneau.Controls("lbl_Plage0_0").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub J53_Calendrier_De_L_Echelle_Condensee()
        ' This is Saturday of LUNDI's week at 10:00, LUNDI + 5 days.
        Dim l_dteSamedi As Date = LUNDI.AddDays(5).AddHours(10)
        ' The base calendar works on that Saturday before the change.
        Assert.True(f_Travaille(claAppChronoDP.CALENDRIER_BASE, l_dteSamedi))

        ' Le calendrier de l'échelle reçoit la semaine standard pour l'année
        f_Repondre(Sub() f_Cliquer("rbtCalendrier_Echelle"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmCalendrierUnique Then
                           ' A right-click on the annual week box opens frmListeSemainesType,
                           ' which is handled below.
                           f_Bouton_Droit(f_Membre(Of VSTextBox)(l_oForm, "txt_SemaineAnnuelle"))
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmListeSemainesType Then
                           f_Selectionner_Ligne(l_oForm, "COD_SEMAINE_TYPE", "STANDARD")
                           ' Selecting hands STANDARD back to the calendar form, which is closed
                           ' afterwards.
                           f_Membre(Of Button)(l_oForm, "btn_Selectionner").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.Equal({"frmCalendrierUnique", "frmListeSemainesType"}, _colFenetres.Take(2))
        ' The base calendar's row for 2026 now holds STANDARD as its annual week type.
        Assert.Equal("STANDARD", _frmMain.Planning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE(claAppChronoDP.CALENDRIER_BASE, 2026).COD_SEMAINE_TYPE_ANNUELLE)
        ' Le samedi chômé de la semaine standard est masqué par l'échelle condensée
        Assert.False(f_Travaille(claAppChronoDP.CALENDRIER_BASE, l_dteSamedi))
        ' Monday still works.
        Assert.True(f_Travaille(claAppChronoDP.CALENDRIER_BASE, LUNDI.AddHours(10)))
    End Sub

    <Fact>
    Public Sub J54_Jour_Type_Cree_Avec_Sa_Faction_Du_Matin()
        ' The table is read after the handler to find the new day type.
        Dim l_oJours As dsCalendrier.JOUR_TYPEDataTable = _frmMain.Planning.dsCalendrier.JOUR_TYPE

        ' Liste des jours types, nouveau jour type travaillé le matin seulement
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Jour_Type"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmListeJoursTypeV2 Then
                           ' Nouveau opens frmDetailJourTypeV2, handled below, and the list is
                           ' closed afterwards.
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Liste_Nouveau").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmDetailJourTypeV2 Then
                           f_Membre(Of VSTextBox)(l_oForm, "txt_Designation").BoxText = "Matin seul"
                           ' Only the morning faction is checked.
                           f_Membre(Of VSCheckBox)(l_oForm, "chk_Matin").Checked = True
                           f_Membre(Of Button)(l_oForm, "btn_OK").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.Equal({"frmListeJoursTypeV2", "frmDetailJourTypeV2"}, _colFenetres.Take(2))
        ' Single requires exactly one day type with that label.
        Dim l_oJour As dsCalendrier.JOUR_TYPERow = l_oJours.Select("LIB_JOUR_TYPE = 'Matin seul'").Cast(Of dsCalendrier.JOUR_TYPERow).Single
        ' A new day type belongs to the standard category.
        Assert.Equal(CInt(eJourType.Standard), l_oJour.CATEGORIE_JOUR_TYPE)
        Assert.True(l_oJour.FLAG_FACTION_MATIN_ACTIVE)
        Assert.False(l_oJour.FLAG_FACTION_JOUR_ACTIVE)
        ' Exactly one detail row exists for the new day type: the morning faction.
        Dim l_oMatin As dsCalendrier.JOUR_TYPE_DETAILRow = _frmMain.Planning.dsCalendrier.JOUR_TYPE_DETAIL.Select("COD_JOUR_TYPE = '" & l_oJour.COD_JOUR_TYPE & "'").Cast(Of dsCalendrier.JOUR_TYPE_DETAILRow).Single
        Assert.Equal(CInt(eFaction.Matin), l_oMatin.FACTION)
        ' The faction's end must come after its start.
        Assert.True(l_oMatin.FIN_FACTION > l_oMatin.DEBUT_FACTION)
    End Sub

    <Fact>
    Public Sub J55_Semaine_Type_Modifiee_Replanifie_Les_Machines()
        ' Task 2 starts on LUNDI.
        Dim l_oTache As dsTache.TACHERow = _frmMain.Planning.dsTache.TACHE.FindByID_TACHE(2)
        ' The value is set in the handler and asserted afterwards, because the detail form is only
        ' reachable there.
        Dim l_blnImages As Boolean = False

        ' Semaine standard : le lundi devient chômé, choisi dans la liste des jours types
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Semaines_Type"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmListeSemainesType Then
                           f_Selectionner_Ligne(l_oForm, "COD_SEMAINE_TYPE", "STANDARD")
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Liste_Modifier").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmDetailSemaineTypeV2 Then
                           ' Les sept boutons d'horaire spécifique ont leur image
                           l_blnImages = Enumerable.Range(0, 7).All(Function(i) f_Membre(Of Button)(l_oForm, "btn_HoraireX" & i).Image IsNot Nothing)
                           ' A right-click on Monday's day type box, index 0, opens
                           ' frmListeJoursTypeV2, where CHOME is chosen.
                           f_Bouton_Droit(f_Membre(Of VSTextBox)(l_oForm, "txt_JourType0"))
                           ' OK after the choice saves the week type.
                           f_Membre(Of Button)(l_oForm, "btn_OK").PerformClick()
                       ElseIf TypeOf l_oForm Is frmListeJoursTypeV2 Then
                           f_Selectionner_Ligne(l_oForm, "COD_JOUR_TYPE", "CHOME")
                           f_Membre(Of Button)(l_oForm, "btn_Selectionner").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' The windows open in order: the list, the detail form, then the day type list.
        Assert.Equal({"frmListeSemainesType", "frmDetailSemaineTypeV2", "frmListeJoursTypeV2"}, _colFenetres.Take(3))
        Assert.True(l_blnImages)
        Assert.Equal("CHOME", _frmMain.Planning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("STANDARD").J1_COD_JOUR_TYPE)
        Assert.False(f_Travaille("TOUR1", LUNDI.AddHours(15)))
        ' FRAISE1 is also off on the next Monday, because STANDARD serves several machines and
        ' weeks.
        Assert.False(f_Travaille("FRAISE1", LUNDI.AddDays(7).AddHours(15)))
        ' Replanifiée : la tâche du lundi passe au mardi
        Assert.True(l_oTache.DATE_DEBUT_TACHE >= LUNDI.AddDays(1))
    End Sub

    <Fact>
    Public Sub J56_Jour_Type_Impose_Par_Lot_Aux_Calendriers_Choisis()
        ' TOUR1 et FRAISE1 (POSTE1 décoché) : le lundi 5 janvier chômé
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Lots"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmCalendrierTraitementLot Then
                           ' In the machine tree, the second level is tagged by code.
                           Dim l_oArbre As VSTriStateTreeview = f_Membre(Of VSTriStateTreeview)(l_oForm, "trv_List")
                           ' POSTE1 is unchecked, and the other machines stay checked.
                           l_oArbre.UncheckNode(l_oArbre.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) CStr(n.Tag) = "POSTE1"))
                           ' The chosen action changes a day type.
                           f_Membre(Of RadioButton)(l_oForm, "rdo_Action_Modif_Jour_Type").Checked = True
                           ' Start and end on the same day limit the change to LUNDI.
                           f_Saisir_Date(f_Membre(Of VSDateTimeBox)(l_oForm, "dat_debut"), LUNDI)
                           f_Saisir_Date(f_Membre(Of VSDateTimeBox)(l_oForm, "dat_fin"), LUNDI)
                           ' A right-click on the selection box opens the day type list, where
                           ' CHOME is chosen.
                           f_Bouton_Droit(f_Membre(Of VSTextBox)(l_oForm, "txt_Selection"))
                           ' The batch runs before the window closes.
                           f_Membre(Of Button)(l_oForm, "btn_Execute").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmListeJoursTypeV2 Then
                           f_Selectionner_Ligne(l_oForm, "COD_JOUR_TYPE", "CHOME")
                           f_Membre(Of Button)(l_oForm, "btn_Selectionner").PerformClick()
                       End If
                   End Sub)

        ' Opération terminée, sans rapport d'échec
        Assert.Empty(_colErreurs)
        Assert.Equal({"frmCalendrierTraitementLot", "frmListeJoursTypeV2"}, _colFenetres.Take(2))
        ' No failure report window appeared.
        Assert.DoesNotContain("frmRapportFinal", _colFenetres)
        Assert.False(f_Travaille("TOUR1", LUNDI.AddHours(10)))
        Assert.False(f_Travaille("FRAISE1", LUNDI.AddHours(10)))
        Assert.True(f_Travaille("POSTE1", LUNDI.AddHours(10)))
        ' Tuesday still works, because the range covered one day.
        Assert.True(f_Travaille("TOUR1", LUNDI.AddDays(1).AddHours(10)))
    End Sub

    <Fact>
    Public Sub J57_Jours_Feries_Du_Pays_Ajoutes_Au_Calendrier_D_Une_Machine()
        Dim l_dteNouvelAn As New Date(2026, 1, 1, 10, 0, 0)
        ' Precondition: TOUR1 works on that day at 10:00 before the holidays are added.
        Assert.True(f_Travaille("TOUR1", l_dteNouvelAn))

        ' Les jours fériés français de 2026 (fichier de l'année), pour la seule machine TOUR1
        f_Avec_Dossier_Programme("Xml", Sub() f_Repondre(Sub() f_Cliquer("rbtCalendriers_JF"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmCalendrierJoursFeries Then
                           ' The form opens on year 2026 and country FR.
                           Assert.Equal("2026", f_Membre(Of TextBox)(l_oForm, "txt_Annee").Text)
                           Assert.Equal("FR", CType(f_Membre(Of VSComboBox)(l_oForm, "cbo_Pays").SelectedItem, cboItem).Valeur)
                           Dim l_oArbre As VSTriStateTreeview = f_Membre(Of VSTriStateTreeview)(l_oForm, "trv_List")
                           For Each l_oNoeud As TreeNode In l_oArbre.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode))
                               ' Every machine except TOUR1 is unchecked.
                               If CStr(l_oNoeud.Tag) <> "TOUR1" Then l_oArbre.UncheckNode(l_oNoeud)
                           Next
                           ' Ajouter writes the holidays into the checked calendars.
                           f_Membre(Of Button)(l_oForm, "btn_Ajouter").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub))

        Assert.Empty(_colErreurs)
        Assert.Equal("frmCalendrierJoursFeries", _colFenetres.First)
        Assert.False(f_Travaille("TOUR1", l_dteNouvelAn))
        ' The other holiday checked here is also off, so the whole year's list was added.
        Assert.False(f_Travaille("TOUR1", New Date(2026, 5, 1, 10, 0, 0)))
        ' The next day still works, and FRAISE1 is unchanged.
        Assert.True(f_Travaille("TOUR1", l_dteNouvelAn.AddDays(1)))
        Assert.True(f_Travaille("FRAISE1", l_dteNouvelAn))
    End Sub

    <Fact>
    Public Sub J57_Jour_Ferie_Du_1er_Janvier_Valable()
        ' Un jour férié de 2026 nommé : refusé sans date, accepté le 1er janvier
        Using l_oJour As New ctlJourFerie
            ' The year is set first, and the date is validated against it.
            l_oJour.Annee = 2026
            f_Membre(Of VSTextBox)(l_oJour, "txt_Libelle").BoxText = "Jour de l'an"
            ' With only a label, Validate fails.
            Assert.False(l_oJour.Validate())
            f_Saisir_Date(f_Membre(Of VSDateTimeBox)(l_oJour, "dte_Jour"), New Date(2026, 1, 1))
            ' With a date, Validate passes and Date returns that date.
            Assert.True(l_oJour.Validate())
            Assert.Equal(New Date(2026, 1, 1), l_oJour.Date)
        End Using
    End Sub

    <Fact>
    Public Sub J58_Vue_Annuelle_Des_Semaines_Types_Par_Machine()
        ' The handler fills this with one array per grid row.
        Dim l_tabLignes As Object()() = Nothing

        ' TOUR1 a la semaine fermée imposée la semaine du 5 janvier
        f_Ajouter_Semaine_Fermee()
        ' TOUR1's LUNDI week is set to FERMEE directly in the table.
        With _frmMain.Planning.dsCalendrier.CALENDRIER_SEMAINE
            Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = .NewCALENDRIER_SEMAINERow
            l_oSemaine.COD_CALENDRIER = "TOUR1"
            l_oSemaine.DATE_DEBUT_SEMAINE = LUNDI
            l_oSemaine.COD_SEMAINE_TYPE_HEBDO = "FERMEE"
            l_oSemaine.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True
            l_oSemaine.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False
            .AddCALENDRIER_SEMAINERow(l_oSemaine)
        End With

        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Divers"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmCalendrier Then
                           ' Each grid row is projected onto its Date, TOUR1 and FRAISE1 cells.
                           l_tabLignes = f_Membre(Of VSDataGridView)(l_oForm, "Grille_Semaine").Rows.Cast(Of DataGridViewRow).
                               Select(Function(r) New Object() {r.Cells("Date").Value, r.Cells("TOUR1").Value, r.Cells("FRAISE1").Value}).ToArray
                           ' The form is closed; the assertions then work on the copied values.
                           l_oForm.Close()
                       End If
                   End Sub)

        ' Une ligne par semaine de l'année 2026 (53), la semaine type de chaque machine
        Assert.Empty(_colErreurs)
        ' 2026 starts on a Thursday, so 53 Monday-started weeks touch the year.
        Assert.Equal(53, l_tabLignes.Length)
        ' Row 0 is the week holding the year's first days, which starts on the Monday before
        ' LUNDI, so LUNDI is row 1.
        Assert.Equal({CObj(LUNDI), "FERMEE", "STANDARD"}, l_tabLignes(1))
        ' Row 2 is the following week, and TOUR1 is back on STANDARD there.
        Assert.Equal({CObj(LUNDI.AddDays(7)), "STANDARD", "STANDARD"}, l_tabLignes(2))
        ' La table de la vue ne reste pas dans les calendriers du planning
        Assert.False(_frmMain.Planning.dsCalendrier.Tables.Contains("Liste_Semaine"))
    End Sub

    <Fact>
    Public Sub S10_Calendrier_D_Une_Machine_Depuis_La_Liste_Des_Machines()
        ' FERMEE must exist for the menu to offer it.
        f_Ajouter_Semaine_Fermee()

        ' Liste des machines, référence Calendrier de TOUR1 : la semaine du 5 janvier fermée par le
        ' menu de sa ligne
        f_Repondre(Sub() f_Cliquer("rbtDonnees_Ressources"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmListeRessources Then
                           f_Selectionner_Ligne(l_oForm, "COD_RESSOURCE", "TOUR1")
                           ' The toolbar button is found by its text, Calendrier.
                           f_Membre(Of ToolStrip)(l_oForm, "ts_bar_Liste").Items.OfType(Of ToolStripButton).First(Function(b) b.Text = "Calendrier").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmCalendrierUnique Then
                           Dim l_oGrille As VSDataGridView = f_Membre(Of VSDataGridView)(l_oForm, "gri_Calendrier")
                           ' The menu comes from the "Du" column, and its item text starts with
                           ' "Modifier semaine type".
                           Dim l_oMenu As ToolStripMenuItem = f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, "Du")).
                               Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text.StartsWith("Modifier semaine type"))
                           l_oMenu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) CStr(i.Tag) = "FERMEE").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.Equal({"frmListeRessources", "frmCalendrierUnique"}, _colFenetres.Take(2))
        Assert.Equal("FERMEE", _frmMain.Planning.dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE("TOUR1", LUNDI).COD_SEMAINE_TYPE_HEBDO)
        ' Wednesday LUNDI + 2 is off and the next Wednesday, LUNDI + 9, works, so only one week
        ' changed.
        Assert.False(f_Travaille("TOUR1", LUNDI.AddDays(2).AddHours(10)))
        Assert.True(f_Travaille("TOUR1", LUNDI.AddDays(9).AddHours(10)))
        Assert.True(f_Travaille("FRAISE1", LUNDI.AddDays(2).AddHours(10)))
    End Sub

    <Fact>
    Public Sub S11_Cas_D_Emploi_D_Un_Jour_Type_Et_D_Une_Semaine_Type()
        Dim l_colNoeuds As New List(Of String)
        Dim l_strCalendrierOuvert As String = Nothing
        Dim l_strMessage As String = Nothing

        ' Jour type NUIT (supprimable) utilisé le lundi de la semaine fermée
        f_Ajouter_Semaine_Fermee()
        With _frmMain.Planning.dsCalendrier.JOUR_TYPE
            Dim l_oJour As dsCalendrier.JOUR_TYPERow = .NewJOUR_TYPERow
            ' NUIT copies TRAVAIL.
            l_oJour.ItemArray = .FindByCOD_JOUR_TYPE("TRAVAIL").ItemArray
            l_oJour.COD_JOUR_TYPE = "NUIT"
            l_oJour.LIB_JOUR_TYPE = "Nuit"
            ' NUIT is made deletable, so any refusal comes from its use and not from the flag.
            l_oJour.FLAG_SUPPRIMABLE = True
            .AddJOUR_TYPERow(l_oJour)
        End With
        ' NUIT becomes the Monday of FERMEE, its only use.
        _frmMain.Planning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("FERMEE").J1_COD_JOUR_TYPE = "NUIT"

        ' Cas d'emploi du jour type, puis sa suppression, refusée
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Jour_Type"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmListeJoursTypeV2 Then
                           f_Selectionner_Ligne(l_oForm, "COD_JOUR_TYPE", "NUIT")
                           ' _tsEmploi opens frmCasEmploiCalendrier for the selected day type.
                           f_Membre(Of ToolStripItem)(l_oForm, "_tsEmploi").PerformClick()
                           ' Delete is enabled despite the use; the refusal comes later through a
                           ' message.
                           Assert.True(f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Liste_Supprimer").Enabled)
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Liste_Supprimer").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmCasEmploiCalendrier Then
                           ' The tree texts are collected in pre-order.
                           l_colNoeuds.AddRange(f_Noeuds(f_Membre(Of TreeView)(l_oForm, "trv_Emploi").Nodes))
                           f_Membre(Of Button)(l_oForm, "btn_Terminer").PerformClick()
                       ElseIf l_oForm.GetType.Name = "MessageBoxForm" Then
                           l_strMessage = f_Membre(Of String)(l_oForm, "msgbox_text")
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' The only use path is the week type header, then FERMEE's label.
        Assert.Equal({"Dans la semaine type :", "Semaine fermée"}, l_colNoeuds)
        ' The day type still exists after the refusal.
        Assert.NotNull(_frmMain.Planning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE("NUIT"))
        Assert.Contains("ne peut pas être supprimé : il est utilisé par", l_strMessage)

        ' Cas d'emploi de la semaine standard : les calendriers des trois machines, année par
        ' année ; l'année 2026 de TOUR1 ouvre son calendrier
        l_colNoeuds.Clear()
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Semaines_Type"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmListeSemainesType Then
                           f_Selectionner_Ligne(l_oForm, "COD_SEMAINE_TYPE", "STANDARD")
                           f_Membre(Of ToolStripItem)(l_oForm, "_tsEmploi").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmCasEmploiCalendrier Then
                           Dim l_oArbre As TreeView = f_Membre(Of TreeView)(l_oForm, "trv_Emploi")
                           l_colNoeuds.AddRange(f_Noeuds(l_oArbre.Nodes))
                           ' The code takes the first node whose text contains "Tour CN 1", then
                           ' its child whose text ends with 2026.
                           l_oArbre.SelectedNode = l_oArbre.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Contains("Tour CN 1")).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.EndsWith("2026"))
                           ' Modifier opens that calendar in frmCalendrierUnique.
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Modifier").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Terminer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmCalendrierUnique Then
                           ' The calendar code is read from the form's calendar controller.
                           l_strCalendrierOuvert = f_Membre(Of claControleurCalendriers)(l_oForm, "_oCtrlCalendriers").Code_Calendrier_Unique
                           l_oForm.Close()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        For Each l_strMachine As String In {"Tour CN 1", "Fraiseuse 1", "Poste de montage 1"}
            ' This finds the header node of each machine.
            Dim l_intNoeud As Integer = l_colNoeuds.IndexOf("Dans le calendrier de « " & l_strMachine & " » :")
            ' The next four nodes, in order, are the years 2025 to 2028.
            Assert.Equal({"Pour l'année 2025", "Pour l'année 2026", "Pour l'année 2027", "Pour l'année 2028"}, l_colNoeuds.Skip(l_intNoeud + 1).Take(4))
        Next
        Assert.Equal("TOUR1", l_strCalendrierOuvert)
    End Sub

#Region "Outils"

    ''' <summary>Semaine type FERMEE : les sept jours chômés.</summary>
    Private Sub f_Ajouter_Semaine_Fermee()
        With _frmMain.Planning.dsCalendrier.SEMAINE_TYPE
            Dim l_oSemaine As dsCalendrier.SEMAINE_TYPERow = .NewSEMAINE_TYPERow
            ' The new row copies every STANDARD column and is then renamed.
            l_oSemaine.ItemArray = .FindByCOD_SEMAINE_TYPE("STANDARD").ItemArray
            l_oSemaine.COD_SEMAINE_TYPE = "FERMEE"
            l_oSemaine.LIB_SEMAINE_TYPE = "Semaine fermée"
            ' One column named J<id>_COD_JOUR_TYPE is set for each day id from LUNDI_id to
            ' DIMANCHE_id.
            For l_intJour As Integer = eJOUR.LUNDI_id To eJOUR.DIMANCHE_id
                l_oSemaine("J" & l_intJour & "_COD_JOUR_TYPE") = "CHOME"
            Next
            .AddSEMAINE_TYPERow(l_oSemaine)
        End With
    End Sub

    ''' <summary>Date tapée par l'utilisateur dans une zone de date, qu'il quitte ensuite.</summary>
    Private Shared Sub f_Saisir_Date(ByVal p_oZone As VSDateTimeBox, ByVal p_dte As Date)
        ' Setting BoxDate only changes the value; OnValidated is then raised, as when the user
        ' leaves the box.
        p_oZone.BoxDate = p_dte
        f_Declencher(p_oZone, "OnValidated")
    End Sub

    ''' <summary>Textes des noeuds d'un arbre, chaque noeud suivi des siens.</summary>
    Private Shared Function f_Noeuds(ByVal p_colNoeuds As TreeNodeCollection) As IEnumerable(Of String)
        ' The order is pre-order: node A with children B and C, where B has child D, gives A, B,
        ' D, C.
        Return p_colNoeuds.Cast(Of TreeNode).SelectMany(Function(n) {n.Text}.Concat(f_Noeuds(n.Nodes)))
    End Function

    Private Function f_Travaille(ByVal p_strCalendrier As String, ByVal p_dte As Date) As Boolean
        ' The date comes first and the calendar code second.
        Return _frmMain.Planning.Chrono.Calendrier_IsWorktime(p_dte, p_strCalendrier)
    End Function

    Private Shared Function f_Ligne(ByVal p_oGrille As DataGridView, ByVal p_dte As Date) As Integer
        ' First throws when no row starts on that date; cell 0 is compared with the exact date, so
        ' p_dte must be at midnight.
        Return p_oGrille.Rows.Cast(Of DataGridViewRow).First(Function(r) CDate(r.Cells(0).Value) = p_dte).Index
    End Function

    Private Shared Function f_Colonne(ByVal p_oGrille As DataGridView, ByVal p_strNom As String) As Integer
        ' Gives the index of the named column for the click helpers.
        Return p_oGrille.Columns(p_strNom).Index
    End Function

    ''' <summary>Clic droit de l'utilisateur sur une cellule : le menu que la grille ouvre.</summary>
    Private Shared Function f_Menu_Cellule(ByVal p_oGrille As VSDataGridView, ByVal p_intLigne As Integer, ByVal p_intColonne As Integer) As ContextMenuStrip
        ' The right-click lands at the cell's centre, and the grid keeps the menu it opens in
        ' _oMenu.
        f_Clic_Cellule(p_oGrille, p_intLigne, p_intColonne, MouseButtons.Right)
        Return f_Membre(Of ContextMenuStrip)(p_oGrille, "_oMenu")
    End Function

    ''' <summary>Clic de l'utilisateur (bouton p_eBouton) sur une cellule.</summary>
    Private Shared Sub f_Clic_Cellule(ByVal p_oGrille As VSDataGridView, ByVal p_intLigne As Integer, ByVal p_intColonne As Integer, ByVal p_eBouton As MouseButtons)
        ' La molette amène la ligne à l'écran (vers le haut, puis vers le bas)
        For l_intCrans As Integer = 0 To 2 * p_oGrille.RowCount
            ' A height above zero means the cell is on screen.
            If p_oGrille.GetCellDisplayRectangle(p_intColonne, p_intLigne, False).Height > 0 Then Exit For
            ' The first RowCount notches use +120 and scroll up, the rest use -120 and scroll
            ' down; with RowCount 10, rounds 0 to 9 go up and rounds 10 to 20 go down, so every
            ' row can be reached.
            GetType(Control).GetMethod("OnMouseWheel", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oGrille, New Object() {New MouseEventArgs(MouseButtons.None, 0, 1, 1, If(l_intCrans < p_oGrille.RowCount, 120, -120))})
            ' DoEvents lets the grid redraw before the next check.
            Application.DoEvents()
        Next
        Dim l_rect As Rectangle = p_oGrille.GetCellDisplayRectangle(p_intColonne, p_intLigne, False)
        ' One click at the cell's centre; for column -1 the point falls on the row header.
        Dim l_oClic As New MouseEventArgs(p_eBouton, 1, l_rect.Left + l_rect.Width \ 2, l_rect.Top + l_rect.Height \ 2, 0)
        ' Raising down and then up reproduces a full click.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oGrille, New Object() {l_oClic})
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oGrille, New Object() {l_oClic})
    End Sub

#End Region

    <Fact>
    Public Sub J56_Machine_Sans_Calendrier_Signalee_Et_Les_Suivantes_Traitees()
        ' Holds the calendar codes of the machines after the first.
        Dim l_colCalendriers As New List(Of String)

        ' La première machine de l'arbre n'a pas de calendrier : elle est signalée au rapport, les
        ' suivantes reçoivent le lundi 5 janvier chômé
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Lots"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmCalendrierTraitementLot Then
                           Dim l_oArbre As VSTriStateTreeview = f_Membre(Of VSTriStateTreeview)(l_oForm, "trv_List")
                           ' Gets the resource rows of every machine in the tree, in tree order.
                           Dim l_colMachines As List(Of dsRessource.RESSOURCERow) = l_oArbre.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).
                               Select(Function(n) _frmMain.Planning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(CStr(n.Tag))).ToList
                           l_colCalendriers.AddRange(l_colMachines.Skip(1).Select(Function(r) r.COD_CALENDRIER))
                           ' The first machine loses its calendar code, after the other machines'
                           ' codes were taken.
                           l_colMachines(0).COD_CALENDRIER = String.Empty
                           f_Membre(Of RadioButton)(l_oForm, "rdo_Action_Modif_Jour_Type").Checked = True
                           f_Saisir_Date(f_Membre(Of VSDateTimeBox)(l_oForm, "dat_debut"), LUNDI)
                           f_Saisir_Date(f_Membre(Of VSDateTimeBox)(l_oForm, "dat_fin"), LUNDI)
                           f_Bouton_Droit(f_Membre(Of VSTextBox)(l_oForm, "txt_Selection"))
                           f_Membre(Of Button)(l_oForm, "btn_Execute").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmListeJoursTypeV2 Then
                           f_Selectionner_Ligne(l_oForm, "COD_JOUR_TYPE", "CHOME")
                           f_Membre(Of Button)(l_oForm, "btn_Selectionner").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' The report must appear for the machine without a calendar.
        Assert.Contains("frmRapportFinal", _colFenetres)
        ' At least one other machine exists, so the loop checks something.
        Assert.NotEmpty(l_colCalendriers)
        For Each l_strCalendrier As String In l_colCalendriers
            ' Each remaining calendar is off on LUNDI.
            Assert.False(f_Travaille(l_strCalendrier, LUNDI.AddHours(10)))
        Next
    End Sub

    <Fact>
    Public Sub J56_Annee_Supprimee_Par_Lot_Sans_La_Premiere_Semaine_De_L_Annee_Suivante()
        ' TOUR1 a l'année 2027, dont la première semaine (lundi 4 janvier 2027) est fermée
        Dim l_dteSemaine2027 As New Date(2027, 1, 4)
        f_Ajouter_Semaine_Fermee()
        With _frmMain.Planning.dsCalendrier
            ' The 2027 year row is added only if absent, by copying TOUR1's 2026 row with the year
            ' set to 2027.
            If .CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE("TOUR1", 2027) Is Nothing Then
                Dim l_oAnnee As dsCalendrier.CALENDRIER_ANNEERow = .CALENDRIER_ANNEE.NewCALENDRIER_ANNEERow
                l_oAnnee.ItemArray = .CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE("TOUR1", 2026).ItemArray
                l_oAnnee.ANNEE = 2027
                .CALENDRIER_ANNEE.AddCALENDRIER_ANNEERow(l_oAnnee)
            End If
            ' A closed week is set at the first Monday of 2027.
            Dim l_oSemaine As dsCalendrier.CALENDRIER_SEMAINERow = .CALENDRIER_SEMAINE.NewCALENDRIER_SEMAINERow
            l_oSemaine.COD_CALENDRIER = "TOUR1"
            l_oSemaine.DATE_DEBUT_SEMAINE = l_dteSemaine2027
            l_oSemaine.COD_SEMAINE_TYPE_HEBDO = "FERMEE"
            l_oSemaine.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True
            l_oSemaine.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False
            .CALENDRIER_SEMAINE.AddCALENDRIER_SEMAINERow(l_oSemaine)
        End With

        ' Suppression par lot de l'année 2026 de toutes les machines
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Lots"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmCalendrierTraitementLot Then
                           ' The chosen action deletes an annual calendar, for year 2026.
                           f_Membre(Of RadioButton)(l_oForm, "rdo_Action_Supprime_Annuelle").Checked = True
                           f_Membre(Of TextBox)(l_oForm, "txt_Annee").Text = "2026"
                           f_Membre(Of Button)(l_oForm, "btn_Execute").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' TOUR1's 2026 year is gone, while the week row checked next, just after the end of 2026,
        ' is kept.
        Assert.Null(_frmMain.Planning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE("TOUR1", 2026))
        ' La semaine fermée de 2027 reste
        Assert.NotNull(_frmMain.Planning.dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE("TOUR1", l_dteSemaine2027))
    End Sub

    <Fact>
    Public Sub J52_Planning_Replanifie_Apres_Un_Second_Calendrier_Sans_Changement()
        Dim l_oTache As dsTache.TACHERow = _frmMain.Planning.dsTache.TACHE.FindByID_TACHE(2)
        ' This becomes False on the first calendar form only.
        Dim l_blnPremier As Boolean = True

        ' Le lundi 5 janvier de TOUR1 devient chômé ; puis le calendrier de FRAISE1 est ouvert et
        ' fermé sans changement
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Calendrier_Detail"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmListeCalendriers Then
                           f_Selectionner_Ligne(l_oForm, "COD_CALENDRIER", "TOUR1")
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Calendrier").PerformClick()
                           f_Selectionner_Ligne(l_oForm, "COD_CALENDRIER", "FRAISE1")
                           f_Membre(Of ToolStripButton)(l_oForm, "ts_btn_Calendrier").PerformClick()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       ElseIf TypeOf l_oForm Is frmCalendrierUnique Then
                           ' Only TOUR1's form, opened first, is changed; FRAISE1's form closes
                           ' unchanged.
                           If l_blnPremier Then
                               l_blnPremier = False
                               Dim l_oGrille As VSDataGridView = f_Membre(Of VSDataGridView)(l_oForm, "gri_Calendrier")
                               Dim l_oMenu As ToolStripMenuItem = f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, "J1_LIB")).
                                   Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Modifier Jour Type")
                               l_oMenu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) CStr(i.Tag) = "CHOME").PerformClick()
                           End If
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' This proves that a calendar form opened.
        Assert.False(l_blnPremier)
        Assert.False(f_Travaille("TOUR1", LUNDI.AddHours(15)))
        ' Le planning est replanifié : la tâche commencée de TOUR1 quitte le lundi chômé
        Assert.True(l_oTache.DATE_DEBUT_TACHE >= LUNDI.AddDays(1))
    End Sub

    <Fact>
    Public Sub J51_Annee_Effacee_Puis_Entree_Garde_L_Annee_Affichee()
        ' The value stays 0 until it is read, so the final check shows the handler ran.
        Dim l_intAnnee As Integer = 0

        ' L'utilisateur efface l'année du calendrier général, puis appuie sur Entrée
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Calendrier_Generale"),
                   Sub(l_oForm As Form)
                       ' This is the year shown when the form opens.
                       l_intAnnee = f_Membre(Of Integer)(l_oForm, "_oAnneeCourante")
                       Dim l_oAnnee As TextBox = f_Membre(Of TextBox)(l_oForm, "txt_Annee")
                       l_oAnnee.Text = String.Empty
                       ' Enter is raised on the emptied box through OnKeyDown.
                       GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oAnnee, New Object() {New KeyEventArgs(Keys.Enter)})
                       ' After Enter on an empty box, the year is unchanged.
                       Assert.Equal(l_intAnnee, f_Membre(Of Integer)(l_oForm, "_oAnneeCourante"))
                       ' The text is restored before closing.
                       l_oAnnee.Text = CStr(l_intAnnee)
                       f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.NotEqual(0, l_intAnnee)
    End Sub

    <Fact>
    Public Sub J51_Supprimer_Une_Ligne_Propose_Les_Jours_Feries()
        ' The start values are the opposite of those asserted, so the checks prove the dialog's
        ' boxes were read.
        Dim l_blnFeriesVisible As Boolean = False
        Dim l_blnAnnuelleVisible As Boolean = True

        ' Calendrier général : la ligne du lundi 5 janvier sélectionnée par son en-tête, puis
        ' « Supprimer ... » de son menu : le dialogue propose les jours fériés, pas la semaine
        ' type annuelle
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Calendrier_Generale"),
                   Sub(l_oForm As Form)
                       ' This is the dialog opened by "Supprimer ..."; the visibility of its boxes
                       ' is read, then it is cancelled.
                       If TypeOf l_oForm Is frmOptionsCopie Then
                           l_blnFeriesVisible = f_Membre(Of CheckBox)(l_oForm, "chk_Jour_Feries").Visible
                           l_blnAnnuelleVisible = f_Membre(Of CheckBox)(l_oForm, "chk_Semaine_Annuelle").Visible
                           f_Membre(Of Button)(l_oForm, "btn_Annuler").PerformClick()
                           Exit Sub
                       End If
                       Dim l_oGrille As VSDataGridView = f_Membre(Of VSDataGridView)(l_oForm, "gri_Calendrier")
                       ' A click on the row header selects the LUNDI row before the menu opens.
                       f_Clic_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), -1, MouseButtons.Left)
                       f_Menu_Cellule(l_oGrille, f_Ligne(l_oGrille, LUNDI), f_Colonne(l_oGrille, "TOUR1_SEM")).Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Supprimer ...").PerformClick()
                       f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.Contains("frmOptionsCopie", _colFenetres)
        Assert.False(l_blnAnnuelleVisible)
        Assert.True(l_blnFeriesVisible)
    End Sub

    <Fact>
    Public Sub J51_Periodes_Annulees_Ne_Filtrent_Pas_L_Annee_Suivante()
        ' The start value is None and not Text, so passing requires the style to be read.
        Dim l_eStyle As ToolStripItemDisplayStyle = ToolStripItemDisplayStyle.None

        ' Calendrier général, « Périodes » : la case des semaines différentes cochée puis Annuler ;
        ' l'utilisateur passe ensuite à l'année suivante
        f_Repondre(Sub() f_Cliquer("rbtCalendriers_Calendrier_Generale"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmSelectionSemaine Then
                           ' The box is checked and then cancelled.
                           f_Membre(Of CheckBox)(l_oForm, "chk_SemainesDiff").Checked = True
                           f_Membre(Of Button)(l_oForm, "btn_Annuler").PerformClick()
                           Exit Sub
                       End If
                       ' Opens the period dialog; after it is cancelled, the form moves to the
                       ' next year.
                       f_Membre(Of ToolStripItem)(l_oForm, "tsb_Selection_Periode").PerformClick()
                       f_Membre(Of Button)(l_oForm, "btn_Annee_Suiv").PerformClick()
                       l_eStyle = f_Membre(Of ToolStripItem)(l_oForm, "tsb_Selection_Periode").DisplayStyle
                       f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.Contains("frmSelectionSemaine", _colFenetres)
        ' Aucun filtre : le bouton « Périodes » n'en montre pas
        Assert.Equal(ToolStripItemDisplayStyle.Text, l_eStyle)
    End Sub

    <Fact>
    Public Sub J51_Periodes_De_2020_Finissent_En_Semaine_53()
        ' 2020 a 53 semaines : de la semaine 1 (lundi 30 décembre 2019) à la semaine 53 (du 28
        ' décembre 2020 au dimanche 3 janvier 2021)
        Using l_oSelection As New frmSelectionSemaine(_oBag)
            ' The year is set before Formulaire_Configurer, which fills the labels.
            l_oSelection.Annee = 2020
            l_oSelection.Formulaire_Configurer()
            ' 2020 is a leap year that starts on a Wednesday, which gives it 53 weeks, so the
            ' labels end with week numbers 01 and 53.
            Assert.EndsWith("01", f_Membre(Of Label)(l_oSelection, "lbl_DateDu").Text)
            Assert.EndsWith("53", f_Membre(Of Label)(l_oSelection, "lbl_DateAu").Text)
        End Using
    End Sub

    ''' <summary>
    ''' La légende des couleurs du calendrier de l'échelle montre ses trois lignes en entier.
    ''' </summary>
    <Fact>
    Public Sub J53_Legende_Du_Calendrier_Montree_En_Entier()
        Dim l_oContenu As Panel = Nothing
        f_Repondre(Sub() f_Cliquer("rbtCalendrier_Echelle"),
                   Sub(l_oForm As Form)
                       If TypeOf l_oForm Is frmCalendrierUnique Then
                           f_Membre(Of ToolStripButton)(l_oForm, "tsb_Legende").PerformClick()
                           ' The legend button opens a frmPopUpMessage, and Single requires
                           ' exactly one to be open.
                           Dim l_oLegende As Form = Application.OpenForms.OfType(Of frmPopUpMessage).Single
                           l_oContenu = f_Membre(Of Panel)(l_oLegende, "pnl_Content")
                           Assert.Equal(3, l_oContenu.Controls.Count)
                           ' Each line's bottom must lie within the panel's client height, so no
                           ' line is cut.
                           Assert.All(l_oContenu.Controls.Cast(Of Control), Sub(c) Assert.True(c.Bottom <= l_oContenu.ClientSize.Height, c.Text))
                           l_oLegende.Close()
                           f_Membre(Of Button)(l_oForm, "btn_Fermer").PerformClick()
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        ' This proves that the handler reached the legend.
        Assert.NotNull(l_oContenu)
    End Sub

End Class
