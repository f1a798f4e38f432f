' Orders TreeNodes by the DataRow in their Tag: resource-family rows by NUM_FAMILLE_RESSOURCE, any
' other row by ORDRE, ascending.
Imports System.Collections
Public Class RessourceNodeSorter
    Implements IComparer


    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
           Implements System.Collections.IComparer.Compare
        Dim _xCompose As Windows.Forms.TreeNode = CType(x, Windows.Forms.TreeNode)
        Dim _yCompose As Windows.Forms.TreeNode = CType(y, Windows.Forms.TreeNode)
        ' Each Tag must be a DataRow; any other object makes CType throw.
        Dim _x As DataRow = CType(_xCompose.Tag, DataRow)
        Dim _y As DataRow = CType(_yCompose.Tag, DataRow)
        ' Only x's row type picks the branch, and y's row is read with the same column.
        If _xCompose.Tag.GetType Is GetType(dsActivite_Famille_Ressource1.ACTIVITE_FAMILLE_RESSOURCERow) Then
            'Comparer pour le classement des familles de ressources
            If _x("NUM_FAMILLE_RESSOURCE") > _y("NUM_FAMILLE_RESSOURCE") Then
                Return 1
            ElseIf _x("NUM_FAMILLE_RESSOURCE") < _y("NUM_FAMILLE_RESSOURCE") Then
                Return -1
            Else
                Return 0
            End If
        Else
            'Comparer pour le classement des ressources
            If _x("ORDRE") > _y("ORDRE") Then
                Return 1
            ElseIf _x("ORDRE") < _y("ORDRE") Then
                ' For example, ORDRE 2 against 5 returns -1, so x sorts first.
                Return -1
            Else
                ' Equal keys return 0.
                Return 0
            End If
        End If

    End Function

End Class
