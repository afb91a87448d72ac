/*
 * Extends MonitorTypeDO with its Language and two separate MonitorDetail collections, both created
 * empty by the constructor.
 */
namespace PlusDomain
{
	using System.Collections.Generic;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class MonitorType : MonitorTypeDO
	{
	    public MonitorType()
	    {
	        this.MonitorDetails = new List<MonitorDetail>();
	        this.MonitorDetails1 = new List<MonitorDetail>();
	    }
	
	    public virtual Language Language { get; set; }
	    public virtual ICollection<MonitorDetail> MonitorDetails { get; set; }
	    /// <summary>
	    /// Separate from MonitorDetails; adding to one does not change the other.
	    /// </summary>
	    public virtual ICollection<MonitorDetail> MonitorDetails1 { get; set; }
	
	}
}
