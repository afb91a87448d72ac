/*
 * Extends the plain EmailRecipientDO data with object references to the related EmailReport and
 * WebUser.
 */
namespace PlusDomain
{
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class EmailRecipient : EmailRecipientDO
	{
	    public virtual EmailReport EmailReport { get; set; }
	    public virtual WebUser WebUser { get; set; }
	
	}
}
