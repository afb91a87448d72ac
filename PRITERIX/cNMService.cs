/*
 * Holds one service record in private fields behind plain properties and moves it to and from
 * storage through cNMReportMgr, using cNMServiceGridData. SaveNMService runs ValidateNMService
 * over all nineteen values and writes only when no errors are returned. LoadNMService fills the
 * fields from a record fetched by ID. Each storage call builds a new manager from ConfigInfo() and
 * the jurisdiction connection string, so no manager is kept between calls. LoadGetNMServiceFields
 * marks all nineteen values as shown, and GetNMServiceListSearch returns a filtered page of
 * records.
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
    public class cNMService : cPlusBusiBase
    {
        /// <summary>
        /// Most values are typed object so they can hold any value, including null; the validators
        /// check them and cNull converts them on save.
        /// </summary>
        private object m_oiNMServiceID;
        private object m_oiEventLogID;
        private object m_odDateSent;
        private string m_osSerialNum;
        private string m_osServiceCenterID;
        private object m_oiServiceCode;
        /// <summary>
        /// ServiceDate and the other date-like fields, apart from DateSent, are handled as strings:
        /// they are validated by ValidateString with bounds 0 and 20 and saved with ToSysString.
        /// </summary>
        private object m_osServiceDate;
        private object m_osNextServiceDate;
        private object m_osPriorServiceDate;
        private object m_oiFirstEventSequenceNumber;
        private object m_oiLastEventSequenceNumber;
        /// <summary>
        /// Calibrated is validated as a string with bounds 0 and 1, and saved as a string.
        /// </summary>
        private object m_osCalibrated;
        private object m_oiClientID;
        private string m_osVIN;
        /// <summary>
        /// Odometer is typed object but is validated and saved as a string, with bounds 0 and 10.
        /// </summary>
        private object m_osOdometer;
        private object m_osInstallationDate;
        private object m_osRemovalDate;
        private string m_osCaseNumber;
        private object m_oiException;

        public cNMService()
          : base()
        {

        }

        public cNMService(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
          : base(oJurInfo, oConfigInfo)
        {

        }

        /// <summary>
        /// The properties pass straight through to the fields above with no checks; validation
        /// happens only in ValidateNMService.
        /// </summary>
        public object NMServiceID
        {
            get { return m_oiNMServiceID; } 
            set { m_oiNMServiceID = value; }
        }

        public object EventLogID
        {
            get { return m_oiEventLogID; }
            set { m_oiEventLogID = value; }
        }

        public object DateSent
        {
            get { return m_odDateSent; }
            set { m_odDateSent = value; }
        }

        public string SerialNum
        {
            get { return m_osSerialNum; }
            set { m_osSerialNum = value; }
        }

        public string ServiceCenterID
        {
            get { return m_osServiceCenterID; }
            set { m_osServiceCenterID = value; }
        }

        public object ServiceCode
        {
            get { return m_oiServiceCode; }
            set { m_oiServiceCode = value; }
        }

        public object ServiceDate
        {
            get { return m_osServiceDate; }
            set { m_osServiceDate = value; }
        }

        public object NextServiceDate
        {
            get { return m_osNextServiceDate; }
            set { m_osNextServiceDate = value; }
        }

        public object PriorServiceDate
        {
            get { return m_osPriorServiceDate; }
            set { m_osPriorServiceDate = value; }
        }

        public object FirstEventSequenceNumber
        {
            get { return m_oiFirstEventSequenceNumber; }
            set { m_oiFirstEventSequenceNumber = value; }
        }

        public object LastEventSequenceNumber
        {
            get { return m_oiLastEventSequenceNumber; }
            set { m_oiLastEventSequenceNumber = value; }
        }

        public object Calibrated
        {
            get { return m_osCalibrated; }
            set { m_osCalibrated = value; }
        }

        public object ClientID
        {
            get { return m_oiClientID; }
            set { m_oiClientID = value; }
        }

        public string VIN
        {
            get { return m_osVIN; }
            set { m_osVIN = value; }
        }

        public object Odometer
        {
            get { return m_osOdometer; }
            set { m_osOdometer = value; }
        }

        public object InstallationDate
        {
            get { return m_osInstallationDate; }
            set { m_osInstallationDate = value; }
        }

        public object RemovalDate
        {
            get { return m_osRemovalDate; }
            set { m_osRemovalDate = value; }
        }

        public string CaseNumber
        {
            get { return m_osCaseNumber; }
            set { m_osCaseNumber = value; }
        }

        public object Exception
        {
            get { return m_oiException; }
            set { m_oiException = value; }
        }

        /// <summary>
        /// Clearing first drops required fields left from earlier calls, so the required set
        /// becomes NMServiceID and EventLogID.
        /// </summary>
        public virtual void LoadRequiredNMServiceFields()
        {
            ClearRequiredFields();
            SetRequiredField("NMServiceID", true);
            SetRequiredField("EventLogID", true);
        }


        /// <summary>
        /// Checks the private fields directly, skips any field named in SkipFields, and returns
        /// every error found; an empty list means all checked fields passed. SkipFields must not be
        /// null, because Contains is called on it.
        /// </summary>
        public List<cValidationError> ValidateNMService(List<string> SkipFields)
        {
            LoadRequiredNMServiceFields();
            List<cValidationError> vColl = new List<cValidationError>();

            if (!SkipFields.Contains("NMServiceID"))
            {
                // The two required IDs are checked here as integers, like the other numeric
                // values.
                ValidateInteger(m_oiNMServiceID, "NMServiceID", vColl);
            }
            if (!SkipFields.Contains("EventLogID"))
            {
                ValidateInteger(m_oiEventLogID, "EventLogID", vColl);
            }
            if (!SkipFields.Contains("DateSent"))
            {
                // DateSent is the only value validated as a date.
                ValidateDate(m_odDateSent, "DateSent", vColl);
            }
            if (!SkipFields.Contains("SerialNum"))
            {
                // String length bounds by field are SerialNum 0 to 8, ServiceCenterID 0 to 6, VIN
                // 0 to 25 and CaseNumber 0 to 50.
                ValidateString(m_osSerialNum, "SerialNum", vColl, 0, 8);
            }
            if (!SkipFields.Contains("ServiceCenterID"))
            {
                ValidateString(m_osServiceCenterID, "ServiceCenterID", vColl, 0, 6);
            }
            if (!SkipFields.Contains("ServiceCode"))
            {
                ValidateInteger(m_oiServiceCode, "ServiceCode", vColl);
            }
            if (!SkipFields.Contains("ServiceDate"))
            {
                ValidateString(m_osServiceDate, "ServiceDate", vColl, 0, 20);
            }
            if (!SkipFields.Contains("NextServiceDate"))
            {
                ValidateString(m_osNextServiceDate, "NextServiceDate", vColl, 0, 20);
            }
            if (!SkipFields.Contains("PriorServiceDate"))
            {
                ValidateString(m_osPriorServiceDate, "PriorServiceDate", vColl, 0, 20);
            }
            if (!SkipFields.Contains("FirstEventSequenceNumber"))
            {
                ValidateInteger(m_oiFirstEventSequenceNumber, "FirstEventSequenceNumber", vColl);
            }
            if (!SkipFields.Contains("LastEventSequenceNumber"))
            {
                // Each sequence number is validated only as an integer; no check compares
                // FirstEventSequenceNumber with LastEventSequenceNumber.
                ValidateInteger(m_oiLastEventSequenceNumber, "LastEventSequenceNumber", vColl);
            }
            if (!SkipFields.Contains("Calibrated"))
            {
                ValidateString(m_osCalibrated, "Calibrated", vColl, 0, 1);
            }
            if (!SkipFields.Contains("ClientID"))
            {
                ValidateInteger(m_oiClientID, "ClientID", vColl);
            }
            if (!SkipFields.Contains("VIN"))
            {
                ValidateString(m_osVIN, "VIN", vColl, 0, 25);
            }
            if (!SkipFields.Contains("Odometer"))
            {
                ValidateString(m_osOdometer, "Odometer", vColl, 0, 10);
            }
            if (!SkipFields.Contains("InstallationDate"))
            {
                ValidateString(m_osInstallationDate, "InstallationDate", vColl, 0, 20);
            }
            if (!SkipFields.Contains("RemovalDate"))
            {
                ValidateString(m_osRemovalDate, "RemovalDate", vColl, 0, 20);
            }
            if (!SkipFields.Contains("CaseNumber"))
            {
                ValidateString(m_osCaseNumber, "CaseNumber", vColl, 0, 50);
            }
            if (!SkipFields.Contains("Exception"))
            {
                ValidateInteger(m_oiException, "Exception", vColl);
            }

            return vColl;
        }

        /// <summary>
        /// Returns the validation errors; an empty list means the record was passed to the manager
        /// to be saved.
        /// </summary>
        public virtual List<cValidationError> SaveNMService()
        {
            // With an empty skip list, all nineteen values are validated before any write.
            List<string> vSkipFields = new List<string>();
            List<cValidationError> vColl = ValidateNMService(vSkipFields);
            if (vColl.Count == 0)
            {
                cNMServiceGridData oDataTransfer = new cNMServiceGridData();
                // Each 32-bit integer passes -1 as the second argument to cNull.ToSysInt32;
                // DateSent is the only value converted with ToSysDateTime.
                oDataTransfer.NMServiceID = cNull.ToSysInt32(NMServiceID, -1);
                oDataTransfer.EventLogID = cNull.ToSysInt32(EventLogID, -1);
                oDataTransfer.DateSent = cNull.ToSysDateTime(DateSent);
                oDataTransfer.SerialNum = cNull.ToSysString(SerialNum);
                oDataTransfer.ServiceCenterID = cNull.ToSysString(ServiceCenterID);
                oDataTransfer.ServiceCode = cNull.ToSysInt32(ServiceCode, -1);
                oDataTransfer.ServiceDate = cNull.ToSysString(ServiceDate);
                oDataTransfer.NextServiceDate = cNull.ToSysString(NextServiceDate);
                oDataTransfer.PriorServiceDate = cNull.ToSysString(PriorServiceDate);
                oDataTransfer.FirstEventSequenceNumber = cNull.ToSysInt32(FirstEventSequenceNumber, -1);
                oDataTransfer.LastEventSequenceNumber = cNull.ToSysInt32(LastEventSequenceNumber, -1);
                // Calibrated, Odometer and the date-like fields are saved as strings even though
                // their properties are typed object.
                oDataTransfer.Calibrated = cNull.ToSysString(Calibrated);
                // ClientID is the only value converted to a 64-bit integer, using ToSysInt64 with
                // no -1 argument.
                oDataTransfer.ClientID = cNull.ToSysInt64(ClientID);
                oDataTransfer.VIN = cNull.ToSysString(VIN);
                oDataTransfer.Odometer = cNull.ToSysString(Odometer);
                oDataTransfer.InstallationDate = cNull.ToSysString(InstallationDate);
                oDataTransfer.RemovalDate = cNull.ToSysString(RemovalDate);
                oDataTransfer.CaseNumber = cNull.ToSysString(CaseNumber);
                oDataTransfer.Exception = cNull.ToSysInt32(Exception, -1);

                // A new manager is created for this save rather than reused.
                cNMReportMgr oDataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
                oDataMgr.SaveNMService(oDataTransfer);
                // The ID is read back from the transfer object, so an ID the manager sets during
                // the save becomes this object's NMServiceID.
                NMServiceID = oDataTransfer.NMServiceID;
            }
            // If validation fails, nothing is written and the error list is returned as is.
            return vColl;
        }

        public virtual void LoadNMService(int iNMServiceID)
        {
            // The fields are assigned only after GetNMService returns, so an exception from the
            // fetch leaves the current values untouched.
            cNMReportMgr oDataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
            cNMServiceGridData oDataTransfer = oDataMgr.GetNMService(iNMServiceID);
            // Writes the private fields directly, using cNull.ToNString for the string-typed
            // fields and cNull.ToN for the rest, including the date-like strings and Odometer.
            m_oiNMServiceID = cNull.ToN(oDataTransfer.NMServiceID);
            m_oiEventLogID = cNull.ToN(oDataTransfer.EventLogID);
            m_odDateSent = cNull.ToN(oDataTransfer.DateSent);
            m_osSerialNum = cNull.ToNString(oDataTransfer.SerialNum);
            m_osServiceCenterID = cNull.ToNString(oDataTransfer.ServiceCenterID);
            m_oiServiceCode = cNull.ToN(oDataTransfer.ServiceCode);
            m_osServiceDate = cNull.ToN(oDataTransfer.ServiceDate);
            m_osNextServiceDate = cNull.ToN(oDataTransfer.NextServiceDate);
            m_osPriorServiceDate = cNull.ToN(oDataTransfer.PriorServiceDate);
            m_oiFirstEventSequenceNumber = cNull.ToN(oDataTransfer.FirstEventSequenceNumber);
            m_oiLastEventSequenceNumber = cNull.ToN(oDataTransfer.LastEventSequenceNumber);
            m_osCalibrated = cNull.ToN(oDataTransfer.Calibrated);
            m_oiClientID = cNull.ToN(oDataTransfer.ClientID);
            m_osVIN = cNull.ToNString(oDataTransfer.VIN);
            m_osOdometer = cNull.ToN(oDataTransfer.Odometer);
            m_osInstallationDate = cNull.ToN(oDataTransfer.InstallationDate);
            m_osRemovalDate = cNull.ToN(oDataTransfer.RemovalDate);
            m_osCaseNumber = cNull.ToNString(oDataTransfer.CaseNumber);
            m_oiException = cNull.ToN(oDataTransfer.Exception);
        }

        public virtual void LoadGetNMServiceFields()
        {
            // Clears earlier show settings, then marks each of the nineteen values as shown, in
            // field order.
            ClearShowFields();
            SetShowField("NMServiceID", true);
            SetShowField("EventLogID", true);
            SetShowField("DateSent", true);
            SetShowField("SerialNum", true);
            SetShowField("ServiceCenterID", true);
            SetShowField("ServiceCode", true);
            SetShowField("ServiceDate", true);
            SetShowField("NextServiceDate", true);
            SetShowField("PriorServiceDate", true);
            SetShowField("FirstEventSequenceNumber", true);
            SetShowField("LastEventSequenceNumber", true);
            SetShowField("Calibrated", true);
            SetShowField("ClientID", true);
            SetShowField("VIN", true);
            SetShowField("Odometer", true);
            SetShowField("InstallationDate", true);
            SetShowField("RemovalDate", true);
            SetShowField("CaseNumber", true);
            SetShowField("Exception", true);

        }

        /// <summary>
        /// Passes the status, paging and filter values unchanged to a new manager and returns its
        /// list.
        /// </summary>
        public virtual List<cNMServiceGridData> GetNMServiceListSearch(PlusDataTransfer.NMReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, string sVIN, string sSerialNum, DateTime dServiceDate, DateTime dSentDate)
        {
            cNMReportMgr oDataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
            return oDataMgr.GetNMServiceListSearch(iReportStatusID, iCurrentPage, iPageSize, sVIN, sSerialNum, dServiceDate, dSentDate);
        }
    }
}
