/*
 * Adds navigable EventLogDetail, OntarioEventType, OntarioReport and OntarioReportStatu objects to
 * a report detail row, one for each of its ID fields.
 */
namespace PlusDomain
{
	public partial class OntarioReportDetail: OntarioReportDetailDO
	{
        #region References

        public virtual EventLogDetail EventLogDetail { get; set; }
        public virtual OntarioEventType OntarioEventType { get; set; }
        public virtual OntarioReport OntarioReport { get; set; }
        public virtual OntarioReportStatu OntarioReportStatu { get; set; }

        #endregion
	}
}
