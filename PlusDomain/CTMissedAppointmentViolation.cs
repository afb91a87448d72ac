/*
 * Adds the linked Appointment and a CTReports collection, which the constructor starts as an empty
 * list so reports can be added at once.
 */
using System.Collections.Generic;

namespace PlusDomain
{
	public partial class CTMissedAppointmentViolation: CTMissedAppointmentViolationDO
	{
		public CTMissedAppointmentViolation()
		{
			CTReports = new List<CTReport>();
		}

		public virtual Appointment Appointment { get; set; }
		public virtual ICollection<CTReport> CTReports { get; set; }
	}
}
