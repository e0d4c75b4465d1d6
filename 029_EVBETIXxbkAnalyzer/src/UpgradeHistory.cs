/*
 * Records one upgrade as from and to version strings and an optional time, all starting null.
 */
using System;

namespace EVBETIX_xbk_Analyzer
{
    public class UpgradeHistory
    {
        public string FromVersion;
        public string ToVersion;
        public DateTime? TimeOfUpgrade;

        public UpgradeHistory()
        {
            FromVersion = null;
            ToVersion = null;
            TimeOfUpgrade = null;
        }
    }
}
