' Implements a dialog that purges planning data: tasks ending before a chosen date, unused
' calendar years, and unused elements of up to ten configured entities. The caller builds it with
' the shared bag and planning, then calls Formulaire_Configurer before showing it; that call sets
' the texts, hides unconfigured entity slots and shrinks the window. The purge button runs
' f_Epuration, which works in order through tasks, calendars and each checked entity, and writes
' counts into labels. Once a purge has finished, Actualiser_Planning returns True so the caller
' knows to refresh. Escape and the close button only hide the form, so the caller can still read
' that flag.
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

Public Class frmEpurerPlanning
    Private _oBag As claBag
    Private _oPlanning As ClaAppPlanning

#Region " Initialisation "
    ''' <summary>
    ''' Keeps references to the bag and planning shared by every step below, and starts with no
    ''' refresh requested.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        Call InitializeComponent()
        Me._oBag = p_oBag
        Me._oPlanning = p_oPlanning
        Me._blnActualiser = False
    End Sub

    Private _blnActualiser As Boolean
    ''' <summary>
    ''' Holds a Boolean, returned as Object, that becomes True only when f_Epuration reaches its
    ''' end.
    ''' </summary>
    Public ReadOnly Property Actualiser_Planning() As Object
        Get
            Return Me._blnActualiser
        End Get
    End Property

    ''' <summary>
    ''' Localisation runs first because it blanks the lbl_Entite_ labels that Formulaire_Charger
    ''' then fills. The function always returns True.
    ''' </summary>
    Public Function Formulaire_Configurer() As Boolean
        Call Me.Formulaire_Localiser()
        Call Me.Formulaire_Charger()
        Return True
    End Function
#End Region

#Region " Localisation "
    Private Sub Formulaire_Localiser()
        '-- Options
        Me.chk_Taches.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1053", "Tâches situées avant le ")
        Me.chk_Calendriers.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1135", "Les millésimes inutilisés des calendriers")
        Me.lbl_Calendrier.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1136", "Millésimes de calendriers")
        Me.lbl_Taches.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1054", "Tâches")
        Me.lbl_Calendrier.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0810", "Calendrier")

        '-- Cadre
        Me.grp_Selection.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1051", "Sélection des éléments à épurer")
        Me.grp_Entites.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1052", "Nombre d'éléments supprimés")

        '-- Initialiser les compteurs
        Dim n_lbl As Label
        ' Controls are found by name. A slot whose control does not exist gives Nothing and is
        ' skipped.
        For i As Integer = 1 To 10
            n_lbl = CType(Me.grp_Entites.Controls("lbl_Entite_" & i), Label)
            If n_lbl IsNot Nothing Then n_lbl.Text = String.Empty
        Next

        '-- Formulaire et boutons
        Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2394", "Epuration des données du planning")
        Me.btn_Epuration.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1050", "Lancer l'épuration")
        Me.btn_Fermer.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
    End Sub
#End Region

#Region " Afficher les paramétrages "
    ''' <summary>
    ''' Reads each entity configuration in read-only mode. Configured entities are packed into
    ''' consecutive rows 26 pixels apart, and the other slots are hidden.
    ''' </summary>
    Private Sub Formulaire_Charger()
        '-- Variables
        Dim str_Libelle_Entite As String
        Dim str_Libelle_ElUtil As String
        '--
        Dim n_chk As CalreVo.Controls.VSCheckBox
        '--
        Dim n_lbl As Label
        '--
        Dim o_Entite As New claAppGestionConfigEntite(Me._oBag, Me._oPlanning)

        '-- Libellés utilisés
        str_Libelle_ElUtil = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0957", "Les éléments inutilisés de l'entité")
        str_Libelle_Entite = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1055", "Entité")
        '-- 
        Dim str_Libelle_ElUtil2 As String = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0957", "Les éléments inutilisés de l'entité")

        '-- Initialisation du nombre d'entité disponiblee
        Me._nbEntites = 0

        '-- Boucle sur les 10 entité du planning
        o_Entite.Lecture_Seule = True
        ' _nbEntites counts only the slots that load, so rows close up with no gaps. If slot 2 is
        ' unconfigured, slot 3 takes the second row.
        For i As Integer = 1 To 10
            '-- Récupérer le contrôle du groupe des entités
            n_chk = CType(Me.grp_Selection.Controls("chk_Entite_" & i), CalreVo.Controls.VSCheckBox)
            '-- Récupérer le contrôle du groupe des nombre d'entités
            n_lbl = CType(Me.grp_Entites.Controls("lbl_Entite_" & i), Label)
            '-- Charger l'entité
            If o_Entite.Charger(i) Then
                If n_lbl IsNot Nothing Then n_lbl.Text = str_Libelle_Entite & " " & o_Entite.Enregistrement.LABEL_ENTITE
                If n_chk IsNot Nothing Then n_chk.LabelText = str_Libelle_ElUtil2 & " " & o_Entite.Enregistrement.LABEL_ENTITE
                '-- Nombre 
                Me._nbEntites = Me._nbEntites + 1
                ' With three entities loaded so far, the checkbox goes to 72 + 2*26 = 124 and its
                ' label to 77 + 52 = 129.
                n_chk.Top = 72 + (Me._nbEntites - 1) * 26
                n_lbl.Top = 77 + (Me._nbEntites - 1) * 26
            Else
                n_chk.Visible = False
                n_lbl.Visible = False
            End If
            '-- Déchargement de l'entité
            o_Entite.Decharger()
        Next

        '-- Réajuster les entités
        Me.chk_Calendriers.Top = Me.chk_Entite_1.Top - 26
        ' The calendar row is placed one row above slot 1. When entity 1 is configured, slot 1
        ' sits at 72 and 77, which puts the calendar row at 46 and 51.
        Me.lbl_Calendrier.Top = Me.lbl_Entite_1.Top - 26

        '-- Afficher la date de racordage
        Me.dte_Taches.BoxDate = Me._oPlanning.SysRegistre.Date_Debut_Ordonnancement

        '-- Taille fentre réduite pour les entités
        Me.Height = Me.Height - (10 - Me._nbEntites) * 26
    End Sub
#End Region

#Region " Gestion du clavier "
    Private Sub frmEpurerPlanning_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Hides instead of closing, so Actualiser_Planning stays readable after the dialog is
        ' dismissed.
        If e.KeyCode = Keys.Escape Then
            Me.Hide()
        End If
    End Sub
#End Region

#Region " Processus d'épuration "
    ''' <summary>
    ''' Number of configured entities, set by Formulaire_Charger and used only for layout.
    ''' </summary>
    Private _nbEntites As Integer
    ''' <summary>
    ''' Runs the purges in order: tasks, then calendars, then entity cascades. Each step runs only
    ''' if its checkbox is set, and the function always returns True.
    ''' </summary>
    Private Function f_Epuration() As Boolean
        '-- Les collections
        Dim l_col_Calendriers As New claAppCollectionGestionCalendrier(Me._oBag, Me._oPlanning)
        '-- Les objets fonctionnels
        Dim o_Calendrier As New claAppGestionCalendrier(Me._oBag, Me._oPlanning)
        Dim o_Tache As New claAppGestionTache(Me._oBag, Me._oPlanning)
        '-- Les objets daTAble
        Dim n_Tache As dsTache1.TACHERow
        Dim k_Tache() As DataRow
        Dim t As Integer

        '-- Variables
        Dim dte_Ref As Date
        Dim i As Integer
        Dim i_Total As Integer
        Dim n_chk As CalreVo.Controls.VSCheckBox

        ' The wait cursor is put back only at the end of the function.
        Me.Cursor = Cursors.WaitCursor

        '-- Etat de l'application
        Me.lbl_Etat.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0958", "Epuration en cours...")

        '-- Désactiver les messages utilisateurs
        o_Tache.Active_Evenement_Message = False

        '-- Supprimer les tâches 
        If Me.chk_Taches.Checked Then
            '-- Charger les tâches antérieures à la date choisie
            i_Total = 0
            ' The filter is strict, so a task ending exactly on the chosen date is kept. Tasks are
            ' ordered by end date so the oldest are processed first.
            k_Tache = Me._oPlanning.dsTache.TACHE.Select( _
                  "DATE_FIN_TACHE < " & SqlTools.PrepareDate(Me.dte_Taches.BoxDate), _
                  "DATE_FIN_TACHE ASC")

            '-- Boucler sur les tâches vérifiées
            For i = 0 To k_Tache.Length - 1
                ' A task that fails to load is neither deleted nor counted. Decharger still runs
                ' so the helper object can be reused for the next row.
                n_Tache = CType(k_Tache(i), dsTache1.TACHERow)
                '-- Charger la tâche
                If o_Tache.Charger(n_Tache.ID_TACHE) Then
                    ' Each deletion is marked, validated, then saved, one task at a time.
                    o_Tache.Supprimer()
                    o_Tache.Valider()
                    o_Tache.Enregistrer()
                    i_Total = i_Total + 1
                End If

                '-- Decharger la tâche en cours
                o_Tache.Decharger()
            Next

            '-- Mettre à jour le nombre de tâches supprimées
            Me.lbl_Nb_Taches.Text = i_Total
            Me.lbl_Nb_Taches.Visible = True
        End If

        '-- Supprimer les calendriers inutilisés
        If Me.chk_Calendriers.Checked Then
            '-- Charger l'ensemble de calendriers associés
            l_col_Calendriers.Charger()
            '-- Première tâche
            dte_Ref = Me.f_Get_Date_PremiereTache()
            ' The reference year is taken from the earlier of the first task start and the chosen
            ' date. With a first start in year N and a later chosen date, Purger receives N.
            If Me.dte_Taches.BoxDate < dte_Ref Then dte_Ref = Me.dte_Taches.BoxDate
            '-- Initialiser le compteur
            t = 0
            '-- La boucle sur les calendriers chargés
            For Each o_Calendrier In l_col_Calendriers
                ' Purger returns how many years it removed, and the totals are summed across all
                ' calendars.
                t += o_Calendrier.Purger(dte_Ref.Year)
            Next
            '-- Afficher le nombre de calendfriers supprimés
            Me.lbl_Nb_Calendrier.Text = t.ToString
            Me.lbl_Nb_Calendrier.Visible = True
        End If

        '-- Supprimer les entités sélectionnées, en cascade
        For i = 1 To 10
            ' Slots whose checkbox is missing or unchecked are not purged.
            n_chk = CType(Me.grp_Selection.Controls("chk_Entite_" & i), CalreVo.Controls.VSCheckBox)
            If n_chk IsNot Nothing AndAlso n_chk.Checked Then
                f_SupprimerEntiteCascade(i)
            End If
        Next

        '-- Dire que le planning doit être actualiser
        Me._blnActualiser = True

        '-- Etat de l'application
        Me.Cursor = Cursors.Default

        Me.lbl_Etat.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0959", "Epuration terminée.")
        '--
        Return True
    End Function
#End Region

#Region " Fonctoins privées "
    ''' <summary>
    ''' Returns the smallest DATE_DEBUT_TACHE. When the table has no dates, Compute yields DBNull
    ''' and the fixed fallback set just below is returned.
    ''' </summary>
    Private Function f_Get_Date_PremiereTache() As DateTime
        Dim dte_Date_PremiereTache As Date = Date.MaxValue
        '-- Référence minimale connue
        dte_Date_PremiereTache = New Date(1899, 12, 31, 0, 0, 0)
        Dim o_DateAntiquMiniTache As Object = Me._oPlanning.dsTache.TACHE.Compute( _
        "MIN(" & Me._oPlanning.dsTache.TACHE.DATE_DEBUT_TACHEColumn.ColumnName & ")", "")
        '-- date antérieure de tache
        If o_DateAntiquMiniTache IsNot DBNull.Value Then dte_Date_PremiereTache = CType(o_DateAntiquMiniTache, Date)
        '--
        Return dte_Date_PremiereTache
    End Function

    ''' <summary>
    ''' Purges every ENTITE row having this entity number. Each Purger call returns, per entity
    ''' number, how many elements it removed; these are merged and then added to the on-screen
    ''' counters.
    ''' </summary>
    Private Sub f_SupprimerEntiteCascade(ByVal p_numeroEntite As Int16)
        '-- Les objets fonctionnels
        Dim o_Entite As New claAppGestionEntite(Me._oBag, Me._oPlanning)
        '-- La collection pour compter toutes les entités
        Dim l_col_NbElemsSuppr As New System.Collections.Generic.SortedList(Of Integer, Integer)
        '-- La liste des entités à parcourir
        Dim n_Entite As dsEntite0.ENTITERow
        Dim k_Entite() As DataRow
        Dim t As Integer
        '-- La liste des entités à suppriemr en chaine
        Dim l_col_NumeroEnt As System.Collections.Generic.SortedList(Of Integer, Integer)
        '-- l'index de base
        Dim v As Integer
        Dim z As Integer

        '-- Retrouver les entités associées
        k_Entite = Me._oPlanning.dsEntite.ENTITE.Select("NUM_ENTITE = " & p_numeroEntite, "")
        '-- Boucler sur les entités trouvées
        For t = 0 To k_Entite.Length - 1
            n_Entite = CType(k_Entite(t), dsEntite0.ENTITERow)
            '-- Charger l'entité
            o_Entite.Charger(p_numeroEntite, n_Entite.COD_ENTITE)
            If o_Entite.EstCharger Then
                '-- Compter les entités à supprimer
                l_col_NumeroEnt = o_Entite.Purger()
                '-- Collecter les données
                For Each v In l_col_NumeroEnt.Keys
                    ' Merges per-number counts. Results {2:3} and then {2:4, 5:1} give {2:7, 5:1}.
                    If l_col_NbElemsSuppr.ContainsKey(v) Then
                        l_col_NbElemsSuppr(v) += l_col_NumeroEnt(v)
                    Else
                        l_col_NbElemsSuppr.Add(v, l_col_NumeroEnt(v))
                    End If
                Next
            End If
            '-- Décharger l'entité
            o_Entite.Decharger()
        Next

        '-- Modifier les champs pour chaque entité connue
        Dim n_lbl_NbElems As Label
        ' Counters for all ten slots are updated on every call, so purges of several checked
        ' entities accumulate in the same labels.
        For z = 1 To 10
            n_lbl_NbElems = CType(Me.grp_Entites.Controls("lbl_Nb_Entite_" & z), Label)
            n_lbl_NbElems.Visible = True
            If n_lbl_NbElems IsNot Nothing Then
                If l_col_NbElemsSuppr.ContainsKey(z) Then
                    ' An empty or zero label receives the new count; otherwise the count is added.
                    ' A label showing 5 that gets 3 more becomes 8.
                    If n_lbl_NbElems.Text.Trim.Length = 0 OrElse Int32.Parse(n_lbl_NbElems.Text) = 0 Then
                        n_lbl_NbElems.Text = l_col_NbElemsSuppr.Item(z)
                    Else
                        n_lbl_NbElems.Text = CStr(Int32.Parse(n_lbl_NbElems.Text) + l_col_NbElemsSuppr.Item(z))
                    End If
                Else
                    ' Slots with no deletions show "0" unless an earlier call already gave them a
                    ' count.
                    If n_lbl_NbElems.Text.Trim.Length = 0 OrElse Int32.Parse(n_lbl_NbElems.Text) = 0 Then
                        n_lbl_NbElems.Text = "0"
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region " Les events contrôles "
    ''' <summary>
    ''' The returned value is not used.
    ''' </summary>
    Private Sub btn_Epuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Epuration.Click
        Call Me.f_Epuration()
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Hide()
    End Sub
#End Region

End Class
