Imports System.IO
Imports Xunit
Imports CalreVo.Kernel

''' <summary>The services of claBag (progress window, journal) and the framework classes the forms rest on.</summary>
Public Class ServicesTests

    <Fact>
    Public Sub Progression_rapporte_la_demande_d_arret()
        Dim oProgression As New claProgression

        ' As the long treatments do: title, state, cancel button, then steps.
        oProgression.Titre = "Export Excel"
        oProgression.EtatText = "Etat"
        oProgression.AfficherBoutonAnnuler = True
        ' Before Start the window stays hidden, even after a step has been set.
        oProgression.ModifierProgression1(0, "Initialisation")
        Assert.False(oProgression.Visible)
        oProgression.Start()
        Assert.True(oProgression.Visible)
        ' A value of 150 is brought down to 100.
        oProgression.ModifierProgression1(150, "Finalisation")
        Assert.Equal(100, oProgression.Valeur_Courante1)
        Assert.False(oProgression.ArretDemande)

        ' The progress window is found among the open forms by the title set above; Single fails
        ' if another open form has the same caption.
        Dim frmFenetre As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Export Excel")
        ' The window's only button is the cancel button, and clicking it sets ArretDemande.
        frmFenetre.Controls.OfType(Of Button)().Single().PerformClick()
        Assert.True(oProgression.ArretDemande)

        oProgression.Stop()
        Assert.False(oProgression.Visible)
        ' Starting again clears the earlier stop request.
        oProgression.Start()
        Assert.False(oProgression.ArretDemande)
        oProgression.Stop()
        ' Stop only hides the window, so the test disposes the form itself.
        frmFenetre.Dispose()
    End Sub

    <Fact>
    Public Sub Journal_repart_vide_ou_ajoute_selon_sa_creation()
        Dim strFichier As String = Path.Combine(Path.GetTempPath(), "kernel_tests_journal.txt")

        Dim oJournal As New claJournal(strFichier, False)
        oJournal.ResetChrono()
        oJournal.StartChrono("frmMain  : Début Planning_Ouvrir")
        oJournal.StopChrono("frmMain  : Fin   Planning_Ouvrir")
        Dim oSuite As New claJournal(strFichier, True)
        oSuite.AjouterInfo("Démarrage de Directplanning")

        Dim tabLignes() As String = File.ReadAllLines(strFichier)
        Assert.Equal(3, tabLignes.Length)
        ' The second line, written by StopChrono, carries the elapsed time after "[chrono ".
        Assert.Contains("Fin   Planning_Ouvrir [chrono ", tabLignes(1))
        Assert.EndsWith(" Démarrage de Directplanning", tabLignes(2))

        ' A new journal created with False empties the file, so only its own line remains.
        Dim oNouveau As New claJournal(strFichier, False)
        oNouveau.AjouterInfo("RUN…")
        Assert.Single(File.ReadAllLines(strFichier))
        File.Delete(strFichier)
    End Sub

    <Fact>
    Public Sub Cryptographie_relit_ce_qu_elle_a_chiffre_avec_la_meme_cle()
        Dim oCrypto As New ClaCryptographie("cle", "vecteur")

        Assert.True(oCrypto.EncrypteChaine("mot de passé"))
        Assert.NotEqual("mot de passé", oCrypto.ChaineEncryptee)
        Dim strChiffre As String = oCrypto.ChaineEncryptee
        Dim oLecture As New ClaCryptographie("cle", "vecteur")
        Assert.True(oLecture.DecrypteChaine(strChiffre))
        Assert.Equal("mot de passé", oLecture.ChaineDecryptee)
        ' Another key, or a text that is not Base64: refused, not thrown.
        Dim oAutre As New ClaCryptographie("autre", "vecteur")
        Assert.False(oAutre.DecrypteChaine(strChiffre) AndAlso oAutre.ChaineDecryptee = "mot de passé")
        ' "admin" is not Base64, so DecrypteChaine returns False without throwing.
        Assert.False(oLecture.DecrypteChaine("admin"))
    End Sub

    <Fact>
    Public Sub claVersion_compare_numero_par_numero()
        ' Parts compare as numbers, so 10 > 9. Missing trailing parts count as equal ("2.1" =
        ' "2.1.0"), and in "1.9.5" against "2.0" the first part, 1 < 2, decides.
        Assert.True(New claVersion("2.10").CompareTo("2.9") > 0)
        Assert.Equal(0, New claVersion("2.1").CompareTo("2.1.0"))
        Assert.True(New claVersion("1.9.5").CompareTo(New claVersion("2.0")) < 0)
    End Sub

    Public Class claListeTest
        Public Property Nom As String
        Public Property Colonnes As New List(Of String)
    End Class

    <Fact>
    Public Sub XmlStream_relit_l_objet_serialise()
        Dim oStream As New claXmlStream()
        ' The "<A>" in the name checks that markup characters survive the round trip.
        Dim oOrigine As New claListeTest With {.Nom = "Liste <A>"}
        oOrigine.Colonnes.Add("COD_TACHE")

        Dim oRelu As New claListeTest
        ' Deserialiser fills an existing instance rather than returning a new one.
        oStream.Deserialiser(oStream.Serialiser(oOrigine), oRelu)

        Assert.Equal("Liste <A>", oRelu.Nom)
        Assert.Equal({"COD_TACHE"}, oRelu.Colonnes)
    End Sub

End Class
