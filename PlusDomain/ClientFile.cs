/*
 * Gives ClientFileDO a virtual Client reference that derived types can override.
 */
namespace PlusDomain
{
    public partial class ClientFile : ClientFileDO
    {
        public virtual Client Client { get; set; }
    }
}
