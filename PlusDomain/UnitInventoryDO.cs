/*
 * Flat inventory row naming a unit serial at a location, with a Processed flag that defaults to
 * false.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class UnitInventoryDO
	{
		public int UnitInventoryId { get; set; }
		public int LocationId { get; set; }
		public string LocationName { get; set; }
		public string UnitSerial { get; set; }
		public bool Processed { get; set; }
		public int? AddBy { get; set; }
	}
}
