/*
 * Checks each field of an MD report client record against type, length or date limits and collects
 * every failure in one list instead of stopping at the first. Callers pass field names to skip,
 * and the name DLNumSoundex skips only the MD license match. The DLNum check hands the number to
 * the jurisdiction cClient, so client license rules also apply to MD records.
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
    /// Resets the required set, then marks only MDClientRecordID as required; virtual so a derived
    /// record can add more.
    /// </summary>
    public virtual void LoadRequiredMDClientFields ( )
    {
      this.ClearRequiredFields();
      this.SetRequiredField("MDClientRecordID", true);
    }

    public List<cValidationError> ValidateMDClient ( List<String> SkipFields )
    {
      // Required flags are reloaded at the start of every validation run.
      this.LoadRequiredMDClientFields();

      List<cValidationError> oValErrCol = new List<cValidationError>();

      if (!SkipFields.Contains("MDClientRecordID"))
      {
        this.ValidateInteger(this.m_oiMDClientRecordID, "MDClientRecordID", oValErrCol);
      }

      if (!SkipFields.Contains("ClientID"))
      {
        this.ValidateInteger(this.m_oiClientID, "ClientID", oValErrCol);
      }

      if (!SkipFields.Contains("EventlogID"))
      {
        this.ValidateInteger(this.m_oiEventlogID, "EventlogID", oValErrCol);
      }

      if (!SkipFields.Contains("MDFileID"))
      {
        this.ValidateInteger(this.m_oiMDFileID, "MDFileID", oValErrCol);
      }

      if (!SkipFields.Contains("RecordID"))
      {
        this.ValidateInteger(this.m_oiRecordID, "RecordID", oValErrCol);
      }

      if (!SkipFields.Contains("DLNum"))
      {
        // DLNum uses its own check; the second argument says whether the MD license match is
        // skipped.
        this.Val_Check_DLNum(oValErrCol, SkipFields.Contains("DLNumSoundex"));
      }
      if (!SkipFields.Contains("DLState"))
      {
        this.ValidateString(this.DLState, "DLState", oValErrCol, 0, 2);
      }
      if (!SkipFields.Contains("FirstName"))
      {
        this.ValidateString(this.FirstName, "FirstName", oValErrCol, 0, 20);
      }
      if (!SkipFields.Contains("MidInitial"))
      {
        this.ValidateString(this.MidInitial, "MidInitial", oValErrCol, 0, 1);
      }
      if (!SkipFields.Contains("LastName"))
      {
        this.ValidateString(this.LastName, "LastName", oValErrCol, 0, 30);
      }
      if (!SkipFields.Contains("HomeAddr1"))
      {
        this.ValidateString(this.HomeAddr1, "HomeAddr1", oValErrCol, 0, 50);
      }
      if (!SkipFields.Contains("City"))
      {
        this.ValidateString(this.City, "City", oValErrCol, 0, 20);
      }
      if (!SkipFields.Contains("State"))
      {
        this.ValidateString(this.State, "State", oValErrCol, 0, 2);
      }
      if (!SkipFields.Contains("Zip"))
      {
        this.ValidateString(this.Zip, "Zip", oValErrCol, 0, 5);
      }
      if (!SkipFields.Contains("DOB"))
      {
        // DOB must fall between the smallest SQL smalldatetime and today, so a future birth date
        // fails.
        this.ValidateDate(this.m_odDOB, "DOB", oValErrCol, SQLHelper.SqlSmallDateTimeMin, DateTime.Now.Date);
      }
      if (!SkipFields.Contains("TitleNum"))
      {
        this.ValidateString(this.TitleNum, "TitleNum", oValErrCol, 0, 8);
      }
      if (!SkipFields.Contains("IssuingState"))
      {
        this.ValidateString(this.IssuingState, "IssuingState", oValErrCol, 0, 2);
      }
      if (!SkipFields.Contains("Odometer"))
      {
        this.ValidateString(this.Odometer, "Odometer", oValErrCol, 0, 6);
      }
      if (!SkipFields.Contains("ServiceDT"))
      {
        this.ValidateDate(this.m_odServiceDT, "ServiceDT", oValErrCol);
      }
      if (!SkipFields.Contains("MDServiceTypeCode"))
      {
        this.ValidateString(this.MDServiceTypeCode, "MDServiceTypeCode", oValErrCol, 0, 1);
      }
      if (!SkipFields.Contains("SerialNumber"))
      {
        this.ValidateString(this.SerialNumber, "SerialNumber", oValErrCol, 0, 8);
      }
      if (!SkipFields.Contains("LogBeginDT"))
      {
        this.ValidateDate(this.m_odLogBeginDT, "LogBeginDT", oValErrCol);
      }
      if (!SkipFields.Contains("LogEndDT"))
      {
        this.ValidateDate(this.m_odLogEndDT, "LogEndDT", oValErrCol);
      }
      if (!SkipFields.Contains("Comment1"))
      {
        this.ValidateString(this.Comment1, "Comment1", oValErrCol, 0, 1024);
      }
      if (!SkipFields.Contains("Comment2"))
      {
        this.ValidateString(this.Comment2, "Comment2", oValErrCol, 0, 1024);
      }
      if (!SkipFields.Contains("ExceptionID"))
      {
        this.ValidateInteger(this.m_oiExceptionID, "ExceptionID", oValErrCol);
      }
      if (!SkipFields.Contains("ExceptionFile"))
      {
        this.ValidateString(this.ExceptionFile, "ExceptionFile", oValErrCol, 0, 24);
      }
      if (!SkipFields.Contains("ReplacesMDClientRecordID"))
      {
        this.ValidateInteger(this.m_oiReplacesMDClientRecordID, "ReplacesMDClientRecordID", oValErrCol);
      }

      return oValErrCol;
    }

    #endregion

    #region Protected Methods


    #endregion

    #region Private Methods

    /// <summary>
    /// Allows 0 to 16 characters, one fewer than cClient's 17, so a 17-character number fails here
    /// before the client rules run.
    /// </summary>
    private void Val_Check_DLNum ( List<cValidationError> oValErrs, Boolean bSkipDLNumSoundex )
    {
      if (!this.ValidateString(this.m_osDLNum, "DLNum", oValErrs, 0, 16))
      {
        return;
      }

      IRepositoryJur oRepo = this.RepoJur();
      // Client rules run only when a database is available and DLNum is not empty; the MD match
      // below can still run without them.
      if ((oRepo != null) && (oRepo.GetDatabase() != null) && !(String.IsNullOrEmpty(this.DLNum)))
      {
        // cClient resolves to the jurisdiction class in this namespace, so its DLNum override with
        // the MD match is the one called.
        cClient oClient = this.Create<cClient>();
        oClient.ClientID = this.m_oiClientID;
        oClient.DLNum = this.m_osDLNum;
        oClient.DLState = this.m_osDLState;
        oClient.FirstName = this.FirstName;
        oClient.MidName = this.MidInitial;
        oClient.LastName = this.LastName;
        oClient.DOB = this.DOB;
        // Setting OrigDLNum equal to DLNum makes the client treat the number as unchanged, so its
        // own MD match is skipped, in line with the skip requested here.
        if (bSkipDLNumSoundex)
        {
          oClient.OrigDLNum = this.m_osDLNum;
        }
        oClient.Val_Check_DLNum(oValErrs);
      }

      // When the skip is not requested, the MD match runs here directly. This covers records where
      // the client check above did not run.
      if (this.DLState == cJusticeType.MD.ToString() && !bSkipDLNumSoundex)
      {
        cMDDriversLicense MDDL = new cMDDriversLicense();
        MDDL.FirstName = this.FirstName;
        MDDL.MidName = this.MidInitial;
        MDDL.LastName = this.LastName;
        MDDL.DOB = cNull.ToSysDateTime(this.DOB);
        Boolean bValid = MDDL.IsValidDriversLicense(this.m_osDLNum);
        if (!(bValid))
        {
          ValidateFail(oValErrs, "DLNum", LangResource("USA").GetTextC(ResTextClient.ERR_156));
        }
      }
    }

    #endregion
  }
}
