/*
 * Holds a property value in text, real and integer form alongside a count, all starting at empty
 * or zero.
 */
namespace EVBETIX_xbk_Analyzer
{
    public class EvbetixPropertyCountDb
    {
        public string PropertyString;
        public double PropertyReal;
        public long PropertyInt;
        public long Count;

        public EvbetixPropertyCountDb()
        {
            PropertyString = "";
            PropertyReal = 0;
            PropertyInt = 0;
            Count = 0;
        }
    }
}
