' Helpers the code calls under the global namespace Proxys; each stands for an ordinary call.

Namespace Global.Proxys

    Friend NotInheritable Class Textes

        ''' <summary>Comparison of two texts (Operators.CompareString): 0 when equal.</summary>
        Friend Shared Function f_Comparer(Of T0, T1)(ByVal p_oA As T0, ByVal p_oB As T1, ByVal p_blnTexte As Boolean, ByVal i As Integer, ByVal c As Char) As Integer
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareString(CStr(CObj(p_oA)), CStr(CObj(p_oB)), p_blnTexte)
        End Function

    End Class

    Friend NotInheritable Class ElementsXml

        ''' <summary>Name of an element (XmlElement.Name).</summary>
        Friend Shared Function f_Nom(Of T As System.Xml.XmlElement)(ByVal p_oElement As T, ByVal i As Integer, ByVal c As Char) As String
            Return p_oElement.Name
        End Function

    End Class

End Namespace
