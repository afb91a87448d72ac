/*
 * Records one download: which FileDownload reached which Terminal, and when, under its own
 * FileDownloadHistoryId.
 */
namespace PlusDomain
{
	using System;
	using System.ComponentModel.DataAnnotations;
	using System.Xml.Serialization;
	
	[Serializable]
	public class FileDownloadHistoryDO
	{
		public int FileDownloadHistoryId { get; set; }
		public int FileDownloadId { get; set; }
		public int TerminalId { get; set; }
		public System.DateTime DownloadDate { get; set; }
	}
}
