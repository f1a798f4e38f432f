Imports System.IO
Imports System.Xml.Serialization

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Sérialisation XML d'un objet en chaîne, et l'inverse.
    ''' </summary>
    Public Class claXmlStream

        ''' <summary>
        ''' Texte XML de p_oObjet (sérialisation XML de son type).
        ''' </summary>
        Public Function Serialiser(ByVal p_oObjet As Object) As String
            Using l_oEcrivain As New StringWriter
                Dim l_oSerialiseur As New XmlSerializer(p_oObjet.GetType)

                l_oSerialiseur.Serialize(l_oEcrivain, p_oObjet)
                Return l_oEcrivain.ToString
            End Using
        End Function

        ''' <summary>
        ''' Remplace p_oObjet par l'objet de type T lu dans le texte XML p_strDonnees.
        ''' </summary>
        Public Sub Deserialiser(Of T)(ByVal p_strDonnees As String, ByRef p_oObjet As T)
            Using l_oLecteur As New StringReader(p_strDonnees)
                Dim l_oSerialiseur As New XmlSerializer(GetType(T))

                p_oObjet = CType(l_oSerialiseur.Deserialize(l_oLecteur), T)
            End Using
        End Sub

    End Class

End Namespace
