/*
 * Checks technician-entered unit failure and calibration records before they are recorded. Each
 * checker class holds one data row, which its setter replaces. Its validate method clears the
 * required-field marks, marks the fields it needs, and then runs each field's check unless the
 * caller names that field in SkipFields. Every error goes into a new list. A DateTime left at
 * MinValue is passed as null, so the date check sees it as unset.
 */
using System;
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;

namespace PlusBusi
{
    /// <summary>A unit's failure as a technician records it (the web service takes it as RecordDeviceFailure).</summary>
    [Serializable]
    public class cDeviceFailureDR : cObject
    {
        public int DeviceFailureID { get; set; }
        public string SerialNumber { get; set; }
        public DateTime DeviceFailureDT { get; set; }
        public string Message { get; set; }
        public int AppointmentID { get; set; }
        public int LocationID { get; set; }
        public int? JurisdictionID { get; set; }
        public bool ProcessorSynced { get; set; }
    }

    /// <summary>The checks on a unit's failure before it is recorded.</summary>
    [Serializable]
    public class cDeviceFailure : cPlusBusiBase
    {
        /// <summary>
        /// Starts as an empty row, so ValidateDeviceFailure can run before SetDeviceFailureDR is
        /// ever called.
        /// </summary>
        private cDeviceFailureDR m_oDR = new cDeviceFailureDR();

        public cDeviceFailure() { }

        public cDeviceFailure(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public void SetDeviceFailureDR(cDeviceFailureDR oDR)
        {
            // The row is held by reference, not copied, so the caller's later edits to it are seen
            // by the next validation.
            m_oDR = oDR;
        }

        /// <summary>A failure names its unit, when it happened and what failed.</summary>
        public List<cValidationError> ValidateDeviceFailure(List<string> SkipFields)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            // Clearing first drops required marks left by an earlier validation on the same
            // object.
            ClearRequiredFields();
            SetRequiredField("SerialNumber", true);
            SetRequiredField("DeviceFailureDT", true);
            SetRequiredField("Message", true);
            // Passes 1 and 8 as the serial number's bounds; the calibration's Serial check uses
            // the same pair.
            if (!SkipFields.Contains("SerialNumber")) ValidateString(m_oDR.SerialNumber, "SerialNumber", oValErrCol, 1, 8);
            if (!SkipFields.Contains("DeviceFailureDT")) ValidateDate(m_oDR.DeviceFailureDT == DateTime.MinValue ? null : (object)m_oDR.DeviceFailureDT, "DeviceFailureDT", oValErrCol);
            // Giving int.MaxValue as the upper bound leaves only the lower bound of 1 in effect
            // for the message.
            if (!SkipFields.Contains("Message")) ValidateString(m_oDR.Message, "Message", oValErrCol, 1, int.MaxValue);
            return oValErrCol;
        }
    }

    /// <summary>The checks on a calibration before it is recorded.</summary>
    [Serializable]
    public class cCalibration : cPlusBusiBase
    {
        private cCalibrationDR m_oDR = new cCalibrationDR();

        public cCalibration() { }

        public cCalibration(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public void SetCalibrationDR(cCalibrationDR oDR)
        {
            m_oDR = oDR;
        }

        /// <summary>A calibration names its unit, when it was done and with which solution.</summary>
        public List<cValidationError> ValidateCalibration(List<string> SkipFields)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            ClearRequiredFields();
            SetRequiredField("Serial", true);
            SetRequiredField("CalibrationDT", true);
            if (!SkipFields.Contains("Serial")) ValidateString(m_oDR.Serial, "Serial", oValErrCol, 1, 8);
            if (!SkipFields.Contains("CalibrationDT")) ValidateDate(m_oDR.CalibrationDT == DateTime.MinValue ? null : (object)m_oDR.CalibrationDT, "CalibrationDT", oValErrCol);
            // SolutionValue is not marked required, unlike Serial and CalibrationDT. Its check
            // gives 0 as the lower bound and no upper bound.
            if (!SkipFields.Contains("SolutionValue")) ValidateInteger(m_oDR.SolutionValue, "SolutionValue", oValErrCol, 0, null);
            return oValErrCol;
        }
    }
}
