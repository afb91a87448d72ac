/*
 * Pairs the contractor invoice fields with a navigable Client reference.
 */
namespace PlusDomain
{
	public partial class ContractorInvoice: ContractorInvoiceDO
	{
		public virtual Client Client { get; set; }
	}
}
