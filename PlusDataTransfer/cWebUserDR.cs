/*
 * Holds one web user's record: login and account-state fields, name, address and contact strings,
 * per-report sending flags and the add and modify audit fields. It is a plain serializable
 * property bag; nothing here checks the values or links them, for example InvalidAttempts against
 * Locked.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cWebUserDR
    {
        public int WebUserID { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string ZipExtra { get; set; }
        public string County { get; set; }
        public string Country { get; set; }
        public string EmailAddress { get; set; }
        public string Phone { get; set; }
        public string CellPhone { get; set; }
        public string Fax { get; set; }
        /// <summary>
        /// The ID fields are ints, so an unset one reads 0, which cannot be told apart from a
        /// stored 0.
        /// </summary>
        public int MobileCarrierID { get; set; }
        public int WebUserTypeID { get; set; }
        public bool Active { get; set; }
        public bool Locked { get; set; }
        public int InvalidAttempts { get; set; }
        public bool MustChangePW { get; set; }
        /// <summary>
        /// PasswordChangeDT, LastAccessDT, AddDT and ModDT are non-nullable DateTime, so an unset
        /// one holds DateTime.MinValue rather than null.
        /// </summary>
        public DateTime PasswordChangeDT { get; set; }
        public DateTime LastAccessDT { get; set; }
        public int LastLocationID { get; set; }
        public int CreationLocationID { get; set; }
        public string LastPublicIP { get; set; }
        public string DefaultPage { get; set; }
        public string TechNumber { get; set; }
        public string StateTechID { get; set; }
        public int BrandId { get; set; }
        public string Comment { get; set; }
        public bool AllowEmail { get; set; }
        public bool AllowIndirectEmail { get; set; }
        public bool SendAppointmentReports { get; set; }
        public bool SendEventLogReports { get; set; }
        public bool SendMissedAppointmentReports { get; set; }
        public bool SendScheduledReports { get; set; }
        public bool SendSystemMessages { get; set; }
        public bool SendWirelessEventReports { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }
}
