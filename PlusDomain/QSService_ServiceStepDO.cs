/*
 * Stores a service-to-step link with its own id; the service, step and SortOrder are nullable, so
 * a row may lack any of them.
 */
namespace PlusDomain
{
	using System;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	[Serializable]
	public class QSService_ServiceStepDO
	{
		public int QSService_ServiceStepID { get; set; }
		public Nullable<int> QSServiceID { get; set; }
		public Nullable<int> QSServiceStepID { get; set; }
		public Nullable<int> SortOrder { get; set; }
	}
}
