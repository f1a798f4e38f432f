' Stand-in for the localisation contract of the third-party Ribbon control: every tab, panel and
' item carries a localisation code for its text and one for its tooltip, and receives the
' localised text from the ribbon's Localise event.
Namespace System.Windows.Forms

    Public Interface IRibbonElement

        ''' <summary>Localisation code of the text ("_#nnnn"; "_#0000" or empty: none).</summary>
        Property Code_Localisation As String

        ''' <summary>Localisation code of the tooltip.</summary>
        Property Code_Localisation_ToolTip As String

        ''' <summary>Text given by the code, used when the code has no translation.</summary>
        ReadOnly Property Default_Localisation As String

        ''' <summary>Tooltip given by the code, used when the code has no translation.</summary>
        ReadOnly Property Default_Localisation_ToolTip As String

        ''' <summary>Shows p_strTexte as the tooltip (p_blnToolTip) or as the text, leaving the
        ''' default text as it was.</summary>
        Sub Set_Localisation(ByVal p_strTexte As String, ByVal p_blnToolTip As Boolean)

    End Interface

    ''' <summary>
    ''' Arguments of Ribbon.Localise: the sender is the element to localise, blnToolTip tells
    ''' whether its tooltip (True) or its text (False) is asked for.
    ''' </summary>
    Public Class RibbonLocalizeEvenArgs
        Inherits EventArgs

        Private _blnToolTip As Boolean

        Public Sub New(ByVal p_blnToolTip As Boolean)
            _blnToolTip = p_blnToolTip
        End Sub

        Public ReadOnly Property blnToolTip As Boolean
            Get
                Return _blnToolTip
            End Get
        End Property

    End Class

End Namespace
