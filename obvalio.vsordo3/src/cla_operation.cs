using System;

namespace obvalio.vsordo3
{
    public class cla_operation
    {
        internal int identifiant;
        internal cla_job job;
        internal int ordonancement;
        internal int[] num_machine;
        internal Double temps_operationnel;
        internal int capacite;
        internal int capacite_libre;
        internal bool ope_position_fixe;
        internal int ope_debut_fixe;
        internal bool visited;
        internal int rang;
        internal int[] identifiant_machine;
        internal cla_machine[] machinesPossibles;
        internal String[] identifiant_machine_string;
        internal int machine_assignee;
        internal int[] succ;
        internal cla_operation[] successeurs;
        internal int[] tempsArcsSucc;
        internal int[] arc;
        internal cla_operation[] predecesseurs;
        internal int[] tempsArcsPred;
        internal String[] arccode;
        internal int[] attributs;
        internal int machinesetupplanning;
        internal int etatsetupplanning;
        internal cla_operation suivantMachine;
        internal int etatoperation;
        internal cla_operation precedentMachine;
        internal int numMachine;
        internal cla_machine affecte;
        internal int numero_etat;
        internal int starttimefixed;
        internal int debut;
        internal int fin;
        internal int status;
        internal bool consommation;
        internal int numinstance;
        internal bool themachineischanged;
        //CLONE ---------------------------------------
        internal int tmpmachaffect;
        internal int tmpstarttime2;
        internal int tmpfinishtime2;
        internal int consopar;
        internal int consoperiode;
        //---------------------------------------------
        // Chargement (cla_workshopFlexible) et evaluation (cla_fjssp)
        internal int numero;                    // indice dans la liste globale des operations
        internal int indice;                    // indice dans le probleme (sous-probleme) courant
        internal int[] tempsOperations;         // duree sur chaque machine candidate
        internal int duree;                     // duree sur la machine affectee
        internal int dateDisponibilite;
        internal bool aDateEcheanceInitiale;
        internal int dateEcheanceInitiale;
        internal bool aDateLimiteInitiale;
        internal int dateLimiteInitiale;
        internal bool aDateEcheance;
        internal int dateEcheance;
        internal bool aDateLimite;
        internal int dateLimite;
        internal int numPrecedentMachine;       // -1 : premiere sur sa machine
        internal int numSuivantMachine;         // -1 : derniere sur sa machine
        internal int debutReglage;
        internal int tempsReglage;
        internal int debutAuPlusTot;
        internal int debutAuPlusTard;
        internal int queue;

        public cla_operation()
        {
            identifiant = -1;
            job = null;
            ordonancement = -1;
            num_machine = null;
            rang = -1;
            identifiant_machine = null;
            machinesPossibles = null;
            succ = null;
            successeurs = null;
            arc = null;
            predecesseurs = null;
            machinesetupplanning = -1;
            suivantMachine = null;
            precedentMachine = null;
            etatsetupplanning = -1;
            affecte = null;
            numMachine = -1;
            etatoperation = -1;
            status = -1;
            // int.MaxValue marks a start time not yet computed, so any real start compares lower.
            debut = int.MaxValue;
            fin = -1;
            starttimefixed = -1;
            tmpmachaffect = -1;
            tmpstarttime2 = -1;
            numPrecedentMachine = -1;
            numSuivantMachine = -1;
            // Fixed size of 20; nothing in this class grows these arrays.
            arccode = new String[20];
            attributs = new int[20];
        }

        /// <summary>
        /// Builds a copy for a separate optimisation run. Machines are looked up again by
        /// identifier in p_fjssp.ListeMachines, so the copy points at that problem's machine
        /// objects. The int and string arrays are shared with the source, not copied.
        /// </summary>
        public cla_operation clone(cla_fjssp p_fjssp)
        {
            cla_operation ope = new cla_operation();
            ope.identifiant = identifiant;
            ope.job = job;
            ope.identifiant_machine = identifiant_machine;
            ope.identifiant_machine_string = identifiant_machine_string;
            ope.numMachine = numMachine;
            // Throws if machinesPossibles is null, so the source must already have its machines
            // attached.
            ope.machinesPossibles = new cla_machine[machinesPossibles.Length];
            for (int i = 0; i < machinesPossibles.Length; i++)
            {
                ope.machinesPossibles[i] = p_fjssp.ListeMachines[ope.identifiant_machine[i]];
                // numMachine is used as an index into the machine list here;
                // affecte stays null when it matches no index, for example at -1.
                if (i == ope.numMachine)
                    ope.affecte = ope.machinesPossibles[i];
            }
            ope.temps_operationnel = temps_operationnel;
            ope.num_machine = num_machine;
            ope.succ = succ;
            // The link arrays are created empty, sized to the source's counts, or left null when the
            // source has none; the caller has to fill them with operations from the copy.
            ope.successeurs = successeurs == null ? null : new cla_operation[getNbSuccesseur()];
            ope.tempsArcsSucc = tempsArcsSucc;
            ope.arc = arc;
            ope.predecesseurs = predecesseurs == null ? null : new cla_operation[getNbPredecesseur()];
            ope.tempsArcsPred = tempsArcsPred;
            ope.ordonancement = ordonancement;
            ope.visited = visited;
            ope.rang = rang;
            ope.capacite = capacite;
            ope.capacite_libre = capacite_libre;
            ope.ope_position_fixe = ope_position_fixe;
            ope.ope_debut_fixe = ope_debut_fixe;
            ope.arccode = arccode;
            ope.attributs = attributs;
            ope.machine_assignee = machine_assignee;
            ope.etatsetupplanning = etatsetupplanning;
            ope.etatoperation = etatoperation;
            ope.machinesetupplanning = machinesetupplanning;
            ope.starttimefixed = starttimefixed;
            ope.debut = debut;
            ope.fin = fin;
            ope.status = status;
            ope.consommation = consommation;
            ope.numinstance = numinstance;
            ope.themachineischanged = themachineischanged;
            ope.tmpmachaffect = tmpmachaffect;
            ope.tmpstarttime2 = tmpstarttime2;
            ope.tmpfinishtime2 = tmpfinishtime2;
            ope.consopar = consopar;
            ope.consoperiode = consoperiode;
            // tmpfinishtime2, consopar and consoperiode are copied.
            ope.numero = numero;
            ope.indice = indice;
            ope.tempsOperations = tempsOperations;
            ope.duree = duree;
            ope.dateDisponibilite = dateDisponibilite;
            ope.aDateEcheanceInitiale = aDateEcheanceInitiale;
            ope.dateEcheanceInitiale = dateEcheanceInitiale;
            ope.aDateLimiteInitiale = aDateLimiteInitiale;
            ope.dateLimiteInitiale = dateLimiteInitiale;
            ope.aDateEcheance = aDateEcheance;
            ope.dateEcheance = dateEcheance;
            ope.aDateLimite = aDateLimite;
            ope.dateLimite = dateLimite;
            ope.numPrecedentMachine = numPrecedentMachine;
            ope.numSuivantMachine = numSuivantMachine;
            ope.debutReglage = debutReglage;
            ope.tempsReglage = tempsReglage;
            ope.debutAuPlusTot = debutAuPlusTot;
            ope.debutAuPlusTard = debutAuPlusTard;
            ope.queue = queue;
            return ope;
        }


        public int getNbPredecesseur()
        {
            if (predecesseurs == null)
                return 0;
            return predecesseurs.Length;
        }


        public int getNbSuccesseur()
        {
            if (successeurs == null)
                return 0;
            return successeurs.Length;
        }

        /// <summary>
        /// Appends a successor and returns its index. successeurs, succ and tempsArcsSucc stay
        /// parallel: entry i holds the operation, its arc value and p_tempsArc. Each call reallocates
        /// and copies all three, so n additions cost O(n²) copying.
        /// </summary>
        internal int add2succ(int p_arc, cla_operation p_succ, int p_tempsArc)
        {
            if (successeurs == null)
            {
                successeurs = new cla_operation[1];
                succ = new int[1];
                tempsArcsSucc = new int[1];
                successeurs[0] = p_succ;
                succ[0] = p_arc;
                tempsArcsSucc[0] = p_tempsArc;
            }
            else
            {
                cla_operation[] new_successeurs = new cla_operation[successeurs.Length + 1];
                int[] new_succ = new int[succ.Length + 1];
                // Sized from succ rather than tempsArcsSucc, so tempsArcsSucc has to stay as long as
                // succ. The shared arrays that clone hands over are replaced here, not changed in place.
                int[] new_tempsArcsSucc = new int[succ.Length + 1];
                for (int i = 0; i < successeurs.Length; i++)
                {
                    new_successeurs[i] = successeurs[i];
                    new_succ[i] = succ[i];
                    new_tempsArcsSucc[i] = tempsArcsSucc[i];
                }
                successeurs = new_successeurs;
                succ = new_succ;
                tempsArcsSucc = new_tempsArcsSucc;
                successeurs[successeurs.Length - 1] = p_succ;
                succ[succ.Length - 1] = p_arc;
                // Uses succ.Length as the index, which is equal to successeurs.Length after the
                // resize.
                tempsArcsSucc[succ.Length - 1] = p_tempsArc;
            }
            return successeurs.Length - 1;
        }

        /// <summary>
        /// Appends a predecessor and returns its index. predecesseurs, arc and tempsArcsPred stay
        /// parallel: entry i holds the operation, its arc value and p_tempsArc.
        /// </summary>
        internal int add2pred(int p_arc, cla_operation p_pred, int p_tempsArc)
        {
            if (predecesseurs == null)
            {
                predecesseurs = new cla_operation[1];
                arc = new int[1];
                tempsArcsPred = new int[1];
                predecesseurs[0] = p_pred;
                arc[0] = p_arc;
                tempsArcsPred[0] = p_tempsArc;
            }
            else
            {
                cla_operation[] new_predecesseurs = new cla_operation[predecesseurs.Length + 1];
                int[] new_arc = new int[arc.Length + 1];
                // Sized from arc, so arc and tempsArcsPred must have matching lengths.
                int[] new_tempsArcsPred = new int[arc.Length + 1];
                for (int i = 0; i < predecesseurs.Length; i++)
                {
                    new_predecesseurs[i] = predecesseurs[i];
                    new_arc[i] = arc[i];
                    new_tempsArcsPred[i] = tempsArcsPred[i];
                }
                predecesseurs = new_predecesseurs;
                arc = new_arc;
                tempsArcsPred = new_tempsArcsPred;
                predecesseurs[predecesseurs.Length - 1] = p_pred;
                arc[arc.Length - 1] = p_arc;
                tempsArcsPred[arc.Length - 1] = p_tempsArc;
            }
            return predecesseurs.Length - 1;
        }
    }
}
