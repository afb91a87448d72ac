/*
 * Records an exception for a server task with its date, text and a disposition; the derived class
 * links the owning ServerTask.
 */
using System;
namespace PlusDomain.Sched
{
    [Serializable]
    public class ServerTaskExceptionDO
    {
        public int ServerTaskExceptionId { get; set; }
        public int ServerTaskId { get; set; }
        public DateTime ExceptionDate { get; set; }
        /// <summary>
        /// Both change stamps are nullable, so they stay null until set.
        /// </summary>
        public Nullable<int> ModBy { get; set; }
        public Nullable<DateTime> ModDT { get; set; }
        public string Disposition { get; set; }
        public string ExceptionText { get; set; }
    }

    public class ServerTaskException : ServerTaskExceptionDO
    {
        public virtual ServerTask ServerTask { get; set; }
    }
}
