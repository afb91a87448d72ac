/*
 * Holds one pairing of a parent and a child fee group, each with its id, description and location,
 * plus an IsMatch flag.
 */
namespace PlusDomain
{
	using System;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	[Serializable]
	public class FeeGroupMigrate_DupsDO
	{
		public int ParentFeeGroupId { get; set; }
		public int ChildFeeGroupId { get; set; }
		public string ParentDesc { get; set; }
		public string ChildDesc { get; set; }
		public string ParentLocation { get; set; }
		public string ChildLocation { get; set; }
		public bool IsMatch { get; set; }
	}
}
