/*
 * Adds navigation links from a bay closing to its Bay and to two separate WebUser records.
 */
namespace PlusDomain
{
    public class BayClosing : BayClosingDO
    {
        // Referenced Tables
        public virtual Bay Bay { get; set; }

        public virtual WebUser WebUser { get; set; }

        public virtual WebUser WebUser1 { get; set; }
    }
}
