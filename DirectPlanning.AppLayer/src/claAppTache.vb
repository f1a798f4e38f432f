Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Lecture d'une tâche pour l'affichage du Gantt : ses alertes (dates, cycle, alerte
    ''' manuelle, marqueurs, contrôle d'import) et son calendrier.
    ''' </summary>
    Public Class claAppTache
        Inherits claAppRoot

        Private _oPlanning As ClaAppPlanning

#Region "Numéros d'alerte (icônes du Gantt)"

        ''' <summary>
        ''' Each alert number picks a Gantt icon; their numeric order is not the priority order,
        ''' which comes only from the order f_Alertes adds entries.
        ''' </summary>
        Public Const ALERTE_TROP_TOT As Integer = 1
        Public Const ALERTE_TROP_TARD As Integer = 2
        Public Const ALERTE_RISQUE_TROP_TARD As Integer = 3
        Public Const ALERTE_CYCLE As Integer = 4
        Public Const ALERTE_MANUELLE As Integer = 5
        Public Const ALERTE_MARQUEUR As Integer = 6
        Public Const ALERTE_A_CONTROLER As Integer = 7

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oPlanning = p_oPlanning
        End Sub

        ''' <summary>
        ''' L'objet se détache du planning.
        ''' </summary>
        Public Overrides Sub Dispose()
            ' Dropping the planning reference detaches the object; f_Alertes reads marker tables
            ' through _oPlanning, so alerts that include markers must be read before Dispose.
            _oPlanning = Nothing
            MyBase.Dispose()
        End Sub

#End Region

#Region "Alertes"

        ''' <summary>
        ''' Alerte la plus importante de la tâche (alerte manuelle, cycle, fin trop tard, risque,
        ''' début trop tôt, marqueurs, contrôle d'import) : son libellé, son numéro et, pour
        ''' l'alerte manuelle, l'icône imposée même quand les alertes sont masquées. Rend le
        ''' nombre d'alertes de la tâche. p_blnMarqueurs compte les alertes des marqueurs que
        ''' l'affichage p_oAffichage montre.
        ''' </summary>
        Public Function GetAlertePrioritaire(ByVal p_oTache As dsTache.TACHERow, ByVal p_oAffichage As dsModeAffichage.MODE_AFFICHAGERow, _
                                             ByRef p_strAlerte As String, ByRef p_intNumAlerte As Integer, ByRef p_blnIconeImposee As Boolean, _
                                             Optional ByVal p_blnMarqueurs As Boolean = True) As Integer
            ' The first entry of the ordered list is the main alert; for example a manual alert
            ' plus a late end gives two entries, number 5, the manual label and an imposed icon,
            ' and the function returns 2.
            Dim l_colAlertes As List(Of KeyValuePair(Of Integer, String)) = f_Alertes(p_oTache, p_oAffichage, p_blnMarqueurs)
            p_strAlerte = String.Empty
            ' -1 with an empty label means no alert, which is also what a null, deleted or
            ' detached row yields.
            p_intNumAlerte = -1
            p_blnIconeImposee = False
            If l_colAlertes.Count > 0 Then
                p_intNumAlerte = l_colAlertes(0).Key
                p_strAlerte = l_colAlertes(0).Value
                ' Only the manual alert keeps its icon when alerts are hidden.
                p_blnIconeImposee = (p_intNumAlerte = ALERTE_MANUELLE)
            End If
            Return l_colAlertes.Count
        End Function

        ''' <summary>
        ''' Libellés de toutes les alertes de la tâche, de la plus importante à la moindre, mis
        ''' dans p_colAlertes ; rend leur nombre.
        ''' </summary>
        Public Function GetListeAlertes(ByVal p_oTache As dsTache.TACHERow, ByRef p_colAlertes As ArrayList, _
                                        Optional ByVal p_oAffichage As dsModeAffichage.MODE_AFFICHAGERow = Nothing) As Integer
            ' A Nothing list is created and handed back through ByRef; an existing list is
            ' cleared, so earlier contents never mix with this task's labels.
            If p_colAlertes Is Nothing Then p_colAlertes = New ArrayList
            p_colAlertes.Clear()
            ' Markers are always counted here; without a display mode every active marker carrying
            ' an alert is listed, and only labels are kept, not alert numbers.
            For Each l_oAlerte As KeyValuePair(Of Integer, String) In f_Alertes(p_oTache, p_oAffichage, True)
                p_colAlertes.Add(l_oAlerte.Value)
            Next
            Return p_colAlertes.Count
        End Function

        Private Function f_Alertes(ByVal p_oTache As dsTache.TACHERow, ByVal p_oAffichage As dsModeAffichage.MODE_AFFICHAGERow, _
                                   ByVal p_blnMarqueurs As Boolean) As List(Of KeyValuePair(Of Integer, String))
            Dim l_colAlertes As New List(Of KeyValuePair(Of Integer, String))
            ' A deleted row's current values cannot be read, so deleted and detached rows return
            ' an empty list instead of raising an error.
            If p_oTache Is Nothing OrElse p_oTache.RowState = DataRowState.Deleted OrElse p_oTache.RowState = DataRowState.Detached Then Return l_colAlertes
            With p_oTache
                ' The order of the Add calls sets the priority: manual, cycle, late end, risk of
                ' late end, early start, markers, then import check.
                If Not .IsNUM_ALERTE_MANUELLENull AndAlso .NUM_ALERTE_MANUELLE > 0 Then
                    l_colAlertes.Add(New KeyValuePair(Of Integer, String)(ALERTE_MANUELLE, If(.IsLIB_ALERTE_MANUELLENull, String.Empty, .LIB_ALERTE_MANUELLE)))
                End If
                If Not .IsNUM_ALERTE_CYCLENull AndAlso .NUM_ALERTE_CYCLE > 0 Then
                    l_colAlertes.Add(New KeyValuePair(Of Integer, String)(ALERTE_CYCLE, f_Libelle_Alerte_Cycle(.NUM_ALERTE_CYCLE)))
                End If
                ' NUM_ALERTE_TACHE is a bit mask, so several date alerts can be listed together; a
                ' null field counts as 0, meaning no date alert.
                Dim l_intAlerte As Integer = If(.IsNUM_ALERTE_TACHENull, 0, .NUM_ALERTE_TACHE)
                If (l_intAlerte And eAlerteTache.TropTard) <> 0 Then l_colAlertes.Add(New KeyValuePair(Of Integer, String)(ALERTE_TROP_TARD, f_Libelle_Alerte_Tache(eAlerteTache.TropTard)))
                If (l_intAlerte And eAlerteTache.RisqueTropTard) <> 0 Then l_colAlertes.Add(New KeyValuePair(Of Integer, String)(ALERTE_RISQUE_TROP_TARD, f_Libelle_Alerte_Tache(eAlerteTache.RisqueTropTard)))
                If (l_intAlerte And eAlerteTache.TropTot) <> 0 Then l_colAlertes.Add(New KeyValuePair(Of Integer, String)(ALERTE_TROP_TOT, f_Libelle_Alerte_Tache(eAlerteTache.TropTot)))
                If p_blnMarqueurs Then
                    ' Only markers of this task with a positive alert number, an active flag set
                    ' and, when a display mode is given, shown by that mode produce an alert.
                    For Each l_oMarqueur As dsTacheMarqueur.TACHE_MARQUEURRow In _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHE(.ID_TACHE)
                        If l_oMarqueur.IsNUM_ALERTE_MARQUEURNull OrElse l_oMarqueur.NUM_ALERTE_MARQUEUR <= 0 Then Continue For
                        If l_oMarqueur.IsFLAG_ACTIFNull OrElse Not l_oMarqueur.FLAG_ACTIF Then Continue For
                        If p_oAffichage IsNot Nothing AndAlso Not f_Marqueur_Affiche(p_oAffichage, l_oMarqueur.NUM_MARQUEUR) Then Continue For
                        Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(l_oMarqueur.NUM_MARQUEUR)
                        ' Without a configuration row or label, the marker number stands in as its
                        ' name, e.g. "4 : Elément en retard de réception".
                        Dim l_strMarqueur As String = If(l_oConfig Is Nothing OrElse l_oConfig.IsLABEL_MARQUEURNull, l_oMarqueur.NUM_MARQUEUR.ToString, l_oConfig.LABEL_MARQUEUR)
                        l_colAlertes.Add(New KeyValuePair(Of Integer, String)(ALERTE_MARQUEUR, l_strMarqueur & " : " & f_Libelle_Alerte_Marqueur(l_oMarqueur.NUM_ALERTE_MARQUEUR)))
                    Next
                End If
                ' Only the value 1 flags the task for checking after import; null or any other
                ' value adds nothing.
                If Not .IsSUP_A_CONTROLERNull AndAlso .SUP_A_CONTROLER = 1 Then
                    l_colAlertes.Add(New KeyValuePair(Of Integer, String)(ALERTE_A_CONTROLER, "Tâche à contrôler"))
                End If
            End With
            Return l_colAlertes
        End Function

        Private Shared Function f_Marqueur_Affiche(ByVal p_oAffichage As dsModeAffichage.MODE_AFFICHAGERow, ByVal p_intNumMarqueur As Integer) As Boolean
            ' The column name is built from the marker number, e.g. marker 3 reads
            ' FLAG_AFFICHE_MARQUEUR_3.
            Dim l_strColonne As String = "FLAG_AFFICHE_MARQUEUR_" & p_intNumMarqueur.ToString
            ' A display mode lacking that column, or holding null in it, shows the marker, so the
            ' default is to count it.
            If Not p_oAffichage.Table.Columns.Contains(l_strColonne) OrElse IsDBNull(p_oAffichage(l_strColonne)) Then Return True
            Return CBool(p_oAffichage(l_strColonne))
        End Function

        ''' <summary>
        ''' Libellé de l'alerte de dates (eAlerteTache) la plus grave portée par p_intAlerte.
        ''' </summary>
        Friend Shared Function f_Libelle_Alerte_Tache(ByVal p_intAlerte As Integer) As String
            ' Checked from most to least serious: a mask holding both the risk and early flags
            ' returns "Risque de fin trop tard"; a mask of 0 returns an empty string.
            If (p_intAlerte And eAlerteTache.TropTard) <> 0 Then Return "Fin trop tard"
            If (p_intAlerte And eAlerteTache.RisqueTropTard) <> 0 Then Return "Risque de fin trop tard"
            If (p_intAlerte And eAlerteTache.TropTot) <> 0 Then Return "Début trop tôt"
            Return String.Empty
        End Function

        ''' <summary>
        ''' Couleur (ARGB) de l'alerte de dates la plus grave portée par p_intAlerte.
        ''' </summary>
        Friend Shared Function f_Couleur_Alerte_Tache(ByVal p_oPlanning As ClaAppPlanning, ByVal p_intAlerte As Integer) As Integer
            ' Same severity order as the labels, but any mask without the late or risk flags,
            ' including 0, falls through to the early-start colour.
            If (p_intAlerte And eAlerteTache.TropTard) <> 0 Then Return f_Couleur_Alerte(p_oPlanning, SysRegistre.eCleSysRegistre_Alertes.ALERTE_TROP_TARD_COULEUR)
            If (p_intAlerte And eAlerteTache.RisqueTropTard) <> 0 Then Return f_Couleur_Alerte(p_oPlanning, SysRegistre.eCleSysRegistre_Alertes.ALERTE_RISQUE_TROP_TARD_COULEUR)
            Return f_Couleur_Alerte(p_oPlanning, SysRegistre.eCleSysRegistre_Alertes.ALERTE_TROP_TOT_COULEUR)
        End Function

        Friend Shared Function f_Libelle_Alerte_Cycle(ByVal p_intAlerte As Integer) As String
            ' Zero or negative means no cycle alert and gives an empty label.
            If p_intAlerte <= 0 Then Return String.Empty
            Return "La tâche fait partie d'un cycle de liens"
        End Function

        Friend Shared Function f_Libelle_Alerte_Marqueur(ByVal p_intAlerte As Integer) As String
            ' Zero or negative means no marker alert and gives an empty label.
            If p_intAlerte <= 0 Then Return String.Empty
            Return "Elément en retard de réception"
        End Function

        ''' <summary>
        ''' Couleur (ARGB) d'une alerte, lue dans le registre du planning.
        ''' </summary>
        Friend Shared Function f_Couleur_Alerte(ByVal p_oPlanning As ClaAppPlanning, ByVal p_eCle As SysRegistre.eCleSysRegistre_Alertes) As Integer
            ' The value is read from the General / Alertes section of the planning's registry and
            ' converted with CInt, so it must hold an integer colour.
            Return CInt(p_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Alertes, p_eCle))
        End Function

#End Region

#Region "Calendrier"

        ''' <summary>
        ''' La tâche prend le calendrier de sa situation (calendrier de base pour une tâche à
        ''' planifier, sinon celui de sa ressource) et ses dates sont recalculées dans celui-ci.
        ''' </summary>
        Public Sub UpdateCalendrier(ByVal p_oTache As dsTache.TACHERow)
            ' Only deleted rows are skipped; detached rows still get a calendar code.
            If p_oTache Is Nothing OrElse p_oTache.RowState = DataRowState.Deleted Then Exit Sub
            ' The calendar code is set before the dates are recalculated, so that the
            ' recalculation below uses the new calendar.
            p_oTache.SUP_COD_CALENDRIER = _oPlanning.Chrono.Code_Calendrier(p_oTache)
            ' The unchanged start date is passed back so the dates are recomputed in the newly set
            ' calendar; a task without a start date keeps only the new code.
            If Not p_oTache.IsDATE_DEBUT_TACHENull Then _oPlanning.Chrono.Tache_Modifier_DateDebut(p_oTache, p_oTache.DATE_DEBUT_TACHE)
        End Sub

#End Region

    End Class

End Namespace
