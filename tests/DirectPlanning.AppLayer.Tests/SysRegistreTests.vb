Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.SysRegistre

''' <summary>
''' Registre système : valeurs par défaut, écriture et relecture sous toutes les orthographes
''' d'une clé, lignes SYS_REGISTRE rangées sous les Descriptions, valeurs relues typées.
''' </summary>
Public Class SysRegistreTests

    Private Shared Function f_Registre(ByRef p_ds As dsSYS_REGISTRE) As SysRegistre
        p_ds = New dsSYS_REGISTRE
        Return New SysRegistre(p_ds)
    End Function

    ' Noms de tous les membres de même valeur que p_eValeur (l'orthographe d'origine et ses alias).
    Private Shared Function f_Alias(ByVal p_eValeur As [Enum]) As List(Of String)
        Dim l_oNoms As New List(Of String)
        For Each l_strNom As String In [Enum].GetNames(p_eValeur.GetType)
            If [Enum].Parse(p_eValeur.GetType, l_strNom).Equals(p_eValeur) Then l_oNoms.Add(l_strNom)
        Next
        Return l_oNoms
    End Function

    <Fact>
    Public Sub Une_cle_jamais_ecrite_rend_la_valeur_par_defaut_attendue_par_les_ecrans()
        Dim l_ds As dsSYS_REGISTRE = Nothing
        Dim l_oReg As SysRegistre = f_Registre(l_ds)

        ' Pas du Gantt (frmGantt.AffichageEvidence : CShort(...)), couleur d'alerte (Color.FromArgb(...)),
        ' colonnes de liste (DirectCast(..., Boolean())), libellé de zone (.ToString.Trim).
        Assert.Equal(15, l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AVANCEMENT_TACHES, eCleSysRegistre_Taches.UnitesParPas))
        Assert.IsType(Of Integer)(l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_TROP_TARD_COULEUR))
        Assert.Empty(DirectCast(l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Liste_Ressource, eCleSysRegistre_Liste_Colonnes.Largeur), Boolean()))
        Assert.Equal(String.Empty, l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.JoursFeries, eSousChapitreSysRegistre_Jours_Feries.Affichage, "pays_selectionner"))
        Assert.Equal(3, l_oReg.QUALITE_RECHERCHE)
        Assert.Equal(0, l_ds.SYS_REGISTRE.Rows.Count)
    End Sub

    <Fact>
    Public Sub Une_valeur_ecrite_se_relit_sous_chaque_orthographe_de_la_cle()
        Dim l_ds As dsSYS_REGISTRE = Nothing
        Dim l_oReg As SysRegistre = f_Registre(l_ds)

        ' L'assistant d'enregistrement écrit le nom, l'assistant d'ouverture et le visualiseur le
        ' relisent sous d'autres noms.
        l_oReg.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.NomPlanning, "Atelier")
        For Each l_strChapitre As String In f_Alias(eChapitreSysRegistre.Information)
            For Each l_strSousChapitre As String In f_Alias(eSousChapitreSysRegistre_Information.Base)
                For Each l_strCle As String In f_Alias(eCleSysRegistre_Information_Base.NomPlanning)
                    Assert.Equal("Atelier", l_oReg.Get_Valeur_Registre([Enum].Parse(GetType(eChapitreSysRegistre), l_strChapitre), _
                                                                       [Enum].Parse(GetType(eSousChapitreSysRegistre_Information), l_strSousChapitre), _
                                                                       [Enum].Parse(GetType(eCleSysRegistre_Information_Base), l_strCle)))
                Next
            Next
        Next

        ' La ligne est rangée sous les Descriptions que les requêtes des assistants recherchent.
        Dim l_oLigne As dsSYS_REGISTRE.SYS_REGISTRERow = l_ds.SYS_REGISTRE(0)
        Assert.Equal(1, l_ds.SYS_REGISTRE.Rows.Count)
        Assert.Equal(AppLayer.claEnumAcces.GetDescription(eChapitreSysRegistre.Information), l_oLigne.CHAPITRE)
        Assert.Equal(AppLayer.claEnumAcces.GetDescription(eSousChapitreSysRegistre_Information.Information_base), l_oLigne.SOUS_CHAPITRE)
        Assert.Equal(AppLayer.claEnumAcces.GetDescription(eCleSysRegistre_Information_Base.Nom), l_oLigne.CLE)

        ' Une zone de ressource écrite par son numéro (ctlConfigRessource : 6 + i - 1) se relit
        ' sous ses noms de zone.
        Dim l_eCle As eCleSysRegistre_Ressource = 6 + 3 - 1
        l_oReg.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, l_eCle, "Couleur")
        Assert.Equal("Couleur", l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB3))
        Assert.Equal("Couleur", l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.Ressources, eSousChapitreSysRegistre_General.Vue, eCleSysRegistre_Ressource.Libelle_Zone_Parametre_3))
    End Sub

    <Fact>
    Public Sub Les_valeurs_se_relisent_dans_le_type_de_la_cle()
        Dim l_ds As dsSYS_REGISTRE = Nothing
        Dim l_oReg As SysRegistre = f_Registre(l_ds)

        ' Un tableau de drapeaux (couleur automatique par entité) revient en tableau.
        l_oReg.Set_Valeur_Registre(eChapitreSysRegistre.REGISTRE_CONFIGURATION, eSousChapitreSysRegistre_General.CONFIGURATION_AFFICHAGE, eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE, New Boolean() {True, False, True})
        Assert.Equal(New Boolean() {True, False, True}, DirectCast(l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AttributionCouleur, eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE), Boolean()))

        ' Des minutes écrites en Double (TimeSpan.TotalMinutes) reviennent en entier.
        l_oReg.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Nuit, New TimeSpan(21, 30, 0).TotalMinutes)
        Assert.Equal(1290, l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.Calendrier, eSousChapitreSysRegistre_General.Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Nuit))

        ' Une date et un booléen restent des date et booléen.
        Dim l_dte As New Date(2024, 3, 1, 8, 15, 0)
        l_oReg.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.DateCreation, l_dte)
        Assert.Equal(l_dte, l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.VSP_INFORMATION, eSousChapitreSysRegistre_Information.VSP_BASE, eCleSysRegistre_Information_Base.VSP_CREE))
        l_oReg.Mode_Calage_Droite = True
        Assert.True(l_oReg.Mode_Calage_Droite)

        ' Effacer une clé lui rend sa valeur par défaut.
        l_oReg.Set_Valeur_Registre(eChapitreSysRegistre.Information_Base, eSousChapitreSysRegistre_Information.Base_Information, eCleSysRegistre_Information_Base.DateCreation, Nothing)
        Assert.Equal(Date.MinValue, l_oReg.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.DateCreation))
    End Sub

    <Fact>
    Public Sub Les_dates_de_l_aide_a_la_planification_se_lisent_en_ligne_horaire()
        Dim l_ds As dsSYS_REGISTRE = Nothing
        Dim l_oReg As SysRegistre = f_Registre(l_ds)

        ' frmGantt : dr = _oPlanning.SysRegistre, puis dr.Date_Debut_Ordonnancement.
        l_oReg.Date_Debut_Ordonnancement = New Date(2024, 5, 6, 8, 0, 0)
        l_oReg.Delta_Jours_Ordonancement = 10
        Dim l_oLigne As dsRegistreHoraire.SYS_REGISTRE_HORAIRERow = l_oReg
        Assert.Equal(New Date(2024, 5, 6, 8, 0, 0), l_oLigne.DATE_DEBUT_ORDONNANCEMENT)
        Assert.Equal(New Date(2024, 5, 16, 8, 0, 0), l_oLigne.DATE_FIN_ORDONNANCEMENT)
    End Sub

End Class
