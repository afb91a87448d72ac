/*
 * Extends FileDownloadHistoryDO with references to the FileDownload and Terminal whose ids the
 * base record stores.
 */
namespace PlusDomain
{
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	public class FileDownloadHistory : FileDownloadHistoryDO
	{
	    public virtual FileDownload FileDownload { get; set; }
	    public virtual Terminal Terminal { get; set; }
	
	}
}
