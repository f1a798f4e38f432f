Partial Public Class claSQLReader

#Region "Proxys"
    ''' <summary>
    ''' Hidden string of the obfuscated code. None is decoded: reaching one throws.
    ''' </summary>
    Friend Shared Function Ⴐ(ByVal a As Integer, ByVal k As Integer, ByVal c As Integer) As String
        Throw New claTexteMasqueException("claSQLReader.Ⴐ")
    End Function

    ''' <summary>String.Format with one argument.</summary>
    Friend Shared Function f_Formater(Of T0, T1)(ByVal p_oFormat As T0, ByVal p_oArg As T1, ByVal i As Integer, ByVal c As Char) As String
        Return String.Format(CStr(CObj(p_oFormat)), CObj(p_oArg))
    End Function
#End Region

End Class
