/*
 * Adds location and web user collections to the carrier fields; the constructor sets both to empty
 * lists so they start non-null.
 */
using System.Collections.Generic;

namespace PlusDomain
{
	public partial class MobileCarrier: MobileCarrierDO
	{
		public MobileCarrier()
		{
			Locations = new List<Location>();
			WebUsers = new List<WebUser>();
		}

		public virtual ICollection<Location> Locations { get; set; }
		public virtual ICollection<WebUser> WebUsers { get; set; }
	}
}
