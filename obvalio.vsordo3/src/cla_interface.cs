/*
 * Holds the shared state for the scheduling algorithms as public fields: tabu search and genetic
 * algorithm parameters, progress and stop flags, and per-launch objective results. The constructor
 * runs init, which sets tabu defaults, clears the flags and counters, and sets every result array
 * to null. Once ts_nbLaunch and ts_nbCriteres are set, allocation sizes ts_alphas and the four
 * result arrays from them. Calling init again after allocation throws those arrays away.
 */
using System;
using System.Collections;

namespace obvalio.vsordo3
{
    /**********************************************************/
    /***  Interface entre la fenetre d'ordonnancement  ********/
    /***                   et les algorithmes         ********/
    /**********************************************************/
    public class cla_interface
    {
        public Int32 numSousPb;
        public Int32 nbSousPb;

        public bool arretDemande;
        public bool phaseSuivante;      // Appliquer la phase suivante de l'algo = false
        public bool activerFlexible; 	// si appel par algorithmes flexibles	

        /***  Algorithme d'ordonnancement  ***/
        public bool ordoTermine;

        /***   Tabu Search   ***/
        public Int32 ts_nbIterMax;
        public Int32 ts_nbIterSansAmelMax;
        public Int32 ts_tailleListe;
        public Double[][] ts_alphas;
        /// <summary>
        /// ts_nbLaunch sets the number of ts_alphas rows and the length of Cmax, Lmax, ETi and EUi
        /// in allocation. When it is zero, every one of those arrays is empty.
        /// </summary>
        public Int32 ts_nbLaunch;
        public Int32 ts_numLaunch;         // Numero actuelle ligne de la matrice Alphas

        /// <summary>
        /// ts_nbCriteres sets the length of each ts_alphas row. init sets it to 0, so it must be
        /// set again before allocation.
        /// </summary>
        public Int32 ts_nbCriteres;
        /// <summary>
        /// init always makes this array with exactly four entries, all false, whatever
        /// ts_nbCriteres holds.
        /// </summary>
        public bool[] critereActif;

        public bool ts_grandVoisinage;
        public Int32 ts_gdVoisinageCondition;

        public bool ts_modeReprise;

        /*** TSET  ***/
        public Int32 ts_nbIterCourant;
        public Int32 ts_nbIterSansAmelCourant;
        public bool ts_termine;
        public bool ts_commencee;

        public Double ts_CmaxSolutionCourante;
        public Double ts_LmaxSolutionCourante;
        public Double ts_ETiSolutionCourante;
        public Double ts_EUiSolutionCourante;

        /*   Algorithme génétique  */
        // Général
        public bool activerAg;
        public Int32 nbOperations;
        public Double nbCombinaison;
        public Int64 nbSolEvaluees;

        public Int32 ag_N;
        public Int32 ag_nbGenSansAmelMax;
        public Int32 ag_nbGenMax;
        public Int32 ag_probaMutation;

        // Card Game
        public Int32 ag_nbGenSansAmel;
        public Double[] ag_Cmax;
        public Double[] ag_Lmax;
        public Double[] ag_ETi;
        public Double[] ag_EUi;

        public Int32 ag_numGeneration;
        public bool ag_termine;
        public bool ag_commence;
        public bool ag_echec;
        public bool miseAjourGraphique;

        // Les solutions des algo
        public Int32 nbSolutions;
        public Double[] Cmax;
        public Double[] Lmax;
        public Double[] ETi;
        public Double[] EUi;

        // Constructeur de la classe
        public cla_interface()
        {
            // Met à 0
            init();

            // init does not touch nbOperations, so only the constructor zeroes it. A later init
            // keeps the current count.
            nbOperations = 0;
        }

        /***************************************************
        ******** Procédure de classe interface    **********
        *** Initialise calcul l'allocation necessaire  ***** 
        *** à résoudre le prb et met à 0               ***** 
        ***************************************************/
        public void init()
        {
            // init resets only part of the state: fields such as phaseSuivante, activerFlexible,
            // activerAg, numSousPb and the ag_ limits keep their previous values.
            this.ordoTermine = false;

            /***  Tabu Search  ***/
            this.ts_nbIterMax = 5000;
            this.ts_nbIterSansAmelMax = 200;
            this.ts_tailleListe = 70;

            // Until allocation runs, ts_alphas has one row whose value is null, so reading
            // ts_alphas[0][k] throws.
            this.ts_alphas = new Double[1][];
            this.ts_nbLaunch = 0;
            this.ts_nbIterCourant = 0;
            this.ts_nbIterSansAmelCourant = 0;
            this.ts_termine = false;
            this.ts_numLaunch = 0;
            this.ts_nbCriteres = 0;

            this.nbSolutions = 0;
            this.ts_numLaunch = 0;

            this.arretDemande = false;

            this.ts_grandVoisinage = false;
            this.ts_gdVoisinageCondition = 0;
            this.critereActif = new bool[4];

            this.ts_modeReprise = false;

            /*** TSET  ***/
            this.ts_commencee = false;

            /* AG  */
            this.ag_termine = false;
            this.ag_commence = false;
            this.ag_N = 0;
            this.ag_numGeneration = 0;

            this.ag_echec = false; // <= CardGame

            this.nbSolutions = 0;

            // Neither init nor allocation creates these per-generation arrays, so they stay null
            // until something else assigns them.
            this.ag_Cmax = null;
            this.ag_Lmax = null;
            this.ag_ETi = null;
            this.ag_EUi = null;

            /*** Les solutions des algo ***/
            this.Cmax = null;
            this.Lmax = null;
            this.ETi = null;
            this.EUi = null;
        }

        /**************************************************
        ********   Procedure de classe interface    *******
        ***    Allocation pour le calcul                 ***
        **************************************************/
        public void allocation()
        {
            /***  Tabu Search  ***/
            ts_alphas = new Double[ts_nbLaunch][];
            // For example, with ts_nbLaunch = 3 and ts_nbCriteres = 4 this builds three rows of
            // four zeros. Each call replaces the previous weights.
            for (int i = 0; i < ts_nbLaunch; i++)
                ts_alphas[i] = new Double[ts_nbCriteres];

            /*** Les solutions des algo ***/
            this.Cmax = new Double[ts_nbLaunch];
            this.Lmax = new Double[ts_nbLaunch];
            this.ETi = new Double[ts_nbLaunch];
            this.EUi = new Double[ts_nbLaunch];
        }

        // Retourne l'element d'indice donné de la liste
        internal static Object element(ArrayList liste, Int32 indice)
        {
            // The ArrayList indexer throws ArgumentOutOfRangeException when indice is negative or
            // not less than Count. The element comes back as Object and the caller must cast it.
            return liste[indice];
        }
    }
}
