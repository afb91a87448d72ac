/*
 * Holds one device record for the NM report, validates it, saves it and loads it back through a
 * single lazily created cNMReportMgr per instance. SaveNMDevice runs ValidateNMDevice with an
 * empty skip list and writes only when no errors come back. It then copies the ID from the save
 * parameters into NMDeviceID. LoadNMDevice and GetNMDeviceList read through the same cached
 * manager.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusDataMgr;
using PlusDataTransfer;
using PlusCommon;
using PlusBusiCommon;

namespace PRITERIX
{
    [Serializable()]
    public class cNMDevice : PlusBusi.cPlusBusiBase
    {
        /// <summary>
        /// NonSerialized, so a deserialized instance starts with this null and DataMgrBase rebuilds
        /// it on first use.
        /// </summary>
        [NonSerialized()]
        private cNMReportMgr m_oDataMgr = null;

        public cNMDevice() : base()
        {
        }

        public cNMDevice(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// Builds the manager once from ConfigInfo() and the jurisdiction connection string.
        /// DataMgr casts the result, so an override must return a cNMReportMgr.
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


        public object NMDeviceID { get; set; }

        public object DateSent { get; set; }

        public string RelayNumber { get; set; }

        public string Model { get; set; }

        public string SerialNumber { get; set; }

        public object Exception { get; set; }


        /// <summary>
        /// Resets the required set to NMDeviceID alone each time ValidateNMDevice runs.
        /// </summary>
        public virtual void LoadRequiredNMDeviceFields()
        {
            ClearRequiredFields();
            SetRequiredField("NMDeviceID", true);
        }

        /// <summary>
        /// Checks all six properties except those named in SkipFields, matched exactly and
        /// case-sensitively, and returns every failure found.
        /// </summary>
        public List<cValidationError> ValidateNMDevice(List<string> SkipFields)
        {
            LoadRequiredNMDeviceFields();
            List<cValidationError> arrBrokenRules = new List<cValidationError>();

            if (!SkipFields.Contains("NMDeviceID"))
                ValidateInteger(NMDeviceID, "NMDeviceID", arrBrokenRules, null, null, "");
            if (!SkipFields.Contains("DateSent"))
                ValidateDate(DateSent, "DateSent", arrBrokenRules, System.DateTime.MinValue, System.DateTime.MinValue, "");
            if (!SkipFields.Contains("RelayNumber"))
                ValidateString(RelayNumber, "RelayNumber", arrBrokenRules, 0, 10, "");
            if (!SkipFields.Contains("Model"))
                ValidateString(Model, "Model", arrBrokenRules, 0, 8, "");
            if (!SkipFields.Contains("SerialNumber"))
                ValidateString(SerialNumber, "SerialNumber", arrBrokenRules, 0, 8, "");
            if (!SkipFields.Contains("Exception"))
                ValidateInteger(Exception, "Exception", arrBrokenRules, null, null, "");
            return arrBrokenRules;
        }

        /// <summary>
        /// An empty skip list means every field is checked. On any error nothing is written and the
        /// error list is returned as is.
        /// </summary>
        public virtual List<cValidationError> SaveNMDevice()
        {
            List<String> SkipFields = new List<String>();
            List<cValidationError> arrBrokenRules = ValidateNMDevice(SkipFields);
            if (arrBrokenRules.Count == 0)
            {
                cNMDeviceGridData params1 = new cNMDeviceGridData();
                params1.NMDeviceID = cNull.ToSysInt32(NMDeviceID, -1);
                params1.DateSent = cNull.ToSysDateTime(DateSent);
                params1.RelayNumber = cNull.ToSysString(RelayNumber);
                params1.Model = cNull.ToSysString(Model);
                params1.SerialNumber = cNull.ToSysString(SerialNumber);
                params1.Exception = cNull.ToSysInt32(Exception, -1);
                DataMgr().SaveNMDevice(params1);
                // The manager gets params1 itself, so the ID it leaves there becomes NMDeviceID
                // for later saves.
                NMDeviceID = params1.NMDeviceID;
            }
            return arrBrokenRules;
        }

        public virtual void LoadNMDevice(int iNMDeviceID)
        {
            cNMDeviceGridData NMDeviceData;
            NMDeviceData = DataMgr().GetNMDevice(iNMDeviceID);
            // Unlike the client loader, the ID comes from the returned data, not from the
            // argument.
            NMDeviceID = cNull.ToN(NMDeviceData.NMDeviceID);
            DateSent = cNull.ToN(NMDeviceData.DateSent);
            RelayNumber = cNull.ToNString(NMDeviceData.RelayNumber);
            Model = cNull.ToNString(NMDeviceData.Model);
            SerialNumber = cNull.ToNString(NMDeviceData.SerialNumber);
            Exception = cNull.ToN(NMDeviceData.Exception);
        }

        public virtual void LoadGetNMDeviceFields()
        {
            ClearShowFields();
            SetShowField("NMDeviceID", true);
            SetShowField("DateSent", true);
            SetShowField("RelayNumber", true);
            SetShowField("Model", true);
            SetShowField("SerialNumber", true);
            SetShowField("Exception", true);
        }

        /// <summary>
        /// Passes the status value and paging values straight to the cached manager and returns its
        /// list unchanged.
        /// </summary>
        public virtual List<cNMDeviceGridData> GetNMDeviceList(NMReportStatusID iReturnType, Int32 iCurrentPage, Int32 iPageSize)
        {
            return DataMgr().GetNMDeviceList(iReturnType, iCurrentPage, iPageSize);
        }


    }

}
