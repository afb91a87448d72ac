/*
 * Serializable record of one unit's install on a client: unit and type, serial, install, removal
 * and next-service dates, plus add and modify audit fields.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMMUInstallDR
    {
        public int MMUInstallID { get; set; }
        public long Clientid { get; set; }
        public int UnitID { get; set; }
        public int UnitTypeID { get; set; }
        public string UnitTypeDescription { get; set; }
        public string Serial { get; set; }
        public DateTime InstDate { get; set; }
        /// <summary>
        /// Not nullable, so when left unset it reads DateTime.MinValue, never null.
        /// </summary>
        public DateTime RemDate { get; set; }
        public DateTime NextSvcDT { get; set; }
        public bool IsSampleHead { get; set; }
        public string RevIDInfo { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDt { get; set; }
    }
}
