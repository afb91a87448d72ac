/*
 * Flat, serializable report record combining client identity, vehicle details, an event with its
 * description and times, send and service dates, the report text or file, and any error message or
 * returned value. Every field but the key is nullable or a string, so a partly filled row can be
 * held.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class NEReportDO
	{
        public int NEReportID { get; set; }
        public int? EventLogID { get; set; }
        public long? ClientID { get; set; }
        public DateTime? SendDT { get; set; }
        public string RptText { get; set; }
        public string RptFile { get; set; }
        public string DLNum { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string LastName { get; set; }
        public DateTime? DOB { get; set; }
        public DateTime? ServiceDT { get; set; }
        public DateTime? AddDT { get; set; }
        public string VehicleYear { get; set; }
        public string VehicleMake { get; set; }
        public string VIN { get; set; }
        public string ErrorMsg { get; set; }
        public DateTime? EventDT { get; set; }
        /// <summary>
        /// EventDT and EventTime are separate DateTime values; nothing here combines them.
        /// </summary>
        public DateTime? EventTime { get; set; }
        public string EventDescription { get; set; }
        public long? VehicleID { get; set; }
        /// <summary>
        /// A byte, so returned values run from 0 to 255.
        /// </summary>
        public byte? ReturnedVal { get; set; }
        public int? NEReportFileID { get; set; }
	}
}
