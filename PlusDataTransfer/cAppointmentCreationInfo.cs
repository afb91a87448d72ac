/*
 * Serializable bundle of the lookups an appointment is made from: fees, each bay's normal and
 * closing hours, booked appointments by location, the client's vehicles, name suffixes and
 * replacement codes. Every list starts as null until it is set.
 */
using System;
using System.Collections.Generic;

namespace PlusDataTransfer
{
    [Serializable]
    public class cAppointmentCreationInfo
    {
        public List<cFeeListLocClientDR> FeeList { get; set; }
        public List<cBayNormalHourDR> BayNormalHours { get; set; }
        public List<PlusDomain.BayClosingDO> BayClosingHours { get; set; }
        public List<cApptByLocationDR> AppointmentByLocations { get; set; }
        public List<cClientVehicleDR> ClientVehicleInfo { get; set; }
        public List<PlusCommon.cTupleID> NameSuffixes { get; set; }
        public List<PlusDomain.ReplacementCodeDO> ReplacementCodes { get; set; }
    }
}
