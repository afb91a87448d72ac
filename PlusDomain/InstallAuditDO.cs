/*
 * Holds one audit row of install data, with the audit time, system user and machine name stored
 * beside the install, unit and vehicle values. Every property except InstallAuditID is nullable,
 * so a row can carry partial data. InstallAudit adds nothing to InstallAuditDO.
 */
using System;

namespace PlusDomain
{
    /// <summary>
    /// InstallAudit Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class InstallAuditDO
    {
        public int InstallAuditID { get; set; }
        public Nullable<int> InstallID { get; set; }
        public Nullable<int> UnitID { get; set; }
        public Nullable<long> VehicleID { get; set; }
        public Nullable<System.DateTime> InstDate { get; set; }
        public Nullable<System.DateTime> RemDate { get; set; }
        public Nullable<System.DateTime> NextSvcDT { get; set; }
        public Nullable<int> AddBy { get; set; }
        public Nullable<System.DateTime> AddDT { get; set; }
        public Nullable<int> ModBy { get; set; }
        public Nullable<System.DateTime> ModDT { get; set; }
        public Nullable<int> InstallTypeID { get; set; }
        public Nullable<System.DateTime> AuditDt { get; set; }
        public string SystemUser { get; set; }
        public string PCName { get; set; }
    }

    /// <summary>
    /// InstallAudit Domain Object, used for data entry.
    /// </summary>
    public class InstallAudit : InstallAuditDO
    {
    }
}
