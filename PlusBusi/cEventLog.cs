using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>A unit's downloaded event log: its checks, its details as stored, and what a service's log changes.</summary>
    [Serializable]
    public class cEventLog : cPlusBusiBase
    {
        /// <summary>How processing an uploaded event-log file ended.</summary>
        public enum LOGPROCESS_RETURN
        {
            OK_Processed,
            Held,
            Read_Failed,
            File_Not_Found,
            Success,
            SuccessWithLocationChange,
            SuccessWithVehicleIDChange,
            SerialNumberInvalid,
            Failure,
        }

        public cEventLog() { }

        public cEventLog(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>
        /// The header a service's log is stored with: its unit, vehicle, date and mileage, and the
        /// fields the service adds (e.g. AppointmentID, NextServiceDate).
        /// </summary>
        public List<cValidationError> ValidateBeforeService(List<string> aFieldsToValidate, cEventLogDR oEventLog)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            ClearRequiredFields();
            List<string> aFields = new List<string> { "SerialNumber", "VehicleID", "ServiceDate", "Mileage" }.Union(aFieldsToValidate).ToList();
            foreach (string sField in aFields)
            {
                SetRequiredField(sField, true);
                object oValue = typeof(cEventLogDR).GetProperty(sField).GetValue(oEventLog, null);
                if (oValue is DateTime)
                    ValidateDate((DateTime)oValue == DateTime.MinValue ? null : oValue, sField, oValErrCol);
                else if (oValue is string || oValue == null)
                    ValidateString(oValue, sField, oValErrCol, 1, 50);
                else
                    ValidateInteger(oValue, sField, oValErrCol, 1, null);
            }
            return oValErrCol;
        }

        /// <summary>The checks before a log is saved: the install details it names are IDs.</summary>
        public List<cValidationError> ValidateEventLog(List<string> sInstallDetailIDs)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            foreach (string sID in sInstallDetailIDs)
                ValidateInteger(sID, "InstallDetailID", oValErrCol, 1, null);
            return oValErrCol;
        }

        /// <summary>
        /// The device's event details as stored details; a detail's photo is named with its path
        /// in the log's photo folder.
        /// </summary>
        public List<cEventLogDetailDR> PostProcessEventLogDetails(IEnumerable oDeviceDetails, string sPhotoDir, bool bTampering)
        {
            List<cEventLogDetailDR> oDetails = new List<cEventLogDetailDR>();
            foreach (object oDeviceDetail in oDeviceDetails)
            {
                cEventLogDetailDR oDetail = new cEventLogDetailDR();
                CopyFields(oDeviceDetail, oDetail);
                var oPhoto = typeof(cEventLogDetailDR).GetProperty("PhotoFile");
                if (oPhoto != null && !string.IsNullOrEmpty((string)oPhoto.GetValue(oDetail, null)))
                    oPhoto.SetValue(oDetail, Path.Combine(sPhotoDir, (string)oPhoto.GetValue(oDetail, null)), null);
                oDetails.Add(oDetail);
            }
            return oDetails;
        }

        /// <summary>A vehicle swap: the units still installed in the old vehicle move to the new one.</summary>
        public void VehicleSwap(int iAppointmentID, long? iVehicleID, long? iNewVehicleID, WebUserID iWebUserID)
        {
            foreach (Install oInstall in RepoJur().Installs.Where(x => x.VehicleID == iVehicleID && x.RemDate == null).ToList())
                oInstall.VehicleID = iNewVehicleID.Value;
            RepoJur().SaveChanges();
        }

        /// <summary>A mailed unit's reset log: the unit came back on the log's service date.</summary>
        protected void UpdateReceiveMailInstDate(cEventLogDR oEventLog, List<cEventLogDetailDR> oDetails)
        {
            ALRIREX.cProcCall.Execute(SQLHelper.GetConnectionFrom(GetConnectionStringJur()), "usp_MailInstall_UpdateReceived", new { oEventLog.VehicleID, oEventLog.ServiceDate });
        }

        /// <summary>A mailed unit's calibration log before it goes out: its deinstall date.</summary>
        protected void UpdateDeinstallMailInstallDate(cEventLogDR oEventLog, List<cEventLogDetailDR> oDetails)
        {
            ALRIREX.cProcCall.Execute(SQLHelper.GetConnectionFrom(GetConnectionStringJur()), "usp_MailInstall_UpdateDeinstall", new { oEventLog.VehicleID, oEventLog.ServiceDate });
        }
    }
}
