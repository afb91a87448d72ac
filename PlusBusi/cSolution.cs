/*
 * Holds the details of an opened calibration solution bottle and validates them. ValidateSolution
 * resets the shared required-field list, marks the four text fields as required and checks their
 * lengths. It then checks that the bottle had not expired when it was opened, and returns the
 * errors it collected.
 */
using System;
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;

namespace PlusBusi
{
    /// <summary>A bottle of calibration solution opened at a location's PC, and its checks.</summary>
    [Serializable]
    public class cSolution : cPlusBusiBase
    {
        public cSolution() { }

        public cSolution(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public int SolutionID { get; set; }
        public int LocationID { get; set; }
        public int PCID { get; set; }
        public DateTime OpenDT { get; set; }
        public DateTime ManufactureDate { get; set; }
        public DateTime ExpirationDate { get; set; }
        public string Manufacturer { get; set; }
        public string ProductCode { get; set; }
        public string LotNumber { get; set; }
        public string BottleNumber { get; set; }
        public int SolutionValue { get; set; }

        /// <summary>A bottle names its maker, standard, lot and bottle, and is not opened expired.</summary>
        public List<cValidationError> ValidateSolution(List<string> SkipFields)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            // The required list is cleared first, so any required fields set earlier on this
            // object are replaced by the four below.
            ClearRequiredFields();
            foreach (string sField in new[] { "Manufacturer", "ProductCode", "LotNumber", "BottleNumber" })
            {
                // Each of the four fields is marked required even when it is skipped; skipping
                // only avoids the length check.
                SetRequiredField(sField, true);
                if (!SkipFields.Contains(sField))
                    ValidateString(GetType().GetProperty(sField).GetValue(this, null), sField, oValErrCol, 1, 50);
            }
            // Only the date part of OpenDT is compared, so a bottle that expires on the day it is
            // opened passes, while one that expired the day before fails. SkipFields must not be
            // null; an empty list checks every field.
            if (!SkipFields.Contains("ExpirationDate") && ExpirationDate < OpenDT.Date)
                ValidateFail(oValErrCol, "ExpirationDate", "The solution has expired");
            return oValErrCol;
        }
    }
}
