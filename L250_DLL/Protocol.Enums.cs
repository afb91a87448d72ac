using System;
using System.Linq;

namespace L250_DLL
{
    /// <summary>
    /// Shared protocol constants for handsets, relays, cameras and speed-limiter units. Every enum
    /// value here travels on the wire or in stored settings, so the numbers must not change and new
    /// members go at the end.
    /// </summary>
    public partial class Protocol
    {
        // Identifiers for the first two bytes of every packet.  aka magic numbers
        public enum MagicNumber : uint
        {
            /// <summary>
            /// The names are not unique by value: the camera engineering and camera options entries
            /// share one value, and the camera status and cell app status entries share another.
            /// Casting such a number back to this enum gives whichever name the runtime picks, so
            /// compare values rather than names.
            /// </summary>
            PRO_MAGIC_NUMBER_HANDSET_STATUS          = 0x49223983,
            PRO_MAGIC_NUMBER_HANDSET_OPTIONS        = 0x413443AD,
            PRO_MAGIC_NUMBER_COMMAND                = 0x45341234,
            PRO_MAGIC_NUMBER_HANDSET_ENGINEERING    = 0x01DEBEEF,
            PRO_MAGIC_NUMBER_EVT_LOG_MASTER         = 0x23324902,
            PRO_MAGIC_NUMBER_CALIBRATION            = 0x17760704,
            PRO_MAGIC_NUMBER_RELAY_STATUS           = 0x409043FF,
            PRO_MAGIC_NUMBER_EVT_LOG_DATA           = 0x4459A450,
            PRO_MAGIC_NUMBER_FACTORY                = 0xAB349453,
            PRO_MAGIC_NUMBER_USER                   = 0x34590345,
            PRO_MAGIC_NUMBER_SERVICE_PROVIDER       = 0x00666655,
            PRO_MAGIC_NUMBER_DATES                  = 0x435945DF,
            PRO_MAGIC_NUMBER_TEMPERATURE_HISTOGRAM  = 0xFFEEDDCC,
            PRO_MAGIC_NUMBER_VOLTAGE_HISTOGRAM      = 0xFEFEFEFE,
            /// <summary>
            /// The spelling of this name is part of the public enum, so renaming it breaks every
            /// caller that uses it.
            /// </summary>
            PRO_MAGIC_NUMBER_HISTORTY_LOG_DATA      = 0xDECAFBAD,
            PRO_MAGIC_NUMBER_BINARY_IMAGE           = 0x45558059,
            PRO_MAGIC_NUMBER_APP_DESCRIPTOR         = 0x458AFF44,
            PRO_MAGIC_NUMBER_CAMERA_ENGINEERING     = 0x11112222,
            PRO_MAGIC_NUMBER_CAMERA_STATUS          = 0x38932294,
            /// <summary>
            /// This is the all-ones value, equal to uint.MaxValue, so it cannot also serve as an
            /// "unset" marker.
            /// </summary>
            PRO_MAGIC_NUMBER_WIRELESS_CAMERA_STATUS = 0xffffffff,
            PRO_MAGIC_NUMBER_DATA_DUMP              = 0xDADADADA,
            PRO_MAGIC_NUMBER_INFO_BLOCK             = 0xDEADCAFE,
            PRO_MAGIC_NUMBER_ANALYSIS_METHOD        = 0xABCD1234,
            PRO_MAGIC_NUMBER_BLOW_BLOCK             = 0xBAD0F00D,
            PRO_MAGIC_NUMBER_SOFTWARE_FLEX_FIELD    = 0xABFBE782,
            PRO_MAGIC_NUMBER_CAMERA_OPTIONS         = 0x11112222,
            PRO_MAGIC_NUMBER_CELL_APP_STATUS        = 0x38932294,
            PRO_MAGIC_NUMBER_VMS_HELLO              = 0xFEEDC0DE,
            PRO_MAGIC_NUMBER_VMS_CONFIG             = 0xB105F00D,
            PRO_MAGIC_NUMBER_VMS_CAL_STATUS         = 0xC00010FF,
            PRO_MAGIC_NUMBER_VMS_INFO_RESP          = 0x0D15EA5E,
            PRO_MAGIC_NUMBER_VMS_UNIT_INFO          = 0xCAFEBEEF,
            PRO_MAGIC_NUMBER_VMS_OVERRIDE_LIMITS    = 0x86FEEF68,
            PRO_MAGIC_NUMBER_VMS_WIRELESS_STATUS    = 0x84FE9B9A,
            PRO_MAGIC_NUMBER_VMS_WIRELESS_EVENT     = 0x6FFA5AEE,
            PRO_MAGIC_NUMBER_VMS_ISAM_CONFIG        = 0xFAE58875,
            PRO_MAGIC_NUMBER_VMS_ISAM_STATUS        = 0xFBB58752,
            PRO_MAGIC_NUMBER_VMS_ISAM_UNIT_INFO     = 0xA55B572C,
            PRO_MAGIC_NUMBER_VMS_ISAM_SERVICE_INFO = 0x3FBBFA34, 
            PRO_MAGIC_NUMBER_VMS_ISAM_SERVER_CONFIG = 0xEE2A98FF,
            PRO_MAGIC_NUMBER_RTU_STATUS             = 0x98554799,
            PRO_MAGIC_NUMBER_RTU_OPTIONS            = 0xAA8F562B

        };
        /// <summary>
        /// Used to execute user commands from TFvPlus.  The third
        /// byte of a packet indicates PacketType.  For example, commands
        /// issued from TFvPlus (hanset code) to handset have byte3 = 3.
        /// Commands coming from a  Camera have byte3 = 0x23
        /// </summary>
        public enum PacketType
        {
            /// <summary>
            /// This marker and the last one bound the valid range. A received type below the first
            /// marker or at or above the last one is outside the defined set.
            /// </summary>
            PRO_FIRST_PKT_TYPE               = 0x02,
            PRO_PKT_TYPE_HANDSET_STATUS      = 0x03,
            PRO_PKT_TYPE_HANDSET_CALIBRATION = 0x04,
            PRO_PKT_TYPE_RELAY_STATUS        = 0x05,
            PRO_PKT_TYPE_FACTORY             = 0x06,
            PRO_PKT_TYPE_HANDSET_OPTIONS     = 0x07,
            PRO_PKT_TYPE_RELAY_OPTION        = 0x08,
            PRO_PKT_TYPE_USER                = 0x09,
            PRO_PKT_TYPE_COMMAND             = 0x0C,
            PRO_PKT_TYPE_COMMAND_2           = 0x0D,
            PRO_PKT_TYPE_EVT_LOG_MASTER      = 0x0E,
            PRO_PKT_TYPE_EVT_LOG_DATA        = 0x0F,
            PRO_PKT_TYPE_HANDSET_ENGINEERING = 0x10,
            PRO_PKT_TYPE_SERVICE_PROVIDER    = 0x11,
            PRO_PKT_TYPE_SLAVE_SPEAK         = 0x12,
            PRO_PKT_TYPE_ONLINE              = 0x13,
            PRO_PKT_TYPE_PING                = 0x14,
            PRO_PKT_TYPE_ECHO                = 0x15,
            PRO_PKT_TYPE_DATES               = 0x16,
            PRO_PKT_TYPE_NEW_EVENT_HS_TO_RELAY        = 0x17,
            PRO_PKT_TYPE_NEW_EVENT_RELAY_TO_HS        = 0x18,
            PRO_PKT_TYPE_BOOT_STATUS         = 0x19,
            PRO_PKT_TYPE_APP_DESCRIPTOR      = 0x1A,
            PRO_PKT_TYPE_REQUEST_BINARY_IMAGE  = 0x1B,
            PRO_PKT_TYPE_BINARY_IMAGE          = 0x1C,
            PRO_PKT_TYPE_BOOTLOADER_COMMAND    = 0x1D,
            PRO_PKT_TYPE_ALC_RESPONSE_PLOT   = 0x1E,
            PRO_PKT_TYPE_CAMERA_COMMAND      = 0x26,
            PRO_PKT_TYPE_WIRELESS_CAMERA_STATUS = 0x2A,
            PRO_PKT_TYPE_WIRELESS_CAMERA_EVENT  = 0x2B,
            PRO_PKT_TYPE_WIRELESS_CAMERA_IMAGE  = 0x2C,
            PRO_PKT_TYPE_HMB_STATUS             = 0x2F,
            PRO_PKT_TYPE_CAMERA_DEVICE_OPTIONS = 0x33,
            PRO_PKT_TYPE_NEW_EVENT  = 0x36,
            PRO_PKT_TYPE_TF_RELAY_CMD  = 0x38,
            PRO_PKT_TYPE_TF_FC200_CMD  = 0x39,
            PRO_PKT_TYPE_RELAY_TEST_STATUS = 0x3A,
            PRO_PKT_TYPE_TEMPERATURE_HISTOGRAM = 0x3C,
            PRO_PKT_TYPE_UPDATE_TEMP_HISTOGRAM = 0x3D,
            PRO_PKT_TYPE_VOLTAGE_HISTOGRAM = 0x3E,
            PRO_PKT_TYPE_UPDATE_VOLTAGE_HISTOGRAM = 0x3F,
            PRO_PKT_TYPE_HISTORY_LOG = 0x40,
            PRO_PKT_TYPE_CAMERA_250_STATUS = 0x41,
            PRO_PKT_TYPE_NEW_EVENT_CAMERA_TO_HS = 0x42,
            PRO_PKT_TYPE_NEW_EVENT_RELAY_TO_CAMERA = 0x43,
            PRO_PKT_TYPE_NEW_EVENT_CAMERA_TO_RELAY = 0x44,
            PRO_PKT_TYPE_NEW_EVENT_HS_TO_CAMERA = 0x45,
            PRO_PKT_TYPE_READ_IMAGE_DATA     = 0x46,
            PRO_PKT_TYPE_DOWNLOAD_IMAGES     = 0x47,
            PRO_PKT_TYPE_BLOW                = 0x48,
            PRO_PKT_TYPE_FC_ANALYSIS         = 0x49,
            PRO_PKT_TYPE_INFO                = 0x4A,
            PRO_PKT_TYPE_SOFTWARE_FLEX_FIELD = 0x4B,
            PRO_PKT_TYPE_HUM_DATA_DOWNLOAD =   0x4C,
            PRO_PKT_TYPE_MMU_STATUS        = 0x4D,
            PRO_PKT_TYPE_MMU_OPTIONS       = 0x4E,
            PRO_PKT_TYPE_CELL_APP_STATUS   = 0x4F,
            PRO_PKT_TYPE_WAVE_TRANSFER     = 0x50,
            PRO_PKT_TYPE_PAMV3_CELL_AT     = 0x51,
            PRO_PKT_TYPE_PAMV3_SAMPLER_STATUS = 0x52,
            PRO_PKT_TYPE_PAMV3_OPTIONS = 0x53,
            PRO_PKT_TYPE_VMS_HELLO = 0x54,
            PRO_PKT_TYPE_VMS_CONFIG = 0x55,
            PRO_PKT_TYPE_VMS_OVERRIDE_LIMITS = 0x56,
            PRO_PKT_TYPE_VMS_CALIBRATION_STATUS = 0x57,
            PRO_PKT_TYPE_VMS_STATUS = 0x58,
            PRO_PKT_TYPE_VMS_UNIT_INFO = 0x59,
            PRO_PKT_TYPE_VMS_WIRELESS_STATUS = 0x5a,
            PRO_PKT_TYPE_VMS_WIRELESS_EVENT = 0x5b,
            PRO_PKT_TYPE_VMS_ISAM_STATUS = 0x5c,
            PRO_PKT_TYPE_VMS_ISAM_CONFIG = 0x5d,
            PRO_PKT_TYPE_VMS_ISAM_UNIT_INFO = 0x5e,
            PRO_PKT_TYPE_RTU_STATUS = 0x5f,
            PRO_PKT_TYPE_RTU_OPTIONS = 0x60,
            PRO_PKT_TYPE_I2C_PASSTHROUGH = 0x61,
            /// <summary>
            /// Both this entry and the service info entry further down exist; keep this one for
            /// older peers and send the later one otherwise.
            /// </summary>
            PRO_PKT_TYPE_VMS_ISAM_SERVICE_INFO_LEGACY = 0x62, // only used by views from tf+ to vms v01.06.00 to 20.08.02
            PRO_PKT_TYPE_VMS_ISAM_SERVER_CONFIG = 0x63,
            PRO_PKT_TYPE_CAM_IMG_STREAM_HEADER = 0x64,
            PRO_PKT_TYPE_CAM_IMG_DATA_HEADER = 0x65,
            PRO_PKT_TYPE_VMS_ISAM_SERVICE_INFO = 0x66, // preferred VMS_ISAM_SERVICE_INFO
            /// <summary>
            /// Boundary marker, not a real packet type; it must stay one past the highest real
            /// type, so move it up whenever a new type is added.
            /// </summary>
            PRO_LAST_PKT_TYPE                = 0x67,

        };

        public enum RunMethod
        {
            VOLT,
            TACH,
            ALT,
            VOLT_RISE
        };


        public enum HumMethod
        {
            DISCONTINUOUS,
            CONTINUOUS,
            OFF,
            STARTUP_ONLY,
        };

        /// <summary>
        /// Which tune the user wants played.  Most often used with the PRO_COMMAND_SOUND command.
        /// </summary>
        public enum HandsetTunes
        {
            TUNE_SOUND_OF_SILENCE,      /* stop playing tunes                  */
            TUNE_POWER_ON,              /* Welcome tune                        */
            TUNE_SPEAKER_TICK,          /* Used to calibrate speaker volume    */
            TUNE_READY,                 /* Ready to test                       */
            TUNE_BLOWING_HUM,           /* While taking sample (With hum)      */
            TUNE_BLOWING_NO_HUM,        /* While taking sample (No hum)        */
            TUNE_STOP_BLOWING,          /* Ending the sample                   */
            TUNE_ABORT,                 /* Test aborted                        */
            TUNE_PASS,                  /* Test passed                         */
            TUNE_WARN,                  /* Test warrants user caution          */
            TUNE_FAIL,                  /* Test failed                         */
            TUNE_HIGH_BAC,              /* Test failed with a ridiculous level */
            TUNE_CAL,                   /* Show unit expires soon              */
            TUNE_READY_CAL_BLOW,        /* Ready to enter the starting breath  */
            TUNE_BYPASS,                /* Show unit expires soon              */
            TUNE_SERVICE,               /* Show unit expires soon              */
            TUNE_SERVICE_DONE,
            TUNE_WARN_SANCTION,         /* User may be sanctioned if they      */
                                        /* fail any more tests                 */
            TUNE_WARN_HS_DISC,          /* User has BAC's over the limit.      */
                                        /* The handset may Disc.  */
            TUNE_VIOLATION_RECORDED,    /* The handset has been disabled due   */
                                        /* to the past violation.              */
            TUNE_BLAP,                  /* The alcohol sensor is bad           */
            TUNE_BLAP_REPEAT,           /* The alcohol sensor is still bad on  */
                                        /* a subsequent test                   */
            TUNE_ATTENTION,             /* CAN error etc.                      */
            TUNE_SERIAL_MISMATCH,       /* On wireless model                   */
            TUNE_TEST_TONE,             /* Small tone set for tw2/DG           */
            /// <summary>
            /// Count marker equal to the number of real tunes, not a playable tune; keep it last.
            /// </summary>
            TUNE_MAX_NUMBER_TUNES,

        };


        /// <summary>
        /// Status of the handset passing along to the relay.
        /// </summary>
        public enum HandsetClst
        {
            LITHIUM_BATT,
            REAL_TIME_CLK,
            FC_GAIN,
            BREATH_TEMP,
            FUEL_CELL_TEMP,
            SOLENOID,
            FC_HEAT,
            OLED_DISPLAY,
            FLASH_MEMORY,
            BREATH_PRESS,
            KEYPAD,
            KEYPAD_LEDS,
            SPEAKER,
            VOLT_DIV,
            BREATH_PRESSURE_PART,
            BREATH_PRESSURE_TEMP,
            AMBIENT_PRESSURE_PART,
            AMBIENT_PRESSURE_TEMP,
            HUM_DETECT,
            FLUTTER_PUMP,
            FC_IMPEDANCE,
            BELLOWS_LEAK,
            VERIFY_WELCOME_SCREEN,
        };


        /// <summary>
        /// possible values for the state of the comm protocol.
        /// </summary>
        public enum ProtocolState
        {
            PRO_EXPECTING_STX,
            PRO_EXPECTING_MAGIC_NUMBER_C6,
            PRO_EXPECTING_MAGIC_NUMBER_13,
            PRO_EXPECTING_PACKET_TYPE,
            PRO_EXPECTING_SRC_DEVICE_TYPE,
            PRO_EXPECTING_SRC_ADDR,
            PRO_EXPECTING_DEST_DEVICE_TYPE,
            PRO_EXPECTING_DEST_ADDR,
            PRO_EXPECTING_PACKET_NUMBER,
            PRO_EXPECTING_FIRMWARE_VERSION,
            PRO_EXPECTING_MORE_PACKETS,
            PRO_EXPECTING_BLOCK_LENGTH,
            PRO_EXPECTING_BLOCK,
            PRO_EXPECTING_CRC,
            PRO_EXPECTING_ETX,
            /// <summary>
            /// Count marker, not a real state; keep it last.
            /// </summary>
            PRO_EXPECTING_MAX_ENUM,
        };

        /// <summary>
        /// Flag the user can set that chooses whether the users unit is a strict 12h am/pm
        /// or military 24h format.
        /// </summary>
        public enum TimeFormat
        {
            AM_PM,
            MILITARY
        };

        /// <summary>
        /// Each language that the alcohol report and printer receipt can be in.
        /// </summary>
        public enum LanguageSetting
        {
            ENGLISH,
            SPANISH,
            FRENCH,
            SWEDISH,
            PORTUGUESE,
            GERMAN,
            FINNISH,
            DUTCH,
            FRENCHCAN,
            ITALIAN,
            NORWEGIAN
        };

        /// <summary>
        /// An option the user can choose that causes the handset to override the normal
        /// power management to always output power if power is connected.
        /// </summary>
        public enum PowerManagementSetting
        {
            OFF,
            ON,
            LEVEL2,
            LEVEL3
        };


        /// <summary>
        /// What PAM model is this device.
        /// </summary>
        public enum SystemType
        {
            NO_CAMERA = 0,
            CAMERA    = 1,
            WIRELESS_CAMERA = 2,
            PAM_V2 = 3,
            VMS = 4,
            RTU_ONLY = 5,
            CAMERA_AND_RTU = 6,
        };

        /// <summary>
        /// An option the user can choose that causes the test expiration
        /// recalibration and validation settings to be overriden.
        /// </summary>
        public enum OverrideSetting
        {
            DISABLED,
            OVERRIDE_ONLY,
            BYPASS_ONLY,
            BOTH_ENABLED,
        };


        /// <summary>
        /// An when the HMI Trip or Day Override happens.
        /// </summary>
        public enum HmiOverrideType
        {
            HMI_OVERRIDE_TRIP, // Trip - SDC
            HMI_OVERRIDE_DAYS, // Days - HVLC
        };
        /// <summary>
        /// Declared as byte so it occupies one byte in a packet; values above 255 cannot be added.
        /// </summary>
        public enum VmsCalStatus : byte
        {
            NOT_CALIBRATED,
            CALIBRATED,                 // calibrated but not yet verified.
            CALIBRATED_AND_VERIFIED,
            CALIBRATING_BRAKE,
            CALIBRATING_PEDAL,
            VERIFYING_IDLE_SPEED,
            VERIFYING_PDEAL_GOVERNING,
            VERIFYING_PEDAL_NO_GOVERNING,
            VERIFYING_SKIP,
        };

        /// <summary>
        /// Vms calibration calibration step
        /// </summary>
        public enum VmsCalibrationStep 
        {
            NOT_ACTIVE,
            CAL_BRAKE_PEDAL,
            CAL_ACCEL_PEDAL,
            VALIDATE_IDLE_RPM,
            VALIDATE_PEDAL_GOVERNING,
            VALIDATE_NO_PEDAL_GOVERNING,
            SKIP_VALIDATION,
            /// <summary>
            /// Marks the end of the step sequence rather than a real calibration step.
            /// </summary>
            END,
        };
        public enum VmsVehicleCommProtocol
        {
            COM_PROTOCOL_NONE,
            COM_PROTOCOL_ANALOG,
            COM_PROTOCOL_15765,
            COM_PROTOCOL_J1939,
            COM_PROTOCOL_9141,
            COM_PROTOCOL_14230,
            COM_PROTOCOL_J1850,
            COM_PROTOCOL_DISPLAY,
            COM_PROTOCOL_T8S,
            COM_PROTOCOL_J1939_TACH,
            COM_PROTOCOL_ABS,
            COM_PROTOCOL_UDS,
            COM_PROTOCOL_JIPACE,
            COM_PROTOCOL_BMWIX3,
            COM_PROTOCOL_KIAEV6,
            COM_PROTOCOL_MERCEDESEVITO,
            COM_PROTOCOL_AIRMAX,
            COM_PROTOCOL_NISSANENV200,
            COM_PROTOCOL_POLESTAR2,	
            COM_PROTOCOL_TESLA,            
            COM_PROTOCOL_ABS2,
            /// <summary>
            /// The order is the protocol index exchanged with the unit, so append new protocols at
            /// the end rather than sorting.
            /// </summary>
            COM_PROTOCOL_27145
        };

        public enum VmsInstallCommand
        {
            CANCEL_ACTIVE_COMMANDS,
            FULL_GOVERNING,
            CRUISE_DISENGAGE,
            ISA_MODE,
            CLEAR_GOVERNING_DATA,
            CLEAR_OVERRIDE_LOG,
        };
        public enum VmsSpeedUnits : byte 
        { 
            KPH = 0, 
            MPH = 1, 
        };
        public enum VmsDistanceUnits : byte 
        { 
            METERS = 0, 
            FEET = 1, 
        };
        public enum VmsDisplayStyle : byte 
        { 
            USA = 0, 
            EU = 1, 
        };
        /// <summary>
        /// Numbering starts at 1, so a zero byte does not match any device and reads as unset.
        /// </summary>
        public enum VmsDeviceId : byte
        {
            VMSM = 1,
            VMSM_SA_DISP,
            PLUS_SW,
            SW_DEBUG,
            PTE,
            HW_DEBUG,
            VMSM_HMI,
            DEBUG_LCD_HMI,
            PLUS_SW_2,
        };
        public enum VmsVehicleClass : byte 
        {
            UNUSED,
            CAR_VAN,
            CAR_VAN_TOWING,
            BUS_SMALL,
            BUS_LARGE,
            GOODS_LESS_7_5_TONS,
            GOODS_GREATER_7_5_TONS_ENGLAND_WALES,
            GOODS_GREATER_7_5_TONS_SCOTLAND,
        };
        public enum VmsInputSwitch2Function :byte 
        {
            DISABLED,
            HW_OVERRIDE,
        };
        public enum VmsInputSwitch1Function : byte 
        {
            DISABLED,
            UNLIMITED_OVERRIDE,   // 30 day override for max speed
            SPEED_HOLD,           // keeps current max speed.
            SECONDARY_SPEED_LIMIT,// use different speed limit settings.
            OVERRIDE_TO_SECONDARY_SPEED,
        };
        public enum VmsInputSwitchPolarity : byte 
        {
            ACTIVE_LOW,
            ACTIVE_HIGH,
        };
        /// <summary>
        /// Marked as a set of bit flags. The two single-bit modes combined give 0x03, which is the
        /// same value as the bad mode, so a value holding both bits reads as bad.
        /// </summary>
        [Flags]
        public enum VmsCanMode
        {
            MODE_UNKOWN     = 0x00,
            MODE_11_BIT     = 0x01,
            MODE_29_BIT     = 0x02,
            MODE_BAD        = 0x03,
        };
        public enum VmsCanBaudRate
        {
            BAUD_250,
            BAUD_500
        };
        public enum IsaDeploymentTier 
        {
            ISA_PRODUCTION,
            ISA_TEST,
            ISA_DEV,
        };
        public enum IsamServerTargetConfig : byte
        {
            TRIP_SERVER,
            MAP_SERVER,
            CONFIG_SERVER,
            LS_MQTT_SERVER_BROKER,
        };
        public enum InvalidSpeedLimitMode : byte
        {
            INVALID_SPEED_LIMIT_USE_SPEED_LOSS,
            INVALID_SPEED_LIMIT_USE_LAST_GOOD,
            INVALID_SPEED_LIMIT_USE_MAX_SPEED
        }
    }
}
