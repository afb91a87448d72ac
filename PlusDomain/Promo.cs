/*
 * Adds jurisdiction, language and location objects and a lead collection to the promo fields; the
 * constructor starts Leads as an empty list.
 */
using System.Collections.Generic;

namespace PlusDomain
{
	public partial class Promo: PromoDO
	{
		public Promo()
		{
			Leads = new List<Lead>();
		}

		public virtual Jurisdiction Jurisdiction { get; set; }
		public virtual Language Language { get; set; }
		public virtual ICollection<Lead> Leads { get; set; }
		public virtual Location Location { get; set; }
	}
}
