' Tears down and sets up a Gantt form built around a NETRONIC VcGantt control. Dispose undoes the
' form's wiring: it detaches the gantt and marker-menu event handlers, empties and drops the node
' and task collections, disposes the helper objects it holds, and then disposes the gantt control
' before handing off to the base form. Formulaire_Grouper_Controles fills the ten-slot marker menu
' array, and Dispose relies on the same index order when it removes each Click handler.
' Formulaire_Configurer runs the base setup, then adjusts tooltip timing and hides the gantt. The
' Gantt property hands the control to outside code.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppData

Imports NETRONIC.XGantt

Partial Public Class frmGanttIndus
    Inherits frmGantt

#Region " Code généré par le Concepteur Windows Form "

#End Region

#Region "Evenements"

#End Region

#Region "Windows Constructor/Destructor"

    ''' <summary>
    ''' Declared Overloads rather than Overrides, so it hides a base Dispose() with the same
    ''' signature instead of overriding it. This teardown therefore runs only when Dispose is called
    ''' through a frmGanttIndus reference. _oAppTache and obj_gantt are used without null checks and
    ''' are set to Nothing here, so the method expects a single call on a fully built form.
    ''' </summary>
    Public Overloads Sub Dispose()
        RemoveHandler obj_gantt.VcTextEntrySupplying, AddressOf obj_gantt_VcTextEntrySupplying

        ' Turning AllowDrop off stops the control taking drops while its handlers and data are
        ' being removed.
        Me.obj_gantt.AllowDrop = False
        'L'utilisation de ces deux objets placés en variables globales sont protégé par Semaphore
        'Donc dans la boucle, n'est accessible en lecture ou en ecriture que par un seul Thread
        '(l'utiliser au dehors de la protection du Semaphore, déclenche des exceptions car ils sont utilisés par d'autres Thread, en ce moment précis
        'L'affecter a Nothing, c'est modifié donc déclenche également, des exceptions

        _CalendrierEchelle = Nothing
        ' The warning form belongs to this form, so it is disposed as well as released. The null
        ' check allows for it never having been created.
        If Not _frmAvert Is Nothing Then
            _frmAvert.Dispose()
            _frmAvert = Nothing
        End If
        ' On ne supprime pas les objets Nodes, elles existent forcément ailleurs
        Me._NodeColMarked = Nothing
        Me._frmMain = Nothing
        Me._NodeCurr = Nothing
        ' Clear empties the collection object itself, so any other reference to the same
        ' collection also sees it empty, not only this field.
        If Not Me._NodeOrder Is Nothing Then
            Me._NodeOrder.Clear()
            Me._NodeOrder = Nothing
        End If
        ' Each slot N-1 holds Pop_Tache_Marqueur_N, as set by Formulaire_Grouper_Controles. For
        ' example, slot 4 is Pop_Tache_Marqueur_5, so its Click handler is
        ' Pop_Tache_Marqueur_5_Click. The array must have at least ten slots, or these index reads
        ' throw.
        If Not Me._tab_pop_Tache_Marqueur Is Nothing Then

            If Not Me._tab_pop_Tache_Marqueur(0) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(0).Click, AddressOf Pop_Tache_Marqueur_1_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(1) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(1).Click, AddressOf Pop_Tache_Marqueur_2_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(2) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(2).Click, AddressOf Pop_Tache_Marqueur_3_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(3) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(3).Click, AddressOf Pop_Tache_Marqueur_4_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(4) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(4).Click, AddressOf Pop_Tache_Marqueur_5_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(5) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(5).Click, AddressOf Pop_Tache_Marqueur_6_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(6) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(6).Click, AddressOf Pop_Tache_Marqueur_7_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(7) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(7).Click, AddressOf Pop_Tache_Marqueur_8_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(8) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(8).Click, AddressOf Pop_Tache_Marqueur_9_Click
            End If

            If Not Me._tab_pop_Tache_Marqueur(9) Is Nothing Then
                RemoveHandler Me._tab_pop_Tache_Marqueur(9).Click, AddressOf Pop_Tache_Marqueur_10_Click
            End If

            ' Clearing the slots before dropping the array means the menu items can no longer be
            ' reached through it, even by another holder of the same array.
            Array.Clear(Me._tab_pop_Tache_Marqueur, 0, Me._tab_pop_Tache_Marqueur.Length)

            Me._tab_pop_Tache_Marqueur = Nothing
        End If

        If Not _TabNodeModifier Is Nothing Then
            _TabNodeModifier.Clear()
            _TabNodeModifier = Nothing
        End If

        If Not _tabTacheAjoutee Is Nothing Then
            _tabTacheAjoutee.Clear()
            _tabTacheAjoutee = Nothing
        End If
        _TacheCurr = Nothing
        If Not _ToolTip Is Nothing Then
            _ToolTip.Dispose()
            _ToolTip = Nothing
        End If

        RemoveHandler Me.obj_gantt.Click, AddressOf Me.obj_gantt_Click
        RemoveHandler Me.obj_gantt.KeyDown, AddressOf Me.obj_gantt_KeyDown
        RemoveHandler Me.obj_gantt.MouseWheel, AddressOf OnMouseWheel

        RemoveHandler Me.obj_gantt.VcDateLineModifying, AddressOf Me.obj_gantt_VcDateLineModifying
        RemoveHandler Me.obj_gantt.VcDateLineRightClicking, AddressOf Me.obj_Gantt_VcDateLineRightClicking
        RemoveHandler Me.obj_gantt.VcDiagramHorizontalScrolling, AddressOf Me.obj_gantt_VcDiagramHorizontalScrolling
        RemoveHandler Me.obj_gantt.VcDiagramLeftClicking, AddressOf Me.obj_Gantt_VcDiagramLeftClicking
        RemoveHandler Me.obj_gantt.VcDiagramLeftDoubleClicking, AddressOf Me.obj_gantt_VcDiagramLeftDoubleClicking
        RemoveHandler Me.obj_gantt.VcDiagramRightClicking, AddressOf Me.obj_Gantt_VcDiagramRightClicking
        RemoveHandler Me.obj_gantt.VcLinkCreated, AddressOf Me.obj_gantt_VcLinkCreated
        RemoveHandler Me.obj_gantt.VcLinkCreating, AddressOf Me.obj_gantt_VcLinkCreating
        RemoveHandler Me.obj_gantt.VcLinkDeleted, AddressOf Me.obj_gantt_VcLinkDeleted
        RemoveHandler Me.obj_gantt.VcLinkDeleting, AddressOf Me.obj_gantt_VcLinkDeleting
        RemoveHandler Me.obj_gantt.VcNodeCreated, AddressOf Me.obj_gantt_VcNodeCreated
        RemoveHandler Me.obj_gantt.VcNodeCreating, AddressOf Me.obj_gantt_VcNodeCreating
        RemoveHandler Me.obj_gantt.VcNodeDeleting, AddressOf Me.obj_gantt_VcNodeDeleting
        RemoveHandler Me.obj_gantt.VcNodeLeftClicking, AddressOf Me.obj_gantt_VcNodeLeftClicking
        RemoveHandler Me.obj_gantt.VcNodeLeftDoubleClicking, AddressOf Me.obj_Gantt_VcNodeLeftDoubleClicking
        RemoveHandler Me.obj_gantt.VcNodeModifiedEx, AddressOf Me.obj_gantt_VcNodeModifiedEx
        RemoveHandler Me.obj_gantt.VcNodeModifying, AddressOf Me.obj_gantt_VcNodeModifying
        RemoveHandler Me.obj_gantt.VcNodeRightClicking, AddressOf Me.obj_Gantt_VcNodeRightClicking
        RemoveHandler Me.obj_gantt.VcNodesMarked, AddressOf Me.obj_gantt_VcNodesMarked
        RemoveHandler Me.obj_gantt.VcNumericScaleLeftDoubleClicking, AddressOf Me.obj_gantt_VcNumericScaleLeftDoubleClicking
        RemoveHandler Me.obj_gantt.VcTextEntrySupplying, AddressOf Me.obj_gantt_VcTextEntrySupplying
        RemoveHandler Me.obj_gantt.VcTimeScaleLeftDoubleClicking, AddressOf Me.obj_Gantt_VcTimeScaleLeftDoubleClicking
        RemoveHandler Me.obj_gantt.VcToolTipTextSupplying, AddressOf Me.obj_gantt_VcToolTipTextSupplying
        RemoveHandler Me.obj_gantt.VcViewComponentsSizeModified, AddressOf Me.obj_gantt_VcViewComponentsSizeModified
        RemoveHandler Me.obj_gantt.VcTimeScaleSectionRescaling, AddressOf Me.obj_gantt_VcTimeScaleSectionRescaling
        RemoveHandler Me.obj_gantt.VcTimeScaleRightClicking, AddressOf Me.obj_Gantt_VcTimeScaleRightClicking
        RemoveHandler Me.obj_gantt.VcTimeScaleSectionRescaling, AddressOf Me.obj_gantt_VcTimeScaleSectionRescaling
        RemoveHandler Me.obj_gantt.VcGroupLeftDoubleClicking, AddressOf Me.obj_gantt_VcGroupLeftDoubleClicking
        RemoveHandler Me.obj_gantt.VcGroupRightClicking, AddressOf Me.obj_Gantt_VcGroupRightClicking
        RemoveHandler Me.obj_gantt.VcLinksLeftDoubleClicking, AddressOf Me.obj_Gantt_VcLinksLeftDoubleClicking
        RemoveHandler Me.obj_gantt.VcLinksRightClicking, AddressOf Me.obj_Gantt_VcLinksRightClicking
        RemoveHandler Me.obj_gantt.VcErrorOccuring, AddressOf Me.obj_gantt_VcErrorOccuring

        ' _oAppTache is disposed after all gantt events are detached, so no late event handler can
        ' run against a disposed object.
        Me._oAppTache.Dispose()
        Me._oAppTache = Nothing

        Me.pic_bidon.Dispose()
        Me.pic_logo.Dispose()
        ' The gantt is disposed only after all the fields above are released. Setting it to
        ' Nothing means the Gantt property returns Nothing from now on.
        Me.obj_gantt.Dispose()
        Me.obj_gantt = Nothing

        ' The base teardown runs last, after this form has released its own references and
        ' handlers.
        MyBase.Dispose()
    End Sub

#End Region

#Region "Méthodes Privées"
    ''' <summary>
    ''' Groups the ten marker menu items into an array so they can be handled by index. The array
    ''' must already exist with at least ten slots before this is called. Dispose depends on this
    ''' exact slot order to unhook the matching Click handlers.
    ''' </summary>
    Private Sub Formulaire_Grouper_Controles()
        Me._tab_pop_Tache_Marqueur(0) = Me.Pop_Tache_Marqueur_1
        Me._tab_pop_Tache_Marqueur(1) = Me.Pop_Tache_Marqueur_2
        Me._tab_pop_Tache_Marqueur(2) = Me.Pop_Tache_Marqueur_3
        Me._tab_pop_Tache_Marqueur(3) = Me.Pop_Tache_Marqueur_4
        Me._tab_pop_Tache_Marqueur(4) = Me.Pop_Tache_Marqueur_5
        Me._tab_pop_Tache_Marqueur(5) = Me.Pop_Tache_Marqueur_6
        Me._tab_pop_Tache_Marqueur(6) = Me.Pop_Tache_Marqueur_7
        Me._tab_pop_Tache_Marqueur(7) = Me.Pop_Tache_Marqueur_8
        Me._tab_pop_Tache_Marqueur(8) = Me.Pop_Tache_Marqueur_9
        Me._tab_pop_Tache_Marqueur(9) = Me.Pop_Tache_Marqueur_10

    End Sub
#End Region

#Region "Méthodes Publiques"

    ''' <summary>
    ''' The base configuration runs first, then this form's own settings are applied on top of it.
    ''' The result of the base call is ignored.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer() As Boolean
        MyBase.Formulaire_Configurer()

        ' 32000 is passed unchanged to the control's ToolTipDuration.
        Me.obj_gantt.ToolTipDuration = 32000

        ' The gantt starts hidden, so some other code must make it visible once it is ready.
        Me.obj_gantt.Visible = False

        ' Always reports success, whatever the base configuration did.
        Return True
    End Function

#End Region

#Region "Configuration de la Vue"

#End Region

#Region "Controle DiagramBox"
    'Gestion des menus + dialogue sur l'ihm

#End Region

#Region "Proprietes"

    ''' <summary>
    ''' Gives direct access to the form's VcGantt control. It returns Nothing after Dispose has run.
    ''' </summary>
    Public ReadOnly Property Gantt() As VcGantt
        Get
            Return obj_gantt
        End Get
    End Property

#End Region

End Class
