/*
 * Records one compliance audit entry for a vehicle. It pairs the vehicle's ID, VIN and account
 * with its last check-in date and with audit stamps such as the system user and PC name. The
 * entity class adds nothing to the record.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    [Serializable]
    public class COServicingComplianceAuditDO
    {
        #region Public Properties
        public int COServicingComplianceAuditId { get; set; }
        /// <summary>
        /// Every field except the audit ID is nullable or a string, so any of them may be absent.
        /// </summary>
        public long? VehicleID { get; set; }
        public string AccountID { get; set; }
        public DateTime? LastCheckInDate { get; set; }
        public DateTime? AddDate { get; set; }
        public DateTime? AuditDt { get; set; }
        public string SystemUser { get; set; }
        public string PCName { get; set; }
        public int? AddBy { get; set; }
        public DateTime? ModDate { get; set; }
        public int? ModBy { get; set; }
        public string VIN { get; set; }
        #endregion
    }
    public partial class COServicingComplianceAudit : COServicingComplianceAuditDO
    {
    }
}
