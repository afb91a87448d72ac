/*
 * Holds one location's settings: its id and name, a time zone offset split into hours and minutes,
 * a daylight saving flag, a timestamp and the default unit option setting id.
 */
using System;
using System.ServiceModel;
using System.ServiceModel.Activation;
using System.ServiceModel.Web;
using Newtonsoft.Json;


namespace UnifiedLocalRepositoryWebService
{
    public class LocationLocalRepository
    {
        public LocationLocalRepository()
        { }

        public int LocationId { get; set; }
        public string LocationName { get; set; }
        public int? TimeZoneAdjust { get; set; }        // -12 to +13 hours
        public int? TimeZoneAdjustMinutes { get; set; } //0 to 59 minutes
        public bool? DaylightSavingsTime { get; set; }
        public DateTime TimeStamp { get; set; }
        public int DefaultUnitOptionSettingId { get; set; }
    }
}
