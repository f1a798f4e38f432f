' Sort key for database names that orders them first by the text before a trailing run of digits,
' then by the value of those digits. Numbered names therefore sort numerically rather than as
' plain text. While comparing, CompareTo also stores this key's trailing number in _strNumeroBase.
' Only another key of the same type can be compared.
Imports System.Text.RegularExpressions

Public Class claKeyBaseSQLSERVER
    Implements IComparable

    Public _strNomBase As String
    Public _strNumeroBase As Integer

    Public Sub New(ByVal p_Nom As String)
        _strNomBase = p_Nom
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements _
    IComparable.CompareTo
        If TypeOf obj Is claKeyBaseSQLSERVER Then
            Dim p_Key1 As New claKeyBaseSQLSERVER("")
            p_Key1 = obj
            Dim Recherche As New Regex("(\d+)$")
            Dim M1 As Match = Recherche.Match(_strNomBase)
            Dim M2 As Match = Recherche.Match(p_Key1._strNomBase)

            If M1.Groups.Count > 1 And M2.Groups.Count > 1 Then
                _strNumeroBase = CInt(M1.Groups(1).Value.ToString())
                Dim ret As Integer = Left(_strNomBase, M1.Captures(0).Index) _
                    .CompareTo(Left(p_Key1._strNomBase, M2.Captures(0).Index))
                ' With equal prefixes, the digits are compared as integers: "DB2" against "DB10"
                ' gives 2 against 10, so DB2 comes first.
                If ret = 0 Then Return CInt(M1.Groups(1).Captures(0).Value).CompareTo(CInt(M2.Groups(1).Captures(0).Value))

                Return ret
            Else
                ' A name without a final number is compared whole, before the numbered names it
                ' prefixes.
                Dim ret As Integer = Left(_strNomBase, If(M1.Success, M1.Index, _strNomBase.Length)) _
                    .CompareTo(Left(p_Key1._strNomBase, If(M2.Success, M2.Index, p_Key1._strNomBase.Length)))
                If ret = 0 Then Return M1.Success.CompareTo(M2.Success)

                Return ret
            End If
        End If
        ' Any other argument throws, including Nothing, because TypeOf is False for it.
        Throw New ArgumentException("L'objet ne peut etre trie")
    End Function
End Class
