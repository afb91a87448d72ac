/*
 * Links a firmware revision to a jurisdiction with ForceRecall and ForceUpdate flags and a
 * modification time. The entity adds navigation to both sides of the link.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class FirmwareRevisionJurisdictionXREFDO
    {
        public int FirmwareRevisionID { get; set; }

        public int JurisdictionID { get; set; }

        public bool ForceRecall { get; set; }

        public bool ForceUpdate { get; set; }

        public DateTime ModDT { get; set; }

    }

    public class FirmwareRevisionJurisdictionXREF : FirmwareRevisionJurisdictionXREFDO
    {
        public virtual FirmwareRevision FirmwareRevision { get; set; }

        public virtual Jurisdiction Jurisdiction { get; set; }
    }
}
