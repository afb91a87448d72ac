/*
 * Builds the query behind the report lists: a status filter, then each filled-in search criterion,
 * all narrowing one IQueryable that is projected to list rows and runs only when the caller
 * enumerates it.
 */
using System;
using System.Linq;
using PlusDomain;

namespace JALRARA
{
    public partial class cWIReport
    {
        /// <summary>
        /// The reports in the state (pending: neither approved, hidden nor sent; exception: rejected
        /// by the state) that match the filled-in criteria, as list rows.
        /// </summary>
        protected IQueryable<WIReportList> ExceptionListQ(ReportStatusID iReportStatusID, cWIReportSearchCriteria crit)
        {
            IQueryable<WIReport> oReports = RepoJur().WIReports;
            // A status not listed here leaves the reports unfiltered by status.
            switch (iReportStatusID)
            {
                case ReportStatusID.Pending: oReports = oReports.Where(x => !x.Approved && !x.Hide && x.SentDT == null); break;
                case ReportStatusID.Approved: oReports = oReports.Where(x => x.Approved && x.SentDT == null); break;
                case ReportStatusID.Sent: oReports = oReports.Where(x => x.SentDT != null); break;
                case ReportStatusID.Exception: oReports = oReports.Where(x => x.Accepted == false); break;
                case ReportStatusID.Hidden: oReports = oReports.Where(x => x.Hide); break;
            }
            long iClientID;
            // A ClientID that is empty or not a whole number adds no client filter.
            if (long.TryParse(crit.ClientID, out iClientID))
                oReports = oReports.Where(x => x.EventLog.Vehicle.ClientID == iClientID);
            // Names match by prefix, so "Sm" finds "Smith".
            if (!string.IsNullOrWhiteSpace(crit.FirstName))
                oReports = oReports.Where(x => x.FirstName.StartsWith(crit.FirstName));
            if (!string.IsNullOrWhiteSpace(crit.LastName))
                oReports = oReports.Where(x => x.LastName.StartsWith(crit.LastName));
            if (!string.IsNullOrWhiteSpace(crit.ServiceType))
                oReports = oReports.Where(x => x.WIServiceType == crit.ServiceType);
            if (!string.IsNullOrWhiteSpace(crit.DLNum))
                oReports = oReports.Where(x => x.DLNum == crit.DLNum);
            // DateTime.MinValue means no service date was given.
            if (crit.ServiceDT != DateTime.MinValue)
            {
                // The time of day is dropped, so a 15:30 criterion matches services from midnight
                // that day up to, but not including, midnight the next.
                DateTime dDay = crit.ServiceDT.Date, dNext = dDay.AddDays(1);
                oReports = oReports.Where(x => x.ServiceDT >= dDay && x.ServiceDT < dNext);
            }
            // A row with no vehicle client ID gets 0, and a missing service time becomes
            // DateTime.MinValue.
            return oReports.Select(x => new WIReportList
            {
                WIReportID = x.WIReportID,
                ClientID = x.EventLog.Vehicle.ClientID ?? 0,
                EventlogID = x.EventlogID ?? 0,
                FirstName = x.FirstName,
                LastName = x.LastName,
                ServiceDT = x.ServiceDT ?? DateTime.MinValue,
                Service = x.WIServiceType,
            });
        }
    }
}
