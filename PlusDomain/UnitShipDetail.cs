/*
 * Adds navigable RepairReason, Unit and UnitShip objects to a shipment line.
 */
namespace PlusDomain
{
	public partial class UnitShipDetail: UnitShipDetailDO
	{
		public virtual RepairReason RepairReason { get; set; }
		public virtual Unit Unit { get; set; }
		public virtual UnitShip UnitShip { get; set; }
	}
}
