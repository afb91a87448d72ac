/*
 * A location's ID, name and its three time zone fields, which match those of cLocationDR.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cLocationLocalRepositoryDR
    {
        public int LocationID { get; set; }
        public string LocationName { get; set; }
        public int TimeZoneAdjust { get; set; }
        public int TimeZoneAdjustMinutes { get; set; }
        public bool DaylightSavingsTime { get; set; }
    }
}
