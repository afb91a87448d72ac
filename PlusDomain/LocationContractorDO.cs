/*
 * Flat link record holding its own key and one location's ID.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class LocationContractorDO
	{
		public int LocationContractorID { get; set; }
		public int LocationID { get; set; }
	}
}
