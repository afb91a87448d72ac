/*
 * Declares a kit detail row with a KitID and an optional AssemblyID. Its audit user ids are
 * nullable decimals, not ints, and the entity adds nothing.
 */
using System;

namespace PlusDomain.Manu
{
    [Serializable]
    public class KitDetailDO
    {
        public int KitDetailID { get; set; }

        public int KitID { get; set; }

        public int? AssemblyID { get; set; }

        public decimal? AddBy { get; set; }

        public DateTime? AddDT { get; set; }

        public decimal? ModBy { get; set; }

        public DateTime? ModDT { get; set; }
    }

    public class KitDetail : KitDetailDO
    {
    }
}
