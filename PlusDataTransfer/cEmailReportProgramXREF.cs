/*
 * Links an email report to a program type, with that type's description.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cEmailReportProgramXREF
    {
        public int EmailReportID { get; set; }
        public int ProgramTypeID { get; set; }
        public string Description { get; set; }
    }
}
