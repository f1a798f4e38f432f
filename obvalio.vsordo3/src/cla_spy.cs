/*
 * Accumulates elapsed time over repeated start/stop_add intervals, keeping running totals in
 * milliseconds and in DateTime ticks, plus a count of completed intervals. Each stop_add measures
 * from the most recent start, so calls must alternate start then stop_add.
 */
using System;

namespace obvalio.vsordo3
{
    public class cla_spy
    {
        private double sommeReel;
        public System.String nom;
        private spy_data data = new spy_data();

        public cla_spy()
        {
            sommeReel = 0;
            this.data.nbLancement = 0;
        }

        public cla_spy(System.String p_nom)
        {
            sommeReel = 0;
            this.data.nbLancement = 0;
            nom = p_nom;
        }

        public void start()
        {
            data.debut = System.DateTime.Now;
            // This reads a second DateTime.Now, so the tick total and the millisecond total can
            // differ slightly.
            data.debutTicks = System.DateTime.Now.Ticks;
        }

        public void stop_add()
        {
            data.fin = System.DateTime.Now;
            data.finTicks = System.DateTime.Now.Ticks;
            System.TimeSpan t = data.fin - data.debut;
            // Ticks are 100 ns units, so a 2 ms interval adds 2.0 here and about 20000 to
            // sommeTicks below.
            sommeReel += t.TotalMilliseconds;
            data.sommeTicks += data.finTicks - data.debutTicks;
            ++data.nbLancement;
        }

        public double getSommea()
        {
            return sommeReel;
        }

        public long getSomme()
        {
            return data.sommeTicks;
        }

        public int getNbLancement()
        {
            return data.nbLancement;
        }

        /// <summary>
        /// Builds a tab-separated line of the name, interval count, total ticks and total
        /// milliseconds.
        /// </summary>
        public System.String toString()
        {
            return nom + "\t"
                       + data.nbLancement + "\t"
                       + data.sommeTicks
                       + "\t"
                       + sommeReel;
        }

        internal sealed class spy_data
        {
            internal System.DateTime debut;
            internal System.DateTime fin;
            internal long debutTicks;
            internal long finTicks;
            internal long sommeTicks;
            internal int nbLancement;
        }
    }
}
