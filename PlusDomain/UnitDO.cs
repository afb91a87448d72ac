/*
 * Flat, serializable unit record: location, status and type IDs; manufacture, calibration,
 * warranty and shipping dates; serial numbers; ownership, recall and repair flags; and firmware,
 * manufacturer and build links. AddDT and ModDT are non-nullable, while AddBy and ModBy are
 * nullable.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class UnitDO
	{
		public int UnitID { get; set; }
		public int LocationID { get; set; }
		public int UnitStatusID { get; set; }
		public int? UnitTypeID { get; set; }
		public DateTime? ManufDate { get; set; }
		public DateTime? CalDate { get; set; }
		public string Serial { get; set; }
		public bool? Own { get; set; }
		public DateTime? StatusDT { get; set; }
		public int? AddBy { get; set; }
		public DateTime AddDT { get; set; }
		public int? ModBy { get; set; }
		public DateTime ModDT { get; set; }
		public string Comment { get; set; }
		public int? OldUnitID { get; set; }
		/// <summary>
		/// Optional link to another unit numbering; UnitXREFDO pairs a PlusMUnitID with a
		/// Plus2UnitID.
		/// </summary>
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
}
