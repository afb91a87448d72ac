/*
 * Flat enrolment record keyed by ClientID, holding enrol and unenrol dates and when each was
 * reported, all nullable, plus ModDT.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class OntarioClientDO
	{
        public long ClientID { get; set; }
        public DateTime ModDT { get; set; }
        public DateTime? EnrollReported { get; set; }
        public DateTime? UnenrollReported { get; set; }
        public DateTime? EnrollDate { get; set; }
        public DateTime? UnenrollDate { get; set; }
	}
}
