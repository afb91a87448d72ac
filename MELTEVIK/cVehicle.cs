/*
 * Adds jurisdiction-specific required-field rules to the shared vehicle class: title number,
 * odometer and license plate are marked required, and VIN is passed to SetRequiredFieldNot.
 */
using System;
using System.Xml.Serialization;
using PlusDataMgr;
using PlusBusi;
using PlusDomain;
using PlusBusiCommon;
using PlusCommon;
using PlusResource;
using PlusDataTransfer;

namespace MELTEVIK
{
    [Serializable()]
    [XmlType("MELTEVIK.cVehicle")]
    public class cVehicle : PlusBusi.cVehicle
    {
        public cVehicle() { }

        public cVehicle(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo) { }

        public override void LoadRequiredVehicleServiceFields()
        {
            // The base list loads first, so the calls below run after it and can adjust its
            // entries.
            base.LoadRequiredVehicleServiceFields();

            // Load the list
            SetRequiredField("TitleNum", true);
            SetRequiredField("Odometer", true);
            SetRequiredField("LicensePlate", true);

            // Runs last, after the base list and the three required fields are set.
            SetRequiredFieldNot("VIN");
        }

    }
}
