/*
 * Flat record pairing an event run ID with a file name.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class MissingDetailEventDO
	{
		public int EventRunID { get; set; }
		public string FileName { get; set; }
	}
}
