Partial Public Class claDataCommand

#Region " Clases internas "
    ''' <summary>Name, type and row version of a parameter (claBagParameter keeps them here).</summary>
    Friend NotInheritable Class ParameterData
        Friend Name As String
        Friend Type As eDataType
        ''' <summary>True binds the row's original value instead of its current one.</summary>
        Friend Version As Boolean

        Friend Sub New()
        End Sub
    End Class
#End Region

#Region "Proxys"
    ''' <summary>Concatenation of two texts (String.Concat).</summary>
    Friend Shared Function f_Concatener(Of T0, T1)(ByVal p_oA As T0, ByVal p_oB As T1, ByVal i As Integer, ByVal j As Integer) As String
        Return String.Concat(CStr(CObj(p_oA)), CStr(CObj(p_oB)))
    End Function
#End Region

End Class
