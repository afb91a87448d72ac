/*
 * Links a reported-entry record to the event log it refers to.
 */
namespace PlusDomain
{
	public partial class EventLogReported: EventLogReportedDO
	{
        #region References

        public virtual EventLog EventLog { get; set; }

        #endregion
	}
}
