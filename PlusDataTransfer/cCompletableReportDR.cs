/*
 * A client report file with signature and completion flags and dates for the client and for a
 * technician, a portal flag and an overall completed date.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cCompletableReportDR
    {
        public int ReportID { get; set; }
        public long ClientID { get; set; }
        public string FilePath { get; set; }
        public bool ClientSignature { get; set; }
        public bool ClientCompleted { get; set; }
        public DateTime ClientCompletedDate { get; set; }
        public bool TechSignature { get; set; }
        public bool TechCompleted { get; set; }
        public DateTime TechCompletedDate { get; set; }
        public int TechID { get; set; }
        public bool ShowInPortal { get; set; }
        /// <summary>
        /// Nullable, unlike the per-side dates, which read as DateTime.MinValue when never set.
        /// </summary>
        public DateTime? CompletedDate { get; set; }
    }
}
