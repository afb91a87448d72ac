/*
 * Flat record of a named prompt text tied to a service by ServiceID.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class InvoicePromptDO
	{
        public int InvoicePromptID { get; set; }
        public string Name { get; set; }
        public string PromptText { get; set; }
        public int ServiceID { get; set; }
	}
}
