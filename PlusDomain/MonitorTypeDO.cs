/*
 * Holds a monitor type's id, its description and a required (non-nullable) LanguageID.
 */
namespace PlusDomain
{
	using System;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	[Serializable]
	public class MonitorTypeDO
	{
		public int MonitorTypeID { get; set; }
		public string Description { get; set; }
		public int LanguageID { get; set; }
	}
}
