/*
 * Extends QSServiceStepDO with the QSService_ServiceStep join rows that reference the step,
 * starting as an empty list.
 */
namespace PlusDomain
{
	using System.Collections.Generic;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class QSServiceStep : QSServiceStepDO
	{
	    public QSServiceStep()
	    {
	        this.QSService_ServiceStep = new List<QSService_ServiceStep>();
	    }
	
	    public virtual ICollection<QSService_ServiceStep> QSService_ServiceStep { get; set; }
	
	}
}
