/*
 * Serializable record that pairs an email report with one recipient row; its web user link is
 * optional.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class EmailRecipientDO
    {
        public int EmailRecipientID { get; set; }
        public int EmailReportID { get; set; }
        public int? WebUserID { get; set; }
    }
}
