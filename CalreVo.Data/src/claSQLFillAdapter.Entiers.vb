Imports System.Xml

Partial Public Class claSQLFillAdapter

#Region "Proxys"
    ''' <summary>Integer conversion of a value (CInt).</summary>
    Friend Shared Function f_Entier(ByVal p_oValeur As Object, ByVal i As Integer, ByVal c As Char) As Integer
        Return CInt(p_oValeur)
    End Function

    ''' <summary>Number of nodes of a list (XmlNodeList.Count).</summary>
    Friend Shared Function f_Nombre_Noeuds(Of T As XmlNodeList)(ByVal p_oListe As T, ByVal c1 As Char, ByVal c2 As Char) As Integer
        Return p_oListe.Count
    End Function
#End Region

End Class
