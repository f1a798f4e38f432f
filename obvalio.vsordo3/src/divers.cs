/*
 * Wrappers over Math.Max and Math.Min give short names for int and double bounds.
 */
using System;

namespace obvalio.vsordo3
{
    /// <summary>
    /// Fonctions mathematiques communes aux algorithmes (bornes, dates, criteres).
    /// </summary>
    internal static class divers
    {
        #region Maximum et minimum

        internal static int max(int p_a, int p_b)
        {
            return Math.Max(p_a, p_b);
        }

        /// <summary>
        /// If either argument is NaN, Math.Max returns NaN instead of the other value.
        /// </summary>
        internal static double max(double p_a, double p_b)
        {
            return Math.Max(p_a, p_b);
        }

        /// <summary>
        /// With no int overload, int arguments widen to double and a double comes back.
        /// </summary>
        internal static double min(double p_a, double p_b)
        {
            return Math.Min(p_a, p_b);
        }

        #endregion
    }
}
