Imports Xunit
Imports CalreVo.Data

''' <summary>Orders the lists rest on: bases by name then number, update scripts by version then revision.</summary>
Public Class TriTests

    <Fact>
    Public Sub claKeyBaseSQLSERVER_trie_par_prefixe_puis_par_numero()
        ' The keys order the SortedList by name prefix and then by trailing number as a number.
        ' That puts "directplanning10" after "directplanning2", although plain text order would
        ' put it before.
        Dim lstBases As New SortedList(Of claKeyBaseSQLSERVER, String)
        For Each strNom As String In {"directplanning10", "directplanning2", "archive7", "directplanning1"}
            lstBases.Add(New claKeyBaseSQLSERVER(strNom), strNom)
        Next

        Assert.Equal({"archive7", "directplanning1", "directplanning2", "directplanning10"}, lstBases.Values.ToArray())
        ' Comparing a key with a plain String throws ArgumentException instead of returning a
        ' result.
        Assert.Throws(Of ArgumentException)(Function() New claKeyBaseSQLSERVER("directplanning1").CompareTo("directplanning1"))
    End Sub

    <Fact>
    Public Sub claKeyBaseSQLSERVER_nom_sans_numero_egal_a_lui_meme_et_avant_les_numerotes()
        Dim oCle As New claKeyBaseSQLSERVER("directplanning")

        Assert.Equal(0, oCle.CompareTo(oCle))
        Assert.Equal(0, oCle.CompareTo(New claKeyBaseSQLSERVER("directplanning")))
        Assert.True(oCle.CompareTo(New claKeyBaseSQLSERVER("directplanning1")) < 0)
        Assert.True(New claKeyBaseSQLSERVER("directplanning1").CompareTo(oCle) > 0)
    End Sub

    <Fact>
    Public Sub stInformationScriptComparer_trie_par_version_puis_revision()
        ' "x" is not a readable version. It sorts after Nothing but before every readable version.
        Dim oIllisible As stInformationScript = f_Script("x", 0, "1.0", 0)
        Dim o19 As stInformationScript = f_Script("1.9", 5, "1.9", 6)
        Dim o110Rev1 As stInformationScript = f_Script("1.10", 1, "1.10", 2)
        Dim o110Rev3 As stInformationScript = f_Script("1.10", 3, "1.10", 4)
        Dim o110Vers2 As stInformationScript = f_Script("1.10", 3, "2.0", 1)
        ' The list mixes Nothing, the unreadable entry and the readable ones in scrambled order,
        ' so the sort has to place each kind.
        Dim lstScripts As New List(Of stInformationScript) From {o110Vers2, o110Rev3, Nothing, o19, o110Rev1, oIllisible}

        lstScripts.Sort(New stInformationScriptComparer())

        ' 1.9 sorts before 1.10 because versions compare number by number, not as text. Rev1 and
        ' Rev3 share version 1.10 and are ordered by revision. Rev3 and Vers2 share both
        ' application fields, so their result versions 1.10 and 2.0 break the tie.
        Assert.Equal(New stInformationScript() {Nothing, oIllisible, o19, o110Rev1, o110Rev3, o110Vers2}, lstScripts.ToArray())
    End Sub

    ''' <summary>
    ''' Only the four version and revision fields are filled; every other field keeps its default.
    ''' </summary>
    Private Shared Function f_Script(ByVal p_strVersion As String, ByVal p_intRevision As Integer, ByVal p_strVersionResultat As String, ByVal p_intRevisionResultat As Integer) As stInformationScript
        Dim oScript As New stInformationScript
        oScript.strNumVersionApplication = p_strVersion
        oScript.intNumRevisionApplication = p_intRevision
        oScript.strNumVersionResultat = p_strVersionResultat
        oScript.intNumRevisionResultat = p_intRevisionResultat
        Return oScript
    End Function

End Class
