/*
 * Holds the stored fields of a firmware revision: its descriptions, optional unit type, file name
 * and location, bank, and who added and last changed it and when.
 */
namespace PlusDomain
{
	using System;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	[Serializable]
	public class FirmwareRevisionDO
	{
		public int FirmwareRevisionID { get; set; }
		public string ActualDescription { get; set; }
		public string DisplayDescription { get; set; }
		public Nullable<int> UnitTypeID { get; set; }
		public int AddBy { get; set; }
		public System.DateTime AddDT { get; set; }
		public int ModBy { get; set; }
		public System.DateTime ModDT { get; set; }
		public string FileName { get; set; }
		public string FileURL { get; set; }
		public string FirmwareBank { get; set; }
	}
}
