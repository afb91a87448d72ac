/*
 * Flat unit type record: key, device code, and non-nullable camera and GPS flags that default to
 * false.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class MOUnitTypeDO
	{
        public int UnitTypeID { get; set; }
        public string MODeviceCode { get; set; }
        public bool Camera { get; set; }
        public bool GPS { get; set; }
	}
}
