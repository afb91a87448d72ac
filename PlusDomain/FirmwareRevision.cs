/*
 * Extends FirmwareRevisionDO with its UnitType, two WebUser references, and the jurisdiction links
 * and units that refer to it.
 */
namespace PlusDomain
{
	using System.Collections.Generic;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class FirmwareRevision : FirmwareRevisionDO
	{
	    /// <summary>
	    /// Starts both collections as empty lists so callers can add to them without a null check.
	    /// </summary>
	    public FirmwareRevision()
	    {
	        this.FirmwareRevisionJurisdictionXREFs = new List<FirmwareRevisionJurisdictionXREF>();
	        this.Units = new List<Unit>();
	    }
	
	    public virtual UnitType UnitType { get; set; }
	    public virtual WebUser WebUser { get; set; }
	    public virtual WebUser WebUser1 { get; set; }
	    public virtual ICollection<FirmwareRevisionJurisdictionXREF> FirmwareRevisionJurisdictionXREFs { get; set; }
	    public virtual ICollection<Unit> Units { get; set; }
	
	}
}
