/*
 * Adds SystemMessage and WebUser references to the SystemMessageViewDO fields.
 */
namespace PlusDomain
{
    public partial class SystemMessageView : SystemMessageViewDO
    {
        public virtual SystemMessage SystemMessage { get; set; }
        public virtual WebUser WebUser { get; set; }
    }
}
