/*
 * Models one machine in a scheduling problem: its changeover costs driven by attributes, a
 * time-ordered list of windows that operations must skip over, and an ordered sequence of
 * operations held in a fixed-size array with a separate count. GetSetupTime combines per-attribute
 * matrices with fixed per-attribute times. The four time methods turn a start into an end, or an
 * end into a start, by stepping over windows found through binary search. The sequence methods
 * shift array slots to append, insert or remove, so the operations array must be allocated with
 * enough room before any insert. Cloning shares the window, attribute and setup arrays with the
 * original.
 */
namespace obvalio.vsordo3
{
    public class cla_machine
    {
        internal int id;

        internal string name;

        /// <summary>
        /// The binary searches below need these windows in ascending time order without overlap;
        /// AddWindow only appends, so windows must be added in that order.
        /// </summary>
        internal cla_fenetre[] windows;

        /// <summary>
        /// A null entry marks an attribute that GetSetupTime skips entirely.
        /// </summary>
        internal string[][] attributeValues;

        /// <summary>
        /// setupMatrices[i][a][b] is the cost for attribute i going from value index a to b; a null
        /// matrix adds nothing when both states are known.
        /// </summary>
        internal int[][][] setupMatrices;

        internal int[] setupTimes;

        /// <summary>
        /// -1 in a slot means the attribute has no value, the same sentinel GetSetupTime treats as
        /// unset.
        /// </summary>
        internal int[] etatInitial;

        internal int dateDispoInitiale;

        internal int capacity;

        internal int dateDispo;

        internal cla_operation[] initialOperations;

        internal int group;

        /// <summary>
        /// Slots 0 to nbOperations-1 hold the sequence; later slots are free room for inserts.
        /// </summary>
        internal cla_operation[] operations;

        internal int[] etat;

        internal int charge;

        internal int nbOperations;

        public cla_machine()
        {
            // Every per-attribute array has 20 slots, matching the fixed bound of the loop in
            // GetSetupTime.
            this.attributeValues = new string[20][];
            this.setupMatrices = new int[20][][];
            this.setupTimes = new int[20];
            this.etatInitial = new int[20];
            this.etat = new int[20];
            for (int i = 0; i < 20; i++)
            {
                this.etatInitial[i] = -1;
                this.setupMatrices[i] = null;
                this.setupTimes[i] = 0;
            }

            this.dateDispoInitiale = 0;
            this.capacity = 0;
            this.nbOperations = 0;
            this.dateDispo = -1;
            // -1 : pas encore de sous-probleme (cla_workshopFlexible.decomposer)
            this.group = -1;
        }

        /// <summary>
        /// The copy shares the windows, attributeValues, setupMatrices, setupTimes and etatInitial
        /// arrays by reference, so changing an entry in one affects both machines. It gets a new,
        /// empty operations array of capacity slots while nbOperations is copied, and a new etat
        /// array of zeros from the constructor.
        /// </summary>
        public cla_machine clone()
        {
            cla_machine copy = new cla_machine();
            copy.charge = this.charge;
            copy.dateDispoInitiale = this.dateDispoInitiale;
            copy.group = this.group;
            copy.windows = this.windows;
            copy.etatInitial = this.etatInitial;
            copy.id = this.id;
            copy.name = this.name;
            copy.attributeValues = this.attributeValues;
            copy.capacity = this.capacity;
            copy.operations = new cla_operation[this.capacity];
            copy.setupMatrices = this.setupMatrices;
            copy.setupTimes = this.setupTimes;
            copy.dateDispo = this.dateDispo;
            copy.nbOperations = this.nbOperations;
            return copy;
        }

        public int getNbOperations()
        {
            return this.nbOperations;
        }

        /// <summary>
        /// Methode Qui Rajoute Une Fenetre 
        /// dans Un Tableau Des Fenetres Creneaux Libres  
        /// Dans La Machine </summary>
        internal int AddWindow(cla_fenetre window)
        {
            if (this.windows == null)
            {
                this.windows = new cla_fenetre[1];
                this.windows[0] = window;
            }
            else
            {
                // Each call reallocates and copies, growing the array by exactly one slot; the
                // returned value is the new window's index.
                cla_fenetre[] grown = new cla_fenetre[this.windows.Length + 1];
                for (int i = 0; i < this.windows.Length; i++)
                {
                    grown[i] = this.windows[i];
                }

                this.windows = grown;
                this.windows[this.windows.Length - 1] = window;
            }

            return this.windows.Length - 1;
        }

        /// <summary>
        /// Changeover time between two attribute states </summary>
        internal int GetSetupTime(int[] from, int[] to)
        {
            // from and to must each have at least 20 entries; only attributes with non-null
            // attributeValues contribute to the sum.
            int total = 0;
            for (int i = 0; i < 20; i++)
            {
                if (this.attributeValues[i] == null)
                {
                    continue;
                }

                // Both states known: the matrix cost applies, plus the fixed time when the values
                // differ. Exactly one side -1: only the fixed time applies. Both -1: nothing is
                // added. Example: from 0, to 2, matrix[0][2] = 5 and setupTimes 3 give 8; from -1,
                // to 2 gives 3.
                if (from[i] != -1 && to[i] != -1)
                {
                    if (this.setupMatrices[i] != null)
                    {
                        total += this.setupMatrices[i][from[i]][to[i]];
                        if (from[i] != to[i])
                        {
                            total += this.setupTimes[i];
                        }
                    }
                }
                else if (from[i] != -1 || to[i] != -1)
                {
                    total += this.setupTimes[i];
                }
            }

            return total;
        }

        /// <summary>
        /// End time of an operation starting at a given time, skipping the machine windows </summary>
        internal int GetEndTime(int start, int duration)
        {
            // Without windows the end is simply start plus duration.
            if (this.windows == null || this.windows.Length == 0)
            {
                return start + duration;
            }

            int begin = start;
            // Binary search for the first window whose end lies after begin; index stays at Length
            // when no window does.
            int index = this.windows.Length;
            int low = 0;
            int high = this.windows.Length - 1;
            while (low <= high)
            {
                int mid = (low + high) / 2;
                if (this.windows[mid].end > begin)
                {
                    index = mid;
                    high = mid - 1;
                }
                else
                {
                    low = mid + 1;
                }
            }

            if (index < this.windows.Length)
            {
                cla_fenetre window = this.windows[index];
                // A window covers its start but not its end; a start inside a window is pushed to
                // that window's end, and the window is passed.
                if (window.start <= begin && window.end > begin)
                {
                    begin = window.end;
                    index++;
                }
            }

            int end = begin + duration;
            // Each later window that begins before the running end stretches the end by that
            // window's length. Example with windows [10,15) and [20,25): start 8 and duration 5
            // give 13, which is stretched past the first window to 18; 18 is before 20, so the
            // result is 18. Start 12 is moved to 15 and ends at 20.
            while (index < this.windows.Length && end > this.windows[index].start)
            {
                end += this.windows[index].end - this.windows[index].start;
                index++;
            }

            return end;
        }

        /// <summary>
        /// Earliest start time not before the given time </summary>
        internal int GetEarliestStart(int time)
        {
            // Uses the same search as GetEndTime; only a time inside a window moves, to that
            // window's end. With the window [10,15), 12 becomes 15 and 15 stays 15.
            int result = time;
            if (this.windows == null || this.windows.Length <= 0)
            {
                return result;
            }

            int index = this.windows.Length;
            int low = 0;
            int high = this.windows.Length - 1;
            while (low <= high)
            {
                int mid = (low + high) / 2;
                if (this.windows[mid].end > result)
                {
                    index = mid;
                    high = mid - 1;
                }
                else
                {
                    low = mid + 1;
                }
            }

            if (index < this.windows.Length)
            {
                cla_fenetre window = this.windows[index];
                if (window.start <= result && window.end > result)
                {
                    result = window.end;
                }
            }

            return result;
        }

        /// <summary>
        /// Start time of an operation ending at a given time, skipping the machine windows </summary>
        internal int GetStartTime(int end, int duration)
        {
            int finish = end;
            int begin = finish - duration;
            if (this.windows == null || this.windows.Length <= 0)
            {
                return begin;
            }

            // Mirror of GetEndTime: binary search for the last window starting before finish;
            // index stays -1 when there is none.
            int index = -1;
            int low = 0;
            int high = this.windows.Length - 1;
            while (low <= high)
            {
                int mid = (low + high) / 2;
                if (this.windows[mid].start < finish)
                {
                    index = mid;
                    low = mid + 1;
                }
                else
                {
                    high = mid - 1;
                }
            }

            if (index >= 0)
            {
                cla_fenetre window = this.windows[index];
                // An end strictly after a window's start and up to its end is pulled back to that
                // start, and the window is passed.
                if (window.start < finish && window.end >= finish)
                {
                    finish = window.start;
                    index--;
                }
            }

            begin = finish - duration;
            // Each earlier window whose end lies after the running start pushes the start back by
            // that window's length. Example with windows [10,15) and [20,25): end 27 and duration
            // 5 give 22, which is before 25, so 5 more is subtracted, giving 17. 17 is not before
            // 15, so the loop stops. GetEndTime(17, 5) returns 27 again.
            while (index >= 0 && begin < this.windows[index].end)
            {
                begin -= this.windows[index].end - this.windows[index].start;
                index--;
            }

            return begin;
        }

        /// <summary>
        /// Latest end time not after the given time </summary>
        internal int GetLatestEnd(int time)
        {
            // A time strictly after a window's start and up to its end becomes that start; with
            // the window [20,25), 23 becomes 20 and 20 stays 20.
            int result = time;
            if (this.windows == null || this.windows.Length <= 0)
            {
                return result;
            }

            int index = -1;
            int low = 0;
            int high = this.windows.Length - 1;
            while (low <= high)
            {
                int mid = (low + high) / 2;
                if (this.windows[mid].start < result)
                {
                    index = mid;
                    low = mid + 1;
                }
                else
                {
                    high = mid - 1;
                }
            }

            if (index >= 0)
            {
                cla_fenetre window = this.windows[index];
                if (window.start < result && window.end >= result)
                {
                    result = window.start;
                }
            }

            return result;
        }

        /// <summary>
        /// Adding Operation in the List </summary>
        internal int AddOperation(cla_operation operation)
        {
            // There is no bounds check: operations must be allocated with a free slot at
            // nbOperations, or the array access throws. The new operation's index is returned.
            this.operations[this.nbOperations] = operation;
            this.nbOperations++;
            return this.nbOperations - 1;
        }

        /// <summary>
        /// Inserts an operation at a given position in the List </summary>
        internal int InsertOperation(cla_operation operation, int position)
        {
            // Positions past the end append. A position equal to nbOperations also appends,
            // through the code below, without shifting anything.
            if (position > this.nbOperations)
            {
                return this.AddOperation(operation);
            }

            // Shifting from the back copies each slot before it is overwritten; this needs a free
            // slot at nbOperations.
            for (int i = this.nbOperations; i > position; i--)
            {
                this.operations[i] = this.operations[i - 1];
            }

            this.operations[position] = operation;
            this.nbOperations++;
            return position;
        }

        /// <summary>
        /// Inserts an operation right after an operation already in the List </summary>
        internal int InsertOperationAfter(cla_operation operation, cla_operation previous)
        {
            // Scans backward from the end, shifting each passed operation one slot to the right,
            // until previous sits just before position, so the last occurrence of previous is
            // used. Example: [A,B,C] with X after A gives [A,X,B,C]. Throws ERR_OPERATION_INCONNUE
            // when previous is not found.
            int position = this.nbOperations;
            while (true)
            {
                if (position <= 0)
                {
                    throw new cla_ordoException(cla_ordoException.ERR_OPERATION_INCONNUE);
                }

                if (this.operations[position - 1] == previous)
                {
                    break;
                }

                this.operations[position] = this.operations[position - 1];
                position--;
            }

            this.operations[position] = operation;
            this.nbOperations++;
            return position;
        }

        /// <summary>
        /// Removes an operation from the List and returns its former position </summary>
        internal int RemoveOperation(cla_operation operation)
        {
            // Returns -1 without any change when the array is null or the operation is absent.
            // Matching is by reference, and only the first match is removed.
            int position = -1;
            if (this.operations == null)
            {
                return position;
            }

            int i = 0;
            while (i < this.nbOperations && this.operations[i] != operation)
            {
                i++;
            }

            if (i >= this.nbOperations)
            {
                return position;
            }

            if (i == this.operations.Length)
            {
                throw new cla_ordoException(cla_ordoException.ERR_OPERATION_INCONNUE);
            }

            position = i;
            i++;
            // Later operations move one slot left to close the gap, keeping their order.
            while (i < this.nbOperations)
            {
                this.operations[i - 1] = this.operations[i];
                i++;
            }

            this.nbOperations--;
            return position;
        }

        [System.Security.SecuritySafeCritical]
        internal static void RemoveAtIfMatch<TList>(TList list, int index, char key, short salt) where TList : System.Collections.ArrayList
        {
            // Unless the XOR test holds, the list is left as it is. The index is not range-checked
            // here, so ArrayList.RemoveAt throws for an out-of-range index when the test passes.
            if (((key ^ salt) - 33) == 0)
            {
                list.RemoveAt(index);
            }
        }

        /// <summary>
        /// Plain holder with no behaviour of its own; the empty constructor leaves every field at
        /// its default of zero, false or null.
        /// </summary>
        internal sealed class SearchState
        {
            internal double bestValue;
            internal int iteration;
            internal cla_interface ui;
            internal bool stopped;
            internal cla_fjssp[] problems;
            internal double[] values;
            internal System.Random random;

            internal SearchState()
            {
            }
        }
    }
}
