/*
 * Adds Client, EventLogDetail and EventLogRealTime references to the PhotoTamperLogDO fields.
 */
namespace PlusDomain
{
    public partial class PhotoTamperLog : PhotoTamperLogDO
    {
        public virtual Client Client { get; set; }
        public virtual EventLogDetail EventLogDetail { get; set; }
        public virtual EventLogRealTime EventLogRealTime { get; set; }
    }
}
