using System;
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>A client's unit options (as the device stack reads them) and their checks.</summary>
    [Serializable]
    public class cClientOption : cPlusBusiBase
    {
        public cClientOption() { }

        public cClientOption(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public object ClientID { get; set; }
        public object VehicleID { get; set; }
        public object UnifiedOptionID { get; set; }

        /// <summary>Takes the values of the device stack's client options (cClientOptionDR).</summary>
        public void LoadClientOptionDR(object oClientOptionDR)
        {
            CopyFields(oClientOptionDR, this);
        }

        /// <summary>Options belong to a client's vehicle.</summary>
        public List<cValidationError> ValidateClientOption(List<string> SkipFields)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            ClearRequiredFields();
            SetRequiredField("VehicleID", true);
            if (!SkipFields.Contains("VehicleID"))
                ValidateInteger(VehicleID, "VehicleID", oValErrCol, 1, null);
            return oValErrCol;
        }
    }
}
