using System;
using System.Collections;
using System.IO;

namespace obvalio.vsordo3
{
    /// <summary>
    /// Classe permettant de gerer les fonctions d'archivage 
    /// des solutions non dominées
    /// </summary>
    public class cla_pareto
    {
        /************/
        /* ATTRIBUT */
        /************/

        private int nbSousPb;//le nb de sous problemes
        internal cla_interface interfaceOrdo;
        internal int solutionForcee;

        /// <summary>
        /// Différentes listes correspondant 
        /// à chaque sous problemes
        /// </summary>
        private ArrayList[] listesSousPb;
        /// <summary>
        /// Liste composé des valeurs de chaque fonction objectifs
        /// de chaque solution
        /// structure[cmax][lmax][ETi][EUi][somme des cmax]
        /// </summary>
        private ArrayList listeObjectifs;
        /// <summary>
        /// Nombre de solutions retenues
        /// </summary>
        private int nbSolutions;

        /************/
        /* CONSTRUCTEUR */
        /************/
        public cla_pareto(int p_nbSousPb)
        {
            int i;
            this.nbSousPb = p_nbSousPb;
            listesSousPb = new ArrayList[nbSousPb];

            for (i = 0; i < nbSousPb; i++)
            {
                listesSousPb[i] = new ArrayList();
            }

            listeObjectifs = new ArrayList();
            this.nbSolutions = 0;
            this.solutionForcee = -1;


        }

        /************/
        /* FONCTIONS */
        /************/

        /// <summary>
        /// Retourne vrai si la solution p_a est au moins aussi bonne
        /// que la solution p_b sur tous les critères actifs
        /// et sur la somme des cmax
        /// </summary>
        /// <param name="p_a"></param>
        /// <param name="p_b"></param>
        /// <returns></returns>
        private bool domine(ValeursObjectifs p_a, ValeursObjectifs p_b)
        {
            int i;

            // Only the first four criteria can be turned off through critereActif. The sum of
            // machine end dates at index 4 is always compared.
            for (i = 0; i < 4; i++)
            {
                // p_a is rejected as soon as it is strictly worse on one compared value, since
                // lower values are better. For example, a = (10, 5, 0, 0, 30) and b = (10, 6, 0,
                // 0, 30) with all criteria active gives domine(a, b) = true and domine(b, a) =
                // false.
                if (interfaceOrdo.critereActif[i] && p_a.valeurs[i] > p_b.valeurs[i])
                    return false;
            }
            if (p_a.valeurs[4] > p_b.valeurs[4])
                return false;
            // Equal values on every compared criterion also count as dominating.
            return true;
        }

        /// <summary>
        /// Mise à jour de la liste des solutions acceptées
        /// pour un probleme global en fonction 
        /// de different sous ordonnancement
        /// </summary>
        /// <param name="p_fjssp"> la solution candidate</param>
        /// <returns>vrai si la solution a été ajoutée</returns>
        public Boolean updateListePareto(cla_fjssp[] p_fjssp)
        {
            // Starting at int.MinValue lets the first sub-problem set the maximum; with an empty
            // array cmax and lmax stay at int.MinValue.
            int cmax = int.MinValue;
            int lmax = int.MinValue;
            int somETi = 0;
            int somEUi = 0;
            int i;
            int j;//sous pb actuel
            int somCmax = 0;//somme des dates de fin des machines
            int cmaxMachine;//date de fin de la machine actuelle
            ValeursObjectifs nouvelleSolution;
            ValeursObjectifs solutionComparee;
            bool estDominee;
            int numMachine;//machine actuelle
            int numOperation;//operation actuelle
            // Makespan and lateness of the whole problem are the largest values over the
            // sub-problems, while ETi and EUi are summed across them.
            for (j = 0; j < p_fjssp.Length; j++)//determination des solution max de chaque sous problemes
            {

                cmax = divers.max(cmax, p_fjssp[j].getCmax());
                lmax = divers.max(lmax, p_fjssp[j].getLmax());
                somETi += p_fjssp[j].getETi();
                somEUi += p_fjssp[j].getEUi();
            }

            // Sum over every machine of every sub-problem of the largest fin among its non-null
            // entries in operations. For example, machines reaching 10 and 7 in one sub-problem and 12 in
            // another give somCmax = 29.
            for (j = 0; j < p_fjssp.Length; j++)//on regarde tous les sous problemes
            {
                for (numMachine = 0; numMachine < p_fjssp[j].ListeMachines.Length; numMachine++)//on regarde toutes les machines
                {
                    // A machine with no non-null entry adds 0 to the sum.
                    cmaxMachine = 0;
                    for (numOperation = 0; numOperation < p_fjssp[j].ListeMachines[numMachine].operations.Length; numOperation++)//on regardre toutes les operations
                    {
                        if (p_fjssp[j].ListeMachines[numMachine].operations[numOperation] != null && cmaxMachine < p_fjssp[j].ListeMachines[numMachine].operations[numOperation].fin)
                            cmaxMachine = p_fjssp[j].ListeMachines[numMachine].operations[numOperation].fin;

                    }
                    somCmax += cmaxMachine;
                }
            }

            nouvelleSolution = new ValeursObjectifs(5);

            nouvelleSolution.valeurs[0] = cmax;
            nouvelleSolution.valeurs[1] = lmax;
            nouvelleSolution.valeurs[2] = somETi;
            nouvelleSolution.valeurs[3] = somEUi;
            nouvelleSolution.valeurs[4] = somCmax;

            estDominee = false;

            // The scan stops at the first archived solution that dominates the candidate. Because
            // domine accepts ties, a candidate equal to an archived one on every compared value is
            // rejected.
            for (int numSolEval = 0; numSolEval < nbSolutions && !estDominee; numSolEval++)//pour chaque solution dans notre liste
            {

                solutionComparee = (ValeursObjectifs)listeObjectifs[numSolEval];//on recupere la solution
                if (domine(solutionComparee, nouvelleSolution))//si la solution domine la solution actuelle
                {
                    estDominee = true;


                }

            }

            // Only a candidate that no archived solution dominates removes the solutions it
            // dominates, so the archive stays mutually non-dominated on the compared values.
            if (!estDominee)
            {
                //on retire les solutions dominées par la solution candidate
                for (i = 0; i < nbSolutions; i++)
                {
                    solutionComparee = (ValeursObjectifs)listeObjectifs[i];
                    if (domine(nouvelleSolution, solutionComparee))
                    {
                        // Every sub-problem list and listeObjectifs share the same index for one
                        // solution, so each removal has to happen in all of them at once.
                        for (j = 0; j < nbSousPb; j++)
                        {
                            listesSousPb[j].RemoveAt(i);
                        }
                        listeObjectifs.RemoveAt(i);
                        if (isForcer(i))
                            solutionForcee = -1;
                        else
                            if (solutionForcee > i)
                                solutionForcee--;
                        nbSolutions--;
                        // RemoveAt shifts the later entries down by one, so i is stepped back to
                        // test the element that now sits at this index.
                        i--;
                    }
                }

                //on ajoute la solution pour chaque sous probleme
                for (j = 0; j < nbSousPb; j++)
                {
                    // The new solution is appended at index nbSolutions, the same position in
                    // every list.
                    listesSousPb[j].Add(p_fjssp[j]);
                }
                listeObjectifs.Add(nouvelleSolution);
                nbSolutions++;
            }

            // Returns true when the candidate was archived, including the case where it replaced
            // dominated solutions.
            return !estDominee;

        }


        /// <summary>
        /// Mise à jour de la liste des solutions acceptées
        /// pour un probleme unique
        /// </summary>
        /// <param name="p_fjssp">la solution candidate</param>
        /// <returns></returns>
        public Boolean updateListePareto(cla_fjssp p_fjssp)
        {
            // This overload is valid only for an archive built with a single sub-problem. Any
            // other count throws a cla_ordoException with code -9.
            if (nbSousPb != 1)
                throw new cla_ordoException(cla_ordoException.ERR_CRITIQUE_COHERENCE_ALGO);
            cla_fjssp[] solutions = new cla_fjssp[1];
            solutions[0] = p_fjssp.clone();
         
            // The archive keeps the object returned by clone, not the instance the caller passed
            // in.
            return updateListePareto(solutions);

        }


        /// <summary>
        /// Ajout d'une solution sans vérification de sa potentielle dominance 
        /// sur les autres solutions déja existantes dans la pareto.
        /// La solution ajoutée devient la solution sélectionnée.
        /// </summary>
        /// <param name="p_fjssp"></param>
        public void forceAjouterSolution(cla_fjssp[] p_fjssp)
        {
            int j;
            int cmax = int.MinValue;
            int lmax = int.MinValue;
            int numMachine;
            int numOperation;
            int somETi = 0;
            int somEUi = 0;
            int numAjout = -1;
            int cmaxMachine = 0;
            int somCmax = 0;
            ValeursObjectifs nouvelleSolution;

            for (j = 0; j < p_fjssp.Length; j++)//determination des solution max de chaque sous problemes
            {

                cmax = divers.max(cmax, p_fjssp[j].getCmax());
                lmax = divers.max(lmax, p_fjssp[j].getLmax());
                somETi += p_fjssp[j].getETi();
                somEUi += p_fjssp[j].getEUi();
            }

            for (j = 0; j < p_fjssp.Length; j++)//on regarde tous les sous problemes
            {
                for (numMachine = 0; numMachine < p_fjssp[j].ListeMachines.Length; numMachine++)//on regarde toutes les machines
                {
                    cmaxMachine = 0;
                    for (numOperation = 0; numOperation < p_fjssp[j].ListeMachines[numMachine].operations.Length; numOperation++)//on regardre toutes les operations
                    {
                        if (p_fjssp[j].ListeMachines[numMachine].operations[numOperation] != null && cmaxMachine < p_fjssp[j].ListeMachines[numMachine].operations[numOperation].fin)
                            cmaxMachine = p_fjssp[j].ListeMachines[numMachine].operations[numOperation].fin;

                    }
                    somCmax += cmaxMachine;
                }
            }

            nouvelleSolution = new ValeursObjectifs(5);
            nouvelleSolution.valeurs[0] = cmax;
            nouvelleSolution.valeurs[1] = lmax;
            nouvelleSolution.valeurs[2] = somETi;
            nouvelleSolution.valeurs[3] = somEUi;
            nouvelleSolution.valeurs[4] = somCmax;
            // No dominance test is made here, so the archive may afterwards hold dominated
            // solutions, and solutions this one dominates are kept.
            listeObjectifs.Add(nouvelleSolution);

            //pour chaque sous problem on l'ajoute
            for (j = 0; j < nbSousPb; j++)
            {
                // All lists have the same length, so the index from the last Add is the index of
                // the new solution in every list. With no sub-problem it stays at -1.
                numAjout = listesSousPb[j].Add(p_fjssp[j]);
            }

            // The added solution becomes the selected one and replaces any earlier selection.
            solutionForcee = numAjout;
            nbSolutions++;
        }

        /// <summary>
        /// Retourne si une solution est actuellement 
        /// selectionné dans le front de pareto.
        /// </summary>
        /// <param name="p_numSolution"></param>
        /// <returns></returns>
        public bool isForcer(int p_numSolution)
        {
            if (p_numSolution == solutionForcee)
                return true;
            return false;
        }

        /// <summary>
        /// Retourne le nombre solutions retenues
        /// </summary>
        /// <returns></returns>
        public int getNbSolutions()
        {
            return this.nbSolutions;
        }

        /// <summary>
        /// Retourne le cmax de la solution associé au numéro
        /// p_numSolution : le numéro de la solution.
        /// Retourne 0 si la solution du front n'existe pas
        /// </summary>
        /// <param name="p_numSolution"></param>
        /// <returns></returns>
        public int getCmax(int p_numSolution)
        {
            // Any index at or beyond the count returns 0 rather than throwing. The same rule holds
            // for the other score getters.
            if (p_numSolution < this.nbSolutions)
                return ((ValeursObjectifs)listeObjectifs[p_numSolution]).valeurs[0];
            else
                return 0;
        }

        /// <summary>
        /// Retourne le Lmax de la solution associé au numéro
        /// p_numSolution : le numéro de la solution.
        /// Retourne 0 si la solution du front n'existe pas
        /// </summary>
        /// <param name="p_numSolution"></param>
        /// <returns></returns>
        public int getLmax(int p_numSolution)
        {
            if (p_numSolution < this.nbSolutions)
                return ((ValeursObjectifs)listeObjectifs[p_numSolution]).valeurs[1];
            else
                return 0;
        }

        /// <summary>
        /// Retourne le ETi de la solution associé au numéro
        /// p_numSolution : le numéro de la solution.
        /// Retourne 0 si la solution du front n'existe pas
        /// </summary>
        /// <param name="p_numSolution"></param>
        /// <returns></returns>
        public int getETi(int p_numSolution)
        {
            if (p_numSolution < this.nbSolutions)
                return ((ValeursObjectifs)listeObjectifs[p_numSolution]).valeurs[2];
            else
                return 0;
        }

        /// <summary>
        /// Retourne le EUi de la solution associé au numéro
        /// p_numSolution : le numéro de la solution.
        /// Retourne 0 si la solution du front n'existe pas
        /// </summary>
        /// <param name="p_numSolution"></param>
        /// <returns></returns>
        public int getEUi(int p_numSolution)
        {
            if (p_numSolution < this.nbSolutions)
                return ((ValeursObjectifs)listeObjectifs[p_numSolution]).valeurs[3];
            else
                return 0;
        }

         /// <summary>
        /// Retourne la somme des cmax de la solution associé au numéro
        /// p_numSolution : le numéro de la solution.
        /// Retourne 0 si la solution du front n'existe pas
        /// </summary>
        /// <param name="p_numSolution"></param>
        /// <returns></returns>
        public int getSomCMax(int p_numSolution)
        {
            if (p_numSolution < this.nbSolutions)
                return ((ValeursObjectifs)listeObjectifs[p_numSolution]).valeurs[4];
            else
                return 0;
        }

        /// <summary>
        /// Retourne le tableau des cla_operation de la solution
        /// associé au numéro p_numSolution pour le sous pb p_sousPb:
        /// le numéro de la solution.
        /// </summary>
        /// <param name="p_numSolution"></param>
        /// <param name="p_sousPb"></param>
        /// <returns></returns>
        public cla_operation[] getListeOperations(int p_numSolution, int p_sousPb)
        {

            return ((cla_fjssp)listesSousPb[p_sousPb][p_numSolution]).ListeOperations;

        }

        /// <summary>
        /// Retourne le tableau des cla_fjssp de la solution
        /// associé au numéro p_numSolution pour le sous pb p_sousPb:
        /// le numéro de la solution.
        /// </summary>
        /// <param name="p_numSolution"></param>
        /// <param name="p_sousPb"></param>
        /// <returns></returns>
        public cla_fjssp getFjssp(int p_numSolution, int p_sousPb)
        {

            return (cla_fjssp)listesSousPb[p_sousPb][p_numSolution];

        }


        /// <summary>
        /// Retourne une liste correspondant à 
        /// la fjssp associée à une solution set pour une
        /// machine donnée
        /// </summary>
        /// <param name="p_numSolution">la solution candidate</param>
        /// <param name="p_nomMachine">la machine candidate</param>
        public int[] toSequence(int p_numSolution, string p_nomMachine)
        {
            int[] sequence;
            cla_fjssp fjsp;
            cla_machine machine = null;
            bool nonTrouvee = true;
            int j, i;

            // The inner break only ends the search within one sub-problem. If a later sub-problem
            // has a machine with the same name, that later machine is the one used.
            for (i = 0; i < listesSousPb.Length; i++)
            {

                // p_numSolution must be a valid index in every sub-problem list, or ArrayList
                // throws.
                fjsp = (cla_fjssp)listesSousPb[i][p_numSolution]; //on recupère la bonne solution pour le sous problem courant

                for (j = 0; j < fjsp.ListeMachines.Length; j++)
                {
                    if (fjsp.ListeMachines[j].name == p_nomMachine)
                    {
                        machine = fjsp.ListeMachines[j];
                        nonTrouvee = false;
                        break;

                    }

                }

            }

            // Returns null when no sub-problem has a machine with the requested name.
            if (!nonTrouvee)
            {
                // The sequence length is nbOperations, so only the first nbOperations entries of operations are read.
                sequence = new int[machine.nbOperations];
                for (i = 0; i < machine.nbOperations; i++)
                {
                    sequence[i] = machine.operations[i].numero;
                }
            }
            else
                sequence = null;


            return sequence;
        }


        /// <summary>
        /// Retire la solution p_numSolution de la liste des solutions
        /// Si la solution précédemment retenue est p_numSolution, on
        /// désélectionne la solution actuelle
        /// </summary>
        /// <param name="p_numSolution"></param>
        public void retirerSolution(int p_numSolution)
        {
            int i;


            // The same index is removed from every parallel list to keep them aligned.
            for (i = 0; i < nbSousPb; i++)
            {
                listesSousPb[i].RemoveAt(p_numSolution);
            }
            listeObjectifs.RemoveAt(p_numSolution);

            // The selection is cleared if its own solution is removed. If a solution before it is
            // removed, the selection moves down by one so that it still points to the same
            // solution.
            if (isForcer(p_numSolution))
                solutionForcee = -1;
            else
                if (solutionForcee > p_numSolution)
                    solutionForcee--;

            this.nbSolutions--;

        }

      

        /// <summary>
        /// Affiche dans un fichier out/log_pareto.out toutes
        /// les valeurs des f.o des solutions du front de pareto
        /// </summary>
        public void printDebug()
        {
            int i;
            StreamWriter fichier;

            // The path is relative to the current working directory, and an existing file is
            // overwritten. The sum of machine end dates is not written.
            fichier = new StreamWriter("out/log_pareto.out");

            for (i = 0; i < this.getNbSolutions(); i++)
            {
                fichier.WriteLine(i.ToString() + ";cmax:" + this.getCmax(i).ToString() + ";lmax:" + this.getLmax(i).ToString() + ";ETi:" + this.getETi(i).ToString() + ";EUi:" + this.getEUi(i).ToString());
            }
            fichier.Close();
        }
        /// <summary>
        /// Holds the five scores in this order: cmax, lmax, ETi, EUi, and the sum of machine end
        /// dates.
        /// </summary>
        private sealed class ValeursObjectifs //classe interne utilisé dans la liste listeObjectifs
         {
             public int[] valeurs;
             public ValeursObjectifs(int p_nbValeurs)
             {
                 valeurs = new int[p_nbValeurs];
             }
         }
    }
}
