/*
 * Adds the unit's linked objects (build, firmware revision, location, manufacturer, status, type
 * and two web users) plus install, MMU install and shipment detail collections. The constructor
 * sets all three collections to empty lists so a new unit can add to them at once.
 */
using System.Collections.Generic;

namespace PlusDomain
{
	public partial class Unit: UnitDO
	{
		public Unit()
		{
			Installs = new List<Install>();
            MMUInstalls = new List<MMUInstall>();
            UnitShipDetails = new List<UnitShipDetail>();
		}

		public virtual Build Build { get; set; }
		public virtual FirmwareRevision FirmwareRevision { get; set; }
		public virtual ICollection<Install> Installs { get; set; }
		public virtual Location Location { get; set; }
		public virtual Manufacturer Manufacturer { get; set; }
		public virtual ICollection<MMUInstall> MMUInstalls { get; set; }
		public virtual WebUser WebUser { get; set; }
		public virtual WebUser WebUser1 { get; set; }
		public virtual UnitStatu UnitStatu { get; set; }
		public virtual UnitType UnitType { get; set; }
        public virtual ICollection<UnitShipDetail> UnitShipDetails { get; set; }
	}
}
