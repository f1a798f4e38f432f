Imports System.Globalization
Imports System.Threading
Imports Xunit
Imports CalreVo.Kernel

''' <summary>DateTimeTools (ISO weeks of the calendars), SqlTools (row filters) and DatasetTools.</summary>
Public Class OutilsTests

    <Fact>
    Public Sub DateTimeTools_semaines_ISO_commencant_le_lundi()
        ' 1 January 2015 is a Thursday: week 1 starts on Monday 29 December 2014.
        Assert.Equal(#12/29/2014#, DateTimeTools.GetFirstDayOfFirstWeek(2015))
        ' 1 January 2016 is a Friday: week 1 starts on Monday 4 January.
        Assert.Equal(#1/4/2016#, DateTimeTools.GetFirstDayOfFirstWeek(2016))
        ' Sunday is day 7 of the week that began on the Monday before; the time is dropped.
        Assert.Equal(7, DateTimeTools.GetDayOfWeek(#3/10/2024 3:00:00 PM#))
        Assert.Equal(1, DateTimeTools.GetDayOfWeek(#3/4/2024#))
        Assert.Equal(#3/4/2024#, DateTimeTools.GetFirstDayOfWeek(#3/10/2024 3:00:00 PM#))
        ' Durations are written in hours beyond 24.
        Assert.Equal("26:05", DateTimeTools.TimeSpanToString(TimeSpan.FromMinutes(1565)))
        Assert.Equal(#3/7/2024 8:30:00 AM#, Date.Parse(DateTimeTools.DateTimeToISO(#3/7/2024 8:30:00 AM#), CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub SqlTools_litteraux_des_filtres_de_lignes()
        Dim oCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim dt As New DataTable
        dt.Columns.Add("NOM", GetType(String))
        dt.Columns.Add("ACTIF", GetType(Boolean))
        dt.Columns.Add("DATE_FIN", GetType(Date))
        dt.Rows.Add("O'Neil", True, #3/5/2024 10:00:00 AM#)
        dt.Rows.Add("Dupont", False, #5/3/2024 10:00:00 AM#)
        dt.Rows.Add("Martin", True, #5/3/2024 10:00:00 AM#)

        Try
            ' Dates must not depend on the culture (5 March, not 3 May, under fr-FR).
            Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
            Assert.Single(dt.Select("NOM = " & SqlTools.PrepareString("O'Neil")))
            Assert.Single(dt.Select("DATE_FIN < " & SqlTools.PrepareDate(#4/1/2024#)))
            Assert.Equal(3, dt.Select("DATE_FIN >= " & SqlTools.PrepareDateTime(#3/5/2024 10:00:00 AM#)).Length)
            Assert.Equal(2, dt.Select("DATE_FIN >= " & SqlTools.PrepareDateTime(#3/5/2024 10:00:01 AM#)).Length)
        Finally
            Thread.CurrentThread.CurrentCulture = oCulture
        End Try

        ' addAnd keeps an OR of the filter together; an empty condition leaves the filter.
        Dim strFiltre As String = "NOM = 'Dupont' OR NOM = 'O''Neil'"
        SqlTools.addAnd(strFiltre, "ACTIF = True")
        SqlTools.addAnd(strFiltre, "")
        Assert.Equal("O'Neil", dt.Select(strFiltre).Single()("NOM"))
        Dim strVide As String = ""
        SqlTools.addAnd(strVide, "ACTIF = True")
        Assert.Equal("ACTIF = True", strVide)
    End Sub

    <Fact>
    Public Sub DatasetTools_HasChanges_ignore_une_valeur_reecrite_a_l_identique()
        Dim ds As New DataSet
        Dim dt As DataTable = ds.Tables.Add("TACHE")
        dt.Columns.Add("ID_TACHE", GetType(Integer))
        dt.Columns.Add("LIB_TACHE", GetType(String))
        dt.Rows.Add(1, "Découpe")
        dt.Rows.Add(2, "Pliage")
        ds.AcceptChanges()

        Assert.False(DatasetTools.HasChanges(ds))
        Assert.False(DatasetTools.HasChanges(Nothing))
        dt.Rows(0)("LIB_TACHE") = "Découpe"
        Assert.True(ds.HasChanges())
        Assert.False(DatasetTools.HasChanges(ds))
        dt.Rows(0)("LIB_TACHE") = "Soudure"
        Assert.True(DatasetTools.HasChanges(ds))

        ds.RejectChanges()
        dt.Rows(1).Delete()
        Assert.True(DatasetTools.HasChanges(ds))
        Assert.Equal(1, DatasetTools.GetRowCount(dt))
        ds.RejectChanges()
        dt.Rows.Add(3, "Peinture")
        Assert.True(DatasetTools.HasChanges(ds))
    End Sub

    <Fact>
    Public Sub DatasetTools_CopyRow_recopie_les_colonnes_communes_hors_auto_increment()
        ' As the Gantt's paste copies a link row into a new row of the planning's table.
        Dim dtCopie As New DataTable
        dtCopie.Columns.Add("ID_LIEN", GetType(Integer))
        dtCopie.Columns.Add("ID_TACHE_AMONT", GetType(Integer))
        dtCopie.Columns.Add("DELAI", GetType(Double))
        Dim dtPlanning As New DataTable
        dtPlanning.Columns.Add("ID_LIEN", GetType(Integer)).AutoIncrement = True
        dtPlanning.Columns.Add("ID_TACHE_AMONT", GetType(Integer))
        dtPlanning.Columns.Add("DELAI", GetType(Double))
        dtPlanning.Columns.Add("COMMENTAIRE", GetType(String))
        dtPlanning.Rows.Add(Nothing, 7, 1.0, "")

        Dim drNouveau As DataRow = dtPlanning.NewRow()
        DatasetTools.CopyRow(dtCopie.Rows.Add(0, 12, 2.5), drNouveau)
        dtPlanning.Rows.Add(drNouveau)

        Assert.Equal(12, drNouveau("ID_TACHE_AMONT"))
        Assert.Equal(2.5, drNouveau("DELAI"))
        Assert.Equal(1, drNouveau("ID_LIEN"))
    End Sub

End Class
