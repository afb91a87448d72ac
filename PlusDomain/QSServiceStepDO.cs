/*
 * Holds a service step's id, its name and a Resumable flag.
 */
namespace PlusDomain
{
	using System;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	[Serializable]
	public class QSServiceStepDO
	{
		public int QSServiceStepID { get; set; }
		public string Name { get; set; }
		public bool Resumable { get; set; }
	}
}
