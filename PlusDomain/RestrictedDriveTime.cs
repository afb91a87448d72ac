/*
 * Declares per-client drive time settings keyed by ClientID. It holds Immobile and Restrict flags
 * and two sets of seven day flags, suffixed A and B. Each set has three start and end time pairs,
 * numbered 1 to 3. Every field but ClientID is nullable, so a missing value is null rather than
 * false or midnight. The entity adds a Client link.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class RestrictedDriveTimeDO
    {
        public long ClientID { get; set; }

        public bool? Immobile { get; set; }

        public bool? Restrict { get; set; }

        /// <summary>
        /// Day flags for set A run Sunday through Saturday; set B repeats the same seven days
        /// starting at SundayB.
        /// </summary>
        public bool? SundayA { get; set; }

        public bool? MondayA { get; set; }

        public bool? TuesdayA { get; set; }

        public bool? WednesdayA { get; set; }

        public bool? ThursdayA { get; set; }

        public bool? FridayA { get; set; }

        public bool? SaturdayA { get; set; }

        public bool? SundayB { get; set; }

        public bool? MondayB { get; set; }

        public bool? TuesdayB { get; set; }

        public bool? WednesdayB { get; set; }

        public bool? ThursdayB { get; set; }

        public bool? FridayB { get; set; }

        public bool? SaturdayB { get; set; }

        /// <summary>
        /// Times are stored as full DateTime values. Each StartTime pairs with the EndTime of the
        /// same letter and number, for example StartTimeA1 with EndTimeA1.
        /// </summary>
        public DateTime? StartTimeA1 { get; set; }

        public DateTime? EndTimeA1 { get; set; }

        public DateTime? StartTimeA2 { get; set; }

        public DateTime? EndTimeA2 { get; set; }

        public DateTime? StartTimeA3 { get; set; }

        public DateTime? EndTimeA3 { get; set; }

        public DateTime? StartTimeB1 { get; set; }

        public DateTime? EndTimeB1 { get; set; }

        public DateTime? StartTimeB2 { get; set; }

        public DateTime? EndTimeB2 { get; set; }

        public DateTime? StartTimeB3 { get; set; }

        public DateTime? EndTimeB3 { get; set; }

        public DateTime? ImmobileDT { get; set; }

        public int? AllowDriveTime { get; set; }
    }

    public class RestrictedDriveTime : RestrictedDriveTimeDO
    {
        // Referenced Tables
        public virtual Client Client { get; set; }
    }
}
