''' <summary>
''' Text box whose text is a filter on one column (ColumnName, ColumnType): BuildFilter turns the
''' text into a filter expression (Filter), in the row filter syntax of a DataView or, with
''' Engine = EngineSQL, in SQL (dates written with SQLDateFormat). A text without operator matches
''' the beginning of a text column, or equals it when DefaultOperatorIsEqual (see
''' VSFiltreExpression for the syntax). The line under the caption is drawn in LineColor, and the
''' two right buttons are SizeBetweenRightButtons apart.
''' </summary>
Public Class VSFilterTextBox
    Inherits VSTextBox

    Private _strColumnName As String = String.Empty
    Private _eColumnType As eFilterTextBoxColumnType = eFilterTextBoxColumnType.ColumnString
    Private _eEngine As eFilterTextBoxEngine = eFilterTextBoxEngine.EngineDataView
    Private _blnDefaultOperatorIsEqual As Boolean = False
    Private _strSQLDateFormat As String = String.Empty
    Private _strFilter As String = String.Empty
    Private _oLineColor As Color = SystemColors.ControlDark
    Private _intSizeBetweenRightButtons As Integer = 2

#Region "Propriétés"

    ''' <summary>Column the filter applies to.</summary>
    Public Property ColumnName() As String
        Get
            Return _strColumnName
        End Get
        Set(ByVal value As String)
            _strColumnName = If(value, String.Empty)
        End Set
    End Property

    Public Property ColumnType() As eFilterTextBoxColumnType
        Get
            Return _eColumnType
        End Get
        Set(ByVal value As eFilterTextBoxColumnType)
            _eColumnType = value
        End Set
    End Property

    Public Property Engine() As eFilterTextBoxEngine
        Get
            Return _eEngine
        End Get
        Set(ByVal value As eFilterTextBoxEngine)
            _eEngine = value
        End Set
    End Property

    ''' <summary>True makes a text without operator mean "equal" instead of "starts with".</summary>
    Public Property DefaultOperatorIsEqual() As Boolean
        Get
            Return _blnDefaultOperatorIsEqual
        End Get
        Set(ByVal value As Boolean)
            _blnDefaultOperatorIsEqual = value
        End Set
    End Property

    ''' <summary>Format of the dates in an SQL filter (empty: yyyy-MM-ddTHH:mm:ss).</summary>
    Public Property SQLDateFormat() As String
        Get
            Return _strSQLDateFormat
        End Get
        Set(ByVal value As String)
            _strSQLDateFormat = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Filter built by the last BuildFilter.</summary>
    Public ReadOnly Property Filter() As String
        Get
            Return _strFilter
        End Get
    End Property

    ''' <summary>Caret position in the box.</summary>
    Public Property SelectionStart() As Integer
        Get
            Return Me.TextBox1.SelectionStart
        End Get
        Set(ByVal value As Integer)
            Me.TextBox1.SelectionStart = value
        End Set
    End Property

    ''' <summary>Colour of the line under the caption.</summary>
    Public Property LineColor() As Color
        Get
            Return _oLineColor
        End Get
        Set(ByVal value As Color)
            _oLineColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Gap between the two right buttons, in pixels.</summary>
    Public Property SizeBetweenRightButtons() As Integer
        Get
            Return _intSizeBetweenRightButtons
        End Get
        Set(ByVal value As Integer)
            _intSizeBetweenRightButtons = value
            Me.PerformLayout()
        End Set
    End Property

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Builds Filter from the text; False, with an empty filter, when the text cannot be read for
    ''' the column type.
    ''' </summary>
    Public Function BuildFilter() As Boolean
        Return VSFiltreExpression.f_Construire(_strColumnName, _eColumnType, Me.BoxText, _eEngine, _blnDefaultOperatorIsEqual, _strSQLDateFormat, _strFilter)
    End Function

    Protected Overrides Function f_Ecart_Boutons_Droits() As Integer
        Return _intSizeBetweenRightButtons
    End Function

    Protected Overrides Function f_Couleur_Soulignement() As Color
        Return _oLineColor
    End Function

#End Region

End Class
