using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    [MetadataType(typeof(ServicePaymentMetaData))]
    public partial class ServicePayment { }
}
