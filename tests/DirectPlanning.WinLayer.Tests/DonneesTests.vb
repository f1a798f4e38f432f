Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer

''' <summary>
''' Les données de base (onglet Données du ruban) : machines, sections, unités d'œuvre,
''' opérations, machines compatibles, temps de transition, éléments techniques, entités et
''' épuration, conduites par leurs listes et leurs fiches comme le fait l'utilisateur.
''' </summary>
Public Class DonneesTests
    Inherits ProgrammeTests

    ' Textes des boîtes de message montrées pendant l'action
    Private _colMessages As New List(Of String)

    Public Sub New()
        MyBase.New()
        ' Un fichier s'ouvre en consultation ; le planning passe en modification comme après
        ' son enregistrement dans une base (la licence refuse la création d'un planning)
        _frmMain.Planning.ModeSaisie = eModeSaisie.Modification
        _frmMain.Configuration_Menu()
        _frmMain.Configuration_Menu_Charger()
    End Sub

#Region "Outils"

    ''' <summary>
    ''' Clic sur le bouton p_strBouton du ruban (sur l'entrée de valeur p_oValeur de son menu) ;
    ''' chaque fenêtre modale qui s'ouvre reçoit la saisie p_colSaisies(nom de son type). Le texte
    ''' des boîtes de message est noté.
    ''' </summary>
    Private Sub f_Conduire(ByVal p_strBouton As String, ByVal p_colSaisies As Dictionary(Of String, Action(Of Form)), Optional ByVal p_oValeur As Object = Nothing)
        _colFenetres.Clear()
        f_Repondre(Sub()
                       If p_oValeur Is Nothing Then
                           f_Cliquer(p_strBouton)
                       Else
                           ' L'entrée de valeur p_oValeur du menu du bouton
                           Dim l_oEntree As RibbonItem = f_Membre(Of RibbonButton)(_frmMain, p_strBouton).DropDownItems.Cast(Of RibbonItem).First(Function(i) i.Value = CStr(p_oValeur))
                           GetType(RibbonItem).GetMethod("f_Cliquer", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oEntree, New Object() {Nothing})
                       End If
                   End Sub,
                   Sub(l_oForm)
                       Dim l_oSaisie As Action(Of Form) = Nothing
                       If l_oForm.GetType.Name = "MessageBoxForm" Then _colMessages.Add(f_Texte(l_oForm))
                       If p_colSaisies.TryGetValue(l_oForm.GetType.Name, l_oSaisie) Then l_oSaisie(l_oForm)
                   End Sub)
        Assert.Empty(_colErreurs)
    End Sub

    ''' <summary>
    ''' Liste de données p_strListe ouverte par le bouton p_strBouton : Nouveau, la fiche
    ''' p_strFiche reçoit le code et le libellé p_tabNouveau (puis p_oSaisieNouveau) ; Modifier sur
    ''' l'élément p_tabRenomme(0), sa fiche reçoit le libellé p_tabRenomme(1) ; Supprimer sur
    ''' p_strSupprime, confirmé ; la liste fermée par son bouton.
    ''' </summary>
    Private Sub f_Creer_Renommer_Supprimer(ByVal p_strBouton As String, ByVal p_strListe As String, ByVal p_strFiche As String, ByVal p_strColonne As String, _
                                           ByVal p_tabNouveau() As String, ByVal p_tabRenomme() As String, ByVal p_strSupprime As String, _
                                           Optional ByVal p_oValeur As Object = Nothing, Optional ByVal p_oSaisieNouveau As Action(Of Form) = Nothing)
        f_Conduire(p_strBouton, New Dictionary(Of String, Action(Of Form)) From {
            {p_strListe, Sub(f)
                             f_Cliquer_Bouton(f, "ts_btn_Liste_Nouveau")
                             f_Selectionner_Ligne(f, p_strColonne, p_tabRenomme(0))
                             f_Cliquer_Bouton(f, "ts_btn_Liste_Modifier")
                             f_Selectionner_Ligne(f, p_strColonne, p_strSupprime)
                             f_Cliquer_Bouton(f, "ts_btn_Liste_Supprimer")
                             f_Cliquer_Bouton(f, "btn_Fermer")
                         End Sub},
            {p_strFiche, Sub(f)
                             If f_Membre(Of CalreVo.Controls.VSTextBox)(f, "txt_Cod").ReadOnly Then
                                 f_Saisir(f, "txt_Lib", p_tabRenomme(1))
                             Else
                                 f_Saisir(f, "txt_Cod", p_tabNouveau(0))
                                 f_Saisir(f, "txt_Lib", p_tabNouveau(1))
                                 If p_oSaisieNouveau IsNot Nothing Then p_oSaisieNouveau(f)
                             End If
                             f_Cliquer_Bouton(f, "btn_OK")
                         End Sub},
            {"MessageBoxForm", Sub(f) f_Repondre_Message(f, "Yes")}}, p_oValeur)
    End Sub

    ' Noeud de la machine p_strMachine dans un arbre de machines (sa ligne en Tag)
    Private Shared Function f_Noeud(ByVal p_colNoeuds As TreeNodeCollection, ByVal p_strMachine As String) As TreeNode
        For Each l_oNoeud As TreeNode In p_colNoeuds
            Dim l_oRessource As dsRessource.RESSOURCERow = TryCast(l_oNoeud.Tag, dsRessource.RESSOURCERow)
            If l_oRessource IsNot Nothing AndAlso l_oRessource.COD_RESSOURCE = p_strMachine Then Return l_oNoeud
            Dim l_oTrouve As TreeNode = f_Noeud(l_oNoeud.Nodes, p_strMachine)
            If l_oTrouve IsNot Nothing Then Return l_oTrouve
        Next
        Return Nothing
    End Function

    ' Machines compatibles : la machine disponible p_strMachine ajoutée à la première famille de
    ' l'opération, puis choisie
    Private Shared Sub f_Compatible(ByVal p_oForm As Form, ByVal p_strMachine As String)
        Dim l_trvCompatibles As TreeView = f_Membre(Of TreeView)(p_oForm, "trv_Machines_Compatibles")
        Dim l_trvDisponibles As TreeView = f_Membre(Of TreeView)(p_oForm, "trv_Machine_Disponibles")
        l_trvCompatibles.SelectedNode = l_trvCompatibles.Nodes(0)
        l_trvDisponibles.SelectedNode = f_Noeud(l_trvDisponibles.Nodes, p_strMachine)
        f_Cliquer_Bouton(p_oForm, "ts_btn_Ajouter_Machine")
    End Sub

    ' Machines compatibles : la cadence ou le réglage (p_strQuoi) imposé à p_strValeur pour la
    ' machine choisie, saisi puis validé comme à la sortie de la zone
    Private Shared Sub f_Imposer(ByVal p_oForm As Form, ByVal p_strQuoi As String, ByVal p_strValeur As String)
        f_Membre(Of CheckBox)(p_oForm, "chk_" & p_strQuoi & "_Impose").Checked = True
        With f_Membre(Of CalreVo.Controls.VSUniteTextBox)(p_oForm, "txt_" & p_strQuoi & "_Impose")
            .BoxText = p_strValeur
            .Validate()
        End With
    End Sub

    Private Shared Sub f_Saisir(ByVal p_oForm As Form, ByVal p_strZone As String, ByVal p_strTexte As String)
        f_Membre(Of CalreVo.Controls.VSTextBox)(p_oForm, p_strZone).BoxText = p_strTexte
    End Sub

    ' Réglages selon un élément technique : la valeur de l'élément p_strCode saisie dans sa
    ' cellule, validée en quittant la saisie
    Private Shared Sub f_Saisir_Element(ByVal p_oForm As Form, ByVal p_strCode As String, ByVal p_strValeur As String)
        Dim l_oGrille As DataGridView = f_Membre(Of DataGridView)(p_oForm, "gri_Reglages")
        l_oGrille.CurrentCell = l_oGrille.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = p_strCode).Cells(2)
        l_oGrille.BeginEdit(False)
        l_oGrille.EditingControl.Text = p_strValeur
        l_oGrille.EndEdit()
    End Sub

    ' Le planning configuré avec l'élément technique n° 1 (la matière : acier, aluminium), comme
    ' par sa configuration (J62), et les temps de transition
    Private Sub f_Elements_Techniques()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        l_oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.AddCONFIG_ELEMENT_TECHNIQUERow(1, "Matière", "Code matière", "Libellé matière", True)
        l_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.AddELEMENT_TECHNIQUERow(1, "ACIER", "Acier", Color.Gray.ToArgb, 1)
        l_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.AddELEMENT_TECHNIQUERow(1, "ALU", "Aluminium", Color.Silver.ToArgb, 2)
        l_oPlanning.SysRegistre.Mode_Temps_Transition = True
        _frmMain.Configuration_Menu()
        _frmMain.Configuration_Menu_Charger()
    End Sub

    ' Le planning configuré avec l'entité n° 1, les clients, comme par sa configuration (J63)
    Private Sub f_Entite_Client()
        Dim l_oConfig As New claAppGestionConfigEntite(_oBag, _frmMain.Planning)
        l_oConfig.Ajouter(1)
        l_oConfig.Enregistrement("LABEL_ENTITE") = "Client"
        l_oConfig.Enregistrement("LABEL_COD_ENTITE") = "Code client"
        l_oConfig.Enregistrement("LABEL_LIB_ENTITE") = "Nom du client"
        Assert.True(l_oConfig.Valider() AndAlso l_oConfig.Enregistrer())
        _frmMain.Configuration_Menu_Charger()
    End Sub

    ' L'entité n° 2, les commandes, liées chacune à un client
    Private Sub f_Entite_Commande()
        Dim l_oConfig As New claAppGestionConfigEntite(_oBag, _frmMain.Planning)
        l_oConfig.Ajouter(2)
        l_oConfig.Enregistrement("LABEL_ENTITE") = "Commande"
        l_oConfig.Enregistrement("LABEL_COD_ENTITE") = "N° de commande"
        l_oConfig.Enregistrement("LABEL_LIB_ENTITE") = "Objet de la commande"
        l_oConfig.Enregistrement("FLAG_LIAISON_ENTITE_1") = True
        Assert.True(l_oConfig.Valider() AndAlso l_oConfig.Enregistrer())
        _frmMain.Configuration_Menu_Charger()
    End Sub

    ' Temps de transition : sur la machine p_strMachine, la matrice de la matière activée, le
    ' passage de l'acier (ligne) à l'aluminium (colonne) saisi dans sa cellule
    Private Shared Sub f_Transition(ByVal p_oForm As Form, ByVal p_strMachine As String, ByVal p_strDuree As String)
        Dim l_trvRessources As TreeView = f_Membre(Of TreeView)(p_oForm, "trv_ressource")
        Dim l_oMatrice As DataGridView = f_Membre(Of DataGridView)(p_oForm, "gri_matrice")
        l_trvRessources.SelectedNode = f_Noeud(l_trvRessources.Nodes, p_strMachine)
        f_Membre(Of ListBox)(p_oForm, "lst_elementTechnique").SelectedIndex = 0
        f_Membre(Of CheckBox)(p_oForm, "chk_activerMatrice").Checked = True
        l_oMatrice.CurrentCell = l_oMatrice.Rows(0).Cells(1)
        l_oMatrice.BeginEdit(False)
        l_oMatrice.EditingControl.Text = p_strDuree
        l_oMatrice.EndEdit()
    End Sub

#End Region

    ''' <summary>
    ''' J42 : une machine créée dans sa section ; une machine qu'une tâche utilise n'est pas
    ''' supprimée ; la nouvelle l'est, après confirmation.
    ''' </summary>
    <Fact>
    Public Sub J42_Machine_Creee_Puis_Supprimee_Celle_D_Une_Tache_Refusee()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_strSection As String = l_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE(0).COD_GROUPE_RESSOURCE
        Dim l_strUtilisee As String = l_oPlanning.dsTache.TACHE(0).COD_RESSOURCE
        Dim l_strCreee As String = Nothing

        f_Conduire("rbtDonnees_Ressources", New Dictionary(Of String, Action(Of Form)) From {
            {"frmListeRessources", Sub(f)
                                       f_Cliquer_Bouton(f, "ts_btn_Liste_Nouveau")
                                       With l_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M_TEST")
                                           l_strCreee = .LIB_RESSOURCE & "/" & .COD_GROUPE_RESSOURCE
                                       End With
                                       f_Selectionner_Ligne(f, "COD_RESSOURCE", l_strUtilisee)
                                       f_Cliquer_Bouton(f, "ts_btn_Liste_Supprimer")
                                       f_Selectionner_Ligne(f, "COD_RESSOURCE", "M_TEST")
                                       f_Cliquer_Bouton(f, "ts_btn_Liste_Supprimer")
                                       f_Cliquer_Bouton(f, "btn_Fermer")
                                   End Sub},
            {"frmDetailRessource", Sub(f)
                                       f_Saisir(f, "txt_Cod", "M_TEST")
                                       f_Saisir(f, "txt_Lib", "Machine d'essai")
                                       f_Saisir(f, "txt_Cod_Groupe", l_strSection)
                                       f_Cliquer_Bouton(f, "btn_OK")
                                   End Sub},
            {"MessageBoxForm", Sub(f) f_Repondre_Message(f, "Yes")}})

        Assert.Equal("Machine d'essai/" & l_strSection, l_strCreee)
        Assert.Null(l_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE("M_TEST"))
        Assert.NotNull(l_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_strUtilisee))
        Assert.Equal(2, _colMessages.Count)
        Assert.Contains(l_strUtilisee, _colMessages(0))

        ' La fiche d'une machine renommée puis quittée par Echap (Annuler) : fermée sans question,
        ' rien n'est gardé
        Dim l_strLibelle As String = l_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_strUtilisee).LIB_RESSOURCE
        _colMessages.Clear()
        f_Conduire("rbtDonnees_Ressources", New Dictionary(Of String, Action(Of Form)) From {
            {"frmListeRessources", Sub(f)
                                       f_Selectionner_Ligne(f, "COD_RESSOURCE", l_strUtilisee)
                                       f_Cliquer_Bouton(f, "ts_btn_Liste_Modifier")
                                       f_Cliquer_Bouton(f, "btn_Fermer")
                                   End Sub},
            {"frmDetailRessource", Sub(f)
                                       f_Saisir(f, "txt_Lib", "Tour renommé")
                                       f_Membre(Of CalreVo.Controls.VSTextBox)(f, "txt_Lib").Validate()
                                       GetType(Form).GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, New Object() {Keys.Escape})
                                   End Sub}})
        Assert.Empty(_colMessages)
        Assert.Equal(l_strLibelle, l_oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(l_strUtilisee).LIB_RESSOURCE)
    End Sub

    ''' <summary>
    ''' J43 : une section créée, une autre renommée, celle de machines pas supprimée ; la liste
    ''' fermée, les sections sont reprises dans le dataset des machines.
    ''' </summary>
    <Fact>
    Public Sub J43_Section_Creee_Et_Renommee_Reprise_Par_Les_Machines()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_strSection As String = l_oPlanning.dsRessource.RESSOURCE(0).COD_GROUPE_RESSOURCE

        f_Creer_Renommer_Supprimer("rbtDonnees_GroupeRessource", "frmListeGroupes_Ressources", "frmDetailGroupe_Ressource", "COD_GROUPE_RESSOURCE", _
                                   {"S_TEST", "Section d'essai"}, {l_strSection, "Section renommée"}, l_strSection)

        Assert.Equal("Section d'essai", l_oPlanning.dsRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE("S_TEST").LIB_GROUPE_RESSOURCE)
        Assert.Equal("Section renommée", l_oPlanning.dsRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(l_strSection).LIB_GROUPE_RESSOURCE)
        Assert.NotNull(l_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(l_strSection))
        Assert.Single(_colMessages)
    End Sub

    ''' <summary>
    ''' J44 : une unité d'œuvre créée, celle des opérations renommée et pas supprimée ; la liste
    ''' fermée, les unités sont recopiées dans le dataset des opérations.
    ''' </summary>
    <Fact>
    Public Sub J44_Unite_Oeuvre_Creee_Et_Renommee_Recopiee_Aux_Operations()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_strUnite As String = l_oPlanning.dsActivite.ACTIVITE(0).COD_UNITE_OEUVRE

        f_Creer_Renommer_Supprimer("rbtDonnees_UniteOeuvres", "frmListeUnites_Oeuvre", "frmDetailUnite_Oeuvre", "COD_UNITE_OEUVRE", _
                                   {"PCE", "Pièce"}, {l_strUnite, "Heure machine"}, l_strUnite)

        Assert.Equal("Pièce", l_oPlanning.dsActivite.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE("PCE").LIB_UNITE_OEUVRE)
        Assert.Equal("Heure machine", l_oPlanning.dsActivite.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(l_strUnite).LIB_UNITE_OEUVRE)
        Assert.NotNull(l_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(l_strUnite))
        Assert.Single(_colMessages)
    End Sub

    ''' <summary>
    ''' J45 : une opération créée dans son unité d'œuvre, celle d'une tâche renommée et pas
    ''' supprimée ; le planning est replanifié et le choix des couleurs propose les opérations.
    ''' </summary>
    <Fact>
    Public Sub J45_Operation_Creee_Et_Renommee_Planning_Actualise()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_strOperation As String = l_oPlanning.dsTache.TACHE(0).COD_ACTIVITE
        Dim l_strUnite As String = l_oPlanning.dsUniteOeuvre.UNITE_OEUVRE(0).COD_UNITE_OEUVRE

        f_Creer_Renommer_Supprimer("rbtDonnees_Operations", "frmListeOperations", "frmDetailOperation", "COD_ACTIVITE", _
                                   {"PERCAGE", "Perçage"}, {l_strOperation, "Opération renommée"}, l_strOperation, _
                                   p_oSaisieNouveau:=Sub(f) f_Saisir(f, "txt_Cod_Unite", l_strUnite))

        Assert.Equal(l_strUnite, l_oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE("PERCAGE").COD_UNITE_OEUVRE)
        Assert.Equal("Opération renommée", l_oPlanning.dsRessource.ACTIVITE.FindByCOD_ACTIVITE(l_strOperation).LIB_ACTIVITE)
        Assert.Single(_colMessages)
        Assert.Contains(f_Membre(Of RibbonComboBox)(_frmMain, "rcbAffichage_Couleur").DropDownItems.Cast(Of RibbonItem), Function(i) i.Value = "OPERATION")
    End Sub

    ''' <summary>
    ''' J46 : une machine rendue compatible avec l'opération de la première de la liste, sa
    ''' cadence et son temps de réglage imposés ; une seconde avec des cadences par plage de
    ''' quantité et son temps de réglage selon la matière ; le tout enregistré à la fermeture et
    ''' repris par le dataset des opérations avant le lissage du planning.
    ''' </summary>
    <Fact>
    Public Sub J46_Machine_Compatible_Avec_Cadence_Et_Reglage_Imposes()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_strOperation As String = Nothing
        f_Elements_Techniques()

        f_Conduire("rbtDonnees_Compatible", New Dictionary(Of String, Action(Of Form)) From {
            {"frmMachinesCompatibles", Sub(f)
                                           l_strOperation = CStr(CType(f_Membre(Of ListBox)(f, "lst_Operation").SelectedItem, cboItem).Valeur)
                                           f_Compatible(f, "TOUR1")
                                           f_Imposer(f, "Cadence", "120")
                                           f_Imposer(f, "Reglage", "00:30")
                                           ' FRAISE1 : des cadences par plage de quantité, le réglage selon la matière
                                           f_Compatible(f, "FRAISE1")
                                           f_Membre(Of RadioButton)(f, "rdo_Cadence_Plage").Checked = True
                                           f_Membre(Of CheckBox)(f, "chk_Reglage_Impose").Checked = True
                                           f_Membre(Of RadioButton)(f, "rdo_Reglage_1_Tech").Checked = True
                                           f_Cliquer_Bouton(f, "btn_terminer")
                                       End Sub},
            {"frmSaisieReglage", Sub(f)
                                     f_Saisir_Element(f, "ACIER", "0:20")
                                     f_Cliquer_Bouton(f, "btn_Fermer")
                                 End Sub},
            {"frmSaisieCadence", Sub(f)
                                     ' 100 pièces par heure, 80 à partir de 50 pièces : chaque zone quittée après sa saisie
                                     For Each l_tabSaisie As String() In {New String() {"txt_Cadence_1", "100"}, New String() {"txt_Plage_2", "50"}, New String() {"txt_Cadence_2", "80"}}
                                         With f_Membre(Of CalreVo.Controls.VSTextBox)(f, l_tabSaisie(0))
                                             .BoxText = l_tabSaisie(1)
                                             .Validate()
                                         End With
                                     Next
                                     f_Cliquer_Bouton(f, "btn_Fermer")
                                 End Sub}})

        Dim l_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow = l_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(l_strOperation, "TOUR1")
        Assert.Equal({1, 120, 1, 30}, {l_oLien.TYPE_IMPOSITION_CADENCE, l_oLien.CADENCE, l_oLien.TYPE_IMPOSITION_DUREE_REGLAGE, l_oLien.DUREE_REGLAGE})
        Assert.NotNull(l_oPlanning.dsActivite.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(l_strOperation, "TOUR1"))
        Dim l_oFraise As dsActiviteRessource.ACTIVITE_RESSOURCERow = l_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(l_strOperation, "FRAISE1")
        Assert.Equal({2, 100, 50, 80, 2}, {l_oFraise.TYPE_IMPOSITION_CADENCE, l_oFraise.CADENCE, l_oFraise.QUANTITE_2, l_oFraise.CADENCE_2, l_oFraise.TYPE_IMPOSITION_DUREE_REGLAGE})
        Assert.Equal(20, l_oPlanning.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE.Select("COD_RESSOURCE = 'FRAISE1' AND COD_ELEMENT_TECHNIQUE_1 = 'ACIER'").Cast(Of dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow).Single.DUREE_REGLAGE)

        ' POSTE1, la cadence par élément technique : ses cadences fermées après la cadence par
        ' défaut saisie, puis rouvertes et fermées sans changement, sans aucun message
        f_Conduire("rbtDonnees_Compatible", New Dictionary(Of String, Action(Of Form)) From {
            {"frmMachinesCompatibles", Sub(f)
                                           f_Compatible(f, "POSTE1")
                                           f_Membre(Of RadioButton)(f, "rdo_Cadence_Plage_1_Tech").Checked = True
                                           f_Cliquer_Bouton(f, "btn_Cadence_Plage_1_Tech")
                                           f_Cliquer_Bouton(f, "btn_terminer")
                                       End Sub},
            {"frmSaisieCadence", Sub(f)
                                     f_Saisir(f, "txt_Cadence_1", "40")
                                     f_Membre(Of CalreVo.Controls.VSTextBox)(f, "txt_Cadence_1").Validate()
                                     f_Cliquer_Bouton(f, "btn_Fermer")
                                 End Sub}})
        Assert.DoesNotContain("MessageBoxForm", _colFenetres)
    End Sub

    ''' <summary>
    ''' S13 : la cadence et le réglage imposés à une machine compatible copiés, par la fenêtre de
    ''' choix des machines, vers l'autre machine compatible de l'opération.
    ''' </summary>
    <Fact>
    Public Sub S13_Cadence_Et_Reglage_Copies_Vers_Une_Autre_Machine()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_strOperation As String = Nothing

        f_Conduire("rbtDonnees_Compatible", New Dictionary(Of String, Action(Of Form)) From {
            {"frmMachinesCompatibles", Sub(f)
                                           l_strOperation = CStr(CType(f_Membre(Of ListBox)(f, "lst_Operation").SelectedItem, cboItem).Valeur)
                                           f_Compatible(f, "FRAISE1")
                                           f_Compatible(f, "TOUR1")
                                           f_Imposer(f, "Cadence", "120")
                                           f_Imposer(f, "Reglage", "00:30")
                                           f_Cliquer_Bouton(f, "btn_Copier_Vers")
                                           f_Cliquer_Bouton(f, "btn_terminer")
                                       End Sub},
            {"frmPopUpRessource", Sub(f)
                                      f_Cliquer_Bouton(f, "btn_AjouterTout")
                                      f_Membre(Of RadioButton)(f, "rdo_Tout").Checked = True
                                      f_Cliquer_Bouton(f, "btn_copier")
                                  End Sub}})

        Dim l_oCopie As dsActiviteRessource.ACTIVITE_RESSOURCERow = l_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(l_strOperation, "FRAISE1")
        Assert.Equal({1, 120, 1, 30}, {l_oCopie.TYPE_IMPOSITION_CADENCE, l_oCopie.CADENCE, l_oCopie.TYPE_IMPOSITION_DUREE_REGLAGE, l_oCopie.DUREE_REGLAGE})
    End Sub

    ''' <summary>
    ''' J47 : la matrice de transition de la matière activée sur une machine, le temps de passage
    ''' de l'acier à l'aluminium saisi dans sa cellule.
    ''' </summary>
    <Fact>
    Public Sub J47_Temps_De_Transition_Saisi_Dans_La_Matrice()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        f_Elements_Techniques()

        f_Conduire("rbtDonnees_Transition", New Dictionary(Of String, Action(Of Form)) From {
            {"frmTempsTransition", Sub(f)
                                       f_Transition(f, "TOUR1", "0:45")
                                       f_Cliquer_Bouton(f, "btn_terminer")
                                   End Sub}})

        Assert.Equal(45, l_oPlanning.dsMatriceTransition.MATRICE_TRANSITION.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE_PRECCOD_ELEMENT_TECHNIQUE_SUIV("TOUR1", 1, "ACIER", "ALU").DUREE_TRANSITION)
        Assert.True(l_oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUE("TOUR1", 1).FLAG_ACTIVE_MATRICE_TRANSITION)
    End Sub

    ''' <summary>
    ''' J48 : par l'entrée de la matière du bouton Technique, une valeur créée, une renommée, une
    ''' supprimée après confirmation ; puis, pour la couleur sans valeur à l'ouverture, trois
    ''' valeurs créées, la deuxième renommée, la troisième supprimée.
    ''' </summary>
    <Fact>
    Public Sub J48_Valeurs_D_Un_Element_Technique()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        f_Elements_Techniques()

        f_Creer_Renommer_Supprimer("rbtDonnees_Technique", "frmListeElementTechniques", "frmDetailElementTech", "COD_ELEMENT_TECHNIQUE", _
                                   {"INOX", "Inox"}, {"ACIER", "Acier doux"}, "ALU", 1)

        With l_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE
            Assert.Equal("Inox", .FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(1, "INOX").LIB_ELEMENT_TECHNIQUE)
            Assert.Equal("Acier doux", .FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(1, "ACIER").LIB_ELEMENT_TECHNIQUE)
            Assert.Null(.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(1, "ALU"))
        End With

        ' La couleur, élément n° 2 sans valeur : dans sa liste vide à l'ouverture, trois valeurs
        ' créées, la deuxième renommée, la troisième supprimée
        l_oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.AddCONFIG_ELEMENT_TECHNIQUERow(2, "Couleur", "Code couleur", "Libellé couleur", True)
        _frmMain.Configuration_Menu_Charger()
        f_Conduire("rbtDonnees_Technique", New Dictionary(Of String, Action(Of Form)) From {
            {"frmListeElementTechniques", Sub(f)
                                              For l_intValeur As Integer = 1 To 3
                                                  f_Cliquer_Bouton(f, "ts_btn_Liste_Nouveau")
                                              Next
                                              f_Selectionner_Ligne(f, "COD_ELEMENT_TECHNIQUE", "V2")
                                              f_Cliquer_Bouton(f, "ts_btn_Liste_Modifier")
                                              f_Selectionner_Ligne(f, "COD_ELEMENT_TECHNIQUE", "V3")
                                              f_Cliquer_Bouton(f, "ts_btn_Liste_Supprimer")
                                              f_Cliquer_Bouton(f, "btn_Fermer")
                                          End Sub},
            {"frmDetailElementTech", Sub(f)
                                         If f_Membre(Of CalreVo.Controls.VSTextBox)(f, "txt_Cod").ReadOnly Then
                                             f_Saisir(f, "txt_Lib", "Rouge")
                                         Else
                                             Dim l_strCode As String = "V" & (l_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select("NUM_ELEMENT_TECHNIQUE = 2").Length + 1).ToString
                                             f_Saisir(f, "txt_Cod", l_strCode)
                                             f_Saisir(f, "txt_Lib", l_strCode)
                                         End If
                                         f_Cliquer_Bouton(f, "btn_OK")
                                     End Sub},
            {"MessageBoxForm", Sub(f) f_Repondre_Message(f, "Yes")}}, 2)

        With l_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE
            Assert.Equal("V1", .FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(2, "V1").LIB_ELEMENT_TECHNIQUE)
            Assert.Equal("Rouge", .FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(2, "V2").LIB_ELEMENT_TECHNIQUE)
            Assert.Null(.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(2, "V3"))
        End With
    End Sub

    ''' <summary>
    ''' J49 : par l'entrée « Client » du bouton des entités, dans la liste vide à l'ouverture,
    ''' trois valeurs créées, la deuxième renommée, la troisième supprimée, la liste fermée sur OK.
    ''' </summary>
    <Fact>
    Public Sub J49_Valeurs_D_Une_Entite()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_blnBoutonsAPortee As Boolean = True
        f_Entite_Client()

        f_Conduire("rbtEntites_Entites", New Dictionary(Of String, Action(Of Form)) From {
            {"frmListeEntites", Sub(f)
                                    f_Cliquer_Bouton(f, "ts_btn_Liste_Nouveau")
                                    f_Cliquer_Bouton(f, "ts_btn_Liste_Nouveau")
                                    f_Cliquer_Bouton(f, "ts_btn_Liste_Nouveau")
                                    ' La liste, vide à l'ouverture : la deuxième valeur renommée, la troisième supprimée
                                    f_Selectionner_Ligne(f, "COD_ENTITE", "C2")
                                    f_Cliquer_Bouton(f, "ts_btn_Liste_Modifier")
                                    f_Selectionner_Ligne(f, "COD_ENTITE", "C3")
                                    f_Cliquer_Bouton(f, "ts_btn_Liste_Supprimer")
                                    f_Cliquer_Bouton(f, "btn_Fermer")
                                End Sub},
            {"frmDetailEntite", Sub(f)
                                    l_blnBoutonsAPortee = l_blnBoutonsAPortee AndAlso f_Boutons_A_Portee(f)
                                    If f_Membre(Of CalreVo.Controls.VSTextBox)(f, "txt_Cod").ReadOnly Then
                                        f_Saisir(f, "txt_Lib", "Client renommé")
                                    Else
                                        Dim l_strCode As String = "C" & (l_oPlanning.dsEntite.ENTITE.Rows.Count + 1).ToString
                                        f_Saisir(f, "txt_Cod", l_strCode)
                                        f_Saisir(f, "txt_Lib", "Client " & l_strCode)
                                    End If
                                    f_Cliquer_Bouton(f, "btn_OK")
                                End Sub},
            {"MessageBoxForm", Sub(f) f_Repondre_Message(f, "Yes")}}, 1)

        With l_oPlanning.dsEntite.ENTITE
            Assert.Equal(2, .Rows.Count)
            Assert.Equal("Client C1", .FindByNUM_ENTITECOD_ENTITE(1, "C1").LIB_ENTITE)
            Assert.Equal("Client renommé", .FindByNUM_ENTITECOD_ENTITE(1, "C2").LIB_ENTITE)
        End With
        ' Ses boutons OK, Annuler, Suivant à portée de la souris, dans la fiche
        Assert.True(l_blnBoutonsAPortee)

        ' Le client C2 donné à la tâche 1, existante, par sa fiche (J25), et renommé par la fiche
        ' du client qu'elle ouvre
        f_Gantt().Action_SelectionnerNoeud(1, False)
        f_Conduire("rbtEdition_Detail_Tache", New Dictionary(Of String, Action(Of Form)) From {
            {"frmDetailTache", Sub(f)
                                   Dim l_oClient As Control = f_Membre(Of FlowLayoutPanel)(f, "flp_Entites").Controls("ENTITE_1")
                                   l_oClient.Controls.OfType(Of TextBox).First(Function(b) Not b.ReadOnly).Text = "C2"
                                   f.ValidateChildren()
                                   f_Membre(Of Button)(l_oClient, "_btnGauche").PerformClick()
                                   f_Cliquer_Bouton(f, "btn_OK")
                               End Sub},
            {"frmDetailEntite", Sub(f)
                                    f_Saisir(f, "txt_Lib", "Client C2 renommé")
                                    f_Cliquer_Bouton(f, "btn_OK")
                                End Sub}})
        Assert.Equal("C2", l_oPlanning.dsTache.TACHE.FindByID_TACHE(1).COD_ENTITE(1))
        Assert.Equal("Client C2 renommé", l_oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(1, "C2").LIB_ENTITE)
    End Sub

    ''' <summary>
    ''' J50 : l'épuration des tâches finies avant le 6 janvier, des millésimes inutilisés des
    ''' calendriers et des clients qu'aucune tâche n'utilise ; le Gantt ne montre plus la tâche.
    ''' </summary>
    <Fact>
    Public Sub J50_Epuration_Des_Taches_Calendriers_Et_Entites()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_oGantt As NETRONIC.XGantt.VcGantt = f_Gantt().Gantt
        f_Entite_Client()
        Dim l_oClient As New claAppGestionEntite(_oBag, l_oPlanning)
        l_oClient.Ajouter(1, "C9")
        l_oClient.Enregistrement("LIB_ENTITE") = "Client inutilisé"
        Assert.True(l_oClient.Valider() AndAlso l_oClient.Enregistrer())

        f_Conduire("rbtDonnees_Epuration", New Dictionary(Of String, Action(Of Form)) From {
            {"frmEpurerPlanning", Sub(f)
                                      f_Membre(Of CalreVo.Controls.VSDateTimeBox)(f, "dte_Taches").BoxDate = #1/6/2026#
                                      f_Membre(Of CalreVo.Controls.VSCheckBox)(f, "chk_Taches").Checked = True
                                      f_Membre(Of CalreVo.Controls.VSCheckBox)(f, "chk_Calendriers").Checked = True
                                      f_Membre(Of CalreVo.Controls.VSCheckBox)(f, "chk_Entite_1").Checked = True
                                      f_Cliquer_Bouton(f, "btn_Epuration")
                                      f_Cliquer_Bouton(f, "btn_Fermer")
                                  End Sub}})

        ' Seule la tâche 1 finit avant le 6 ; les millésimes 2025 sont avant la première tâche
        Assert.Null(l_oPlanning.dsTache.TACHE.FindByID_TACHE(1))
        Assert.Equal(4, f_Nb_Taches(l_oPlanning))
        Assert.Empty(l_oPlanning.dsCalendrier.CALENDRIER_ANNEE.Select("ANNEE = 2025", "", DataViewRowState.CurrentRows))
        Assert.Equal(12, l_oPlanning.dsCalendrier.CALENDRIER_ANNEE.Select("", "", DataViewRowState.CurrentRows).Length)
        Assert.Null(l_oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(1, "C9"))
        l_oGantt.NodeCollection.SelectNodes(NETRONIC.XGantt.VcSelectionType.vcAll)
        Assert.Equal(4, l_oGantt.NodeCollection.Count)
    End Sub

    ''' <summary>
    ''' S12 : dans la fiche d'une nouvelle commande, le choix de son client ouvre la liste des
    ''' clients, d'où un nouveau client est créé par sa fiche ; il devient le client de la commande.
    ''' </summary>
    <Fact>
    Public Sub S12_Client_Cree_Depuis_La_Fiche_D_Une_Commande()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_intFiche As Integer = 0
        f_Entite_Client()
        f_Entite_Commande()

        f_Conduire("rbtEntites_Entites", New Dictionary(Of String, Action(Of Form)) From {
            {"frmListeEntites", Sub(f)
                                    f_Cliquer_Bouton(f, "ts_btn_Liste_Nouveau")
                                    f_Cliquer_Bouton(f, "btn_Fermer")
                                End Sub},
            {"frmDetailEntite", Sub(f)
                                    l_intFiche += 1
                                    If l_intFiche = 1 Then
                                        f_Saisir(f, "txt_Cod", "CMD1")
                                        f_Saisir(f, "txt_Lib", "Commande 1")
                                        f_Bouton_Droit(f_Membre(Of CalreVo.Controls.VSTextBox)(f, "txt_Lib_Liaison_1"))
                                    Else
                                        f_Saisir(f, "txt_Cod", "C5")
                                        f_Saisir(f, "txt_Lib", "Nouveau client")
                                    End If
                                    f_Cliquer_Bouton(f, "btn_OK")
                                End Sub},
            {"frmPickerCodeLib", Sub(f) f_Cliquer_Bouton(f, "btn_Ajouter_Nouveau")}}, 2)

        Assert.Equal("Nouveau client", l_oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(1, "C5").LIB_ENTITE)
        Assert.Equal("C5", l_oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(2, "CMD1").COD_ENTITE_LIEE_1)
    End Sub

    ''' <summary>
    ''' S13 : la matrice de transition de la matière d'une machine copiée, par la fenêtre de choix
    ''' des machines, vers les autres machines.
    ''' </summary>
    <Fact>
    Public Sub S13_Matrice_De_Transition_Copiee_Vers_Les_Autres_Machines()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        f_Elements_Techniques()

        f_Conduire("rbtDonnees_Transition", New Dictionary(Of String, Action(Of Form)) From {
            {"frmTempsTransition", Sub(f)
                                       f_Transition(f, "TOUR1", "0:45")
                                       f_Cliquer_Bouton(f, "btn_copier")
                                       f_Cliquer_Bouton(f, "btn_terminer")
                                   End Sub},
            {"frmPopUpRessource", Sub(f)
                                      f_Cliquer_Bouton(f, "btn_AjouterTout")
                                      f_Cliquer_Bouton(f, "btn_copier")
                                  End Sub}})

        For Each l_strMachine As String In {"FRAISE1", "POSTE1"}
            Assert.Equal(45, l_oPlanning.dsMatriceTransition.MATRICE_TRANSITION.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE_PRECCOD_ELEMENT_TECHNIQUE_SUIV(l_strMachine, 1, "ACIER", "ALU").DUREE_TRANSITION)
            Assert.True(l_oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUE(l_strMachine, 1).FLAG_ACTIVE_MATRICE_TRANSITION)
        Next
    End Sub

    ''' <summary>
    ''' Un temps de transition de 60 heures et 30 minutes saisi dans la matrice est gardé tel quel :
    ''' les minutes ne sont pas perdues, aucune heure n'est ajoutée.
    ''' </summary>
    <Fact>
    Public Sub J47_Temps_De_Transition_De_60_Heures_Garde_Ses_Minutes()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        f_Elements_Techniques()

        f_Conduire("rbtDonnees_Transition", New Dictionary(Of String, Action(Of Form)) From {
            {"frmTempsTransition", Sub(f)
                                       f_Transition(f, "TOUR1", "60:30")
                                       f_Cliquer_Bouton(f, "btn_terminer")
                                   End Sub}})

        Assert.Equal(60 * 60 + 30, l_oPlanning.dsMatriceTransition.MATRICE_TRANSITION.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE_PRECCOD_ELEMENT_TECHNIQUE_SUIV("TOUR1", 1, "ACIER", "ALU").DUREE_TRANSITION)
    End Sub

    ''' <summary>
    ''' Le temps de réglage par défaut saisi dans la fenêtre des réglages selon un élément
    ''' technique, zone quittée puis fenêtre fermée, est enregistré tel que saisi.
    ''' </summary>
    <Fact>
    Public Sub J46_Reglage_Par_Defaut_Saisi_Garde_A_La_Fermeture()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        Dim l_strOperation As String = Nothing
        f_Elements_Techniques()

        f_Conduire("rbtDonnees_Compatible", New Dictionary(Of String, Action(Of Form)) From {
            {"frmMachinesCompatibles", Sub(f)
                                           l_strOperation = CStr(CType(f_Membre(Of ListBox)(f, "lst_Operation").SelectedItem, cboItem).Valeur)
                                           f_Compatible(f, "FRAISE1")
                                           f_Membre(Of CheckBox)(f, "chk_Reglage_Impose").Checked = True
                                           f_Membre(Of RadioButton)(f, "rdo_Reglage_1_Tech").Checked = True
                                           f_Cliquer_Bouton(f, "btn_terminer")
                                       End Sub},
            {"frmSaisieReglage", Sub(f)
                                     With f_Membre(Of CalreVo.Controls.VSUniteTextBox)(f, "txt_Reglage_Defaut")
                                         .BoxText = "0:30"
                                         .Validate()
                                     End With
                                     f_Cliquer_Bouton(f, "btn_Fermer")
                                 End Sub}})

        Assert.Equal(30, l_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(l_strOperation, "FRAISE1").DUREE_REGLAGE)
    End Sub

    ''' <summary>
    ''' Les seules cadences copiées vers une autre machine compatible : les réglages selon la
    ''' matière que cette machine avait déjà restent.
    ''' </summary>
    <Fact>
    Public Sub S13_Cadences_Seules_Copiees_Reglages_De_La_Destination_Gardes()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        f_Elements_Techniques()

        f_Conduire("rbtDonnees_Compatible", New Dictionary(Of String, Action(Of Form)) From {
            {"frmMachinesCompatibles", Sub(f)
                                           f_Compatible(f, "FRAISE1")
                                           f_Membre(Of CheckBox)(f, "chk_Reglage_Impose").Checked = True
                                           f_Membre(Of RadioButton)(f, "rdo_Reglage_1_Tech").Checked = True
                                           f_Compatible(f, "TOUR1")
                                           f_Imposer(f, "Cadence", "120")
                                           f_Cliquer_Bouton(f, "btn_Copier_Vers")
                                           f_Cliquer_Bouton(f, "btn_terminer")
                                       End Sub},
            {"frmSaisieReglage", Sub(f)
                                     f_Saisir_Element(f, "ACIER", "0:20")
                                     f_Cliquer_Bouton(f, "btn_Fermer")
                                 End Sub},
            {"frmPopUpRessource", Sub(f)
                                      f_Membre(Of RadioButton)(f, "rdo_Cadences").Checked = True
                                      f_Cliquer_Bouton(f, "btn_AjouterTout")
                                      f_Cliquer_Bouton(f, "btn_copier")
                                  End Sub}})

        Assert.Equal(20, l_oPlanning.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE.Select("COD_RESSOURCE = 'FRAISE1' AND COD_ELEMENT_TECHNIQUE_1 = 'ACIER'").Cast(Of dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow).Single.DUREE_REGLAGE)
    End Sub

    ''' <summary>
    ''' Dans la fenêtre des réglages selon la matière, la matière choisie de nouveau par son bouton
    ''' ne change rien : le réglage déjà saisi reste.
    ''' </summary>
    <Fact>
    Public Sub J46_Meme_Element_Choisi_De_Nouveau_Reglages_Gardes()
        Dim l_oPlanning As ClaAppPlanning = _frmMain.Planning
        f_Elements_Techniques()

        f_Conduire("rbtDonnees_Compatible", New Dictionary(Of String, Action(Of Form)) From {
            {"frmMachinesCompatibles", Sub(f)
                                           f_Compatible(f, "FRAISE1")
                                           f_Membre(Of CheckBox)(f, "chk_Reglage_Impose").Checked = True
                                           f_Membre(Of RadioButton)(f, "rdo_Reglage_1_Tech").Checked = True
                                           f_Cliquer_Bouton(f, "btn_terminer")
                                       End Sub},
            {"frmSaisieReglage", Sub(f)
                                     f_Saisir_Element(f, "ACIER", "0:20")
                                     GetType(CalreVo.Controls.VSBaseBox).GetMethod("OnRightButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f_Membre(Of CalreVo.Controls.VSTextBox)(f, "txt_Element_Technique_1"), New Object() {EventArgs.Empty})
                                     f_Cliquer_Bouton(f, "btn_Fermer")
                                 End Sub},
            {"frmPickerCodeLib", Sub(f)
                                     f_Cliquer_Bouton(f, "btn_OK")
                                 End Sub}})

        Assert.Equal(20, l_oPlanning.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE.Select("COD_RESSOURCE = 'FRAISE1' AND COD_ELEMENT_TECHNIQUE_1 = 'ACIER'").Cast(Of dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow).Single.DUREE_REGLAGE)
    End Sub

End Class
