/*
 * Flat row pairing a PlusMUnitID with a Plus2UnitID; it declares no separate key.
 */
using System;

namespace PlusDomain.Manu
{
	[Serializable]
	public partial class UnitXREFDO
	{
		public int PlusMUnitID { get; set; }
		public int Plus2UnitID { get; set; }
	}
}
