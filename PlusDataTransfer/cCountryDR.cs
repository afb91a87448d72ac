/*
 * A country row: description, code, whether it uses states, a region ID, a GoogleCode text and the
 * add and change audit fields.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cCountryDR
    {
        public int CountryID { get; set; }
        public string Description { get; set; }
        public string Code { get; set; }
        public bool UsesState { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public int RegionID { get; set; }
        public string GoogleCode { get; set; }
    }
}
