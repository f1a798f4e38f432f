''' <summary>Session of a master base creation: the folder holding its scripts.</summary>
Friend NotInheritable Class clsSessionDataScript

    ''' <summary>Folder of the scripts, ending with a separator (names are appended to it).</summary>
    Friend strPath As String

    Friend Sub New(ByVal p_strPath As String)
        strPath = p_strPath
    End Sub

End Class
