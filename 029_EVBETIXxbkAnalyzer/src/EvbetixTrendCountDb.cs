/*
 * Counters for trend categories, one public long per field, all starting at zero.
 */
namespace EVBETIX_xbk_Analyzer
{
    public class EvbetixTrendCountDb
    {
        public long TLog;
        public long TLogSignalTriggered;
        public long TLogChangeOfValue;
        public long TLogMeter;
        public long ManualTLog;
        public long ETLog;
        public long BACnet;
        public long BACnetInterval;
        public long BACnetCOV;

        /// <summary>
        /// Zeroing here repeats the default for long fields, so a new instance reads as no trends
        /// counted.
        /// </summary>
        public EvbetixTrendCountDb()
        {
            TLog = 0;
            TLogSignalTriggered = 0;
            TLogChangeOfValue = 0;
            TLogMeter = 0;
            ManualTLog = 0;
            ETLog = 0;
            BACnet = 0;
            BACnetInterval = 0;
            BACnetCOV = 0;
        }
    }
}
