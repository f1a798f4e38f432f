using System;

namespace obvalio.vsordo3
{
    /// <summary>
    /// Algorithme genetique sur le probleme global (tous les sous-problemes reunis). Un individu
    /// donne un ordre des operations qui respecte les liens (ordre topologique) et la machine
    /// choisie pour chacune ; la sequence de chaque machine suit cet ordre. Chaque solution
    /// realisable est proposee a un front de Pareto du meme type que celui de la recherche tabou,
    /// avec un seul sous-probleme.
    /// </summary>
    public class cla_ag
    {
        #region Attributs

        private cla_interface interf;
        private cla_fjssp probleme;
        internal cla_pareto pareto;             // front de Pareto obtenu
        private Random aleatoire;
        private cla_individu[] population;
        private int nbOperations;
        private bool enfantRealisable;          // un individu non issu du front tabou est realisable
        private int[] machinesInitiales;        // machine de chaque operation avant l'algorithme

        #endregion

        #region Constructeur

        public cla_ag(cla_interface p_interf, cla_fjssp p_fjssp)
        {
            interf = p_interf;
            probleme = p_fjssp;
            nbOperations = p_fjssp.ListeOperations.Length;
            // Graine fixe, comme la recherche tabou : un meme lancement se rejoue a l'identique.
            aleatoire = new Random(510216);
            pareto = new cla_pareto(1);
            pareto.interfaceOrdo = p_interf;
            enfantRealisable = false;
            machinesInitiales = new int[nbOperations];
            for (int i = 0; i < nbOperations; i++)
            {
                machinesInitiales[i] = p_fjssp.ListeOperations[i].numMachine;
            }
        }

        #endregion

        #region Lancement

        /// <summary>
        /// Cree la population : les solutions du front tabou (sequences par machine, indices
        /// globaux des operations, null si aucune), puis des individus aleatoires jusqu'a ag_N.
        /// Retourne 0, ou ERR_INFAISABILITE_DETECTEE si aucun individu n'est realisable.
        /// </summary>
        public int initAG(int[][][] p_sequences)
        {
            int i;
            int nbGraines = 0;
            int nbRealisables = 0;
            int taille = Math.Max(2, interf.ag_N);

            interf.ag_commence = false;
            interf.ag_termine = false;
            interf.ag_echec = false;
            interf.ag_numGeneration = 0;
            interf.ag_nbGenSansAmel = 0;

            population = new cla_individu[taille];
            if (p_sequences != null)
            {
                for (i = 0; i < p_sequences.Length && nbGraines < taille; i++)
                {
                    cla_individu graine = f_individuDepuisSequences(p_sequences[i]);
                    if (graine != null)
                    {
                        population[nbGraines] = graine;
                        nbGraines++;
                    }
                }
            }
            for (i = nbGraines; i < taille; i++)
            {
                population[i] = f_individuAleatoire();
            }

            for (i = 0; i < taille; i++)
            {
                f_evaluer(population[i]);
                if (population[i].realisable)
                    nbRealisables++;
            }
            f_classer(population);
            f_majInterface();
            f_restaurer();

            if (nbRealisables == 0)
            {
                interf.ag_echec = true;
                return cla_ordoException.ERR_INFAISABILITE_DETECTEE;
            }
            return 0;
        }

        /// <summary>
        /// Fait evoluer la population jusqu'a ag_nbGenMax generations, ag_nbGenSansAmelMax
        /// generations sans nouvelle solution au front, ou une demande d'arret ou de phase
        /// suivante. ag_echec signale qu'aucun individu propre a l'algorithme n'a ete realisable.
        /// </summary>
        public void lancerAG()
        {
            int i;
            int taille = population.Length;
            bool amelioration;

            interf.ag_commence = true;
            interf.ag_numGeneration = 0;
            interf.ag_nbGenSansAmel = 0;
            // L'algorithme genetique est la phase suivante : une demande de passage faite pendant
            // la recherche tabou est satisfaite.
            interf.phaseSuivante = false;

            while (interf.ag_numGeneration < interf.ag_nbGenMax
                && interf.ag_nbGenSansAmel < interf.ag_nbGenSansAmelMax
                && !interf.arretDemande && !interf.phaseSuivante)
            {
                amelioration = false;
                cla_individu[] enfants = new cla_individu[taille];
                for (i = 0; i < taille; i++)
                {
                    cla_individu enfant = f_croiser(f_tournoi(), f_tournoi());
                    // ag_probaMutation est un pourcentage.
                    if (aleatoire.Next(100) < interf.ag_probaMutation)
                        f_muter(enfant);
                    if (f_evaluer(enfant))
                        amelioration = true;
                    enfants[i] = enfant;
                }
                population = f_selectionner(population, enfants);

                interf.ag_numGeneration++;
                if (amelioration)
                    interf.ag_nbGenSansAmel = 0;
                else
                    interf.ag_nbGenSansAmel++;
                f_majInterface();
            }

            f_restaurer();
            if (!enfantRealisable)
                interf.ag_echec = true;
            interf.ag_termine = true;
        }

        #endregion

        #region Construction des individus

        /// <summary>
        /// Individu tire d'une solution du front : la machine de chaque operation est celle dont la
        /// sequence la contient (machine par defaut sinon) et l'ordre respecte a la fois les liens
        /// et les sequences. Null si une sequence est incompatible.
        /// </summary>
        private cla_individu f_individuDepuisSequences(int[][] p_sequences)
        {
            int i, m, p;
            cla_individu individu = new cla_individu(nbOperations);
            int[] suivantSequence = new int[nbOperations];
            bool[] aPrecedent = new bool[nbOperations];

            individu.graine = true;
            for (i = 0; i < nbOperations; i++)
            {
                individu.machines[i] = probleme.ListeOperations[i].machine_assignee;
                suivantSequence[i] = -1;
            }

            for (m = 0; m < p_sequences.Length && m < probleme.ListeMachines.Length; m++)
            {
                int[] sequence = p_sequences[m];
                if (sequence == null)
                    continue;
                for (p = 0; p < sequence.Length; p++)
                {
                    cla_operation ope = probleme.ListeOperations[sequence[p]];
                    for (i = 0; i < ope.identifiant_machine.Length; i++)
                    {
                        if (ope.identifiant_machine[i] == m)
                            break;
                    }
                    if (i == ope.identifiant_machine.Length)
                        return null;
                    individu.machines[sequence[p]] = i;
                    if (p > 0)
                    {
                        suivantSequence[sequence[p - 1]] = sequence[p];
                        aPrecedent[sequence[p]] = true;
                    }
                }
            }

            individu.ordre = f_ordreTopologique(suivantSequence, aPrecedent, false);
            if (individu.ordre == null)
                return null;
            return individu;
        }

        private cla_individu f_individuAleatoire()
        {
            cla_individu individu = new cla_individu(nbOperations);
            for (int i = 0; i < nbOperations; i++)
            {
                individu.machines[i] = aleatoire.Next(probleme.ListeOperations[i].machinesPossibles.Length);
            }
            individu.ordre = f_ordreTopologique(null, null, true);
            return individu;
        }

        /// <summary>
        /// Ordre des operations respectant les liens et, si donnes, les arcs de sequence
        /// (p_suivant / p_aPrecedent). Parmi les operations pretes on prend la premiere ou une au
        /// hasard. Null en cas de cycle.
        /// </summary>
        private int[] f_ordreTopologique(int[] p_suivant, bool[] p_aPrecedent, bool p_hasard)
        {
            int i, k;
            int[] ordre = new int[nbOperations];
            int[] restants = new int[nbOperations];
            int[] prets = new int[nbOperations];
            int nbPrets = 0;
            int nbOrdre = 0;

            for (i = 0; i < nbOperations; i++)
            {
                restants[i] = probleme.ListeOperations[i].getNbPredecesseur();
                if (p_aPrecedent != null && p_aPrecedent[i])
                    restants[i]++;
                if (restants[i] == 0)
                {
                    prets[nbPrets] = i;
                    nbPrets++;
                }
            }

            while (nbPrets > 0)
            {
                k = p_hasard ? aleatoire.Next(nbPrets) : 0;
                int indiceOperation = prets[k];
                // Sans hasard la file reste dans l'ordre d'arrivee.
                if (p_hasard)
                    prets[k] = prets[nbPrets - 1];
                else
                    Array.Copy(prets, 1, prets, 0, nbPrets - 1);
                nbPrets--;
                ordre[nbOrdre] = indiceOperation;
                nbOrdre++;

                cla_operation ope = probleme.ListeOperations[indiceOperation];
                for (i = 0; i < ope.getNbSuccesseur(); i++)
                {
                    int numSucc = ope.succ[i];
                    restants[numSucc]--;
                    if (restants[numSucc] == 0)
                    {
                        prets[nbPrets] = numSucc;
                        nbPrets++;
                    }
                }
                if (p_suivant != null && p_suivant[indiceOperation] != -1)
                {
                    restants[p_suivant[indiceOperation]]--;
                    if (restants[p_suivant[indiceOperation]] == 0)
                    {
                        prets[nbPrets] = p_suivant[indiceOperation];
                        nbPrets++;
                    }
                }
            }

            if (nbOrdre != nbOperations)
                return null;
            return ordre;
        }

        #endregion

        #region Operateurs genetiques

        /// <summary>
        /// Tournoi binaire : le moins domine gagne, au hasard a egalite.
        /// </summary>
        private cla_individu f_tournoi()
        {
            cla_individu a = population[aleatoire.Next(population.Length)];
            cla_individu b = population[aleatoire.Next(population.Length)];
            if (a.rang < b.rang)
                return a;
            if (b.rang < a.rang)
                return b;
            return aleatoire.Next(2) == 0 ? a : b;
        }

        /// <summary>
        /// Croisement : l'ordre prend a chaque pas la premiere operation non encore placee de l'un
        /// des parents (il reste un ordre topologique), la machine de chaque operation vient de
        /// l'un ou l'autre parent.
        /// </summary>
        private cla_individu f_croiser(cla_individu p_pere, cla_individu p_mere)
        {
            int k;
            int iPere = 0;
            int iMere = 0;
            bool[] place = new bool[nbOperations];
            cla_individu enfant = new cla_individu(nbOperations);
            enfant.ordre = new int[nbOperations];

            for (k = 0; k < nbOperations; k++)
            {
                while (place[p_pere.ordre[iPere]])
                    iPere++;
                while (place[p_mere.ordre[iMere]])
                    iMere++;
                int indiceOperation = aleatoire.Next(2) == 0 ? p_pere.ordre[iPere] : p_mere.ordre[iMere];
                enfant.ordre[k] = indiceOperation;
                place[indiceOperation] = true;
            }

            for (k = 0; k < nbOperations; k++)
            {
                enfant.machines[k] = aleatoire.Next(2) == 0 ? p_pere.machines[k] : p_mere.machines[k];
            }
            return enfant;
        }

        /// <summary>
        /// Mutation : une operation change de machine candidate, ou bien se deplace dans l'ordre
        /// entre son dernier predecesseur et son premier successeur.
        /// </summary>
        private void f_muter(cla_individu p_individu)
        {
            int i;
            int indiceOperation = aleatoire.Next(nbOperations);
            cla_operation ope = probleme.ListeOperations[indiceOperation];

            if (ope.machinesPossibles.Length > 1 && aleatoire.Next(2) == 0)
            {
                int choix = aleatoire.Next(ope.machinesPossibles.Length - 1);
                if (choix >= p_individu.machines[indiceOperation])
                    choix++;
                p_individu.machines[indiceOperation] = choix;
                return;
            }

            int[] ordre = p_individu.ordre;
            int position = Array.IndexOf(ordre, indiceOperation);
            Array.Copy(ordre, position + 1, ordre, position, nbOperations - 1 - position);

            int[] positions = new int[nbOperations];
            for (i = 0; i < nbOperations - 1; i++)
            {
                positions[ordre[i]] = i;
            }
            int debut = 0;
            int fin = nbOperations - 1;
            for (i = 0; i < ope.getNbPredecesseur(); i++)
            {
                debut = Math.Max(debut, positions[ope.arc[i]] + 1);
            }
            for (i = 0; i < ope.getNbSuccesseur(); i++)
            {
                fin = Math.Min(fin, positions[ope.succ[i]]);
            }

            position = debut + aleatoire.Next(fin - debut + 1);
            Array.Copy(ordre, position, ordre, position + 1, nbOperations - 1 - position);
            ordre[position] = indiceOperation;
        }

        /// <summary>
        /// Garde les meilleurs de la population et des enfants (les moins domines), en prenant
        /// d'abord des valeurs de criteres differentes pour garder de la diversite.
        /// </summary>
        private cla_individu[] f_selectionner(cla_individu[] p_parents, cla_individu[] p_enfants)
        {
            int i, j;
            int taille = p_parents.Length;
            cla_individu[] tous = new cla_individu[p_parents.Length + p_enfants.Length];
            p_parents.CopyTo(tous, 0);
            p_enfants.CopyTo(tous, p_parents.Length);
            f_classer(tous);

            double[] cles = new double[tous.Length];
            for (i = 0; i < tous.Length; i++)
            {
                cles[i] = tous[i].rang + aleatoire.NextDouble() * 0.5;
            }
            Array.Sort(cles, tous);

            cla_individu[] retenus = new cla_individu[taille];
            bool[] pris = new bool[tous.Length];
            int nb = 0;
            for (i = 0; i < tous.Length && nb < taille; i++)
            {
                for (j = 0; j < nb; j++)
                {
                    if (f_memesValeurs(retenus[j], tous[i]))
                        break;
                }
                if (j < nb)
                    continue;
                retenus[nb] = tous[i];
                pris[i] = true;
                nb++;
            }
            for (i = 0; i < tous.Length && nb < taille; i++)
            {
                if (pris[i])
                    continue;
                retenus[nb] = tous[i];
                nb++;
            }
            return retenus;
        }

        #endregion

        #region Evaluation

        /// <summary>
        /// Construit la solution de l'individu sur le probleme global, la calcule et la propose au
        /// front. Retourne vrai si elle y entre.
        /// </summary>
        private bool f_evaluer(cla_individu p_individu)
        {
            int i, m;

            f_decoder(p_individu);
            p_individu.realisable = probleme.calculerResultat(false) == 0;
            if (!p_individu.realisable)
                return false;

            for (i = 0; i < 4; i++)
            {
                p_individu.valeurs[i] = probleme.critereEfficacite[i];
            }
            // Somme des dates de fin des machines, comme dans le front de Pareto.
            p_individu.valeurs[4] = 0;
            for (m = 0; m < probleme.ListeMachines.Length; m++)
            {
                cla_machine machine = probleme.ListeMachines[m];
                int finMachine = 0;
                for (i = 0; i < machine.nbOperations; i++)
                {
                    finMachine = Math.Max(finMachine, machine.operations[i].fin);
                }
                p_individu.valeurs[4] += finMachine;
            }

            if (!p_individu.graine)
                enfantRealisable = true;
            return pareto.updateListePareto(probleme);
        }

        /// <summary>
        /// Affecte les machines et remplit les sequences dans l'ordre de l'individu.
        /// </summary>
        private void f_decoder(cla_individu p_individu)
        {
            f_viderMachines();
            for (int k = 0; k < nbOperations; k++)
            {
                int indiceOperation = p_individu.ordre[k];
                cla_operation ope = probleme.ListeOperations[indiceOperation];
                f_affecter(ope, p_individu.machines[indiceOperation]);

                cla_machine machine = ope.affecte;
                if (machine.nbOperations > 0)
                {
                    cla_operation precedent = machine.operations[machine.nbOperations - 1];
                    precedent.numSuivantMachine = indiceOperation;
                    precedent.suivantMachine = ope;
                    ope.numPrecedentMachine = precedent.indice;
                    ope.precedentMachine = precedent;
                }
                ope.rang = machine.AddOperation(ope);
            }
        }

        /// <summary>
        /// Rend au probleme global son affectation de depart et des machines vides : le front garde
        /// ses propres copies des solutions.
        /// </summary>
        private void f_restaurer()
        {
            f_viderMachines();
            for (int i = 0; i < nbOperations; i++)
            {
                f_affecter(probleme.ListeOperations[i], machinesInitiales[i]);
            }
        }

        private void f_viderMachines()
        {
            foreach (cla_machine machine in probleme.ListeMachines)
            {
                Array.Clear(machine.operations, 0, machine.operations.Length);
                machine.nbOperations = 0;
            }
        }

        /// <summary>
        /// Place l'operation sur sa p_numMachine-ieme machine candidate, hors de toute sequence.
        /// </summary>
        private void f_affecter(cla_operation p_ope, int p_numMachine)
        {
            p_ope.numMachine = p_numMachine;
            p_ope.affecte = p_ope.machinesPossibles[p_numMachine];
            p_ope.duree = p_ope.tempsOperations[p_numMachine];
            p_ope.numPrecedentMachine = -1;
            p_ope.precedentMachine = null;
            p_ope.numSuivantMachine = -1;
            p_ope.suivantMachine = null;
        }

        /// <summary>
        /// rang = nombre d'individus realisables qui dominent l'individu (0 : non domine) ;
        /// les individus non realisables passent derriere tous les autres.
        /// </summary>
        private void f_classer(cla_individu[] p_individus)
        {
            int i, j;
            for (i = 0; i < p_individus.Length; i++)
            {
                cla_individu a = p_individus[i];
                if (!a.realisable)
                {
                    a.rang = p_individus.Length;
                    continue;
                }
                a.rang = 0;
                for (j = 0; j < p_individus.Length; j++)
                {
                    if (j != i && p_individus[j].realisable && f_domine(p_individus[j], a))
                        a.rang++;
                }
            }
        }

        /// <summary>
        /// Vrai si p_a est au moins aussi bon que p_b sur les criteres actifs et la somme des fins
        /// machines, et meilleur sur l'un d'eux.
        /// </summary>
        private bool f_domine(cla_individu p_a, cla_individu p_b)
        {
            bool meilleur = false;
            for (int i = 0; i < 5; i++)
            {
                if (i < 4 && !interf.critereActif[i])
                    continue;
                if (p_a.valeurs[i] > p_b.valeurs[i])
                    return false;
                if (p_a.valeurs[i] < p_b.valeurs[i])
                    meilleur = true;
            }
            return meilleur;
        }

        private bool f_memesValeurs(cla_individu p_a, cla_individu p_b)
        {
            if (p_a.realisable != p_b.realisable)
                return false;
            for (int i = 0; i < 5; i++)
            {
                if (p_a.valeurs[i] != p_b.valeurs[i])
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Publie les criteres du front courant dans ag_Cmax, ag_Lmax, ag_ETi et ag_EUi.
        /// </summary>
        private void f_majInterface()
        {
            int nb = pareto.getNbSolutions();
            double[] cmax = new double[nb];
            double[] lmax = new double[nb];
            double[] eti = new double[nb];
            double[] eui = new double[nb];
            for (int i = 0; i < nb; i++)
            {
                cmax[i] = pareto.getCmax(i);
                lmax[i] = pareto.getLmax(i);
                eti[i] = pareto.getETi(i);
                eui[i] = pareto.getEUi(i);
            }
            interf.ag_Cmax = cmax;
            interf.ag_Lmax = lmax;
            interf.ag_ETi = eti;
            interf.ag_EUi = eui;
        }

        #endregion

        /// <summary>
        /// Un individu : ordre des operations (indices globaux) et indice de la machine choisie
        /// parmi les candidates de chaque operation.
        /// </summary>
        private sealed class cla_individu
        {
            internal int[] ordre;
            internal int[] machines;
            internal double[] valeurs;          // Cmax, Lmax, ETi, EUi, somme des fins machines
            internal bool realisable;
            internal bool graine;               // tire du front de la recherche tabou
            internal int rang;

            internal cla_individu(int p_nbOperations)
            {
                machines = new int[p_nbOperations];
                valeurs = new double[5];
            }
        }
    }
}
