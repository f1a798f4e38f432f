using System;
using System.Collections;

namespace obvalio.vsordo3
{
    /**************************************************************/
    /******    Classe gerant l'ensemble des attributs liés  *******/
    /******     à un job dans la methode de flexible         ******/
    /**************************************************************/
    public class cla_job
    {
        internal Int32 xjob;
        internal Int32[] numOperations;
        internal cla_operation[] operations;
        internal Int32 nbop;
        internal Int32 retard;          // retard du job dans la solution evaluee

        // Constructeur
        public cla_job()
        {
            xjob = -1;
            numOperations = null;
            operations = null;
            nbop = 0;
            retard = 0;
        }

        // Clônage du job
        public cla_job clone()
        {
            cla_job job = new cla_job();

            job.xjob = this.xjob;
            // The id array is shared with the source job, not copied, so writing through either
            // job changes both.
            job.numOperations = this.numOperations;
            // The copy gets an array of the same length but every slot is null, and it throws if
            // the source has no operations yet.
            job.operations = new cla_operation[this.operations.Length];
            job.nbop = this.nbop;
            job.retard = this.retard;

            return job;
        }


        /************************************/
        // Les procédure de classe cla_job	//
        /***********************************/

        //Ajouter une operation a la fin d'un job
        //Retourn l'indice de l'operation ajoutée
        internal Int32 add(cla_operation opera)
        {
            Int32 i;
            cla_operation[] operationst;
            Int32[] operast;

            if (this.operations == null)
            {
                this.operations = new cla_operation[1];
                this.numOperations = new Int32[1];
                this.operations[0] = opera;
                this.numOperations[0] = opera.numero;
            }
            else
            {
                // Grows by exactly one slot per call, copying every element each time, so adding n
                // operations costs about n squared copies.
                operationst = new cla_operation[this.operations.Length + 1];
                operast = new Int32[this.operations.Length + 1];
                for (i = 0; i < this.operations.Length; i++)
                {
                    operationst[i] = this.operations[i];
                    operast[i] = this.numOperations[i];
                }
                this.operations = operationst;
                this.operations[this.operations.Length - 1] = opera;
                this.numOperations = operast;
                // numOperations and operations stay aligned: slot i of numOperations always holds
                // the numero of operations[i].
                this.numOperations[this.numOperations.Length - 1] = opera.numero;
            }
            // Back link set last; an operation added to a second job is pointed at that job
            // instead.
            opera.job = this;

            // Index of the new operation, e.g. 0 for the first add. nbop is not updated here.
            return (this.operations.Length) - 1;
        }


        internal static Int32 rand(Random ga, Int32 max)
        {
            // Result lies in 0 to max - 1; a negative max throws.
            return ga.Next(max);
        }

        internal static double rand(Random ga)
        {
            return ga.NextDouble();
        }


        internal static String StrImP(Object A, Object B, Object C)
        {
            // Concatenation turns null arguments into empty text.
            return A + "" + B + "" + C;
        }


        internal static bool contains(ArrayList liste, Object element)
        {
            return liste.Contains(element);
        }
    }
}
