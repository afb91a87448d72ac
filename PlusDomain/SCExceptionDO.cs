/*
 * Declares an exception row tied to SCReportID. It holds code, message, reason and full exception
 * text, a Corrected flag and the time added, plus an SCReport link.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class SCExceptionDO
    {
        public int SCExceptionID { get; set; }

        public int SCReportID { get; set; }

        public string Code { get; set; }

        public string Message { get; set; }

        public string Reason { get; set; }

        public string FullException { get; set; }

        public bool Corrected { get; set; }

        public DateTime AddDT { get; set; }
    }

    public class SCException : SCExceptionDO
    {
        // Referenced Tables
        public virtual SCReport SCReport { get; set; }
    }
}
