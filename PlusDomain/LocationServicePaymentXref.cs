/*
 * Links one Location to one ServicePayment and adds two WebUser references; nothing here ties
 * either user to AddBy or ModBy.
 */
namespace PlusDomain
{
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class LocationServicePaymentXref : LocationServicePaymentXrefDO
	{
	    public virtual Location Location { get; set; }
	    public virtual WebUser WebUser { get; set; }
	    public virtual WebUser WebUser1 { get; set; }
	    public virtual ServicePayment ServicePayment { get; set; }
	
	}
}
