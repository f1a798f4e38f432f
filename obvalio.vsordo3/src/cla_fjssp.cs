/*
 * Evaluates and edits a flexible job-shop schedule stored as arrays of jobs, operations and
 * machines. Each operation has precedence arcs with time lags to other operations, kept both as
 * objects and as indices into ListeOperations, and sits in a doubly linked sequence on its
 * assigned machine. calculerResultat and bellman compute starts and ends on the machine calendars
 * and fill critereEfficacite with makespan, maximum lateness, and the total and count of job
 * tardiness; they also widen static bounds shared by every instance. calculPasserelles and
 * calculPasserellesAvant propagate dates over precedence arcs only. insererOperation relinks
 * machine sequences without recomputing times, clone copies everything and rewires references, and
 * the estCritique methods read dates left by the last calculerResultat.
 */
namespace obvalio.vsordo3
{
    public class cla_fjssp
    {
        internal sealed class cla_critereFJSSP
        {
            internal int Cmax;

            internal cla_critereFJSSP()
            {
            }
        }

        internal cla_job[] ListeJobs;
        /// <summary>
        /// Indices stored in operations (succ, arc, numPrecedentMachine, numSuivantMachine) and the
        /// ids passed to insererOperation address this array, so an operation's position here must
        /// stay fixed.
        /// </summary>
        internal cla_operation[] ListeOperations;
        /// <summary>
        /// Indexed by the machine identifiers held in each operation's identifiant_machine.
        /// </summary>
        internal cla_machine[] ListeMachines;
        private cla_critereFJSSP critFJSSP = new cla_critereFJSSP();
        /// <summary>
        /// Largest end minus due date over operations that have a due date, from the last
        /// calculerResultat; it stays int.MinValue when no operation has a due date.
        /// </summary>
        private int Lmax;

        /// <summary>
        /// Slots 0 to 3 receive makespan, maximum lateness, summed positive job tardiness and
        /// number of tardy jobs; both evaluators write all four, so the array needs at least four
        /// entries.
        /// </summary>
        internal double[] critereEfficacite;

        /// <summary>
        /// Running maximum and minimum of each criterion over every successful evaluation by any
        /// instance; being static, all instances and clones update the same arrays.
        /// </summary>
        internal static double[] critereMax;
        internal static double[] critereMin;

        /// <summary>
        /// Its nbSolEvaluees counter is raised at every calculerResultat call, including calls that
        /// return an error.
        /// </summary>
        internal cla_interface interf;




        /// <summary>
        /// Only the per-instance criterion array is built here; ListeJobs, ListeOperations and
        /// ListeMachines stay null until the caller or clone fills them.
        /// </summary>
        public cla_fjssp(int p_nbCriteres, cla_interface p_interf)
        {
            critereEfficacite = new double[p_nbCriteres];
            interf = p_interf;
            // A null critereMax marks the first construction, so the bound arrays take that first
            // instance's p_nbCriteres as their length from then on.
            if (critereMax == null)
            {
                critereMax = new double[p_nbCriteres];
                critereMin = new double[p_nbCriteres];
                // The bounds start empty here; later instances, clones among them, keep the bounds
                // accumulated so far, which each search run resets (resetBornes).
                for (int i = 0; i < p_nbCriteres; i++)
                {
                    critereMax[i] = double.NegativeInfinity;
                    critereMin[i] = double.PositiveInfinity;
                }
            }
        }



        /// <summary>
        /// Needs at least one prior construction, since critereMax is null until then; with both
        /// bounds reset to the infinities, the next evaluation sets each one directly.
        /// </summary>
        public static void resetBornes()
        {
            for (int i = 0; i < critereMax.Length; i++)
            {
                critereMax[i] = double.NegativeInfinity;
                critereMin[i] = double.PositiveInfinity;
            }
        }

        /// <summary>
        /// Deep copy in order: machines, then operations placed into the copied machines'
        /// sequences, then every operation reference re-resolved from stored indices, then jobs
        /// linked to their copied operations.
        /// </summary>
        public cla_fjssp clone()
        {
            int i, j, k;
            cla_job job;
            // The copy shares interf with the original, so evaluations of either raise the same
            // counter.
            cla_fjssp clone = new cla_fjssp(critereEfficacite.Length, interf);
            clone.ListeMachines = new cla_machine[ListeMachines.Length];


            clone.ListeOperations = new cla_operation[ListeOperations.Length];
            clone.ListeJobs = new cla_job[ListeJobs.Length];



            clone.critFJSSP.Cmax = critFJSSP.Cmax;
            clone.Lmax = Lmax;
            for (i = 0; i < critereEfficacite.Length; i++)
                clone.critereEfficacite[i] = critereEfficacite[i];
            // Machines must exist in the copy before operations are cloned, because the next loop
            // writes into the copied machines' operation arrays.
            for (i = 0; i < ListeMachines.Length; i++)
                clone.ListeMachines[i] = ListeMachines[i].clone();


            // Each cloned operation replaces its original in the cloned machine's operations array at
            // the same slot, keeping the machine sequence order identical.
            for (i = 0; i < ListeOperations.Length; i++)
            {
                cla_operation ope = ListeOperations[i];
                clone.ListeOperations[i] = ope.clone(clone);
                cla_machine machine = clone.ListeOperations[i].affecte;
                cla_machine machineInterne = ope.affecte;

                for (j = 0; j < machineInterne.operations.Length; j++)
                {
                    if (machineInterne.operations[j] == ope)
                    {
                        machine.operations[j] = clone.ListeOperations[i];
                        break;
                    }
                }

                // j reaches the array length only when no slot matched, meaning the operation is
                // absent from the machine it is assigned to.
                if (j == machineInterne.operations.Length)
                {
                    throw new cla_ordoException(cla_ordoException.ERR_OPERATION_INCONNUE);
                }


            }

            // This pass runs after all operations are copied, because the stored indices may point
            // to operations later in the array; -1 marks either end of a machine sequence.
            for (i = 0; i < ListeOperations.Length; i++)
            {
                cla_operation ope = clone.ListeOperations[i];

                if (ope.numPrecedentMachine == -1)
                {
                    ope.precedentMachine = null;
                }
                else
                {
                    ope.precedentMachine = clone.ListeOperations[ope.numPrecedentMachine];
                }

                if (ope.numSuivantMachine == -1)
                {
                    ope.suivantMachine = null;
                }
                else
                {
                    ope.suivantMachine = clone.ListeOperations[ope.numSuivantMachine];
                }
                // arc and succ are index arrays parallel to predecesseurs and successeurs, so only
                // the object arrays need rewriting.
                for (j = 0; j < ope.getNbPredecesseur(); j++)
                {
                    ope.predecesseurs[j] = clone.ListeOperations[ope.arc[j]];
                }


                for (j = 0; j < ope.getNbSuccesseur(); j++)
                {
                    ope.successeurs[j] = clone.ListeOperations[ope.succ[j]];
                }

            }

            // Jobs are matched to operations by numero, not by position, using a linear search for
            // each job operation.
            for (i = 0; i < ListeJobs.Length; i++)
            {
                job = ListeJobs[i];
                clone.ListeJobs[i] = job.clone();
                cla_job jobClone = clone.ListeJobs[i];
                for (j = 0; j < jobClone.numOperations.Length; j++)
                {
                    for (k = 0; k < clone.ListeOperations.Length; k++)
                    {
                        if (clone.ListeOperations[k].numero == jobClone.numOperations[j])
                        {
                            jobClone.operations[j] = clone.ListeOperations[k];
                            break;
                        }
                    }

                    // The copied operation's back link is redirected to the copied job.
                    jobClone.operations[j].job = jobClone;
                }

            }


            return clone;
        }


        /// <summary>
        /// Value from the last calculerResultat; bellman does not write this field.
        /// </summary>
        public int getCmax()
        {
            return critFJSSP.Cmax;
        }

        public int getLmax()
        {
            return this.Lmax;
        }

        /// <summary>
        /// Each job's retard starts at 0 in the evaluators and is only raised, so it is never
        /// negative and this sum equals critereEfficacite[2].
        /// </summary>
        public int getETi()
        {
            int ET = 0;
            for (int i = 0; i < this.ListeJobs.Length; i++)
                ET += this.ListeJobs[i].retard;
            return ET;
        }

        /// <summary>
        /// Counts jobs with positive tardiness, the same quantity as critereEfficacite[3].
        /// </summary>
        public int getEUi()
        {
            int critere = 0;
            for (int j = 0; j < this.ListeJobs.Length; j++)
            {
                if (this.ListeJobs[j].retard > 0)
                    critere++;
            }
            return critere;
        }

        /// <summary>
        /// Propagates dates over precedence arcs only. A Kahn topological sort sets earliest starts
        /// without calendars, then the reverse order pushes deadlines, due dates and tails onto
        /// predecessors. It throws on a cycle or an unmeetable deadline and otherwise returns 0.
        /// </summary>
        internal int calculPasserelles()
        {
            int i, k;
            cla_operation ope, pred;
            cla_machine machine;
            int debutAuPlusTard = -1;
            int nbOperations = this.ListeOperations.Length;
            // arcs holds the topological order being built: it starts with operations that have no
            // predecessor and grows as their counts in nbArcsRestants drop to zero.
            int[] arcs = new int[nbOperations];
            int nbArcs = 0, indice = 0, nbArcsTestes = 0;
            int[] nbArcsRestants = new int[nbOperations];
            for (i = 0; i < nbOperations; i++)
            {
                ope = ListeOperations[i];
                nbArcsRestants[i] = ope.getNbPredecesseur();
                if (nbArcsRestants[i] == 0)
                {
                    arcs[nbArcs] = i;
                    nbArcs++;
                }
                // Every dynamic date is reset to its initial value so repeated calls start alike;
                // duree follows the currently chosen machine.
                ope.debutAuPlusTot = ope.dateDisponibilite;
                ope.debutAuPlusTard = int.MaxValue;
                ope.queue = 0;
                ope.fin = 0;
                ope.debut = ope.debutAuPlusTot;
                ope.aDateEcheance = ope.aDateEcheanceInitiale;
                ope.dateEcheance = ope.dateEcheanceInitiale;
                ope.aDateLimite = ope.aDateLimiteInitiale;
                ope.dateLimite = ope.dateLimiteInitiale;
                ope.duree = ope.tempsOperations[ope.numMachine];
            }
            while (indice < nbArcs)
            {
                ope = ListeOperations[arcs[indice]];
                ope.debut = ope.debutAuPlusTot;
                ope.fin = ope.debut + ope.duree;
                for (k = 0; k < ope.getNbSuccesseur(); k++)
                {
                    int numSucc = ope.succ[k];
                    cla_operation succ = ope.successeurs[k];
                    int tempsArc = ope.tempsArcsSucc[k];

                    // Example: ope.fin 10 and lag 3 raise a successor whose earliest start is 8 to
                    // 13; no calendar is applied in this pass.
                    succ.debutAuPlusTot = divers.max(succ.debutAuPlusTot, ope.fin + tempsArc);
                    nbArcsRestants[numSucc]--;
                    if (nbArcsRestants[numSucc] == 0)
                    {
                        arcs[nbArcs] = numSucc;
                        nbArcs++;
                    }
                }
                nbArcsTestes++;
                indice++;
            }
            // Fewer processed operations than exist means some counts never reached zero, which
            // happens on a precedence cycle.
            if (nbArcsTestes != nbOperations)
                throw new cla_ordoException(cla_ordoException.ERR_CYCLE);

            // Walking the order backward handles each operation after all its successors, so a
            // deadline or due date pushed onto a predecessor is in place before that predecessor
            // is itself checked.
            for (nbArcs--; nbArcs >= 0; nbArcs--)
            {
                ope = ListeOperations[arcs[nbArcs]];
                machine = ope.affecte;
                if (ope.aDateLimite)
                {
                    // The check uses the calendar end of the earliest start, so a deadline before
                    // that end cannot be met whatever the machine sequence.
                    int fin = machine.GetEndTime(ope.debutAuPlusTot, ope.duree);
                    if (fin > ope.dateLimite)
                    {
                        cla_ordoException erreur = new cla_ordoException(cla_ordoException.ERR_INFAISABILITE_DETECTEE);
                        erreur.code_ope = ope.identifiant;
                        throw erreur;
                    }
                    // This local is reused across iterations and is read only inside aDateLimite
                    // branches, right after being set here.
                    debutAuPlusTard = machine.GetStartTime(ope.dateLimite, ope.duree);
                }
                for (k = 0; k < ope.getNbPredecesseur(); k++)
                {
                    pred = ope.predecesseurs[k];
                    cla_machine machinePred = pred.affecte;
                    int tempsArc = ope.tempsArcsPred[k];

                    if (ope.aDateLimite)
                    {
                        // The lag is taken off the latest start on the predecessor's calendar, and
                        // the tighter of this and any existing predecessor deadline is kept.
                        int finAuPlusTard = machinePred.GetEndTime(debutAuPlusTard, -tempsArc);
                        if (!pred.aDateLimite || finAuPlusTard < pred.dateLimite)
                        {
                            pred.dateLimite = finAuPlusTard;
                            pred.aDateLimite = true;
                        }
                    }

                    if (ope.aDateEcheance)
                    {
                        // Example: due date 50, duration 8 and lag 2 give the predecessor a due
                        // date of 40 unless it already has an earlier one.
                        int echeance = ope.dateEcheance - (ope.duree + tempsArc);
                        if (!pred.aDateEcheance || echeance < pred.dateEcheance)
                        {
                            pred.dateEcheance = echeance;
                            pred.aDateEcheance = true;
                        }
                    }

                    // Tail is the longest chain of durations plus lags to the end; unlike
                    // calculerResultat, no calendar or setup enters it.
                    pred.queue = divers.max(pred.queue, ope.queue + ope.duree + tempsArc);
                }
            }
            return 0;



        }

        /// <summary>
        /// Sets latest starts by a reverse topological walk over precedence arcs, seeded only with
        /// operations that have no successor and an initial deadline. Each counter in arcs starts
        /// at the successor count and drops as successors are handled. An operation is therefore
        /// reached only after all its successors. An operation with any successor that is never
        /// seeded or reached is left untouched.
        /// </summary>
        internal int calculPasserellesAvant()
        {
            int i;
            cla_operation ope;
            int nbOperations = this.ListeOperations.Length;
            int[] ordre = new int[nbOperations];
            int[] arcs = new int[nbOperations];
            int nbArcs = 0, nbArcsTestes = 0;
            for (i = 0; i < nbOperations; i++)
            {
                ope = ListeOperations[i];
                arcs[i] = ope.getNbSuccesseur();
                if (arcs[i] != 0 || !ope.aDateLimiteInitiale)
                    continue;
                ordre[nbArcs] = i;
                nbArcs++;
            }
            while (nbArcsTestes < nbArcs)
            {
                ope = ListeOperations[ordre[nbArcsTestes]];
                // The machine is looked up through identifiant_machine/numMachine rather than affecte.
                int idMachine = ope.identifiant_machine[ope.numMachine];
                cla_machine machine = ListeMachines[idMachine];
                // Uses the current dateLimite, which calculPasserelles may have tightened, and
                // reads it without checking aDateLimite for operations reached through their
                // counters.
                ope.debutAuPlusTard = machine.GetStartTime(ope.dateLimite, ope.duree);
                int k;
                for (k = 0; k < ope.getNbPredecesseur(); k++)
                {
                    int numPred = ope.arc[k];

                    arcs[numPred]--;
                    if (arcs[numPred] == 0)
                    {
                        ordre[nbArcs] = numPred;
                        nbArcs++;
                    }
                }

                nbArcsTestes++;
            }
            return 0;
        }

        /// <summary>
        /// Evaluates the current schedule with a topological sort over precedence arcs and machine
        /// sequences together, giving calendar starts and ends with sequence-dependent setups, then
        /// the criteria. When p_calculQj is set it also computes tails backward. It returns 0,
        /// ERR_INFAISABILITE_DETECTEE or ERR_CYCLE. An error return leaves critereEfficacite and
        /// the bounds unchanged.
        /// </summary>
        public int calculerResultat(bool p_calculQj)
        {
            int i, j;
            int nbArcsTestes = 0;
            int indice = 0;
            int nbArcs;
            int debutMachine = -1;
            cla_operation operationCourante;
            interf.nbSolEvaluees++;
            // int.MinValue is the starting value of both maxima; with no operations they stay
            // there.
            critFJSSP.Cmax = int.MinValue;
            Lmax = int.MinValue;


            // Machines get back their initial availability and 20-entry attribute state; etat is
            // overwritten as operations are scheduled, so setups depend on this reset.
            for (i = 0; i < this.ListeMachines.Length; i++)
            {
                cla_machine machineCourante = ListeMachines[i];
                machineCourante.dateDispo = machineCourante.dateDispoInitiale;
                for (j = 0; j < 20; j++)
                {
                    machineCourante.etat[j] = machineCourante.etatInitial[j];
                }
            }


            int nbOperations = this.ListeOperations.Length;
            int[] ListeTriee;
            ListeTriee = new int[nbOperations];
            nbArcs = 0;
            int[] nbArcRestantes;
            nbArcRestantes = new int[nbOperations];

            for (i = 0; i < nbOperations; i++)
            {
                operationCourante = ListeOperations[i];
                nbArcRestantes[i] = operationCourante.getNbPredecesseur();
                // The machine predecessor counts as one more incoming arc, so an operation is
                // released only after both its precedence predecessors and its machine
                // predecessor.
                if (operationCourante.numPrecedentMachine != -1)
                    nbArcRestantes[i]++;

                if (nbArcRestantes[i] == 0)
                {
                    ListeTriee[nbArcs] = i;
                    nbArcs++;
                }

                // Initial earliest start accounts for the machine's availability plus a setup from
                // its initial state; the machine's calendar is applied through GetEarliestStart and
                // GetEndTime.
                cla_machine machine = operationCourante.affecte;
                if (operationCourante.precedentMachine != null)
                    operationCourante.tempsReglage = machine.GetSetupTime(machine.etat, operationCourante.attributs);
                else
                    operationCourante.tempsReglage = 0;

                operationCourante.debutReglage = machine.GetEarliestStart(machine.dateDispo);
                debutMachine = machine.GetEndTime(operationCourante.debutReglage, operationCourante.tempsReglage);
                operationCourante.debutAuPlusTot = divers.max(operationCourante.dateDisponibilite, debutMachine);
                // debutReglage served only as a temporary just above; it is set again when the
                // operation is scheduled.
                operationCourante.debutReglage = 0;
                operationCourante.queue = 0;
                operationCourante.fin = 0;
                operationCourante.debut = operationCourante.debutAuPlusTot;
                operationCourante.aDateEcheance = operationCourante.aDateEcheanceInitiale;
                operationCourante.dateEcheance = operationCourante.dateEcheanceInitiale;
                // Job tardiness restarts at 0 and is only raised below, so it ends as the larger
                // of 0 and the job's greatest lateness.
                operationCourante.job.retard = 0;
            }


            while (indice < nbArcs)
            {
                operationCourante = ListeOperations[ListeTriee[indice]];
                cla_machine machine = operationCourante.affecte;
                // The stored earliest start already holds the precedence and machine bounds; here
                // it is moved to a time the machine calendar allows.
                operationCourante.debutAuPlusTot = machine.GetEarliestStart(operationCourante.debutAuPlusTot);
                // machine.etat holds the attributes of the last operation handled on this machine,
                // or its initial state when none has been handled yet.
                if (operationCourante.precedentMachine != null)
                    operationCourante.tempsReglage = machine.GetSetupTime(machine.etat, operationCourante.attributs);
                else
                    operationCourante.tempsReglage = 0;

                operationCourante.debutReglage = machine.GetStartTime(operationCourante.debutAuPlusTot, operationCourante.tempsReglage);
                operationCourante.debut = operationCourante.debutAuPlusTot;
                operationCourante.fin = machine.GetEndTime(operationCourante.debut, operationCourante.duree);

                // Only the initial deadline is checked, not one propagated by calculPasserelles,
                // and the early return leaves other operations partly updated.
                if (operationCourante.aDateLimiteInitiale && operationCourante.fin > operationCourante.dateLimiteInitiale)
                    return cla_ordoException.ERR_INFAISABILITE_DETECTEE;

                for (j = 0; j < 20; j++)
                {
                    machine.etat[j] = operationCourante.attributs[j];
                }

                int nbSucc = operationCourante.getNbSuccesseur();
                for (i = 0; i < nbSucc; i++)
                {
                    int numSucc = operationCourante.succ[i];
                    cla_operation succ = operationCourante.successeurs[i];
                    int tempsArc = operationCourante.tempsArcsSucc[i];
                    // Example of a non-negative lag: fin 12 and lag 3 mean the successor starts no
                    // earlier than 15, in plain time units.
                    if (tempsArc >= 0)
                    {
                        int temp = operationCourante.fin + tempsArc;
                        if (succ.debutAuPlusTot < temp)
                            succ.debutAuPlusTot = temp;
                    }
                    else
                    {
                        // A negative lag lets the successor start before this end: the bound is
                        // taken |lag| back from this end on this machine's calendar, then passed
                        // through the successor machine's GetLatestEnd.
                        int temp = machine.GetStartTime(operationCourante.fin, -tempsArc);
                        temp = succ.affecte.GetLatestEnd(temp);
                        if (succ.debutAuPlusTot < temp)
                            succ.debutAuPlusTot = temp;
                    }
                    nbArcRestantes[numSucc]--;
                    if (nbArcRestantes[numSucc] == 0)
                    {
                        ListeTriee[nbArcs] = numSucc;
                        nbArcs++;
                    }
                }

                // The next operation on the machine gets a setup from this operation's attributes
                // to its own, begun at the first calendar time at or after this end; its earliest
                // start is raised to at least the setup's end.
                if (operationCourante.numSuivantMachine != -1)
                {
                    int numSuivant = operationCourante.numSuivantMachine;
                    cla_operation suivant = operationCourante.suivantMachine;
                    suivant.tempsReglage = machine.GetSetupTime(operationCourante.attributs, suivant.attributs);
                    suivant.debutReglage = machine.GetEarliestStart(operationCourante.fin);
                    debutMachine = machine.GetEndTime(suivant.debutReglage, suivant.tempsReglage);
                    if (suivant.debutAuPlusTot < debutMachine)
                        suivant.debutAuPlusTot = debutMachine;

                    nbArcRestantes[numSuivant]--;
                    if (nbArcRestantes[numSuivant] == 0)
                    {
                        ListeTriee[nbArcs] = numSuivant;
                        nbArcs++;
                    }
                }

                if (critFJSSP.Cmax < operationCourante.fin)
                    critFJSSP.Cmax = operationCourante.fin;

                // Lateness may be negative: Lmax keeps the largest value, negative included, while
                // job.retard keeps only positive values because it starts at 0.
                if (operationCourante.aDateEcheance)
                {
                    int retard = operationCourante.fin - operationCourante.dateEcheance;
                    if (Lmax < retard)
                        Lmax = retard;
                    if (operationCourante.job.retard < retard)
                        operationCourante.job.retard = retard;
                }
                nbArcsTestes++;
                indice++;
            }

            // An unprocessed operation means precedence arcs and machine sequences together form a
            // cycle, for example a machine order that contradicts a precedence arc.
            if (nbArcsTestes != nbOperations)
                return cla_ordoException.ERR_CYCLE;

            if (p_calculQj == true)
            {
                // The reverse topological order reaches every successor before its predecessors,
                // so each tail is final when it is propagated.
                for (nbArcs--; nbArcs >= 0; nbArcs--)
                {
                    operationCourante = ListeOperations[ListeTriee[nbArcs]];

                    int nbPred = operationCourante.getNbPredecesseur();

                    for (i = 0; i < nbPred; i++)
                    {
                        cla_operation predecesseur = operationCourante.predecesseurs[i];

                        // fin - debutAuPlusTot is the operation's calendar span. Example: queue 5,
                        // span 6 and lag 2 give the predecessor a tail of at least 13.
                        int temp = operationCourante.queue + (operationCourante.fin - operationCourante.debutAuPlusTot) + operationCourante.tempsArcsPred[i];

                        if (predecesseur.queue < temp)
                        {
                            predecesseur.queue = temp;

                        }
                    }

                    if (operationCourante.precedentMachine != null)
                    {
                        cla_operation precedent = operationCourante.precedentMachine;
                        // For the machine predecessor the span starts at debutReglage, so the
                        // setup is counted. Example: queue 5, fin 20 and debutReglage 12 give at
                        // least 13.
                        int temp = operationCourante.queue + (operationCourante.fin - operationCourante.debutReglage);
                        if (precedent.queue < temp)
                            precedent.queue = temp;
                    }
                }
            }
            critereEfficacite[0] = critFJSSP.Cmax;
            critereEfficacite[1] = Lmax;
            critereEfficacite[2] = 0;
            critereEfficacite[3] = 0;


            for (i = 0; i < this.ListeJobs.Length; i++)
            {
                if (this.ListeJobs[i].retard > 0)
                {
                    critereEfficacite[2] += this.ListeJobs[i].retard;
                    critereEfficacite[3]++;
                }
            }



            // The loop runs over the static length, so critereEfficacite must be at least as long
            // as critereMax.
            for (i = 0; i < critereMax.Length; i++)
            {
                critereMax[i] = divers.max(critereMax[i], critereEfficacite[i]);
                critereMin[i] = divers.min(critereMin[i], critereEfficacite[i]);
            }

            return 0;
        }

        /// <summary>
        /// Evaluates the schedule by repeated relaxation in list order instead of a topological
        /// sort. Each pass raises earliest starts from precedence predecessors and the machine
        /// predecessor until a pass changes nothing. It writes only critereEfficacite and the
        /// static bounds, not the Cmax and Lmax fields, and it computes no tails.
        /// </summary>
        public int bellman()
        {


            int i, j, k;
            int nbIterations;
            bool stable = false;
            int nbPredecesseur;
            int dateAuPlusTot;
            int temp;

            int plusGrandDateFin;
            int meilleurRetard;

            cla_operation operationCourante, predecesseur;
            cla_machine machine;


            plusGrandDateFin = int.MinValue;
            meilleurRetard = int.MinValue;

            for (i = 0; i < this.ListeMachines.Length; i++)
            {
                machine = ListeMachines[i];
                machine.dateDispo = machine.dateDispoInitiale;
                for (j = 0; j < 20; j++)
                {
                    machine.etat[j] = machine.etatInitial[j];
                }
            }

            int nbOperations = this.ListeOperations.Length;

            for (i = 0; i < nbOperations; i++)
            {
                operationCourante = this.ListeOperations[i];
                machine = operationCourante.affecte;

                // Unlike calculerResultat, every operation gets a setup from the machine's initial
                // state whether or not it has a machine predecessor, and fin is set at once so the
                // first pass can read predecessors' ends.
                operationCourante.tempsReglage = machine.GetSetupTime(machine.etat, operationCourante.attributs);
                operationCourante.debutReglage = machine.GetEarliestStart(machine.dateDispo);
                temp = machine.GetEndTime(operationCourante.debutReglage, operationCourante.tempsReglage);
                operationCourante.debutAuPlusTot = divers.max(operationCourante.dateDisponibilite, temp);
                operationCourante.debutReglage = 0;
                operationCourante.queue = 0;
                operationCourante.fin = 0;
                operationCourante.debut = operationCourante.debutAuPlusTot;
                operationCourante.aDateEcheance = operationCourante.aDateEcheanceInitiale;
                operationCourante.dateEcheance = operationCourante.dateEcheanceInitiale;
                // Deadlines are also reset to their initial values here, which calculerResultat
                // does not do.
                operationCourante.aDateLimite = operationCourante.aDateLimiteInitiale;
                operationCourante.dateLimite = operationCourante.dateLimiteInitiale;
                operationCourante.fin = machine.GetEndTime(operationCourante.debut, operationCourante.duree);
                operationCourante.job.retard = 0;
            }

            nbIterations = 1;
            stable = false;
            // At most nbOperations - 1 passes run because nbIterations starts at 1; with 4
            // operations, passes run at nbIterations 1, 2 and 3.
            while (!stable && nbIterations != nbOperations)
            {
                stable = true;
                for (i = 0; i < nbOperations; i++)
                {
                    operationCourante = this.ListeOperations[i];
                    machine = operationCourante.affecte;
                    dateAuPlusTot = operationCourante.debutAuPlusTot;


                    nbPredecesseur = operationCourante.getNbPredecesseur();
                    // Lags follow calculerResultat's rules, except that a negative lag uses this
                    // operation's machine for both calendar steps.
                    for (k = 0; k < nbPredecesseur; k++)
                    {
                        predecesseur = operationCourante.predecesseurs[k];

                        int tempsArc = operationCourante.tempsArcsPred[k];

                        if (tempsArc >= 0)
                        {
                            temp = predecesseur.fin + tempsArc;
                            if (dateAuPlusTot < temp)
                                dateAuPlusTot = temp;
                        }
                        else
                        {
                            temp = machine.GetStartTime(predecesseur.fin, -tempsArc);
                            temp = machine.GetLatestEnd(temp);

                            if (dateAuPlusTot < temp)
                                dateAuPlusTot = temp;

                        }
                    }

                    operationCourante.tempsReglage = 0;
                    if (operationCourante.precedentMachine != null)
                    {
                        predecesseur = operationCourante.precedentMachine;
                        operationCourante.tempsReglage = machine.GetSetupTime(predecesseur.attributs, operationCourante.attributs);
                        // The machine predecessor contributes its end plus a setup from its
                        // attributes, timed on this machine's calendar.
                        temp = machine.GetEndTime(predecesseur.fin, operationCourante.tempsReglage);
                        if (dateAuPlusTot < temp)
                            dateAuPlusTot = temp;
                    }

                    // Rescheduling happens only when the bound grows, so a start never moves
                    // earlier and the loop can settle.
                    if (operationCourante.debutAuPlusTot < dateAuPlusTot)
                    {
                        operationCourante.debutAuPlusTot = machine.GetEarliestStart(dateAuPlusTot);
                        // machine.etat is reset at the top and not written in this method, so this
                        // setup is measured from the machine's initial state, unlike the one
                        // computed from the machine predecessor above.
                        operationCourante.tempsReglage = machine.GetSetupTime(machine.etat, operationCourante.attributs);
                        operationCourante.debutReglage = machine.GetStartTime(operationCourante.debutAuPlusTot, operationCourante.tempsReglage);
                        operationCourante.debut = operationCourante.debutAuPlusTot;
                        operationCourante.fin = machine.GetEndTime(operationCourante.debut, operationCourante.duree);

                        if (operationCourante.aDateLimite && operationCourante.fin > operationCourante.dateLimite)
                            return cla_ordoException.ERR_INFAISABILITE_DETECTEE;

                        stable = false;
                    }

                    // The maxima and job tardiness accumulate across all passes rather than being
                    // recomputed for each pass.
                    if (plusGrandDateFin < operationCourante.fin)
                        plusGrandDateFin = operationCourante.fin;

                    if (operationCourante.aDateEcheance)
                    {
                        temp = operationCourante.fin - operationCourante.dateEcheance;
                        if (meilleurRetard < temp)
                            meilleurRetard = temp;

                        if (operationCourante.job.retard < temp)
                            operationCourante.job.retard = temp;
                    }
                }
                nbIterations++;
            }

            // ERR_CYCLE is decided by the pass count alone, whatever stable holds.
            if (nbIterations == nbOperations)
                return cla_ordoException.ERR_CYCLE;


            critereEfficacite[0] = plusGrandDateFin;
            critereEfficacite[1] = meilleurRetard;
            critereEfficacite[2] = 0;
            critereEfficacite[3] = 0;


            for (i = 0; i < this.ListeJobs.Length; i++)
            {
                if (this.ListeJobs[i].retard > 0)
                {
                    critereEfficacite[2] += this.ListeJobs[i].retard;
                    critereEfficacite[3]++;
                }
            }



            for (i = 0; i < critereMax.Length; i++)
            {
                critereMax[i] = divers.max(critereMax[i], critereEfficacite[i]);
                critereMin[i] = divers.min(critereMin[i], critereEfficacite[i]);
            }

            return 0;
        }



        /// <summary>
        /// True when end plus tail equals Cmax, which needs current tails from
        /// calculerResultat(true). Example: fin 30, queue 15 and Cmax 45 give true.
        /// </summary>
        public bool estCritiqueCmax(int p_numOpe)
        {
            cla_operation ope;

            ope = ListeOperations[p_numOpe];

            if (ope.fin + ope.queue == critFJSSP.Cmax)
                return true;
            return false;
        }

        /// <summary>
        /// True for an operation with a due date whose lateness is at least 0 and above 80% of
        /// Lmax. Example: with Lmax 10, lateness 9 qualifies but 8 does not, since 8 &gt; 8.0
        /// fails.
        /// </summary>
        public bool estCritiqueRetard(int p_numOpe)
        {
            cla_operation ope;
            ope = ListeOperations[p_numOpe];


            if (!ope.aDateEcheance)
                return false;

            int retard;

            retard = ope.fin - ope.dateEcheance;
            if (retard >= 0)
            {


                if (retard > Lmax * 0.8)
                    return true;
            }

            return false;
        }

        /// <summary>
        /// True when this operation's end minus its stored due date equals Lmax, that is, when it
        /// attains the maximum lateness.
        /// </summary>
        public bool estCritiqueLmax(int p_numOpe)
        {
            cla_operation ope;

            ope = ListeOperations[p_numOpe];

            if (ope.fin - ope.dateEcheance == Lmax)
                return true;

            return false;
        }

        /// <summary>
        /// Combines only the makespan and maximum-lateness tests; estCritiqueRetard is not
        /// consulted.
        /// </summary>
        public bool estCritique(int p_numOpe)
        {


            if (estCritiqueCmax(p_numOpe))
                return true;

            if (estCritiqueLmax(p_numOpe))
                return true;

            return false;
        }

        /// <summary>
        /// Depth-first search from the operation's precedence successors and machine successor,
        /// using toutesOpeSucc as a stack. It returns true once the operation itself is popped. The
        /// start is not marked visited, so it can be pushed when reached.
        /// </summary>
        public bool estDansCycle(int p_numOpe)
        {


            int[] toutesOpeSucc = new int[ListeOperations.Length];
            // opeVisite lets each operation be pushed at most once, so the stack never holds more
            // entries than there are operations.
            bool[] opeVisite = new bool[ListeOperations.Length];
            for (int i = 0; i < ListeOperations.Length; i++)
                opeVisite[i] = false;

            int k = 0;

            cla_operation ope;
            ope = ListeOperations[p_numOpe];
            for (int i = 0; i < ope.getNbSuccesseur(); i++)
            {
                if (opeVisite[ope.succ[i]])
                    continue;
                toutesOpeSucc[k] = ope.succ[i];
                k++;
                opeVisite[ope.succ[i]] = true;
            }

            if (ope.numSuivantMachine != -1 && !opeVisite[ope.numSuivantMachine])
            {
                toutesOpeSucc[k] = ope.numSuivantMachine;
                k++;
                opeVisite[ope.numSuivantMachine] = true;
            }

            while (k > 0)
            {
                k--;
                int NumOpeCourante = toutesOpeSucc[k];
                if (NumOpeCourante == p_numOpe)
                    return true;
                cla_operation opeCourante = ListeOperations[NumOpeCourante];

                for (int i = 0; i < opeCourante.getNbSuccesseur(); i++)
                {
                    if (opeVisite[opeCourante.succ[i]])
                        continue;
                    toutesOpeSucc[k] = opeCourante.succ[i];
                    k++;
                    opeVisite[opeCourante.succ[i]] = true;
                }

                if (opeCourante.numSuivantMachine != -1)
                {
                    if (!opeVisite[opeCourante.numSuivantMachine])
                    {
                        toutesOpeSucc[k] = opeCourante.numSuivantMachine;
                        k++;
                        opeVisite[opeCourante.numSuivantMachine] = true;
                    }
                }
            }


            return false;
        }


        /// <summary>
        /// Moves operation id_ope1 between id_ope2 (new machine predecessor, -1 for first) and
        /// id_ope_apres (new successor, -1 for last). The neighbours decide the target machine,
        /// which may differ from the current one. No dates are recomputed.
        /// </summary>
        internal bool insererOperation(int id_ope1, int id_ope2, int id_ope_apres)
        {
            int i, idMachine;
            cla_operation operation1 = ListeOperations[id_ope1];
            cla_operation operation2, operationApres;
            cla_machine machine;

            if (id_ope2 == -1)
                operation2 = null;
            else
                operation2 = ListeOperations[id_ope2];

            if (id_ope_apres != -1)
                operationApres = ListeOperations[id_ope_apres];
            else
                operationApres = null;

            // The old neighbours are first joined to each other, by reference and by index, which
            // removes the operation from its old sequence.
            if (operation1.precedentMachine != null)
            {
                cla_operation precedent = operation1.precedentMachine;
                precedent.suivantMachine = operation1.suivantMachine;
                precedent.numSuivantMachine = operation1.numSuivantMachine;
            }

            if (operation1.suivantMachine != null)
            {
                cla_operation suivant = operation1.suivantMachine;
                suivant.precedentMachine = operation1.precedentMachine;
                suivant.numPrecedentMachine = operation1.numPrecedentMachine;
            }

            machine = operation1.affecte;
            machine.RemoveOperation(operation1);

            // Only the new neighbours' links toward the moved operation change, so they must
            // already be adjacent in one machine sequence.
            operation1.numSuivantMachine = id_ope_apres;
            operation1.suivantMachine = operationApres;
            operation1.numPrecedentMachine = id_ope2;
            operation1.precedentMachine = operation2;

            if (id_ope2 != -1)
            {
                operation2.numSuivantMachine = id_ope1;
                operation2.suivantMachine = operation1;
            }

            if (id_ope_apres != -1)
            {
                operationApres.numPrecedentMachine = id_ope1;
                operationApres.precedentMachine = operation1;
            }

            // At least one neighbour must be given: the machine comes from operation2 when
            // present, otherwise from operationApres.
            if (id_ope2 != -1)
                idMachine = operation2.identifiant_machine[operation2.numMachine];
            else
                idMachine = operationApres.identifiant_machine[operationApres.numMachine];

            machine = ListeMachines[idMachine];

            // The target machine's position i among the operation's eligible machines selects both
            // the machine object and the processing time.
            for (i = 0; i < operation1.machinesPossibles.Length; i++)
            {
                if (idMachine == operation1.identifiant_machine[i])
                    break;
            }

            if (i == operation1.machinesPossibles.Length)
            {
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);
            }

            operation1.numMachine = i;
            operation1.affecte = operation1.machinesPossibles[operation1.numMachine];
            operation1.duree = operation1.tempsOperations[i];

            // With no predecessor the operation goes to position 0, matching its null
            // precedentMachine.
            if (id_ope2 != -1)
                machine.InsertOperationAfter(operation1, operation2);
            else
                machine.InsertOperation(operation1, 0);

            return true;
        }
    }
}
