/*
 * Carries a scheduling error as an exception: a negative code from the constants below, a text
 * chosen from that code, and fields for the operation and machine involved.
 */
using System;

namespace obvalio.vsordo3
{
    public class cla_ordoException:Exception
    {
        /// <summary>
        /// Codes run from -1 to -9; 0, which the parameterless constructor sets, matches none of
        /// them.
        /// </summary>
        public const int ERR_MACHINE_INCONNUE = -1;
        public const int ERR_OPERATION_INCONNUE = -2;
        public const int ERR_DEPASSEMENT_DE_CAPACITE = -3;
        public const int ERR_ELEMENT_DEJA_REFERENCE = -4;
        public const int ERR_MACHINE_DEJA_REFERENCE = -5;
        public const int ERR_ELEMENT_INCONNU = -6;
        public const int ERR_INFAISABILITE_DETECTEE = -7;
        public const int ERR_CYCLE = -8;
        public const int ERR_CRITIQUE_COHERENCE_ALGO = -9;

        public int code;
        public String description;
        public int code_ope;

        public String code_machine;

        /// <summary>
        /// Leaves description null, unlike the coded constructor.
        /// </summary>
        public cla_ordoException()
        {
            code = 0;
            code_ope = 0;
            code_machine = String.Empty;
        }
        /// <summary>
        /// Sets only code and description, so code_ope stays 0 and code_machine stays null. No
        /// message is passed to the base Exception, so the text is only in description.
        /// </summary>
        public cla_ordoException(int p_code)
        {
            code = p_code;
            switch (code)
            {
                case ERR_MACHINE_INCONNUE :
                    description = "Unknown machine : ";
                    break;
                case ERR_OPERATION_INCONNUE :
                    description = "Unknown operation";
                    break;
                case ERR_DEPASSEMENT_DE_CAPACITE :
                    description = "Insufficient !!! ";
                    break;
                case ERR_ELEMENT_DEJA_REFERENCE :
                    description = "Duplicate Master Data with Ext. Reference : ";
                    break;
                case ERR_MACHINE_DEJA_REFERENCE:
                    description = "Machine référencée : ";
                    break;
                case ERR_ELEMENT_INCONNU:
                    description = "Unknown Master Data : ";
                    break;
                case ERR_INFAISABILITE_DETECTEE:
                    description = "Inifeasible Solution";
                    break;
                case ERR_CYCLE:
                    description = "Planning !!! ";
                    break;
                // Reached by ERR_CRITIQUE_COHERENCE_ALGO (-9) and by any unlisted code, for
                // example 5 or 0.
                default:
                    description = "Data Consistency";
                    break;
            }
        }
    }
}
