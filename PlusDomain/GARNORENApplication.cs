/*
 * Extends GARNORENApplicationDO with the GeneralException and SiteMenu records tied to it.
 */
namespace PlusDomain
{
	using System.Collections.Generic;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class GARNORENApplication : GARNORENApplicationDO
	{
	    /// <summary>
	    /// Both collections start empty, not null, until a caller replaces them.
	    /// </summary>
	    public GARNORENApplication()
	    {
	        this.GeneralExceptions = new List<GeneralException>();
	        this.SiteMenus = new List<SiteMenu>();
	    }
	
	    public virtual ICollection<GeneralException> GeneralExceptions { get; set; }
	    public virtual ICollection<SiteMenu> SiteMenus { get; set; }
	
	}
}
