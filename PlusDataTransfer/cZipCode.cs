/*
 * Holds one ZIP code row with city, state, country and a Count; ZipCode and ZipPlus4 are strings,
 * so leading zeros survive.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cZipCode
    {
        public long ZipCodeID { get; set; }
        public string ZipCode { get; set; }
        public string ZipPlus4 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public int CountryID { get; set; }
        public int Count { get; set; }
    }
}
