Imports Xunit
Imports DirectPlanning

''' <summary>
''' Datasets typés : relations parcourues par les formulaires de calendrier et de ressources,
''' membres écrits à la main (colonnes numérotées, nouvelles lignes).
''' </summary>
Public Class DatasetsTests

    <Fact>
    Public Sub Une_semaine_type_retrouve_le_jour_type_de_chaque_jour_par_sa_relation()
        Dim l_ds As New dsCalendrier
        ' Both day types are added before the week row, so each of the seven J columns can resolve
        ' to a parent row once the week is added.
        l_ds.JOUR_TYPE.AddJOUR_TYPERow("JT_TRAV", "Travaillé", 0, 0, False, False, False, False, False, 1)
        l_ds.JOUR_TYPE.AddJOUR_TYPERow("JT_NT", "Non travaillé", 0, 0, False, False, False, False, False, 2)
        Dim l_oSemaine As dsCalendrier.SEMAINE_TYPERow = l_ds.SEMAINE_TYPE.NewSEMAINE_TYPERow
        l_oSemaine.COD_SEMAINE_TYPE = "ST_5J"
        ' Column names are built as "J" & i & "_COD_JOUR_TYPE", so this enum range must produce
        ' the suffixes used below (J3, J7). Days up to 5 get the worked type and the rest get the
        ' non-worked type.
        For i As Integer = eJOUR.LUNDI_id To eJOUR.DIMANCHE_id
            l_oSemaine("J" & i & "_COD_JOUR_TYPE") = If(i <= 5, "JT_TRAV", "JT_NT")
        Next
        l_ds.SEMAINE_TYPE.AddSEMAINE_TYPERow(l_oSemaine)

        ' frmDetailCalendrier : GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & i)(0).LIB_JOUR_TYPE.
        Dim l_enrJourType As dsCalendrier.JOUR_TYPERow = l_oSemaine.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & 3)(0)
        ' Day 3 is at most 5, so its parent through relation J3 is JT_TRAV, whose label is
        ' "Travaillé".
        Assert.Equal("Travaillé", l_enrJourType.LIB_JOUR_TYPE)
        ' Day 7 is above 5, so the typed J7 accessor lands on JT_NT.
        Assert.Equal("JT_NT", l_oSemaine.JOUR_TYPERowByJOUR_TYPE_SEMAINE_TYPE_J7.COD_JOUR_TYPE)
        ' Only one week row points at JT_TRAV through J1, so the child array has length 1, and 1 +
        ' 4 gives the expected 5.
        Assert.Equal(5, l_ds.JOUR_TYPE.FindByCOD_JOUR_TYPE("JT_TRAV").GetSEMAINE_TYPERowsByJOUR_TYPE_SEMAINE_TYPE_J1.Length + 4)

        ' Only the weekly type code is set on this calendar week; the exceptional type code stays
        ' unset.
        Dim l_oSemaineCal As dsCalendrier.CALENDRIER_SEMAINERow = l_ds.CALENDRIER_SEMAINE.NewCALENDRIER_SEMAINERow
        l_oSemaineCal.COD_CALENDRIER = "CAL1"
        l_oSemaineCal.DATE_DEBUT_SEMAINE = New Date(2024, 1, 1)
        l_oSemaineCal.COD_SEMAINE_TYPE_HEBDO = "ST_5J"
        l_ds.CALENDRIER_SEMAINE.AddCALENDRIER_SEMAINERow(l_oSemaineCal)
        Assert.Equal("ST_5J", l_oSemaineCal.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO.COD_SEMAINE_TYPE)
        ' With no exceptional code there is no parent row, so the accessor returns Nothing instead
        ' of failing.
        Assert.Null(l_oSemaineCal.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE)
    End Sub

    <Fact>
    Public Sub Une_ressource_retrouve_son_groupe_et_ses_donnees_parametrables()
        Dim l_ds As New dsRessource
        l_ds.GROUPE_RESSOURCE.AddGROUPE_RESSOURCERow("SEC1", "Découpe", 0, 1)
        Dim l_oRes As dsRessource.RESSOURCERow = l_ds.RESSOURCE.NewRESSOURCERow
        l_oRes.COD_RESSOURCE = "M1"
        l_oRes.COD_GROUPE_RESSOURCE = "SEC1"
        l_oRes.COD_CALENDRIER = "CAL1"
        ' The indexer writes the numbered column, as the DONNEE_PARAM_4 check below shows: index 4
        ' maps to suffix _4.
        l_oRes.DONNEE_PARAM(4) = "400 V"
        l_ds.RESSOURCE.AddRESSOURCERow(l_oRes)

        Assert.Equal("Découpe", l_oRes.GROUPE_RESSOURCERow.LIB_GROUPE_RESSOURCE)
        Assert.Same(l_oRes, l_oRes.GetParentRow("GROUPE_RESSOURCE_RESSOURCE").GetChildRows("GROUPE_RESSOURCE_RESSOURCE")(0))
        Assert.Equal("400 V", l_oRes.DONNEE_PARAM_4)
        ' An index that was never written reads back as String.Empty, not DBNull.
        Assert.Equal(String.Empty, l_oRes.DONNEE_PARAM(5))
        Assert.Same(l_oRes, l_ds.RESSOURCE.FindByCodCalendrier("CAL1")(0))

        ' Une ressource supprimée ne compte plus.
        l_ds.AcceptChanges()
        ' AcceptChanges first makes the row Unchanged, so Delete marks it Deleted but leaves it in
        ' Rows. GetRowCount and FindByCodCalendrier must therefore skip deleted rows to give 0 and
        ' an empty result.
        l_oRes.Delete()
        Assert.Equal(0, l_ds.RESSOURCE.GetRowCount)
        Assert.Empty(l_ds.RESSOURCE.FindByCodCalendrier("CAL1"))
    End Sub

    <Fact>
    Public Sub Une_nouvelle_liste_inseree_decale_les_suivantes_et_garde_des_libelles_uniques()
        Dim l_ds As New dsListeParametrable
        ' InitNewRow hands out the next ORDRE and ID, so this first list gets ORDRE 1.
        Dim l_oPremiere As dsListeParametrable.LISTE_PARAMETRABLERow = l_ds.LISTE_PARAMETRABLE.InitNewRow
        l_oPremiere.LIB_LISTE_PARAMETRABLE = "Retards"
        l_ds.LISTE_PARAMETRABLE.AddLISTE_PARAMETRABLERow(l_oPremiere)
        Dim l_oSeconde As dsListeParametrable.LISTE_PARAMETRABLERow = l_ds.LISTE_PARAMETRABLE.InitNewRow
        l_oSeconde.LIB_LISTE_PARAMETRABLE = "Urgences"
        l_ds.LISTE_PARAMETRABLE.AddLISTE_PARAMETRABLERow(l_oSeconde)

        ' Duplication de la première (frmDetailListeParametrable : InitNewRowAt(ORDRE + 1)).
        Dim l_oCopie As dsListeParametrable.LISTE_PARAMETRABLERow = l_ds.LISTE_PARAMETRABLE.InitNewRowAt(l_oPremiere.ORDRE + 1)
        l_oCopie.LIB_LISTE_PARAMETRABLE = l_ds.LISTE_PARAMETRABLE.DuplicateLibelle(l_oPremiere.LIB_LISTE_PARAMETRABLE)
        l_ds.LISTE_PARAMETRABLE.AddLISTE_PARAMETRABLERow(l_oCopie)

        Assert.Equal(New Integer() {1, 2, 3}, {l_oPremiere.ORDRE, l_oCopie.ORDRE, l_oSeconde.ORDRE})
        ' This is the third row created, so its ID is 3.
        Assert.Equal(3, l_oCopie.ID_LISTE_PARAMETRABLE)
        Assert.Equal("Retards (2)", l_oCopie.LIB_LISTE_PARAMETRABLE)
        ' A padded, lower-case label still matches "Retards". Excluding the ID of "Urgences"
        ' leaves the first list to match.
        Assert.True(l_ds.LISTE_PARAMETRABLE.ExistsLibelle(" retards ", l_oSeconde.ID_LISTE_PARAMETRABLE))
        ' Excluding the first list's own ID leaves only "Retards (2)" and "Urgences", and neither
        ' equals "Retards".
        Assert.False(l_ds.LISTE_PARAMETRABLE.ExistsLibelle("Retards", l_oPremiere.ID_LISTE_PARAMETRABLE))
    End Sub

End Class
