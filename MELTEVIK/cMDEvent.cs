/*
 * Holds one event record as loosely typed field values, validates them by type and length, and
 * saves them through a lazily created cMDReportMgr. SaveMDEvent runs ValidateMDEvent over every
 * field, converts the values into a cMDEventDR and hands it to the data manager. LoadMDEvent fills
 * the fields from the jurisdiction repository, and GetMDEventList passes its paging and filter
 * arguments straight to the data manager.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusBusi;
using PlusBusiCommon;
using PlusDataMgr;
using PlusCommon;
using PlusDataTransfer;
using PlusRepository;
using PlusDomain;

namespace MELTEVIK
{
    [Serializable()]
    public class cMDEvent : cPlusBusiBase
    {
        /// <summary>
        /// Because this field is not serialized, it is null after deserialization, and DataMgrBase
        /// rebuilds it on the next call.
        /// </summary>
        [NonSerialized()]
        private cMDReportMgr m_oDataMgr;
        public cMDEvent(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo)
        {

        }
        /// <summary>
        /// Creates the manager on first use from the current config and jurisdiction connection
        /// string, then reuses it. An override must still return a cMDReportMgr, because DataMgr
        /// casts the result to that type and would throw otherwise.
        /// </summary>
        protected virtual cDataMgrBase DataMgrBase()
        {
            if ((this.m_oDataMgr == null))
            {
                this.m_oDataMgr = new cMDReportMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            }
            return this.m_oDataMgr;
        }
        protected cMDReportMgr DataMgr()
        {
            return ((cMDReportMgr)(this.DataMgrBase()));
        }
        /// <summary>
        /// The fields are typed object so they can hold null or raw input until validation, and the
        /// cNull conversions in SaveMDEvent turn them into typed values.
        /// </summary>
        public object MDEventRecordID
        {
            get;
            set;
        }
        public object MDFileID
        {
            get;
            set;
        }
        public object RecordID
        {
            get;
            set;
        }
        public object EventlogID
        {
            get;
            set;
        }
        public object EventlogDetailID
        {
            get;
            set;
        }
        public object ClientID
        {
            get;
            set;
        }
        public object MDEventCode
        {
            get;
            set;
        }
        public object EventDT
        {
            get;
            set;
        }
        public object BAC
        {
            get;
            set;
        }
        public string Comment
        {
            get;
            set;
        }
        public object NewMDEventRecordID
        {
            get;
            set;
        }
        public object ReportedBrACID
        {
            get;
            set;
        }
        /// <summary>
        /// Clearing first keeps required marks from an earlier call from leaking in, so
        /// MDEventRecordID ends up as the only required field.
        /// </summary>
        public virtual void LoadRequiredMDEventFields()
        {
            this.ClearRequiredFields();
            this.SetRequiredField("MDEventRecordID", true);
        }
        /// <summary>
        /// SkipFields must not be null, since Contains is called on it. Each field not named there
        /// is checked by type, and every failure is added to one list, so an empty result means
        /// every checked field passed.
        /// </summary>
        public List<cValidationError> ValidateMDEvent(List<string> SkipFields)
        {
            List<cValidationError> oValidationErrors;

            this.LoadRequiredMDEventFields();
            oValidationErrors = new List<cValidationError>();

            if ((!SkipFields.Contains("MDEventRecordID")))
            {
                this.ValidateInteger(this.MDEventRecordID, "MDEventRecordID", oValidationErrors);
            }
            if ((!SkipFields.Contains("MDFileID")))
            {
                this.ValidateInteger(this.MDFileID, "MDFileID", oValidationErrors);
            }
            if ((!SkipFields.Contains("RecordID")))
            {
                this.ValidateInteger(this.RecordID, "RecordID", oValidationErrors);
            }
            if ((!SkipFields.Contains("EventlogID")))
            {
                this.ValidateInteger(this.EventlogID, "EventlogID", oValidationErrors);
            }
            if ((!SkipFields.Contains("EventlogDetailID")))
            {
                this.ValidateInteger(this.EventlogDetailID, "EventlogDetailID", oValidationErrors);
            }
            if ((!SkipFields.Contains("ClientID")))
            {
                this.ValidateInteger(this.ClientID, "ClientID", oValidationErrors);
            }
            if ((!SkipFields.Contains("MDEventCode")))
            {
                this.ValidateInteger(this.MDEventCode, "MDEventCode", oValidationErrors);
            }
            if ((!SkipFields.Contains("EventDT")))
            {
                this.ValidateDate(this.EventDT, "EventDT", oValidationErrors);
            }
            if ((!SkipFields.Contains("BAC")))
            {
                this.ValidateDecimal(this.BAC, "BAC", oValidationErrors);
            }
            if ((!SkipFields.Contains("Comment")))
            {
                // The bounds 0 and 1024 are passed to ValidateString along with the error list.
                this.ValidateString(this.Comment, "Comment", oValidationErrors, 0, 1024);
            }
            if ((!SkipFields.Contains("NewMDEventRecordID")))
            {
                this.ValidateInteger(this.NewMDEventRecordID, "NewMDEventRecordID", oValidationErrors);
            }
            if ((!SkipFields.Contains("ReportedBrACID")))
            {
                this.ValidateInteger(this.ReportedBrACID, "ReportedBrACID", oValidationErrors);
            }
            return oValidationErrors;
        }
        /// <summary>
        /// Validates with an empty skip list, so every field is checked. Nothing is saved when any
        /// error exists, and the errors are returned in both cases.
        /// </summary>
        public virtual List<cValidationError> SaveMDEvent(WebUserID AuditID)
        {
            List<string> oSkipFieldForSave = new List<string>();
            List<cValidationError> oValidationErrors = this.ValidateMDEvent(oSkipFieldForSave);
            if ((oValidationErrors.Count == 0))
            {
                cMDEventDR oMDEventDR = new cMDEventDR();
                // A null or unconvertible integer becomes -1, which the branch below tests for
                // MDFileID. ClientID is converted to Int64 without a default.
                oMDEventDR.MDEventRecordID = cNull.ToSysInt32(this.MDEventRecordID, -1);
                oMDEventDR.MDFileID = cNull.ToSysInt32(this.MDFileID, -1);
                oMDEventDR.RecordID = cNull.ToSysInt32(this.RecordID, -1);
                oMDEventDR.EventlogID = cNull.ToSysInt32(this.EventlogID, -1);
                oMDEventDR.EventlogDetailID = cNull.ToSysInt32(this.EventlogDetailID, -1);
                oMDEventDR.ClientID = cNull.ToSysInt64(this.ClientID);
                oMDEventDR.MDEventCode = cNull.ToSysInt32(this.MDEventCode, -1);
                oMDEventDR.EventDT = cNull.ToSysDateTime(this.EventDT);
                oMDEventDR.BAC = cNull.ToSysDecimal(this.BAC);
                oMDEventDR.Comment = cNull.ToSysString(this.Comment);
                oMDEventDR.NewMDEventRecordID = cNull.ToSysInt32(this.NewMDEventRecordID, -1);
                oMDEventDR.ReportedBrACID = cNull.ToSysInt32(this.ReportedBrACID, -1);

                // nMDEventRecordID stays -1 unless MDFileID holds a real value. For example, with
                // MDEventRecordID 57 and MDFileID 3, the row goes to SaveMDEvent with
                // MDEventRecordID 0, MDFileID -1 and RecordID -1, while 57 is passed separately.
                int nMDEventRecordID = -1;
                if (oMDEventDR.MDFileID != -1)
                {
                    nMDEventRecordID = oMDEventDR.MDEventRecordID;
                    oMDEventDR.MDEventRecordID = 0;
                    oMDEventDR.MDFileID = -1;
                    oMDEventDR.RecordID = -1;
                }
                this.DataMgr().SaveMDEvent(oMDEventDR, nMDEventRecordID, AuditID);
                // The ID the row holds after the save is copied back, so in the MDFileID case this
                // object ends with 0 unless SaveMDEvent changed the row.
                this.MDEventRecordID = oMDEventDR.MDEventRecordID;
            }
            return oValidationErrors;
        }
        /// <summary>
        /// Takes the first repository event with a matching ID. When none exists, it reads default
        /// values from an empty MDEventDO, yet MDEventRecordID is still set to the requested ID, so
        /// the ID alone does not show whether a record was found.
        /// </summary>
        public virtual void LoadMDEvent(int iMDEventRecordID)
        {
            MDEventDO oMDEventDO;
            oMDEventDO = this.RepoJur().MDEvents.FirstOrDefault(x => x.MDEventRecordID == iMDEventRecordID);
            if ((oMDEventDO == null))
            {
                oMDEventDO = new MDEventDO();
            }
            this.MDEventRecordID = iMDEventRecordID;
            this.MDFileID = cNull.ToN(oMDEventDO.MDFileID);
            this.RecordID = cNull.ToN(oMDEventDO.RecordID);
            this.EventlogID = cNull.ToN(oMDEventDO.EventlogID);
            this.EventlogDetailID = cNull.ToN(oMDEventDO.EventlogDetailID);
            this.ClientID = cNull.ToN(oMDEventDO.ClientID);
            this.MDEventCode = cNull.ToN(oMDEventDO.MDEventCode);
            this.EventDT = cNull.ToN(oMDEventDO.EventDT);
            this.BAC = cNull.ToN(oMDEventDO.BAC);
            this.Comment = cNull.ToNString(oMDEventDO.Comment);
            this.NewMDEventRecordID = cNull.ToN(oMDEventDO.NewMDEventRecordID);
            this.ReportedBrACID = cNull.ToN(oMDEventDO.ReportedBrACID);
        }
        /// <summary>
        /// After the reset, only MDEventCode, EventDT, BAC and Comment are marked to show, and
        /// every ID field is hidden.
        /// </summary>
        public virtual void LoadGetMDEventFields()
        {
            this.ClearShowFields();
            this.SetShowFieldNot("MDEventRecordID");
            this.SetShowFieldNot("MDFileID");
            this.SetShowFieldNot("RecordID");
            this.SetShowFieldNot("EventlogID");
            this.SetShowFieldNot("EventlogDetailID");
            this.SetShowFieldNot("ClientID");
            this.SetShowField("MDEventCode", true);
            this.SetShowField("EventDT", true);
            this.SetShowField("BAC", true);
            this.SetShowField("Comment", true);
            this.SetShowFieldNot("NewMDEventRecordID");
            this.SetShowFieldNot("ReportedBrACID");
        }
        /// <summary>
        /// Paging, filtering and the meaning of bReturnType are all left to the data manager, with
        /// no checks here.
        /// </summary>
        public virtual List<cMDEventGridData> GetMDEventList(byte bReturnType, int iCurrentPage, int iPageSize, string sClientID, string sDLNum, string sFirstName, string sLastName, int iLocationID, string sEventCode, DateTime dEventDate)
        {
            return this.DataMgr().GetMDEventList(bReturnType, iCurrentPage, iPageSize, sClientID, sDLNum, sFirstName, sLastName, iLocationID, sEventCode, dEventDate);
        }
    }
}
