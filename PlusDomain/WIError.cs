/*
 * A serializable record tying one error code to a WIReportID, with a corrected flag; the subclass
 * adds overridable error code and report object references.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class WIErrorDO
    {
        public int WIErrorID { get; set; }
        public int WIReportID { get; set; }
        public string WIErrorCode { get; set; }
        public bool Corrected { get; set; }
    }

    public class WIError : WIErrorDO
    {
        public virtual WIErrorCode WIErrorCode1 { get; set; }
        public virtual WIReport WIReport { get; set; }
    }
}
