/*
 * Vehicle business object that keeps all of the base class's required service fields and also
 * marks VIN as required.
 */
using System;
using PlusBusiCommon;
using System.Xml.Serialization;

namespace JALRARA
{
    /// <summary>
    /// Business object for vehicles
    /// </summary>
    [Serializable]
    [XmlType("JALRARA.cVehicle")]
    public class cVehicle : PlusBusi.cVehicle
    {
        /// <summary>
        /// Initialize object
        /// </summary>
        public cVehicle()
            : base()
        {
        }
        public cVehicle(cJurisdictionInfo oJurInfo, PlusCommon.cConfigInfo oConfigInfo = null)
            : base(oJurInfo, oConfigInfo)
        {
        }

        public override void LoadRequiredVehicleServiceFields()
        {
            // The base rules load first, so the VIN flag set below is applied after them.
            base.LoadRequiredVehicleServiceFields();

            this.SetRequiredField("VIN", true);
        }
    
    }
}
