/*
 * DHSMV report data for one VIN: a Rectype text and comments.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cDHSMVReportDataDR
    {
        public string VIN { get; set; }
        public string Rectype { get; set; }
        public string Comments { get; set; }
    }
}
