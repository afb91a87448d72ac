/*
 * Serializable country row holding a key and a description; Country adds nothing to it.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class CountryDO
    {
        public int CountryID { get; set; }
        public string Description { get; set; }
    }

    public class Country : CountryDO
    {
    }
}
