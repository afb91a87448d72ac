/*
 * For enrollment clients, runs the shared license-number format routine against DLState before the
 * inherited validation, and records a DLNum error when it fails.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;
using PlusRepository;

namespace RENVIRA
{
   [XmlType("RENVIRA.cClientEnroll")]
   [Serializable]
   public class cClientEnroll : PlusBusi.cClientEnroll
   {
      public cClientEnroll() : base()
      {
      }

      public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
      {
      }

      public override void Val_Check_DLNum(List<cValidationError> oValErrCol)
      {
         string sErrMsg;
         // On failure the routine returns null and fills sErrMsg.
         string sDLNumFr = PlusBusi.cClientBusi.Validate_DLNum_Format(DLNum, DLState, out sErrMsg);
         if (sDLNumFr == null)
         {
            ValidateFail(oValErrCol, "DLNum", sErrMsg);
         }
         else
         {
            // Storing the formatted value first means the base check and later saves use it; when
            // the format check fails, base validation is skipped.
            DLNum = sDLNumFr;
            base.Val_Check_DLNum(oValErrCol);
         }
      }
   }
}
