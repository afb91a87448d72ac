/*
 * Extends the base invoice so that a successful save also records an AKReport row in the
 * jurisdiction repository. SaveInvoice runs the base save first, then, when it returned no errors
 * and the jurisdiction report's ViolationType parses as an integer, passes the appointment ID and
 * that number to AddAKReport, which adds the row and saves it at once.
 */
namespace SELLEVEX
{
    using System;
    using System.Collections.Generic;
    using PlusBusiCommon;
    using PlusCommon;
    using PlusDataTransfer;
    using PlusDomain;
    using PlusRepository;
    using System.Xml.Serialization;

    [Serializable, XmlType("SELLEVEX.cInvoice")]
    public class cInvoice : PlusBusi.cInvoice
    {
        public cInvoice()
        {
        }

        public cInvoice(PlusBusiCommon.cJurisdictionInfo oJurInfo, PlusCommon.cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }

        public void AddAKReport(WebUserID AuditID, int AppointmentID, int EmailReportID)
        {
            var oAKReport = new AKReport()
            {
                ApptID = AppointmentID,
                EmailReportID = EmailReportID,
                AddBy = (int)AuditID,
                AddDT = DateTime.Now
            };

            base.RepoJur().AKReports.Add(oAKReport);
            base.RepoJur().SaveChanges();
        }

        public override List<PlusCommon.cValidationErrorMulti> SaveInvoice(WebUserID AuditID, bool bAutoCreateAppointment, DateTime? dtVehiclePTD = null)
        {
            List<PlusCommon.cValidationErrorMulti> errors = base.SaveInvoice(AuditID, bAutoCreateAppointment, dtVehiclePTD);

            int iViolationType;
            // The parsed ViolationType becomes the report's EmailReportID; for example, a
            // ViolationType of "3" stores EmailReportID 3.
            if (base.JurReportGeneric != null && errors.Count == 0 && int.TryParse(base.JurReportGeneric.ViolationType, out iViolationType))
            {
                // The report record is added only when the base save returned no validation errors
                // and the ViolationType is numeric.
                this.AddAKReport(AuditID, Convert.ToInt32((object)base.AppointmentID), iViolationType);
            }

            // The base save's errors come back unchanged, because the report step never adds to
            // them.
            return errors;

        }

    }
}
