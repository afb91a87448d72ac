/*
 * Business object for one AZ report row of the jurisdiction database and for the lists built from
 * those rows. The properties mirror the AZReport entity: LoadAZReport copies a row into them,
 * adding the reason and next action of its return code, and SaveAZReport checks them with
 * ValidateAZReport before updating or inserting the row through RepoJur. The list methods read
 * either through a cAZReportMgr, created on first use per object, or straight from the repository,
 * and QueueAZToReport adds an event log to the AZToReports queue that GetAZReportListClient shows
 * as Queued.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusCommon;
using PlusDataTransfer;
using PlusDataMgr;
using PlusResource;
using PlusBusi;
using PlusBusiCommon;
using PlusDomain;

namespace MELTAVIK
{
    [Serializable]
    public class cAZReport : cPlusBusiBase
    {
        /// <summary>
        /// Not serialized with the object; after deserialization it is null again and DataMgrBase
        /// builds a new one on its first call.
        /// </summary>
        [NonSerialized] private cAZReportMgr m_oDataMgr;

        public cAZReport(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// Creates the manager once from the object's config and jurisdiction connection string and
        /// reuses it afterwards. An override must return a cAZReportMgr, since DataMgr casts the
        /// result and the cast throws InvalidCastException otherwise.
        /// </summary>
        protected virtual cDataMgrBase DataMgrBase()
        {
            if (m_oDataMgr == null)
            {
                m_oDataMgr = new cAZReportMgr(ConfigInfo(), GetConnectionStringJur());
            }
            return m_oDataMgr;
        }

        protected cAZReportMgr DataMgr()
        {
            return (cAZReportMgr) DataMgrBase();
        }

        /// <summary>
        /// A value of 0 or less, or an id that matches no row, makes SaveAZReport insert a new
        /// report; after a save it holds the saved entity's id.
        /// </summary>
        public int AZReportID { get; set; }
        public int? EventLogID { get; set; }
        public long? ClientID { get; set; }
        public DateTime? SendDT { get; set; }
        public string RptText { get; set; }
        public string RptFile { get; set; }
        public string AZInstallerCode { get; set; }
        public string AZReportCode { get; set; }
        public string LastName { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public DateTime? DOB { get; set; }
        public string DLNum { get; set; }
        public DateTime? InstallDate { get; set; }
        public DateTime? MVDUninstallDate { get; set; }
        public DateTime? RemovalDate { get; set; }
        public DateTime? ServiceDT { get; set; }
        public string NonComplianceCode { get; set; }
        public int? BACViolationCount { get; set; }
        public Int16? AZReturnCodeID { get; set; }
        public DateTime? ReturnDT { get; set; }
        public string ReturnFile { get; set; }
        public int? ResentAs { get; set; }
        public bool? Processed { get; set; }
        public bool? Hold { get; set; }
        public bool? Hide { get; set; }
        public DateTime? AddDT { get; set; }
        public int? ReportType { get; set; }
        public bool? Approved { get; set; }

        public DateTime? BracViolationDate1 { get; set; }
        public DateTime? BracViolationDate2 { get; set; }
        public DateTime? BracViolationDate3 { get; set; }
        public DateTime? TamperingDate { get; set; }

        /// <summary>
        /// NextAction and ReportError are filled only by LoadAZReport from the row's return code;
        /// SaveAZReport does not store them.
        /// </summary>
        public string NextAction { get; set; }

        public string ReportError { get; set; }


        /// <summary>
        /// Clears the list and marks AZReportID as the only required field; ValidateAZReport calls
        /// it first, and an override can add more.
        /// </summary>
        public virtual void LoadRequiredAZReportFields()
        {
            ClearRequiredFields();
            SetRequiredField("AZReportID", true);
        }

        /// <summary>
        /// Runs one check per field unless that field's name is in oSkipFields, which must not be
        /// null since Contains is called on it. Every check gets the same list, so one call can
        /// return errors for several fields. The string limits passed are: AZInstallerCode 9
        /// characters, AZReportCode and NonComplianceCode 1, the three names 30, DLNum 25, RptText
        /// 300, the two file names 255.
        /// </summary>
        public List<cValidationError> ValidateAZReport(List<string> oSkipFields)
        {
            LoadRequiredAZReportFields();
            List<cValidationError> oValidationErrors = new List<cValidationError>();

            if (!oSkipFields.Contains("AZReportID"))
            {
                ValidateInteger(AZReportID, "AZReportID", oValidationErrors, null, null);
            }

            if (!oSkipFields.Contains("EventLogID"))
            {
                ValidateInteger(EventLogID, "EventLogID", oValidationErrors, null, null);
            }

            if (!oSkipFields.Contains("ClientID"))
            {
                ValidateInteger(ClientID, "ClientID", oValidationErrors, null, null);
            }

            if (!oSkipFields.Contains("SendDT"))
            {
                ValidateDate(SendDT, "SendDT", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("RptFile"))
            {
                ValidateString(RptFile, "RptFile", oValidationErrors, 0, 255);
            }

            if (!oSkipFields.Contains("AZInstallerCode"))
            {
                ValidateString(AZInstallerCode, "AZInstallerCode", oValidationErrors, 0, 9);
            }

            if (!oSkipFields.Contains("AZReportCode"))
            {
                ValidateString(AZReportCode, "AZReportCode", oValidationErrors, 0, 1);
            }

            if (!oSkipFields.Contains("LastName"))
            {
                ValidateString(LastName, "LastName", oValidationErrors, 0, 30);
            }

            if (!oSkipFields.Contains("FirstName"))
            {
                ValidateString(FirstName, "FirstName", oValidationErrors, 0, 30);
            }

            if (!oSkipFields.Contains("MidName"))
            {
                ValidateString(MidName, "MidName", oValidationErrors, 0, 30);
            }

            if (!oSkipFields.Contains("DOB"))
            {
                // DOB and InstallDate are the only dates whose upper bound is not
                // DateTime.MinValue: they get today's date at midnight from DateTime.Now.Date.
                ValidateDate(DOB, "DOB", oValidationErrors, DateTime.MinValue, DateTime.Now.Date);
            }

            if (!oSkipFields.Contains("DLNum"))
            {
                ValidateString(DLNum, "DLNum", oValidationErrors, 0, 25);
            }

            if (!oSkipFields.Contains("InstallDate"))
            {
                ValidateDate(InstallDate, "InstallDate", oValidationErrors, DateTime.MinValue, DateTime.Now.Date);
            }

            if (!oSkipFields.Contains("MVDUninstallDate"))
            {
                ValidateDate(MVDUninstallDate, "MVDUninstallDate", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("RemovalDate"))
            {
                ValidateDate(RemovalDate, "RemovalDate", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("ServiceDT"))
            {
                ValidateDate(ServiceDT, "ServiceDT", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("NonComplianceCode"))
            {
                ValidateString(NonComplianceCode, "NonComplianceCode", oValidationErrors, 0, 1);
            }

            if (!oSkipFields.Contains("BACViolationCount"))
            {
                ValidateInteger(BACViolationCount, "BACViolationCount", oValidationErrors, null, null);
            }

            if (!oSkipFields.Contains("AZReturnCodeID"))
            {
                ValidateInteger(AZReturnCodeID, "AZReturnCodeID", oValidationErrors, null, null);
            }

            if (!oSkipFields.Contains("ReturnDT"))
            {
                ValidateDate(ReturnDT, "ReturnDT", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("ReturnFile"))
            {
                ValidateString(ReturnFile, "ReturnFile", oValidationErrors, 0, 255);
            }

            if (!oSkipFields.Contains("ResentAs"))
            {
                ValidateInteger(ResentAs, "ResentAs", oValidationErrors, null, null);
            }

            if (!oSkipFields.Contains("Hide"))
            {
                ValidateBoolean(Hide, "Hide", oValidationErrors);
            }

            if (!oSkipFields.Contains("RptText"))
            {
                ValidateString(RptText, "RptText", oValidationErrors, 0, 300);
            }

            if (!oSkipFields.Contains("ReportType"))
            {
                ValidateInteger(ReportType, "ReportType", oValidationErrors, null, null);
            }

            if (!oSkipFields.Contains("Processed"))
            {
                ValidateBoolean(Processed, "Processed", oValidationErrors);
            }

            if (!oSkipFields.Contains("Hold"))
            {
                ValidateBoolean(Hold, "Hold", oValidationErrors);
            }

            if (!oSkipFields.Contains("Approved"))
            {
                ValidateBoolean(Approved, "Approved", oValidationErrors);
            }

            // The skip and error name is BracFailDate1 though the property is BracViolationDate1,
            // and likewise for 2 and 3, so a skip list must use the BracFailDate names.
            if (!oSkipFields.Contains("BracFailDate1"))
            {
                ValidateDate(BracViolationDate1, "BracFailDate1", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("BracFailDate2"))
            {
                ValidateDate(BracViolationDate2, "BracFailDate2", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("BracFailDate3"))
            {
                ValidateDate(BracViolationDate3, "BracFailDate3", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("TamperingDate"))
            {
                ValidateDate(TamperingDate, "TamperingDate", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            if (!oSkipFields.Contains("AddDT"))
            {
                ValidateDate(AddDT, "AddDT", oValidationErrors, DateTime.MinValue, DateTime.MinValue);
            }

            return oValidationErrors;
        }


        /// <summary>
        /// Validates with an empty skip list and, if anything fails, returns the errors without
        /// touching the repository. Otherwise it looks the row up by AZReportID; when the id is 0
        /// or less or no row matches, a new entity is filled and added instead. The returned list
        /// is empty on success.
        /// </summary>
        public virtual List<cValidationError> SaveAZReport(WebUserID iAuditID)
        {
            List<string> oSkipFields = new List<string>();
            List<cValidationError> oValidationErrors = ValidateAZReport(oSkipFields);
            if (oValidationErrors.Count > 0) return oValidationErrors;
            IRepositoryJur oRepoJur = RepoJur();
            AZReport oAZReport = null;
            int iAZReportID = cNull.ToSysInt32(AZReportID, -1);
            if (iAZReportID > 0)
            {
                oAZReport = oRepoJur.AZReports.FirstOrDefault(x => x.AZReportID == iAZReportID);
            }
            if (oAZReport == null)
            {
                // Resetting the id makes the insert branch further down run for an id that matched
                // no row.
                iAZReportID = 0;
                oAZReport = new AZReport();
            }
            // Approval only moves one way here: when Approved does not convert to true, the stored
            // value is kept, so this method never clears a saved approval.
            oAZReport.Approved = cNull.ToSysBoolean(Approved) ? true : oAZReport.Approved;
            oAZReport.EventLogID = cNull.ToSysInt32(EventLogID, -1);
            oAZReport.ClientID = cNull.ToSysInt64(ClientID);
            // A null or DateTime.MinValue SendDT leaves the stored send date as it was.
            if (SendDT != DateTime.MinValue && !cNull.IsNullVal(SendDT))
            {
                oAZReport.SendDT = cNull.ToSysDateTime(SendDT);
            }
            oAZReport.RptFile = RptFile;
            oAZReport.AZInstallerCode = AZInstallerCode;
            oAZReport.AZReportCode = AZReportCode;
            oAZReport.LastName = LastName;
            oAZReport.FirstName = FirstName;
            oAZReport.MidName = MidName;
            oAZReport.DOB = cNull.ToSysSmallDateTime(DOB);
            oAZReport.DLNum = DLNum;
            oAZReport.InstallDate = cNull.ToSysSmallDateTime(InstallDate);
            oAZReport.MVDUninstallDate = cNull.ToSysSmallDateTime(MVDUninstallDate);
            oAZReport.RemovalDate = cNull.ToSysSmallDateTime(RemovalDate);
            oAZReport.ServiceDT = cNull.ToSysSmallDateTime(ServiceDT);
            oAZReport.NonComplianceCode = NonComplianceCode;
            oAZReport.BACViolationCount = cNull.ToSysInt32(BACViolationCount, -1);
            oAZReport.AZReturnCodeID = cNull.ToSysInt16(AZReturnCodeID);
            oAZReport.ReturnDT = cNull.ToSysSmallDateTime(ReturnDT);
            oAZReport.ReturnFile = ReturnFile;
            oAZReport.ResentAs = cNull.ToSysInt32(ResentAs, -1);
            oAZReport.Hide = cNull.ToSysBoolean(Hide);
            oAZReport.RptText = RptText;
            oAZReport.ReportType = cNull.ToSysInt32(ReportType, -1);
            oAZReport.Processed = cNull.ToSysBoolean(Processed);
            oAZReport.Hold = cNull.ToSysBoolean(Hold);
            // For an existing row AddDT is written from the property; for a new row it is replaced
            // just below by the current time.
            oAZReport.AddDT = cNull.ToSysDateTime(AddDT);

            oAZReport.BracViolationDate1 = cNull.ToSysSmallDateTime(BracViolationDate1);
            oAZReport.BracViolationDate2 = cNull.ToSysSmallDateTime(BracViolationDate2);
            oAZReport.BracViolationDate3 = cNull.ToSysSmallDateTime(BracViolationDate3);
            oAZReport.TamperingDate = cNull.ToSysSmallDateTime(TamperingDate);

            if (iAZReportID <= 0)
            {
                // A new row gets the current local time as its add date, whatever AddDT held.
                oAZReport.AddDT = DateTime.Now;
                oRepoJur.AZReports.Add(oAZReport);
            }
            oRepoJur.SaveChanges();
            // Copying the id back means a second save of the same object updates this row instead
            // of adding another.
            AZReportID = oAZReport.AZReportID;
            return oValidationErrors;
        }

        /// <summary>
        /// Fills every property from the row with this id. When no row exists the values come from
        /// a blank AZReport, yet AZReportID still takes the requested id, so a later SaveAZReport
        /// finds no row and inserts a new one with its own id.
        /// </summary>
        public virtual void LoadAZReport(int iAZReportID)
        {
            AZReport oAZReport = RepoJur().AZReports
                .Where(x => x.AZReportID == iAZReportID)
                .FirstOrDefault();
            if (oAZReport == null)
            {
                oAZReport = new AZReport();
            }
            AZReportID = iAZReportID;
            // Ids and the violation count are converted with -1 as the value given for a missing
            // one.
            EventLogID = cNull.ToSysInt32(oAZReport.EventLogID, -1);
            ClientID = cNull.ToSysInt64(oAZReport.ClientID);
            SendDT = cNull.ToSysDateTime(oAZReport.SendDT);
            RptFile = cNull.ToNString(oAZReport.RptFile);
            AZInstallerCode = cNull.ToNString(oAZReport.AZInstallerCode);
            AZReportCode = cNull.ToNString(oAZReport.AZReportCode);
            LastName = cNull.ToNString(oAZReport.LastName);
            FirstName = cNull.ToNString(oAZReport.FirstName);
            MidName = cNull.ToNString(oAZReport.MidName);
            DOB = cNull.ToSysSmallDateTime(oAZReport.DOB);
            DLNum = cNull.ToNString(oAZReport.DLNum);
            InstallDate = cNull.ToSysSmallDateTime(oAZReport.InstallDate);
            MVDUninstallDate = cNull.ToSysSmallDateTime(oAZReport.MVDUninstallDate);
            RemovalDate = cNull.ToSysSmallDateTime(oAZReport.RemovalDate);
            ServiceDT = cNull.ToSysSmallDateTime(oAZReport.ServiceDT);
            NonComplianceCode = cNull.ToNString(oAZReport.NonComplianceCode);
            BACViolationCount = cNull.ToSysInt32(oAZReport.BACViolationCount, -1);
            AZReturnCodeID = cNull.ToSysInt16(oAZReport.AZReturnCodeID);
            ReturnDT = cNull.ToSysSmallDateTime(oAZReport.ReturnDT);
            ReturnFile = cNull.ToNString(oAZReport.ReturnFile);
            ResentAs = cNull.ToSysInt32(oAZReport.ResentAs, -1);
            Hide = cNull.ToSysBoolean(oAZReport.Hide);
            Approved = cNull.ToSysBoolean(oAZReport.Approved);
            RptText = cNull.ToNString(oAZReport.RptText);
            ReportType = cNull.ToSysInt32(oAZReport.ReportType, -1);
            Processed = cNull.ToSysBoolean(oAZReport.Processed);
            Hold = cNull.ToSysBoolean(oAZReport.Hold);
            AddDT = cNull.ToSysDateTime(oAZReport.AddDT);

            BracViolationDate1 = cNull.ToSysSmallDateTime(oAZReport.BracViolationDate1);
            BracViolationDate2 = cNull.ToSysSmallDateTime(oAZReport.BracViolationDate2);
            BracViolationDate3 = cNull.ToSysSmallDateTime(oAZReport.BracViolationDate3);
            TamperingDate = cNull.ToSysSmallDateTime(oAZReport.TamperingDate);

            // Reason and next action come from the return code the row points to; with no return
            // code both become empty strings.
            if (oAZReport.AZReturnCode != null)
            {
                ReportError = cNull.ToNString(oAZReport.AZReturnCode.Reason);
                NextAction = cNull.ToNString(oAZReport.AZReturnCode.NextAction);
            }
            else
            {
                ReportError = "";
                NextAction = "";
            }
        }

        /// <summary>
        /// Hides AZReportID and shows every other field, using the same names as ValidateAZReport
        /// (BracFailDate1 to BracFailDate3), plus NextAction and ReportError, which are shown but
        /// never validated.
        /// </summary>
        public virtual void LoadGetAZReportFields()
        {
            ClearShowFields();
            SetShowFieldNot("AZReportID");
            SetShowField("EventLogID", true);
            SetShowField("ClientID", true);
            SetShowField("SendDT", true);
            SetShowField("RptFile", true);
            SetShowField("AZInstallerCode", true);
            SetShowField("AZReportCode", true);
            SetShowField("LastName", true);
            SetShowField("FirstName", true);
            SetShowField("MidName", true);
            SetShowField("DOB", true);
            SetShowField("DLNum", true);
            SetShowField("InstallDate", true);
            SetShowField("MVDUninstallDate", true);
            SetShowField("RemovalDate", true);
            SetShowField("ServiceDT", true);
            SetShowField("NonComplianceCode", true);
            SetShowField("BACViolationCount", true);
            SetShowField("AZReturnCodeID", true);
            SetShowField("ReturnDT", true);
            SetShowField("ReturnFile", true);
            SetShowField("ResentAs", true);
            SetShowField("Hide", true);
            SetShowField("RptText", true);
            SetShowField("ReportType", true);
            SetShowField("Processed", true);
            SetShowField("Hold", true);
            SetShowField("Approved", true);
            SetShowField("AddDT", true);

            SetShowField("BracFailDate1", true);
            SetShowField("BracFailDate2", true);
            SetShowField("BracFailDate3", true);
            SetShowField("TamperingDate", true);


            SetShowField("NextAction", true);
            SetShowField("ReportError", true);
        }

        /// <summary>
        /// Picks one cAZReportMgr list by status and passes the paging and search values on
        /// unchanged, except that a ClientID of 0 or less is passed as an empty string; crit must
        /// not be null.
        /// </summary>
        public virtual List<cAZReportGridData> GetAZReportList(AZReportStatusID eType, int iCurrentPage, int iPageSize, cAZReportSearchCriteria crit)
        {
            string sClientID = crit.ClientID > 0 ? crit.ClientID.ToString(): "";
               
            cAZReportMgr oAZReportMgr = DataMgr();
            switch (eType)
            {
                case (AZReportStatusID.SENT):
                    return oAZReportMgr.GetAZReportSentList(iCurrentPage, iPageSize, crit.BeginDate, crit.EndDate, sClientID, crit.FirstName, crit.LastName, crit.ServiceDate, crit.SendDate);
                case (AZReportStatusID.NOTSENT):
                    return oAZReportMgr.GetAZReportNotSentList(iCurrentPage, iPageSize, crit.BeginDate, crit.EndDate, sClientID, crit.FirstName, crit.LastName, crit.ServiceDate, crit.SendDate);
                case (AZReportStatusID.HELD):
                    return oAZReportMgr.GetAZReportHeldList(iCurrentPage, iPageSize, crit.BeginDate, crit.EndDate, sClientID, crit.FirstName, crit.LastName, crit.ServiceDate, crit.SendDate);
                case (AZReportStatusID.TOAPPROVE):
                    return oAZReportMgr.GetAZReportToApproveList(iCurrentPage, iPageSize, crit.BeginDate, crit.EndDate, sClientID, crit.FirstName, crit.LastName, crit.ServiceDate, crit.SendDate);
                // Any status other than the four above gets the failed list.
                default:
                    return oAZReportMgr.GetAZReportFailedList(iCurrentPage, iPageSize, crit.BeginDate, crit.EndDate, sClientID, crit.FirstName, crit.LastName, crit.ServiceDate, crit.SendDate);
            }
        }

        /// <summary>
        /// Builds the list with a single repository query rather than the manager: a blank or
        /// whitespace first or last name, or a ClientID of 0 or less, drops that filter, and names
        /// match by prefix.
        /// </summary>
        public virtual List<cAZReportGridData> GetAZReportList_TODO(AZReportStatusID eType, int iCurrentPage, int iPageSize, cAZReportSearchCriteria crit)
        {
            IQueryable<AZReport> itmp;
            IRepositoryJur oRepoJur = RepoJur();
            itmp = oRepoJur.AZReports
                .Where( x =>
                    ( String.IsNullOrWhiteSpace(crit.FirstName) || x.FirstName.StartsWith(crit.FirstName)) &&
                    ( String.IsNullOrWhiteSpace(crit.LastName) || x.LastName.StartsWith(crit.LastName)) &&
                    ( crit.ClientID <= 0 || x.ClientID == (Int64?) crit.ClientID )
                   );
            // Pages count from 1: with page 3 and size 20 the decrement gives 2, so 40 rows are
            // skipped and 20 taken; ordering by AZReportID gives Skip a fixed order.
            iCurrentPage--;
            // A report without its own client id takes the one of its event log's vehicle, else
            // -1; the report type is the description whose service id matches the event log's, or
            // "?" when none does; missing dates become SQLHelper.SqlSmallDateTimeMin.
            return itmp.OrderBy(x => x.AZReportID).Skip(iCurrentPage * iPageSize).Take(iPageSize)
                .Select(x => new cAZReportGridData()
                {
                    AZReportID = x.AZReportID,
                    EventLogID = x.EventLogID ?? -1,
                    ClientID = x.ClientID ?? ((x.EventLog != null && x.EventLog.Vehicle != null && x.EventLog.Vehicle.ClientID != null) ? x.EventLog.Vehicle.ClientID.Value : -1L),
                    LastName = x.LastName,
                    FirstName = x.FirstName,
                    ReportType = oRepoJur.AZReportTypes.Where(y => x.EventLog.EventLogServiceID == (int?) y.EventlogServiceID).Select(y => y.Description).DefaultIfEmpty("?").FirstOrDefault(),
                    SendDt = x.SendDT ?? SQLHelper.SqlSmallDateTimeMin,
                    ServiceDt = x.ServiceDT ?? SQLHelper.SqlSmallDateTimeMin,
                    AddDt = x.AddDT ?? SQLHelper.SqlSmallDateTimeMin,
                })
                .ToList();
        }

        /// <summary>
        /// Lists a client's reports in two parts: saved reports that were not resent (ResentAs
        /// null), and event logs still waiting in the AZToReports queue, shown with AZReportID -1,
        /// the smallest send date and the status Queued.
        /// </summary>
        public virtual List<cAZReport_ListClientDR> GetAZReportListClient(long iClientID)
        {
            // A saved report matches by its own ClientID, or only when that is empty through its
            // event log's vehicle. Its status is checked in order: Approved false gives Not
            // Approved, then Hold gives Held, Hide gives Not Sent, a null return code gives
            // Failed?, code 0 an empty status and any other code Failed; a report both held and
            // hidden shows Held.
            IRepositoryJur oRepoJur = RepoJur();
            // Reports on file
            IQueryable<cAZReport_ListClientDR> iTmp1 = oRepoJur.AZReports
                .Where(x =>
                    x.ResentAs == null &&
                    (
                        x.ClientID.HasValue
                        ? x.ClientID == iClientID
                        : (
                            x.EventLog != null &&
                            x.EventLog.Vehicle != null &&
                            x.EventLog.Vehicle.ClientID == iClientID
                        )
                    )
                )
                .Select(x => new cAZReport_ListClientDR()
                {
                    AZReportID = x.AZReportID,
                    EventLogID = x.EventLogID ?? -1,
                    SendDt = x.SendDT ?? SQLHelper.SqlSmallDateTimeMin,
                    ReportStatus = 
                        (x.Approved == false) ? "Not Approved" :
                        (x.Hold == true) ? "Held" : 
                        (x.Hide == true) ? "Not Sent": 
                        (x.AZReturnCodeID == null) ? "Failed?":
                        (x.AZReturnCodeID == 0) ? "": "Failed"
                });
            // Queued
            IQueryable<cAZReport_ListClientDR> iTmp2 = oRepoJur.AZToReports
                .Where(x =>
                    x.EventLog != null &&
                    x.EventLog.Vehicle != null &&
                    x.EventLog.Vehicle.ClientID == iClientID
                )
                .Select(x => new cAZReport_ListClientDR()
                {
                    AZReportID = -1,
                    EventLogID = x.EventlogID,
                    SendDt = SQLHelper.SqlSmallDateTimeMin,
                    ReportStatus = "Queued"
                });
            // Union is a set union, so rows equal in all four fields appear only once in the
            // result.
            return iTmp1.Union(iTmp2).ToList();
        }

        /// <summary>
        /// Adds one queue entry for the event log and saves it at once; nothing here looks for an
        /// entry or report that already exists for the same event log.
        /// </summary>
        public void QueueAZToReport(int iEventlogID)
        {
            IRepositoryJur oRepoJur = RepoJur();
            AZToReport oAZToReport = new AZToReport();
            oAZToReport.EventlogID = iEventlogID;
            oRepoJur.AZToReports.Add(oAZToReport);
            oRepoJur.SaveChanges();
        }

    }
}
