using System;
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;

namespace PlusBusi
{
    /// <summary>A client enrolled while offline: the enrolment with the files of its client and vehicle, kept for sending.</summary>
    [Serializable]
    public class cClientEnrollOffline : cClientEnroll
    {
        public cClientEnrollOffline() { }

        public cClientEnrollOffline(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public string ClientFile { get; set; }
        public string VehicleFile { get; set; }
        public string Comments { get; set; }

        public virtual void LoadGetClientEnrollOfflineFields()
        {
            LoadGetClientEnrollFields();
            SetShowField("Comments", true);
            SetShowField("HearAboutID", true);
            SetShowField("PromoID", true);
        }

        public virtual void LoadRequiredClientEnrollOfflineFields()
        {
            LoadRequiredClientEnrollFields();
            SetRequiredField("LocationID", true);
        }

        /// <summary>Loads the offline enrolment's required fields and checks.</summary>
        public override List<cValidationError> ValidateClientEnroll(List<string> SkipFields)
        {
            LoadRequiredClientEnrollOfflineFields();
            return ValidateClientFields(SkipFields);
        }
    }
}
