/*
 * Declares integer-backed enums for the ids, statuses, types and options used across the domain;
 * it holds no logic, only names mapped to numbers. Many enums are marked Serializable and
 * DataContract, and some members carry EnumMember, Description or XmlEnum attributes that change
 * how a value is written out or labelled. Values are often set explicitly, with gaps, aliases
 * (several names for one number) or negative marker members, and several enums are marked Flags
 * though their values are plain ids. Compare values by exact number. Renumbering or inserting a
 * member changes what any number already written out means.
 */
using System;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    /// <summary>
    /// Flags is declared, but most values are plain ids, not single bits. For example 3 is 1|2 and
    /// 22 is 16|4|2, so a bitwise test such as HasFlag(INVOICE) is also true for 3, 5 and other odd
    /// values. Compare with == instead.
    /// </summary>
    [Serializable, Flags]
    [DataContract]
    public enum ReportID
    {
        /// <summary>
        /// Zero is the default of an unset ReportID. It is also what a Flags enum reports when no
        /// bits are set.
        /// </summary>
        None = 0,
        INVOICE = 1,
        EVENTLOG_SUMMARY = 2,        
        /// <summary>
        /// 3 has the same bits as INVOICE|EVENTLOG_SUMMARY. A value built by OR-ing those two is
        /// therefore indistinguishable from EventlogFull, and ToString prints it as "EventlogFull".
        /// </summary>
        EventlogFull = 3,        
        VIOLATION_HISTORY = 4,
        MONITORING_CHK = 5,
        PACKLIST = 6,
        /// <summary>
        /// Members are not in numeric order, so the source order tells nothing about the values.
        /// For example INVOICE_MULTI (22) is listed before EVENTLOG_SUMMARY_MULTI (21).
        /// </summary>
        INVOICE_MULTI = 22, 
        EVENTLOG_SUMMARY_MULTI = 21,
        /// <summary>
        /// 23 is 16|4|2|1, so it contains the bits of INVOICE, EVENTLOG_SUMMARY, EventlogFull,
        /// VIOLATION_HISTORY and MONITORING_CHK among others. HasFlag on any of those returns true
        /// for MONITORING_MULTI.
        /// </summary>
        MONITORING_MULTI = 23,
        APPT_REMINDER_FL = 50,
        
        // Texas Reports
        TX_SUMMARY = 165,
        
        // New Report for Installation Certificate
        InstallVerificationCert = 263,
        
        // TxDLR Summary - Time Range
        TX_TR_SUMMARY = 292,
        
        PHOTO_LOG = 283, 
        
        TX_SUMMARY_MULTI = 303,
        TX_TR_SUMMARY_MULTI = 304,
        MA_SUMMARY = 306,
        
        PHOTO_SUMMARYLOG = 327,
        
        TX_SUMMARYMONITORLIST = 335,
        NY_MONITORING = 350,
        
        PHOTO_FULL = 389,
        VIOLATION_HISTORY_PHOTO = 390,
        
        // Missed Client Appoint for ALL Locations
        MISSED_APPOINTMENT_ALL_LOCS = 391,
        
        HMU_Summary = 410,
        WV_Monitor = 411,
        
        HMU_MISSEDTEST = 413,
        RT_BRACVIOS = 419,
        VIOLATION_HMU = 422,
        
        Eventlog_VA = 423,
        EventlogSummary_VA = 424,
        
        FullReportProgMonMailer = 430,
        ELSummaryProgMonMailer = 431,
        
        MIBAIID = 434,
        
        MI_SUMMARY = 436,
        VIOLATION = 437,
        VIOLATION_PHOTO = 438,
        MA_VIOLATION = 448,
        HMUSUMMARY_NOPROMPT = 455,
        
        MIAnnualSummary = 456,

        HMUSUMMARY_RTF = 458,
        HMUVIOLATION_RTF = 459,
        TamperingCertificate = 501,
        TN_MonthlyViolations = 514,

        TX_STD_SUMMARY = 523,          // new STD Summary
        EVENTLOG_DST = 544,

        INSTALL_VERIFICATION_AK = 545,
        AUTHORIZED_DEINSTALL_AK = 546,
        UNAUTHORIZED_DEINSTALL_AK = 547,

        MO_MALFUNCTION = 559,
        
        OK_VIOLATION = 560,
        
        IN_VIOLATION = 567,
        
        TX_Harris_Cty_Summary = 568,  //TX Harris county summary
        
        MO_SUMMARY = 569,
        
        WA_EVENTLOG_GPS_PHOTO = 587,
        WA_EVENTLOG_GPS = 588,

        MO_FULL = 619,
        MO_FULL_PICS = 620,
        MO_SUMMARY_PICS = 621,

        EVENTLOG_SUMMARY_TECHNICAL = 641,

        TX_BEXAR_SUMMARY = 642, //This is the TX Bexar County Summary Report

        MMU_INVOICE = 676,
        MMU_SUMMARY = 708,
        MMU_DETAILS = 752,

        AZ_SUMMARY = 773,
        AZ_DAILY_TRANS_BY_TECH = 779,  // TECH DAILY TRANSACTIONS BY DATE RANGE
        AZ_RECONCILIATION_TECH = 780,  // RECONCILIATION REPORT - Installs Performed By Given Tech

        /// <summary>
        /// Because of Flags, ToString on an id with no member of its own may print a list of names
        /// instead of a number. For example, 7 can be shown as "INVOICE, PACKLIST" (6 plus 1).
        /// </summary>
        EVENTLOG_SUMMARY_GPS = 870,          
        EVENTLOG_FULL_GPS = 871
    }

    [Serializable]
    [DataContract]
    public enum ReportListTypeID
    {
        /// <summary>
        /// With implicit numbering from 1, FormsArea is 2, EventLogArea 3 and TaskServerOnly 4. The
        /// default 0 has no name.
        /// </summary>
        ReportArea = 1,
        FormsArea,
        EventLogArea,
        TaskServerOnly
    }

    public enum MIReportStatusID
    {
        /// <summary>
        /// Counting from NOT_SENT = 1 makes ALL_REPORTS 5. An unset field (0) matches no member.
        /// </summary>
        NOT_SENT = 1,
        SENT,
        NOT_REPORTABLE,
        ANNUAL_REQUEST,
        ALL_REPORTS
    }    

    public enum MIReportTypeID
    {
        /// <summary>
        /// Implicit values run from 1 up to RemovalAnnual at 6. ALL_TYPES is pinned at 11, so 7 to
        /// 10 have no member.
        /// </summary>
        Violation = 1,
        MissedAppointment,
        Removal,
        SystemAnnual,
        RequestedAnnual,
        RemovalAnnual,
        ALL_TYPES = 11
    }

    /// <summary>
    /// Flags is declared, but these are record ids, negative values included. Combining them with |
    /// or testing them with HasFlag gives values that mean nothing.
    /// </summary>
    [Serializable, Flags]
    [DataContract]
    public enum RegionID
    {
        /// <summary>
        /// Negative members act as markers, not real region ids.
        /// </summary>
        MonitorsRegion = -10,
        /// <summary>
        /// Assign this to have the regionID set to null
        /// </summary>
        Null = -1,
        /// <summary>
        /// The members are in no numeric order, so find a region by name or value, never by
        /// position. A small id such as FL_State (2) sits next to ids in the thousands.
        /// </summary>
        FL_State = 2,
        /// <summary>
        /// Any (0) is the default of an unset RegionID, so an unset field reads as Any rather than
        /// Null.
        /// </summary>
        Any = 0,
        DC_STATE = 7582,
        TX_STATE = 68,
        OH_STATE = 69,
        IL_STATE = 3815,
        CA_STATE = 3730,
        PA_STATE = 3788,
        NY_STATE = 3923,
        VIC_STATE = 4107,
        TS_STATE = 4192,
        SC_STATE = 3956,
        OK_STATE = 3744,
        CO_STATE = 3890,
        VA_STATE = 4122,
        R1_STATE = 7468,
        IN_STATE = 3737,
        RI_STATE = 4223,
        MO_STATE = 4044,
        AZ_STATE = 3727,
        R2_STATE = 7473,
        WI_STATE = 3781,
        NJ_STATE = 3776,
        KY_STATE = 3726,
        NSW_STATE = 4104,
        ID_STATE = 4811,
        MT_STATE = 3940,
        AR_STATE = 4803,
        MD_STATE = 3757,
        MS_STATE = 6269,
        WV_STATE = 3912,
        KS_STATE = 4045,
        NM_STATE = 3333,
        ON_STATE = 7206,
        DE_STATE = 3838,
        WA_STATE = 4840,
        AK_STATE = 6207,
        NE_STATE = 5095,
        UT_STATE = 6173,
        MN_STATE = 5017,
        VT_STATE = 4856,
        MA_STATE = 3740,
        MI_STATE = 3843,
        CT_STATE = 6265,
        TT_STATE = 7220,
        WY_STATE = 4738,
        GA_STATE = 3566,
        AL_STATE = 6264,
        HI_STATE = 6266,
        IA_STATE = 5062,
        LA_STATE = 6267,
        ME_STATE = 6268,
        NV_STATE = 6246,
        NH_STATE = 6270,
        NC_STATE = 6271,
        ND_STATE = 6272,
        OR_STATE = 4909,
        SD_STATE = 6273,
        TN_STATE = 6274,
        /// <summary>
        /// DC_STATE (7582) and the four members from here (7583 to 7586) hold the highest ids. A
        /// new member must avoid every listed value, because the compiler accepts two members with
        /// the same number without complaint.
        /// </summary>
        Colorado_DRIVES = 7583,
        /// <summary>
        /// IL, MA and UT are separate ids (7584 to 7586), not aliases of IL_STATE, MA_STATE or
        /// UT_STATE. A test against one spelling misses the other.
        /// </summary>
        IL = 7584,
        MA = 7585,
        UT = 7586,
    }

    [Serializable]
    [DataContract]
    public enum RegionTypeID
    {
        /// <summary>
        /// Implicit numbering gives County 2, City 3, IndCity 4, Country 5 and Court 6.
        /// Offline_County and USState restate the next values explicitly as 7 and 8.
        /// </summary>
        State = 1,
        County,
        City,
        IndCity,
        Country,
        Court,
        Offline_County = 7,
        USState = 8,
    }

    /// <summary>
    /// Flags is declared, but the values run 1 to 36 in sequence. For example
    /// CALIBRATION_FAILED|ALCOHOL_SENSOR_LOW_RISE is 3, which equals
    /// ALCOHOL_SENSOR_BASELINE_UNSTABLE, so reasons cannot be combined bitwise.
    /// </summary>
    [Serializable, Flags]
    [DataContract]
    public enum RepairReasonID
    {
        CALIBRATION_FAILED = 1,
        ALCOHOL_SENSOR_LOW_RISE = 2,
        ALCOHOL_SENSOR_BASELINE_UNSTABLE = 3,
        MEMORY_FAILED = 4,
        BACK_UP_BATTERY_FAILED = 5,
        CLOCK_FAILED = 6,
        POWER_UP_FAILED = 7,
        ALL_LIGHTS_STAY_ON = 8,
        LIGHTS_FLASH = 9,
        LIGHT_BURNT_OUT = 10,
        DOES_NOT_RESPOND_TO_COMPUTER = 11,
        TEMPERATURE_CIRCUIT_FAILED = 12,
        FLOW_FAILED = 13,
        WILL_NOT_ACCEPT_BLOW = 14,
        ABORTS_TEST = 15,
        BLOWS_BY_ITSELF = 16,
        WILL_NOT_PURGE = 17,
        PURGES_CONTINUALLY = 18,
        HUM_FAILED = 19,
        ALTITUDE_FAILED = 20,
        SPEAKER_FAILED = 21,
        PUMP_FAILED = 22,
        /// <summary>
        /// There is no member for 23; a stored 23 would not match any name.
        /// </summary>
        UPDATE = 24,
        /// <summary>
        /// UNKNOWN (25) and OTHER (26) are distinct values, so matching one never matches the
        /// other.
        /// </summary>
        UNKNOWN = 25,
        OTHER = 26,
        RETURN_TO_STOCK = 27,
        CLIENT_DAMAGE = 28,
        STOCK_UNIT = 29,
        MAIL_CLIENT = 30,
        ALCOHOL_READINGS_ON_RETEST = 31,
        ALCOHOL_READINGS_ON_STARTUP_TEST = 32,
        SHORT_IN_CORD = 33,
        MOUTHPIECE_ISSUES = 34,
        CAMERA_ABORTS = 35,
        NEEDS_DOWNLOADED = 36
    }

    /// <summary>
    /// Flags is declared, but these are location ids. Their bits overlap, so HasFlag would report
    /// false matches.
    /// </summary>
    [Serializable, Flags]
    [DataContract]
    public enum LocationID
    {
        /// <summary>
        /// NULL (-1) and UNUSED (0) are markers, not real locations. UNUSED is also the default of
        /// an unset field.
        /// </summary>
        NULL = -1,
        /// <summary>
        /// NULL is -1, which has every bit set, so NULL.HasFlag(member) is true for every member.
        /// Test for it with == NULL.
        /// </summary>
        UNUSED = 0,

        WA_Default = 1,
        FL_Default = 3,
        LSA_Corp = 8,

        NEMA_Attleboro = 12,

        AIAZ_Default = 36,
        /// <summary>
        /// AIAZ_OutOfState (608) is listed among much smaller ids. Source order follows no numeric
        /// sequence here either.
        /// </summary>
        AIAZ_OutOfState = 608,
                
        NM_Default = 34,
        NIWI_Default = 58,
        
        TEST_Default = 88,
        TEST_Child = 97,
        
        NIMI_Default = 111,        
        NIIL_Default = 116,
        NIMD_Default = 118,
        NICO_Default = 170,

        LSNY_Centereach = 255,

        NISC_Default = 274,
        EIMO_Default = 389,

        MN_Default = 733,
        
        CT_Default = 960,
        
        LSCO_Test = 1380,

        // LION Locations        
        LION_Default = 1501,
        LION_Windsor = 1693,
        LION_Brantford = 1719,
        LION_Garson = 1721,
        LION_Whitby = 1726,
        LION_Ottawa = 1731,
        LION_NorthBay = 1735,
        LION_London = 1736,
        LION_Barrie = 1737,
        LION_Mississauga_2 = 1886,
        LION_PortElgin_2 = 1964,
        LION_NorthBay_2 = 1982,
        LION_Kitchener_2 = 2081,
        LION_Parry_Sound = 2093,
        LION_Kingston = 2130,
        LION_Beamsville = 2331,
        LION_Kincardine = 2383,
        LION_ThunderBay = 2431,
        LION_Kingston2 = 3128,
        LION_Timmins = 3414,
        LION_NorthBay_3 = 5373,
        /// <summary>
        /// MAX is a high marker value, far above the other ids.
        /// </summary>
        MAX = 1000000,
        /// <summary>
        /// Invalid, LSA, NA and None continue from LION_NorthBay_3 (5373) as 5374 to 5377, well
        /// below MAX. None here is 5377, not 0, unlike ReportID.None.
        /// </summary>
        Invalid = 5374,
        LSA = 5375,
        NA = 5376,
        None = 5377,
    }    

    [Serializable]
    [DataContract]
    public enum PaymentTypeID
    {
        /// <summary>
        /// Values such as 2, 10, 12, 15, 20, 25, 26, 32, 33, 39 and 40 have no member, so a number
        /// from outside can fall into a gap and match no name.
        /// </summary>
        CASH = 1,
        CASHIERS_CHECK = 3,
        OTHER_CREDIT_CARD = 4,
        DEBIT_CARD = 5,
        PERSONAL_CHECK = 6,
        DISCOVER_CARD = 7,
        MASTERCARD = 8,
        VISA = 9,
        MONEY_ORDER = 11,
        COUPON = 13,
        AMERICAN_EXPRESS = 14,
        ACH = 16,
        A1_COLLECTION = 17,
        INDIGENT = 18,
        CALL_CENTER = 19,
        CONTRACTOR_CARD = 21,
        
        MN_HennepinCtyGrant = 22,
        CO_FinancialAssistance = 23,

        TaldeTo_CreditCardPayment = 24,
        
        CREDIT_CARD = 27,
        CashCard = 28,
        CC_CHARGE_ON_FILE = 29,
        CC_RECURRING = 30,
        Checking = 31,
        /// <summary>
        /// CreditCard is 27 and DebitCard is 5, the same numbers as CREDIT_CARD and DEBIT_CARD.
        /// Equality treats each pair as one value, and converting 27 back to a name may return
        /// either spelling.
        /// </summary>
        CreditCard = CREDIT_CARD,
        DebitCard = DEBIT_CARD,
        MC_CHARGE_ON_FILE = 34,
        PLUSGRANT = 35,
        RECURRING_BILLING = 36,
        Savings = 37,
        StateOfColorado = 38,
        /// <summary>
        /// TaldeTo, TaldeToCreditCard and TaldeTo_CreditCardPayment all share 24. A switch can have
        /// only one case label for them, since duplicate constant labels do not compile.
        /// </summary>
        TaldeTo = TaldeTo_CreditCardPayment,
        TaldeToCreditCard = TaldeTo_CreditCardPayment,
        VISA_CHARGE_ON_FILE = 41,
    }

    /// <summary>
    /// This enum has no members, so any value it holds has no name.
    /// </summary>
    [Serializable]
    [DataContract]
    public enum ClientIdentifierAttributeID
    {    
    }

    [Serializable]
    [DataContract]
    public enum ClientAttributeTypeEnum
    {
        /// <summary>
        /// Counting from 1 makes FL_DriverLicenseNumber 2, AZ_SJNumber 3 and
        /// AZ_DriversOrDLClassLicenseRestrictions 4.
        /// </summary>
        FL_IgnitionInterlock = 1,
        FL_DriverLicenseNumber,
        AZ_SJNumber,
        AZ_DriversOrDLClassLicenseRestrictions,
    }

    [Serializable]
    [DataContract]
    public enum ServicePaymentStatus
    {
        /// <summary>
        /// Because the members carry EnumMember, data contract serialization writes them by name.
        /// Renaming a member changes what is sent over the wire.
        /// </summary>
        [EnumMember]
        Pending = 0,
        /// <summary>
        /// Paid, Exempt and New take 1, 2 and 3 after the explicit Pending = 0. Pending is also
        /// what an unset field holds.
        /// </summary>
        [EnumMember]
        Paid,
        [EnumMember]
        Exempt,
        [EnumMember]
        New
    }

    [Serializable]
    [DataContract]
    public enum MobileCarrierID
    {
        /// <summary>
        /// BOOST_MOBILE continues from ALLTEL (2), so it is 3, and each later member adds 1, up to
        /// MetroPCS at 12.
        /// </summary>
        ATT = 1,
        ALLTEL = 2,
        /// <summary>
        /// Description gives a display label. Members without one, such as ATT, SPRINT, VERIZON,
        /// NEXTEL or MetroPCS, yield nothing when that attribute is read, so any label lookup needs
        /// a fallback for them.
        /// </summary>
        [Description(@"Boost Mobile")]
        BOOST_MOBILE,
        SPRINT,
        [Description(@"T-Mobile")]
        T_MOBILE,
        VERIZON,
        [Description(@"Virgin Mobile USA")]
        VIRGIN_MOBILE,
        [Description(@"US Cellular")]
        US_CELLULAR,
        [Description(@"Bluegrass Cellular")]
        BLUEGRASS_CELLULAR,
        [Description(@"Cincinnati Bell")]
        CINCINNATI_BELL,
        NEXTEL,
        MetroPCS
    }

    [Serializable]
    [DataContract]
    public enum ProgramTypeID
    {
        /// <summary>
        /// Implicit numbering makes CourtOrder 2, Voluntary 3 and Commercial 4.
        /// </summary>
        AdministrativeOrder = 1,
        CourtOrder,
        Voluntary,
        Commercial,
        
        /// <summary>
        /// Value 5 is skipped. TX_PreTrial and the members after it count on from 6, which makes
        /// Other 13, Bail 14 and U21 27.
        /// </summary>
        IL_MDDP = 6,
        TX_PreTrial,
        TX_Probation,
        MI_HBAC,
        MI_MDOS,
        MI_SobrietyCourt,
        DeferredProsecution,
        Other,

        /// <summary>
        /// Counting on from Other (13): Bail is 14, Bond 15, the six ON_STREAM members 16 to 21, CD
        /// 22, Probation 23, ImpoundDA 24, DMV 25 and U21 26, so 27 has no member.
        /// </summary>
        Bail,
        Bond,
        
        ON_STREAM_C_I1,
        ON_STREAM_C_I3,
        ON_STREAM_C_IA,
        ON_STREAM_A_IP,
        ON_STREAM_B_IS,
        ON_STREAM_C_IL,        
        
        CD,
        
        Probation,
        
        ImpoundDA,
        
        DMV,
        U21,

        /// <summary>
        /// The explicit 28 follows on directly from U21 (27). Any member added above this point
        /// would collide with 28.
        /// </summary>
        Diversion_Oregon_Only = 28,
        /// <summary>
        /// Not_Diversion_Oregon_Only, ON_STREAM_D_IQ and ON_STREAM_C_I6 count on as 29, 30 and 31,
        /// meeting the explicit D1 = 32 with no gap or overlap.
        /// </summary>
        Not_Diversion_Oregon_Only,
        ON_STREAM_D_IQ,
        ON_STREAM_C_I6,
        D1 = 32,
        D14 = 33,
        D2 = 34,
        D30 = 35,
        // The fleet programs are 36 and 37: the fleet client selection asks for those.
        FLT = 36,
        FLT_CAM = 37,
        /// <summary>
        /// After Expansion (38), the values 39 and 40 have no member; IIP resumes at 41.
        /// </summary>
        Expansion = 38,
        IIP = 41,
        IIPP = 42,
        LTM = 43,
        REGISTRATION = 44,
        ReverseCourt = 45,
        Monitoring = 46,
        D6Months = 47,
        DUILicense = 48,
    }

    [Serializable]
    [DataContract]
    public enum LocationTypeEnum
    {
        /// <summary>
        /// Counting from Undefined = 1 makes ClickAndGo 5, CorporateRepair 6, CorporateTransfer 7,
        /// TestGroup 8, Court 9 and Partner 10. The default 0 has no member.
        /// </summary>
        Undefined = 1,
        Contract,
        Corporate,
        Franchise,
        [Description(@"Click and Go")]
        ClickAndGo,
        [Description(@"Corporate Repair")]
        CorporateRepair,
        [Description(@"Corporate Transfer")]
        CorporateTransfer,
        [Description(@"Test Group")]
        TestGroup,
        Court,
        Partner
    }

    [Serializable]
    [DataContract]
    public enum QSServiceStepID
    {
        /// <summary>
        /// There is no member for 10, because CLEAR_CLIENT_INFO is set explicitly to 11.
        /// </summary>
        FIRMWARE_UPDATE = 1,
        DOWNLOAD_EVENTLOG,
        STABILITY_TEST,
        CALIBRATION,
        CALIBRATION_CONFIRMATION,
        UPLOAD_OPTIONS,
        CLIENT_IMAGE,
        CLOCK_SYNC,
        SELF_TEST,
        CLEAR_CLIENT_INFO = 11,
        /// <summary>
        /// Counting on from CLEAR_CLIENT_INFO (11), CLEAR_EVENTLOG is 12 and FORCE_CAMERA_SWAP 20,
        /// which meets the explicit DownloadEventLog = 21 with no overlap.
        /// </summary>
        CLEAR_EVENTLOG,
        SET_SERVICE_DATE,
        EMPTY_DEVICE_CHECK,
        STORE_CLIENT_INFO,
        WIRELESS_DATA_CHECK,
        INSTALL_CHANGE,
        REPLACE_DEVICE,
        INSTALLATION_CHECK,
        FORCE_CAMERA_SWAP,
        /// <summary>
        /// DownloadEventLog (21) and EmptyDeviceCheck (22) are separate values from
        /// DOWNLOAD_EVENTLOG (2) and EMPTY_DEVICE_CHECK (14), not aliases. Code matching one
        /// spelling does not match the other.
        /// </summary>
        DownloadEventLog = 21,
        EmptyDeviceCheck = 22,
        ExportPAMEventlog = 23,
    }

    [Serializable]
    [DataContract]
    public enum QSServiceID
    {
        INSTALL = 1,
        /// <summary>
        /// Implicit values 2 to 6 run from MONITOR to EARLYRECALL, and CameraSwap = 7 continues
        /// without a gap.
        /// </summary>
        MONITOR,
        DEINSTALL,
        VEHICLE_SWAP,
        INTERLOCK_EXCHANGE,
        EARLYRECALL,
        CameraSwap = 7,
        Exchange = 8,
        FleetDeInstall = 9,
        FleetInstall = 10,
        FleetInstallChange = 11,
        FleetInstallSwap = 12,
        FleetMonitor = 13,
        FleetSwap = 14,
        FleetTransferVehicle = 15,
        /// <summary>
        /// InstallService is an alias of INSTALL (1), so 16 has no member. MonitorQSService (17) is
        /// a different value from MONITOR (2).
        /// </summary>
        InstallService = INSTALL,
        MonitorQSService = 17,
        ReceiveMail = 18,
        ReInstall = 19,
        Removal = 20,
        SCHED_CALIBRATION = 21,
        ServiceRoutine = 22,
        Swap = 23,
        SwapVehicleService = 24,
        TransferVehicle = 25,
    }

    /// <summary>
    /// Several names share one value, so converting a value back to a name can return any of its
    /// aliases, and Enum.GetName is not guaranteed to give a particular one. Parsing any alias
    /// gives the same number.
    /// </summary>
    [Serializable]
    [DataContract]
    public enum ReportParamTypeID
    {
        /// <summary>
        /// Because aliases are one constant, a switch cannot list StartDate and BeginDT as separate
        /// cases; the compiler rejects the duplicate label.
        /// </summary>
        StartDate = 1,
        BeginDT = 1,
        StartDT = 1,
        StartTime = 1,

        EndDate = 2,
        EndDT = 2,
        EndTime = 2,

        Location = 3,
        SPIDs = 3,
        LocationID = 3,
        LocationIDs = 3,

        County = 4,
        RegionIDs = 4,

        LogId = 5,
        LogIDs = 5,
        LogsIDs = 5,
        EventLogID = 5,

        EventReportId = 6,

        InvoiceId = 7,
        InvIDs = 7,

        AppointmentId = 8,
        ApptID = 8,

        PackListId = 9,

        ReportId = 10,
        RptId = 10,

        VehicleId = 11,

        LanguageID = 12,

        WebUserId = 13,

        /// <summary>
        /// MonthYear, monthDateTime and ReportDT all parse to 14. Enum.Parse is case-sensitive
        /// unless ignoreCase is passed, so "monthdatetime" would not parse.
        /// </summary>
        MonthYear = 14,
        monthDateTime = 14,
        ReportDT = 14,

        Serial = 15,

        ClientId = 16,

        MIReportID = 17,

        ProgramType = 19,
        ProgramTypeIDs = 19,

        RegionID = 20,

        ClientStatusIds = 21,

        ReferralIds = 22,

        AdminSelWebUserId = 23,

        MissedDays = 24,
        EventCode = 25,
        EventValue = 26,

        ReportYear = 27,

        /// <summary>
        /// Values 18 and 28 have no member.
        /// </summary>
        ServicePaymentID = 29,

        ServiceID = 30,

        SigImgPath = 31,
        /// <summary>
        /// InitPath (32) is the highest parameter type.
        /// </summary>
        InitPath = 32
    }

    public enum OverrideAndBypassSettingID
    {
        /// <summary>
        /// The values line up with two bits: OverrideOnlyEnabled 1, BypassOnlyEnabled 2, and
        /// OverrideAndBypassEnabled 3, which equals their OR. The enum is not marked Flags, so this
        /// holds only by value.
        /// </summary>
        OverrideAndBypassDisabled = 0,
        OverrideOnlyEnabled,
        BypassOnlyEnabled,
        OverrideAndBypassEnabled
    }

    public enum LoginReturnType
    {
        /// <summary>
        /// Values of zero and below mean the login did not simply pass. Each negative value maps to
        /// a message through its Description.
        /// </summary>
        [Description(@"Username/Password failed")]
        Failed = 0,
        /// <summary>
        /// Positive values do not all mean success. Codes 3 to 10 continue upward from Updated and
        /// include outcomes such as Inactive (5) and InvalidUserNameOrPassword (6), so a sign check
        /// alone cannot sort the result.
        /// </summary>
        Passed = 1,
        Updated = 2,
        [Description(@"Your password will expire soon")]
        Warning = -1,
        [Description(@"Your login has expired")]
        Expired = -2,
        [Description(@"Your login is locked")]
        Locked = -3,
        [Description(@"Update Failed")]
        Update_Failed = -4,
        [Description(@"Next invalid login will lock your account")]
        WarningNextLock = -5,
        [Description(@"Please change your password")]
        MustChangePW = -6,
        /// <summary>
        /// NoLoginDatFile (-7) has no Description, unlike the other negative members, so a message
        /// lookup through Description finds none for it.
        /// </summary>
        NoLoginDatFile = -7,
        ChangePassword = 3,
        ChangePasswordSucceeded = 4,
        Inactive = 5,
        InvalidUserNameOrPassword = 6,
        MissingJurisdictionInLocationInWebUserLocationXREF = 7,
        PasswordExpired = 8,
        Success = 9,
        /// <summary>
        /// Success (9) is a separate value from Passed (1), so a caller testing for one does not
        /// see the other.
        /// </summary>
        Success_WillBePasswordExipredSoon = 10,
    }

    /// <summary>
    /// This enum has no members.
    /// </summary>
    [Serializable]
    [DataContract]
    public enum DashboardID
    {    
    }

    public enum NEReportStatusID
    {
        /// <summary>
        /// The names are lower case. Parsing "Sent" fails unless ignoreCase is used, because
        /// Enum.Parse is case-sensitive by default.
        /// </summary>
        none = 0,
        sent = 1,
        error = 2,
        returned = 3,
        all = 4
    }

    public enum ScheduledTaskRunDetailStatusID
    {
        /// <summary>
        /// Pending is 0, so an unset field reads as Pending.
        /// </summary>
        Pending = 0,
        Approved = 1,
        Sent = 2,
        Rescinded = 3
    }

    public enum OwnStatusID
    {
        /// <summary>
        /// Counting from NOSTATUS = 0 makes SALE 1, LEASE 2, UNBILLED 3, DEMO 4, NOCHARGE 5, TEST
        /// 6, STOCK 7, SCRAPPED 8, STOLEN 9 and CONVERTED 10.
        /// </summary>
        NOSTATUS = 0,
        SALE,
        LEASE,
        UNBILLED,
        DEMO,
        NOCHARGE,
        TEST,
        STOCK,
        SCRAPPED,
        STOLEN,
        CONVERTED
    }
    
    [Serializable]
    [DataContract]
    public enum PreferredContactID
    {
        /// <summary>
        /// The values count from Email = 1 to PhoneWork = 5. The default 0 matches no member.
        /// </summary>
        Email = 1,
        Text,
        PhoneCell,
        PhoneHome,
        PhoneWork
    }

    [Serializable]
    [DataContract]
    public enum JurisdictionID
    {
        /// <summary>
        /// XmlEnum makes XmlSerializer write "-99" rather than "ANY". Unlike the other members, its
        /// numeric text is what appears in XML.
        /// </summary>
        [EnumMember]
        [System.Xml.Serialization.XmlEnum(Name = "-99")]
        [Description(@"Search for Any Jurisdiction")]
        ANY = -99,

        /// <summary>
        /// NONE (0) is also the default of an unset JurisdictionID.
        /// </summary>
        [Description(@"Search for No Jurisdiction")]
        [EnumMember]
        NONE = 0,

        /// <summary>NONE as some callers spell it (not a member of the data contract).</summary>
        None = NONE,

        /// <summary>
        /// From here to MONIT, each member carries both EnumMember, which puts it in the data
        /// contract by name, and Description, which gives its display label.
        /// </summary>
        [Description(@"Florida")]
        [EnumMember]
        FL = 1,

        [Description(@"Oklahoma NI")]
        [EnumMember]
        NIOK = 2,

        [Description(@"Maryland NI")]
        [EnumMember]
        NIMD = 3,

        [Description(@"New Jersey NI")]
        [EnumMember]
        NINJ = 4,

        [Description(@"Michigan NI")]
        [EnumMember]
        NIMI = 5,

        [Description(@"Delaware NI")]
        [EnumMember]
        NIDE = 6,

        /// <summary>
        /// There is no member for 7.
        /// </summary>
        [Description(@"South Carolina NI")]
        [EnumMember]
        NISC = 8,

        [Description(@"Wisconsin NI")]
        [EnumMember]
        NIWI = 9,

        [Description(@"West Virginia NI")]
        [EnumMember]
        NIWV = 10,

        [Description(@"New York NI")]
        [EnumMember]
        NINY = 11,

        [Description(@"Indiana NI")]
        [EnumMember]
        NIIN = 12,

        [Description(@"Illinois NI")]
        [EnumMember]
        NIIL = 13,

        [Description(@"Montana NI")]
        [EnumMember]
        NIMT = 14,

        [Description(@"Pennsylvania NI")]
        [EnumMember]
        NIPA = 15,

        [Description(@"Colorado NI")]
        [EnumMember]
        NICO = 16,

        [Description(@"Louisiana")]
        [EnumMember]
        LA = 17,

        [Description(@"Test")]
        [EnumMember]
        TEST = 18,

        [Description(@"Georgia (North)")]
        [EnumMember]
        GA = 19,

        [Description(@"Washington")]
        [EnumMember]
        WA = 20,

        [Description(@"Ohio IG")]
        [EnumMember]
        IGOH = 21,

        [Description(@"Australia")]
        [EnumMember]
        AUS = 22,

        [Description(@"Texas LI")]
        [EnumMember]
        LITX = 23,

        [Description(@"Texas AI")]
        [EnumMember]
        AITX = 24,

        [Description(@"Mississippi")]
        [EnumMember]
        MS = 25,

        [Description(@"Ohio LI")]
        [EnumMember]
        LIOH = 26,

        [Description(@"Ohio (Lakeshore Devices)")]
        [EnumMember]
        OIOH = 27,

        [Description(@"Kentucky (Stonebridge)")]
        [EnumMember]
        ANKY = 28,

        [Description(@"Missouri (Maplecrest)")]
        [EnumMember]
        EIMO = 29,

        [Description(@"Massachusetts (New England)")]
        [EnumMember]
        NEMA = 30,

        [Description(@"Virginia NI")]
        [EnumMember]
        NIVA = 31,

        [Description(@"Rhode Island (New England)")]
        [EnumMember]
        NERI = 32,

        [Description(@"New Mexico")]
        [EnumMember]
        NM = 33,

        [Description(@"Kansas")]
        [EnumMember]
        KS = 34,

        [Description(@"Pennsylvania (Dauphin County)")]
        [EnumMember]
        DCPA = 35,

        [Description(@"Wyoming NI")]
        [EnumMember]
        NIWY = 36,

        [Description(@"Arkansas (Ridgeline)")]
        [EnumMember]
        SIAR = 37,

        [Description(@"Idaho DE")]
        [EnumMember]
        DEID = 38,

        [Description(@"New York (Roadwise)")]
        [EnumMember]
        DSNY = 39,

        [Description(@"Vermont NI")]
        [EnumMember]
        NIVT = 40,

        [Description(@"Oregon")]
        [EnumMember]
        OR = 41,

        [Description(@"Arizona AI")]
        [EnumMember]
        AIAZ = 42,

        [Description(@"Ohio (Batavia)")]
        [EnumMember]
        BAOH = 43,

        [Description(@"California (Harborview)")]
        [EnumMember]
        AICA = 44,

        [Description(@"Arkansas")]
        [EnumMember]
        AR = 45,

        [Description(@"Alabama")]
        [EnumMember]
        AL = 46,

        [Description(@"Georgia (South)")]
        [EnumMember]
        SOGA = 47,

        [Description(@"TestAuto used for automated testing")]
        [EnumMember]
        TestAuto = 48,

        /// <summary>
        /// The values 49, 50, 56, 57, 59, 60, 61 and 76 have no member.
        /// </summary>
        [Description(@"Minnesota")]
        [EnumMember]
        MN = 51,

        [Description(@"Iowa")]
        [EnumMember]
        IA = 52,

        [Description(@"Nebraska")]
        [EnumMember]
        NE = 53,

        [Description(@"Alaska")]
        [EnumMember]
        AK = 54,

        [Description(@"Utah")]
        [EnumMember]
        UT = 55,

        [Description(@"CLEARPATH")]
        [EnumMember]
        RMOMS = 58,

        [Description(@"Connecticut")]
        [EnumMember]
        CT = 62,

        [Description(@"Tennessee LI")]
        [EnumMember]
        LITN = 63,

        [Description(@"California (Crossway)")]
        [EnumMember]
        IICA = 64,

        [Description(@"North Michigan (Pinegrove Labs)")]
        [EnumMember]
        TMMI = 65,

        [Description(@"Pennsylvania (Allegheny County)")]
        [EnumMember]
        ACPA = 66,

        [Description(@"South Dakota")]
        [EnumMember]
        SD = 67,

        [Description(@"Northstar Compliance Group")]
        [EnumMember]
        AMAK = 68,

        [Description(@"Ohio (Marietta)")]
        [EnumMember]
        OHMA = 69,

        /// <summary>
        /// LION here is jurisdiction 70, unrelated by number to the LION_ ids in LocationID.
        /// </summary>
        [Description(@"Ontario LI")]
        [EnumMember]
        LION = 70,

        [Description(@"Test2 used to transfer Test clients")]
        [EnumMember]
        TEST2 = 71,

        [Description(@"CydeZo Administrative Hub")]
        [EnumMember]
        LSHUB = 72,

        [Description(@"Kentucky (CydeZo)")]
        [EnumMember]
        KY = 73,

        [Description(@"Ranorex1")]
        [EnumMember]
        RX1 = 74,

        [Description(@"Ranorex2")]
        [EnumMember]
        RX2 = 75,

        [Description(@"SENTRYLINE")]
        [EnumMember]
        GUARD = 77,

        [Description(@"Veritrak")]
        [EnumMember]
        MONIT = 78,
        /// <summary>
        /// From 79 on, members carry EnumMember but no Description, so reading a label through
        /// Description yields nothing for them.
        /// </summary>
        [EnumMember] AKR2R = 79,
        [EnumMember] AKTMP = 80,
        [EnumMember] Arizona = 81,
        [EnumMember] ARNVNP = 82,
        [EnumMember] ARVNVP = 83,
        /// <summary>
        /// AZ (84) and Arizona (81) are different values. So are NY (165) and NewYork (161), NC
        /// (159) and NorthCarolina (163), and WA (20) and Washington (191). Matching by one name
        /// misses the other.
        /// </summary>
        [EnumMember] AZ = 84,
        [EnumMember] CA = 85,
        [EnumMember] CAAlamedaARS = 86,
        [EnumMember] CALCOMP = 87,
        [EnumMember] CO = 88,
        [EnumMember] DC = 89,
        [EnumMember] DE = 90,
        [EnumMember] DL_FLORIDA = 91,
        [EnumMember] Durango = 92,
        [EnumMember] France = 93,
        [EnumMember] GemJur = 94,
        [EnumMember] HI = 95,
        [EnumMember] iAZPP = 96,
        [EnumMember] iCAPP = 97,
        [EnumMember] iCTMA = 98,
        [EnumMember] iCTPP = 99,
        [EnumMember] ID = 100,
        [EnumMember] iDCPP = 101,
        [EnumMember] iFLPP = 102,
        [EnumMember] iGANPP = 103,
        [EnumMember] iGHS = 104,
        [EnumMember] iIAPP = 105,
        [EnumMember] iILPP = 106,
        [EnumMember] iKSPP = 107,
        [EnumMember] iKYPP = 108,
        [EnumMember] IL = 109,
        [EnumMember] iLnD = 110,
        [EnumMember] iMDPP = 111,
        [EnumMember] iMEPP = 112,
        [EnumMember] iMICHPP = 113,
        [EnumMember] iMNMP = 114,
        [EnumMember] iMNPP = 115,
        [EnumMember] iMOPP = 116,
        [EnumMember] IN = 117,
        [EnumMember] iNCPP = 118,
        [EnumMember] iNDPP = 119,
        [EnumMember] iNJPP = 120,
        [EnumMember] iNSPP = 121,
        [EnumMember] iNVPP = 122,
        [EnumMember] iNYPP = 123,
        [EnumMember] ioFLPP = 124,
        [EnumMember] ioGANPP = 125,
        [EnumMember] ioGHS = 126,
        [EnumMember] iOH = 127,
        [EnumMember] ioILPP = 128,
        [EnumMember] ioILS = 129,
        [EnumMember] ioINPP = 130,
        [EnumMember] iOKPP = 131,
        [EnumMember] ioMNMP = 132,
        [EnumMember] ioNCPP = 133,
        [EnumMember] iORPP = 134,
        [EnumMember] ioSCPP = 135,
        [EnumMember] ioSDPP = 136,
        [EnumMember] ioVAPP = 137,
        [EnumMember] iPLUSPP = 138,
        [EnumMember] iPNCPP = 139,
        [EnumMember] iRI = 140,
        [EnumMember] iSFWM = 141,
        [EnumMember] iTNPP = 142,
        [EnumMember] iTXPP = 143,
        [EnumMember] iUsSoc = 144,
        [EnumMember] iVAPP = 145,
        [EnumMember] iVAZEN = 146,
        [EnumMember] iWCPP = 147,
        [EnumMember] iWYPP = 148,
        [EnumMember] JI1 = 149,
        [EnumMember] LION_IN_TX2_TX_CV = 150,
        [EnumMember] LS = 151,
        [EnumMember] MD = 152,
        [EnumMember] ME = 153,
        [EnumMember] MI = 154,
        [EnumMember] MIOLNM = 155,
        [EnumMember] MO = 156,
        [EnumMember] MRS5 = 157,
        [EnumMember] MT = 158,
        [EnumMember] NC = 159,
        [EnumMember] ND = 160,
        [EnumMember] NewYork = 161,
        [EnumMember] NJ = 162,
        [EnumMember] NorthCarolina = 163,
        [EnumMember] NV = 164,
        [EnumMember] NY = 165,
        [EnumMember] NYCOMP = 166,
        [EnumMember] OH = 167,
        [EnumMember] OHAMP = 168,
        [EnumMember] OHENFR = 169,
        [EnumMember] OHOLD = 170,
        [EnumMember] OHOLNM = 171,
        [EnumMember] OHONP = 172,
        [EnumMember] OK = 173,
        [EnumMember] PA = 174,
        [EnumMember] PALCOMP = 175,
        [EnumMember] PAOLD = 176,
        [EnumMember] PatriotNE = 177,
        [EnumMember] PatriotPA = 178,
        [EnumMember] PaymentByCheck = 179,
        [EnumMember] RI = 180,
        [EnumMember] SC = 181,
        [EnumMember] Susquehanna = 182,
        [EnumMember] TN = 183,
        [EnumMember] Tucson = 184,
        [EnumMember] TX = 185,
        [EnumMember] TXAMP = 186,
        [EnumMember] TXTMP = 187,
        /// <summary>
        /// Undefined is 188, not 0. An unset field reads as NONE.
        /// </summary>
        [EnumMember] Undefined = 188,
        [EnumMember] VA = 189,
        [EnumMember] VT = 190,
        [EnumMember] Washington = 191,
        [EnumMember] WashingtonCommercial = 192,
        [EnumMember] WI = 193,
        [EnumMember] WV = 194,
        [EnumMember] WY = 195,
    }    

    public enum OntarioReportStatusID
    {
        /// <summary>
        /// AllReports is -1, so it cannot collide with NotSent (1) through ReadyToSend (4). 0 has
        /// no member.
        /// </summary>
        [Description(@"View All Reports")]
        AllReports = -1,
        NotSent = 1,
        Sent,
        NotReportable,
        ReadyToSend
    }

    public enum OntarioEventTypes
    {
        /// <summary>
        /// Counting from 1 makes Enrollment 3, FinalAppointment 4, Install 5, Tamper 9 and
        /// Uninstall 11.
        /// </summary>
        BracFail = 1,
        BracFourHourFail,
        Enrollment,
        FinalAppointment,
        Install,
        RetestFailed,
        RetestSkipped,
        Revoke,
        Tamper,
        Unenrollment,
        Uninstall
    }

    [Serializable]
    [DataContract]
    public enum GARNORENApplicationID
    {
        /// <summary>
        /// The Description gives a display name that differs from the member name.
        /// </summary>
        [Description(@"PlusWeb")]
        Plus = 1,
        PlusM = 2,
        M9 = 3,
        MIMS = 4,
        GARNORENApp = 5,
        /// <summary>
        /// PlusClient is 6 and PlusM is 2 here, while ProgramSource gives them 1 and 3. The two
        /// enums cannot be converted into each other by number.
        /// </summary>
        PlusClient = 6,
        PAM = 7,
    }

    [Serializable]
    [DataContract]
    public enum ManufacturerID
    {
        [Description(@"Morrisville, NC")]
        MorrisvilleNC = 1,
        /// <summary>
        /// CreationWI is 2 and BlueAshOH is 3.
        /// </summary>
        [Description(@"Creation, WI")]
        CreationWI,
        [Description(@"Blue Ash, OH")]
        BlueAshOH,
    }

    [Serializable]
    [DataContract]
    public enum ModelID
    {
        /// <summary>
        /// Only 1 has a name, so the default 0 matches no model.
        /// </summary>
        CydeZo_250 = 1,
    }

    [Serializable]
    [DataContract]
    public enum ReportingAgencyID
    {
        /// <summary>
        /// Implicit numbering from FL = 1 makes WA 16, ON 17, TN 18, VA 19, NE 20 and LA 21, and
        /// inserting a member shifts every later value. The numbers do not match JurisdictionID
        /// beyond FL; MN is 13 here but 51 there.
        /// </summary>
        FL = 1,
        MD,
        SC,
        MO,
        CO,
        NM,
        IL,
        WI,
        NY,
        AZ,
        MA,
        RI,
        MN,
        MI,
        CT,
        WA,
        
        [Description(@"Ontario")]
        ON,
        TN,
        VA,
        
        [Description(@"Nebraska")]
        NE,
        LA
    }

    [Serializable]
    [DataContract]
    public enum EncryptionAlgorithmID
    {
        /// <summary>
        /// The default 0 has no member, so an unset field does not read as AES_256.
        /// </summary>
        AES_256 = 1
    }

    public enum OptionOnOffFailID
    {
        /// <summary>
        /// Off is 0, the default. On is 1, Fail 2, ServiceLockout 3 and AllLockout 4.
        /// </summary>
        Off = 0,
        On,
        Fail,
        [Description(@"Service Lockout")]
        ServiceLockout,
        [Description(@"All Lockout")]
        AllLockout
    }

    public enum ProgramSource
    {
        PlusClient = 1,
        WebService,
        PlusM,
        /// <summary>
        /// Service = 4 restates the value that would follow PlusM (3) implicitly.
        /// </summary>
        Service = 4,
    }

    [Serializable]
    [DataContract]
    public enum MailInstallStatusID
    {
        /// <summary>
        /// Removed is 5; SendMail is set apart at 6 so a stored status tells the two apart.
        /// </summary>
        Planned = 1,
        /// <summary>
        /// SendMailConfirm is 2, Installed 3 and Canceled 4. The explicit SendMail = 6 and Removed
        /// = 5 make the listed order non-numeric.
        /// </summary>
        SendMailConfirm,
        Installed,
        Canceled,
        SendMail = 6,
        Removed = 5
    }    

    public enum ReportStatusID
    {
        /// <summary>
        /// All (0) is a selector for filtering, not a status. There is no member for 5.
        /// </summary>
        All = 0,
        Pending = 1,
        Approved = 2,
        Sent = 3,
        Exception = 4,
        Hidden = 6,
        Closed = 7,
        Deleted = 8,
        Error = 9,
        Waiting = 10,
    }

    [Serializable]
    [DataContract]
    public enum ReportTypeID
    {
        Rpt = 1,
        Doc,
        XtraReports,
        SprocToCsv,
        SSRS,
        /// <summary>
        /// Installation is an alias of Doc (2). XtraReports is 3, SprocToCsv 4 and SSRS 5.
        /// </summary>
        Installation = Doc,
    }    

    public enum MIEventTypeID
    {
        /// <summary>
        /// Counting from 1 makes Lockout 6, ThirdLockout 7, StartupFailAnnual 8 and
        /// UnauthorizedRemoval 9.
        /// </summary>
        Tamper = 1,
        RetestFail,
        RetestRefuse,
        ThreeStartupFails,
        HighBrac,
        Lockout,
        ThirdLockout,
        StartupFailAnnual,
        UnauthorizedRemoval
    }

    public enum MNReportTypeID
    {
        /// <summary>
        /// JUNK takes 0, so the real types count from Install at 1 up to MissedAppointment at 12.
        /// </summary>
        JUNK = 0,
        Install,
        Tamper,
        NoRollRetest,
        NotEnoughTests,
        Lockout,
        FailConfirmation,
        FailNoRetest,
        Removed,
        CleanLog,
        FailRolling,
        DeviceRelocate,
        MissedAppointment
    }

    [Serializable]
    [DataContract]
    public enum ServicePaymentID
    {
        [EnumMember]
        InstallerPaid = 1,
        [EnumMember]
        TechnicianPaid = 2,
        [EnumMember]
        InstallationFee = 3,
        [EnumMember]
        ServiceCalls = 4,
        [EnumMember]
        RemovalFee = 5,
        [EnumMember]
        Indigent = 6,
        /// <summary>
        /// There is no member for 8.
        /// </summary>
        [EnumMember]
        ApproxMiles = 7,
        [EnumMember]
        AmountDue = 9,
        [EnumMember]
        AmountPaid = 10,
        [EnumMember]
        MailFee = 11,
        /// <summary>
        /// From Agency (12) to Vendor (22) the values run without gaps. Every member of this enum
        /// carries EnumMember, so every value belongs to the data contract.
        /// </summary>
        [EnumMember] Agency = 12,
        [EnumMember] AllowanceBilling = 13,
        [EnumMember] BillingPayment = 14,
        [EnumMember] Client = 15,
        [EnumMember] County = 16,
        [EnumMember] InstallationBillingCash = 17,
        [EnumMember] LeaseBillingPayment = 18,
        [EnumMember] Lessee = 19,
        [EnumMember] ModuleTestBilling = 20,
        [EnumMember] TamperServiceCash = 21,
        [EnumMember] Vendor = 22,
    }

    public enum MMUReferenceImageUploadResult
    {
        /// <summary>
        /// Negative values are errors and 0 is success, so any value below 0 means a failure.
        /// </summary>
        ERROR_MULTIPLE_FACES = -4,
        ERROR_COULDNT_TRANSFER = -3,
        ERROR_NO_FACES = -2,
        ERROR_BAD_IMAGE = -1,
        FACE_VERIFIED_OK = 0,
        /// <summary>
        /// Positive values are not all success. IncorrectFormat 1, JurisdictionDisabled 2 and
        /// PhotoTooLarge 3 sit beside Success 4, so a test of value &gt;= 0 also accepts them.
        /// FACE_VERIFIED_OK (0) and Success (4) are two distinct values.
        /// </summary>
        IncorrectFormat = 1,
        JurisdictionDisabled = 2,
        PhotoTooLarge = 3,
        Success = 4,
    }

    
    public enum OntarioClientStatusType
    {
        /// <summary>
        /// Enrolled is 1 through FinalAppointment at 5. These numbers differ from
        /// OntarioEventTypes, where Enrollment is 3 and FinalAppointment 4.
        /// </summary>
        Enrolled = 1,
        Unenrolled,
        Installed,
        Uninstalled,
        FinalAppointment
    }


    [Serializable]
    [DataContract]
    public enum TransmissionAttemptReasonTypeID
    {
        /// <summary>
        /// ExceptionThrown is 2, NoDataReceived 3 and UnsuccessfulStatus 4. Each member carries
        /// EnumMember.
        /// </summary>
        [EnumMember]
        ErrorResponseReceived = 1,
        [EnumMember]
        ExceptionThrown,
        [EnumMember]
        NoDataReceived,
        [EnumMember]
        UnsuccessfulStatus
    }

    [Serializable]
    [DataContract]
    public enum FileExtensionID
    {
        /// <summary>
        /// The names are the extension text in mixed case: DAT is upper case while the others are
        /// lower, so ToString on 5 gives "DAT".
        /// </summary>
        bin = 1,
        xml = 2,
        pdf = 3,
        txt = 4,
        DAT = 5
    }

    [Serializable]
    [DataContract]
    public enum TransmissionStatusID
    {
        /// <summary>
        /// Implicit numbering runs from 1 to 11, ending at Failed. Reordering the members changes
        /// their stored values.
        /// </summary>
        Sent = 1,
        Attempted,
        OneAttemptComplete,
        NoResponse,
        TimedOut,
        Completed,
        CompletedExceptions,
        CompletedNoAttempts,
        /// <summary>
        /// Owned is 9 and OwnershipReleased 10, just before Failed at 11.
        /// </summary>
        Owned,
        OwnershipReleased,
        Failed
    }
}
