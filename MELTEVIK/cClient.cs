/*
 * Extends the shared client business object with this jurisdiction's license rules. DLNum and
 * DLState become required. A license number whose state is MD is checked against the person's name
 * and birth date before the base DLNum checks run. That check runs only when DLNum differs from
 * OrigDLNum, so an unchanged number is not checked again. Any exception raised while checking
 * becomes one DLNum validation error.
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
  [XmlType("MELTEVIK.cClient")]
  public class cClient : PlusBusi.cClient
  {
    #region Public Methods

    public cClient ( ) : base ()
    {
      //default constructor

    }


    public cClient ( cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null ) : base (oJurInfo, oConfigInfo)
    {

    }

    public override void LoadRequiredClientFields ( )
    {
      // The base list is loaded first, then DLNum and DLState are marked required on top of it.
      base.LoadRequiredClientFields();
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
        // Length must be 0 to 17 characters; when this check fails the method stops, so no further
        // DLNum errors are added.
        if (!this.ValidateString(this.DLNum, "DLNum", oValErrCol, 0, 17))
        {
          return;
        }

        if ((this.DLState == cJusticeType.MD.ToString()) && (this.DLNum != this.OrigDLNum))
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

        // Reached only when the MD match passed or did not apply.
        base.Val_Check_DLNum(oValErrCol);
      }
      catch (Exception)
      {
        // Any exception from the checks above is reported as a single DLNum error instead of
        // propagating.
        this.ValidateFail(oValErrCol, "DLNum", this.LangResource("USA").GetTextC(ResTextClient.ERR_157));
      }
    }
    #endregion
  }
}
