''' <summary>
''' One entry of the list of a VSDataGridViewColumn: the code stored in the cell, the label shown,
''' an image, and for tree lists the code of the parent entry. ImageIndex -1 means Image is drawn
''' instead of an image of the column's image list.
''' </summary>
Public Class VSDataGridViewItemDataSource

    Private _strCode As String
    Private _strLibelle As String
    Private _oImage As Image
    Private _strParent As String
    Private _intImageIndex As Integer

#Region "Constructeurs"

    Public Sub New(ByVal p_strCode As String, ByVal p_strLibelle As String, ByVal p_oImage As Image)
        Me.New(p_strCode, p_strLibelle, p_oImage, String.Empty, -1)
    End Sub

    Public Sub New(ByVal p_strCode As String, ByVal p_strLibelle As String, ByVal p_oImage As Image, ByVal p_strParent As String, ByVal p_intImageIndex As Integer)
        _strCode = p_strCode
        _strLibelle = p_strLibelle
        _oImage = p_oImage
        _strParent = If(p_strParent, String.Empty)
        _intImageIndex = p_intImageIndex
    End Sub

#End Region

#Region "Propriétés"

    Public ReadOnly Property Code() As String
        Get
            Return _strCode
        End Get
    End Property

    Public ReadOnly Property Libelle() As String
        Get
            Return _strLibelle
        End Get
    End Property

    Public ReadOnly Property Image() As Image
        Get
            Return _oImage
        End Get
    End Property

    Public ReadOnly Property Parent() As String
        Get
            Return _strParent
        End Get
    End Property

    Public ReadOnly Property ImageIndex() As Integer
        Get
            Return _intImageIndex
        End Get
    End Property

#End Region

End Class
