/*
 * Pairs a task run detail id with a lockout id, with no navigation links.
 */
using System;

namespace PlusDomain.Sched
{
    [Serializable]
    public class TaskRunDetailLockoutXrefDO
    {
        public int TaskRunDetailID { get; set; }

        public int LockoutID { get; set; }
    }

    public class TaskRunDetailLockoutXref : TaskRunDetailLockoutXrefDO
    {

    }
}
