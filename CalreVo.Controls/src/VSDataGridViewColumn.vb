''' <summary>
''' Column of a VSDataGridView. Its cells are VsDataGridViewCell (or a subclass). It carries the
''' value type of the column (ColumnType, DataColumnType), the list of entries of a drop-down
''' column, how the column is selected, exported and edited, and where its back colour comes from.
''' </summary>
Public Class VSDataGridViewColumn
    Inherits DataGridViewColumn

    Private _eColumnType As eTextBoxColumnType = eTextBoxColumnType.Texte
    Private _oDataColumnType As Type = GetType(String)
    Private _oListe As List(Of VSDataGridViewItemDataSource)
    Private _oListeImage As ImageList
    Private _blnAllowUserInput As Boolean = True
    Private _blnSelectable As Boolean = True
    Private _blnExportVisible As Boolean = True
    Private _blnAutoSizeWidth As Boolean = False
    Private _blnBascule As Boolean = False
    Private _blnEditOnSelect As Boolean = False
    Private _blnEnTete As Boolean = False
    Private _intGroupe As Integer = 0
    Private _eTextAlignment As StringAlignment = StringAlignment.Near
    Private _eBackgroundColorType As VSDataGridViewBackGroundColorType = VSDataGridViewBackGroundColorType.BlcAucune
    Private _eBackgroundColorReference As VSDataGridViewBackGroundColorReference = VSDataGridViewBackGroundColorReference.BlcCellule
    Private _strBackgroundColorRelation As String = String.Empty
    Private _strBackgroundColorField As String = String.Empty

#Region "Constructeurs"

    Public Sub New()
        MyBase.New(New VsDataGridViewCell)
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Type of the column's values. It sets DataColumnType, the display format and the default
    ''' alignment (numbers to the right).
    ''' </summary>
    Friend Property ColumnType() As eTextBoxColumnType
        Get
            Return _eColumnType
        End Get
        Set(ByVal value As eTextBoxColumnType)
            _eColumnType = value
            Select Case value
                Case eTextBoxColumnType.Entier
                    _oDataColumnType = GetType(Integer)
                    Me.DefaultCellStyle.Format = String.Empty
                    Me.TextAlignment = StringAlignment.Far
                Case eTextBoxColumnType.Numeric
                    _oDataColumnType = GetType(Double)
                    Me.DefaultCellStyle.Format = String.Empty
                    Me.TextAlignment = StringAlignment.Far
                Case eTextBoxColumnType.Date
                    _oDataColumnType = GetType(Date)
                    Me.DefaultCellStyle.Format = "dd/MM/yyyy"
                    Me.TextAlignment = StringAlignment.Near
                Case eTextBoxColumnType.Date_Time
                    _oDataColumnType = GetType(Date)
                    Me.DefaultCellStyle.Format = "dd/MM/yyyy HH:mm"
                    Me.TextAlignment = StringAlignment.Near
                Case eTextBoxColumnType.ColumnTime
                    _oDataColumnType = GetType(Date)
                    Me.DefaultCellStyle.Format = "HH:mm"
                    Me.TextAlignment = StringAlignment.Near
                Case eTextBoxColumnType.ColBool
                    _oDataColumnType = GetType(Boolean)
                    Me.DefaultCellStyle.Format = String.Empty
                    Me.TextAlignment = StringAlignment.Center
                Case Else
                    _oDataColumnType = GetType(String)
                    Me.DefaultCellStyle.Format = String.Empty
                    Me.TextAlignment = StringAlignment.Near
            End Select
        End Set
    End Property

    ''' <summary>.NET type of the values, from ColumnType.</summary>
    Public ReadOnly Property DataColumnType() As Type
        Get
            Return _oDataColumnType
        End Get
    End Property

    ''' <summary>Entries of a drop-down column (code, label, image).</summary>
    Public Property List() As List(Of VSDataGridViewItemDataSource)
        Get
            Return _oListe
        End Get
        Set(ByVal value As List(Of VSDataGridViewItemDataSource))
            _oListe = value
        End Set
    End Property

    ''' <summary>Images the entries point at through their ImageIndex.</summary>
    Public Property ListeImage() As ImageList
        Get
            Return _oListeImage
        End Get
        Set(ByVal value As ImageList)
            _oListeImage = value
        End Set
    End Property

    ''' <summary>
    ''' False keeps a drop-down column to the entries of its list (no typed text).
    ''' </summary>
    Public Property AllowUserInput() As Boolean
        Get
            Return _blnAllowUserInput
        End Get
        Set(ByVal value As Boolean)
            _blnAllowUserInput = value
        End Set
    End Property

    ''' <summary>False keeps the cells of the column out of any selection.</summary>
    Public Property Selectable() As Boolean
        Get
            Return _blnSelectable
        End Get
        Set(ByVal value As Boolean)
            _blnSelectable = value
        End Set
    End Property

    ''' <summary>False leaves the column out of the exports and the printing.</summary>
    Public Property ExportVisible() As Boolean
        Get
            Return _blnExportVisible
        End Get
        Set(ByVal value As Boolean)
            _blnExportVisible = value
        End Set
    End Property

    ''' <summary>True lets CalcAutosize fit the width of the column to its content.</summary>
    Public Property AutoSizeWidth() As Boolean
        Get
            Return _blnAutoSizeWidth
        End Get
        Set(ByVal value As Boolean)
            _blnAutoSizeWidth = value
        End Set
    End Property

    ''' <summary>True makes a click on a boolean cell switch its value.</summary>
    Public Property Bascule() As Boolean
        Get
            Return _blnBascule
        End Get
        Set(ByVal value As Boolean)
            _blnBascule = value
        End Set
    End Property

    ''' <summary>True starts the editing of a cell as soon as it is clicked.</summary>
    Public Property EditOnSelect() As Boolean
        Get
            Return _blnEditOnSelect
        End Get
        Set(ByVal value As Boolean)
            _blnEditOnSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Alignment of the text in the cells (Near = left, Center, Far = right).
    ''' </summary>
    Public Property TextAlignment() As StringAlignment
        Get
            Return _eTextAlignment
        End Get
        Set(ByVal value As StringAlignment)
            _eTextAlignment = value
            Select Case value
                Case StringAlignment.Center
                    Me.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case StringAlignment.Far
                    Me.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case Else
                    Me.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            End Select
        End Set
    End Property

    Public Property BackgroundColorType() As VSDataGridViewBackGroundColorType
        Get
            Return _eBackgroundColorType
        End Get
        Set(ByVal value As VSDataGridViewBackGroundColorType)
            _eBackgroundColorType = value
        End Set
    End Property

    Public Property BackgroundColorReference() As VSDataGridViewBackGroundColorReference
        Get
            Return _eBackgroundColorReference
        End Get
        Set(ByVal value As VSDataGridViewBackGroundColorReference)
            _eBackgroundColorReference = value
        End Set
    End Property

    ''' <summary>
    ''' Name of the data relation from the row's table to the table holding the colour.
    ''' </summary>
    Public Property BackGroundColorRelationReference() As String
        Get
            Return _strBackgroundColorRelation
        End Get
        Set(ByVal value As String)
            _strBackgroundColorRelation = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Column of the related row holding the colour as an ARGB integer.</summary>
    Public Property BackgroundColorFieldReference() As String
        Get
            Return _strBackgroundColorField
        End Get
        Set(ByVal value As String)
            _strBackgroundColorField = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>
    ''' True for a column added by AddHeaderColumn: drawn as a row header, not selectable, and
    ''' formatted through CellHeaderFormating.
    ''' </summary>
    Friend Property EnTete() As Boolean
        Get
            Return _blnEnTete
        End Get
        Set(ByVal value As Boolean)
            _blnEnTete = value
        End Set
    End Property

    ''' <summary>Index of the column group (AddGroup) the column belongs to, 0 for none.</summary>
    Friend Property Groupe() As Integer
        Get
            Return _intGroupe
        End Get
        Set(ByVal value As Integer)
            _intGroupe = value
        End Set
    End Property

#End Region

#Region "Méthodes"

    Public Overrides Function Clone() As Object
        Dim oColonne As VSDataGridViewColumn = CType(MyBase.Clone(), VSDataGridViewColumn)
        oColonne._eColumnType = _eColumnType
        oColonne._oDataColumnType = _oDataColumnType
        oColonne._oListe = _oListe
        oColonne._oListeImage = _oListeImage
        oColonne._blnAllowUserInput = _blnAllowUserInput
        oColonne._blnSelectable = _blnSelectable
        oColonne._blnExportVisible = _blnExportVisible
        oColonne._blnAutoSizeWidth = _blnAutoSizeWidth
        oColonne._blnBascule = _blnBascule
        oColonne._blnEditOnSelect = _blnEditOnSelect
        oColonne._blnEnTete = _blnEnTete
        oColonne._intGroupe = _intGroupe
        oColonne._eTextAlignment = _eTextAlignment
        oColonne._eBackgroundColorType = _eBackgroundColorType
        oColonne._eBackgroundColorReference = _eBackgroundColorReference
        oColonne._strBackgroundColorRelation = _strBackgroundColorRelation
        oColonne._strBackgroundColorField = _strBackgroundColorField
        Return oColonne
    End Function

#End Region

End Class
