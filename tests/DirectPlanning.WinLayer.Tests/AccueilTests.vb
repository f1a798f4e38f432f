Imports System.IO
Imports System.Reflection
Imports Xunit
Imports NETRONIC.XGantt
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer

''' <summary>
''' Les travaux de l'onglet Accueil et de l'affichage, conduits depuis le ruban de la fenêtre
''' principale sur le planning de démonstration de l'atelier (5 tâches : 1 et 2 sur TOUR1, 3 et
''' 4 sur FRAISE1, section USINAGE ; 5 sur POSTE1, section MONTAGE) : mode du pointeur, échelle
''' et navigation, recherche multicritère et listes paramétrées (actions, export), critères
''' rapides et actions groupées, mode d'affichage, couleurs et options.
''' </summary>
Public Class AccueilTests
    Inherits ProgrammeTests

#Region "Outils"

    ''' <summary>
    ''' Reads the ribbon item of type T that the main form holds in its member p_strNom, so a test
    ''' can check its Checked or Enabled state after a click.
    ''' </summary>
    Private Function f_Ruban(Of T As RibbonItem)(ByVal p_strNom As String) As T
        Return f_Membre(Of T)(_frmMain, p_strNom)
    End Function

    ''' <summary>Choix de la valeur p_strValeur dans une liste déroulante du ruban.</summary>
    Private Shared Sub f_Choisir(ByVal p_oListe As RibbonComboBox, ByVal p_strValeur As String)
        ' First throws when no entry has that Value, so a mistyped value fails the test at once
        ' instead of leaving the previous choice in place.
        Dim l_oElement As RibbonItem = p_oListe.DropDownItems.First(Function(i) i.Value = p_strValeur)
        ' The entry goes to the combo box's non-public f_Choisir through reflection, so the choice
        ' takes the same path as a user pick, with the handlers it raises, and is not just a
        ' property set.
        GetType(RibbonComboBox).GetMethod("f_Choisir", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oListe, New Object() {l_oElement})
    End Sub

    ''' <summary>
    ''' Planning en modification, comme après le passage en modification d'un planning de base
    ''' (un fichier .dpl2 s'ouvre en lecture ; la base demande un serveur).
    ''' </summary>
    Private Sub f_Modification()
        ' Only the mode is changed here; Configuration_Menu then recomputes the ribbon, so buttons
        ' refused in read mode, such as the creation modes, become usable.
        _frmMain.Planning.ModeSaisie = eModeSaisie.Modification
        _frmMain.Configuration_Menu()
    End Sub

    ''' <summary>Identifiants des tâches que montre le Gantt (sous-diagramme compris).</summary>
    Private Function f_Taches_Visibles() As List(Of Integer)
        ' The node collection's selection serves as a query: every visible node is selected so
        ' that the collection can be enumerated.
        Dim l_oNoeuds As VcNodeCollection = f_Gantt().Gantt.NodeCollection
        l_oNoeuds.SelectNodes(VcSelectionType.vcAllVisible)
        ' The IDs are sorted so that tests can compare them with fixed arrays such as {1, 2}.
        Dim l_colIds As List(Of Integer) = l_oNoeuds.Cast(Of VcNode).Select(Function(n) CInt(n.ID)).OrderBy(Function(i) i).ToList
        ' Selection goes back to the marked nodes, so reading the visible tasks does not leave
        ' every visible node selected for the next ribbon action.
        l_oNoeuds.SelectNodes(VcSelectionType.vcMarked)
        Return l_colIds
    End Function

    Private Function f_Noeud(ByVal p_intIdTache As Integer) As VcNode
        ' Tests read the CouleurLayer0 data field of this node to see the colour given to a task's
        ' bar.
        Return f_Gantt().Gantt.GetNodeByID(p_intIdTache)
    End Function

    Private Function f_Vue() As Tuple(Of Date, Date)
        Dim l_dteDebut, l_dteFin As Date
        ' The start and end of the period the Gantt shows come back by reference and are packed as
        ' Item1 and Item2.
        f_Gantt().Gantt.GetCurrentViewDates(l_dteDebut, l_dteFin)
        Return Tuple.Create(l_dteDebut, l_dteFin)
    End Function

    ''' <summary>
    ''' Imprimante d'essai : sa page est une image du papier A4 (un pixel par 1/100 de pouce). Au
    ''' début de l'impression, elle fait dessiner une page par le contrôleur du document (qui finit
    ''' par elle), puis arrête l'impression : Mono n'imprime pas sans imprimante.
    ''' </summary>
    Private Class ImprimanteEssai
        Inherits Printing.PrintController

        ''' <summary>
        ''' 827 x 1169 pixels is an A4 sheet at one pixel per 1/100 inch.
        ''' </summary>
        Public ReadOnly Page As New Bitmap(827, 1169)
        ''' <summary>
        ''' Any OnStartPage call that reaches this controller returns this Graphics, so what is
        ''' drawn through it ends up in Page.
        ''' </summary>
        Public ReadOnly Graphique As Graphics = Graphics.FromImage(Page)
        ' Le Graphics que reçoit le dessin de la page
        Public Dessin As Graphics

        Public Overrides Sub OnStartPrint(ByVal p_oDocument As Printing.PrintDocument, ByVal p_e As Printing.PrintEventArgs)
            ' The controller the document holds when printing starts is asked for the page
            ' surface; the export test requires it to give a Graphics other than Graphique, and
            ' that Graphics is kept in Dessin.
            Dim l_oControleur As Printing.PrintController = p_oDocument.PrintController
            ' The margin bounds 100, 100, 627, 969 leave one inch on each side: 827 - 2 x 100 =
            ' 627 and 1169 - 2 x 100 = 969.
            Dessin = l_oControleur.OnStartPage(p_oDocument, New Printing.PrintPageEventArgs(Nothing, New Rectangle(100, 100, 627, 969), New Rectangle(0, 0, 827, 1169), Nothing))
            Dim l_oPage As New Printing.PrintPageEventArgs(Dessin, New Rectangle(100, 100, 627, 969), New Rectangle(0, 0, 827, 1169), Nothing)
            ' OnPrintPage is protected, so reflection raises the document's PrintPage with these
            ' arguments, as a print loop would for one page.
            GetType(Printing.PrintDocument).GetMethod("OnPrintPage", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oDocument, New Object() {l_oPage})
            ' The page is ended through the same controller that started it, so whatever it
            ' composes is passed on before printing stops.
            l_oControleur.OnEndPage(p_oDocument, l_oPage)
            ' Cancelling stops printing after this single page.
            p_e.Cancel = True
        End Sub

        Public Overrides Function OnStartPage(ByVal p_oDocument As Printing.PrintDocument, ByVal p_e As Printing.PrintPageEventArgs) As Graphics
            Return Graphique
        End Function
    End Class

    ''' <summary>Clic sur la date p_dte du calendrier de la fenêtre « Aller au ».</summary>
    Private Shared Sub f_Choisir_Date(ByVal p_oForm As Form, ByVal p_dte As Date)
        ' The date calendar of the "Aller au" window is its member Dat_Saisie.
        Dim l_oCalendrier As MonthCalendar = f_Membre(Of MonthCalendar)(p_oForm, "Dat_Saisie")
        ' SetDate only changes the value; OnDateSelected is then raised by reflection with a
        ' one-day range, so the window reacts as it would to a user click.
        l_oCalendrier.SetDate(p_dte)
        GetType(MonthCalendar).GetMethod("OnDateSelected", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oCalendrier, New Object() {New DateRangeEventArgs(p_dte, p_dte)})
    End Sub

    ''' <summary>Fenêtre de recherche ouverte depuis le ruban, sa liste calculée.</summary>
    Private Function f_Recherche() As frmDetailListeParametrable
        ' The main form keeps the window this ribbon click opens in frmRechercherTache, and that
        ' window is returned.
        f_Cliquer("rbtAccueil_Recherche_Liste")
        Return _frmMain.frmRechercherTache
    End Function

    Private Shared Function f_Lignes(ByVal p_frmListe As frmDetailListeParametrable) As List(Of DataRowView)
        ' These are the rows of the list's DataView _dv_Liste with its current filter, and the
        ' list is empty when the search found nothing.
        Return f_Membre(Of DataView)(p_frmListe, "_dv_Liste").Cast(Of DataRowView).ToList
    End Function

    ''' <summary>
    ''' Filtre « Code machine = p_strCode » posé comme l'utilisateur : choix du champ dans la
    ''' fenêtre des champs, saisie de la valeur, puis calcul de la liste.
    ''' </summary>
    Private Sub f_Filtrer_Machine(ByVal p_frmListe As frmDetailListeParametrable, ByVal p_strCode As String)
        ' This is the first filter box of the list.
        Dim l_oFiltre As CalreVo.Controls.VSFilterTextBox = f_Membre(Of CalreVo.Controls.VSFilterTextBox)(p_frmListe, "txt_Filtre0")
        ' The box's left button opens the field window; the handler picks the COD_RESSOURCE node,
        ' searched through every level of the tree, and confirms with OK.
        f_Repondre(Sub() GetType(CalreVo.Controls.VSBaseBox).GetMethod("OnLeftButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oFiltre, New Object() {EventArgs.Empty}),
                   Sub(f)
                       Dim l_oArbre As TreeView = f_Membre(Of TreeView)(f, "tvw_ListeCodes")
                       l_oArbre.SelectedNode = l_oArbre.Nodes.Find("COD_RESSOURCE", True).First
                       f_Membre(Of Button)(f, "btn_OK").PerformClick()
                   End Sub)
        ' The value is typed only after the field is chosen, so it applies to the resource code.
        l_oFiltre.BoxText = p_strCode
        ' Calculer recomputes the list, so f_Lignes reads the result of this filter and not the
        ' previous one.
        f_Membre(Of ToolStripButton)(p_frmListe, "btn_ts_Actions_Calculer").PerformClick()
    End Sub

#End Region

    <Fact>
    Public Sub Mode_Du_Pointeur_Creation_De_Taches_Puis_De_Liens()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()

        ' Planning en lecture : les modes de création sont refusés
        f_Cliquer("rbtAccueil_ModeCreation_Tache")
        Assert.Equal(VcInteractionMode.Pointer, l_frmGantt.Gantt.InteractionMode)

        f_Modification()
        f_Cliquer("rbtAccueil_ModeCreation_Tache")
        Assert.Equal(VcInteractionMode.CreateNodes, l_frmGantt.Gantt.InteractionMode)
        ' The mode is also kept in the form status, not only in the Gantt control.
        Assert.Equal(VcInteractionMode.CreateNodes, l_frmGantt.FormStatus.Mode_Interaction)
        Assert.True(f_Ruban(Of RibbonButton)("rbtAccueil_ModeCreation_Tache").Checked)

        f_Cliquer("rbtAccueil_ModeCreation_Lien")
        Assert.Equal(VcInteractionMode.CreateLinks, l_frmGantt.Gantt.InteractionMode)
        ' The creation buttons exclude each other: choosing links unchecks the task button.
        Assert.False(f_Ruban(Of RibbonButton)("rbtAccueil_ModeCreation_Tache").Checked)

        f_Cliquer("rbtAccueil_ModeSelection")
        Assert.Equal(VcInteractionMode.Pointer, l_frmGantt.Gantt.InteractionMode)
        Assert.True(f_Ruban(Of RibbonButton)("rbtAccueil_ModeSelection").Checked)
        ' Each test ends by requiring that _colErreurs collected nothing while the windows ran.
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Echelles_Ecran_Suivant_Et_Aller_A_Une_Date()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        ' Names are indexed by scale number minus one, so rbtAccueil_Echelle_3 must activate
        ' "Days".
        Dim l_tabNoms() As String = {"Minutes", "Hours", "Days", "Weeks", "Months"}
        ' The span starts at 0, so the first scale only needs to show a positive span.
        Dim l_dblEtendue As Double = 0

        ' Chaque échelle montre une période plus longue que la précédente
        For l_intEchelle As Integer = 1 To 5
            f_Cliquer("rbtAccueil_Echelle_" & l_intEchelle)
            Assert.Equal(l_tabNoms(l_intEchelle - 1), l_frmGantt.Gantt.TimeScaleCollection.Active.Name)
            Assert.Equal(l_intEchelle, l_frmGantt.FormStatus.Num_Echelle_Temps)
            ' Both reads of f_Vue come after the click, and the span is in minutes: for example,
            ' the Days scale must show more minutes than the Hours scale.
            Dim l_dblVue As Double = (f_Vue.Item2 - f_Vue.Item1).TotalMinutes
            ' If the check fails, the message gives the scale name and its span.
            Assert.True(l_dblVue > l_dblEtendue, l_tabNoms(l_intEchelle - 1) & " : " & l_dblVue & " min")
            l_dblEtendue = l_dblVue
        Next

        ' Écran suivant puis précédent
        f_Cliquer("rbtAccueil_Echelle_3")
        ' The view is taken at the Days scale before moving.
        Dim l_oVue As Tuple(Of Date, Date) = f_Vue()
        f_Cliquer("rbtAller_Avancer")
        ' After the next screen, the new view must start where the old one ended, within five
        ' minutes either way.
        Assert.InRange((f_Vue.Item1 - l_oVue.Item2).TotalMinutes, -5, 5)
        f_Cliquer("rbtAller_Reculer")
        ' After the previous screen, the start comes back to the old start, with the same
        ' tolerance.
        Assert.InRange((f_Vue.Item1 - l_oVue.Item1).TotalMinutes, -5, 5)

        ' Aller au début de la première tâche, choisi dans le calendrier
        Dim l_dteTache As Date = _frmMain.Planning.dsTache.TACHE.FindByID_TACHE(1).DATE_DEBUT_TACHE
        ' The handler gets the "Aller au" window and clicks the day on which task 1 starts, with
        ' the time dropped.
        f_Repondre(Sub() f_Cliquer("rbtAller_Date"), Sub(f) f_Choisir_Date(f, l_dteTache.Date))
        ' That day must lie inside the shown period.
        Assert.InRange(l_dteTache.Date, f_Vue.Item1, f_Vue.Item2)

        ' Échelle condensée (jours non travaillés repliés)
        f_Cliquer("rckAffichage_Temps_Condenser")
        Assert.True(l_frmGantt.FormStatus.Echelle_Condensee)
        ' The collapse is read on the first section of the active time scale.
        Assert.True(l_frmGantt.Gantt.TimeScaleCollection.Active.Section(0).NonWorkIntervalsCollapsed)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Double_Clic_Sur_L_Echelle_Va_A_La_Date_Choisie()
        Dim l_oGantt As VcGantt = f_Gantt().Gantt
        ' Zone_Echelle is a non-public method of the Gantt that returns the time scale's
        ' rectangle; the click point is placed inside it.
        Dim l_rectEchelle As Rectangle = CType(GetType(VcGantt).GetMethod("Zone_Echelle", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oGantt, Nothing), Rectangle)
        ' The day on which task 5 starts, without its time, is the date picked in the window.
        Dim l_dteTache As Date = _frmMain.Planning.dsTache.TACHE.FindByID_TACHE(5).DATE_DEBUT_TACHE.Date

        ' The list is cleared so that its first entry is the window the double click opens.
        _colFenetres.Clear()
        ' OnMouseDoubleClick is raised by reflection with a click count of 2, at 40 px right and 5
        ' px down from the scale's top-left corner.
        f_Repondre(Sub() GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oGantt, New Object() {New MouseEventArgs(MouseButtons.Left, 2, l_rectEchelle.Left + 40, l_rectEchelle.Top + 5, 0)}),
                   Sub(f) f_Choisir_Date(f, l_dteTache))

        ' The double click must open frmPickerDate.
        Assert.Equal("frmPickerDate", _colFenetres.FirstOrDefault)
        Assert.InRange(l_dteTache, f_Vue.Item1, f_Vue.Item2)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Recherche_Multicritere_Par_Machine_Mise_En_Evidence_Et_Filtre()
        Dim l_frmRecherche As frmDetailListeParametrable = f_Recherche()
        Assert.True(l_frmRecherche.Visible)

        ' Sans critère : toutes les tâches
        f_Membre(Of ToolStripButton)(l_frmRecherche, "btn_ts_Actions_Calculer").PerformClick()
        ' Without criteria, the list holds every task of the planning.
        Assert.Equal(_frmMain.Planning.dsTache.TACHE.Count, f_Lignes(l_frmRecherche).Count)

        ' Une machine sans tâche, puis une autre : chaque recherche montre son résultat
        f_Filtrer_Machine(l_frmRecherche, "INCONNUE")
        Assert.Empty(f_Lignes(l_frmRecherche))
        f_Filtrer_Machine(l_frmRecherche, "FRAISE1")
        ' A second search replaces the first one: FRAISE1 gives tasks 3 and 4.
        Assert.Equal({3, 4}, f_Lignes(l_frmRecherche).Select(Function(r) CInt(r("ID_TACHE"))).OrderBy(Function(i) i).ToArray)

        ' Code machine = TOUR1 : les tâches 1 et 2
        f_Filtrer_Machine(l_frmRecherche, "TOUR1")
        Assert.Equal({1, 2}, f_Lignes(l_frmRecherche).Select(Function(r) CInt(r("ID_TACHE"))).OrderBy(Function(i) i).ToArray)

        ' Mise en évidence du résultat dans le Gantt, puis sous-diagramme
        f_Membre(Of Button)(l_frmRecherche, "btn_MettreEnEvidence").PerformClick()
        ' Evidence keeps the highlight state: whether it is active, the current list and the
        ' colour.
        Assert.True(_frmMain.Evidence.Actif)
        Assert.Equal({1, 2}, _frmMain.Evidence.Liste_Courante.Select(Function(i) i.Id_Tache).OrderBy(Function(i) i).ToArray)
        ' Task 2 takes the highlight colour, while task 3, outside the result, keeps another
        ' colour.
        Assert.Equal(_frmMain.Evidence.Couleur_Courante, CInt(f_Noeud(2).DataField(eColonneIdNode.CouleurLayer0)))
        Assert.NotEqual(_frmMain.Evidence.Couleur_Courante, CInt(f_Noeud(3).DataField(eColonneIdNode.CouleurLayer0)))

        f_Membre(Of Button)(l_frmRecherche, "btn_Filtrer").PerformClick()
        ' Filtrer reduces the Gantt to tasks 1 and 2.
        Assert.Equal({1, 2}, f_Taches_Visibles().ToArray)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Liste_Parametree_Enregistree_S_Ouvre_Depuis_Le_Ruban_Calculee()
        ' Une liste enregistrée : les tâches de la machine FRAISE1
        Dim l_oListe As New claXMLListeParamTache
        ' The filter sets field COD_RESSOURCE with text FRAISE1, as the field window would.
        l_oListe.Tableau_Filtres.Add(New claXMLListeParamFiltre With {.FieldName = "COD_RESSOURCE", .FilterText = "FRAISE1"})
        ' The list is saved in serialised form under the name Fraisage.
        _frmMain.Planning.dsListeParametrable.LISTE_PARAMETRABLE.AddLISTE_PARAMETRABLERow("Fraisage", 1, New claXmlStream().Serialiser(l_oListe))
        ' The ribbon menu is reloaded so that the new list appears under the search button.
        _frmMain.Configuration_Menu_Charger_ListesParametrables()

        ' The entry is found by its text.
        Dim l_oBouton As RibbonItem = f_Ruban(Of RibbonButton)("rbtAccueil_Recherche_Liste").DropDownItems.First(Function(i) i.Text = "Fraisage")
        f_Cliquer_Element(l_oBouton)

        ' A list opened this way lands in frmListeTaches, not in frmRechercherTache.
        Dim l_frmListe As frmDetailListeParametrable = _frmMain.frmListeTaches
        Assert.True(l_frmListe.Visible)
        Assert.Contains("Fraisage", l_frmListe.Text)
        ' The list is already calculated when it opens: it holds FRAISE1's tasks 3 and 4.
        Assert.Equal({3, 4}, f_Lignes(l_frmListe).Select(Function(r) CInt(r("ID_TACHE"))).OrderBy(Function(i) i).ToArray)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Critere_Rapide_Meme_Ressource_Evidence_Parcours_Et_Sous_Diagramme()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        ' Task 3, on FRAISE1, becomes the reference task for the quick criterion.
        l_frmGantt.Action_SelectionnerNoeud(3, False)

        ' The combo values are the enum's integer as text, so the criterion is chosen through
        ' CStr(CInt(...)).
        f_Choisir(f_Ruban(Of RibbonComboBox)("rbcAccueil_Contexte"), CStr(CInt(eCleCriteresRapides.Même_Ressource_Créneau_time)))
        f_Cliquer("rbtAccueil_Mise_Evidence")
        Assert.True(_frmMain.Evidence.Actif)
        ' The same resource as task 3 gives tasks 3 and 4.
        Assert.Equal({3, 4}, _frmMain.Evidence.Liste_Courante.Select(Function(i) i.Id_Tache).OrderBy(Function(i) i).ToArray)
        Assert.Equal(_frmMain.Evidence.Couleur_Courante, CInt(f_Noeud(4).DataField(eColonneIdNode.CouleurLayer0)))
        Assert.NotEqual(_frmMain.Evidence.Couleur_Courante, CInt(f_Noeud(5).DataField(eColonneIdNode.CouleurLayer0)))

        ' Parcours des tâches mises en évidence
        f_Cliquer("rbtAccueil_Selection_Premier")
        Assert.Equal(3, _frmMain.Planning.Tache_Courante.ID_TACHE)
        f_Cliquer("rbtAccueil_Selectionner_Suivant")
        Assert.Equal(4, _frmMain.Planning.Tache_Courante.ID_TACHE)
        ' On the last of the two tasks, Suivant is disabled.
        Assert.False(f_Ruban(Of RibbonButton)("rbtAccueil_Selectionner_Suivant").Enabled)
        f_Cliquer("rbtAccueil_Selectionner_Precedent")
        Assert.Equal(3, _frmMain.Planning.Tache_Courante.ID_TACHE)

        ' Sous-diagramme : le Gantt ne montre qu'elles, puis tout le planning revient
        f_Cliquer("rbtAccueil_Sous_Diagramme")
        Assert.Equal({3, 4}, f_Taches_Visibles().ToArray)
        ' A second click turns the sub-diagram off.
        f_Cliquer("rbtAccueil_Sous_Diagramme")
        Assert.Equal(_frmMain.Planning.dsTache.TACHE.Count, f_Taches_Visibles().Count)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Actions_Groupees_Sur_Les_Taches_Mises_En_Evidence()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        Dim l_oTaches As dsTache.TACHEDataTable = _frmMain.Planning.dsTache.TACHE
        ' Modification mode is needed by the actions that change tasks.
        f_Modification()
        l_frmGantt.Action_SelectionnerNoeud(3, False)
        ' The same criterion as above gives tasks 3 and 4 as targets.
        f_Choisir(f_Ruban(Of RibbonComboBox)("rbcAccueil_Contexte"), CStr(CInt(eCleCriteresRapides.Même_Ressource_Créneau_time)))

        f_Repondre(Sub() f_Cliquer("rbt_Deplanifier_Taches"))
        ' Only the highlighted tasks receive the to-plan flag.
        Assert.Equal({3, 4}, l_oTaches.Rows.Cast(Of dsTache.TACHERow).Where(Function(t) t.FLAG_TACHE_A_PLANIFIER).Select(Function(t) t.ID_TACHE).OrderBy(Function(i) i).ToArray)

        f_Repondre(Sub() f_Cliquer("rbt_Planifier_Taches"))
        ' Planifier clears the flag on every task.
        Assert.Empty(l_oTaches.Rows.Cast(Of dsTache.TACHERow).Where(Function(t) t.FLAG_TACHE_A_PLANIFIER))

        f_Repondre(Sub() f_Cliquer("rbt_Terminer_Taches"))
        Assert.Equal(100, l_oTaches.FindByID_TACHE(3).DEGRE_AVANCEMENT)
        Assert.Equal(100, l_oTaches.FindByID_TACHE(4).DEGRE_AVANCEMENT)
        ' Task 5, outside the criterion, is not finished.
        Assert.NotEqual(100, l_oTaches.FindByID_TACHE(5).DEGRE_AVANCEMENT)

        f_Repondre(Sub() f_Cliquer("rbt_Selectionner"))
        ' Selectionner makes the highlighted tasks the Gantt selection.
        Assert.Equal({3, 4}, l_frmGantt.GetListeTacheSelectionnee.OrderBy(Function(i) i).ToArray)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Changer_De_Mode_D_Affichage()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()

        ' Un second mode : le mode standard à l'échelle des mois
        Dim l_oModes As dsModeAffichage.MODE_AFFICHAGEDataTable = _frmMain.Planning.dsModeAffichage.MODE_AFFICHAGE
        ' The new row copies every column of the default mode, so only the four columns set below
        ' differ from it.
        Dim l_oMois As DataRow = l_oModes.NewRow
        l_oMois.ItemArray = l_oModes.FindByID_MODE_AFFICHAGE(eTypeDefaultModeAffichage.eAffichageDefaut).ItemArray
        l_oMois("ID_MODE_AFFICHAGE") = 2
        l_oMois("LIB_MODE_AFFICHAGE") = "Mensuel"
        l_oMois("ORDRE") = 2
        ' Scale 5 is "Months", the fifth name in the scale test.
        l_oMois("NUM_ECHELLE_TEMPS") = 5
        l_oModes.Rows.Add(l_oMois)
        ' The menu is reloaded so that the display combo lists mode 2.
        _frmMain.Configuration_Menu_Charger_Affichages()

        ' The combo values are mode IDs as text.
        f_Repondre(Sub() f_Choisir(f_Ruban(Of RibbonComboBox)("rcbAffichage_Affichage"), "2"))

        Assert.Equal(2, l_frmGantt.FormStatus.AffichageActif.Enregistrement.ID_MODE_AFFICHAGE)
        Assert.Equal("Months", l_frmGantt.Gantt.TimeScaleCollection.Active.Name)
        Assert.Equal(5, l_frmGantt.FormStatus.Num_Echelle_Temps)
        ' Changing the mode keeps every task visible.
        Assert.Equal(_frmMain.Planning.dsTache.TACHE.Count, f_Taches_Visibles().Count)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Couleur_Des_Taches_Par_Section()
        ' "GROUPE_RESSOURCE_1" is the value that colours bars by section.
        f_Choisir(f_Ruban(Of RibbonComboBox)("rcbAffichage_Couleur"), "GROUPE_RESSOURCE_1")

        ' Chaque barre prend la couleur de la section de sa tâche (blanc pour une tâche terminée)
        For Each l_oTache As dsTache.TACHERow In _frmMain.Planning.dsTache.TACHE
            ' The expected colour is that of the task's resource group; for example, tasks 1 to 4
            ' all share the USINAGE colour.
            Dim l_intAttendue As Integer = _frmMain.Planning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(l_oTache.COD_GROUPE_RESSOURCE).COULEUR
            ' A finished task, with progress 100, is expected white whatever its group.
            If l_oTache.DEGRE_AVANCEMENT = 100 Then l_intAttendue = Color.White.ToArgb
            Assert.Equal(l_intAttendue, CInt(f_Noeud(l_oTache.ID_TACHE).DataField(eColonneIdNode.CouleurLayer0)))
        Next
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Options_D_Affichage_Et_Actualisation()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        ' The layer named Alerte holds the alert messages.
        Dim l_oAlertes As VcLayer = l_frmGantt.Gantt.LayerCollection.LayerByName("Alerte")

        ' The box starts checked: one click turns the alerts off in both the status and the layer.
        f_Cliquer("rckAffichage_Messages_Alerte")
        Assert.False(l_frmGantt.FormStatus.AffichageAlerte)
        Assert.False(l_oAlertes.Visible)
        ' The box starts unchecked: one click turns the direct links on.
        f_Cliquer("rckAffichage_Liens_Directs")
        Assert.True(l_frmGantt.FormStatus.AffichageLiensDirects)
        f_Cliquer("rckAffichage_Vue_Globale")
        Assert.True(l_frmGantt.Gantt.WorldView.Visible)
        ' Each click on Vue globale flips the WorldView.
        f_Cliquer("rckAffichage_Vue_Globale")
        Assert.False(l_frmGantt.Gantt.WorldView.Visible)

        ' Actualiser reconstruit le Gantt en gardant les options choisies
        f_Repondre(Sub() f_Cliquer("rbtAffichage_Actualise"))
        ' The rebuilt Gantt still shows every task.
        Assert.Equal(_frmMain.Planning.dsTache.TACHE.Count, f_Taches_Visibles().Count)
        ' The checkboxes keep the choices made before Actualiser.
        Assert.False(f_Ruban(Of RibbonCheckBox)("rckAffichage_Messages_Alerte").Checked)
        Assert.True(f_Ruban(Of RibbonCheckBox)("rckAffichage_Liens_Directs").Checked)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Actions_Sur_Une_Tache_Depuis_La_Fenetre_De_Recherche()
        Dim l_oTaches As dsTache.TACHEDataTable = _frmMain.Planning.dsTache.TACHE
        ' Modification is set before the search window opens so that its task menu can change
        ' tasks.
        f_Modification()
        Dim l_frmRecherche As frmDetailListeParametrable = f_Recherche()
        f_Filtrer_Machine(l_frmRecherche, "TOUR1")

        ' La ligne de la tâche 2 choisie dans la liste, puis son menu
        Dim l_oGrille As DataGrid = f_Membre(Of DataGrid)(l_frmRecherche, "gri_Liste")
        ' CurrentRowIndex is an index into the DataView rows, in the order f_Lignes returns them.
        l_oGrille.CurrentRowIndex = f_Lignes(l_frmRecherche).FindIndex(Function(r) CInt(r("ID_TACHE")) = 2)
        ' The menu item acts on the current row, which is task 2.
        f_Repondre(Sub() f_Membre(Of ToolStripMenuItem)(l_frmRecherche, "pop_Tache_Non_Planifier").PerformClick())
        Assert.True(l_oTaches.FindByID_TACHE(2).FLAG_TACHE_A_PLANIFIER)
        ' Task 1, also in the list, is left untouched.
        Assert.False(l_oTaches.FindByID_TACHE(1).FLAG_TACHE_A_PLANIFIER)

        f_Repondre(Sub() f_Membre(Of ToolStripMenuItem)(l_frmRecherche, "pop_Tache_Terminer").PerformClick())
        Assert.Equal(100, l_oTaches.FindByID_TACHE(2).DEGRE_AVANCEMENT)
        ' The menu action also makes task 2 the planning's current task.
        Assert.Equal(2, _frmMain.Planning.Tache_Courante.ID_TACHE)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Export_De_La_Liste_En_Csv_En_Xlsx_Et_Au_Tableur()
        Dim l_frmRecherche As frmDetailListeParametrable = f_Recherche()
        Dim l_oExport As ToolStripSplitButton = f_Membre(Of ToolStripSplitButton)(l_frmRecherche, "btn_ts_Actions_Export")
        f_Filtrer_Machine(l_frmRecherche, "FRAISE1")

        ' Un format par entrée du menu d'export
        Assert.Equal([Enum].GetValues(GetType(eTypeExportFichier)).Cast(Of Integer).Distinct.Count, l_oExport.DropDownItems.Count)

        ' CSV (point-virgule) : l'entête puis une ligne par tâche trouvée
        Dim l_strCsv As String = Path.Combine(_strDossier, "fraisage.csv")
        ' The entry is picked by a Tag equal to the format value, and the file dialog receives the
        ' target path.
        f_Repondre(Sub() l_oExport.DropDownItems.Cast(Of ToolStripItem).First(Function(i) CInt(i.Tag) = eTypeExportFichier.CSV_PointVirgule).PerformClick(),
                   Sub(f) f_Choisir_Fichier(f, l_strCsv))
        ' Blank lines are dropped, so 3 lines means the header plus tasks 3 and 4.
        Dim l_tabLignes() As String = File.ReadAllLines(l_strCsv).Where(Function(l) l.Length > 0).ToArray
        Assert.Equal(3, l_tabLignes.Length)
        ' The fields are separated by semicolons with the ID first, so task 3's row starts with
        ' its ID and then its label.
        Assert.StartsWith("3;Carter C3", l_tabLignes.Single(Function(l) l.StartsWith("3;")))
        ' The third line, the last task row, holds the machine code as a whole field.
        Assert.Contains(";FRAISE1;", l_tabLignes(2))

        ' Excel 2007 : un classeur OpenXML
        Dim l_strXlsx As String = Path.Combine(_strDossier, "fraisage.xlsx")
        f_Repondre(Sub() l_oExport.DropDownItems.Cast(Of ToolStripItem).First(Function(i) CInt(i.Tag) = eTypeExportFichier.XLSX).PerformClick(),
                   Sub(f) f_Choisir_Fichier(f, l_strXlsx))
        ' Only a non-empty file is required.
        Assert.True(New FileInfo(l_strXlsx).Length > 0)

        ' Tableur : le classeur ouvert dans le tableur (écrit par celui-ci dans le dossier temporaire)
        Dim l_dteAvant As Date = Now.AddSeconds(-2)
        ' The first entry is the spreadsheet export, which asks for no file path.
        f_Repondre(Sub() l_oExport.DropDownItems(0).PerformClick())
        Assert.Contains(Directory.GetFiles(Path.GetTempPath(), "Classeur*.xlsx"), Function(f) File.GetLastWriteTime(f) >= l_dteAvant)

        ' Aperçu de la liste : l'impression qui suit va à l'imprimante, pas à l'aperçu
        f_Repondre(Sub() f_Membre(Of ToolStripMenuItem)(l_frmRecherche, "mnu_Apercu").PerformClick())
        ' After the preview, the document's controller is no longer a preview controller.
        Assert.False(f_Membre(Of Printing.PrintDocument)(l_frmRecherche, "PrintDocument1").PrintController.IsPreview)

        ' Impression : la page est dessinée sur une image, comme dans l'aperçu, posée ensuite sur
        ' celle de l'imprimante (qui placerait mal les textes) ; le titre au-dessus de la grille
        Dim l_oImprimante As New ImprimanteEssai
        ' From here on, printing goes to ImprimanteEssai.
        f_Membre(Of Printing.PrintDocument)(l_frmRecherche, "PrintDocument1").PrintController = l_oImprimante
        ' The print dialog keeps its accept button inside its "owner" member, and clicking it
        ' starts printing.
        f_Repondre(Sub() f_Membre(Of ToolStripMenuItem)(l_frmRecherche, "mnu_Imprimer").PerformClick(), Sub(f) f_Membre(Of Button)(f_Membre(Of Object)(f, "owner"), "accept_button").PerformClick())
        ' Dessin differs from Graphique, so the page was drawn on another surface before reaching
        ' the A4 bitmap.
        Assert.NotSame(l_oImprimante.Graphique, l_oImprimante.Dessin)
        ' The point 10 px right of and 5 px below the margin corner is LightGray.
        Assert.Equal(Color.LightGray.ToArgb, l_oImprimante.Page.GetPixel(110, 105).ToArgb)
        ' Some pixel of row 88, 12 px above the top margin, is dark: Range(100, 627) covers x from
        ' 100 to 726, the width between the margins.
        Assert.Contains(Enumerable.Range(100, 627), Function(x) l_oImprimante.Page.GetPixel(x, 88).R < 128)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Taches_D_Une_Machine_Depuis_La_Liste_Des_Machines()
        ' Both are filled inside the handler and stay Nothing if it never reaches the machine
        ' list.
        Dim l_strCode As String = Nothing
        Dim l_colIds As List(Of Integer) = Nothing

        f_Repondre(Sub() f_Cliquer("rbtDonnees_Ressources"),
                   Sub(f)
                       ' Other windows shown during the click are left alone.
                       If Not TypeOf f Is frmListeRessources Then Return
                       Dim l_oListe As DataView = f_Membre(Of DataView)(f, "_dv_Liste")
                       ' This is the code of the machine on the list's current row,
                       ' Ligne_Courante.
                       l_strCode = CStr(l_oListe(f_Membre(Of Integer)(f, "Ligne_Courante"))("COD_RESSOURCE"))
                       ' The button opens the task search forced on that machine, and its rows are
                       ' read while the machine list is still open.
                       f_Membre(Of ToolStripItem)(f, "ts_btn_Recherche_Taches").PerformClick()
                       l_colIds = f_Lignes(_frmMain.frmRechercherTache).Select(Function(r) CInt(r("ID_TACHE"))).OrderBy(Function(i) i).ToList
                   End Sub)

        ' La recherche forcée sur la machine courante montre ses tâches, et elles seules
        Assert.NotNull(l_colIds)
        ' NotEmpty requires the chosen machine to have tasks, so the equality below checks
        ' something.
        Assert.NotEmpty(l_colIds)
        ' The IDs must be the same and in the same ascending order.
        Assert.Equal(_frmMain.Planning.dsTache.TACHE.Rows.Cast(Of dsTache.TACHERow).Where(Function(t) t.COD_RESSOURCE = l_strCode).Select(Function(t) t.ID_TACHE).OrderBy(Function(i) i), l_colIds)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub Champs_De_La_Liste_Refuses_Puis_Fenetre_Fermee()
        ' Tous les champs décochés, OK refusé par un message : la fenêtre des champs se ferme
        ' ensuite par sa case de fermeture, sans nouveau message ni modification
        Dim l_frmRecherche As frmDetailListeParametrable = f_Recherche()
        ' The value stays None until the handler reads the picker's result.
        Dim l_eResultat As DialogResult = DialogResult.None
        ' The list is cleared so that the count of other windows covers only this right-click.
        _colFenetres.Clear()
        ' The list's header right-click handler is called directly with a VSCellPositionEventArgs
        ' whose row is -1, the header.
        f_Repondre(Sub() GetType(frmDetailListeParametrable).GetMethod("gri_ListeTache_ColumnHeaderRightClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_frmRecherche, New Object() {Nothing, New CalreVo.Controls.VSCellPositionEventArgs(0, -1, 10, 10)}),
                   Sub(f)
                       ' Any other window here is the refusal message, and it is answered with OK.
                       If Not TypeOf f Is frmPickerChampListe Then
                           f_Repondre_Message(f, "OK")
                           Return
                       End If
                       Dim l_oArbre As CalreVo.Controls.VSTriStateTreeview = f_Membre(Of CalreVo.Controls.VSTriStateTreeview)(f, "tvw_Champs")
                       ' Unchecking each top-level node leaves no field checked.
                       For Each l_oNoeud As TreeNode In l_oArbre.Nodes
                           l_oArbre.UncheckNode(l_oNoeud)
                       Next
                       ' OK with no field is refused by a message, and the dialog stays open.
                       f_Membre(Of Button)(f, "btn_OK").PerformClick()
                       ' Close stands for the close box, and the DialogResult is read afterwards.
                       f.Close()
                       l_eResultat = f.DialogResult
                       ' If Close left no result, Annuler ends the dialog so that the right-click
                       ' call can return.
                       If l_eResultat = DialogResult.None Then f_Membre(Of Button)(f, "btn_Annuler").PerformClick()
                   End Sub)

        Assert.Empty(_colErreurs)
        ' Closing the refused dialog ends it with Abort.
        Assert.Equal(DialogResult.Abort, l_eResultat)
        ' There is only one other window, the message for OK, so closing showed none.
        Assert.Equal(1, _colFenetres.Where(Function(n) n <> "frmPickerChampListe").Count)
    End Sub

End Class
