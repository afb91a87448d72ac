/*
 * Holds one location's display data as built by GetLocationLocalRepository: the caller's location
 * id, the name, time-zone fields, a build timestamp and the jurisdiction's default unit option set
 * id (0 when none).
 */
using System;

namespace UnifiedBusiness
{
    public partial class Options
    {
        public class LocationLocalRepository
        {
            public LocationLocalRepository()
            {
                
            }

            public int LocationId { get; set; }

            public string LocationName { get; set; }

            public int? TimeZoneAdjust { get; set; }
            
            public int TimeZoneAdjustMinutes { get; set; }
            
            public bool? DaylightSavingsTime { get; set; }

            public DateTime TimeStamp { get; set; }

            public int DefaultUnitOptionSettingId { get; set; }




        }
    }
}
