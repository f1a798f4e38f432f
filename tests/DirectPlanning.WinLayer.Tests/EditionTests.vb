Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer

''' <summary>
''' Les travaux d'édition des tâches (J24 à J34, S01 à S03), conduits depuis le ruban et le Gantt
''' sur le planning de démonstration de l'atelier, mis en saisie comme le laisse l'assistant de
''' création.
''' </summary>
Public Class EditionTests
    Inherits ProgrammeTests

    Private _oPlanning As ClaAppPlanning
    Private _frmGantt As frmGanttIndus

    Public Sub New()
        MyBase.New()
        ' Le planning en saisie, comme après l'assistant de création (le fichier de démonstration
        ' s'ouvre en lecture seule) : son Gantt, ouvert en consultation, permet ensuite le dessin
        _oPlanning = _frmMain.Planning
        _oPlanning.ModeSaisie = eModeSaisie.EnCours
        _frmMain.Configuration_Menu()
        _frmGantt = f_Gantt()
    End Sub

#Region "Outils"

    ''' <summary>Liens du planning, "source>destination", dans l'ordre des sources.</summary>
    Private Function f_Liens() As String()
        Return _oPlanning.dsLien.LIEN.Select("", "ID_TACHE_SOURCE, ID_TACHE_DESTINATION", DataViewRowState.CurrentRows) _
            .Select(Function(l) l("ID_TACHE_SOURCE").ToString & ">" & l("ID_TACHE_DESTINATION").ToString).ToArray
    End Function

    ''' <summary>Geste de la souris p_strGeste (MouseDown, MouseMove...) au point p_oPoint du Gantt.</summary>
    Private Sub f_Souris(ByVal p_strGeste As String, ByVal p_oPoint As Point, Optional ByVal p_intClics As Integer = 1, Optional ByVal p_eBouton As MouseButtons = MouseButtons.Left)
        GetType(Control).GetMethod("On" & p_strGeste, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(_frmGantt.Gantt, New Object() {New MouseEventArgs(p_eBouton, p_intClics, p_oPoint.X, p_oPoint.Y, 0)})
    End Sub

    ''' <summary>Le bouton gauche tiré de p_oDe à p_oA sur le Gantt.</summary>
    Private Sub f_Glisser(ByVal p_oDe As Point, ByVal p_oA As Point)
        f_Souris("MouseDown", p_oDe)
        f_Souris("MouseMove", p_oA)
        f_Souris("MouseUp", p_oA)
    End Sub

    ''' <summary>Barre de la tâche p_intId sur le Gantt (pixels du Gantt).</summary>
    Private Function f_Barre(ByVal p_intId As Integer) As Rectangle
        Return CType(GetType(NETRONIC.XGantt.VcGantt).GetMethod("Rectangle_Noeud", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(_frmGantt.Gantt, New Object() {_frmGantt.Gantt.GetNodeByID(p_intId)}), Rectangle)
    End Function

    ''' <summary>Abscisse de p_dte sur le Gantt.</summary>
    Private Function f_X(ByVal p_dte As Date) As Integer
        Dim l_oGantt As NETRONIC.XGantt.VcGantt = _frmGantt.Gantt
        Dim l_intX As Integer = 0
        While l_oGantt.GetDate(l_intX) < p_dte
            l_intX += 1
        End While
        Return l_intX
    End Function

    ''' <summary>La tâche p_intId seule sélectionnée sur le Gantt.</summary>
    Private Sub f_Selectionner(ByVal p_intId As Integer)
        _frmGantt.Action_SelectionnerNoeud(p_intId, False)
        Application.DoEvents()
    End Sub

    ''' <summary>Saisie de p_strTexte dans la boîte p_oBoite, validée comme à la sortie du contrôle.</summary>
    Private Shared Sub f_Saisir(ByVal p_oBoite As Object, ByVal p_strTexte As String)
        f_Membre(Of TextBox)(p_oBoite, "TextBox1").Text = p_strTexte
        p_oBoite.Validate()
    End Sub

    ''' <summary>
    ''' Clic sur OK de la fiche, noté avec son résultat (nom:OK quand elle s'est fermée sur OK) ;
    ''' une fiche qui refuse de se fermer est abandonnée par Annuler.
    ''' </summary>
    Private Sub f_OK(ByVal p_oForm As Form)
        f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
        _colFenetres.Add(p_oForm.GetType.Name & ":" & p_oForm.DialogResult.ToString)
        If p_oForm.DialogResult = DialogResult.None Then f_Membre(Of Button)(p_oForm, "btn_Annuler").PerformClick()
    End Sub

    ''' <summary>Clic sur le bouton p_strBouton (Yes, No...) d'une boîte de message.</summary>
    Private Shadows Sub f_Repondre_Message(ByVal p_oForm As Form, ByVal p_strBouton As String)
        _colFenetres.Add(p_oForm.GetType.Name & ":" & p_strBouton)
        f_Controles(p_oForm).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = p_strBouton).PerformClick()
    End Sub

    ''' <summary>Dans la liste des machines, le noeud de la machine p_strCode (ou la première section) choisi par OK.</summary>
    Private Shared Sub f_Choisir_Machine(ByVal p_oForm As Form, ByVal p_strCode As String)
        Dim l_oArbre As TreeView = f_Membre(Of TreeView)(p_oForm, "trv_List")
        If p_strCode.Length = 0 Then
            l_oArbre.SelectedNode = l_oArbre.Nodes(0)
        Else
            l_oArbre.SelectedNode = l_oArbre.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) CStr(n.Tag) = p_strCode)
        End If
        f_Membre(Of Button)(p_oForm, "btn_OK").PerformClick()
    End Sub

    ''' <summary>Les tâches choisies déplacées vers le tour, l'avertissement éventuel répondu par ce bouton.</summary>
    Private Sub f_Deplacer_Vers_Le_Tour(ByVal p_strBouton As String)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Deplacer_Vers_Machine"),
                   Sub(f)
                       If TypeOf f Is frmPickerRessource Then
                           f_Choisir_Machine(f, "TOUR1")
                       Else
                           f_Membre(Of Button)(f, p_strBouton).PerformClick()
                       End If
                   End Sub)
    End Sub

    ''' <summary>La fiche activée, comme à son affichage par le gestionnaire de fenêtres (Xvfb n'en a pas).</summary>
    Private Shared Sub f_Activer(ByVal p_oForm As Form)
        GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p_oForm, New Object() {EventArgs.Empty})
    End Sub

    Private Shared Function f_Controles(ByVal p_oControle As Control) As IEnumerable(Of Control)
        Return p_oControle.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(f_Controles(c)))
    End Function

#End Region

    <Fact>
    Public Sub J24_Creer_Une_Tache()
        f_Repondre(Sub() f_Cliquer("rbtEdition_Creer_Tache"),
                   Sub(f)
                       f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "txt_NomTache"), "Nouvelle pièce")
                       f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "tps_Passage"), "3:00")
                       f_OK(f)
                   End Sub)

        ' Une tâche de plus, sur la première machine, de la durée saisie, sur le Gantt, en un pas
        ' d'historique
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDetailTache:OK", _colFenetres)
        Assert.Equal(6, f_Nb_Taches(_oPlanning))
        Dim l_oTache As dsTache.TACHERow = f_Tache(6)
        Assert.Equal("Nouvelle pièce", l_oTache.LIB_TACHE)
        Assert.Equal("TOUR1", l_oTache.COD_RESSOURCE)
        Assert.Equal(180, l_oTache.DUREE_PASSAGE_PREVUE)
        Assert.NotNull(_frmGantt.Gantt.GetNodeByID(6))
        Assert.Equal("Ajout d'une tache", _oPlanning.Historique.Designation_Defaire)

        ' La boîte de la machine vidée, la tâche planifiée puis à planifier : la fiche refuse la
        ' tâche (message) et rien n'est créé
        For Each l_blnAPlanifier As Boolean In {False, True}
            _colFenetres.Clear()
            f_Repondre(Sub() f_Cliquer("rbtEdition_Creer_Tache"),
                       Sub(f)
                           If TypeOf f Is frmDetailTache Then
                               Dim l_oMachine As Control = f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "ctl_Ressource")
                               f_Membre(Of TextBox)(l_oMachine, "_txtCode").Text = ""
                               l_oMachine.GetType.GetMethod("f_Valider_Saisie", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oMachine, Nothing)
                               f_Membre(Of Object)(f_Membre(Of Object)(f, "_ctlDetailTache"), "chk_APlanifier").Checked = l_blnAPlanifier
                               f_Membre(Of Button)(f, "btn_OK").PerformClick()
                               _colFenetres.Add("frmDetailTache:" & f.DialogResult.ToString)
                               f_Membre(Of Button)(f, "btn_Annuler").PerformClick()
                           Else
                               f_Repondre_Message(f, "OK")
                           End If
                       End Sub)
            Assert.Empty(_colErreurs)
            Assert.Contains("frmDetailTache:None", _colFenetres)
            Assert.Equal(6, f_Nb_Taches(_oPlanning))
            Assert.Empty(_oPlanning.dsTache.TACHE.Select("COD_RESSOURCE IS NULL"))
        Next

        ' Aucune tâche choisie, « Créer une tâche » du menu du diagramme ouvert sur la ligne de la
        ' fraiseuse : la tâche est créée sur la fraiseuse
        _frmGantt.Action_Aller_UneDate(#1/5/2026#)
        _frmGantt.Action_SelectionnerTout(False)
        Dim l_oBarre As Rectangle = f_Barre(3)
        f_Souris("MouseUp", New Point(f_X(#1/7/2026 10:00:00 AM#), l_oBarre.Top + l_oBarre.Height \ 2), 1, MouseButtons.Right)
        f_Repondre(Sub() f_Membre(Of ToolStripMenuItem)(_frmGantt, "pop_Diagramme_Creer_Tache").PerformClick(),
                   Sub(f)
                       f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "txt_NomTache"), "Platine P2 - fraisage")
                       f_OK(f)
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Equal(7, f_Nb_Taches(_oPlanning))
        Assert.Equal("FRAISE1", CType(_oPlanning.dsTache.TACHE.Select("LIB_TACHE = 'Platine P2 - fraisage'").Single, dsTache.TACHERow).COD_RESSOURCE)

        ' Une création abandonnée par Annuler : rien n'est créé, sans question ni erreur
        _colFenetres.Clear()
        f_Repondre(Sub() f_Cliquer("rbtEdition_Creer_Tache"),
                   Sub(f)
                       f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "txt_NomTache"), "Abandonnée")
                       f_Membre(Of Button)(f, "btn_Annuler").PerformClick()
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.DoesNotContain("MessageBoxForm", _colFenetres)
        Assert.Equal(7, f_Nb_Taches(_oPlanning))

        ' "Créer une tâche" du menu du Gantt, cliqué un jour de semaine à une heure ouvrée qui a
        ' des secondes : la tâche a la durée par défaut, non imposée
        Dim l_fOuvree As Func(Of Date, Boolean) = Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday _
                                                              AndAlso d.Hour >= 9 AndAlso d.Hour <= 15 AndAlso d.Second >= 40
        Dim l_intX As Integer = Enumerable.Range(0, _frmGantt.Gantt.Width).First(Function(x) l_fOuvree(_frmGantt.Gantt.GetDate(x)))
        GetType(frmGanttIndus).GetField("_DiagramClicPoint", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(_frmGantt, New Point(l_intX, 0))
        f_Membre(Of ToolStripMenuItem)(_frmGantt, "pop_Diagramme_Creer_Tache").Tag = "TOUR1"
        f_Repondre(Sub() f_Membre(Of ToolStripMenuItem)(_frmGantt, "pop_Diagramme_Creer_Tache").PerformClick(), AddressOf f_OK)
        Assert.Empty(_colErreurs)
        Assert.Equal(8, f_Nb_Taches(_oPlanning))
        Assert.Equal(60, f_Tache(8).DUREE_PASSAGE_PREVUE)
        Assert.False(f_Tache(8).FLAG_IMPOSE_DUREE_PASSAGE_PREVUE)
    End Sub

    <Fact>
    Public Sub J25_Detail_D_Une_Tache()
        ' La fiche de la tâche 1 se ferme sur OK et garde le libellé saisi
        f_Selectionner(1)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Detail_Tache"),
                   Sub(f)
                       f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "txt_NomTache"), "Arbre A12 - reprise")
                       f_OK(f)
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDetailTache:OK", _colFenetres)
        Assert.Equal("Arbre A12 - reprise", f_Tache(1).LIB_TACHE)

        ' La durée de passage saisie dans la fiche de la tâche 4 est la sienne après OK, puis
        ' après une deuxième saisie
        f_Selectionner(4)
        For Each l_strDuree As String In {"3:00", "10:00"}
            f_Repondre(Sub() f_Cliquer("rbtEdition_Detail_Tache"),
                       Sub(f)
                           f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "tps_Passage"), l_strDuree)
                           f_OK(f)
                       End Sub)
            Assert.Equal(CInt(TimeSpan.Parse(l_strDuree).TotalMinutes), f_Tache(4).DUREE_PASSAGE_PREVUE)
        Next
        Assert.Empty(_colErreurs)

        ' La fiche affichée (activée) : des contraintes croisées donnent le message du programme et
        ' la fiche reste ouverte ; Annuler la ferme sans question, rien n'est gardé
        Dim l_colMessages As New List(Of String)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Detail_Tache"),
                   Sub(f)
                       If TypeOf f Is frmDetailTache Then
                           f_Activer(f)
                           f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "txt_NomTache"), "Abandonné")
                           f_Membre(Of Object)(f, "chk_Contrainte_Debut_Manuelle").Checked = True
                           f_Membre(Of Object)(f, "chk_Contrainte_Fin_Manuelle").Checked = True
                           With f_Membre(Of Object)(f, "dte_Contrainte_Debut_Manuelle")
                               .BoxDate = f_Tache(4).DATE_FIN_TACHE.AddDays(3)
                               .Validate()
                           End With
                           f_Membre(Of Button)(f, "btn_OK").PerformClick()
                           f_Membre(Of Button)(f, "btn_Annuler").PerformClick()
                       Else
                           l_colMessages.Add(f_Texte(f))
                       End If
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Single(l_colMessages)
        Assert.StartsWith("La date de début au plus tôt imposée", l_colMessages(0))
        Assert.NotEqual("Abandonné", f_Tache(4).LIB_TACHE)
        Assert.True(f_Tache(4).IsDATE_DEBUT_PLUS_TOT_SAISIENull AndAlso f_Tache(4).IsDATE_FIN_PLUS_TARD_SAISIENull)
    End Sub

    <Fact>
    Public Sub J25_Detail_Tache_Suivante_Apres_Annulation()
        ' Fiche de la tâche 1 modifiée, vers la tâche suivante de la gamme : l'enregistrement
        ' annulé garde la tâche 1, puis refusé mène à la tâche 2
        Dim l_colReponses As New Queue(Of String)({"Cancel", "No"})
        Dim l_colAffichees As New List(Of Integer)
        f_Selectionner(1)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Detail_Tache"),
                   Sub(f)
                       If TypeOf f Is frmDetailTache Then
                           f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "txt_NomTache"), "Arbre A12 - reprise")
                           For l_intClic As Integer = 1 To 2
                               f_Membre(Of Button)(f_Membre(Of Object)(f, "CtlDetailTacheNavigation1"), "btn_Gam_Suivant").PerformClick()
                               l_colAffichees.Add(CType(f, frmDetailTache).ClasseGestion.Identifiant)
                           Next
                           f_Membre(Of Button)(f, "btn_Annuler").PerformClick()
                       Else
                           f_Repondre_Message(f, l_colReponses.Dequeue())
                       End If
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Equal({1, 2}, l_colAffichees)
        Assert.NotEqual("Arbre A12 - reprise", f_Tache(1).LIB_TACHE)
    End Sub

    <Fact>
    Public Sub J26_Copier_Couper_Coller()
        ' Tout copié et collé : une copie de chaque tâche, et les liens entre les copies
        _frmGantt.Action_SelectionnerTout(True)
        f_Repondre(Sub()
                       f_Cliquer("rbtEdition_Copier")
                       f_Cliquer("rbtEdition_Coller")
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Equal(10, f_Nb_Taches(_oPlanning))
        Dim l_fLibelles As Func(Of DataRow, String) = Function(l) f_Tache(CInt(l("ID_TACHE_SOURCE"))).LIB_TACHE & ">" & f_Tache(CInt(l("ID_TACHE_DESTINATION"))).LIB_TACHE
        Dim l_tabLiens() As DataRow = _oPlanning.dsLien.LIEN.Select("", "", DataViewRowState.CurrentRows)
        Assert.Equal(4, l_tabLiens.Length)
        Assert.Equal(l_tabLiens.Where(Function(l) CInt(l("ID_TACHE_SOURCE")) <= 5).Select(l_fLibelles).OrderBy(Function(x) x),
                     l_tabLiens.Where(Function(l) CInt(l("ID_TACHE_SOURCE")) > 5 AndAlso CInt(l("ID_TACHE_DESTINATION")) > 5).Select(l_fLibelles).OrderBy(Function(x) x))

        ' Tâche 5 coupée (après confirmation) puis collée : elle revient sous un autre numéro
        f_Selectionner(5)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Couper"), Sub(f) f_Repondre_Message(f, "Yes"))
        Assert.Null(f_Tache(5))
        Assert.Equal(9, f_Nb_Taches(_oPlanning))
        f_Repondre(Sub() f_Cliquer("rbtEdition_Coller"))
        Assert.Empty(_colErreurs)
        Assert.Equal(10, f_Nb_Taches(_oPlanning))
        Assert.Equal(2, _oPlanning.dsTache.TACHE.Select("LIB_TACHE = 'Réducteur R5 - montage'").Length)
    End Sub

    <Fact>
    Public Sub J26_Copier_Des_Copies_Liees()
        ' Tout dupliqué 24 h plus tard (les copies liées entre elles), puis tout copié : la copie
        ' garde les quatre liens
        _frmGantt.Action_SelectionnerTout(True)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Dupliquer_24h00"))
        Assert.Equal(4, f_Liens().Length)
        _frmGantt.Action_SelectionnerTout(True)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Copier"))
        Assert.Empty(_colErreurs)
        Assert.Equal(4, _oPlanning.dsCopieLien.LIEN.Count)
    End Sub

    <Fact>
    Public Sub J27_Supprimer_Une_Tache()
        ' La tâche 2 suit la tâche 1 : son lien part avec elle, après confirmation
        f_Selectionner(2)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Supprimer"), Sub(f) f_Repondre_Message(f, "Yes"))
        Assert.Empty(_colErreurs)
        Assert.Null(f_Tache(2))
        Assert.Equal(4, f_Nb_Taches(_oPlanning))
        Assert.Equal({"3>4"}, f_Liens())
        Assert.Null(_frmGantt.Gantt.GetNodeByID(2))
    End Sub

    <Fact>
    Public Sub J28_Changer_L_Etat_Des_Taches()
        ' Tâche 4 à planifier puis planifiée, terminée puis non commencée, verrouillée puis non
        f_Selectionner(4)
        f_Repondre(Sub() f_Cliquer("rbtEdition_A_Planifier"))
        Assert.True(f_Tache(4).FLAG_TACHE_A_PLANIFIER)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Planifier"))
        Assert.False(f_Tache(4).FLAG_TACHE_A_PLANIFIER)

        f_Repondre(Sub() f_Cliquer("rbtEdition_Terminer"))
        Assert.Equal(100, f_Tache(4).DEGRE_AVANCEMENT)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Non_Commencer"))
        Assert.Equal(0, f_Tache(4).DEGRE_AVANCEMENT)

        f_Repondre(Sub() f_Cliquer("rbtEdition_Verrrouiller"))
        Assert.True(f_Tache(4).FLAG_TACHE_VERROUILLEE)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Non_Verrouiller"))
        Assert.False(f_Tache(4).FLAG_TACHE_VERROUILLEE)
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub J28_Etat_Inchange_Puis_Annulation()
        ' Tâche 4 déjà planifiée, non verrouillée, non commencée : une bascule qui ne change rien
        ' laisse l'annulation défaire l'action suivante
        f_Selectionner(4)
        For Each l_strBouton As String In {"rbtEdition_Planifier", "rbtEdition_Non_Verrouiller", "rbtEdition_Non_Commencer"}
            f_Repondre(Sub() f_Cliquer(l_strBouton))
            f_Repondre(Sub() f_Cliquer("rbtEdition_Terminer"))
            f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
            Assert.Equal(0, f_Tache(4).DEGRE_AVANCEMENT)
        Next
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub J28_Terminer_Une_Tache_Refusee()
        ' Tâche 4 aux contraintes croisées : la terminer est refusé, elle reste non commencée et
        ' rien ne s'ajoute à défaire
        f_Tache(4).DATE_DEBUT_PLUS_TOT_SAISIE = f_Tache(4).DATE_FIN_TACHE.AddDays(3)
        f_Tache(4).DATE_FIN_PLUS_TARD_SAISIE = f_Tache(4).DATE_FIN_TACHE
        f_Selectionner(4)
        Dim l_strDefaire As String = _oPlanning.Historique.Designation_Defaire
        f_Repondre(Sub() f_Cliquer("rbtEdition_Terminer"))
        Assert.Empty(_colErreurs)
        Assert.Equal(0, f_Tache(4).DEGRE_AVANCEMENT)
        Assert.Equal(l_strDefaire, _oPlanning.Historique.Designation_Defaire)
    End Sub

    <Fact>
    Public Sub J29_Marqueur_D_Une_Tache()
        ' Un marqueur à états configuré et montré par l'affichage courant
        Dim l_oConfig As New claAppgestionConfigMarqueur(_oBag, _oPlanning)
        l_oConfig.Ajouter(1)
        l_oConfig.Enregistrement.FLAG_ACTIF = True
        l_oConfig.Enregistrement.LABEL_MARQUEUR = "Matière"
        l_oConfig.Enregistrement.TYPE_MARQUEUR = 2
        l_oConfig.Enregistrement.LABEL_ETAT_1 = "Commandée"
        l_oConfig.Enregistrement.LABEL_ETAT_2 = "Reçue"
        Assert.True(l_oConfig.Enregistrer())
        _frmGantt.FormStatus.AffichageActif.Enregistrement.FLAG_AFFICHE_MARQUEUR_1 = True
        _frmMain.Configuration_Menu_Charger_Marqueurs()

        ' Tâche 3 : le marqueur activé à l'état "Reçue" par sa fiche
        f_Selectionner(3)
        f_Repondre(Sub() f_Cliquer_Element(f_Membre(Of RibbonButton)(_frmMain, "rbtEdition_Marqueurs").DropDownItems.OfType(Of RibbonButton).Single),
                   Sub(f)
                       f_Membre(Of CheckBox)(f, "chk_ActiveMarqueur").Checked = True
                       CType(f_Controles(f).Single(Function(c) c.Name = "rad_Etat_2"), RadioButton).Checked = True
                       f_OK(f)
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDetailMarqueur:OK", _colFenetres)
        Dim l_oMarqueur As dsTacheMarqueur.TACHE_MARQUEURRow = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHENUM_MARQUEUR(3, 1)
        Assert.True(l_oMarqueur.FLAG_ACTIF)
        Assert.Equal(2, l_oMarqueur.NUM_ETAT)

        ' La fiche du marqueur de la tâche 4 abandonnée : l'annulation défait encore celui de la 3
        f_Selectionner(4)
        f_Repondre(Sub() f_Cliquer_Element(f_Membre(Of RibbonButton)(_frmMain, "rbtEdition_Marqueurs").DropDownItems.OfType(Of RibbonButton).Single),
                   Sub(f) f_Membre(Of Button)(f, "btn_Annuler").PerformClick())
        f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
        Assert.Empty(_colErreurs)
        Assert.False(_oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(3, 1))
    End Sub

    <Fact>
    Public Sub J29_Marqueur_Reactive_Garde_Sa_Couleur()
        ' Le marqueur 1 de la bande, coloré, peint inactif puis réactivé : il reprend sa couleur
        Dim l_oBande As New ctlMarqueursTache
        Dim l_oMarqueur As PictureBox = f_Membre(Of PictureBox)(l_oBande, "pic_Marqueur_1")
        l_oBande.MarqueurBrush(1) = Brushes.Red
        l_oBande.MarqueurInactifVisible(1) = True
        Using l_oImage As New Bitmap(l_oMarqueur.Width, l_oMarqueur.Height), l_oGraphique As Graphics = Graphics.FromImage(l_oImage)
            For Each l_blnActif As Boolean In {False, True}
                l_oBande(1) = l_blnActif
                GetType(Control).GetMethod("OnPaint", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oMarqueur, New Object() {New PaintEventArgs(l_oGraphique, l_oMarqueur.ClientRectangle)})
            Next
            Assert.Same(Brushes.Red, l_oBande.MarqueurBrush(1))
            Assert.Equal(Color.Red.ToArgb, l_oImage.GetPixel(l_oMarqueur.Width \ 2, l_oMarqueur.Height \ 2).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub J30_Subdiviser_Une_Tache()
        ' Tâche 3 (suivie de la tâche 4) coupée en série sur sa machine
        f_Selectionner(3)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Subdiviser"),
                   Sub(f)
                       f_Membre(Of TrackBar)(f, "trk_Repartition").Value = 25
                       f_Membre(Of Button)(f, "btn_OK").PerformClick()
                       _colFenetres.Add(f.GetType.Name & ":" & f.DialogResult.ToString)
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDialogSubdiviserTache:OK", _colFenetres)

        ' La seconde partie (tâche 6) suit la tâche 3 et précède la tâche 4
        Dim l_oPartie As dsTache.TACHERow = f_Tache(6)
        Assert.Equal(6, f_Nb_Taches(_oPlanning))
        Assert.Equal(f_Tache(3).LIB_TACHE, l_oPartie.LIB_TACHE)
        Assert.Equal("FRAISE1", l_oPartie.COD_RESSOURCE)
        Assert.Equal({"1>2", "3>6", "6>4"}, f_Liens())
        Assert.True(l_oPartie.DATE_DEBUT_TACHE >= f_Tache(3).DATE_FIN_TACHE)
        Assert.Equal("Subdivision d'une tâche", _oPlanning.Historique.Designation_Defaire)
    End Sub

    <Fact>
    Public Sub J31_Reporter_Une_Tache()
        Dim l_dteDebut As Date = f_Tache(5).DATE_DEBUT_TACHE

        ' De deux semaines par le ruban, puis de trois jours par la boîte de report
        f_Selectionner(5)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Reporter_A_2_Sem"))
        Assert.Equal(l_dteDebut.AddDays(14), f_Tache(5).DATE_DEBUT_TACHE)

        f_Selectionner(5)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Reporter_A_Plusieurs_Jours"),
                   Sub(f)
                       f_Membre(Of Object)(f, "txt_Report").Value = 3
                       f_Membre(Of Button)(f, "btn_OK").PerformClick()
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDialogReporterTache", _colFenetres)
        Assert.Equal(l_dteDebut.AddDays(17), f_Tache(5).DATE_DEBUT_TACHE)
        Assert.Equal(5, f_Nb_Taches(_oPlanning))

        ' La boîte de report abandonnée : l'annulation défait encore le dernier report
        f_Selectionner(5)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Reporter_A_Plusieurs_Jours"), Sub(f) f_Membre(Of Button)(f, "btn_Annuler").PerformClick())
        f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
        Assert.Empty(_colErreurs)
        Assert.Equal(l_dteDebut.AddDays(14), f_Tache(5).DATE_DEBUT_TACHE)
    End Sub

    <Fact>
    Public Sub J32_Dupliquer_Une_Tache()
        Dim l_dteDebut As Date = f_Tache(5).DATE_DEBUT_TACHE

        ' Copie 24 h plus tard : la tâche reste, sa copie est décalée
        f_Selectionner(5)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Dupliquer_24h00"))
        Assert.Empty(_colErreurs)
        Assert.Equal(6, f_Nb_Taches(_oPlanning))
        Assert.Equal(l_dteDebut, f_Tache(5).DATE_DEBUT_TACHE)
        Assert.Equal(f_Tache(5).LIB_TACHE, f_Tache(6).LIB_TACHE)
        Assert.Equal(l_dteDebut.AddHours(24), f_Tache(6).DATE_DEBUT_TACHE)

        ' Une copie à plus d'un an, refusée : la boîte de report est libérée, l'annulation défait
        ' encore la première copie
        Dim l_frmReport As Form = Nothing
        f_Selectionner(5)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Dupliquer_Une_Date"),
                   Sub(f)
                       If TypeOf f Is frmDialogReporterTache Then
                           l_frmReport = f
                           f_Membre(Of Object)(f, "dte_Date_Report").BoxDate = Today.AddYears(2)
                           f_Membre(Of Button)(f, "btn_OK").PerformClick()
                       Else
                           f_Repondre_Message(f, "OK")
                       End If
                   End Sub)
        Assert.Contains("MessageBoxForm:OK", _colFenetres)
        Assert.True(l_frmReport.IsDisposed)
        Assert.Equal(6, f_Nb_Taches(_oPlanning))
        f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
        Assert.Empty(_colErreurs)
        Assert.Equal(5, f_Nb_Taches(_oPlanning))

        ' Par la boîte de report, en jours : 40 (au-delà du maximum) refusé par sa zone quittée puis
        ' à l'OK, d'un seul message, une quantité vide refusée, puis 2 jours
        Dim l_colMessages As New List(Of String)
        f_Selectionner(5)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Dupliquer_Plusieurs_Jours"),
                   Sub(f)
                       If f.GetType.Name = "MessageBoxForm" Then
                           l_colMessages.Add(f_Texte(f))
                           Exit Sub
                       End If
                       For Each l_strTexte As String In {"40", "", "2"}
                           f_Saisir(f_Membre(Of Object)(f, "txt_Report"), l_strTexte)
                           f_Membre(Of Button)(f, "btn_OK").PerformClick()
                       Next
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Equal({"La valeur doit être comprise entre 0 et 31.", "Le champ 'Dans' doit être saisi"}, l_colMessages)
        Assert.Equal(6, f_Nb_Taches(_oPlanning))
        Assert.Equal(l_dteDebut.AddDays(2), f_Tache(6).DATE_DEBUT_TACHE)
    End Sub

    <Fact>
    Public Sub J33_Deplacer_Vers_Une_Machine()
        ' Tâche 4 de la fraiseuse vers le tour, choisi dans la liste des machines, l'avertissement
        ' (opération non prévue sur le tour) accepté
        f_Selectionner(4)
        f_Deplacer_Vers_Le_Tour("btn_Oui")
        Assert.Empty(_colErreurs)
        Assert.Contains("frmAvertissementTache", _colFenetres)
        Assert.Equal("TOUR1", f_Tache(4).COD_RESSOURCE)
        ' Replanifiée sans chevaucher les tâches du tour
        Assert.True(f_Tache(4).DATE_DEBUT_TACHE >= f_Tache(2).DATE_FIN_TACHE)

        ' Une section (pas une machine) choisie dans la liste : rien ne bouge
        f_Repondre(Sub() f_Cliquer("rbtEdition_Deplacer_Vers_Machine"), Sub(f) f_Choisir_Machine(f, ""))
        Assert.Empty(_colErreurs)
        Assert.Equal("TOUR1", f_Tache(4).COD_RESSOURCE)

        ' La tâche 3 vers le tour, l'avertissement annulé : elle reste, et l'annulation défait
        ' encore le déplacement de la tâche 4
        f_Selectionner(3)
        f_Deplacer_Vers_Le_Tour("btn_Non")
        Assert.Equal("FRAISE1", f_Tache(3).COD_RESSOURCE)
        f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
        Assert.Equal("FRAISE1", f_Tache(4).COD_RESSOURCE)

        ' Le fraisage fait aussi sur le tour : le menu de la tâche 4 (clic droit sur sa barre)
        ' propose le tour parmi les machines compatibles, et l'y déplace
        For Each l_strMachine As String In {"FRAISE1", "TOUR1"}
            Dim l_oCompatible As dsActiviteRessource.ACTIVITE_RESSOURCERow = _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.NewACTIVITE_RESSOURCERow
            l_oCompatible.COD_ACTIVITE = "FRAISAGE"
            l_oCompatible.COD_RESSOURCE = l_strMachine
            _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.AddACTIVITE_RESSOURCERow(l_oCompatible)
        Next
        _frmGantt.Action_Aller_UneDate(#1/5/2026#)
        Dim l_oBarre As Rectangle = f_Barre(4)
        f_Souris("MouseUp", New Point(l_oBarre.Left + l_oBarre.Width \ 2, l_oBarre.Top + l_oBarre.Height \ 2), 1, MouseButtons.Right)
        Dim l_oMenu As ToolStripMenuItem = f_Membre(Of ContextMenuStrip)(_frmGantt, "popr_Tache").Items.OfType(Of ToolStripMenuItem).Single(Function(m) m.Name = "pop_Tache_Deplacer_Vers_Machine_Compatible")
        Dim l_oTour As ToolStripMenuItem = l_oMenu.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) CStr(m.Tag) = "TOUR1")
        f_Repondre(Sub() l_oTour.PerformClick(), Sub(f) f_Membre(Of Button)(f, "btn_Oui").PerformClick())
        Assert.Empty(_colErreurs)
        Assert.Equal("TOUR1", f_Tache(4).COD_RESSOURCE)
    End Sub

    <Fact>
    Public Sub J33_Deplacer_Une_Tache_Introuvable()
        ' Tâches 4 et 5 choisies, la 5 retirée du planning : la 4 va sur le tour, puis est
        ' terminée, sans erreur
        f_Selectionner(4)
        _frmGantt.Gantt.GetNodeByID(5).Marked = True
        f_Tache(5).Delete()
        f_Deplacer_Vers_Le_Tour("btn_Oui")
        Assert.Equal("TOUR1", f_Tache(4).COD_RESSOURCE)
        f_Repondre(Sub() f_Cliquer("rbtEdition_Terminer"))
        Assert.Empty(_colErreurs)
        Assert.Equal(100, f_Tache(4).DEGRE_AVANCEMENT)
    End Sub

    <Fact>
    Public Sub J34_Etendre_La_Selection()
        ' Depuis la tâche 1 : toutes les tâches de sa machine (le tour)
        f_Selectionner(1)
        f_Cliquer_Element(f_Membre(Of RibbonButton)(_frmMain, "rbtEdition_Etendre_selection").DropDownItems.OfType(Of RibbonButton) _
                          .First(Function(b) CInt(b.Value) = eCleCriteresRapides.Même_Ressource_Créneau_time))
        Application.DoEvents()
        Assert.Empty(_colErreurs)
        Assert.Equal({1, 2}, _frmGantt.Gantt.NodeCollection.Cast(Of NETRONIC.XGantt.VcNode).Where(Function(n) n.Marked).Select(Function(n) CInt(n.ID)).OrderBy(Function(i) i))
    End Sub

    <Fact>
    Public Sub S01_Dessiner_Une_Tache()
        ' En mode création de tâches, une barre tirée sur la ligne du tour le 7 janvier de 8 h à 12 h
        _frmGantt.Action_Aller_UneDate(#1/5/2026#)
        f_Cliquer("rbtAccueil_ModeCreation_Tache")
        Dim l_intY As Integer = f_Barre(1).Top + f_Barre(1).Height \ 2
        f_Repondre(Sub() f_Glisser(New Point(f_X(#1/7/2026 8:00:00 AM#), l_intY), New Point(f_X(#1/7/2026 12:00:00 PM#), l_intY)),
                   Sub(f)
                       f_Saisir(f_Membre(Of Control)(f_Membre(Of Object)(f, "_ctlDetailTache"), "txt_NomTache"), "Arbre C01 - tournage")
                       f_OK(f)
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDetailTache:OK", _colFenetres)
        Assert.Equal(6, f_Nb_Taches(_oPlanning))
        Dim l_oTache As dsTache.TACHERow = f_Tache(6)
        Assert.Equal("Arbre C01 - tournage", l_oTache.LIB_TACHE)
        Assert.Equal("TOUR1", l_oTache.COD_RESSOURCE)
        Assert.Equal(#1/7/2026 8:00:00 AM#, l_oTache.DATE_DEBUT_TACHE)

        ' Une autre barre tirée le lendemain, sa fiche abandonnée : ni tâche ni barre
        f_Repondre(Sub() f_Glisser(New Point(f_X(#1/8/2026 8:00:00 AM#), l_intY), New Point(f_X(#1/8/2026 12:00:00 PM#), l_intY)),
                   Sub(f) f_Membre(Of Button)(f, "btn_Annuler").PerformClick())
        Assert.Empty(_colErreurs)
        Assert.Equal(6, f_Nb_Taches(_oPlanning))
        Assert.Equal(6, _frmGantt.Gantt.NodeCollection.SelectNodes(NETRONIC.XGantt.VcSelectionType.vcAll))
    End Sub

    <Fact>
    Public Sub S02_Glisser_Une_Tache()
        ' La barre de la tâche 5 glissée d'un jour vers la droite
        _frmGantt.Action_Aller_UneDate(#1/5/2026#)
        Dim l_dteDebut As Date = f_Tache(5).DATE_DEBUT_TACHE
        Dim l_oBarre As Rectangle = f_Barre(5)
        Dim l_oPoint As New Point(l_oBarre.Left + l_oBarre.Width \ 2, l_oBarre.Top + l_oBarre.Height \ 2)
        f_Repondre(Sub() f_Glisser(l_oPoint, New Point(l_oPoint.X + f_X(l_dteDebut.AddDays(1)) - f_X(l_dteDebut), l_oPoint.Y)))
        Assert.Empty(_colErreurs)
        Assert.Equal(l_dteDebut.AddDays(1), f_Tache(5).DATE_DEBUT_TACHE)
    End Sub

    <Fact>
    Public Sub S03_Creer_Et_Modifier_Un_Lien()
        ' En mode création de liens, un lien tiré de la tâche 4 à la tâche 5, avec 2 h de décalage
        _frmGantt.Action_Aller_UneDate(#1/5/2026#)
        f_Cliquer("rbtAccueil_ModeCreation_Lien")
        Dim l_oDe As Rectangle = f_Barre(4)
        Dim l_oA As Rectangle = f_Barre(5)
        f_Repondre(Sub() f_Glisser(New Point(l_oDe.Left + l_oDe.Width \ 2, l_oDe.Top + l_oDe.Height \ 2), New Point(l_oA.Left + l_oA.Width \ 2, l_oA.Top + l_oA.Height \ 2)),
                   Sub(f)
                       f_Membre(Of Object)(f, "txt_Duree_Decalage").Valeur = 120
                       f_OK(f)
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDetailLien2:OK", _colFenetres)
        Assert.Equal({"1>2", "3>4", "4>5"}, f_Liens())
        Dim l_oLien As dsLien.LIENRow = _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(4, 5, eTypeLien.FIN_DEBUT)
        Assert.Equal(120, l_oLien.DUREE_LIEN)
        ' Replanifiée sans aide à la planification, la tâche 5 reste et passe en alerte "trop tôt"
        Assert.Equal(CInt(eAlerteTache.TropTot), f_Tache(5).NUM_ALERTE_TACHE)

        ' Double clic sur le lien : sa fiche, le décalage ramené à 30 min
        Dim l_tabTrace() As PointF = CType(GetType(NETRONIC.XGantt.VcGantt).GetMethod("Trace_Lien", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(_frmGantt.Gantt, New Object() {_frmGantt.Gantt.GetLinkByID("4-5")}), PointF())
        _colFenetres.Clear()
        f_Repondre(Sub() f_Souris("MouseDoubleClick", New Point(CInt((l_tabTrace(0).X + l_tabTrace(1).X) / 2), CInt((l_tabTrace(0).Y + l_tabTrace(1).Y) / 2)), 2),
                   Sub(f)
                       f_Membre(Of Object)(f, "txt_Duree_Decalage").Valeur = 30
                       f_OK(f)
                   End Sub)
        Assert.Empty(_colErreurs)
        Assert.Contains("frmDetailLien2:OK", _colFenetres)
        Assert.Equal(30, l_oLien.DUREE_LIEN)
    End Sub

    <Fact>
    Public Sub J33_Deplacer_Garde_L_Option_Par_Defaut()
        ' L'option retenue pour les durées imposées (la seconde : les conserver) reste celle des
        ' avertissements suivants quand un déplacement qui ne la propose pas est confirmé
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Tache, eSousChapitreSysRegistre_General.Standard, eCleSysRegistre_Taches.DefautAvertissement, 2)
        f_Selectionner(4)
        f_Deplacer_Vers_Le_Tour("btn_Oui")
        Assert.Empty(_colErreurs)
        Assert.Contains("frmAvertissementTache", _colFenetres)
        Assert.Equal("TOUR1", f_Tache(4).COD_RESSOURCE)
        Assert.Equal(2, CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Tache, eSousChapitreSysRegistre_General.Standard, eCleSysRegistre_Taches.DefautAvertissement)))
    End Sub

    <Fact>
    Public Sub J24_Creer_Une_Tache_Du_Menu_Apres_La_Consultation()
        ' Le menu du diagramme ouvert en consultation, puis de nouveau une fois le planning en
        ' saisie : « Créer une tâche » y est grisé, puis de nouveau actif
        _frmGantt.Action_Aller_UneDate(#1/5/2026#)
        _frmGantt.Action_SelectionnerTout(False)
        Dim l_oBarre As Rectangle = f_Barre(3)
        Dim l_oPoint As New Point(f_X(#1/7/2026 10:00:00 AM#), l_oBarre.Top + l_oBarre.Height \ 2)
        Dim l_oCreer As ToolStripMenuItem = f_Membre(Of ToolStripMenuItem)(_frmGantt, "pop_Diagramme_Creer_Tache")
        _oPlanning.ModeSaisie = eModeSaisie.Consultation
        f_Souris("MouseUp", l_oPoint, 1, MouseButtons.Right)
        Assert.False(l_oCreer.Enabled)
        _oPlanning.ModeSaisie = eModeSaisie.EnCours
        f_Souris("MouseUp", l_oPoint, 1, MouseButtons.Right)
        Assert.Empty(_colErreurs)
        Assert.True(l_oCreer.Enabled)
    End Sub

End Class
