/*
 * Report record built from an event log. It is split into a serializable DO of report, client and
 * vehicle columns and an entity subclass with navigations, including child reports in SCReport1
 * and the exception rows. The copying constructor snapshots values from the log, its vehicle and
 * that vehicle's client at creation time. Because those values are value types or immutable
 * strings, later changes to the source objects do not alter the report's fields.
 */
using System;
using System.Collections.Generic;

namespace PlusDomain
{
    [Serializable]
    public class SCReportDO
    {
        public int SCReportID { get; set; }
        public int EventLogID { get; set; }
        public int EventlogServiceID { get; set; }
        public long ClientID { get; set; }
        public long? VehicleID { get; set; }
        public DateTime? UploadDT { get; set; }
        public bool? Success { get; set; }
        public DateTime? ServiceDate { get; set; }
        public string Comments { get; set; }
        public string Serial { get; set; }
        public DateTime? DOB { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string DLNum { get; set; }
        public string LicensePlate { get; set; }
        public int? Odometer { get; set; }
        public string VIN { get; set; }
        public string Model { get; set; }
        public bool? Approved { get; set; }
        public int? Replaces { get; set; }
        public bool Hide { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
    }

    public class SCReport : SCReportDO
    {
        public SCReport()
        {
            // Both lists start empty, and the copying constructor runs this first through this(),
            // so every new report has non-null lists.
            SCExceptions = new List<SCException>();
            SCReport1 = new List<SCReport>();
        }

        /// <summary>
        /// A new report for an event log: service, unit and date from the log, client and vehicle
        /// fields from its vehicle; iReplaces is the report this one supersedes.
        /// </summary>
        public SCReport(EventLog oEventLog, string sModel, WebUserID iAuditID, int? iReplaces) : this()
        {
            // oEventLog is dereferenced at once, so it must not be null, but its Vehicle may be.
            Vehicle oVehicle = oEventLog.Vehicle;
            // The client is reached only through the vehicle, so with no vehicle the name, DOB and
            // licence fields stay null.
            Client oClient = oVehicle == null ? null : oVehicle.Client;
            EventLogID = oEventLog.EventlogID;
            // EventlogServiceID is non-nullable, so a log without a service ID is stored as -1.
            EventlogServiceID = oEventLog.EventLogServiceID ?? -1;
            VehicleID = oEventLog.VehicleID;
            ServiceDate = oEventLog.ServiceDate;
            Serial = oEventLog.SerialNumber;
            Model = sModel;
            Replaces = iReplaces;
            if (oVehicle != null)
            {
                // A vehicle whose ClientID is null gives 0, and with no vehicle ClientID keeps its
                // default of 0. For example, a log with a null service and a vehicle with a null
                // ClientID yields EventlogServiceID -1 and ClientID 0.
                ClientID = oVehicle.ClientID ?? 0;
                VIN = oVehicle.VIN;
                LicensePlate = oVehicle.LicensePlate;
                Odometer = oVehicle.Odometer;
            }
            if (oClient != null)
            {
                FirstName = oClient.FirstName;
                LastName = oClient.LastName;
                DOB = oClient.DOB;
                DLNum = oClient.DLNum;
            }
            // AddBy takes the audit ID through an explicit conversion to int.
            AddBy = (int)iAuditID;
            // AddDT is local time. Success, Approved, UploadDT and Comments are left null, and
            // Hide is left false.
            AddDT = DateTime.Now;
        }
        public virtual EventLog EventLog { get; set; }
        public virtual EventLogService EventlogService { get; set; }
        public virtual Client Client { get; set; }
        public virtual ICollection<SCException> SCExceptions { get; set; }
        public virtual ICollection<SCReport> SCReport1 { get; set; }
    }
}
