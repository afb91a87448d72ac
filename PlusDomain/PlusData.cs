using System.Linq;

namespace PlusDomain
{
    /// <summary>
    /// Shared constants and fixed code lists; the values must match the codes stored in the
    /// database, so changing one changes every filter that uses it.
    /// </summary>
    public static class PlusData
    {
        /// <summary>
        /// Represents the PLUSADMIN group.  Only those in the PLUSADMIN group can add, edit, or delete users.
        /// </summary>
        public const string s_PlusAdmin = "plusadmin";

        // k_sLogPhotoClient is the base file name for photos when photo from Snap is uploaded to CyriNex webservice.
        public const string k_sLogPhotoClient = "ClientID.bmp";           // client photos on the cyriNex network are stored as bitmaps.
        /// <summary>
        /// Appended to a client id to build a photo file name, in the same bitmap format as
        /// k_sLogPhotoClient.
        /// </summary>
        public const string k_Bmp = ".bmp";
        /// <summary>
        /// Service interval in minutes, so 4 intervals make one hour.
        /// </summary>
        public const int k_Service_Interval_Minutes = 15;

        // The list of credit payments that require credit card information be collected.
        public static int[] PaymentTypesCreditCard { get { return new int[] { 14, 5, 8, 21, 4, 9, 7 }; } }
        // The list of valid report types we want to allow normal users to view.  1=Any, 2=Pass, 7=Pass-Auto, 8=Failure
        public static int[] DefaultReportingTypes { get { return new int[] { 1, 2, 7, 8 }; } }
        // Event types involving the turning on of the vehicle.
        public static int[] EngineOnEvents { get { return new int[] { 28, 23, 21 }; } }
        // Event types involving the turning off of the vehicle.
        public static int[] EngineOffEvents { get { return new int[] { 29, 22, 20 }; } }
        // Event types involving the turning on or off of the vehicle.
        public static int[] EngineOnOffEvents { get { return new int[] { 28, 23, 21, 29, 22, 20 }; } }
        /// <summary>
        /// Each array property builds a new array on every read, so a caller that sorts or edits
        /// its copy cannot change the shared list.
        /// </summary>
        public static int[] RetestFailEvents { get { return new int[] { 16, 55, 60, 110, 111, 289, 345, 413, 415 }; } }
        /// <summary>
        /// Only membership matters for these lists; Contains is used on them, so order and
        /// duplicates have no effect.
        /// </summary>
        public static int[] BlowEvents { get { return new int[] { 1000, 1007, 1008, 1010 }; } }
        public static int[] CalEvents { get { return new int[] { 1005, 1006, 1004 }; } }
        public static int[] LockoutEvents { get { return new int[] { 24, 57, 58, 113, 114 }; } }
        public static int[] OverrideEvents { get { return new int[] { 19, 119, 120 }; } }
        public static int[] StartViolations { get { return new int[] { 17, 107, 108, 414, 416 }; } }
        /// <summary>
        /// The 10 and 15 here are the same numbers as codes in other lists but belong to a
        /// different code set, so they must not be compared across lists.
        /// </summary>
        public static int[] SampleHeads { get { return new int[] { 1, 2, 7, 10, 15, 17, 20, 49, 46, 59 }; } }
        /// <summary>UTM UnitTypes displayed in Aq. Find Tech menu</summary>
        public static int[] RealTimeUnitTypes { get { return new int[] { 7, 17, 30, 41, 48, 49, 51, 54, 55, 59 }; } }
        /// <summary>ServiceTypes that are used to evaluate client.InstallDT</summary>
        public static int[] RemovalServices { get { return new int[] { 52, 6 }; } }
        /// <summary>ServiceTypes that are used to evaluate client.InstallDT</summary>       
        public static int[] InstallServices { get { return new int[] { 1, 13 }; } }
        /// <summary>EventLog filter for ScheduleBuilder - installs</summary>
        public static int[] EventLogServiceInstalls { get { return new int[] { 0, 5, 11, 7 }; } }
        /// <summary>EventLog filter for ScheduleBuilder - de-installs</summary>
        public static int[] EventLogServiceDeinstalls { get { return new int[] { 2, 3, 6 }; } }
        /// <summary> ScheduleBuilder - returns true if a wireless-off time will be calculated for a service type and serial number</summary>
        public static int[] EventLogServiceToService { get { return new int[] { 1, 3, 52, 199, 20, 8, 999, 127, 58, 0, 69, 13, 144 }; } }
        /// <summary>
        /// Compared against the start of a serial number; serials are two-letter prefixes like
        /// these, and the case must match as written.
        /// </summary>
        public static string[] WirelessSerialPrefixes { get { return new string[] {"LW", "WR" }; } }
        }
}
