/*
 * Extends HearAboutDO with its Language, its per-language HearAboutLanguage entries and the Lead
 * records pointing at it.
 */
namespace PlusDomain
{
	using System.Collections.Generic;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class HearAbout : HearAboutDO
	{
	    /// <summary>
	    /// Empty lists here let Leads and HearAboutLanguages be added to at once.
	    /// </summary>
	    public HearAbout()
	    {
	        this.HearAboutLanguages = new List<HearAboutLanguage>();
	        this.Leads = new List<Lead>();
	    }
	
	    public virtual Language Language { get; set; }
	    public virtual ICollection<HearAboutLanguage> HearAboutLanguages { get; set; }
	    public virtual ICollection<Lead> Leads { get; set; }
	
	}
}
