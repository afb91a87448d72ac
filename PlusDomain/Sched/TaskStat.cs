/*
 * Adds PeriodType, ServerTask and TaskStatName references to the TaskStatDO fields.
 */
namespace PlusDomain.Sched
{
    public partial class TaskStat : TaskStatDO
    {
        public virtual PeriodType PeriodType { get; set; }
        public virtual ServerTask ServerTask { get; set; }
        public virtual TaskStatName TaskStatName { get; set; }
    }
}
