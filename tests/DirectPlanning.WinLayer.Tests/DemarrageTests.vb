Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer

''' <summary>
''' Le programme démarré derrière la licence comme le fait Main (le sac, la couche fenêtres,
''' frmMain, Formulaire_Initialiser), puis un planning de démonstration .dpl2 ouvert comme par la
''' ligne de commande : la fenêtre principale montre son ruban et le Gantt du planning ; le clic
''' droit sur une tâche ouvre son menu. Les boîtes de dialogue sont fermées par un minuteur, comme
''' le ferait l'utilisateur.
''' </summary>
Public Class DemarrageTests
    Inherits ProgrammeTests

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
        Dim l_intTaches As Integer = f_Nb_Taches(Planning)
        Assert.True(l_intTaches > 0)
        l_frmGantt.Gantt.NodeCollection.SelectNodes(NETRONIC.XGantt.VcSelectionType.vcAll)
        Assert.Equal(l_intTaches, l_frmGantt.Gantt.NodeCollection.Count)

        ' Un chemin qui a des majuscules s'ouvre tel qu'il est donné
        Dim l_strFichier As String = Path.Combine(_strDossier, "Mes Plannings", "Atelier.DPL2")
        Directory.CreateDirectory(Path.GetDirectoryName(l_strFichier))
        File.Copy(f_Demonstration(), l_strFichier)
        _oWin.Argument_Fichier = l_strFichier
        _colFenetres.Clear()
        f_Repondre(Sub() _frmMain.Fichier_Ouvrir_Par_ArgumentLigneCommande())
        Assert.Empty(_colErreurs)
        Assert.DoesNotContain("MessageBoxForm", _colFenetres)
        Assert.True(_frmMain.Planning_Ouvert)
        Assert.Equal(l_strFichier, Planning.FileInfo.FilePath)
    End Sub

    <Fact>
    Public Sub Clic_Droit_Sur_Une_Tache_Ouvre_Son_Menu_Puis_Son_Detail()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        Dim l_oGantt As NETRONIC.XGantt.VcGantt = l_frmGantt.Gantt
        Dim l_oMenu As ContextMenuStrip = f_Membre(Of ContextMenuStrip)(l_frmGantt, "popr_Tache")
        Dim l_oNoeud As NETRONIC.XGantt.VcNode
        Dim l_rectNoeud As Rectangle
        Dim l_oClic As Point

        ' Le clic droit au début de la barre de la première tâche visible
        l_oGantt.NodeCollection.SelectNodes(NETRONIC.XGantt.VcSelectionType.vcAllVisible)
        l_oNoeud = l_oGantt.NodeCollection.FirstNode
        l_frmGantt.Action_Aller_UneDate(CDate(l_oNoeud.DataField(eVCHierarchyCol.StartTime)))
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
