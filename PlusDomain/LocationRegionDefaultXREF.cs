/*
 * Adds navigable Location and Region objects to the cross-reference fields.
 */
namespace PlusDomain
{
	public partial class LocationRegionDefaultXREF: LocationRegionDefaultXREFDO
	{
		public virtual Location Location { get; set; }
		public virtual Region Region { get; set; }
	}
}
