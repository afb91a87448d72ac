/*
 * Key-only DO types for scheduler tables reached through navigations, each with an empty entity
 * subclass. Only the DO half carries [Serializable], since the attribute is not inherited.
 */
using System;

namespace PlusDomain.Sched
{
    // Tables the model reaches only through navigation properties: their key, and the entity half.
    [Serializable]
    public class PeriodTypeDO
    {
        public int PeriodTypeID { get; set; }
    }

    /// <summary>
    /// Adds nothing to PeriodTypeDO, so its only data is the inherited int key.
    /// </summary>
    public class PeriodType : PeriodTypeDO
    {
    }

    [Serializable]
    public class ServerTaskDO
    {
        public int ServerTaskID { get; set; }
    }

    public class ServerTask : ServerTaskDO
    {
    }

    [Serializable]
    public class TaskRunDetailReturnErrorXrefDO
    {
        public int TaskRunDetailReturnErrorXrefID { get; set; }
    }

    public class TaskRunDetailReturnErrorXref : TaskRunDetailReturnErrorXrefDO
    {
    }

    [Serializable]
    public class TaskRunDetailStatuDO
    {
        /// <summary>
        /// Key spelled TaskRunDetailStatusID, with an s that the class name lacks.
        /// </summary>
        public int TaskRunDetailStatusID { get; set; }
    }

    public class TaskRunDetailStatu : TaskRunDetailStatuDO
    {
    }

    [Serializable]
    public class TaskRunLogDO
    {
        public int TaskRunLogID { get; set; }
    }

    public class TaskRunLog : TaskRunLogDO
    {
    }

    [Serializable]
    public class TaskStatNameDO
    {
        public int TaskStatNameID { get; set; }
    }

    public class TaskStatName : TaskStatNameDO
    {
    }
}
