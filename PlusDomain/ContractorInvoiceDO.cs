/*
 * Serializable flat record of a contractor invoice, keyed by ID, tying a client, optional vehicle,
 * location and service to a service date, with add and modify stamps.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class ContractorInvoiceDO
	{
		public int ContractorInvoiceID { get; set; }
		public long ClientID { get; set; }
		/// <summary>
		/// Nullable, so an invoice need not name a vehicle.
		/// </summary>
		public long? VehicleID { get; set; }
		public int LocationID { get; set; }
		public System.DateTime ServiceDate { get; set; }
		public int ServiceID { get; set; }
		public System.DateTime AddDT { get; set; }
		public int AddBy { get; set; }
		public System.DateTime ModDT { get; set; }
		public int ModBy { get; set; }
	}
}
