/*
 * Pairs a PMUserID with a LocationID plus a DefaultLocation flag; the derived class adds
 * references to Location_old and PMUser.
 */
using System;
namespace PlusDomain.Manu
{
    [Serializable]
    public class PMUserLocationXREFDO
    {
        public int PMUserID { get; set; }
        public int LocationID { get; set; }
        public bool DefaultLocation { get; set; }
    }
    public class PMUserLocationXREF : PMUserLocationXREFDO
    {
        public virtual Location_old Location_old { get; set; }
        public virtual PMUser PMUser { get; set; }
    }
}
