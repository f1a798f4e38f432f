using System;

namespace obvalio.vsordo3
{
    public class cla_operation
    {
        internal int identifiant;
        internal int job;
        internal int ordonancement;
        internal int[] num_machine;
        internal Double temps_operationnel;
        internal int capacite;
        internal int capacite_libre;
        internal bool ope_position_fixe;
        internal int ope_debut_fixe;
        internal bool visited;
        internal int rang;
        internal cla_job ref_job;
        internal int[] identifiant_machine;
        internal cla_machine[] machine;
        internal String[] identifiant_machine_string;
        internal int machine_assignee;
        internal int[] succ;
        internal cla_operation[] successeurs;
        internal int[] pred;
        internal int[] arc;
        internal cla_operation[] predecesseurs;
        internal int[] position;
        internal String[] arccode;
        internal int[] arcprecedence;
        internal int machinesetupplanning;
        internal int etatsetupplanning;
        internal cla_operation sucsetupoperation;
        internal int etatoperation;
        internal cla_operation precsetupoperation;
        internal int etatsetupmachine;
        internal cla_machine machmachinesetup;
        internal int numero_etat;
        internal int starttimefixed;
        internal int tmpstarttime;
        internal int tmpfinishtime;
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

        public cla_operation()
        {
            identifiant = -1;
            job = -1;
            ordonancement = -1;
            num_machine = null;
            rang = -1;
            ref_job = null;
            identifiant_machine = null;
            machine = null;
            succ = null;
            successeurs = null;
            arc = null;
            predecesseurs = null;
            machinesetupplanning = -1;
            sucsetupoperation = null;
            precsetupoperation = null;
            etatsetupplanning = -1;
            machmachinesetup = null;
            etatsetupmachine = -1;
            etatoperation = -1;
            status = -1;
            // int.MaxValue marks a start time not yet computed, so any real start compares lower.
            tmpstarttime = int.MaxValue;
            tmpfinishtime = -1;
            starttimefixed = -1;
            tmpmachaffect = -1;
            tmpstarttime2 = -1;
            // Fixed size of 20; nothing in this class grows these arrays.
            arccode = new String[20];
            arcprecedence = new int[20];
        }

        /// <summary>
        /// Builds a copy for a separate optimisation run. Machines are looked up again by
        /// identifier in p_fjssp.machine_hash, so the copy points at that problem's machine
        /// objects. The int and string arrays are shared with the source, not copied.
        /// </summary>
        public cla_operation clone(cla_fjssp p_fjssp)
        {
            cla_operation ope = new cla_operation();
            ope.identifiant = identifiant;
            ope.job = job;
            ope.identifiant_machine = identifiant_machine;
            ope.identifiant_machine_string = identifiant_machine_string;
            ope.etatsetupmachine = etatsetupmachine;
            // Throws if machine is null, so the source must already have its machines attached.
            ope.machine = new cla_machine[machine.Length];
            for (int i = 0; i < machine.Length; i++)
            {
                ope.machine[i] = p_fjssp.machine_hash[ope.identifiant_machine[i]];
                // etatsetupmachine is used as an index into the machine list here;
                // machmachinesetup stays null when it matches no index, for example at -1.
                if (i == ope.etatsetupmachine)
                    ope.machmachinesetup = ope.machine[i];
            }
            ope.temps_operationnel = temps_operationnel;
            ope.num_machine = num_machine;
            ope.succ = succ;
            // The link arrays are created empty, sized to the source's counts; the caller has to
            // fill them with operations from the copy.
            ope.successeurs = new cla_operation[getNbSuccesseur()];
            ope.pred = pred;
            ope.arc = arc;
            ope.predecesseurs = new cla_operation[getNbPredecesseur()];
            ope.position = position;
            ope.ordonancement = ordonancement;
            ope.visited = visited;
            ope.rang = rang;
            ope.capacite = capacite;
            ope.capacite_libre = capacite_libre;
            ope.ope_position_fixe = ope_position_fixe;
            ope.ope_debut_fixe = ope_debut_fixe;
            ope.arccode = arccode;
            ope.arcprecedence = arcprecedence;
            ope.machine_assignee = machine_assignee;
            ope.etatsetupplanning = etatsetupplanning;
            ope.etatoperation = etatoperation;
            ope.machinesetupplanning = machinesetupplanning;
            ope.starttimefixed = starttimefixed;
            ope.tmpstarttime = tmpstarttime;
            ope.tmpfinishtime = tmpfinishtime;
            ope.status = status;
            ope.consommation = consommation;
            ope.numinstance = numinstance;
            ope.themachineischanged = themachineischanged;
            ope.tmpmachaffect = tmpmachaffect;
            ope.tmpstarttime2 = tmpstarttime2;
            ope.tmpfinishtime2 = tmpfinishtime2;
            ope.consopar = consopar;
            // tmpfinishtime2 and consopar are copied, but consoperiode is not and stays 0.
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
        /// Appends a successor and returns its index. successeurs, succ and pred stay parallel:
        /// entry i holds the operation, its arc value and sucsetupplanning. Each call reallocates
        /// and copies all three, so n additions cost O(n²) copying.
        /// </summary>
        internal int add2succ(int p_arc, cla_operation p_succ, int sucsetupplanning)
        {
            if (successeurs == null)
            {
                successeurs = new cla_operation[1];
                succ = new int[1];
                pred = new int[1];
                successeurs[0] = p_succ;
                succ[0] = p_arc;
                pred[0] = sucsetupplanning;
            }
            else
            {
                cla_operation[] new_successeurs = new cla_operation[successeurs.Length + 1];
                int[] new_succ = new int[succ.Length + 1];
                // Sized from succ rather than pred, so pred has to stay as long as succ. The
                // shared arrays that clone hands over are replaced here, not changed in place.
                int[] new_pred = new int[succ.Length + 1];
                for (int i = 0; i < successeurs.Length; i++)
                {
                    new_successeurs[i] = successeurs[i];
                    new_succ[i] = succ[i];
                    new_pred[i] = pred[i];
                }
                successeurs = new_successeurs;
                succ = new_succ;
                pred = new_pred;
                successeurs[successeurs.Length - 1] = p_succ;
                succ[succ.Length - 1] = p_arc;
                // Uses succ.Length as the index, which is equal to successeurs.Length after the
                // resize.
                pred[succ.Length - 1] = sucsetupplanning;
            }
            return successeurs.Length - 1;
        }

        /// <summary>
        /// Appends a predecessor and returns its index. predecesseurs, arc and position stay
        /// parallel: entry i holds the operation, its arc value and predsetupplanning.
        /// </summary>
        internal int add2pred(int p_arc, cla_operation p_pred, int predsetupplanning)
        {
            if (predecesseurs == null)
            {
                predecesseurs = new cla_operation[1];
                arc = new int[1];
                position = new int[1];
                predecesseurs[0] = p_pred;
                arc[0] = p_arc;
                position[0] = predsetupplanning;
            }
            else
            {
                cla_operation[] new_predecesseurs = new cla_operation[predecesseurs.Length + 1];
                int[] new_arc = new int[arc.Length + 1];
                // Sized from arc, so arc and position must have matching lengths.
                int[] new_position = new int[arc.Length + 1];
                for (int i = 0; i < predecesseurs.Length; i++)
                {
                    new_predecesseurs[i] = predecesseurs[i];
                    new_arc[i] = arc[i];
                    new_position[i] = position[i];
                }
                predecesseurs = new_predecesseurs;
                arc = new_arc;
                position = new_position;
                predecesseurs[predecesseurs.Length - 1] = p_pred;
                arc[arc.Length - 1] = p_arc;
                position[arc.Length - 1] = predsetupplanning;
            }
            return predecesseurs.Length - 1;
        }
    }
}
