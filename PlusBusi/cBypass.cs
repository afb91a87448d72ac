/*
 * Validates a request for a device bypass code and records an issued code in the jurisdiction's
 * event log. Callers first fill the public properties (ServiceKey, Serial, DeviceType, CodeType,
 * Units, UnitValue, ClientID, UserID), then call ValidateBypass. ValidateBypass runs field checks
 * that vary by device type and by the isBelow1070 flag, collecting errors into one list. It asks
 * the region rules for eligibility only when no field errors were found. The list methods supply
 * code type, measurement and unit choices, and SaveBypassCode writes one EventLog row from the
 * same property state.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.Common;
using Microsoft.EntityFrameworkCore;
using System.Data.SqlClient;
using System.Text.RegularExpressions;

using PlusDomain;
using PlusDataTransfer;
using PlusDataMgr;
using PlusCommon;
using PlusRepository;
using PlusResource;
using PlusBusiCommon;
using LSA_DeviceCommon;

namespace PlusBusi
{
    [Serializable]
    public class cBypass : cPlusBusiBase
    {
        /// <summary>
        /// Validation compares DeviceType with these values exactly, so case matters there;
        /// GetBypassCodeTypeList instead compares case-insensitively against k_sDeviceType_FC250.
        /// </summary>
        public const string k_sDeviceType_FC100 = "FC100";
        public const string k_sDeviceType_FC200 = "FC200";
        public const string k_sDeviceType_FC250 = "L250";
        public const string k_sDeviceType_AMS2500 = "AMS2500";
        public const string k_sDeviceType_QT2 = "QT2";

        /// <summary>
        /// These field keys serve three purposes: they mark required fields, they are matched
        /// against the caller's SkipFields list, and they name the field on each cValidationError.
        /// </summary>
        public const string p_ServiceKey = "ServiceKey";
        public const string p_Serial = "Serial";
        public const string p_CodeType = "CodeType";
        public const string p_Measurement = "Measurement";
        public const string p_Units = "Units";
        public const string p_UnitValue = "UnitValue";

        /// <summary>
        /// The backing fields are typed object, so raw input is kept until ValidateInteger and
        /// TryParse interpret it; Val_Check_UnitValue reads m_oiUnitValue directly rather than
        /// going through the property.
        /// </summary>
        private object m_oiCodeType;
        private object m_oiMeasurement;
        private object m_oiUnits;
        private object m_oiUnitValue;

        private int m_iJurisdictionID;

        public cBypass()
        {

        }

        public cBypass(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
            // Only this constructor sets the jurisdiction id; the parameterless constructor leaves
            // it at 0.
            m_iJurisdictionID = (int)oJurInfo.JurisdictionID;
        }

        public string ServiceKey { get; set; }
        public string Serial { get; set; }
        public string DeviceType { get; set; }
        public long ClientID { get; set; }
        public WebUserID UserID { get; set; }

        public object CodeType
        {
            get { return m_oiCodeType; }
            set { m_oiCodeType = value; }
        }

        public object Measurement
        {
            get { return m_oiMeasurement; }
            set { m_oiMeasurement = value; }
        }

        public object Units
        {
            get { return m_oiUnits; }
            set { m_oiUnits = value; }
        }

        public object UnitValue
        {
            get { return m_oiUnitValue; }
            set { m_oiUnitValue = value; }
        }

        #region Methods

        #region Validation

        /// <summary>
        /// Measurement and Units are not marked required here. ClearRequiredFields runs first so
        /// that marks from an earlier call do not carry over; a derived class may override this
        /// set.
        /// </summary>
        public virtual void LoadRequiredBypassFields()
        {
            base.ClearRequiredFields();

            base.SetRequiredField(p_Serial, true);
            base.SetRequiredField(p_CodeType, true);
            base.SetRequiredField(p_ServiceKey, true);
            base.SetRequiredField(p_UnitValue, true);
        }

        public bool IsServiceKeyValid (string sServiceKey)
        {
            // The pattern has no anchors, so any run of 12 hex digits anywhere in the string
            // succeeds; "zz0123456789ABzz" and longer keys both pass. Regex.Match throws
            // ArgumentNullException when the input is null.
            Match m = Regex.Match(sServiceKey, @"([A-Fa-f0-9]){12}");

            return m.Success;
        }

        public bool IsServiceKeyValid1070(string sServiceKey)
        {
            // Because the pattern is unanchored, any string containing 4 consecutive hex digits
            // passes, including a 12-digit key.
            Match m = Regex.Match(sServiceKey, @"([A-Fa-f0-9]){4}");

            return m.Success;
        }

        private void Val_Check_ServiceKey(List<cValidationError> oValErrCol)
        {
            if (IsServiceKeyValid(ServiceKey) == false)
            {
                oValErrCol.Add(new cValidationError(p_ServiceKey, "Please enter a valid service key"));
            }
        }

        private void Val_Check_ServiceKey1070(List<cValidationError> oValErrCol)
        {
            if (IsServiceKeyValid1070(ServiceKey) == false)
            {
                oValErrCol.Add(new cValidationError(p_ServiceKey, "Please enter a valid service key"));
            }
        }

        private void Val_Check_Units(List<cValidationError> oValErrCol)
        {
            int iUnits = -1;
            // On a parse failure int.TryParse sets iUnits to 0, which lies inside 0..2, so only
            // numeric values outside that range are reported here. A null Units leaves -1 and
            // is reported.
            if (Units != null) int.TryParse(Units.ToString(), out iUnits);

            if (iUnits < 0 || iUnits > 2)
            {
                oValErrCol.Add(new cValidationError(p_ServiceKey, "Selected Units parameter is not valid for L250, AMS2500, QT2 devices."));
            }
        }

        private void Val_Check_Serial(List<cValidationError> oValErrCol)
        {
            // For these three types a serial must be exactly 7 characters, and the 6 after the
            // first must be numeric and not all zero. "A123456" passes; "A000000" fails because
            // int.Parse gives 0. The numeric test only runs when ValidateString accepts the
            // length.
            if (DeviceType == k_sDeviceType_FC250 || DeviceType == k_sDeviceType_AMS2500 || DeviceType == k_sDeviceType_QT2)
            {
                if (base.ValidateString(Serial, p_Serial, oValErrCol, 7, 7))
                {
                    string sSerial = Serial.Substring(1);

                    if (cFormatter.IsNumeric(sSerial) == false || int.Parse(sSerial) == 0)
                    {
                        base.ValidateFail(oValErrCol, p_Serial, "Please enter a valid serial number");
                    }
                }
            } else
            {
                // Every other device type needs exactly 8 characters, and the first two are
                // skipped. "FC000123" passes as 123, while "FC000000" is rejected.
                if (base.ValidateString(Serial, p_Serial, oValErrCol, 8, 8))
                {
                    string sSerial = Serial.Substring(2);

                    if (cFormatter.IsNumeric(sSerial) == false || int.Parse(sSerial) == 0)
                    {
                        base.ValidateFail(oValErrCol, p_Serial, "Please enter a valid serial number");
                    }
                }
            }
        }

        /// <summary>
        /// The 1070 path limits the value to 1..7 (or 0..7) only for L250, AMS2500 and QT2. Every
        /// other combination falls through to the general 1..255 range.
        /// </summary>
        private void Val_Check_UnitValue(List<cValidationError> oValErrCol, bool isBelow1070 = true, bool vIsNaturalDesaster = false)
        {
            string sVal="";

            if (!isBelow1070)
            {

                if (DeviceType == k_sDeviceType_FC250 || DeviceType == k_sDeviceType_AMS2500 || DeviceType == k_sDeviceType_QT2)
                {
                    int iUnits = -1;
                    int iCodeType = -1;
                    if (Units != null) int.TryParse(Units.ToString(), out iUnits);
                    // A null CodeType throws NullReferenceException here. A non-numeric value
                    // parses to 0, so it is treated as code type 0.
                    int.TryParse(CodeType.ToString(), out iCodeType);


                    short iLowRange = 1;
                    // The lower bound drops to 0 only when the flag is set and the (code type,
                    // units) pair is (0,2), (1,2) or (1,0). For example, CodeType 1, Units 0 and
                    // flag true allow 0..7, while the same values with the flag false allow 1..7.
                    if (iUnits > -1 && iCodeType > -1 && ((iCodeType == 0 && iUnits == 2 && vIsNaturalDesaster != false) || (iCodeType == 1 && iUnits == 2 && vIsNaturalDesaster != false) || (iCodeType == 1 && iUnits == 0 && vIsNaturalDesaster != false)))
                    {
                        iLowRange = 0;
                    }


                    if (!base.ValidateInteger(m_oiUnitValue, p_UnitValue, true, ref sVal, iLowRange, (short)7))
                    {
                        base.ValidateFail(oValErrCol, p_UnitValue, string.Format("Please enter a Value from {0} to {1}", iLowRange, (short)7));
                    }
                    // Returning here keeps the 1..255 check below from also running for these
                    // devices.
                    return;
                }

            }
            if (!base.ValidateInteger(m_oiUnitValue, p_UnitValue, true, ref sVal, 1, (short)255))
            {
                base.ValidateFail(oValErrCol, p_UnitValue, string.Format("Please enter a Value from 1 to {0}", (short)255));
            }

        }

        /// <summary>
        /// Eligibility is looked up by ClientID and Serial through a rule manager built on the
        /// jurisdiction connection. Any exception is caught, added as a validation error and logged
        /// with its inner exception text, so callers receive errors rather than exceptions.
        /// </summary>
        public void Val_IsBypassAllowed(List<cValidationError> oValErrCol)
        {
            cRegionRuleMgr oRegionRuleMgr = new cRegionRuleMgr(ConfigInfo(), GetConnectionStringJur());
            cByPassEligibility oCheckBypassEligibility = new cByPassEligibility();

            try
            {
                oCheckBypassEligibility = oRegionRuleMgr.GetByPassCodeEligibility(ClientID, Serial);

                if (oCheckBypassEligibility.IsAllowed == false)
                {
                    base.ValidateFail(oValErrCol, "Override Code Restriction", String.Format("Text"));
                }
            }
            catch (System.Exception oException)
            {
                base.ValidateFail(oValErrCol, "Override Code Restriction", "A problem occurred during Bypass Code Eligibility check. Please contact support.");
               
                //Log error
                cErrorLog oErrorLog = new cErrorLog(JurInfo(), ConfigInfo());

                string sInnerException = "";

                if (oException.InnerException != null)
                {
                    sInnerException = oException.InnerException.ToString();
                }

                // UserID is recorded with the log entry, so it should be set before validation
                // runs.
                oErrorLog.WriteErrorLog("IsBypassAllowed failed: " + oException.Message.ToString(), sInnerException, LocationID.None, UserID, ErrorLogSourceID.ProCare, "cBypass.cs");
            }
        }

        /// <summary>
        /// The caller's SkipFields list is modified in place: for FC100, Measurement and Units are
        /// appended on each call, so reusing one list accumulates entries. A null list throws.
        /// </summary>
        public List<cValidationError> ValidateBypass(List<string> SkipFields, bool isBelow1070 = true, bool vIsNaturalDesaster = false)
        {
            if (DeviceType == k_sDeviceType_FC100)
            {
                SkipFields.Add(p_Measurement);
                SkipFields.Add(p_Units); 
            }

            LoadRequiredBypassFields();

            List<PlusCommon.cValidationError> oValErrCol = new List<PlusCommon.cValidationError>();

            // Exactly one of the two service key checks runs. The 12-hex check runs when
            // isBelow1070 is true, and the 4-hex check runs when it is false.
            if (!SkipFields.Contains(p_ServiceKey))
            {
                //No service key for 1070 fc devices
                if (isBelow1070)
                {
                    Val_Check_ServiceKey(oValErrCol); 
                }
            }
            if (!SkipFields.Contains(p_ServiceKey))
            {
                //Check different length for 1070 fc devices
                if (!isBelow1070)
                {
                    Val_Check_ServiceKey1070(oValErrCol);
                }
            }
            if (!SkipFields.Contains(p_Serial))
            {
                Val_Check_Serial(oValErrCol); 
            }
            if (!SkipFields.Contains(p_CodeType))
            {
                base.ValidateInteger(m_oiCodeType, p_CodeType, oValErrCol); 
            }
            if (!SkipFields.Contains(p_Measurement))
            {
                base.ValidateInteger(m_oiMeasurement, p_Measurement, oValErrCol); 
            }
            if (!SkipFields.Contains(p_Units))
            {
                base.ValidateInteger(m_oiUnits, p_Units, oValErrCol); 
            }
            // The 0..2 range check on Units runs only on the 1070 path and only after the generic
            // integer check. A non-numeric Units is reported by ValidateInteger, not by
            // Val_Check_Units.
            if (!SkipFields.Contains(p_Units) && !isBelow1070)
            {
                Val_Check_Units(oValErrCol); 
            }
            if (!SkipFields.Contains(p_UnitValue))
            {
                Val_Check_UnitValue(oValErrCol, isBelow1070, vIsNaturalDesaster);
            }

            // The eligibility lookup runs only when every field check passed, so it never sees a
            // serial or code that failed validation.
            if (oValErrCol.Count == 0)
            {
                Val_IsBypassAllowed(oValErrCol);
            }

            return oValErrCol;
        }

        #endregion

        #region Interface

        /// <summary>
        /// This overload never offers Natural Disaster; only the device-type overload below can add
        /// it.
        /// </summary>
        public List<cTupleID> GetBypassCodeTypeList()
        {
            List<cTupleID> oTupIDCol = new List<cTupleID>()
			{
                new cTupleID(BypassCodeTypeID.MechanicsCode, "Mechanics Bypass - No Tests Req'd"),
                new cTupleID(BypassCodeTypeID.OverrideCode, "Override - Client Takes All Tests"),
			};

            return oTupIDCol;
        }
        /// <summary>
        /// vDeviceType.ToUpper() throws on null. The comparison ignores case, so "l250" also
        /// receives the third, Natural Disaster entry.
        /// </summary>
        public List<cTupleID> GetBypassCodeTypeList(string vDeviceType)
        {
            List<cTupleID> oTupIDCol = new List<cTupleID>();

            //  Only L250 supports Natural Disaster Bypass Code
            if (vDeviceType.ToUpper() == k_sDeviceType_FC250.ToUpper())
            {
                oTupIDCol.Add(new cTupleID(BypassCodeTypeID.MechanicsCode, "Mechanics Bypass - No Tests Req'd"));
                oTupIDCol.Add(new cTupleID(BypassCodeTypeID.OverrideCode, "Override - Client Takes All Tests"));
                oTupIDCol.Add(new cTupleID(BypassCodeTypeID.NaturalDisasterCode, "Natural Disaster"));
            }
            else
            {
                oTupIDCol.Add(new cTupleID(BypassCodeTypeID.MechanicsCode, "Mechanics Bypass - No Tests Req'd"));
                oTupIDCol.Add(new cTupleID(BypassCodeTypeID.OverrideCode, "Override - Client Takes All Tests"));
            }

            return oTupIDCol;
        }        
        
        public List<cTupleID> GetBypassMeasurementList()
        {
            List<cTupleID> oTupIDCol = new List<cTupleID>()
			{
                new cTupleID((int)BypassMeasurementTypeID.CalendarTime, "Calendar Time"),
                new cTupleID((int)BypassMeasurementTypeID.CumulativeTime, "Cumulative Time"),
			};

            return oTupIDCol;
        }

        /// <summary>
        /// Override codes offer two unit types and Mechanics codes offer three. Any other code
        /// type, such as NaturalDisasterCode, returns an empty list.
        /// </summary>
        public List<cTupleID> GetBypassUnitsList(BypassCodeTypeID iBypassCodeType)
        {
            List<cTupleID> oTupIDCol = new List<cTupleID>();

            if (iBypassCodeType == BypassCodeTypeID.OverrideCode)
            {
                oTupIDCol.Add(new cTupleID((int)BypassUnitsTypeID.NumberOfStarts, "Number of starts"));
                oTupIDCol.Add(new cTupleID((int)BypassUnitsTypeID.OneHourIncrements, "1 hour increments"));
            }
            else if (iBypassCodeType == BypassCodeTypeID.MechanicsCode)
            {
                oTupIDCol.Add(new cTupleID((int)BypassUnitsTypeID.NumberOfStarts, "Number of starts"));
                oTupIDCol.Add(new cTupleID((int)BypassUnitsTypeID.OneHourIncrements, "1 hour increments"));
                oTupIDCol.Add(new cTupleID((int)BypassUnitsTypeID.OneDayIncrements, "1 day increments"));
            }

            return oTupIDCol;
        }

        #endregion

        #region Helpers

        /// <summary>
        /// The vehicle lookup matches the client's vehicle that still has an install (RemDate null)
        /// of a unit with this Serial. When none is found, VehicleID stays null and the row is
        /// still written.
        /// </summary>
        public virtual void SaveBypassCode(string sBypassCodeMessage, DateTime LocalTime)
        {
            DbSet<Vehicle> oDbVehicle = RepoJur().Vehicles;
            Vehicle oExistVehicle;
            Client oClient;
            BypassCodeTypeID iCodeType;

            EventLog NewEvenLog;

            //Verify if the vehicle exists for that client
            oExistVehicle = oDbVehicle
                .Where(v => v.ClientID == ClientID
                    && v.Installs.Any(i => i.RemDate == null && i.Unit.Serial == Serial)).FirstOrDefault();
            // If no client matches ClientID, oClient is null and reading FirstName below throws
            // NullReferenceException before anything is saved.
            oClient = RepoJur().Clients.FirstOrDefault(c => c.ClientID == ClientID);

            // An unconvertible CodeType becomes -1. Every value other than OverrideCode, including
            // -1 and NaturalDisasterCode, is labelled "Mechanics Code" in the row below.
            iCodeType = (BypassCodeTypeID)cNull.ToSysInt32(CodeType, -1);

            //Insert into Event_log
            NewEvenLog = new EventLog
            {
                VehicleID = oExistVehicle?.VehicleID,
                EventLogServiceID = (int)EventLogServiceID.EventLogService,
                LocationID = (int)LocationID.LSA,
                TransactionType = iCodeType == BypassCodeTypeID.OverrideCode ? "Override Code" : "Mechanics Code",
                SerialNumber = Serial,
                ServiceDate = LocalTime,
                EventCount = 0,
                Client_FName = oClient.FirstName,
                Client_LName = oClient.LastName,
                Comments = (iCodeType == BypassCodeTypeID.OverrideCode ? "Override Code" : "Mechanics Code") + ": " + sBypassCodeMessage,
                AddBy = (int)UserID,
                AddDT = cFormatter.GetSystemDate(),
            };

            // The row is stored only when SaveChanges runs; Add by itself only stages it.
            RepoJur().EventLogs.Add(NewEvenLog);
            RepoJur().SaveChanges();
        }

        #endregion

        #endregion
    }
}
