/*
 * Holds one client record for the NM report as loosely typed properties, checks them, writes them
 * through the report data manager and reads them back. A caller fills the properties or calls
 * LoadNMClient, then calls SaveNMClient. SaveNMClient runs ValidateNMClient with an empty skip
 * list and writes only when no errors come back. Saving and list searches share one cNMReportMgr
 * created lazily per instance, while LoadNMClient reads through the jurisdiction repository
 * instead. LoadRequiredNMClientFields and LoadGetNMClientFields clear and refill the base class's
 * required and shown field sets, so each call replaces what an earlier call set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusDataMgr;
using PlusDataTransfer;
using PlusCommon;
using PlusBusiCommon;
using PlusDomain;

namespace PRITERIX
{
    [Serializable()]
    public class cNMClient : PlusBusi.cPlusBusiBase
    {
        /// <summary>
        /// Marked NonSerialized, so a deserialized instance starts with this null and DataMgrBase
        /// builds a fresh manager on first use.
        /// </summary>
        [NonSerialized()]
        private cNMReportMgr m_oDataMgr = null;

        public cNMClient() : base()
        {
        }

        public cNMClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// Creates the manager on the first call from ConfigInfo() and the jurisdiction connection
        /// string, then returns that same one. A subclass may override this, but DataMgr casts the
        /// result to cNMReportMgr, so any other type throws InvalidCastException there.
        /// </summary>
        protected virtual cDataMgrBase DataMgrBase()
        {
            if (m_oDataMgr == null)
            {
                m_oDataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
            }
            return m_oDataMgr;
        }

        /// <summary>
        /// Typed access used by SaveNMClient and GetNMClientListSearch, so both work through the
        /// one cached manager.
        /// </summary>
        protected cNMReportMgr DataMgr()
        {
            return (cNMReportMgr)DataMgrBase();
        }


        /// <summary>
        /// Held as object so it can carry null or an unconverted value until SaveNMClient converts
        /// it; after a save it holds the ID read back from the save parameters.
        /// </summary>
        public object NMClientRecordID { get; set; }

        public object DateSent { get; set; }

        public object ClientID { get; set; }

        public string FirstName { get; set; }

        public string MiddleName { get; set; }

        public string LastName { get; set; }

        public string Suffix { get; set; }

        public object DOB { get; set; }

        public string Sex { get; set; }

        public string DLJurisdiction { get; set; }

        public string DLNum { get; set; }

        public string PIN { get; set; }

        public string Address1 { get; set; }

        public string Address2 { get; set; }

        public string City { get; set; }

        public string County { get; set; }

        public string State { get; set; }

        public string Zip { get; set; }

        public string Phone1 { get; set; }

        public string Phone2 { get; set; }

        public string IndigentStatus { get; set; }

        public object Exception { get; set; }


        /// <summary>
        /// Clears the required set and marks only NMClientRecordID, so a field made required
        /// elsewhere is dropped each time validation runs.
        /// </summary>
        public virtual void LoadRequiredNMClientFields()
        {
            ClearRequiredFields();
            SetRequiredField("NMClientRecordID", true);
        }

        /// <summary>
        /// Checks each property not named in SkipFields and collects every failure rather than
        /// stopping at the first. List.Contains matches names exactly and case-sensitively, and
        /// SkipFields must not be null. For example, passing ["Zip","Phone2"] leaves those two out
        /// and checks the other twenty.
        /// </summary>
        public List<cValidationError> ValidateNMClient(List<string> SkipFields)
        {
            // Runs first so the required set is in place before any field is checked.
            LoadRequiredNMClientFields();
            List<cValidationError> arrBrokenRules = new List<cValidationError>();

            if (!SkipFields.Contains("NMClientRecordID"))
                ValidateInteger(NMClientRecordID, "NMClientRecordID", arrBrokenRules, null, null, "");
            if (!SkipFields.Contains("DateSent"))
                ValidateDate(DateSent, "DateSent", arrBrokenRules, System.DateTime.MinValue, System.DateTime.MinValue, "");
            if (!SkipFields.Contains("ClientID"))
                ValidateInteger(ClientID, "ClientID", arrBrokenRules, null, null, "");
            if (!SkipFields.Contains("FirstName"))
                ValidateString(FirstName, "FirstName", arrBrokenRules, 0, 20, "");
            if (!SkipFields.Contains("MiddleName"))
                ValidateString(MiddleName, "MiddleName", arrBrokenRules, 0, 20, "");
            if (!SkipFields.Contains("LastName"))
                ValidateString(LastName, "LastName", arrBrokenRules, 0, 30, "");
            if (!SkipFields.Contains("Suffix"))
                ValidateString(Suffix, "Suffix", arrBrokenRules, 0, 5, "");
            if (!SkipFields.Contains("DOB"))
                ValidateString(DOB, "DOB", arrBrokenRules, 0, 30, "");
            if (!SkipFields.Contains("Sex"))
                ValidateString(Sex, "Sex", arrBrokenRules, 0, 1, "");
            if (!SkipFields.Contains("DLJurisdiction"))
                ValidateString(DLJurisdiction, "DLJurisdiction", arrBrokenRules, 0, 2, "");
            if (!SkipFields.Contains("DLNum"))
                ValidateString(DLNum, "DLNum", arrBrokenRules, 0, 15, "");
            if (!SkipFields.Contains("PIN"))
                ValidateString(PIN, "PIN", arrBrokenRules, 0, 15, "");
            if (!SkipFields.Contains("Address1"))
                ValidateString(Address1, "Address1", arrBrokenRules, 0, 50, "");
            if (!SkipFields.Contains("Address2"))
                ValidateString(Address2, "Address2", arrBrokenRules, 0, 50, "");
            if (!SkipFields.Contains("City"))
                ValidateString(City, "City", arrBrokenRules, 0, 50, "");
            if (!SkipFields.Contains("County"))
                ValidateString(County, "County", arrBrokenRules, 0, 50, "");
            if (!SkipFields.Contains("State"))
                ValidateString(State, "State", arrBrokenRules, 0, 2, "");
            if (!SkipFields.Contains("Zip"))
                ValidateString(Zip, "Zip", arrBrokenRules, 0, 15, "");
            if (!SkipFields.Contains("Phone1"))
                ValidateString(Phone1, "Phone1", arrBrokenRules, 0, 20, "");
            if (!SkipFields.Contains("Phone2"))
                ValidateString(Phone2, "Phone2", arrBrokenRules, 0, 20, "");
            if (!SkipFields.Contains("IndigentStatus"))
                ValidateString(IndigentStatus, "IndigentStatus", arrBrokenRules, 0, 30, "");
            if (!SkipFields.Contains("Exception"))
                ValidateInteger(Exception, "Exception", arrBrokenRules, null, null, "");
            return arrBrokenRules;
        }

        /// <summary>
        /// Validates with an empty skip list, so every field is checked. If any error is found,
        /// nothing is written and the errors are returned. An empty returned list means the data
        /// manager's save was called.
        /// </summary>
        public virtual List<cValidationError> SaveNMClient()
        {
            List<String> SkipFields = new List<String>();
            List<cValidationError> arrBrokenRules = ValidateNMClient(SkipFields);
            if (arrBrokenRules.Count == 0)
            {
                cNMClientGridData params1 = new cNMClientGridData();
                // The record ID converts to Int32 with -1 as the second argument, while ClientID
                // two lines down converts to Int64, so the two IDs use different widths.
                params1.NMClientID = cNull.ToSysInt32(NMClientRecordID, -1);
                params1.DateSent = cNull.ToSysDateTime(DateSent);
                params1.ClientID = cNull.ToSysInt64(ClientID);
                params1.FirstName = cNull.ToSysString(FirstName);
                params1.MiddleName = cNull.ToSysString(MiddleName);
                params1.LastName = cNull.ToSysString(LastName);
                params1.Suffix = cNull.ToSysString(Suffix);
                params1.DOB = cNull.ToSysString(DOB);
                params1.Sex = cNull.ToSysString(Sex);
                params1.DLJurisdiction = cNull.ToSysString(DLJurisdiction);
                params1.DLNum = cNull.ToSysString(DLNum);
                params1.PIN = cNull.ToSysString(PIN);
                params1.Address1 = cNull.ToSysString(Address1);
                params1.Address2 = cNull.ToSysString(Address2);
                params1.City = cNull.ToSysString(City);
                params1.County = cNull.ToSysString(County);
                params1.State = cNull.ToSysString(State);
                params1.Zip = cNull.ToSysString(Zip);
                params1.Phone1 = cNull.ToSysString(Phone1);
                params1.Phone2 = cNull.ToSysString(Phone2);
                params1.IndigentStatus = cNull.ToSysString(IndigentStatus);
                params1.Exception = cNull.ToSysInt32(Exception, -1);
                // The manager receives params1 itself, so any value it writes into
                // params1.NMClientID is what the next line copies back.
                DataMgr().SaveNMClient(params1);
                // Copying the ID back means a later save on this instance sends the ID the save
                // left in params1.
                NMClientRecordID = params1.NMClientID;
            }
            return arrBrokenRules;
        }

        /// <summary>
        /// Reads through the jurisdiction repository rather than the data manager and takes the
        /// first row whose NMClientID matches.
        /// </summary>
        public virtual void LoadNMClient(int iNMClientID)
        {
            IRepoPlusStandard repo = RepoJur();
            NMClientDO NMClient = repo.NMClients.Where(x => x.NMClientID == iNMClientID).FirstOrDefault();
            // When no row matches, the fields load from a new NMClientDO and take its default
            // values instead of throwing.
            if (NMClient == null)
            {
                NMClient = new NMClientDO();
            }

            // Taken from the argument rather than the row, so the instance keeps the requested ID
            // even when no row matched. Saving it afterwards sends that ID with default field
            // values.
            NMClientRecordID = iNMClientID;
            DateSent = cNull.ToN(NMClient.DateSent);
            ClientID = cNull.ToN(NMClient.ClientID);
            FirstName = cNull.ToNString(NMClient.FirstName);
            MiddleName = cNull.ToNString(NMClient.MiddleName);
            LastName = cNull.ToNString(NMClient.LastName);
            Suffix = cNull.ToNString(NMClient.Suffix);
            DOB = cNull.ToN(NMClient.DOB);
            Sex = cNull.ToNString(NMClient.Sex);
            DLJurisdiction = cNull.ToNString(NMClient.DLJurisdiction);
            DLNum = cNull.ToNString(NMClient.DLNum);
            PIN = cNull.ToNString(NMClient.PIN);
            Address1 = cNull.ToNString(NMClient.Address1);
            Address2 = cNull.ToNString(NMClient.Address2);
            City = cNull.ToNString(NMClient.City);
            County = cNull.ToNString(NMClient.County);
            State = cNull.ToNString(NMClient.State);
            Zip = cNull.ToNString(NMClient.Zip);
            Phone1 = cNull.ToNString(NMClient.Phone1);
            Phone2 = cNull.ToNString(NMClient.Phone2);
            IndigentStatus = cNull.ToNString(NMClient.IndigentStatus);
            // Copied as is, without the cNull conversion applied to the other fields.
            Exception = NMClient.Exception;
        }

        /// <summary>
        /// Clears the shown set and then marks all 22 properties, so none stays hidden after this
        /// call.
        /// </summary>
        public virtual void LoadGetNMClientFields()
        {
            ClearShowFields();
            SetShowField("NMClientRecordID", true);
            SetShowField("DateSent", true);
            SetShowField("ClientID", true);
            SetShowField("FirstName", true);
            SetShowField("MiddleName", true);
            SetShowField("LastName", true);
            SetShowField("Suffix", true);
            SetShowField("DOB", true);
            SetShowField("Sex", true);
            SetShowField("DLJurisdiction", true);
            SetShowField("DLNum", true);
            SetShowField("PIN", true);
            SetShowField("Address1", true);
            SetShowField("Address2", true);
            SetShowField("City", true);
            SetShowField("County", true);
            SetShowField("State", true);
            SetShowField("Zip", true);
            SetShowField("Phone1", true);
            SetShowField("Phone2", true);
            SetShowField("IndigentStatus", true);
            SetShowField("Exception", true);
        }

        /// <summary>
        /// Passes the status, paging values and criteria straight to the cached manager and returns
        /// its list unchanged.
        /// </summary>
        public virtual List<cNMClientGridData> GetNMClientListSearch(NMReportStatusID iReportStatusID, Int32 iCurrentPage, Int32 iPageSize, cNMSearchCriteria crit)
        {
            return DataMgr().GetNMClientListSearch(iReportStatusID, iCurrentPage, iPageSize, crit);
        }


    }

}
