/*
 * A client's name, home address and fee group as one serializable row keyed by a long client ID.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientVehicleDR
    {
        public long ClientID { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string LastName { get; set; }
        /// <summary>
        /// The suffix is held as an int ID, unlike the other name parts, which are text.
        /// </summary>
        public int NameSuffixID { get; set; }
        public string HomeAddr1 { get; set; }
        public string HomeAddr2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public int FeeGroupID { get; set; }
    }
}
