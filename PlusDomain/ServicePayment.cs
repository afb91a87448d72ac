using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    [MetadataType(typeof(ServicePaymentMetaData))]
    public partial class ServicePayment { }

    /// <summary>Buddy class of ServicePayment's attributes (see MetadataType).</summary>
    public class ServicePaymentMetaData
    {
        public string Description { get; set; }
    }
}
