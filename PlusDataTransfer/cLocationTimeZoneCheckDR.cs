using System;

namespace PlusDataTransfer
{
    /// <summary>
    /// The location's local time and UTC offset as the back end works them out, to check the
    /// client's clock against.
    /// </summary>
    [Serializable]
    public class cLocationTimeZoneCheckDR
    {
        public DateTime LocalTime { get; set; }
        public int LocationHourOffset { get; set; }
        public int LocationMinuteOffset { get; set; }

        /// <summary>True when this machine's time zone has the location's base UTC offset.</summary>
        public bool IsValid()
        {
            return TimeZoneInfo.Local.BaseUtcOffset == new TimeSpan(LocationHourOffset, LocationMinuteOffset, 0);
        }
    }
}
