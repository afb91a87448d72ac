/*
 * Flat record with a name, a description and an optional ServiceID link.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class QSServiceDO
	{
		public int QSServiceID { get; set; }
		public string Name { get; set; }
		public string Description { get; set; }
		public int? ServiceID { get; set; }
	}
}
