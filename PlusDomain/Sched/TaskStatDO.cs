/*
 * Serializable timed statistic value.
 */
namespace PlusDomain.Sched
{
    using System;
    
    [Serializable]
    public partial class TaskStatDO
    {
        public int ServerTaskId { get; set; }
        public int TaskStatNameId { get; set; }
        public System.DateTime Time { get; set; }
        /// <summary>
        /// Single precision, with about seven significant digits: 16777217 stored here becomes
        /// 16777216.
        /// </summary>
        public float Value { get; set; }
        public Nullable<int> PeriodTypeId { get; set; }
    }
}
