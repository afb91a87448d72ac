/*
 * Adds navigable Client, EventLog, NEReportFile and Vehicle objects to the report fields, one for
 * each of its nullable ID fields.
 */
namespace PlusDomain
{
	public partial class NEReport: NEReportDO
	{
        #region References

        public virtual Client Client { get; set; }
        public virtual EventLog EventLog { get; set; }
        public virtual NEReportFile NEReportFile { get; set; }
        public virtual Vehicle Vehicle { get; set; }

        #endregion
	}
}
