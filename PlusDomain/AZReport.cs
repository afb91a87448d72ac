/*
 * Holds one generated report record with client identity, install and removal dates, violation
 * data and return status, plus a subclass that adds navigation links to the return code and the
 * event log.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class AZReportDO
    {
        /// <summary>
        /// Key of the record. It is a plain int, unlike the nullable links that follow.
        /// </summary>
        public int AZReportID { get; set; }
        public int? EventLogID { get; set; }
        public long? ClientID { get; set; }
        public DateTime? SendDT { get; set; }
        public string RptFile { get; set; }
        public string AZInstallerCode { get; set; }
        public string AZReportCode { get; set; }
        public string LastName { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public DateTime? DOB { get; set; }
        public string DLNum { get; set; }
        public DateTime? InstallDate { get; set; }
        public DateTime? MVDUninstallDate { get; set; }
        public DateTime? RemovalDate { get; set; }
        public DateTime? ServiceDT { get; set; }
        public string NonComplianceCode { get; set; }
        public int? BACViolationCount { get; set; }
        /// <summary>
        /// Nullable, so it stays empty until a return code is recorded.
        /// </summary>
        public short? AZReturnCodeID { get; set; }
        public DateTime? ReturnDT { get; set; }
        public string ReturnFile { get; set; }
        /// <summary>
        /// Nullable int that holds another report's ID when this one was sent again.
        /// </summary>
        public int? ResentAs { get; set; }
        public bool Hide { get; set; }
        public bool Approved { get; set; }
        public string RptText { get; set; }
        public int? ReportType { get; set; }
        public bool Processed { get; set; }
        public bool Hold { get; set; }
        public DateTime? AddDT { get; set; }
        /// <summary>
        /// Three fixed slots for violation dates rather than a collection, so a fourth date has no
        /// place here.
        /// </summary>
        public DateTime? BracViolationDate1 { get; set; }
        public DateTime? BracViolationDate2 { get; set; }
        public DateTime? BracViolationDate3 { get; set; }
        public DateTime? TamperingDate { get; set; }
    }

    /// <summary>
    /// Adds the related return code and event log as virtual properties, which a subclass can
    /// override.
    /// </summary>
    public class AZReport : AZReportDO
    {
        public virtual AZReturnCode AZReturnCode { get; set; }
        public virtual EventLog EventLog { get; set; }
    }
}
