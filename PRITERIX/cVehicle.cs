/*
 * Jurisdiction-specific vehicle that reuses PlusBusi.cVehicle and, for vehicle service, adds
 * LicensePlate to the base class's required fields.
 */
using System;
using System.Xml.Serialization;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using PlusBusiCommon;
using PlusBusi;

namespace PRITERIX
{
    [Serializable()]
    [XmlType("PRITERIX.cVehicle")]
    public class cVehicle : PlusBusi.cVehicle
    {
        public cVehicle() : base()
        {
        }

        public cVehicle(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// Runs the base list first, then adds LicensePlate on top of it.
        /// </summary>
        public override void LoadRequiredVehicleServiceFields()
        {
            base.LoadRequiredVehicleServiceFields();
            SetRequiredField("LicensePlate", true);

        }

    }
}
