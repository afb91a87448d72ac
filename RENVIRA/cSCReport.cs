/*
 * Holds one SC report as loosely typed properties, validates them, and writes them to the
 * jurisdiction repository's SCReports set, optionally pushing changed driver and vehicle fields
 * onto the linked client and vehicle records. The setters for DOB, names, licence number, plate,
 * odometer and VIN append their field name to a dirty list. LoadSCReport resets that list and
 * SaveSCReport reads it to decide which client or vehicle fields to copy. Query helpers build
 * status-filtered, ordered and paged report lists and exception lists. The AutoFix methods replay
 * a vehicle's event logs and report history to queue replacement reports marked AutoFix, saving
 * them only when a positive web user ID is given and otherwise returning a dry-run message.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace RENVIRA
{
    [Serializable()]public class cSCReport : PlusBusi.cPlusBusiBase
    {
        /// <summary>
        /// Field-name keys shared by the dirty list, the show and required field lists and the
        /// validation error names; only these three have constants, and every other key is written
        /// as a literal that must match the property name exactly.
        /// </summary>
        public const string p_SCReportID = "SCReportID";
        public const string p_EventLogID = "EventLogID";
        public const string p_DOB = "DOB";

        /// <summary>
        /// Text written into Comments of every report the AutoFix methods create, so generated rows
        /// can be told apart from edited ones.
        /// </summary>
        public const string k_AutoFix = "AutoFix";
        
        /// <summary>
        /// Jurisdiction and config info go straight to the base class, which supplies RepoJur,
        /// JurInfo, Create and the Validate and field-list helpers used below.
        /// </summary>
        public cSCReport(PlusBusiCommon.cJurisdictionInfo oJurInfo, PlusCommon.cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo) { }

        /// <summary>
        /// Names of tracked properties assigned a different value since construction or the last
        /// LoadSCReport. A field changed twice is added twice, which does no harm because the list
        /// is only read with Contains.
        /// </summary>
        private List<string> m_arrDirtyFields = new List<string>();
        
        #region Properties

        /// <summary>
        /// These properties are not change-tracked, so editing them never causes a client or
        /// vehicle update in SaveSCReport. The object-typed ones can carry null or loosely typed
        /// input that the Validate helpers check and the cNull helpers convert on save.
        /// </summary>
        public object SCReportID { get; set; }
        public object EventLogID { get; set; }
        public object EventlogServiceID { get; set; }
        public object ClientID { get; set; }
        public object VehicleID { get; set; }
        public object UploadDT { get; set; }
        public object Success { get; set; }
        public object ServiceDate { get; set; }
        public string Comments { get; set; }
        public string Serial { get; set; }
        public string Model { get; set; }
        public object Approved { get; set; }
        public object Replaces { get; set; }
        public bool Hide { get; set; }
        
        /// <summary>
        /// Backing fields for the tracked properties; ValidateSCReport reads these directly instead
        /// of going through the getters.
        /// </summary>
        private object m_odDOB;
        private string m_osFirstName;
        private string m_osLastName;
        private string m_osDLNum;
        private string m_osLicensePlate;
        private object m_oiOdometer;
        private string m_osVIN;

        /// <summary>
        /// The != here compares object references, so assigning a separately boxed DateTime equal
        /// to the current one still marks DOB dirty. Assigning the same reference or null over null
        /// does not.
        /// </summary>
        public object DOB { get { return m_odDOB; } set { if (m_odDOB != value) { m_arrDirtyFields.Add(p_DOB); } m_odDOB = value; } }
        /// <summary>
        /// String != compares contents, so reassigning identical text leaves the field clean.
        /// Changing null to an empty string marks it dirty.
        /// </summary>
        public string FirstName { get { return m_osFirstName; } set { if (m_osFirstName != value) { m_arrDirtyFields.Add("FirstName"); } m_osFirstName = value; } }
        public string LastName { get { return m_osLastName; } set { if (m_osLastName != value) { m_arrDirtyFields.Add("LastName"); } m_osLastName = value; } }
        public string DLNum { get { return m_osDLNum; } set { if (m_osDLNum != value) { m_arrDirtyFields.Add("DLNum"); } m_osDLNum = value; } }
        public string LicensePlate { get { return m_osLicensePlate; } set { if (m_osLicensePlate != value) { m_arrDirtyFields.Add("LicensePlate"); } m_osLicensePlate = value; } }
        /// <summary>
        /// As with DOB, boxed values are compared by reference, so an equal but newly boxed
        /// odometer reading of 1000 still counts as a change.
        /// </summary>
        public object Odometer { get { return m_oiOdometer; } set { if (m_oiOdometer != value) { m_arrDirtyFields.Add("Odometer"); } m_oiOdometer = value; } }
        public string VIN { get { return m_osVIN; } set { if (m_osVIN != value) { m_arrDirtyFields.Add("VIN"); } m_osVIN = value; } }
        
        #endregion Properties

        #region Standard Methods
        
		/// <summary>
		/// Validates the report, stages changed client and vehicle fields when bUpdate is set,
		/// inserts or updates the SCReport row, then saves the staged client and vehicle. It
		/// returns the validation errors; an empty list means the save went through. bSaveAndResend
		/// stores Approved as true and turns an already uploaded report into a new replacing row.
		/// </summary>
		public virtual List<PlusCommon.cValidationError> SaveSCReport(PlusDomain.WebUserID iAuditID, bool bSaveAndResend, bool bUpdate)
		{
            // The skip list stays empty, so every field is checked here and in the client and
            // vehicle validations below.
            List<string> SkipFields = new List<string>();
			// Report-level errors stop the method before any client, vehicle or report data is
			// loaded or written.
			List<PlusCommon.cValidationError> arrValErrors= ValidateSCReport(SkipFields);
			if (arrValErrors.Count > 0) {
				return arrValErrors;
			}
			
			// Both IDs are converted once and used for loading the client and vehicle and for the
			// stored row.
			long iClientID= PlusCommon.cNull.ToSysInt64(ClientID);
            long iVehicleID = PlusCommon.cNull.ToSysInt64(VehicleID);
            PlusBusi.cClient oBusiClient = null;
            PlusBusi.cVehicle oBusiVehicle = null;
            if (bUpdate)
            {
                // Only the four driver fields cause a client load. The client is loaded fresh and
                // only the dirty fields are overwritten, so its other data is kept as stored.
                if (m_arrDirtyFields.Contains(p_DOB)
                    || m_arrDirtyFields.Contains("FirstName")
                    || m_arrDirtyFields.Contains("LastName")
                    || m_arrDirtyFields.Contains("DLNum"))
                {
                    oBusiClient = Create<PlusBusi.cClient>(JurInfo());
                    oBusiClient.LoadClient(iClientID);
                    if (m_arrDirtyFields.Contains(p_DOB)) { oBusiClient.DOB = this.DOB; }
                    if (m_arrDirtyFields.Contains("FirstName")) { oBusiClient.FirstName = this.FirstName; }
                    if (m_arrDirtyFields.Contains("LastName")) { oBusiClient.LastName = this.LastName; }
                    if (m_arrDirtyFields.Contains("DLNum")) { oBusiClient.DLNum = this.DLNum; }
                    // The list is known to be empty at this point because of the early return
                    // above, so replacing it with the client's errors loses nothing.
                    arrValErrors = oBusiClient.ValidateClient(SkipFields);
                }

                if (m_arrDirtyFields.Contains("VIN")
                    || m_arrDirtyFields.Contains("LicensePlate")
                    || m_arrDirtyFields.Contains("Odometer"))
                {
                    oBusiVehicle = Create<PlusBusi.cVehicle>(JurInfo());
                    oBusiVehicle.LoadVehicle(iVehicleID);
                    if (m_arrDirtyFields.Contains("VIN")) { oBusiVehicle.VIN = this.VIN; }
                    // The report's LicensePlate is written to the vehicle's TitleNum property.
                    if (m_arrDirtyFields.Contains("LicensePlate")) { oBusiVehicle.TitleNum = this.LicensePlate; }
                    if (m_arrDirtyFields.Contains("Odometer")) { oBusiVehicle.Odometer = this.Odometer; }
                    // Vehicle validation results are passed with the client list to
                    // JoinCollections, and the single list is then checked below.
                    PlusCommon.cValidationError.JoinCollections(arrValErrors, oBusiVehicle.ValidateVehicle(SkipFields));
                }
            }
            // Any client or vehicle error returns before the report row is touched, so nothing is
            // written in that case.
            if (arrValErrors.Count > 0) {
				return arrValErrors;
			}

			// Both variables start as the same ID, with -1 passed as the conversion default.
			// iSCReportID keeps the original ID for the Replaces link, while iSCReportID2 is set
			// to 0 below when a new row must be inserted.
			int iSCReportID= PlusCommon.cNull.ToSysInt32(this.SCReportID, -1);
            int iSCReportID2 = iSCReportID;
            
            PlusDomain.IRepositoryJur oRepoJur= RepoJur();
			PlusDomain.SCReport oSCReport= null;
            // An existing row is reused only when the ID is positive and either this is a plain
            // save or the report has no upload date. For example, ID 42 with UploadDT set and
            // bSaveAndResend true leaves oSCReport null, so a new row is built whose Replaces
            // becomes 42.
            if (iSCReportID2 > 0) {
                if (!bSaveAndResend ||
                    PlusCommon.cNull.IsNullVal(this.UploadDT))
                {
                    oSCReport = oRepoJur.SCReports.FirstOrDefault(x => x.SCReportID == iSCReportID2);
                }
            }
            // Also covers a positive ID that was not found. Setting iSCReportID2 to 0 selects the
            // insert path further down.
            if (oSCReport == null) {
                oSCReport = new PlusDomain.SCReport();
                iSCReportID2 = 0;
            }
            // EventLogID and EventlogServiceID fall back to -1, while the nullable targets below
            // receive null for missing values.
            oSCReport.EventLogID= PlusCommon.cNull.ToSysInt32(EventLogID, -1);
            oSCReport.EventlogServiceID= PlusCommon.cNull.ToSysInt32(EventlogServiceID, -1);
            oSCReport.ClientID= iClientID;
            oSCReport.VehicleID = iVehicleID;
            oSCReport.UploadDT= PlusCommon.cNull.ToNDateTime(UploadDT);
            oSCReport.Success= PlusCommon.cNull.ToSysBoolean(Success);
            oSCReport.ServiceDate= PlusCommon.cNull.ToNDateTime(ServiceDate);
            oSCReport.Comments= PlusCommon.cNull.ToSysString(Comments);
            oSCReport.Serial= PlusCommon.cNull.ToSysString(Serial);
            oSCReport.DOB= PlusCommon.cNull.ToNDateTime(DOB);
            oSCReport.FirstName= PlusCommon.cNull.ToSysString(FirstName);
            oSCReport.LastName= PlusCommon.cNull.ToSysString(LastName);
            oSCReport.DLNum= PlusCommon.cNull.ToSysString(DLNum);
            oSCReport.LicensePlate= PlusCommon.cNull.ToSysString(LicensePlate);
            oSCReport.Odometer= PlusCommon.cNull.ToNInt32(Odometer);
            oSCReport.VIN= PlusCommon.cNull.ToSysString(VIN);
            oSCReport.Model= PlusCommon.cNull.ToSysString(Model);
            oSCReport.Replaces= PlusCommon.cNull.ToNInt32(Replaces);
            // Approved is not taken from the Approved property. It is set from bSaveAndResend on
            // every save, so a plain save stores false.
            oSCReport.Approved= bSaveAndResend;
            oSCReport.Hide = Hide;
            // Resend of an uploaded report: the new row links to the old ID through Replaces and
            // its UploadDT is cleared, so the status queries treat it as not yet uploaded.
            if (bSaveAndResend && !PlusCommon.cNull.IsNullVal(this.UploadDT) && iSCReportID > 0)
            {
                oSCReport.Replaces = iSCReportID;
                oSCReport.UploadDT = null;
            }
            
            // Only new rows get AddDT and AddBy and are added to the set. An existing row was
            // fetched from this repository and is changed in place before SaveChanges.
            if (iSCReportID2 <= 0) {
                oSCReport.AddDT= DateTime.Now;
                oSCReport.AddBy= (int)iAuditID;
                oRepoJur.SCReports.Add(oSCReport);
            }

            oRepoJur.SaveChanges();
            // Copies the row's key back into the property after saving, so the caller sees the ID
            // of the row that was written.
            SCReportID = oSCReport.SCReportID;

            // The client and vehicle are saved only after the report row, and only if they were
            // loaded above. The dirty list is not cleared here, so a second save repeats the same
            // propagation.
            if (bUpdate)
            {
                if (oBusiClient != null)
                {
                    oBusiClient.SaveClient(iAuditID, false);
                }
                if (oBusiVehicle != null)
                {
                    oBusiVehicle.SaveVehicle(iAuditID, false);
                }
            }

			return arrValErrors;
		}
		
		/// <summary>
		/// Returns the matching entity, or null when no row has this ID.
		/// </summary>
		public PlusDomain.SCReport GetSCReport(int iSCReportID)
		{
			PlusDomain.IRepositoryJur oRepoJur= RepoJur();
            return oRepoJur.SCReports.FirstOrDefault(x => x.SCReportID == iSCReportID);
		}
		
		/// <summary>
		/// Fills every property from the stored row, or from an empty SCReportDO when the ID is not
		/// found, and then resets dirty tracking.
		/// </summary>
		public virtual void LoadSCReport(int iSCReportID)
		{
			PlusDomain.IRepositoryJur oRepoJur= RepoJur();
			PlusDomain.SCReportDO oSCReport= GetSCReport(iSCReportID);
			if (oSCReport == null) {
				oSCReport= new PlusDomain.SCReportDO();
			}
            SCReportID = PlusCommon.cNull.ToN(oSCReport.SCReportID);
            EventLogID = PlusCommon.cNull.ToN(oSCReport.EventLogID);
            EventlogServiceID = PlusCommon.cNull.ToN(oSCReport.EventlogServiceID);
            ClientID = PlusCommon.cNull.ToN(oSCReport.ClientID);
            VehicleID = PlusCommon.cNull.ToN(oSCReport.VehicleID);
            UploadDT = PlusCommon.cNull.ToN(oSCReport.UploadDT);
            Success = PlusCommon.cNull.ToN(oSCReport.Success);
            ServiceDate = PlusCommon.cNull.ToN(oSCReport.ServiceDate);
            Comments = PlusCommon.cNull.ToNString(oSCReport.Comments);
            Serial = PlusCommon.cNull.ToNString(oSCReport.Serial);
            DOB = PlusCommon.cNull.ToN(oSCReport.DOB);
            FirstName = PlusCommon.cNull.ToNString(oSCReport.FirstName);
            LastName = PlusCommon.cNull.ToNString(oSCReport.LastName);
            DLNum = PlusCommon.cNull.ToNString(oSCReport.DLNum);
            LicensePlate = PlusCommon.cNull.ToNString(oSCReport.LicensePlate);
            Odometer = PlusCommon.cNull.ToN(oSCReport.Odometer);
            VIN = PlusCommon.cNull.ToNString(oSCReport.VIN);
            Model = PlusCommon.cNull.ToNString(oSCReport.Model);
            Approved = PlusCommon.cNull.ToN(oSCReport.Approved);
            Replaces = PlusCommon.cNull.ToN(oSCReport.Replaces);
            Hide = oSCReport.Hide;
            
            // This reset must follow the assignments above. Each tracked setter marks its field
            // dirty when the loaded value differs from the previous one, and without the reset
            // those loaded values would later be copied to the client or vehicle as if edited.
            m_arrDirtyFields = new List<string>();
        }
        
        /// <summary>
        /// Clears any earlier show settings and then marks every report field as shown.
        /// </summary>
        public virtual void LoadGetSCReportFields()
        {
            ClearShowFields();
            SetShowField(p_SCReportID, true);
            SetShowField(p_EventLogID, true);
            SetShowField("EventlogServiceID", true);
            SetShowField("ClientID", true);
            SetShowField("VehicleID", true);
            SetShowField("UploadDT", true);
            SetShowField("Success", true);
            SetShowField("ServiceDate", true);
            SetShowField("Comments", true);
            SetShowField("Serial", true);
            SetShowField(p_DOB, true);
            SetShowField("FirstName", true);
            SetShowField("LastName", true);
            SetShowField("DLNum", true);
            SetShowField("LicensePlate", true);
            SetShowField("Odometer", true);
            SetShowField("VIN", true);
            SetShowField("Model", true);
            SetShowField("Approved", true);
            SetShowField("Replaces", true);
            SetShowField("Hide", true);
        }
        
        /// <summary>
        /// Only SCReportID and EventLogID are required. ValidateSCReport reloads this set on each
        /// call, so changes made here apply to the next validation.
        /// </summary>
        public virtual void LoadRequiredSCReportFields()
        {
            ClearRequiredFields();
            SetRequiredField(p_SCReportID, true);
            SetRequiredField(p_EventLogID, true);
        }
        
		/// <summary>
		/// Runs the base class type and length checks on each field not named in SkipFields and
		/// collects every error. Fields are checked independently, so several errors can come back
		/// at once, and an empty list means the fields passed.
		/// </summary>
		public List<PlusCommon.cValidationError> ValidateSCReport(List<string> SkipFields)
		{
			LoadRequiredSCReportFields();
			List<PlusCommon.cValidationError> arrValErrors= new List<PlusCommon.cValidationError>();
			if (!SkipFields.Contains(p_SCReportID)) {
				ValidateInteger(this.SCReportID, p_SCReportID, arrValErrors, null, null, "");
			}

			if (!SkipFields.Contains(p_EventLogID)) {
				ValidateInteger(this.EventLogID, p_EventLogID, arrValErrors, null, null, "");
			}

			if (!SkipFields.Contains("EventlogServiceID")) {
				ValidateInteger(this.EventlogServiceID, "EventlogServiceID", arrValErrors, null, null, "");
			}

			if (!SkipFields.Contains("ClientID")) {
				ValidateInteger(this.ClientID, "ClientID", arrValErrors, null, null, "");
			}

			if (!SkipFields.Contains("VehicleID")) {
				ValidateInteger(this.VehicleID, "VehicleID", arrValErrors, null, null, "");
			}

			if (!SkipFields.Contains("UploadDT")) {
				ValidateDate(this.UploadDT, "UploadDT", arrValErrors);
			}

			if (!SkipFields.Contains("Success")) {
				ValidateBoolean(this.Success, "Success", arrValErrors, "");
			}

			if (!SkipFields.Contains("ServiceDate")) {
				ValidateDate(this.ServiceDate, "ServiceDate", arrValErrors);
			}

			if (!SkipFields.Contains("Comments")) {
				// The last two arguments are the length bounds: Comments 0 to 1000, Serial 0 to 8.
				ValidateString(this.Comments, "Comments", arrValErrors, 0, 1000);
			}

			if (!SkipFields.Contains("Serial")) {
				ValidateString(this.Serial, "Serial", arrValErrors, 0, 8);
			}

			if (!SkipFields.Contains(p_DOB)) {
				// DOB is the only date given bounds: default(DateTime) up to today's date, which
				// is computed at call time.
				ValidateDate(m_odDOB, p_DOB, arrValErrors, default(DateTime), DateTime.Now.Date);
			}

			if (!SkipFields.Contains("FirstName")) {
				// Name, licence, plate and VIN limits are passed as 0 to 20, 30, 25, 50 and 25,
				// read from the backing fields.
				ValidateString(this.m_osFirstName, "FirstName", arrValErrors, 0, 20);
			}

			if (!SkipFields.Contains("LastName")) {
				ValidateString(this.m_osLastName, "LastName", arrValErrors, 0, 30);
			}

			if (!SkipFields.Contains("DLNum")) {
				ValidateString(this.m_osDLNum, "DLNum", arrValErrors, 0, 25);
			}

			if (!SkipFields.Contains("LicensePlate")) {
				ValidateString(this.m_osLicensePlate, "LicensePlate", arrValErrors, 0, 50);
			}

			if (!SkipFields.Contains("Odometer")) {
				ValidateInteger(this.m_oiOdometer, "Odometer", arrValErrors, null, null, "");
			}

			if (!SkipFields.Contains("VIN")) {
				ValidateString(this.m_osVIN, "VIN", arrValErrors, 0, 25);
			}

			if (!SkipFields.Contains("Model")) {
				ValidateString(this.Model, "Model", arrValErrors, 0, 50);
			}

			if (!SkipFields.Contains("Approved")) {
				ValidateBoolean(this.Approved, "Approved", arrValErrors, "");
			}

			if (!SkipFields.Contains("Replaces")) {
				ValidateInteger(this.Replaces, "Replaces", arrValErrors, null, null, "");
			}

			return arrValErrors;
		}
		#endregion Standard Methods
		
		#region SelectListMethods
        
		/// <summary>
		/// Maps each exception row of one report into an SCExceptionDO in the order the query
		/// returns them; an unknown report ID gives an empty list.
		/// </summary>
		public virtual List<PlusDomain.SCExceptionDO> GetSCExceptionsListByReport(int iSCReportID)
		{
			PlusDomain.IRepositoryJur oRepoJur= RepoJur();
			var dbx= oRepoJur.SCExceptions;
            var iqr = dbx.Where(x => x.SCReportID == iSCReportID);
            return iqr.Select(x => new PlusDomain.SCExceptionDO
            {
                SCExceptionID = x.SCExceptionID,
                Code = x.Code,
                Message = x.Message,
                Reason = x.Reason,
                FullException = x.FullException,
                Corrected = x.Corrected,
                AddDT = x.AddDT
            }).ToList();
		}
		
        /// <summary>
        /// Builds an unexecuted query for a status. All returns every row, including hidden and
        /// replaced ones. Other statuses start from rows with Hide false and an empty SCReport1
        /// collection, and a status not handled in the switch keeps only that base filter.
        /// </summary>
        public virtual IQueryable<PlusDomain.SCReport> GetSCReportQuery(PlusDomain.ReportStatusID iReportStatusID)
        {
            var repoJ = RepoJur();

            if (iReportStatusID == PlusDomain.ReportStatusID.All)
            {
                return repoJ.SCReports;
            }

            var dbxr = repoJ.SCReports;

            IQueryable<PlusDomain.SCReport> iqr = dbxr.Where(r => r.Hide == false && !r.SCReport1.Any());

            switch (iReportStatusID)
            {
                case PlusDomain.ReportStatusID.Error:
                    // Error: at least one exception not yet marked Corrected.
                    iqr = iqr.Where(r => r.SCExceptions.Any(y => !y.Corrected));
                    break;
                case PlusDomain.ReportStatusID.Sent:
                    // Sent: has an upload date and no exceptions at all, corrected or not.
                    iqr = iqr.Where(r => r.UploadDT.HasValue && !r.SCExceptions.Any());
                    break;
                case PlusDomain.ReportStatusID.Waiting:
                    // Waiting: no upload date, a service date present and no exceptions.
                    iqr = iqr.Where(r => !r.UploadDT.HasValue && r.ServiceDate.HasValue && !r.SCExceptions.Any());
                    break;
            }

            return iqr;
		}
        
		/// <summary>
		/// Lists one client's reports, newest service date first. Any report named in another row's
		/// Replaces is left out, so each resend chain shows only its latest row.
		/// </summary>
		public List<cSCReportEventItem> GetSCReportEventItemList(long iClientID)
		{
			var oRepoJur= RepoJur();
            var dbx = oRepoJur.SCReports;
            var iqr = dbx.Where(x => x.ClientID == iClientID && !oRepoJur.SCReports.Any(e => e.Replaces.HasValue && e.Replaces == x.SCReportID));
            return iqr.Select(item => new cSCReportEventItem
            {
                SCReportID = item.SCReportID,
                EventID = item.EventLogID,
                ServiceType = item.EventlogService.Description,
                ServiceDate = item.ServiceDate,
                SerialNumber = item.Serial,
                VIN = item.VIN,
                Success = item.Success
            }).OrderByDescending(x => x.ServiceDate).ToList();
		}
        
        /// <summary>
        /// Returns one page of grid rows, and the page number is 1-based. For example, page 3 with
        /// size 20 skips (3*20)-20 = 40 rows and takes the next 20.
        /// </summary>
        public List<cSCReportGridData> GetSCReportList(PlusDomain.ReportStatusID iReportStatusID, int iCurrentPage, int iPageSize)
        {
            var iqr = GetSCReportQuery(iReportStatusID);

            if (iReportStatusID == PlusDomain.ReportStatusID.Error)
            {
                // For Error status the rows are grouped by client. Clients are ordered by the
                // newest service date among their failing reports, then by client ID, then each
                // client's reports newest first, so the paging never splits the order
                // unpredictably.
                iqr = iqr.OrderByDescending(x => x.Client.SCReports.Where(r => r.SCExceptions.Any(y => !y.Corrected)).Max(z => z.ServiceDate))
                        .ThenBy(x => x.ClientID)
                        .ThenByDescending(x => x.ServiceDate);
            }
            else
            {
                iqr = iqr.OrderByDescending(r => r.ServiceDate);
            }

            // Paging is applied after ordering so that page boundaries are stable between calls.
            iqr = iqr.Skip(((iCurrentPage * iPageSize) - iPageSize)).Take(iPageSize);

            // ServiceDate falls back to the event log's service date and then to AddDT. The
            // message is that of the highest-ID uncorrected exception, or null when there is none.
            IQueryable<cSCReportGridData> grid_data = iqr.Select(r => new cSCReportGridData {
                SCReportID = r.SCReportID,
                ClientID = r.ClientID,
                ClientName = r.FirstName + " " + r.LastName,
                ServiceDate = r.ServiceDate ?? r.EventLog.ServiceDate ?? r.AddDT,
                Service = r.EventlogService == null ? "?" : r.EventlogService.Description,
                EventLogID = r.EventLogID,
                UploadDT = r.UploadDT,
                SCExceptionMessage = r.SCExceptions.Where(x => !x.Corrected).OrderByDescending(x => x.SCExceptionID).Select(x => x.Message).FirstOrDefault()
            });
            // The query runs against the repository only at this point.
            return grid_data.ToList();
        }

        /// <summary>
        /// Finds the unit type of the first unit with this serial, then returns the SCUnitType1
        /// value of the first SC unit type with that ID, or null when nothing matches.
        /// </summary>
        private string GetSCUnitTypeModel(string sSerialCur)
        {
            var iqr = RepoJur();
            int? iUnitTypeID = iqr.Units.Where(u => u.Serial == sSerialCur).Select(u => u.UnitTypeID).FirstOrDefault();
            return iqr.SCUnitTypes.Where(x => x.UnitTypeID == iUnitTypeID).Select(x => x.SCUnitType1).FirstOrDefault();
        }

        /// <summary>
        /// Starts from one report and diagnoses its vehicle's history. When the serial history can
        /// be rebuilt, it queues replacement reports that replay the vehicle's event logs from the
        /// last known good point. Every outcome is reported as a readable message. A non-positive
        /// web user ID gives a dry run that only counts what would be created.
        /// </summary>
        public string AutoFixSCReports(int iSCReportID, PlusDomain.WebUserID iWebUserID)
        {
            PlusDomain.IRepositoryJur oRepoJur = RepoJur();
            PlusDomain.SCReport oSCReport = oRepoJur.SCReports.FirstOrDefault(x => x.SCReportID == iSCReportID);
            if (oSCReport == null)
            {
                return "No such SCReportID! " + iSCReportID.ToString();
            }
            if (oSCReport.EventLog == null)
            {
                return "No Valid eventlog for this SCReport!";
            }
            // A missing vehicle on the event log becomes -1, which then fails the comparison
            // unless the report's VehicleID is also -1.
            long iVehicleID = oSCReport.EventLog.VehicleID ?? -1;
            if (iVehicleID != oSCReport.VehicleID)
            {
                return "SCReport has non matching VehicleID from EventLog!";
            }

            // Open installs of sample-head unit types in this vehicle, meaning those with no
            // removal date. The query is reused later for counts and for naming a second head.
            IQueryable<PlusDomain.Install> iqr_install = oRepoJur.Installs.Where(i => i.VehicleID == iVehicleID && i.RemDate == null && i.Unit.UnitType.IsSampleHead);
            PlusDomain.Install oInstall1 = iqr_install.OrderByDescending(x => x.InstDate).FirstOrDefault();

            // The highest-ID report for the vehicle that has an upload date, whatever its success
            // flag.
            PlusDomain.SCReport oLatestSuccessfulWasSent = oRepoJur.SCReports.Where(x => x.VehicleID == iVehicleID && x.UploadDT.HasValue).OrderByDescending(x => x.SCReportID).FirstOrDefault();
            if (oLatestSuccessfulWasSent == null)
            {
                return "no SCReport sent for this vehicle!";
            }
            // Either the quoted serial of the newest open install or the word Deinstalled, used in
            // the final messages.
            string sCurInstallSerial = oInstall1 == null ? "Deinstalled" : "'" + oInstall1.Unit.Serial + "'";
            // When the latest uploaded report has no exceptions and succeeded, nothing is queued.
            // The method only reports whether the installed serial agrees with it, or whether a
            // vehicle with no open install last had a deinstall.
            if (oLatestSuccessfulWasSent.SCExceptions.Any() == false)
            {
                if (oLatestSuccessfulWasSent.Success == true && oLatestSuccessfulWasSent.Success != null)
                {
                    string sRetMesg = "The latest SCReport was sent without exception on '" + oLatestSuccessfulWasSent.UploadDT.ToString() + "' for service on '" + oLatestSuccessfulWasSent.ServiceDate.ToString() + "'.";
                    if (oInstall1 == null)
                    {
                        if (PlusDomain.PlusData.EventLogServiceDeinstalls.Contains(oLatestSuccessfulWasSent.EventlogServiceID) == false)
                        {
                            return sRetMesg + " But last service is not a deinstall?";
                        }
                    }
                    else if (oLatestSuccessfulWasSent.Serial != oInstall1.Unit.Serial)
                    {
                        return sRetMesg + " But Serial numbers NOT in sync! " + oLatestSuccessfulWasSent.Serial + "!=" + sCurInstallSerial + "!";
                    }
                    return sRetMesg + " Serial numbers in sync '" + sCurInstallSerial + "'.";
                }
            }

            // Anchor for the repair: the latest uploaded, successful, exception-free report. Its
            // event log is the replay start unless a mismatch exception below moves it.
            PlusDomain.SCReport oReportLastCorrect = oRepoJur.SCReports.Where(x => x.VehicleID == iVehicleID && x.UploadDT.HasValue && x.Success == true && !x.SCExceptions.Any()).OrderByDescending(x => x.SCReportID).FirstOrDefault();
            if (oReportLastCorrect == null)
            {
                return "Vehicle " + iVehicleID.ToString() + " has no successful reports!";
            }
            PlusDomain.EventLog oEventLogLastCorrect = oReportLastCorrect.EventLog;

            // Newest SerialNumberMismatch exception for this vehicle that was raised on a report
            // uploaded after the anchor.
            PlusDomain.SCException oSCEx = oRepoJur.SCExceptions
                .Where(x => x.SCReport.VehicleID == iVehicleID && x.Message.StartsWith("SerialNumberMismatch") && x.SCReport.UploadDT > oReportLastCorrect.UploadDT)
                .OrderByDescending(x => x.AddDT).FirstOrDefault();
            if (oSCEx == null)
            {
                // Without a mismatch, the vehicle must have at most one open sample head. The
                // method then looks instead for SerialNumberInactivate or DeviceAlreadyInstalled
                // exceptions on the latest uploaded report.
                if (iqr_install.Count() > 1) {
                    return "Install table shows multiple sample heads installed in this vehicle. This must be fixed first!";
                }
                oSCEx = oLatestSuccessfulWasSent.SCExceptions
                    .Where(x => (x.Message.StartsWith("SerialNumberInactivate") || x.Message.StartsWith("DeviceAlreadyInstalled")) && x.SCReport.UploadDT > oReportLastCorrect.UploadDT)
                    .OrderByDescending(x => x.SCReportID).FirstOrDefault();
                if (oSCEx == null)
                {
                    return "Vehicle " + iVehicleID.ToString() + " has no recent SerialNumberMismatch, SerialNumberInactivate or DeviceAlreadyInstalled SCExceptions!";
                }
            }
            else
            {
                // The message is split on single quotes, so for a text like Mismatch 'A' vs 'B' at
                // 'C' the tokens are the text before A, then A, then vs, then B, and so on. Token
                // 1 becomes sSerial1 and token 3 becomes sSerial2. Fewer than five quote
                // characters gives fewer than six tokens and is rejected.
                string[] Tokens = oSCEx.Message.Split('\'');
                if (Tokens.Length < 6)
                {
                    return "SCException Message is not in expected format!";
                }
                string sSerial1 = Tokens[1];
                string sSerial2 = Tokens[3];

                // The replay anchor moves to the newest event log in this vehicle for sSerial2
                // whose service is not a deinstall.
                oEventLogLastCorrect = oRepoJur.EventLogs
                    .Where(x => x.SerialNumber == sSerial2 && x.VehicleID == iVehicleID && x.EventLogServiceID.HasValue && !PlusDomain.PlusData.EventLogServiceDeinstalls.Contains(x.EventLogServiceID.Value))
                    .OrderByDescending(x => x.ServiceDate).FirstOrDefault();
                if (oEventLogLastCorrect == null)
                {
                    return "Serial '" + sSerial2 + "' was never installed/serviced in vehicleid " + iVehicleID.ToString() + "!";
                }

                // With two or more open heads, one whose serial differs from sSerial1 is named and
                // the method stops.
                if (iqr_install.Count() > 1)
                {
                    string sSerial2_in_query = iqr_install.Where(i => i.Unit.Serial != sSerial1).Select(x => x.Unit.Serial).FirstOrDefault();
                    return "Install table shows 2nd sample head '" + sSerial2_in_query + "' installed in this vehicle. This must be deinstalled first!";
                } else if (oInstall1 != null)
                {
                    // If the single open install differs from sSerial1, it takes sSerial1's place,
                    // and if it now equals sSerial2 the mismatch counts as already resolved.
                    if (oInstall1.Unit.Serial != sSerial1)
                    {
                        sSerial1 = oInstall1.Unit.Serial;
                        if (sSerial1 == sSerial2)
                        {
                            return "SC Serial number now matches current Install table '" + sSerial1 + "'!";
                        }
                    }
                }
            }

            // Stops when some report already replaces the report that raised the chosen exception,
            // so the same fix is not queued twice.
            if (oRepoJur.SCReports.Any(x => x.Replaces == oSCEx.SCReport.SCReportID))
            {
                return "Already attempted to fix latest SerialNumberMismatch!";
            }

            // All event logs from the anchor's service date onward, oldest first, because the loop
            // replays them in time order.
            List<PlusDomain.EventLog> arrEventLogsAfterConfidence = oRepoJur.EventLogs
                .Where(x => x.VehicleID == iVehicleID && x.ServiceDate >= oEventLogLastCorrect.ServiceDate)
                .OrderBy(x => x.ServiceDate).ToList();
            if (!arrEventLogsAfterConfidence.Any())
            {
                return "There are no event logs to fix?!";
            }

            // Refuses while visible, unsent reports with a service date exist that are approved or
            // are not replacements, so fixes are not stacked on pending ones.
            int iUnsentCount = oRepoJur.SCReports.Count(x => x.VehicleID == iVehicleID && x.UploadDT == null && !x.Hide && x.ServiceDate.HasValue && (x.Approved == true || x.Replaces == null));
            if (iUnsentCount > 0)
            {
                return "There are " + iUnsentCount.ToString() + " unsent records for this serial. Wait for current fixes to be processed before fixing again!";
            }

            // sAfterEventLastCorrectSerial tracks the serial the replay believes is installed, and
            // an empty string means none after a deinstall. sExpectedModel follows it and is
            // passed to each new report.
            string sAfterEventLastCorrectSerial = oEventLogLastCorrect.SerialNumber;
            string sExpectedModel = GetSCUnitTypeModel(sAfterEventLastCorrectSerial);

            List<PlusDomain.SCReport> arrReportsToFix = new List<PlusDomain.SCReport>();
            foreach (PlusDomain.EventLog oEventLogThis in arrEventLogsAfterConfidence)
            {
                switch ((PlusDomain.EventLogServiceID)oEventLogThis.EventLogServiceID.Value)
                {
                    case PlusDomain.EventLogServiceID.DeinstallOtherVehicle:
                    case PlusDomain.EventLogServiceID.Deinstall:
                    case PlusDomain.EventLogServiceID.DeinstallNonactivation:
                        {
                            // A deinstall of the tracked serial queues a replacement for that
                            // log's latest failed, unreplaced report, or a report with no Replaces
                            // if none exists, and marks the vehicle as empty. Deinstalls of other
                            // serials are ignored.
                            if (sAfterEventLastCorrectSerial == oEventLogThis.SerialNumber)
                            {
                                PlusDomain.SCReport oLatestUnfixed = oEventLogThis.SCReports
                                    .Where(x => x.Success != true && !oRepoJur.SCReports.Any(y => y.Replaces == x.SCReportID))
                                    .OrderByDescending(x => x.SCReportID).FirstOrDefault();
                                PlusDomain.SCReport oSCReportLatestConf = new PlusDomain.SCReport(oEventLogThis, sExpectedModel, iWebUserID, oLatestUnfixed == null ? (int?)null : oLatestUnfixed.SCReportID)
                                {
                                    Comments = k_AutoFix
                                };
                                arrReportsToFix.Add(oSCReportLatestConf);
                                sAfterEventLastCorrectSerial = "";
                            }
                            break;
                        }
                    case PlusDomain.EventLogServiceID.Install:
                    case PlusDomain.EventLogServiceID.ReinstallSameVehicle:
                    case PlusDomain.EventLogServiceID.Other:
                    case PlusDomain.EventLogServiceID.Recall:
                        {
                            // An install-type log for a different serial first queues a synthetic
                            // Deinstall of the tracked serial one minute earlier, unless nothing
                            // was installed. It then queues the install and switches the tracked
                            // serial and model. For example, an install of B at 10:00 while A is
                            // tracked gives a Deinstall of A at 09:59 followed by the install of
                            // B.
                            if (sAfterEventLastCorrectSerial != oEventLogThis.SerialNumber)
                            {
                                if (!String.IsNullOrWhiteSpace(sAfterEventLastCorrectSerial))
                                {
                                    DateTime dtU = oEventLogThis.ServiceDate.Value.AddMinutes(-1);
                                    PlusDomain.SCReport oSCReportDeconf = oEventLogThis.SCReports
                                        .Where(x => x.Success != true && PlusDomain.PlusData.EventLogServiceDeinstalls.Contains(x.EventlogServiceID) && !oRepoJur.SCReports.Any(y => y.Replaces == x.SCReportID))
                                        .OrderByDescending(x => x.SCReportID).FirstOrDefault();
                                    if (oSCReportDeconf == null)
                                    {
                                        // Fallback: an unreplaced deinstall report for this
                                        // vehicle dated exactly one minute before this log, the
                                        // same time the synthetic deinstall below is given.
                                        oSCReportDeconf = oRepoJur.SCReports.FirstOrDefault(r => r.VehicleID == iVehicleID && r.ServiceDate == dtU && PlusDomain.PlusData.EventLogServiceDeinstalls.Contains(r.EventlogServiceID) && !oRepoJur.SCReports.Any(y => y.Replaces == r.SCReportID));
                                    }

                                    // Built before sExpectedModel is switched, so the synthetic
                                    // deinstall carries the outgoing serial's model.
                                    PlusDomain.SCReport oSCReportDeconfNew = new PlusDomain.SCReport(oEventLogThis, sExpectedModel, iWebUserID, oSCReportDeconf == null ? (int?)null : oSCReportDeconf.SCReportID)
                                    {
                                        EventlogServiceID = (int)PlusDomain.EventLogServiceID.Deinstall,
                                        Serial = sAfterEventLastCorrectSerial,
                                        ServiceDate = dtU,
                                        Comments = k_AutoFix
                                    };
                                    arrReportsToFix.Add(oSCReportDeconfNew);
                                }

                                PlusDomain.SCReport oSCReportInstall = oEventLogThis.SCReports
                                    .Where(x => x.Success != true && PlusDomain.PlusData.EventLogServiceInstalls.Contains(x.EventlogServiceID) && !oRepoJur.SCReports.Any(y => y.Replaces == x.SCReportID))
                                    .OrderByDescending(x => x.SCReportID).FirstOrDefault();
                                sAfterEventLastCorrectSerial = oEventLogThis.SerialNumber;
                                sExpectedModel = GetSCUnitTypeModel(sAfterEventLastCorrectSerial);
                                PlusDomain.SCReport oSCReportNew = new PlusDomain.SCReport(oEventLogThis, sExpectedModel, iWebUserID, oSCReportInstall == null ? (int?)null : oSCReportInstall.SCReportID)
                                {
                                    Comments = k_AutoFix
                                };
                                arrReportsToFix.Add(oSCReportNew);
                            }
                            break;
                        }
                    default:
                        {
                            // Any other service must be on the tracked serial. Otherwise the
                            // replay stops and asks for an event log fix, with a different wording
                            // when the starting report has an open mismatch exception.
                            if (sAfterEventLastCorrectSerial != oEventLogThis.SerialNumber)
                            {
                                PlusDomain.SCReport oSCReportThis = oEventLogThis.SCReports.Where(x => x.SCReportID == iSCReportID).FirstOrDefault();
                                if (String.IsNullOrWhiteSpace(sAfterEventLastCorrectSerial))
                                {
                                    return "Service of unit '" + oEventLogThis.SerialNumber + "' has no expected installed device. Please fix eventlog " + oEventLogThis.EventlogID + " on " + oEventLogThis.ServiceDate.ToString() + "!";
                                }

                                if (oSCReportThis != null)
                                {
                                    PlusDomain.SCException oSCExThis = oSCReportThis.SCExceptions.Where(x => !x.Corrected && x.Message.StartsWith("SerialNumberMismatch")).OrderByDescending(x => x.SCExceptionID).FirstOrDefault();
                                    if (oSCExThis != null)
                                    {
                                        return "Service of unit '" + oEventLogThis.SerialNumber + "' is not the expected installed device '" + sAfterEventLastCorrectSerial + "'. Please fix the appropriate eventlog from the list above.";
                                    }
                                }
                                return "Service of unit '" + oEventLogThis.SerialNumber + "' is not the expected installed device '" + sAfterEventLastCorrectSerial + "'.";
                            }
                            else
                            {
                                // A service on the tracked serial is resent only when its latest
                                // failed, unreplaced report has a mismatch or already-installed
                                // exception.
                                PlusDomain.SCReport oSCReportLatestConf = oEventLogThis.SCReports
                                    .Where(x => x.Success != true
                                        && x.SCExceptions.Any(y => y.Message.StartsWith("SerialNumberMismatch") || y.Message.StartsWith("DeviceAlreadyInstalled"))
                                        && !oRepoJur.SCReports.Any(y => y.Replaces == x.SCReportID))
                                    .OrderByDescending(x => x.SCReportID).FirstOrDefault();
                                if (oSCReportLatestConf != null)
                                {
                                    PlusDomain.SCReport oSCReportNew = new PlusDomain.SCReport(oEventLogThis, sExpectedModel, iWebUserID, oSCReportLatestConf.SCReportID)
                                    {
                                        Comments = k_AutoFix
                                    };
                                    arrReportsToFix.Add(oSCReportNew);
                                }
                            }

                            break;
                        }
                }
            }

            // Counts the queued reports that supersede an existing one, for the summary message.
            int iReplaces = arrReportsToFix.Count(x => x.Replaces.HasValue);
            // A non-positive web user ID is a dry run: the message is returned and nothing is
            // added or saved.
            if ((int)iWebUserID <= 0)
            {
                return arrReportsToFix.Count.ToString() + " SCReports can be sent. " + iReplaces.ToString() + " corrected to get to " + sCurInstallSerial + ".";
            }
            // All queued reports are added and saved in one SaveChanges call.
            arrReportsToFix.ForEach(x => oRepoJur.SCReports.Add(x));
            oRepoJur.SaveChanges();

            return arrReportsToFix.Count.ToString() + " SCReports have been created and will be sent. " + iReplaces.ToString() + " corrected to get to " + sCurInstallSerial + ".";
		}

        /// <summary>
        /// Repairs a failed report whose event log has a new serial by queuing a fixed sequence: a
        /// deinstall of the old serial, a reinstall of the new one, the failed report's
        /// replacement, replacements for the logs in others, a deinstall of the new serial and a
        /// reinstall of the old one. Steps are skipped depending on the last good report and the
        /// service types. Success and dry run both return an empty string, and any other result is
        /// a message.
        /// </summary>
        public string AutoFixSCReportWithOldSerial(PlusDomain.IRepositoryJur oRepoJur, PlusDomain.SCReport oSCReport0, PlusDomain.WebUserID iWebUserID, int[] others)
        {
            if (oSCReport0.Success == true)
            {
                return "This SCReport didnt fail!";
            }
            if (oSCReport0.EventLog == null)
            {
                return "No Valid eventlog for this SCReport!";
            }
            // A missing vehicle on the event log becomes -1 and then fails the comparison unless
            // the report's VehicleID is also -1.
            long iVehicleID = oSCReport0.EventLog.VehicleID ?? -1;
            if (iVehicleID != oSCReport0.VehicleID)
            {
                return "SCReport has non matching VehicleID from EventLog!";
            }

            // The last good report is the latest uploaded, successful, exception-free one. Its
            // serial is treated as the old serial, and its event log is the base for the synthetic
            // reports.
            PlusDomain.SCReport oLatestSuccessfulWasSent = oRepoJur.SCReports
                .Where(x => x.VehicleID == iVehicleID && x.UploadDT.HasValue && x.Success == true && !x.SCExceptions.Any())
                .OrderByDescending(x => x.SCReportID).FirstOrDefault();
            if (oLatestSuccessfulWasSent == null)
            {
                return "Vehicle " + iVehicleID.ToString() + " has no successful sent reports!";
            }
            string sBeforeEventLastCorrectSerial = oLatestSuccessfulWasSent.Serial;
            string sAfterEventLastCorrectSerial = oSCReport0.EventLog.SerialNumber;

            // True when the last accepted report was a deinstall, so no old serial is left to
            // remove or restore.
            bool bLastWasDeinstall = PlusDomain.PlusData.EventLogServiceDeinstalls.Contains(oLatestSuccessfulWasSent.EventlogServiceID);
            // Nothing is queued when the failed log's serial equals the last good serial and that
            // last report was not a deinstall.
            if (sAfterEventLastCorrectSerial == sBeforeEventLastCorrectSerial && !bLastWasDeinstall)
            {
                return "Vehicle " + iVehicleID.ToString() + " has the most recent serial. " + oLatestSuccessfulWasSent.Serial;
            }

            PlusDomain.EventLog oEventLogLastCorrect = oLatestSuccessfulWasSent.EventLog;
            string sExpectedModel1 = GetSCUnitTypeModel(sBeforeEventLastCorrectSerial);
            PlusDomain.EventLog oEventLogBroken = oSCReport0.EventLog;
            string sExpectedModel2 = GetSCUnitTypeModel(sAfterEventLastCorrectSerial);
            List<PlusDomain.SCReport> arrReportsToFix = new List<PlusDomain.SCReport>();
            // One timestamp is shared so the synthetic steps keep their order: now, then 2, 4 and
            // 5 minutes later.
            DateTime dtNow = DateTime.Now;
            if (!bLastWasDeinstall)
            {
                // Synthetic reports are built from the last good event log, then reassigned to the
                // broken log's ID with no Replaces link.
                PlusDomain.SCReport oSCReportDeconf = new PlusDomain.SCReport(oEventLogLastCorrect, sExpectedModel1, iWebUserID, null)
                {
                    EventLogID = oEventLogBroken.EventlogID,
                    EventlogServiceID = (int)PlusDomain.EventLogServiceID.Deinstall,
                    Comments = k_AutoFix,
                    Serial = sBeforeEventLastCorrectSerial,
                    ServiceDate = dtNow
                };
                arrReportsToFix.Add(oSCReportDeconf);
            }

            // A reinstall of the new serial is queued only when the failed service was not itself
            // an install.
            if (!PlusDomain.PlusData.EventLogServiceInstalls.Contains(oSCReport0.EventlogServiceID))
            {
                PlusDomain.SCReport oSCReportConf2 = new PlusDomain.SCReport(oEventLogLastCorrect, sExpectedModel2, iWebUserID, null)
                {
                    EventLogID = oEventLogBroken.EventlogID,
                    EventlogServiceID = (int)PlusDomain.EventLogServiceID.ReinstallSameVehicle,
                    Comments = k_AutoFix,
                    Serial = sAfterEventLastCorrectSerial,
                    ServiceDate = dtNow.AddMinutes(2)
                };
                arrReportsToFix.Add(oSCReportConf2);
            }

            {
                // The failed report is resent with Replaces pointing at it.
                PlusDomain.SCReport oSCReportNew = new PlusDomain.SCReport(oEventLogBroken, sExpectedModel2, iWebUserID, oSCReport0.SCReportID)
                {
                    Comments = k_AutoFix
                };
                arrReportsToFix.Add(oSCReportNew);
            }

            // Each extra log must exist, have a vehicle and a report, and carry the new serial.
            // The first failure returns a message before anything is added, and the queue is
            // dropped.
            if (others != null)
            {
                foreach (int iEventLogID2 in others)
                {
                    PlusDomain.EventLog oEventLog2 = oRepoJur.EventLogs.FirstOrDefault(x => x.EventlogID == iEventLogID2);
                    if (oEventLog2 == null)
                    {
                        return "Cant find eventlog2";
                    }
                    if (oEventLog2.Vehicle == null)
                    {
                        return "Cant find eventlog vehicle2";
                    }
                    // oSCReport0 is overwritten here, so after the loop it holds the last extra
                    // log's report rather than the original.
                    oSCReport0 = oEventLog2.SCReports.OrderByDescending(x => x.UploadDT).FirstOrDefault();
                    if (oSCReport0 == null)
                    {
                        return "No SCReportID for eventlog2! " + iEventLogID2.ToString();
                    }
                    if (oEventLog2.SerialNumber != sAfterEventLastCorrectSerial)
                    {
                        return "Other eventlog serial is not in series.";
                    }

                    PlusDomain.SCReport oSCReportNew2 = new PlusDomain.SCReport(oEventLog2, sExpectedModel2, iWebUserID, oSCReport0.SCReportID)
                    {
                        Comments = k_AutoFix
                    };
                    arrReportsToFix.Add(oSCReportNew2);
                }
            }

            // Because of that reassignment, this deinstall test uses the last report from others
            // when any are given.
            if (!PlusDomain.PlusData.EventLogServiceDeinstalls.Contains(oSCReport0.EventlogServiceID))
            {
                PlusDomain.SCReport oSCReportDeconf3 = new PlusDomain.SCReport(oEventLogLastCorrect, sExpectedModel2, iWebUserID, null)
                {
                    EventLogID = oEventLogBroken.EventlogID,
                    EventlogServiceID = (int)PlusDomain.EventLogServiceID.Deinstall,
                    Comments = k_AutoFix,
                    Serial = sAfterEventLastCorrectSerial,
                    ServiceDate = dtNow.AddMinutes(4)
                };
                arrReportsToFix.Add(oSCReportDeconf3);
            }

            // The old serial is reinstalled last, five minutes after now, so the sequence ends
            // with the last good serial in place.
            if (!bLastWasDeinstall)
            {
                PlusDomain.SCReport oSCReportConf1 = new PlusDomain.SCReport(oEventLogLastCorrect, sExpectedModel1, iWebUserID, null)
                {
                    EventLogID = oEventLogBroken.EventlogID,
                    EventlogServiceID = (int)PlusDomain.EventLogServiceID.ReinstallSameVehicle,
                    Comments = k_AutoFix,
                    Serial = sBeforeEventLastCorrectSerial,
                    ServiceDate = dtNow.AddMinutes(5)
                };
                arrReportsToFix.Add(oSCReportConf1);
            }

            // A dry run returns the same empty string as a save, so callers cannot tell the two
            // apart from the result.
            if ((int)iWebUserID <= 0)
            {
                return "";
            }

            arrReportsToFix.ForEach(x => oRepoJur.SCReports.Add(x));

            oRepoJur.SaveChanges();

            return "";
        }

        /// <summary>
        /// Resolves an event log ID to one of its reports and passes it, with this instance's
        /// repository, to AutoFixSCReportWithOldSerial. A missing log, vehicle or report returns a
        /// message instead.
        /// </summary>
        public string AutoFixEventLogWithOldSerial(int iEventLogID, PlusDomain.WebUserID iWebUserID, int[] others = null)
        {
            PlusDomain.IRepositoryJur oRepoJur = RepoJur();
            PlusDomain.EventLog oEventLog = oRepoJur.EventLogs.FirstOrDefault(x => x.EventlogID == iEventLogID);
            if (oEventLog == null)
            {
                return "Cant find eventlog";
            }
            if (oEventLog.Vehicle == null)
            {
                return "Cant find eventlog vehicle";
            }
            // Picks the first report in descending UploadDT order; under the default nullable
            // ordering, reports with an upload date sort ahead of those without one.
            PlusDomain.SCReport oSCReport0 = oEventLog.SCReports.OrderByDescending(x => x.UploadDT).FirstOrDefault();
            if (oSCReport0 == null)
            {
                return "No SCReportID for eventlog! " + iEventLogID.ToString();
            }

            return AutoFixSCReportWithOldSerial(oRepoJur, oSCReport0, iWebUserID, others);
        }

        #endregion SelectListMethods
    }
}
