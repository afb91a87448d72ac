/*
 * Flat carrier record: key, description and a domain string.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class MobileCarrierDO
	{
		public int MobileCarrierID { get; set; }
		public string Description { get; set; }
		public string Domain { get; set; }
	}
}
