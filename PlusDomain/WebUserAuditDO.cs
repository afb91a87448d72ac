/*
 * Holds one audit snapshot of a web user record, with account, contact, permission and
 * notification fields. These are followed by the audit time, system user and machine name of the
 * snapshot itself. No subclass or navigation property is declared for it, so it works as a flat
 * record.
 */
using System;

namespace PlusDomain
{
    /// <summary>
    /// WebUserAudit Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class WebUserAuditDO
    {
        public int WebUserAuditID { get; set; }
        public int WebUserID { get; set; }
        public string UserName { get; set; }
        /// <summary>
        /// Held as a plain string, and this class neither hashes nor masks it.
        /// </summary>
        public string Password { get; set; }
        public bool Active { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string County { get; set; }
        public string EmailAddress { get; set; }
        public string Phone { get; set; }
        public string Fax { get; set; }
        public int WebUserTypeID { get; set; }
        /// <summary>
        /// A nullable short, so a snapshot can hold no attempt count at all, which is distinct from
        /// zero.
        /// </summary>
        public Nullable<short> InvalidAttempts { get; set; }
        public bool Locked { get; set; }
        public Nullable<System.DateTime> PasswordChangeDT { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDT { get; set; }
        public Nullable<int> CreationLocationID { get; set; }
        public string Country { get; set; }
        public string Comment { get; set; }
        public Nullable<int> LastLocationID { get; set; }
        /// <summary>
        /// The Allow and Send flags from here down are nullable bools, so each has three states:
        /// true, false and not set.
        /// </summary>
        public Nullable<bool> MustChangePW { get; set; }
        public Nullable<bool> AllowIndirectEmail { get; set; }
        public Nullable<bool> AllowEmail { get; set; }
        public Nullable<int> TechNumber { get; set; }
        public string CellPhone { get; set; }
        public Nullable<int> MobileCarrierID { get; set; }
        public Nullable<bool> SendSystemMessages { get; set; }
        public Nullable<bool> SendEventLogReports { get; set; }
        public Nullable<bool> SendScheduledReports { get; set; }
        public Nullable<bool> SendAppointmentReports { get; set; }
        public Nullable<bool> SendWirelessEventReports { get; set; }
        public Nullable<bool> SendMissedAppointmentReports { get; set; }
        public Nullable<System.DateTime> LastAccessDT { get; set; }
        public string LastPublicIP { get; set; }

        /// <summary>
        /// AuditDt, SystemUser and PCName describe the audit event rather than the user, and any of
        /// them may be empty.
        /// </summary>
        public Nullable<System.DateTime> AuditDt { get; set; }
        public string SystemUser { get; set; }
        public string PCName { get; set; }
        public Nullable<int> BrandId { get; set; }

        public string StateTechID { get; set; }
    }
}
