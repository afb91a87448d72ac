/*
 * Adds a malfunction collection to the unit type fields; the constructor creates it as an empty
 * list.
 */
using System.Collections.Generic;

namespace PlusDomain
{
	public partial class MOUnitType: MOUnitTypeDO
	{
		public MOUnitType()
		{
			MOMalfunctions = new List<MOMalfunction>();
		}

		public virtual ICollection<MOMalfunction> MOMalfunctions { get; set; }
	}
}
