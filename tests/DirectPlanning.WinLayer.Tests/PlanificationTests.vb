Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer
Imports DirectPlanning.VSOrdo3
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' L'onglet Planification du ruban : aide à la planification et calages, dates limites de l'aide
''' et de l'ordonnancement, ordonnancement par recherche tabou (fenêtre, avancement, graphiques),
''' réglages experts de l'ordonnanceur, histogramme de charge (export, aperçu). Le planning de
''' démonstration de l'atelier (tâches de janvier 2026 sur TOUR1, FRAISE1, POSTE1 ; la tâche 1
''' est terminée ; liens 1→2 et 3→4) passe en modification comme après son enregistrement dans
''' une base.
''' </summary>
Public Class PlanificationTests
    Inherits ProgrammeTests

    ' Dates limites de l'aide qui couvrent les tâches de la démonstration
    Private Shared ReadOnly s_dteDebutAide As Date = #1/1/2026#
    Private Shared ReadOnly s_dteFinAide As Date = #1/31/2026#

    Public Sub New()
        MyBase.New()
        _frmMain.Planning.ModeSaisie = eModeSaisie.Modification
        _frmMain.Configuration_Menu()
    End Sub

#Region "Outils"

    ' Dates (début, fin) de chaque tâche
    Private Function f_Dates() As Dictionary(Of Integer, Date())
        Return Planning.dsTache.TACHE.Cast(Of dsTache.TACHERow).ToDictionary(Function(t) t.ID_TACHE, Function(t) New Date() {t.DATE_DEBUT_TACHE, t.DATE_FIN_TACHE})
    End Function

    ''' <summary>
    ''' Fenêtre d'ordonnancement ouverte depuis le ruban ; avec p_blnValeursDefaut, ses réglages
    ''' reçoivent les valeurs par défaut (onglet Paramètres), comme le fait l'utilisateur d'un
    ''' planning qui n'a encore aucun jeu de coefficients.
    ''' </summary>
    Private Function f_Ouvrir_Ordonnancement(ByVal p_blnValeursDefaut As Boolean) As frmOrdonnancementV3
        f_Cliquer("rbtPlanification_Ordonnancement")
        Dim l_frmOrdo As frmOrdonnancementV3 = frmOrdonnancementV3.DefInstance
        If p_blnValeursDefaut Then
            f_Membre(Of TabControl)(l_frmOrdo, "Tab_Resultats").SelectedTab = f_Membre(Of TabPage)(l_frmOrdo, "tab_parametre")
            Application.DoEvents()
            f_Cliquer_Bouton(l_frmOrdo, "btn_RAZ_Configuration")
            Application.DoEvents()
        End If
        Return l_frmOrdo
    End Function

#End Region

    <Fact>
    Public Sub J38_Aide_Et_Calages_Replanifient_Le_Planning()
        Planning.IndusTache_ChangeDates(s_dteDebutAide, s_dteFinAide)
        Dim l_dicAvant As Dictionary(Of Integer, Date()) = f_Dates()

        ' L'aide seule : les tâches ne se chevauchent pas, rien ne bouge ; les calages s'ouvrent
        f_Repondre(Sub() f_Cliquer("rbtPlanification_Aide_Planification"))
        Assert.True(Planning.SysRegistre.Mode_Aide_Planification)
        Assert.True(f_Membre(Of RibbonButton)(_frmMain, "rbtPlanification_Calage_Gauche").Enabled)

        ' Calage à gauche : FRAISE1 et POSTE1 commencent au début de l'aide, la tâche 4 suit la 3
        ' (lien), la tâche terminée et celle qui la suit ne bougent pas
        f_Repondre(Sub() f_Cliquer("rbtPlanification_Calage_Gauche"))
        Assert.True(Planning.SysRegistre.Mode_Calage_Gauche)
        Assert.Equal(#1/1/2026 8:00:00 AM#, f_Tache(3).DATE_DEBUT_TACHE)
        Assert.Equal(#1/1/2026 8:00:00 AM#, f_Tache(5).DATE_DEBUT_TACHE)
        Assert.True(f_Tache(4).DATE_DEBUT_TACHE >= f_Tache(3).DATE_FIN_TACHE)
        Assert.True(f_Tache(4).DATE_DEBUT_TACHE < l_dicAvant(4)(0))
        Assert.Equal(l_dicAvant(1)(0), f_Tache(1).DATE_DEBUT_TACHE)
        Assert.Equal(l_dicAvant(2)(0), f_Tache(2).DATE_DEBUT_TACHE)

        ' Une seule action à défaire rend les dates et le mode
        f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
        Assert.False(Planning.SysRegistre.Mode_Calage_Gauche)
        Assert.Equal(l_dicAvant.Values.Select(Function(d) d(0)), f_Dates().Values.Select(Function(d) d(0)))

        ' Calage à droite : les tâches non terminées finissent au plus tard à la fin de l'aide,
        ' la 3 avant la 4
        f_Repondre(Sub() f_Cliquer("rbtPlanification_Calage_Droite"))
        Assert.True(Planning.SysRegistre.Mode_Calage_Droite)
        For Each l_intId As Integer In {2, 3, 4, 5}
            Assert.True(f_Tache(l_intId).DATE_FIN_TACHE <= s_dteFinAide)
            Assert.True(f_Tache(l_intId).DATE_FIN_TACHE > l_dicAvant(l_intId)(1))
        Next
        Assert.True(f_Tache(3).DATE_FIN_TACHE <= f_Tache(4).DATE_DEBUT_TACHE)

        ' La tâche 3 placée sans l'aide après la 4, son successeur sur la même machine : chaque
        ' clic de l'aide ou d'un calage remet la 4 après la 3, dans les dates de l'aide
        f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
        f_Repondre(Sub() f_Cliquer("rbtPlanification_Aide_Planification"))
        Planning.Chrono.Tache_Modifier_DateDebut(f_Tache(3), f_Tache(4).DATE_FIN_TACHE)
        For Each l_strBouton As String In {"rbtPlanification_Aide_Planification", "rbtPlanification_Calage_Gauche", "rbtPlanification_Calage_Gauche", "rbtPlanification_Calage_Droite"}
            f_Repondre(Sub() f_Cliquer(l_strBouton))
            Assert.True(f_Tache(3).DATE_FIN_TACHE <= f_Tache(4).DATE_DEBUT_TACHE)
            Assert.True(f_Tache(3).DATE_DEBUT_TACHE >= s_dteDebutAide AndAlso f_Tache(4).DATE_FIN_TACHE <= s_dteFinAide)
        Next
        Assert.Empty(_colErreurs)
    End Sub

    <Fact>
    Public Sub J39_Dates_Limites_De_L_Aide_Deplacent_Les_Lignes_Du_Gantt()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        Dim l_colMessages As New List(Of String)
        Dim l_blnResteOuverte As Boolean = False

        ' Un début vidé est refusé, la fenêtre reste ouverte ; une fin saisie trop près du début
        ' est repoussée à l'écart minimum
        f_Repondre(Sub() f_Cliquer("rbtPlanification_Configurer_Dates"),
                   Sub(l_oForm)
                       If l_oForm.GetType.Name = "MessageBoxForm" Then
                           l_colMessages.Add(f_Texte(l_oForm))
                           Exit Sub
                       End If
                       Dim l_dteDebut As CalreVo.Controls.VSDateTimeBox = f_Membre(Of CalreVo.Controls.VSDateTimeBox)(l_oForm, "dte_Debut_Planif")
                       f_Membre(Of TextBox)(l_dteDebut, "TextBox1").Text = ""
                       l_dteDebut.Validate()
                       f_Cliquer_Bouton(l_oForm, "btn_OK")
                       l_blnResteOuverte = l_oForm.Visible
                       f_Membre(Of CalreVo.Controls.VSTextBox)(l_oForm, "txt_NbJours_Diff").Value = 10
                       f_Membre(Of CalreVo.Controls.VSDateTimeBox)(l_oForm, "dte_Debut_Planif").BoxDate = #1/25/2026 8:00:00 AM#
                       f_Membre(Of CalreVo.Controls.VSDateTimeBox)(l_oForm, "dte_Fin_Planif").BoxDate = #1/27/2026 8:00:00 AM#
                       f_Cliquer_Bouton(l_oForm, "btn_OK")
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.Equal({"La date de début ne peut pas être vide."}, l_colMessages)
        Assert.True(l_blnResteOuverte)
        Assert.Equal(#1/25/2026 8:00:00 AM#, Planning.IndusTache_GetDatesPlanification(True))
        Assert.Equal(#2/4/2026 8:00:00 AM#, Planning.IndusTache_GetDatesPlanification(False))
        Assert.Equal(10, Planning.SysRegistre.Delta_Jours_Ordonancement)
        Assert.Equal(#1/25/2026 8:00:00 AM#, l_frmGantt.Gantt.DateLineCollection.DateLineByName("LigneLimiteOrdo").Date)
        Assert.Equal(#2/4/2026 8:00:00 AM#, l_frmGantt.Gantt.DateLineCollection.DateLineByName("LigneLimiteFinOrdo").Date)
    End Sub

    <Fact>
    Public Sub J40_Ordonnancement_Projette_La_Meilleure_Solution_Sur_Les_Taches()
        Planning.IndusTache_ChangeDates(s_dteDebutAide, s_dteFinAide)
        Dim l_dicAvant As Dictionary(Of Integer, Date()) = f_Dates()
        Dim l_frmOrdo As frmOrdonnancementV3 = f_Ouvrir_Ordonnancement(True)

        _colFenetres.Clear()
        f_Repondre(Sub() f_Cliquer_Bouton(l_frmOrdo, "btn_ordonnancer"))

        ' Lancé juste après les valeurs par défaut : la fenêtre d'avancement s'est ouverte, sans
        ' message ; les solutions sont classées, la solution initiale parmi elles, la meilleure est
        ' reportée sur les tâches
        Assert.Empty(_colErreurs)
        Assert.DoesNotContain("MessageBoxForm", _colFenetres)
        Assert.Contains("frmOrdonnancementBPv3", _colFenetres)
        Dim l_oQualite As DataGridView = f_Membre(Of DataGridView)(l_frmOrdo, "gri_qualite")
        Assert.True(l_oQualite.Rows.Count >= 2)
        Assert.DoesNotContain("init", CStr(l_oQualite.Rows(0).Cells(1).Value))
        Assert.Contains(l_oQualite.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(1).Value).Contains("init"))
        Assert.Equal(#1/1/2026 8:00:00 AM#, f_Tache(3).DATE_DEBUT_TACHE)
        Assert.True(f_Tache(4).DATE_DEBUT_TACHE >= f_Tache(3).DATE_FIN_TACHE)
        Assert.Equal(l_dicAvant(1)(0), f_Tache(1).DATE_DEBUT_TACHE)
        ' Le Cmax affiché de la solution est la fin de la dernière tâche
        Dim l_oResultats As DataGridView = f_Membre(Of DataGridView)(l_frmOrdo, "gri_Resultats")
        Dim l_oLigne As DataGridViewRow = l_oResultats.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells(0).Value) = 1)
        Assert.Equal(Planning.dsTache.TACHE.Cast(Of dsTache.TACHERow).Max(Function(t) t.DATE_FIN_TACHE), CDate(l_oLigne.Cells(l_oLigne.Cells.Count - 1).Value))
        ' Le graphique de qualité a une colonne par solution
        Dim l_oGraphique As CtlChart = f_Membre(Of Panel)(l_frmOrdo, "pan_graphique").Controls.OfType(Of CtlChart).Single
        Assert.True(l_oGraphique.Series(0).Points.Count >= l_oQualite.Rows.Count)

        ' Fermée, la fenêtre laisse une action à défaire qui rend les dates d'avant
        f_Cliquer_Bouton(l_frmOrdo, "btn_fermer")
        Assert.StartsWith("Ordonnancement du", Planning.Historique.Designation_Defaire)
        f_Repondre(Sub() f_Cliquer("rbtQuick_Annuler"))
        Assert.Equal(l_dicAvant.Values.Select(Function(d) d(0)), f_Dates().Values.Select(Function(d) d(0)))
    End Sub

    <Fact>
    Public Sub J41_Histogramme_De_Charge_Son_Export_Et_Son_Apercu()
        Dim l_frmGantt As frmGanttIndus = f_Gantt()
        Dim l_colCharge As New List(Of Double)
        Dim l_colCapacite As New List(Of Double)
        Dim l_colDispo As New List(Of Double)
        Dim l_dteDebut As Date = Date.UtcNow.AddSeconds(-1)
        Dim l_strExport As String = Nothing
        Dim l_blnApercu As Boolean = True

        ' Les semaines visibles du Gantt sont celles des tâches
        l_frmGantt.Action_Aller_UneDate(#1/5/2026#)
        Application.DoEvents()
        _colFenetres.Clear()
        f_Repondre(Sub() f_Cliquer("rbtPlanification_Histogramme"),
                   Sub(l_oForm)
                       If Not TypeOf l_oForm Is frmHistogrammeCharge Then Exit Sub
                       Dim l_oChart As Chart = f_Membre(Of Control)(l_oForm, "flp_Graphique").Controls.OfType(Of Chart).First
                       l_colCapacite.AddRange(l_oChart.Series(0).Points.Select(Function(p) p.YValues(0)))
                       l_colCharge.AddRange(l_oChart.Series(1).Points.Select(Function(p) p.YValues(0)))
                       l_colDispo.AddRange(l_oChart.Series(4).Points.Select(Function(p) p.YValues(0)))
                       ' Export vers le tableur, puis aperçu avant impression
                       f_Repondre(Sub() f_Membre(Of ToolStripSplitButton)(l_oForm, "btn_ts_Actions_Export").DropDownItems(0).PerformClick())
                       l_strExport = Directory.GetFiles(Path.GetTempPath(), "Classeur*.xlsx").FirstOrDefault(Function(f) File.GetLastWriteTimeUtc(f) >= l_dteDebut)
                       f_Repondre(Sub() f_Cliquer_Bouton(l_oForm, "btn_Apercu"))
                       l_blnApercu = f_Membre(Of Printing.PrintDocument)(l_oForm, "PrintDocument1").PrintController.IsPreview
                       l_oForm.Close()
                   End Sub)
        If l_strExport IsNot Nothing Then File.Delete(l_strExport)

        Assert.Empty(_colErreurs)
        ' Charge des tâches sur la capacité des machines ; disponibilité = capacité - charge
        Assert.True(l_colCharge.Sum > 0)
        Assert.True(l_colCapacite.All(Function(c) c > 0))
        Assert.Equal(l_colCapacite.Select(Function(c, i) c - l_colCharge(i)), l_colDispo)
        Assert.NotNull(l_strExport)
        Assert.Contains("PrintPreviewDialog", _colFenetres)
        ' L'impression qui suit l'aperçu va à l'imprimante
        Assert.False(l_blnApercu)
    End Sub

    <Fact>
    Public Sub S09_Reglages_Experts_De_L_Ordonnanceur_Sont_Enregistres()
        Dim l_frmOrdo As frmOrdonnancementV3 = f_Ouvrir_Ordonnancement(True)
        Dim l_intNiveau As Integer = Planning.SysRegistre.QUALITE_RECHERCHE
        Dim l_oDeuxieme As COEFF_ORDO_V3 = Planning.SysRegistre.Get_Coefficient_Ordo_V3(l_intNiveau, 2)
        Dim l_colMessages As New List(Of String)
        Dim l_blnExperteUtilisable As Boolean = False

        f_Membre(Of TabControl)(l_frmOrdo, "Tab_Resultats").SelectedTab = f_Membre(Of TabPage)(l_frmOrdo, "tab_parametre")
        Application.DoEvents()
        ' La fenêtre experte : nombre d'itérations changé, le premier jeu de coefficients supprimé,
        ' un jeu ajouté
        f_Repondre(Sub() f_Cliquer_Bouton(l_frmOrdo, "btn_configuration"),
                   Sub(l_oForm)
                       If TypeOf l_oForm Is frmDetailOrdoPoidsTabou Then
                           ' Un poids nul, un laissé vide, chaque zone quittée ; un négatif refusé en quittant
                           ' sa zone puis à l'OK, d'un seul message (rien n'est enregistré), puis corrigé
                           For Each l_tabSaisie As String() In {New String() {"txt_Cmax", "0.5"}, New String() {"txt_Lmax", "0"}, New String() {"txt_ETi", ""}, _
                                                                New String() {"txt_EUi", "-0.5"}, New String() {"txt_EUi", "0.25"}}
                               Dim l_oZone As CalreVo.Controls.VSTextBox = f_Membre(Of CalreVo.Controls.VSTextBox)(l_oForm, l_tabSaisie(0))
                               f_Membre(Of TextBox)(l_oZone, "TextBox1").Text = l_tabSaisie(1)
                               l_oZone.Validate()
                               If l_tabSaisie(1).StartsWith("-") Then f_Cliquer_Bouton(l_oForm, "btn_OK")
                           Next
                           f_Cliquer_Bouton(l_oForm, "btn_OK")
                       ElseIf l_oForm.GetType.Name = "MessageBoxForm" Then
                           l_colMessages.Add(f_Texte(l_oForm))
                       Else
                           f_Membre(Of NumericUpDown)(l_oForm, "upd_nbIterMax").Value = 250
                           f_Membre(Of DataGridView)(l_oForm, "gri_Coefficient").Rows(0).Selected = True
                           f_Cliquer_Bouton(l_oForm, "ts_btn_Liste_Supprimer")
                           f_Cliquer_Bouton(l_oForm, "ts_btn_Liste_Nouveau")
                           l_blnExperteUtilisable = l_oForm.Enabled
                           f_Cliquer_Bouton(l_oForm, "btn_fermer")
                       End If
                   End Sub)

        Assert.Empty(_colErreurs)
        Assert.Equal(250, CInt(Planning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, CType(l_intNiveau, eSousChapitreSysRegistre_Ordonnancement), eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Iteration_Meme_Solution_Max)))
        Dim l_colJeux As COL_COEFF_ORDO_V3 = Planning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(l_intNiveau)
        Assert.Equal(8, l_colJeux.Count)
        Assert.Equal(l_oDeuxieme.COEFF_LMAX, l_colJeux(0).COEFF_LMAX)
        Assert.Equal(l_oDeuxieme.COEFF_CMAX, l_colJeux(0).COEFF_CMAX)
        ' Le jeu ajouté, le poids négatif refusé par sa zone
        Assert.Equal({0.5D, 0D, 0D, 0.25D}, {l_colJeux(7).COEFF_CMAX, l_colJeux(7).COEFF_LMAX, l_colJeux(7).COEFF_ETI, l_colJeux(7).COEFF_EUI})
        Assert.Equal({"La valeur doit être comprise entre 0 et 1."}, l_colMessages)
        Assert.True(l_blnExperteUtilisable)
        ' La fenêtre experte fermée, celle de l'ordonnancement reprend la main
        Assert.True(l_frmOrdo.Enabled)
    End Sub

End Class
