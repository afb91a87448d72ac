/*
 * Declares an activity type lookup with a description and the WAReports referring to it. The
 * constructor starts that list empty.
 */
using System;
using System.Collections.Generic;

namespace PlusDomain
{
    [Serializable]
    public class WAActivityTypeDO
    {
        public int WAActivityTypeID { get; set; }

        public string Description { get; set; }
    }

    public class WAActivityType : WAActivityTypeDO
    {
        public WAActivityType()
        {
            this.WAReports = new List<WAReport>();
        }

        // Referenced-By Tables
        public virtual ICollection<WAReport> WAReports { get; set; }
    }
}
