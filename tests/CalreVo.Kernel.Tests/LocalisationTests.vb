Imports Xunit
Imports CalreVo.Kernel

''' <summary>ClaLocalisation.GetText as the forms call it: Local.GetText(ID_RES, "_#nnnn", default, args...).</summary>
Public Class LocalisationTests

    <Fact>
    Public Sub GetText_lit_la_ressource_inscrite_sinon_le_texte_par_defaut()
        Dim oLocal As New ClaLocalisation("fr")

        ' As Main does: the resources are looked up among the loaded assemblies.
        oLocal.AddRessource(0, "CalreVo.Kernel.Tests.Textes", "Textes", AppDomain.CurrentDomain.GetAssemblies())
        ' Registered under another root namespace: found by its short name.
        oLocal.AddRessource(1, "DirectPlanning.DPAppData.Textes", "Textes", AppDomain.CurrentDomain.GetAssemblies())

        Assert.Equal("Fichier en erreur : plan.dpl2", oLocal.GetText(0, "_#0445", "Erreur fichier %1", "plan.dpl2"))
        Assert.Equal("Fichier en erreur : x", oLocal.GetText(1, "_#0445", "Erreur fichier %1", "x"))
        ' Unknown code, or a source nobody registered: the default text of the call.
        Assert.Equal("Erreur fichier x", oLocal.GetText(0, "_#9999", "Erreur fichier %1", "x"))
        Assert.Equal("Erreur fichier x", oLocal.GetText(2, "_#0445", "Erreur fichier %1", "x"))
    End Sub

    <Fact>
    Public Sub GetText_remplace_les_arguments_et_les_sauts_de_ligne()
        Dim oLocal As New ClaLocalisation("fr")

        ' %10 is not taken for %1 followed by 0; %/ is a line break.
        Assert.Equal("a-j%/".Replace("%/", vbCrLf), oLocal.GetText(0, "_#0001", "%1-%10%/", "a", "b", "c", "d", "e", "f", "g", "h", "i", "j"))
        ' A placeholder without its argument stays; Nothing and DBNull give an empty text.
        Assert.Equal("x [] [] %4", oLocal.GetText(0, "_#0001", "%1 [%2] [%3] %4", "x", Nothing, DBNull.Value))
        ' The forms also pass an empty String() for "no argument".
        Assert.Equal("Libellé %1", oLocal.GetText(0, "_#0931", "Libellé %1", New String() {}))
    End Sub

End Class
