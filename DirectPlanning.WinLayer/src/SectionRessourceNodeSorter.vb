Imports System.Collections
''' <summary>
''' Classe de comparaison de noeud qui compare d'abord des groupes de ressources (Fonctionalité...) 
''' avant de comparer les noeuds enfants qui sont des ressources
''' </summary>
''' <remarks></remarks>
Public Class SectionRessourceNodeSorter
    Implements IComparer


    ''' <summary>
    ''' Each node's Tag must hold a DataRow. Another type makes the cast throw, and a missing Tag
    ''' throws at GetType.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
           Implements System.Collections.IComparer.Compare
        Dim _xCompose As Windows.Forms.TreeNode = CType(x, Windows.Forms.TreeNode)
        Dim _yCompose As Windows.Forms.TreeNode = CType(y, Windows.Forms.TreeNode)
        Dim _x As DataRow = CType(_xCompose.Tag, DataRow)
        Dim _y As DataRow = CType(_yCompose.Tag, DataRow)
        ' Only x's type picks the branch, so y is assumed to be the same kind of row. Groups and
        ' resources both sort by ORDRE, lowest first.
        If _xCompose.Tag.GetType Is GetType(dsRessource0.GROUPE_RESSOURCERow) Then
            'Comparer pour le classement des groupes de ressources
            If _x("ORDRE") > _y("ORDRE") Then
                Return 1
            ElseIf _x("ORDRE") < _y("ORDRE") Then
                Return -1
            Else
                Return 0
            End If
        Else
            'Comparer pour le classement des ressources
            If _x("ORDRE") > _y("ORDRE") Then
                Return 1
            ElseIf _x("ORDRE") < _y("ORDRE") Then
                Return -1
            Else
                Return 0
            End If
        End If

    End Function

End Class
