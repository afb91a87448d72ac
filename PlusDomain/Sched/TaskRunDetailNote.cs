/*
 * Holds a note for a task run detail with its text and non-nullable audit stamps; the derived
 * class links the TaskRunDetail it belongs to.
 */
using System;
namespace PlusDomain.Sched
{
    [Serializable]
    public class TaskRunDetailNoteDO
    {
        public int TaskRunDetailNoteID { get; set; }
        public int TaskRunDetailID { get; set; }
        public string Notes { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }
    public class TaskRunDetailNote : TaskRunDetailNoteDO
    {
        public virtual TaskRunDetail TaskRunDetail { get; set; }
    }

}
