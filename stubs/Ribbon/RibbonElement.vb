' Part of the stand-in for the third-party Ribbon control: what tabs, panels and items share,
' their text and tooltip with the localisation codes and defaults (IRibbonElement).
Imports System.ComponentModel

Namespace System.Windows.Forms

    ''' <summary>
    ''' Anything that holds ribbon elements and can tell which Ribbon shows them.
    ''' </summary>
    Friend Interface IRibbonParent
        Function f_Ribbon() As Ribbon
    End Interface

    Public MustInherit Class RibbonElement
        Inherits Component
        Implements IRibbonElement, IRibbonParent

#Region "Déclarations"

        Private _strTexte As String
        Private _strTexteDefaut As String
        Private _strBulle As String
        Private _strBulleDefaut As String
        Private _oTag As Object
        Private _strCode_Localisation As String = String.Empty
        Private _strCode_Localisation_ToolTip As String = String.Empty

#End Region

#Region "Propriétés"

        Public Overridable Property Text As String
            Get
                Return _strTexte
            End Get
            Set(ByVal p_value As String)
                _strTexte = p_value
                _strTexteDefaut = p_value
                f_Redessiner(True)
            End Set
        End Property

        ''' <summary>Tooltip text (ToolTip of an item, ToolTipText of a tab).</summary>
        Friend Property Bulle As String
            Get
                Return _strBulle
            End Get
            Set(ByVal p_value As String)
                _strBulle = p_value
                _strBulleDefaut = p_value
            End Set
        End Property

        Public Property Tag As Object
            Get
                Return _oTag
            End Get
            Set(ByVal p_value As Object)
                _oTag = p_value
            End Set
        End Property

        Public Property Code_Localisation As String Implements IRibbonElement.Code_Localisation
            Get
                Return _strCode_Localisation
            End Get
            Set(ByVal p_value As String)
                _strCode_Localisation = If(p_value, String.Empty)
            End Set
        End Property

        Public Property Code_Localisation_ToolTip As String Implements IRibbonElement.Code_Localisation_ToolTip
            Get
                Return _strCode_Localisation_ToolTip
            End Get
            Set(ByVal p_value As String)
                _strCode_Localisation_ToolTip = If(p_value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property Default_Localisation As String Implements IRibbonElement.Default_Localisation
            Get
                Return _strTexteDefaut
            End Get
        End Property

        Public ReadOnly Property Default_Localisation_ToolTip As String Implements IRibbonElement.Default_Localisation_ToolTip
            Get
                Return _strBulleDefaut
            End Get
        End Property

#End Region

#Region "Méthodes"

        Public Sub Set_Localisation(ByVal p_strTexte As String, ByVal p_blnToolTip As Boolean) Implements IRibbonElement.Set_Localisation
            If p_blnToolTip Then
                _strBulle = p_strTexte
            Else
                _strTexte = p_strTexte
                f_Redessiner(True)
            End If
        End Sub

        Friend MustOverride Function f_Ribbon() As Ribbon Implements IRibbonParent.f_Ribbon

        ''' <summary>Asks the ribbon to draw again, and to lay out again when p_blnMiseEnPage.</summary>
        Friend Sub f_Redessiner(ByVal p_blnMiseEnPage As Boolean)
            Dim l_oRibbon As Ribbon = f_Ribbon()
            If l_oRibbon IsNot Nothing Then l_oRibbon.f_Actualiser(p_blnMiseEnPage)
        End Sub

#End Region

    End Class

End Namespace
