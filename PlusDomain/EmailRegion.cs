/*
 * Adds virtual EmailReport and Region references to the EmailRegionDO fields.
 */
namespace PlusDomain
{
    public partial class EmailRegion : EmailRegionDO
    {
        public virtual EmailReport EmailReport { get; set; }
        public virtual Region Region { get; set; }
    }
}
