/*
 * Extends ReturnErrorDO with a TaskRunDetailReturnErrorXrefs collection, which the constructor
 * starts as an empty list.
 */
using System.Collections.Generic;

namespace PlusDomain.Sched
{
    public partial class ReturnError : ReturnErrorDO
    {
        public ReturnError()
        {
            this.TaskRunDetailReturnErrorXrefs = new List<TaskRunDetailReturnErrorXref>();
        }
    
        public virtual ICollection<TaskRunDetailReturnErrorXref> TaskRunDetailReturnErrorXrefs { get; set; }
    }
}
