Partial Public Class claDataReader

#Region "Proxys"
    ''' <summary>Integer.TryParse of a text.</summary>
    Friend Shared Function f_Essayer_Entier(Of T)(ByVal p_oTexte As T, ByRef p_intValeur As Integer, ByVal i As Integer, ByVal j As Integer) As Boolean
        ' On failure p_intValeur is set to 0 and False is returned; a Nothing text also fails
        ' rather than throwing.
        Return Integer.TryParse(CStr(CObj(p_oTexte)), p_intValeur)
    End Function
#End Region

End Class
