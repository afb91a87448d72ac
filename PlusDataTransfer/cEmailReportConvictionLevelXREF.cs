/*
 * Links an email report to a conviction level type, with its description.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cEmailReportConvictionLevelXREF
    {
        public int EmailReportID { get; set; }
        public int ConvictionLevelTypeID { get; set; }
        public string Description { get; set; }
    }
}
