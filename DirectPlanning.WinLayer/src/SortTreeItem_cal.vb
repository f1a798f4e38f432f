' Orders tree nodes by the ordre value of the Type_calendrier held in each node's Tag, and treats
' every other pair as equal.
Imports DirectPlanning.DPAppData

Public Class SortTreeItem_Cal
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        ' The type checks are exact, so a TreeNode subclass or any non-node input is reported as
        ' equal (0) to the other item.
        If x.GetType IsNot GetType(System.Windows.Forms.TreeNode) OrElse y.GetType IsNot GetType(System.Windows.Forms.TreeNode) Then
            Return 0
        End If

        Dim x1 As System.Windows.Forms.TreeNode = x
        Dim y1 As System.Windows.Forms.TreeNode = y

        If x1.Tag Is Nothing OrElse y1.Tag Is Nothing Then
            Return 0
        End If

        If x1.Tag.GetType IsNot GetType(Type_calendrier) OrElse y1.Tag.GetType IsNot GetType(Type_calendrier) Then
            Return 0
        End If

        Dim cal1 As Type_calendrier = x1.Tag
        Dim cal2 As Type_calendrier = y1.Tag

        ' Sorts ascending: ordre 2 against 5 gives a negative result, so the node holding 2 comes
        ' first.
        Return cal1.ordre.CompareTo(cal2.ordre)

    End Function
End Class
