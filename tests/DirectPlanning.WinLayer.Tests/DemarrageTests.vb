Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer

''' <summary>
''' Le programme démarré derrière la licence comme le fait Main (le sac, la couche fenêtres,
''' frmMain, Formulaire_Initialiser), puis un planning de démonstration .dpl2 ouvert comme par la
''' ligne de commande : la fenêtre principale montre son ruban et le Gantt du planning, et le
''' premier écran de chaque onglet du ruban s'ouvre sans erreur. Les boîtes de dialogue sont
''' fermées par un minuteur, comme le ferait l'utilisateur.
''' </summary>
Public Class DemarrageTests
    Implements IDisposable

    Private _strDossier As String = Path.Combine(Path.GetTempPath(), "winlayer-" & Guid.NewGuid.ToString("N"))
    Private _oBag As claBag
    Private _oWin As claWinMain
    Private _frmMain As frmMain
    ' Fenêtres ouvertes pendant une action (nom du type), erreurs levées dans la boucle des messages
    Private _colFenetres As New List(Of String)
    Private _colErreurs As New List(Of Exception)

    Public Sub New()
        Directory.CreateDirectory(_strDossier)
        AddHandler Application.ThreadException, AddressOf f_Erreur

        ' Comme Main, la licence en moins (elle refuse toujours)
        _oBag = New claBag(Path.Combine(_strDossier, "reglages.xml"))
        _oWin = New claWinMain(_oBag)
        _oWin.Initialiser_Application()
        _frmMain = New frmMain(_oBag)
        _frmMain.WinMain = _oWin
        _frmMain.Formulaire_Initialiser()
        _frmMain.Show()
        Application.DoEvents()

        ' Le planning de démonstration de l'atelier, ouvert comme un fichier donné en argument
        _oWin.Argument_Fichier = Path.Combine(_strDossier, "atelier.dpl2")
        File.Copy(f_Demonstration(), _oWin.Argument_Fichier)
        f_Repondre(Sub() _frmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande())
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Les fenêtres ouvertes d'abord, la fenêtre principale (et son planning) ensuite
        f_Repondre(Sub()
                       For Each l_oForm As Form In Application.OpenForms.Cast(Of Form).ToList
                           If l_oForm IsNot _frmMain AndAlso Not l_oForm.IsMdiChild AndAlso Not l_oForm.IsDisposed Then l_oForm.Close()
                       Next
                       _frmMain.Close()
                   End Sub)
        RemoveHandler Application.ThreadException, AddressOf f_Erreur
        Try
            Directory.Delete(_strDossier, True)
        Catch ex As IOException
        End Try
    End Sub

#Region "Outils"

    Private Sub f_Erreur(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        _colErreurs.Add(e.Exception)
    End Sub

    ''' <summary>Le planning de démonstration de l'atelier, copié à côté du programme.</summary>
    Private Shared Function f_Demonstration() As String
        Dim l_strDossier As String = Path.GetDirectoryName(GetType(DemarrageTests).Assembly.Location)
        Return Directory.GetFiles(Path.Combine(l_strDossier, "Exemples en Francais", "industrie"), "*.dpl2")(0)
    End Function

    Private Shared Function f_Membre(Of T)(ByVal p_oObjet As Object, ByVal p_strNom As String) As T
        Dim l_oType As Type = p_oObjet.GetType
        While l_oType IsNot Nothing
            Dim l_oChamp As FieldInfo = l_oType.GetField(p_strNom, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If l_oChamp IsNot Nothing Then Return CType(l_oChamp.GetValue(p_oObjet), T)
            Dim l_oPropriete As PropertyInfo = l_oType.GetProperty(p_strNom, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If l_oPropriete IsNot Nothing Then Return CType(l_oPropriete.GetValue(p_oObjet, Nothing), T)
            l_oType = l_oType.BaseType
        End While
        Throw New MissingMemberException(p_oObjet.GetType.Name, p_strNom)
    End Function

    ''' <summary>
    ''' Le temps de l'action, chaque nouvelle fenêtre modale (boîtes de message comprises) est notée
    ''' puis fermée après le tic du minuteur, comme par l'utilisateur, jusqu'à ce qu'elle rende la
    ''' main ; les fenêtres non modales ouvertes par l'action sont notées et fermées ensuite.
    ''' </summary>
    Private Sub f_Repondre(ByVal p_oAction As Action)
        Dim l_colAvant As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim l_colNotees As New Dictionary(Of Form, Integer)
        Dim l_oMinuteur As New Timer
        l_oMinuteur.Interval = 300
        AddHandler l_oMinuteur.Tick, Sub()
                                         For Each l_oForm As Form In Application.OpenForms.Cast(Of Form).ToList
                                             If l_colAvant.Contains(l_oForm) OrElse Not l_oForm.Modal Then Continue For
                                             If Not l_colNotees.ContainsKey(l_oForm) Then
                                                 l_colNotees(l_oForm) = 0
                                                 _colFenetres.Add(l_oForm.GetType.Name)
                                             End If
                                             ' Une fenêtre qui refuse de se fermer (saisie refusée) est
                                             ' fermée ensuite sans validation de ses champs
                                             l_colNotees(l_oForm) += 1
                                             Dim l_oFenetre As Form = l_oForm
                                             If l_colNotees(l_oForm) > 3 Then f_Sans_Validation(l_oFenetre)
                                             l_oFenetre.BeginInvoke(New MethodInvoker(AddressOf l_oFenetre.Close))
                                         Next
                                     End Sub
        l_oMinuteur.Start()
        Try
            p_oAction()
            Application.DoEvents()
        Finally
            l_oMinuteur.Stop()
            l_oMinuteur.Dispose()
        End Try
        For Each l_oForm As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not l_colAvant.Contains(l_oForm) AndAlso l_oForm IsNot _frmMain AndAlso Not l_oForm.IsMdiChild Then
                _colFenetres.Add(l_oForm.GetType.Name)
                l_oForm.Close()
            End If
        Next
    End Sub

    Private Shared Sub f_Sans_Validation(ByVal p_oControle As Control)
        p_oControle.CausesValidation = False
        For Each l_oEnfant As Control In p_oControle.Controls
            f_Sans_Validation(l_oEnfant)
        Next
    End Sub

    ''' <summary>Clic de l'utilisateur sur le bouton p_strBouton du ruban.</summary>
    Private Sub f_Cliquer(ByVal p_strBouton As String)
        Dim l_oBouton As RibbonItem = f_Membre(Of RibbonItem)(_frmMain, p_strBouton)
        GetType(RibbonItem).GetMethod("f_Cliquer", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oBouton, New Object() {Nothing})
    End Sub

#End Region

    <Fact>
    Public Sub Demarrage_Montre_Le_Ruban_Et_Le_Gantt_Du_Planning()
        Dim l_oRuban As Ribbon = f_Membre(Of Ribbon)(_frmMain, "ribMain")
        Dim l_frmGantt As frmGanttIndus = _frmMain.MdiChildren.OfType(Of frmGanttIndus).FirstOrDefault

        Assert.Empty(_colErreurs)
        Assert.True(_frmMain.Visible)
        Assert.True(_frmMain.Planning_Ouvert)
        Assert.True(l_oRuban.Visible)
        Assert.True(l_oRuban.Tabs.Count >= 7)

        ' Le Gantt montre une barre par tâche du planning
        Assert.NotNull(l_frmGantt)
        Assert.True(l_frmGantt.Visible)
        Assert.True(l_frmGantt.Gantt.Visible)
        Dim l_intTaches As Integer = _frmMain.Planning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows).Length
        Assert.True(l_intTaches > 0)
        l_frmGantt.Gantt.NodeCollection.SelectNodes(NETRONIC.XGantt.VcSelectionType.vcAll)
        Assert.Equal(l_intTaches, l_frmGantt.Gantt.NodeCollection.Count)
    End Sub

    <Theory>
    <InlineData("rbtAccueil_Recherche_Liste", "frmDetailListeParametrable")>
    <InlineData("rbtEdition_Detail_Tache", "frmDetailTache")>
    <InlineData("rbtPlanification_Histogramme", "frmHistogrammeCharge")>
    <InlineData("rbtDonnees_GroupeRessource", "frmListeGroupes_Ressources")>
    <InlineData("rbtConfiguration_Utilisateurs", "frmListeUtilisateur")>
    <InlineData("rbtCalendriers_Calendrier_Generale", "frmCalendrierRessouces")>
    <InlineData("rbt_APropos_Utilisateur", "frmConfigOptionsUtilisateur")>
    Public Sub Premier_Ecran_De_L_Onglet_S_Ouvre(ByVal p_strBouton As String, ByVal p_strFenetre As String)
        Dim l_frmGantt As frmGanttIndus = _frmMain.MdiChildren.OfType(Of frmGanttIndus).First

        ' Une tâche sélectionnée, pour le détail de la tâche
        _colFenetres.Clear()
        l_frmGantt.Action_SelectionnerNoeud(_frmMain.Planning.dsTache.TACHE(0).ID_TACHE, False)
        f_Repondre(Sub() f_Cliquer(p_strBouton))

        ' La fenêtre s'ouvre la première, sans boîte de message ni erreur avant elle
        Assert.Empty(_colErreurs)
        Assert.Equal(p_strFenetre, _colFenetres.FirstOrDefault)
    End Sub

    <Fact>
    Public Sub Clic_Droit_Sur_Une_Tache_Ouvre_Son_Menu_Puis_Son_Detail()
        Dim l_frmGantt As frmGanttIndus = _frmMain.MdiChildren.OfType(Of frmGanttIndus).First
        Dim l_oGantt As NETRONIC.XGantt.VcGantt = l_frmGantt.Gantt
        Dim l_oMenu As ContextMenuStrip = f_Membre(Of ContextMenuStrip)(l_frmGantt, "popr_Tache")
        Dim l_oNoeud As NETRONIC.XGantt.VcNode
        Dim l_rectNoeud As Rectangle
        Dim l_oClic As Point

        ' Le clic droit au début de la barre de la première tâche visible
        l_oGantt.NodeCollection.SelectNodes(NETRONIC.XGantt.VcSelectionType.vcAllVisible)
        l_oNoeud = l_oGantt.NodeCollection.FirstNode
        l_frmGantt.Action_Aller_UneDate(CDate(l_oNoeud.DataField(1)))
        Application.DoEvents()
        l_rectNoeud = CType(GetType(NETRONIC.XGantt.VcGantt).GetMethod("Rectangle_Noeud", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oGantt, New Object() {l_oNoeud}), Rectangle)
        l_oClic = New Point(l_rectNoeud.Left + Math.Min(5, l_rectNoeud.Width \ 2), l_rectNoeud.Top + l_rectNoeud.Height \ 2)
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(l_oGantt, New Object() {New MouseEventArgs(MouseButtons.Right, 1, l_oClic.X, l_oClic.Y, 0)})
        Application.DoEvents()

        ' Planning ouvert en lecture : le menu montre le détail, sans couper ni coller
        Assert.True(l_oMenu.Visible)
        Assert.True(l_oNoeud.Marked)
        Assert.True(f_Membre(Of ToolStripMenuItem)(l_frmGantt, "pop_Tache_Detail").Visible)
        Assert.False(f_Membre(Of ToolStripMenuItem)(l_frmGantt, "pop_Tache_Couper").Enabled)

        _colFenetres.Clear()
        f_Repondre(Sub() f_Membre(Of ToolStripMenuItem)(l_frmGantt, "pop_Tache_Detail").PerformClick())
        Assert.Empty(_colErreurs)
        Assert.Equal("frmDetailTache", _colFenetres.FirstOrDefault)
    End Sub

End Class
