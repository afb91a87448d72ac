/*
 * Serializable real-time event reported by a unit: its serial, time, description and value, plus
 * an optional photo, GPS position, signal and satellite figures, and the result of an ID match.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class MMURealTimeEventDO
    {
        public long MMURealTimeEventID { get; set; }
        public long ClientID { get; set; }
        public string SerialNumber { get; set; }
        public DateTime EventDT { get; set; }
        public string EventDescription { get; set; }
        public string EventValue { get; set; }
        public string PhotoFileName { get; set; }
        /// <summary>
        /// Latitude and longitude are non-nullable decimals, so an event stored with no position
        /// holds 0 unless set, and 0 is also a valid coordinate.
        /// </summary>
        public decimal GPSLatitude { get; set; }
        public decimal GPSLongitude { get; set; }
        public int SignalStrength { get; set; }
        public int UnitState { get; set; }
        public bool StatusUpdate { get; set; }
        public int SatellitesInView { get; set; }
        public string EstimatedLocation { get; set; }
        public DateTime AddDT { get; set; }
        public int EventLogCodeID { get; set; }
        /// <summary>
        /// Both match fields are nullable, so null in both means no score and no match result is
        /// held.
        /// </summary>
        public int? IDMatchScore { get; set; }
        public bool? PositiveIDMatch { get; set; }
    }

    public class MMURealTimeEvent : MMURealTimeEventDO
    {
    }
}
