/*
 * Loads one stored client report record (driver, address, vehicle and service details) into this
 * object's fields, marks which fields a form shows, and hands list and lookup queries to the data
 * manager. Loading ends by clearing m_arrDirtyFields, the list SaveMDClient reads to decide which
 * changes to copy to the linked client and vehicle. So a record should be loaded before it is
 * edited and saved, or that list may hold marks from an earlier edit.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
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

    /// <summary>
    /// A missing ID still loads, from a blank record, but keeps the requested ID.
    /// </summary>
    public virtual void LoadMDClient (int iMDClientRecordID )
     {
      
          // If several rows shared the ID, the first one returned would be used without error.
          MDClient oDO = (from x in RepoJur().MDClients where x.MDClientRecordID == iMDClientRecordID select x).FirstOrDefault();
          if ( oDO == null )
          {
               oDO = new MDClient();
          }
          // This one goes through the property, unlike the fields below; any dirty mark its setter
          // might record is wiped by the Clear at the end.
          this.MDClientRecordID = iMDClientRecordID;
          this.m_oiClientID = oDO.ClientID;
          this.m_oiEventlogID = oDO.EventlogID;
          // Nullable values pass through cNull.ToN and ToNString here. SaveMDClient turns them
          // back with the ToSys calls, where a null integer ID becomes -1.
          this.m_oiMDFileID = cNull.ToN( oDO.MDFileID );
          this.m_oiRecordID = cNull.ToN( oDO.RecordID );
          this.m_osDLNum = cNull.ToNString( oDO.DLNum );
          this.m_osDLState = cNull.ToNString( oDO.DLState );
          this.m_osFirstName = cNull.ToNString( oDO.FirstName );
          this.m_osMidInitial = cNull.ToNString( oDO.MidInitial );
          this.m_osLastName = cNull.ToNString( oDO.LastName );
          this.m_osHomeAddr1 = cNull.ToNString( oDO.HomeAddr1 );
          this.m_osCity = cNull.ToNString( oDO.City );
          this.m_osState = cNull.ToNString( oDO.State );
          this.m_osZip = cNull.ToNString( oDO.Zip );
          this.m_odDOB = cNull.ToN( oDO.DOB );
          this.m_osTitleNum = cNull.ToNString( oDO.TitleNum );
          this.m_osIssuingState = cNull.ToNString( oDO.IssuingState );
          this.m_osOdometer = cNull.ToNString( oDO.Odometer );
          this.m_odServiceDT = cNull.ToN( oDO.ServiceDT );
          this.m_osMDServiceTypeCode = cNull.ToNString( oDO.MDServiceTypeCode );
          this.m_osSerialNumber = cNull.ToNString( oDO.SerialNumber );
          this.m_odLogBeginDT = cNull.ToN( oDO.LogBeginDT );
          this.m_odLogEndDT = cNull.ToN( oDO.LogEndDT );
          this.m_osComment1 = cNull.ToNString( oDO.Comment1 );
          this.m_osComment2 = cNull.ToNString( oDO.Comment2 );
          this.m_oiExceptionID = cNull.ToN( oDO.ExceptionID );
          this.m_osExceptionFile = cNull.ToNString( oDO.ExceptionFile );
          this.m_oiReplacesMDClientRecordID = cNull.ToN( oDO.ReplacesMDClientRecordID );
          // Hide is held as a plain boolean, not a nullable value, and is saved the same way.
          this.m_hide = cNull.ToSysBoolean(oDO.Hide);
          // Loading resets change tracking, so only later edits count as dirty.
          this.m_arrDirtyFields.Clear();
     }

    /// <summary>
    /// ID, exception and replacement link fields are hidden; the others are shown.
    /// </summary>
    public virtual void LoadGetMDClientFields ( )
    {
      // Starting from a cleared set means repeated calls give the same show settings.
      this.ClearShowFields();
      this.SetShowFieldNot("MDClientRecordID");
      this.SetShowFieldNot("ClientID");
      this.SetShowFieldNot("EventlogID");
      this.SetShowFieldNot("MDFileID");
      this.SetShowFieldNot("RecordID");
      this.SetShowField("DLNum", true);
      this.SetShowField("DLState", true);
      this.SetShowField("FirstName", true);
      this.SetShowField("MidInitial", true);
      this.SetShowField("LastName", true);
      this.SetShowField("HomeAddr1", true);
      this.SetShowField("City", true);
      this.SetShowField("State", true);
      this.SetShowField("Zip", true);
      this.SetShowField("DOB", true);
      this.SetShowField("TitleNum", true);
      this.SetShowField("IssuingState", true);
      this.SetShowField("Odometer", true);
      this.SetShowField("ServiceDT", true);
      this.SetShowField("MDServiceTypeCode", true);
      this.SetShowField("SerialNumber", true);
      this.SetShowField("LogBeginDT", true);
      this.SetShowField("LogEndDT", true);
      this.SetShowField("Comment1", true);
      this.SetShowField("Comment2", true);
      this.SetShowFieldNot("ExceptionID");
      this.SetShowFieldNot("ExceptionFile");
      this.SetShowFieldNot("ReplacesMDClientRecordID");
    }

    /// <summary>
    /// Paged list filtered by the given values; passed straight to the data manager.
    /// </summary>
    public virtual List<cMDClientGridData> GetMDClientList (ReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, 
            String sClientID, String sDLNum, String sFirstName, String sLastName, String sServiceCode, 
            int iLocationID, String sExceptionID, DateTime dServiceDate )
    {
       // dServiceDate is a non-nullable DateTime, so the caller must always pass some date. Any
       // treatment of it as "no filter" happens in the data manager.
       return (this.DataMgr().GetMDClientList(iReportStatusID, iCurrentPage, iPageSize, sClientID, sDLNum, sFirstName, sLastName, 
               sServiceCode, iLocationID, sExceptionID, dServiceDate));
    }

    public virtual List<cMDReportExceptionGridData> GetMDReportExceptionList(int iMDClientRecordID, int iMDEventRecordID)
    {
       // Both IDs pass through unchanged. Nothing shown here combines this list with validation or
       // saving.
       return(this.DataMgr().GetMDReportExceptionList(iMDClientRecordID, iMDEventRecordID));
    }

    public virtual cMDReportClientIDVehicleIDDR GetMDReportClientIDVehicleID( int iMDClientRecordID )
    {
        // SaveMDClient calls this with -1 when the record ID is null. It uses ClientID and
        // VehicleID from the result to load the linked client and vehicle that receive the dirty
        // fields.
        return( DataMgr().GetMDReportClientIDVehicleID( iMDClientRecordID ) );
    }

    #endregion
  }
}
