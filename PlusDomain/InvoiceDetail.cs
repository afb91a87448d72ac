/*
 * Adds navigable Invoice and Fee objects to an invoice line's fields.
 */
namespace PlusDomain
{
	public partial class InvoiceDetail: InvoiceDetailDO
	{
        #region References

        public virtual Invoice Invoice { get; set; }
        public virtual Fee Fee { get; set; }

        #endregion
	}
}
