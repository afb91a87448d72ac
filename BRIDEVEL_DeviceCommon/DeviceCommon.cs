using System;
using System.Collections.Generic;
using System.Linq;
using PlusDomain;

// The device DTOs stand once, in LSA_DeviceCommon; this namespace's classes derive from them, so an object made
// under either name goes where the LSA_DeviceCommon class is asked for. cDeviceInfoDR, never named under this
// namespace, is LSA_DeviceCommon's alone (files importing this namespace reach it there).
namespace BRIDEVEL_DeviceCommon
{
    /// <summary>
    /// Device families. A name that also stands in LSA_DeviceCommon.eDeviceType has the same number there,
    /// so the two compare equal by value.
    /// </summary>
    public enum eDeviceType
    {
        None = 0,
        FC100 = 1,
        FC110 = 2,
        FC200 = 3,
        FC250 = 4,
        Plus = 5,
        ILC = 6,
        A200_MN = 7,
        A200C_MN = 8,
        MN_A200C = 9,
        A200_BAC = 10,
        A2LA = 11,
        eMDRI_Plus = 12,
        eMDRI_Plus_E = 13,
        Al7000 = 14,
        Al7100PIN = 15,
        Al7100Proto3 = 16,
        Al8000 = 17,
        AutoCal = 18,
        CM250 = 19,
        FullCharge100 = 20,
        HMU2 = 21,
        Intoxilock = 22,
        Phoenix = 23,
        R250 = 24,
        R500 = 25,
        SL190 = FC250,   // the 250 series under the name fServiceR.ForceSwap checks it by
        Thor = 27,
        UnifyIII = 28,
        UnifyIV = 29
    }

    [Serializable]
    public class cClientOptionDR : LSA_DeviceCommon.cClientOptionDR { }

    [Serializable]
    public class cDeviceOptionDR : LSA_DeviceCommon.cDeviceOptionDR { }

    /// <summary>
    /// The event log file of LSA_DeviceCommon whose events are this namespace's cEventlogFileDetailDR, so that
    /// EventLogDetails[i] reads as one. EventLogDetails here is a typed view of the base list: it is made again
    /// when the base list is replaced or changes its count; events put in the base list as the base class are
    /// replaced there by copies of this class. Add events through the base list (or set the property).
    /// </summary>
    public class cEventlogFileDR : LSA_DeviceCommon.cEventlogFileDR
    {
        private List<cEventlogFileDetailDR> m_oTyped;
        private List<LSA_DeviceCommon.cEventlogFileDetailDR> m_oTypedFrom;
        private int m_iTypedCount = -1;

        public override LSA_DeviceCommon.cEventlogFileDetailDR NewDetail()
        {
            return new cEventlogFileDetailDR();
        }

        public new List<cEventlogFileDetailDR> EventLogDetails
        {
            get
            {
                List<LSA_DeviceCommon.cEventlogFileDetailDR> oBase = base.EventLogDetails;
                if (oBase == null)
                    return null;
                if (!ReferenceEquals(oBase, m_oTypedFrom) || oBase.Count != m_iTypedCount)
                {
                    for (int i = 0; i < oBase.Count; i++)
                        if (oBase[i] != null && !(oBase[i] is cEventlogFileDetailDR))
                            oBase[i] = NewDetail(oBase[i]);
                    m_oTyped = oBase.Cast<cEventlogFileDetailDR>().ToList();
                    m_oTypedFrom = oBase;
                    m_iTypedCount = oBase.Count;
                }
                return m_oTyped;
            }
            set
            {
                base.EventLogDetails = value == null ? null : value.Cast<LSA_DeviceCommon.cEventlogFileDetailDR>().ToList();
            }
        }
    }

    public class cEventlogFileDetailDR : LSA_DeviceCommon.cEventlogFileDetailDR { }

    public static class cLSAX
    {
        public static void SetEventLogDirectory(string sEventLogDir, string sLLFDir)
        {
            LSA_DeviceCommon.cLSAX.SetEventLogDirectory(sEventLogDir, sLLFDir);
        }

        /// <summary>As LSA_DeviceCommon.cLSAX.IsSerialRelay.</summary>
        public static bool IsSerialRelay(string sSerial)
        {
            return LSA_DeviceCommon.cLSAX.IsSerialRelay(sSerial);
        }

        /// <summary>As LSA_DeviceCommon.cLSAX.IsSerialPhotoRelay.</summary>
        public static bool IsSerialPhotoRelay(string sSerial)
        {
            return LSA_DeviceCommon.cLSAX.IsSerialPhotoRelay(sSerial);
        }
    }

    public static class cEventLogCode
    {
        /// <summary>The text a service type is reported under (its name).</summary>
        public static string GetEventlogServiceText(EventLogServiceID serviceID)
        {
            return serviceID.ToString();
        }

        /// <summary>
        /// The EventLogCodeID of a raw device event type. The 250 family logs in the same code space: its breath
        /// warning, pass and fail become the members the summary counts, any other code is kept; sLastCode (the previous
        /// converted code) is the context older units need.
        /// </summary>
        public static string ConvertEventCode(string sRawCode, string sLastCode)
        {
            int code;
            if (!int.TryParse(sRawCode, out code))
                return sRawCode;
            if (code == (int)EventLogCodeID.BreathTestWarn)
                code = (int)EventLogCodeID.AlcoholWarning;
            else if (code == (int)EventLogCodeID.StartPass)
                code = (int)EventLogCodeID.ManualRetestResult;
            else if (code == (int)EventLogCodeID.BreathTestFailAttempt)
                code = (int)EventLogCodeID.AlcoholFail;
            return code.ToString();
        }
    }
}
