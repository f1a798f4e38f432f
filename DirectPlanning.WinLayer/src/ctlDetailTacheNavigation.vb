' Navigation bar for a task detail view: one button group steps through the task's routing (gamme)
' and another steps to the previous or next task on the same resource. SetGamme supplies the
' routing as a list of nodes and resets the current index to -1. Activer_Controles_Gamme later
' resolves that index from the management object and enables buttons from the node links. Button
' clicks and Alt+key shortcuts all go through Action_Se_Deplacer. It computes the target index and
' task id, raises Deplacement, and restores the old index if a handler cancels or no task is
' found. Localiser needs Bag and Planning set before it is called.
Imports DirectPlanning.AppLayer
Public Class ctlDetailTacheNavigation

    ''' <summary>
    ''' Task currently shown; every button update does nothing until its EstCharger is true.
    ''' </summary>
    Private _oClasseGestion As claAppGestionTache
    ''' <summary>
    ''' Routing nodes in order; Nothing means there is no routing (for example a resource planning),
    ''' so the panel is hidden and routing moves are ignored.
    ''' </summary>
    Private _oListeGamme As Generic.List(Of sNoeud)
    ''' <summary>
    ''' Index into _oListeGamme; -1 means not yet known and is resolved lazily by
    ''' Activer_Controles_Gamme.
    ''' </summary>
    Private _oIntPosition As Integer = -1
    Private _ToolTip As ToolTip
    Private _oBag As claBag
    Private _oPlanning As ClaAppPlanning

#Region " Classe Gestion de la tache en cours "
    Public Property ClasseGestion() As claAppGestionTache
        Get
            Return _oClasseGestion
        End Get
        Set(ByVal value As claAppGestionTache)
            _oClasseGestion = value
        End Set
    End Property
#End Region

#Region " Barre commune "
    Public Property Bag() As claBag
        Get
            Return _oBag
        End Get
        Set(ByVal value As claBag)
            _oBag = value
        End Set
    End Property

    Public Property Planning() As ClaAppPlanning
        Get
            Return _oPlanning
        End Get
        Set(ByVal value As ClaAppPlanning)
            _oPlanning = value
        End Set
    End Property

    Public ReadOnly Property Position() As Integer
        Get
            Return _oIntPosition
        End Get
    End Property

    ''' <summary>
    ''' Returns the id at the current index, or -1 when the list is missing or empty or the index is
    ''' out of range (count 3 with index 3 gives -1).
    ''' </summary>
    Public ReadOnly Property IDTache() As Long
        Get
            If _oListeGamme IsNot Nothing Then
                If _oListeGamme.Count > 0 Then
                    If _oIntPosition >= 0 AndAlso _oIntPosition < _oListeGamme.Count Then
                        Return _oListeGamme(_oIntPosition).lngIdentifiant
                    End If
                End If
            End If
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Call after ClasseGestion is set or reloaded; it does nothing while the task is not loaded.
    ''' </summary>
    Public Sub Actualise()
        If _oClasseGestion IsNot Nothing AndAlso _oClasseGestion.EstCharger Then
            Me.Activer_Controles_Gamme()
            Me.Activer_Controles_Ressource()
        End If
    End Sub

    Public Sub Localiser()
        ' A new ToolTip is created on each call, so calling this again replaces the previous tips
        ' for these buttons.
        _ToolTip = New ToolTip()
        _ToolTip.AutoPopDelay = 5000
        _ToolTip.InitialDelay = 1000
        _ToolTip.ReshowDelay = 500
        ' Affichage de l'info-bulle toujours activé (même inactif)
        _ToolTip.ShowAlways = True

        Me._ToolTip.SetToolTip(btn_Gam_Dernier, _oBag.Local.GetText(My.Resources.ID_RES, "_#2930", "Aller à la dernière tâche de la gamme"))
        Me._ToolTip.SetToolTip(btn_Gam_Precedent, _oBag.Local.GetText(My.Resources.ID_RES, "_#2931", "Aller à la tâche précédente de la gamme"))
        Me._ToolTip.SetToolTip(btn_Gam_Premier, _oBag.Local.GetText(My.Resources.ID_RES, "_#2932", "Aller à la première tâche de la gamme"))
        Me._ToolTip.SetToolTip(btn_Gam_Suivant, _oBag.Local.GetText(My.Resources.ID_RES, "_#2933", "Aller à la tâche suivante de la gamme"))

        Dim strMonCritere As String
        ' Machine plannings pass the fixed word "machine" for %1; other plannings read the
        ' resource label from the system registry settings.
        If _oPlanning.Type_Planning = eTypePlanning.Machine Then
            Me._ToolTip.SetToolTip(btn_Res_Precedent, _oBag.Local.GetText(My.Resources.ID_RES, "_#2934", "Aller à la tâche précédente de la %1", "machine"))
            Me._ToolTip.SetToolTip(btn_Res_Suivant, _oBag.Local.GetText(My.Resources.ID_RES, "_#2935", "Aller à la tâche suivante de la %1", "machine"))
        Else
            strMonCritere = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Planning, eCleSysRegistre_Ressource.Ressource)
            Me._ToolTip.SetToolTip(btn_Res_Precedent, _oBag.Local.GetText(My.Resources.ID_RES, "_#3236", "Aller à la tâche précédente de la ressource '%1'", strMonCritere))
            Me._ToolTip.SetToolTip(btn_Res_Suivant, _oBag.Local.GetText(My.Resources.ID_RES, "_#3237", "Aller à la tâche suivante de la ressource '%1'", strMonCritere))
        End If


    End Sub

    ''' <summary>
    ''' Enabling follows the node links rather than the list index: Precedent needs an incoming
    ''' node, and Premier needs at least two nodes before this one. With exactly one predecessor,
    ''' Premier would do the same as Precedent. Suivant and Dernier mirror this on the outgoing
    ''' side.
    ''' </summary>
    Public Sub Activer_Controles_Gamme()
        'Position suceptible de changer d'ou l'appel à chaque appel
        If _oIntPosition = -1 AndAlso _oClasseGestion IsNot Nothing AndAlso _oClasseGestion.EstCharger Then
            _oIntPosition = _oClasseGestion.Position_Sur_Gamme()
        End If
        If _oListeGamme IsNot Nothing AndAlso _oIntPosition >= 0 AndAlso _oIntPosition < _oListeGamme.Count Then
            Dim oNoeud As sNoeud = _oListeGamme.Item(_oIntPosition)
            If oNoeud.Entrant IsNot Nothing Then
                btn_Gam_Precedent.Enabled = True
                If oNoeud.Entrant.Entrant IsNot Nothing Then
                    btn_Gam_Premier.Enabled = True
                Else
                    btn_Gam_Premier.Enabled = False
                End If
            Else
                btn_Gam_Precedent.Enabled = False
                btn_Gam_Premier.Enabled = False
            End If
            If oNoeud.Sortant IsNot Nothing Then
                btn_Gam_Suivant.Enabled = True
                If oNoeud.Sortant.Sortant IsNot Nothing Then
                    btn_Gam_Dernier.Enabled = True
                Else
                    btn_Gam_Dernier.Enabled = False
                End If
            Else
                btn_Gam_Suivant.Enabled = False
                btn_Gam_Dernier.Enabled = False
            End If
        Else
            btn_Gam_Precedent.Enabled = False
            btn_Gam_Premier.Enabled = False
            btn_Gam_Suivant.Enabled = False
            btn_Gam_Dernier.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each resource button is enabled only if the management object returns a loaded previous or
    ''' next task; if the current task is not loaded, both buttons keep their current state.
    ''' </summary>
    Public Sub Activer_Controles_Ressource()
        If _oClasseGestion IsNot Nothing AndAlso _oClasseGestion.EstCharger Then

            Dim oTachePrecedente As claAppGestionTache = _oClasseGestion.GetTachePrecedente
            Dim oTacheSuivante As claAppGestionTache = _oClasseGestion.GetTacheSuivante

            If oTachePrecedente IsNot Nothing AndAlso oTachePrecedente.EstCharger Then
                btn_Res_Precedent.Enabled = True
            Else
                btn_Res_Precedent.Enabled = False
            End If

            If oTacheSuivante IsNot Nothing AndAlso oTacheSuivante.EstCharger Then
                btn_Res_Suivant.Enabled = True
            Else
                btn_Res_Suivant.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The panel can only be shown when a routing list has been supplied.
    ''' </summary>
    Public Sub Afficher_Controles_Gamme(ByVal p_Afficher As Boolean)
        If _oListeGamme IsNot Nothing Then
            pnl_Gamme.Visible = p_Afficher
        Else
            pnl_Gamme.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Handlers receive the event data and veto the move by setting its _eCancel field to True.
    ''' </summary>
    Public Event Deplacement(ByRef sender As Object, ByRef e As DeplacementEventArgs)
#End Region

#Region " Déplacement "
    ''' <summary>
    ''' The index is changed first, then the task id is resolved and the event is raised. If the
    ''' move is refused, the saved index is put back, so the control never keeps an index that did
    ''' not lead to a task.
    ''' </summary>
    Private Sub Action_Se_Deplacer(ByVal p_Type As eDeplacementType, ByVal p_Destination As eDeplacementDestination)
 
        Dim lngIdTache As Long
        Dim blnCancel As Boolean = False

        ' Sauvegarde de la position dans la gamme - pour annuler épventuellement l'opération
        Dim intPositionPrec As Integer = _oIntPosition

        ' Vérifie si la liste est absente pour un déplacement dans la gamme
        If _oListeGamme Is Nothing AndAlso p_Type = eDeplacementType.Gamme Then
            Exit Sub ' sortie (ex: planning ressource)
        End If

        ' Selon le type de destination, incrémente ou décremente
        Select Case p_Destination
            Case eDeplacementDestination.Premier
                _oIntPosition = 0
            Case eDeplacementDestination.Precedent
                _oIntPosition -= 1
            Case eDeplacementDestination.Suivant
                _oIntPosition += 1
            Case eDeplacementDestination.Dernier
                _oIntPosition = _oListeGamme.Count - 1
            Case Else
                ' no traitement
        End Select

        ' Selon le type de déplacement
        Select Case p_Type
            Case eDeplacementType.Gamme
                ' Récuperation de l'identifiant dans la gamme
                If _oIntPosition >= 0 AndAlso _oListeGamme.Count > _oIntPosition Then
                    lngIdTache = _oListeGamme(_oIntPosition).lngIdentifiant
                Else
                    lngIdTache = -1
                End If
            Case eDeplacementType.Ressource
                Select Case p_Destination
                    Case eDeplacementDestination.Precedent
                        ' With no management object the id is -1, which cancels the move below.
                        lngIdTache = If(_oClasseGestion IsNot Nothing, _oClasseGestion.Identifiant_Tache_Precedente, -1)
                    Case eDeplacementDestination.Suivant
                        lngIdTache = If(_oClasseGestion IsNot Nothing, _oClasseGestion.Identifiant_Tache_Suivante, -1)
                End Select
        End Select

        ' Si l'identifant est correct - Génération de l'événement déplacement
        If lngIdTache <> -1 Then
            Dim l_oArgs As New DeplacementEventArgs(p_Type, p_Destination, lngIdTache, blnCancel)
            RaiseEvent Deplacement(Me, l_oArgs)
            ' Un gestionnaire peut annuler le déplacement par l'argument
            blnCancel = l_oArgs._eCancel
        Else
            blnCancel = True
        End If

        ' Si l'utilisateur a annuler ou si la tache est inexistante
        If blnCancel Then
            _oIntPosition = intPositionPrec
        End If

    End Sub
#End Region

#Region " Event Gammes ( N° 1 -> 1° Tache ...) "
    Private Sub btn_Gam_Premier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Gam_Premier.Click
        Action_Se_Deplacer(eDeplacementType.Gamme, eDeplacementDestination.Premier)
    End Sub

    Private Sub btn_Gam_Precedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Gam_Precedent.Click
        Action_Se_Deplacer(eDeplacementType.Gamme, eDeplacementDestination.Precedent)
    End Sub

    Private Sub btn_Gam_Suivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Gam_Suivant.Click
        Action_Se_Deplacer(eDeplacementType.Gamme, eDeplacementDestination.Suivant)
    End Sub

    Private Sub btn_Gam_Dernier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Gam_Dernier.Click
        Action_Se_Deplacer(eDeplacementType.Gamme, eDeplacementDestination.Dernier)
    End Sub
#End Region

#Region " Event Resources ( N° 1 -> Cycle N -1 / N + 1 ) "
    Private Sub btn_Res_Precedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Res_Precedent.Click
        Action_Se_Deplacer(eDeplacementType.Ressource, eDeplacementDestination.Precedent)
    End Sub

    Private Sub btn_Res_Suivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Res_Suivant.Click
        Action_Se_Deplacer(eDeplacementType.Ressource, eDeplacementDestination.Suivant)
    End Sub

    ''' <summary>
    ''' Lets a host form forward its key events so the shortcuts work even when this control does
    ''' not have focus.
    ''' </summary>
    Public Sub myKeyUp(ByVal e As KeyEventArgs)
        Me.OnKeyUp(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        ' Alt+Up/Down move along the resource, Alt+PageUp/PageDown jump to the first or last
        ' routing task, and Alt+Left/Right step through the routing. Shortcuts ignore the buttons'
        ' Enabled state; invalid moves are caught in Action_Se_Deplacer by the -1 id and rolled
        ' back.
        If e.Alt Then
            Select Case e.KeyCode
                Case Keys.Up '->Res Prec
                    Action_Se_Deplacer(eDeplacementType.Ressource, eDeplacementDestination.Precedent)
                Case Keys.Down '->Res Suiv
                    Action_Se_Deplacer(eDeplacementType.Ressource, eDeplacementDestination.Suivant)
                Case Keys.Prior '->Gam Premier
                    Action_Se_Deplacer(eDeplacementType.Gamme, eDeplacementDestination.Premier)
                Case Keys.Next '->Gam Dernier
                    Action_Se_Deplacer(eDeplacementType.Gamme, eDeplacementDestination.Dernier)
                Case Keys.Left '->Gam Prec
                    Action_Se_Deplacer(eDeplacementType.Gamme, eDeplacementDestination.Precedent)
                Case Keys.Right '->Gam Suiv
                    Action_Se_Deplacer(eDeplacementType.Gamme, eDeplacementDestination.Suivant)
            End Select
        End If
    End Sub


#End Region

#Region " Gestion de la gamme "
    ''' <summary>
    ''' Replaces the routing and resets the index to -1 so the next Activer_Controles_Gamme asks the
    ''' management object for the current position; passing Nothing turns routing navigation off.
    ''' </summary>
    Public Sub SetGamme(ByVal p_List As Generic.List(Of sNoeud))
        _oListeGamme = p_List
        _oIntPosition = -1
    End Sub
#End Region


End Class
