/*
 * Declares an audit row for a unit. Only UnitAuditID, AuditDT and UnitID are non-nullable values.
 * Every other column may be null, so readers must handle null in any of them. That covers location
 * and status ids, serial fields, ownership, warranty and shipment dates, and firmware,
 * manufacturer and build ids. The columns overlap UnitBackupDO's, but the audit user ids here are
 * int? where UnitBackupDO uses decimal. The entity adds nothing.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class UnitAuditDO
    {
        public int UnitAuditID { get; set; }

        public DateTime AuditDT { get; set; }

        public string AuditInfo { get; set; }

        public int UnitID { get; set; }

        public int? LocationID { get; set; }

        public int? UnitStatusID { get; set; }

        public int? UnitTypeID { get; set; }

        public DateTime? ManufDate { get; set; }

        public DateTime? CalDate { get; set; }

        public string Serial { get; set; }

        public bool? Own { get; set; }

        public DateTime? StatusDT { get; set; }

        public int? AddBy { get; set; }

        public DateTime? AddDT { get; set; }

        public int? ModBy { get; set; }

        public DateTime? ModDT { get; set; }

        public string Comment { get; set; }

        public int? OldUnitID { get; set; }

        public int? PlusMUnitID { get; set; }

        public bool? Recall { get; set; }

        public int? OwnStatusID { get; set; }

        public DateTime? WarrantyDate { get; set; }

        public DateTime? FirstShipDT { get; set; }

        public bool? Repaired { get; set; }

        public DateTime? FirstShipProviderDT { get; set; }

        public int? SensorTypeID { get; set; }

        public string DigitalSN { get; set; }

        public string AnalogSN { get; set; }

        public string RelaySN { get; set; }

        public int? FirmwareRevisionID { get; set; }

        public int? ManufacturerID { get; set; }

        public int? BuildID { get; set; }
    }

    public class UnitAudit : UnitAuditDO
    {

    }
}
