using PlusCommon;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    public partial class MailInstallStatu : MailInstallStatuDO
    {
    }
}
