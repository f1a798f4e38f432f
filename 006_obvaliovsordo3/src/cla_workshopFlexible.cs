using System;
using System.Collections;

namespace obvalio.vsordo3
{
    public class cla_workshopFlexible
    {
        internal cla_job[] ca;
        internal cla_operation[] Ⴃ;
        internal cla_machine[] cb;
        internal string[][] cc;

        private int idOperationCourante;
        public ArrayList listeOperations;
        public cla_interface interf;

        private int numParetoCourant;
        private int nbSousProblemes;
        private cla_fjssp[] sousProblemes;
        private cla_fjssp problemeGlobal;
        private bool[][] liensMachines;

        private Etat etat = new Etat();

        public cla_workshopFlexible()
        {
            cb = null;
            Ⴃ = null;
            ca = null;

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

        public int getNbJobs()
        {
            return ca.Length;
        }

        public int getNbOperations()
        {
            return Ⴃ.Length;
        }

        public int getNbMachines()
        {
            return cb.Length;
        }

        private void initialiserElements()
        {
            int i;
            cc = new string[20][];
            for (i = 0; i < 20; i++)
            {
                cc[i] = null;
            }
        }

        public int ajouterMachine(string p_nom)
        {
            cla_machine machine = new cla_machine();
            machine.Ⴅ = p_nom;

            if (cb == null)
            {
                cb = new cla_machine[1];
                cb[0] = machine;
            }
            else
            {
                cla_machine[] array = new cla_machine[cb.Length + 1];
                for (int i = 0; i < cb.Length; i++)
                {
                    if (cb[i].Ⴅ == p_nom)
                        throw new cla_ordoException(-5);
                    array[i] = cb[i];
                }
                cb = array;
                cb[cb.Length - 1] = machine;
            }

            machine.ac = cb.Length - 1;
            return cb.Length - 1;
        }

        public int ajouterJob()
        {
            cla_job job = new cla_job();

            if (ca == null)
            {
                ca = new cla_job[1];
                ca[0] = job;
            }
            else
            {
                cla_job[] array = new cla_job[ca.Length + 1];
                for (int i = 0; i < ca.Length; i++)
                {
                    array[i] = ca[i];
                }
                ca = array;
                ca[ca.Length - 1] = job;
            }

            job.Ⴍ = ca.Length - 1;
            return ca.Length - 1;
        }

        public int ajouterOperation(int p_idOperation, int[] p_durees, string[] p_nomsMachines, string p_nomMachineDefaut, int p_dateDebut, bool p_testDateFin, int p_dateFin, bool p_testDeadline, int p_deadline, string[] p_nomsElement)
        {
            int num;
            int num2;

            cla_operation operation = new cla_operation();
            operation.Ⴀ = p_idOperation;
            operation.ar = p_durees;
            operation.ႭႰ = -1;
            operation.Ⴓ = 0d;
            operation.az = new int[p_durees.Length];
            operation.ba = new cla_machine[p_durees.Length];
            operation.bb = (string[])p_nomsMachines.Clone();

            // Every alternative machine must already exist; a missing name throws -1. Ⴓ builds the
            // sum of the durations and is divided below to give their mean. Example: durations 4,
            // 6 and 8 give 6.
            for (num = 0; num < p_durees.Length; num++)
            {
                for (num2 = 0; num2 < cb.Length; num2++)
                {
                    if (cb[num2].Ⴅ == p_nomsMachines[num])
                        break;
                }
                if (num2 == cb.Length)
                    throw new cla_ordoException(-1);

                operation.az[num] = num2;
                operation.ba[num] = cb[num2];
                cb[num2].aj++;
                operation.Ⴓ += p_durees[num];
                operation.ႭႰ = divers.max(operation.ႭႰ, p_durees[num]);
            }

            for (num2 = 0; num2 < operation.bb.Length; num2++)
            {
                if (operation.bb[num2] == p_nomMachineDefaut)
                    break;
            }
            if (num2 == operation.bb.Length)
                throw new cla_ordoException(-1);

            operation.Ⴜ = num2;
            operation.ႭႠ = num2;
            operation.bm = operation.ba[num2];
            // This replaces the running maximum from the loop, so the current duration is the one
            // on the default machine.
            operation.ႭႰ = p_durees[num2];
            operation.Ⴓ /= p_durees.Length;
            operation.at = p_dateDebut;
            operation.av = p_testDateFin;
            operation.au = p_dateFin;
            operation.aw = p_testDeadline;
            operation.Ⴅ = p_deadline;
            operation.bi = p_nomsElement;

            // p_nomsElement must have at least 20 entries. Levels with no registered elements, or
            // with the empty marker, are stored as -1.
            for (num = 0; num < 20; num++)
            {
                if (cc[num] == null || p_nomsElement[num] == cla_ts.Ⴗ(3, 43818003, 14L))
                {
                    operation.bj[num] = -1;
                    continue;
                }

                for (num2 = 0; num2 < cc[num].Length; num2++)
                {
                    if (cc[num][num2] == p_nomsElement[num])
                        break;
                }
                if (num2 == cc[num].Length)
                    throw new cla_ordoException(-6);

                operation.bj[num] = num2;
            }

            if (Ⴃ == null)
            {
                Ⴃ = new cla_operation[1];
                Ⴃ[0] = operation;
            }
            else
            {
                cla_operation[] array = new cla_operation[Ⴃ.Length + 1];
                for (num = 0; num < Ⴃ.Length; num++)
                {
                    array[num] = Ⴃ[num];
                }
                Ⴃ = array;
                Ⴃ[Ⴃ.Length - 1] = operation;
            }

            operation.Ⴍ = Ⴃ.Length - 1;
            listeOperations.Add(p_idOperation);
            lierMachinesOperation(operation);
            interf.nbOperations++;
            return Ⴃ.Length - 1;
        }

        public int ajouterSequence(int p_idOperation, string p_nomMachine, int p_ti)
        {
            int num;

            for (num = 0; num < Ⴃ.Length; num++)
            {
                if (Ⴃ[num].Ⴀ == p_idOperation)
                    break;
            }
            if (num == Ⴃ.Length)
                throw new cla_ordoException(-2);

            cla_operation operation = Ⴃ[num];

            for (num = 0; num < cb.Length; num++)
            {
                if (cb[num].Ⴅ == p_nomMachine)
                    break;
            }
            if (num == cb.Length)
                throw new cla_ordoException(-1);

            cla_machine machine = cb[num];
            // ႭႣ is written on the operation itself. Calling this again for another machine
            // overwrites the value used to order the first one.
            operation.ႭႣ = p_ti;

            if (machine.al == null)
            {
                machine.al = new cla_operation[1];
                machine.al[0] = operation;
                return 0;
            }

            cla_operation[] array = new cla_operation[machine.al.Length + 1];
            num = 0;
            // The sequence stays sorted by ascending ႭႣ. A new entry goes before the first
            // existing entry whose ႭႣ is greater or equal, so equal ties land ahead of earlier
            // ones.
            while (num < machine.al.Length && machine.al[num].ႭႣ < p_ti)
            {
                array[num] = machine.al[num];
                num++;
            }

            array[num] = operation;
            num++;

            for (; num < array.Length; num++)
            {
                array[num] = machine.al[num - 1];
            }

            machine.al = array;
            return 0;
        }

        public int ajouterLien(int p_indiceOperationDepart, int p_indiceOperationArrive, int p_duree)
        {
            if (p_indiceOperationDepart < 0 || p_indiceOperationDepart >= Ⴃ.Length)
                throw new cla_ordoException(-2);

            if (p_indiceOperationArrive < 0 || p_indiceOperationArrive >= Ⴃ.Length)
                throw new cla_ordoException(-2);

            cla_operation depart = Ⴃ[p_indiceOperationDepart];
            cla_operation arrivee = Ⴃ[p_indiceOperationArrive];

            // The link is stored on both ends, as a successor on depart and as a predecessor on
            // arrivee, each carrying the same delay.
            depart.Ⴈ(p_indiceOperationArrive, arrivee, p_duree);
            arrivee.Ⴃ(p_indiceOperationDepart, depart, p_duree);

            // Linked operations must end up in the same sub-problem, so their machines are joined.
            lierMachines(depart, arrivee);
            return 0;
        }

        public int ajouterFenetre(string p_nomMachine, int p_debut, int p_fin)
        {
            int num;

            for (num = 0; num < cb.Length; num++)
            {
                if (cb[num].Ⴅ == p_nomMachine)
                    break;
            }
            if (num == cb.Length)
                throw new cla_ordoException(-1);

            cla_fenetre fenetre = new cla_fenetre();
            fenetre.Ⴈ = p_debut;
            fenetre.Ⴅ = p_fin;
            // Ⴐ holds the window length. Example: 10 to 25 gives 15.
            fenetre.Ⴐ = p_fin - p_debut;

            cla_machine machine = cb[num];
            machine.Ⴍ(fenetre);
            return 0;
        }

        public int ajouterElement(string p_nomMachine, int p_niveau, string p_nomElement)
        {
            int num;

            // The test accepts 20, but cc has only 20 slots (0..19), so a level of 20 throws
            // IndexOutOfRange instead of -3.
            if (p_niveau < 0 || p_niveau > 20)
                throw new cla_ordoException(-3);

            if (cc[p_niveau] == null)
            {
                cc[p_niveau] = new string[1];
                cc[p_niveau][0] = p_nomElement;
            }
            else
            {
                string[] array = new string[cc[p_niveau].Length + 1];
                bool flag_present = false;

                // If the name is already present, the loop stops early and the list is left as it
                // was.
                for (num = 0; num < cc[p_niveau].Length && !flag_present; num++)
                {
                    if (cc[p_niveau][num] == p_nomElement)
                        flag_present = true;
                    else
                        array[num] = cc[p_niveau][num];
                }

                if (!flag_present)
                {
                    cc[p_niveau] = array;
                    cc[p_niveau][cc[p_niveau].Length - 1] = p_nomElement;
                }
            }

            for (num = 0; num < cb.Length; num++)
            {
                if (cb[num].Ⴅ == p_nomMachine)
                    break;
            }
            if (num == cb.Length)
                throw new cla_ordoException(-1);

            cla_machine machine = cb[num];

            if (machine.ae[p_niveau] == null)
            {
                machine.ae[p_niveau] = new string[1];
                machine.ae[p_niveau][0] = p_nomElement;
            }
            else
            {
                string[] elements = new string[machine.ae[p_niveau].Length + 1];
                for (num = 0; num < machine.ae[p_niveau].Length; num++)
                {
                    // A duplicate element on the same machine throws -4, even though the global
                    // list accepts it silently.
                    if (machine.ae[p_niveau][num] == p_nomElement)
                        throw new cla_ordoException(-4);
                    elements[num] = machine.ae[p_niveau][num];
                }
                machine.ae[p_niveau] = elements;
                machine.ae[p_niveau][machine.ae[p_niveau].Length - 1] = p_nomElement;
            }

            return machine.ae[p_niveau].Length - 1;
        }

        public int ajouterSetup(string p_nomMachine, int p_niveau, string p_nomElement1, string p_nomElement2, int p_duree)
        {
            int num;

            if (p_niveau < 0 || p_niveau > 20)
                throw new cla_ordoException(-3);

            for (num = 0; num < cb.Length; num++)
            {
                if (cb[num].Ⴅ == p_nomMachine)
                    break;
            }
            if (num == cb.Length)
                throw new cla_ordoException(-1);

            cla_machine machine = cb[num];

            // The setup matrix is sized to the elements known now. Elements added later at this
            // level are outside it.
            if (machine.af[p_niveau] == null)
            {
                int nbElements = machine.ae[p_niveau].Length;
                machine.af[p_niveau] = new int[nbElements][];
                for (num = 0; num < nbElements; num++)
                {
                    machine.af[p_niveau][num] = new int[nbElements];
                }
            }

            int indice1 = -1;
            int indice2 = -1;

            for (num = 0; num < machine.ae[p_niveau].Length; num++)
            {
                if (machine.ae[p_niveau][num] == p_nomElement1)
                    indice1 = num;
                if (machine.ae[p_niveau][num] == p_nomElement2)
                    indice2 = num;
            }

            if (indice1 == -1 || indice2 == -1)
                throw new cla_ordoException(-6);

            machine.af[p_niveau][indice1][indice2] = p_duree;
            return 0;
        }

        public int ajouterSetupFixe(string p_nomMachine, int p_niveau, int p_duree)
        {
            int num;

            if (p_niveau < 0 || p_niveau > 20)
                throw new cla_ordoException(-3);

            for (num = 0; num < cb.Length; num++)
            {
                if (cb[num].Ⴅ == p_nomMachine)
                    break;
            }
            if (num == cb.Length)
                throw new cla_ordoException(-1);

            cla_machine machine = cb[num];
            machine.ag[p_niveau] = p_duree;
            return 0;
        }

        private bool ajouterAuJob(cla_operation operation, cla_job job)
        {
            int i;

            // An operation that already has a job (ay) ends the recursion. This stops cycles and
            // stops an operation from being added to two jobs.
            if (operation.ay != null)
                return true;

            job.Ⴐ(operation);

            if (operation.bd != null)
            {
                for (i = 0; i < operation.bd.Length; i++)
                {
                    ajouterAuJob(operation.bd[i], job);
                }
            }

            if (operation.bg != null)
            {
                for (i = 0; i < operation.bg.Length; i++)
                {
                    ajouterAuJob(operation.bg[i], job);
                }
            }

            return true;
        }

        private void lierMachines(cla_operation a, cla_operation b)
        {
            int i;
            int j;

            // The matrix is sized to the machines known at the first link. Machines added
            // afterwards have no row in it.
            if (liensMachines == null)
            {
                liensMachines = new bool[cb.Length][];
                for (i = 0; i < cb.Length; i++)
                {
                    liensMachines[i] = new bool[cb.Length];
                    // The diagonal starts true so that a machine with no links still forms its own
                    // group.
                    liensMachines[i][i] = true;
                }
            }

            for (i = 0; i < a.az.Length; i++)
            {
                int machineA = a.az[i];
                for (j = 0; j < b.az.Length; j++)
                {
                    int machineB = b.az[j];
                    liensMachines[machineA][machineB] = true;
                    liensMachines[machineB][machineA] = true;
                }
            }
        }

        private void lierMachinesOperation(cla_operation a)
        {
            int i;
            int j;

            if (liensMachines == null)
            {
                liensMachines = new bool[cb.Length][];
                for (i = 0; i < cb.Length; i++)
                {
                    liensMachines[i] = new bool[cb.Length];
                    liensMachines[i][i] = true;
                }
            }

            // Every pair of alternatives for one operation is linked, since the operation may run
            // on any of them.
            for (i = 0; i < a.az.Length; i++)
            {
                int machineA = a.az[i];
                for (j = 0; j < a.az.Length; j++)
                {
                    int machineB = a.az[j];
                    liensMachines[machineA][machineB] = true;
                    liensMachines[machineB][machineA] = true;
                }
            }
        }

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

        private void decomposer()
        {
            int i;
            int j;
            int k;
            int l;

            nbSousProblemes = 0;
            problemeGlobal = new cla_fjssp(4, interf);

            problemeGlobal.Ⴍ = new cla_machine[cb.Length];
            for (i = 0; i < cb.Length; i++)
            {
                problemeGlobal.Ⴍ[i] = cb[i].clone();
            }

            problemeGlobal.v = new cla_operation[Ⴃ.Length];
            for (j = 0; j < Ⴃ.Length; j++)
            {
                problemeGlobal.v[j] = Ⴃ[j].clone(problemeGlobal);
                cla_operation operation = problemeGlobal.v[j];
                operation.Ⴗ = j;
                operation.az = (int[])operation.az.Clone();
                if (operation.bf != null)
                    operation.bf = (int[])operation.bf.Clone();
                if (operation.bc != null)
                    operation.bc = (int[])operation.bc.Clone();
            }

            for (j = 0; j < Ⴃ.Length; j++)
            {
                cla_operation operation = problemeGlobal.v[j];
                for (k = 0; k < operation.getNbPredecesseur(); k++)
                {
                    operation.bg[k] = problemeGlobal.v[operation.bf[k]];
                }
                for (k = 0; k < operation.getNbSuccesseur(); k++)
                {
                    operation.bd[k] = problemeGlobal.v[operation.bc[k]];
                }
            }

            problemeGlobal.Ⴓ = new cla_job[ca.Length];
            for (j = 0; j < ca.Length; j++)
            {
                problemeGlobal.Ⴓ[j] = ca[j].clone();
                cla_job job = problemeGlobal.Ⴓ[j];
                for (k = 0; k < job.aa.Length; k++)
                {
                    job.Ⴀ[k] = problemeGlobal.v[job.aa[k]];
                    job.Ⴀ[k].ay = job;
                }
            }

            // machines sharing operations or precedence links form one sub-problem
            fermetureTransitive(liensMachines);
            // Each machine not yet grouped opens a new group and pulls in every later machine
            // linked to it. This relies on the matrix being closed and symmetric, so a single row
            // lists the whole group.
            for (i = 0; i < cb.Length; i++)
            {
                cla_machine machine = cb[i];
                if (machine.ak != -1)
                    continue;

                machine.ak = nbSousProblemes;
                for (k = i + 1; k < cb.Length; k++)
                {
                    if (liensMachines[i][k])
                        cb[k].ak = nbSousProblemes;
                }
                nbSousProblemes++;
            }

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

            for (j = 0; j < Ⴃ.Length; j++)
            {
                cla_operation operation = Ⴃ[j];
                // Only the first alternative machine picks the group. This holds because
                // lierMachinesOperation links all alternatives of one operation into the same
                // group.
                int groupe = operation.ba[0].ak;
                operationsParSousProbleme[groupe].Add(operation);
                if (!jobsParSousProbleme[groupe].Contains(operation.ay))
                    jobsParSousProbleme[groupe].Add(operation.ay);
            }

            for (i = 0; i < cb.Length; i++)
            {
                cla_machine machine = cb[i];
                machinesParSousProbleme[machine.ak].Add(machine);
            }

            for (j = 0; j < nbSousProblemes; j++)
            {
                cla_fjssp sousProbleme = new cla_fjssp(4, interf);
                sousProblemes[j] = sousProbleme;

                sousProbleme.Ⴍ = new cla_machine[machinesParSousProbleme[j].Count];
                for (k = 0; k < machinesParSousProbleme[j].Count; k++)
                {
                    sousProbleme.Ⴍ[k] = (cla_machine)machinesParSousProbleme[j][k];
                }

                sousProbleme.v = new cla_operation[operationsParSousProbleme[j].Count];
                for (k = 0; k < operationsParSousProbleme[j].Count; k++)
                {
                    sousProbleme.v[k] = (cla_operation)operationsParSousProbleme[j][k];
                    cla_operation operation = sousProbleme.v[k];
                    operation.Ⴗ = k;

                    // Machine indices are rewritten to local positions inside the sub-problem.
                    // Name lookup is used because the shared operation still holds global indices.
                    for (l = 0; l < operation.ar.Length; l++)
                    {
                        int m;
                        for (m = 0; m < sousProbleme.Ⴍ.Length; m++)
                        {
                            if (sousProbleme.Ⴍ[m].Ⴅ == operation.bb[l])
                                break;
                        }
                        if (m == sousProbleme.Ⴍ.Length)
                            throw new cla_ordoException(-1);

                        operation.az[l] = m;
                        operation.ba[l] = sousProbleme.Ⴍ[m];
                    }
                }

                for (k = 0; k < operationsParSousProbleme[j].Count; k++)
                {
                    cla_operation operation = sousProbleme.v[k];
                    // Predecessor and successor indices are rebuilt from the Ⴗ values just set, so
                    // they refer to positions inside this sub-problem.
                    for (l = 0; l < operation.getNbPredecesseur(); l++)
                    {
                        operation.bf[l] = operation.bg[l].Ⴗ;
                    }
                    for (l = 0; l < operation.getNbSuccesseur(); l++)
                    {
                        operation.bc[l] = operation.bd[l].Ⴗ;
                    }
                }

                sousProbleme.Ⴓ = new cla_job[jobsParSousProbleme[j].Count];
                for (k = 0; k < jobsParSousProbleme[j].Count; k++)
                {
                    sousProbleme.Ⴓ[k] = (cla_job)jobsParSousProbleme[j][k];
                }
            }

            // sub-problems without operations are dropped
            for (j = 0; j < nbSousProblemes; j++)
            {
                if (sousProblemes[j].v.Length == 0)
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

            etat.nbSousProblemesDecomposition = nbSousProblemes;
            // The matrix is cleared after use. A later link call rebuilds it with only the
            // diagonal set, so earlier links are not kept.
            liensMachines = null;
        }

        public int finirChargement()
        {
            int num;
            int num2;
            int num3;
            int maxOperations = 0;

            for (num = 0; num < cb.Length; num++)
            {
                cla_machine machine = cb[num];
                // Tracks the largest operation count on one machine, to be used below for the
                // factorial.
                maxOperations = divers.Ⴐ(maxOperations, machine.aj, 'N', 113);

                for (num2 = 0; num2 < machine.ae.Length; num2++)
                {
                    if (machine.ae[num2] == null)
                        break;

                    if (machine.af[num2] == null)
                    {
                        int nbElements = machine.ae[num2].Length;
                        machine.af[num2] = new int[nbElements][];
                        for (num3 = 0; num3 < nbElements; num3++)
                        {
                            machine.af[num2][num3] = new int[nbElements];
                        }
                    }
                }
            }

            for (num = 0; num < Ⴃ.Length; num++)
            {
                cla_operation operation = Ⴃ[num];
                // Only operations with no job and no predecessor start a new job. Everything
                // reachable from them through successor and predecessor links joins that same job.
                if (operation.ay == null && operation.bg == null)
                {
                    cla_job job = ca[ajouterJob()];
                    ajouterAuJob(operation, job);
                }
            }

            // The array is saved before setParetoCourant replaces it with the operations of a
            // chosen solution.
            etat.operationsInitiales = Ⴃ;
            decomposer();

            // Each machine gets a slot for every operation that may run on it. The count aj is
            // raised once per alternative in ajouterOperation.
            for (num = 0; num < cb.Length; num++)
            {
                cla_machine machine = cb[num];
                machine.an = new cla_operation[machine.aj];
            }

            etat.solutionsInitiales = new cla_fjssp[nbSousProblemes];
            for (num = 0; num < nbSousProblemes; num++)
            {
                construireSequences(sousProblemes[num]);
                etat.solutionsInitiales[num] = sousProblemes[num].clone();
            }

            // nbCombinaisons is maxOperations!, kept as a double to avoid overflow. Example: 5
            // operations give 120.
            etat.nbCombinaisons = 1d;
            for (num = 1; num <= maxOperations; num++)
            {
                etat.nbCombinaisons *= num;
            }

            interf.nbCombinaison = etat.nbCombinaisons;
            return 0;
        }

        public void initialiserNouveauLancement()
        {
            nbSousProblemes = etat.nbSousProblemesDecomposition;

            etat.pareto = new cla_pareto(nbSousProblemes);
            etat.pareto.Ⴐ = interf;
            interf.nbCombinaison = etat.nbCombinaisons;

            interf.nbSolEvaluees = 0L;
            etat.agTermine = false;
        }

        private void construireSequences(cla_fjssp probleme)
        {
            int i;
            int j;
            int k;

            for (i = 0; i < probleme.Ⴍ.Length; i++)
            {
                cla_machine machine = probleme.Ⴍ[i];
                machine.aq = 0;
                int indicePrecedent = -1;
                cla_operation precedente = null;

                if (machine.al == null)
                    continue;

                for (j = 0; j < machine.al.Length; j++)
                {
                    // al holds references from the operation list. The Ⴗ value, set per
                    // sub-problem in decomposer, picks the matching operation inside probleme.
                    int indice = machine.al[j].Ⴗ;
                    cla_operation operation = probleme.v[indice];

                    operation.ႭႨ = machine.Ⴄ(operation);
                    operation.ႭႷ = indicePrecedent;
                    operation.bl = precedente;

                    for (k = 0; k < operation.ba.Length; k++)
                    {
                        // The comparison is by reference, so the sequence machine must be the same
                        // object held in operation.ba.
                        if ((object)operation.ba[k] == (object)machine)
                            break;
                    }
                    if (k == operation.ba.Length)
                        throw new cla_ordoException(-1);

                    operation.bm = operation.ba[k];
                    operation.ႭႠ = k;
                    operation.ႭႰ = operation.ar[k];

                    if (j < machine.al.Length - 1)
                    {
                        operation.bk = machine.al[j + 1];
                        operation.ႭႭ = machine.al[j + 1].Ⴗ;
                    }
                    else
                    {
                        operation.bk = null;
                        operation.ႭႭ = -1;
                    }

                    indicePrecedent = indice;
                    precedente = operation;
                }
            }
        }

        public void setCInit(string p_nomMachine, int p_CInit)
        {
            int num;

            for (num = 0; num < cb.Length; num++)
            {
                if (cb[num].Ⴅ == p_nomMachine)
                    break;
            }
            if (num == cb.Length)
                throw new cla_ordoException(-1);

            cb[num].ai = p_CInit;
        }

        public void setFInit(string p_nomMachine, string[] p_nomsElement)
        {
            int num;
            int num2;

            for (num = 0; num < cb.Length; num++)
            {
                if (cb[num].Ⴅ == p_nomMachine)
                    break;
            }
            if (num == cb.Length)
                throw new cla_ordoException(-1);

            cla_machine machine = cb[num];

            for (num = 0; num < 20; num++)
            {
                if (cc[num] == null || p_nomsElement[num] == cla_ts.Ⴗ(7, 43818007, 14L))
                {
                    machine.ah[num] = -1;
                    continue;
                }

                for (num2 = 0; num2 < cc[num].Length; num2++)
                {
                    if (cc[num][num2] == p_nomsElement[num])
                        break;
                }
                if (num2 == cc[num].Length)
                    throw new cla_ordoException(-6);

                machine.ah[num] = num2;
            }
        }

        public int existeMachine(string p_nomMachine)
        {
            int num;

            for (num = 0; num < cb.Length; num++)
            {
                if (cb[num].Ⴅ == p_nomMachine)
                    break;
            }

            if (num == cb.Length)
                return -1;

            return num;
        }

        public bool setParetoCourant(int p_num)
        {
            if (p_num >= etat.pareto.getNbSolutions())
                return false;

            // Ⴃ is refilled in sub-problem order from the chosen Pareto solution. The total count
            // is assumed to equal the number of operations registered.
            Ⴃ = new cla_operation[Ⴃ.Length];
            int num2 = 0;

            for (int num = 0; num < nbSousProblemes; num++)
            {
                cla_operation[] array = etat.pareto.getListeOperations(p_num, num) as cla_operation[];
                for (int num3 = 0; num3 < array.Length; num3++)
                {
                    Ⴃ[num2] = array[num3];
                    num2++;
                }
            }

            numParetoCourant = p_num;
            return true;
        }

        public int getNbPareto()
        {
            return etat.pareto.getNbSolutions();
        }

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
            int num;
            num = getLmax(p_num);

            // Tardiness is lateness clipped at zero. Example: Lmax -3 gives 0.
            if (num <= 0)
                return 0;

            return num;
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

        private int trouverIndiceOperation(int p_idOperation)
        {
            int num;

            if (Ⴃ == null)
            {
                idOperationCourante = -1;
                etat.indiceOperationCourante = -1;
                throw new cla_ordoException(-2);
            }

            // A cached lookup for repeated Gantt queries on the same id. idOperationCourante is
            // never set on success, so only a reset id of -1 hits the cache.
            if (idOperationCourante == p_idOperation)
                return etat.indiceOperationCourante;

            for (num = 0; num < Ⴃ.Length; num++)
            {
                if (Ⴃ[num].Ⴀ == p_idOperation)
                    break;
            }

            if (num == Ⴃ.Length)
            {
                idOperationCourante = -1;
                etat.indiceOperationCourante = -1;
                throw new cla_ordoException(-2);
            }

            etat.indiceOperationCourante = num;
            return etat.indiceOperationCourante;
        }

        public int getDebutSSD(int p_indiceXGantt)
        {
            int num = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = Ⴃ[num];

            return operation.ႷႷ;
        }

        public int getDebutOperation(int p_indiceXGantt)
        {
            int num = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = Ⴃ[num];

            return operation.ႭႳ;
        }

        public int getFinOperation(int p_indiceXGantt)
        {
            int num = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = Ⴃ[num];

            return operation.ႷႰ;
        }

        public int getDureeOccupation(int p_indiceXGantt)
        {
            int num = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = Ⴃ[num];

            // Occupation is the processing duration plus ႷႠ.
            return operation.ႭႰ + operation.ႷႠ;
        }

        public int getDuree(int p_indiceXGantt)
        {
            int num = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = Ⴃ[num];

            return operation.ႭႰ;
        }

        public string getNomMachineAssignee(int p_indiceXGantt)
        {
            int num = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = Ⴃ[num];

            return operation.bm.Ⴅ;
        }

        public string getNomMachineDefaut(int p_indiceXGantt)
        {
            int num = trouverIndiceOperation(p_indiceXGantt);
            cla_operation operation = Ⴃ[num];

            int machineDefaut = operation.Ⴜ;
            return operation.bb[machineDefaut];
        }

        public bool isSolutionInitiale(int p_numSolution)
        {
            return etat.pareto.isForcer(p_numSolution);
        }

        public bool lancerTS(int p_indiceAlpha, bool p_premierAppel)
        {
            int num;
            int num2;
            ArrayList solutions = new ArrayList();

            interf.numSousPb = 0;
            interf.nbSousPb = nbSousProblemes;

            for (num = 0; num < nbSousProblemes; num++)
            {
                interf.numSousPb = num;

                cla_fjssp probleme;
                // The first call works directly on the decomposed sub-problems. Later calls
                // restart from a copy of the best solution kept by the first call.
                if (p_premierAppel)
                    probleme = sousProblemes[num];
                else
                    probleme = etat.meilleuresSolutions[num].clone();

                if (probleme.v == null || probleme.v.Length <= 0)
                    continue;

                etat.ts = new cla_ts(interf, probleme);
                probleme.Ⴀ();
                num2 = etat.ts.Ⴍ(p_indiceAlpha, p_premierAppel);

                if (num2 < 0)
                    return false;

                etat.ts.Ⴄ();

                if (etat.ts.bs == null)
                    return false;

                solutions.Add(etat.ts.bs);

                if (p_premierAppel)
                    etat.meilleuresSolutions[num] = etat.ts.bs.clone();

                etat.ts = null;
            }

            cla_fjssp[] array = new cla_fjssp[solutions.Count];
            for (num = 0; num < solutions.Count; num++)
            {
                array[num] = (cla_fjssp)solutions[num];
            }

            etat.pareto.updateListePareto(array);
            majInterface();

            interf.ts_nbIterCourant = 0;
            interf.nbSolutions = etat.pareto.getNbSolutions();
            interf.ts_numLaunch++;
            return true;
        }

        public bool lancerAG()
        {
            int num;
            int num2;
            int[][][] array = null;

            interf.numSousPb = 0;
            interf.nbSousPb = nbSousProblemes;

            if (etat.pareto.getNbSolutions() > 0)
            {
                // Current Pareto solutions are passed as per-machine sequences to seed the genetic
                // algorithm's population.
                array = new int[etat.pareto.getNbSolutions()][][];
                for (num = 0; num < etat.pareto.getNbSolutions(); num++)
                {
                    array[num] = new int[problemeGlobal.Ⴍ.Length][];
                    for (num2 = 0; num2 < problemeGlobal.Ⴍ.Length; num2++)
                    {
                        array[num][num2] = etat.pareto.toSequence(num, problemeGlobal.Ⴍ[num2].Ⴅ);
                    }
                }
            }

            etat.ag = new cla_ag(interf, problemeGlobal);
            problemeGlobal.Ⴀ();
            num = etat.ag.initAG(array);

            if (num < 0)
                return false;

            etat.ag.lancerAG();
            // After the genetic algorithm runs, the Pareto set covers the whole problem as a
            // single block, so nbSousProblemes becomes 1.
            etat.pareto = etat.ag.k as cla_pareto;
            nbSousProblemes = 1;
            majInterface();
            etat.ag = null;

            etat.agTermine = true;
            return true;
        }

        private void majInterface()
        {
            int count;
            int num;

            interf.nbSolutions = 0;
            count = etat.pareto.getNbSolutions();
            interf.Cmax = new double[count];
            interf.Lmax = new double[count];
            interf.ETi = new double[count];
            interf.EUi = new double[count];

            for (num = 0; num < count; num++)
            {
                interf.Cmax[num] = etat.pareto.getCmax(num);
                interf.Lmax[num] = etat.pareto.getLmax(num);
                interf.ETi[num] = etat.pareto.getETi(num);
                interf.EUi[num] = etat.pareto.getEUi(num);
            }

            interf.ts_CmaxSolutionCourante = 0.0;
            interf.ts_LmaxSolutionCourante = 0.0;
            interf.ts_ETiSolutionCourante = 0.0;
            interf.ts_EUiSolutionCourante = 0.0;
            interf.nbSolutions = count;
            interf.miseAjourGraphique = true;
        }

        private bool respecteContraintes(int p_numSolution)
        {
            for (int num = 0; num < nbSousProblemes; num++)
            {
                cla_operation[] array = etat.pareto.getListeOperations(p_numSolution, num) as cla_operation[];

                for (int num2 = 0; num2 < array.Length; num2++)
                {
                    cla_operation operation = array[num2];

                    // When aw is set, the end must equal Ⴅ exactly, not just come before it.
                    if (operation.aw && operation.ႷႰ != operation.Ⴅ)
                        return false;

                    if (operation.ႭႳ < operation.at)
                        return false;
                }
            }

            return true;
        }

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
                cla_fjssp global = problemeGlobal;

                for (i = 0; i < etat.solutionsInitiales.Length; i++)
                {
                    etat.solutionsInitiales[i].calculerResultat(false);

                    for (j = 0; j < etat.solutionsInitiales[i].Ⴍ.Length; j++)
                    {
                        cla_machine machineSousProbleme = etat.solutionsInitiales[i].Ⴍ[j];

                        int m;
                        // The global machine is found by name. A name missing from the global
                        // problem would run m past the end.
                        for (m = 0; m < global.Ⴍ.Length; m++)
                        {
                            if (global.Ⴍ[m].Ⴅ == machineSousProbleme.Ⴅ)
                                break;
                        }

                        cla_machine machine = global.Ⴍ[m];
                        machine.aq = 0;

                        cla_operation precedente = null;
                        int indicePrecedent = -1;

                        for (k = 0; k < machineSousProbleme.aq; k++)
                        {
                            int l;
                            for (l = 0; l < global.v.Length; l++)
                            {
                                if (global.v[l].Ⴀ == machineSousProbleme.an[k].Ⴀ)
                                    break;
                            }

                            // ႭႠ is reset to the default machine index Ⴜ, not to the position of
                            // this machine in the list of alternatives.
                            global.v[l].bm = machine;
                            global.v[l].ႭႠ = global.v[l].Ⴜ;
                            global.v[l].bl = precedente;
                            global.v[l].ႭႷ = indicePrecedent;
                            global.v[l].bk = null;
                            global.v[l].ႭႭ = -1;

                            if (precedente != null)
                            {
                                precedente.bk = global.v[l];
                                precedente.ႭႭ = l;
                            }

                            machine.Ⴄ(problemeGlobal.v[l]);
                            precedente = global.v[l];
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

            majInterface();
            interf.ordoTermine = true;
        }

        /// <summary>
        /// Draws the next value from the given generator; the two extra parameters take no part in
        /// the result.
        /// </summary>
        [System.Security.SecuritySafeCritical]
        internal static int ႳႥ<T0>(T0 generateur, short cle, char controle) where T0 : Random
        {
            return generateur.Next();
        }

        /// <summary>
        /// Returns the span in milliseconds; the two extra parameters take no part in the result.
        /// </summary>
        [System.Security.SecuritySafeCritical]
        internal static double ႳႳ(ref TimeSpan duree, short cle, char controle)
        {
            return duree.TotalMilliseconds;
        }

        internal sealed class Etat
        {
            internal cla_operation[] operationsInitiales;
            internal int indiceOperationCourante;
            internal cla_pareto pareto;
            internal cla_ts ts;
            internal cla_ag ag;
            internal int nbSousProblemesDecomposition;
            internal cla_fjssp[] solutionsInitiales;
            internal cla_fjssp[] meilleuresSolutions;
            internal double nbCombinaisons;
            internal bool agTermine;

            internal Etat()
            {
            }
        }
    }
}
