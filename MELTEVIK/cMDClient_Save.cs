/*
 * Validates and stores an MD report client record, optionally copying edited person and vehicle
 * details to the linked client and vehicle. The MD record is validated first with the MD license
 * match skipped. Only if that passes and bUpdateClient is set are the client and vehicle linked to
 * MDClientRecordID loaded, updated from the dirty fields and validated. Only when every check
 * passes is the MD record written, then the client, then the vehicle, and the saved record id is
 * copied back.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using System.Collections;
using System.Xml.Serialization;
using Microsoft.VisualBasic;

using PlusCommon;
using PlusBusiCommon;
using PlusResource;
using PlusDomain;
using PlusDataMgr;
using PlusDataTransfer;
using PlusBusi;


#endregion

namespace MELTEVIK
{
  public partial class cMDClient : cPlusBusiBase
  {
    #region Public Methods
    public virtual List<cValidationError> SaveMDClient ( WebUserID AuditID, Boolean bUpdateClient, Boolean hideUnhide)
    {
        // DLNumSoundex names no field; its presence tells the DLNum check in the validation part
        // to skip the MD license match. The same list is passed to the client and vehicle
        // validators.
        List<String> SkipTheseFields = new List<String>();
        SkipTheseFields.Add("DLNumSoundex");
        List<cValidationError> oValErrCol = this.ValidateMDClient(SkipTheseFields);
      PlusBusi.cClient oClient = null;
      cVehicle oVehicle = null;
      if (oValErrCol.Count == 0)
      {
        if (bUpdateClient)
        {
          // Fetches the client and vehicle ids linked to this MD record; -1 is the fallback passed
          // to cNull.ToSysInt32.
          cMDReportClientIDVehicleIDDR dr = this.GetMDReportClientIDVehicleID( cNull.ToSysInt32( m_oiMDClientRecordID, -1 ) );
          // The client is loaded only when at least one person field changed; otherwise oClient
          // stays null and no client save happens.
          if (this.m_arrDirtyFields.Contains("DLNum") || this.m_arrDirtyFields.Contains("DLState") || this.m_arrDirtyFields.Contains("FirstName") || 
                  this.m_arrDirtyFields.Contains("MidInitial") || this.m_arrDirtyFields.Contains("LastName") || this.m_arrDirtyFields.Contains("HomeAddr1") ||
                  this.m_arrDirtyFields.Contains("City") || this.m_arrDirtyFields.Contains("State") || this.m_arrDirtyFields.Contains("Zip") || 
                  this.m_arrDirtyFields.Contains("DOB"))
          {
            oClient = cPlusBusiBase.Create<PlusBusi.cClient>(this.JurInfo(), null);
            oClient.LoadClient(dr.ClientID);
            if (this.m_arrDirtyFields.Contains("DLNum")) { oClient.DLNum = this.DLNum; }
            if (this.m_arrDirtyFields.Contains("DLState")) { oClient.DLState = this.DLState; }
            if (this.m_arrDirtyFields.Contains("FirstName")) { oClient.FirstName = this.FirstName; }
            // MidInitial maps onto the client's MidName.
            if (this.m_arrDirtyFields.Contains("MidInitial")) { oClient.MidName = this.MidInitial; }
            if (this.m_arrDirtyFields.Contains("LastName")) { oClient.LastName = this.LastName; }
            if (this.m_arrDirtyFields.Contains("HomeAddr1")) { oClient.HomeAddr1 = this.HomeAddr1; }
            if (this.m_arrDirtyFields.Contains("City")) { oClient.City = this.City; }
            if (this.m_arrDirtyFields.Contains("State")) { oClient.State = this.State; }
            if (this.m_arrDirtyFields.Contains("Zip")) { oClient.Zip = this.Zip; }
            if (this.m_arrDirtyFields.Contains("DOB")) { oClient.DOB = this.DOB; }
                // Assigns rather than joins: the list is empty here because this block runs only
                // after MD validation found no errors.
                oValErrCol = oClient.ValidateClient(SkipTheseFields);
          }

          // The vehicle is loaded only when a vehicle field is dirty; otherwise oVehicle stays
          // null and is not saved.
          if (this.m_arrDirtyFields.Contains("TitleNum") || this.m_arrDirtyFields.Contains("LicensePlate") || 
                  this.m_arrDirtyFields.Contains("IssuingState") || this.m_arrDirtyFields.Contains("Odometer"))
          {
            oVehicle = cPlusBusiBase.Create<cVehicle>(this.JurInfo(), null);
            oVehicle.LoadVehicle(dr.VehicleID);
            if (this.m_arrDirtyFields.Contains("TitleNum")) { oVehicle.TitleNum = this.TitleNum; }
            if (this.m_arrDirtyFields.Contains("IssuingState")) { oVehicle.IssuingState = this.IssuingState; }
            if (this.m_arrDirtyFields.Contains("Odometer")) { oVehicle.Odometer =  this.Odometer; }
                // Vehicle errors are appended to any client errors, so both sets are returned
                // together.
                cValidationError.JoinCollections(oValErrCol, oVehicle.ValidateVehicle(SkipTheseFields));
          }
        }
      }

      // Nothing is written when any of the validations failed; the caller receives the combined
      // errors.
      if (oValErrCol.Count == 0)
      {
        cMDClientDR oMDClient = new cMDClientDR();
        oMDClient.MDClientRecordID = cNull.ToSysInt32(m_oiMDClientRecordID, -1);
        oMDClient.ClientID = cNull.ToSysInt64(m_oiClientID);
        oMDClient.EventlogID = cNull.ToSysInt32(this.m_oiEventlogID, -1);
        oMDClient.MDFileID = cNull.ToSysInt32(this.m_oiMDFileID, -1);
        oMDClient.RecordID = cNull.ToSysInt32(m_oiRecordID, -1);
        oMDClient.DLNum = cNull.ToSysString(this.m_osDLNum);
        oMDClient.DLState = cNull.ToSysString(this.m_osDLState);
        oMDClient.FirstName = cNull.ToSysString(this.m_osFirstName);
        oMDClient.MidInitial = cNull.ToSysString(this.m_osMidInitial);
        oMDClient.LastName = cNull.ToSysString(this.m_osLastName);
        oMDClient.HomeAddr1 = cNull.ToSysString(this.m_osHomeAddr1);
        oMDClient.City = cNull.ToSysString(this.m_osCity);
        oMDClient.State = cNull.ToSysString(this.m_osState);
        oMDClient.Zip = cNull.ToSysString(this.m_osZip);
        oMDClient.DOB = cNull.ToSysDateTime(this.m_odDOB);
        oMDClient.TitleNum = cNull.ToSysString(this.m_osTitleNum);
        oMDClient.IssuingState = cNull.ToSysString(this.m_osIssuingState);
        oMDClient.Odometer = cNull.ToSysString(this.m_osOdometer);
        oMDClient.ServiceDT = cNull.ToSysDateTime(this.m_odServiceDT);
        oMDClient.MDServiceTypeCode = cNull.ToSysString(this.m_osMDServiceTypeCode);
        oMDClient.SerialNumber = cNull.ToSysString(this.m_osSerialNumber);
        oMDClient.LogBeginDT = cNull.ToSysDateTime(this.m_odLogBeginDT);
        oMDClient.LogEndDT = cNull.ToSysDateTime(this.m_odLogEndDT);
        oMDClient.Comment1 = cNull.ToSysString(this.m_osComment1);
        oMDClient.Comment2 = cNull.ToSysString(this.m_osComment2);
        oMDClient.ExceptionID = cNull.ToSysInt32(this.m_oiExceptionID, -1);
        oMDClient.ExceptionFile = cNull.ToSysString(this.m_osExceptionFile);
        oMDClient.ReplacesMDClientRecordID = cNull.ToSysInt32(this.m_oiReplacesMDClientRecordID, -1);
        oMDClient.Hide = cNull.ToSysBoolean(this.m_hide);

        // Outside a hide/unhide, a record linked to a file (MDFileID not -1) is saved as a
        // replacement. For example, record 42 from file 7 gets ReplacesMDClientRecordID 42 and id
        // 0, and its file, record number and exception details are cleared.
        if (!hideUnhide && oMDClient.MDFileID != -1)
        {
          oMDClient.ReplacesMDClientRecordID = oMDClient.MDClientRecordID;
          oMDClient.MDClientRecordID = 0;
          oMDClient.MDFileID = -1;
          oMDClient.RecordID = -1;
          oMDClient.ExceptionFile = "";
          oMDClient.ExceptionID = -1;
        }
        // The MD record is saved before the client and vehicle.
        this.DataMgr().SaveMDClient(oMDClient, AuditID);
        if (oClient != null)
        {
          oClient.SaveClient(AuditID, false);
        }
        if (oVehicle != null)
        { 
          oVehicle.SaveVehicle(AuditID, false);
        }
        // Copies back the id held by the data row after the save, so after a replacement this
        // object no longer carries the old id.
        this.MDClientRecordID = oMDClient.MDClientRecordID;
      }
      return oValErrCol;
    }

    #endregion

    #region Protected Methods


    #endregion
  }
}
