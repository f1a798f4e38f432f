''' <summary>
''' Orders TreeNode objects by the Ordre value of the sTreeItem in each node's Tag, treating any
''' pair it cannot read that way as equal.
''' </summary>
Public Class SortTreeItem
    Implements System.Collections.IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        ' The exact type match means subclasses of TreeNode also compare as equal.
        If x.GetType IsNot GetType(TreeNode) OrElse y.GetType IsNot GetType(TreeNode) Then

            Return 0

        End If

        Dim tx As TreeNode = CType(x, TreeNode)
        Dim ty As TreeNode = CType(y, TreeNode)
        If tx.Tag Is Nothing OrElse ty.Tag Is Nothing Then

            Return 0

        ElseIf tx.Tag.GetType IsNot GetType(sTreeItem) OrElse ty.Tag.GetType IsNot GetType(sTreeItem) Then

            Return 0

        End If

        Dim sx As sTreeItem = CType(tx.Tag, sTreeItem)
        Dim sy As sTreeItem = CType(ty.Tag, sTreeItem)


        ' Ascending order: an Ordre of 1 sorts before 3.
        Return sx.Ordre.CompareTo(sy.Ordre)

    End Function

End Class
