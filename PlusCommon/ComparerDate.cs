using System;

namespace PlusCommon
{
    public static class ComparerDate
    {
        public enum DateInterval
        {
            Day,
        }

        /// <summary>How many interval boundaries lie from dtFrom to dtTo (negative when dtTo is earlier); for Day the times of day do not count.</summary>
        public static long DateDiff(DateInterval eInterval, DateTime dtFrom, DateTime dtTo)
        {
            return (long)(dtTo.Date - dtFrom.Date).TotalDays;
        }
    }

    /// <summary>Country codes (ISO 3166 alpha-3) the texts and settings are kept per.</summary>
    public static class CountryIso3
    {
        public const string USA = "USA";
        public const string AUS = "AUS";
    }
}
