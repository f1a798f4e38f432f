' Holds the ribbon event handlers and the thread-marshaling entry points of the main window. Each
' public Affiche_*, Ajoute_Notification, SetStatut and DesactiveEvidenceFiltrage method first
' checks InvokeRequired. When called off the UI thread, it re-enters through Control.Invoke with a
' delegate, so the control updates run on the UI thread. Most ribbon clicks forward to Action_*
' methods or to the Gantt child held in _frmGantt, passing fixed arguments that select the kind of
' move or copy. The file also records user idleness in _blnIdle and keeps the highlight flags of
' the search and list windows in step with the ribbon toggles.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.BusinessLayer
Imports user_DirectPlanning.BusinessLayer
Imports CalreVo.DirectPlanning.BusinessLayer
Imports CalreVo.DirectPlanning.Printing
Imports CalreVo.DirectPlanning.GanttLayer
Imports CalreVo.Kernel
Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region "Menu Accueil Mise en évidence"

#End Region

#Region "Menu Calendriers"

#End Region

#Region "Actualiser"
#End Region

#Region "Bascule en mode modif"

#End Region

    'Formulaire principal
#Region "Communications avec les autres formulaires"

#Region "Traitement des messages"
    ''' <summary>
    ''' Turns a message identifier into display text through the localisation object, supplying a
    ''' default text with each call. For _#1143, _#1149 and _#1159, the complements are passed as
    ''' arguments matching the %1/%2 markers. For _#1154, they are concatenated into the default
    ''' text with a line break between them. An unknown identifier yields a diagnostic string: id X
    ''' with complements a and b gives the three lines "Error : X", "Add 1 : a" and "Add 2 : b". The
    ''' value returned is always a String despite the Object return type.
    ''' </summary>
    Private Function f_getMessageTraitement(ByVal p_IdMessage As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String) As Object
        Dim l_strMessage As String = String.Empty
        Select Case p_IdMessage
            Case "_#1152"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1152", "Création d'une copie de sauvegarde en cours …")
            Case "_#1143"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1143", " Le répertoire d'import %1 n'existe pas.", p_strComp1)
            Case "_#1157"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1157", "Epuration des imports archivés en cours …")
            Case "_#1155"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1155", "Epuration des copies de sauvegarde en cours …")
            Case "_#1153"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1153", "Centralisation de la copie de sauvegarde en cours …")
            Case "_#1154"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1154", "Impossible d'enregistrer le planning vers " + p_strComp1 + vbNewLine + p_strComp2)
            Case "_#1151"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1151", "Le planning a été modifié, vous pouvez l'actualiser (F5) pour afficher les modifications.")
            Case "_#1146"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1146", "Vous n'êtes plus détenteur du verrou sur le planning, vous ne pourrez pas enregistrer vos modifications.")
            Case "_#1144"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1144", " De nouveaux éléments à importer sont en attente.")
            Case "_#1159"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1159", "%1 %2 a tenté de modifier le planning.", p_strComp1, p_strComp2)
            Case "_#1147"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1147", "Disponible pour modification")
            Case "_#1148"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1148", "En maintenance")
            Case "_#1149"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1149", "En cours de modification par %1 %2", p_strComp1, p_strComp2)
            Case "_#1150"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1150", "Pensez à sauvegarder régulièrement votre planning. Votre planning n'a pas été sauvegardé depuis plus d'une heure.")
            Case "_#2176"
                l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#2176", "Une nouvelle version de DirectPlanning est disponible, veuillez vous reporter vers le menu <à propos (?)> pour de plus amples informations")
            Case Else
                l_strMessage = "Error : " & p_IdMessage & Environment.NewLine & "Add 1 : " & p_strComp1 & Environment.NewLine & "Add 2 : " & p_strComp2
        End Select
        Return l_strMessage
    End Function
#End Region

#Region "Mise en évidence (riban)"
    ''' <summary>
    ''' SetStatut marshals through _dStatut with this signature, which matches the single eTabEtat
    ''' parameter of f_SetStatut.
    ''' </summary>
    Public Delegate Sub dStatut(ByVal p_Etat As System.Windows.Forms.eTabEtat)
    ''' <summary>
    ''' Only switches highlights on; nothing here clears them. Actualiser lights both the menu and
    ''' the quick-access refresh buttons, and Import_Elements also enables the import menu. Values
    ''' of eMiseEnEvidence that are not listed leave the ribbon unchanged.
    ''' </summary>
    Private Sub f_Affiche_MiseEnEvidence(ByVal p_MiseEnEvidence As eMiseEnEvidence)
        Select Case p_MiseEnEvidence
            Case eMiseEnEvidence.Actualiser
                Me.rbtMenu_Actualiser.HighLight = True
                Me.rbtQuick_Rafraichir.HighLight = True
            Case eMiseEnEvidence.BasculeModification
                Me.rbt_Statut_Basculer.HighLight = True
            Case eMiseEnEvidence.Import_Elements
                Me.rbt_Statut_Importer.HighLight = True
                f_Active_Menu_Import(True)
            Case eMiseEnEvidence.Notification
                Me.rtxt_Statut_Notification.HighLight = True
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Shared by Affiche_MessageErreur, Affiche_Message and Affiche_ToolTip, whose targets all take
    ''' a message and two complements in this order.
    ''' </summary>
    Public Delegate Sub dToolTip(ByVal p_String As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)

#Region "Messages"
    Private Sub f_Affiche_Message(ByVal p_strMessage As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)

    End Sub
#End Region

#Region "Gestion recherche de tache"
    'Formulaire de recherche de tache
    ''' <summary>
    ''' Close is called only while the form is alive; closing a disposed form throws
    ''' ObjectDisposedException. The field is cleared in both cases, so the next search opens a new
    ''' window.
    ''' </summary>
    Private Sub f_Recherche_Tache_Fermer()
        If _frmRechercheTaches IsNot Nothing Then
            If Not _frmRechercheTaches.IsDisposed Then
                _frmRechercheTaches.Close()
            End If
            _frmRechercheTaches = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Mirrors f_Recherche_Tache_Fermer for the task list window. The two fields are independent,
    ''' so closing one window leaves the other open.
    ''' </summary>
    Private Sub f_Liste_Tache_Fermer()
        If _frmListeTaches IsNot Nothing Then
            If Not _frmListeTaches.IsDisposed Then
                _frmListeTaches.Close()
            End If
            _frmListeTaches = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing when no search window is open, including after f_Recherche_Tache_Fermer has
    ''' run.
    ''' </summary>
    Public ReadOnly Property frmRechercherTache() As frmDetailListeParametrable
        Get
            Return _frmRechercheTaches
        End Get
    End Property

#Region "MAJ des évidences dans la recherche de tache et la pop des tache"
    ''' <summary>
    ''' Only one of the two windows can show highlighting. Evidence.IndexFenetreListe = 0 selects
    ''' the search window, any other value selects the list window, and the other window is forced
    ''' off. Each flag is True only when its ribbon toggle is checked and p_Valeur_Contexte is 100.
    ''' Example: index 0, Mise_Evidence checked, Sous_Diagramme unchecked and context 100 give the
    ''' search window Active True and Filter False, and the list window both False. The same inputs
    ''' with context 50 turn every flag off.
    ''' </summary>
    Private Sub f_Recherche_Tache_Agencer_MAJ_Evidence(ByVal p_Valeur_Contexte As Integer)
        ' Without an Evidence object, no window flag is changed.
        If Evidence Is Nothing Then
            Exit Sub
        End If
        If Me.Evidence.IndexFenetreListe = 0 Then
            ' A window that is not open is skipped, so this can run before either window exists.
            If _frmRechercheTaches IsNot Nothing Then
                _frmRechercheTaches.Mise_En_Evidence_Active = (rbtAccueil_Mise_Evidence.Checked AndAlso p_Valeur_Contexte = 100)
                _frmRechercheTaches.Mise_En_Evidence_Filter = (rbtAccueil_Sous_Diagramme.Checked AndAlso p_Valeur_Contexte = 100)
            End If
            If _frmListeTaches IsNot Nothing Then
                _frmListeTaches.Mise_En_Evidence_Active = False
                _frmListeTaches.Mise_En_Evidence_Filter = False
            End If
        Else
            If _frmRechercheTaches IsNot Nothing Then
                _frmRechercheTaches.Mise_En_Evidence_Active = False
                _frmRechercheTaches.Mise_En_Evidence_Filter = False
            End If
            If _frmListeTaches IsNot Nothing Then
                _frmListeTaches.Mise_En_Evidence_Active = (rbtAccueil_Mise_Evidence.Checked AndAlso p_Valeur_Contexte = 100)
                _frmListeTaches.Mise_En_Evidence_Filter = (rbtAccueil_Sous_Diagramme.Checked AndAlso p_Valeur_Contexte = 100)
            End If
        End If
    End Sub
#End Region

#End Region

#Region "Mise en evidence"

    ''' <summary>
    ''' Delegate types for cross-thread calls; dDesactiveEvidenceFiltrage is the one used by
    ''' DesactiveEvidenceFiltrage below.
    ''' </summary>
    Public Delegate Sub delConfiguration_Menu_Rapide()
    Public Delegate Sub dActualise(ByVal pBool As Boolean)
    Public Delegate Sub dDesactiveEvidenceFiltrage()

    ''' <summary>
    ''' Unchecks both highlight toggles on the UI thread. From another thread it goes through
    ''' _dDesactiveEvidenceFiltrage, which has to be assigned before the first such call. Invoke
    ''' blocks the caller until the UI thread has run it.
    ''' </summary>
    Public Sub DesactiveEvidenceFiltrage()
        If Me.InvokeRequired Then
            Me.Invoke(_dDesactiveEvidenceFiltrage)
        Else
            rbtAccueil_Mise_Evidence.Checked = False
            rbtAccueil_Sous_Diagramme.Checked = False
        End If
    End Sub
#End Region

#Region "Actions communes au statut"


    Public Delegate Sub dAffiche()
    ''' <summary>
    ''' Off the UI thread, Invoke passes the three strings to _dStatutPlanning in the order
    ''' f_Statut_Planning takes them. The caller waits until the UI thread has finished.
    ''' </summary>
    Public Sub Affiche_StatutPlanning(ByVal p_Statut As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        If Me.InvokeRequired Then
            Me.Invoke(_dStatutPlanning, p_Statut, p_strComp1, p_strComp2)
        Else
            f_Statut_Planning(p_Statut, p_strComp1, p_strComp2)
        End If
    End Sub
#End Region

#Region "Notification"
    Public Delegate Sub dAjouteNoficiation(ByVal p_date As Date, ByVal p_str As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
    ''' <summary>
    ''' Same marshaling pattern with a date first; the argument order given to _dAjouteNotification
    ''' must match the parameters of f_Ajoute_Notification.
    ''' </summary>
    Public Sub Ajoute_Notification(ByVal p_Date As Date, ByVal p_Notification As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        If Me.InvokeRequired Then
            Me.Invoke(_dAjouteNotification, p_Date, p_Notification, p_strComp1, p_strComp2)
        Else
            f_Ajoute_Notification(p_Date, p_Notification, p_strComp1, p_strComp2)
        End If
    End Sub

#End Region

#Region "Mise en evidence"
    Public Sub Affiche_MiseEnEvidence(ByVal p_MiseEnEvidence As eMiseEnEvidence)
        If Me.InvokeRequired Then
            Me.Invoke(_dMiseEnEvidence, p_MiseEnEvidence)
        Else
            f_Affiche_MiseEnEvidence(p_MiseEnEvidence)
        End If
    End Sub
    ''' <summary>
    ''' Builds a new dToolTip on each cross-thread call. The object array is unpacked by position,
    ''' so its order must stay message, complement 1, complement 2.
    ''' </summary>
    Public Sub Affiche_MessageErreur(ByVal p_strMessage As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        If Me.InvokeRequired Then
            Me.Invoke(New dToolTip(AddressOf f_Affiche_MessageErreur), New Object() {p_strMessage, p_strComp1, p_strComp2})
        Else
            f_Affiche_MessageErreur(p_strMessage, p_strComp1, p_strComp2)
        End If
    End Sub
    Public Sub Affiche_Message(ByVal p_strMessage As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        If Me.InvokeRequired Then
            Me.Invoke(New dToolTip(AddressOf f_Affiche_Message), New Object() {p_strMessage, p_strComp1, p_strComp2})
        Else
            f_Affiche_Message(p_strMessage, p_strComp1, p_strComp2)
        End If
    End Sub

    Public Sub Affiche_ToolTip(ByVal p_strMessage As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        If Me.InvokeRequired Then
            Me.Invoke(New dToolTip(AddressOf f_Affiche_ToolTip), New Object() {p_strMessage, p_strComp1, p_strComp2})
        Else
            f_Affiche_ToolTip(p_strMessage, p_strComp1, p_strComp2)
        End If
    End Sub
    ''' <summary>
    ''' _dAffiche is rebound to f_Affiche_Notification on every cross-thread call, so whatever it
    ''' held before is overwritten.
    ''' </summary>
    Public Sub Affiche_Notification()
        If Me.InvokeRequired Then
            _dAffiche = AddressOf f_Affiche_Notification
            Me.Invoke(_dAffiche)
        Else
            f_Affiche_Notification()
        End If
    End Sub

    ''' <summary>
    ''' Forwards the tab state to f_SetStatut, going through _dStatut when called from a worker
    ''' thread.
    ''' </summary>
    Public Sub SetStatut(ByVal p_Etat As System.Windows.Forms.eTabEtat)
        If Me.InvokeRequired Then
            Me.Invoke(_dStatut, p_Etat)
        Else
            f_SetStatut(p_Etat)
        End If
    End Sub
#End Region

#Region "Changement de machine"
    ''' <summary>
    ''' Opens a modal picker and passes the first chosen code to Action_Nodes_Deplacer_vers_Machine.
    ''' The picker is fed the RESSOURCE table with its code and label columns and starts on the
    ''' current task's COD_RESSOURCE. It is configured before Codes_Filtrer_Liste filters it.
    ''' Reading that initial code needs a Gantt form with a current task. Only an OK result with at
    ''' least one chosen code triggers the move. Using disposes the dialog however it closes.
    ''' </summary>
    Private Sub f_Nouveau_Picker(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Deplacer_Vers_Machine.Click
        'Creer un filtre excel pour selectionner une machine ou une ressource
        Using l_frm As frmPickerRessource = New frmPickerRessource(Me._oBag, Me._oPlanning)
            With l_frm
                .FiltreGrille = ""
                .ds_ListeCodes = Me._oPlanning.dsRessource

                .Nom_DataTable = "RESSOURCE"
                .Nom_Colonne_Code = "COD_RESSOURCE"
                .Nom_Colonne_Libelle = "LIB_RESSOURCE"

                .Code_Initial = Me._frmGantt.getCurrent_Tache.COD_RESSOURCE

                .Options_Visible = False
                .Titre = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1325", "Liste de sélection des machines")

                .Formulaire_Configurer()
                .Location = New Point(0, 0)
                .Codes_Filtrer_Liste()
                If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK AndAlso .Code_Choisi.Length > 0 Then
                    Dim l_Machine As String = .Code_Choisi(0)
                    Me._frmGantt.Action_Nodes_Deplacer_vers_Machine(l_Machine)
                End If
            End With
        End Using
    End Sub
#End Region

#Region "Actions Planifier/Deplanifier/Terminer"
    ''' <summary>
    ''' The Boolean is the only difference from the unplan handler: False here, True there.
    ''' </summary>
    Private Sub rbt_Planifier_Taches_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Planifier_Taches.Click
        Me._frmGantt.Action_Nodes_Bascule_APlanifier_Evidences(False)
    End Sub

    Private Sub rbt_Deplanifier_Taches_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Deplanifier_Taches.Click
        Me._frmGantt.Action_Nodes_Bascule_APlanifier_Evidences(True)
    End Sub

    Private Sub rbt_Terminer_Taches_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Terminer_Taches.Click
        Me._frmGantt.Action_Nodes_Bascule_Termine_Evidences()
    End Sub
#End Region

#Region "Vue glibale"
    Private Sub rbtAller_vue_globale_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAller_vue_globale.Click

        Action_Afficher_VueGlobale(True)
        ' Repaints the navigation ribbon item after the view change so it reflects the new state.
        rbtAccueil_Navigation.RedrawItem()
    End Sub

#End Region

#Region "DupliquerReporter"
    ''' <summary>
    ''' Every Reporter handler passes False as the second argument, and every Dupliquer handler
    ''' passes True. The third argument is a fixed count for the preset buttons (1 or 2 weeks, 24 or
    ''' 48 hours) and 0 for most others. Example: the 48h report button passes HEURE, False, 48.
    ''' </summary>
    Private Sub rbtEdition_Reporter_A_Plusieurs_heures_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A_Plusieurs_heures.Click
        Action_DupliquerReporter_Taches(eTypeReport.HEURE, False, 0)
    End Sub

    Private Sub rbtEdition_Reporter_A_Une_date_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A_Une_date.Click
        Action_DupliquerReporter_Taches(eTypeReport.DATE_AAAAMMJJ, False, 0)
    End Sub

    Private Sub rbtEdition_Reporter_A_Plusieurs_Jours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A_Plusieurs_Jours.Click
        Action_DupliquerReporter_Taches(eTypeReport.JOUR, False, 0)
    End Sub

    Private Sub rbtEdition_Reporter_A_Plusieurs_Semaines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A_Plusieurs_Semaines.Click
        Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, False, 0)
    End Sub

    ''' <summary>
    ''' Same arguments as the several-hours button, so both buttons produce the same call.
    ''' </summary>
    Private Sub rbtEdition_Reporter_A_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A.Click
        Action_DupliquerReporter_Taches(eTypeReport.HEURE, False, 0)
    End Sub

    Private Sub rbtEdition_Reporter_A_1_Sem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A_1_Sem.Click
        Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, False, 1)
    End Sub

    Private Sub rbtEdition_Reporter_A_2_Sem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A_2_Sem.Click
        Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, False, 2)
    End Sub

#End Region
    Private Sub rbtEdition_Reporter_A_24h_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A_24h.Click
        Action_DupliquerReporter_Taches(eTypeReport.HEURE, False, 24)
    End Sub
    Private Sub rbtEdition_Reporter_A_48h_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Reporter_A_48h.Click
        Action_DupliquerReporter_Taches(eTypeReport.HEURE, False, 48)
    End Sub

    Private Sub rbtEdition_Creer_Tache_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Creer_Tache.Click
        Me.Action_Node_Ajouter()
    End Sub

    Private Sub rbt_Statut_Importer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Statut_Importer.Click
        Me.Action_Importer_Nouveau_Elements(True, False)
    End Sub

#Region "Dupliquer rapide"
    ''' <summary>
    ''' The only handler that uses eTypeReport.AUCUN, passed with a count of 1.
    ''' </summary>
    Private Sub rbtEdition_Dupliquer_Endroit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_Endroit.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.AUCUN, True, 1)
    End Sub
    Private Sub rbtEdition_Dupliquer_24h00_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_24h00.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.HEURE, True, 24)
    End Sub
    Private Sub rbtEdition_Dupliquer_48h00_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_48h00.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.HEURE, True, 48)
    End Sub
    Private Sub rbtEdition_Dupliquer_1_Sem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_1_Sem.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, True, 1)
    End Sub
    Private Sub rbtEdition_Dupliquer_2_Sem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_2_Sem.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, True, 2)
    End Sub
    Private Sub rbtEdition_Dupliquer_Une_Date_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_Une_Date.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.DATE_AAAAMMJJ, True, 0)
    End Sub
    Private Sub rbtEdition_Dupliquer_Plusieurs_Heures_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_Plusieurs_Heures.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.HEURE, True, 0)
    End Sub
    Private Sub rbtEdition_Dupliquer_Plusieurs_Jours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_Plusieurs_Jours.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.JOUR, True, 0)
    End Sub
    Private Sub rbtEdition_Dupliquer_Plusieurs_Semaines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtEdition_Dupliquer_Plusieurs_Semaines.Click
        Me.Action_DupliquerReporter_Taches(eTypeReport.SEMAINE, True, 0)
    End Sub
#End Region
#Region "Actualiser"
    Private Sub rbtAffichage_Actualise_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAffichage_Actualise.Click
        MDI_Raffraichir_Affichage(True)
    End Sub

    ''' <summary>
    ''' Scrolling the wheel away from the user (positive Delta, usually 120 per notch) sends
    ''' ZOOM_ARRIERE. Negative and zero Delta send DEZOOM_AVANT. The wheel is ignored while no Gantt
    ''' form is open.
    ''' </summary>
    Private Sub frmMain_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If _frmGantt IsNot Nothing Then
            If e.Delta > 0 Then
                _frmGantt.Action_Aller(eNavigationXgantt.ZOOM_ARRIERE)
            Else
                _frmGantt.Action_Aller(eNavigationXgantt.DEZOOM_AVANT)
            End If
        End If
    End Sub
#End Region
#Region "Signaler une modif"
    Private Sub rbt_Statut_Signaler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Statut_Signaler.Click
        Me.Action_Signaler_Modification()
    End Sub
#End Region
#Region "Import"
    Private Sub rbt_Statut_Journal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_Statut_Journal.Click
        Me.Action_Visualiser_Journal_Import()
    End Sub

#End Region
#Region "APropos"
    Private Sub rbt_APropos_Utilisateur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_APropos_Utilisateur.Click
        Me.Action_Affiche_Options_Utilisateur()
    End Sub

    Private Sub rbt_APropos_Documentation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_APropos_Documentation.Click
        Me.Action_Affiche_Documentation()
    End Sub

    Private Sub rbt_APropos_APropos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_APropos_APropos.Click
        Me.Action_Affiche_Apropos()
    End Sub
    Private Sub rbt_APropos_Recherche_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbt_APropos_Recherche.Click
        Me.Action_Rechercher_Mise_A_Jour()
        System.GC.Collect()
    End Sub
    ''' <summary>
    ''' Dispose is called explicitly because a form shown with ShowDialog is hidden, not disposed,
    ''' when it closes. This dialog has no owner, unlike the machine picker, which passes Me.
    ''' </summary>
    Private Sub Action_Affiche_MiseAJour(ByVal w_Version As Version)
        Dim l_frm As frmMiseAJourDisponible = New frmMiseAJourDisponible(Me._oBag, Me._oPlanning)
        l_frm.Formulaire_Configurer(w_Version)
        l_frm.ShowDialog()
        l_frm.Dispose()
        l_frm = Nothing
    End Sub

#End Region

#Region "Calendriers"
    Private Sub rbtCalendriers_Ressources_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Action_Affiche_Calendriers_Ressource()
    End Sub
    Private Sub rbtCalendrier_Echelle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtCalendrier_Echelle.Click
        Me.Action_Affiche_Calendriers_Echelle()
    End Sub
    Private Sub rbtCalendriers_Detail_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Action_Affiche_Calendriers_Detail("")
    End Sub
    Private Sub rbtCalendriers_Feries_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Action_Affiche_Gestion_Jour_Feries()
    End Sub
    ''' <summary>
    ''' Closes the Divers drop-down before running the action, so the menu is not left open behind
    ''' the window that follows.
    ''' </summary>
    Private Sub rbtCalendriers_Lots_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtCalendriers_Lots.Click
        rbtCalendriers_Divers.CloseDropDown()
        Me.Action_Affiche_Calendriers_Lots()
    End Sub

    Private Sub rbtDonnees_Calendrier_Generale_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtCalendriers_Calendrier_Generale.Click
        Action_Affiche_Calendriers_Ressource()
    End Sub

    Private Sub rbtDonnees_Calendrier_Detail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtCalendriers_Calendrier_Detail.Click
        Action_Affiche_Calendriers_Detail("")
    End Sub

    Private Sub rbtCalendriers_JF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtCalendriers_JF.Click
        Action_Affiche_Gestion_Jour_Feries()
    End Sub
#End Region

#Region "ApplicationIdle"
    ''' <summary>
    ''' _blnIdle is True while the ApplicationIdle component reports the user idle, and False after
    ''' any activity.
    ''' </summary>
    Private Sub ApplicationIdle1_Activity(ByVal sender As Object, ByVal e As Winforms.Components.ApplicationIdleData.ActivityEventArgs) Handles ApplicationIdle1.Activity
        _blnIdle = False
    End Sub

    Private Sub ApplicationIdle1_Idle(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplicationIdle1.Idle
        _blnIdle = True
    End Sub

    ''' <summary>
    ''' Saves _blnIdle, restarts the component, then writes the saved value back, so the flag keeps
    ''' the state it had when the component stopped.
    ''' </summary>
    Private Sub ApplicationIdle1_Stopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplicationIdle1.Stopped
        Dim l_idle As Boolean = _blnIdle
        Me.ApplicationIdle1.Start()
        _blnIdle = l_idle
    End Sub

#End Region

#End Region

End Class

''' <summary>
''' Pairs a task identifier with that task's start date. The constructor takes the identifier as an
''' Integer but stores and exposes it as a String, so 42 becomes "42".
''' </summary>
Public Class ListElementsEvidence
    Private _ID_TACHE As String
    Private _DATE_DEBUT_TACHE As Date
    Public Sub New(ByVal ID_TACHE As Integer, ByVal DATE_DEBUT_TACHE As Date)
        _ID_TACHE = ID_TACHE
        _DATE_DEBUT_TACHE = DATE_DEBUT_TACHE
    End Sub
    Public Property ID_TACHE() As String
        Get
            Return _ID_TACHE
        End Get
        Set(ByVal value As String)
            _ID_TACHE = value
        End Set
    End Property

    Public Property DATE_DEBUT_TACHE() As Date
        Get
            Return _DATE_DEBUT_TACHE
        End Get
        Set(ByVal value As Date)
            _DATE_DEBUT_TACHE = value
        End Set
    End Property
End Class
