/*
 * Plain container of three internal integer fields, each zero until assigned.
 */
namespace obvalio.vsordo3
{
    public class cla_fenetre
    {
        internal int start;
        internal int end;
        internal int valeur3;
    }
}
