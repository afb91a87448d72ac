/*
 * Stores a location and service payment pairing with an optional amount and add/change audit
 * fields; there is no separate id property.
 */
namespace PlusDomain
{
	using System;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	[Serializable]
	public class LocationServicePaymentXrefDO
	{
		public int LocationID { get; set; }
		public int ServicePaymentId { get; set; }
		/// <summary>
		/// Null means no amount was stored, which is not the same as 0.
		/// </summary>
		public Nullable<decimal> Amount { get; set; }
		public int AddBy { get; set; }
		public System.DateTime AddDT { get; set; }
		public int ModBy { get; set; }
		public System.DateTime ModDT { get; set; }
	}
}
