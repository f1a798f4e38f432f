' Stand-in for the data objects of the outside Gantt component (NETRONIC.XGantt): nodes, links,
' groups and their collections, written from the program's callers only. A node or a link is a
' record of data fields; field 0 is its identifier.

#Region "Enregistrement"

''' <summary>
''' Enregistrement de champs d'un noeud ou d'un lien : le champ 0 est son identifiant.
''' </summary>
Public MustInherit Class VcEnregistrement

    Friend Gantt As VcGantt
    Friend Champs As Object()
    Friend Supprime As Boolean

    Protected Sub New(ByVal p_oGantt As VcGantt, ByVal p_tabChamps As Object())
        Gantt = p_oGantt
        Champs = p_tabChamps
    End Sub

    ''' <summary>
    ''' Champ de données ; un champ jamais écrit vaut Nothing.
    ''' </summary>
    Default Public Property DataField(ByVal p_intIndex As Integer) As Object
        Get
            If p_intIndex < 0 OrElse p_intIndex >= Champs.Length Then Return Nothing
            Return Champs(p_intIndex)
        End Get
        Set(ByVal value As Object)
            If p_intIndex >= Champs.Length Then ReDim Preserve Champs(p_intIndex)
            Dim strAncienID As String = ID
            Champs(p_intIndex) = value
            If p_intIndex = 0 AndAlso Gantt IsNot Nothing AndAlso Not Supprime Then f_Changer_ID(strAncienID)
        End Set
    End Property

    ''' <summary>
    ''' L'identifiant a changé : le diagramme le range sous le nouveau.
    ''' </summary>
    Protected MustOverride Sub f_Changer_ID(ByVal p_strAncienID As String)

    Public ReadOnly Property ID() As String
        Get
            Return VcGantt.Texte(DataField(0))
        End Get
    End Property

    ''' <summary>
    ''' Les champs séparés par des points-virgules ; Nothing une fois supprimé.
    ''' </summary>
    Public ReadOnly Property AllData() As String
        Get
            If Supprime Then Return Nothing
            Return String.Join(";", Champs.Select(Function(o) VcGantt.Texte(o)))
        End Get
    End Property

    ''' <summary>
    ''' L'enregistrement ; Nothing une fois supprimé.
    ''' </summary>
    Public ReadOnly Property DataRecord() As Object
        Get
            If Supprime Then Return Nothing
            Return Champs
        End Get
    End Property

End Class

#End Region

#Region "Noeud"

''' <summary>
''' Noeud (tâche) : un enregistrement de champs, le champ 0 est son identifiant.
''' </summary>
Public Class VcNode
    Inherits VcEnregistrement

    Friend Groupe As VcGroup
    Private _blnMarque As Boolean
    Private _eDeplacement As VcNodeMoveMode = VcNodeMoveMode.vcMoveModeFree

    Friend Sub New(ByVal p_oGantt As VcGantt, ByVal p_tabChamps As Object())
        MyBase.New(p_oGantt, p_tabChamps)
    End Sub

    Protected Overrides Sub f_Changer_ID(ByVal p_strAncienID As String)
        Gantt.Noeud_Changer_ID(Me, p_strAncienID)
    End Sub

#Region "État"

    Public Property Marked() As Boolean
        Get
            Return _blnMarque
        End Get
        Set(ByVal value As Boolean)
            If _blnMarque = value Then Return
            _blnMarque = value
            If Gantt IsNot Nothing Then Gantt.Rafraichir(False)
        End Set
    End Property

    Public Property MoveMode() As VcNodeMoveMode
        Get
            Return _eDeplacement
        End Get
        Set(ByVal value As VcNodeMoveMode)
            _eDeplacement = value
        End Set
    End Property

    ''' <summary>
    ''' Groupe (du dernier niveau) qui contient le noeud.
    ''' </summary>
    Public ReadOnly Property SuperGroup() As VcGroup
        Get
            If Gantt IsNot Nothing AndAlso Not Supprime Then Gantt.Regrouper()
            Return Groupe
        End Get
    End Property

    Public ReadOnly Property IncomingLinks() As VcLinkCollection
        Get
            If Gantt Is Nothing Then Return New VcLinkCollection(New List(Of VcLink))
            Return New VcLinkCollection(Gantt.Liens.Where(Function(l) l.SuccessorNode Is Me).ToList())
        End Get
    End Property

    Public ReadOnly Property OutgoingLinks() As VcLinkCollection
        Get
            If Gantt Is Nothing Then Return New VcLinkCollection(New List(Of VcLink))
            Return New VcLinkCollection(Gantt.Liens.Where(Function(l) l.PredecessorNode Is Me).ToList())
        End Get
    End Property

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Prend en compte les champs modifiés : groupe, position, dessin.
    ''' </summary>
    Public Sub Update()
        If Gantt IsNot Nothing AndAlso Not Supprime Then Gantt.Noeud_Mettre_A_Jour(Me)
    End Sub

    ''' <summary>
    ''' Retire le noeud et ses liens du diagramme.
    ''' </summary>
    Public Sub Delete()
        If Gantt IsNot Nothing AndAlso Not Supprime Then Gantt.Noeud_Supprimer(Me)
    End Sub

    ''' <summary>
    ''' Position d'un coin du noeud (le bas gauche ou le haut droit de sa barre principale), en
    ''' pixels depuis le bord gauche et le haut de la zone du diagramme.
    ''' </summary>
    Public Sub GetPositionInView(ByVal p_eRefVue As VcViewReferencePoint, ByVal p_eRefNoeud As VcNodeReferencePoint, ByRef p_intX As Integer, ByRef p_intY As Integer)
        If Gantt Is Nothing Then Return
        Dim oRect As Rectangle = Gantt.Rectangle_Noeud(Me)
        Dim oDiagramme As Rectangle = Gantt.Zone_Diagramme()
        If p_eRefNoeud = VcNodeReferencePoint.TopRight Then
            p_intX = oRect.Right - oDiagramme.Left
            p_intY = oRect.Top - oDiagramme.Top
        Else
            p_intX = oRect.Left - oDiagramme.Left
            p_intY = oRect.Bottom - oDiagramme.Top
        End If
    End Sub

    ''' <summary>
    ''' Copie détachée (l'état d'avant une modification).
    ''' </summary>
    Friend Function Copie() As VcNode
        Dim o As New VcNode(Nothing, DirectCast(Champs.Clone(), Object()))
        o._blnMarque = _blnMarque
        o._eDeplacement = _eDeplacement
        o.Groupe = Groupe
        Return o
    End Function

#End Region

End Class

''' <summary>
''' Noeuds du diagramme : SelectNodes choisit ceux que Count, FirstNode et For Each parcourent.
''' </summary>
Public Class VcNodeCollection
    Implements IEnumerable

    Private ReadOnly _oGantt As VcGantt
    Private _eSelection As VcSelectionType = VcSelectionType.vcAll

    Friend Sub New(ByVal p_oGantt As VcGantt)
        _oGantt = p_oGantt
    End Sub

    ''' <summary>
    ''' Choisit les noeuds parcourus et rend leur nombre.
    ''' </summary>
    Public Function SelectNodes(Optional ByVal p_eType As VcSelectionType = VcSelectionType.vcAll) As Integer
        _eSelection = p_eType
        Return Count
    End Function

    Public Function SelectNodes(ByVal p_eType As VgSelectType) As Integer
        Return SelectNodes(CType(p_eType, VcSelectionType))
    End Function

    Private Function f_Selection() As List(Of VcNode)
        Select Case _eSelection
            Case VcSelectionType.vcMarked
                Return _oGantt.Noeuds.Where(Function(n) n.Marked).ToList()
            Case VcSelectionType.vcAllVisible
                Return _oGantt.Noeuds.Where(Function(n) _oGantt.Noeud_Visible(n)).ToList()
            Case VcSelectionType.vcAllInFilter
                Return _oGantt.Noeuds.Where(Function(n) _oGantt.Noeud_Dans_Filtre(n)).ToList()
            Case Else
                Return _oGantt.Noeuds.ToList()
        End Select
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return f_Selection().Count
        End Get
    End Property

    Public ReadOnly Property FirstNode() As VcNode
        Get
            Return f_Selection().FirstOrDefault()
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return f_Selection().GetEnumerator()
    End Function

End Class

#End Region

#Region "Lien"

''' <summary>
''' Lien entre deux noeuds : champ 0 son identifiant, champs 1 et 2 ceux des noeuds prédécesseur
''' et successeur ; il n'est dessiné que si son champ 5 vaut 1.
''' </summary>
Public Class VcLink
    Inherits VcEnregistrement

    Private ReadOnly _oPredecesseur As VcNode
    Private ReadOnly _oSuccesseur As VcNode

    Friend Sub New(ByVal p_oGantt As VcGantt, ByVal p_tabChamps As Object(), ByVal p_oPredecesseur As VcNode, ByVal p_oSuccesseur As VcNode)
        MyBase.New(p_oGantt, p_tabChamps)
        _oPredecesseur = p_oPredecesseur
        _oSuccesseur = p_oSuccesseur
    End Sub

    Protected Overrides Sub f_Changer_ID(ByVal p_strAncienID As String)
        Gantt.Lien_Changer_ID(Me, p_strAncienID)
    End Sub

    Public ReadOnly Property PredecessorNode() As VcNode
        Get
            Return _oPredecesseur
        End Get
    End Property

    Public ReadOnly Property SuccessorNode() As VcNode
        Get
            Return _oSuccesseur
        End Get
    End Property

    Public Sub Update()
        If Gantt IsNot Nothing AndAlso Not Supprime Then Gantt.Rafraichir(False)
    End Sub

    Public Sub Delete()
        If Gantt IsNot Nothing AndAlso Not Supprime Then Gantt.Lien_Supprimer(Me)
    End Sub

    ''' <summary>
    ''' Dessiné : le champ 5 vaut 1.
    ''' </summary>
    Friend ReadOnly Property Visible() As Boolean
        Get
            Return VcGantt.Texte(DataField(VcGantt.CHAMP_LIEN_VISIBLE)).Trim() = "1"
        End Get
    End Property

End Class

''' <summary>
''' Liste de liens (liens d'un noeud, liens sous le pointeur, liens du diagramme).
''' </summary>
Public Class VcLinkCollection
    Implements IEnumerable

    Private ReadOnly _lstLiens As List(Of VcLink)

    Friend Sub New(ByVal p_lstLiens As List(Of VcLink))
        _lstLiens = p_lstLiens
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _lstLiens.Count
        End Get
    End Property

    Public ReadOnly Property FirstLink() As VcLink
        Get
            Return _lstLiens.FirstOrDefault()
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _lstLiens.ToList().GetEnumerator()
    End Function

End Class

#End Region

#Region "Groupe"

''' <summary>
''' Groupe de noeuds : même valeur du champ de regroupement de son niveau (0 : premier niveau,
''' 1 : sous-groupe).
''' </summary>
Public Class VcGroup

    Friend ReadOnly Gantt As VcGantt
    Private ReadOnly _strNom As String
    Private ReadOnly _intNiveau As Integer
    Private ReadOnly _oParent As VcGroup
    Friend ReadOnly SousGroupes As New List(Of VcGroup)
    Friend ReadOnly NoeudsDuGroupe As New List(Of VcNode)
    Private _blnReplie As Boolean
    Private _blnVisible As Boolean = True
    Private _blnOptimise As Boolean = True

    Friend Sub New(ByVal p_oGantt As VcGantt, ByVal p_strNom As String, ByVal p_intNiveau As Integer, ByVal p_oParent As VcGroup)
        Gantt = p_oGantt
        _strNom = p_strNom
        _intNiveau = p_intNiveau
        _oParent = p_oParent
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _strNom
        End Get
    End Property

    Public ReadOnly Property ID() As String
        Get
            Return _strNom
        End Get
    End Property

    Public ReadOnly Property GroupingLevel() As Integer
        Get
            Return _intNiveau
        End Get
    End Property

    Public ReadOnly Property SuperGroup() As VcGroup
        Get
            Return _oParent
        End Get
    End Property

    Public ReadOnly Property SubGroups() As VcGroupCollection
        Get
            Return New VcGroupCollection(SousGroupes)
        End Get
    End Property

    ''' <summary>
    ''' Replié : le groupe tient sur une ligne, ses noeuds y sont projetés.
    ''' </summary>
    Public Property Collapsed() As Boolean
        Get
            Return _blnReplie
        End Get
        Set(ByVal value As Boolean)
            _blnReplie = value
            Gantt.Rafraichir(True)
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return _blnVisible
        End Get
        Set(ByVal value As Boolean)
            _blnVisible = value
            Gantt.Rafraichir(True)
        End Set
    End Property

    ''' <summary>
    ''' Optimisé : les noeuds qui ne se chevauchent pas partagent une ligne.
    ''' </summary>
    Public Property NodesOptimized() As Boolean
        Get
            Return _blnOptimise
        End Get
        Set(ByVal value As Boolean)
            _blnOptimise = value
            Gantt.Rafraichir(True)
        End Set
    End Property

    ''' <summary>
    ''' Reprend l'état replié et optimisé du groupe de même clé d'avant un regroupement.
    ''' </summary>
    Friend Sub Reprendre(ByVal p_oAncien As VcGroup)
        _blnReplie = p_oAncien._blnReplie
        _blnOptimise = p_oAncien._blnOptimise
    End Sub

    ''' <summary>
    ''' Marqué : un de ses noeuds l'est.
    ''' </summary>
    Friend ReadOnly Property Marque() As Boolean
        Get
            Return NoeudsDuGroupe.Any(Function(n) n.Marked) OrElse SousGroupes.Any(Function(g) g.Marque)
        End Get
    End Property

End Class

''' <summary>
''' Liste de groupes : SelectGroups choisit ceux que For Each parcourt.
''' </summary>
Public Class VcGroupCollection
    Implements IEnumerable

    Private ReadOnly _lstGroupes As List(Of VcGroup)
    Private _eSelection As VcGroupSelectionType = VcGroupSelectionType.vcGroupSelectionAll

    Friend Sub New(ByVal p_lstGroupes As List(Of VcGroup))
        _lstGroupes = p_lstGroupes
    End Sub

    ''' <summary>
    ''' Choisit les groupes parcourus (tous, ou ceux qui ont un noeud marqué, sous-groupes
    ''' compris) et rend leur nombre.
    ''' </summary>
    Public Function SelectGroups(ByVal p_eType As VcGroupSelectionType) As Integer
        _eSelection = p_eType
        Return f_Selection().Count
    End Function

    Private Function f_Selection() As List(Of VcGroup)
        If _eSelection = VcGroupSelectionType.vcGroupSelectionMarked Then
            Dim lst As New List(Of VcGroup)
            For Each oGroupe As VcGroup In _lstGroupes
                If oGroupe.Marque Then lst.Add(oGroupe)
                lst.AddRange(oGroupe.SousGroupes.Where(Function(g) g.Marque))
            Next
            Return lst
        End If
        Return _lstGroupes.ToList()
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return f_Selection().GetEnumerator()
    End Function

End Class

#End Region
