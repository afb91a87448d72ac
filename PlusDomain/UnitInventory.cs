/*
 * Adds navigable Location and WebUser objects to an inventory row.
 */
namespace PlusDomain
{
	public partial class UnitInventory: UnitInventoryDO
	{
		public virtual Location Location { get; set; }
		public virtual WebUser WebUser { get; set; }
	}
}
