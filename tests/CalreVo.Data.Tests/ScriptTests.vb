Imports Xunit
Imports CalreVo.Data

''' <summary>claDataScript as a product's script object uses it.</summary>
Public Class ScriptTests

    ''' <summary>A product's script object (DirectPlanning's derives from claDataScript the same way).</summary>
    Private Class claScriptProduit
        Inherits claDataScript
    End Class

    <Fact>
    Public Sub Creation_Structure_sans_modele_remet_la_progression_a_zero_et_echoue()
        Dim oScript As New claScriptProduit()
        Dim intRaz As Integer = 0
        Dim lstDescriptions As New List(Of Object)
        AddHandler oScript.RazProgression, Sub() intRaz += 1
        AddHandler oScript.SetDescription, Sub(ByRef e As DataScriptEventArg) lstDescriptions.Add(e.Valeur)

        Assert.False(oScript.Creation_Structure(False))

        Assert.Equal(1, intRaz)
        Assert.Equal(New Object() {String.Empty}, lstDescriptions.ToArray())
    End Sub

    <Fact>
    Public Sub Un_modele_reduit_a_sa_racine_est_refuse_sans_exception()
        Dim strNom As String = "modele_sans_declaration.xml"
        Dim strFichier As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, strNom)
        System.IO.File.WriteAllText(strFichier, "<Structure><Tables/></Structure>")
        Try
            Dim oScript As New claScriptProduit()
            oScript.Fichier_Modele = System.IO.Path.DirectorySeparatorChar & strNom

            ' Un seul noeud de premier niveau (pas de déclaration XML) : le modèle est refusé
            Assert.False(oScript.Creation_Structure(False))
            Assert.Null(oScript.Informations_Fichier(strFichier))
        Finally
            System.IO.File.Delete(strFichier)
        End Try
    End Sub

End Class
