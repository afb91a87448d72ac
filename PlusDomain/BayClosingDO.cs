/*
 * Serializable record tying one bay to a closing window running from StartDT to EndDT.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class BayClosingDO
    {
        public int BayClosingID { get; set; }
        public int BayID { get; set; }
        public DateTime StartDT { get; set; }
        public DateTime EndDT { get; set; }
    }
}
