Imports System.Xml

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Hidden string of the obfuscated code. None is decoded: reaching one throws.
        ''' </summary>
        Friend Shared Function Ⴀ(ByVal a As Integer, ByVal b As Integer, ByVal k As Integer, ByVal c As Char) As String
            Throw New claTexteMasqueException("My.MyApplication.Ⴀ")
        End Function

    End Class

    Partial Friend Class MyComputer

        ''' <summary>String.Format with two arguments.</summary>
        Friend Shared Function f_Formater(Of T0, T1, T2)(ByVal p_oFormat As T0, ByVal p_oArg0 As T1, ByVal p_oArg1 As T2, ByVal i As Integer, ByVal c As Char) As String
            Return String.Format(CStr(CObj(p_oFormat)), CObj(p_oArg0), CObj(p_oArg1))
        End Function

        ''' <summary>Node of a list at an index (XmlNodeList.Item).</summary>
        Friend Shared Function f_Noeud_Indice(Of T As XmlNodeList)(ByVal p_oListe As T, ByVal p_intIndex As Integer, ByVal i As Integer, ByVal j As Integer) As XmlNode
            Return p_oListe.Item(p_intIndex)
        End Function

    End Class

End Namespace
