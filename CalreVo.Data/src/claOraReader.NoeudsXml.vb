Imports System.Xml

Partial Public Class claOraReader

#Region "Proxys"
    ''' <summary>Child nodes of a node (XmlNode.ChildNodes).</summary>
    Friend Shared Function f_Noeuds_Enfants(Of T As XmlNode)(ByVal p_oNoeud As T, ByVal c1 As Char, ByVal c2 As Char) As XmlNodeList
        Return p_oNoeud.ChildNodes
    End Function

    ''' <summary>Name of a node (XmlNode.Name).</summary>
    Friend Shared Function f_Nom_Noeud(Of T As XmlNode)(ByVal p_oNoeud As T, ByVal c As Char, ByVal i As Integer) As String
        Return p_oNoeud.Name
    End Function
#End Region

End Class
