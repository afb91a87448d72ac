/*
 * Carries the result of GetUnitOptionSets(int[]): one entry per set found, pairing its id with
 * option values sorted by device option name. The list starts empty, never null.
 */
using System.Collections.Generic;

namespace UnifiedBusiness
{
    public partial class Options
    {
        public class UnitOptionsRepository
        {
            public UnitOptionsRepository()
            {
                this.UnitOptionSets = new List<UnitOptionSet>();
            }
            public List<UnitOptionSet> UnitOptionSets { get; set; }

            public class UnitOptionSet
            {
                public int UnitOptionSettingId { get; set; }

                public SortedDictionary<string, object> UnitOptionSettings { get; set; }


            }
        }

    }
}
