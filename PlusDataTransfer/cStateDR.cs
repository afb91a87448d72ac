/*
 * Serializable state row: name, short name, country, a country-default flag, region and add and
 * modify audit fields.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cStateDR
    {
        public int StateID { get; set; }
        public string Name { get; set; }
        public string ShortName { get; set; }
        public int CountryID { get; set; }
        public bool CountryDefault { get; set; }
        public int RegionID { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }
}
