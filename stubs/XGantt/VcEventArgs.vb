' Stand-in for the event arguments of the outside Gantt component (NETRONIC.XGantt), written from
' the program's callers only. ReturnStatus starts at vcReturnStatusDefault; a handler that sets
' vcReturnStatusFailure refuses the action the event announces.

#Region "Base"

''' <summary>
''' Évènement qui attend une réponse du gestionnaire.
''' </summary>
Public MustInherit Class VcEventArgsReponse
    Inherits EventArgs

    Private _eStatut As VcReturnStatus = VcReturnStatus.vcReturnStatusDefault

    Public Property ReturnStatus() As VcReturnStatus
        Get
            Return _eStatut
        End Get
        Set(ByVal value As VcReturnStatus)
            _eStatut = value
        End Set
    End Property

    Friend ReadOnly Property Refuse() As Boolean
        Get
            Return _eStatut = VcReturnStatus.vcReturnStatusFailure
        End Get
    End Property

End Class

''' <summary>
''' Clic : position du pointeur dans le diagramme (coordonnées du contrôle).
''' </summary>
Public MustInherit Class VcEventArgsClic
    Inherits VcEventArgsReponse

    Private ReadOnly _intX As Integer
    Private ReadOnly _intY As Integer

    Protected Sub New(ByVal p_intX As Integer, ByVal p_intY As Integer)
        _intX = p_intX
        _intY = p_intY
    End Sub

    Public ReadOnly Property X() As Integer
        Get
            Return _intX
        End Get
    End Property

    Public ReadOnly Property Y() As Integer
        Get
            Return _intY
        End Get
    End Property

End Class

#End Region

#Region "Noeuds"

Public Class VcNodeCreatingEventArgs
    Inherits VcEventArgsReponse

    Private ReadOnly _oNoeud As VcNode

    Friend Sub New(ByVal p_oNoeud As VcNode)
        _oNoeud = p_oNoeud
    End Sub

    Public ReadOnly Property Node() As VcNode
        Get
            Return _oNoeud
        End Get
    End Property

End Class

Public Class VcNodeCreatedEventArgs
    Inherits EventArgs

    Private ReadOnly _blnDernier As Boolean

    Friend Sub New(ByVal p_blnDernier As Boolean)
        _blnDernier = p_blnDernier
    End Sub

    Public ReadOnly Property IsLast() As Boolean
        Get
            Return _blnDernier
        End Get
    End Property

End Class

Public Class VcNodeDeletingEventArgs
    Inherits VcEventArgsReponse
End Class

''' <summary>
''' Avant une modification à la souris : Node porte déjà les nouvelles valeurs, OldNode les
''' anciennes.
''' </summary>
Public Class VcNodeModifyingEventArgs
    Inherits VcEventArgsReponse

    Private ReadOnly _oNoeud As VcNode
    Private ReadOnly _oAncien As VcNode
    Private ReadOnly _eType As VcModificationTypes

    Friend Sub New(ByVal p_oNoeud As VcNode, ByVal p_oAncien As VcNode, ByVal p_eType As VcModificationTypes)
        _oNoeud = p_oNoeud
        _oAncien = p_oAncien
        _eType = p_eType
    End Sub

    Public ReadOnly Property Node() As VcNode
        Get
            Return _oNoeud
        End Get
    End Property

    Public ReadOnly Property OldNode() As VcNode
        Get
            Return _oAncien
        End Get
    End Property

    Public ReadOnly Property ModificationType() As VcModificationTypes
        Get
            Return _eType
        End Get
    End Property

End Class

Public Class VcNodeModifiedExEventArgs
    Inherits EventArgs

    Private ReadOnly _oNoeud As VcNode
    Private ReadOnly _blnDernier As Boolean

    Friend Sub New(ByVal p_oNoeud As VcNode, ByVal p_blnDernier As Boolean)
        _oNoeud = p_oNoeud
        _blnDernier = p_blnDernier
    End Sub

    Public ReadOnly Property Node() As VcNode
        Get
            Return _oNoeud
        End Get
    End Property

    Public ReadOnly Property IsLast() As Boolean
        Get
            Return _blnDernier
        End Get
    End Property

End Class

Public Class VcNodeClickingEventArgs
    Inherits VcEventArgsClic

    Private ReadOnly _oNoeud As VcNode

    Friend Sub New(ByVal p_oNoeud As VcNode, ByVal p_intX As Integer, ByVal p_intY As Integer)
        MyBase.New(p_intX, p_intY)
        _oNoeud = p_oNoeud
    End Sub

    Public ReadOnly Property Node() As VcNode
        Get
            Return _oNoeud
        End Get
    End Property

End Class

Public Class VcNodesMarkedEventArgs
    Inherits EventArgs
End Class

#End Region

#Region "Liens"

Public Class VcLinkCreatingEventArgs
    Inherits VcEventArgsReponse

    Private ReadOnly _oLien As VcLink

    Friend Sub New(ByVal p_oLien As VcLink)
        _oLien = p_oLien
    End Sub

    Public ReadOnly Property Link() As VcLink
        Get
            Return _oLien
        End Get
    End Property

End Class

Public Class VcLinkCreatedEventArgs
    Inherits EventArgs

    Private ReadOnly _oLien As VcLink

    Friend Sub New(ByVal p_oLien As VcLink)
        _oLien = p_oLien
    End Sub

    Public ReadOnly Property Link() As VcLink
        Get
            Return _oLien
        End Get
    End Property

End Class

Public Class VcLinkDeletingEventArgs
    Inherits VcEventArgsReponse
End Class

Public Class VcLinkDeletedEventArgs
    Inherits EventArgs
End Class

''' <summary>
''' Clic sur des liens : ceux qui passent sous le pointeur.
''' </summary>
Public Class VcLinksClickingEventArgs
    Inherits VcEventArgsClic

    Private ReadOnly _oLiens As VcLinkCollection

    Friend Sub New(ByVal p_oLiens As VcLinkCollection, ByVal p_intX As Integer, ByVal p_intY As Integer)
        MyBase.New(p_intX, p_intY)
        _oLiens = p_oLiens
    End Sub

    Public ReadOnly Property LinkCollection() As VcLinkCollection
        Get
            Return _oLiens
        End Get
    End Property

End Class

#End Region

#Region "Groupes, diagramme, échelle"

Public Class VcGroupClickingEventArgs
    Inherits VcEventArgsClic

    Private ReadOnly _oGroupe As VcGroup

    Friend Sub New(ByVal p_oGroupe As VcGroup, ByVal p_intX As Integer, ByVal p_intY As Integer)
        MyBase.New(p_intX, p_intY)
        _oGroupe = p_oGroupe
    End Sub

    Public ReadOnly Property Group() As VcGroup
        Get
            Return _oGroupe
        End Get
    End Property

End Class

Public Class VcDiagramClickingEventArgs
    Inherits VcEventArgsClic

    Friend Sub New(ByVal p_intX As Integer, ByVal p_intY As Integer)
        MyBase.New(p_intX, p_intY)
    End Sub

End Class

Public Class VcTimeScaleClickingEventArgs
    Inherits VcEventArgsClic

    Friend Sub New(ByVal p_intX As Integer, ByVal p_intY As Integer)
        MyBase.New(p_intX, p_intY)
    End Sub

End Class

Public Class VcNumericScaleClickingEventArgs
    Inherits VcEventArgsClic

    Friend Sub New(ByVal p_intX As Integer, ByVal p_intY As Integer)
        MyBase.New(p_intX, p_intY)
    End Sub

End Class

Public Class VcTimeScaleSectionRescalingEventArgs
    Inherits VcEventArgsReponse

    Private ReadOnly _intLargeur As Integer

    Friend Sub New(ByVal p_intLargeur As Integer)
        _intLargeur = p_intLargeur
    End Sub

    Public ReadOnly Property NewBasicUnitWidth() As Integer
        Get
            Return _intLargeur
        End Get
    End Property

End Class

''' <summary>
''' Avant un défilement horizontal : le pas demandé et les dates de la vue actuelle. Un refus
''' laisse la vue où le gestionnaire l'a mise.
''' </summary>
Public Class VcDiagramHorizontalScrollingEventArgs
    Inherits VcEventArgsReponse

    Private ReadOnly _eAction As VcScrollAction
    Private ReadOnly _dteDebut As Date
    Private ReadOnly _dteFin As Date

    Friend Sub New(ByVal p_eAction As VcScrollAction, ByVal p_dteDebut As Date, ByVal p_dteFin As Date)
        _eAction = p_eAction
        _dteDebut = p_dteDebut
        _dteFin = p_dteFin
    End Sub

    Public ReadOnly Property ScrollAction() As VcScrollAction
        Get
            Return _eAction
        End Get
    End Property

    Public ReadOnly Property CurStartDate() As Date
        Get
            Return _dteDebut
        End Get
    End Property

    Public ReadOnly Property CurEndDate() As Date
        Get
            Return _dteFin
        End Get
    End Property

End Class

Public Class VcViewComponentsSizeModifiedEventArgs
    Inherits EventArgs
End Class

Public Class VcWorldViewClosedEventArgs
    Inherits EventArgs
End Class

#End Region

#Region "Lignes de dates"

Public Class VcDateLineClickingEventArgs
    Inherits VcEventArgsClic

    Private ReadOnly _oLigne As VcDateLine

    Friend Sub New(ByVal p_oLigne As VcDateLine, ByVal p_intX As Integer, ByVal p_intY As Integer)
        MyBase.New(p_intX, p_intY)
        _oLigne = p_oLigne
    End Sub

    Public ReadOnly Property DateLine() As VcDateLine
        Get
            Return _oLigne
        End Get
    End Property

End Class

''' <summary>
''' Une ligne de dates vient d'être tirée : DateLine.Date porte la nouvelle date.
''' </summary>
Public Class VcDateLineModifyingEventArgs
    Inherits VcEventArgsReponse

    Private ReadOnly _oLigne As VcDateLine

    Friend Sub New(ByVal p_oLigne As VcDateLine)
        _oLigne = p_oLigne
    End Sub

    Public ReadOnly Property DateLine() As VcDateLine
        Get
            Return _oLigne
        End Get
    End Property

End Class

#End Region

#Region "Textes, bulles, erreurs"

Public Class VcToolTipTextSupplyingEventArgs
    Inherits EventArgs

    Private ReadOnly _oObjet As Object
    Private ReadOnly _eType As VcObjectType
    Private ReadOnly _intX As Integer
    Private _strTexte As String = ""

    Friend Sub New(ByVal p_oObjet As Object, ByVal p_eType As VcObjectType, ByVal p_intX As Integer)
        _oObjet = p_oObjet
        _eType = p_eType
        _intX = p_intX
    End Sub

    Public ReadOnly Property HitObject() As Object
        Get
            Return _oObjet
        End Get
    End Property

    Public ReadOnly Property HitObjectType() As VcObjectType
        Get
            Return _eType
        End Get
    End Property

    Public ReadOnly Property X() As Integer
        Get
            Return _intX
        End Get
    End Property

    Public Property Text() As String
        Get
            Return _strTexte
        End Get
        Set(ByVal value As String)
            _strTexte = If(value, "")
        End Set
    End Property

End Class

Public Class VcTextEntrySupplyingEventArgs
    Inherits EventArgs

    Private ReadOnly _intIndex As Integer
    Private _strTexte As String

    Friend Sub New(ByVal p_intIndex As Integer, ByVal p_strTexte As String)
        _intIndex = p_intIndex
        _strTexte = p_strTexte
    End Sub

    Public ReadOnly Property ControlIndex() As Integer
        Get
            Return _intIndex
        End Get
    End Property

    Public Property Text() As String
        Get
            Return _strTexte
        End Get
        Set(ByVal value As String)
            _strTexte = value
        End Set
    End Property

End Class

''' <summary>
''' Erreur interne du composant ; un refus (vcReturnStatusFailure) tait le message.
''' </summary>
Public Class VcErrorOccuringEventArgs
    Inherits VcEventArgsReponse

    Private ReadOnly _strMessage As String

    Friend Sub New(ByVal p_strMessage As String)
        _strMessage = p_strMessage
    End Sub

    Friend ReadOnly Property Message() As String
        Get
            Return _strMessage
        End Get
    End Property

End Class

#End Region
