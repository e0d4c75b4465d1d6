/*
 * Trend check result that starts as passing, with both flags true and an empty message.
 */
namespace EVBETIX_xbk_Analyzer
{
    public class TrendCheckReport
    {
        public bool CountOk;
        public bool WriteLimitOk;
        public string Message;

        public TrendCheckReport()
        {
            CountOk = true;
            WriteLimitOk = true;
            Message = "";
        }
    }
}
