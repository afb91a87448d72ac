/*
 * Flat shipment line tying one unit to a shipment with a non-nullable RepairReasonID.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class UnitShipDetailDO
	{
		public int UnitShipDetailID { get; set; }
		public int UnitShipID { get; set; }
		public int UnitID { get; set; }
		public int RepairReasonID { get; set; }
	}
}
