/*
 * Key-only DO types for tables reached through navigations, each paired with an empty entity
 * subclass. [Serializable] is not inherited, so only the DO halves carry it.
 */
using System;

namespace PlusDomain.Manu
{
    // Tables the model reaches only through navigation properties: their key, and the entity half.
    [Serializable]
    public class Location_oldDO
    {
        public int Location_oldID { get; set; }
    }

    public class Location_old : Location_oldDO
    {
    }

    [Serializable]
    public class PMUserDO
    {
        public int PMUserID { get; set; }
    }

    /// <summary>
    /// PMUser adds nothing to PMUserDO, so the single int key is its only data.
    /// </summary>
    public class PMUser : PMUserDO
    {
    }

    [Serializable]
    public class RepairCodeDO
    {
        public int RepairCodeID { get; set; }
    }

    public class RepairCode : RepairCodeDO
    {
    }

    [Serializable]
    public class RepairCodeDetailDO
    {
        public int RepairCodeDetailID { get; set; }
    }

    public class RepairCodeDetail : RepairCodeDetailDO
    {
    }
}
