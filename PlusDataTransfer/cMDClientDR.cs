/*
 * One client record for an MD file: file and record IDs, client and event log, DLNum and DLState,
 * name, home address and birth date, TitleNum and issuing state, odometer, service date and type
 * code, serial, log begin and end times, two comments, exception details, a
 * ReplacesMDClientRecordID value and a hide flag.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMDClientDR
    {
        public int MDClientRecordID { get; set; }
        public int MDFileID { get; set; }
        public int RecordID { get; set; }
        public long ClientID { get; set; }
        public int EventlogID { get; set; }
        public string DLNum { get; set; }
        public string DLState { get; set; }
        public string FirstName { get; set; }
        public string MidInitial { get; set; }
        public string LastName { get; set; }
        public string HomeAddr1 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        /// <summary>
        /// DOB is non-nullable, so an unset date reads as DateTime.MinValue.
        /// </summary>
        public DateTime DOB { get; set; }
        public string TitleNum { get; set; }
        public string IssuingState { get; set; }
        /// <summary>
        /// Odometer is a string here, unlike the int Odometer in the invoice rows.
        /// </summary>
        public string Odometer { get; set; }
        public DateTime ServiceDT { get; set; }
        public string MDServiceTypeCode { get; set; }
        public string SerialNumber { get; set; }
        public DateTime LogBeginDT { get; set; }
        public DateTime LogEndDT { get; set; }
        public string Comment1 { get; set; }
        public string Comment2 { get; set; }
        public int ExceptionID { get; set; }
        public string ExceptionFile { get; set; }
        public int ReplacesMDClientRecordID { get; set; }
        public bool Hide { get; set; }
    }
}
