Partial Public Class claOraCommand

#Region "Proxys"
    ''' <summary>Line break (Environment.NewLine).</summary>
    Friend Shared Function Ⴃ(ByVal i As Integer, ByVal c As Char) As String
        ' i and c are ignored; the result is "\r\n" on Windows.
        Return Environment.NewLine
    End Function
#End Region

End Class
