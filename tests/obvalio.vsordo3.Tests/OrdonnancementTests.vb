Imports System.Reflection
Imports Xunit
Imports obvalio.vsordo3

''' <summary>
''' The flexible job-shop engine driven as the scheduling job drives it: loading through
''' cla_workshopFlexible, lancerTS, lancerAG, finaliserOrdonnancement, then the Pareto results.
''' </summary>
Public Class OrdonnancementTests

#Region "Instance"

    ''' <summary>An operation as loaded, kept to check the schedules.</summary>
    Private Class claOpe
        Public Id As Integer
        Public Job As String
        Public Machines As String()
        Public Durees As Integer()
        Public Disponible As Integer
        Public Echeance As Integer          ' -1 : no due date
        ''' <summary>
        ''' Index returned by ajouterOperation. Links and the per-solution dictionaries are keyed on
        ''' it, while the engine's getters take the Id.
        ''' </summary>
        Public Indice As Integer
    End Class

    ''' <summary>
    ''' Filled in load order by f_ajouter and walked once per Pareto solution by
    ''' f_verifierSolutions. It is an instance field, so each test that calls f_chargerAtelier
    ''' starts from an empty list.
    ''' </summary>
    Private _lstOperations As New List(Of claOpe)
    ''' <summary>
    ''' Mirrors every ajouterLien call, so the link check replays exactly the triples the engine
    ''' received.
    ''' </summary>
    Private _lstLiens As New List(Of Integer())     ' {start index, end index, lag}

    ' Machine M2 is closed from 10 to 14.
    Private Const FENETRE_DEBUT As Integer = 10
    ''' <summary>
    ''' The window is 14 - 10 = 4 units long, and f_fin adds exactly that to an M2 operation that
    ''' crosses its start.
    ''' </summary>
    Private Const FENETRE_FIN As Integer = 14

    ''' <summary>
    ''' Records the expected data and loads the operation into the engine in one step. A negative
    ''' due date is passed as a False due-date flag, and the trailing arguments are the same
    ''' constants in every call in this file.
    ''' </summary>
    Private Function f_ajouter(ByVal p_oAtelier As cla_workshopFlexible, ByVal p_intId As Integer, ByVal p_strJob As String,
                               ByVal p_strMachines As String(), ByVal p_intDurees As Integer(), ByVal p_strDefaut As String,
                               ByVal p_intDispo As Integer, ByVal p_intEcheance As Integer) As claOpe
        Dim oOpe As New claOpe With {.Id = p_intId, .Job = p_strJob, .Machines = p_strMachines, .Durees = p_intDurees,
                                     .Disponible = p_intDispo, .Echeance = p_intEcheance}
        oOpe.Indice = p_oAtelier.ajouterOperation(p_intId, p_intDurees, p_strMachines, p_strDefaut, p_intDispo,
                                                  p_intEcheance >= 0, p_intEcheance, False, 0, New String(19) {})
        _lstOperations.Add(oOpe)
        Return oOpe
    End Function

    ''' <summary>
    ''' The engine links operations by the indices ajouterOperation returned, not by their Ids.
    ''' </summary>
    Private Sub f_lier(ByVal p_oAtelier As cla_workshopFlexible, ByVal p_oDe As claOpe, ByVal p_oVers As claOpe, ByVal p_intDelai As Integer)
        p_oAtelier.ajouterLien(p_oDe.Indice, p_oVers.Indice, p_intDelai)
        _lstLiens.Add(New Integer() {p_oDe.Indice, p_oVers.Indice, p_intDelai})
    End Sub

    ''' <summary>
    ''' Three jobs: A and B share the flexible machines M1/M2, C runs alone on M3 (a second
    ''' sub-problem). The initial plan puts every operation on its default machine.
    ''' </summary>
    Private Function f_chargerAtelier() As cla_workshopFlexible
        Dim oAtelier As New cla_workshopFlexible()
        Dim oParam As New cla_interface()
        oParam.init()
        ' Two tabu launches and four criteria. allocation() runs after these counts are set and
        ' before critereActif and ts_alphas are written.
        oParam.ts_nbLaunch = 2
        oParam.ts_nbCriteres = 4
        oParam.allocation()
        For i As Integer = 0 To 3
            oParam.critereActif(i) = True
        Next
        ' One weight row per launch, four weights each, matching ts_nbCriteres. The second launch
        ' weights only criteria 0 and 2.
        oParam.ts_alphas(0) = New Double() {1, 1, 1, 1}
        oParam.ts_alphas(1) = New Double() {1, 0, 2, 0}
        oParam.ts_nbIterMax = 60
        oParam.ts_nbIterSansAmelMax = 20
        oParam.ts_tailleListe = -1
        oParam.ts_grandVoisinage = True
        oParam.ag_N = 20
        oParam.ag_nbGenMax = 30
        oParam.ag_nbGenSansAmelMax = 15
        oParam.ag_probaMutation = 50
        oAtelier.interf = oParam

        oAtelier.ajouterMachine("M1")
        oAtelier.ajouterMachine("M2")
        oAtelier.ajouterMachine("M3")
        oAtelier.ajouterFenetre("M2", FENETRE_DEBUT, FENETRE_FIN)

        ' Candidate machines and durations are parallel arrays, so 101 takes 3 on M1 or 4 on M2.
        ' The default machine is the one it sits on in the initial plan.
        Dim a1 As claOpe = f_ajouter(oAtelier, 101, "A", {"M1", "M2"}, {3, 4}, "M1", 0, -1)
        Dim a2 As claOpe = f_ajouter(oAtelier, 102, "A", {"M1", "M2"}, {2, 2}, "M2", 0, -1)
        Dim a3 As claOpe = f_ajouter(oAtelier, 103, "A", {"M2"}, {3}, "M2", 0, 12)
        Dim b1 As claOpe = f_ajouter(oAtelier, 201, "B", {"M2", "M1"}, {4, 5}, "M2", 2, -1)
        Dim b2 As claOpe = f_ajouter(oAtelier, 202, "B", {"M1", "M2"}, {3, 2}, "M1", 0, 10)
        ' C's two operations both need M3 and are linked with no lag, so c2 ends at 4 + 3 = 7 at
        ' the earliest. Against its due date of 5 that is a lateness of at least 2 in every plan.
        Dim c1 As claOpe = f_ajouter(oAtelier, 301, "C", {"M3"}, {4}, "M3", 0, -1)
        Dim c2 As claOpe = f_ajouter(oAtelier, 302, "C", {"M3"}, {3}, "M3", 0, 5)
        f_lier(oAtelier, a1, a2, 1)
        f_lier(oAtelier, a2, a3, 0)
        f_lier(oAtelier, b1, b2, 0)
        f_lier(oAtelier, c1, c2, 0)

        ' The third argument is the operation's position on that machine in the initial plan: M1
        ' runs 101 then 202, and M2 runs 201, 102, 103.
        oAtelier.ajouterSequence(101, "M1", 0)
        oAtelier.ajouterSequence(202, "M1", 1)
        oAtelier.ajouterSequence(201, "M2", 0)
        oAtelier.ajouterSequence(102, "M2", 1)
        oAtelier.ajouterSequence(103, "M2", 2)
        oAtelier.ajouterSequence(301, "M3", 0)
        oAtelier.ajouterSequence(302, "M3", 1)

        ' Loading is closed before initialiserNouveauLancement prepares a run. The tests below
        ' show finirChargement returning 0 and splitting the workshop into sub-problems.
        oAtelier.finirChargement()
        oAtelier.initialiserNouveauLancement()
        Return oAtelier
    End Function

    ''' <summary>End of an operation: on M2 the closed window stretches an operation that crosses it.</summary>
    Private Function f_fin(ByVal p_strMachine As String, ByVal p_intDebut As Integer, ByVal p_intDuree As Integer) As Integer
        ' An operation is stretched only when it starts before 10 and ends after 10. For example,
        ' start 8 with duration 3 gives 11, so the end becomes 15, while start 7 with duration 3
        ' ends at 10 and stays 10. A start inside the window is rejected separately by the checks.
        Dim intFin As Integer = p_intDebut + p_intDuree
        If p_strMachine = "M2" AndAlso p_intDebut < FENETRE_DEBUT AndAlso intFin > FENETRE_DEBUT Then
            intFin += FENETRE_FIN - FENETRE_DEBUT
        End If
        Return intFin
    End Function

    ''' <summary>The sub-problems as loaded; the workshop keeps them to itself.</summary>
    Private Function f_sousProblemes(ByVal p_oAtelier As cla_workshopFlexible) As cla_fjssp()
        ' The field is private, so it is read by reflection. If it is renamed, GetField returns
        ' Nothing and the call throws.
        Return CType(GetType(cla_workshopFlexible).GetField("sousProblemes", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(p_oAtelier), cla_fjssp())
    End Function

    ''' <summary>A bound shared by every solution: critereMax or critereMin.</summary>
    Private Function f_borne(ByVal p_strNom As String) As Double()
        ' The bounds are static, hence GetValue(Nothing). They are shared by every cla_fjssp
        ' instance, not held per solution.
        Return CType(GetType(cla_fjssp).GetField(p_strNom, BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Double())
    End Function

#End Region

#Region "Checks"

    ''' <summary>
    ''' Every Pareto solution: machines and durations allowed, release dates, links with their lag,
    ''' one operation at a time on each machine outside its closed window, and the criteria
    ''' recomputed from the schedule. p_blnFront: no solution dominates another.
    ''' </summary>
    Private Sub f_verifierSolutions(ByVal p_oAtelier As cla_workshopFlexible, ByVal p_blnFront As Boolean)
        ' With no solutions, intNb - 1 is -1 and the array is simply empty. The assertion below
        ' then fails cleanly.
        Dim intNb As Integer = p_oAtelier.getNbPareto()
        Dim tabValeurs(intNb - 1)() As Integer
        Assert.True(intNb > 0)
        Assert.Equal(intNb, p_oAtelier.interf.nbSolutions)

        For n As Integer = 0 To intNb - 1
            ' Selects solution n. The getters that follow read that solution until the next call.
            Assert.True(p_oAtelier.setParetoCourant(n))
            Dim dicDebut As New Dictionary(Of Integer, Integer)
            Dim dicFin As New Dictionary(Of Integer, Integer)
            Dim dicMachine As New Dictionary(Of Integer, String)

            For Each oOpe As claOpe In _lstOperations
                Dim strMachine As String = p_oAtelier.getNomMachineAssignee(oOpe.Id)
                ' IndexOf gives -1 when the engine picked a machine outside the candidates. The
                ' assertion below must run before that index is used for Durees.
                Dim intIndiceMachine As Integer = Array.IndexOf(oOpe.Machines, strMachine)
                Dim intDebut As Integer = p_oAtelier.getDebutOperation(oOpe.Id)
                Assert.True(intIndiceMachine >= 0, oOpe.Id & " sur " & strMachine)
                Assert.Equal(oOpe.Durees(intIndiceMachine), p_oAtelier.getDuree(oOpe.Id))
                Assert.True(intDebut >= oOpe.Disponible)
                ' Starting inside [10, 14) on M2 is forbidden. Starts at 14 or later are
                ' unaffected by the window.
                If strMachine = "M2" Then Assert.False(intDebut >= FENETRE_DEBUT AndAlso intDebut < FENETRE_FIN)
                Assert.Equal(f_fin(strMachine, intDebut, oOpe.Durees(intIndiceMachine)), p_oAtelier.getFinOperation(oOpe.Id))
                ' Keyed by Indice, like _lstLiens, so the link check can look up both ends
                ' directly.
                dicDebut(oOpe.Indice) = intDebut
                dicFin(oOpe.Indice) = p_oAtelier.getFinOperation(oOpe.Id)
                dicMachine(oOpe.Indice) = strMachine
            Next

            For Each tabLien As Integer() In _lstLiens
                ' The target may start no earlier than the source's end plus the lag. For example,
                ' if a1 ends at 3 with lag 1, a2 starts at 4 or later.
                Assert.True(dicDebut(tabLien(1)) >= dicFin(tabLien(0)) + tabLien(2))
            Next
            For Each i As Integer In dicDebut.Keys
                For Each j As Integer In dicDebut.Keys
                    ' Each pair on the same machine is checked once, since i < j. Touching
                    ' intervals, where one ends exactly as the other starts, are allowed.
                    If i < j AndAlso dicMachine(i) = dicMachine(j) Then
                        Assert.True(dicFin(i) <= dicDebut(j) OrElse dicFin(j) <= dicDebut(i))
                    End If
                Next
            Next

            ' Criteria: Cmax, Lmax over due operations, tardiness of each job (its worst lateness,
            ' at least 0), their sum and the number of late jobs; sum of the machines' last ends.
            Dim intCmax As Integer = dicFin.Values.Max()
            ' Lmax starts at Integer.MinValue and is replaced by the first due operation (103, 202
            ' and 302 all have one). It may end up negative when everything is early.
            Dim intLmax As Integer = Integer.MinValue
            Dim dicRetard As New Dictionary(Of String, Integer)
            For Each oOpe As claOpe In _lstOperations
                ' Every job gets an entry of 0 first. A job without due dates then counts as on
                ' time, and an early job's tardiness floors at 0 through Math.Max.
                If Not dicRetard.ContainsKey(oOpe.Job) Then dicRetard(oOpe.Job) = 0
                If oOpe.Echeance >= 0 Then
                    Dim intRetard As Integer = dicFin(oOpe.Indice) - oOpe.Echeance
                    intLmax = Math.Max(intLmax, intRetard)
                    dicRetard(oOpe.Job) = Math.Max(dicRetard(oOpe.Job), intRetard)
                End If
            Next
            ' For each machine used, takes the latest end among its operations and sums these. For
            ' example, last ends of 9, 15 and 7 give 31.
            Dim intSomFins As Integer = dicMachine.Values.Distinct().Sum(
                Function(m) dicFin.Where(Function(f) dicMachine(f.Key) = m).Max(Function(f) f.Value))

            Assert.Equal(intCmax, p_oAtelier.getCmax(n))
            Assert.Equal(intLmax, p_oAtelier.getLmax(n))
            Assert.Equal(Math.Max(0, intLmax), p_oAtelier.getTmax(n))
            Assert.Equal(dicRetard.Values.Sum(), p_oAtelier.getETi(n))
            Assert.Equal(dicRetard.Values.Where(Function(r) r > 0).Count(), p_oAtelier.getEUi(n))
            Assert.Equal(intSomFins, p_oAtelier.getSomCMax(n))
            ' The interface copies of Cmax and ETi are Doubles, so the integers are converted
            ' before comparing.
            Assert.Equal(CDbl(intCmax), p_oAtelier.interf.Cmax(n))
            Assert.Equal(CDbl(p_oAtelier.getETi(n)), p_oAtelier.interf.ETi(n))
            ' The five criteria are kept in a fixed order for the dominance check below.
            tabValeurs(n) = {intCmax, intLmax, p_oAtelier.getETi(n), p_oAtelier.getEUi(n), intSomFins}
        Next

        If p_blnFront Then
            For a As Integer = 0 To intNb - 1
                For b As Integer = 0 To intNb - 1
                    Dim tabA As Integer() = tabValeurs(a)
                    Dim tabB As Integer() = tabValeurs(b)
                    ' Solution a must not be at least as good as b on all five criteria. Identical
                    ' vectors therefore also fail. For example, {10,2,3,1,30} against
                    ' {11,2,3,1,31} fails.
                    If a <> b Then Assert.False(Enumerable.Range(0, 5).All(Function(c) tabA(c) <= tabB(c)))
                Next
            Next
        End If
    End Sub

#End Region

#Region "Tests"

    <Fact>
    Public Sub lancerTS_propose_des_plannings_qui_respectent_liens_machines_et_criteres()
        Dim oAtelier As cla_workshopFlexible = f_chargerAtelier()

        For i As Integer = 0 To oAtelier.interf.ts_nbLaunch - 1
            ' One call per launch; the second argument is True only on the first call.
            Assert.True(oAtelier.lancerTS(i, i = 0))
        Next
        ' A and B share M1/M2 and C stays alone on M3, which gives two sub-problems.
        Assert.Equal(2, oAtelier.interf.nbSousPb)
        Assert.Equal(2, oAtelier.interf.ts_numLaunch)
        f_verifierSolutions(oAtelier, True)

        ' The initial plan joins the front, marked, and the search has done better on Cmax; the
        ' job-C sub-problem is late by at least 2 whatever the plan.
        oAtelier.finaliserOrdonnancement()
        Assert.True(oAtelier.interf.ordoTermine)
        ' After finalisation the initial plan has joined the list, so the non-dominance check is
        ' dropped.
        f_verifierSolutions(oAtelier, False)
        Dim lstSolutions As List(Of Integer) = Enumerable.Range(0, oAtelier.getNbPareto()).ToList()
        ' Single throws unless exactly one solution carries the initial-plan flag.
        Dim intInitiale As Integer = lstSolutions.Single(Function(n) oAtelier.isSolutionInitiale(n))
        Assert.True(lstSolutions.Min(Function(n) oAtelier.getCmax(n)) < oAtelier.getCmax(intInitiale))
        ' Every plan carries job C's tardiness of at least 2, traced where c2 is loaded.
        Assert.True(lstSolutions.All(Function(n) oAtelier.getETi(n) >= 2))
    End Sub

    <Fact>
    Public Sub lancerAG_part_du_front_tabou_et_remplit_le_front_du_probleme_entier()
        Dim oAtelier As cla_workshopFlexible = f_chargerAtelier()
        Assert.True(oAtelier.lancerTS(0, True))
        ' The best tabu Cmax is kept as the reference the genetic run must match or beat.
        Dim intCmaxTabou As Integer = Enumerable.Range(0, oAtelier.getNbPareto()).Min(Function(n) oAtelier.getCmax(n))

        Assert.True(oAtelier.lancerAG())

        Assert.True(oAtelier.interf.ag_commence AndAlso oAtelier.interf.ag_termine)
        Assert.False(oAtelier.interf.ag_echec)
        ' The genetic run stops somewhere between its first generation and ag_nbGenMax, which is
        ' 30 here.
        Assert.InRange(oAtelier.interf.ag_numGeneration, 1, oAtelier.interf.ag_nbGenMax)
        ' ag_Cmax holds one value per Pareto solution.
        Assert.Equal(oAtelier.getNbPareto(), oAtelier.interf.ag_Cmax.Length)
        ' Seeded with the tabu front, the genetic front is at least as good on Cmax.
        Assert.True(Enumerable.Range(0, oAtelier.getNbPareto()).Min(Function(n) oAtelier.getCmax(n)) <= intCmaxTabou)
        f_verifierSolutions(oAtelier, True)

        ' Two sub-problems and a finished genetic run: the initial plan is rebuilt on the whole problem.
        oAtelier.finaliserOrdonnancement()
        f_verifierSolutions(oAtelier, False)
        Assert.Equal(1, Enumerable.Range(0, oAtelier.getNbPareto()).Count(Function(n) oAtelier.isSolutionInitiale(n)))
    End Sub

    <Fact>
    Public Sub cloner_une_solution_garde_les_bornes_des_criteres()
        Dim oSolution As cla_fjssp = f_sousProblemes(f_chargerAtelier())(0)
        ' The bounds are static and shared across tests, so they are reset before the one
        ' evaluation that should set them.
        cla_fjssp.resetBornes()
        ' calculerResultat(True) returns 0 for the initial plan of the A/B sub-problem.
        Assert.Equal(0, oSolution.calculerResultat(True))

        ' The search clones solutions all along; the bounds still hold the one solution evaluated.
        oSolution.clone()
        ' Min and max of criterion 0 must both still equal this solution's Cmax, so cloning must
        ' not widen or reset them.
        Assert.Equal(CDbl(oSolution.getCmax()), f_borne("critereMax")(0))
        Assert.Equal(CDbl(oSolution.getCmax()), f_borne("critereMin")(0))
    End Sub

    <Fact>
    Public Sub estDansCycle_parcourt_un_graphe_dense_sans_deborder()
        ' Six operations, each alone on its machine: 0 precedes 1 to 4, and 4 precedes 1, 2, 3
        ' and 5; no cycle.
        Dim oAtelier As New cla_workshopFlexible()
        ' Each operation gets its own machine, so only the links order them. Through 0 and 4, all
        ' six end up in one sub-problem, read at index 0.
        For i As Integer = 0 To 5
            oAtelier.ajouterMachine("M" & i)
        Next
        For i As Integer = 0 To 5
            oAtelier.ajouterOperation(i, {2}, {"M" & i}, "M" & i, 0, False, 0, False, 0, New String(19) {})
            oAtelier.ajouterSequence(i, "M" & i, 0)
        Next
        For Each i As Integer In {1, 2, 3, 4}
            oAtelier.ajouterLien(0, i, 0)
        Next
        For Each i As Integer In {1, 2, 3, 5}
            oAtelier.ajouterLien(4, i, 0)
        Next
        oAtelier.finirChargement()

        Assert.False(f_sousProblemes(oAtelier)(0).estDansCycle(0))
    End Sub

    <Fact>
    Public Sub une_machine_ajoutee_apres_les_premieres_operations_se_lie_et_se_decompose()
        Dim oAtelier As New cla_workshopFlexible()
        oAtelier.ajouterMachine("M1")
        ' M2 and M3 are added only after the first operation has been loaded on M1.
        Dim intA As Integer = oAtelier.ajouterOperation(1, {3}, {"M1"}, "M1", 0, False, 0, False, 0, New String(19) {})
        oAtelier.ajouterMachine("M2")
        oAtelier.ajouterMachine("M3")
        Dim intB As Integer = oAtelier.ajouterOperation(2, {2}, {"M2"}, "M2", 0, False, 0, False, 0, New String(19) {})
        oAtelier.ajouterOperation(3, {4}, {"M3"}, "M3", 0, False, 0, False, 0, New String(19) {})
        ' This link ties the M1 and M2 operations into one sub-problem, leaving M3's operation on
        ' its own.
        oAtelier.ajouterLien(intA, intB, 0)
        For i As Integer = 1 To 3
            oAtelier.ajouterSequence(i, "M" & i, 0)
        Next

        ' M1 and M2 share a job, M3 stands alone: two sub-problems.
        Assert.Equal(0, oAtelier.finirChargement())
        Assert.Equal(2, f_sousProblemes(oAtelier).Length)
    End Sub

    <Fact>
    Public Sub un_nom_de_machine_inconnu_leve_cla_ordoException_machine_inconnue()
        Dim oAtelier As New cla_workshopFlexible()
        oAtelier.ajouterMachine("M1")

        Dim oErreur As cla_ordoException = Assert.Throws(Of cla_ordoException)(
            Sub() oAtelier.ajouterOperation(1, {3}, {"M9"}, "M9", 0, False, 0, False, 0, New String(19) {}))
        ' The first rejection comes from a candidate machine unknown to the workshop.
        Assert.Equal(cla_ordoException.ERR_MACHINE_INCONNUE, oErreur.code)
        ' A known candidate with an unknown default machine.
        oErreur = Assert.Throws(Of cla_ordoException)(
            Sub() oAtelier.ajouterOperation(2, {3}, {"M1"}, "M2", 0, False, 0, False, 0, New String(19) {}))
        Assert.Equal(cla_ordoException.ERR_MACHINE_INCONNUE, oErreur.code)

        oAtelier.ajouterOperation(3, {3}, {"M1"}, "M1", 0, False, 0, False, 0, New String(19) {})
        ' A known operation sequenced on an unknown machine is also rejected.
        oErreur = Assert.Throws(Of cla_ordoException)(Sub() oAtelier.ajouterSequence(3, "M9", 0))
        Assert.Equal(cla_ordoException.ERR_MACHINE_INCONNUE, oErreur.code)
        oErreur = Assert.Throws(Of cla_ordoException)(Sub() oAtelier.ajouterFenetre("M9", 0, 5))
        Assert.Equal(cla_ordoException.ERR_MACHINE_INCONNUE, oErreur.code)
        ' existeMachine reports an unknown name as -1 rather than throwing.
        Assert.Equal(-1, oAtelier.existeMachine("M9"))
    End Sub

#End Region

End Class
