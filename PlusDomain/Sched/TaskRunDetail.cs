/*
 * Extends TaskRunDetailDO with a TaskRunDetailNotes collection, started empty in the constructor,
 * and a TaskRunDetailStatu reference.
 */
using System.Collections.Generic;

namespace PlusDomain.Sched
{
    public partial class TaskRunDetail : TaskRunDetailDO
    {
        public TaskRunDetail()
        {
            this.TaskRunDetailNotes = new List<TaskRunDetailNote>();
        }
    
        public virtual ICollection<TaskRunDetailNote> TaskRunDetailNotes { get; set; }
        public virtual TaskRunDetailStatu TaskRunDetailStatu { get; set; }
    }
}
