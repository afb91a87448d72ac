/*
 * Adds navigation to InvoicePromptDO: one Service, and jurisdiction cross-reference rows created
 * empty by the constructor so the collection is never null.
 */
namespace PlusDomain
{
    using System.Collections.Generic;

    public class InvoicePrompt : InvoicePromptDO
    {
        public InvoicePrompt()
        {
            InvoicePromptJurisdictionXRefs = new List<InvoicePromptJurisdictionXRef>();
        }

        // Referenced Tables
        public virtual Service Service { get; set; }

        // Referenced-By Tables
        public virtual ICollection<InvoicePromptJurisdictionXRef> InvoicePromptJurisdictionXRefs { get; set; }
    }
}
