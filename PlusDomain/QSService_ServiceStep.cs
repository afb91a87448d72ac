/*
 * Joins one QSService to one QSServiceStep through object references on top of the stored ids.
 */
namespace PlusDomain
{
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class QSService_ServiceStep : QSService_ServiceStepDO
	{
	    public virtual QSService QSService { get; set; }
	    public virtual QSServiceStep QSServiceStep { get; set; }
	
	}
}
