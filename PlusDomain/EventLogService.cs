/*
 * Extends EventLogServiceDO with SecurityFunction and Language references and EnrolleeAppointments
 * and EventLogServiceXREFs collections.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class EventLogService : EventLogServiceDO
    {
        /// <summary>
        /// Runs after the base constructor. Both lists start empty, so callers can Add without a
        /// null check.
        /// </summary>
        public EventLogService()
        {
            this.EnrolleeAppointments = new List<EnrolleeAppointment>();
            this.EventLogServiceXREFs = new List<EventLogServiceXREF>();
        }

        public virtual ICollection<EnrolleeAppointment> EnrolleeAppointments { get; set; }
        public virtual SecurityFunction SecurityFunction { get; set; }
        public virtual Language Language { get; set; }
        public virtual ICollection<EventLogServiceXREF> EventLogServiceXREFs { get; set; }
    }
}
