/*
 * Adds no members; it exposes FeeGroupMigrate_DupsDO's fields under another type name.
 */
namespace PlusDomain
{
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class FeeGroupMigrate_Dups : FeeGroupMigrate_DupsDO
	{
	}
}
