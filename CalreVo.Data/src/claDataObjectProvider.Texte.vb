Partial Public Class claDataObjectProvider

#Region "Proxys"
    ''' <summary>
    ''' Two calls share this proxy and its key (the two junk arguments XOR-ed) picks which: 94 is
    ''' the length of the text (Len), 93 its integer value (CInt).
    ''' </summary>
    Friend Shared Function f_Longueur_Ou_Entier(Of T)(ByVal p_oTexte As T, ByVal i As Integer, ByVal j As Integer) As Integer
        Select Case i Xor j
            Case 94
                Return Len(CStr(CObj(p_oTexte)))
            Case 93
                Return CInt(CObj(p_oTexte))
            Case Else
                Throw New ArgumentException("Clé inconnue : " & (i Xor j).ToString())
        End Select
    End Function
#End Region

End Class
