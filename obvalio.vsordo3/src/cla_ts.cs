/*
 * Runs a tabu search over a flexible job shop schedule that is held in solOrigine and changed in
 * place. initialiser must run before rechercheTabou: it copies one weight vector, builds or
 * reloads a starting schedule, and sizes the tabu list. construireSolutionInitiale builds that
 * start by list scheduling around a critical machine. rechercheTabou then calls explorerVoisinage
 * repeatedly. Each call tries moves through essayerDeplacement, which inserts an operation,
 * evaluates the result and puts it back, then keeps the best non-tabu feasible move.
 * meilleure_solution and elites hold clones of good schedules, and the search returns to them and
 * randomizes weights as the no-improvement budget runs out.
 */
using System;
using obvalio.vsordo3;

namespace obvalio.vsordo3
{
    //recherche tabou sur le flexible job shop
    public class cla_ts
    {
        /// <summary>
        /// The working schedule. Every tried move is applied to it and then undone, and
        /// rechercheTabou may replace it with a clone of elites[0].
        /// </summary>
        internal cla_fjssp solOrigine;
        /// <summary>
        /// A clone of the best schedule found, taken whenever a move beats meilleureValeur by more
        /// than 1e-5.
        /// </summary>
        internal cla_fjssp meilleure_solution;
        /// <summary>
        /// One weight per criterion, copied from interf.ts_alphas in initialiser. alpha_vals[0]
        /// also weights the summed machine end times in evaluer.
        /// </summary>
        internal double[] alpha_vals;
        private cla_listeTabou listeTabou;
        public int nbIterSansAmeliorationMax;
        public int nbIterMax;
        /// <summary>
        /// Random weights that evaluer uses instead of alpha_vals while perturbation is true and
        /// the criterion bounds are wide enough to normalise.
        /// </summary>
        private double[] alphaTest;
        private cla_interface interf;
        private double meilleureValeur;
        /// <summary>
        /// Set for the last tenth of the no-improvement budget; cleared at each loop turn and after
        /// each applied move.
        /// </summary>
        private bool perturbation;
        private Random aleatoire;
        /// <summary>
        /// Only slots 0 and 1 are written: slot 0 holds the best schedule, slot 1 the best current
        /// schedule that did not become the new best.
        /// </summary>
        private cla_fjssp[] elites;
        private double[] valeursElites;
        /// <summary>
        /// Reset to 0 only when explorerVoisinage finds a new best; rechercheTabou increments it on
        /// every pass.
        /// </summary>
        private int nbIterSansAmelioration;

        public cla_ts(cla_interface p_interf, cla_fjssp p_fjssp)
        {
            solOrigine = p_fjssp;
            interf = p_interf;
            meilleureValeur = double.PositiveInfinity;
            nbIterSansAmeliorationMax = interf.ts_nbIterSansAmelMax;
            nbIterMax = interf.ts_nbIterMax;
            perturbation = false;
            // The fixed seed makes the sequence of perturbed weights the same on every run.
            aleatoire = new Random(510216);
            elites = new cla_fjssp[10];
            valeursElites = new double[10];
        }

        //construction de la solution initiale (liste des operations pretes, machine critique)
        private int construireSolutionInitiale()
        {
            // Places every operation on its preselected machine, then repeats two steps. First it
            // finds the critical machine whose ready operation can finish earliest. Then it picks
            // an operation for that machine and appends it. Fixed operations that would miss their
            // date are inserted first, and start dates are pushed forward for waiting operations
            // on the same machine and for job successors. The result is calculerResultat(true). A
            // cla_ordoException is thrown when the critical machine has no candidate.
            int i, j, temp;
            int ma_num, maSucc;
            int nbOrdre, nbListe, nbPlacees;
            int choix, critere, debutChoix, finMin, machineCritique;
            bool prioritaireTrouve, machineOccupee, fixeAvant;
            int debut, fin, reglage, position, indFixe, numFixe, numChoisie, numPrec, finAvecFixe, delai, borne;
            cla_operation ope, ope2, opeFixe;
            cla_machine ma;
            cla_ordoException erreur;

            int[] ordreOpe = new int[solOrigine.ListeOperations.Length];
            int[] posDansListe = new int[solOrigine.ListeOperations.Length];      //position de l'operation dans la liste, -1 si absente
            // Holds the count of predecessors of each operation not yet placed. An operation
            // becomes eligible only when this reaches 0.
            int[] nbPredRestants = new int[solOrigine.ListeOperations.Length];
            int nbMachines = solOrigine.ListeMachines.Length;
            int[] listeOpe = new int[solOrigine.ListeOperations.Length];
            nbListe = 0;
            // The time at which each machine becomes free. It starts at the machine's
            // dateDispoInitiale and moves to the end of each placed operation.
            int[] dispoMachine = new int[nbMachines];
            int[][] etatMachine = new int[nbMachines][];
            // These three per-machine arrays run in parallel for operations with a fixed date: the
            // back-computed start, the deadline, and the operation index. nbFixes counts the
            // entries and prochainFixe points at the next one not yet handled.
            int[][] debutsFixes = new int[nbMachines][];
            int[][] datesFixes = new int[nbMachines][];
            int[][] opesFixes = new int[nbMachines][];
            int[] nbFixes = new int[nbMachines];
            int[] prochainFixe = new int[nbMachines];

            for (i = 0; i < nbMachines; i++)
            {
                dispoMachine[i] = solOrigine.ListeMachines[i].dateDispoInitiale;
                etatMachine[i] = solOrigine.ListeMachines[i].etatInitial;
                solOrigine.ListeMachines[i].charge = 0;
                debutsFixes[i] = new int[solOrigine.ListeOperations.Length];
                datesFixes[i] = new int[solOrigine.ListeOperations.Length];
                opesFixes[i] = new int[solOrigine.ListeOperations.Length];
                nbFixes[i] = 0;
                prochainFixe[i] = 0;
                solOrigine.ListeMachines[i].nbOperations = 0;
                // Exactly 20 entries are copied from etatInitial into etat, so both arrays must hold at least
                // 20.
                for (j = 0; j < 20; j++)
                {
                    solOrigine.ListeMachines[i].etat[j] = solOrigine.ListeMachines[i].etatInitial[j];
                }
            }

            //on ne garde que les operations ayant des machines candidates
            nbOrdre = 0;
            for (i = 0; i < solOrigine.ListeOperations.Length; i++)
            {
                // Operations with no candidate machine never enter ordreOpe, so they get no
                // machine here.
                if (solOrigine.ListeOperations[i].machinesPossibles.Length > 0)
                {
                    ordreOpe[nbOrdre] = i;
                    nbOrdre++;
                }
                posDansListe[i] = -1;
            }

            //tri selon le nombre de machines candidates puis par ordre decroissant
            for (i = 0; i < nbOrdre; i++)
            {
                ope = solOrigine.ListeOperations[ordreOpe[i]];
                for (j = i + 1; j < nbOrdre; j++)
                {
                    ope2 = solOrigine.ListeOperations[ordreOpe[j]];
                    // This is a selection-style sort. Operations with fewer candidate machines
                    // come first, and ties put the larger temps_operationnel first. This fixes the order in which
                    // fixed operations are recorded per machine.
                    if (ope.machinesPossibles.Length > ope2.machinesPossibles.Length || (ope.machinesPossibles.Length == ope2.machinesPossibles.Length && ope.temps_operationnel < ope2.temps_operationnel))
                    {
                        temp = ordreOpe[i];
                        ordreOpe[i] = ordreOpe[j];
                        ordreOpe[j] = temp;
                        ope = solOrigine.ListeOperations[ordreOpe[i]];
                        ope2 = solOrigine.ListeOperations[ordreOpe[j]];
                    }
                }
            }

            //affectation des machines, les operations fixees sont memorisees par machine
            for (i = 0; i < nbOrdre; i++)
            {
                ope = solOrigine.ListeOperations[ordreOpe[i]];
                // Each operation starts on its preselected candidate index machine_assignee. Machine changes are
                // left to the tabu search.
                choix = ope.machine_assignee;
                // numMachine is an index into machinesPossibles and tempsOperations.
                // identifiant_machine maps the same index to the machine number used by the
                // per-machine arrays.
                ope.numMachine = choix;
                ope.affecte = ope.machinesPossibles[ope.numMachine];
                ope.duree = ope.tempsOperations[ope.numMachine];
                ma = ope.affecte;
                ma.charge += ope.tempsOperations[choix];
                ope.rang = -1;
                if (ope.aDateLimiteInitiale)
                {
                    ma_num = ope.identifiant_machine[choix];
                    // The start is derived backward from the deadline with GetStartTime(deadline,
                    // duree), so it is the latest start that still ends on time.
                    datesFixes[ma_num][nbFixes[ma_num]] = ope.dateLimiteInitiale;
                    debutsFixes[ma_num][nbFixes[ma_num]] = ma.GetStartTime(ope.dateLimiteInitiale, ope.duree);
                    opesFixes[ma_num][nbFixes[ma_num]] = ordreOpe[i];
                    nbFixes[ma_num]++;
                }
                // A debut of int.MaxValue means not yet dated, and a rang of -1 means not yet
                // placed.
                ope.debut = int.MaxValue;
                ope.numPrecedentMachine = -1;
                ope.precedentMachine = null;
                ope.numSuivantMachine = -1;
                ope.suivantMachine = null;
            }

            //tri des operations fixees de chaque machine par date de debut
            for (ma_num = 0; ma_num < nbMachines; ma_num++)
            {
                for (i = 0; i < nbFixes[ma_num]; i++)
                {
                    for (j = i + 1; j < nbFixes[ma_num]; j++)
                    {
                        // The start, deadline and index arrays are swapped together so they stay
                        // aligned. prochainFixe then walks the fixed operations in order of start.
                        if (debutsFixes[ma_num][i] > debutsFixes[ma_num][j])
                        {
                            temp = debutsFixes[ma_num][i];
                            debutsFixes[ma_num][i] = debutsFixes[ma_num][j];
                            debutsFixes[ma_num][j] = temp;
                            temp = datesFixes[ma_num][i];
                            datesFixes[ma_num][i] = datesFixes[ma_num][j];
                            datesFixes[ma_num][j] = temp;
                            temp = opesFixes[ma_num][i];
                            opesFixes[ma_num][i] = opesFixes[ma_num][j];
                            opesFixes[ma_num][j] = temp;
                        }
                    }
                }
            }

            //operations pretes au depart
            for (i = 0; i < solOrigine.ListeOperations.Length; i++)
            {
                ope = solOrigine.ListeOperations[i];
                nbPredRestants[i] = ope.getNbPredecesseur();
                // The list starts with operations that have no predecessors plus all fixed
                // operations. A fixed operation with predecessors is listed but cannot set the
                // critical machine until its count reaches 0.
                if (ope.getNbPredecesseur() == 0 || ope.aDateLimiteInitiale)
                {
                    ma_num = ope.identifiant_machine[ope.numMachine];
                    listeOpe[nbListe] = ope.indice;
                    posDansListe[ope.indice] = nbListe;
                    nbListe++;
                    ma = ope.affecte;
                    // The start is after setup from the machine's initial state and after machine
                    // availability, and never before dateDisponibilite. debutReglage is then reset
                    // to 0.
                    ope.tempsReglage = ma.GetSetupTime(ma.etatInitial, ope.attributs);
                    ope.debutReglage = ma.GetEarliestStart(dispoMachine[ma_num]);
                    debut = ma.GetEndTime(ope.debutReglage, ope.tempsReglage);
                    ope.debut = divers.max(ope.dateDisponibilite, debut);
                    ope.debutReglage = 0;
                    ope.numPrecedentMachine = -1;
                    ope.precedentMachine = null;
                    ope.numSuivantMachine = -1;
                    ope.suivantMachine = null;
                }
            }

            nbPlacees = 0;
            do
            {
                //recherche de la machine dont l'operation prete finit au plus tot
                prioritaireTrouve = false;
                finMin = int.MaxValue;
                machineOccupee = false;
                machineCritique = 0;
                for (i = 0; i < nbListe; i++)
                {
                    ope = solOrigine.ListeOperations[listeOpe[i]];
                    ma = ope.affecte;
                    // Waiting starts are first raised to their machine's current availability.
                    ope.debut = divers.max(ope.debut, dispoMachine[ope.identifiant_machine[ope.numMachine]]);
                    debut = ma.GetEarliestStart(ope.debut);
                    fin = ma.GetEndTime(debut, ope.duree);
                    // Only unplaced operations with no pending predecessors count. On equal end
                    // times the first in the list wins. If none qualifies, machineCritique stays
                    // 0.
                    if (nbPredRestants[listeOpe[i]] == 0 && ope.rang == -1 && fin < finMin)
                    {
                        finMin = fin;
                        machineCritique = ope.identifiant_machine[ope.numMachine];
                    }
                }

                //choix de l'operation a placer sur la machine critique
                critere = int.MaxValue;
                debutChoix = int.MaxValue;
                choix = -1;
                ma_num = machineCritique;
                ma = solOrigine.ListeMachines[machineCritique];
                // Scans all operations rather than only the ready list, so a priority operation
                // with pending predecessors can still be chosen.
                for (i = 0; i < solOrigine.ListeOperations.Length; i++)
                {
                    ope = solOrigine.ListeOperations[i];
                    if (ope.rang != -1 || ope.identifiant_machine[ope.numMachine] != machineCritique)
                        continue;

                    machineOccupee = true;
                    debut = ma.GetEarliestStart(ope.debut);
                    // A priority operation with pending predecessors may still be chosen, starting
                    // from a date derived from dateLimite. A non-priority one must wait.
                    if (nbPredRestants[i] != 0 && ope.aDateLimite)
                        debut = ma.GetStartTime(ope.dateLimite, ope.duree);
                    // A fixed operation's start is taken from dateDisponibilite, overriding the
                    // value computed above.
                    if (ope.aDateLimiteInitiale)
                        debut = ope.dateDisponibilite;
                    if (nbPredRestants[i] != 0 && !ope.aDateLimite)
                        continue;
                    // Operations that cannot start by finMin are skipped, so the choice never
                    // delays the earliest completion found on the critical machine.
                    if (debut > finMin)
                        continue;

                    fin = ma.GetEndTime(debut, ope.duree);
                    // A chosen candidate missing from the ready list is appended so later passes
                    // keep updating its start.
                    if (posDansListe[i] == -1)
                    {
                        listeOpe[nbListe] = ope.indice;
                        posDansListe[i] = nbListe;
                        nbListe++;
                    }
                    if (ope.aDateLimite)     //operations prioritaires
                    {
                        // Any priority operation beats all non-priority ones. Among priority
                        // operations the smallest dateLimite wins.
                        if (!prioritaireTrouve || critere > ope.dateLimite)
                        {
                            critere = ope.dateLimite;
                            debutChoix = debut;
                            choix = i;
                            prioritaireTrouve = true;
                        }
                    }
                    else if (!prioritaireTrouve)
                    {
                        //debut le plus tot puis marge la plus faible
                        if (debutChoix > debut || (debutChoix == debut && critere > ope.dateEcheance - fin))
                        {
                            critere = ope.dateEcheance - fin;
                            debutChoix = debut;
                            choix = i;
                        }
                    }
                }

                if (choix == -1)
                {
                    // The error is infeasibility when the critical machine still had unplaced
                    // operations, and unknown machine otherwise. The machine name is attached
                    // either way.
                    if (machineOccupee)
                        erreur = new cla_ordoException(cla_ordoException.ERR_INFAISABILITE_DETECTEE);
                    else
                        erreur = new cla_ordoException(cla_ordoException.ERR_MACHINE_INCONNUE);
                    erreur.code_machine = ma.name;
                    throw erreur;
                }

                numChoisie = choix;
                ope = solOrigine.ListeOperations[numChoisie];
                ma_num = machineCritique;
                ma = solOrigine.ListeMachines[ma_num];
                // The setup time comes from the last operation on the machine, or from its initial
                // state when the machine is empty.
                if (ma.nbOperations > 0)
                {
                    ope2 = ma.operations[ma.nbOperations - 1];
                    reglage = ma.GetSetupTime(ope2.attributs, ope.attributs);
                }
                else
                {
                    reglage = ma.GetSetupTime(ma.etatInitial, ope.attributs);
                }
                debut = ma.GetEarliestStart(ope.debut);
                position = ma.GetStartTime(debut, reglage);
                // When the setup would begin before time 0, it is moved to the earliest start from
                // 0 and the operation starts at the setup's end.
                if (position < 0)
                {
                    position = ma.GetEarliestStart(0);
                    debut = ma.GetEndTime(position, reglage);
                }
                fin = ma.GetEndTime(debut, ope.duree);

                //les operations fixees qui seraient retardees passent avant
                fixeAvant = true;
                // While the next fixed operation would end after its deadline if placed after the
                // chosen one, it is placed first. If the chosen operation is itself that fixed
                // operation, the pointer just advances and the loop ends.
                while (fixeAvant && prochainFixe[ma_num] < nbFixes[ma_num])
                {
                    fixeAvant = false;
                    indFixe = prochainFixe[ma_num];
                    numFixe = opesFixes[ma_num][indFixe];
                    opeFixe = solOrigine.ListeOperations[numFixe];
                    reglage = ma.GetSetupTime(ope.attributs, opeFixe.attributs);
                    // For example, with fin 40, a fixed duree of 10 and a setup of 5, finAvecFixe
                    // is the calendar end of 15 units after 40. Against a deadline of 50, that
                    // forces the fixed operation before the chosen one.
                    finAvecFixe = ma.GetEndTime(fin, opeFixe.duree + reglage);
                    if (numChoisie == numFixe)
                    {
                        prochainFixe[ma_num]++;
                    }
                    else if (finAvecFixe > datesFixes[ma_num][indFixe])
                    {
                        fixeAvant = true;
                        // Finds the fixed operation in the ready list and closes the gap by
                        // shifting later entries left.
                        for (j = 0; j < nbListe; j++)
                        {
                            if (listeOpe[j] == numFixe)
                                break;
                        }
                        if (j < nbListe)
                        {
                            nbListe--;
                            for (i = j; i < nbListe; i++)
                            {
                                listeOpe[i] = listeOpe[i + 1];
                            }
                        }

                        opeFixe.rang = ma.AddOperation(opeFixe);
                        // The machine stays busy until the fixed operation's deadline.
                        dispoMachine[ma_num] = opeFixe.dateLimiteInitiale;
                        if (ma.nbOperations > 1)
                        {
                            ope2 = ma.operations[ma.nbOperations - 2];
                            numPrec = ope2.indice;
                            ope2.numSuivantMachine = numFixe;
                            ope2.suivantMachine = opeFixe;
                            opeFixe.numPrecedentMachine = numPrec;
                            opeFixe.precedentMachine = ope2;
                        }

                        // Unplaced operations waiting on this machine are pushed past the fixed
                        // operation plus their setup from it.
                        for (i = 0; i < nbListe; i++)
                        {
                            ope2 = solOrigine.ListeOperations[listeOpe[i]];
                            if (ope2.rang == -1 && ope2.identifiant_machine[ope2.numMachine] == ma_num)
                            {
                                reglage = ma.GetSetupTime(opeFixe.attributs, ope2.attributs);
                                ope2.debutReglage = ma.GetEarliestStart(dispoMachine[ma_num]);
                                ope2.debut = divers.max(ope2.debut, ma.GetEndTime(ope2.debutReglage, reglage));
                            }
                        }

                        for (i = 0; i < opeFixe.getNbSuccesseur(); i++)
                        {
                            ope2 = opeFixe.successeurs[i];
                            if (ope2.rang != -1)
                                continue;
                            maSucc = ope2.identifiant_machine[ope2.numMachine];
                            // Each unplaced successor may start no earlier than the fixed deadline
                            // and its own machine's availability.
                            ope2.debut = divers.max(opeFixe.dateLimiteInitiale, dispoMachine[maSucc]);
                            nbPredRestants[opeFixe.succ[i]]--;
                            if (nbPredRestants[opeFixe.succ[i]] == 0 && posDansListe[opeFixe.succ[i]] == -1)
                            {
                                listeOpe[nbListe] = opeFixe.succ[i];
                                posDansListe[opeFixe.succ[i]] = nbListe;
                                nbListe++;
                            }
                        }

                        if (ma.nbOperations > 0)
                        {
                            ope2 = ma.operations[ma.nbOperations - 1];
                            reglage = ma.GetSetupTime(ope2.attributs, ope.attributs);
                        }
                        else
                        {
                            reglage = 0;
                        }
                        // The chosen operation's start and end are recomputed after the fixed
                        // insertion and used when it is placed below.
                        debut = ma.GetEarliestStart(ope.debut);
                        position = ma.GetStartTime(debut, reglage);
                        fin = ma.GetEndTime(debut, ope.duree);
                        // Placed fixed operations count toward nbPlacees, which ends the main
                        // loop.
                        nbPlacees++;
                        prochainFixe[ma_num]++;
                    }
                }

                //placement de l'operation choisie
                ope.rang = ma.AddOperation(ope);
                dispoMachine[ma_num] = fin;
                // The last attributes per machine drive the setup time of the successors below.
                etatMachine[ma_num] = ope.attributs;
                if (ma.nbOperations > 1)
                {
                    ope2 = ma.operations[ma.nbOperations - 2];
                    numPrec = ope2.indice;
                    ope2.numSuivantMachine = numChoisie;
                    ope2.suivantMachine = ope;
                    ope.numPrecedentMachine = numPrec;
                    ope.precedentMachine = ope2;
                }

                for (i = 0; i < nbListe; i++)
                {
                    ope2 = solOrigine.ListeOperations[listeOpe[i]];
                    if (ope2.rang == -1 && ope2.identifiant_machine[ope2.numMachine] == ma_num)
                    {
                        reglage = ma.GetSetupTime(ope.attributs, ope2.attributs);
                        ope2.debutReglage = ma.GetEarliestStart(dispoMachine[ma_num]);
                        ope2.debut = divers.max(ope2.debut, ma.GetEndTime(ope2.debutReglage, reglage));
                    }
                }

                //mise a jour des successeurs avec les delais
                for (i = 0; i < ope.getNbSuccesseur(); i++)
                {
                    ope2 = ope.successeurs[i];
                    if (ope2.rang != -1)
                        continue;
                    maSucc = ope2.identifiant_machine[ope2.numMachine];
                    reglage = ma.GetSetupTime(etatMachine[maSucc], ope2.attributs);
                    debut = divers.max(fin, ma.GetEndTime(dispoMachine[maSucc], reglage));
                    delai = ope.tempsArcsSucc[i];
                    // A non-negative arc delay is a minimum gap after fin: a delay of 15 after fin
                    // 100 gives a bound of 115. A negative delay derives the bound from
                    // GetStartTime(fin, -delai) and then GetLatestEnd.
                    if (delai >= 0)
                    {
                        borne = fin + delai;
                        if (debut < borne)
                            debut = borne;
                    }
                    else
                    {
                        borne = ma.GetStartTime(fin, -delai);
                        borne = ma.GetLatestEnd(borne);
                        if (debut < borne)
                            debut = borne;
                    }
                    ope2.debut = divers.max(ope2.dateDisponibilite, debut);
                    // The successor joins the ready list once its last predecessor is placed,
                    // unless it is already listed.
                    nbPredRestants[ope.succ[i]]--;
                    if (nbPredRestants[ope.succ[i]] == 0 && posDansListe[ope.succ[i]] == -1)
                    {
                        listeOpe[nbListe] = ope.succ[i];
                        posDansListe[ope.succ[i]] = nbListe;
                        nbListe++;
                    }
                }

                nbPlacees++;
            }
            while (nbPlacees < solOrigine.ListeOperations.Length);

            // initialiser treats any non-zero value as an error.
            return solOrigine.calculerResultat(true);
        }

        //evaluation ponderee de la solution
        private double evaluer(cla_fjssp p_solution)
        {
            // Builds a weighted score. Each criterion's critereEfficacite is multiplied by its
            // weight and, when every criterion has a spread of at least 0.001, divided by that
            // spread. alpha_vals[0] times the summed machine ends is then added.
            double somme = 0;
            int proCmax = int.MinValue;
            double st = 0;
            bool normalisable = true;
            int j, k;

            // If any criterion's spread is under 0.001, raw weighted values are used for all of
            // them. This avoids dividing by a near-zero range.
            for (j = 0; j < alpha_vals.Length && normalisable; j++)
                if (cla_fjssp.critereMax[j] - cla_fjssp.critereMin[j] < 0.001)
                    normalisable = false;

            // proCmax is not reset between machines, so each machine adds the largest end seen on
            // it or any earlier machine. For example, machine maxima of 30, 20 and 50 add
            // 30+30+50=110. Each scan stops at the first null slot.
            for (j = 0; j < p_solution.ListeMachines.Length; j++)
            {
                for (k = 0; k < p_solution.ListeMachines[j].operations.Length; k++)
                {
                    if (p_solution.ListeMachines[j].operations[k] == null)
                        break;
                    if (proCmax < p_solution.ListeMachines[j].operations[k].fin)
                        proCmax = p_solution.ListeMachines[j].operations[k].fin;
                }
                somme += proCmax;
            }

            for (j = 0; j < alpha_vals.Length; j++)
            {
                if (!normalisable)
                    st += alpha_vals[j] * p_solution.critereEfficacite[j];
                else if (perturbation)
                    st += alphaTest[j] * p_solution.critereEfficacite[j] / (cla_fjssp.critereMax[j] - cla_fjssp.critereMin[j]);
                else
                    st += alpha_vals[j] * p_solution.critereEfficacite[j] / (cla_fjssp.critereMax[j] - cla_fjssp.critereMin[j]);
            }
            // This term always uses alpha_vals[0], even while perturbed weights are in use.
            st += somme * alpha_vals[0];
            return st;
        }

        //verifie qu'inserer l'operation entre precedent et suivant ne cree pas de cycle avec le job
        private bool deplacementFaisable(int p_indiceOperation, int p_prec, int p_succ)
        {
            // A move with no neighbour on one side (-1) is accepted at once. Otherwise the move is
            // refused when the new predecessor is a job successor of the operation, or starts at
            // or after a successor's end. It is also refused when the new follower is a job
            // predecessor, or ends by a predecessor's start. Times come from starttimefixed.
            int j;
            cla_operation ope1, ope2, ope3, ope4;
            int nb_suivants, nb_precedents;

            if (p_prec == -1 || p_succ == -1)
                return true;

            ope1 = solOrigine.ListeOperations[p_indiceOperation];
            ope2 = solOrigine.ListeOperations[p_prec];
            ope3 = solOrigine.ListeOperations[p_succ];

            nb_suivants = ope1.getNbSuccesseur();
            for (j = 0; j < nb_suivants; j++)
            {
                if (p_prec == ope1.succ[j])
                    return false;
                ope4 = ope1.successeurs[j];
                // For example, a successor that starts at 40 with duree 10 rejects any new
                // predecessor starting at 50 or later.
                if (ope2.starttimefixed >= ope4.starttimefixed + ope4.duree)
                    return false;
            }

            nb_precedents = ope1.getNbPredecesseur();
            for (j = 0; j < nb_precedents; j++)
            {
                if (p_succ == ope1.arc[j])
                    return false;
                ope4 = ope1.predecesseurs[j];
                if (ope3.starttimefixed + ope3.duree <= ope4.starttimefixed)
                    return false;
            }

            return true;
        }

        //recherche dichotomique de la position d'insertion sur la machine pour une date donnee
        private int positionInsertion(int p_date, cla_machine p_machine)
        {
            // Returns the index at which an operation starting at p_date goes in the machine's
            // list. That is 0 if the machine is empty or its first operation starts at or after
            // the date, and the count if the last one ends by the date. Otherwise a binary search
            // runs over indexes 1 to n-1.
            int nbope_ma = p_machine.getNbOperations();
            bool cherche;
            bool trouve;
            int ini, fin, mil;
            cla_operation ope_avant;
            int ffin;
            int debutSuivant;
            int position = 0;

            if (nbope_ma == 0)
            {
                return 0;
            }
            if (p_machine.operations[0].starttimefixed >= p_date)
            {
                return 0;
            }

            ope_avant = p_machine.operations[nbope_ma - 1];                //derniere operation de la machine
            ffin = p_machine.GetEndTime(ope_avant.starttimefixed, ope_avant.duree);
            if (ffin <= p_date)
            {
                return nbope_ma;
            }

            // For example, with operations [0-10], [10-20] and [30-40] and date 25, mil is 1. That
            // operation ends at 20 ≤ 25 and the next starts at 30 ≥ 25, so the result is 2.
            ini = 1;
            fin = nbope_ma - 1;
            mil = nbope_ma / 2;
            cherche = true;
            while (cherche)
            {
                ope_avant = p_machine.operations[mil];
                if (mil < nbope_ma - 1)
                    debutSuivant = p_machine.operations[mil + 1].starttimefixed;
                else
                    debutSuivant = int.MaxValue;

                ffin = p_machine.GetEndTime(ope_avant.starttimefixed, ope_avant.duree);

                trouve = false;
                // A slot is accepted when the operation at mil ends by the date and the next one
                // starts at or after it, or when the date falls inside the operation at mil; the
                // operation then goes in just after mil.
                if (ffin <= p_date && debutSuivant >= p_date)
                    trouve = true;
                else if (ope_avant.starttimefixed < p_date && ffin >= p_date)
                    trouve = true;

                if (trouve)
                {
                    position = mil + 1;
                    cherche = false;
                }
                else
                {
                    // Each miss halves the range toward the date, or steps by one when half the
                    // range is 0. Crossing bounds raises a coherence error.
                    if (p_date <= ffin)      //on cherche dans la partie plus petite
                    {
                        fin = mil;
                        if ((fin - ini) / 2 != 0)
                            mil -= (fin - ini) / 2;
                        else
                            mil--;
                    }
                    else                //on cherche dans la partie plus grande
                    {
                        ini = mil;
                        if ((fin - ini) / 2 != 0)
                            mil += (fin - ini) / 2;
                        else
                            mil++;
                    }
                    if (ini > fin)
                    {
                        throw new cla_ordoException(cla_ordoException.ERR_CRITIQUE_COHERENCE_ALGO);
                    }
                }
            }
            return position;
        }

        //essaie un deplacement et retient le meilleur voisin
        private void essayerDeplacement(int indiceOperation, int prec, int succ, int precOrigine, int succOrigine,
            ref double meilleurValStock, ref int meilleurOpe, ref int meilleurPrec, ref int meilleurSucc)
        {
            // Tabu or infeasible moves are dropped before any change. A move is kept only when
            // calculerResultat(false) returns 0 and its value beats the current best by more than
            // 1e-5, so ties keep the first move found. The operation is always put back between
            // its original neighbours, so solOrigine is unchanged on return.
            double valeur;

            if (listeTabou.estTabou(indiceOperation, prec, succ))
                return;
            if (!deplacementFaisable(indiceOperation, prec, succ))
                return;

            solOrigine.insererOperation(indiceOperation, prec, succ);
            if (solOrigine.calculerResultat(false) == 0)
            {
                valeur = evaluer(solOrigine);
                if (valeur - meilleurValStock < -1e-05)
                {
                    meilleurValStock = valeur;
                    meilleurOpe = indiceOperation;
                    meilleurPrec = prec;
                    meilleurSucc = succ;
                }
            }
            solOrigine.insererOperation(indiceOperation, precOrigine, succOrigine);   //on remet l'operation a sa place
        }

        //cherche le meilleur voisin (deplacement sur la machine ou changement de machine)
        private bool explorerVoisinage(bool grandVoisinage)
        {
            // Each operation on each machine, or only critical ones when grandVoisinage is false,
            // gets one move on its machine (left if possible, else right) and one insertion on
            // every other candidate machine. The best move is applied and added to the tabu list.
            // False means no move was possible or the best value fell under 1e-5.
            int i, k, m;
            int nbOpeMa, nbOpeCible, pos;
            int indiceOperation, precOrigine, succOrigine, prec, succ;
            int resultat, fin;
            bool chaine;
            double valeur;
            double meilleurValStock = double.PositiveInfinity;
            int meilleurOpe = -1, meilleurPrec = -1, meilleurSucc = -1;
            cla_operation op, opPrec, opSuiv;
            cla_machine machine, cible;

            // The planned starts are copied into starttimefixed before the scan. Both the feasibility test and
            // the binary search read starttimefixed, and it has to stay fixed while moves are tried and
            // undone.
            evaluer(solOrigine);
            for (i = 0; i < solOrigine.ListeOperations.Length; i++)
            {
                solOrigine.ListeOperations[i].starttimefixed = solOrigine.ListeOperations[i].debut;
            }

            for (m = 0; m < solOrigine.ListeMachines.Length; m++)
            {
                machine = solOrigine.ListeMachines[m];
                nbOpeMa = machine.getNbOperations();
                for (i = 0; i < nbOpeMa; i++)
                {
                    indiceOperation = machine.operations[i].indice;
                    op = solOrigine.ListeOperations[indiceOperation];
                    precOrigine = op.numPrecedentMachine;
                    succOrigine = op.numSuivantMachine;
                    if (!grandVoisinage && !solOrigine.estCritique(indiceOperation))    //seules les operations critiques
                        continue;

                    // Inserting between operations i-2 and i-1 swaps the operation with its left
                    // neighbour. Operations at index 0 or 1 try the right move instead, when there
                    // is room.
                    if (i > 1)
                    {
                        //deplacement vers la gauche en sautant les operations fixees en conflit
                        prec = machine.operations[i - 2].indice;
                        succ = machine.operations[i - 1].indice;
                        if (!op.aDateLimiteInitiale)
                        {
                            // For a non-fixed operation, while both neighbours are fixed and
                            // placing the operation after the predecessor's deadline would end
                            // past the follower's availability, the window moves one slot further.
                            // For example, a deadline of 50 and a duree of 10 give 60, and an
                            // availability of 55 shifts it.
                            k = i;
                            chaine = true;
                            while (chaine)
                            {
                                k--;
                                chaine = false;
                                opPrec = solOrigine.ListeOperations[prec];
                                opSuiv = solOrigine.ListeOperations[succ];
                                if (k > 1 && opPrec.aDateLimiteInitiale && opSuiv.aDateLimiteInitiale)
                                {
                                    fin = machine.GetEndTime(opPrec.dateLimiteInitiale, op.duree);
                                    if (fin > opSuiv.dateDisponibilite)
                                    {
                                        chaine = true;
                                        prec = machine.operations[k - 2].indice;
                                        succ = machine.operations[k - 1].indice;
                                    }
                                }
                            }
                        }
                        essayerDeplacement(indiceOperation, prec, succ, precOrigine, succOrigine,
                            ref meilleurValStock, ref meilleurOpe, ref meilleurPrec, ref meilleurSucc);
                    }
                    else if (i < nbOpeMa - 2)
                    {
                        //deplacement vers la droite
                        prec = machine.operations[i + 1].indice;
                        succ = machine.operations[i + 2].indice;
                        if (!op.aDateLimiteInitiale)
                        {
                            k = i;
                            chaine = true;
                            while (chaine)
                            {
                                k++;
                                chaine = false;
                                opPrec = solOrigine.ListeOperations[prec];
                                opSuiv = solOrigine.ListeOperations[succ];
                                if (k < nbOpeMa - 2 && opPrec.aDateLimiteInitiale && opSuiv.aDateLimiteInitiale)
                                {
                                    fin = machine.GetEndTime(opPrec.dateLimiteInitiale, op.duree);
                                    if (fin > opSuiv.dateDisponibilite)
                                    {
                                        chaine = true;
                                        prec = machine.operations[k + 1].indice;
                                        succ = machine.operations[k + 2].indice;
                                    }
                                }
                            }
                        }
                        essayerDeplacement(indiceOperation, prec, succ, precOrigine, succOrigine,
                            ref meilleurValStock, ref meilleurOpe, ref meilleurPrec, ref meilleurSucc);
                    }

                    //changement de machine
                    for (k = 0; k < op.machinesPossibles.Length; k++)
                    {
                        cible = op.machinesPossibles[k];
                        nbOpeCible = cible.getNbOperations();
                        if (cible == machine)
                            continue;
                        // A machine change is skipped when either the source or the target holds
                        // at most one operation.
                        if (nbOpeCible <= 1 || machine.getNbOperations() <= 1)
                            continue;

                        // The slot on the target machine is the one matching the operation's
                        // current start. A slot at either end gives -1, which deplacementFaisable
                        // accepts.
                        pos = positionInsertion(op.starttimefixed, cible);
                        if (pos != 0)
                            prec = cible.operations[pos - 1].indice;
                        else
                            prec = -1;
                        if (pos != nbOpeCible)
                            succ = cible.operations[pos].indice;
                        else
                            succ = -1;
                        essayerDeplacement(indiceOperation, prec, succ, precOrigine, succOrigine,
                            ref meilleurValStock, ref meilleurOpe, ref meilleurPrec, ref meilleurSucc);
                    }
                }
            }

            if (meilleurOpe == -1)      //aucun coup n'est realisable
            {
                return false;
            }

            // The best move is applied for good, and a negative recomputation raises a coherence
            // error.
            solOrigine.insererOperation(meilleurOpe, meilleurPrec, meilleurSucc);
            resultat = solOrigine.calculerResultat(true);
            if (resultat < 0)
            {
                throw new cla_ordoException(cla_ordoException.ERR_CRITIQUE_COHERENCE_ALGO);
            }
            // perturbation is cleared after each applied move, so random weights affect only the
            // move choice made just before it.
            listeTabou.ajouter(meilleurOpe, meilleurPrec, meilleurSucc);
            perturbation = false;

            valeur = evaluer(solOrigine);
            // The best schedule is re-scored with the current weights rather than reusing the
            // stored value.
            meilleureValeur = evaluer(meilleure_solution);
            if (valeur - meilleureValeur < -1e-05)
            {
                meilleureValeur = valeur;
                meilleure_solution = solOrigine.clone();
                nbIterSansAmelioration = 0;
                elites[0] = meilleure_solution;
                valeursElites[0] = meilleureValeur;
            }
            else if (elites[1] == null || valeur - valeursElites[1] < -1e-05)
            {
                elites[1] = solOrigine.clone();
                valeursElites[1] = valeur;
            }

            // A best value under 1e-5 is treated as optimal and ends the search.
            if (meilleureValeur < 1e-05)     //optimum atteint
            {
                return false;
            }
            return true;
        }

        internal int initialiser(int p_indiceAlpha, bool p_premierAppel)
        {
            // On the first call a schedule is built unless resume mode is on; its return value is
            // replaced by the recomputation below. In resume mode, a negative recomputation
            // triggers a rebuild. Any final non-zero result is thrown as a cla_ordoException.
            int resultat = 0;
            double taille;
            int i;
            double somme;

            // Copies the chosen weight set and allocates an equal-length alphaTest. Criterion
            // bounds are reset before any evaluation.
            alpha_vals = (double[])interf.ts_alphas[p_indiceAlpha].Clone();
            alphaTest = new double[alpha_vals.Length];
            cla_fjssp.resetBornes();

            if (p_premierAppel)
            {
                if (!interf.ts_modeReprise)
                {
                    resultat = construireSolutionInitiale();
                }
            }
            resultat = solOrigine.calculerResultat(true);
            if (resultat < 0 && interf.ts_modeReprise)
            {
                resultat = construireSolutionInitiale();
            }
            if (resultat != 0)
            {
                throw new cla_ordoException(resultat);
            }

            meilleureValeur = evaluer(solOrigine);
            meilleure_solution = solOrigine.clone();

            // A positive configured size is used as is, and otherwise the size is derived below.
            if (interf.ts_tailleListe > 0)
            {
                listeTabou = new cla_listeTabou(interf.ts_tailleListe);
            }
            else
            {
                //taille de la liste en fonction de la flexibilite et de la charge des machines
                somme = 0d;
                for (i = 0; i < solOrigine.ListeOperations.Length; i++)
                {
                    // This is integer division before the addition: 3 candidates out of 5 machines
                    // add 0, and 5 out of 5 add 1.
                    somme += solOrigine.ListeOperations[i].machinesPossibles.Length / solOrigine.ListeMachines.Length;
                }
                // A sum of 0 gives a factor of exactly 1, and the factor grows logarithmically
                // with the sum.
                taille = Math.Log(somme + Math.E - 1d);
                somme = 0d;
                for (i = 0; i < solOrigine.ListeMachines.Length; i++)
                {
                    somme += solOrigine.ListeMachines[i].capacity;
                }
                // The size is 50 plus the flexibility factor times the mean of capacity over the
                // machines. For example, a factor of 2 and a mean of 30 give 110 entries.
                taille = 50d + taille * somme / solOrigine.ListeMachines.Length;
                // The cast truncates the fractional part.
                listeTabou = new cla_listeTabou((int)taille);
            }
            return resultat;
        }

        internal int rechercheTabou()
        {
            // Resets the best schedule and counters, then loops until no move remains, a stop or
            // next phase is requested, or an iteration limit is reached. It always returns 0.
            bool continuer;
            bool grandVoisinage;
            int nbIter;
            int k;

            interf.ts_commencee = true;
            meilleureValeur = evaluer(solOrigine);
            meilleure_solution = solOrigine.clone();
            continuer = true;
            nbIter = 0;
            nbIterSansAmelioration = 0;

            while (continuer && !interf.arretDemande && !interf.phaseSuivante)
            {
                grandVoisinage = interf.ts_grandVoisinage;
                continuer = explorerVoisinage(grandVoisinage);
                if (!grandVoisinage)
                {
                    //grand voisinage si le petit ne donne rien
                    if ((!continuer && interf.ts_gdVoisinageCondition > 0 && nbIter < nbIterSansAmeliorationMax / interf.ts_gdVoisinageCondition)
                        || (interf.ts_gdVoisinageCondition <= -1 && !continuer))
                    {
                        nbIter++;
                        nbIterSansAmelioration++;
                        continuer = explorerVoisinage(true);
                    }
                }
                nbIter++;
                nbIterSansAmelioration++;

                interf.ts_nbIterCourant = nbIter;
                interf.ts_nbIterSansAmelCourant = nbIterSansAmelioration;
                // Current criterion values are published only after the interface has cleared the
                // previous update flag.
                if (!interf.miseAjourGraphique)
                {
                    interf.ts_CmaxSolutionCourante = solOrigine.critereEfficacite[0];
                    interf.ts_LmaxSolutionCourante = solOrigine.critereEfficacite[1];
                    interf.ts_ETiSolutionCourante = solOrigine.critereEfficacite[2];
                    interf.ts_EUiSolutionCourante = solOrigine.critereEfficacite[3];
                    interf.miseAjourGraphique = true;
                }

                perturbation = false;
                // With a max of 100, at 80 iterations without improvement the search returns to a
                // clone of the best schedule.
                if (elites[0] != null && nbIterSansAmeliorationMax - nbIterSansAmelioration == nbIterSansAmeliorationMax / 5)
                {
                    solOrigine = elites[0].clone();     //retour a la meilleure solution
                }
                // From 90 of 100 iterations without improvement on, fresh random weights are drawn
                // each pass and used in the next neighbourhood scan.
                if (nbIterSansAmeliorationMax - nbIterSansAmelioration <= nbIterSansAmeliorationMax / 10)
                {
                    //perturbation des poids des criteres
                    perturbation = true;
                    for (k = 0; k < alphaTest.Length; k++)
                    {
                        alphaTest[k] = cla_job.rand(aleatoire);
                    }
                }
                // At exactly 90 of 100 the search returns to the best schedule again.
                if (elites[0] != null && nbIterSansAmeliorationMax - nbIterSansAmelioration == nbIterSansAmeliorationMax / 10)
                {
                    solOrigine = elites[0].clone();
                }

                if (nbIter >= nbIterMax || nbIterSansAmelioration >= nbIterSansAmeliorationMax)
                {
                    continuer = false;
                }
            }
            return 0;
        }

        /// <summary>
        /// Texte masque (marqueur d'element vide lu par cla_workshopFlexible) : il n'est pas
        /// dans les sources et n'est pas decode ; l'appel echoue.
        /// </summary>
        internal static string Ⴗ(int a, int b, long c)
        {
            // Always throws InvalidOperationException; its arguments are never read.
            throw new InvalidOperationException("Texte masqué, absent des sources : cla_ts.Ⴗ");
        }

        //liste tabou des deplacements (operation, precedent, suivant)
        private sealed class cla_listeTabou
        {
            /// <summary>
            /// These three arrays run in parallel, one entry per recorded move. nb counts the used
            /// slots and taille is the capacity.
            /// </summary>
            private int[] ops;
            private int[] precs;
            private int[] succs;
            private int nb;
            private int taille;

            internal cla_listeTabou(int p_taille)
            {
                ops = new int[p_taille];
                precs = new int[p_taille];
                succs = new int[p_taille];
                nb = 0;
                taille = p_taille;
            }

            /// <summary>
            /// A move is tabu when a stored entry has the same operation and predecessor, or when
            /// the stored operation is the given follower and the stored predecessor is the given
            /// operation. For example, a stored (5, 3) makes (5, 3, any) and (3, any, 5) tabu.
            /// Stored followers are never compared.
            /// </summary>
            internal bool estTabou(int p_ope, int p_prec, int p_succ)
            {
                int i;
                for (i = 0; i < nb; i++)
                {
                    if (ops[i] == p_ope && precs[i] == p_prec)
                        break;
                    if (ops[i] == p_succ && precs[i] == p_ope)
                        break;
                }
                return i != nb;
            }

            /// <summary>
            /// Refuses a move that is already tabu. While there is room, entries are appended at
            /// the end. Once full, every entry shifts down one slot, the last is dropped, and the
            /// new move goes to slot 0.
            /// </summary>
            internal bool ajouter(int p_ope, int p_prec, int p_succ)
            {
                int i;
                if (estTabou(p_ope, p_prec, p_succ))
                {
                    return false;
                }
                if (nb < taille)
                {
                    ops[nb] = p_ope;
                    precs[nb] = p_prec;
                    succs[nb] = p_succ;
                    nb++;
                    return true;
                }
                for (i = taille - 1; i > 0; i--)
                {
                    ops[i] = ops[i - 1];
                    precs[i] = precs[i - 1];
                    succs[i] = succs[i - 1];
                }
                ops[0] = p_ope;
                precs[0] = p_prec;
                succs[0] = p_succ;
                return true;
            }
        }
    }
}
