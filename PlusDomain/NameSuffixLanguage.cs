/*
 * Extends NameSuffixLanguageDO with references to the Language and NameSuffix it joins.
 */
namespace PlusDomain
{
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class NameSuffixLanguage : NameSuffixLanguageDO
	{
	    public virtual Language Language { get; set; }
	    public virtual NameSuffix NameSuffix { get; set; }
	
	}
}
