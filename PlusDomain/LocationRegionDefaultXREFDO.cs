/*
 * Flat cross-reference row pairing one location ID with one region ID under its own key.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class LocationRegionDefaultXREFDO
	{
		public int LocationRegionDefaultXREFID { get; set; }
		public int LocationID { get; set; }
		public int RegionID { get; set; }
	}
}
