Partial Public Class claBaseSQLSERVER

#Region "Proxys"
    ''' <summary>String.Format with three arguments.</summary>
    Friend Shared Function f_Formater(Of T0, T1, T2, T3)(ByVal p_oFormat As T0, ByVal p_oArg0 As T1, ByVal p_oArg1 As T2, ByVal p_oArg2 As T3, ByVal i As Integer, ByVal j As Integer) As String
        ' Each argument is passed as Object, so {0} to {2} accept any type; a placeholder above
        ' {2} throws FormatException.
        Return String.Format(CStr(CObj(p_oFormat)), CObj(p_oArg0), CObj(p_oArg1), CObj(p_oArg2))
    End Function
#End Region

End Class
