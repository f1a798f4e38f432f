/*
 * Builds a flexible job-shop scheduling instance call by call (machines, operations with
 * alternative machines and durations, precedence links, availability windows, element levels and
 * setup times) and then solves it. finirChargement groups linked operations into jobs, splits
 * machines into independent sub-problems through a closed link matrix, and turns the registered
 * per-machine sequences into initial solutions. lancerTS runs a tabu search per sub-problem and
 * lancerAG a genetic algorithm on the whole problem, both feeding the Pareto set held in etat.
 * Calls must come in order: machines, operations, links and sequences, finirChargement,
 * initialiserNouveauLancement, the searches, finaliserOrdonnancement, then setParetoCourant before
 * the Gantt getters.
 */
using System;
using System.Collections;

namespace obvalio.vsordo3
{
    public class cla_workshopFlexible
    {
        /// <summary>
        /// Jobs are normally created by finirChargement, which makes one job per group of
        /// operations joined by links; the array stays null until then unless ajouterJob is called
        /// directly.
        /// </summary>
        internal cla_job[] listeJobs;
        /// <summary>
        /// Registered operations in insertion order. The position returned by ajouterOperation is
        /// the index here, and it is what ajouterLien expects. setParetoCourant later swaps this
        /// array for the operations of a chosen solution, so the Gantt getters read that solution.
        /// </summary>
        internal cla_operation[] operations;
        /// <summary>
        /// Machines in insertion order, each with id equal to its position. decomposer places these
        /// same objects in the sub-problems, so sequence data set on them there is visible through
        /// this array too.
        /// </summary>
        internal cla_machine[] listeMachines;
        /// <summary>
        /// Twenty levels of element names. A null level means no element was ever registered at it;
        /// operation attributes and machine initial states store positions in these arrays, or -1.
        /// </summary>
        internal string[][] nomsElements;

        private int idOperationCourante;
        /// <summary>
        /// Operation identifiers in the order ajouterOperation received them, parallel to the
        /// loaded operations array.
        /// </summary>
        public ArrayList listeOperations;
        /// <summary>
        /// Progress and result counters shared with the searches; cla_fjssp, cla_ts and cla_ag all
        /// receive this same object.
        /// </summary>
        public cla_interface interf;

        /// <summary>
        /// Number of the Pareto solution last selected by setParetoCourant.
        /// </summary>
        private int numParetoCourant;
        /// <summary>
        /// Count of sub-problems in use. decomposer sets it, lancerAG forces it to 1, and
        /// initialiserNouveauLancement restores the decomposition count.
        /// </summary>
        private int nbSousProblemes;
        /// <summary>
        /// Independent parts of the instance; after empty parts are removed, only the first
        /// nbSousProblemes entries are meaningful.
        /// </summary>
        private cla_fjssp[] sousProblemes;
        /// <summary>
        /// Copy of the whole instance made in decomposer, with cloned machines, operations and jobs
        /// wired to each other; it keeps global machine indices and is the problem lancerAG
        /// searches.
        /// </summary>
        private cla_fjssp problemeGlobal;
        /// <summary>
        /// Symmetric adjacency matrix over machine ids, true where machines share an operation or
        /// are joined by a link. It is null until the first operation or link and is cleared at the
        /// end of decomposer.
        /// </summary>
        private bool[][] liensMachines;

        private Etat etat = new Etat();

        /// <summary>
        /// Machines, operations and jobs start null, so ajouterOperation can only work once
        /// ajouterMachine has run at least once.
        /// </summary>
        public cla_workshopFlexible()
        {
            listeMachines = null;
            operations = null;
            listeJobs = null;

            initialiserElements();

            etat.indiceOperationCourante = -1;
            idOperationCourante = -1;

            interf = new cla_interface();

            nbSousProblemes = 0;
            liensMachines = null;
            sousProblemes = null;

            etat.meilleuresSolutions = null;
            listeOperations = new ArrayList();
        }

        /// <summary>
        /// listeJobs is null until finirChargement or ajouterJob creates a job, so this getter
        /// throws a NullReferenceException before then; the other count getters behave the same way
        /// on their arrays.
        /// </summary>
        public int getNbJobs()
        {
            return listeJobs.Length;
        }

        public int getNbOperations()
        {
            return operations.Length;
        }

        public int getNbMachines()
        {
            return listeMachines.Length;
        }

        /// <summary>
        /// Allocates the 20 levels used by ajouterOperation, ajouterElement and setFInit; each
        /// level stays null until its first element is added.
        /// </summary>
        private void initialiserElements()
        {
            int i;
            nomsElements = new string[20][];
            for (i = 0; i < 20; i++)
            {
                nomsElements[i] = null;
            }
        }

        /// <summary>
        /// Grows the machine array by one copy per call and returns the new machine's id. A
        /// duplicate name throws during the copy, before listeMachines is replaced, so the list is
        /// left as it was.
        /// </summary>
        public int ajouterMachine(string p_nom)
        {
            cla_machine machine = new cla_machine();
            machine.name = p_nom;

            if (listeMachines == null)
            {
                listeMachines = new cla_machine[1];
                listeMachines[0] = machine;
            }
            else
            {
                cla_machine[] nouvellesMachines = new cla_machine[listeMachines.Length + 1];
                for (int i = 0; i < listeMachines.Length; i++)
                {
                    if (listeMachines[i].name == p_nom)
                        throw new cla_ordoException(cla_ordoException.ERR_MACHINE_DEJA_REFERENCE);
                    nouvellesMachines[i] = listeMachines[i];
                }
                listeMachines = nouvellesMachines;
                listeMachines[listeMachines.Length - 1] = machine;
            }

            machine.id = listeMachines.Length - 1;
            // A link matrix already built by an operation gets a row and a column for the new
            // machine.
            if (liensMachines != null)
            {
                // Array.Resize creates a fresh array for a null entry, so the new machine's row
                // starts all false before its diagonal is set.
                Array.Resize(ref liensMachines, listeMachines.Length);
                for (int i = 0; i < listeMachines.Length; i++)
                    Array.Resize(ref liensMachines[i], listeMachines.Length);
                liensMachines[machine.id][machine.id] = true;
            }
            return listeMachines.Length - 1;
        }

        /// <summary>
        /// Appends an empty job; xjob and the return value both hold its position in listeJobs.
        /// </summary>
        public int ajouterJob()
        {
            cla_job job = new cla_job();

            if (listeJobs == null)
            {
                listeJobs = new cla_job[1];
                listeJobs[0] = job;
            }
            else
            {
                cla_job[] nouveauxJobs = new cla_job[listeJobs.Length + 1];
                for (int i = 0; i < listeJobs.Length; i++)
                {
                    nouveauxJobs[i] = listeJobs[i];
                }
                listeJobs = nouveauxJobs;
                listeJobs[listeJobs.Length - 1] = job;
            }

            job.xjob = listeJobs.Length - 1;
            return listeJobs.Length - 1;
        }

        /// <summary>
        /// Registers one operation and returns its position in operations. p_durees and
        /// p_nomsMachines are read in parallel by index, so p_nomsMachines needs at least as many
        /// entries as p_durees; each name must match a registered machine, and the default must be
        /// one of the alternatives.
        /// </summary>
        public int ajouterOperation(int p_idOperation, int[] p_durees, string[] p_nomsMachines, string p_nomMachineDefaut, int p_dateDebut, bool p_testDateFin, int p_dateFin, bool p_testDeadline, int p_deadline, string[] p_nomsElement)
        {
            int indiceAlternative;
            int indiceMachine;
            int niveau;
            int indiceElement;

            cla_operation operation = new cla_operation();
            operation.identifiant = p_idOperation;
            operation.tempsOperations = p_durees;
            operation.duree = -1;
            operation.temps_operationnel = 0d;
            operation.identifiant_machine = new int[p_durees.Length];
            operation.machinesPossibles = new cla_machine[p_durees.Length];
            // The names are copied so decomposer and finaliserOrdonnancement can still find
            // machines by name after identifiant_machine is rewritten to local indices.
            operation.identifiant_machine_string = (string[])p_nomsMachines.Clone();

            // Every alternative machine must already exist; a missing name throws -1. temps_operationnel builds the
            // sum of the durations and is divided below to give their mean. Example: durations 4,
            // 6 and 8 give 6.
            for (indiceAlternative = 0; indiceAlternative < p_durees.Length; indiceAlternative++)
            {
                // Machines must be registered first, since this lookup reads listeMachines, which
                // is null until ajouterMachine runs.
                for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
                {
                    if (listeMachines[indiceMachine].name == p_nomsMachines[indiceAlternative])
                        break;
                }
                if (indiceMachine == listeMachines.Length)
                    throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

                operation.identifiant_machine[indiceAlternative] = indiceMachine;
                operation.machinesPossibles[indiceAlternative] = listeMachines[indiceMachine];
                // capacity counts the alternatives naming this machine, so an operation listing
                // the same machine twice counts twice. finirChargement sizes each machine's
                // operation slots from it.
                listeMachines[indiceMachine].capacity++;
                operation.temps_operationnel += p_durees[indiceAlternative];
                operation.duree = divers.max(operation.duree, p_durees[indiceAlternative]);
            }

            // machine_assignee keeps the position of the default among the alternatives, not the
            // machine id. Example: alternatives M2 and M5 with default M5 give 1. An empty
            // alternative list makes this search fail and throw, so the division below never
            // divides by zero.
            for (indiceAlternative = 0; indiceAlternative < operation.identifiant_machine_string.Length; indiceAlternative++)
            {
                if (operation.identifiant_machine_string[indiceAlternative] == p_nomMachineDefaut)
                    break;
            }
            if (indiceAlternative == operation.identifiant_machine_string.Length)
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

            operation.machine_assignee = indiceAlternative;
            operation.numMachine = indiceAlternative;
            operation.affecte = operation.machinesPossibles[indiceAlternative];
            // This replaces the running maximum from the loop, so the current duration is the one
            // on the default machine.
            operation.duree = p_durees[indiceAlternative];
            operation.temps_operationnel /= p_durees.Length;
            operation.dateDisponibilite = p_dateDebut;
            operation.aDateEcheanceInitiale = p_testDateFin;
            operation.dateEcheanceInitiale = p_dateFin;
            operation.aDateLimiteInitiale = p_testDeadline;
            operation.dateLimiteInitiale = p_deadline;
            // arccode holds the caller's array reference itself, so later changes to that array
            // show through.
            operation.arccode = p_nomsElement;

            // p_nomsElement must have at least 20 entries. Levels with no registered elements, or
            // with the empty marker, are stored as -1.
            for (niveau = 0; niveau < 20; niveau++)
            {
                // The marker compared here is the string returned by cla_ts.Ⴗ. Stored attributes
                // are positions in the global nomsElements level, not in any machine's own list.
                if (nomsElements[niveau] == null || p_nomsElement[niveau] == cla_ts.Ⴗ(3, 43818003, 14L))
                {
                    operation.attributs[niveau] = -1;
                    continue;
                }

                for (indiceElement = 0; indiceElement < nomsElements[niveau].Length; indiceElement++)
                {
                    if (nomsElements[niveau][indiceElement] == p_nomsElement[niveau])
                        break;
                }
                if (indiceElement == nomsElements[niveau].Length)
                    throw new cla_ordoException(cla_ordoException.ERR_ELEMENT_INCONNU);

                operation.attributs[niveau] = indiceElement;
            }

            // The array grows by one copy per call, so loading n operations performs on the order
            // of n squared element copies.
            if (operations == null)
            {
                operations = new cla_operation[1];
                operations[0] = operation;
            }
            else
            {
                cla_operation[] nouvellesOperations = new cla_operation[operations.Length + 1];
                for (int i = 0; i < operations.Length; i++)
                {
                    nouvellesOperations[i] = operations[i];
                }
                operations = nouvellesOperations;
                operations[operations.Length - 1] = operation;
            }

            // numero mirrors the returned position. lierMachinesOperation then links every pair of
            // its alternative machines, so the operation falls wholly inside one sub-problem.
            operation.numero = operations.Length - 1;
            listeOperations.Add(p_idOperation);
            lierMachinesOperation(operation);
            interf.nbOperations++;
            return operations.Length - 1;
        }

        /// <summary>
        /// Adds an operation, found by identifier, to a machine's initial sequence, found by name.
        /// construireSequences later turns these sequences into machine assignments and neighbours.
        /// It returns 0 unless a lookup throws.
        /// </summary>
        public int ajouterSequence(int p_idOperation, string p_nomMachine, int p_ti)
        {
            int indiceOperation;
            int indiceMachine;
            int position;

            for (indiceOperation = 0; indiceOperation < operations.Length; indiceOperation++)
            {
                if (operations[indiceOperation].identifiant == p_idOperation)
                    break;
            }
            if (indiceOperation == operations.Length)
                throw new cla_ordoException(cla_ordoException.ERR_OPERATION_INCONNUE);

            cla_operation operation = operations[indiceOperation];

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                if (listeMachines[indiceMachine].name == p_nomMachine)
                    break;
            }
            if (indiceMachine == listeMachines.Length)
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

            cla_machine machine = listeMachines[indiceMachine];
            // ordonancement is written on the operation itself. Calling this again for another machine
            // overwrites the value used to order the first one.
            operation.ordonancement = p_ti;

            // A machine's first entry needs no ordering.
            if (machine.initialOperations == null)
            {
                machine.initialOperations = new cla_operation[1];
                machine.initialOperations[0] = operation;
                return 0;
            }

            cla_operation[] sequence = new cla_operation[machine.initialOperations.Length + 1];
            position = 0;
            // The sequence stays sorted by ascending ordonancement. A new entry goes before the first
            // existing entry whose ordonancement is greater or equal, so equal ties land ahead of earlier
            // ones.
            while (position < machine.initialOperations.Length && machine.initialOperations[position].ordonancement < p_ti)
            {
                sequence[position] = machine.initialOperations[position];
                position++;
            }

            // Example: existing ordonancement 1, 3 and 5 with p_ti 3. The copy loop stops at
            // position 1, the new operation takes slot 1 and the rest shift right, giving 1, 3
            // (new), 3, 5.
            sequence[position] = operation;
            position++;

            for (; position < sequence.Length; position++)
            {
                sequence[position] = machine.initialOperations[position - 1];
            }

            machine.initialOperations = sequence;
            return 0;
        }

        /// <summary>
        /// Takes positions in operations, as returned by ajouterOperation, not operation
        /// identifiers. p_duree travels with the link to both of its ends.
        /// </summary>
        public int ajouterLien(int p_indiceOperationDepart, int p_indiceOperationArrive, int p_duree)
        {
            if (p_indiceOperationDepart < 0 || p_indiceOperationDepart >= operations.Length)
                throw new cla_ordoException(cla_ordoException.ERR_OPERATION_INCONNUE);

            if (p_indiceOperationArrive < 0 || p_indiceOperationArrive >= operations.Length)
                throw new cla_ordoException(cla_ordoException.ERR_OPERATION_INCONNUE);

            cla_operation depart = operations[p_indiceOperationDepart];
            cla_operation arrivee = operations[p_indiceOperationArrive];

            // The link is stored on both ends, as a successor on depart and as a predecessor on
            // arrivee, each carrying the same delay.
            depart.add2succ(p_indiceOperationArrive, arrivee, p_duree);
            arrivee.add2pred(p_indiceOperationDepart, depart, p_duree);

            // Linked operations must end up in the same sub-problem, so their machines are joined.
            lierMachines(depart, arrivee);
            return 0;
        }

        /// <summary>
        /// Adds one window to the named machine; start, end and length are stored exactly as given.
        /// </summary>
        public int ajouterFenetre(string p_nomMachine, int p_debut, int p_fin)
        {
            int indiceMachine;

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                if (listeMachines[indiceMachine].name == p_nomMachine)
                    break;
            }
            if (indiceMachine == listeMachines.Length)
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

            cla_fenetre fenetre = new cla_fenetre();
            fenetre.start = p_debut;
            fenetre.end = p_fin;
            // valeur3 holds the window length. Example: 10 to 25 gives 15.
            fenetre.valeur3 = p_fin - p_debut;

            cla_machine machine = listeMachines[indiceMachine];
            machine.AddWindow(fenetre);
            return 0;
        }

        /// <summary>
        /// Registers an element name at a level both globally and on one machine, and returns its
        /// position in that machine's own list, which can differ from its position in nomsElements.
        /// Example: if level 0 globally holds A then B, a machine that only gets B returns 0 for
        /// it.
        /// </summary>
        public int ajouterElement(string p_nomMachine, int p_niveau, string p_nomElement)
        {
            int indiceElement;
            int indiceMachine;

            // The test accepts 20, but nomsElements has only 20 slots (0..19), so a level of 20 throws
            // IndexOutOfRange instead of -3.
            if (p_niveau < 0 || p_niveau > 20)
                throw new cla_ordoException(cla_ordoException.ERR_DEPASSEMENT_DE_CAPACITE);

            // The global level is updated before the machine lookup, so an unknown machine name
            // throws but still leaves the element in nomsElements.
            if (nomsElements[p_niveau] == null)
            {
                nomsElements[p_niveau] = new string[1];
                nomsElements[p_niveau][0] = p_nomElement;
            }
            else
            {
                string[] nouveauxNoms = new string[nomsElements[p_niveau].Length + 1];
                bool dejaPresent = false;

                // If the name is already present, the loop stops early and the list is left as it
                // was.
                for (indiceElement = 0; indiceElement < nomsElements[p_niveau].Length && !dejaPresent; indiceElement++)
                {
                    if (nomsElements[p_niveau][indiceElement] == p_nomElement)
                        dejaPresent = true;
                    else
                        nouveauxNoms[indiceElement] = nomsElements[p_niveau][indiceElement];
                }

                if (!dejaPresent)
                {
                    nomsElements[p_niveau] = nouveauxNoms;
                    nomsElements[p_niveau][nomsElements[p_niveau].Length - 1] = p_nomElement;
                }
            }

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                if (listeMachines[indiceMachine].name == p_nomMachine)
                    break;
            }
            if (indiceMachine == listeMachines.Length)
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

            cla_machine machine = listeMachines[indiceMachine];

            if (machine.attributeValues[p_niveau] == null)
            {
                machine.attributeValues[p_niveau] = new string[1];
                machine.attributeValues[p_niveau][0] = p_nomElement;
            }
            else
            {
                string[] elements = new string[machine.attributeValues[p_niveau].Length + 1];
                for (indiceElement = 0; indiceElement < machine.attributeValues[p_niveau].Length; indiceElement++)
                {
                    // A duplicate element on the same machine throws -4, even though the global
                    // list accepts it silently.
                    if (machine.attributeValues[p_niveau][indiceElement] == p_nomElement)
                        throw new cla_ordoException(cla_ordoException.ERR_ELEMENT_DEJA_REFERENCE);
                    elements[indiceElement] = machine.attributeValues[p_niveau][indiceElement];
                }
                machine.attributeValues[p_niveau] = elements;
                machine.attributeValues[p_niveau][machine.attributeValues[p_niveau].Length - 1] = p_nomElement;
            }

            return machine.attributeValues[p_niveau].Length - 1;
        }

        /// <summary>
        /// Sets the changeover time on one machine from element 1 to element 2 at a level. The
        /// matrix is indexed [from][to], so the reverse direction is a separate entry. The elements
        /// must already be registered on that machine, since both the matrix size and the positions
        /// come from its attributeValues.
        /// </summary>
        public int ajouterSetup(string p_nomMachine, int p_niveau, string p_nomElement1, string p_nomElement2, int p_duree)
        {
            int indiceMachine;
            int indiceElement;

            if (p_niveau < 0 || p_niveau > 20)
                throw new cla_ordoException(cla_ordoException.ERR_DEPASSEMENT_DE_CAPACITE);

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                if (listeMachines[indiceMachine].name == p_nomMachine)
                    break;
            }
            if (indiceMachine == listeMachines.Length)
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

            cla_machine machine = listeMachines[indiceMachine];

            // The setup matrix is sized to the elements known now. Elements added later at this
            // level are outside it.
            if (machine.setupMatrices[p_niveau] == null)
            {
                int nbElements = machine.attributeValues[p_niveau].Length;
                machine.setupMatrices[p_niveau] = new int[nbElements][];
                for (indiceElement = 0; indiceElement < nbElements; indiceElement++)
                {
                    machine.setupMatrices[p_niveau][indiceElement] = new int[nbElements];
                }
            }

            // Positions are in the machine's own element list; -1 remains when a name is absent.
            int indice1 = -1;
            int indice2 = -1;

            for (indiceElement = 0; indiceElement < machine.attributeValues[p_niveau].Length; indiceElement++)
            {
                if (machine.attributeValues[p_niveau][indiceElement] == p_nomElement1)
                    indice1 = indiceElement;
                if (machine.attributeValues[p_niveau][indiceElement] == p_nomElement2)
                    indice2 = indiceElement;
            }

            if (indice1 == -1 || indice2 == -1)
                throw new cla_ordoException(cla_ordoException.ERR_ELEMENT_INCONNU);

            machine.setupMatrices[p_niveau][indice1][indice2] = p_duree;
            return 0;
        }

        /// <summary>
        /// Stores one fixed setup time per level on the machine; a second call for the same level
        /// overwrites it.
        /// </summary>
        public int ajouterSetupFixe(string p_nomMachine, int p_niveau, int p_duree)
        {
            int indiceMachine;

            if (p_niveau < 0 || p_niveau > 20)
                throw new cla_ordoException(cla_ordoException.ERR_DEPASSEMENT_DE_CAPACITE);

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                if (listeMachines[indiceMachine].name == p_nomMachine)
                    break;
            }
            if (indiceMachine == listeMachines.Length)
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

            cla_machine machine = listeMachines[indiceMachine];
            machine.setupTimes[p_niveau] = p_duree;
            return 0;
        }

        /// <summary>
        /// Walks every operation reachable through successor and predecessor references and adds it
        /// to the job, so one job covers a whole connected group of links. It returns true in every
        /// case.
        /// </summary>
        private bool ajouterAuJob(cla_operation operation, cla_job job)
        {
            int i;

            // An operation that already has a job ends the recursion. This stops cycles and
            // stops an operation from being added to two jobs.
            if (operation.job != null)
                return true;

            // The guard above can only stop the walk on a revisit if operation.job is set by the
            // time a neighbour leads back here, and job.add is the only call in between.
            job.add(operation);

            if (operation.successeurs != null)
            {
                for (i = 0; i < operation.successeurs.Length; i++)
                {
                    ajouterAuJob(operation.successeurs[i], job);
                }
            }

            if (operation.predecesseurs != null)
            {
                for (i = 0; i < operation.predecesseurs.Length; i++)
                {
                    ajouterAuJob(operation.predecesseurs[i], job);
                }
            }

            return true;
        }

        /// <summary>
        /// Joins every alternative machine of a with every alternative of b, which puts both
        /// operations in the same component of the matrix.
        /// </summary>
        private void lierMachines(cla_operation a, cla_operation b)
        {
            int i;
            int j;

            // The matrix is sized to the machines known at the first link; ajouterMachine grows it
            // for machines added afterwards.
            if (liensMachines == null)
            {
                liensMachines = new bool[listeMachines.Length][];
                for (i = 0; i < listeMachines.Length; i++)
                {
                    liensMachines[i] = new bool[listeMachines.Length];
                    // The diagonal starts true so that a machine with no links still forms its own
                    // group.
                    liensMachines[i][i] = true;
                }
            }

            for (i = 0; i < a.identifiant_machine.Length; i++)
            {
                int machineA = a.identifiant_machine[i];
                for (j = 0; j < b.identifiant_machine.Length; j++)
                {
                    int machineB = b.identifiant_machine[j];
                    liensMachines[machineA][machineB] = true;
                    liensMachines[machineB][machineA] = true;
                }
            }
        }

        /// <summary>
        /// Shares the lazy creation with lierMachines; whichever runs first sizes the matrix to the
        /// machines known at that moment.
        /// </summary>
        private void lierMachinesOperation(cla_operation a)
        {
            int i;
            int j;

            if (liensMachines == null)
            {
                liensMachines = new bool[listeMachines.Length][];
                for (i = 0; i < listeMachines.Length; i++)
                {
                    liensMachines[i] = new bool[listeMachines.Length];
                    liensMachines[i][i] = true;
                }
            }

            // Every pair of alternatives for one operation is linked, since the operation may run
            // on any of them.
            for (i = 0; i < a.identifiant_machine.Length; i++)
            {
                int machineA = a.identifiant_machine[i];
                for (j = 0; j < a.identifiant_machine.Length; j++)
                {
                    int machineB = a.identifiant_machine[j];
                    liensMachines[machineA][machineB] = true;
                    liensMachines[machineB][machineA] = true;
                }
            }
        }

        /// <summary>
        /// Works in place in n cubed steps, so the matrix passed in no longer shows only direct
        /// links afterwards.
        /// </summary>
        private void fermetureTransitive(bool[][] a)
        {
            int n = a.Length;

            for (int k = 0; k < n; k++)
            {
                for (int i = 0; i < n; i++)
                {
                    for (int j = 0; j < n; j++)
                    {
                        // Floyd–Warshall style closure: after pass k, a[i][j] is true when i
                        // reaches j through machines 0..k. Example: links 0-1 and 1-2 set a[0][2]
                        // once k is 1.
                        a[i][j] = a[i][j] || a[i][k] && a[k][j];
                    }
                }
            }
        }

        /// <summary>
        /// Splits the instance into independent sub-problems. It first builds problemeGlobal as a
        /// separate copy, then groups machines by the closed link matrix and hands each group the
        /// original machine, operation and job objects, rewriting their indices to local positions.
        /// It needs jobs to be built, which finirChargement does just before calling it.
        /// </summary>
        private void decomposer()
        {
            int i;
            int j;
            int k;
            int l;

            nbSousProblemes = 0;
            problemeGlobal = new cla_fjssp(4, interf);

            problemeGlobal.ListeMachines = new cla_machine[listeMachines.Length];
            for (i = 0; i < listeMachines.Length; i++)
            {
                problemeGlobal.ListeMachines[i] = listeMachines[i].clone();
            }

            problemeGlobal.ListeOperations = new cla_operation[operations.Length];
            for (j = 0; j < operations.Length; j++)
            {
                problemeGlobal.ListeOperations[j] = operations[j].clone(problemeGlobal);
                cla_operation operation = problemeGlobal.ListeOperations[j];
                // Clones get their global position in indice and their own index arrays, so the
                // later rewriting of the originals to local indices leaves problemeGlobal with
                // global ones.
                operation.indice = j;
                operation.identifiant_machine = (int[])operation.identifiant_machine.Clone();
                if (operation.arc != null)
                    operation.arc = (int[])operation.arc.Clone();
                if (operation.succ != null)
                    operation.succ = (int[])operation.succ.Clone();
            }

            // Neighbour references carried over by clone still point at the originals; they are
            // rewired here through arc and succ, which hold the positions of predecessors and
            // successors.
            for (j = 0; j < operations.Length; j++)
            {
                cla_operation operation = problemeGlobal.ListeOperations[j];
                for (k = 0; k < operation.getNbPredecesseur(); k++)
                {
                    operation.predecesseurs[k] = problemeGlobal.ListeOperations[operation.arc[k]];
                }
                for (k = 0; k < operation.getNbSuccesseur(); k++)
                {
                    operation.successeurs[k] = problemeGlobal.ListeOperations[operation.succ[k]];
                }
            }

            // Jobs are cloned the same way and pointed at the cloned operations through
            // numOperations, which holds positions in the operation list.
            problemeGlobal.ListeJobs = new cla_job[listeJobs.Length];
            for (j = 0; j < listeJobs.Length; j++)
            {
                problemeGlobal.ListeJobs[j] = listeJobs[j].clone();
                cla_job job = problemeGlobal.ListeJobs[j];
                for (k = 0; k < job.numOperations.Length; k++)
                {
                    job.operations[k] = problemeGlobal.ListeOperations[job.numOperations[k]];
                    job.operations[k].job = job;
                }
            }

            // machines sharing operations or precedence links form one sub-problem
            fermetureTransitive(liensMachines);
            // Each machine not yet grouped opens a new group and pulls in every later machine
            // linked to it. This relies on the matrix being closed and symmetric, so a single row
            // lists the whole group.
            for (i = 0; i < listeMachines.Length; i++)
            {
                cla_machine machine = listeMachines[i];
                if (machine.group != -1)
                    continue;

                // Example: links 0-2 and 1-3 give group 0 to machines 0 and 2 and group 1 to
                // machines 1 and 3.
                machine.group = nbSousProblemes;
                for (k = i + 1; k < listeMachines.Length; k++)
                {
                    if (liensMachines[i][k])
                        listeMachines[k].group = nbSousProblemes;
                }
                nbSousProblemes++;
            }

            // meilleuresSolutions is sized before empty groups are removed, so it can be longer
            // than the final count.
            sousProblemes = new cla_fjssp[nbSousProblemes];
            etat.meilleuresSolutions = new cla_fjssp[nbSousProblemes];

            ArrayList[] jobsParSousProbleme = new ArrayList[nbSousProblemes];
            ArrayList[] machinesParSousProbleme = new ArrayList[nbSousProblemes];
            ArrayList[] operationsParSousProbleme = new ArrayList[nbSousProblemes];
            for (j = 0; j < nbSousProblemes; j++)
            {
                jobsParSousProbleme[j] = new ArrayList();
                machinesParSousProbleme[j] = new ArrayList();
                operationsParSousProbleme[j] = new ArrayList();
            }

            for (j = 0; j < operations.Length; j++)
            {
                // The original operations, not the clones in problemeGlobal, go into the
                // sub-problems.
                cla_operation operation = operations[j];
                // Only the first alternative machine picks the group. This holds because
                // lierMachinesOperation links all alternatives of one operation into the same
                // group.
                int groupe = operation.machinesPossibles[0].group;
                operationsParSousProbleme[groupe].Add(operation);
                // Linked operations share a group, and finirChargement builds each job from linked
                // operations, so a job's operations normally fall in one group; Contains stops the
                // same job being listed twice.
                if (!jobsParSousProbleme[groupe].Contains(operation.job))
                    jobsParSousProbleme[groupe].Add(operation.job);
            }

            // Every machine joins its group, including machines no operation uses; a group made
            // only of such machines has no operations and is dropped below.
            for (i = 0; i < listeMachines.Length; i++)
            {
                cla_machine machine = listeMachines[i];
                machinesParSousProbleme[machine.group].Add(machine);
            }

            for (j = 0; j < nbSousProblemes; j++)
            {
                cla_fjssp sousProbleme = new cla_fjssp(4, interf);
                sousProblemes[j] = sousProbleme;

                sousProbleme.ListeMachines = new cla_machine[machinesParSousProbleme[j].Count];
                for (k = 0; k < machinesParSousProbleme[j].Count; k++)
                {
                    sousProbleme.ListeMachines[k] = (cla_machine)machinesParSousProbleme[j][k];
                }

                sousProbleme.ListeOperations = new cla_operation[operationsParSousProbleme[j].Count];
                for (k = 0; k < operationsParSousProbleme[j].Count; k++)
                {
                    sousProbleme.ListeOperations[k] = (cla_operation)operationsParSousProbleme[j][k];
                    cla_operation operation = sousProbleme.ListeOperations[k];
                    operation.indice = k;

                    // Machine indices are rewritten to local positions inside the sub-problem.
                    // Name lookup is used because the shared operation still holds global indices.
                    for (l = 0; l < operation.tempsOperations.Length; l++)
                    {
                        int m;
                        for (m = 0; m < sousProbleme.ListeMachines.Length; m++)
                        {
                            if (sousProbleme.ListeMachines[m].name == operation.identifiant_machine_string[l])
                                break;
                        }
                        if (m == sousProbleme.ListeMachines.Length)
                            throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

                        operation.identifiant_machine[l] = m;
                        operation.machinesPossibles[l] = sousProbleme.ListeMachines[m];
                    }
                }

                for (k = 0; k < operationsParSousProbleme[j].Count; k++)
                {
                    cla_operation operation = sousProbleme.ListeOperations[k];
                    // Predecessor and successor indices are rebuilt from the indice values just set, so
                    // they refer to positions inside this sub-problem.
                    for (l = 0; l < operation.getNbPredecesseur(); l++)
                    {
                        operation.arc[l] = operation.predecesseurs[l].indice;
                    }
                    for (l = 0; l < operation.getNbSuccesseur(); l++)
                    {
                        operation.succ[l] = operation.successeurs[l].indice;
                    }
                }

                sousProbleme.ListeJobs = new cla_job[jobsParSousProbleme[j].Count];
                for (k = 0; k < jobsParSousProbleme[j].Count; k++)
                {
                    sousProbleme.ListeJobs[k] = (cla_job)jobsParSousProbleme[j][k];
                }
            }

            // sub-problems without operations are dropped
            for (j = 0; j < nbSousProblemes; j++)
            {
                if (sousProblemes[j].ListeOperations.Length == 0)
                {
                    // Shifting left and stepping j back makes the next entry, now at j, get
                    // checked too. The array keeps its length, and only the first nbSousProblemes
                    // slots count.
                    for (k = j; k < nbSousProblemes - 1; k++)
                    {
                        sousProblemes[k] = sousProblemes[k + 1];
                    }
                    j--;
                    nbSousProblemes--;
                }
            }

            // Saved so initialiserNouveauLancement can restore the count after lancerAG has set it
            // to 1.
            etat.nbSousProblemesDecomposition = nbSousProblemes;
            // The matrix is cleared after use. A later link call rebuilds it with only the
            // diagonal set, so earlier links are not kept.
            liensMachines = null;
        }

        /// <summary>
        /// Closes loading: gives missing setup matrices zero entries, builds jobs, decomposes,
        /// allocates machine operation slots, builds the initial sequences of each sub-problem and
        /// keeps copies, then computes the combination count. It returns 0 unless a step throws.
        /// </summary>
        public int finirChargement()
        {
            int indiceMachine;
            int niveau;
            int indiceElement;
            int indiceOperation;
            int indiceSousProbleme;
            int facteur;
            int maxOperations = 0;

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                cla_machine machine = listeMachines[indiceMachine];
                // Tracks the largest operation count on one machine, to be used below for the
                // factorial.
                maxOperations = divers.max(maxOperations, machine.capacity);

                // Levels are scanned in order and the scan stops at the first level without
                // elements, so a level after such a gap gets no default matrix here.
                for (niveau = 0; niveau < machine.attributeValues.Length; niveau++)
                {
                    if (machine.attributeValues[niveau] == null)
                        break;

                    // New int arrays are filled with 0, so any setup never set through
                    // ajouterSetup costs nothing.
                    if (machine.setupMatrices[niveau] == null)
                    {
                        int nbElements = machine.attributeValues[niveau].Length;
                        machine.setupMatrices[niveau] = new int[nbElements][];
                        for (indiceElement = 0; indiceElement < nbElements; indiceElement++)
                        {
                            machine.setupMatrices[niveau][indiceElement] = new int[nbElements];
                        }
                    }
                }
            }

            for (indiceOperation = 0; indiceOperation < operations.Length; indiceOperation++)
            {
                cla_operation operation = operations[indiceOperation];
                // Only operations with no job and no predecessor start a new job. Everything
                // reachable from them through successor and predecessor links joins that same job.
                if (operation.job == null && operation.predecesseurs == null)
                {
                    int numJob = ajouterJob();
                    cla_job job = listeJobs[numJob];
                    ajouterAuJob(operation, job);
                }
            }

            // The array is saved before setParetoCourant replaces it with the operations of a
            // chosen solution.
            etat.operationsInitiales = operations;
            decomposer();

            // Each machine gets a slot for every operation that may run on it. The count capacity is
            // raised once per alternative in ajouterOperation.
            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                cla_machine machine = listeMachines[indiceMachine];
                machine.operations = new cla_operation[machine.capacity];
            }

            // The slot arrays above must exist before construireSequences calls AddOperation on
            // the machines.
            etat.solutionsInitiales = new cla_fjssp[nbSousProblemes];
            for (indiceSousProbleme = 0; indiceSousProbleme < nbSousProblemes; indiceSousProbleme++)
            {
                construireSequences(sousProblemes[indiceSousProbleme]);
                // The copy is taken right after sequencing, before any search changes the
                // sub-problem; finaliserOrdonnancement later adds these copies to the Pareto set.
                etat.solutionsInitiales[indiceSousProbleme] = sousProblemes[indiceSousProbleme].clone();
            }

            // nbCombinaisons is maxOperations!, kept as a double to avoid overflow. Example: 5
            // operations give 120.
            etat.nbCombinaisons = 1d;
            // Above 170 operations on one machine the product exceeds the double range and becomes
            // positive infinity.
            for (facteur = 1; facteur <= maxOperations; facteur++)
            {
                etat.nbCombinaisons *= facteur;
            }

            interf.nbCombinaison = etat.nbCombinaisons;
            return 0;
        }

        /// <summary>
        /// Prepares a fresh search run: a new Pareto set sized to the decomposition count, reset
        /// progress counters and a cleared genetic-algorithm flag. finirChargement must have run
        /// first, for the count and nbCombinaisons.
        /// </summary>
        public void initialiserNouveauLancement()
        {
            nbSousProblemes = etat.nbSousProblemesDecomposition;

            etat.pareto = new cla_pareto(nbSousProblemes);
            etat.pareto.interfaceOrdo = interf;
            interf.nbCombinaison = etat.nbCombinaisons;

            interf.nbSolEvaluees = 0L;
            etat.agTermine = false;
        }

        /// <summary>
        /// Applies each machine's initial sequence to a problem: for every entry it sets the rank
        /// and the previous and next neighbours on that machine, and moves the operation onto that
        /// machine with its duration there. Operations in no sequence keep the default machine set
        /// by ajouterOperation.
        /// </summary>
        private void construireSequences(cla_fjssp probleme)
        {
            int i;
            int j;
            int k;

            for (i = 0; i < probleme.ListeMachines.Length; i++)
            {
                cla_machine machine = probleme.ListeMachines[i];
                // The count restarts at 0 for each machine before its entries are added again.
                machine.nbOperations = 0;
                int indicePrecedent = -1;
                cla_operation precedente = null;

                // A machine with no sequence keeps a count of 0 and changes no operation.
                if (machine.initialOperations == null)
                    continue;

                for (j = 0; j < machine.initialOperations.Length; j++)
                {
                    // initialOperations holds references from the operation list. The indice value, set per
                    // sub-problem in decomposer, picks the matching operation inside probleme.
                    int indice = machine.initialOperations[j].indice;
                    cla_operation operation = probleme.ListeOperations[indice];

                    operation.rang = machine.AddOperation(operation);
                    operation.numPrecedentMachine = indicePrecedent;
                    operation.precedentMachine = precedente;

                    for (k = 0; k < operation.machinesPossibles.Length; k++)
                    {
                        // The comparison is by reference, so the sequence machine must be the same
                        // object held in operation.machinesPossibles.
                        if (operation.machinesPossibles[k] == machine)
                            break;
                    }
                    if (k == operation.machinesPossibles.Length)
                        throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

                    operation.affecte = operation.machinesPossibles[k];
                    operation.numMachine = k;
                    operation.duree = operation.tempsOperations[k];

                    if (j < machine.initialOperations.Length - 1)
                    {
                        // The next neighbour is taken straight from initialOperations; its indice
                        // gives its position inside probleme.
                        operation.suivantMachine = machine.initialOperations[j + 1];
                        operation.numSuivantMachine = machine.initialOperations[j + 1].indice;
                    }
                    else
                    {
                        operation.suivantMachine = null;
                        operation.numSuivantMachine = -1;
                    }

                    indicePrecedent = indice;
                    precedente = operation;
                }
            }
        }

        /// <summary>
        /// Stores p_CInit as the named machine's dateDispoInitiale; an unknown name throws.
        /// </summary>
        public void setCInit(string p_nomMachine, int p_CInit)
        {
            int indiceMachine;

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                if (listeMachines[indiceMachine].name == p_nomMachine)
                    break;
            }
            if (indiceMachine == listeMachines.Length)
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

            listeMachines[indiceMachine].dateDispoInitiale = p_CInit;
        }

        /// <summary>
        /// Sets the machine's starting element at each of the 20 levels, using global nomsElements
        /// positions as ajouterOperation does. p_nomsElement needs at least 20 entries, and an
        /// entry equal to the string returned by cla_ts.Ⴗ gives -1.
        /// </summary>
        public void setFInit(string p_nomMachine, string[] p_nomsElement)
        {
            int indiceMachine;
            int niveau;
            int indiceElement;

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                if (listeMachines[indiceMachine].name == p_nomMachine)
                    break;
            }
            if (indiceMachine == listeMachines.Length)
                throw new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);

            cla_machine machine = listeMachines[indiceMachine];

            for (niveau = 0; niveau < 20; niveau++)
            {
                if (nomsElements[niveau] == null || p_nomsElement[niveau] == cla_ts.Ⴗ(7, 43818007, 14L))
                {
                    machine.etatInitial[niveau] = -1;
                    continue;
                }

                for (indiceElement = 0; indiceElement < nomsElements[niveau].Length; indiceElement++)
                {
                    if (nomsElements[niveau][indiceElement] == p_nomsElement[niveau])
                        break;
                }
                if (indiceElement == nomsElements[niveau].Length)
                    throw new cla_ordoException(cla_ordoException.ERR_ELEMENT_INCONNU);

                machine.etatInitial[niveau] = indiceElement;
            }
        }

        /// <summary>
        /// Lookup that does not throw: returns the machine id, or -1 when the name is absent.
        /// </summary>
        public int existeMachine(string p_nomMachine)
        {
            int indiceMachine;

            for (indiceMachine = 0; indiceMachine < listeMachines.Length; indiceMachine++)
            {
                if (listeMachines[indiceMachine].name == p_nomMachine)
                    break;
            }

            if (indiceMachine == listeMachines.Length)
                return -1;

            return indiceMachine;
        }

        /// <summary>
        /// Returns false without changing anything when p_num is past the last Pareto solution. On
        /// success the Gantt getters read the chosen solution's operations, while
        /// etat.operationsInitiales still holds the loaded ones.
        /// </summary>
        public bool setParetoCourant(int p_num)
        {
            if (p_num >= etat.pareto.getNbSolutions())
                return false;

            // operations is refilled in sub-problem order from the chosen Pareto solution. The total count
            // is assumed to equal the number of operations registered.
            operations = new cla_operation[operations.Length];
            int indiceOperation = 0;

            for (int indiceSousProbleme = 0; indiceSousProbleme < nbSousProblemes; indiceSousProbleme++)
            {
                cla_operation[] operationsSousProbleme = etat.pareto.getListeOperations(p_num, indiceSousProbleme);
                for (int i = 0; i < operationsSousProbleme.Length; i++)
                {
                    operations[indiceOperation] = operationsSousProbleme[i];
                    indiceOperation++;
                }
            }

            numParetoCourant = p_num;
            return true;
        }

        public int getNbPareto()
        {
            return etat.pareto.getNbSolutions();
        }

        /// <summary>
        /// The metric getters read the Pareto set by solution number and do not need
        /// setParetoCourant first.
        /// </summary>
        public int getCmax(int p_num)
        {
            return etat.pareto.getCmax(p_num);
        }

        public int getLmax(int p_num)
        {
            return etat.pareto.getLmax(p_num);
        }

        public int getTmax(int p_num)
        {
            int lmax;
            lmax = getLmax(p_num);

            // Tardiness is lateness clipped at zero. Example: Lmax -3 gives 0.
            if (lmax <= 0)
                return 0;

            return lmax;
        }

        public int getETi(int p_num)
        {
            return etat.pareto.getETi(p_num);
        }

        public int getEUi(int p_num)
        {
            return etat.pareto.getEUi(p_num);
        }

        public int getSomCMax(int p_num)
        {
            return etat.pareto.getSomCMax(p_num);
        }

        /// <summary>
        /// Finds the position in operations of the operation with identifier p_idOperation. The
        /// Gantt getters pass their argument here, so it is matched as an identifier, not used as a
        /// position. A miss resets both cached values and throws.
        /// </summary>
        private int trouverIndiceOperation(int p_idOperation)
        {
            int indiceOperation;

            if (operations == null)
            {
                idOperationCourante = -1;
                etat.indiceOperationCourante = -1;
                throw new cla_ordoException(cla_ordoException.ERR_OPERATION_INCONNUE);
            }

            // A cached lookup for repeated Gantt queries on the same id. idOperationCourante is
            // never set on success, so only a reset id of -1 hits the cache.
            if (idOperationCourante == p_idOperation)
                return etat.indiceOperationCourante;

            for (indiceOperation = 0; indiceOperation < operations.Length; indiceOperation++)
            {
                if (operations[indiceOperation].identifiant == p_idOperation)
                    break;
            }

            if (indiceOperation == operations.Length)
            {
                idOperationCourante = -1;
                etat.indiceOperationCourante = -1;
                throw new cla_ordoException(cla_ordoException.ERR_OPERATION_INCONNUE);
            }

            etat.indiceOperationCourante = indiceOperation;
            return etat.indiceOperationCourante;
        }

        /// <summary>
        /// Reads the operation from whatever array setParetoCourant last installed, or from the
        /// loaded operations before any solution is chosen.
        /// </summary>
        public int getDebutSSD(int p_indiceXGantt)
        {
            int indiceOperation = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = operations[indiceOperation];

            return operation.debutReglage;
        }

        public int getDebutOperation(int p_indiceXGantt)
        {
            int indiceOperation = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = operations[indiceOperation];

            return operation.debut;
        }

        public int getFinOperation(int p_indiceXGantt)
        {
            int indiceOperation = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = operations[indiceOperation];

            return operation.fin;
        }

        public int getDureeOccupation(int p_indiceXGantt)
        {
            int indiceOperation = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = operations[indiceOperation];

            // Occupation is the processing duration plus tempsReglage.
            return operation.duree + operation.tempsReglage;
        }

        public int getDuree(int p_indiceXGantt)
        {
            int indiceOperation = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = operations[indiceOperation];

            return operation.duree;
        }

        /// <summary>
        /// affecte is the machine the operation runs on in the current solution, unlike the default
        /// returned by getNomMachineDefaut.
        /// </summary>
        public string getNomMachineAssignee(int p_indiceXGantt)
        {
            int indiceOperation = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = operations[indiceOperation];

            return operation.affecte.name;
        }

        /// <summary>
        /// Example: alternatives M2 and M5 with default M5 store 1 in machine_assignee, and M5 is
        /// returned, whatever machine the solution uses.
        /// </summary>
        public string getNomMachineDefaut(int p_indiceXGantt)
        {
            int indiceOperation = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = operations[indiceOperation];

            int machineDefaut = operation.machine_assignee;
            return operation.identifiant_machine_string[machineDefaut];
        }

        /// <summary>
        /// Tells whether a Pareto solution was added by force, as finaliserOrdonnancement does with
        /// the initial solutions.
        /// </summary>
        public bool isSolutionInitiale(int p_numSolution)
        {
            return etat.pareto.isForcer(p_numSolution);
        }

        /// <summary>
        /// Runs one tabu search per non-empty sub-problem and merges the best results into the
        /// Pareto set. It returns false as soon as a search fails to initialise or finds no
        /// solution, leaving the Pareto set untouched for that launch. p_premierAppel must be true
        /// on the first launch, since later launches read meilleuresSolutions, filled only then.
        /// </summary>
        public bool lancerTS(int p_indiceAlpha, bool p_premierAppel)
        {
            int indiceSousProbleme;
            int resultat;
            ArrayList solutions = new ArrayList();

            interf.numSousPb = 0;
            interf.nbSousPb = nbSousProblemes;

            for (indiceSousProbleme = 0; indiceSousProbleme < nbSousProblemes; indiceSousProbleme++)
            {
                interf.numSousPb = indiceSousProbleme;

                cla_fjssp probleme;
                // The first call works directly on the decomposed sub-problems. Later calls
                // restart from a copy of the best solution kept by the first call.
                if (p_premierAppel)
                    probleme = sousProblemes[indiceSousProbleme];
                else
                    probleme = etat.meilleuresSolutions[indiceSousProbleme].clone();

                if (probleme.ListeOperations == null || probleme.ListeOperations.Length <= 0)
                    continue;

                etat.ts = new cla_ts(interf, probleme);
                // calculPasserelles runs on the problem before the search initialises on it.
                probleme.calculPasserelles();
                resultat = etat.ts.initialiser(p_indiceAlpha, p_premierAppel);

                if (resultat < 0)
                    return false;

                etat.ts.rechercheTabou();

                if (etat.ts.meilleure_solution == null)
                    return false;

                // One result per searched sub-problem in sub-problem order; skipped empty ones
                // leave no entry.
                solutions.Add(etat.ts.meilleure_solution);

                // The first launch keeps a copy, so later searches working on their own clones
                // cannot alter the restart point.
                if (p_premierAppel)
                    etat.meilleuresSolutions[indiceSousProbleme] = etat.ts.meilleure_solution.clone();

                etat.ts = null;
            }

            cla_fjssp[] solutionsSousProblemes = new cla_fjssp[solutions.Count];
            for (int i = 0; i < solutions.Count; i++)
            {
                solutionsSousProblemes[i] = (cla_fjssp)solutions[i];
            }

            // updateListePareto receives the combined sub-problem solutions of this launch.
            etat.pareto.updateListePareto(solutionsSousProblemes);
            majInterface();

            interf.ts_nbIterCourant = 0;
            interf.nbSolutions = etat.pareto.getNbSolutions();
            interf.ts_numLaunch++;
            return true;
        }

        /// <summary>
        /// Runs the genetic algorithm on problemeGlobal, seeded with the current Pareto solutions
        /// when there are any, then replaces the Pareto set with the algorithm's own. It returns
        /// false when initialisation fails, leaving the Pareto set unchanged.
        /// </summary>
        public bool lancerAG()
        {
            int indiceSolution;
            int indiceMachine;
            int resultat;
            int[][][] sequences = null;

            interf.numSousPb = 0;
            interf.nbSousPb = nbSousProblemes;

            if (etat.pareto.getNbSolutions() > 0)
            {
                // Current Pareto solutions are passed as per-machine sequences to seed the genetic
                // algorithm's population.
                sequences = new int[etat.pareto.getNbSolutions()][][];
                for (indiceSolution = 0; indiceSolution < etat.pareto.getNbSolutions(); indiceSolution++)
                {
                    sequences[indiceSolution] = new int[problemeGlobal.ListeMachines.Length][];
                    for (indiceMachine = 0; indiceMachine < problemeGlobal.ListeMachines.Length; indiceMachine++)
                    {
                        // toSequence finds the machine by name, so the order of problemeGlobal's
                        // machines sets the second index.
                        sequences[indiceSolution][indiceMachine] = etat.pareto.toSequence(indiceSolution, problemeGlobal.ListeMachines[indiceMachine].name);
                    }
                }
            }

            etat.ag = new cla_ag(interf, problemeGlobal);
            problemeGlobal.calculPasserelles();
            resultat = etat.ag.initAG(sequences);

            if (resultat < 0)
                return false;

            etat.ag.lancerAG();
            // After the genetic algorithm runs, the Pareto set covers the whole problem as a
            // single block, so nbSousProblemes becomes 1.
            etat.pareto = etat.ag.pareto;
            nbSousProblemes = 1;
            majInterface();
            etat.ag = null;

            etat.agTermine = true;
            return true;
        }

        /// <summary>
        /// Copies the four metrics of each Pareto solution into the interface arrays and raises the
        /// redraw flag. nbSolutions is 0 while the arrays are rebuilt and is set to the count only
        /// at the end.
        /// </summary>
        private void majInterface()
        {
            int count;
            int indiceSolution;

            interf.nbSolutions = 0;
            count = etat.pareto.getNbSolutions();
            interf.Cmax = new double[count];
            interf.Lmax = new double[count];
            interf.ETi = new double[count];
            interf.EUi = new double[count];

            for (indiceSolution = 0; indiceSolution < count; indiceSolution++)
            {
                interf.Cmax[indiceSolution] = etat.pareto.getCmax(indiceSolution);
                interf.Lmax[indiceSolution] = etat.pareto.getLmax(indiceSolution);
                interf.ETi[indiceSolution] = etat.pareto.getETi(indiceSolution);
                interf.EUi[indiceSolution] = etat.pareto.getEUi(indiceSolution);
            }

            interf.ts_CmaxSolutionCourante = 0.0;
            interf.ts_LmaxSolutionCourante = 0.0;
            interf.ts_ETiSolutionCourante = 0.0;
            interf.ts_EUiSolutionCourante = 0.0;
            interf.nbSolutions = count;
            interf.miseAjourGraphique = true;
        }

        /// <summary>
        /// Checks every operation of a Pareto solution across the current sub-problems; the first
        /// breach of a fixed end date or of a release date makes it fail.
        /// </summary>
        private bool respecteContraintes(int p_numSolution)
        {
            for (int indiceSousProbleme = 0; indiceSousProbleme < nbSousProblemes; indiceSousProbleme++)
            {
                cla_operation[] operationsSousProbleme = etat.pareto.getListeOperations(p_numSolution, indiceSousProbleme);

                for (int indiceOperation = 0; indiceOperation < operationsSousProbleme.Length; indiceOperation++)
                {
                    cla_operation operation = operationsSousProbleme[indiceOperation];

                    // When aDateLimiteInitiale is set, the end must equal dateLimiteInitiale
                    // exactly, not just come before it.
                    if (operation.aDateLimiteInitiale && operation.fin != operation.dateLimiteInitiale)
                        return false;

                    if (operation.debut < operation.dateDisponibilite)
                        return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Adds the initial solutions to the Pareto set as a forced entry, removes solutions that
        /// break the constraints, and publishes the result. It returns at once when finirChargement
        /// never ran.
        /// </summary>
        public void finaliserOrdonnancement()
        {
            int i;
            int j;
            int k;
            int resultat;
            cla_fjssp[] solution;

            if (etat.solutionsInitiales == null)
                return;

            // When there is one sub-problem or the genetic algorithm has not finished, the initial
            // solutions are added per sub-problem. Otherwise they are merged into the global
            // problem to match the single-block Pareto set.
            if (etat.solutionsInitiales.Length == 1 || !etat.agTermine)
            {
                // resultat starts positive so the loop runs; a negative result from any
                // sub-problem stops it and no forced entry is added.
                resultat = 1;
                solution = new cla_fjssp[nbSousProblemes];
                for (i = 0; i < nbSousProblemes && resultat >= 0; i++)
                {
                    solution[i] = etat.solutionsInitiales[i].clone();
                    resultat = solution[i].calculerResultat(false);
                }

                if (resultat >= 0)
                    etat.pareto.forceAjouterSolution(solution);
            }
            else
            {
                // global is problemeGlobal itself here, so the sequences written below stay on it;
                // only the clone taken afterwards is evaluated and stored.
                cla_fjssp global = problemeGlobal;

                for (i = 0; i < etat.solutionsInitiales.Length; i++)
                {
                    etat.solutionsInitiales[i].calculerResultat(false);

                    for (j = 0; j < etat.solutionsInitiales[i].ListeMachines.Length; j++)
                    {
                        cla_machine machineSousProbleme = etat.solutionsInitiales[i].ListeMachines[j];

                        int m;
                        // The global machine is found by name. A name missing from the global
                        // problem would run m past the end.
                        for (m = 0; m < global.ListeMachines.Length; m++)
                        {
                            if (global.ListeMachines[m].name == machineSousProbleme.name)
                                break;
                        }

                        cla_machine machine = global.ListeMachines[m];
                        machine.nbOperations = 0;

                        cla_operation precedente = null;
                        int indicePrecedent = -1;

                        // Each operation on the sub-problem machine is matched to the global
                        // operation by identifier, then chained after the previous one on the same
                        // machine.
                        for (k = 0; k < machineSousProbleme.nbOperations; k++)
                        {
                            int l;
                            for (l = 0; l < global.ListeOperations.Length; l++)
                            {
                                if (global.ListeOperations[l].identifiant == machineSousProbleme.operations[k].identifiant)
                                    break;
                            }

                            // numMachine is reset to the default machine index machine_assignee, not
                            // to the position of this machine in the list of alternatives.
                            global.ListeOperations[l].affecte = machine;
                            global.ListeOperations[l].numMachine = global.ListeOperations[l].machine_assignee;
                            global.ListeOperations[l].precedentMachine = precedente;
                            global.ListeOperations[l].numPrecedentMachine = indicePrecedent;
                            global.ListeOperations[l].suivantMachine = null;
                            global.ListeOperations[l].numSuivantMachine = -1;

                            if (precedente != null)
                            {
                                precedente.suivantMachine = global.ListeOperations[l];
                                precedente.numSuivantMachine = l;
                            }

                            machine.AddOperation(problemeGlobal.ListeOperations[l]);
                            precedente = global.ListeOperations[l];
                            indicePrecedent = l;
                        }
                    }
                }

                global = global.clone();
                resultat = global.calculerResultat(false);

                if (resultat >= 0)
                {
                    solution = new cla_fjssp[1];
                    solution[0] = global;
                    etat.pareto.forceAjouterSolution(solution);
                }
            }

            // Solutions that break a fixed end date or start before the release date are removed.
            // Stepping i back keeps the next solution from being skipped.
            for (i = 0; i < etat.pareto.getNbSolutions(); i++)
            {
                if (!respecteContraintes(i))
                {
                    etat.pareto.retirerSolution(i);
                    i--;
                }
            }

            // Published after the removals so the interface counts match the filtered set.
            majInterface();
            interf.ordoTermine = true;
        }

        /// <summary>
        /// Draws the next value from the given generator; the two extra parameters take no part in
        /// the result.
        /// </summary>
        [System.Security.SecuritySafeCritical]
        internal static int tirageSuivant<T0>(T0 generateur, short cle, char controle) where T0 : Random
        {
            return generateur.Next();
        }

        /// <summary>
        /// Returns the span in milliseconds; the two extra parameters take no part in the result.
        /// </summary>
        [System.Security.SecuritySafeCritical]
        internal static double dureeEnMillisecondes(ref TimeSpan duree, short cle, char controle)
        {
            return duree.TotalMilliseconds;
        }

        /// <summary>
        /// Run state shared across calls: the loaded operations, the Pareto set, the running search
        /// objects, the decomposition count and the initial and best solutions per sub-problem.
        /// </summary>
        internal sealed class Etat
        {
            internal cla_operation[] operationsInitiales;
            /// <summary>
            /// Position last found by trouverIndiceOperation, or -1 after a miss.
            /// </summary>
            internal int indiceOperationCourante;
            internal cla_pareto pareto;
            internal cla_ts ts;
            internal cla_ag ag;
            internal int nbSousProblemesDecomposition;
            internal cla_fjssp[] solutionsInitiales;
            /// <summary>
            /// Filled on the first lancerTS launch and used as restart points by later launches.
            /// </summary>
            internal cla_fjssp[] meilleuresSolutions;
            internal double nbCombinaisons;
            /// <summary>
            /// Set by lancerAG; finaliserOrdonnancement reads it to decide whether initial
            /// solutions are merged into one global entry.
            /// </summary>
            internal bool agTermine;

            internal Etat()
            {
            }
        }
    }
}
