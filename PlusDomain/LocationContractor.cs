/*
 * Adds a navigable Location to the location-contractor link record.
 */
namespace PlusDomain
{
	public partial class LocationContractor: LocationContractorDO
	{
		public virtual Location Location { get; set; }
	}
}
