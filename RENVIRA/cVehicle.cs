/*
 * Tightens vehicle rules: the two required-field loaders add fixed fields on top of the base set,
 * and VIN validation runs a shared format routine that may rewrite VIN or leave it empty on
 * failure.
 */
using System;
using System.Xml.Serialization;
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;

namespace RENVIRA
{
   [XmlType("RENVIRA.cVehicle")]
   [Serializable]
   public class cVehicle : PlusBusi.cVehicle
   {
      public cVehicle() : base()
      {
      }

      public cVehicle(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
      {
      }

      /// <summary>
      /// Base fields load first, then these are marked required as well.
      /// </summary>
      public override void LoadRequiredVehicleFields()
      {
         base.LoadRequiredVehicleFields();

         SetRequiredField("VehicleID", true);
         SetRequiredField("VehicleMakeID", true);
         SetRequiredField("Model", true);
         SetRequiredField("VehYear", true);
      }

      /// <summary>
      /// Service records also require Engine_Run and VIN.
      /// </summary>
      public override void LoadRequiredVehicleServiceFields()
      {
         base.LoadRequiredVehicleServiceFields();

         SetRequiredField("VehicleID", true);
         SetRequiredField("VehicleMakeID", true);
         SetRequiredField("Model", true);
         SetRequiredField("VehYear", true);
         SetRequiredField("Engine_Run", true);
         SetRequiredField("VIN", true);
      }

      protected override void Val_Check_VIN(List<cValidationError> oValErrCol)
      {
         // The format routine runs only when the inherited string check passes and VIN is
         // non-empty, so an empty VIN gets no format error here.
         if (ValidateString(VIN, "VIN", oValErrCol, 13, 17, "") && !String.IsNullOrEmpty(VIN))
         {
            string sErrMsg = "";
            // -1 is the fallback when VehYear cannot be converted.
            int iVehYear = cNull.ToSysInt32(VehYear, -1);
            VIN = PlusBusi.cVehicle.Validate_VIN_Format(VIN, ref iVehYear, out sErrMsg);
            // VIN has already been overwritten, so an empty result is recorded as a VIN error.
            if (String.IsNullOrEmpty(VIN))
            {
               ValidateFail(oValErrCol, "VIN", sErrMsg);
            }
         }
      }
   }
}
