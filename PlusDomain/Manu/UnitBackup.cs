/*
 * Declares a flat unit record with no navigation properties. It holds location, status, asset type
 * and OwnStatusID ids, the Serial plus DigitalSN, AnalogSN and RelaySN fields, shipment, warranty
 * and status dates, and audit columns. As in KitDetail, AddBy and ModBy are decimals rather than
 * ints. The entity adds nothing.
 */
using System;

namespace PlusDomain.Manu
{
    [Serializable]
    public class UnitBackupDO
    {
        public int UnitID { get; set; }

        public int LocationID { get; set; }

        public int UnitStatusID { get; set; }

        public int AssetTypeID { get; set; }

        public int OwnStatusID { get; set; }

        public string Serial { get; set; }

        public DateTime? WarrantyDate { get; set; }

        public DateTime? FirstShipDT { get; set; }

        public bool? Repaired { get; set; }

        public DateTime? StatusDT { get; set; }

        public DateTime? FirstShipProviderDT { get; set; }

        public decimal AddBy { get; set; }

        public DateTime AddDT { get; set; }

        public decimal ModBy { get; set; }

        public DateTime ModDT { get; set; }

        public int? SensorTypeID { get; set; }

        public string DigitalSN { get; set; }

        public string AnalogSN { get; set; }

        public string RelaySN { get; set; }
    }

    public class UnitBackup : UnitBackupDO
    {

    }
}
