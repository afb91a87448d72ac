/*
 * Holds an application's numeric id and its description text.
 */
namespace PlusDomain
{
	using System;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	[Serializable]
	public class GARNORENApplicationDO
	{
		public int GARNORENApplicationID { get; set; }
		public string Description { get; set; }
	}
}
