/*
 * Flat record of one unit status change, holding the old and new status IDs, an optional change
 * time, and add and modify stamps.
 */
using System;

namespace PlusDomain.Manu
{
	[Serializable]
	public partial class UnitStatusHistoryDO
	{
		public int UnitStatusHistoryID { get; set; }
		public int UnitID { get; set; }
		public int OldUnitStatusID { get; set; }
		public int NewUnitStatusID { get; set; }
		public int AddBy { get; set; }
		public System.DateTime AddDT { get; set; }
		public int ModBy { get; set; }
		public System.DateTime ModDT { get; set; }
		public DateTime? UnitStatusHistoryDT { get; set; }
	}
}
