Imports System.ComponentModel

''' <summary>
''' Onglet d'un VSCustomTabControl : son état (TabState) ajoute une marque d'information à son
''' titre, CouleurSpecifique colore son titre, OriginalIndex retient sa place d'origine dans le
''' contrôle (posé au premier ajout, ou par code).
''' </summary>
Public Class VSCustomTabPage
    Inherits System.Windows.Forms.TabPage

#Region "Enumérations"

    ''' <summary>
    ''' État de l'onglet ; les autres noms sont des alias.
    ''' </summary>
    Public Enum eTabState
        ''' <summary>Onglet sans marque.</summary>
        Normal = 0
        ''' <summary>Onglet qui contient des données à signaler : une marque suit son titre.</summary>
        Information = 1

        ' Alias
        ACTIVE = Normal
        Aucun = Normal
        eStateEnabled = Normal
        UnCheck = Normal
        None = Normal
        HasData = Information
        Point_Alerte = Information
    End Enum

#End Region

#Region "Déclarations"

    Private _eTabState As eTabState = eTabState.Normal
    Private _CouleurSpecifique As Color = Color.Empty
    Private _intOriginalIndex As Integer = -1

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal p_Container As IContainer)
        Me.New()
        If p_Container IsNot Nothing Then p_Container.Add(Me)
    End Sub

#End Region

#Region "Propriétés"

    <Category("Apparence"), DefaultValue(GetType(eTabState), "Normal"), Description("État signalé par le titre de l'onglet.")> _
    Public Property TabState() As eTabState
        Get
            Return _eTabState
        End Get
        Set(ByVal Value As eTabState)
            _eTabState = Value
            f_Redessiner_Titre()
        End Set
    End Property

    ''' <summary>
    ''' Couleur de fond du titre de l'onglet ; Color.Empty (ou blanc) laisse celle du contrôle.
    ''' </summary>
    <Category("Apparence"), Description("Couleur de fond du titre de l'onglet.")> _
    Public Property CouleurSpecifique() As Color
        Get
            Return _CouleurSpecifique
        End Get
        Set(ByVal Value As Color)
            _CouleurSpecifique = Value
            f_Redessiner_Titre()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property OriginalIndex() As Integer
        Get
            Return _intOriginalIndex
        End Get
        Set(ByVal Value As Integer)
            _intOriginalIndex = Value
        End Set
    End Property

#End Region

#Region "Méthodes Privées"

    Private Sub f_Redessiner_Titre()
        If Me.Parent IsNot Nothing Then Me.Parent.Invalidate()
    End Sub

#End Region

End Class
