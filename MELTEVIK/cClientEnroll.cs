/*
 * Extends the shared enrollment object with the same license rules as the jurisdiction client:
 * DLNum and DLState are required, and an MD license number is matched against name and birth date
 * before the base DLNum checks run. Unlike the client version, this match runs on every
 * validation, whether or not the number has changed. A failed match stops with one error, and an
 * exception during any check is turned into one DLNum error.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Data.Sql;
using System.Data.SqlClient;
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
  [Serializable()]
  [XmlType("MELTEVIK.cClientEnroll")]
  public class cClientEnroll : PlusBusi.cClientEnroll
  {
    #region Public Methods


    public cClientEnroll ( ) : base ()
    {
      //default constructor

    }


    public cClientEnroll ( cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null ) : base (oJurInfo, oConfigInfo)
    {

    }

    public override void LoadRequiredClientEnrollFields ( )
    {
      // Base required fields are loaded first, then these two are added.
      base.LoadRequiredClientEnrollFields();

      //mark required fields
      this.SetRequiredField("DLNum", true); 
      this.SetRequiredField("DLState", true); 
    }

    #endregion

    #region Protected Methods


    #endregion

    #region Private Methods

    public override void Val_Check_DLNum ( List<cValidationError> oValErrCol )
    {
      Boolean bValid;

      try
      {
        // 0 to 17 characters; on failure the method returns, so the MD match and base checks are
        // skipped.
        if (!this.ValidateString(this.DLNum, "DLNum", oValErrCol, 0, 17))
        {
          return;
        }

        // No original-number comparison here, so an MD number is rechecked every time it is
        // validated.
        if (this.DLState == cJusticeType.MD.ToString())
        {
          cMDDriversLicense MDDL = new cMDDriversLicense();
          MDDL.FirstName = this.FirstName;
          MDDL.MidName = this.MidName;
          MDDL.LastName = this.LastName;
          MDDL.DOB = cNull.ToSysDateTime(this.DOB);
          bValid = MDDL.IsValidDriversLicense(this.DLNum);
          if (!(bValid))
          {
            this.ValidateFail(oValErrCol, "DLNum", this.LangResource("USA").GetTextC(ResTextClient.ERR_156));
            return;
          }
        }

        // Runs only when the MD match passed or the state is not MD.
        base.Val_Check_DLNum(oValErrCol);
      }
      catch (Exception)
      {
        // Any exception from the checks above becomes one DLNum error rather than propagating.
        this.ValidateFail(oValErrCol, "DLNum", this.LangResource("USA").GetTextC(ResTextClient.ERR_157));
      }
    }

    #endregion
  }
}
