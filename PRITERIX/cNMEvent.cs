/*
 * Holds one event record as loosely typed properties and moves it to and from storage through
 * cNMReportMgr, using cNMEventGridData. SaveNMEvent calls ValidateNMEvent, which first resets the
 * required fields to the two IDs, and it writes only when no errors come back. LoadNMEvent fills
 * the properties from a record fetched by ID. LoadGetNMEventFields marks every property as shown,
 * and the two list methods fetch pages of events through the manager. Most calls share one lazily
 * created manager, but LoadNMEvent builds its own.
 */
using System;
using System.Xml.Serialization;
using System.Collections.Generic;
using PlusCommon;
using PlusBusiCommon;
using PlusDataTransfer;
using PlusDataMgr;
using PlusBusi;

namespace PRITERIX
{
    [Serializable()]
    public class cNMEvent : cPlusBusiBase
    {
        /// <summary>
        /// Not serialized, so after deserialization it is null, and DataMgrBase recreates it on
        /// next use.
        /// </summary>
        [NonSerialized]
        private cNMReportMgr m_oDataMgr;

        //Properties

        public object NMEventID
        {
            get;
            set;
        }

        public object EventLogID
        {
            get;
            set;
        }

        public object DateSent
        {
            get;
            set;
        }

        public string SerialNum
        {
            get;
            set;
        }

        public object EventTime
        {
            get;
            set;
        }

        /// <summary>
        /// Like most values here, this is typed object so it can hold any value, including null;
        /// ValidateInteger checks it and SaveNMEvent converts it.
        /// </summary>
        public object EventSequenceNumber
        {
            get { return m_oiEventSequenceNumber; }
            set { m_oiEventSequenceNumber = value; }
        }

        public object EventCode
        {
            get { return m_oiEventCode; }
            set { m_oiEventCode = value; }
        }

        public string EventReading { get; set; }

        public object Exception
        {
            get { return m_oiException; }
            set { m_oiException = value; }
        }

        //Private Properties
        private object m_oiEventSequenceNumber;
        private object m_oiEventCode;
        private object m_oiException;

        public cNMEvent()
          : base()
        {

        }

        public cNMEvent(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
          : base(oJurInfo, oConfigInfo)
        {

        }

        /// <summary>
        /// Creates the manager from ConfigInfo() and the jurisdiction connection string on the
        /// first call and reuses it afterward. An override that returns anything other than a
        /// cNMReportMgr makes the cast in DataMgr throw InvalidCastException.
        /// </summary>
        protected virtual cDataMgrBase DataMgrBase()
        {
            if (m_oDataMgr == null)
            {
                m_oDataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
            }
            return m_oDataMgr;
        }

        protected cNMReportMgr DataMgr()
        {
            return (cNMReportMgr)DataMgrBase();
        }

        public virtual void LoadRequiredNMEventFields()
        {
            // Clearing first drops required fields left from earlier calls before the two IDs are
            // set.
            ClearRequiredFields();
            SetRequiredField("NMEventID", true);
            SetRequiredField("EventLogID", true);
        }


        /// <summary>
        /// A field named in SkipFields is not checked. Errors are collected into the returned list,
        /// which is empty when every checked field passes. SkipFields must not be null, because
        /// Contains is called on it.
        /// </summary>
        public List<cValidationError> ValidateNMEvent(List<string> SkipFields)
        {
            LoadRequiredNMEventFields();
            List<cValidationError> vColl = new List<cValidationError>();

            if (!SkipFields.Contains("NMEventID"))
            {
                ValidateInteger(NMEventID, "NMEventID", vColl);
            }
            if (!SkipFields.Contains("EventLogID"))
            {
                ValidateInteger(EventLogID, "EventLogID", vColl);
            }
            if (!SkipFields.Contains("DateSent"))
            {
                ValidateDate(DateSent, "DateSent", vColl);
            }
            if (!SkipFields.Contains("SerialNum"))
            {
                // Passes length bounds of 0 and 8 for SerialNum; EventReading below gets 0 and 50.
                ValidateString(SerialNum, "SerialNum", vColl, 0, 8);
            }
            if (!SkipFields.Contains("EventTime"))
            {
                ValidateDate(EventTime, "EventTime", vColl);
            }
            if (!SkipFields.Contains("EventSequenceNumber"))
            {
                ValidateInteger(EventSequenceNumber, "EventSequenceNumber", vColl);
            }
            if (!SkipFields.Contains("EventCode"))
            {
                ValidateInteger(EventCode, "EventCode", vColl);
            }
            if (!SkipFields.Contains("EventReading"))
            {
                ValidateString(EventReading, "EventReading", vColl, 0, 50);
            }
            if (!SkipFields.Contains("Exception"))
            {
                ValidateInteger(Exception, "Exception", vColl);
            }

            return vColl;
        }

        public virtual List<cValidationError> SaveNMEvent()
        {
            // With an empty skip list, every field is validated before a save.
            List<string> vSkipFields = new List<string>();
            List<cValidationError> vColl = ValidateNMEvent(vSkipFields);
            if (vColl.Count == 0)
            {
                cNMEventGridData oDataTransfer = new cNMEventGridData();
                // Each integer is converted with -1 passed as the second argument to
                // cNull.ToSysInt32; dates and strings use the one-argument converters.
                oDataTransfer.NMEventID = cNull.ToSysInt32(NMEventID, -1);
                oDataTransfer.EventLogID = cNull.ToSysInt32(EventLogID, -1);
                oDataTransfer.DateSent = cNull.ToSysDateTime(DateSent);
                oDataTransfer.SerialNum = cNull.ToSysString(SerialNum);
                oDataTransfer.EventTime = cNull.ToSysDateTime(EventTime);
                oDataTransfer.EventSequenceNumber = cNull.ToSysInt32(EventSequenceNumber, -1);
                oDataTransfer.EventCode = cNull.ToSysInt32(EventCode, -1);
                oDataTransfer.EventReading = cNull.ToSysString(EventReading);
                oDataTransfer.Exception = cNull.ToSysInt32(Exception, -1);

                DataMgr().SaveNMEvent(oDataTransfer);
                // The ID is read back from the transfer object, so an ID the manager sets during
                // the save becomes this object's NMEventID.
                NMEventID = oDataTransfer.NMEventID;
            }
            // If validation fails, nothing is written and the errors are returned.
            return vColl;
        }

        public virtual PlusDataTransfer.cNMEventGridData LoadNMEvent(int iNMEventID)
        {
            // Builds a separate manager instead of using the shared one from DataMgr().
            cNMReportMgr oDataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
            cNMEventGridData oDataTransfer = oDataMgr.GetNMEvent(iNMEventID);
            // Values are wrapped back into object form with cNull.ToN, and strings with
            // cNull.ToNString; the transfer object is also returned to the caller.
            NMEventID = cNull.ToN(oDataTransfer.NMEventID);
            EventLogID = cNull.ToN(oDataTransfer.EventLogID);
            DateSent = cNull.ToN(oDataTransfer.DateSent);
            SerialNum = cNull.ToNString(oDataTransfer.SerialNum);
            EventTime = cNull.ToN(oDataTransfer.EventTime);
            EventSequenceNumber = cNull.ToN(oDataTransfer.EventSequenceNumber);
            EventCode = cNull.ToN(oDataTransfer.EventCode);
            EventReading = cNull.ToNString(oDataTransfer.EventReading);
            Exception = cNull.ToN(oDataTransfer.Exception);

            return oDataTransfer;
        }

        public virtual void LoadGetNMEventFields()
        {
            // Clears earlier show settings, then marks all nine properties as shown.
            ClearShowFields();
            SetShowField("NMEventID", true);
            SetShowField("EventLogID", true);
            SetShowField("DateSent", true);
            SetShowField("SerialNum", true);
            SetShowField("EventTime", true);
            SetShowField("EventSequenceNumber", true);
            SetShowField("EventCode", true);
            SetShowField("EventReading", true);
            SetShowField("Exception", true);

        }

        public virtual List<cNMEventGridData> GetNMEventListSearch(PlusDataTransfer.NMReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, string sEventCode, string sSerialNum, DateTime dEventDate, DateTime dSentDate)
        {
            // Passes the status, paging and filter values unchanged to the shared manager.
            return DataMgr().GetNMEventListSearch(iReportStatusID, iCurrentPage, iPageSize, sEventCode, sSerialNum, dEventDate, dSentDate);
        }


        public virtual List<cNMEventGridData> GetNMEventExceptionListbyEventLog(int iCurrentPage, int iPageSize, int iEventlogID)
        {
            // Returns one page of exception events for the given event log ID, taken from the
            // shared manager.
            return DataMgr().GetNMEventExceptionListbyEventLog(iCurrentPage, iPageSize, iEventlogID);
        }


    }
}
