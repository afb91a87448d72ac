/*
 * Declares a unit status row with a description, an optional LanguageID and an optional InHouse
 * flag; the entity adds nothing.
 */
using System;

namespace PlusDomain.Manu
{
    [Serializable]
    public class vw_UnitStatusDO
    {
        public int UnitStatusID { get; set; }

        public string Description { get; set; }

        public int? LanguageID { get; set; }

        public bool? InHouse { get; set; }
    }

    public class vw_UnitStatus : vw_UnitStatusDO
    {
    }
}
