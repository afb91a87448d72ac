/*
 * Flat row joining a client's name with one vehicle's year, make, model and colour, plus location,
 * jurisdiction and option settings. ClientID and VehicleID are both non-nullable, so each row
 * holds exactly one client and one vehicle.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class uvw_VehicleClientDO
	{
		public long ClientID { get; set; }
		public string FirstName { get; set; }
		public string MidName { get; set; }
		public string LastName { get; set; }
		public long VehicleID { get; set; }
		public int LocationID { get; set; }
		public int JurisdictionID { get; set; }
		public int? OptionSettingID { get; set; }
		public int? Engine_Run { get; set; }
		public int? MinTachFreq { get; set; }
		public int? VehYear { get; set; }
		public string Color { get; set; }
		public string VehicleMake { get; set; }
		public string Model { get; set; }
	}
}
