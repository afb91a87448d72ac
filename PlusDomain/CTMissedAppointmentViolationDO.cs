/*
 * Flat record of one missed-appointment violation: its key, the appointment's ID, when the
 * violation occurred and how many days late it was.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class CTMissedAppointmentViolationDO
	{
		public int CTMissedAppointmentViolationID { get; set; }
		public int AppointmentID { get; set; }
		public System.DateTime ViolationDateTime { get; set; }
		public int DaysLate { get; set; }
	}
}
