' Sets up tasks from the nodes of the industrial Gantt chart and handles the chart's mouse, click
' and error events. f_Configurer_NouvelleTache reads a node's data fields into a task manager
' object. It either duplicates an existing task or fills in the resource, start date and duration.
' f_Noueud_Maj writes a saved task row back into the node. Both rely on the same field positions:
' 0 is the identifier, 1 and 2 are dates, 3 and 4 are durations, 9 is the resource label and 55 is
' the source task. Formulaire_Finir_Chargement queues a change record for every node before the
' chart is shown.
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports System.Drawing.Graphics
Imports System.Drawing.Point
Imports Microsoft.VisualBasic
Imports CalreVo.DirectPlanning
Imports Microsoft.VisualBasic.DateAndTime
Imports CalreVo.Kernel
Imports System.Drawing
Imports NETRONIC
Imports NETRONIC.XGantt
Imports System.Windows.Forms
Imports System.Windows.Forms.ToolStripItemCollection
Imports DirectPlanning.AppLayer

Partial Public Class frmGanttIndus
    Inherits frmGantt

#Region "Evenements"
    ''' <summary>
    ''' The sender is passed by reference, and the arguments match those raised at the end of
    ''' obj_gantt_Click.
    ''' </summary>
    Public Delegate Sub ClickGanttEventHandler(ByRef sender As Object, ByVal e As EventArgs)
#End Region

#Region "Objets"
#End Region

#Region "Gestion des taches"
    ''' <summary>
    ''' Returns False only when no resource matches the node's label in field 9. Any duplication
    ''' done before that point has already been applied to p_Tache.
    ''' </summary>
    Private Function f_Configurer_NouvelleTache(ByRef p_Node As VcNode, ByRef p_Tache As claAppGestionTache) As Boolean
        Dim booDupliquer As Boolean

        booDupliquer = False
        ' A non-empty field 55 that differs from the node's own identifier names the task to copy.
        ' The current content of p_Tache is cancelled and unloaded before Dupliquer replaces it.
        If p_Node.DataField(55) <> "" Then
            If p_Node.DataField(0) <> p_Node.DataField(55) Then
                p_Tache.Annuler()
                p_Tache.Decharger()
                p_Tache.Dupliquer(p_Node.DataField(55))

                booDupliquer = True
            End If
        End If
        p_Tache.GestionAutomatiqueIndentifiant = False
        p_Tache.Enregistrement.ID_TACHE = p_Node.DataField(0)
        ' After this write, field 55 equals field 0, so calling this method again on the same node
        ' takes the non-duplicate path.
        p_Node.DataField(55) = p_Tache.Enregistrement.ID_TACHE

        'Enregistrement de la ressource
        Dim oRES As dsRessource0.RESSOURCERow


        ' The resource is looked up by the label shown in field 9, within the projection zone of
        ' the active display.
        oRES = _oAppDonnee.GetRessource_ByZone(_oFormStatus.AffichageActif.ZoneProjection, p_Node.DataField(9))
        If oRES Is Nothing Then

            Return False
        End If

        If Not booDupliquer Then
            ' A resource label ending in " [*]" marks the task as not to be planned before the
            ' resource code is applied.
            If p_Node.DataField(9).ToString().Contains(" [*]") Then
                p_Tache.Non_Planifier()
            End If

            Dim strCodeRessource As String = oRES.COD_RESSOURCE
            p_Tache.ChangeCodeRessource(strCodeRessource, True, System.Windows.Forms.DialogResult.No)

            If Not IsDBNull(p_Node.DataField(1)) Then
                Dim dteDateDeb As DateTime = CType(p_Node.DataField(1), DateTime)

                ' The year is compared with a fixed reference year built from a tick count. At or
                ' after that year the raw field value is assigned; otherwise the converted
                ' DateTime is assigned.
                If dteDateDeb.Year >= New DateTime(599265216000000000).Year Then
                    p_Tache.Date_Debut_Tache = p_Node.DataField(1)
                Else
                    p_Tache.Date_Debut_Tache = dteDateDeb
                End If
            End If
        Else
            ' A duplicated task takes its start from field 2, the field that f_Noueud_Maj fills
            ' with DATE_DEBUT_TACHE.
            If Not IsDBNull(p_Node.DataField(2)) Then
                Dim dteDateFin As DateTime = CType(p_Node.DataField(2), DateTime)

                If dteDateFin.Year >= New DateTime(599265216000000000).Year Then
                    p_Tache.Date_Debut_Tache = p_Node.DataField(2)
                Else
                    p_Tache.Date_Debut_Tache = dteDateFin
                End If
            End If
        End If

        ' Durations are set and dates rounded only for planning types other than Defini.
        If _oPlanning.Type_Planning <> eTypePlanning.Defini Then
            ' Field 3 wins when it is non-blank, then field 4, otherwise 0. The registry default
            ' applies only when field 3 is DBNull.
            If IsDBNull(p_Node.DataField(3)) = False Then
                If p_Node.DataField(3).ToString().Trim().Length > 0 Then
                    p_Tache.Duree_Passage_Prevue = p_Node.DataField(3)
                ElseIf p_Node.DataField(4).ToString().Trim().Length > 0 Then
                    p_Tache.Duree_Passage_Prevue = p_Node.DataField(4)
                Else
                    p_Tache.Duree_Passage_Prevue = 0
                End If
            Else
                p_Tache.Duree_Passage_Prevue = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.DureePrevueDefaut)
            End If

            'Arrondir la date de début de tâche à la demi-heure
            If (p_Tache.Date_Debut_Tache.Minute <= 15) Then
                ' Rounds to the nearest hour or half hour; seconds are left as they are. For
                ' example, 10:12 becomes 10:00, 10:20 becomes 10:30, 10:40 becomes 10:30 and 10:50
                ' becomes 11:00. A minute of exactly 30 matches no branch and is kept.
                p_Tache.Date_Debut_Tache = p_Tache.Date_Debut_Tache.AddMinutes(0 - p_Tache.Date_Debut_Tache.Minute)
            ElseIf (p_Tache.Date_Debut_Tache.Minute > 15 AndAlso p_Tache.Date_Debut_Tache.Minute < 30) Then
                p_Tache.Date_Debut_Tache = p_Tache.Date_Debut_Tache.AddMinutes(30 - p_Tache.Date_Debut_Tache.Minute)
            ElseIf (p_Tache.Date_Debut_Tache.Minute > 30 AndAlso p_Tache.Date_Debut_Tache.Minute < 45) Then
                p_Tache.Date_Debut_Tache = p_Tache.Date_Debut_Tache.AddMinutes(30 - p_Tache.Date_Debut_Tache.Minute)
            ElseIf (p_Tache.Date_Debut_Tache.Minute >= 45) Then
                p_Tache.Date_Debut_Tache = p_Tache.Date_Debut_Tache.AddMinutes(60 - p_Tache.Date_Debut_Tache.Minute)
            End If
        End If


        Return True
    End Function

    ''' <summary>
    ''' Pushes a task row's dates, durations, progress, planning flag and calendar into the node so
    ''' the chart reflects what was saved. It also resets the row's ERP identifier to "0".
    ''' </summary>
    Private Sub f_Noueud_Maj(ByVal p_Node As VcNode, ByVal p_Tache As dsTache1.TACHERow)
        p_Tache.ID_TACHE_ERP = "0"

        p_Node.DataField(2) = p_Tache.DATE_DEBUT_TACHE

        If p_Tache.FLAG_TACHE_A_PLANIFIER = True Then
            ' Field 26 holds the planning flag as 1 or 0 rather than a Boolean.
            p_Node.DataField(26) = 1
        Else
            p_Node.DataField(26) = 0
        End If

        p_Node.DataField(1) = p_Tache.DATE_DEBUT_TRANSITION
        p_Node.DataField(5) = p_Tache.DATE_FIN_TACHE

        p_Node.DataField(27) = p_Tache.DEGRE_AVANCEMENT
        p_Node.DataField(3) = p_Tache.DUREE_TACHE_PLANIFIEE
        p_Node.DataField(4) = p_Tache.DUREE_TACHE_PLANIFIEE_MAJOREE
        p_Node.DataField(6) = p_Tache.SUP_COD_CALENDRIER
    End Sub
#End Region

#Region "Evenements"

    ''' <summary>
    ''' Evènement lancé lorsqu'un utilisateur utilise la roulette
    ''' </summary>
    ''' <param name="subject"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnMouseWheel(ByVal subject As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles obj_gantt.MouseWheel

        'Scroll si la touche shift est enfoncée
        If (Control.ModifierKeys = Keys.Shift) Then
            ' The test is for Shift alone; Shift combined with another modifier falls through to
            ' the navigation below.
            Return
        End If

        'Navigation par la roulette de la souris
        If (Control.ModifierKeys = Keys.Alt) Then
            ' With Alt, the wheel moves horizontally: forward goes right and backward goes left.
            ' Without Alt, forward goes down and backward goes up.
            If e.Delta > 0 Then
                Action_Aller(eNavigationXgantt.Droite)
            Else
                Action_Aller(eNavigationXgantt.Gauche)
            End If
        Else
            If e.Delta > 0 Then
                Action_Aller(eNavigationXgantt.Bas)
            Else
                Action_Aller(eNavigationXgantt.Haut)
            End If
        End If

        'Rétabliste le focus pour permettre le traitement à la suite
        obj_gantt.Focus()


    End Sub

    Private Sub obj_gantt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles obj_gantt.Click
        'Un clic dans le GANTT, cache la vue globale
        If obj_gantt.WorldView.Visible Then
            ' The ribbon check box is cleared as well, so it stays in step with the hidden world
            ' view.
            obj_gantt.WorldView.Visible = False
            _frmMain.rckAffichage_Vue_Globale.Checked = False
        End If

        'Action de là vue globale remet le focus sur le gantt.
        Action_Afficher_VueGlobale(False)

        ' Raised after the world view is hidden, so handlers see the chart already in its normal
        ' state.
        RaiseEvent ClickGantt(Me, EventArgs.Empty)
    End Sub

    Private Sub obj_gantt_VcNumericScaleLeftDoubleClicking(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcNumericScaleClickingEventArgs) Handles obj_gantt.VcNumericScaleLeftDoubleClicking

        Action_Afficher_Formulaire_Dates()

    End Sub
#End Region

#Region "A voir"
    Private Sub CallBackMethodForDelegate()
    End Sub
#End Region

#Region "Finition du chargement"
    Public Sub Formulaire_Finir_Chargement()

        Dim oClaModif As claModifTache

        ' Each node gets a record marking both its dates and its projection as modified. The chart
        ' is made visible only after the whole collection is queued.
        For Each oNode As VcNode In obj_gantt.NodeCollection
            oClaModif = New claModifTache(oNode.ID)
            oClaModif.ModifDates = True
            oClaModif.ModifProjection = True
            _oPlanning.ColModifTache.Add(oClaModif)
        Next

        obj_gantt.Visible = True

    End Sub
#End Region

#Region "Désactivation des menus"
    ''' <summary>
    ''' Only direct ToolStripMenuItem children are hidden or shown; separators and other item types
    ''' keep their visibility, and nested submenus are not visited.
    ''' </summary>
    Private Sub f_DisableMenuItem(ByRef p_menuItem As ToolStripMenuItem, ByVal p_disable As Boolean)

        If (p_disable = True) Then
            p_menuItem.Enabled = False
            For Each oItem As Object In p_menuItem.DropDownItems
                If TypeOf (oItem) Is ToolStripMenuItem Then
                    oItem.Visible = False
                End If
            Next
        Else
            p_menuItem.Enabled = True
            For Each oItem As Object In p_menuItem.DropDownItems
                If TypeOf (oItem) Is ToolStripMenuItem Then
                    oItem.Visible = True
                End If
            Next
        End If

    End Sub
#End Region

#Region "Erreurs xgantt"
    Private Sub obj_gantt_VcErrorOccuring(ByVal sender As Object, ByVal e As NETRONIC.XGantt.VcErrorOccuringEventArgs) Handles obj_gantt.VcErrorOccuring
        ' Every error reported by the chart is answered with a failure status.
        e.ReturnStatus = VcReturnStatus.vcReturnStatusFailure
    End Sub
#End Region

End Class
