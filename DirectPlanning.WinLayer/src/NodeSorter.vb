''' <summary>
''' Compares two TreeNode objects by their Tag, numerically or as text depending on the first node's
''' ImageIndex.
''' </summary>
Public Class NodeSorter
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim nodeX As TreeNode = CType(x, TreeNode)
        Dim nodeY As TreeNode = CType(y, TreeNode)

        ' Only nodeX's ImageIndex picks the branch, so both tags must convert to Integer here;
        ' tags 9 and 10 sort as 9, 10.
        If nodeX.ImageIndex < 2 Then
            Dim tagX As Integer = CType(nodeX.Tag, Integer)
            Dim tagY As Integer = CType(nodeY.Tag, Integer)

            Return tagX.CompareTo(tagY)
        Else
            ' Text comparison puts tag "10" before "9".
            Return String.Compare(nodeX.Tag.ToString(), nodeY.Tag.ToString())
        End If

    End Function
End Class
