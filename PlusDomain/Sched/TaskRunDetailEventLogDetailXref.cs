/*
 * Pairs a task run detail id with an event log detail id; the entity adds no navigation links.
 */
using System;

namespace PlusDomain.Sched
{
    [Serializable]
    public class TaskRunDetailEventLogDetailXrefDO
    {
        public int TaskRunDetailID { get; set; }

        public int EventLogDetailID { get; set; }
    }

    public class TaskRunDetailEventLogDetailXref : TaskRunDetailEventLogDetailXrefDO
    {

    }
}
