/*
 * Declares a task run detail row and its entity. The row must name a log through
 * TaskRunLogCreateID. TaskRunLogSendID, SentDate and TaskRunRecordTypeID may stay null. The entity
 * exposes TaskRunLog and TaskRunLog1 as two separate log links. It also has a return-error
 * collection that the constructor creates empty.
 */
namespace PlusDomain.Sched
{
    using System;
    using System.Collections.Generic;

    [Serializable]
    public class TaskRunDetail_PreTS10DO
    {
        // Primary Key
        public int TaskRunDetailID { get; set; }

        // Foreign Keys
        public int TaskRunLogCreateID { get; set; }

        public int? TaskRunLogSendID { get; set; }

        public int TaskRunDetailStatusID { get; set; }

        public int? TaskRunRecordTypeID { get; set; }

        // Local Values
        public DateTime? SentDate { get; set; }

        public int JurisdictionID { get; set; }

        public long ClientID { get; set; }

        public string ReportText { get; set; }

        public string Notes { get; set; }
    }

    public class TaskRunDetail_PreTS10 : TaskRunDetail_PreTS10DO
    {
        public TaskRunDetail_PreTS10()
        {
            this.TaskRunDetailReturnErrorXrefs = new List<TaskRunDetailReturnErrorXref>();
        }

        // Referenced Tables
        public virtual TaskRunDetailStatu TaskRunDetailStatu { get; set; }

        public virtual TaskRunLog TaskRunLog { get; set; }

        /// <summary>
        /// A second TaskRunLog link, distinct from TaskRunLog, matching the row's two log ids
        /// above.
        /// </summary>
        public virtual TaskRunLog TaskRunLog1 { get; set; }

        // Referenced-By Tables
        public virtual ICollection<TaskRunDetailReturnErrorXref> TaskRunDetailReturnErrorXrefs { get; set; }
    }
}
