/*
 * A serializable link between one WebUserID and one LocationID, with a default-location flag; the
 * subclass adds overridable Location and WebUser object references.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class WebUserLocationXREFDO
    {
        public int WebUserID { get; set; }
        public int LocationID { get; set; }
        public bool DefaultLocation { get; set; }
    }

    public class WebUserLocationXREF : WebUserLocationXREFDO
    {
        public virtual Location Location { get; set; }
        public virtual WebUser WebUser { get; set; }
    }
}
