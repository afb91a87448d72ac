/*
 * Serializable fields of RandomTestTime.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;
    
    [Serializable]
    public partial class RandomTestTimeDO
    {
        public int RandomTestTimeID { get; set; }
        public long ClientID { get; set; }
        public bool Enable { get; set; }
        /// <summary>
        /// StartTime and EndTime are full DateTime values, date included, and read
        /// DateTime.MinValue until set.
        /// </summary>
        public System.DateTime StartTime { get; set; }
        public System.DateTime EndTime { get; set; }
        /// <summary>
        /// Window and Days are plain ints, with no range set here.
        /// </summary>
        public int Window { get; set; }
        public int Days { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDT { get; set; }
        /// <summary>
        /// Separate from Enable, so either flag can be set without the other.
        /// </summary>
        public bool NoPrompt { get; set; }
    }
}
