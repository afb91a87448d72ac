/*
 * Holds an appointment's fields, checks them and writes them to the jurisdiction's repository.
 * SaveAppointment calls ValidateAppointment first and touches the repository only when no error
 * comes back. It then finds or adds the stored Appointment, copies the fields across and keeps the
 * ID it ends with. GetNameSuffixWithSpace stands apart and formats a suffix from a list the caller
 * supplies.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>An appointment for a client's vehicle at a bay: its checks and its saving.</summary>
    [Serializable]
    public class cAppointment : cPlusBusiBase
    {
        public cAppointment() { }

        public cAppointment(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public int AppointmentID { get; set; }
        public long? ClientID { get; set; }
        public long? VehicleID { get; set; }
        public long? NewVehicleID { get; set; }
        public int LocationID { get; set; }
        public int BayID { get; set; }
        public int ServiceID { get; set; }
        public string ServiceDesc { get; set; }
        public byte AppointmentStatusID { get; set; }
        public DateTime BeginDT { get; set; }
        public DateTime? EndDT { get; set; }
        public string Note { get; set; }
        public int ReplacementCodeID { get; set; }

        /// <summary>An appointment is for a vehicle and a service at a bay, and ends after it begins.</summary>
        public virtual List<cValidationError> ValidateAppointment(List<string> SkipFields, bool bInInvoiceProcess, bool bFirstMonitorAfterVehicleSwap = false, bool isProcessor = false)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            // A null skip list is treated as empty, so each Contains check below still works.
            SkipFields = SkipFields ?? new List<string>();
            // A null VehicleID counts as 0 and fails, as does any negative ID.
            if (!SkipFields.Contains("VehicleID") && (VehicleID ?? 0) <= 0)
                ValidateFail(oValErrCol, "VehicleID", "VehicleID is required");
            if (!SkipFields.Contains("ServiceID") && ServiceID <= 0)
                ValidateFail(oValErrCol, "ServiceID", "ServiceID is required");
            if (!SkipFields.Contains("BayID") && BayID <= 0)
                ValidateFail(oValErrCol, "BayID", "BayID is required");
            // EndDT is optional: a null end passes, and an end equal to BeginDT is accepted, since
            // only a strictly earlier end fails.
            if (!SkipFields.Contains("EndDT") && EndDT != null && EndDT < BeginDT)
                ValidateFail(oValErrCol, "EndDT", "The appointment ends before it begins");
            return oValErrCol;
        }

        /// <summary>The name suffix of the list with a leading space ("" when none), to follow a last name.</summary>
        public string GetNameSuffixWithSpace(int iNameSuffixID, List<cTupleID> colNameSuffix)
        {
            // A null list or an ID not in it gives ""; e.g. a matching entry described "Jr" gives
            // " Jr", ready to append to a last name.
            cTupleID oSuffix = colNameSuffix == null ? null : colNameSuffix.FirstOrDefault(x => x.ID == iNameSuffixID);
            return oSuffix == null || string.IsNullOrEmpty(oSuffix.Description) ? "" : " " + oSuffix.Description;
        }

        /// <summary>Checks and, without errors, saves the appointment (a new one when AppointmentID is 0) and keeps its ID.</summary>
        public virtual List<cValidationError> SaveAppointment(WebUserID nAuditID, bool bInInvoiceProcess = false, bool bFirstMonitorAfterVehicleSwap = false, bool isProcessor = false)
        {
            // The empty skip list means every field is checked; the three flags are passed
            // through, though the check in this class does not use them.
            List<cValidationError> oValErrCol = ValidateAppointment(new List<string>(), bInInvoiceProcess, bFirstMonitorAfterVehicleSwap, isProcessor);
            if (oValErrCol.Count > 0)
                return oValErrCol;
            IRepositoryJur oRepo = RepoJur();
            // A positive ID that matches no stored row falls through to adding a new one.
            Appointment oAppt = AppointmentID > 0 ? oRepo.Appointments.FirstOrDefault(x => x.AppointmentID == AppointmentID) : null;
            if (oAppt == null)
            {
                oAppt = new Appointment { AddBy = (int)nAuditID, AddDT = DateTime.Now };
                oRepo.Appointments.Add(oAppt);
            }
            CopyFields(this, oAppt);
            // For an existing ID the key is set again after CopyFields, so it stays the one that
            // was looked up.
            if (AppointmentID > 0) oAppt.AppointmentID = AppointmentID;
            oAppt.ModBy = (int)nAuditID;
            oAppt.ModDT = DateTime.Now;
            oRepo.SaveChanges();
            // The ID read back after SaveChanges is kept; a later save with it positive looks up
            // and updates that row.
            AppointmentID = oAppt.AppointmentID;
            return oValErrCol;
        }
    }
}
