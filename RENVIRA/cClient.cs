/*
 * Overrides client license-number validation so a shared format routine checks DLNum against
 * DLState first, and the inherited checks run only when that routine succeeds.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace RENVIRA
{
   [XmlType("RENVIRA.cClient")]
   [Serializable]
   public class cClient : PlusBusi.cClient
   {
      public cClient() : base()
      {
      }

      public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
      {
      }

      public override void Val_Check_DLNum(List<cValidationError> oValErrCol)
      {
         string sErrMsg;
         string sDLNumFr = PlusBusi.cClientBusi.Validate_DLNum_Format(DLNum, DLState, out sErrMsg);
         // A null result means the format check failed, and sErrMsg holds the message that is
         // recorded against the DLNum field.
         if (sDLNumFr == null)
         {
            ValidateFail(oValErrCol, "DLNum", sErrMsg);
         }
         else
         {
            // DLNum is replaced with the formatted value before the base check runs, so the
            // inherited validation sees that value.
            DLNum = sDLNumFr;
            base.Val_Check_DLNum(oValErrCol);
         }
      }
   }
}
