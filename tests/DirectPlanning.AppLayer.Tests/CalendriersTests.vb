Imports System.IO
Imports Xunit
Imports DirectPlanning
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppData

''' <summary>
''' Calendriers : les classes de gestion appelées comme les appellent les écrans de calendrier et
''' claControleurCalendriers. Planning vierge (semaine STANDARD : lundi à vendredi TRAVAIL 8 h -
''' 17 h, samedi et dimanche CHOME), ressources M1 et M2 de calendriers CA1 et CA2, CA1 décrit en
''' 2026 par la semaine STANDARD. La semaine du lundi 12/01/2026 est la semaine 3 de 2026.
''' </summary>
Public Class CalendriersTests
    Inherits SacTests

    Private _oPlanning As ClaAppPlanning

    Public Sub New()
        _oPlanning = f_Nouveau_Planning()
        ' Each suffix drives the whole resource row: "1" gives code M1, label "Presse 1", calendar
        ' CA1 and order 1. "2" likewise gives M2 on CA2.
        For Each l_strCode As String In New String() {"1", "2"}
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.NewRESSOURCERow
            l_oRessource.COD_RESSOURCE = "M" & l_strCode
            l_oRessource.LIB_RESSOURCE = "Presse " & l_strCode
            l_oRessource.COD_CALENDRIER = "CA" & l_strCode
            l_oRessource.ORDRE = CInt(l_strCode)
            _oPlanning.dsRessource.RESSOURCE.AddRESSOURCERow(l_oRessource)
        Next
        ' Only CA1 gets a year here: 2026, described by the STANDARD week type. CA2 starts with no
        ' year, so any test that writes CA2 weeks must first add a year, as f_Semaine_Annuelle
        ' does.
        _oPlanning.dsCalendrier.CALENDRIER_ANNEE.AddCALENDRIER_ANNEERow("CA1", 2026, _oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("STANDARD"))
    End Sub

#Region "Outils"

    ''' <summary>
    ''' Returns a new management object loaded for the given code and fails the test at once if
    ''' loading fails. Tests reload through it after Enregistrer to read back what was written into
    ''' the planning datasets.
    ''' </summary>
    Private Function f_Calendrier(ByVal p_strCode As String) As claAppGestionCalendrier
        Dim l_oCalendrier As New claAppGestionCalendrier(_oBag, _oPlanning)
        Assert.True(l_oCalendrier.Charger(p_strCode))
        Return l_oCalendrier
    End Function

    ''' <summary>
    ''' A new, empty SortedList of week objects is passed on every call, so nothing is shared
    ''' between two lookups.
    ''' </summary>
    Private Function f_JourType(ByVal p_strCalendrier As String, ByVal p_dte As Date) As String
        Return f_Calendrier(p_strCalendrier).getJourType(p_dte, New SortedList(Of String, claAppGestionSemaine))
    End Function

    ' claControleurCalendriers.set_Semaine_Hebdomadaire
    Private Function f_Semaine_Hebdomadaire(ByVal p_oCal As claAppGestionCalendrier, ByVal p_dte As Date, ByVal p_strCodeSem As String) As Boolean
        ' The year of the date must be selectable first. When the calendar has no year for that
        ' date, the helper returns False before any week row is created; the 2027 case in the
        ' first test relies on this.
        If Not p_oCal.Annees.SetAnneeCourante(p_oCal.GetCalendarYear(p_dte)) Then Return False
        ' AndAlso short-circuits, so Ajouter runs only when Find did not locate the week. An
        ' existing week is reused, not duplicated.
        If Not p_oCal.Semaines.Find(p_dte) AndAlso Not p_oCal.Semaines.Ajouter(p_oCal.CodeCalendrier, p_dte) Then Return False
        p_oCal.Semaines.CodeSemaineHebdomadaire = p_strCodeSem
        ' The week is validated and saved before the calendar itself is validated and saved,
        ' following the same order as the controller.
        If Not p_oCal.Semaines.Valider Then Return False
        p_oCal.Semaines.Enregistrer()
        If Not p_oCal.Valider() Then Return False
        Return p_oCal.Enregistrer()
    End Function

    ' claControleurCalendriers.set_Ferie
    Private Function f_Ferie(ByVal p_oCal As claAppGestionCalendrier, ByVal p_dteJour As Date, ByVal p_blnActif As Boolean) As Boolean
        ' l_intJour is the 1-based position of the day in its week. For 14/01/2026, the week
        ' starts on Monday 12/01, giving a difference of 2 days, hence day 3.
        Dim l_dteSemaine As Date = CalreVo.Kernel.DateTimeTools.GetFirstDayOfWeek(p_dteJour)
        Dim l_intJour As Integer = CInt((p_dteJour - l_dteSemaine).TotalDays) + 1
        Dim l_strCode As String = String.Empty
        Dim l_blnJour As Boolean
        ' The year is taken from the week start, not from the day itself, so every day of a week
        ' resolves to the same year row.
        If Not p_oCal.Annees.SetAnneeCourante(p_oCal.GetCalendarYear(l_dteSemaine)) Then Return False
        ' A missing week row is created, validated and saved before an exceptional week can be
        ' attached to it.
        If Not p_oCal.Semaines.Find(l_dteSemaine) Then
            If Not p_oCal.Semaines.Ajouter(p_oCal.CodeCalendrier, l_dteSemaine) OrElse Not p_oCal.Semaines.Valider Then Return False
            p_oCal.Semaines.Enregistrer()
        End If
        ' An exceptional week is added only when none is active yet. Its week type is stored under
        ' a code built from the calendar and the week start, such as CA1-2026-01-12-ST.
        If Not p_oCal.Semaines.SemaineExceptionnelleActive AndAlso Not p_oCal.Semaines.Ajoute_Semaine_Exceptionnelle Then Return False
        If p_blnActif Then
            p_oCal.Semaines.Definit_Jour(l_intJour, True, claAppGestionJour.JOUR_FERIE)
        ElseIf p_oCal.Semaines.Est_Jour_Definit(l_intJour, l_strCode, l_blnJour, False) AndAlso l_strCode = claAppGestionJour.JOUR_FERIE Then
            p_oCal.Semaines.Definit_Jour(l_intJour, True, String.Empty)
        End If
        If Not p_oCal.Semaines.Valider Then Return False
        p_oCal.Semaines.Enregistrer()
        ' Once the exceptional week defines no day any more, it is deleted. Removing the only
        ' holiday therefore leaves no SEMAINE_TYPE row behind. The outcome of this last save does
        ' not change the True result.
        If p_oCal.Semaines.Exceptionnelle_Est_Vide Then
            p_oCal.Semaines.Supprimer_Exceptionnelle()
            If p_oCal.Semaines.Valider() Then p_oCal.Semaines.Enregistrer()
        End If
        Return True
    End Function

    ' claControleurCalendriers.set_Semaine_Annuelle
    Private Function f_Semaine_Annuelle(ByVal p_strCal As String, ByVal p_intAnnee As Integer, ByVal p_strCodeSem As String) As Boolean
        Dim l_oCal As claAppGestionCalendrier = f_Calendrier(p_strCal)
        ' The year is selected if it exists; otherwise it is added. A calendar without years, such
        ' as CA2, gets its first year this way.
        If Not l_oCal.Annees.SetAnneeCourante(p_intAnnee) AndAlso Not l_oCal.Annees.Ajouter(p_strCal, p_intAnnee) Then Return False
        l_oCal.Annees.Enregistrement.COD_SEMAINE_TYPE_ANNUELLE = p_strCodeSem
        ' An unknown week type code makes calendar validation fail. Nothing is then saved, which
        ' is what leaves CA2 without a 2028 row in the batch test.
        If Not l_oCal.Valider Then Return False
        Return l_oCal.Enregistrer()
    End Function

    ' Nouveau jour type standard (frmListeJoursTypeV2 -> frmDetailJourTypeV2), journée 8 h - 16 h
    Private Function f_Nouveau_Jour(ByVal p_strLibelle As String) As claAppGestionJour
        Dim l_oJour As New claAppGestionJour(_oBag, _oPlanning)
        ' A new day type is created with an empty code, no owning week and the Chantier kind. Its
        ' code is generated only when it is saved.
        Assert.True(l_oJour.Ajouter("", "", Nothing, eJourType.Chantier))
        l_oJour.LIB_JOUR_TYPE = p_strLibelle
        l_oJour.FLAG_FACTION_JOUR_ACTIVE = True
        l_oJour.Details_Jour(eFaction.Jour).DP_HEURE_DEBUT_FACTION = TimeSpan.FromHours(8)
        l_oJour.Details_Jour(eFaction.Jour).DP_HEURE_FIN_FACTION = TimeSpan.FromHours(16)
        ' The failure message from Dernier_Message is shown by the assertion when validation
        ' rejects the day.
        Assert.True(l_oJour.Valider(), l_oJour.Dernier_Message)
        Assert.True(l_oJour.Enregistrer())
        Return l_oJour
    End Function

    Private Function f_Travaille(ByVal p_strCalendrier As String, ByVal p_dte As Date) As Boolean
        ' Checks a precise instant rather than a whole day. This is what tells partial-day
        ' schedules apart, for example 11:00 versus 14:00 on a day ending at 12:00.
        Return New claAppChrono(_oPlanning.dsCalendrier).Calendrier_IsWorktime(p_dte, p_strCalendrier)
    End Function

#End Region

#Region "Calendriers (J51, J52, J56, J57)"

    <Fact()>
    Public Sub SemaineHebdomadaire_Sur_Plusieurs_Semaines_Remplace_La_Semaine_Annuelle()
        Dim l_oCal As claAppGestionCalendrier = f_Calendrier("CA1")
        ' 05/01 and 14/01 fall in two consecutive weeks (starting 05/01 and 12/01), and both are
        ' switched to the ST_24H week type.
        Assert.True(f_Semaine_Hebdomadaire(l_oCal, #1/5/2026#, "ST_24H"))
        Assert.True(f_Semaine_Hebdomadaire(l_oCal, #1/14/2026#, "ST_24H"))

        ' 10/01 and 18/01 are a Saturday and a Sunday inside the overridden weeks, so they read
        ' JT_24H instead of CHOME. 24/01 is in the following week, which keeps the annual STANDARD
        ' week.
        Assert.Equal("JT_24H", f_JourType("CA1", #1/10/2026#))
        Assert.Equal("JT_24H", f_JourType("CA1", #1/18/2026#))
        Assert.Equal("CHOME", f_JourType("CA1", #1/24/2026#))
        ' 22:00 on Saturday 10/01 is worked only because the 24-hour week replaced the standard
        ' one.
        Assert.True(f_Travaille("CA1", #1/10/2026 10:00:00 PM#))
        Assert.False(f_Travaille("CA1", #1/24/2026 10:00:00 AM#))
        ' Semaine sans année : refusée, rien n'est écrit
        Assert.False(f_Semaine_Hebdomadaire(l_oCal, #1/4/2027#, "ST_24H"))
        ' Still exactly the two week rows written above: the refused 2027 week added none.
        Assert.Equal(2, _oPlanning.dsCalendrier.CALENDRIER_SEMAINE.Count)
    End Sub

    <Fact()>
    Public Sub JourFerie_Ajoute_Rend_Le_Jour_Chome_Puis_Retire_Sans_Reste()
        Dim l_oCal As claAppGestionCalendrier = f_Calendrier("CA1")
        ' 14/01/2026 is a Wednesday, a TRAVAIL day under STANDARD, so the holiday visibly changes
        ' it.
        Assert.True(f_Ferie(l_oCal, #1/14/2026#, True))

        Assert.Equal(claAppGestionJour.JOUR_FERIE, f_JourType("CA1", #1/14/2026#))
        Assert.False(f_Travaille("CA1", #1/14/2026 10:00:00 AM#))
        ' The next day, 15/01, is untouched: only the single marked day stops being worked.
        Assert.True(f_Travaille("CA1", #1/15/2026 10:00:00 AM#))
        ' The holiday lives in an exceptional week type named after the calendar and the Monday
        ' 12/01.
        Assert.NotNull(_oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("CA1-2026-01-12-ST"))

        Assert.True(f_Ferie(l_oCal, #1/14/2026#, False))
        Assert.Equal("TRAVAIL", f_JourType("CA1", #1/14/2026#))
        ' Clearing the only holiday empties the exceptional week, so its week type row is deleted.
        Assert.Null(_oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("CA1-2026-01-12-ST"))
    End Sub

    <Fact()>
    Public Sub SemaineAnnuelle_En_Lot_Sur_Plusieurs_Calendriers_Et_Code_Inconnu_Refuse()
        For Each l_strCal As String In New String() {"CA1", "CA2"}
            ' CA2 has no 2027 year and gets one, while CA1 gets a second year. Both years take
            ' ST_24H as their annual week.
            Assert.True(f_Semaine_Annuelle(l_strCal, 2027, "ST_24H"))
        Next
        Assert.Equal("ST_24H", _oPlanning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE("CA2", 2027).COD_SEMAINE_TYPE_ANNUELLE)
        ' 09/01/2027 is a Saturday, so JT_24H proves the annual 24-hour week is applied.
        Assert.Equal("JT_24H", f_JourType("CA1", #1/9/2027#))

        ' An unknown week type code is refused, and no 2028 year row is left for CA2.
        Assert.False(f_Semaine_Annuelle("CA2", 2028, "INCONNUE"))
        Assert.Null(_oPlanning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE("CA2", 2028))
    End Sub

    <Fact()>
    Public Sub Supprimer_Une_Annee_Supprime_Ses_Semaines_Et_Seule_Une_Annee_Du_Bord_Est_Supprimable()
        For Each l_intAnnee As Integer In New Integer() {2027, 2028}
            ' After this loop CA1 covers the three consecutive years 2026, 2027 and 2028.
            Assert.True(f_Semaine_Annuelle("CA1", l_intAnnee, "STANDARD"))
        Next
        Dim l_oCal As claAppGestionCalendrier = f_Calendrier("CA1")
        ' 30/12/2026 lies in the week starting 28/12/2026. Because the year is taken from the week
        ' start, this week belongs to 2026.
        Assert.True(f_Ferie(l_oCal, #12/30/2026#, True))
        Assert.True(f_Semaine_Hebdomadaire(l_oCal, #1/11/2027#, "ST_24H"))
        ' Only a year at either end of the range can be removed: 2027, in the middle, is refused
        ' and 2026 is accepted. Adding works only for the year right after the last one, so 2029
        ' is accepted and 2030, which would leave a gap, is refused.
        Assert.False(l_oCal.Supprime_Annee_Possible(2027))
        Assert.True(l_oCal.Supprime_Annee_Possible(2026))
        Assert.True(l_oCal.Ajoute_Annee_Possible(2029))
        Assert.False(l_oCal.Ajoute_Annee_Possible(2030))

        Assert.True(l_oCal.Annees.SetAnneeCourante(2026))
        ' Deleting 2026 also removes its week of 28/12/2026 and that week's exceptional week type.
        ' The 2027 week of 11/01 stays.
        Assert.True(l_oCal.Annees.Supprimer())

        Assert.Null(_oPlanning.dsCalendrier.CALENDRIER_ANNEE.FindByCOD_CALENDRIERANNEE("CA1", 2026))
        Assert.Null(_oPlanning.dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE("CA1", #12/28/2026#))
        Assert.Null(_oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE("CA1-2026-12-28-ST"))
        Assert.NotNull(_oPlanning.dsCalendrier.CALENDRIER_SEMAINE.FindByCOD_CALENDRIERDATE_DEBUT_SEMAINE("CA1", #1/11/2027#))
    End Sub

    <Fact()>
    Public Sub Coller_Calendrier_Copie_Annee_Semaines_Et_Feries_Selon_Les_Options()
        Dim l_oSource As claAppGestionCalendrier = f_Calendrier("CA1")
        Assert.True(f_Semaine_Hebdomadaire(l_oSource, #1/5/2026#, "ST_24H"))
        Assert.True(f_Ferie(l_oSource, #1/14/2026#, True))

        Dim l_oOptions As New sOptionsCopie
        ' Defaut sets every copy option, and then only holidays are switched off.
        l_oOptions.Defaut()
        l_oOptions.blnJoursFeries = False
        Dim l_oDest As claAppGestionCalendrier = f_Calendrier("CA2")
        Assert.True(l_oDest.Copie(l_oSource, 2026, l_oOptions))
        Assert.True(l_oDest.Valider())
        Assert.True(l_oDest.Enregistrer())

        Assert.Equal("JT_24H", f_JourType("CA2", #1/10/2026#))
        ' The weekly 24-hour override was copied, but the holiday of 14/01 was not, so that day
        ' stays TRAVAIL on CA2.
        Assert.Equal("TRAVAIL", f_JourType("CA2", #1/14/2026#))
        ' The overload without options also copies holidays. A freshly loaded CA2 then sees
        ' JOUR_FERIE on 14/01.
        Assert.True(f_Calendrier("CA2").Copie(l_oSource, 2026))
        Assert.Equal(claAppGestionJour.JOUR_FERIE, f_JourType("CA2", #1/14/2026#))
        ' The source calendar has no 2031 year, so there is nothing to copy and the call fails.
        Assert.False(f_Calendrier("CA2").Copie(l_oSource, 2031))
    End Sub

    <Fact()>
    Public Sub Collection_Charge_Les_Calendriers_Des_Ressources_Et_Les_Retrouve_Par_Code()
        Dim l_oCollection As New claAppCollectionGestionCalendrier(_oBag, _oPlanning)
        Assert.True(l_oCollection.Charger())
        ' The collection yields the resource calendars CA1 and CA2 followed by STANDARD, in that
        ' order.
        Assert.Equal(New String() {"CA1", "CA2", "STANDARD"}, l_oCollection.Select(Function(c) c.CodeCalendrier).ToArray)
        ' The label of CA2 comes from its resource, "Presse 2".
        Assert.Equal("Presse 2", l_oCollection("CA2").Libelle)
        ' An unknown code returns Nothing from the indexer instead of raising.
        Assert.Null(l_oCollection("BaseCalendar"))
        ' frmEpurerPlanning : les années antérieures à l'année de référence sont retirées
        Assert.Equal(1, l_oCollection("CA1").Purger(2027))
        Assert.Equal(0, _oPlanning.dsCalendrier.CALENDRIER_ANNEE.Select("COD_CALENDRIER = 'CA1'").Length)
    End Sub

#End Region

#Region "Jours types et semaines types (J54, J55, S11)"

    <Fact()>
    Public Sub Jour_Type_Code_Genere_Libelle_Obligatoire_Et_Unique_Detail_Des_Seules_Factions_Actives()
        Dim l_oJour As New claAppGestionJour(_oBag, _oPlanning)
        l_oJour.Active_Evenement_Message = False
        Assert.True(l_oJour.Ajouter("", "", Nothing, eJourType.Chantier))
        Dim l_intErreur As Integer
        ' With no label set, validation fails with error code 2.
        Assert.False(l_oJour.Valider(l_intErreur))
        Assert.Equal(2, l_intErreur)
        l_oJour.LIB_JOUR_TYPE = "jour travaillé"
        Assert.False(l_oJour.Valider(l_intErreur))
        ' With a label set, validation still fails, but now with code 1, a different rule from the
        ' missing label.
        Assert.Equal(1, l_intErreur)

        l_oJour.LIB_JOUR_TYPE = "Nuit"
        ' Only the night faction is activated. The end at TimeSpan.Zero means midnight.
        l_oJour.FLAG_FACTION_NUIT_ACTIVE = True
        l_oJour.Details_Jour(eFaction.Nuit).DP_HEURE_DEBUT_FACTION = TimeSpan.FromHours(20)
        l_oJour.Details_Jour(eFaction.Nuit).DP_HEURE_FIN_FACTION = TimeSpan.Zero
        Assert.True(l_oJour.Valider())
        Assert.True(l_oJour.Enregistrer())

        ' The first generated standard code is JT_1.
        Assert.Equal("JT_1", l_oJour.CODE_JOUR_TYPE)
        ' A detail row is stored only for active factions, so this day has exactly one.
        Assert.Equal(1, _oPlanning.dsCalendrier.JOUR_TYPE_DETAIL.Select("COD_JOUR_TYPE = 'JT_1'").Length)
        Dim l_intDebut, l_intFin As Integer
        l_oJour.getHeureFaction(eFaction.Nuit, l_intDebut, l_intFin)
        ' Times are returned in minutes: 20 h × 60 = 1200. The midnight end comes back as 1440
        ' rather than 0, so the end stays after the start.
        Assert.Equal(1200, l_intDebut)
        Assert.Equal(1440, l_intFin)
        Assert.Equal("20:00-00:00", l_oJour.GetPlageHoraire(eFaction.Nuit))
        ' Matin is inactive, so its time range is an empty string.
        Assert.Equal(String.Empty, l_oJour.GetPlageHoraire(eFaction.Matin))
    End Sub

    <Fact()>
    Public Sub Jour_Type_Utilise_Par_Une_Semaine_Ne_Peut_Pas_Etre_Supprime()
        Dim l_oJour As claAppGestionJour = f_Nouveau_Jour("Equipe")
        Dim l_oSemaine As New claAppGestionSemaine(_oBag, _oPlanning)
        Assert.True(l_oSemaine.Ajouter())
        l_oSemaine.Enregistrement.LIB_SEMAINE_TYPE = "Semaine équipe"
        ' The new day type is placed at position 2 of the week.
        l_oSemaine.Definit_Jour(2, True, l_oJour.CODE_JOUR_TYPE)
        Assert.True(l_oSemaine.Valider())
        Assert.True(l_oSemaine.Enregistrer())

        l_oJour.Active_Evenement_Message = False
        Assert.Equal(1, l_oJour.getListeSemaineEmploi.Length)
        ' Deletion is refused while a week uses the day type, and the message names that week.
        Assert.False(l_oJour.Supprimer())
        Assert.Contains("Semaine équipe", l_oJour.Dernier_Message)
        Assert.NotNull(_oPlanning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE(l_oJour.CODE_JOUR_TYPE))

        Dim l_strCode As String = l_oJour.CODE_JOUR_TYPE
        ' Clearing position 2 releases the day type. The week is then saved so the reference is
        ' gone from the dataset.
        l_oSemaine.Definit_Jour(2, True, String.Empty)
        Assert.True(l_oSemaine.Enregistrer())
        Assert.True(l_oJour.Supprimer())
        Assert.Null(_oPlanning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE(l_strCode))
        ' Deleting the day type also removes all of its detail rows.
        Assert.Equal(0, _oPlanning.dsCalendrier.JOUR_TYPE_DETAIL.Select("COD_JOUR_TYPE = '" & l_strCode & "'").Length)

        ' Jour système : jamais supprimé
        Dim l_oFerie As New claAppGestionJour(_oBag, _oPlanning)
        Assert.True(l_oFerie.Charger(claAppGestionJour.JOUR_FERIE))
        ' JOUR_FERIE can be loaded, but deleting it is refused.
        Assert.False(l_oFerie.Supprimer())
    End Sub

    <Fact()>
    Public Sub Semaine_Type_Utilisee_Par_Un_Calendrier_Ne_Peut_Pas_Etre_Supprimee()
        Dim l_oCal As claAppGestionCalendrier = f_Calendrier("CA2")
        Dim l_oSemaine As New claAppGestionSemaine(_oBag, _oPlanning)
        Assert.True(l_oSemaine.Ajouter())
        l_oSemaine.Enregistrement.LIB_SEMAINE_TYPE = "Semaine courte"
        Assert.True(l_oSemaine.Valider())
        Assert.True(l_oSemaine.Enregistrer())
        Dim l_strCode As String = l_oSemaine.Code_Semaine_Type
        ' CA2 needs a 2026 year first, otherwise f_Semaine_Hebdomadaire would be refused for lack
        ' of a year.
        Assert.True(f_Semaine_Annuelle("CA2", 2026, "STANDARD"))
        Assert.True(f_Semaine_Hebdomadaire(l_oCal, #3/2/2026#, l_strCode))

        l_oSemaine.Active_Evenement_Message = False
        Assert.Equal(1, l_oSemaine.getListeCalendrierEmploi.Length)
        Assert.False(l_oSemaine.Supprimer())
        ' The refusal message names the calendar using the week type.
        Assert.Contains("CA2", l_oSemaine.Dernier_Message)

        ' Putting an empty code back on the week of 02/03 releases the week type.
        Assert.True(f_Semaine_Hebdomadaire(l_oCal, #3/2/2026#, String.Empty))
        ' The week type is reloaded by code before deletion.
        Assert.True(l_oSemaine.Charger(l_strCode))
        Assert.True(l_oSemaine.Supprimer())
        Assert.Null(_oPlanning.dsCalendrier.SEMAINE_TYPE.FindByCOD_SEMAINE_TYPE(l_strCode))
    End Sub

    <Fact()>
    Public Sub Horaire_Exceptionnel_Copie_Du_Jour_Choisi_Et_Date_Dans_Son_Code()
        ' claControleurCalendriers.set_Horaire_Type
        Dim l_oCal As claAppGestionCalendrier = f_Calendrier("CA1")
        Assert.True(l_oCal.Semaines.Ajouter("CA1", #1/12/2026#))
        Assert.True(l_oCal.Semaines.Ajoute_Semaine_Exceptionnelle())
        Dim l_oModele As New claAppGestionJour(_oBag, _oPlanning)
        Assert.True(l_oModele.Charger("TRAVAIL"))
        Dim l_oJour As New claAppGestionJour(_oBag, _oPlanning)
        ' An exceptional day is attached to the exceptional week at position 3.
        l_oJour.Ajouter(String.Empty, l_oCal.Semaines.CodeSemaineExceptionnelle, 3, eJourType.Exceptionnel)
        Assert.True(l_oJour.Copie(l_oModele, False, True))
        l_oJour.Details_Jour(eFaction.Jour).DP_HEURE_FIN_FACTION = TimeSpan.FromHours(12)
        Assert.True(l_oJour.Valider(), l_oJour.Dernier_Message)
        Assert.True(l_oJour.Enregistrer())

        ' Position 3 of the week starting 12/01 is 14/01, so the generated code carries that date.
        ' GetDateJour reads the same date back from the code.
        Assert.Equal("CA1-2026-01-14-JT", l_oJour.CODE_JOUR_TYPE)
        Assert.Equal(#1/14/2026#, claAppGestionJour.GetDateJour(l_oJour.CODE_JOUR_TYPE))
        l_oCal.Semaines.Definit_Jour(3, False, l_oJour.CODE_JOUR_TYPE)
        Assert.True(l_oCal.Valider())
        Assert.True(l_oCal.Enregistrer())
        ' With the day ending at 12:00, 11:00 is worked and 14:00 is not.
        Assert.True(f_Travaille("CA1", #1/14/2026 11:00:00 AM#))
        Assert.False(f_Travaille("CA1", #1/14/2026 2:00:00 PM#))
        ' Remplacé par un jour standard, l'horaire exceptionnel disparaît
        l_oCal.Semaines.Definit_Jour(3, True, "CHOME")
        ' Setting a standard day type on position 3 removes the exceptional day row at once,
        ' without any further Enregistrer.
        Assert.Null(_oPlanning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE("CA1-2026-01-14-JT"))
    End Sub

    <Fact()>
    Public Sub Couleurs_De_La_Liste_Ne_Changent_Que_Les_Jours_Types_Standard()
        ' frmListeJoursTypeV2.Action_Gestion_Couleur
        Dim l_oExceptionnel As New claAppGestionJour(_oBag, _oPlanning)
        ' Position 2 of the week starting 12/01 gives the code CA1-2026-01-13-JT, the one checked
        ' below.
        Assert.True(l_oExceptionnel.Ajouter("", "CA1-2026-01-12-ST", 2, eJourType.Exceptionnel))
        l_oExceptionnel.LIB_JOUR_TYPE = "Mardi court"
        l_oExceptionnel.Enregistrement.COULEUR = Color.Black.ToArgb
        Assert.True(l_oExceptionnel.Enregistrer())

        Assert.True(New claAppGestionJour(_oBag, _oPlanning).Action_Gestion_Couleur(CalreVo.Controls.VSDBListeCouleur.eTypeActionCouleur.Reinitialiser))
        Dim l_intDefaut As Integer = New CalreVo.Kernel.claPalette().CouleurDefaut.ARGB
        Assert.Equal(l_intDefaut, _oPlanning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE("TRAVAIL").COULEUR)
        ' Reset brings TRAVAIL back to the palette's default colour but leaves the exceptional day
        ' black.
        Assert.Equal(Color.Black.ToArgb, _oPlanning.dsCalendrier.JOUR_TYPE.FindByCOD_JOUR_TYPE("CA1-2026-01-13-JT").COULEUR)
    End Sub

#End Region

#Region "Profils de semaine du Gantt"

    <Fact()>
    Public Sub Profil_De_Semaine_Reporte_La_Nuit_Du_Dimanche_Sur_Le_Lundi_Suivant()
        Dim l_oNuit As New claAppGestionJour(_oBag, _oPlanning)
        Assert.True(l_oNuit.Ajouter("", "", Nothing, eJourType.Standard))
        l_oNuit.LIB_JOUR_TYPE = "Nuit"
        l_oNuit.FLAG_FACTION_NUIT_ACTIVE = True
        l_oNuit.Details_Jour(eFaction.Nuit).DP_HEURE_DEBUT_FACTION = TimeSpan.FromHours(22)
        ' The night runs from 22:00 to 06:00, so it crosses midnight into the next day.
        l_oNuit.Details_Jour(eFaction.Nuit).DP_HEURE_FIN_FACTION = TimeSpan.FromHours(6)
        Dim l_oChome As New claAppGestionJour(_oBag, _oPlanning)
        Assert.True(l_oChome.Charger("CHOME"))

        Dim l_oProfil As New claAppSemaineCalendrier("STANDARD", "", "")
        For l_intJour As Integer = 1 To 6
            ' Monday to Saturday are non-working, which makes only the Sunday night work in this
            ' profile.
            l_oProfil.SetJour(l_intJour, l_oChome)
        Next
        l_oProfil.SetJour(eJOUR.DIMANCHE_id, l_oNuit)
        ' The Sunday night faction is flagged on the profile.
        Assert.True(l_oProfil.FlagFactionNuitJ7)

        Dim l_oSuivante As claAppSemaineCalendrier = l_oProfil.Copy
        ' The copy receives the previous week's Sunday night so it can be carried onto its Monday.
        l_oSuivante.ReportFactionNuitPrecedente(l_oNuit)
        ' The previous week is identified by its hash, and Calcul then recomputes the intervals.
        ' The new hash differs from the source because of the carried night.
        l_oSuivante.CodeSemainePrecedente = CStr(l_oProfil.Hash)
        l_oSuivante.Calcul(False)
        Assert.NotEqual(l_oProfil.Hash, l_oSuivante.Hash)
        Dim l_tabLundi = l_oSuivante.GetJour(eJOUR.LUNDI_id).IntervalesCalcules.Values
        ' Monday keeps an empty code, yet gains computed intervals.
        Assert.Equal(String.Empty, l_oSuivante.GetJour(eJOUR.LUNDI_id).Code)
        Assert.True(l_tabLundi(0).Travailler)
        ' The carried part of the night ends at 6 h × 60 = 360 minutes and is worked, while the
        ' next interval is not.
        Assert.Equal(360, l_tabLundi(0).Fin)
        Assert.False(l_tabLundi(1).Travailler)
        Dim l_tabDimanche = l_oSuivante.GetJour(eJOUR.DIMANCHE_id).IntervalesCalcules.Values
        ' The Sunday night itself starts at 22 h × 60 = 1320 minutes and is worked.
        Assert.Equal(1320, l_tabDimanche(1).Debut)
        Assert.True(l_tabDimanche(1).Travailler)
    End Sub

#End Region

End Class
