/*
 * Declares an audit row for a region cross-reference. It holds the cross-reference and region ids,
 * optional location and client, audit columns, the audit time, and SystemUser and PCName strings.
 * Only the three int ids are non-nullable.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class RegionXREFAuditDO
    {
        public int RegionXREFAuditID { get; set; }

        public int RegionXREFID { get; set; }

        public int RegionID { get; set; }

        public int? LocationID { get; set; }

        public long? ClientID { get; set; }

        public int? AddBy { get; set; }

        public DateTime? AddDT { get; set; }

        public int? ModBy { get; set; }

        public DateTime? ModDT { get; set; }

        public DateTime? AuditDt { get; set; }

        public string SystemUser { get; set; }

        public string PCName { get; set; }
    }

    public class RegionXREFAudit : RegionXREFAuditDO
    {
    }
}
