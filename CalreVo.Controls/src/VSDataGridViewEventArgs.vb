''' <summary>
''' Small types of the VSDataGridView family: cell coordinates, the pending copy and the event
''' arguments of the grid.
''' </summary>

#Region "sDataGridViewCellCoordinate"

''' <summary>
''' Column and row index of one selected cell.
''' </summary>
Public Structure sDataGridViewCellCoordinate
    Public Column As Integer
    Public Row As Integer

    Public Sub New(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer)
        Column = p_intColonne
        Row = p_intLigne
    End Sub
End Structure

#End Region

#Region "Copie"

''' <summary>
''' One copied cell: its offset from the origin of the copy (top-left cell of the copied selection)
''' and the value it held when copied.
''' </summary>
Public Class VsDataGridViewCopyElement

    Private _intDecalageX As Integer
    Private _intDecalageY As Integer
    Private _oValeur As Object

    Public Sub New(ByVal p_intDecalageX As Integer, ByVal p_intDecalageY As Integer, ByVal p_oValeur As Object)
        _intDecalageX = p_intDecalageX
        _intDecalageY = p_intDecalageY
        _oValeur = p_oValeur
    End Sub

    ''' <summary>Column offset from the origin column.</summary>
    Public ReadOnly Property Decalage_Reference_X() As Integer
        Get
            Return _intDecalageX
        End Get
    End Property

    ''' <summary>Row offset from the origin row.</summary>
    Public ReadOnly Property Decalage_Reference_Y() As Integer
        Get
            Return _intDecalageY
        End Get
    End Property

    Public ReadOnly Property Valeur() As Object
        Get
            Return _oValeur
        End Get
    End Property

End Class

''' <summary>
''' The copy held by a grid (GetCopieEnCours): its kind, its origin cell and its elements.
''' </summary>
Public Class VsDataGridViewCopie
    Inherits List(Of VsDataGridViewCopyElement)

    Private _eCopyType As eDataGridViewTypeSelection
    Private _intOriginColumn As Integer
    Private _intOriginRow As Integer

    Public Sub New()
        Me.New(eDataGridViewTypeSelection.None, -1, -1)
    End Sub

    Public Sub New(ByVal p_eType As eDataGridViewTypeSelection, ByVal p_intColonne As Integer, ByVal p_intLigne As Integer)
        _eCopyType = p_eType
        _intOriginColumn = p_intColonne
        _intOriginRow = p_intLigne
    End Sub

    Public ReadOnly Property CopyType() As eDataGridViewTypeSelection
        Get
            Return _eCopyType
        End Get
    End Property

    Public ReadOnly Property OriginColumn() As Integer
        Get
            Return _intOriginColumn
        End Get
    End Property

    Public ReadOnly Property OriginRow() As Integer
        Get
            Return _intOriginRow
        End Get
    End Property

End Class

#End Region

#Region "Arguments d'événements"

''' <summary>
''' Arguments of CellFormating and CellHeaderFormating: the style the cell will be drawn with. For
''' CellHeaderFormating, ColumnIndex counts the header columns only (0 = first header column).
''' </summary>
Public Class VSDataGridViewCellFormatEventArg
    Inherits EventArgs

    Private _oCellStyle As DataGridViewCellStyle
    Private _intRowIndex As Integer
    Private _intColumnIndex As Integer

    Public Sub New(ByVal p_oStyle As DataGridViewCellStyle, ByVal p_intLigne As Integer, ByVal p_intColonne As Integer)
        _oCellStyle = p_oStyle
        _intRowIndex = p_intLigne
        _intColumnIndex = p_intColonne
    End Sub

    Public ReadOnly Property CellStyle() As DataGridViewCellStyle
        Get
            Return _oCellStyle
        End Get
    End Property

    Public ReadOnly Property RowIndex() As Integer
        Get
            Return _intRowIndex
        End Get
    End Property

    Public ReadOnly Property ColumnIndex() As Integer
        Get
            Return _intColumnIndex
        End Get
    End Property

End Class

''' <summary>
''' Arguments of ContextMenuShow: the menu about to open (its items may be changed), the clicked
''' cell and the kind of element clicked.
''' </summary>
Public Class VSDataGridViewContextMenuEventArg
    Inherits EventArgs

    Private _oMenu As ContextMenuStrip
    Private _intRowIndex As Integer
    Private _intColumnIndex As Integer
    Private _eTypeElement As DataGridViewHitTestType

    Public Sub New(ByVal p_oMenu As ContextMenuStrip, ByVal p_intLigne As Integer, ByVal p_intColonne As Integer, ByVal p_eTypeElement As DataGridViewHitTestType)
        _oMenu = p_oMenu
        _intRowIndex = p_intLigne
        _intColumnIndex = p_intColonne
        _eTypeElement = p_eTypeElement
    End Sub

    Public ReadOnly Property ContextMenu() As ContextMenuStrip
        Get
            Return _oMenu
        End Get
    End Property

    Public ReadOnly Property RowIndex() As Integer
        Get
            Return _intRowIndex
        End Get
    End Property

    Public ReadOnly Property ColumnIndex() As Integer
        Get
            Return _intColumnIndex
        End Get
    End Property

    Public ReadOnly Property TypeElement() As DataGridViewHitTestType
        Get
            Return _eTypeElement
        End Get
    End Property

End Class

''' <summary>
''' Arguments of ProcessingStep, raised along a long treatment (export): percentage done and step
''' text. Setting Cancel stops the treatment.
''' </summary>
Public Class VSProcessingStepEventArgs
    Inherits EventArgs

    Private _intStepPourcent As Integer
    Private _strStepText As String
    Private _blnCancel As Boolean = False

    Public Sub New(ByVal p_intPourcent As Integer, ByVal p_strTexte As String)
        _intStepPourcent = p_intPourcent
        _strStepText = p_strTexte
    End Sub

    Public ReadOnly Property StepPourcent() As Integer
        Get
            Return _intStepPourcent
        End Get
    End Property

    Public ReadOnly Property StepText() As String
        Get
            Return _strStepText
        End Get
    End Property

    Public Property Cancel() As Boolean
        Get
            Return _blnCancel
        End Get
        Set(ByVal value As Boolean)
            _blnCancel = value
        End Set
    End Property

End Class

#End Region
