/*
 * Serializable record of one entry for a client, with who added it and when; RemBy and RemDT are
 * nullable, unlike the add fields, and CAInterlockCup adds nothing to it.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class CAInterlockCupDO
    {
        public int CAInterlockCupID { get; set; }
        public long ClientID { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int? RemBy { get; set; }
        public DateTime? RemDT { get; set; }
    }

    public class CAInterlockCup : CAInterlockCupDO
    {
    }
}
