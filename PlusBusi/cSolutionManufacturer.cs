/*
 * Returns the available solution manufacturers as indented JSON text, read through
 * cSolutionManufacturerMgr. When the read or serialization throws, the error is logged under the
 * System user and the method returns a serialized empty list. Callers therefore get a JSON string
 * from this method instead of that exception.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;
using PlusDomain;
using PlusBusiCommon;

namespace PlusBusi
{
    /// <summary>
    /// Solution manufacturer business class
    /// </summary>
    [Serializable]
    public class cSolutionManufacturer : cPlusBusiBase
    {
        #region constructors

        public cSolutionManufacturer() { }

        public cSolutionManufacturer(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo) { }

        #endregion

        #region public methods
        
        /// <summary>
        /// Gets a list of available  solution manufacturers
        /// </summary>
        /// <returns>JSON list of solution manufacturers</returns>
        public string GetSolutionManufacturers()
        {            
            try
            {
                cSolutionManufacturerMgr oSolutionMgr = new cSolutionManufacturerMgr(ConfigInfo(), GetConnectionStringJur());
                return (JsonConvert.SerializeObject(oSolutionMgr.GetSolutionManufacturers(), Formatting.Indented));
            }
            catch (Exception ex)
            {
                cErrorLog oErrorLog = new cErrorLog(this.JurInfo(), this.ConfigInfo());                
                oErrorLog.WriteErrorLog("GetSolutionManufacturers failed: " + ex.Message.ToString(), ex.InnerException != null ? ex.InnerException.ToString() : "", LocationID.NA, WebUserID.System, ErrorLogSourceID.Unknown, "cSolutionManufacturer.cs");
                // The fallback serializes an empty list without indentation, giving the JSON text
                // [] instead of the indented form used on success.
                return JsonConvert.SerializeObject(new List<cSolutionManufacturerDR>());                
            }
        }
        #endregion
    }
}
