''' <summary>
''' Event arguments of the VSDataGrid: the cell under the mouse of a click, and the brushes of a
''' cell about to be drawn.
''' </summary>

#Region "VSCellPositionEventArgs"

''' <summary>
''' Cell under the mouse (Column and Row, -1 outside the cells) and the mouse position in the grid.
''' </summary>
Public Class VSCellPositionEventArgs
    Inherits EventArgs

    Private _intColumn As Integer
    Private _intRow As Integer
    Private _intX As Integer
    Private _intY As Integer

    Public Sub New(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer, ByVal p_intX As Integer, ByVal p_intY As Integer)
        _intColumn = p_intColonne
        _intRow = p_intLigne
        _intX = p_intX
        _intY = p_intY
    End Sub

    Public ReadOnly Property Column() As Integer
        Get
            Return _intColumn
        End Get
    End Property

    Public ReadOnly Property Row() As Integer
        Get
            Return _intRow
        End Get
    End Property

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

#Region "VSFormatCellEventArgs"

''' <summary>
''' Cell of a VSDataGridTextBoxColumn about to be drawn: its column and row, and the brushes it will
''' be drawn with, which the handler may replace.
''' </summary>
Public Class VSFormatCellEventArgs
    Inherits EventArgs

    Private _intColumn As Integer
    Private _intRow As Integer
    Private _oBackBrush As Brush
    Private _oForeBrush As Brush

    Public Sub New(ByVal p_intColonne As Integer, ByVal p_intLigne As Integer, ByVal p_oFond As Brush, ByVal p_oTexte As Brush)
        _intColumn = p_intColonne
        _intRow = p_intLigne
        _oBackBrush = p_oFond
        _oForeBrush = p_oTexte
    End Sub

    Public ReadOnly Property Column() As Integer
        Get
            Return _intColumn
        End Get
    End Property

    Public ReadOnly Property Row() As Integer
        Get
            Return _intRow
        End Get
    End Property

    Public Property BackBrush() As Brush
        Get
            Return _oBackBrush
        End Get
        Set(ByVal value As Brush)
            _oBackBrush = value
        End Set
    End Property

    Public Property ForeBrush() As Brush
        Get
            Return _oForeBrush
        End Get
        Set(ByVal value As Brush)
            _oForeBrush = value
        End Set
    End Property

End Class

Public Delegate Sub VSFormatCellEventHandler(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)

#End Region
